' Wires the Appendix 8 downlink analysis form's beam tree, frequency plot, property grids and
' toolbar to a shared InputDataHolder held in objInit.currentData. Edits from the grids, the beam
' viewer, the frequency plot or the toolbar change that holder, then redraw the affected views and
' call UpdateResult and UpdateMap. Undo relies on prevData holding a snapshot of the state before
' the next edit: each handler pushes prevData as the undo entry and then refreshes it with a new
' clone once the change is applied. InitializeBeamData builds the tree that the map and test point
' helpers later search: Beam Data holds Victim Data, which holds the victim service area, and that
' node holds the test point and earth station nodes. ShowFreqData always adds the victim diagram
' before the interferer diagram, and the plot selection handler relies on that order.
Imports ITUAPI.APL
Imports ZendaDor.BeamDataObjects
Imports ZendaDor.BeamDataObjects.GlobalRoutines
Imports ZendaDor.Coordination
Imports ZendaDor.Coordination.Appendix8
Imports ZendaDor.Coordination.CommonDataCache

Partial Public Class frmAppendix8_Downlink
    Inherits frmDock

#Region "Victim Test Points"
    ''' <summary>
    ''' Returns True for the AP30, AP30A, AP30_A_R2 and AP30B plans and False for any other plan.
    ''' This is the same plan list that InitializeBeamData uses to keep test points in the tree, so
    ''' the two lists must change together.
    ''' </summary>
    Private Function NeedVictimTestPoints(ByVal obj As InputDataHolder) As Boolean
        ' conditions for enabling test points control
        Select Case obj.vData.Notice.PlanID
            Case FilingData.NoticeData.typPlanID.AP30, FilingData.NoticeData.typPlanID.AP30A, FilingData.NoticeData.typPlanID.AP30_A_R2, FilingData.NoticeData.typPlanID.AP30B
                Return True
            Case Else
                Return False
        End Select
    End Function

    Private Sub AddVictimTestPoints()
        ' Removes the old node first, so that calling this again does not leave a second test
        ' point node in the tree.
        RemoveVictimTestPoints()

        Dim tn As TreeNode = Nothing
        ' Nodes(0).Nodes(0) is the Victim Data folder under the Beam Data root that
        ' InitializeBeamData built. The service area node found here becomes the parent of the
        ' test points.
        FindChildByType(cBeamDataViewer.treeData.Nodes(0).Nodes(0), GetType(bServiceAreaData), tn)
        If tn IsNot Nothing Then
            objInit.currentData.vTP.AllowRemove = False
            objInit.currentData.vTP.DiagramName = "Victim Test Points"
            ' The reference situation flag is set only for the AP30B plan. Every other plan clears
            ' it.
            objInit.currentData.vTP.blnShowRefSitSE = objInit.currentData.vData.Notice.PlanID = FilingData.NoticeData.typPlanID.AP30B

            ' Inserts at index 0, so the test points appear above the earth station node under the
            ' service area.
            tn.Nodes.Insert(0, objInit.currentData.vTP.ToNode(cBeamDataViewer))
            cBeamDataViewer.RefreshDisplay(False)
        End If
    End Sub

    Private Sub RemoveVictimTestPoints()
        Dim tn As TreeNode = Nothing
        ' Removes the first bEarthStationList node found under the Victim Data folder, then
        ' refreshes the viewer.
        FindChildByType(cBeamDataViewer.treeData.Nodes(0).Nodes(0), GetType(bEarthStationList), tn)
        If tn IsNot Nothing Then
            tn.Remove()
            cBeamDataViewer.RefreshDisplay(False)
        End If
    End Sub
#End Region

#Region "Map"
    Private Sub AddMap()
        ' Clears any existing map node first, so that only one map node hangs under the service
        ' area.
        RemoveMap()

        Dim obj As New bAppendix8DownlinkMap(objInit.currentData)
        ' If map generation fails, the map button is unchecked instead of adding a node. The
        ' blnShowMap assignment below then stores False.
        If obj.GenerateMap() Then
            Dim tn As TreeNode = obj.ToNode(cBeamDataViewer)
            Dim tnParent As TreeNode = Nothing
            FindChildByType(cBeamDataViewer.treeData.Nodes(0).Nodes(0), GetType(bServiceAreaData), tnParent)

            If tnParent IsNot Nothing Then
                tnParent.Nodes.Add(tn)
                ' Selects the new map node and scrolls it into view, so the viewer switches to the
                ' map at once.
                tn.TreeView.SelectedNode = tn
                tn.EnsureVisible()
            End If
        Else
            toolShowMap.Checked = False
        End If

        ' Keeps the persisted show-map setting in line with the toolbar button, including when the
        ' button was unchecked just above.
        objInit.blnShowMap = toolShowMap.Checked
    End Sub

    Private Sub RemoveMap()
        Dim tn As TreeNode = Nothing
        FindChildByType(cBeamDataViewer.treeData.Nodes(0).Nodes(0), GetType(bAppendix8DownlinkMap), tn)
        If tn IsNot Nothing Then
            tn.Remove()
            cBeamDataViewer.RefreshDisplay(False)
        End If

        ' Stores the current button state rather than False. The toolbar handler calls this only
        ' after the button has been unchecked, and AfterObjectChanged sets the same flag to False
        ' itself.
        objInit.blnShowMap = toolShowMap.Checked
    End Sub
#End Region

#Region "PropertyGrids"
    Private Sub UpdateSelectedVictim(ByVal obj As GridItem)
        ' A Nothing item clears the selection. The grid is then refreshed while keeping the given
        ' item selected.
        objInit.currentData.vData.UpdateSelected(obj)
        pgInputVictim.RefreshKeepSelection(obj)
    End Sub

    Private Sub UpdateSelectedInterferer(ByVal obj As GridItem)
        objInit.currentData.iData.UpdateSelected(obj)
        pgInputInterferer.RefreshKeepSelection(obj)
    End Sub
#End Region

#Region "Beam Data"
    ''' <summary>
    ''' Rebuilds the whole beam tree from the holder. Every data node is marked non-removable, and
    ''' the service area and the contour also lose undo/redo support in the viewer. The viewer's
    ''' existing nodes are cleared before the new root is added and selected.
    ''' </summary>
    Private Shared Sub InitializeBeamData(ByVal obj As InputDataHolder, ByVal cViewer As ctrlBeamDataViewer)
        Dim lstNodes As New List(Of TreeNode)

        ' Main Beam Data
        Dim fdBeam As New bFolderData("Beam Data")
        Dim tnRoot As TreeNode = fdBeam.ToNode(cViewer)

