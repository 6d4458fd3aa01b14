' Builds and maintains the Appendix 8 uplink form's beam-data tree, frequency plot and off-axis
' gain lookup, and routes its grid, viewer, plot and toolbar events. Edits in the victim or
' interferer property grids, the beam viewer or the frequency plot follow one pattern: record an
' undo snapshot from prevData, change objInit.currentData, refresh prevData to a fresh clone,
' update the toolbar, and recompute the result and map when the change requires it. The tree built
' by InitializeBeamData fixes the positions other methods rely on: Nodes(0) is the "Beam Data"
' folder and its Nodes(1) is the "Interferer Data" folder. The map and interferer test point nodes
' are added under or removed from that folder on demand. Undo, redo, reset, pane visibility, map,
' report and earth station location actions all pass through one toolbar handler.
Imports System.Drawing.Drawing2D
Imports System.Web.HttpUtility
Imports ZendaDor.Antenna_EarthStation
Imports ZendaDor.BeamDataObjects
Imports ZendaDor.Coordination.Appendix8
Imports ZendaDor.Coordination.CommonDataCache
Imports ZendaDor.Coordination.Data
Imports WeifenLuo.WinFormsUI.Docking

Partial Public Class frmAppendix8_Uplink
    Inherits frmDock
    Implements frmDockInterface

