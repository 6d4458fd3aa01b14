' Wires the beam data tree, the frequency plot and the victim and interferer property grids to the
' shared objInit.currentData, and keeps an undo history of its changes. Most edits follow one
' sequence: clone the current data into prevData, push that snapshot as an undo entry, apply the
' change, then call UpdateResult(Nothing) and UpdateMap so results and map follow the new inputs.
' InitializeBeamData builds a fixed tree, with the victim folder at Nodes(0).Nodes(0) and the
' interferer folder at Nodes(0).Nodes(1), and the other methods find the service area, test point,
' earth station and map nodes through those indexes. FindESLocation evaluates results over
' candidate points and moves the victim earth station to the best or worst point for a chosen
' metric.
Imports ZendaDor.BeamDataObjects.GlobalRoutines
Imports ITU_Websky_API

Partial Public Class frmCI_Bi
    Inherits ZendaDor.frmDock
    Implements ZendaDor.frmDockInterface

    ' Use the frmCI_Bi.InitObject class to initialize this object.

    Private Sub FindESLocation(ByVal blnWorstCase As Boolean, ByVal Metric As enumMetric, ByVal blnTPOnly As Boolean)
        ' The wait cursor covers the point evaluation. On the success path it is reset before the
        ' move, and it is reset again at the end of the method on every path.
        Me.Cursor = Cursors.WaitCursor
        ' Holds a message for the error box shown after the With block. It is also passed to
        ' ConstructResults, and any non-empty value at the end shows an error.
        Dim strError As String = ""
        With objInit.currentData
            ' Without an interferer orbital position nothing is computed and no message is shown.
            ' Only the cursor is reset.
            If .iData.Notice.OrbitalPosition_Value.HasValue Then
                ' With blnTPOnly set, only the victim test points are candidates. Otherwise grid
                ' points and the specific earth station location are included.
                Dim lstPoints As List(Of PointF) = ConstructGridPoints(objInit.currentData, blnTPOnly)
                If lstPoints.Count = 0 Then
                    strError = "No visible points found within service area for beam " & .vData.Beam.BeamName & "."
                Else
                    ' The code pairs results with points by index: lstVictim(i) is the result for
                    ' lstPoints(i), and that pairing decides which point the station moves to.
                    Dim lstVictim As List(Of ZendaDor.Coordination.CI.Result) = ConstructResults(objInit.currentData, lstPoints, strError, Nothing, Nothing)
                    ' The best value so far and its index. Both stay Nothing until the first
                    ' non-null result is compared.
                    Dim dblUseVal As Double? = Nothing
                    Dim intUse As Integer? = Nothing
                    For i As Integer = 0 To lstVictim.Count - 1
                        ' Null results are skipped, so a point without a result can never be
                        ' chosen.
                        If Not lstVictim(i) Is Nothing Then
                            Dim dblVal As Double = 0
                            ' A metric not listed in either Select leaves dblVal at 0 and is never
                            ' compared. In that case nothing is chosen and the not-found message
                            ' appears.
                            Select Case Metric
                                Case enumMetric.C0overI0 : dblVal = lstVictim(i).C0overI0
                                Case enumMetric.CoverI : dblVal = lstVictim(i).CoverI
                                Case enumMetric.CoverNplusI : dblVal = lstVictim(i).CoverNPlusI
                                Case enumMetric.C0overN0plusI0 : dblVal = lstVictim(i).C0overN0PlusI0
                                Case enumMetric.I0overN0 : dblVal = lstVictim(i).I0overN0
                                Case enumMetric.IoverN : dblVal = lstVictim(i).IoverN
                                Case enumMetric.Margin : dblVal = lstVictim(i).Margin
                            End Select

                            ' Worst case takes the smallest value of these metrics, and best case
                            ' takes the largest. Example: Margin values 3, -1, 5 give index 1 for
                            ' worst and index 2 for best. The comparisons are strict, so a tie
                            ' keeps the earlier point.
                            Select Case Metric
                                Case enumMetric.C0overI0, enumMetric.CoverI, enumMetric.CoverNplusI, enumMetric.C0overN0plusI0, enumMetric.Margin
                                    If blnWorstCase Then
                                        If Not dblUseVal.HasValue OrElse dblVal < dblUseVal.GetValueOrDefault Then
                                            intUse = i
                                            dblUseVal = dblVal
                                        End If
                                    Else
                                        If Not dblUseVal.HasValue OrElse dblVal > dblUseVal.GetValueOrDefault Then
                                            intUse = i
                                            dblUseVal = dblVal
                                        End If
                                    End If
                                ' The direction is reversed for these metrics: worst case takes
                                ' the largest value. Example: I/N values 2, 7, 7 give index 1 for
                                ' worst (the first 7) and index 0 for best.
                                Case enumMetric.I0overN0, enumMetric.IoverN
                                    If blnWorstCase Then
                                        If Not dblUseVal.HasValue OrElse dblVal > dblUseVal.GetValueOrDefault Then
                                            intUse = i
                                            dblUseVal = dblVal
                                        End If
                                    Else
                                        If Not dblUseVal.HasValue OrElse dblVal < dblUseVal.GetValueOrDefault Then
                                            intUse = i
                                            dblUseVal = dblVal
                                        End If
                                    End If
                            End Select
                        End If
                    Next
                    ' Checks the chosen index against lstPoints before indexing it, because the
                    ' index came from the results list.
                    If intUse.HasValue AndAlso lstPoints.Count > intUse.Value Then
                        Me.Cursor = Cursors.Default
                        Dim newPoint As PointF = lstPoints(intUse.Value)
                        ' Moves the victim earth station to the chosen point. That point's own
                        ' Result is then handed to UpdateResult.
                        .vES.PerformMove(newPoint)
                        UpdateResult(lstVictim(intUse.Value))

                        'update the vES and ES traces on the screen
                        cBeamDataViewer.RefreshDisplay(False)

                    Else
                        ' Reached when every result was Nothing, or the metric is not one the
                        ' comparisons handle.
                        If blnWorstCase Then
                            MessageBox(Me, "frmCI_Bi.FindESLocation.WorstLocationNotFound", "Error Finding Worst Case Location", _
                                       frmMessage.enumMessage.typError, "No worst case earth station location was found.", _
                                       frmMessage.enumButton.Button1, "OK", "", "", "", False)
                        Else
                            MessageBox(Me, "frmCI_Bi.FindESLocation.BestLocationNotFound", "Error Finding Best Case Location", _
                                       frmMessage.enumMessage.typError, "No best case earth station location was found.", _
                                       frmMessage.enumButton.Button1, "OK", "", "", "", False)
                        End If
                    End If
                End If
            End If
        End With
        ' A non-empty error is reported separately from the outcome above, so it can appear after
        ' a successful move or after a not-found message.
        If Not strError = "" Then
            If blnWorstCase Then
                MessageBox(Me, "frmCI_Bi.FindESLocation.WorstError", "Error Finding Worst Case Location", _
                           frmMessage.enumMessage.typError, "The following error occurred trying to find the worst case earth station location: '" & strError & "'", _
                           frmMessage.enumButton.Button1, "OK", "", "", "", False)
            Else
                MessageBox(Me, "frmCI_Bi.FindESLocation.BestError", "Error Finding Best Case Location", _
                           frmMessage.enumMessage.typError, "The following error occurred trying to find the best case earth station location: '" & strError & "'", _
                           frmMessage.enumButton.Button1, "OK", "", "", "", False)
            End If
        End If
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Stores a Clone of obj rather than obj itself. It then refreshes the undo and redo buttons so
    ''' their enabled state and text match the new history.
    ''' </summary>
    Private Sub AddUndoOperation(ByVal strChange As String, ByVal obj As InputDataHolder)
        objInit.AddUndoOperation(strChange, obj.Clone())
        UpdateToolbar()
    End Sub

    ''' <summary>
    ''' Handles a move of the victim orbital position and reports the outcome through e.blnFailed.
    ''' Old positions that cannot be parsed as Single leave the data untouched and report failure.
    ''' </summary>
    Private Sub MoveVictimOrbitalPosition(ByVal sender As Object, ByVal e As Coordination.Data.gNoticeData.MoveEventArgs)
        Dim dblOldSatPos As Single
        If Single.TryParse(e.oldSatPos, dblOldSatPos) Then
            ' The snapshot is taken before the move, but it becomes an undo entry only if
            ' PerformMoveOrbitalLocation succeeds.
            prevData = objInit.currentData.Clone()
            ' Nodes(0).Nodes(0) is the victim folder as built by InitializeBeamData.
            If PerformMoveOrbitalLocation(Me, cBeamDataViewer.treeData.Nodes(0).Nodes(0), dblOldSatPos, e.newSatPos) Then
                AddUndoOperation("Move Victim Orbital Position", prevData)

                'update the other locations on the screen
                cBeamDataViewer.RefreshDisplay(False)

                e.blnFailed = False
            Else
                e.blnFailed = True
            End If
        Else
            e.blnFailed = True
        End If
    End Sub

    ''' <summary>
    ''' Same flow as the victim handler, but it targets the interferer folder at Nodes(0).Nodes(1).
    ''' </summary>
    Private Sub MoveInterfererOrbitalPosition(ByVal sender As Object, ByVal e As Coordination.Data.gNoticeData.MoveEventArgs)
        Dim dblOldSatPos As Single
        If Single.TryParse(e.oldSatPos, dblOldSatPos) Then
            prevData = objInit.currentData.Clone()
            If PerformMoveOrbitalLocation(Me, cBeamDataViewer.treeData.Nodes(0).Nodes(1), dblOldSatPos, e.newSatPos) Then
                AddUndoOperation("Move Interferer Orbital Position", prevData)

                'update the other locations on the screen
                cBeamDataViewer.RefreshDisplay(False)

                e.blnFailed = False
            Else
                e.blnFailed = True
            End If
        Else
            e.blnFailed = True
        End If
    End Sub

    Private Sub UpdateMap()
        ' Only regenerates a map that is already in the tree, and only while auto update is
        ' checked. The display refreshes only when GenerateMap returns True.
        If toolMapAutoUpdate.Checked Then
            'Update the map on the screen if it currently exists.
            Dim obj As TreeNode = Nothing
            ' The search starts at the root node, while AddMap and RemoveMap search from the
            ' victim folder.
            FindChildByType(cBeamDataViewer.treeData.Nodes(0), GetType(BeamDataObjects.bCIBIMap), obj)
            If Not obj Is Nothing Then
                If DirectCast(obj.Tag, ZendaDor.BeamDataObjects.bCIBIMap).GenerateMap Then
                    cBeamDataViewer.RefreshDisplay(False)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the candidate points for FindESLocation. When neither a grid node nor a victim
    ''' service area exists and no test points apply, the list is empty.
    ''' </summary>
    Private Function ConstructGridPoints(ByVal obj As InputDataHolder, ByVal blnTPOnly As Boolean) As List(Of PointF)
        Dim lstPoints As New List(Of PointF)

        If Not blnTPOnly Then
            'Get the grid points inside the service area.
            Dim tnGrid As TreeNode = Nothing
            ' A bGridData node already in the tree takes precedence. Without one, the grid is
            ' computed from the victim service area at the configured grid resolution.
            FindChildByType(cBeamDataViewer.treeData.Nodes(0), GetType(BeamDataObjects.bGridData), tnGrid)
            If tnGrid Is Nothing Then
                If Not obj.vSA Is Nothing Then
                    lstPoints = obj.vSA.SA().Grid(Options.Options.GridResolution, Nothing, True, Nothing)
                End If
            Else
                lstPoints = DirectCast(tnGrid.Tag, BeamDataObjects.bGridData).ToListOfPointF
            End If
            ' The earth station location is added only for a Specific station that has a location.
            ' It is appended without a duplicate check.
            If obj.vData.ES.Location_Value.HasValue AndAlso obj.vData.ES.ESType = FilingData.AssociatedEarthStationData.typAssociatedEarthStation.Specific Then
                lstPoints.Add(obj.vData.ES.Location_Value.Value)
            End If
        End If

        'Get the test point locations for the victim node.
        'Note the interferer node is not considered to have separate test points.
        If NeedVictimTestPoints(obj) Then
            For Each pt As BeamDataObjects.bEarthStationList.bEarthStationChild In obj.vTP.Data
                ' PointF is a structure, so Contains compares X and Y values. A test point that
                ' coincides with a grid point is therefore not added twice.
                If Not lstPoints.Contains(pt.Location) Then
                    lstPoints.Add(pt.Location)
                End If
            Next
        End If
        Return lstPoints
    End Function

    Private Sub UpdateVictimTestPoints()
        ' Keeps the test point node in step with the plan. It is called after a PlanID edit in the
        ' victim grid.
        If NeedVictimTestPoints(objInit.currentData) Then
            AddVictimTestPoints()
        Else
            RemoveVictimTestPoints()
        End If
    End Sub

    Private Function NeedVictimTestPoints(ByVal obj As InputDataHolder) As Boolean
        ' These four plan IDs are also listed in InitializeBeamData, and both lists decide whether
        ' test points exist, so they must be changed together.
        Select Case obj.vData.Notice.PlanID
            Case FilingData.NoticeData.typPlanID.AP30, FilingData.NoticeData.typPlanID.AP30A, FilingData.NoticeData.typPlanID.AP30_A_R2, FilingData.NoticeData.typPlanID.AP30B
                Return True
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Adds the victim test points to the screen
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AddVictimTestPoints()
        ' Removing first means repeated calls leave exactly one test point node rather than
        ' stacking copies.
        RemoveVictimTestPoints()

        'Add the test point for the victim side
        Dim obj As TreeNode = Nothing
        ' Test points hang under the victim service area node. If that node is missing, nothing is
        ' added.
        FindChildByType(cBeamDataViewer.treeData.Nodes(0).Nodes(0), GetType(ZendaDor.BeamDataObjects.bServiceAreaData), obj)
        If Not obj Is Nothing Then
            objInit.currentData.vTP.AllowRemove = False
            objInit.currentData.vTP.DiagramName = "Victim Test Points"
            ' The reference situation display is switched on only for AP30B.
            objInit.currentData.vTP.blnShowRefSitSE = (objInit.currentData.vData.Notice.PlanID = FilingData.NoticeData.typPlanID.AP30B)

            ' Inserting at index 0 places the test points ahead of the service area's other
            ' children.
            obj.Nodes.Insert(0, objInit.currentData.vTP.ToNode(cBeamDataViewer))
            cBeamDataViewer.RefreshDisplay(False)
        End If

    End Sub

    ''' <summary>
    ''' Deletes the victim test points from the screen.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RemoveVictimTestPoints()
        'Remove the test point for the victim side
        Dim obj As TreeNode = Nothing
        ' Looks for the test point list type beneath the victim folder and removes the node that
        ' is found.
        FindChildByType(cBeamDataViewer.treeData.Nodes(0).Nodes(0), GetType(BeamDataObjects.bEarthStationList), obj)
        If Not obj Is Nothing Then
            obj.Remove()
            cBeamDataViewer.RefreshDisplay(False)
        End If

    End Sub

    ''' <summary>
    ''' Adds a CI/BI map to the screen
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AddMap()
        'Remove a map if it already exists in the display.
        RemoveMap()
        ' The map is built from the current data each time. If GenerateMap fails, the Show Map
        ' toggle is unchecked so it does not claim a map is shown.
        Dim obj As New BeamDataObjects.bCIBIMap(objInit.currentData)

        'Add a map to the screen
        If obj.GenerateMap Then

            'Create TreeNode
            Dim newNode As TreeNode = obj.ToNode(cBeamDataViewer)

            'Find the node to add this data to.
            Dim tnDestination As TreeNode = Nothing
            ' The map is attached under the victim service area node. If that node is not found,
            ' the map is not added to the tree.
            FindChildByType(cBeamDataViewer.treeData.Nodes(0).Nodes(0), GetType(BeamDataObjects.bServiceAreaData), tnDestination)
            If Not tnDestination Is Nothing Then
                'Add the new node to the tree.
                tnDestination.Nodes.Add(newNode)

                'highlight the new map.
                newNode.TreeView.SelectedNode = newNode
                ' Selects the new map and scrolls the tree so the user sees it.
                newNode.EnsureVisible()
            End If
        Else
            toolShowMap.Checked = False
        End If
        ' Stores the final toggle state in objInit, whether generation succeeded or not.
        objInit.blnShowMap = toolShowMap.Checked
    End Sub

    ''' <summary>
    ''' Deletes the CI/BI map from the screen.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RemoveMap()
        'Removes the CI/BI map from the screen
        Dim obj As TreeNode = Nothing
        FindChildByType(cBeamDataViewer.treeData.Nodes(0).Nodes(0), GetType(BeamDataObjects.bCIBIMap), obj)
        If Not obj Is Nothing Then
            obj.Remove()
            cBeamDataViewer.RefreshDisplay(False)
        End If
        ' Records the toggle state in objInit here as well, since AddMap also calls this method.
        objInit.blnShowMap = toolShowMap.Checked
    End Sub

#Region " Picklist Grids "

    ''' <summary>
    ''' Passing Nothing clears the selection. The Leave handlers and form closing use it that way.
    ''' </summary>
    Private Sub UpdateSelectedVictim(ByVal obj As GridItem)
        objInit.currentData.vData.UpdateSelected(obj)
        pgInputVictim.RefreshKeepSelection(obj)
    End Sub

    Private Sub UpdateSelectedInterferer(ByVal obj As GridItem)
        objInit.currentData.iData.UpdateSelected(obj)
        pgInputInterferer.RefreshKeepSelection(obj)
    End Sub