#Region "Victim Data"
        Dim fdVictim As New bFolderData("Victim Data")
        Dim tnVictim As TreeNode = fdVictim.ToNode(cViewer)

        obj.vSA.AllowUndoRedo = False
        obj.vSA.AllowRemove = False
        obj.vSA.DiagramName = "Victim Service Area"
        Dim tn As TreeNode = obj.vSA.ToNode(cViewer)
        ' The service area node is the parent for the test points and earth station nodes.
        ' AddVictimTestPoints and AddMap depend on this position.
        tnVictim.Nodes.Add(tn)

        obj.vTP.AllowRemove = False
        obj.vTP.DiagramName = "Victim Test Points"

        ' conditions for keeping victim test points data in template
        Select Case obj.vData.Notice.PlanID
            Case FilingData.NoticeData.typPlanID.AP30, FilingData.NoticeData.typPlanID.AP30A, FilingData.NoticeData.typPlanID.AP30_A_R2, FilingData.NoticeData.typPlanID.AP30B
                ' For plans outside this list, the test point properties are still set, but no
                ' node is created for them.
                tn.Nodes.Add(obj.vTP.ToNode(cViewer))
        End Select

        obj.vES.AllowRemove = False
        obj.vES.DiagramName = "Victim ES Location"
        Dim tnES As TreeNode = obj.vES.ToNode(cViewer)
        tn.Nodes.Add(tnES)
#End Region

#Region "Interferer Data"
        Dim fdIntef As New bFolderData("Interferer Data")
        Dim tnIntef As TreeNode = fdIntef.ToNode(cViewer)

        obj.iCO.AllowUndoRedo = False
        obj.iCO.AllowRemove = False
        obj.iCO.DiagramName = "Interferer Gain Contour"
        Dim tnCO As TreeNode = obj.iCO.ToNode(cViewer)
        tnIntef.Nodes.Add(tnCO)
#End Region

        tnRoot.Nodes.Add(tnVictim)
        tnRoot.Nodes.Add(tnIntef)
        ' Expands the whole tree, so the victim and interferer leaves are visible straight away.
        tnRoot.ExpandAll()
        lstNodes.Add(tnRoot)

        cViewer.treeData.Nodes.Clear()
        If lstNodes.Count > 0 Then
            cViewer.treeData.Nodes.AddRange(lstNodes.ToArray())
            cViewer.treeData.SelectedNode = cViewer.treeData.Nodes(0)
        End If
    End Sub
