' Builds report variables and keeps this form's property grids, result panel and beam viewer tree
' in step with objInit.currentData. DisplayData is the main refresh path: it snapshots currentData
' into prevData, rebinds both grids and their move handlers, and recomputes the result. It then
' either pushes the new data into the existing tree nodes through ReInitializeBeamData or rebuilds
' them. The beam viewer tree is shared state: the victim methods work under
' treeData.Nodes(0).Nodes(0) and the interferer methods under Nodes(0).Nodes(1), and
' FindChildByType locates the nodes there. The location search scores candidate points by a
' metric, moves the chosen earth station and refreshes the result and display.
Imports System.Threading
Imports ZendaDor.BeamDataObjects

Partial Public Class frmCI_Uplink
    Inherits frmDock
    Implements frmDockInterface

    ''' <summary>
    ''' Returns string values keyed by report variable name. Locations are rounded to 2 decimals, so
    ''' a longitude of 12.3456 gives "12.35". When no viewer is passed, a temporary one is built and
    ''' filled from obj, and it is disposed once its images are taken. A viewer the caller passes in
    ''' is left for the caller to dispose. Keys added first win, because later merges skip existing
    ''' keys: the fixed keys come first, then vData, iData and finally result variables.
    ''' </summary>
    Public Shared Function ConstructLocalVariables(obj As InputDataHolder, Optional cBeamDataViewer As ZendaDor.ctrlBeamDataViewer = Nothing, Optional cFreqPlotViewer As ctrlFreqPlotViewer = Nothing) As Dictionary(Of String, String)
        Dim LocalVariableRoutines As New Dictionary(Of String, String)

        LocalVariableRoutines.Add("VESLOCATION", PointToLatLong(obj.vES.Location))
        LocalVariableRoutines.Add("VESLOCATIONLONG", Math.Round(obj.vES.Location.X, 2).ToString)
        LocalVariableRoutines.Add("VESLOCATIONLAT", Math.Round(obj.vES.Location.Y, 2).ToString)
        LocalVariableRoutines.Add("IESLOCATION", PointToLatLong(obj.iES.Location))
        LocalVariableRoutines.Add("IESLOCATIONLONG", Math.Round(obj.iES.Location.X, 2).ToString)
        LocalVariableRoutines.Add("IESLOCATIONLAT", Math.Round(obj.iES.Location.Y, 2).ToString)

        Dim blnOwnBeamViewer As Boolean = False
        If cBeamDataViewer Is Nothing Then
            cBeamDataViewer = New ctrlBeamDataViewer
            blnOwnBeamViewer = True
            cBeamDataViewer.Initialize(Nothing)
            ' The temporary viewer must be initialized and filled before RefreshDisplay(True) so
            ' that ToImage below renders real content.
            InitializeBeamData(obj, cBeamDataViewer)
            cBeamDataViewer.RefreshDisplay(True)
        End If

        ' Each image is rendered at a pixel size, and the paired RTF size is 15 times that. For
        ' example, 650 pixels goes with 9750 and 325 pixels with 4875.
        LocalVariableRoutines.Add("IMAGE", ToRTFImageString(cBeamDataViewer.beamViewer.ToImage(650, 650), 9750, 9750, True))
        LocalVariableRoutines.Add("IMAGESMALL", ToRTFImageString(cBeamDataViewer.beamViewer.ToImage(325, 325), 4875, 4875, True))
        LocalVariableRoutines.Add("IMAGELARGE", ToRTFImageString(cBeamDataViewer.beamViewer.ToImage(1300, 1300), 19500, 19500, True))
        ' Disposal is only safe after all three ToImage calls. Only a viewer created here is
        ' disposed.
        If blnOwnBeamViewer Then cBeamDataViewer.Dispose()

        Dim blnOwnFreqPlot As Boolean = False
        If cFreqPlotViewer Is Nothing Then
            cFreqPlotViewer = New ctrlFreqPlotViewer
            blnOwnFreqPlot = True

            ' The plot viewer is filled by ShowFreqData alone; unlike the beam viewer, it has no
            ' Initialize call.
            ShowFreqData(obj, cFreqPlotViewer)
        End If

        LocalVariableRoutines.Add("FREQPLOT", ToRTFImageString(cFreqPlotViewer.ToImage(650, 300), 9750, 4500, True))
        LocalVariableRoutines.Add("FREQPLOTSMALL", ToRTFImageString(cFreqPlotViewer.ToImage(325, 200), 4875, 3000, True))
        LocalVariableRoutines.Add("FREQPLOTLARGE", ToRTFImageString(cFreqPlotViewer.ToImage(1300, 600), 19500, 9000, True))
        If blnOwnFreqPlot Then cFreqPlotViewer.Dispose()

        ' Variables from vData are merged without overwriting the location and image keys set
        ' above. A key already present keeps its earlier value.
        If Not obj.vData Is Nothing Then
            Dim nVar As Dictionary(Of String, String) = obj.vData.ReportVariables
            For Each kvp As KeyValuePair(Of String, String) In nVar
                If LocalVariableRoutines.ContainsKey(kvp.Key) = False Then LocalVariableRoutines.Add(kvp.Key, kvp.Value)
            Next
        End If
        ' iData variables come after vData, so a key both supply keeps the vData value.
        If Not obj.iData Is Nothing Then
            Dim nVar As Dictionary(Of String, String) = obj.iData.ReportVariables
            For Each kvp As KeyValuePair(Of String, String) In nVar
                If LocalVariableRoutines.ContainsKey(kvp.Key) = False Then LocalVariableRoutines.Add(kvp.Key, kvp.Value)
            Next
        End If

        Dim strError As String = ""
        If Not obj.vData.Freq_Value Is Nothing Then
            ' ConstructResult reports problems through strError. Result variables are merged only
            ' when it comes back empty, so a failed calculation leaves these keys out rather than
            ' adding partial values.
            Dim oResult As New gResult(ConstructResult(obj, strError), obj.vData.Freq_Value.Value)
            If Not oResult Is Nothing Then
                If strError = "" Then
                    Dim nVar As Dictionary(Of String, String) = oResult.ReportVariables
                    For Each kvp As KeyValuePair(Of String, String) In nVar
                        If LocalVariableRoutines.ContainsKey(kvp.Key) = False Then LocalVariableRoutines.Add(kvp.Key, kvp.Value)
                    Next
                End If
            End If
        End If

        ' These four keys use Dictionary.Add, which throws if any merged dictionary above already
        ' supplied the same key.
        LocalVariableRoutines.Add("FREQUENCY", obj.vData.Freq_Value.ToString)
        LocalVariableRoutines.Add("OVERLAPBW", obj.vData.OverlapBW_Value.ToString)
        LocalVariableRoutines.Add("VNOTE", obj.vData.Note)
        LocalVariableRoutines.Add("INOTE", obj.iData.Note)

        Return LocalVariableRoutines
    End Function

    ''' <summary>
    ''' Refreshes the whole form from objInit.currentData. The order matters: the grids are rebound
    ''' before UpdateResult reads the data, and the tree is updated last.
    ''' </summary>
    Private Sub DisplayData()
        ' Keeps a separate copy of the data as displayed, so later edits to currentData do not
        ' alter this baseline.
        prevData = objInit.currentData.Clone

        objInit.currentData.vData.HideFieldsNotNeeded()
        ' Removing before adding keeps exactly one set of handlers on vData when DisplayData runs
        ' again on the same object.
        objInit.currentData.vData.RemoveEventHandlers()
        objInit.currentData.vData.AddEventHandlers()
        pgInputVictim.SelectedObject = objInit.currentData.vData
        ' RemoveHandler does nothing when the delegate is not attached. The pair therefore leaves
        ' exactly one subscription, so one orbital move is never handled twice.
        RemoveHandler objInit.currentData.vData.MoveOrbitalPositionRoutine, AddressOf MoveVictimOrbitalPosition
        AddHandler objInit.currentData.vData.MoveOrbitalPositionRoutine, AddressOf MoveVictimOrbitalPosition

        objInit.currentData.iData.HideFieldsNotNeeded()
        objInit.currentData.iData.RemoveEventHandlers()
        objInit.currentData.iData.AddEventHandlers()
        pgInputInterferer.SelectedObject = objInit.currentData.iData
        RemoveHandler objInit.currentData.iData.MoveOrbitalPositionRoutine, AddressOf MoveInterfererOrbitalPosition
        AddHandler objInit.currentData.iData.MoveOrbitalPositionRoutine, AddressOf MoveInterfererOrbitalPosition

        ' UpdateResult runs without a precomputed result here, so it calls ConstructResult itself.
        UpdateResult()

        UpdateToolbar()

        ' Reusing the existing nodes keeps the viewer's current tree. The full InitializeBeamData
        ' rebuild runs only when a required node cannot be found.
        If ReInitializeBeamData(objInit.currentData, cBeamDataViewer) Then
            Call cBeamDataViewer.RefreshDisplay(False)
        Else
            Call InitializeBeamData(objInit.currentData, cBeamDataViewer)
        End If
        ' The viewer state is saved into objInit.cBeamData only the first time, when no saved
        ' state exists yet.
        If objInit.cBeamData Is Nothing Then
            Call cBeamDataViewer.RefreshDisplay(True)
            objInit.cBeamData = New ctrlBeamDataViewer.SaveData(cBeamDataViewer)
        End If
    End Sub
    ''' <summary>
    ''' When FindESLocation passes in a result already computed for the chosen point, that result is
    ''' shown instead of calling ConstructResult again. Panel1 shows a message and Panel2 the result
    ''' grid, and exactly one of them stays visible.
    ''' </summary>
    Private Sub UpdateResult(Optional ByVal result As Coordination.CI.Result = Nothing)
        Dim strError As String = ""
        ' Without a frequency nothing is computed, and the message is shown even if a result was
        ' passed in.
        If objInit.currentData.vData.Freq_Value Is Nothing Then
            strError = "No frequency value specified."
        Else
            ' The group title says whether constraints took part in the calculation.
            If ConstraintsExist(objInit.currentData.objConstraints) Then
                groupResult.Text = "Result (Constraints Applied)"
            Else
                groupResult.Text = "Result"
            End If

            If result Is Nothing Then
                result = ConstructResult(objInit.currentData, strError)
            End If
        End If

        ' A null result with no error text shows "No result data". Any error text takes priority
        ' over a result.
        If result Is Nothing OrElse strError <> "" Then
            If strError = "" Then
                lblResultCompatibility.Text = "No result data"
            Else
                lblResultCompatibility.Text = strError
            End If
            splitResult.Panel1Collapsed = False
            splitResult.Panel2Collapsed = True
        Else
            splitResult.Panel2Collapsed = False
            splitResult.Panel1Collapsed = True

            ' gResult wraps the result together with the frequency value for display in the
            ' property grid.
            pgResult.SelectedObject = New gResult(result, objInit.currentData.vData.Freq_Value.Value)
        End If
    End Sub

    ''' <summary>
    ''' Pushes obj's current data into the node objects already in the tree. For each node it calls
    ''' UpdateMe on the tree's object and then points obj at that same object, so the tree and obj
    ''' share instances afterwards. It returns False at the first required node it cannot find, and
    ''' the steps done before that point stay applied. An empty tree also returns False, and the
    ''' caller then rebuilds everything.
    ''' </summary>
    Private Function ReInitializeBeamData(obj As InputDataHolder, cviewer As ctrlBeamDataViewer) As Boolean
        If cviewer.treeData.Nodes.Count > 0 Then
            Dim ndParent As TreeNode = cviewer.treeData.Nodes(0)
            Dim nd As TreeNode

            nd = Nothing
            ' The victim branch needs a contour node; the interferer branch below is not searched
            ' for one.
            Call FindChildByType(ndParent.Nodes(0), GetType(bContourData), nd)
            If Not nd Is Nothing AndAlso TypeOf (nd.Tag) Is bContourData Then
                Dim c As bContourData = nd.Tag
                Call c.UpdateMe(obj.vCO)
                ' From here on, obj.vCO is the tree's object, so later edits through obj show up
                ' in the viewer.
                obj.vCO = c
            Else
                Return False
            End If

            nd = Nothing
            Call FindChildByType(ndParent.Nodes(0), GetType(bServiceAreaData), nd)
            If Not nd Is Nothing AndAlso TypeOf (nd.Tag) Is bServiceAreaData Then
                Dim c As bServiceAreaData = nd.Tag
                Call c.UpdateMe(obj.vSA)
                obj.vSA = c
            Else
                Return False
            End If

            nd = Nothing
            Call FindChildByType(ndParent.Nodes(0), GetType(bEarthStationList), nd)
            If Not nd Is Nothing AndAlso TypeOf (nd.Tag) Is bEarthStationList Then
                ' Test point lists follow the filing's plan. A list that exists but is no longer
                ' needed is removed, and a missing list that is needed forces a rebuild. When it
                ' is missing and not needed, the walk simply continues.
                If NeedVictimTestPoints(obj) Then
                    Dim c As bEarthStationList = nd.Tag
                    Call c.UpdateMe(obj.vTP)
                    obj.vTP = c
                Else
                    Call nd.Remove()
                End If
            ElseIf NeedVictimTestPoints(obj) Then
                Return False
            End If

            nd = Nothing
            Call FindChildByType(ndParent.Nodes(0), GetType(bEarthStationData), nd)
            If Not nd Is Nothing AndAlso TypeOf (nd.Tag) Is bEarthStationData Then
                Dim c As bEarthStationData = nd.Tag
                Call c.UpdateMe(obj.vES)
                obj.vES = c
            Else
                Return False
            End If

            'Interferer
            nd = Nothing
            Call FindChildByType(ndParent.Nodes(1), GetType(bServiceAreaData), nd)
            If Not nd Is Nothing AndAlso TypeOf (nd.Tag) Is bServiceAreaData Then
                Dim c As bServiceAreaData = nd.Tag
                Call c.UpdateMe(obj.iSA)
                obj.iSA = c
            Else
                Return False
            End If

            nd = Nothing
            Call FindChildByType(ndParent.Nodes(1), GetType(bEarthStationList), nd)
            If Not nd Is Nothing AndAlso TypeOf (nd.Tag) Is bEarthStationList Then
                If NeedInterfererTestPoints(obj) Then
                    Dim c As bEarthStationList = nd.Tag
                    Call c.UpdateMe(obj.iTP)
                    obj.iTP = c
                Else
                    Call nd.Remove()
                End If
            ElseIf NeedInterfererTestPoints(obj) Then
                Return False
            End If

            nd = Nothing
            Call FindChildByType(ndParent.Nodes(1), GetType(bEarthStationData), nd)
            If Not nd Is Nothing AndAlso TypeOf (nd.Tag) Is bEarthStationData Then
                Dim c As bEarthStationData = nd.Tag
                Call c.UpdateMe(obj.iES)
                obj.iES = c
            Else
                Return False
            End If

            '***********************************************************************
            'Update SA in GridData 
            '***********************************************************************
            nd = Nothing
            ' Grid nodes are optional and may be absent without failing. They must get vSA and iSA
            ' after those were swapped to the tree's objects above, or they would hold the
            ' replaced instances.
            Call FindChildByType(ndParent.Nodes(0), GetType(bGridData), nd)
            If Not nd Is Nothing AndAlso TypeOf (nd.Tag) Is bGridData Then
                Dim c As bGridData = nd.Tag
                c.objSA = obj.vSA
            End If
            nd = Nothing
            Call FindChildByType(ndParent.Nodes(1), GetType(bGridData), nd)
            If Not nd Is Nothing AndAlso TypeOf (nd.Tag) Is bGridData Then
                Dim c As bGridData = nd.Tag
                c.objSA = obj.iSA
            End If

            '***********************************************************************
            'Update UpLinkMap 
            '***********************************************************************
            nd = Nothing
            ' Map nodes are optional too. Both sides get the whole obj, not just their own half.
            Call FindChildByType(ndParent.Nodes(0), GetType(bCIUplinkMap), nd)
            If Not nd Is Nothing AndAlso TypeOf (nd.Tag) Is bCIUplinkMap Then
                Dim c As bCIUplinkMap = nd.Tag
                c.Data = obj
            End If
            nd = Nothing
            Call FindChildByType(ndParent.Nodes(1), GetType(bCIUplinkMap), nd)
            If Not nd Is Nothing AndAlso TypeOf (nd.Tag) Is bCIUplinkMap Then
                Dim c As bCIUplinkMap = nd.Tag
                c.Data = obj
            End If
        Else
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Searches candidate points for the victim (blnVictim) or interferer earth station and picks
    ''' the one with the lowest or highest metric. blnWorstCase chooses the direction, and blnTPOnly
    ''' limits candidates to test points. Nothing happens, and no message is shown, unless the
    ''' interferer notice has an orbital position. Any error text, from an empty candidate list or
    ''' from the result calculation, is reported at the end, even after a successful move.
    ''' </summary>
    Private Sub FindESLocation(ByVal blnVictim As Boolean, ByVal blnWorstCase As Boolean, Metric As enumMetric, blnTPOnly As Boolean)
        Me.Cursor = Cursors.WaitCursor

        Dim errstr As String = ""
        Dim obj As InputDataHolder = objInit.currentData

        If obj.iData.Notice.OrbitalPosition_Value IsNot Nothing Then
            Dim lst As List(Of PointF)

            If blnVictim Then
                lst = ConstructGridPoints_Victim(objInit.currentData, blnTPOnly)
            Else
                lst = ConstructGridPoints_Interferer(objInit.currentData, blnTPOnly)
            End If

            ' With blnTPOnly set and a plan that needs no test points, the list is empty, so this
            ' message is what the user sees.
            If lst.Count = 0 Then
                errstr = "No visible points found within service area for beam " & If(blnVictim, obj.vData.Beam.BeamName, obj.iData.Beam.BeamName) & "."
            Else
                Dim lstResults As List(Of Coordination.CI.Result)

                If blnVictim Then
                    ' Each result is taken to match the point at the same index in lst, since the
                    ' winning index is used to look up both. Null results are skipped.
                    lstResults = ConstructResults_VictimES(objInit.currentData, lst, errstr, Nothing, CancellationToken.None)
                Else
                    lstResults = ConstructResults_InterfererES(objInit.currentData, lst, errstr, Nothing, CancellationToken.None)
                End If

                Dim bestMetric As Double? = Nothing
                Dim bestLocIndex As Integer? = Nothing

                For i As Integer = 0 To lstResults.Count - 1
                    If lstResults(i) Is Nothing = False Then
                        Dim val As Double = 0.0

                        ' A metric not listed here leaves val at 0.0.
                        Select Case Metric 'This metric is calculated from perspective of the victim
                            Case enumMetric.C0overI0
                                val = lstResults(i).C0overI0
                            Case enumMetric.CoverI
                                val = lstResults(i).CoverI
                            Case enumMetric.CoverNplusI
                                val = lstResults(i).CoverNPlusI
                            Case enumMetric.C0overN0plusI0
                                val = lstResults(i).C0overN0PlusI0
                            Case enumMetric.I0overN0
                                val = lstResults(i).I0overN0
                            Case enumMetric.IoverN
                                val = lstResults(i).IoverN
                            Case enumMetric.Margin
                                val = lstResults(i).Margin
                        End Select

                        ' For the carrier ratios and Margin, higher is better for the victim, so
                        ' the worst case takes the minimum. For I0/N0 and I/N, higher is worse, so
                        ' the worst case takes the maximum. For example, CoverI values of 12, 8
                        ' and 15 give index 1 for worst and index 2 for best. Strict comparisons
                        ' keep the first index on ties.
                        Select Case Metric 'Less favorable for victim
                            Case enumMetric.C0overI0, enumMetric.CoverI, enumMetric.CoverNplusI, enumMetric.C0overN0plusI0, enumMetric.Margin
                                If blnWorstCase Then
                                    If bestMetric Is Nothing OrElse val < bestMetric.Value Then
                                        bestLocIndex = i
                                        bestMetric = val
                                    End If
                                Else
                                    If bestMetric Is Nothing OrElse val > bestMetric.Value Then
                                        bestLocIndex = i
                                        bestMetric = val
                                    End If
                                End If
                            Case enumMetric.I0overN0, enumMetric.IoverN
                                If blnWorstCase Then
                                    If bestMetric Is Nothing OrElse val > bestMetric.Value Then
                                        bestLocIndex = i
                                        bestMetric = val
                                    End If
                                Else
                                    If bestMetric Is Nothing OrElse val < bestMetric.Value Then
                                        bestLocIndex = i
                                        bestMetric = val
                                    End If
                                End If
                        End Select
                    End If
                Next

                ' The index is checked against lst as well, because it was found by walking
                ' lstResults.
                If bestLocIndex IsNot Nothing AndAlso bestLocIndex.Value < lst.Count Then
                    Me.Cursor = Cursors.Default
                    Dim bestLoc As PointF = lst(bestLocIndex.Value)

                    If blnVictim = True Then
                        ' PerformMove repositions the station object that is shared with the tree,
                        ' so one refresh redraws it.
                        obj.vES.PerformMove(bestLoc)
                    Else
                        obj.iES.PerformMove(bestLoc)
                    End If

                    ' Passing the winning result avoids recomputing it, and the panel shows the
                    ' exact numbers that were compared.
                    Call UpdateResult(lstResults(bestLocIndex.Value))
                    Call cBeamDataViewer.RefreshDisplay(False)
                Else
                    ' This branch is reached when every result was null.
                    If blnWorstCase Then
                        Call MessageBox(Me, "frmCI_Uplink.FindESLocation.WorstLocationNotFound", "Error Finding Worst Case Location",
                                   frmMessage.enumMessage.typError, "No worst case earth station location was found.",
                                       frmMessage.enumButton.Button1, "OK", "", "", "", False)
                    Else
                        Call MessageBox(Me, "frmCI_Uplink.FindESLocation.BestLocationNotFound", "Error Finding Best Case Location",
                                   frmMessage.enumMessage.typError, "No best case earth station location was found.",
                                       frmMessage.enumButton.Button1, "OK", "", "", "", False)
                    End If
                End If
            End If
        End If

        If errstr <> "" Then
            If blnWorstCase Then
                Call MessageBox(Me, "frmCI_Uplink.FindESLocation.WorstError", "Error Finding Worst Case Location",
                           frmMessage.enumMessage.typError,
                           "The following error occurred trying to find the worst case earth station location: '" & errstr & "'",
                           frmMessage.enumButton.Button1, "OK", "", "", "", False)
            Else
                Call MessageBox(Me, "frmCI_Uplink.FindESLocation.BestError", "Error Finding Best Case Location",
                           frmMessage.enumMessage.typError,
                           "The following error occurred trying to find the best case earth station location: '" & errstr & "'",
                           frmMessage.enumButton.Button1, "OK", "", "", "", False)
            End If
        End If

        ' The cursor is reset on every path, including the early exits above.
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Clones again so the stored undo entry is unaffected when prevData is replaced or edited
    ''' later.
    ''' </summary>
    Private Sub AddUndoOperation(ByVal strChange As String, ByVal obj As InputDataHolder)
        objInit.AddUndoOperation(strChange, obj.Clone)
        Call UpdateToolbar()
    End Sub
    ''' <summary>
    ''' Raised by vData when its orbital position is edited. The outcome goes back to the sender
    ''' through e.blnFailed, which is set on every path. A position that cannot be parsed fails
    ''' without changing anything.
    ''' </summary>
    Private Sub MoveVictimOrbitalPosition(sender As Object, e As Coordination.Data.gNoticeData.MoveEventArgs)
        Dim oldsatpos As Single
        If Single.TryParse(e.oldSatPos, oldsatpos) Then
            ' The state is captured before the move so the undo entry restores the pre-move data.
            ' It is recorded only if the move succeeds.
            prevData = objInit.currentData.Clone

            If PerformMoveOrbitalLocation(Me, cBeamDataViewer.treeData.Nodes(0).Nodes(0), oldsatpos, e.newSatPos) Then
                Call AddUndoOperation("Move Victim Orbital Position", prevData)
                Call cBeamDataViewer.RefreshDisplay(False)
                e.blnFailed = False
            Else
                e.blnFailed = True
            End If
        Else
            e.blnFailed = True
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the victim handler but moves nodes under the interferer branch, Nodes(1).
    ''' </summary>
    Private Sub MoveInterfererOrbitalPosition(sender As Object, e As Coordination.Data.gNoticeData.MoveEventArgs)
        Dim oldsatpos As Single
        If Single.TryParse(e.oldSatPos, oldsatpos) Then
            prevData = objInit.currentData.Clone

            If PerformMoveOrbitalLocation(Me, cBeamDataViewer.treeData.Nodes(0).Nodes(1), oldsatpos, e.newSatPos) Then
                Call AddUndoOperation("Move Interferer Orbital Position", prevData)
                Call cBeamDataViewer.RefreshDisplay(False)
                e.blnFailed = False
            Else
                e.blnFailed = True
            End If
        Else
            e.blnFailed = True
        End If
    End Sub

    ''' <summary>
    ''' Only acts when auto-update is enabled. Each side's map is regenerated, and the viewer
    ''' refreshes after each successful generation, so it can redraw twice.
    ''' </summary>
    Private Sub UpdateMap()
        If Me.toolMapAutoUpdate.Checked Then
            Dim ndDLV As TreeNode = Nothing
            Call FindChildByType(cBeamDataViewer.treeData.Nodes(0).Nodes(0), GetType(bCIUplinkMap), ndDLV)
            If Not ndDLV Is Nothing Then
                If CType(ndDLV.Tag, bCIUplinkMap).GenerateMap Then Call cBeamDataViewer.RefreshDisplay(False)
            End If

            Dim ndDLI As TreeNode = Nothing
            Call FindChildByType(cBeamDataViewer.treeData.Nodes(0).Nodes(1), GetType(bCIUplinkMap), ndDLI)
            If Not ndDLI Is Nothing Then
                If CType(ndDLI.Tag, bCIUplinkMap).GenerateMap Then Call cBeamDataViewer.RefreshDisplay(False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Candidates are points from the grid node if the tree has one, otherwise a fresh grid of vSA
    ''' at the configured resolution. The specific earth station location is then added, followed by
    ''' test points when the plan needs them. With blnTPOnly, only test points are used. Test points
    ''' are skipped if an equal PointF is already present, but the earth station location is added
    ''' without that check.
    ''' </summary>
    Private Function ConstructGridPoints_Victim(obj As InputDataHolder, blnTPOnly As Boolean) As List(Of PointF)
        Dim lst As New List(Of PointF)
        If blnTPOnly = False Then
            Dim nd As TreeNode = Nothing
            Call FindChildByType(cBeamDataViewer.treeData.Nodes(0).Nodes(0), GetType(bGridData), nd)
            If nd Is Nothing Then
                If Not obj.vSA Is Nothing Then
                    lst = obj.vSA.SA.Grid(Options.Options.GridResolution, Nothing, True, CancellationToken.None)
                End If
            Else
                lst = CType(nd.Tag, bGridData).ToListOfPointF
            End If

            ' Only an earth station of the Specific type with a location set contributes its own
            ' point.
            If obj.vData.ES.Location_Value Is Nothing OrElse obj.vData.ES.ESType <> FilingData.AssociatedEarthStationData.typAssociatedEarthStation.Specific Then
                'Do nothing
            Else
                'Always add ES specific location
                lst.Add(obj.vData.ES.Location_Value.Value)
            End If
        End If

        If NeedVictimTestPoints(obj) Then
            For Each tp In obj.vTP.Data
                If lst.Contains(tp.Location) = False Then lst.Add(tp.Location)
            Next
        End If

        Return lst
    End Function
    ''' <summary>
    ''' Same construction as the victim version, using the interferer branch, iSA, iData and iTP.
    ''' </summary>
    Private Function ConstructGridPoints_Interferer(obj As InputDataHolder, blnTPOnly As Boolean) As List(Of PointF)
        Dim lst As New List(Of PointF)
        If blnTPOnly = False Then
            Dim nd As TreeNode = Nothing
            Call FindChildByType(cBeamDataViewer.treeData.Nodes(0).Nodes(1), GetType(bGridData), nd)
            If nd Is Nothing Then
                If Not obj.iSA Is Nothing Then
                    lst = obj.iSA.SA.Grid(Options.Options.GridResolution, Nothing, True, CancellationToken.None)
                End If
            Else
                lst = CType(nd.Tag, bGridData).ToListOfPointF
            End If

            If obj.iData.ES.Location_Value Is Nothing OrElse obj.iData.ES.ESType <> FilingData.AssociatedEarthStationData.typAssociatedEarthStation.Specific Then
                'Do nothing
            Else
                'Always add ES specific location
                lst.Add(obj.iData.ES.Location_Value.Value)
            End If
        End If

        If NeedInterfererTestPoints(obj) Then
            For Each tp In obj.iTP.Data
                If lst.Contains(tp.Location) = False Then lst.Add(tp.Location)
            Next
        End If

        Return lst
    End Function

    ''' <summary>
    ''' Brings the victim test point node in line with the current plan, adding or removing it.
    ''' </summary>
    Private Sub UpdateVictimTestPoints()
        If NeedVictimTestPoints(objInit.currentData) Then
            Call AddVictimTestPoints()
        Else
            Call RemoveVictimTestPoints()
        End If
    End Sub
    ''' <summary>
    ''' Brings the interferer test point node in line with the current plan.
    ''' </summary>
    Private Sub UpdateInterfererTestPoints()
        If NeedInterfererTestPoints(objInit.currentData) Then
            Call AddInterfererTestPoints()
        Else
            Call RemoveInterfererTestPoints()
        End If
    End Sub
    ''' <summary>
    ''' Test points are needed only for plans AP30, AP30A, AP30_A_R2 and AP30B. This decides tree
    ''' contents in ReInitializeBeamData and candidate points in the location search.
    ''' </summary>
    Private Function NeedVictimTestPoints(obj As InputDataHolder) As Boolean
        Select Case obj.vData.Notice.PlanID
            Case FilingData.NoticeData.typPlanID.AP30, FilingData.NoticeData.typPlanID.AP30A, FilingData.NoticeData.typPlanID.AP30_A_R2, FilingData.NoticeData.typPlanID.AP30B
                Return True
            Case Else
                Return False
        End Select
    End Function
    Private Function NeedInterfererTestPoints(obj As InputDataHolder) As Boolean
        Select Case obj.iData.Notice.PlanID
            Case FilingData.NoticeData.typPlanID.AP30, FilingData.NoticeData.typPlanID.AP30A, FilingData.NoticeData.typPlanID.AP30_A_R2, FilingData.NoticeData.typPlanID.AP30B
                Return True
            Case Else
                Return False
        End Select
    End Function
    ''' <summary>
    ''' Removes any existing list first so that at most one is inserted. If there is no service area
    ''' node, the old list is still removed and nothing takes its place.
    ''' </summary>
    Private Sub AddVictimTestPoints()
        RemoveVictimTestPoints()

        Dim ndSA As TreeNode = Nothing
        Call FindChildByType(cBeamDataViewer.treeData.Nodes(0).Nodes(0), GetType(bServiceAreaData), ndSA)
        If Not ndSA Is Nothing Then
            objInit.currentData.vTP.AllowRemove = False
            objInit.currentData.vTP.DiagramName = "Victim Test Points"
            ' Whether blnShowRefSitSE is set depends on the plan: only AP30B turns it on.
            objInit.currentData.vTP.blnShowRefSitSE = (objInit.currentData.vData.Notice.PlanID = FilingData.NoticeData.typPlanID.AP30B)
            ' Inserting at index 0 puts the list first under the service area node.
            ndSA.Nodes.Insert(0, objInit.currentData.vTP.ToNode(cBeamDataViewer))

            Call cBeamDataViewer.RefreshDisplay(False)
        End If
    End Sub
    Private Sub AddInterfererTestPoints()
        RemoveInterfererTestPoints()

        Dim ndSA As TreeNode = Nothing
        Call FindChildByType(cBeamDataViewer.treeData.Nodes(0).Nodes(1), GetType(bServiceAreaData), ndSA)
        If Not ndSA Is Nothing Then
            objInit.currentData.iTP.AllowRemove = False
            objInit.currentData.iTP.DiagramName = "Interferer Test Points"
            ' The interferer list is drawn in red; the victim list keeps its own colour setting.
            objInit.currentData.iTP.DiagramColor = Color.Red
            objInit.currentData.iTP.blnShowRefSitSE = (objInit.currentData.iData.Notice.PlanID = FilingData.NoticeData.typPlanID.AP30B)
            ndSA.Nodes.Insert(0, objInit.currentData.iTP.ToNode(cBeamDataViewer))

            Call cBeamDataViewer.RefreshDisplay(False)
        End If
    End Sub
    ''' <summary>
    ''' Only the first list found under the victim branch is removed, and the refresh runs only when
    ''' something was removed.
    ''' </summary>
    Private Sub RemoveVictimTestPoints()
        Dim nd As TreeNode = Nothing
        Call FindChildByType(cBeamDataViewer.treeData.Nodes(0).Nodes(0), GetType(bEarthStationList), nd)
        If Not nd Is Nothing Then
            nd.Remove()

            Call cBeamDataViewer.RefreshDisplay(False)
        End If
    End Sub
    ''' <summary>
    ''' Only the first list found under the interferer branch is removed.
    ''' </summary>
    Private Sub RemoveInterfererTestPoints()
        Dim nd As TreeNode = Nothing
        Call FindChildByType(cBeamDataViewer.treeData.Nodes(0).Nodes(1), GetType(bEarthStationList), nd)
        If Not nd Is Nothing Then
            nd.Remove()

            Call cBeamDataViewer.RefreshDisplay(False)
        End If
    End Sub

    ''' <summary>
    ''' Replaces the map on one side. If generation fails, the matching toolbar button is unchecked.
    ''' If no service area node exists, the generated map is not attached and the button keeps its
    ''' state.
    ''' </summary>
    Private Sub AddMap(ByVal blnVictim As Boolean)
        Call RemoveMap(blnVictim)
        Dim newMap As New bCIUplinkMap(objInit.currentData, blnVictim)
        If newMap.GenerateMap Then
            Dim nd As TreeNode = newMap.ToNode(cBeamDataViewer)

            Dim ndSA As TreeNode = Nothing
            If blnVictim Then
                Call FindChildByType(cBeamDataViewer.treeData.Nodes(0).Nodes(0), GetType(bServiceAreaData), ndSA)
            Else
                Call FindChildByType(cBeamDataViewer.treeData.Nodes(0).Nodes(1), GetType(bServiceAreaData), ndSA)
            End If
            If Not ndSA Is Nothing Then
                ndSA.Nodes.Add(nd)
                ' Selects and scrolls to the new map so the user sees it at once.
                nd.TreeView.SelectedNode = nd
                nd.EnsureVisible()
            End If
        Else
            If blnVictim = True Then
                toolShowMapV.Checked = False
            Else
                toolShowMapI.Checked = False
            End If
        End If

        ' The saved flag copies the button after any uncheck above, so a failed map is stored as
        ' hidden.
        If blnVictim = True Then
            objInit.blnShowMapV = toolShowMapV.Checked
        Else
            objInit.blnShowMapI = toolShowMapI.Checked
        End If
    End Sub
End Class