#End Region

    ''' <summary>
    ''' Handles the show/hide of various controls based on the settings entered by the user.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateDisplay()
        ' Example: with input hidden and result shown, the left panel stays open with only its
        ' result pane visible.
        splitMain.Panel1Collapsed = Not mnuShowInput.Checked AndAlso Not mnuShowResult.Checked 'hide the left panel if both input and result children are not visible.
        splitMain.Panel2Collapsed = Not mnuShowBeam.Checked AndAlso Not mnuShowFreq.Checked 'hide the right panel if both beam and frequency children are not visible.
        splitLeft.Panel1Collapsed = Not mnuShowInput.Checked
        splitLeft.Panel2Collapsed = Not mnuShowResult.Checked
        splitRight.Panel1Collapsed = Not mnuShowBeam.Checked
        splitRight.Panel2Collapsed = Not mnuShowFreq.Checked
        ' With all four menu items unchecked, the whole split container is hidden rather than
        ' shown empty.
        splitMain.Visible = mnuShowInput.Checked OrElse mnuShowResult.Checked OrElse mnuShowBeam.Checked OrElse mnuShowFreq.Checked
    End Sub

    ''' <summary>
    ''' Rebuilds the tree from scratch. The order of the Add calls fixes the indexes used elsewhere:
    ''' the victim folder is Nodes(0), and inside it come the contour, then the service area holding
    ''' the test points and earth station, then the GSO node.
    ''' </summary>
    Private Shared Sub InitializeBeamData(ByVal obj As InputDataHolder, ByVal cViewer As ctrlBeamDataViewer)
        Dim coll As New List(Of TreeNode)

        Dim bFolderMain As New BeamDataObjects.bFolderData("Beam Data")
        Dim tnMain As TreeNode = bFolderMain.ToNode(cViewer)

        Dim bFolderVictim As New ZendaDor.BeamDataObjects.bFolderData("Victim Data")
        Dim tnVictim As TreeNode = bFolderVictim.ToNode(cViewer)

        ' These diagrams cannot be removed, which keeps the nodes that other methods look up by
        ' type present.
        obj.vCO.AllowUndoRedo = False
        obj.vCO.AllowRemove = False
        obj.vCO.DiagramName = "Victim Gain Contour"
        obj.vCO.DiagramColor = Color.DarkGreen
        Dim tnVCO As TreeNode = obj.vCO.ToNode(cViewer)
        tnVictim.Nodes.Add(tnVCO)

        obj.vSA.AllowUndoRedo = False
        obj.vSA.AllowRemove = False
        obj.vSA.DiagramName = "Victim Service Area"
        obj.vSA.DiagramColor = Color.Green
        Dim tnVSA As TreeNode = obj.vSA.ToNode(cViewer)
        tnVictim.Nodes.Add(tnVSA)

        'now add child test point node if needed.
        obj.vTP.AllowRemove = False
        obj.vTP.DiagramName = "Victim Test Points"
        Select Case obj.vData.Notice.PlanID
            Case FilingData.NoticeData.typPlanID.AP30, FilingData.NoticeData.typPlanID.AP30A, FilingData.NoticeData.typPlanID.AP30_A_R2, FilingData.NoticeData.typPlanID.AP30B
                ' Uses the same plan list as NeedVictimTestPoints.
                tnVSA.Nodes.Add(obj.vTP.ToNode(cViewer))
        End Select

        obj.vES.AllowRemove = False
        obj.vES.DiagramName = "Victim ES Location"
        Dim tnES As TreeNode = obj.vES.ToNode(cViewer)
        tnVSA.Nodes.Add(tnES)

        obj.vGSO.AllowUndoRedo = False
        obj.vGSO.AllowRemove = False
        obj.vGSO.DiagramName = "Victim AG/GSO"
        Dim tnVGSO As TreeNode = obj.vGSO.ToNode(cViewer)
        tnVictim.Nodes.Add(tnVGSO)

        Dim bFolderInterferer As New ZendaDor.BeamDataObjects.bFolderData("Interferer Data")
        Dim tnInterferer As TreeNode = bFolderInterferer.ToNode(cViewer)

        obj.iGSO.AllowUndoRedo = False
        obj.iGSO.AllowRemove = False
        obj.iGSO.DiagramName = "Interferer AG/GSO"
        Dim tniGSO As TreeNode = obj.iGSO.ToNode(cViewer)
        tnInterferer.Nodes.Add(tniGSO)

        tnMain.Nodes.Add(tnVictim)
        tnMain.Nodes.Add(tnInterferer)

        tnMain.ExpandAll()
        coll.Add(tnMain)

        ' Any existing tree is cleared first. coll always holds the single root here, so the Count
        ' check passes and the root becomes the selected node.
        cViewer.treeData.Nodes.Clear()
        If coll.Count > 0 Then
            cViewer.treeData.Nodes.AddRange(coll.ToArray)
            cViewer.treeData.SelectedNode = cViewer.treeData.Nodes(0)
        End If
    End Sub

    ''' <summary>
    ''' Victim frequencies become diagram 0 (uplink) and interferer frequencies diagram 1
    ''' (downlink). freqPlot_SelectedObjectChanged relies on that order through Data(0) and Data(1).
    ''' </summary>
    Private Shared Sub ShowFreqData(ByVal obj As InputDataHolder, ByVal cFreqPlotViewer As ctrlFreqPlotViewer)
        'Show the victim and interferer frequencies as two diagrams in the freq plot
        cFreqPlotViewer.Clear()

        Dim coll As New List(Of ctrlFreqPlot.Transponder)
        For Each oFreq As Frequency In obj.vData.FreqData.Data
            Dim tran As New ctrlFreqPlot.Transponder
            tran.Direction = ITUAPI.GIMS.Direction.Uplink
            tran.Data = oFreq
            ' The frequencies of the current assignment pair are filled in light red, and all
            ' others in grey.
            If Not obj.assData Is Nothing AndAlso oFreq.Equals(obj.assData.vFreq) Then
                tran.brushFillColor = Color.FromArgb(255, 170, 170)
            Else
                tran.brushFillColor = Color.FromArgb(220, 220, 220)
            End If
            coll.Add(tran)
        Next

        Dim diag As New ctrlFreqPlot.Diagram("Victim Frequency Data", coll)

        Dim coll2 As New List(Of ctrlFreqPlot.Transponder)
        For Each oFreq As Frequency In obj.iData.FreqData.Data
            Dim tran As New ctrlFreqPlot.Transponder
            tran.Direction = ITUAPI.GIMS.Direction.Downlink
            tran.Data = oFreq
            If Not obj.assData Is Nothing AndAlso oFreq.Equals(obj.assData.iFreq) Then
                tran.brushFillColor = Color.FromArgb(255, 170, 170)
            Else
                tran.brushFillColor = Color.FromArgb(220, 220, 220)
            End If
            coll2.Add(tran)
        Next
        Dim diag2 As New ctrlFreqPlot.Diagram("Interferer Frequency Data", coll2)

        cFreqPlotViewer.AddData(diag)
        cFreqPlotViewer.AddData(diag2)
        If Not obj.assData Is Nothing AndAlso Not obj.assData.overlap Is Nothing Then
            ' The overlap band links diagram 0 to diagram 1. It is drawn only when assignment data
            ' with an overlap exists.
            cFreqPlotViewer.Overlaps.Add(New ctrlFreqPlot.Overlap(0, 1, obj.assData.overlap))
        End If
        cFreqPlotViewer.ResetView()
    End Sub

    ''' <summary>
    ''' Returns True as soon as one enabled constraint is found. A null list, an empty list or an
    ''' all-disabled list gives False.
    ''' </summary>
    Private Shared Function ConstraintsExist(ByVal objConstraints As Constraints) As Boolean
        If Not objConstraints Is Nothing AndAlso objConstraints.Count > 0 Then
            For Each Constraint As ZendaDor.Constraint In objConstraints
                If Constraint.blnEnabled Then
                    Return True
                End If
            Next
        End If
        Return False
    End Function

    Private Sub frm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'Ensures all the objects (as defined by the picklists) are disposed of.
        UpdateSelectedVictim(Nothing)
        UpdateSelectedInterferer(Nothing)
    End Sub

#Region " pgInputVictim "

    Private Sub pgInputVictim_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pgInputVictim.Enter
        ' Entering the grid or moving its selection forwards the current item. Leaving it clears
        ' the selection.
        UpdateSelectedVictim(pgInputVictim.SelectedGridItem)
    End Sub

    Private Sub pgInputVictim_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles pgInputVictim.Leave
        UpdateSelectedVictim(Nothing)
    End Sub

    Private Sub pgInputVictim_SelectedGridItemChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.SelectedGridItemChangedEventArgs) Handles pgInputVictim.SelectedGridItemChanged
        UpdateSelectedVictim(pgInputVictim.SelectedGridItem)
    End Sub

    ''' <summary>
    ''' The PropertyGrid has already applied the new value when this event fires, so prevData, not
    ''' currentData, holds the pre-edit state used for the undo entry. prevData is refreshed after
    ''' every accepted edit to keep that true for the next one.
    ''' </summary>
    Private Sub pgInputVictim_PropertyValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) Handles pgInputVictim.PropertyValueChanged
        If TypeOf sender Is PropertyGrid AndAlso TypeOf CType(sender, PropertyGrid).SelectedObject Is gInputDataVictim Then
            Dim obj As gInputDataVictim = CType(CType(sender, PropertyGrid).SelectedObject, gInputDataVictim)
            'compare the values in e with the object to ensure values are not out of range.
            If obj.ValidateUpdate(e) Then
                ' An empty label means the change is not recorded in the undo history.
                Dim strChange As String = obj.UndoLabel(e.ChangedItem, "Modify")
                If Not strChange = "" Then
                    'update the undo log.
                    objInit.AddUndoOperation(strChange, prevData)
                End If

                Dim strPropertyName As String = e.ChangedItem.PropertyDescriptor.Name
                Dim strParentName As String = ""
                ' Top-level properties sit under a category item that has no PropertyDescriptor,
                ' so strParentName stays empty for them.
                If Not e.ChangedItem.Parent Is Nothing AndAlso Not e.ChangedItem.Parent.PropertyDescriptor Is Nothing Then
                    strParentName = e.ChangedItem.Parent.PropertyDescriptor.Name
                End If

                Select Case strParentName
                    Case "Notice"
                        Select Case strPropertyName
                            Case "PlanID"
                                UpdateVictimTestPoints()
                        End Select
                    Case "Emiss"
                        If objInit.blnLockPowerPSD Then
                            ' Passes the pre-edit emission data and the changed property name to
                            ' UpdateLockedPowerPSD while the power/PSD lock is on.
                            objInit.currentData.vData.Emiss.UpdateLockedPowerPSD(prevData.vData.Emiss, strPropertyName)
                        End If
                    Case ""
                        Select Case strPropertyName
                            Case "FreqData"
                                ShowFreqData(objInit.currentData, freqPlot)
                        End Select
                End Select
                ' Re-snapshot after all adjustments, so the next edit's undo entry captures this
                ' state.
                prevData = objInit.currentData.Clone()
                pgInputVictim.Refresh()
                UpdateToolbar()
                ' Results and map are recomputed only when the changed item requires it.
                If obj.RequiresUpdate(e.ChangedItem) Then
                    UpdateResult(Nothing)
                    UpdateMap()
                End If
            End If
        End If
    End Sub