#End Region

#Region "Frequency Data"
    ''' <summary>
    ''' Clears the plot and rebuilds two diagrams, victim first and interferer second. The positions
    ''' 0 and 1 are used by the Overlap added below and by freqPlot_SelectedObjectChanged.
    ''' </summary>
    Private Shared Sub ShowFreqData(obj As InputDataHolder, cFreqPlotViewer As ctrlFreqPlotViewer)
        cFreqPlotViewer.Clear()

        ' Victim
        Dim lstVTrans As New List(Of ctrlFreqPlot.Transponder)
        For Each Freq As Frequency In obj.vData.FreqData.Data
            Dim tVTr As New ctrlFreqPlot.Transponder
            tVTr.Direction = ITUAPI.GIMS.Direction.Downlink
            tVTr.Data = Freq

            ' The victim frequency that equals the analysed assignment in assData is filled light
            ' red. Every other frequency is grey, and with no assData every bar is grey.
            If obj.assData IsNot Nothing AndAlso Freq.Equals(obj.assData.vFreq) Then
                tVTr.brushFillColor = Color.FromArgb(255, 170, 170)
            Else
                tVTr.brushFillColor = Color.FromArgb(220, 220, 220)
            End If

            lstVTrans.Add(tVTr)
        Next
        Dim vDia As New ctrlFreqPlot.Diagram("Victim Frequency Data", lstVTrans)

        ' Interferer
        Dim lstITrans As New List(Of ctrlFreqPlot.Transponder)
        For Each Freq As Frequency In obj.iData.FreqData.Data
            Dim tITr As New ctrlFreqPlot.Transponder
            tITr.Direction = ITUAPI.GIMS.Direction.Downlink
            tITr.Data = Freq

            ' Same rule for the interferer side, matched against assData.iFreq.
            If obj.assData IsNot Nothing AndAlso Freq.Equals(obj.assData.iFreq) Then
                tITr.brushFillColor = Color.FromArgb(255, 170, 170)
            Else
                tITr.brushFillColor = Color.FromArgb(220, 220, 220)
            End If

            lstITrans.Add(tITr)
        Next
        Dim iDia As New ctrlFreqPlot.Diagram("Interferer Frequency Data", lstITrans)

        cFreqPlotViewer.AddData(vDia)
        cFreqPlotViewer.AddData(iDia)

        If obj.assData IsNot Nothing AndAlso obj.assData.overlap IsNot Nothing Then
            ' Draws the overlap band between diagram 0 (victim) and diagram 1 (interferer), but
            ' only when an analysed overlap exists.
            cFreqPlotViewer.Overlaps().Add(New ctrlFreqPlot.Overlap(0, 1, obj.assData.overlap))
        End If

        ' Resets the plot view so it fits the newly added data.
        cFreqPlotViewer.ResetView()
    End Sub
#End Region

