' Computes downlink carrier-to-interference results for a victim earth station served by a wanted
' satellite while an interfering satellite transmits, and feeds those results to the form's result
' grid and to report variables. ConstructResult handles the single stored earth station location,
' and ConstructResults repeats the same checks and field assembly for every point in a list. Both
' work on a priority-sorted clone of the constraints and, when any exist, pass the raw Result
' through ResultDownlink and ApplyDown. ConstructLocalVariables gathers report key/value pairs,
' including rendered images, and calls ConstructResult. DisplayData rebinds the property grids and
' handlers, calls UpdateResult, then refreshes the beam viewer, preferring ReInitializeBeamData
' over a full rebuild.
Partial Public Class frmCI_Downlink
    Inherits frmDock
    Implements frmDockInterface

#Region "Variable Declarations"

#End Region

#Region "Result Evaluation"
    ''' <summary>
    ''' Returns Nothing with strError set on the first failed check, otherwise one Result for
    ''' obj.vES.Location. strError should be empty on entry, because the off-axis gain step treats
    ''' any non-empty strError as a failure.
    ''' </summary>
    Public Shared Function ConstructResult(obj As InputDataHolder, ByRef strError As String) As Coordination.CI.Result
        Dim vNotice As Coordination.Data.cNoticeData = Nothing
        Dim vBeam As Coordination.Data.cBeamData = Nothing
        Dim vGroup As Coordination.Data.cGroupData = Nothing
        Dim vEmission As Coordination.Data.cEmissionData = Nothing
        Dim vES As Coordination.Data.cAssociatedEarthStationData = Nothing
        ' ToVData and ToIData fill these locals through ByRef arguments; the victim side also
        ' yields the earth station, which the interferer side lacks.
        obj.ToVData(vNotice, vBeam, vGroup, vEmission, vES)

        Dim iNotice As Coordination.Data.cNoticeData = Nothing
        Dim iBeam As Coordination.Data.cBeamData = Nothing
        Dim iGroup As Coordination.Data.cGroupData = Nothing
        Dim iEmission As Coordination.Data.cEmissionData = Nothing
        obj.ToIData(iNotice, iBeam, iGroup, iEmission)

        ' Constraints are sorted on a clone, so SortByPriority acts on the clone and not on
        ' obj.objConstraints itself.
        Dim objConstraints As Constraints = Nothing
        If obj.objConstraints IsNot Nothing Then
            objConstraints = obj.objConstraints.Clone()
            objConstraints.SortByPriority()
        End If

        With obj
            ' The checks below run in a fixed order and the first missing value decides the
            ' message. Each value they test is later used in nullable arithmetic or passed on, so
            ' a Nothing here would quietly give a Nothing field in the Result.
            If .vData.Freq_Value Is Nothing Then
                strError = "No frequency value specified."
                Return Nothing
            End If

            ' The geocentric separation between the two orbital positions is needed later to turn
            ' the two slant ranges into the angle seen from the earth station.
            Dim AngularSeparation As Single? = vNotice.CalculateGeoCentricAngle(iNotice)
            If AngularSeparation Is Nothing Then
                strError = "Unable to calculate geocentric angular separation"
                Return Nothing
            End If

            If vBeam.Gain Is Nothing Then
                strError = "No victim satellie gain value found"
                Return Nothing
            End If
            If iBeam.Gain Is Nothing Then
                strError = "No interferer satellie gain value found"
                Return Nothing
            End If

            If vES.CoAntenna Is Nothing OrElse vES.CoAntenna.GainMax Is Nothing Then
                strError = "Victim Earth Station has no maximum gain"
                Return Nothing
            End If
            If vES.Noise Is Nothing Then
                strError = "Victim Earth Station has no noise temperature"
                Return Nothing
            End If

            If .iCO Is Nothing OrElse .iCO.Antenna Is Nothing Then
                strError = "Interferer Beam Antenna is not defined."
                Return Nothing
            End If
            If .vCO Is Nothing OrElse .vCO.Antenna Is Nothing Then
                strError = "Victim Beam Antenna is not defined."
                Return Nothing
            End If

            If vEmission.MaxPower Is Nothing Then
                strError = "Victim Emission has no maximum power"
                Return Nothing
            End If
            If vEmission.MaxPSD Is Nothing Then
                strError = "Victim Emission has no maximum PSD"
                Return Nothing
            End If
            If vEmission.NecessaryBandwidth Is Nothing Then
                strError = "Victim Emission has no necessary bandwidth"
                Return Nothing
            End If
            If iEmission.MaxPower Is Nothing Then
                strError = "Interferer Emission has no maximum power"
                Return Nothing
            End If
            If iEmission.MaxPSD Is Nothing Then
                strError = "Interferer Emission has no maximum PSD"
                Return Nothing
            End If
            If iEmission.NecessaryBandwidth Is Nothing Then
                strError = "Interferer Emission has no necessary bandwidth"
                Return Nothing
            End If

            ' The antenna gain at the earth station location is looked up for the wanted pattern;
            ' a lookup that finds no value and an Antenna_SpaceStationException both end in
            ' strError and a Nothing return.
            Dim VictimSatGain As Single? = Nothing
            Try
                VictimSatGain = .vCO.Antenna.Gain(Nothing, .vES.Location, Antenna_SpaceStation.typGain.Wanted)
                If VictimSatGain Is Nothing Then
                    strError = "No victim relative satellite gain value found at earth station location."
                    Return Nothing
                End If
            Catch ex As Antenna_SpaceStation.Antenna_SpaceStationException
                strError = ex.Message
                Return Nothing
            End Try
            Dim InterfererGain As Single? = Nothing
            Try
                ' The interferer's antenna is evaluated at the victim earth station location,
                ' because that is where the interference is received.
                InterfererGain = .iCO.Antenna.Gain(Nothing, .vES.Location, Antenna_SpaceStation.typGain.Interferer)
                If InterfererGain Is Nothing Then
                    strError = "No interferer relative satellite gain value found at earth station location."
                    Return Nothing
                End If
            Catch ex As Antenna_SpaceStation.Antenna_SpaceStationException
                strError = ex.Message
                Return Nothing
            End Try

            Dim result As New Coordination.CI.Result
            With result
                .OverlapBW = obj.vData.OverlapBW_Value
                ' Transmit gain is the beam gain plus the pattern gain at the location, both in
                ' dB; for example 40 plus -3 gives 37. Neither operand can be Nothing here because
                ' both were checked above.
                .vTransmitGain = vBeam.Gain + VictimSatGain
                .iTransmitGain = iBeam.Gain + InterfererGain
                ' Each path runs from the earth station to that satellite's own orbital position,
                ' so the two path lengths and free space losses differ.
                .vPathLength = Coordination.CommonRoutines.DistanceEStoSat(vNotice.OrbitalPosition, obj.vES.Location)
                .iPathLength = Coordination.CommonRoutines.DistanceEStoSat(iNotice.OrbitalPosition, obj.vES.Location)
                .vFSL = Coordination.CommonRoutines.FreeSpaceLoss(obj.vData.Freq_Value, .vPathLength)
                .iFSL = Coordination.CommonRoutines.FreeSpaceLoss(obj.vData.Freq_Value, .iPathLength)
                ' The off-axis angle at the earth station comes from both path lengths and the
                ' geocentric separation, and it selects the earth station gain toward the
                ' interferer.
                .ESOffAxisAngle = Coordination.CommonRoutines.TopocentricAngle(.vPathLength, .iPathLength, AngularSeparation)

                ' A fresh DataCache is made for this single evaluation. Because strError is ByRef,
                ' any message written by Retrieve_OffAxisGain ends the calculation.
                Dim iGain As Single? = Retrieve_OffAxisGain(New Coordination.CI.DataCache, vES, .ESOffAxisAngle, obj.AssumptionUseESInterpolation, strError)
                If strError <> "" Then Return Nothing

                ' The victim is received on the earth station's maximum gain, while the interferer
                ' gets the off-axis gain found above.
                .vReceiveGain = vES.CoAntenna.GainMax()
                .iReceiveGain = iGain
                .vNoise = vES.Noise
                .vPower = Coordination.CI.RetrieveVictimPower(vEmission)
                .vPSD = Coordination.CI.RetrieveVictimPSD(vNotice, vGroup, vEmission)
                .vNecessaryBandwidth = vEmission.NecessaryBandwidth
                .vCN = vEmission.CN
                .vEmissionType = vEmission.EmissionType
                .iPower = Coordination.CI.RetrieveInterfererPower(iEmission)
                .iPSD = Coordination.CI.RetrieveInterfererPSD(iNotice, iGroup, iEmission)
                .iNecessaryBandwidth = iEmission.NecessaryBandwidth
                .iEmissionType = iEmission.EmissionType

                .AdditionalIsolation = obj.vData.AdditionalIsolation_Value
                .BWAdjustmentFactor = obj.vData.BWAdjustmentFactor_Value
                .RequiredCI = obj.vData.RequiredCI_Value
            End With

            ' With no constraints the raw Result is returned unchanged. Otherwise ResultDownlink
            ' wraps it together with the earth station, emissions and assumptions, and ApplyDown
            ' runs the sorted clone over it. The Messages object passed in is not kept, so the
            ' caller receives only the adjusted Result.
            If ConstraintsExist(objConstraints) Then
                Dim resultMeeting As New Coordination.CI.ResultDownlink(vES, obj.vES.Location, vEmission, iEmission, obj.assData,
                                                                        result, obj.objConstraints, obj.AssumptionUseESInterpolation)
                objConstraints.ApplyDown(resultMeeting, New Coordination.CI.Messages)
                Return resultMeeting.Result
            Else
                Return result
            End If
        End With
    End Function
    ''' <summary>
    ''' The returned list holds one entry per point in pts, in the same order; Nothing marks a point
    ''' with no gain. Validation failures return the empty list with strError set, but an off-axis
    ''' gain error returns Nothing instead of a list.
    ''' </summary>
    Public Shared Function ConstructResults(obj As InputDataHolder, pts As List(Of PointF),
                                            ByRef strError As String,
                                            objProgress As IProgress(Of Coordination.ProgressEventArgs),
                                            ct As Threading.CancellationToken) As List(Of Coordination.CI.Result)
        Dim retVal As New List(Of Coordination.CI.Result)
        Dim objConstraints As Constraints = Nothing
        If obj.objConstraints IsNot Nothing Then
            objConstraints = obj.objConstraints.Clone()
            objConstraints.SortByPriority()
        End If
        ' Whether constraints exist is decided once, before the loop, and not per point.
        Dim ConstraintsToApply As Boolean = ConstraintsExist(objConstraints)

        Dim vNotice As Coordination.Data.cNoticeData = Nothing
        Dim vBeam As Coordination.Data.cBeamData = Nothing
        Dim vGroup As Coordination.Data.cGroupData = Nothing
        Dim vEmission As Coordination.Data.cEmissionData = Nothing
        Dim vES As Coordination.Data.cAssociatedEarthStationData = Nothing
        obj.ToVData(vNotice, vBeam, vGroup, vEmission, vES)

        Dim iNotice As Coordination.Data.cNoticeData = Nothing
        Dim iBeam As Coordination.Data.cBeamData = Nothing
        Dim iGroup As Coordination.Data.cGroupData = Nothing
        Dim iEmission As Coordination.Data.cEmissionData = Nothing
        obj.ToIData(iNotice, iBeam, iGroup, iEmission)

        With obj
            ' These checks match ConstructResult one for one; the only difference is that failures
            ' return the empty retVal.
            If .vData.Freq_Value Is Nothing Then
                strError = "No frequency value specified."
                Return retVal
            End If

            Dim AngularSeparation As Single? = vNotice.CalculateGeoCentricAngle(iNotice)
            If AngularSeparation Is Nothing Then
                strError = "Unable to calculate geocentric angular separation"
                Return retVal
            End If

            If vBeam.Gain Is Nothing Then
                strError = "No victim satellie gain value found"
                Return retVal
            End If
            If iBeam.Gain Is Nothing Then
                strError = "No interferer satellie gain value found"
                Return retVal
            End If

            If vES.CoAntenna Is Nothing OrElse vES.CoAntenna.GainMax Is Nothing Then
                strError = "Victim Earth Station has no maximum gain"
                Return retVal
            End If
            If vES.Noise Is Nothing Then
                strError = "Victim Earth Station has no noise temperature"
                Return retVal
            End If

            If .iCO Is Nothing OrElse .iCO.Antenna Is Nothing Then
                strError = "Interferer Beam Antenna is not defined."
                Return retVal
            End If
            If .vCO Is Nothing OrElse .vCO.Antenna Is Nothing Then
                strError = "Victim Beam Antenna is not defined."
                Return retVal
            End If

            If vEmission.MaxPower Is Nothing Then
                strError = "Victim Emission has no maximum power"
                Return retVal
            End If
            If vEmission.MaxPSD Is Nothing Then
                strError = "Victim Emission has no maximum PSD"
                Return retVal
            End If
            If vEmission.NecessaryBandwidth Is Nothing Then
                strError = "Victim Emission has no necessary bandwidth"
                Return retVal
            End If
            If iEmission.MaxPower Is Nothing Then
                strError = "Interferer Emission has no maximum power"
                Return retVal
            End If
            If iEmission.MaxPSD Is Nothing Then
                strError = "Interferer Emission has no maximum PSD"
                Return retVal
            End If
            If iEmission.NecessaryBandwidth Is Nothing Then
                strError = "Interferer Emission has no necessary bandwidth"
                Return retVal
            End If

            ' Progress is reported before each of the two gain passes, which both receive
            ' objProgress and ct. A final 100 percent report then marks the start of the per-point
            ' C/I loop.
            If objProgress IsNot Nothing Then
                objProgress.Report(New Coordination.ProgressEventArgs(0, "Calculating Victim Gain..."))
            End If
            ' lstGain evaluates the pattern at every point in one call. The loop below expects
            ' vGains(p) and iGains(p) to line up with pts(p) and to hold at least pts.Count
            ' entries.
            Dim vGains As List(Of Single?) = .vCO.Antenna.lstGain(Nothing, pts, Antenna_SpaceStation.typGain.Wanted, objProgress, ct)
            If objProgress IsNot Nothing Then
                objProgress.Report(New Coordination.ProgressEventArgs(0, "Calculating Interferer Gain..."))
            End If
            Dim iGains As List(Of Single?) = .iCO.Antenna.lstGain(Nothing, pts, Antenna_SpaceStation.typGain.Interferer, objProgress, ct)

            If objProgress IsNot Nothing Then
                objProgress.Report(New Coordination.ProgressEventArgs(100, "Calculating C/I..."))
            End If

            ' If either gain list is Nothing, the empty list is returned and strError is left as
            ' it was.
            If vGains Is Nothing OrElse iGains Is Nothing Then Return retVal

            ' A single DataCache is shared by every point, whereas ConstructResult makes a new one
            ' for each call.
            Dim oDC As New Coordination.CI.DataCache
            For p As Integer = 0 To pts.Count - 1
                ' A Nothing entry keeps retVal aligned with pts when either satellite has no gain
                ' at that point.
                If vGains(p) Is Nothing OrElse iGains(p) Is Nothing Then
                    retVal.Add(Nothing)
                Else
                    Dim result As New Coordination.CI.Result
                    With result
                        .OverlapBW = obj.vData.OverlapBW_Value
                        .vTransmitGain = vBeam.Gain + vGains(p)
                        .iTransmitGain = iBeam.Gain + iGains(p)
                        ' Here the earth station is placed at pts(p), not at obj.vES.Location, so
                        ' path lengths, losses and the off-axis angle are all worked out per
                        ' point.
                        .vPathLength = Coordination.CommonRoutines.DistanceEStoSat(vNotice.OrbitalPosition, pts(p))
                        .iPathLength = Coordination.CommonRoutines.DistanceEStoSat(iNotice.OrbitalPosition, pts(p))
                        .vFSL = Coordination.CommonRoutines.FreeSpaceLoss(obj.vData.Freq_Value, .vPathLength)
                        .iFSL = Coordination.CommonRoutines.FreeSpaceLoss(obj.vData.Freq_Value, .iPathLength)
                        .ESOffAxisAngle = Coordination.CommonRoutines.TopocentricAngle(.vPathLength, .iPathLength, AngularSeparation)

                        Dim iGain As Single? = Retrieve_OffAxisGain(oDC, vES, .ESOffAxisAngle, obj.AssumptionUseESInterpolation, strError)
                        ' An error at any point discards the results already gathered and returns
                        ' Nothing for the whole list.
                        If strError <> "" Then Return Nothing

                        .vReceiveGain = vES.CoAntenna.GainMax()
                        .iReceiveGain = iGain
                        .vNoise = vES.Noise
                        .vPower = Coordination.CI.RetrieveVictimPower(vEmission)
                        .vPSD = Coordination.CI.RetrieveVictimPSD(vNotice, vGroup, vEmission)
                        .vNecessaryBandwidth = vEmission.NecessaryBandwidth
                        .vCN = vEmission.CN
                        .vEmissionType = vEmission.EmissionType
                        .iPower = Coordination.CI.RetrieveInterfererPower(iEmission)
                        .iPSD = Coordination.CI.RetrieveInterfererPSD(iNotice, iGroup, iEmission)
                        .iNecessaryBandwidth = iEmission.NecessaryBandwidth
                        .iEmissionType = iEmission.EmissionType

                        .AdditionalIsolation = obj.vData.AdditionalIsolation_Value
                        .BWAdjustmentFactor = obj.vData.BWAdjustmentFactor_Value
                        .RequiredCI = obj.vData.RequiredCI_Value
                    End With

                    If ConstraintsToApply Then
                        ' The constraint wrapper also takes pts(p) as the earth station location,
                        ' so constraints are judged at each point.
                        Dim resultMeeting As New Coordination.CI.ResultDownlink(vES, pts(p), vEmission, iEmission, obj.assData,
                                                                                result, obj.objConstraints, obj.AssumptionUseESInterpolation)
                        objConstraints.ApplyDown(resultMeeting, New Coordination.CI.Messages)
                        retVal.Add(resultMeeting.Result)
                    Else
                        retVal.Add(result)
                    End If
                End If
                ' Cancellation is checked after each point, so the point just finished is added
                ' before an OperationCanceledException leaves the method and the partial list is
                ' discarded.
                ct.ThrowIfCancellationRequested()
            Next
        End With

        Return retVal
    End Function
