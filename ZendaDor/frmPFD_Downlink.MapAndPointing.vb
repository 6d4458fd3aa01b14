' Finds the interferer beam pointing and victim earth station (ES) locations that give the worst
' or best limit margin, and keeps the form's beam data tree, PFD map and input grids in step with
' objInit.currentData. FindPointingLocation opens a progress dialog whose Shown handler runs the
' search on a worker thread. The search grids candidate ES points and pointing points, scores each
' allowed pairing with the limit's Delta, and keeps the extreme value; the chosen pair then moves
' vES and iPointing. FindESLocation does a simpler synchronous search over ES points alone. Other
' members find nodes by position in the tree that InitializeBeamData builds: root, then the victim
' folder at index 0 and the interferer folder at index 1.
Imports ZendaDor.BeamDataObjects
Imports ZendaDor.Coordination
Imports ZendaDor.Coordination.Data

Partial Public Class frmPFD_Downlink
    Inherits frmDock
    Implements frmDockInterface

#Region "Variables"

#End Region

#Region "Find Location"

    ''' <summary> Locates 'best' pointing location for interferer ES. Outputs as undo/redo. </summary>
    Private Sub FindPointingLocation(ByVal blnWorstCase As Boolean, ByVal blnTPOnly As Boolean)
        ' The dialog, progress reporter and cancellation source all belong to this call, and the
        ' dialog and token source are disposed once ShowDialog returns.
        Dim frmWait As New frmProgress
        ' Progress(Of T) is created here on the UI thread, so its ProgressChanged handler runs on
        ' that thread and can update frmWait directly, even though the reports come from the
        ' worker.
        Dim objProgress As New Progress(Of ProgressEventArgs)
        Dim ctsSource As New Threading.CancellationTokenSource()
        Dim blnCancelled As Boolean = False
        Dim objResult As Tuple(Of PointF, PointF) = Nothing
        AddHandler objProgress.ProgressChanged, Sub(sender As Object, e As ProgressEventArgs) frmWait.Progress(e.intPercent, e.strMessage)
        ' The search starts only when the dialog is shown, so ShowDialog is already blocking
        ' before the work begins. The Finally block closes the dialog whether the search completes
        ' or is cancelled, and that close is what lets ShowDialog return.
        AddHandler frmWait.Shown, Async Sub(sender As Object, e As EventArgs)
                                      Try
                                          ' The search runs on the thread pool. After the Await,
                                          ' the code resumes on the UI thread, so objResult and
                                          ' blnCancelled are set before the dialog closes.
                                          objResult = Await Task.Run(Function() Me.FindPointingLocation(blnWorstCase, blnTPOnly, objProgress, ctsSource.Token))
                                      Catch ex As OperationCanceledException
                                          ' A cancel is raised by ct.ThrowIfCancellationRequested
                                          ' inside the search loop. It leaves objResult as
                                          ' Nothing, and the flag stops the result code below from
                                          ' showing a "not found" message.
                                          blnCancelled = True
                                      Finally
                                          frmWait.Close()
                                      End Try
                                  End Sub

        ' Both branches pass ctsSource to the dialog, which lets it request cancellation. Only the
        ' text shown to the user differs between worst and best case.
        If blnWorstCase Then
            frmWait.ShowDialog(Me.ParentForm, ctsSource, "Finding Pointing Location...", frmProgress.enumMessage.typNone, "Please wait while worst case pointing location is identified.")
        Else
            frmWait.ShowDialog(Me.ParentForm, ctsSource, "Finding Pointing Location...", frmProgress.enumMessage.typNone, "Please wait while best case pointing location is identified.")
        End If

        If frmWait IsNot Nothing Then frmWait.Dispose()
        If ctsSource IsNot Nothing Then ctsSource.Dispose()

        ' Nothing is done after a cancel. A Nothing result without a cancel covers two cases: no
        ' orbital position, or no pointing point that passed the filters.
        If blnCancelled = False Then
            If objResult IsNot Nothing Then
                'Found a point.

                'Use the current data objects, as they may have been changed since the Start.
                With objInit.currentData
                    ' Item2 is the victim ES location and Item1 is the pointing boresight,
                    ' matching the order in which FindPointingAndESLocation builds the tuple.
                    .vES.PerformMove(objResult.Item2)
                    .iPointing.PerformMove(objResult.Item1)
                End With

                ' Passing Nothing to UpdateResult clears any stored single result, because the
                ' pair found here is not held as a Result object.
                UpdateResult(Nothing)
                Me.cBeamDataViewer.RefreshDisplay(False)
            Else
                'No point found.
                If blnWorstCase Then
                    Main.MessageBox(Me, "frmPFD_Downlink.FindPointingLocationBackGround.WorstLocationNotFound", "Error Finding Worst Case Location", frmMessage.enumMessage.typError, "No worst case pointing location was found.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                Else
                    Main.MessageBox(Me, "frmPFD_Downlink.FindPointingLocationBackGround.BestLocationNotFound", "Error Finding Best Case Location", frmMessage.enumMessage.typError, "No best case pointing location was found.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Synchronous counterpart of FindPointingLocation. It keeps the current interferer pointing,
    ''' tries every candidate ES point, and moves only vES to the point whose Delta is lowest (worst
    ''' case) or highest (best case). If the interferer has no orbital position, it returns without
    ''' any message.
    ''' </summary>
    Private Sub FindESLocation(ByVal blnWorstCase As Boolean, ByVal blnTPOnly As Boolean)
        'Returns the 'best' pointing location for a given set of ES data.
        Me.Cursor = Cursors.WaitCursor
        ' Set when the grid is empty, and possibly filled by ConstructResults. It is shown after
        ' the With block, so the user can see both a "not found" message and an error message.
        Dim strError As String = ""
        With objInit.currentData
            'Check this and return a list of results.
            If .iData.Notice.OrbitalPosition_Value IsNot Nothing Then
                ' Passing Nothing gives the default CancellationToken, which is never cancelled,
                ' so this grid build runs to completion.
                Dim lstES As List(Of PointF) = Me.ConstructGridPointsForES(objInit.currentData, blnTPOnly, Nothing)
                If lstES.Count = 0 Then
                    strError = "No applicable points found within service area for beam " & .iData.Beam.BeamName & "."
                Else
                    ' lstResults is indexed alongside lstES: the index chosen below is used to
                    ' read both lists.
                    Dim lstResults As List(Of PFD_DownlinkGSO.Result) = ConstructResults(objInit.currentData, lstES, objInit.blnUsePointing, strError, Nothing, Nothing)
                    'And findn best pointing location.
                    Dim sngValue As Nullable(Of Double) = Nothing
                    Dim intValue As Nullable(Of Integer) = Nothing
                    Dim vGroup As cGroupData = Nothing
                    ' The group objects are filled through the ByRef argument. Their frequency
                    ' data is set before Delta uses them in the loop.
                    .ToVData(New cNoticeData, New cBeamData, vGroup)
                    vGroup.Freq = .vData.FreqData
                    Dim iGroup As cGroupData = Nothing
                    .ToIData(New cNoticeData, New cBeamData, iGroup, New cEmissionData)
                    iGroup.Freq = .iData.FreqData

                    ' Entries that are Nothing are skipped, so an ES point without a result can
                    ' never be chosen.
                    For i As Integer = 0 To lstResults.Count - 1
                        If lstResults(i) IsNot Nothing Then
                            'Check this value.
                            Dim sngResult As Double = .limit.Delta(vGroup, iGroup, lstResults(i))
                            ' Strict comparisons mean a tie keeps the earlier index. For example,
                            ' Deltas of 2, -1 and -1 pick index 1 in worst case and index 0 in
                            ' best case.
                            If blnWorstCase Then
                                If sngValue IsNot Nothing AndAlso Not (sngResult < sngValue) Then Continue For
                                intValue = i
                                sngValue = sngResult
                            Else
                                If sngValue IsNot Nothing AndAlso Not (sngResult > sngValue) Then Continue For
                                intValue = i
                                sngValue = sngResult
                            End If
                        End If
                    Next

                    ' intValue stays Nothing when every result is Nothing. The Count check guards
                    ' reading lstES with an index taken from lstResults.
                    If intValue IsNot Nothing AndAlso lstES.Count > intValue Then
                        Me.Cursor = Cursors.Default
                        Dim pntValue As PointF = lstES(intValue)
                        .vES.PerformMove(pntValue)
                        UpdateResult(lstResults(intValue))
                        Me.cBeamDataViewer.RefreshDisplay(False)
                    Else
                        'No point found.
                        If blnWorstCase Then
                            Main.MessageBox(Me, "frmPFD_Downlink.FindESLocation.WorstLocationNotFound", "Error Finding Worst Case Location", frmMessage.enumMessage.typError, "No worst case earth station location was found.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                        Else
                            Main.MessageBox(Me, "frmPFD_Downlink.FindESLocation.BestLocationNotFound", "Error Finding Best Case Location", frmMessage.enumMessage.typError, "No best case earth station location was found.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                        End If
                    End If
                End If
            End If
        End With
        ' Checked outside the With block, so it also reports the empty-grid error set above.
        If strError <> "" Then
            If blnWorstCase Then
                Main.MessageBox(Me, "frmPFD_Downlink.FindESLocation.WorstError", "Error Finding Worst Case Location", frmMessage.enumMessage.typError, "The following error occurred trying to find the worst case earth station location: '" & strError & "'", frmMessage.enumButton.Button1, "OK", "", "", "", False)
            Else
                Main.MessageBox(Me, "frmPFD_Downlink.FindESLocation.BestError", "Error Finding Best Case Location", frmMessage.enumMessage.typError, "The following error occurred trying to find the best case earth station location: '" & strError & "'", frmMessage.enumButton.Button1, "OK", "", "", "", False)
            End If
        End If
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary> Constructs a series of points at which the ES can point to.</summary>
    ''' <remarks>Borrowed from frmPFD_Uplink.ConstructGridPointsForES.</remarks>
    Private Function ConstructGridPointsForES(ByVal obj As InputDataHolder, ByVal blnTPOnly As Boolean, ct As Threading.CancellationToken) As List(Of PointF)
        ' Builds the candidate victim ES points. Without blnTPOnly it takes a grid: a drawn grid
        ' node under the victim folder filtered by the limit's applicable region, or else a
        ' service-area grid. For the plans that need them, it then appends test points. With
        ' blnTPOnly and a plan that needs no test points, the list is empty.
        Dim lstPoints As New List(Of PointF)
        'Add the grid data (if it is allowed by the current limits and if the option is not checked to minimum points).
        Dim iNotice As cNoticeData = Nothing
        Dim iBeam As cBeamData = Nothing
        Dim iGroup As cGroupData = Nothing
        Dim iEmiss As cEmissionData = Nothing
        obj.ToIDataForLimit(iNotice, iBeam, iGroup, iEmiss)
        Dim strError As String = ""
        ' objServiceArea is Nothing when the limit returns no applicable region. In that case,
        ' neither grid points nor test points are filtered by region.
        Dim objServiceArea As ZendaDor.ServiceArea_SpaceStation.interfaceSpaceStationSA = obj.limit.ApplicableRegion(iGroup, strError)

        If Not blnTPOnly Then
            'Return the victim beam service area.
            Dim nodData As TreeNode = Nothing
            ' Nodes(0).Nodes(0) is the victim folder. A bGridData node there takes priority over
            ' any generated grid.
            Call GlobalRoutines.FindChildByType(cBeamDataViewer.treeData.Nodes(0).Nodes(0), GetType(bGridData), nodData)
            If nodData Is Nothing Then
                ' With no applicable region, the victim service area is gridded directly.
                ' Otherwise the applicable region is gridded and only points inside the victim
                ' service area are kept, so every candidate lies in both. Both paths need vSA.SA;
                ' without it the list stays empty.
                If objServiceArea Is Nothing Then
                    If obj.vSA IsNot Nothing AndAlso obj.vSA.SA IsNot Nothing Then
                        lstPoints = obj.vSA.SA.Grid(Options.GridResolution, Nothing, True, ct)
                    End If
                Else
                    If obj.vSA IsNot Nothing AndAlso obj.vSA.SA IsNot Nothing Then
                        lstPoints = objServiceArea.Grid(Options.GridResolution, Nothing, True, ct)
                        lstPoints = obj.vSA.SA.lstInsideSA(lstPoints, Nothing, ct)
                    End If
                End If
            Else
                lstPoints = CType(nodData.Tag, bGridData).ToListOfPointF
                If objServiceArea IsNot Nothing Then
                    lstPoints = objServiceArea.lstInsideSA(lstPoints, Nothing, ct)
                End If
            End If
        End If

        'Add the victim test points if there are any.
        If Me.NeedVictimTestPoints(obj) Then
            'Add only those that do not already exist from the data generated above.
            For Each tpPnt In obj.vTP.Data
                ' Duplicates are found by exact PointF equality, so a test point that differs only
                ' slightly from a grid point is still added.
                If Not lstPoints.Contains(tpPnt.Location) Then
                    ' GetValueOrDefault turns an undetermined InsideSA result into False, so such
                    ' a test point is dropped.
                    If objServiceArea IsNot Nothing AndAlso Not objServiceArea.InsideSA(tpPnt.Location).GetValueOrDefault Then
                        'Do not include points outside the SA.
                    Else
                        lstPoints.Add(tpPnt.Location)
                    End If
                End If
            Next
        End If

        Return lstPoints
    End Function

    ''' <summary> Constructs a series of points at which the interferer beam can point to.</summary>
    Private Function ConstructPointingGrid(ByVal obj As InputDataHolder, ct As Threading.CancellationToken) As List(Of PointF)
        ' Builds the candidate interferer boresight points. A drawn grid under the interferer
        ' folder (Nodes(0).Nodes(1)) is used as it stands; otherwise the interferer service area
        ' is gridded. If neither exists, the list is empty and the pointing search finds nothing.
        Dim lstPoints As New List(Of PointF)
        'Add the grid data (if it is allowed by the current limits and if the option is not checked to minimum points).
        Dim nodPointing As TreeNode = Nothing
        Call GlobalRoutines.FindChildByType(cBeamDataViewer.treeData.Nodes(0).Nodes(1), GetType(bGridData), nodPointing)
        If nodPointing Is Nothing Then
            'No grid data exists in a beam operational all operation, so may be ok.
            If obj.iSA IsNot Nothing AndAlso obj.iSA.SA IsNot Nothing Then lstPoints = obj.iSA.SA.Grid(Options.GridResolution, Nothing, True, ct)
        Else
            lstPoints = CType(nodPointing.Tag, bGridData).ToListOfPointF
        End If

        Return lstPoints
    End Function

    ''' <summary>
    ''' Returns the bEarthStationData node that FindChildByType reports under the first root node.
    ''' It returns Nothing when the tree has no nodes, which guards the Nodes(0) access.
    ''' </summary>
    Private Function RetrieveESNode(ByVal cViewer As ctrlBeamDataViewer) As TreeNode
        If cViewer.treeData.Nodes.Count > 0 Then
            Dim nodRoot As TreeNode = cViewer.treeData.Nodes(0)
            Dim nodESData As TreeNode = Nothing
            GlobalRoutines.FindChildByType(nodRoot, GetType(bEarthStationData), nodESData)
            Return nodESData
        End If
        Return Nothing
    End Function

#End Region

#Region "Undo/Redo"

    ''' <summary>
    ''' Passes a Clone of obj, together with the given label, to objInit's undo stack, then calls
    ''' UpdateToolbar.
    ''' </summary>
    Private Sub AddUndoOperation(ByVal strChange As String, ByVal obj As InputDataHolder)
        'Adds the given input operations to the undo/redo stack and updates the toolstrip.
        Me.objInit.AddUndoOperation(strChange, obj.Clone)
        UpdateToolbar()
    End Sub
#End Region

#Region "Update Window"

    ''' <summary>
    ''' Called after the victim PlanID changes, so the tree shows test points exactly when
    ''' NeedVictimTestPoints is True.
    ''' </summary>
    Private Sub UpdateVictimTestPoints()
        'Removes or adds the victim test points object if it is needed.
        'Test points are needed for certain planId = ('SpaceStationList', 'Agreement071', 'Art21.5Mod071', 'VictimEarthStation').

        If Me.NeedVictimTestPoints(objInit.currentData) Then
            'Add the test points object if it is not in the tree.
            Me.AddVictimTestPoints()
        Else
            'Remove the test points object if it is in the tree.
            Me.RemoveVictimTestPoints()
        End If
    End Sub

    ''' <summary>
    ''' Same plan list that InitializeBeamData uses when it first builds the tree. The two must be
    ''' kept in step, or the tree and the ES grid will disagree about test points.
    ''' </summary>
    Private Function NeedVictimTestPoints(ByVal obj As InputDataHolder) As Boolean
        Select Case obj.vData.Notice.PlanID
            Case FilingData.NoticeData.typPlanID.AP30, FilingData.NoticeData.typPlanID.AP30A, FilingData.NoticeData.typPlanID.AP30_A_R2, FilingData.NoticeData.typPlanID.AP30B
                Return True
            Case Else
                Return False
        End Select
    End Function
    Private Sub AddVictimTestPoints()
        ' Removing first ensures that repeated calls never leave two test point nodes.
        Call RemoveVictimTestPoints()

        Dim nodSA As TreeNode = Nothing
        Call GlobalRoutines.FindChildByType(cBeamDataViewer.treeData.Nodes(0).Nodes(0), GetType(bServiceAreaData), nodSA)
        If nodSA IsNot Nothing Then
            'Ensure that key information is set for the test point object.
            With objInit.currentData.vTP
                .AllowRemove = False
                .DiagramName = "Victim Test Points"
                ' The reference-situation display flag is set only for the AP30B plan.
                .blnShowRefSitSE = (objInit.currentData.vData.Notice.PlanID = FilingData.NoticeData.typPlanID.AP30B)
            End With
            ' Inserted at index 0 under the victim service area node, so it sits ahead of the
            ' victim ES node that InitializeBeamData added there. If no service area node is
            ' found, nothing is added.
            nodSA.Nodes.Insert(0, objInit.currentData.vTP.ToNode(cBeamDataViewer))
            cBeamDataViewer.RefreshDisplay(False)
        End If
    End Sub
    Private Sub RemoveVictimTestPoints()
        Dim nodTestData As TreeNode = Nothing
        ' Searches the victim folder for a bEarthStationList node and removes what it finds.
        GlobalRoutines.FindChildByType(cBeamDataViewer.treeData.Nodes(0).Nodes(0), GetType(bEarthStationList), nodTestData)
        If nodTestData IsNot Nothing Then
            nodTestData.Remove()
            cBeamDataViewer.RefreshDisplay(False)
        End If
    End Sub

    ''' <summary>
    ''' RemoveMap runs first, so at most one map node exists. If GenerateMap fails, the Show Map
    ''' button is unchecked. Either way, objInit.blnShowMap ends equal to the button state.
    ''' </summary>
    Private Sub AddMap()
        'Draws the PFD map and adds to the display.
        RemoveMap()

        Dim objMap As New bPFDMap(objInit.currentData, objInit.blnUsePointing)
        If objMap.GenerateMap Then
            'Insert this map into the display window.
            Dim nodMap As TreeNode = objMap.ToNode(Me.cBeamDataViewer)
            '...and add to the General node object (the first element in the treedata pair).
            Dim nodData As TreeNode = Nothing
            ' The map is placed under the first bServiceAreaData node found from the root, then
            ' selected, scrolled into view and focused.
            Call GlobalRoutines.FindChildByType(cBeamDataViewer.treeData.Nodes(0), GetType(bServiceAreaData), nodData)
            If nodData IsNot Nothing Then
                nodData.Nodes.Add(nodMap)
                nodMap.TreeView.SelectedNode = nodMap
                nodMap.EnsureVisible()
                nodMap.TreeView.Focus()
            End If
        Else
            'There is a problem with the map, and therefore do not display it.
            toolShowMap.Checked = False
        End If

        objInit.blnShowMap = toolShowMap.Checked
    End Sub
    ''' <summary>
    ''' Unlike RemoveMap's other callers, this does not change toolShowMap. It only copies the
    ''' button's current state into objInit.
    ''' </summary>
    Private Sub RemoveMap()
        'Removes the PFD map from the display.
        Dim nodData As TreeNode = Nothing
        Call GlobalRoutines.FindChildByType(cBeamDataViewer.treeData.Nodes(0), GetType(bPFDMap), nodData)
        If nodData IsNot Nothing Then
            nodData.Remove()
            Me.cBeamDataViewer.RefreshDisplay(False)
        End If

        objInit.blnShowMap = toolShowMap.Checked
    End Sub

#End Region

#Region "Property Value Changed"

    ''' <summary>
    ''' Tells the victim data which grid item is selected (Nothing clears it), then refreshes the
    ''' grid while keeping that selection.
    ''' </summary>
    Private Sub UpdateSelectedVictim(ByVal obj As GridItem)
        objInit.currentData.vData.UpdateSelected(obj)
        Me.pgInputVictim.RefreshKeepSelection(obj)
    End Sub

    Private Sub UpdateSelectedInterferer(ByVal obj As GridItem)
        objInit.currentData.iData.UpdateSelected(obj)
        Me.pgInputInterferer.RefreshKeepSelection(obj)
    End Sub

    ''' <summary>
    ''' True only when all four hold: the limit allows the Article 21 steerable method, the plan is
    ''' not AP30B, the beam is steerable, and the beam gain is at least
    ''' PFD_DownlinkGSO.MinSteerableGain.
    ''' </summary>
    Private Function AllowArticle21Steerability(objNotice As cNoticeData, objBeam As cBeamData, objLimit As PFD_Downlink_Limits.interfaceLimit) As Boolean
        Return (objLimit.AllowArticle21SteerableMethod AndAlso objNotice.PlanID <> FilingData.NoticeData.typPlanID.AP30B AndAlso objBeam.IsSteerable AndAlso objBeam.Gain.Value >= PFD_DownlinkGSO.MinSteerableGain)
    End Function

#End Region

#Region "Initialise"

    ''' <summary>
    ''' Replaces the interferer pointing object and its node. It keeps the previous pointing
    ''' location if one exists; otherwise it starts at x = orbital position, y = 0. If the
    ''' interferer has no orbital position, the old node is still removed and nothing replaces it.
    ''' </summary>
    Private Sub AddBeamPointing(Optional ByVal blnRefreshDisplay As Boolean = True)
        'Add the int. sat. beam pointing element.
        Call RemoveBeamPointing(True)
        ' The Nullable(Of Single) is checked before the implicit conversion to Single when
        ' building the PointF.
        Dim sngOpR As Nullable(Of Single) = objInit.currentData.iData.Notice.OrbitalPosition_Value
        If sngOpR IsNot Nothing Then
            Dim pntPointing As New PointF(sngOpR, 0)
            If objInit.currentData.iPointing IsNot Nothing Then
                pntPointing = objInit.currentData.iPointing.Location
            End If
            Dim objES As New bEarthStationData("Int. Beam Pointing", pntPointing, bEarthStationData.typES.BeamPointing, sngOpR)
            objES.AllowRemove = False
            objES.DiagramName = "Int. Beam Pointing"
            objES.DiagramColor = Color.Red
            objInit.currentData.iPointing = objES
            'Update display.
            Dim tnRef As TreeNode = objES.ToNode(cBeamDataViewer)
            'Folder data is always located as the first child in the tree.
            cBeamDataViewer.treeData.Nodes(0).Nodes(1).Nodes.Add(tnRef)
            If blnRefreshDisplay Then cBeamDataViewer.RefreshDisplay(False)
        End If
    End Sub
    Private Sub RemoveBeamPointing(Optional ByVal blnRefreshDisplay As Boolean = True)
        Dim objPointing As TreeNode = Nothing
        ' Takes the first bEarthStationData node that FindChildByType reports under the interferer
        ' folder.
        Call GlobalRoutines.FindChildByType(cBeamDataViewer.treeData.Nodes(0).Nodes(1), GetType(bEarthStationData), objPointing)
        If objPointing IsNot Nothing Then
            objPointing.Remove()
            If blnRefreshDisplay Then cBeamDataViewer.RefreshDisplay(False)
        End If
    End Sub

    ''' <summary>
    ''' Worker-thread part of the pointing search. It reads objInit.currentData and the tree as they
    ''' are at the start, builds both grids, extracts the limit inputs, and hands them to
    ''' FindPointingAndESLocation. It returns Nothing when there is no interferer orbital position.
    ''' </summary>
    Private Function FindPointingLocation(ByVal blnWorstCase As Boolean, ByVal blnTPOnly As Boolean, ByVal objProgress As IProgress(Of ProgressEventArgs), ct As Threading.CancellationToken) As Tuple(Of PointF, PointF)
        With objInit.currentData
            'Check this and return a list of results.
            If .iData.Notice.OrbitalPosition_Value IsNot Nothing Then
                objProgress.Report(New ProgressEventArgs(0, "Initialising data..."))

                Dim lstES As List(Of PointF) = Me.ConstructGridPointsForES(objInit.currentData, blnTPOnly, ct)
                Dim lstPointing As List(Of PointF) = Me.ConstructPointingGrid(objInit.currentData, ct)

                Dim vNotice As cNoticeData = Nothing
                Dim vBeam As cBeamData = Nothing
                Dim vGroup As cGroupData = Nothing
                .ToVDataForLimit(vNotice, vBeam, vGroup)
                Dim iNotice As cNoticeData = Nothing
                Dim iBeam As cBeamData = Nothing
                Dim iGroup As cGroupData = Nothing
                Dim iEmiss As cEmissionData = Nothing
                ' Only iEmiss and vGroup are used from these outputs. The emission's parent chain
                ' provides the group, beam gain and orbital position used later.
                .ToIDataForLimit(iNotice, iBeam, iGroup, iEmiss)

                objProgress.Report(New ProgressEventArgs(0, "Analysing pointing..."))
                Return FindPointingAndESLocation(vGroup, iEmiss, lstES, lstPointing, .limit, blnWorstCase, objProgress, ct)
            Else
                Return Nothing
            End If
        End With
    End Function
    ''' <summary>
    ''' For each boresight point whose gain from iCO is exactly 0, it sets a steerable antenna to
    ''' that boresight. It then finds the ES point with the lowest Delta, which is the least
    ''' protected point for that pointing. Across boresights, it keeps the lowest such minimum in
    ''' worst case and the highest in best case. Ties keep the earlier index, and the result is
    ''' (boresight, ES point).
    ''' </summary>
    Private Function FindPointingAndESLocation(ByVal vGroup As cGroupData, ByVal iEmiss As cEmissionData, ByVal objGrid As List(Of PointF), ByVal objGridPointing As List(Of PointF), ByVal objLimit As PFD_Downlink_Limits.interfaceLimit, ByVal blnWorstCase As Boolean, ByVal objProgress As IProgress(Of ProgressEventArgs), ct As Threading.CancellationToken) As Tuple(Of PointF, PointF)
        'Returns the 'best' pointing location for the given ES based on operational all operation.

        Dim obj As New Antenna_SpaceStation.Article21SteerableDefault
        With obj
            ' Only the orbital location is set here. The boresight is set inside the loop for each
            ' pointing point.
            .OrbitalLocation = iEmiss.Parent.Parent.Parent.OrbitalPosition
        End With
        Dim iMaxGain As Single = iEmiss.Parent.Parent.Gain

        Dim intPointingBoresight As Nullable(Of Integer) = Nothing
        Dim dblPointingValue As Nullable(Of Double) = Nothing
        Dim intLocation As Nullable(Of Integer) = Nothing

        'Now, use Antenna_SpaceStation.lstIsGeoArc to identify which points can be operated with.
        Dim lstIsGeoArcGIMS As List(Of Nullable(Of Single)) = objInit.currentData.iCO.Antenna.lstGain(Nothing, objGrid, Antenna_SpaceStation.typGain.IgnorePointingAndRotationalError, Nothing, ct)
        ' Only boresight points whose gain value is exactly 0 are tried; all other pointing points
        ' are skipped.
        Dim lstIsGeoArcBoresight As List(Of Nullable(Of Single)) = objInit.currentData.iCO.Antenna.lstGain(Nothing, objGridPointing, Antenna_SpaceStation.typGain.IgnorePointingAndRotationalError, Nothing, ct)

        Dim intTotal As Integer = objGridPointing.Count
        ' Reports about every 1% of progress. For example, 1000 points gives an interval of 10,
        ' while 50 points gives CInt(0.5) = 0, which Math.Max raises to 1.
        Dim intUpdateEvery As Integer = Math.Max(CInt(intTotal / 100), 1)
        For i As Integer = 0 To objGridPointing.Count - 1
            If i Mod intUpdateEvery = 0 Then
                ' For example, i = 500 of 1000 reports 50%.
                objProgress.Report(New ProgressEventArgs(CInt(i * 100 / intTotal), ""))
            End If
            Dim dblCurrentValue As Nullable(Of Double) = Nothing

            Dim sngArcGIMS As Nullable(Of Single) = lstIsGeoArcBoresight(i)
            If sngArcGIMS IsNot Nothing AndAlso sngArcGIMS = 0 Then
                'Get the GIMS value.
                Dim pntLocation As PointF = objGridPointing(i)

                If dblCurrentValue Is Nothing OrElse dblCurrentValue > 0 Then
                    'Set the pointing of the dummy operation to verify the ES is inside this service area.
                    obj.Boresight = pntLocation
                    'And get the emission gain.

                    Dim lstGainArc As List(Of Nullable(Of Single)) = obj.lstGain(iMaxGain, objGrid, Antenna_SpaceStation.typGain.IgnorePointingAndRotationalError, Nothing, ct)

                    Dim value_intValue As Nullable(Of Integer) = Nothing
                    Dim value_dblValue As Nullable(Of Double) = Nothing
                    Dim value_dblReturnDegradation As Nullable(Of Single) = Nothing
                    For j As Integer = 0 To objGrid.Count - 1
                        If lstIsGeoArcGIMS(j) IsNot Nothing Then
                            Dim ptTestLocation As PointF = objGrid(j)

                            ' Combines the GIMS gain with the steered antenna's gain relative to
                            ' the maximum. For example, a GIMS value of -3, an antenna gain of 40
                            ' and a maximum of 45 give min(-3, -5) = -5, so the result uses 45 +
                            ' -5 = 40.
                            Dim sngSupArt21GIMS As Single = Article21AntennaGainLookup(lstIsGeoArcGIMS(j), iMaxGain, lstGainArc(j))
                            'Verify result.
                            dblCurrentValue = objLimit.Delta(vGroup, iEmiss.Parent, New PFD_DownlinkGSO.Result(ptTestLocation, iEmiss.Parent.Parent.Parent.OrbitalPosition, iMaxGain + sngSupArt21GIMS, iEmiss.MaxPower, iEmiss.MaxPSD, iEmiss.NecessaryBandwidth))
                            ' This inner minimum is taken the same way for both worst and best
                            ' case. A tie keeps the earlier ES point.
                            If value_intValue IsNot Nothing AndAlso Not (dblCurrentValue < value_dblValue.Value) Then Continue For
                            value_intValue = j
                            value_dblValue = dblCurrentValue
                            value_dblReturnDegradation = sngSupArt21GIMS
                        End If
                    Next
                    If value_intValue IsNot Nothing Then
                        'If value_intValue is nothing, then there is no point within the IDR service area that the operation will protect.
                        'If value_dblValue is nothing or return is worst case and value is better than the previous or return is not worst case and value is worse than the previous...
                        If intLocation Is Nothing OrElse (blnWorstCase AndAlso value_dblValue.Value < dblPointingValue.Value OrElse Not blnWorstCase AndAlso value_dblValue.Value > dblPointingValue.Value) Then
                            intLocation = value_intValue
                            dblPointingValue = value_dblValue
                            intPointingBoresight = i
                        End If
                    End If
                End If
            End If

            ' Checked once per boresight point, after the work for it. Cancellation throws
            ' OperationCanceledException, which the dialog's Shown handler catches.
            ct.ThrowIfCancellationRequested()
        Next

        ' intLocation is always set together with intPointingBoresight, so reading
        ' objGrid(intLocation) is valid here.
        If intPointingBoresight IsNot Nothing Then
            'Return the pointing direction and the interfered with location.
            Return New Tuple(Of PointF, PointF)(objGridPointing(intPointingBoresight), objGrid(intLocation))
        Else
            'If no pointing location exists, then exit out of this function. 
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Gives the gain offset to add to the maximum gain. When the steered antenna gain is known,
    ''' the offset is the smaller of the GIMS value and that gain minus the maximum; otherwise it is
    ''' the GIMS value alone.
    ''' </summary>
    Private Function Article21AntennaGainLookup(relGainGIMS As Single, sngGainMax As Single, gainAntenna As Nullable(Of Single)) As Single
        'Refer to Module 6 of the working group 7J meeting Nov 2017.
        If gainAntenna IsNot Nothing Then
            Return Math.Min(relGainGIMS, gainAntenna.Value - sngGainMax)
        Else
            Return relGainGIMS
        End If
    End Function

    Private Sub UpdateDisplay()
        ' The left panel of splitMain collapses only when both input and result are hidden, and
        ' the whole split is hidden only when all three options are off.
        Me.splitMain.Panel1Collapsed = (Not mnuShowInput.Checked AndAlso Not mnuShowResult.Checked)
        Me.splitMain.Panel2Collapsed = (Not mnuShowBeam.Checked)
        Me.splitLeft.Panel1Collapsed = (Not mnuShowInput.Checked)
        Me.splitLeft.Panel2Collapsed = (Not mnuShowResult.Checked)
        Me.splitMain.Visible = (mnuShowInput.Checked OrElse mnuShowResult.Checked OrElse mnuShowBeam.Checked)
    End Sub


    ''' <summary>
    ''' Shared so that it can build the tree from any InputDataHolder. It clears treeData and adds
    ''' one root, with the victim folder as child 0 and the interferer folder as child 1. Other
    ''' members reach nodes through those indexes, so this order must not change.
    ''' </summary>
    Private Shared Sub InitializeBeamData(obj As InputDataHolder, cViewer As ctrlBeamDataViewer)


        Dim lstNodes As New List(Of TreeNode)
        '---
        Dim objCaption As New bFolderData("Beam Data")
        Dim nodCaption As TreeNode = objCaption.ToNode(cViewer)

        '---
        Dim objData As New bFolderData("Victim Data")
        Dim nodData As TreeNode = objData.ToNode(cViewer)

        obj.vSA.AllowUndoRedo = False
        obj.vSA.AllowRemove = False
        obj.vSA.DiagramName = "Victim Service Area"
        obj.vSA.DiagramColor = Color.Green
        Dim nodSA As TreeNode = obj.vSA.ToNode(cViewer)
        nodData.Nodes.Add(nodSA)

        obj.vTP.AllowRemove = False
        obj.vTP.DiagramName = "Victim Test Points"
        ' Same plan list as NeedVictimTestPoints. Here test points go under the victim service
        ' area node before the victim ES node.
        Select Case obj.vData.Notice.PlanID
            Case FilingData.NoticeData.typPlanID.AP30, FilingData.NoticeData.typPlanID.AP30A, FilingData.NoticeData.typPlanID.AP30_A_R2, FilingData.NoticeData.typPlanID.AP30B
                nodSA.Nodes.Add(obj.vTP.ToNode(cViewer))
        End Select

        obj.vES.AllowRemove = False
        obj.vES.DiagramName = "Victim ES Location"
        Dim nodES As TreeNode = obj.vES.ToNode(cViewer)
        nodSA.Nodes.Add(nodES)

        '---
        Dim objInt As New bFolderData("Interferer Data")
        Dim nodInt As TreeNode = objInt.ToNode(cViewer)

        obj.iCO.AllowUndoRedo = False
        obj.iCO.AllowRemove = False
        obj.iCO.DiagramName = "Interferer Gain Contour"
        Dim nodCO As TreeNode = obj.iCO.ToNode(cViewer)
        nodInt.Nodes.Add(nodCO)

        obj.iSA.AllowUndoRedo = False
        obj.iSA.AllowRemove = False
        obj.iSA.DiagramName = "Interferer Service Area"
        obj.iSA.DiagramColor = Color.Orange
        Dim nodSAArc As TreeNode = obj.iSA.ToNode(cViewer)
        nodInt.Nodes.Add(nodSAArc)

        ' If iPointing is Nothing, the interferer folder has no pointing node until
        ' AddBeamPointing adds one.
        If obj.iPointing IsNot Nothing Then
            'FindPointingLocation is automatically executed in NewObject so iPointing should exist.
            obj.iPointing.AllowRemove = False
            obj.iPointing.DiagramName = "Int. Beam Pointing"
            obj.iPointing.DiagramColor = Color.Red
            Dim nodPointing As TreeNode = obj.iPointing.ToNode(cViewer)
            nodInt.Nodes.Add(nodPointing)
        End If

        '...and add other interferer information.    
        nodCaption.Nodes.Add(nodData)
        nodCaption.Nodes.Add(nodInt)
        nodCaption.ExpandAll()
        lstNodes.Add(nodCaption)

        'Update the form.
        cViewer.treeData.Nodes.Clear()
        ' lstNodes always holds the single caption node here, so the root is always selected.
        If lstNodes.Count > 0 Then
            cViewer.treeData.Nodes.AddRange(lstNodes.ToArray)
            cViewer.treeData.SelectedNode = cViewer.treeData.Nodes(0)
        End If
    End Sub

    ''' <summary>
    ''' Clears the selection held by both data objects before the form closes.
    ''' </summary>
    Private Sub frm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        UpdateSelectedVictim(Nothing)
        UpdateSelectedInterferer(Nothing)
    End Sub

    Private Sub pgInputVictim_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pgInputVictim.Enter
        UpdateSelectedVictim(pgInputVictim.SelectedGridItem)
    End Sub
    Private Sub pgInputVictim_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles pgInputVictim.Leave
        UpdateSelectedVictim(Nothing)
    End Sub
    Private Sub pgInputVictim_SelectedGridItemChanged(ByVal sender As Object, ByVal e As SelectedGridItemChangedEventArgs) Handles pgInputVictim.SelectedGridItemChanged
        UpdateSelectedVictim(pgInputVictim.SelectedGridItem)
    End Sub
    Private Sub pgInputVictim_PropertyValueChanged(ByVal sender As Object, ByVal e As PropertyValueChangedEventArgs) Handles pgInputVictim.PropertyValueChanged

        ' Acts only when the edited object is the victim input object and ValidateUpdate accepts
        ' the change.
        If TypeOf sender Is PropertyGrid AndAlso TypeOf CType(sender, PropertyGrid).SelectedObject Is gInputDataVictim Then
            Dim obj As gInputDataVictim = CType(CType(sender, PropertyGrid).SelectedObject, gInputDataVictim)
            If obj.ValidateUpdate(e) Then
                'Add an 'undo' operation to the stack.
                Dim strUndoLabel As String = obj.UndoLabel(e.ChangedItem, "Modify")
                ' prevData still holds the state from before this edit, so the undo entry restores
                ' it. The order matters, because prevData is replaced with the new state a few
                ' lines below.
                If strUndoLabel <> "" Then objInit.AddUndoOperation(strUndoLabel, prevData)
                'Check to see what data needs to be updated (or not).
                Dim strProperty As String = e.ChangedItem.PropertyDescriptor.Name
                Dim strParent As String = ""
                If e.ChangedItem.Parent IsNot Nothing AndAlso e.ChangedItem.Parent.PropertyDescriptor IsNot Nothing Then strParent = e.ChangedItem.Parent.PropertyDescriptor.Name
                'If strparent = Notice and strproperty = PlanID then need to add/remove test points.
                If strParent = "Notice" AndAlso strProperty = "PlanID" Then UpdateVictimTestPoints()
                'Update CurrentData to include undo/redo and add a new object to the form (this should be done through newobject).
                prevData = objInit.currentData.Clone
                Me.pgInputVictim.Refresh()
                UpdateToolbar()
                ' Results and map are redrawn only when the object reports that this property
                ' affects them.
                If obj.RequiresUpdate(e.ChangedItem) Then
                    UpdateResult(Nothing)
                    UpdateMap(True)
                End If
            End If
        End If

    End Sub

    Private Sub pgInputInterferer_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pgInputInterferer.Enter
        UpdateSelectedInterferer(pgInputInterferer.SelectedGridItem)
    End Sub
    ''' <summary>
    ''' Clears the interferer selection when focus leaves either input grid.
    ''' </summary>
    Private Sub pgInputInterferer_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles pgInputVictim.Leave, pgInputInterferer.Leave
        UpdateSelectedInterferer(Nothing)
    End Sub

#End Region

End Class