#Region "Extra Functions"

    ''' <summary>
    ''' Returns the earth station's off-axis gain, or Nothing with strError set. Gain objects are
    ''' cached per earth station in the DataCache lists, so repeated calls reuse the same object. If
    ''' the submitted pattern throws an APL or antenna exception, the object is flagged and every
    ''' later call for that station goes straight to the default pattern.
    ''' </summary>
    Private Shared Function Retrieve_OffAxisGain(ByVal data As Coordination.Appendix8.DataCache, ByVal es As Coordination.Data.cAssociatedEarthStationData, ByVal offaxisAngle As Single, ByVal blnAssumptionUseESInterpolation As Boolean, ByRef strError As String) As Single?
        ' Without antenna data there is no maximum gain, so even the default pattern cannot be
        ' built. The case is skipped.
        If es.CoAntenna Is Nothing Then
            strError = "No earth station data found, so this case has been ignored."

            Return Nothing
        ElseIf blnAssumptionUseESInterpolation Then
            Dim obj As ESInterpolateGain = data.lstESInterpolate.Find(es)
            If obj Is Nothing Then
                obj = New ESInterpolateGain(es)
                data.lstESInterpolate.Add(obj)
            End If

            If Not obj.useDefaultPattern Then
                Try
                    Return obj.Gain(offaxisAngle)
                Catch ex As CoordinationException
                    ' A coordination error ends the calculation with its message and does not fall
                    ' back to the default pattern.
                    strError = ex.Message

                    Return Nothing
                Catch ex As APLException
                    ' Marks the submitted pattern as unusable. Control then leaves the If block
                    ' and reaches the default pattern code below.
                    obj.useDefaultPattern = True
                Catch ex As Antenna_EarthStation.Antenna_EarthStationException
                    obj.useDefaultPattern = True
                End Try
            End If
        Else
            Dim obj As ESLookupGain = data.lstESLookup.Find(es)
            If obj Is Nothing Then
                obj = New ESLookupGain(es)
                data.lstESLookup.Add(obj)
            End If

            If Not obj.useDefaultPattern Then
                Try
                    Return obj.Gain(offaxisAngle)
                Catch ex As CoordinationException
                    strError = ex.Message

                    Return Nothing
                Catch ex As APLException
                    obj.useDefaultPattern = True
                Catch ex As Antenna_EarthStation.Antenna_EarthStationException
                    obj.useDefaultPattern = True
                End Try
            End If
        End If

        ' use default AP8 antenna pattern
        Try
            ' Builds the built-in AP8 default pattern from the station's maximum gain only. This
            ' is reached when the submitted pattern is flagged as unusable or has just failed.
            Dim aes As New Antenna_EarthStation.BuiltIn(Antenna_EarthStation.BuiltIn.typAntenna.AP8_DEFAULT, es.CoAntenna.GainMax, Nothing, Nothing, Nothing)
            Return aes.Gain(offaxisAngle)
        Catch ex As Antenna_EarthStation.Antenna_EarthStationException
            ' The antenna exception message is placed inside the text that is returned to the
            ' caller.
            strError = "Unable to retrieve earth station off axis gain either through submitted pattern or through the default pattern, error code: " & ex.Message & ", so this case has been ignored."
            Return Nothing
        End Try
    End Function
#End Region

#Region "Input"
    Private Sub frm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Clears the selected item of both input objects when the form closes.
        UpdateSelectedVictim(Nothing)
        UpdateSelectedInterferer(Nothing)
    End Sub