#Region "Properties Grid"
    ''' <summary>
    ''' Rebuilds the interferer test point node so that only one copy exists. The node goes under
    ''' the interferer service area node, so nothing is added when that node is absent.
    ''' </summary>
    Private Sub AddInterfererTestPoints()
        RemoveInterfererTestPoints()

        Dim nodeSA As TreeNode = Nothing
        ' Nodes(0).Nodes(1) is the "Interferer Data" folder created by InitializeBeamData.
        FindChildByType(cBeamDataViewer.treeData.Nodes(0).Nodes(1), GetType(bServiceAreaData), nodeSA)
        If nodeSA IsNot Nothing Then
            objInit.currentData.iTP.AllowRemove = False
            objInit.currentData.iTP.DiagramName = "Interferer Test Points"
            objInit.currentData.iTP.DiagramColor = Color.Red
            ' The reference situation flag is set only when the victim notice belongs to the AP30B
            ' plan.
            objInit.currentData.iTP.blnShowRefSitSE = objInit.currentData.vData.Notice.PlanID = FilingData.NoticeData.typPlanID.AP30B
            ' The node is inserted at index 0, so it comes before the ES location node, the same
            ' order InitializeBeamData uses.
            nodeSA.Nodes.Insert(0, objInit.currentData.iTP.ToNode(cBeamDataViewer))

            cBeamDataViewer.RefreshDisplay(False)
        End If
    End Sub

    ''' <summary>
    ''' Looks for a node of type bEarthStationList under the interferer folder and removes it. The
    ''' display is redrawn only when such a node was found.
    ''' </summary>
    Private Sub RemoveInterfererTestPoints()
        Dim nodeTP As TreeNode = Nothing
        FindChildByType(cBeamDataViewer.treeData.Nodes(0).Nodes(1), GetType(bEarthStationList), nodeTP)
        If nodeTP IsNot Nothing Then
            nodeTP.Remove()
            cBeamDataViewer.RefreshDisplay(False)
        End If
    End Sub

    ''' <summary>
    ''' Replaces any existing map node with a newly generated bAppendix8UplinkMap built from the
    ''' current data.
    ''' </summary>
    Private Sub AddMap()
        RemoveMap()

        Dim newMap As New bAppendix8UplinkMap(objInit.currentData)
        ' When GenerateMap fails, the Show Map button is unchecked. The map flag saved below then
        ' records that no map is shown.
        If newMap.GenerateMap Then
            Dim nodeMap As TreeNode = newMap.ToNode(cBeamDataViewer)
            Dim nodeSA As TreeNode = Nothing
            FindChildByType(cBeamDataViewer.treeData.Nodes(0).Nodes(1), GetType(bServiceAreaData), nodeSA)
            If nodeSA IsNot Nothing Then
                nodeSA.Nodes.Add(nodeMap)

                ' Selects the new map node and scrolls it into view so that the map is the item in
                ' focus.
                nodeMap.TreeView.SelectedNode = nodeMap
                nodeMap.EnsureVisible()
            End If
        Else
            toolShowMap.Checked = False
        End If
        ' Keeps the persisted show-map flag equal to the button state on both the success and
        ' failure paths.
        objInit.blnShowMap = Me.toolShowMap.Checked
    End Sub

    Private Sub RemoveMap()
        Dim nodeMap As TreeNode = Nothing
        FindChildByType(cBeamDataViewer.treeData.Nodes(0).Nodes(1), GetType(bAppendix8UplinkMap), nodeMap)
        If nodeMap IsNot Nothing Then
            nodeMap.Remove()
            cBeamDataViewer.RefreshDisplay(False)
        End If
        ' The flag is synced whether or not a map node existed, so the toolbar click that led here
        ' is always saved.
        objInit.blnShowMap = Me.toolShowMap.Checked
    End Sub

    ''' <summary>
    ''' Passes the grid item to the victim data so that it can track the selected property. A
    ''' Nothing argument clears that selection. The grid is then refreshed without losing the user's
    ''' current row.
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
    ''' Redraws the frequency plot from scratch with two diagrams. Victim frequencies are added
    ''' first and become diagram 0, and interferer frequencies become diagram 1.
    ''' freqPlot_SelectedObjectChanged and the Overlap(0, 1, ...) call below both depend on that
    ''' order.
    ''' </summary>
    Private Shared Sub ShowFreqData(ByVal obj As InputDataHolder, ByVal cFreqPlotViewer As ctrlFreqPlotViewer)
        cFreqPlotViewer.Clear()

        Dim lstVFreqs As New List(Of ctrlFreqPlot.Transponder)
        For Each freq As Frequency In obj.vData.FreqData.Data
            Dim newT As New ctrlFreqPlot.Transponder()
            newT.Direction = ITUAPI.GIMS.Direction.Uplink
            newT.Data = freq

            ' The victim frequency that matches the current assignment is filled light red, and
            ' every other frequency is filled grey. When there is no assignment, all frequencies
            ' are grey.
            If (obj.assData IsNot Nothing) AndAlso (freq.Equals(obj.assData.vFreq)) Then
                newT.brushFillColor = Color.FromArgb(255, 170, 170)
            Else
                newT.brushFillColor = Color.FromArgb(220, 220, 220)
            End If
            lstVFreqs.Add(newT)
        Next

        Dim newVFreqData As New ctrlFreqPlot.Diagram("Victim Frequency Data", lstVFreqs)

        Dim lstIFreqs As New List(Of ctrlFreqPlot.Transponder)
        For Each freq As Frequency In obj.iData.FreqData.Data
            Dim newT As New ctrlFreqPlot.Transponder()
            newT.Direction = ITUAPI.GIMS.Direction.Uplink
            newT.Data = freq

            ' Same highlighting rule for the interferer, comparing against the assignment's
            ' interferer frequency.
            If (obj.assData IsNot Nothing) AndAlso (freq.Equals(obj.assData.iFreq)) Then
                newT.brushFillColor = Color.FromArgb(255, 170, 170)
            Else
                newT.brushFillColor = Color.FromArgb(220, 220, 220)
            End If
            lstIFreqs.Add(newT)
        Next

        Dim newIFreqData As New ctrlFreqPlot.Diagram("Interferer Frequency Data", lstIFreqs)

        cFreqPlotViewer.AddData(newVFreqData)
        cFreqPlotViewer.AddData(newIFreqData)

        ' The overlap band is drawn between diagram 0 and diagram 1 only when there is an
        ' assignment and it has an overlap.
        If (obj.assData IsNot Nothing) AndAlso (obj.assData.overlap IsNot Nothing) Then
            With cFreqPlotViewer
                .Overlaps.Add(New ctrlFreqPlot.Overlap(0, 1, obj.assData.overlap))
            End With
        End If

        ' Resets the view after all data is added so that the view covers every diagram and
        ' overlap.
        cFreqPlotViewer.ResetView()
    End Sub

    ''' <summary>
    ''' Builds the whole beam-data tree from scratch. The structure is Beam Data &gt; Victim Data
    ''' &gt; victim gain contour, and Beam Data &gt; Interferer Data &gt; interferer service area
    ''' &gt; (test points, ES location). Existing tree nodes are discarded.
    ''' </summary>
    Private Shared Sub InitializeBeamData(ByVal obj As InputDataHolder, ByVal cViewer As ctrlBeamDataViewer)
        ' initialize the lists containing the base nodes for the data tree.
        Dim lstNodes As New List(Of TreeNode)

        ' all coordination objects must be found under a single base node.
        Dim folderBeamData As New bFolderData("Beam Data")
        Dim nodeBeamData As TreeNode = folderBeamData.ToNode(cViewer)

        ' folder level
        Dim folderVictimData As New bFolderData("Victim Data")
        Dim nodeVictimData As TreeNode = folderVictimData.ToNode(cViewer)

        ' The victim contour and interferer service area cannot be removed or undone from the
        ' viewer. Test points and the ES location can still be undone, but they also cannot be
        ' removed.
        obj.vCO.AllowUndoRedo = False
        obj.vCO.AllowRemove = False
        obj.vCO.DiagramName = "Victim Gain Contour"
        Dim nodeVCO As TreeNode = obj.vCO.ToNode(cViewer)
        nodeVictimData.Nodes.Add(nodeVCO)

        ' folder level
        Dim folderInterfererData As New bFolderData("Interferer Data")
        Dim nodeInterfererData As TreeNode = folderInterfererData.ToNode(cViewer)

        obj.iSA.AllowUndoRedo = False
        obj.iSA.AllowRemove = False
        obj.iSA.DiagramName = "Interferer Service Area"
        Dim nodeISA As TreeNode = obj.iSA.ToNode(cViewer)
        nodeInterfererData.Nodes.Add(nodeISA)

        obj.iTP.AllowRemove = False
        obj.iTP.DiagramName = "Interferer Test Points"
        obj.iTP.DiagramColor = Color.Red

        ' Test points are added only for interferer notices in the AP30, AP30A, AP30_A_R2 or AP30B
        ' plans. For any other plan, the service area holds only the ES location node.
        Select Case obj.iData.Notice.PlanID
            Case FilingData.NoticeData.typPlanID.AP30, FilingData.NoticeData.typPlanID.AP30A, FilingData.NoticeData.typPlanID.AP30_A_R2, FilingData.NoticeData.typPlanID.AP30B
                nodeISA.Nodes.Add(obj.iTP.ToNode(cViewer))
        End Select

        obj.iES.AllowRemove = False
        obj.iES.DiagramName = "Interferer ES Location"
        Dim nodeIESLoc As TreeNode = obj.iES.ToNode(cViewer)
        nodeISA.Nodes.Add(nodeIESLoc)

        nodeBeamData.Nodes.Add(nodeVictimData)
        nodeBeamData.Nodes.Add(nodeInterfererData)
        nodeBeamData.ExpandAll()

        lstNodes.Add(nodeBeamData)

        ' Finally we add to the beam data viewer the newly constructed beam viewer base/folder nodes
        cViewer.treeData.Nodes.Clear()
        ' The first root node is selected after the rebuild so that the viewer starts on the Beam
        ' Data folder.
        If lstNodes.Count > 0 Then
            cViewer.treeData.Nodes.AddRange(lstNodes.ToArray)
            cViewer.treeData.SelectedNode = cViewer.treeData.Nodes(0)
        End If
    End Sub

    ''' <summary>
    ''' Returns the earth station's gain at offaxisAngle, or Nothing with strError set when that
    ''' case has to be skipped. It tries the submitted pattern first, using either an interpolating
    ''' or a lookup gain object chosen by the flag, and falls back to the built-in AP8 default
    ''' pattern.
    ''' </summary>
    Private Shared Function Retrieve_OffAxisGain(ByVal data As DataCache, _
                                                 ByVal es As cAssociatedEarthStationData, _
                                                 ByVal offaxisAngle As Single, _
                                                 ByVal blnAssumptionUseESInterpolation As Boolean, _
                                                 ByRef strError As String) As Single?
        ' Without antenna data, neither the submitted pattern nor the default pattern can be used,
        ' because the default pattern needs GainMax.
        If es.CoAntenna Is Nothing Then
            strError = "No earth station data found, so this case has been ignored."
            Return Nothing
        End If

        If blnAssumptionUseESInterpolation Then
            ' The gain objects are cached per earth station in the data cache. Repeated calls for
            ' the same station reuse one object and its useDefaultPattern flag.
            Dim escache As ESInterpolateGain = data.lstESInterpolate.Find(es)
            If escache Is Nothing Then
                escache = New ESInterpolateGain(es)
                data.lstESInterpolate.Add(escache)
            End If

            If Not escache.useDefaultPattern Then
                Try
                    Return escache.Gain(offaxisAngle)
                Catch ex As Coordination.CoordinationException
                    strError = ex.Message
                    Return Nothing
                Catch ex As ITUAPI.APL.APLException
                    escache.useDefaultPattern = True
                Catch ex As Antenna_EarthStationException
                    escache.useDefaultPattern = True
                End Try
            End If
        Else
            ' Same caching and error handling as the interpolation branch, using the lookup cache
            ' instead.
            Dim escache As ESLookupGain = data.lstESLookup.Find(es)

            If escache Is Nothing Then
                escache = New ESLookupGain(es)
                data.lstESLookup.Add(escache)
            End If

            If Not escache.useDefaultPattern Then
                Try
                    Return escache.Gain(offaxisAngle)
                Catch ex As Coordination.CoordinationException
                    strError = ex.Message
                    Return Nothing
                Catch ex As ITUAPI.APL.APLException
                    escache.useDefaultPattern = True
                Catch ex As Antenna_EarthStationException
                    escache.useDefaultPattern = True
                End Try
            End If
        End If

        ' If Not specified or cannot find pattern, then we use built-in pattern
        Try
            ' Built-in AP8 default pattern scaled by the antenna's maximum gain. It is reached
            ' when the cached entry is already marked for the default pattern or when the
            ' submitted pattern has just failed.
            Dim antenna As New Antenna_EarthStation.BuiltIn(Antenna_EarthStation.BuiltIn.typAntenna.AP8_DEFAULT, _
                                                                es.CoAntenna.GainMax, _
                                                                Nothing, Nothing, Nothing)
            Return antenna.Gain(offaxisAngle)
        Catch ex As Antenna_EarthStationException
            strError = "Unable to retrieve earth station off axis gain either through submitted pattern or through the default pattern, error code: " & ex.Message & ", so this case has been ignored."
            Return Nothing
        End Try
    End Function
