' Computes co-channel C/I results between a victim and an interferer geostationary network, and
' feeds them to the form's result grid and to report templates. ConstructResult builds one result
' for the victim earth station location. ConstructResults repeats the same arithmetic for a list
' of points, computing the location-independent gains and paths once. ConstructLocalVariables
' turns the inputs, beam and frequency plot images and a freshly computed result into named report
' variables. DisplayData binds the current input holder to the property grids and refreshes the
' result and beam viewer, and ReInitializeBeamData rebinds the holder's beam objects to the nodes
' already in the viewer's tree.
Imports ZendaDor.Antenna_SpaceStation
Imports ZendaDor.Coordination
Imports CommonRoutines = ZendaDor.Coordination.CommonRoutines
Imports ZendaDor.Coordination.CI
Imports ZendaDor.Coordination.Data
Imports ZendaDor.BeamDataObjects

Partial Public Class frmCI_Bi
    Inherits frmDock

#Region "Shared Functions"

    ''' <summary>
    ''' Constructs one result for the Co-Channel Interference (C/I) calculation report.
    ''' vObject, iObject not checked for errors before calling this method.
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <param name="strError">OUT automatically created error.</param>
    ''' <returns>Full result if no error, else returns Nothing.</returns>
    ''' <remarks></remarks>
    Public Shared Function ConstructResult(ByVal obj As InputDataHolder, ByRef strError As String) As CI.Result

        'Clone and sort constraint objects for faster calculations
        Dim sortConstraints As Constraints = Nothing
        ' Constraints are cloned before sorting so the caller's list keeps its order; only the
        ' sorted copy is used to run ApplyBi.
        If obj.objConstraints IsNot Nothing Then
            sortConstraints = obj.objConstraints.Clone()
            sortConstraints.SortByPriority()
        End If

        Dim vData As cNoticeData = Nothing
        Dim vBeam As cBeamData = Nothing
        Dim vEmission As cEmissionData = Nothing
        Dim vGroup As cGroupData = Nothing
        Dim vAssocES As cAssociatedEarthStationData = Nothing
        ' ToVData fills the five victim objects through ByRef arguments. Satellite, group and
        ' emission values come from these, while frequency, bandwidth, isolation and required C/I
        ' are read from obj.vData.
        obj.ToVData(vData, vBeam, vGroup, vEmission, vAssocES)

        Dim iData As cNoticeData = Nothing
        Dim iBeam As cBeamData = Nothing
        Dim iEmission As cEmissionData = Nothing
        Dim iGroup As cGroupData = Nothing
        ' The interferer side is converted the same way but has no associated earth station
        ' object.
        obj.ToIData(iData, iBeam, iGroup, iEmission)

        With obj
            ' Frequency is checked first because both free space losses depend on it; without it
            ' nothing is computed and strError carries the reason.
            If Not .vData.Freq_Value Is Nothing Then
                ' A Nothing angle means the angular separation of the two orbital positions could
                ' not be computed, which ends the method with the message in the Else branch.
                Dim angle As Single? = vData.CalculateGeoCentricAngle(iData)

                'additional validation for compatibility
                If angle IsNot Nothing Then
                    ' Each check below stops at the first missing value with its own message, so
                    ' strError reports only the first problem. All checks finish before any
                    ' arithmetic, so the later .Value reads on these nullables cannot fail.
                    If vBeam.Gain Is Nothing Then
                        strError = "No victim satellie gain value found"
                        Return Nothing
                    End If

                    If vAssocES.CoAntenna Is Nothing Then
                        strError = "Victim Earth Station has no maximum gain"
                        Return Nothing
                    End If
                    ' vESGMax only proves a maximum gain exists; the result's receive gain calls
                    ' GainMax again further down.
                    Dim vESGMax As Single? = vAssocES.CoAntenna.GainMax()
                    If vESGMax Is Nothing Then
                        strError = "Victim Earth Station has no maximum gain"
                        Return Nothing
                    End If

                    If vGroup.Noise Is Nothing Then
                        strError = "Victim Group has no noise temperature"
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

                    If .vCO Is Nothing OrElse .vCO.Antenna Is Nothing Then
                        strError = "Victim Beam Antenna is not defined."
                        Return Nothing
                    End If
                    If obj.iGSO Is Nothing OrElse obj.iGSO.AGGSO Is Nothing Then
                        strError = "Interferer AG/GSO Data is not defined."
                        Return Nothing
                    End If
                    If obj.vGSO Is Nothing OrElse obj.vGSO.AGGSO Is Nothing Then
                        strError = "Victim AG/GSO Data is not defined."
                        Return Nothing
                    End If

                    ' The victim AG/GSO gain toward the interferer's orbital position becomes
                    ' iReceiveGain, and the interferer gain toward the victim position becomes
                    ' iTransmitGain, so the interference path is modelled between the two
                    ' satellites.
                    Dim vGaintoI As Single? = obj.vGSO.AGGSO.GainGSO(iData.OrbitalPosition)
                    If vGaintoI Is Nothing Then
                        strError = "No Victim AG/GSO gain value found at interferer orbital position."
                        Return Nothing
                    End If

                    Dim iGaintoV As Single? = obj.iGSO.AGGSO.GainGSO(vData.OrbitalPosition)
                    If iGaintoV Is Nothing Then
                        strError = "No Interferer AG/GSO gain value found at victim orbital position."
                        Return Nothing
                    End If

                    Dim vSatGain As New Single?
                    Try
                        ' Gain is evaluated at the victim earth station location and added to the
                        ' beam gain for vTransmitGain, e.g. a beam gain of 40 with a relative gain
                        ' of -3 gives 37.
                        vSatGain = .vCO.Antenna.Gain(Nothing, .vES.Location, typGain.Wanted)
                        If vSatGain Is Nothing Then
                            strError = "No victim relative satellite gain value found at earth station location."
                            Return Nothing
                        End If
                    Catch ex As Antenna_SpaceStationException
                        strError = ex.Message 'Probably calculation error
                        Return Nothing
                    End Try

                    Dim vICResult As New CI.Result
                    ' OverlapBW is taken from the holder's obj.vData property, not from the
                    ' converted notice data.
                    vICResult.OverlapBW = .vData.OverlapBW_Value

                    vICResult.vTransmitGain = vBeam.Gain.Value + vSatGain.Value
                    vICResult.iTransmitGain = iGaintoV.Value

                    ' The wanted path runs from the earth station to the victim satellite, while
                    ' the interfering path length comes from the geocentric angle alone. Both free
                    ' space losses use the same victim frequency.
                    vICResult.vPathLength = CommonRoutines.DistanceEStoSat(vData.OrbitalPosition, .vES.Location)
                    vICResult.iPathLength = CommonRoutines.DistanceSattoSat(angle.Value)
                    vICResult.vFSL = CommonRoutines.FreeSpaceLoss(.vData.Freq_Value.Value, vICResult.vPathLength)
                    vICResult.iFSL = CommonRoutines.FreeSpaceLoss(.vData.Freq_Value.Value, vICResult.iPathLength)

                    vICResult.iReceiveGain = vGaintoI.Value

                    vICResult.vReceiveGain = vAssocES.CoAntenna.GainMax()
                    vICResult.vNoise = vGroup.Noise.Value

                    ' Power and PSD come from the Retrieve helpers; the PSD helpers also receive
                    ' notice and group data, not only the emission.
                    vICResult.vPower = RetrieveVictimPower(vEmission)
                    vICResult.vPSD = RetrieveVictimPSD(vData, vGroup, vEmission)
                    vICResult.vNecessaryBandwidth = vEmission.NecessaryBandwidth.Value
                    vICResult.vCN = vEmission.CN
                    vICResult.vEmissionType = vEmission.EmissionType

                    vICResult.iPower = RetrieveInterfererPower(iEmission)
                    vICResult.iPSD = RetrieveInterfererPSD(iData, iGroup, iEmission)
                    vICResult.iNecessaryBandwidth = iEmission.NecessaryBandwidth.Value
                    vICResult.iEmissionType = iEmission.EmissionType

                    vICResult.AdditionalIsolation = .vData.AdditionalIsolation_Value
                    vICResult.BWAdjustmentFactor = .vData.BWAdjustmentFactor_Value
                    vICResult.RequiredCI = .vData.RequiredCI_Value

                    ' With constraints, a ResultBI wraps the raw result with the earth station
                    ' location, both emissions and assData. ApplyBi runs on the sorted copy and
                    ' the method returns locResultBi.Result rather than vICResult. The messages
                    ' object passed in is not kept.
                    If ConstraintsExist(sortConstraints) Then
                        Dim locResultBi As New ResultBI(vAssocES, New PointF?(.vES.Location), vEmission, iEmission, .assData, vICResult, .objConstraints)
                        sortConstraints.ApplyBi(locResultBi, New CI.Messages)
                        Return locResultBi.Result
                    End If
                    Return vICResult
                Else
                    strError = "Unable to calculate geocentric angular separation"
                End If
            Else
                strError = "No frequency value specified."
            End If
        End With
        ' Reached only from the two Else branches, after strError has been set.
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns one entry per point, in the order of pts; points without a victim gain get Nothing
    ''' so indices keep matching pts. Early failures set strError and return either the empty list
    ''' or Nothing, so callers must handle both.
    ''' </summary>
    Public Shared Function ConstructResults(ByVal obj As InputDataHolder, ByVal pts As List(Of PointF), ByRef strError As String, Optional ByVal objProgress As IProgress(Of Coordination.ProgressEventArgs) = Nothing, Optional ByVal ct As System.Threading.CancellationToken = Nothing) As List(Of CI.Result)
        Dim vICResults As New List(Of CI.Result)

        'Clone and sort constraint objects for faster calculations
        Dim sortConstraints As Constraints = Nothing
        If obj.objConstraints IsNot Nothing Then
            sortConstraints = obj.objConstraints.Clone()
            sortConstraints.SortByPriority()
        End If
        ' Evaluated once before the loop so the constraint check is not repeated for every point.
        Dim bConstraintsExist As Boolean = ConstraintsExist(obj.objConstraints)

        Dim vData As cNoticeData = Nothing
        Dim vBeam As cBeamData = Nothing
        Dim vGroup As cGroupData = Nothing
        Dim vEmission As cEmissionData = Nothing
        Dim vAssocES As cAssociatedEarthStationData = Nothing
        obj.ToVData(vData, vBeam, vGroup, vEmission, vAssocES)

        Dim iData As cNoticeData = Nothing
        Dim iBeam As cBeamData = Nothing
        Dim iEmission As cEmissionData = Nothing
        Dim iGroup As cGroupData = Nothing
        obj.ToIData(iData, iBeam, iGroup, iEmission)

        With obj
            If Not .vData.Freq_Value Is Nothing Then
                Dim angle As Single? = vData.CalculateGeoCentricAngle(iData)

                'additional validation for compatibility
                If angle IsNot Nothing Then
                    If vBeam.Gain Is Nothing Then
                        strError = "No victim satellie gain value found"
                        Return vICResults
                    End If

                    If vAssocES.CoAntenna Is Nothing Then
                        strError = "Victim Earth Station has no maximum gain"
                        Return vICResults
                    End If
                    Dim vESGMax As Single? = vAssocES.CoAntenna.GainMax()
                    If vESGMax Is Nothing Then
                        strError = "Victim Earth Station has no maximum gain"
                        Return vICResults
                    End If

                    If vGroup.Noise Is Nothing Then
                        strError = "Victim Group has no noise temperature"
                        Return vICResults
                    End If

                    If vEmission.MaxPower Is Nothing Then
                        strError = "Victim Emission has no maximum power"
                        Return vICResults
                    End If
                    If vEmission.MaxPSD Is Nothing Then
                        strError = "Victim Emission has no maximum PSD"
                        Return vICResults
                    End If
                    If vEmission.NecessaryBandwidth Is Nothing Then
                        strError = "Victim Emission has no necessary bandwidth"
                        Return vICResults
                    End If

                    If iEmission.MaxPower Is Nothing Then
                        strError = "Interferer Emission has no maximum power"
                        Return vICResults
                    End If
                    If iEmission.MaxPSD Is Nothing Then
                        strError = "Interferer Emission has no maximum PSD"
                        Return vICResults
                    End If
                    If iEmission.NecessaryBandwidth Is Nothing Then
                        strError = "Interferer Emission has no necessary bandwidth"
                        Return vICResults
                    End If

                    If .vCO Is Nothing OrElse .vCO.Antenna Is Nothing Then
                        strError = "Victim Beam Antenna is not defined."
                        Return vICResults
                    End If
                    If obj.iGSO Is Nothing OrElse obj.iGSO.AGGSO Is Nothing Then
                        strError = "Interferer AG/GSO Data is not defined."
                        Return vICResults
                    End If
                    If obj.vGSO Is Nothing OrElse obj.vGSO.AGGSO Is Nothing Then
                        strError = "Victim AG/GSO Data is not defined."
                        Return vICResults
                    End If

                    ' Both AG/GSO gains depend only on orbital positions, so they are computed
                    ' once and reused for every point.
                    Dim vGaintoI As Single? = obj.vGSO.AGGSO.GainGSO(iData.OrbitalPosition)
                    If vGaintoI Is Nothing Then
                        strError = "No Victim AG/GSO gain value found at interferer orbital position."
                        Return Nothing
                    End If

                    Dim iGaintoV As Single? = obj.iGSO.AGGSO.GainGSO(vData.OrbitalPosition)
                    If iGaintoV Is Nothing Then
                        strError = "No Interferer AG/GSO gain value found at victim orbital position."
                        Return Nothing
                    End If

                    ' Progress is reported at 0 before the gain calculation; lstGain receives the
                    ' same progress object and token and reports its own progress in between.
                    If objProgress IsNot Nothing Then
                        objProgress.Report(New Coordination.ProgressEventArgs(0, "Calculating Victim Gain..."))
                    End If
                    ' All victim wanted gains are computed in one call, and the loop reads
                    ' vSatGains(i) with the same index as pts(i), so the two lists must have equal
                    ' length.
                    Dim vSatGains As List(Of Single?) = obj.vCO.Antenna.lstGain(Nothing, pts, typGain.Wanted, objProgress, ct)

                    If objProgress IsNot Nothing Then
                        objProgress.Report(New Coordination.ProgressEventArgs(100, "Calculating C/I..."))
                    End If
                    ' A Nothing gain list returns Nothing without setting strError.
                    If vSatGains Is Nothing Then
                        Return Nothing
                    Else
                        For i = 0 To pts.Count - 1
                            If vSatGains(i) IsNot Nothing Then
                                Dim vICResult As New CI.Result
                                vICResult.OverlapBW = .vData.OverlapBW_Value

                                ' Only the relative satellite gain changes per point; the beam
                                ' gain part is the same for all.
                                vICResult.vTransmitGain = vBeam.Gain.Value + vSatGains(i).Value
                                vICResult.iTransmitGain = iGaintoV.Value

                                ' Only vPathLength and vFSL vary with the point; the interferer
                                ' path and its loss are recomputed each iteration with identical
                                ' inputs.
                                vICResult.vPathLength = CommonRoutines.DistanceEStoSat(vData.OrbitalPosition, pts(i))
                                vICResult.iPathLength = CommonRoutines.DistanceSattoSat(angle.Value)
                                vICResult.vFSL = CommonRoutines.FreeSpaceLoss(.vData.Freq_Value.Value, vICResult.vPathLength)
                                vICResult.iFSL = CommonRoutines.FreeSpaceLoss(.vData.Freq_Value.Value, vICResult.iPathLength)

                                vICResult.iReceiveGain = vGaintoI.Value

                                vICResult.vReceiveGain = vAssocES.CoAntenna.GainMax()
                                vICResult.vNoise = vGroup.Noise.Value

                                vICResult.vPower = RetrieveVictimPower(vEmission)
                                vICResult.vPSD = RetrieveVictimPSD(vData, vGroup, vEmission)
                                vICResult.vNecessaryBandwidth = vEmission.NecessaryBandwidth.Value
                                vICResult.vCN = vEmission.CN
                                vICResult.vEmissionType = vEmission.EmissionType

                                vICResult.iPower = RetrieveInterfererPower(iEmission)
                                vICResult.iPSD = RetrieveInterfererPSD(iData, iGroup, iEmission)
                                vICResult.iNecessaryBandwidth = iEmission.NecessaryBandwidth.Value
                                vICResult.iEmissionType = iEmission.EmissionType

                                vICResult.AdditionalIsolation = .vData.AdditionalIsolation_Value
                                vICResult.BWAdjustmentFactor = .vData.BWAdjustmentFactor_Value
                                vICResult.RequiredCI = .vData.RequiredCI_Value

                                If bConstraintsExist Then
                                    ' Each point gets its own ResultBI carrying that point as the
                                    ' location, so constraints are evaluated per point.
                                    Dim locResultBi As New ResultBI(vAssocES, New PointF?(pts(i)), vEmission, iEmission, .assData, vICResult, .objConstraints)
                                    sortConstraints.ApplyBi(locResultBi, New CI.Messages)
                                    vICResults.Add(locResultBi.Result)
                                Else
                                    vICResults.Add(vICResult)
                                End If
                            Else
                                'set null to prevent count change
                                vICResults.Add(Nothing)
                            End If
                            ' Checked after each point is added; cancellation throws
                            ' OperationCanceledException and the partly filled list never reaches
                            ' the caller. With a default token this never throws.
                            ct.ThrowIfCancellationRequested()
                        Next
                    End If
                Else
                    strError = "Unable to calculate geocentric angular separation"
                End If
            Else
                strError = "No frequency value specified."
            End If
        End With
        Return vICResults
    End Function

    ''' <summary>
    ''' Builds the key/value map used by report templates. If viewers are passed in, their current
    ''' displays are imaged; otherwise temporary ones are built, imaged and disposed. Later sources
    ''' only add keys not yet present, so the first source to supply a key wins, except for the four
    ''' final Add calls.
    ''' </summary>
    Public Shared Function ConstructLocalVariables(ByVal obj As InputDataHolder,
                                                   Optional ByVal cBeamDataViewer As ctrlBeamDataViewer = Nothing,
                                                   Optional ByVal cFreqPlotViewer As ctrlFreqPlotViewer = Nothing) As Dictionary(Of String, String)
        Dim defVars As New Dictionary(Of String, String)
        With defVars
            .Add("ESLOCATION", GlobalRoutines.PointToLatLong(obj.vES.Location))
            ' X is used as longitude and Y as latitude, each rounded to two decimals.
            .Add("ESLOCATIONLONG", Math.Round(obj.vES.Location.X, 2).ToString)
            .Add("ESLOCATIONLAT", Math.Round(obj.vES.Location.Y, 2).ToString)

            Dim blnOwnBeamViewer As Boolean = False
            ' A temporary viewer needs Initialize, then InitializeBeamData, then
            ' RefreshDisplay(True) before it can produce an image.
            If cBeamDataViewer Is Nothing Then
                cBeamDataViewer = New ctrlBeamDataViewer()
                blnOwnBeamViewer = True
                cBeamDataViewer.Initialize(Nothing)

                InitializeBeamData(obj, cBeamDataViewer)

                cBeamDataViewer.RefreshDisplay(True)
            End If

            ' The second size pair passed with each image is 15 times its pixel size, e.g. 650 px
            ' gives 9750, and the same ratio holds for all six images.
            .Add("IMAGE", Main.ToRTFImageString(cBeamDataViewer.beamViewer.ToImage(650, 650), 9750, 9750, True))
            .Add("IMAGESMALL", Main.ToRTFImageString(cBeamDataViewer.beamViewer.ToImage(325, 325), 4875, 4875, True))
            .Add("IMAGELARGE", Main.ToRTFImageString(cBeamDataViewer.beamViewer.ToImage(1300, 1300), 19500, 19500, True))
            ' Only a viewer created here is disposed; a viewer supplied by the caller stays alive.
            If blnOwnBeamViewer Then cBeamDataViewer.Dispose()
            Dim blnOwnFreqPlot As Boolean = False
            If cFreqPlotViewer Is Nothing Then
                cFreqPlotViewer = New ctrlFreqPlotViewer()
                blnOwnFreqPlot = True

                ShowFreqData(obj, cFreqPlotViewer)
            End If

            .Add("FREQPLOT", Main.ToRTFImageString(cFreqPlotViewer.ToImage(650, 300), 9750, 4500, True))

            .Add("FREQPLOTSMALL", Main.ToRTFImageString(cFreqPlotViewer.ToImage(325, 200), 4875, 3000, True))
            .Add("FREQPLOTLARGE", Main.ToRTFImageString(cFreqPlotViewer.ToImage(1300, 600), 19500, 9000, True))
            If blnOwnFreqPlot Then cFreqPlotViewer.Dispose()
        End With

        ' Victim variables are merged before interferer ones, so on a duplicate key the victim
        ' value is kept.
        If Not obj.vData Is Nothing Then
            'Add additional vars from vData
            For Each kvp In obj.vData.ReportVariables()
                If Not defVars.ContainsKey(kvp.Key) Then defVars.Add(kvp.Key, kvp.Value)
            Next
        End If

        If Not obj.iData Is Nothing Then
            'Add additional vars from iData
            For Each kvp In obj.iData.ReportVariables()
                If Not defVars.ContainsKey(kvp.Key) Then defVars.Add(kvp.Key, kvp.Value)
            Next
        End If

        Dim msg As String = ""
        If Not obj.vData.Freq_Value Is Nothing Then
            ' The result is computed again here rather than taken from the form; a non-empty msg
            ' means validation failed, and then no result variables are added.
            Dim g As New gResult(ConstructResult(obj, msg), obj.vData.Freq_Value.Value)
            If Not g Is Nothing Then
                'Add vars to cache
                If msg = "" Then
                    For Each kvp In g.ReportVariables()
                        If Not defVars.ContainsKey(kvp.Key) Then defVars.Add(kvp.Key, kvp.Value)
                    Next
                End If
            End If
        End If

        ' These four use plain Add, so Dictionary.Add throws ArgumentException if an earlier
        ' source already supplied one of these keys.
        defVars.Add("FREQUENCY", obj.vData.Freq_Value.ToString())
        defVars.Add("OVERLAPBW", obj.vData.OverlapBW_Value.ToString())
        defVars.Add("VNOTE", obj.vData.Note)
        defVars.Add("INOTE", obj.iData.Note)

        Return defVars
    End Function