#Region "PropertyGrid"
    Private Sub pgInputVictim_Enter(sender As Object, e As EventArgs) Handles pgInputVictim.Enter
        ' Records the grid's current item when the victim grid gets focus.
        UpdateSelectedVictim(pgInputVictim.SelectedGridItem)
    End Sub

    Private Sub pgInputVictim_Leave(sender As Object, e As EventArgs) Handles pgInputVictim.Leave
        UpdateSelectedVictim(Nothing)
    End Sub

    Private Sub pgInputVictim_SelectedGridItemChanged(sender As Object, e As SelectedGridItemChangedEventArgs) Handles pgInputVictim.SelectedGridItemChanged
        UpdateSelectedVictim(pgInputVictim.SelectedGridItem)
    End Sub

    Private Sub pgInputVictim_PropertyValueChanged(sender As Object, e As PropertyValueChangedEventArgs) Handles pgInputVictim.PropertyValueChanged
        ' Acts only when the sender is a property grid showing victim input. Invalid edits fail
        ' ValidateUpdate, and then nothing else runs.
        If TypeOf sender Is PropertyGrid AndAlso TypeOf CType(sender, PropertyGrid).SelectedObject Is gInputDataVictim Then
            Dim obj As gInputDataVictim = CType(CType(sender, PropertyGrid).SelectedObject, gInputDataVictim)
            If obj.ValidateUpdate(e) Then
                Dim strLabel As String = obj.UndoLabel(e.ChangedItem, "Modify")
                ' The grid has already applied the edit, so prevData still holds the state from
                ' before it, which becomes the undo entry. An empty label means no undo entry is
                ' added.
                If strLabel <> "" Then objInit.AddUndoOperation(strLabel, prevData)

                Dim strProperty As String = e.ChangedItem.PropertyDescriptor.Name
                Dim strParent As String = ""
                ' Top-level properties have no parent descriptor, so strParent stays empty and the
                ' "" branch below handles them.
                If e.ChangedItem.Parent IsNot Nothing AndAlso e.ChangedItem.Parent.PropertyDescriptor IsNot Nothing Then strParent = e.ChangedItem.Parent.PropertyDescriptor.Name

                Select Case strParent
                    Case "Notice"
                        Select Case strProperty
                            Case "PlanID"
                                ' A change of Notice.PlanID updates the victim test points.
                                ' Whether the plan needs them is decided by the same plan list as
                                ' NeedVictimTestPoints.
                                UpdateVictimTestPoints()
                        End Select
                    Case ""
                        Select Case strProperty
                            Case "FreqData"
                                ShowFreqData(objInit.currentData, freqPlot)
                        End Select
                End Select

                ' Takes a fresh snapshot, so the next edit's undo entry holds this edited state.
                prevData = objInit.currentData.Clone()
                pgInputVictim.Refresh()
                UpdateToolbar()

                ' Only properties flagged by RequiresUpdate clear the results and update the map.
                ' Other edits stop after the grid and toolbar refresh.
                If obj.RequiresUpdate(e.ChangedItem) Then
                    UpdateResult(Nothing)
                    UpdateMap()
                End If
            End If
        End If
    End Sub

    Private Sub pgInputInterferer_Enter(sender As Object, e As EventArgs) Handles pgInputInterferer.Enter
        UpdateSelectedInterferer(pgInputInterferer.SelectedGridItem)
    End Sub

    Private Sub pgInputInterferer_Leave(sender As Object, e As EventArgs) Handles pgInputVictim.Leave, pgInputInterferer.Leave
        ' Clears the interferer selection. This handler is attached to the Leave event of both
        ' grids.
        UpdateSelectedInterferer(Nothing)
    End Sub

    Private Sub pgInputInterferer_SelectedGridItemChanged(sender As Object, e As SelectedGridItemChangedEventArgs) Handles pgInputInterferer.SelectedGridItemChanged
        UpdateSelectedInterferer(pgInputInterferer.SelectedGridItem)
    End Sub

    Private Sub pgInputInterferer_PropertyValueChanged(sender As Object, e As PropertyValueChangedEventArgs) Handles pgInputInterferer.PropertyValueChanged
        ' Same flow as the victim handler. The interferer has no Notice branch, so only a change
        ' to the top-level FreqData redraws the frequency plot.
        If TypeOf sender Is PropertyGrid AndAlso TypeOf CType(sender, PropertyGrid).SelectedObject Is gInputDataInterferer Then
            Dim obj As gInputDataInterferer = CType(CType(sender, PropertyGrid).SelectedObject, gInputDataInterferer)
            If obj.ValidateUpdate(e) Then
                Dim strLabel As String = obj.UndoLabel(e.ChangedItem, "Modify")
                If strLabel <> "" Then objInit.AddUndoOperation(strLabel, prevData)

                Dim strProperty As String = e.ChangedItem.PropertyDescriptor.Name
                Dim strParent As String = ""
                If e.ChangedItem.Parent IsNot Nothing AndAlso e.ChangedItem.Parent.PropertyDescriptor IsNot Nothing Then strParent = e.ChangedItem.Parent.PropertyDescriptor.Name

                Select Case strParent
                    Case ""
                        Select Case strProperty
                            Case "FreqData"
                                ShowFreqData(objInit.currentData, freqPlot)
                        End Select
                End Select

                prevData = objInit.currentData.Clone()
                pgInputInterferer.Refresh()
                UpdateToolbar()

                If obj.RequiresUpdate(e.ChangedItem) Then
                    UpdateResult(Nothing)
                    UpdateMap()
                End If
            End If
        End If
    End Sub
#End Region