#End Region

#Region " pgInputInterferer "

    Private Sub pgInputInterferer_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pgInputInterferer.Enter
        UpdateSelectedInterferer(pgInputInterferer.SelectedGridItem)
    End Sub

    Private Sub pgInputInterferer_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles pgInputInterferer.Leave
        UpdateSelectedInterferer(Nothing)
    End Sub

    Private Sub pgInputInterferer_SelectedGridItemChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.SelectedGridItemChangedEventArgs) Handles pgInputInterferer.SelectedGridItemChanged
        UpdateSelectedInterferer(pgInputInterferer.SelectedGridItem)
    End Sub

    ''' <summary>
    ''' Mirrors the victim handler but has no Notice case, because only the victim side has test
    ''' points.
    ''' </summary>
    Private Sub pgInputInterferer_PropertyValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) Handles pgInputInterferer.PropertyValueChanged
        If TypeOf sender Is PropertyGrid AndAlso TypeOf CType(sender, PropertyGrid).SelectedObject Is gInputDataInterferer Then
            Dim obj As gInputDataInterferer = CType(CType(sender, PropertyGrid).SelectedObject, gInputDataInterferer)
            'compare the values in e with the object to ensure values are not out of range.
            If obj.ValidateUpdate(e) Then
                Dim strChange As String = obj.UndoLabel(e.ChangedItem, "Modify")
                If Not strChange = "" Then
                    'update the undo log.
                    objInit.AddUndoOperation(strChange, prevData)
                End If

                Dim strPropertyName As String = e.ChangedItem.PropertyDescriptor.Name
                Dim strParentName As String = ""
                If Not e.ChangedItem.Parent Is Nothing AndAlso Not e.ChangedItem.Parent.PropertyDescriptor Is Nothing Then
                    strParentName = e.ChangedItem.Parent.PropertyDescriptor.Name
                End If

                Select Case strParentName
                    Case "Emiss"
                        If objInit.blnLockPowerPSD Then
                            objInit.currentData.iData.Emiss.UpdateLockedPowerPSD(prevData.iData.Emiss, strPropertyName)
                        End If
                    Case ""
                        Select Case strPropertyName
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