#End Region

#Region "Events"
    ''' <summary>
    ''' Clears both selections before the form closes so that the data holders do not keep
    ''' references to this form's grid items.
    ''' </summary>
    Private Sub frm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        UpdateSelectedVictim(Nothing)
        UpdateSelectedInterferer(Nothing)
    End Sub

#Region "Input Variable Data Form"
#Region "Victim Properties Grid"
    ''' <summary>
    ''' Entering the grid or moving the selection reports the current item. Leaving the grid clears
    ''' it.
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
    ''' Handles an edit to a victim property. prevData still holds the state from before this edit,
    ''' because the grid has already written the new value. That snapshot is therefore the undo
    ''' point, and prevData is re-cloned afterwards to serve as the undo point for the next edit.
    ''' </summary>
    Private Sub pgInputVictim_PropertyValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) Handles pgInputVictim.PropertyValueChanged
        If (TypeOf sender Is PropertyGrid) AndAlso _
            (TypeOf CType(sender, PropertyGrid).SelectedObject Is gInputDataVictim) Then
            Dim obj As gInputDataVictim = CType(CType(sender, PropertyGrid).SelectedObject, gInputDataVictim)
            If obj.ValidateUpdate(e) Then
                Dim strUndo As String = obj.UndoLabel(e.ChangedItem, "Modify")
                ' An empty label means the change is not recorded as an undoable step.
                If strUndo <> "" Then
                    objInit.AddUndoOperation(strUndo, prevData)
                End If

                Dim strField As String = e.ChangedItem.PropertyDescriptor.Name
                Dim strSubField As String = ""
                ' strSubField is the name of the parent property. It stays empty when the edited
                ' item is top-level.
                If (e.ChangedItem.Parent IsNot Nothing) AndAlso (e.ChangedItem.Parent.PropertyDescriptor IsNot Nothing) Then strSubField = e.ChangedItem.Parent.PropertyDescriptor.Name

                ' Only a top-level change to FreqData redraws the frequency plot. Edits to a
                ' single entry inside FreqData have a parent name and are skipped here.
                If (strSubField = "") AndAlso (strField = "FreqData") Then        ' a new frequency data was added
                    ShowFreqData(objInit.currentData, freqPlot)
                End If

                prevData = objInit.currentData.Clone
                pgInputVictim.Refresh()

                UpdateToolbar()

                ' Recomputes the compatibility result and the map only for properties that the
                ' data object reports as affecting them.
                If obj.RequiresUpdate(e.ChangedItem) Then       ' we need to refresh the compatibility result
                    UpdateResult(Nothing)
                    UpdateMap()
                End If
            End If
        End If
    End Sub
#End Region

#Region "Interferer Properties Grid"
    Private Sub pgInputInterferer_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pgInputInterferer.Enter
        UpdateSelectedInterferer(pgInputInterferer.SelectedGridItem)
    End Sub

    ''' <summary>
    ''' Also wired to the victim grid's Leave event, so leaving either grid clears the interferer
    ''' selection.
    ''' </summary>
    Private Sub pgInputInterferer_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles pgInputVictim.Leave, pgInputInterferer.Leave
        UpdateSelectedInterferer(Nothing)
    End Sub

    Private Sub pgInputInterferer_SelectedGridItemChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.SelectedGridItemChangedEventArgs) Handles pgInputInterferer.SelectedGridItemChanged
        UpdateSelectedInterferer(pgInputInterferer.SelectedGridItem)
    End Sub

    ''' <summary>
    ''' Follows the same undo, frequency-plot and update sequence as the victim handler, applied to
    ''' the interferer data.
    ''' </summary>
    Private Sub pgInputInterferer_PropertyValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) Handles pgInputInterferer.PropertyValueChanged
        If (TypeOf sender Is PropertyGrid) AndAlso _
            (TypeOf CType(sender, PropertyGrid).SelectedObject Is gInputDataInterferer) Then
            Dim obj As gInputDataInterferer = CType(CType(sender, PropertyGrid).SelectedObject, gInputDataInterferer)
            If obj.ValidateUpdate(e) Then
                Dim strUndo As String = obj.UndoLabel(e.ChangedItem, "Modify")
                If strUndo <> "" Then
                    objInit.AddUndoOperation(strUndo, prevData)
                End If
                Dim strField As String = e.ChangedItem.PropertyDescriptor.Name
                Dim strSubField As String = ""
                If (e.ChangedItem.Parent IsNot Nothing) AndAlso (e.ChangedItem.Parent.PropertyDescriptor IsNot Nothing) Then strSubField = e.ChangedItem.Parent.PropertyDescriptor.Name

                If (strSubField = "") AndAlso (strField = "FreqData") Then        ' a new frequency data was added
                    ShowFreqData(objInit.currentData, freqPlot)
                End If
                prevData = objInit.currentData.Clone

                pgInputInterferer.Refresh()

                UpdateToolbar()

                If obj.RequiresUpdate(e.ChangedItem) Then       ' we need to refresh the compatibility result
                    UpdateResult(Nothing)
                    UpdateMap()
                End If
            End If
        End If
    End Sub
#End Region
#End Region

#Region "the Beam Data Viewer"
    ''' <summary>
    ''' Takes a fresh snapshot of the current data before the viewer changes an object and stores it
    ''' as the undo point, using the change text supplied by the viewer.
    ''' </summary>
    Private Sub cBeamDataViewer_BeforeObjectChanged(ByVal sender As Object, ByVal e As ctrlBeamDataViewer.BeforeEventArgs) Handles cBeamDataViewer.BeforeObjectChanged
        prevData = objInit.currentData.Clone
        AddUndoOperation(e.strChange, prevData)
    End Sub

    ''' <summary>
    ''' Changes are ignored until the form is initialized. A change to the map object itself
    ''' unchecks Show Map, for example when the map node is removed from the viewer.
    ''' </summary>
    Private Sub cBeamDataViewer_AfterObjectChanged(ByVal sender As Object, ByVal e As ctrlBeamDataViewer.AfterEventArgs) Handles cBeamDataViewer.AfterObjectChanged
        If IsInitialized Then
            If (TypeOf e.obj Is bAppendix8UplinkMap) Then
                toolShowMap.Checked = False
                objInit.blnShowMap = False
            End If

            UpdateResult(Nothing)
            ' Only contour or service area changes regenerate the map. Every other change only
            ' recomputes the result.
            If (TypeOf e.obj Is bContourData) OrElse (TypeOf e.obj Is bServiceAreaData) Then
                UpdateMap()
            End If
        End If
    End Sub
#End Region

#Region "The Frequency Plot data viewer"
    ''' <summary>
    ''' Turns a click in the frequency plot into a new analysed frequency. Clicking a transponder
    ''' picks an overlap with the other side's frequencies, and clicking an overlap band uses that
    ''' band directly. Nothing changes when no overlap is found.
    ''' </summary>
    Private Sub freqPlot_SelectedObjectChanged(ByVal sender As Object, ByVal e As ctrlFreqPlotViewer.SelectEventArgs) Handles freqPlot.SelectedObjectChanged
        Dim sngFreq As Single? = Nothing
        Dim assOverlap As AssignmentOverlapData = Nothing

        If e.obj IsNot Nothing Then
            Select Case e.obj.GetType
                Case GetType(ctrlFreqPlot.Transponder)
                    ' Diagram 0 holds the victim frequencies, so the clicked entry is the victim
                    ' and each overlapping interferer frequency becomes a candidate pair.
                    If freqPlot.Data(0).Data.Contains(CType(e.obj, ctrlFreqPlot.Transponder)) Then
                        Dim lstFreq As New List(Of AssignmentOverlapData)
                        For Each freq As Frequency In objInit.currentData.iData.FreqData.Data
                            If CType(e.obj, ctrlFreqPlot.Transponder).Data.IsOverlap(freq) Then
                                Dim ovrlp As Frequency = CType(e.obj, ctrlFreqPlot.Transponder).Data.Intersect(freq)
                                lstFreq.Add(New AssignmentOverlapData(CType(e.obj, ctrlFreqPlot.Transponder).Data, freq, ovrlp))
                            End If
                        Next
                        If lstFreq.Count > 0 Then
                            ' When several interferer frequencies overlap, the candidates are
                            ' sorted with the assigned sorter and the first one is used. sngFreq
                            ' is that overlap converted to MHz.
                            lstFreq.Sort(New AssignmentOverlapData.FreqOverlapDataSorterByAssigned)
                            assOverlap = lstFreq(0)

                            sngFreq = lstFreq(0).overlap(Frequency.enumType.MHz)
                            Dim BW As Single? = lstFreq(0).overlap.Bandwidth(Frequency.enumType.kHz)
                        End If
                    ElseIf freqPlot.Data(1).Data.Contains(CType(e.obj, ctrlFreqPlot.Transponder)) Then
                        Dim lstFreq As New List(Of AssignmentOverlapData)
                        For Each freq As Frequency In objInit.currentData.vData.FreqData.Data
                            If CType(e.obj, ctrlFreqPlot.Transponder).Data.IsOverlap(freq) Then
                                Dim ovrlp As Frequency = CType(e.obj, ctrlFreqPlot.Transponder).Data.Intersect(freq)
                                lstFreq.Add(New AssignmentOverlapData(freq, CType(e.obj, ctrlFreqPlot.Transponder).Data, ovrlp))
                            End If
                        Next
                        If lstFreq.Count > 0 Then
                            lstFreq.Sort(New AssignmentOverlapData.FreqOverlapDataSorterByAssigned)
                            assOverlap = lstFreq(0)

                            sngFreq = lstFreq(0).overlap(Frequency.enumType.MHz)
                            Dim BW As Single? = lstFreq(0).overlap.Bandwidth(Frequency.enumType.kHz)
                        End If
                    End If
                Case GetType(ctrlFreqPlot.Overlap)
                    ' An overlap band gives only a frequency and no assignment, so the stored
                    ' assignment is left unchanged below.
                    sngFreq = CType(e.obj, ctrlFreqPlot.Overlap).Data(Frequency.enumType.MHz)
                    Dim BW As Single? = CType(e.obj, ctrlFreqPlot.Overlap).Data.Bandwidth(Frequency.enumType.kHz)
            End Select
        End If

        If sngFreq IsNot Nothing Then
            ' Records an undo point, applies the new frequency and assignment, redraws the plot
            ' with the new highlighting, and then refreshes prevData, the toolbar, the result and
            ' the map.
            prevData = objInit.currentData.Clone
            objInit.AddUndoOperation("Modify Analysed Frequency", prevData)

            objInit.currentData.vData.Freq = sngFreq.ToString
            objInit.currentData.vData.Freq_Value = sngFreq

            If assOverlap IsNot Nothing Then objInit.currentData.assData = assOverlap
            pgInputVictim.Refresh()

            ShowFreqData(objInit.currentData, freqPlot)
            prevData = objInit.currentData.Clone
            UpdateToolbar()
            UpdateResult(Nothing)
            UpdateMap()
        End If
    End Sub