#Region "DataGraph"
    Private Sub cBeamDataViewer_BeforeObjectChanged(sender As Object, e As ctrlBeamDataViewer.BeforeEventArgs) Handles cBeamDataViewer.BeforeObjectChanged
        ' Runs before the viewer applies a change. The clone taken here is the state from before
        ' the change, and it is pushed as the undo entry.
        prevData = objInit.currentData.Clone()
        Me.AddUndoOperation(e.strChange, prevData)
    End Sub

    Private Sub cBeamDataViewer_AfterObjectChanged(sender As Object, e As ctrlBeamDataViewer.AfterEventArgs) Handles cBeamDataViewer.AfterObjectChanged
        ' Does nothing until IsInitialized is True.
        If Me.IsInitialized Then
            ' Editing the map object itself switches the map display off, both on the button and
            ' in the stored setting.
            If TypeOf e.obj Is bAppendix8DownlinkMap Then
                toolShowMap.Checked = False
                objInit.blnShowMap = False
            End If

            UpdateResult(Nothing)

            ' Results are always cleared, but only contour or service area changes update the map.
            If TypeOf e.obj Is bContourData OrElse TypeOf e.obj Is bServiceAreaData Then
                UpdateMap()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Turns a click on the plot into a new analysed frequency. A victim or interferer bar is
    ''' paired with every overlapping bar on the other side, and the pair that comes first after
    ''' sorting by assigned frequency is used. Clicking an overlap band takes its own assigned
    ''' frequency and leaves assData unchanged.
    ''' </summary>
    Private Sub freqPlot_SelectedObjectChanged(sender As Object, e As ctrlFreqPlotViewer.SelectEventArgs) Handles freqPlot.SelectedObjectChanged
        Dim dblNewFreq As Single? = Nothing
        Dim aData As AssignmentOverlapData = Nothing

        If e.obj IsNot Nothing Then
            ' define which object is selected
            Select Case e.obj.GetType()
                Case GetType(ctrlFreqPlot.Transponder)
                    Dim obj As ctrlFreqPlot.Transponder = CType(e.obj, ctrlFreqPlot.Transponder)
                    ' Index 0 is the victim diagram and index 1 the interferer diagram, as added
                    ' in ShowFreqData.
                    If freqPlot.Data()(0).Data.Contains(obj) Then
                        ' must be victim frequency data
                        Dim lst As New List(Of AssignmentOverlapData)
                        For Each ifreq As Frequency In objInit.currentData.iData.FreqData.Data
                            If obj.Data.IsOverlap(ifreq) Then
                                Dim oFreq As Frequency = obj.Data.Intersect(ifreq)
                                ' Each entry keeps the victim frequency, the interferer frequency
                                ' and their intersection, in that order.
                                lst.Add(New AssignmentOverlapData(obj.Data, ifreq, oFreq))
                            End If
                        Next

                        If lst.Count > 0 Then
                            lst.Sort(New AssignmentOverlapData.FreqOverlapDataSorterByAssigned)
                            aData = lst(0)

                            ' The analysed frequency becomes the first overlap's assigned value in
                            ' MHz, narrowed to Single.
                            dblNewFreq = CType(lst(0).overlap.Assigned(Frequency.enumType.MHz), Single)
                            Dim dblNewBW As Single = CType(lst(0).overlap.Bandwidth(Frequency.enumType.kHz), Single)
                        End If
                    ElseIf freqPlot.Data()(1).Data.Contains(obj) Then
                        ' must be interferer frequency data
                        Dim lst As New List(Of AssignmentOverlapData)
                        For Each vfreq As Frequency In objInit.currentData.vData.FreqData.Data
                            If obj.Data.IsOverlap(vfreq) Then
                                Dim oFreq As Frequency = obj.Data.Intersect(vfreq)
                                ' The victim frequency is still the first argument here, so the
                                ' pair keeps the same order as in the victim branch.
                                lst.Add(New AssignmentOverlapData(vfreq, obj.Data, oFreq))
                            End If
                        Next

                        If lst.Count > 0 Then
                            lst.Sort(New AssignmentOverlapData.FreqOverlapDataSorterByAssigned)
                            aData = lst(0)

                            dblNewFreq = CType(lst(0).overlap.Assigned(Frequency.enumType.MHz), Single)
                            Dim dblNewBW As Single = CType(lst(0).overlap.Bandwidth(Frequency.enumType.kHz), Single)
                        End If
                    End If
                Case GetType(ctrlFreqPlot.Overlap)
                    dblNewFreq = CType(CType(e.obj, ctrlFreqPlot.Overlap).Data.Assigned(Frequency.enumType.MHz), Single)
                    Dim dblNewBW As Single = CType(CType(e.obj, ctrlFreqPlot.Overlap).Data.Bandwidth(Frequency.enumType.kHz), Single)
            End Select
        End If

        ' Nothing changes when the click hit empty space or a bar with no overlap on the other
        ' side.
        If dblNewFreq IsNot Nothing Then
            prevData = objInit.currentData.Clone()
            ' Pushes a snapshot from before the frequency change as the undo entry.
            objInit.AddUndoOperation("Modify Analysed Frequency", prevData)

            ' Writes both the text and the numeric forms of the analysed frequency.
            objInit.currentData.vData.Freq = dblNewFreq.Value.ToString
            objInit.currentData.vData.Freq_Value = dblNewFreq.Value
            If aData IsNot Nothing Then
                objInit.currentData.assData = aData
            End If

            pgInputVictim.Refresh()
            ' Redraws the plot so the newly chosen assignment is highlighted.
            ShowFreqData(objInit.currentData, freqPlot)
            prevData = objInit.currentData.Clone()
            UpdateToolbar()
            UpdateResult(Nothing)
            UpdateMap()
        End If
    End Sub