#End Region

    ''' <summary>
    ''' A clone of the current data is kept in prevData before the grids start editing currentData
    ''' in place.
    ''' </summary>
    Private Sub DisplayData()
        'Make backup copy of data
        prevData = objInit.currentData.Clone

        'set target objects and display on property grid
        With objInit.currentData
            .vData.HideFieldsNotNeeded()
            ' Removing before adding avoids duplicate subscriptions when DisplayData runs again on
            ' the same objects; RemoveHandler does nothing if the handler was not attached.
            .vData.RemoveEventHandlers()
            .vData.AddEventHandlers()
            pgInputVictim.SelectedObject = .vData
            RemoveHandler .vData.MoveOrbitalPositionRoutine, AddressOf Me.MoveVictimOrbitalPosition
            AddHandler .vData.MoveOrbitalPositionRoutine, AddressOf Me.MoveVictimOrbitalPosition

            .iData.HideFieldsNotNeeded()
            .iData.RemoveEventHandlers()
            .iData.AddEventHandlers()
            pgInputInterferer.SelectedObject = .iData
            RemoveHandler .iData.MoveOrbitalPositionRoutine, AddressOf MoveInterfererOrbitalPosition
            AddHandler .iData.MoveOrbitalPositionRoutine, AddressOf MoveInterfererOrbitalPosition
        End With

        ' The result is refreshed before the beam viewer, so result errors show even if beam setup
        ' later fails.
        UpdateResult()
        UpdateToolbar()

        ' The method first tries to rebind the holder to nodes already in the tree; if the tree is
        ' empty or a required node is missing, the beam data is built again from scratch.
        If ReInitializeBeamData(objInit.currentData, cBeamDataViewer) Then
            cBeamDataViewer.RefreshDisplay(False)
        Else
            InitializeBeamData(objInit.currentData, cBeamDataViewer)
        End If

        ' Runs only on the first display: the viewer is fully refreshed and its state saved into
        ' objInit.cBeamData, so later calls skip this block.
        If objInit.cBeamData Is Nothing Then
            'FIRST INITIALIZATION
            cBeamDataViewer.RefreshDisplay(True)

            objInit.cBeamData = New ctrlBeamDataViewer.SaveData(cBeamDataViewer)

        End If
    End Sub

    ''' <summary>
    ''' A passed result is shown as is; otherwise it is computed from the current data. Panel1 holds
    ''' the message and Panel2 the result grid, and exactly one of them is shown.
    ''' </summary>
    Private Sub UpdateResult(Optional ByVal result As CI.Result = Nothing)
        Dim strError As String = ""

        If objInit.currentData.vData.Freq_Value Is Nothing Then
            strError = "No frequency value specified."
        Else
            ' The group title shows whether constraints were applied to the displayed result.
            If ConstraintsExist(objInit.currentData.objConstraints) Then
                groupResult.Text = "Result (Constraints Applied)"
            Else
                groupResult.Text = "Result"
            End If

            If result Is Nothing Then result = ConstructResult(objInit.currentData, strError)
        End If

        ' A missing result or any error message shows the message panel; "No result data" covers a
        ' Nothing result without a message.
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

            ' gResult pairs the result with the victim frequency for display in the property grid.
            pgResult.SelectedObject = New gResult(result, objInit.currentData.vData.Freq_Value.Value)

        End If
    End Sub