#End Region

#Region "Compatibility Data"
    Private Sub btnCompatibilityRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCompatibilityRefresh.Click
        ' Re-runs the full form initialization with the same init object so that the compatibility
        ' data is rebuilt.
        Initialize(objInit)
    End Sub
#End Region

#End Region

#Region "ToolBar and Menu"
    ''' <summary>
    ''' Mirrors the undo and redo availability and labels held by the init object.
    ''' </summary>
    Private Sub UpdateToolbar()
        Me.toolUndo.Enabled = objInit.UndoEnabled
        Me.toolUndo.Text = objInit.UndoText
        Me.toolRedo.Enabled = objInit.RedoEnabled
        Me.toolRedo.Text = objInit.RedoText
    End Sub

    ''' <summary>
    ''' Dispatches every toolbar button, split button and menu item by the sender's type and name.
    ''' </summary>
    Private Sub tool_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
                     Handles toolReset.Click, toolUndo.Click, toolRedo.Click, _
                     toolShowInput.Click, toolShowResult.Click, _
                     toolShowBeam.Click, toolShowFreq.Click, toolUsePolarisation.Click, _
                     mnuWorstCaseESLocation.Click, mnuBestCaseESLocation.Click, _
                     toolShowMap.Click, toolMapAutoUpdate.Click, _
                     toolReport.ButtonClick, mnuReportDefault.Click, mnuReportCustom.Click, _
                     mnuWorstCaseESLocationTP.Click, mnuBestCaseESLocationTP.Click
        If TypeOf sender Is ToolStripButton Then
            Select Case CType(sender, ToolStripButton).Name
                Case Me.toolReset.Name              ' Reset All Fields
                    ' Pushes the current state as the undo point before replacing the current data
                    ' with a clone of the original. Cloning keeps later edits from touching
                    ' origData.
                    AddUndoOperation("Reset to source data", objInit.currentData.Clone)

                    objInit.currentData = objInit.origData.Clone
                    DisplayData()
                    UpdateMap()     ' update the map
                Case Me.toolUndo.Name               ' Undo
                    ' PerformUndo receives a clone of the current data. Its result is applied only
                    ' when it is an InputDataHolder, and the display is refreshed either way.
                    Dim dataPrevious As Object = objInit.PerformUndo(objInit.currentData.Clone)
                    If TypeOf dataPrevious Is InputDataHolder Then
                        objInit.currentData = CType(dataPrevious, InputDataHolder)
                    End If
                    DisplayData()
                    UpdateMap()     ' update the map
                Case Me.toolRedo.Name               ' Redo
                    Dim dataPrevious As Object = objInit.PerformRedo(objInit.currentData.Clone)
                    If TypeOf dataPrevious Is InputDataHolder Then
                        objInit.currentData = CType(dataPrevious, InputDataHolder)
                    End If
                    DisplayData()
                    UpdateMap()     ' update the map
                Case Me.toolShowInput.Name  ' Show Input variable data
                    ' Each pane toggle collapses its own panel and collapses the parent side when
                    ' both of that side's panels are off. For example, with Input off and Result
                    ' off, splitMain.Panel1 collapses. With all four panes off, splitMain is
                    ' hidden, because a SplitContainer cannot collapse both of its panels.
                    splitLeft.Panel1Collapsed = Not Me.toolShowInput.Checked
                    splitMain.Panel1Collapsed = (Not Me.toolShowInput.Checked) AndAlso (Not Me.toolShowResult.Checked)
                    splitMain.Visible = (Me.toolShowInput.Checked) OrElse (Me.toolShowResult.Checked) OrElse (Me.toolShowBeam.Checked) OrElse (Me.toolShowFreq.Checked)
                    objInit.blnShowInput = Me.toolShowInput.Checked
                Case Me.toolShowResult.Name     ' Show Compatibility Data
                    splitLeft.Panel2Collapsed = Not Me.toolShowResult.Checked
                    splitMain.Panel1Collapsed = (Not Me.toolShowInput.Checked) AndAlso (Not Me.toolShowResult.Checked)
                    splitMain.Visible = (Me.toolShowInput.Checked) OrElse (Me.toolShowResult.Checked) OrElse (Me.toolShowBeam.Checked) OrElse (Me.toolShowFreq.Checked)
                    objInit.blnShowResult = Me.toolShowResult.Checked
                Case Me.toolShowBeam.Name       ' Show the beam data viewer
                    splitRight.Panel1Collapsed = Not Me.toolShowBeam.Checked
                    splitMain.Panel2Collapsed = (Not Me.toolShowBeam.Checked) AndAlso (Not Me.toolShowFreq.Checked)
                    splitMain.Visible = (Me.toolShowInput.Checked) OrElse (Me.toolShowResult.Checked) OrElse (Me.toolShowBeam.Checked) OrElse (Me.toolShowFreq.Checked)
                    objInit.blnShowBeam = Me.toolShowBeam.Checked
                Case Me.toolShowFreq.Name   ' Show the Frequency Selector Diagram
                    splitRight.Panel2Collapsed = Not Me.toolShowFreq.Checked
                    splitMain.Panel2Collapsed = (Not Me.toolShowBeam.Checked) AndAlso (Not Me.toolShowFreq.Checked)
                    splitMain.Visible = (Me.toolShowInput.Checked) OrElse (Me.toolShowResult.Checked) OrElse (Me.toolShowBeam.Checked) OrElse (Me.toolShowFreq.Checked)
                    objInit.blnShowFreq = Me.toolShowFreq.Checked
                Case Me.toolUsePolarisation.Name
                    ' Polarisation changes the calculation, so the result and map are recomputed.
                    objInit.currentData.blnUsePolarisation = Me.toolUsePolarisation.Checked
                    UpdateResult(Nothing)
                    UpdateMap()
                Case Me.toolShowMap.Name        ' Show the Map
                    If Me.toolShowMap.Checked Then
                        AddMap()
                    Else
                        RemoveMap()
                    End If
                Case Me.toolMapAutoUpdate.Name  ' Map Auto Update
                    objInit.blnMapAutoUpdate = Me.toolMapAutoUpdate.Checked
                    UpdateMap()
            End Select
        ElseIf TypeOf sender Is ToolStripSplitButton Then
            Select Case CType(sender, ToolStripSplitButton).Name
                Case Me.toolReport.Name
                    ' Clicking the button part of the split button forwards to the default report
                    ' item. That item is a ToolStripMenuItem, so the call is handled by the third
                    ' branch.
                    tool_Click(Me.mnuReportDefault, Nothing)
            End Select
        ElseIf TypeOf sender Is ToolStripMenuItem Then
            Select Case CType(sender, ToolStripMenuItem).Name
                Case Me.mnuWorstCaseESLocation.Name ' Find ES location with worse compatibility
                    ' The first argument selects worst (True) or best (False) case. The second
                    ' argument selects test-point mode.
                    FindESLocation(True, False)
                Case Me.mnuWorstCaseESLocationTP.Name
                    FindESLocation(True, True)
                Case Me.mnuBestCaseESLocation.Name ' Find ES location with better compatibility
                    FindESLocation(False, False)
                Case Me.mnuBestCaseESLocationTP.Name ' Find ES location with better compatibility
                    FindESLocation(False, True)
                Case Me.mnuReportDefault.Name       ' default report
                    Dim reportDefault As IO.FileInfo = Main.REPORT_AP8UP
                    If reportDefault.Exists Then
                        ' An empty link from ConstructReport means nothing is opened.
                        Dim link As String = Main.ConstructReport(Me.ParentForm, reportDefault.FullName, ConstructLocalVariables(objInit.currentData, cBeamDataViewer, Nothing), "", Nothing)
                        If link <> "" Then
                            If TypeOf Me Is frmDock Then Main.OpenLink(Me, link)
                        End If
                    Else
                        ' The second button, "Contact Support", opens a support request containing
                        ' the error code and the path that was checked.
                        If Main.MessageBox(Me, "frmAppendix8_Uplink.tool_Click.mnuReportDefault.PathNotFound", _
                                           "Default Report Not Found", _
                                           frmMessage.enumMessage.typExclamation, _
                                           "The default report for an Appendix8 Uplink Analysis was not found. " & _
                                           "Please contact support to help you solve this issue.", _
                                           frmMessage.enumButton.Button1, "Cancel", "Contact Support", "", "", False) = frmMessage.enumButton.Button2 Then
                            Dim strSubject As String = "ZendaDor Support Request"
                            Dim strBody As String = "Error Message: frmAppendix8_Uplink.tool_Click.mnuReportDefault.PathNotFound. " & _
                                                    "Examined Path: " & reportDefault.FullName
                            Main.ContactSupport(strSubject, strBody)
                        End If
                    End If
                Case Me.mnuReportCustom.Name        ' custom report
                    Dim stPath As String = ""
                    ' A custom report is built only when the user picks an existing RTF template.
                    ' Cancelling, or choosing a missing file, does nothing.
                    If Main.OpenFileDialog(stPath, Nothing, "Appendix8 Uplink Analysis Template", "Rich Text File (*.rtf)|*.rtf") Then
                        Dim reportFile As New IO.FileInfo(stPath)
                        If reportFile.Exists Then
                            Dim link As String = Main.ConstructReport(Me.ParentForm, stPath, ConstructLocalVariables(objInit.currentData, cBeamDataViewer, Nothing), "", Nothing)
                            If link <> "" Then
                                If TypeOf Me Is frmDock Then Main.OpenLink(Me, link)
                            End If
                        End If
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Refreshes the ES location menu each time it opens. The service-area items need a service
    ''' area. The test-point items are shown only when interferer test points apply, and they are
    ''' enabled only when at least one test point exists.
    ''' </summary>
    Private Sub toolFindESLocation_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles toolFindESLocation.DropDownOpening
        Dim blnInterfererTP As Boolean = NeedInterfererTestPoints(objInit.currentData)
        Dim blnTP As Boolean = (objInit.currentData.iTP IsNot Nothing) AndAlso (objInit.currentData.iTP.Data IsNot Nothing) AndAlso (objInit.currentData.iTP.Data.Count > 0)
        Dim blnSA As Boolean = (objInit.currentData.iSA IsNot Nothing) AndAlso (objInit.currentData.iSA.SA IsNot Nothing)

        Me.mnuBestCaseESLocation.Enabled = blnSA
        Me.mnuWorstCaseESLocation.Enabled = blnSA

        Me.mnuBestCaseESLocationTP.Visible = blnInterfererTP
        Me.mnuWorstCaseESLocationTP.Visible = blnInterfererTP

        Me.mnuBestCaseESLocationTP.Enabled = blnTP
        Me.mnuWorstCaseESLocationTP.Enabled = blnTP
    End Sub
#End Region


End Class