#End Region

    Private Sub btnCompatibilityRefresh_Click(sender As Object, e As EventArgs) Handles btnCompatibilityRefresh.Click
        ' Reinitialises the whole form from objInit.
        Initialize(objInit)
    End Sub
#End Region

#Region "Toolbar"
    Private Sub UpdateToolbar()
        toolUndo.Enabled = objInit.UndoEnabled()
        toolUndo.Text = objInit.UndoText()
        toolRedo.Enabled = objInit.RedoEnabled()
        toolRedo.Text = objInit.RedoText()
    End Sub

    ''' <summary>
    ''' One handler for all toolbar buttons, the report split button and the analysis and report
    ''' menu items. It branches first on the control type, then on the control name.
    ''' </summary>
    Private Sub tool_Click(sender As Object, e As EventArgs) Handles toolReset.Click, toolUndo.Click, toolRedo.Click, toolShowInput.Click,
        toolShowResult.Click, toolShowBeam.Click, toolShowFreq.Click, toolUsePolarisation.Click, mnuWorstCaseESLocation.Click,
        mnuBestCaseESLocation.Click, toolShowMap.Click, toolMapAutoUpdate.Click, toolReport.ButtonClick, mnuReportDefault.Click, mnuReportCustom.Click, mnuWorstCaseESLocationTP.Click, mnuBestCaseESLocationTP.Click

        If TypeOf sender Is ToolStripButton Then
            Select Case CType(sender, ToolStripButton).Name
#Region "Standard"
                Case toolReset.Name
                    ' Pushes the current state as the undo entry, then replaces the current data
                    ' with a clone of origData.
                    AddUndoOperation("Reset to source data", objInit.currentData.Clone())

                    objInit.currentData = objInit.origData.Clone()
                    DisplayData()
                    UpdateMap()
                Case toolUndo.Name
                    ' PerformUndo is given a clone of the current state. The current data is
                    ' replaced only if the call returns an InputDataHolder, but the views are
                    ' refreshed either way.
                    Dim tmp As Object = objInit.PerformUndo(objInit.currentData.Clone())
                    If TypeOf tmp Is InputDataHolder Then objInit.currentData = CType(tmp, InputDataHolder)

                    DisplayData()
                    UpdateMap()
                Case toolRedo.Name
                    Dim tmp As Object = objInit.PerformRedo(objInit.currentData.Clone())
                    If TypeOf tmp Is InputDataHolder Then objInit.currentData = CType(tmp, InputDataHolder)

                    DisplayData()
                    UpdateMap()
                Case toolShowInput.Name
                    splitLeft.Panel1Collapsed = Not toolShowInput.Checked
                    ' The left side of splitMain collapses only when both input and result are
                    ' hidden. The whole splitter is hidden only when all four panels are off. For
                    ' example, with only the frequency panel checked, Panel1 is collapsed and
                    ' splitMain stays visible.
                    splitMain.Panel1Collapsed = Not toolShowInput.Checked AndAlso Not toolShowResult.Checked
                    splitMain.Visible = toolShowInput.Checked OrElse toolShowResult.Checked OrElse toolShowBeam.Checked OrElse toolShowFreq.Checked

                    objInit.blnShowInput = toolShowInput.Checked
                Case toolShowResult.Name
                    splitLeft.Panel2Collapsed = Not toolShowResult.Checked
                    splitMain.Panel1Collapsed = Not toolShowInput.Checked AndAlso Not toolShowResult.Checked
                    splitMain.Visible = toolShowInput.Checked OrElse toolShowResult.Checked OrElse toolShowBeam.Checked OrElse toolShowFreq.Checked

                    objInit.blnShowResult = toolShowResult.Checked
                Case toolShowBeam.Name
                    splitRight.Panel1Collapsed = Not toolShowBeam.Checked
                    ' The right side collapses only when both the beam panel and the frequency
                    ' panel are hidden.
                    splitMain.Panel2Collapsed = Not toolShowBeam.Checked AndAlso Not toolShowFreq.Checked
                    splitMain.Visible = toolShowInput.Checked OrElse toolShowResult.Checked OrElse toolShowBeam.Checked OrElse toolShowFreq.Checked

                    objInit.blnShowBeam = toolShowBeam.Checked
                Case toolShowFreq.Name
                    splitRight.Panel2Collapsed = Not toolShowFreq.Checked
                    splitMain.Panel2Collapsed = Not toolShowBeam.Checked AndAlso Not toolShowFreq.Checked
                    splitMain.Visible = toolShowInput.Checked OrElse toolShowResult.Checked OrElse toolShowBeam.Checked OrElse toolShowFreq.Checked

                    objInit.blnShowFreq = toolShowFreq.Checked
                Case toolUsePolarisation.Name
                    ' Polarisation changes the calculation, so the results are cleared and the map
                    ' is updated.
                    objInit.currentData.blnUsePolarisation = toolUsePolarisation.Checked
                    UpdateResult(Nothing)
                    UpdateMap()
