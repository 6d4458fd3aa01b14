' Keeps the CI downlink form's beam-data tree, frequency chart, property grids, undo history and
' optional downlink map in step with objInit.currentData. InitializeBeamData builds a fixed tree.
' Its first root child is the victim folder and its second is the interferer folder, and the move,
' test-point and map helpers find their nodes through those positions. Edits from the property
' grids or the beam viewer record prevData, a clone of the current data taken before the change,
' as the undo snapshot; then they clear results and regenerate the map when the change requires
' it. FindESLocation builds candidate points, ranks their results by a chosen metric and moves the
' victim earth station to the best or worst one, while Retrieve_OffAxisGain caches gain objects
' per earth station in a shared DataCache and falls back to a built-in default pattern when a
' station's own pattern fails.
Option Strict Off
Option Explicit On
Imports ZendaDor.Coordination.Data.gNoticeData
Imports ZendaDor.Coordination.Record
Imports ZendaDor.Coordination.CI
Imports ITUAPI.GIMS
Imports System.Web
Imports ZendaDor.Map
Imports ZendaDor.BeamDataObjects

Partial Public Class frmCI_Downlink
    Inherits frmDock
    Implements frmDockInterface

#Region "Variables"

#End Region
#Region "Right Click Menu Functions"
    ''' <summary>
    ''' Picks the candidate point whose result is best or worst for Metric and moves the victim
    ''' earth station there; blnTPOnly limits candidates to victim test points (see
    ''' ConstructGridPoints). Errors from building points or results collect in strError and are
    ''' shown once at the end, while a search that selects no index gets its own message.
    ''' </summary>
    Private Sub FindESLocation(ByVal blnWorstCase As Boolean, ByVal Metric As enumMetric, ByVal blnTPOnly As Boolean)
        Me.Cursor = Cursors.WaitCursor

        Dim strError As String = ""
        With objInit.currentData
            ' With no interferer orbital position the method does nothing and shows no message,
            ' because strError stays empty.
            If .iData.Notice.OrbitalPosition_Value Is Nothing Then
            Else
                ' For example, with blnTPOnly True and a plan outside the AP30 family, the list
                ' comes back empty and the "No visible points" error is reported.
                Dim lst As List(Of PointF) = ConstructGridPoints(objInit.currentData, blnTPOnly)
                If lst.Count = 0 Then
                    strError = "No visible points found within service area for beam " & .vData.Beam.BeamName & "."
                Else
                    ' strError is passed in so ConstructResults can report a failure. The code
                    ' relies on lstResults lining up by index with lst, since intBest later
                    ' indexes both lists.
                    Dim lstResults As List(Of Result) = ConstructResults(objInit.currentData, lst, strError, Nothing, Nothing)
                    ' Nullable so that the first non-Nothing result always seeds the comparison,
                    ' whatever its sign or size.
                    Dim dblBest As Double? = Nothing
                    Dim intBest As Integer? = Nothing
                    For i As Integer = 0 To lstResults.Count - 1
                        ' Points without a result are skipped and can never be chosen.
                        If lstResults(i) Is Nothing Then
                            'no results just continue
                        Else
                            Dim dblTemp As Double = 0
                            ' A metric not named in these cases leaves dblTemp at 0, and the
                            ' second Select has no case for it either, so such a metric never sets
                            ' intBest.
                            Select Case Metric
                                Case enumMetric.C0overI0
                                    dblTemp = lstResults(i).C0overI0
                                Case enumMetric.CoverI
                                    dblTemp = lstResults(i).CoverI
                                Case enumMetric.CoverNplusI
                                    dblTemp = lstResults(i).CoverNPlusI
                                Case enumMetric.C0overN0plusI0
                                    dblTemp = lstResults(i).C0overN0PlusI0
                                Case enumMetric.I0overN0
                                    dblTemp = lstResults(i).I0overN0
                                Case enumMetric.IoverN
                                    dblTemp = lstResults(i).IoverN
                                Case enumMetric.Margin
                                    dblTemp = lstResults(i).Margin
                            End Select
                            ' Comparisons are strict, so on a tie the earliest index keeps its
                            ' place. Example for CoverI with values 3.2, 5.1, 5.1, 4.0: best picks
                            ' index 1 (the first 5.1) and worst picks index 0 (3.2).
                            Select Case Metric
                                Case enumMetric.C0overI0, enumMetric.CoverI, enumMetric.CoverNplusI, enumMetric.C0overN0plusI0, enumMetric.Margin
                                    'best case is the largest value
                                    If blnWorstCase Then
                                        'worst case is the smallest value
                                        If dblBest Is Nothing OrElse (dblBest IsNot Nothing AndAlso dblTemp < dblBest) Then
                                            intBest = i
                                            dblBest = dblTemp
                                        End If
                                    Else
                                        'best case is the largest value
                                        If dblBest Is Nothing OrElse (dblBest IsNot Nothing AndAlso dblTemp > dblBest) Then
                                            intBest = i
                                            dblBest = dblTemp
                                        End If
                                    End If
                                ' For I0overN0 and IoverN a lower value counts as better, so the
                                ' direction flips: with values -8, -12, -5, best picks index 1
                                ' (-12) and worst picks index 2 (-5).
                                Case enumMetric.I0overN0, enumMetric.IoverN
                                    'best case is the smallest value
                                    If blnWorstCase Then
                                        'worst case is the largest value
                                        If dblBest Is Nothing OrElse (dblBest IsNot Nothing AndAlso dblTemp > dblBest) Then
                                            intBest = i
                                            dblBest = dblTemp
                                        End If
                                    Else
                                        'best case is the smallest value
                                        If dblBest Is Nothing OrElse (dblBest IsNot Nothing AndAlso dblTemp < dblBest) Then
                                            intBest = i
                                            dblBest = dblTemp
                                        End If
                                    End If
                            End Select
                        End If
                    Next
                    'update results
                    If intBest IsNot Nothing AndAlso lst.Count > intBest Then
                        ' The cursor is restored here as well as at the end, so the move, result
                        ' update and redraw below run with the normal cursor.
                        Me.Cursor = Cursors.Default
                        ' The Count check above guards against an index past the end of lst when
                        ' lstResults is longer than the point list.
                        Dim ptBest As PointF = lst(intBest)
                        'update earth station location
                        .vES.PerformMove(ptBest)
                        'update results
                        UpdateResult(lstResults(intBest))
                        'update contours showing with updated center frequencies
                        cBeamDataViewer.RefreshDisplay(False)
                    Else
                        ' Reached when every result was Nothing or the metric had no comparison
                        ' case.
                        If blnWorstCase Then
                            MessageBox(Me, "frmCI_Downlink.FindESLocation.WorstLocationNotFound", "Error Finding Worst Case Location", frmMessage.enumMessage.typError, "No worst case earth station location was found.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                        Else
                            MessageBox(Me, "frmCI_Downlink.FindESLocation.BestLocationNotFound", "Error Finding Best Case Location", frmMessage.enumMessage.typError, "No best case earth station location was found.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                        End If
                    End If
                End If
            End If
        End With
        ' This can also follow the not-found message when strError was filled, so one search can
        ' show two messages.
        If strError <> "" Then
            If blnWorstCase Then
                MessageBox(Me, "frmCI_Downlink.FindESLocation.WorstError", "Error Finding Worst Case Location", frmMessage.enumMessage.typError, "The following error occurred trying to find the " & "worst case earth station location: '" & strError & "'", frmMessage.enumButton.Button1, "OK", "", "", "", False)
            Else
                MessageBox(Me, "frmCI_Downlink.FindESLocation.BestError", "Error Finding Best Case Location", frmMessage.enumMessage.typError, "The following error occurred trying to find the " & "best case earth station location: '" & strError & "'", frmMessage.enumButton.Button1, "OK", "", "", "", False)
            End If
        End If
        ' This final reset covers every path, including the early exits when there is no orbital
        ' position or no points.
        Me.Cursor = Cursors.Default
    End Sub
#End Region
#Region "Helper Functions"
    ''' <summary>
    ''' Stores a clone of obj rather than obj itself, so the undo entry is a separate object from
    ''' the one passed in. Then refreshes the toolbar so the new undo state shows at once.
    ''' </summary>
    Private Sub AddUndoOperation(ByVal strChange As String, ByVal obj As InputDataHolder)
        objInit.AddUndoOperation(strChange, obj.Clone)
        UpdateToolbar()
    End Sub
    ''' <summary>
    ''' Handles a request to move the victim satellite; e.blnFailed tells the raiser whether the
    ''' move happened. The old position arrives as text and must parse as a Single, otherwise
    ''' nothing changes and the move is reported as failed.
    ''' </summary>
    Private Sub MoveVictimOrbitalPosition(ByVal sender As Object, ByVal e As Coordination.Data.gNoticeData.MoveEventArgs)
        'check if value is a value single
        Dim oldOrbital As Single
        If Single.TryParse(e.oldSatPos, oldOrbital) = False Then
            e.blnFailed = True
            Exit Sub
        End If
        'update previous data
        prevData = objInit.currentData.Clone
        ' Nodes(0).Nodes(0) is the victim folder built by InitializeBeamData. prevData was cloned
        ' just before, so the undo entry holds the pre-move state. The clone is taken even when
        ' the move then fails, which leaves prevData equal to the current state.
        If ZendaDor.BeamDataObjects.GlobalRoutines.PerformMoveOrbitalLocation(Me, cBeamDataViewer.treeData.Nodes(0).Nodes(0), oldOrbital, e.newSatPos) Then
            'calculate offset from old satellite location
            AddUndoOperation("Move Victim Orbital Position", prevData)
            cBeamDataViewer.RefreshDisplay(False)
            e.blnFailed = False
        Else
            e.blnFailed = True
        End If
    End Sub
    ''' <summary>
    ''' Same flow as the victim move, but it acts on Nodes(0).Nodes(1), the interferer folder, and
    ''' labels the undo entry for the interferer.
    ''' </summary>
    Private Sub MoveInterfererOrbitalPosition(ByVal sender As Object, ByVal e As Coordination.Data.gNoticeData.MoveEventArgs)
        'check if value is a value single
        Dim oldOrbital As Single
        If Single.TryParse(e.oldSatPos, oldOrbital) = False Then
            e.blnFailed = True
            Exit Sub
        End If
        'update previous data
        prevData = objInit.currentData.Clone
        If ZendaDor.BeamDataObjects.GlobalRoutines.PerformMoveOrbitalLocation(Me, cBeamDataViewer.treeData.Nodes(0).Nodes(1), oldOrbital, e.newSatPos) Then
            'calculate offset from old satellite location
            AddUndoOperation("Move Interferer Orbital Position", prevData)
            cBeamDataViewer.RefreshDisplay(False)
            e.blnFailed = False
        Else
            e.blnFailed = True
        End If
    End Sub
    ''' <summary>
    ''' Regenerates an existing map only while auto update is checked; a map that is absent from the
    ''' tree is not created here (AddMap does that). The display is refreshed only when GenerateMap
    ''' reports success.
    ''' </summary>
    Private Sub UpdateMap()
        If toolMapAutoUpdate.Checked = True Then
            Dim tn As TreeNode = Nothing
            GlobalRoutines.FindChildByType(cBeamDataViewer.treeData.Nodes(0), GetType(BeamDataObjects.bCIDownlinkMap), tn)
            If tn IsNot Nothing Then
                Dim map As BeamDataObjects.bCIDownlinkMap = CType(tn.Tag, BeamDataObjects.bCIDownlinkMap)
                If map.GenerateMap Then
                    cBeamDataViewer.RefreshDisplay(False)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Builds candidate earth station locations for FindESLocation. Unless blnTPOnly is set, it
    ''' uses the points of a bGridData node when the tree has one, otherwise the victim service area
    ''' gridded at the configured resolution, plus the specific earth station location. Victim test
    ''' points are then appended for AP30-family plans, so with blnTPOnly the list holds test points
    ''' only and may be empty.
    ''' </summary>
    Private Function ConstructGridPoints(ByVal obj As InputDataHolder, ByVal blnTPOnly As Boolean) As List(Of PointF)
        Dim lst As New List(Of PointF)
        If blnTPOnly Then
            'do nothing
        Else
            'search for contour
            Dim tn As TreeNode = Nothing
            GlobalRoutines.FindChildByType(cBeamDataViewer.treeData.Nodes(0), GetType(BeamDataObjects.bGridData), tn)
            If tn Is Nothing Then
                'no contour, grab service area
                If obj.vSA IsNot Nothing AndAlso obj.vSA.SA IsNot Nothing Then
                    ' If there is neither a grid node nor a service area, the list stays empty at
                    ' this stage.
                    lst = obj.vSA.SA.Grid(Options.Options.GridResolution, Nothing, True, Nothing)
                End If
            Else
                lst = CType(tn.Tag, BeamDataObjects.bGridData).ToListOfPointF
            End If
            'add earth station location if applicable
            If obj.vData.ES.Location_Value IsNot Nothing AndAlso obj.vData.ES.ESType = FilingData.AssociatedEarthStationData.typAssociatedEarthStation.Specific Then
                lst.Add(obj.vData.ES.Location_Value.Value)
            End If
        End If
        'search for test point earth stations
        If NeedVictimTestPoints(obj) Then
            For Each child As BeamDataObjects.bEarthStationList.bEarthStationChild In obj.vTP.Data
                ' PointF equality compares coordinates, so a test point already present from the
                ' grid or the earth station location is not added twice.
                If lst.Contains(child.Location) Then
                    'already contains point
                Else
                    lst.Add(child.Location)
                End If
            Next
        End If
        Return lst
    End Function
    ''' <summary>
    ''' Called after a PlanID change so the tree shows test points exactly when the plan needs them.
    ''' </summary>
    Private Sub UpdateVictimTestPoints()
        If NeedVictimTestPoints(objInit.currentData) Then
            AddVictimTestPoints()
        Else
            RemoveVictimTestPoints()
        End If
    End Sub
    ''' <summary>
    ''' True for AP30, AP30A, AP30_A_R2 and AP30B. InitializeBeamData checks the same four plans
    ''' inline, so the two lists must change together.
    ''' </summary>
    Private Function NeedVictimTestPoints(ByVal obj As InputDataHolder) As Boolean
        Select Case obj.vData.Notice.PlanID
            Case FilingData.NoticeData.typPlanID.AP30, FilingData.NoticeData.typPlanID.AP30A, FilingData.NoticeData.typPlanID.AP30_A_R2, FilingData.NoticeData.typPlanID.AP30B
                Return True
            Case Else
                Return False
        End Select
    End Function
    ''' <summary>
    ''' Removes any existing test point node first, so repeated calls never leave two copies. If the
    ''' victim service area node cannot be found, the old node is still removed and nothing replaces
    ''' it.
    ''' </summary>
    Private Sub AddVictimTestPoints()
        'remove test points
        RemoveVictimTestPoints()
        Dim tn As TreeNode = Nothing
        GlobalRoutines.FindChildByType(cBeamDataViewer.treeData.Nodes(0).Nodes(0), GetType(BeamDataObjects.bServiceAreaData), tn)
        If tn IsNot Nothing Then
            'add victim test points
            objInit.currentData.vTP.AllowRemove = False
            objInit.currentData.vTP.DiagramName = "Victim Test Points"
            ' blnShowRefSitSE is True only when the victim plan is AP30B.
            objInit.currentData.vTP.blnShowRefSitSE = objInit.currentData.vData.Notice.PlanID = FilingData.NoticeData.typPlanID.AP30B
            'add to the beginning of the folder
            tn.Nodes.Insert(0, objInit.currentData.vTP.ToNode(cBeamDataViewer))
            'refresh display
            cBeamDataViewer.RefreshDisplay(False)
        End If
    End Sub
    ''' <summary>
    ''' Searches for the bEarthStationList node under the victim folder only, and the display is
    ''' refreshed only when a node was actually removed.
    ''' </summary>
    Private Sub RemoveVictimTestPoints()
        'remove earth stations if they were there
        Dim tn As TreeNode = Nothing
        GlobalRoutines.FindChildByType(cBeamDataViewer.treeData.Nodes(0).Nodes(0), GetType(BeamDataObjects.bEarthStationList), tn)
        If tn IsNot Nothing Then
            'remove the node
            tn.Remove()
            'refresh display
            cBeamDataViewer.RefreshDisplay(False)
        End If
    End Sub
    ''' <summary>
    ''' Replaces any map in the victim folder with one newly generated from the current data. When
    ''' generation fails, the map toolbar button is unchecked; in every case objInit.blnShowMap ends
    ''' up equal to that button's state.
    ''' </summary>
    Private Sub AddMap()
        'remove map
        RemoveMap()
        Dim bMap As New BeamDataObjects.bCIDownlinkMap(objInit.currentData)
        If bMap.GenerateMap Then
            ' The node goes under the victim service area, inside the victim folder where
            ' RemoveMap searches for it.
            Dim tnMap As TreeNode = bMap.ToNode(cBeamDataViewer)
            Dim tn As TreeNode = Nothing
            GlobalRoutines.FindChildByType(cBeamDataViewer.treeData.Nodes(0).Nodes(0), GetType(BeamDataObjects.bServiceAreaData), tn)
            If tn IsNot Nothing Then
                tn.Nodes.Add(tnMap)
                'select the node and make sure it's visible
                tnMap.TreeView.SelectedNode = tnMap
                tnMap.EnsureVisible()
            End If
        Else
            toolShowMap.Checked = False
        End If
        objInit.blnShowMap = toolShowMap.Checked
    End Sub
    ''' <summary>
    ''' Removes the map node from the victim folder if one is there. blnShowMap copies the toolbar
    ''' button state rather than being forced to False, so a caller that wants the flag cleared must
    ''' uncheck the button first.
    ''' </summary>
    Private Sub RemoveMap()
        Dim tn As TreeNode = Nothing
        GlobalRoutines.FindChildByType(cBeamDataViewer.treeData.Nodes(0).Nodes(0), GetType(BeamDataObjects.bCIDownlinkMap), tn)
        If tn IsNot Nothing Then
            'remove the node
            tn.Remove()
            'refresh display
            cBeamDataViewer.RefreshDisplay(False)
        End If
        objInit.blnShowMap = toolShowMap.Checked
    End Sub
    ''' <summary>
    ''' Hands the grid item to the victim data as its current selection, then refreshes the grid
    ''' without losing the selection; passing Nothing clears it.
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
    ''' Maps the four mnuShow checks onto three splitters. Example: with only Beam checked,
    ''' splitMain.Panel1 collapses (input and result both off), splitRight.Panel2 collapses
    ''' (frequency off), and splitMain stays visible; with all four off, the whole splitter is
    ''' hidden.
    ''' </summary>
    Private Sub UpdateDisplay()
        splitMain.Panel1Collapsed = mnuShowInput.Checked = False AndAlso mnuShowResult.Checked = False
        splitMain.Panel2Collapsed = mnuShowBeam.Checked = False AndAlso mnuShowFreq.Checked = False
        splitLeft.Panel1Collapsed = mnuShowInput.Checked = False
        splitLeft.Panel2Collapsed = mnuShowResult.Checked = False
        splitRight.Panel1Collapsed = mnuShowBeam.Checked = False
        splitRight.Panel2Collapsed = mnuShowFreq.Checked = False
        splitMain.Visible = mnuShowInput.Checked OrElse mnuShowResult.Checked OrElse mnuShowBeam.Checked OrElse mnuShowFreq.Checked
    End Sub
    ''' <summary>
    ''' Replaces the viewer's tree with a fixed layout. The root "Beam Data" holds "Victim Data"
    ''' (gain contour, plus a service area that contains optional test points and the earth station
    ''' location) and then "Interferer Data" (gain contour). Other methods in this class address
    ''' Nodes(0).Nodes(0) and Nodes(0).Nodes(1), so the victim-then-interferer order must be kept.
    ''' </summary>
    Private Shared Sub InitializeBeamData(ByVal obj As InputDataHolder, ByVal cViewer As ctrlBeamDataViewer)
        Dim lst As New List(Of TreeNode)
        'root folder
        Dim bData As New BeamDataObjects.bFolderData("Beam Data")
        Dim tnRoot As TreeNode = bData.ToNode(cViewer)
        '******************************************************************************************
        'victim beam
        Dim bVictim As New BeamDataObjects.bFolderData("Victim Data")
        Dim tnVictim As TreeNode = bVictim.ToNode(cViewer)
        'victim gain contour
        obj.vCO.AllowUndoRedo = False
        obj.vCO.AllowRemove = False
        obj.vCO.DiagramName = "Victim Gain Contour"
        obj.vCO.DiagramColor = Drawing.Color.DarkGreen
        Dim tnCO As TreeNode = obj.vCO.ToNode(cViewer)
        tnVictim.Nodes.Add(tnCO)
        'service area
        obj.vSA.AllowUndoRedo = False
        obj.vSA.AllowRemove = False
        obj.vSA.DiagramName = "Victim Service Area"
        obj.vSA.DiagramColor = Drawing.Color.Green
        Dim tnSA As TreeNode = obj.vSA.ToNode(cViewer)
        tnVictim.Nodes.Add(tnSA)
        'check if victim test points are removed
        obj.vTP.AllowRemove = False
        obj.vTP.DiagramName = "Victim Test Points"
        ' Same plan list as NeedVictimTestPoints. Test points are added before the earth station
        ' node so they come first, matching the index 0 insert in AddVictimTestPoints.
        Select Case obj.vData.Notice.PlanID
            Case FilingData.NoticeData.typPlanID.AP30, FilingData.NoticeData.typPlanID.AP30A, FilingData.NoticeData.typPlanID.AP30_A_R2, FilingData.NoticeData.typPlanID.AP30B
                tnSA.Nodes.Add(obj.vTP.ToNode(cViewer))
        End Select
        'victim es location
        obj.vES.AllowRemove = False
        obj.vES.DiagramName = "Victim ES Location"
        Dim tnES As TreeNode = obj.vES.ToNode(cViewer)
        tnSA.Nodes.Add(tnES)
        '******************************************************************************************
        'interferer beam
        Dim bInterferer As New BeamDataObjects.bFolderData("Interferer Data")
        Dim tnInterferer As TreeNode = bInterferer.ToNode(cViewer)
        'interferer gain contour
        obj.iCO.AllowUndoRedo = False
        obj.iCO.AllowRemove = False
        obj.iCO.DiagramName = "Interferer Gain Contour"
        obj.iCO.DiagramColor = Drawing.Color.Red
        Dim tnICO As TreeNode = obj.iCO.ToNode(cViewer)
        tnInterferer.Nodes.Add(tnICO)
        '******************************************************************************************
        'add the victim tree
        tnRoot.Nodes.Add(tnVictim)
        'add the interferer tree
        tnRoot.Nodes.Add(tnInterferer)
        'show all the information
        tnRoot.ExpandAll()
        'set root node and all it's contents
        lst.Add(tnRoot)

        ' Clearing first means a second call replaces the tree instead of appending to it. lst
        ' always holds the single root node here, so the Count check always passes and the root
        ' becomes selected.
        cViewer.treeData.Nodes.Clear()
        If lst.Count > 0 Then
            cViewer.treeData.Nodes.AddRange(lst.ToArray)
            cViewer.treeData.SelectedNode = cViewer.treeData.Nodes(0)
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the frequency chart from scratch with one diagram per side. Each frequency becomes
    ''' a downlink transponder; the one equal to the associated victim or interferer frequency in
    ''' assData is filled light red, and the rest light grey.
    ''' </summary>
    Private Shared Sub ShowFreqData(ByVal obj As InputDataHolder, ByVal cFreqPlotViewer As ctrlFreqPlotViewer)
        'clear diagram
        cFreqPlotViewer.Clear()
        'victim frequency data
        Dim lstTPVictim As New List(Of ctrlFreqPlot.Transponder)
        For Each Freq As Frequency In obj.vData.FreqData.Data
            Dim TP As New ctrlFreqPlot.Transponder
            TP.Direction = Direction.Downlink
            TP.Data = Freq
            If obj.assData IsNot Nothing AndAlso Freq.Equals(obj.assData.vFreq) Then
                TP.brushFillColor = Drawing.Color.FromArgb(255, 170, 170)
            Else
                TP.brushFillColor = Drawing.Color.FromArgb(220, 220, 220)
            End If
            lstTPVictim.Add(TP)
        Next
        Dim diaVictim As New ctrlFreqPlot.Diagram("Victim Frequency Data", lstTPVictim)
        'interferer frequency data
        Dim lstTPInterferer As New List(Of ctrlFreqPlot.Transponder)
        For Each Freq As Frequency In obj.iData.FreqData.Data
            Dim TP As New ctrlFreqPlot.Transponder
            TP.Direction = Direction.Downlink
            TP.Data = Freq
            If obj.assData IsNot Nothing AndAlso Freq.Equals(obj.assData.iFreq) Then
                TP.brushFillColor = Drawing.Color.FromArgb(255, 170, 170)
            Else
                TP.brushFillColor = Drawing.Color.FromArgb(220, 220, 220)
            End If
            lstTPInterferer.Add(TP)
        Next
        Dim diaInterferer As New ctrlFreqPlot.Diagram("Interferer Frequency Data", lstTPInterferer)
        'add diagrams
        cFreqPlotViewer.AddData(diaVictim)
        cFreqPlotViewer.AddData(diaInterferer)
        'add overlap (if it exists)
        If obj.assData IsNot Nothing AndAlso obj.assData.overlap IsNot Nothing Then
            cFreqPlotViewer.Overlaps.Add(New ctrlFreqPlot.Overlap(0, 1, obj.assData.overlap))
        End If
        'reset view
        cFreqPlotViewer.ResetView()
    End Sub
    ''' <summary>
    ''' Returns the earth station gain at offaxisAngle, or Nothing with strError set when no gain
    ''' can be found. Gain objects are cached per earth station in data, either interpolated or
    ''' looked up depending on blnAssumptionUseESInterpolation. A pattern that throws is flagged so
    ''' that later calls for the same station go straight to the built-in default pattern.
    ''' </summary>
    Private Shared Function Retrieve_OffAxisGain(ByVal data As Coordination.CI.DataCache, ByVal es As Coordination.Data.cAssociatedEarthStationData, ByVal offaxisAngle As Single, ByVal blnAssumptionUseESInterpolation As Boolean, ByRef strError As String) As Single?
        Dim dblEGain As Single? = Nothing
        ' Without antenna data there is no maximum gain for the default pattern either, so the
        ' case is abandoned at once.
        If es.CoAntenna Is Nothing Then
            strError = "No earth station data found, so this case has been ignored."
            Return dblEGain
        End If
        Dim blnUseDefaultPattern As Boolean = False
        If blnAssumptionUseESInterpolation Then
            ' The cache entry is created only on first use, so repeated calls for the same station
            ' with the same DataCache reuse it and keep its useDefaultPattern flag.
            Dim ESInterpolate As Coordination.CommonDataCache.ESInterpolateGain = data.lstESInterpolate.Find(es)
            If ESInterpolate Is Nothing Then
                'add cached location
                ESInterpolate = New Coordination.CommonDataCache.ESInterpolateGain(es)
                data.lstESInterpolate.Add(ESInterpolate)
            End If

            'if use default gain is true and diameter is 0, the earth station gain is what we initialized earth station's gain to
            If ESInterpolate.useDefaultPattern Then
                blnUseDefaultPattern = True
            Else
                Try
                    'gain at the selected location (max of gain data supplied, otherwise calculated using FL_1327 formula)
                    dblEGain = ESInterpolate.Gain(offaxisAngle)
                Catch ex As Coordination.CoordinationException
                    'unable to calculate location, so get only normal gain
                    strError = ex.Message
                    ' A CoordinationException is reported and yields Nothing without trying the
                    ' default pattern, unlike the two exception types below.
                    dblEGain = Nothing
                Catch ex As ITUAPI.APL.APLException
                    'unable to calculate location, so get only normal gain
                    ESInterpolate.useDefaultPattern = True
                    blnUseDefaultPattern = True
                Catch ex As Antenna_EarthStation.Antenna_EarthStationException
                    ' APL and earth station antenna failures both flag the cached entry, so every
                    ' later call for this station skips its own pattern and uses the default one.
                    ESInterpolate.useDefaultPattern = True
                    blnUseDefaultPattern = True
                End Try
            End If
        Else
            ' The lookup branch mirrors the interpolation branch but uses its own cache list, so
            ' the two modes keep separate entries and flags for the same station.
            Dim ESLookup As Coordination.CommonDataCache.ESLookupGain = data.lstESLookup.Find(es)
            If ESLookup Is Nothing Then
                'add cached location
                ESLookup = New Coordination.CommonDataCache.ESLookupGain(es)
                data.lstESLookup.Add(ESLookup)
            End If

            'if use default gain is true and diameter is 0, the earth station gain is what we initialized earth station's gain to
            If ESLookup.useDefaultPattern Then
                blnUseDefaultPattern = True
            Else
                Try
                    'gain at the selected location (max of gain data supplied, otherwise calculated using FL_1327 formula)
                    dblEGain = ESLookup.Gain(offaxisAngle)
                Catch ex As Coordination.CoordinationException
                    'unable to calculate location, so get only normal gain
                    strError = ex.Message
                    dblEGain = Nothing
                Catch ex As ITUAPI.APL.APLException
                    'unable to calculate location, so get only normal gain
                    ESLookup.useDefaultPattern = True
                    blnUseDefaultPattern = True
                Catch ex As Antenna_EarthStation.Antenna_EarthStationException
                    ESLookup.useDefaultPattern = True
                    blnUseDefaultPattern = True
                End Try
            End If
        End If
        'if using default pattern, we use the maximum gain and the default pattern to get the gain at the off axis angle selected
        If blnUseDefaultPattern Then
            ' The AP8_DEFAULT built-in pattern is built from the station's GainMax. If it also
            ' throws, its message replaces any earlier strError and Nothing is returned.
            Try
                Dim AP8 As New Antenna_EarthStation.BuiltIn(Antenna_EarthStation.BuiltIn.typAntenna.AP8_DEFAULT, es.CoAntenna.GainMax, Nothing, Nothing, Nothing)
                dblEGain = AP8.Gain(offaxisAngle)
            Catch ex As Antenna_EarthStation.Antenna_EarthStationException
                strError = "Unable to retrieve earth station off axis gain either through submitted pattern or through the default pattern, " & "error code: " & ex.Message & ", so this case has been ignored."
                dblEGain = Nothing
            End Try
        End If
        Return dblEGain
    End Function
    ''' <summary>
    ''' True only when the collection exists and at least one constraint is enabled; Nothing, an
    ''' empty collection or all-disabled constraints give False.
    ''' </summary>
    Private Shared Function ConstraintsExist(ByVal objConstraints As Constraints) As Boolean
        If objConstraints IsNot Nothing AndAlso objConstraints.Count > 0 Then
            For Each objConstraint As Constraint In objConstraints
                If objConstraint.blnEnabled Then
                    Return True
                End If
            Next
        End If

        Return False
    End Function

#End Region
#Region "Main Form Functions"
    ''' <summary>
    ''' Clears the selected grid item held by both data objects, but only once the form has been
    ''' initialized.
    ''' </summary>
    Private Sub frm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If IsInitialized Then
            UpdateSelectedVictim(Nothing)
            UpdateSelectedInterferer(Nothing)
        End If
    End Sub
#End Region
#Region "Input Data"
    Private Sub pgInputVictim_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pgInputVictim.Enter
        UpdateSelectedVictim(pgInputVictim.SelectedGridItem)
    End Sub
    Private Sub pgInputVictim_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles pgInputVictim.Leave
        UpdateSelectedVictim(Nothing)
    End Sub
    Private Sub pgInputVictim_SelectedGridItemChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.SelectedGridItemChangedEventArgs) Handles pgInputVictim.SelectedGridItemChanged
        UpdateSelectedVictim(pgInputVictim.SelectedGridItem)
    End Sub
    Private Sub pgInputVictim_PropertyValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) Handles pgInputVictim.PropertyValueChanged
        ' Acts only when the grid shows the victim input object. ValidateUpdate can reject an
        ' edit, and then no undo entry, refresh or recalculation happens.
        If TypeOf (sender) Is PropertyGrid Then
            Dim pg As PropertyGrid = CType(sender, PropertyGrid)
            If TypeOf (pg.SelectedObject) Is gInputDataVictim Then
                Dim obj As gInputDataVictim = CType(pg.SelectedObject, gInputDataVictim)

                If obj.ValidateUpdate(e) Then
                    ' prevData still holds the state from before this edit, so it serves as the
                    ' undo snapshot; an empty label means the change is not recorded.
                    Dim strUndo As String = obj.UndoLabel(e.ChangedItem, "Modify")
                    If strUndo <> "" Then
                        objInit.AddUndoOperation(strUndo, prevData)
                    End If

                    'property name
                    Dim strPropertyUpdated As String = e.ChangedItem.PropertyDescriptor.Name
                    'parent item name (if any) or "" if there is no parent
                    Dim strParentName As String = ""
                    ' The parent's name shows which sub-object was edited. Top-level properties
                    ' have no parent descriptor and give "".
                    If e.ChangedItem.Parent IsNot Nothing AndAlso e.ChangedItem.Parent.PropertyDescriptor IsNot Nothing Then
                        strParentName = e.ChangedItem.Parent.PropertyDescriptor.Name
                    End If
                    'update locked power psd 
                    Select Case strParentName
                        Case "Notice"
                            Select Case strPropertyUpdated
                                ' Changing the plan can add or remove the victim test points node.
                                Case "PlanID"
                                    'update victim test points
                                    UpdateVictimTestPoints()
                            End Select
                        Case "Emiss"
                            'check if locked power
                            If objInit.blnLockPowerPSD Then
                                ' Receives the pre-edit emission data from prevData together with
                                ' the edited property name, so it runs only before prevData is
                                ' refreshed below.
                                objInit.currentData.vData.Emiss.UpdateLockedPowerPSD(prevData.vData.Emiss, strPropertyUpdated)
                            End If
                        Case ""
                            'check if frequency data is updated
                            Select Case strPropertyUpdated
                                Case "FreqData"
                                    'update frequency chart
                                    ShowFreqData(objInit.currentData, freqPlot)
                            End Select
                    End Select
                    'make a new instance of the previous data
                    prevData = objInit.currentData.Clone
                    ' prevData is re-cloned only after the undo entry and the locked-value update
                    ' have used the pre-edit state. Reassigning it leaves the object already in
                    ' the undo list untouched.
                    pgInputVictim.Refresh()
                    UpdateToolbar()
                    ' Only changes that the data object marks as affecting results clear the
                    ' results and call UpdateMap, which still needs auto update to be checked.
                    If obj.RequiresUpdate(e.ChangedItem) Then
                        UpdateResult(Nothing)
                        UpdateMap()
                    End If
                End If
            End If
        End If
    End Sub
    Private Sub pgInputInterferer_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pgInputInterferer.Enter
        UpdateSelectedInterferer(pgInputInterferer.SelectedGridItem)
    End Sub
    ''' <summary>
    ''' Wired to the Leave events of both grids, so leaving either grid clears the interferer
    ''' selection.
    ''' </summary>
    Private Sub pgInputInterferer_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles pgInputVictim.Leave, pgInputInterferer.Leave
        UpdateSelectedInterferer(Nothing)
    End Sub
    Private Sub pgInputInterferer_SelectedGridItemChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.SelectedGridItemChangedEventArgs) Handles pgInputInterferer.SelectedGridItemChanged
        UpdateSelectedInterferer(pgInputInterferer.SelectedGridItem)
    End Sub
    ''' <summary>
    ''' Mirrors the victim handler, except that there is no Notice/PlanID case, so edits here never
    ''' add or remove test points.
    ''' </summary>
    Private Sub pgInputInterferer_PropertyValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) Handles pgInputInterferer.PropertyValueChanged
        If TypeOf (sender) Is PropertyGrid Then
            Dim pg As PropertyGrid = CType(sender, PropertyGrid)
            If TypeOf (pg.SelectedObject) Is gInputDataInterferer Then
                Dim obj As gInputDataInterferer = CType(pg.SelectedObject, gInputDataInterferer)
                If obj.ValidateUpdate(e) Then
                    Dim strUndo As String = obj.UndoLabel(e.ChangedItem, "Modify")
                    If strUndo <> "" Then
                        objInit.AddUndoOperation(strUndo, prevData)
                    End If

                    'property name
                    Dim strPropertyUpdated As String = e.ChangedItem.PropertyDescriptor.Name
                    'parent item name (if any) or "" if there is no parent
                    Dim strParentName As String = ""
                    If e.ChangedItem.Parent IsNot Nothing AndAlso e.ChangedItem.Parent.PropertyDescriptor IsNot Nothing Then
                        strParentName = e.ChangedItem.Parent.PropertyDescriptor.Name
                    End If
                    'update locked power psd 
                    Select Case strParentName
                        Case "Emiss"
                            'check if locked power
                            If objInit.blnLockPowerPSD Then
                                objInit.currentData.iData.Emiss.UpdateLockedPowerPSD(prevData.iData.Emiss, strPropertyUpdated)
                            End If
                        Case ""
                            'check if frequency data is updated
                            Select Case strPropertyUpdated
                                Case "FreqData"
                                    'update frequency chart
                                    ShowFreqData(objInit.currentData, freqPlot)
                            End Select
                    End Select
                    'make a new instance of the previous data
                    prevData = objInit.currentData.Clone
                    pgInputInterferer.Refresh()
                    UpdateToolbar()
                    If obj.RequiresUpdate(e.ChangedItem) Then
                        UpdateResult(Nothing)
                        UpdateMap()
                    End If
                End If
            End If
        End If
    End Sub