#Region "Beam Pattern Data"

    ''' <summary>
    ''' Expects root node 0 with child 0 holding victim nodes and child 1 holding interferer nodes.
    ''' Each found node's object is updated from the holder with UpdateMe, and then the holder's
    ''' reference is replaced by that object, so holder and tree share one instance. Returns False
    ''' at the first missing required node, and nodes already rebound stay rebound.
    ''' </summary>
    Private Function ReInitializeBeamData(ByVal obj As InputDataHolder, ByVal cviewer As ctrlBeamDataViewer) As Boolean
        If cviewer.treeData.Nodes.Count > 0 Then
            Dim bGroup As TreeNode = cviewer.treeData.Nodes(0)
            'victim satelite contour
            Dim bVSatContour As TreeNode = Nothing
            ' FindChildByType searches below the victim group node and returns the match through
            ' its ByRef argument, leaving Nothing if none is found.
            GlobalRoutines.FindChildByType(bGroup.Nodes(0), GetType(bContourData), bVSatContour)
            If Not bVSatContour Is Nothing AndAlso TypeOf bVSatContour.Tag Is bContourData Then
                Dim vSatConObj As bContourData = bVSatContour.Tag
                vSatConObj.UpdateMe(obj.vCO)

                obj.vCO = vSatConObj
            Else
                Return False
            End If

            'victim earth station service area
            Dim bVSEarthSA As TreeNode = Nothing
            GlobalRoutines.FindChildByType(bGroup.Nodes(0), GetType(bServiceAreaData), bVSEarthSA)
            If Not bVSEarthSA Is Nothing AndAlso TypeOf bVSEarthSA.Tag Is bServiceAreaData Then
                Dim vSEarthSAObj As bServiceAreaData = bVSEarthSA.Tag

                vSEarthSAObj.UpdateMe(obj.vSA)

                obj.vSA = vSEarthSAObj
            Else
                Return False
            End If

            'victim test points
            Dim bVTestPoint As TreeNode = Nothing
            ' Test points are searched under the root group node, not under the victim node.
            GlobalRoutines.FindChildByType(bGroup, GetType(bEarthStationList), bVTestPoint)
            If Not bVTestPoint Is Nothing AndAlso TypeOf bVTestPoint.Tag Is bEarthStationList Then
                ' When test points are no longer needed, their existing node is removed from the
                ' tree instead of updated.
                If NeedVictimTestPoints(obj) Then
                    Dim vTestPointObj As bEarthStationList = bVTestPoint.Tag

                    vTestPointObj.UpdateMe(obj.vTP)
                    obj.vTP = vTestPointObj
                Else
                    bVTestPoint.Remove()
                End If
            ElseIf NeedVictimTestPoints(obj) Then
                Return False
            End If

            'victim es contour display
            Dim bVESData As TreeNode = Nothing
            GlobalRoutines.FindChildByType(bGroup.Nodes(0), GetType(bEarthStationData), bVESData)
            If Not bVESData Is Nothing AndAlso TypeOf bVESData.Tag Is bEarthStationData Then
                Dim vESDataObj As bEarthStationData = bVESData.Tag
                vESDataObj.UpdateMe(obj.vES)

                obj.vES = vESDataObj
            Else
                Return False
            End If

            Dim bVESP2PData As TreeNode = Nothing
            GlobalRoutines.FindChildByType(bGroup.Nodes(0), GetType(bGSOData), bVESP2PData)
            If Not bVESP2PData Is Nothing AndAlso TypeOf bVESP2PData.Tag Is bGSOData Then
                Dim V2PDataObj As bGSOData = bVESP2PData.Tag
                V2PDataObj.UpdateMe(obj.vGSO)

                obj.vGSO = V2PDataObj
            Else
                Return False
            End If

            Dim bIESP2PData As TreeNode = Nothing
            ' The interferer's GSO data is searched under the second child node.
            GlobalRoutines.FindChildByType(bGroup.Nodes(1), GetType(bGSOData), bIESP2PData)
            If Not bIESP2PData Is Nothing AndAlso TypeOf bIESP2PData.Tag Is bGSOData Then
                Dim I2PDataObj As bGSOData = bIESP2PData.Tag
                I2PDataObj.UpdateMe(obj.iGSO)

                obj.iGSO = I2PDataObj
            Else
                Return False
            End If


            Dim bGriddata As TreeNode = Nothing
            GlobalRoutines.FindChildByType(bGroup.Nodes(0), GetType(bGridData), bGriddata)
            If Not bGriddata Is Nothing AndAlso TypeOf bGriddata.Tag Is bGridData Then
                With DirectCast(bGriddata.Tag, bGridData)
                    ' Uses obj.vSA after it was replaced by the tree's object above, so this step
                    ' must stay after the service area rebind.
                    .objSA = obj.vSA
                End With
            End If

            Dim bMapGridData As TreeNode = Nothing
            GlobalRoutines.FindChildByType(bGroup, GetType(bCIBIMap), bMapGridData)
            If Not bMapGridData Is Nothing AndAlso TypeOf bMapGridData.Tag Is bCIBIMap Then
                With DirectCast(bMapGridData.Tag, bCIBIMap)
                    ' The map node receives the whole holder, including all references rebound
                    ' above.
                    .Data = obj
                End With

            End If

        Else
            Return False
        End If
        Return True
    End Function

#End Region

End Class