#Region " BeamDataViewer "

    Private Sub cBeamDataViewer_BeforeObjectChanged(ByVal sender As System.Object, ByVal e As ctrlBeamDataViewer.BeforeEventArgs) Handles cBeamDataViewer.BeforeObjectChanged
        ' Before the viewer changes an object, the current data is snapshotted and pushed with the
        ' viewer's change label.
        prevData = objInit.currentData.Clone()
        AddUndoOperation(e.strChange, prevData)
    End Sub

    Private Sub cBeamDataViewer_AfterObjectChanged(ByVal sender As Object, ByVal e As ctrlBeamDataViewer.AfterEventArgs) Handles cBeamDataViewer.AfterObjectChanged
        ' Changes made during initialization are ignored.
        If IsInitialized Then
            If TypeOf e.obj Is BeamDataObjects.bCIBIMap Then
                ' An edited map is treated as no longer shown, so the toggle and the stored flag
                ' are cleared.
                toolShowMap.Checked = False
                objInit.blnShowMap = False
            End If
            UpdateResult(Nothing)
            ' Only contour, service area and GSO changes regenerate the map. Results are
            ' recomputed for any change.
            If TypeOf e.obj Is BeamDataObjects.bContourData OrElse TypeOf e.obj Is ZendaDor.BeamDataObjects.bServiceAreaData OrElse TypeOf e.obj Is ZendaDor.BeamDataObjects.bGSOData Then
                UpdateMap()  'only update the map for certain types of items that might impact it's contents.
            End If
        End If
    End Sub

