' Ties the beam-data tree, the victim and interferer property grids, the frequency plot and an
' optional uplink map to one shared InputDataHolder. InitializeBeamData builds the tree from
' scratch, and ReInitializeBeamData reuses an existing tree by merging fresh data into its node
' objects. Edits from either grid, the beam viewer or the frequency plot follow one order: push an
' undo entry built from the prevData snapshot, apply the change, re-clone prevData as the new
' baseline, refresh the grid and toolbar, then call UpdateResult(Nothing) and UpdateMap. The
' frequency plot relies on a fixed diagram order, with victim at index 0 and interferer at index
' 1.
Imports ITU_ABC_Paths
Imports ZendaDor.Coordination.Appendix30B_Annex4

Partial Public Class frmAppendix30B_A4_Uplink
    Inherits frmDock
    Implements frmDockInterface

#Region "Private Data Members"
#End Region

#Region "Controls"
#End Region

#Region "Initialize Beam Data"
    ''' <summary>
    ''' Returns False when the tree is empty or any of the six required nodes is missing. Victim
    ''' objects are looked up under Nodes(0) and interferer objects under Nodes(1).
    ''' InitializeBeamData puts the interferer test points and earth station under the service-area
    ''' node, not directly under the folder, so those lookups depend on FindChildByType reaching
    ''' that depth. A False return partway through leaves the fields handled before it already
    ''' swapped.
    ''' </summary>
    Private Function ReInitializeBeamData(obj As InputDataHolder, cviewer As ctrlBeamDataViewer) As Boolean
        'function used to reinitialize beamdata within client cache
        If cviewer.treeData.Nodes.Count > 0 Then
            'the first node will be id 0,  all other nodes will be child nodes of the top node
            Dim tnBeam As TreeNode = cviewer.treeData.Nodes(0)
            'victim data structure information
            Dim tnCoF As TreeNode = Nothing

            'Find Respective Child Nodes
            BeamDataObjects.GlobalRoutines.FindChildByType(tnBeam.Nodes(0), GetType(BeamDataObjects.bContourData), tnCoF)
            ' The node's object keeps its identity: UpdateMe copies the incoming values into it,
            ' then obj is pointed at that same object, so the tree and the holder share one
            ' instance.
            If Not tnCoF Is Nothing AndAlso TypeOf (tnCoF.Tag) Is BeamDataObjects.bContourData Then
                Dim bCoF As BeamDataObjects.bContourData = CType(tnCoF.Tag, BeamDataObjects.bContourData)
                bCoF.UpdateMe(obj.vCO)
                obj.vCO = bCoF
            Else
                Return False
            End If
            Dim tnTPs As TreeNode = Nothing
            BeamDataObjects.GlobalRoutines.FindChildByType(tnBeam.Nodes(0), GetType(BeamDataObjects.bEarthStationList), tnTPs)
            If Not tnTPs Is Nothing AndAlso TypeOf (tnTPs.Tag) Is BeamDataObjects.bEarthStationList Then
                Dim btpData As BeamDataObjects.bEarthStationList = CType(tnTPs.Tag, BeamDataObjects.bEarthStationList)
                btpData.UpdateMe(obj.vTP)
                obj.vTP = btpData
            Else
                Return False
            End If
            Dim tnES As TreeNode = Nothing
            BeamDataObjects.GlobalRoutines.FindChildByType(tnBeam.Nodes(0), GetType(BeamDataObjects.bEarthStationData), tnES)
            If Not tnES Is Nothing AndAlso TypeOf (tnES.Tag) Is BeamDataObjects.bEarthStationData Then
                Dim bES As BeamDataObjects.bEarthStationData = CType(tnES.Tag, BeamDataObjects.bEarthStationData)
                bES.UpdateMe(obj.vES)
                obj.vES = bES
            Else
                Return False
            End If

            'interferer data structure information
            Dim tnSA As TreeNode = Nothing
            ' Interferer side, same merge-and-repoint pattern, searched from the interferer
            ' folder.
            BeamDataObjects.GlobalRoutines.FindChildByType(tnBeam.Nodes(1), GetType(BeamDataObjects.bServiceAreaData), tnSA)
            If Not tnSA Is Nothing AndAlso TypeOf (tnSA.Tag) Is BeamDataObjects.bServiceAreaData Then
                Dim bSA As BeamDataObjects.bServiceAreaData = CType(tnSA.Tag, BeamDataObjects.bServiceAreaData)
                bSA.UpdateMe(obj.iSA)
                obj.iSA = bSA
            Else
                Return False
            End If
            Dim tnTPs_I As TreeNode = Nothing
            BeamDataObjects.GlobalRoutines.FindChildByType(tnBeam.Nodes(1), GetType(BeamDataObjects.bEarthStationList), tnTPs_I)
            If Not tnTPs_I Is Nothing AndAlso TypeOf (tnTPs_I.Tag) Is BeamDataObjects.bEarthStationList Then
                Dim btpData As BeamDataObjects.bEarthStationList = CType(tnTPs_I.Tag, BeamDataObjects.bEarthStationList)
                btpData.UpdateMe(obj.iTP)
                obj.iTP = btpData
            Else
                Return False
            End If
            Dim tnES_I As TreeNode = Nothing
            BeamDataObjects.GlobalRoutines.FindChildByType(tnBeam.Nodes(1), GetType(BeamDataObjects.bEarthStationData), tnES_I)
            If Not tnES_I Is Nothing AndAlso TypeOf (tnES_I.Tag) Is BeamDataObjects.bEarthStationData Then
                Dim bES As BeamDataObjects.bEarthStationData = CType(tnES_I.Tag, BeamDataObjects.bEarthStationData)
                bES.UpdateMe(obj.iES)
                obj.iES = bES
            Else
                Return False
            End If
            'update any existing bGridData objects with iSA
            Dim tnGrd As TreeNode = Nothing
            ' Optional node, so a missing grid does not make the call fail; when present it is
            ' repointed to the merged service area, not the one just replaced.
            BeamDataObjects.GlobalRoutines.FindChildByType(tnBeam.Nodes(1), GetType(BeamDataObjects.bGridData), tnGrd)
            If tnGrd IsNot Nothing AndAlso TypeOf tnGrd.Tag Is BeamDataObjects.bGridData Then
                DirectCast(tnGrd.Tag, BeamDataObjects.bGridData).objSA = obj.iSA
            End If

            'update any existing Appendix30BA4UplinkMap with rData
            Dim tnMAP As TreeNode = Nothing
            ' The map is searched from the root because AddMap attaches it under the service-area
            ' node; it then receives the whole holder.
            BeamDataObjects.GlobalRoutines.FindChildByType(tnBeam, GetType(BeamDataObjects.bAppendix30BA4UplinkMap), tnMAP)
            If Not tnMAP Is Nothing AndAlso TypeOf tnMAP.Tag Is BeamDataObjects.bAppendix30BA4UplinkMap Then
                DirectCast(tnMAP.Tag, BeamDataObjects.bAppendix30BA4UplinkMap).Data = obj
            End If
        Else
            ' An empty tree has nothing to merge into.
            Return False
        End If
        Return True
    End Function