#End Region

#Region "Map"
                Case toolShowMap.Name
                    ' The button's Checked state has already toggled when Click fires, so it is
                    ' the new setting.
                    If toolShowMap.Checked Then
                        AddMap()
                    Else
                        RemoveMap()
                    End If
                Case toolMapAutoUpdate.Name
                    ' Stores the auto-update choice before calling UpdateMap.
                    objInit.blnMapAutoUpdate = toolMapAutoUpdate.Checked

                    UpdateMap()
#End Region
            End Select
        ElseIf TypeOf sender Is ToolStripSplitButton Then
            Select Case CType(sender, ToolStripSplitButton).Name
                Case toolReport.Name
                    ' Clicking the main part of the split button calls this handler again with the
                    ' default report item as sender. That call takes the menu item branch.
                    tool_Click(mnuReportDefault, Nothing)
            End Select

        ElseIf TypeOf sender Is ToolStripMenuItem Then
            Select Case CType(sender, ToolStripMenuItem).Name
#Region "Analysis"
                Case mnuWorstCaseESLocation.Name
                    ' The first argument picks worst case (True) or best case (False). The second
                    ' is True for the test point variants of the menu.
                    FindESLocation(True, False)

                Case mnuWorstCaseESLocationTP.Name
                    FindESLocation(True, True)

                Case mnuBestCaseESLocation.Name
                    FindESLocation(False, False)

                Case mnuBestCaseESLocationTP.Name
                    FindESLocation(False, True)
#End Region

#Region "Report"
                Case mnuReportDefault.Name
                    Dim obj As IO.FileInfo = Main.REPORT_AP8DOWN
                    If obj.Exists Then
                        ' Builds the report from the default template using the current data and
                        ' the beam viewer. A non-empty result string is passed to OpenLink.
                        Dim strError As String = Main.ConstructReport(ParentForm, obj.FullName, ConstructLocalVariables(objInit.currentData, cBeamDataViewer, Nothing), "", Nothing)
                        If strError <> "" AndAlso TypeOf Me Is frmDock Then
                            Main.OpenLink(Me, strError)
                        End If
                    Else
                        ' Button2 is "Contact Support". Choosing it sends a support request whose
                        ' body includes the path that was checked.
                        If Main.MessageBox(Me, "frmAppendix8_Downlink.tool_Click.mnuReportDefault.PathNotFound", "Default Report Not Found", frmMessage.enumMessage.typExclamation, "The default report for an Appendix8 Downlink Analysis was not found. Please contact support to help you solve this issue.", frmMessage.enumButton.Button1, "Cancel", "Contact Support", "", "", False) = frmMessage.enumButton.Button2 Then
                            Dim strSubject As String = "ZendaDor Support Request"
                            Dim strBody As String = "Error Message: frmAppendix8_Downlink.tool_Click.mnuReportDefault.PathNotFound. Examined Path: " & obj.FullName
                            Main.ContactSupport(strSubject, strBody)
                        End If
                    End If
                Case mnuReportCustom.Name
                    Dim strReport As String = ""
                    If Main.OpenFileDialog(strReport, Nothing, "Appendix8 Downlink Analysis Template", "Rich Text File (*.rtf)|*.rtf") Then
                        ' If the chosen template file does not exist, nothing happens and no
                        ' message is shown.
                        If New IO.FileInfo(strReport).Exists Then
                            Dim strError As String = Main.ConstructReport(ParentForm, strReport, ConstructLocalVariables(objInit.currentData, cBeamDataViewer, Nothing), "", Nothing)
                            If strError <> "" AndAlso TypeOf Me Is frmDock Then
                                Main.OpenLink(Me, strError)
                            End If
                        End If
                    End If
#End Region
            End Select
        End If
    End Sub
#End Region
End Class