#End Region

#Region " FreqPlot "

    Private Sub freqPlot_SelectedObjectChanged(ByVal sender As System.Object, ByVal e As ZendaDor.ctrlFreqPlotViewer.SelectEventArgs) Handles freqPlot.SelectedObjectChanged
        ' Both values stay Nothing when nothing usable is selected, and then the data is left
        ' unchanged.
        Dim dblNewFreq_MHz As Single? = Nothing
        Dim dblNewBW_kHz As Single? = Nothing

        Dim assData As Coordination.CI.AssignmentOverlapData = Nothing
        If Not e.obj Is Nothing Then
            Select Case e.obj.GetType
                Case GetType(ctrlFreqPlot.Transponder) 'A transponder in the ctrlFreqPlot.xxx object.
                    Dim tran As ctrlFreqPlot.Transponder = DirectCast(e.obj, ctrlFreqPlot.Transponder)

                    ' Data(0) is the victim diagram, so the selected transponder is paired against
                    ' every interferer frequency.
                    If freqPlot.Data(0).Data.Contains(tran) Then
                        'This is an uplink frequency in the frequency plot.

                        'Lets loop thru all the interferer frequencies and get the overlaps for each, then find the 
                        'max overlap point.
                        Dim lstOverlap As New List(Of Coordination.CI.AssignmentOverlapData)
                        For Each freq As Frequency In objInit.currentData.iData.FreqData.Data
                            If tran.Data.IsOverlap(freq) Then
                                Dim intersect As Frequency = tran.Data.Intersect(freq)
                                ' The constructor takes the victim frequency first and the
                                ' interferer frequency second in both branches.
                                lstOverlap.Add(New ZendaDor.Coordination.CI.AssignmentOverlapData(tran.Data, freq, intersect))
                            End If
                        Next
                        If lstOverlap.Count > 0 Then
                            ' The first overlap after sorting with FreqOverlapDataSorterByBW
                            ' becomes the new assignment. Its MHz value and kHz bandwidth become
                            ' the analysed frequency and overlap bandwidth.
                            lstOverlap.Sort(New Coordination.CI.AssignmentOverlapData.FreqOverlapDataSorterByBW)
                            assData = lstOverlap(0)
                            dblNewFreq_MHz = CSng(lstOverlap(0).overlap(Frequency.enumType.MHz))
                            dblNewBW_kHz = CSng(lstOverlap(0).overlap.Bandwidth(Frequency.enumType.kHz))
                        End If
                    ElseIf freqPlot.Data(1).Data.Contains(tran) Then
                        'This is an interferer frequency.

                        'Lets loop thru all the victim frequencies and get the overlaps for each, then find the 
                        'max overlap point.
                        Dim lstOverlap As New List(Of Coordination.CI.AssignmentOverlapData)
                        For Each freq As Frequency In objInit.currentData.vData.FreqData.Data
                            If tran.Data.IsOverlap(freq) Then
                                Dim intersect As Frequency = tran.Data.Intersect(freq)
                                ' Here the transponder is the interferer, so the argument order is
                                ' swapped to keep the victim first.
                                lstOverlap.Add(New ZendaDor.Coordination.CI.AssignmentOverlapData(freq, tran.Data, intersect))
                            End If
                        Next
                        If lstOverlap.Count > 0 Then
                            lstOverlap.Sort(New Coordination.CI.AssignmentOverlapData.FreqOverlapDataSorterByBW)
                            assData = lstOverlap(0)
                            dblNewFreq_MHz = CSng(lstOverlap(0).overlap(Frequency.enumType.MHz))
                            dblNewBW_kHz = CSng(lstOverlap(0).overlap.Bandwidth(Frequency.enumType.kHz))
                        End If
                    Else
                        'This is something fishy because the selected item is not in one of the 2 controls.
                        Exit Select
                    End If
                ' Selecting an overlap band sets frequency and bandwidth only. assData stays
                ' Nothing, so the stored assignment is kept.
                Case GetType(ctrlFreqPlot.Overlap)
                    dblNewFreq_MHz = CSng(DirectCast(e.obj, ctrlFreqPlot.Overlap).Data(Frequency.enumType.MHz))
                    dblNewBW_kHz = CSng(DirectCast(e.obj, ctrlFreqPlot.Overlap).Data.Bandwidth(Frequency.enumType.kHz))
            End Select
        End If

        'Lets set the frequencies here.
        If dblNewFreq_MHz.HasValue Then
            ' Snapshot and undo entry come before the frequency fields change.
            prevData = objInit.currentData.Clone()
            objInit.AddUndoOperation("Modify Analysed Frequency", prevData)
            UpdateToolbar()
            ' Both the text and the numeric forms are set so they agree. The bandwidth always has
            ' a value whenever the frequency does.
            objInit.currentData.vData.Freq = dblNewFreq_MHz.Value.ToString
            objInit.currentData.vData.Freq_Value = dblNewFreq_MHz.Value
            objInit.currentData.vData.OverlapBW = dblNewBW_kHz.Value.ToString
            objInit.currentData.vData.OverlapBW_Value = dblNewBW_kHz.Value
            If Not assData Is Nothing Then
                objInit.currentData.assData = assData
            End If
            'update the victim grid to show the CI data for this new frequency.
            pgInputVictim.Refresh()

            'Show the freq data again (highlights the selected frequency ELEMENT)
            ShowFreqData(objInit.currentData, freqPlot)
            ' Re-snapshot so the next edit's undo entry starts from the new frequency.
            prevData = objInit.currentData.Clone()

            'calculate CI data and update the result
            UpdateResult(Nothing)

            'update the map.
            UpdateMap()
        End If
    End Sub

#End Region


    Private Sub btnCompatibilityRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCompatibilityRefresh.Click
        ' Re-runs Initialize with the same objInit.
        Initialize(objInit)
    End Sub

    Private Sub UpdateToolbar()
        ' Mirrors objInit's undo and redo state onto the toolbar. It is called after every undo
        ' entry is pushed.
        toolUndo.Enabled = objInit.UndoEnabled
        toolUndo.Text = objInit.UndoText
        toolRedo.Enabled = objInit.RedoEnabled
        toolRedo.Text = objInit.RedoText
    End Sub

End Class