#End Region

#Region "Update Selected Items In Beam Data"
    ''' <summary>
    ''' Passing Nothing clears the selection in the victim data; the grid is refreshed without
    ''' losing its own selected row.
    ''' </summary>
    Private Sub UpdateSelectedVictim(obj As GridItem)
        objInit.currentData.vData.UpdateSelected(obj)
        Me.pgInputVictim.RefreshKeepSelection(obj)
    End Sub
    Private Sub UpdateSelectedInterferer(obj As GridItem)
        objInit.currentData.iData.UpdateSelected(obj)
        Me.pgInputInterferer.RefreshKeepSelection(obj)
    End Sub
#End Region

#Region "Add Remove Map"
    ''' <summary>
    ''' Removing first keeps at most one map node under the interferer folder. If GenerateMap fails,
    ''' the toolbar toggle is unchecked. objInit.blnShowMap always ends up mirroring the toggle,
    ''' even when no service-area node was found to attach the map to.
    ''' </summary>
    Private Sub AddMap()
        Call RemoveMap()
        Dim tmpMap As New BeamDataObjects.bAppendix30BA4UplinkMap(objInit.currentData)
        If tmpMap.GenerateMap Then
            Dim tnMap As TreeNode = tmpMap.ToNode(Me.cBeamDataViewer)
            Dim tnSA As TreeNode = Nothing
            BeamDataObjects.GlobalRoutines.FindChildByType(Me.cBeamDataViewer.treeData.Nodes(0).Nodes(1), GetType(BeamDataObjects.bServiceAreaData), tnSA)
            If tnSA IsNot Nothing Then
                tnSA.Nodes.Add(tnMap)
                ' tnMap.TreeView is only available here because the node has just been added to
                ' the tree.
                tnMap.TreeView.SelectedNode = tnMap
                tnMap.EnsureVisible()
            End If
        Else
            toolShowMap.Checked = False
        End If
        objInit.blnShowMap = toolShowMap.Checked
    End Sub
    Private Sub RemoveMap()
        Dim tn As TreeNode = Nothing
        ' Only the interferer folder is searched, which is where AddMap places the map (under its
        ' service area).
        BeamDataObjects.GlobalRoutines.FindChildByType(Me.cBeamDataViewer.treeData.Nodes(0).Nodes(1), GetType(BeamDataObjects.bAppendix30BA4UplinkMap), tn)
        If tn IsNot Nothing Then
            tn.Remove()
            ' The viewer is redrawn only when a node was actually removed.
            Me.cBeamDataViewer.RefreshDisplay(False)
        End If
        objInit.blnShowMap = toolShowMap.Checked
    End Sub
#End Region

#Region "Freq Plot"
    ''' <summary>
    ''' Rebuilds the plot from scratch. Victim is added first and interferer second, and both the
    ''' overlap band below and freqPlot_SelectedObjectChanged depend on those indices 0 and 1. A
    ''' frequency equal to the stored assignment's victim or interferer frequency gets the highlight
    ''' fill; every other frequency is light grey.
    ''' </summary>
    Private Shared Sub ShowFreqData(obj As InputDataHolder, cFreqPlotViewer As ctrlFreqPlotViewer)
        cFreqPlotViewer.Clear()
        Dim lstVCTP As New List(Of ctrlFreqPlot.Transponder)
        For Each fdata As Frequency In obj.vData.FreqData.Data
            Dim vCTP As New ctrlFreqPlot.Transponder
            vCTP.Direction = ITUAPI.GIMS.Direction.Uplink
            vCTP.Data = fdata
            ' With no assignment, every victim transponder is grey.
            If obj.assData IsNot Nothing AndAlso fdata.Equals(obj.assData.vFreq) Then
                vCTP.brushFillColor = System.Drawing.Color.FromArgb(255, 170, 170)
            Else
                vCTP.brushFillColor = System.Drawing.Color.FromArgb(220, 220, 220)
            End If
            lstVCTP.Add(vCTP)
        Next
        Dim vDgm As New ctrlFreqPlot.Diagram("Victim Frequency Data", lstVCTP)


        Dim lstICTP As New List(Of ctrlFreqPlot.Transponder)
        For Each fdata As Frequency In obj.iData.FreqData.Data
            Dim iCTP As New ctrlFreqPlot.Transponder
            iCTP.Direction = ITUAPI.GIMS.Direction.Uplink
            iCTP.Data = fdata
            If obj.assData IsNot Nothing AndAlso fdata.Equals(obj.assData.iFreq) Then
                iCTP.brushFillColor = System.Drawing.Color.FromArgb(255, 170, 170)
            Else
                iCTP.brushFillColor = System.Drawing.Color.FromArgb(220, 220, 220)
            End If
            lstICTP.Add(iCTP)
        Next
        Dim iDgm As New ctrlFreqPlot.Diagram("Interferer Frequency Data", lstICTP)


        cFreqPlotViewer.AddData(vDgm)
        cFreqPlotViewer.AddData(iDgm)
        ' The overlap band between diagram 0 and diagram 1 is drawn only when an assignment and
        ' its overlap both exist.
        If obj.assData IsNot Nothing AndAlso obj.assData.overlap IsNot Nothing Then
            cFreqPlotViewer.Overlaps.Add(New ctrlFreqPlot.Overlap(0, 1, obj.assData.overlap))
        End If
        cFreqPlotViewer.ResetView()
    End Sub
#End Region

#Region "InitializeBeamData"
    ''' <summary>
    ''' Replaces every node in the viewer with a fresh tree: Beam Data &gt; Victim Data &gt;
    ''' {contour, test points, ES}, and Beam Data &gt; Interferer Data &gt; Service Area &gt; {test
    ''' points, ES}. Setting AllowRemove to False on all six objects keeps the nodes that
    ''' ReInitializeBeamData requires from being deleted by the user.
    ''' </summary>
    Private Shared Sub InitializeBeamData(obj As InputDataHolder, cViewer As ctrlBeamDataViewer)
        Dim lst As New List(Of TreeNode)
        Dim fbBeams As New BeamDataObjects.bFolderData("Beam Data")
        Dim tnBeams As TreeNode = fbBeams.ToNode(cViewer)

        'initialize the metadata and create the victim data structure
        Dim fbVictim As New BeamDataObjects.bFolderData("Victim Data")
        Dim tnVictim As TreeNode = fbVictim.ToNode(cViewer)

        ' Undo/redo is disabled only on the contour and the service area; the point lists keep it.
        obj.vCO.AllowUndoRedo = False
        obj.vCO.AllowRemove = False
        obj.vCO.DiagramName = "Victim Gain Contour"
        obj.vCO.DiagramColor = System.Drawing.Color.DarkGreen
        Dim tnCoF As TreeNode = obj.vCO.ToNode(cViewer)
        tnVictim.Nodes.Add(tnCoF)

        obj.vTP.AllowRemove = False
        obj.vTP.DiagramName = "Victim Test Points"
        obj.vTP.DiagramColor = System.Drawing.Color.DarkGreen
        Dim tnTPs As TreeNode = obj.vTP.ToNode(cViewer)
        tnVictim.Nodes.Add(tnTPs)

        obj.vES.AllowRemove = False
        obj.vES.DiagramName = "Victim ES Location"
        obj.vES.DiagramColor = System.Drawing.Color.DarkGreen
        Dim tnES As TreeNode = obj.vES.ToNode(cViewer)
        tnVictim.Nodes.Add(tnES)

        'initialize the metadata and create the interferer service area, test points, and earth station objects
        Dim fbIntfrr As New BeamDataObjects.bFolderData("Interferer Data")
        Dim tnIntfrr As TreeNode = fbIntfrr.ToNode(cViewer)

        ' Unlike the other objects, the service area gets no DiagramColor here.
        obj.iSA.AllowUndoRedo = False
        obj.iSA.AllowRemove = False
        obj.iSA.DiagramName = "Interferer Service Area"
        Dim tnSA As TreeNode = obj.iSA.ToNode(cViewer)
        tnIntfrr.Nodes.Add(tnSA)

        obj.iTP.AllowRemove = False
        obj.iTP.DiagramName = "Interferer Test Points"
        obj.iTP.DiagramColor = System.Drawing.Color.Red
        Dim tnTPs_I As TreeNode = obj.iTP.ToNode(cViewer)
        ' The interferer test points and earth station are children of the service-area node, not
        ' of the interferer folder.
        tnSA.Nodes.Add(tnTPs_I)

        obj.iES.AllowRemove = False
        obj.iES.DiagramName = "Interferer ES Location"
        obj.iES.DiagramColor = System.Drawing.Color.Red
        Dim tnES_I As TreeNode = obj.iES.ToNode(cViewer)
        tnSA.Nodes.Add(tnES_I)

        tnBeams.Nodes.Add(tnVictim)
        tnBeams.Nodes.Add(tnIntfrr)
        tnBeams.ExpandAll()
        lst.Add(tnBeams)

        cViewer.treeData.Nodes.Clear()
        ' lst always holds the one root built above, so the root is always added and selected.
        If lst.Count > 0 Then
            cViewer.treeData.Nodes.AddRange(lst.ToArray)
            cViewer.treeData.SelectedNode = cViewer.treeData.Nodes(0)
        End If

    End Sub
#End Region

#Region "Helper Functions"
    ''' <summary>
    ''' Returns Nothing when the earth station has no antenna or when Gain throws either of the two
    ''' caught exception types. strError is written only in those exception cases and otherwise left
    ''' as the caller passed it. Any other exception propagates.
    ''' </summary>
    Private Shared Function Lookup_OffAxisGain(es As Coordination.Data.cAssociatedEarthStationData, offaxisAngle As Single, ByRef strError As String) As Single?
        Dim rtn As Single? = Nothing
        'Select Off Axis Gain Based on offaxisAngle;
        If es.CoAntenna IsNot Nothing Then
            Try
                rtn = es.CoAntenna.Gain(offaxisAngle)
            Catch ex As ITUAPI.APL.APLException
                strError = "Unable to retrieve earth station off axis gain, error code: " & ex.Message & "."
            Catch ex As Antenna_EarthStation.Antenna_EarthStationException
                strError = "Unable to retrieve earth station off axis gain, error code: " & ex.Message & "."
            End Try
        End If
        Return rtn
    End Function

    ''' <summary>
    ''' Linear scan with exact PointF equality and no tolerance, so a point off by any fraction does
    ''' not match. The first matching child wins. Returns False with refSitSETP set to Nothing when
    ''' the list or its data is missing or no location matches.
    ''' </summary>
    Private Shared Function LookupRefSitSELocationTestPoint(pt As PointF, objTPs As BeamDataObjects.bEarthStationList, ByRef refSitSETP As Single?) As Boolean
        refSitSETP = Nothing
        If objTPs IsNot Nothing AndAlso objTPs.Data IsNot Nothing Then
            For Each bChild As BeamDataObjects.bEarthStationList.bEarthStationChild In objTPs.Data
                If bChild.Location = pt Then
                    refSitSETP = bChild.refsitSE
                    Return True
                End If
            Next
        End If
        Return False
    End Function
    ''' <summary>
    ''' Replaces the group's associated earth stations with one entry per test point, in list order,
    ''' copying only location and refsitSE. An empty list leaves the group with none.
    ''' </summary>
    Private Shared Sub UpdateGroupWithTestPointData(Group As Coordination.Data.cGroupData, obj As BeamDataObjects.bEarthStationList)
        Group.AssociatedEarthStations.Clear()
        If obj.Data.Count > 0 Then
            For i = 0 To obj.Data.Count - 1
                Dim bChild As BeamDataObjects.bEarthStationList.bEarthStationChild = DirectCast(obj.Data(i), BeamDataObjects.bEarthStationList.bEarthStationChild)
                Dim AssESData As New Coordination.Data.cAssociatedEarthStationData
                AssESData.Location = bChild.Location
                AssESData.RefSitSE = bChild.refsitSE
                Group.AssociatedEarthStations.Add(AssESData)
            Next
        End If
    End Sub
#End Region

#Region "Control Events"

#Region "Form Events"
    ''' <summary>
    ''' Clears the grid selection in both data sets before the form goes away.
    ''' </summary>
    Private Sub frm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        UpdateSelectedVictim(Nothing)
        UpdateSelectedInterferer(Nothing)
    End Sub
#End Region

#Region "InputVictim"
    'Selected Grid Changes
    Private Sub pgInputVictim_Enter(sender As Object, e As System.EventArgs) Handles pgInputVictim.Enter
        ' Entering the grid re-applies whatever row it already has selected.
        UpdateSelectedVictim(Me.pgInputVictim.SelectedGridItem)
    End Sub
    Private Sub pgInputVictim_Leave(sender As Object, e As System.EventArgs) Handles pgInputVictim.Leave
        UpdateSelectedVictim(Nothing)
    End Sub
    Private Sub pgInputVictim_SelectedGridItemChanged(sender As Object, e As System.Windows.Forms.SelectedGridItemChangedEventArgs) Handles pgInputVictim.SelectedGridItemChanged
        UpdateSelectedVictim(Me.pgInputVictim.SelectedGridItem)
    End Sub

    'Property Value Change
    Private Sub pgInputVictim_PropertyValueChanged(sender As Object, e As System.Windows.Forms.PropertyValueChangedEventArgs) Handles pgInputVictim.PropertyValueChanged
        ' Acts only when the edit came from a PropertyGrid showing victim input; any other object
        ' is ignored.
        If TypeOf (sender) Is PropertyGrid AndAlso TypeOf (DirectCast(sender, PropertyGrid).SelectedObject) Is gInputDataVictim Then
            Dim gDataVictim As gInputDataVictim = DirectCast(DirectCast(sender, PropertyGrid).SelectedObject, gInputDataVictim)
            'Update the Victim Data
            If gDataVictim.ValidateUpdate(e) Then
                'Add Undo
                Dim label As String = gDataVictim.UndoLabel(e.ChangedItem, "Modify")
                ' An empty label means no undo entry for this change, but the rest of the update
                ' still runs.
                If label <> "" Then objInit.AddUndoOperation(label, prevData)

                'if updating frequency data values, then update the plot
                Dim strPropertyName As String = e.ChangedItem.PropertyDescriptor.Name
                Dim strParentPropertyName As String = ""
                If e.ChangedItem.Parent IsNot Nothing AndAlso e.ChangedItem.Parent.PropertyDescriptor IsNot Nothing Then
                    strParentPropertyName = e.ChangedItem.Parent.PropertyDescriptor.Name
                End If
                ' Replots only when FreqData itself changed as a top-level property. Edits to
                ' items nested beneath it have a non-empty parent name and do not replot here.
                If strParentPropertyName <> "Notice" AndAlso strParentPropertyName = "" AndAlso strPropertyName = "FreqData" Then
                    ShowFreqData(objInit.currentData, freqPlot)
                End If
                ' The undo entry above used the old baseline; cloning now makes the current state
                ' the baseline for the next edit.
                prevData = objInit.currentData.Clone

                Me.pgInputVictim.Refresh()
                UpdateToolbar()
                ' Only changes the grid object flags as affecting results clear them and update
                ' the map.
                If gDataVictim.RequiresUpdate(e.ChangedItem) Then
                    'if updating esdata, building data or grid, then the results are no longer valid...delete results
                    'clear analysis as well.
                    Call UpdateResult(Nothing)
                    Call UpdateMap()
                End If
            End If
        End If
    End Sub
#End Region

#Region "InputInterferer"
    'Selected Grid Changes
    Private Sub pgInputInterferer_Enter(sender As Object, e As System.EventArgs) Handles pgInputInterferer.Enter
        UpdateSelectedInterferer(Me.pgInputInterferer.SelectedGridItem)
    End Sub
    ''' <summary>
    ''' Also wired to the victim grid's Leave, so leaving either grid clears the interferer
    ''' selection.
    ''' </summary>
    Private Sub pgInputInterferer_Leave(sender As Object, e As System.EventArgs) Handles pgInputVictim.Leave, pgInputInterferer.Leave
        UpdateSelectedInterferer(Nothing)
    End Sub
    Private Sub pgInputInterferer_SelectedGridItemChanged(sender As Object, e As System.Windows.Forms.SelectedGridItemChangedEventArgs) Handles pgInputInterferer.SelectedGridItemChanged
        UpdateSelectedInterferer(Me.pgInputInterferer.SelectedGridItem)
    End Sub

    'Property Value Change
    Private Sub pgInputInterferer_PropertyValueChanged(sender As Object, e As System.Windows.Forms.PropertyValueChangedEventArgs) Handles pgInputInterferer.PropertyValueChanged
        ' Mirrors the victim handler, except the nested-parent name tested is "Emiss" and the
        ' interferer grid is refreshed.
        If TypeOf (sender) Is PropertyGrid AndAlso TypeOf (DirectCast(sender, PropertyGrid).SelectedObject) Is gInputDataInterferer Then
            Dim gDataInterferer As gInputDataInterferer = DirectCast(DirectCast(sender, PropertyGrid).SelectedObject, gInputDataInterferer)
            'Update the Interferer Data
            If gDataInterferer.ValidateUpdate(e) Then
                'Add Undo
                Dim label As String = gDataInterferer.UndoLabel(e.ChangedItem, "Modify")
                If label <> "" Then objInit.AddUndoOperation(label, prevData)

                'if updating frequency data values, then update the plot
                Dim strPropertyName As String = e.ChangedItem.PropertyDescriptor.Name
                Dim strParentPropertyName As String = ""
                If e.ChangedItem.Parent IsNot Nothing AndAlso e.ChangedItem.Parent.PropertyDescriptor IsNot Nothing Then
                    strParentPropertyName = e.ChangedItem.Parent.PropertyDescriptor.Name
                End If
                ' As on the victim side, only a top-level FreqData change redraws the plot.
                If strParentPropertyName <> "Emiss" AndAlso strParentPropertyName = "" AndAlso strPropertyName = "FreqData" Then
                    ShowFreqData(objInit.currentData, freqPlot)
                End If
                ' Re-baseline after the undo entry has been pushed, keeping the same order as the
                ' victim handler.
                prevData = objInit.currentData.Clone

                Me.pgInputInterferer.Refresh()
                UpdateToolbar()
                If gDataInterferer.RequiresUpdate(e.ChangedItem) Then
                    'if updating esdata, building data or grid, then the results are no longer valid...delete results
                    'clear analysis as well.
                    Call UpdateResult(Nothing)
                    Call UpdateMap()
                End If
            End If
        End If
    End Sub
#End Region

#Region "Beam Data"
    ''' <summary>
    ''' The snapshot is pushed before the viewer applies its change. The baseline for the next
    ''' grid edit is refreshed once the change has been applied.
    ''' </summary>
    Private Sub cBeamDataViewer_BeforeObjectChanged(sender As Object, e As ctrlBeamDataViewer.BeforeEventArgs) Handles cBeamDataViewer.BeforeObjectChanged
        'add undo operation to beam data
        prevData = objInit.currentData.Clone
        ' The clone is taken fresh here rather than reused, so the undo entry holds the data as it
        ' is at this moment.
        Me.AddUndoOperation(e.strChange, prevData)
    End Sub
    Private Sub cBeamDataViewer_AfterObjectChanged(sender As Object, e As ctrlBeamDataViewer.AfterEventArgs) Handles cBeamDataViewer.AfterObjectChanged
        ' Changes raised while the form is still initializing are ignored, so the building of the
        ' tree produces no baseline or result clearing.
        If Not Me.IsInitialized Then Return
        prevData = objInit.currentData.Clone
        'check if map has been removed,  if so then update
        If TypeOf (e.obj) Is BeamDataObjects.bAppendix30BA4UplinkMap Then
            'if the map has been removed, then uncheck the menustrip...
            Me.toolShowMap.Checked = False
            objInit.blnShowMap = False
        End If

        ' Every beam-data change invalidates results, but only contour or service-area changes
        ' regenerate the map.
        UpdateResult(Nothing)

        If TypeOf (e.obj) Is BeamDataObjects.bContourData OrElse _
            TypeOf (e.obj) Is BeamDataObjects.bServiceAreaData Then
            UpdateMap()
        End If
    End Sub
#End Region

#Region "FreqPlot"
    ''' <summary>
    ''' Clicking a transponder picks the overlap with the other side that sorts first under
    ''' FreqOverlapDataSorterByBW, and then stores its frequency and assignment. Clicking an overlap
    ''' band takes its frequency but keeps the current assignment. Select Case compares exact types,
    ''' so a subclass of either type falls to Case Else and nothing changes. A Nothing selection
    ''' leaves NewFreq empty and also changes nothing.
    ''' </summary>
    Private Sub freqPlot_SelectedObjectChanged(sender As Object, e As ctrlFreqPlotViewer.SelectEventArgs) Handles freqPlot.SelectedObjectChanged
        Dim NewFreq As Single? = Nothing
        Dim assFreqData As AssignmentOverlapData = Nothing
        If e.obj IsNot Nothing Then
            Select Case e.obj.GetType
                Case GetType(ctrlFreqPlot.Transponder)
                    'determine if victim or interference transponder
                    Dim ctp As ctrlFreqPlot.Transponder = DirectCast(e.obj, ctrlFreqPlot.Transponder)
                    'check if vctp
                    If freqPlot.Data()(0).Data.Contains(ctp) Then
                        Dim lstAssignOvlp As New List(Of AssignmentOverlapData)
                        For Each freq As Frequency In objInit.currentData.iData.FreqData.Data
                            If ctp.Data.IsOverlap(freq) Then
                                Dim fovlp = ctp.Data.Intersect(freq)
                                lstAssignOvlp.Add(New AssignmentOverlapData(ctp.Data, freq, fovlp))
                            End If
                        Next
                        If lstAssignOvlp.Count > 0 Then
                            ' Example: a victim transponder overlapping two interferer frequencies
                            ' gives two entries; after sorting, only entry 0 is used. Its overlap
                            ' value in MHz becomes the analysed frequency.
                            lstAssignOvlp.Sort(New AssignmentOverlapData.FreqOverlapDataSorterByBW)
                            assFreqData = lstAssignOvlp(0)
                            NewFreq = CSng(lstAssignOvlp(0).overlap(Frequency.enumType.MHz))
                            Dim newBW As Single? = CSng(lstAssignOvlp(0).overlap.Bandwidth(Frequency.enumType.kHz))
                        End If
                    ElseIf freqPlot.Data()(1).Data.Contains(ctp) Then
                        Dim lstAssignOvlp As New List(Of AssignmentOverlapData)
                        For Each freq As Frequency In objInit.currentData.vData.FreqData.Data
                            If ctp.Data.IsOverlap(freq) Then
                                Dim fovlp = ctp.Data.Intersect(freq)
                                ' The arguments are swapped relative to the victim branch so that
                                ' AssignmentOverlapData always receives the victim frequency first
                                ' and the interferer frequency second.
                                lstAssignOvlp.Add(New AssignmentOverlapData(freq, ctp.Data, fovlp))
                            End If
                        Next
                        If lstAssignOvlp.Count > 0 Then
                            lstAssignOvlp.Sort(New AssignmentOverlapData.FreqOverlapDataSorterByBW)
                            assFreqData = lstAssignOvlp(0)
                            NewFreq = CSng(lstAssignOvlp(0).overlap(Frequency.enumType.MHz))
                            Dim newBW As Single? = CSng(lstAssignOvlp(0).overlap.Bandwidth(Frequency.enumType.kHz))
                        End If
                    End If
                Case GetType(ctrlFreqPlot.Overlap)
                    'if overlap, clicking on this entity
                    Dim covlp As ctrlFreqPlot.Overlap = DirectCast(e.obj, ctrlFreqPlot.Overlap)
                    NewFreq = CSng(covlp.Data(Frequency.enumType.MHz))
                    Dim newBW As Single? = CSng(covlp.Data.Bandwidth(Frequency.enumType.kHz))
                Case Else
                    Return
            End Select
        End If
        'if freq defined then update data values
        If NewFreq.HasValue Then
            ' Same undo order as the grid edits: snapshot and push, change, then re-baseline.
            prevData = objInit.currentData.Clone
            objInit.AddUndoOperation("Modify Analysed Frequency", prevData)

            ' The frequency is kept both as text and as a number, and both are set from the same
            ' value.
            objInit.currentData.vData.Freq = NewFreq.Value.ToString
            objInit.currentData.vData.Freq_Value = NewFreq.Value
            ' From an overlap-band click this stays Nothing, so the existing assignment is kept.
            If assFreqData IsNot Nothing Then
                objInit.currentData.assData = assFreqData
            End If
            prevData = objInit.currentData.Clone
            Me.pgInputVictim.Refresh()
            UpdateToolbar()
            ' Redrawing makes the highlight follow the new assignment.
            Call ShowFreqData(objInit.currentData, freqPlot)
            Call UpdateResult(Nothing)
            Call UpdateMap()
        End If
    End Sub
#End Region

#Region "Toolbar"
    Private Sub btnCompatibilityRefresh_Click(sender As Object, e As EventArgs) Handles btnCompatibilityRefresh.Click
        ' Re-runs full initialization with the same objInit.
        Call Me.Initialize(objInit)
    End Sub

    ''' <summary>
    ''' Mirrors the undo/redo availability and captions from objInit; it is called after each edit
    ''' so the buttons match the history.
    ''' </summary>
    Private Sub UpdateToolbar()
        toolUndo.Enabled = objInit.UndoEnabled
        toolUndo.Text = objInit.UndoText
        toolRedo.Enabled = objInit.RedoEnabled
        toolRedo.Text = objInit.RedoText
    End Sub

#End Region

#End Region

End Class
