' Wires the uplink coordination form's beam-data tree, frequency plot and the victim and
' interferer property grids to the shared input held in objInit.currentData. Edits from any of
' these sources follow the same path: take an undo snapshot from prevData, apply the change,
' re-clone prevData, refresh the toolbar, then rerun UpdateResult and, when needed, UpdateMap. The
' frequency plot always holds the victim diagram at index 0 and the interferer diagram at index 1,
' and the selection handlers rely on that order. The off-axis gain lookup caches one gain object
' per earth station in the DataCache and falls back to a default pattern when the submitted one
' fails.
Imports GlobalCacheData = ZendaDor.CacheData
Imports ZendaDor.Coordination.Data
Imports ZendaDor.Coordination.CommonDataCache
Imports System.ComponentModel
Imports ZendaDor.BeamDataObjects
Imports ZendaDor.Coordination.CI

Partial Public Class frmCI_Uplink
    Inherits frmDock

    ''' <summary>
    ''' Removes the victim or interferer map node from the beam tree, then copies the matching
    ''' toolbar toggle into objInit so the stored flag follows the button rather than whether a node
    ''' was actually found.
    ''' </summary>
    Private Sub RemoveMap(ByVal blnVictim As Boolean)
        Dim objChild As TreeNode = Nothing

        ' Child 0 under the root is the victim folder and child 1 is the interferer folder,
        ' because InitializeBeamData adds them in that order.
        If blnVictim Then
            GlobalRoutines.FindChildByType(cBeamDataViewer.treeData.Nodes(0).Nodes(0), GetType(bCIUplinkMap), objChild)
        Else
            GlobalRoutines.FindChildByType(cBeamDataViewer.treeData.Nodes(0).Nodes(1), GetType(bCIUplinkMap), objChild)
        End If

        ' objChild stays Nothing unless the search sets it, so the viewer is redrawn only when a
        ' node was really removed.
        If objChild IsNot Nothing Then
            objChild.Remove()
            cBeamDataViewer.RefreshDisplay(False)
        End If

        If blnVictim Then
            objInit.blnShowMapV = toolShowMapV.Checked
        Else
            objInit.blnShowMapI = toolShowMapI.Checked
        End If
    End Sub

    ''' <summary>
    ''' Passes the grid's current item to the victim data and keeps it selected through the refresh;
    ''' Nothing clears the selection.
    ''' </summary>
    Private Sub UpdateSelectedVictim(ByVal obj As GridItem)
        objInit.currentData.vData.UpdateSelected(obj)
        pgInputVictim.RefreshKeepSelection(obj)
    End Sub

    Private Sub UpdateSelectedInterferer(ByVal obj As GridItem)
        objInit.currentData.iData.UpdateSelected(obj)
        pgInputInterferer.RefreshKeepSelection(obj)
    End Sub

    ''' <summary>
    ''' The outer split shows its left side when Input or Result is ticked and its right side when
    ''' Beam or Freq is ticked. For example, ticking only Input and Freq collapses splitLeft.Panel2
    ''' and splitRight.Panel1. With nothing ticked, the whole splitter is hidden.
    ''' </summary>
    Private Sub UpdateDisplay()
        splitMain.Panel1Collapsed = (Not mnuShowInput.Checked) AndAlso (Not mnuShowResult.Checked)
        splitMain.Panel2Collapsed = (Not mnuShowBeam.Checked) AndAlso (Not mnuShowFreq.Checked)
        splitLeft.Panel1Collapsed = Not mnuShowInput.Checked
        splitLeft.Panel2Collapsed = Not mnuShowResult.Checked
        splitRight.Panel1Collapsed = Not mnuShowBeam.Checked
        splitRight.Panel2Collapsed = Not mnuShowFreq.Checked
        splitMain.Visible = mnuShowInput.Checked OrElse mnuShowResult.Checked OrElse mnuShowBeam.Checked OrElse mnuShowFreq.Checked
    End Sub

    ''' <summary>
    ''' Rebuilds the viewer tree from scratch as Beam Data &gt; Victim Data and Interferer Data,
    ''' each holding its service area, with test points and the ES location under that service area.
    ''' The victim side also gets a gain contour. Existing nodes are cleared, and the root is
    ''' selected afterwards.
    ''' </summary>
    Private Shared Sub InitializeBeamData(ByVal obj As InputDataHolder, ByVal cViewer As ctrlBeamDataViewer)
        Dim cNodeList As New List(Of TreeNode)
        Dim cFolderBeamData As New bFolderData("Beam Data")
        Dim cNodeBeamData As TreeNode = cFolderBeamData.ToNode(cViewer)
        Dim cFolderVictimData As New bFolderData("Victim Data")
        Dim cNodeVictimData As TreeNode = cFolderVictimData.ToNode(cViewer)
        ' The contour and service areas are locked against removal and undo/redo in the viewer, so
        ' users cannot delete these fixed entries.
        obj.vCO.AllowUndoRedo = False
        obj.vCO.AllowRemove = False
        obj.vCO.DiagramName = "Victim Gain Contour"
        obj.vCO.DiagramColor = Color.DarkGreen
        Dim cVictimGainContour As TreeNode = obj.vCO.ToNode(cViewer)
        cNodeVictimData.Nodes.Add(cVictimGainContour)
        obj.vSA.AllowUndoRedo = False
        obj.vSA.AllowRemove = False
        obj.vSA.DiagramName = "Victim Service Area"
        obj.vSA.DiagramColor = Color.Green
        Dim cVictimServiceArea As TreeNode = obj.vSA.ToNode(cViewer)
        cNodeVictimData.Nodes.Add(cVictimServiceArea)
        obj.vTP.AllowRemove = False
        obj.vTP.DiagramName = "Victim Test Points"
        ' Test-point nodes are added only for the AP30, AP30A, AP30_A_R2 and AP30B plan IDs; for
        ' any other plan, the ES location is the only child of the service area.
        Select Case obj.vData.Notice.PlanID
            Case FilingData.NoticeData.typPlanID.AP30, FilingData.NoticeData.typPlanID.AP30A, FilingData.NoticeData.typPlanID.AP30_A_R2, FilingData.NoticeData.typPlanID.AP30B
                cVictimServiceArea.Nodes.Add(obj.vTP.ToNode(cViewer))
        End Select
        obj.vES.AllowRemove = False
        obj.vES.DiagramName = "Victim ES Location"
        Dim cVictimES As TreeNode = obj.vES.ToNode(cViewer)
        cVictimServiceArea.Nodes.Add(cVictimES)
        Dim cFolderInterfererData As New bFolderData("Interferer Data")
        Dim cNodeInterfererData = cFolderInterfererData.ToNode(cViewer)
        obj.iSA.AllowUndoRedo = False
        obj.iSA.AllowRemove = False
        obj.iSA.DiagramName = "Interferer Service Area"
        obj.iSA.DiagramColor = Color.Orange
        Dim cInterfererServiceArea As TreeNode = obj.iSA.ToNode(cViewer)
        cNodeInterfererData.Nodes.Add(cInterfererServiceArea)
        obj.iTP.AllowRemove = False
        obj.iTP.DiagramName = "Interferer Test Points"
        obj.iTP.DiagramColor = Color.Red
        Select Case obj.iData.Notice.PlanID
            Case FilingData.NoticeData.typPlanID.AP30, FilingData.NoticeData.typPlanID.AP30A, FilingData.NoticeData.typPlanID.AP30_A_R2, FilingData.NoticeData.typPlanID.AP30B
                cInterfererServiceArea.Nodes.Add(obj.iTP.ToNode(cViewer))
        End Select
        obj.iES.AllowRemove = False
        obj.iES.DiagramName = "Interferer ES Location"
        Dim cInterfererES As TreeNode = obj.iES.ToNode(cViewer)
        cInterfererServiceArea.Nodes.Add(cInterfererES)

        ' The victim folder goes in before the interferer folder, and RemoveMap depends on that
        ' index order.
        cNodeBeamData.Nodes.Add(cNodeVictimData)
        cNodeBeamData.Nodes.Add(cNodeInterfererData)
        cNodeBeamData.ExpandAll()
        cNodeList.Add(cNodeBeamData)

        With cViewer.treeData
            .Nodes.Clear()
            If cNodeList.Count > 0 Then
                .Nodes.AddRange(cNodeList.ToArray)
                .SelectedNode = .Nodes(0)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Clears the plot and redraws both diagrams, victim first and interferer second. The
    ''' Overlap(0, 1, ...) entry and freqPlot_SelectedObjectChanged refer to the diagrams by those
    ''' indexes.
    ''' </summary>
    Private Shared Sub ShowFreqData(ByVal obj As InputDataHolder, ByVal cFreqPlotViewer As ctrlFreqPlotViewer)
        cFreqPlotViewer.Clear()

        Dim lstTransponderVictim As New List(Of ctrlFreqPlot.Transponder)
        For Each fData As Frequency In obj.vData.FreqData.Data
            Dim cTransponder As New ctrlFreqPlot.Transponder
            cTransponder.Direction = ITUAPI.GIMS.Direction.Uplink
            cTransponder.Data = fData
            ' A transponder whose frequency equals the currently analysed assignment is filled
            ' pink, and all others are grey; with no assData, everything is grey.
            If obj.assData IsNot Nothing AndAlso fData.Equals(obj.assData.vFreq) Then
                cTransponder.brushFillColor = Color.FromArgb(255, 170, 170)
            Else
                cTransponder.brushFillColor = Color.FromArgb(220, 220, 220)
            End If
            lstTransponderVictim.Add(cTransponder)
        Next
        Dim cDiagramVictim As New ctrlFreqPlot.Diagram("Victim Frequency Data", lstTransponderVictim)

        Dim lstTransponderInterferer As New List(Of ctrlFreqPlot.Transponder)
        For Each fData As Frequency In obj.iData.FreqData.Data
            Dim cTransponder As New ctrlFreqPlot.Transponder
            cTransponder.Direction = ITUAPI.GIMS.Direction.Uplink
            cTransponder.Data = fData
            If obj.assData IsNot Nothing AndAlso fData.Equals(obj.assData.iFreq) Then
                cTransponder.brushFillColor = Color.FromArgb(255, 170, 170)
            Else
                cTransponder.brushFillColor = Color.FromArgb(220, 220, 220)
            End If
            lstTransponderInterferer.Add(cTransponder)
        Next
        Dim cDiagramInterferer As New ctrlFreqPlot.Diagram("Interferer Frequency Data", lstTransponderInterferer)

        cFreqPlotViewer.AddData(cDiagramVictim)
        cFreqPlotViewer.AddData(cDiagramInterferer)
        ' The overlap band is drawn only when both an assignment and its overlap exist.
        If obj.assData IsNot Nothing AndAlso obj.assData.overlap IsNot Nothing Then cFreqPlotViewer.Overlaps().Add(New ctrlFreqPlot.Overlap(0, 1, obj.assData.overlap))
        cFreqPlotViewer.ResetView()
    End Sub

    ''' <summary>
    ''' Returns the earth station's off-axis gain at the given angle, or Nothing with strError set.
    ''' A per-station gain object is fetched from or added to the cache list chosen by
    ''' blnAssumptionUseESInterpolation. If the submitted pattern throws an APL or antenna
    ''' exception, useDefaultPattern is set on that cached object, so later calls for the same
    ''' station go straight to the built-in default. strError is left untouched on success.
    ''' </summary>
    Private Shared Function Retrieve_OffAxisGain(ByVal data As DataCache, ByVal es As cAssociatedEarthStationData, ByVal offaxisAngle As Single, ByVal blnAssumptionUseESInterpolation As Boolean, ByRef strError As String) As Single?
        ' Without CoAntenna there is no GainMax for the default pattern either, so the case is
        ' dropped at once.
        If es.CoAntenna Is Nothing Then
            strError = "No earth station data found, so this case has been ignored."
            Return Nothing
        End If

        If blnAssumptionUseESInterpolation Then
            Dim esIntData As ESInterpolateGain = data.lstESInterpolate.Find(es)
            If esIntData Is Nothing Then
                esIntData = New ESInterpolateGain(es)
                data.lstESInterpolate.Add(esIntData)
            End If
            ' A CoordinationException ends the lookup with its message; it does not fall back to
            ' the default pattern.
            If esIntData.useDefaultPattern = False Then
                Try
                    Return esIntData.Gain(offaxisAngle)
                Catch exAppCoordination As Coordination.CoordinationException
                    strError = exAppCoordination.Message
                    Return Nothing
                Catch exAPL As ITUAPI.APL.APLException
                    esIntData.useDefaultPattern = True
                Catch exAn As Antenna_EarthStation.Antenna_EarthStationException
                    esIntData.useDefaultPattern = True
                End Try
            End If
        Else
            Dim esLookupData As ESLookupGain = data.lstESLookup.Find(es)
            If esLookupData Is Nothing Then
                esLookupData = New ESLookupGain(es)
                data.lstESLookup.Add(esLookupData)
            End If
            If esLookupData.useDefaultPattern = False Then
                Try
                    Return esLookupData.Gain(offaxisAngle)
                Catch exAppCoordination As Coordination.CoordinationException
                    strError = exAppCoordination.Message
                    Return Nothing
                Catch exAPL As ITUAPI.APL.APLException
                    esLookupData.useDefaultPattern = True
                Catch exAn As Antenna_EarthStation.Antenna_EarthStationException
                    esLookupData.useDefaultPattern = True
                End Try
            End If
        End If

        ' Reached when the submitted pattern is flagged as unusable, or has just failed. The AP8
        ' default is built from the antenna's maximum gain.
        Try
            Dim cDefaultPattern As New Antenna_EarthStation.BuiltIn(Antenna_EarthStation.BuiltIn.typAntenna.AP8_DEFAULT, es.CoAntenna.GainMax(), Nothing, Nothing, Nothing)
            Return cDefaultPattern.Gain(offaxisAngle)
        Catch exAn As Antenna_EarthStation.Antenna_EarthStationException
            strError = "Unable to retrieve earth station off axis gain either through submitted pattern or through the default pattern, error code: " & exAn.Message & ", so this case has been ignored."
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns True as soon as any constraint is enabled; Nothing, an empty list, or one with all
    ''' constraints disabled gives False.
    ''' </summary>
    Private Shared Function ConstraintsExist(ByVal objConstraints As Constraints) As Boolean
        If objConstraints IsNot Nothing AndAlso objConstraints.Count > 0 Then
            For Each objConstraint As Constraint In objConstraints
                If objConstraint.blnEnabled Then Return True
            Next
        End If
        Return False
    End Function

    ''' <summary>
    ''' Clears the selection held in both data objects so nothing stays marked once the form closes.
    ''' </summary>
    Private Sub frm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        UpdateSelectedVictim(Nothing)
        UpdateSelectedInterferer(Nothing)
    End Sub

    ''' <summary>
    ''' Entering the grid or moving its selection pushes the item into the victim data, and leaving
    ''' it clears that item.
    ''' </summary>
    Private Sub pgInputVictim_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pgInputVictim.Enter
        UpdateSelectedVictim(pgInputVictim.SelectedGridItem)
    End Sub

    Private Sub pgInputVictim_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles pgInputVictim.Leave
        UpdateSelectedVictim(Nothing)
    End Sub

    Private Sub pgInputVictim_SelectedGridItemChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.SelectedGridItemChangedEventArgs) Handles pgInputVictim.SelectedGridItemChanged
        UpdateSelectedVictim(pgInputVictim.SelectedGridItem)
    End Sub

    ''' <summary>
    ''' Handles an edit in the victim grid. The undo entry stores prevData, which still holds the
    ''' state before this edit, because prevData is re-cloned only after each change has been
    ''' applied. The edited property is then dispatched on its parent's name: an empty parent means
    ''' a top-level property.
    ''' </summary>
    Private Sub pgInputVictim_PropertyValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) Handles pgInputVictim.PropertyValueChanged
        If Not (TypeOf (sender) Is PropertyGrid) Then Return
        If Not (TypeOf (CType(sender, PropertyGrid).SelectedObject) Is gInputDataVictim) Then Return

        Dim v As gInputDataVictim = CType(CType(sender, PropertyGrid).SelectedObject, gInputDataVictim)
        'Return False to reject value
        If Not v.ValidateUpdate(e) Then Return

        'Add undoRedo operation
        Dim strUndoLabel As String = v.UndoLabel(e.ChangedItem, "Modify")
        ' An empty label means the property is not tracked for undo.
        If strUndoLabel <> "" Then objInit.AddUndoOperation(strUndoLabel, prevData)

        Dim strPropName As String = e.ChangedItem.PropertyDescriptor.Name
        Dim strPGParent As String = ""

        'If the property belongs to a class track parent property name
        If e.ChangedItem.Parent IsNot Nothing AndAlso e.ChangedItem.Parent.PropertyDescriptor IsNot Nothing Then
            strPGParent = e.ChangedItem.Parent.PropertyDescriptor.Name
        End If

        ' Notice.PlanID rebuilds the victim test points, a change under Emiss rebalances power and
        ' PSD when they are locked, and a top-level FreqData change redraws the plot.
        Select Case strPGParent
            Case "Notice"
                Select Case strPropName
                    Case "PlanID"
                        'Update Selected Test Point
                        UpdateVictimTestPoints()
                End Select
            Case "Emiss"
                If objInit.blnLockPowerPSD Then
                    ' This reads the old Emiss from prevData, so it must run before prevData is
                    ' re-cloned below.
                    objInit.currentData.vData.Emiss.UpdateLockedPowerPSD(prevData.vData.Emiss, strPropName)
                End If
            Case ""
                Select Case strPropName
                    Case "FreqData"
                        'Update Display of frequencies
                        ShowFreqData(objInit.currentData, freqPlot)
                End Select
        End Select

        'Clone The Data for Undo/Redo
        prevData = objInit.currentData.Clone

        'Refresh Property Grid
        pgInputVictim.Refresh()
        ' Runs after prevData has been re-cloned, so the undo and redo captions already include
        ' this edit.
        UpdateToolbar()

        'Run new analysis if input changed
        If v.RequiresUpdate(e.ChangedItem) Then
            ' The analysis and map are rerun only for properties the grid object reports as
            ' affecting results.
            UpdateResult(Nothing)
            UpdateMap()
        End If
    End Sub

    Private Sub pgInputInterferer_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pgInputInterferer.Enter
        UpdateSelectedInterferer(pgInputInterferer.SelectedGridItem)
    End Sub

    Private Sub pgInputInterferer_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles pgInputVictim.Leave, pgInputInterferer.Leave
        UpdateSelectedInterferer(Nothing)
    End Sub

    Private Sub pgInputInterferer_SelectedGridItemChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.SelectedGridItemChangedEventArgs) Handles pgInputInterferer.SelectedGridItemChanged
        UpdateSelectedInterferer(pgInputInterferer.SelectedGridItem)
    End Sub

    ''' <summary>
    ''' Interferer counterpart of the victim grid handler. The only difference is that it has no
    ''' Notice/PlanID case, so a plan change here does not rebuild the test points.
    ''' </summary>
    Private Sub pgInputInterferer_PropertyValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) Handles pgInputInterferer.PropertyValueChanged
        If Not (TypeOf (sender) Is PropertyGrid) Then Return
        If Not (TypeOf (CType(sender, PropertyGrid).SelectedObject) Is gInputDataInterferer) Then Return

        Dim v As gInputDataInterferer = CType(CType(sender, PropertyGrid).SelectedObject, gInputDataInterferer)
        'Return False to reject value
        If Not v.ValidateUpdate(e) Then Return

        'Add undoRedo operation
        Dim strUndoLabel As String = v.UndoLabel(e.ChangedItem, "Modify")
        If strUndoLabel <> "" Then objInit.AddUndoOperation(strUndoLabel, prevData)

        Dim strPropName As String = e.ChangedItem.PropertyDescriptor.Name
        Dim strPGParent As String = ""

        'If the property belongs to a class track parent property name
        If e.ChangedItem.Parent IsNot Nothing AndAlso e.ChangedItem.Parent.PropertyDescriptor IsNot Nothing Then
            strPGParent = e.ChangedItem.Parent.PropertyDescriptor.Name
        End If

        Select Case strPGParent
            Case "Emiss"
                If objInit.blnLockPowerPSD Then
                    objInit.currentData.iData.Emiss.UpdateLockedPowerPSD(prevData.iData.Emiss, strPropName)
                End If
            Case ""
                Select Case strPropName
                    Case "FreqData"
                        'Show new list of frequencies
                        ShowFreqData(objInit.currentData, freqPlot)
                End Select
        End Select

        'Clone The Data for Undo/Redo
        prevData = objInit.currentData.Clone

        'Refresh Property Grid
        pgInputInterferer.Refresh()
        UpdateToolbar()

        'Run new analysis if input changed
        If v.RequiresUpdate(e.ChangedItem) Then
            UpdateResult(Nothing)
            UpdateMap()
        End If
    End Sub

    ''' <summary>
    ''' The snapshot is taken just before the viewer applies its change, so the undo entry holds the
    ''' state before the change.
    ''' </summary>
    Private Sub cBeamDataViewer_BeforeObjectChanged(ByVal sender As System.Object, ByVal e As ZendaDor.ctrlBeamDataViewer.BeforeEventArgs) Handles cBeamDataViewer.BeforeObjectChanged
        prevData = objInit.currentData.Clone
        AddUndoOperation(e.strChange, prevData)
    End Sub

    Private Sub cBeamDataViewer_AfterObjectChanged(ByVal sender As System.Object, ByVal e As ZendaDor.ctrlBeamDataViewer.AfterEventArgs) Handles cBeamDataViewer.AfterObjectChanged
        ' Ignores changes that come while the form is still being set up.
        If Not IsInitialized Then Return

        ' When a map node changes in the viewer, the matching toggle and stored flag are switched
        ' off so they match the tree.
        If TypeOf (e.obj) Is bCIUplinkMap Then
            If CType(e.obj, bCIUplinkMap).blnVictim Then
                toolShowMapV.Checked = False
                objInit.blnShowMapV = False
            Else
                toolShowMapI.Checked = False
                objInit.blnShowMapI = False
            End If
        End If

        UpdateResult(Nothing)

        ' The result is always recomputed, but the map is redrawn only for contour or service-area
        ' changes.
        If TypeOf (e.obj) Is bContourData OrElse TypeOf (e.obj) Is bServiceAreaData Then
            UpdateMap()
        End If
    End Sub

    ''' <summary>
    ''' Turns a click in the frequency plot into a new analysed frequency and overlap bandwidth.
    ''' Clicking a transponder pairs it with every overlapping frequency on the other side and keeps
    ''' the first entry after sorting. Clicking an overlap band uses that band directly.
    ''' </summary>
    Private Sub freqPlot_SelectedObjectChanged(ByVal sender As System.Object, ByVal e As ZendaDor.ctrlFreqPlotViewer.SelectEventArgs) Handles freqPlot.SelectedObjectChanged
        Dim fVal As Single? = Nothing
        Dim bwVal As Single? = Nothing
        Dim assOverlapData As AssignmentOverlapData = Nothing

        If e.obj IsNot Nothing Then
            ' Select Case compares exact runtime types, so only objects whose type is exactly
            ' Transponder or Overlap are handled.
            Select Case e.obj.GetType
                Case GetType(ctrlFreqPlot.Transponder)
                    Dim cTransponder As ctrlFreqPlot.Transponder = CType(e.obj, ctrlFreqPlot.Transponder)
                    ' Data()(0) is the victim diagram, so a victim transponder is checked against
                    ' each interferer frequency.
                    If freqPlot.Data()(0).Data.Contains(cTransponder) Then
                        Dim lstOverlap As New List(Of AssignmentOverlapData)
                        For Each frq As Frequency In objInit.currentData.iData.FreqData.Data
                            If cTransponder.Data.IsOverlap(frq) Then
                                Dim frqInt As Frequency = cTransponder.Data.Intersect(frq)
                                lstOverlap.Add(New AssignmentOverlapData(cTransponder.Data, frq, frqInt))
                            End If
                        Next
                        If lstOverlap.Count > 0 Then
                            ' The sorter decides which overlap is kept. fVal is then read in MHz
                            ' and bwVal in kHz; for example, a 36 MHz overlap gives a bwVal of
                            ' 36000.
                            lstOverlap.Sort(New AssignmentOverlapData.FreqOverlapDataSorterByBW)
                            assOverlapData = lstOverlap(0)
                            fVal = Convert.ToSingle(lstOverlap(0).overlap(Frequency.enumType.MHz))
                            bwVal = Convert.ToSingle(lstOverlap(0).overlap.Bandwidth(Frequency.enumType.kHz))
                        End If
                    ElseIf freqPlot.Data()(1).Data.Contains(cTransponder) Then
                        ' For an interferer transponder, the victim frequency is still passed
                        ' first, so assData keeps its victim and interferer roles.
                        Dim lstOverlap As New List(Of AssignmentOverlapData)
                        For Each frq As Frequency In objInit.currentData.vData.FreqData.Data
                            If cTransponder.Data.IsOverlap(frq) Then
                                Dim frqInt As Frequency = cTransponder.Data.Intersect(frq)
                                lstOverlap.Add(New AssignmentOverlapData(frq, cTransponder.Data, frqInt))
                            End If
                        Next
                        If lstOverlap.Count > 0 Then
                            lstOverlap.Sort(New AssignmentOverlapData.FreqOverlapDataSorterByBW)
                            assOverlapData = lstOverlap(0)
                            fVal = Convert.ToSingle(lstOverlap(0).overlap(Frequency.enumType.MHz))
                            bwVal = Convert.ToSingle(lstOverlap(0).overlap.Bandwidth(Frequency.enumType.kHz))
                        End If
                    End If
                ' Clicking an overlap band leaves assOverlapData as Nothing, so the current
                ' assData is kept.
                Case GetType(ctrlFreqPlot.Overlap)
                    fVal = Convert.ToSingle(CType(e.obj, ctrlFreqPlot.Overlap).Data(Frequency.enumType.MHz))
                    bwVal = Convert.ToSingle(CType(e.obj, ctrlFreqPlot.Overlap).Data.Bandwidth(Frequency.enumType.kHz))
            End Select
        End If

        ' Nothing changes unless a frequency was found, so a click on empty space or on a
        ' transponder with no overlap is ignored.
        If fVal.HasValue Then
            prevData = objInit.currentData.Clone
            objInit.AddUndoOperation("Modify Analysed Frequency", prevData)

            ' The values are written both as display strings and as numeric values.
            objInit.currentData.vData.Freq = fVal.Value.ToString
            objInit.currentData.vData.Freq_Value = fVal
            objInit.currentData.vData.OverlapBW = bwVal.Value.ToString
            objInit.currentData.vData.OverlapBW_Value = bwVal
            If assOverlapData IsNot Nothing Then
                objInit.currentData.assData = assOverlapData
            End If
            pgInputVictim.Refresh()

            ' The plot is redrawn so the highlight moves to the newly chosen assignment, then
            ' prevData is re-cloned for the next undo step.
            ShowFreqData(objInit.currentData, freqPlot)
            prevData = objInit.currentData.Clone
            UpdateToolbar()
            UpdateResult(Nothing)
            UpdateMap()
        End If
    End Sub

    ''' <summary>
    ''' Re-runs Initialize with the same objInit, rebuilding the views from its current data.
    ''' </summary>
    Private Sub btnCompatibilityRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCompatibilityRefresh.Click
        Initialize(objInit)
    End Sub

    ''' <summary>
    ''' Keeps the undo and redo buttons' state and captions in line with the undo stack; called
    ''' after every applied edit.
    ''' </summary>
    Private Sub UpdateToolbar()
        toolUndo.Enabled = objInit.UndoEnabled()
        toolUndo.Text = objInit.UndoText
        toolRedo.Enabled = objInit.RedoEnabled()
        toolRedo.Text = objInit.RedoText
    End Sub
End Class