#End Region

#Region "Button Press Events"
    ''' <summary>
    ''' Builds the placeholder dictionary for a report. Keys added earlier win, because later
    ''' sources skip keys already present. Viewers passed in are reused and left open, and viewers
    ''' created here are disposed.
    ''' </summary>
    Public Shared Function ConstructLocalVariables(obj As InputDataHolder, Optional cBeamDataViewer As ctrlBeamDataViewer = Nothing, Optional cFreqPlotViewer As ctrlFreqPlotViewer = Nothing) As Dictionary(Of String, String)
        Dim retVal As New Dictionary(Of String, String)

        retVal.Add("ESLOCATION", BeamDataObjects.GlobalRoutines.PointToLatLong(obj.vES.Location))
        ' X is written as the longitude and Y as the latitude, each rounded to two decimals.
        retVal.Add("ESLOCATIONLONG", Math.Round(obj.vES.Location.X, 2).ToString)
        retVal.Add("ESLOCATIONLAT", Math.Round(obj.vES.Location.Y, 2).ToString)

        ' The flag records whether the viewer was created here, so only that temporary viewer is
        ' disposed afterwards.
        Dim blnTempBeamViewer As Boolean = (cBeamDataViewer Is Nothing)
        ' A temporary viewer must be initialized, loaded with the beam data and refreshed before
        ' ToImage can render anything.
        If cBeamDataViewer Is Nothing Then cBeamDataViewer = New ctrlBeamDataViewer() : cBeamDataViewer.Initialize(Nothing) : InitializeBeamData(obj, cBeamDataViewer) : cBeamDataViewer.RefreshDisplay(True)
        ' Each image is rendered at a pixel size and embedded with a goal size 15 times larger:
        ' 650 gives 9750, 325 gives 4875 and 1300 gives 19500.
        retVal.Add("IMAGE", ToRTFImageString(cBeamDataViewer.beamViewer.ToImage(650, 650), 9750, 9750, True))
        retVal.Add("IMAGESMALL", ToRTFImageString(cBeamDataViewer.beamViewer.ToImage(325, 325), 4875, 4875, True))
        retVal.Add("IMAGELARGE", ToRTFImageString(cBeamDataViewer.beamViewer.ToImage(1300, 1300), 19500, 19500, True))
        If blnTempBeamViewer Then cBeamDataViewer.Dispose()

        Dim blnTempFreqViewer As Boolean = (cFreqPlotViewer Is Nothing)
        If cFreqPlotViewer Is Nothing Then cFreqPlotViewer = New ctrlFreqPlotViewer() : ShowFreqData(obj, cFreqPlotViewer)
        retVal.Add("FREQPLOT", ToRTFImageString(cFreqPlotViewer.ToImage(650, 300), 9750, 4500, True))
        retVal.Add("FREQPLOTSMALL", ToRTFImageString(cFreqPlotViewer.ToImage(325, 200), 4875, 3000, True))
        retVal.Add("FREQPLOTLARGE", ToRTFImageString(cFreqPlotViewer.ToImage(1300, 600), 19500, 9000, True))
        If blnTempFreqViewer Then cFreqPlotViewer.Dispose()

        ' vData report variables are merged before iData, so on a shared key the victim value is
        ' kept.
        If obj.vData IsNot Nothing Then
            Dim dicTemp As Dictionary(Of String, String) = obj.vData.ReportVariables
            For Each kvp In dicTemp
                If Not retVal.ContainsKey(kvp.Key) Then retVal.Add(kvp.Key, kvp.Value)
            Next
        End If
        If obj.iData IsNot Nothing Then
            Dim dicTemp As Dictionary(Of String, String) = obj.iData.ReportVariables
            For Each kvp In dicTemp
                If Not retVal.ContainsKey(kvp.Key) Then retVal.Add(kvp.Key, kvp.Value)
            Next
        End If

        Dim strError As String = ""
        If obj.vData.Freq_Value IsNot Nothing Then
            ' New always yields a gResult even when ConstructResult returns Nothing, so strError
            ' being empty is what decides whether the result's variables are merged.
            Dim oResult As gResult = New gResult(ConstructResult(obj, strError), obj.vData.Freq_Value)
            If oResult IsNot Nothing AndAlso strError = "" Then
                Dim dicTemp As Dictionary(Of String, String) = oResult.ReportVariables
                For Each kvp In dicTemp
                    If Not retVal.ContainsKey(kvp.Key) Then retVal.Add(kvp.Key, kvp.Value)
                Next
            End If
        End If

        ' These keys use Add without ContainsKey, so an earlier source that already supplied one
        ' of them makes Dictionary.Add throw ArgumentException.
        retVal.Add("FREQUENCY", obj.vData.Freq_Value.ToString)
        retVal.Add("OVERLAPBW", obj.vData.OverlapBW_Value.ToString)
        retVal.Add("VNOTE", obj.vData.Note)
        retVal.Add("INOTE", obj.iData.Note)

        Return retVal
    End Function

#End Region

#Region "Helper Routines"
    ''' <summary>
    ''' The current data is cloned into prevData before the grids are rebound, keeping a snapshot of
    ''' the state before any edits.
    ''' </summary>
    Private Sub DisplayData()
        prevData = objInit.currentData.Clone()
        objInit.currentData.vData.HideFieldsNotNeeded()
        ' Removing handlers before adding them keeps a single subscription when DisplayData runs
        ' more than once on the same data.
        objInit.currentData.vData.RemoveEventHandlers()
        objInit.currentData.vData.AddEventHandlers()
        pgInputVictim.SelectedObject = objInit.currentData.vData
        ' RemoveHandler before AddHandler stops MoveVictimOrbitalPosition from being attached
        ' twice across repeated calls.
        RemoveHandler objInit.currentData.vData.MoveOrbitalPositionRoutine, AddressOf MoveVictimOrbitalPosition
        AddHandler objInit.currentData.vData.MoveOrbitalPositionRoutine, AddressOf MoveVictimOrbitalPosition

        objInit.currentData.iData.HideFieldsNotNeeded()
        objInit.currentData.iData.RemoveEventHandlers()
        objInit.currentData.iData.AddEventHandlers()
        pgInputInterferer.SelectedObject = objInit.currentData.iData
        RemoveHandler objInit.currentData.iData.MoveOrbitalPositionRoutine, AddressOf MoveInterfererOrbitalPosition
        AddHandler objInit.currentData.iData.MoveOrbitalPositionRoutine, AddressOf MoveInterfererOrbitalPosition

        UpdateResult()
        UpdateToolbar()
        ' The existing tree is reused when its nodes can be rebound to the current data; otherwise
        ' the beam data is initialized from scratch.
        If ReInitializeBeamData(objInit.currentData, cBeamDataViewer) Then cBeamDataViewer.RefreshDisplay(False) Else InitializeBeamData(objInit.currentData, cBeamDataViewer)

        ' Only on the first display is the viewer state captured into objInit.cBeamData, after a
        ' full refresh.
        If objInit.cBeamData Is Nothing Then
            cBeamDataViewer.RefreshDisplay(True)
            objInit.cBeamData = New ctrlBeamDataViewer.SaveData(cBeamDataViewer)
        End If

    End Sub

    ''' <summary>
    ''' A Result passed in is shown as it is, and ConstructResult runs only when none is given.
    ''' Errors go to the first split panel and a result goes to the second; only one panel is
    ''' visible at a time.
    ''' </summary>
    Private Sub UpdateResult(Optional ByVal result As Coordination.CI.Result = Nothing)
        Dim strError As String = ""

        If objInit.currentData.vData.Freq_Value Is Nothing Then
            strError = "No frequency value specified."
        Else
            ' The caption uses the uncloned objInit.currentData.objConstraints to show whether
            ' constraints will be applied.
            If ConstraintsExist(objInit.currentData.objConstraints) Then
                groupResult.Text = "Result (Constraints Applied)"
            Else
                groupResult.Text = "Result"
            End If

            If result Is Nothing Then result = ConstructResult(objInit.currentData, strError)
        End If

        ' A Nothing result with no message means ConstructResult gave nothing without explaining
        ' why, so a generic text is shown.
        If result Is Nothing OrElse strError <> "" Then
            If strError = "" Then
                lblResultCompatibility.Text = "No result data"
            Else
                lblResultCompatibility.Text = strError
            End If
            splitResult.Panel1Collapsed = False : splitResult.Panel2Collapsed = True
            Return
        End If

        splitResult.Panel2Collapsed = False : splitResult.Panel1Collapsed = True
        pgResult.SelectedObject = New gResult(result, objInit.currentData.vData.Freq_Value)
    End Sub
    ''' <summary>
    ''' Rebinds the existing viewer tree to obj and returns True only if every required node is
    ''' found. The first root node's child 0 holds victim items and child 1 holds interferer items.
    ''' Each found tag is updated from obj, and then obj takes the tree's instance, so the tree and
    ''' the holder share the same objects. A False return can come after some items were already
    ''' rebound.
    ''' </summary>
    Private Function ReInitializeBeamData(obj As InputDataHolder, cviewer As ctrlBeamDataViewer) As Boolean
        ' An empty tree cannot be rebound, so the caller falls back to a full initialization.
        If cviewer.treeData.Nodes.Count <= 0 Then Return False

        Dim currentNode As TreeNode = cviewer.treeData.Nodes(0)

        Dim vNode As TreeNode = Nothing
        BeamDataObjects.GlobalRoutines.FindChildByType(currentNode.Nodes(0), GetType(BeamDataObjects.bContourData), vNode)
        If vNode IsNot Nothing AndAlso TypeOf vNode.Tag Is BeamDataObjects.bContourData Then
            Dim vContour As BeamDataObjects.bContourData = DirectCast(vNode.Tag, BeamDataObjects.bContourData)
            vContour.UpdateMe(obj.vCO)
            ' After UpdateMe copies the current contour in, obj.vCO refers to the tree's object,
            ' so later edits made through obj show up in the viewer.
            obj.vCO = vContour
        Else
            Return False
        End If
        Dim vSANode As TreeNode = Nothing
        BeamDataObjects.GlobalRoutines.FindChildByType(currentNode.Nodes(0), GetType(BeamDataObjects.bServiceAreaData), vSANode)
        If vSANode IsNot Nothing AndAlso TypeOf vSANode.Tag Is BeamDataObjects.bServiceAreaData Then
            Dim vServiceArea As BeamDataObjects.bServiceAreaData = DirectCast(vSANode.Tag, BeamDataObjects.bServiceAreaData)
            vServiceArea.UpdateMe(obj.vSA)
            obj.vSA = vServiceArea
        Else
            Return False
        End If
        Dim vTPNode As TreeNode = Nothing
        ' Test points are searched under the whole root node, not only the victim branch. If test
        ' points are not needed the node is removed, and if they are needed but the node is
        ' missing the rebind fails.
        BeamDataObjects.GlobalRoutines.FindChildByType(currentNode, GetType(BeamDataObjects.bEarthStationList), vTPNode)
        If vTPNode IsNot Nothing AndAlso TypeOf vTPNode.Tag Is BeamDataObjects.bEarthStationList Then
            If NeedVictimTestPoints(obj) Then
                Dim vTestPoints As BeamDataObjects.bEarthStationList = DirectCast(vTPNode.Tag, BeamDataObjects.bEarthStationList)
                vTestPoints.UpdateMe(obj.vTP)
                obj.vTP = vTestPoints
            Else
                vTPNode.Remove()
            End If
        Else
            If NeedVictimTestPoints(obj) Then Return False
        End If
        Dim vESNode As TreeNode = Nothing
        BeamDataObjects.GlobalRoutines.FindChildByType(currentNode.Nodes(0), GetType(BeamDataObjects.bEarthStationData), vESNode)
        If vESNode IsNot Nothing AndAlso TypeOf vESNode.Tag Is BeamDataObjects.bEarthStationData Then
            Dim vEarthStation As BeamDataObjects.bEarthStationData = DirectCast(vESNode.Tag, BeamDataObjects.bEarthStationData)
            vEarthStation.UpdateMe(obj.vES)
            obj.vES = vEarthStation
        Else
            Return False
        End If

        Dim iNode As TreeNode = Nothing
        BeamDataObjects.GlobalRoutines.FindChildByType(currentNode.Nodes(1), GetType(BeamDataObjects.bContourData), iNode)
        If iNode IsNot Nothing AndAlso TypeOf iNode.Tag Is BeamDataObjects.bContourData Then
            Dim iContour As BeamDataObjects.bContourData = DirectCast(iNode.Tag, BeamDataObjects.bContourData)
            iContour.UpdateMe(obj.iCO)
            obj.iCO = iContour
        Else
            Return False
        End If
        Dim gNode As TreeNode = Nothing
        ' Grid and C/I map nodes are optional. When present they only get their references
        ' updated, to the new service area and to obj, and never cause a False return.
        BeamDataObjects.GlobalRoutines.FindChildByType(currentNode.Nodes(0), GetType(BeamDataObjects.bGridData), gNode)
        If gNode IsNot Nothing AndAlso TypeOf gNode.Tag Is BeamDataObjects.bGridData Then
            With DirectCast(gNode.Tag, BeamDataObjects.bGridData)
                .objSA = obj.vSA
            End With
        End If
        Dim ciNode As TreeNode = Nothing
        BeamDataObjects.GlobalRoutines.FindChildByType(currentNode, GetType(BeamDataObjects.bCIDownlinkMap), ciNode)
        If ciNode IsNot Nothing AndAlso TypeOf ciNode.Tag Is BeamDataObjects.bCIDownlinkMap Then
            With DirectCast(ciNode.Tag, BeamDataObjects.bCIDownlinkMap)
                .Data = obj
            End With
        End If
        Return True
    End Function
#End Region

End Class