#End Region
#Region "Beam Data"
    ''' <summary>
    ''' Runs before the viewer applies an edit, so the clone is the pre-change state.
    ''' AddUndoOperation then stores a further clone of it.
    ''' </summary>
    Private Sub cBeamDataViewer_BeforeObjectChanged(ByVal sender As Object, ByVal e As ctrlBeamDataViewer.BeforeEventArgs) Handles cBeamDataViewer.BeforeObjectChanged
        prevData = objInit.currentData.Clone
        AddUndoOperation(e.strChange, prevData)
    End Sub
    ''' <summary>
    ''' Ignored until the form is initialized. Any change clears the results. Editing the map itself
    ''' marks it as no longer shown, and a change to a contour or service area may regenerate the
    ''' map when auto update is on.
    ''' </summary>
    Private Sub cBeamDataViewer_AfterObjectChanged(ByVal sender As Object, ByVal e As ctrlBeamDataViewer.AfterEventArgs) Handles cBeamDataViewer.AfterObjectChanged
        If IsInitialized Then
            'map no longer current
            If TypeOf (e.obj) Is BeamDataObjects.bCIDownlinkMap Then
                toolShowMap.Checked = False
                objInit.blnShowMap = False
            End If

            UpdateResult(Nothing)
            If TypeOf (e.obj) Is BeamDataObjects.bContourData OrElse TypeOf (e.obj) Is BeamDataObjects.bServiceAreaData Then
                'may need to update the map
                UpdateMap()
            End If
        End If
    End Sub
#End Region
#Region "Control References"
#End Region
End Class
