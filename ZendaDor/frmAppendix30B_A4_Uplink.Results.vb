' Computes Appendix 30B Annex 4 uplink results for a victim and an interferer network held in an
' InputDataHolder, and feeds them to the result grid, the report variables and the earth-station
' search. ConstructResult checks its inputs and builds one Result for the current pair of earth
' stations. FindWorstCaseVictimTP reruns it at each victim test point and keeps the one with the
' lowest margin. ConstructResults reuses that victim side while the interferer location varies
' over a point list. FindESLocation ranks those results to move the interferer station, and
' orbital-position moves are recorded as undo steps through prevData.
Partial Public Class frmAppendix30B_A4_Uplink
    Inherits frmDock

#Region "Construction Routines"
    ''' <summary>
    ''' Builds one Result for the earth-station locations currently in obj, or returns Nothing with
    ''' strError set by the first missing input. Each nested check has an Else that writes one
    ''' message, so a failed check falls through to the final Return Nothing. Only the innermost
    ''' branch returns a Result. strError must be empty on entry, because the off-axis gain step
    ''' treats any non-empty text as a failure.
    ''' </summary>
    Public Shared Function ConstructResult(ByVal obj As InputDataHolder, ByRef strError As String) As Coordination.Appendix30B_Annex4.Result
        Dim vNotice As Coordination.Data.cNoticeData = Nothing
        Dim vBeam As Coordination.Data.cBeamData = Nothing
        Dim vGroup As Coordination.Data.cGroupData = Nothing
        Dim vEmission As Coordination.Data.cEmissionData = Nothing
        Dim vAssEarthStation As Coordination.Data.cAssociatedEarthStationData = Nothing
        ' ToVData fills the five victim objects through ByRef parameters. vGroup then goes through
        ' UpdateGroupWithTestPointData with obj.vTP before the Noise check below reads it. ToIData
        ' and obj.iTP do the same for the interferer.
        obj.ToVData(vNotice, vBeam, vGroup, vEmission, vAssEarthStation)
        UpdateGroupWithTestPointData(vGroup, obj.vTP)

        Dim iNotice As Coordination.Data.cNoticeData = Nothing
        Dim iBeam As Coordination.Data.cBeamData = Nothing
        Dim iGroup As Coordination.Data.cGroupData = Nothing
        Dim iEmission As Coordination.Data.cEmissionData = Nothing
        Dim iAssEarthStation As Coordination.Data.cAssociatedEarthStationData = Nothing
        obj.ToIData(iNotice, iBeam, iGroup, iEmission, iAssEarthStation)
        UpdateGroupWithTestPointData(iGroup, obj.iTP)

        With obj
            ' Frequency is tested first because both free-space losses below use
            ' .vData.Freq_Value.Value, for the victim path and the interferer path alike.
            If Not obj.vData.Freq_Value Is Nothing Then
                'we need the orbital separation between the satellites
                Dim orbitalSeparation As Single? = vNotice.CalculateOrbitalSeparation(iNotice)
                ' A Nothing separation stops here; its value later feeds the off-axis angle.
                If Not orbitalSeparation Is Nothing Then
                    If Not .vES Is Nothing Then
                        'find the refence ES
                        Dim refText As Single? = Nothing
                        ' The victim earth station must sit on one of the victim test points. On
                        ' success the lookup also fills refText, which becomes the last Result
                        ' argument. FindWorstCaseVictimTP relies on this by moving the victim
                        ' station onto each test point in turn.
                        If LookupRefSitSELocationTestPoint(.vES.Location, obj.vTP, refText) = True Then
                            'make sure we have the I/F ES
                            If Not .iES Is Nothing Then
                                ' The victim beam gain is later added to both relative satellite
                                ' gains, so it is required even though it is not passed on by
                                ' itself.
                                If Not vBeam.Gain Is Nothing Then
                                    'make sure that we have the noise temperature
                                    If Not vGroup.Noise Is Nothing Then
                                        ' CoAntenna and GainMax are checked separately so that
                                        ' GainMax is never read from a Nothing antenna; both
                                        ' failures give the same message.
                                        If Not vAssEarthStation.CoAntenna Is Nothing Then
                                            If Not vAssEarthStation.CoAntenna.GainMax Is Nothing Then
                                                'the 'interferer' earth station should be the worst case station
                                                'check that we have a maximum gain
                                                If Not iAssEarthStation.CoAntenna Is Nothing Then
                                                    If Not iAssEarthStation.CoAntenna.GainMax Is Nothing Then
                                                        'just make sure that we have PSD across the whole spectrum
                                                        If Not vEmission.PSDoverBW Is Nothing Then
                                                            ' Both PSD checks guard the RetrievePSD(...).Value
                                                            ' reads made just before the Result is built.
                                                            If Not iEmission.PSDoverBW Is Nothing Then
                                                                If Not .vCO Is Nothing Then
                                                                    If Not .vCO.Antenna Is Nothing Then
                                                                        'grab the interference values
                                                                        Dim vRecGain As Single? = Nothing
                                                                        'victim path loss and gain
                                                                        Try
                                                                            ' The victim satellite's relative gain toward its
                                                                            ' own earth station uses the Wanted gain type, while
                                                                            ' the interferer path below ignores pointing and
                                                                            ' rotational error. An antenna exception and a
                                                                            ' Nothing gain both end the method with strError
                                                                            ' set, so the exception is not propagated.
                                                                            vRecGain = .vCO.Antenna.Gain(Nothing, .vES.Location, Antenna_SpaceStation.typGain.Wanted)
                                                                            If vRecGain Is Nothing Then
                                                                                strError = "No victim relative satellite gain value found at victim earth station location."
                                                                                Return Nothing
                                                                            End If
                                                                        Catch ex As Antenna_SpaceStation.Antenna_SpaceStationException
                                                                            strError = ex.Message
                                                                            Return Nothing
                                                                        End Try
                                                                        'interferer path loss and gain
                                                                        Dim iRecGain As Single? = Nothing
                                                                        Try
                                                                            ' The same victim satellite antenna is evaluated
                                                                            ' again, now at the interferer earth station,
                                                                            ' because the interfering uplink arrives in the
                                                                            ' victim satellite's receive beam.
                                                                            iRecGain = .vCO.Antenna.Gain(Nothing, .iES.Location, Antenna_SpaceStation.typGain.IgnorePointingAndRotationalError)
                                                                            If iRecGain Is Nothing Then
                                                                                strError = "No victim relative satellite gain value found at interferer earth station location."
                                                                                Return Nothing
                                                                            End If
                                                                        Catch ex As Antenna_SpaceStation.Antenna_SpaceStationException
                                                                            strError = ex.Message
                                                                            Return Nothing
                                                                        End Try
                                                                        'path lengths and free space losses
                                                                        Dim vPathLength As Single = Coordination.CommonRoutines.DistanceEStoSat(vNotice.OrbitalPosition.Value, .vES.Location)
                                                                        Dim vFSL As Single = Coordination.CommonRoutines.FreeSpaceLoss(.vData.Freq_Value.Value, vPathLength)
                                                                        Dim iPathLength As Single = Coordination.CommonRoutines.DistanceEStoSat(vNotice.OrbitalPosition.Value, .iES.Location)
                                                                        Dim iFSL As Single = Coordination.CommonRoutines.FreeSpaceLoss(.vData.Freq_Value.Value, iPathLength)
                                                                        'off axis angle
                                                                        Dim offAxisAngle As Single = Coordination.CommonRoutines.TopocentricAngle( _
                                                                            Coordination.CommonRoutines.DistanceEStoSat(iNotice.OrbitalPosition.Value, .iES.Location), _
                                                                            iPathLength, _
                                                                            orbitalSeparation.Value)
                                                                        'offaxisgain
                                                                        Dim offAxisGain As Single? = Lookup_OffAxisGain(iAssEarthStation, offAxisAngle, strError)
                                                                        ' The off-axis angle is taken at the interferer
                                                                        ' earth station from three inputs: its distance to
                                                                        ' the interferer satellite, its distance to the
                                                                        ' victim satellite and the orbital separation.
                                                                        ' Lookup_OffAxisGain then gives the interferer
                                                                        ' station's gain at that angle. The lookup reports
                                                                        ' failure only through strError, so this test stops
                                                                        ' on any non-empty text, including text left over
                                                                        ' from the caller.
                                                                        If strError <> "" Then Return Nothing
                                                                        ' vl and il are the victim and interferer PSD
                                                                        ' levels, the first two Result arguments. The Result
                                                                        ' also takes the victim earth-station maximum gain,
                                                                        ' the noise value narrowed with CSng, and two
                                                                        ' receive gains formed as beam gain plus relative
                                                                        ' gain. For example, a beam gain of 40 with relative
                                                                        ' gains of -3 and -9 gives 37 on the wanted path and
                                                                        ' 31 on the interfering path.
                                                                        Dim vl As Single = Coordination.Appendix30B_Annex4.RetrievePSD(vEmission).Value
                                                                        Dim il As Single = Coordination.Appendix30B_Annex4.RetrievePSD(iEmission).Value
                                                                        'ok, create the result
                                                                        Return New Coordination.Appendix30B_Annex4.Result( _
                                                                            vl, il, _
                                                                            vAssEarthStation.CoAntenna.GainMax.Value, _
                                                                            CSng(vGroup.Noise.Value), _
                                                                            vBeam.Gain.Value + vRecGain.Value, _
                                                                            vFSL, _
                                                                            vPathLength, _
                                                                            offAxisGain.Value, _
                                                                            vBeam.Gain.Value + iRecGain.Value, _
                                                                            iFSL, _
                                                                            iPathLength, _
                                                                            offAxisAngle, refText)
                                                                    Else
                                                                        strError = "Victim Beam Antenna is not defined."
                                                                    End If
                                                                Else
                                                                    strError = "Victim Beam Antenna is not defined."
                                                                End If
                                                            Else
                                                                strError = "Interferer Emission has no PSD over necessary bandwidth."
                                                            End If
                                                        Else
                                                            strError = "Victim Emission has no PSD over necessary bandwidth."
                                                        End If
                                                    Else
                                                        strError = "Interferer Earth Station has no Maximum Gain."
                                                    End If
                                                Else
                                                    strError = "Interferer Earth Station has no Maximum Gain."
                                                End If
                                            Else
                                                strError = "Victim Earth Station has no Maximum Gain."
                                            End If
                                        Else
                                            strError = "Victim Earth Station has no Maximum Gain."
                                        End If
                                    Else
                                        strError = "Victim Group has no Noise Temperature."
                                    End If
                                Else
                                    strError = "Victim Beam has no maximum gain."
                                End If
                            Else
                                strError = "No interferer earth station location."
                            End If
                        Else
                            strError = "Victm Earth Station Location is not at a test point."
                        End If
                    Else
                        strError = "No victim earth station location."
                    End If
                Else
                    strError = "Unable to calculate geocentric orbital separation."
                End If
            Else
                strError = "No frequency value specified."
            End If
        End With
        ' Every validation failure ends here; the success path returns from inside the nested
        ' checks.
        Return Nothing
    End Function

    ''' <summary>
    ''' Computes one Result per point in pts. Each point is treated as a candidate interferer
    ''' earth-station location, while the victim side stays fixed at the worst-case victim test
    ''' point. The list is index-aligned with pts: a point without a gain gets a Nothing entry
    ''' rather than being dropped, and FindESLocation depends on this to map a result back to its
    ''' point. A validation failure returns an empty list with strError set; a Nothing gain list or
    ''' an off-axis error returns Nothing.
    ''' </summary>
    Public Shared Function ConstructResults(ByVal obj As InputDataHolder, ByVal pts As List(Of PointF), ByRef strError As String, ByVal objProgress As IProgress(Of Coordination.ProgressEventArgs), ByVal ct As Threading.CancellationToken) As List(Of Coordination.Appendix30B_Annex4.Result)
        Dim results As New List(Of Coordination.Appendix30B_Annex4.Result)

        'victim data
        Dim vNotice As Coordination.Data.cNoticeData = Nothing
        Dim vBeam As Coordination.Data.cBeamData = Nothing
        Dim vGroup As Coordination.Data.cGroupData = Nothing
        Dim vEmission As Coordination.Data.cEmissionData = Nothing
        Dim vAssEarthStation As Coordination.Data.cAssociatedEarthStationData = Nothing
        obj.ToVData(vNotice, vBeam, vGroup, vEmission, vAssEarthStation)
        UpdateGroupWithTestPointData(vGroup, obj.vTP)

        'interferer data
        Dim iNotice As Coordination.Data.cNoticeData = Nothing
        Dim iBeam As Coordination.Data.cBeamData = Nothing
        Dim iGroup As Coordination.Data.cGroupData = Nothing
        Dim iEmission As Coordination.Data.cEmissionData = Nothing
        Dim iAssEarthStation As Coordination.Data.cAssociatedEarthStationData = Nothing
        obj.ToIData(iNotice, iBeam, iGroup, iEmission, iAssEarthStation)
        UpdateGroupWithTestPointData(iGroup, obj.iTP)

        With obj
            If Not .vData.Freq_Value Is Nothing Then
                'we need the orbital separation between the satellites
                Dim orbitalSeparation As Single? = vNotice.CalculateOrbitalSeparation(iNotice)
                ' No .vES check is made here, because the victim location used below is the
                ' worst-case victim test point rather than .vES.
                If Not orbitalSeparation Is Nothing Then
                    'interferer test point required to proceed
                    If Not .iES Is Nothing Then
                        'make sure that we have the maximum gain for the victim earth station
                        If Not vBeam.Gain Is Nothing Then
                            'and the noise tempearture
                            If Not vGroup.Noise Is Nothing Then
                                'make sure that we have a maximum gain
                                If Not vAssEarthStation.CoAntenna Is Nothing Then
                                    If Not vAssEarthStation.CoAntenna.GainMax Is Nothing Then
                                        'the 'interferer' earth station should be the worst case station
                                        'check that we have a maximum gain
                                        If Not iAssEarthStation.CoAntenna Is Nothing Then
                                            If Not iAssEarthStation.CoAntenna.GainMax Is Nothing Then
                                                'just make sure that we have PSD across the whole spectrum
                                                If Not vEmission.PSDoverBW Is Nothing Then
                                                    If Not iEmission.PSDoverBW Is Nothing Then
                                                        If Not .vCO Is Nothing Then
                                                            If Not .vCO.Antenna Is Nothing Then
                                                                ' Progress is reported only when a reporter was
                                                                ' supplied. FindESLocation passes Nothing for both
                                                                ' objProgress and ct. A default CancellationToken
                                                                ' never signals, so the loop's
                                                                ' ThrowIfCancellationRequested then never throws.
                                                                If Not objProgress Is Nothing Then objProgress.Report(New Coordination.ProgressEventArgs(0, "Calculating Victim Gain..."))
                                                                'lookup the victim gain
                                                                Dim vGain As List(Of Single?) = obj.vCO.Antenna.lstGain(Nothing, pts, Antenna_SpaceStation.typGain.IgnorePointingAndRotationalError, objProgress, ct)
                                                                'lookup interferer value
                                                                If Not objProgress Is Nothing Then objProgress.Report(New Coordination.ProgressEventArgs(100, "Calculating Appendix30B Annex 4..."))
                                                                ' lstGain evaluates the victim satellite gain at
                                                                ' every point in one call, ignoring pointing and
                                                                ' rotational error, the same gain type
                                                                ' ConstructResult uses for the interferer path. A
                                                                ' Nothing list abandons the run with no strError
                                                                ' text.
                                                                If vGain Is Nothing Then Return Nothing
                                                                Dim vResult As Coordination.Appendix30B_Annex4.Result = Nothing
                                                                ' FindWorstCaseVictimTP runs ConstructResult once
                                                                ' per victim test point, returns the chosen point
                                                                ' and fills vResult with its Result. Every
                                                                ' victim-side value in the loop is copied from
                                                                ' vResult, so those values are computed once rather
                                                                ' than per point.
                                                                Dim refsit As BeamDataObjects.bEarthStationList.bEarthStationChild = FindWorstCaseVictimTP(obj, vResult)
                                                                If Not refsit Is Nothing Then
                                                                    For idx As Integer = 0 To pts.Count - 1
                                                                        If Not vGain(idx) Is Nothing Then
                                                                            'shortcut names
                                                                            Dim iPathLength As Single = Coordination.CommonRoutines.DistanceEStoSat(vNotice.OrbitalPosition.Value, pts(idx))
                                                                            ' The point acts as the interferer station: its
                                                                            ' distance to the victim satellite gives the
                                                                            ' interfering path loss, at the victim frequency as
                                                                            ' in ConstructResult.
                                                                            Dim iFSL As Single = Coordination.CommonRoutines.FreeSpaceLoss(.vData.Freq_Value.Value, iPathLength)

                                                                            ' Off-axis angle at the candidate point, from its
                                                                            ' distances to the interferer and victim satellites
                                                                            ' and the orbital separation.
                                                                            Dim offAxisAngle As Single = Coordination.CommonRoutines.TopocentricAngle( _
                                                                                Coordination.CommonRoutines.DistanceEStoSat(iNotice.OrbitalPosition.Value, pts(idx)), iPathLength, orbitalSeparation.Value)
                                                                            Dim offAxisGain As Single? = Lookup_OffAxisGain(iAssEarthStation, offAxisAngle, strError)
                                                                            ' strError is the caller's ByRef variable, so one
                                                                            ' failing point aborts the whole run with Nothing
                                                                            ' and discards the results already collected.
                                                                            If strError <> "" Then Return Nothing
                                                                            'calculation of C
                                                                            Dim vp As Single = vResult.vPSD
                                                                            ' The PSD levels and the victim gains, noise, loss
                                                                            ' and path come from fixed sources; only the
                                                                            ' interferer path, gain and angle vary from point to
                                                                            ' point.
                                                                            Dim ip As Single = Coordination.Appendix30B_Annex4.RetrievePSD(iEmission).Value
                                                                            'gains
                                                                            Dim vTransmitGain As Single = vResult.vTransmitGain
                                                                            Dim vNoise As Single = vResult.vNoise
                                                                            Dim vr As Single = vResult.vReceiveGain
                                                                            'path lengths
                                                                            Dim vfspl As Single = vResult.vFSL
                                                                            Dim vpath As Single = vResult.vPathLength
                                                                            Dim ito As Single = offAxisGain.Value
                                                                            ' Interferer-path receive gain is the victim beam
                                                                            ' gain plus the victim satellite's relative gain at
                                                                            ' this point, the same sum ConstructResult forms
                                                                            ' from iRecGain.
                                                                            Dim iGain As Single = vBeam.Gain.Value + vGain(idx).Value
                                                                            'create new result
                                                                            Dim res As New Coordination.Appendix30B_Annex4.Result(vp, ip, vTransmitGain, vNoise, vr, vfspl, vpath, ito, iGain, iFSL, iPathLength, offAxisAngle, refsit.refsitSE)
                                                                            results.Add(res)
                                                                        Else
                                                                            results.Add(Nothing)
                                                                        End If
                                                                        ' Cancellation is checked after each point; a
                                                                        ' cancelled run throws OperationCanceledException
                                                                        ' and returns no partial list.
                                                                        ct.ThrowIfCancellationRequested()
                                                                    Next
                                                                Else
                                                                    strError = "No worst case victim test point was found"
                                                                End If
                                                            Else
                                                                strError = "Victim Beam Antenna is not defined."
                                                            End If
                                                        Else
                                                            strError = "Victim Beam Antenna is not defined."
                                                        End If
                                                    Else
                                                        strError = "Interferer Emission has no PSD over necessary bandwidth."
                                                    End If
                                                Else
                                                    strError = "Victim Emission has no PSD over necessary bandwidth."
                                                End If
                                            Else
                                                strError = "Interferer Earth Station has no Maximum Gain."
                                            End If
                                        Else
                                            strError = "Interferer Earth Station has no Maximum Gain."
                                        End If
                                    Else
                                        strError = "Victim Earth Station has no Maximum Gain."
                                    End If
                                Else
                                    strError = "Victim Earth Station has no Maximum Gain."
                                End If
                            Else
                                strError = "Victim Group has no Noise Temperature."
                            End If
                        Else
                            strError = "Victim Beam has no maximum gain."
                        End If
                    Else
                        strError = "No interferer earth station location."
                    End If
                Else
                    strError = "Unable to calculate geocentric orbital separation."
                End If
            Else
                strError = "No frequency value specified."
            End If
        End With

        ' The list is returned even when a validation message was set, so callers must test
        ' strError as well as the contents.
        Return results
    End Function

    ''' <summary>
    ''' Builds the placeholder-to-text map for a report: earth-station coordinates, RTF images,
    ''' notice variables, result variables, frequency and notes. Keys added with Add come first, and
    ''' later merges skip keys already present. Location and image entries therefore win over victim
    ''' notice variables, which win over interferer ones, which win over result variables. obj.vES
    ''' and obj.iES must be set, since their locations are read unchecked.
    ''' </summary>
    Public Shared Function ConstructLocalVariables(ByVal obj As InputDataHolder, Optional ByVal cBeamDataViewer As ctrlBeamDataViewer = Nothing, Optional ByVal cFreqPlotViewer As ctrlFreqPlotViewer = Nothing) As Dictionary(Of String, String)
        Dim locals As New Dictionary(Of String, String)
        'location
        locals.Add("VESLOCATION", BeamDataObjects.GlobalRoutines.PointToLatLong(obj.vES.Location))
        ' Coordinates are rounded to two decimals, so a longitude of 12.3456 becomes 12.35.
        locals.Add("VESLOCATIONLONG", Math.Round(obj.vES.Location.X, 2).ToString)
        locals.Add("VESLOCATIONLAT", Math.Round(obj.vES.Location.Y, 2).ToString)
        locals.Add("IESLOCATION", BeamDataObjects.GlobalRoutines.PointToLatLong(obj.iES.Location))
        locals.Add("IESLOCATIONLONG", Math.Round(obj.iES.Location.X, 2).ToString)
        locals.Add("IESLOCATIONLAT", Math.Round(obj.iES.Location.Y, 2).ToString)
        'image
        Dim blnOwnBeamViewer As Boolean = cBeamDataViewer Is Nothing
        If cBeamDataViewer Is Nothing Then
            cBeamDataViewer = New ctrlBeamDataViewer
            cBeamDataViewer.Initialize(Nothing)
            InitializeBeamData(obj, cBeamDataViewer)
            cBeamDataViewer.RefreshDisplay(True)
        End If
        ' Each image is rendered at a pixel size and passed a second size 15 times larger (650 to
        ' 9750, 325 to 4875, 1300 to 19500). New sizes should keep that ratio to match these.
        locals.Add("IMAGE", Main.ToRTFImageString(cBeamDataViewer.beamViewer.ToImage(650, 650), 9750, 9750, True))
        locals.Add("IMAGESMALL", Main.ToRTFImageString(cBeamDataViewer.beamViewer.ToImage(325, 325), 4875, 4875, True))
        locals.Add("IMAGELARGE", Main.ToRTFImageString(cBeamDataViewer.beamViewer.ToImage(1300, 1300), 19500, 19500, True))
        If blnOwnBeamViewer Then cBeamDataViewer.Dispose()
        'plot
        Dim blnOwnFreqViewer As Boolean = cFreqPlotViewer Is Nothing
        If cFreqPlotViewer Is Nothing Then
            cFreqPlotViewer = New ctrlFreqPlotViewer
            ShowFreqData(obj, cFreqPlotViewer)
        End If
        ' Plot sizes use the same factor of 15 in each dimension; for example, 650 by 300 pixels
        ' goes with 9750 by 4500.
        locals.Add("FREQPLOT", Main.ToRTFImageString(cFreqPlotViewer.ToImage(650, 300), 9750, 4500, True))
        locals.Add("FREQPLOTSMALL", Main.ToRTFImageString(cFreqPlotViewer.ToImage(325, 200), 4875, 3000, True))
        locals.Add("FREQPLOTLARGE", Main.ToRTFImageString(cFreqPlotViewer.ToImage(1300, 600), 19500, 9000, True))
        If blnOwnFreqViewer Then cFreqPlotViewer.Dispose()
        'data
        If Not obj.vData Is Nothing Then
            'notice data
            Dim noticeVariables As Dictionary(Of String, String) = obj.vData.ReportVariables
            ' The ContainsKey guard avoids the ArgumentException that Dictionary.Add throws on a
            ' duplicate key.
            For Each kv As KeyValuePair(Of String, String) In noticeVariables
                If Not locals.ContainsKey(kv.Key) Then locals.Add(kv.Key, kv.Value)
            Next
        End If
        If Not obj.iData Is Nothing Then
            Dim noticeVariables As Dictionary(Of String, String) = obj.iData.ReportVariables
            For Each kv As KeyValuePair(Of String, String) In noticeVariables
                If Not locals.ContainsKey(kv.Key) Then locals.Add(kv.Key, kv.Value)
            Next
        End If
        'results
        Dim strError As String = ""
        ' The result is computed fresh from obj with a local strError that starts empty, as
        ' ConstructResult requires. Its variables are merged only when no error was reported,
        ' because New always yields a gResult object.
        If Not obj.vData.Freq_Value Is Nothing Then
            Dim gRes As New gResult(ConstructResult(obj, strError), obj.vData.Freq_Value.Value)
            If Not gRes Is Nothing AndAlso strError = "" Then
                Dim gResVariables As Dictionary(Of String, String) = gRes.ReportVariables
                For Each kv As KeyValuePair(Of String, String) In gResVariables
                    If Not locals.ContainsKey(kv.Key) Then locals.Add(kv.Key, kv.Value)
                Next
            End If
        End If
        ' ToString on an empty nullable Single gives an empty string, so a missing frequency
        ' produces an empty FREQUENCY entry.
        locals.Add("FREQUENCY", obj.vData.Freq_Value.ToString)
        'notes
        locals.Add("VNOTE", obj.vData.Note)
        locals.Add("INOTE", obj.iData.Note)
        'finish
        Return locals
    End Function

    ''' <summary>
    ''' Picks the victim test point with the lowest margin, where the margin is the Result's C minus
    ''' ReferenceValueLookup for that Result. At each test point both earth stations of a clone are
    ''' moved onto it and ConstructResult runs; points that report an error are skipped. Strict
    ''' less-than keeps the first of equal margins: 2.1, -0.5, -0.5 selects the second point. The
    ''' method returns Nothing and leaves worstCaseResult untouched when vTP or its Data is missing
    ''' or no point succeeds.
    ''' </summary>
    Public Shared Function FindWorstCaseVictimTP(ByVal obj As InputDataHolder, ByRef worstCaseResult As Coordination.Appendix30B_Annex4.Result) As BeamDataObjects.bEarthStationList.bEarthStationChild
        Dim worstCaseTP As BeamDataObjects.bEarthStationList.bEarthStationChild = Nothing
        Dim minesError As Single? = Nothing
        ' Locations are written to newObj, the result of obj.Clone, rather than assigned through
        ' obj itself.
        Dim newObj As InputDataHolder = obj.Clone
        If Not obj.vTP Is Nothing AndAlso Not obj.vTP.Data Is Nothing Then
            Dim err As String = ""
            For i As Integer = 0 To obj.vTP.Data.Count - 1
                ' err is reset on each pass because ConstructResult treats an incoming non-empty
                ' message as a failure at the off-axis step.
                err = ""
                newObj.vES.Location = obj.vTP.Data(i).Location
                ' Moving the interferer station too satisfies ConstructResult's .iES check.
                ' ConstructResults later reads only victim-side fields from the chosen Result.
                newObj.iES.Location = obj.vTP.Data(i).Location
                Dim res As Coordination.Appendix30B_Annex4.Result = ConstructResult(newObj, err)
                If err = "" Then
                    Dim esError As Single = res.C - Coordination.Appendix30B_Annex4.ResultUplink.ReferenceValueLookup(res)
                    If (minesError Is Nothing OrElse esError < minesError) Then
                        minesError = esError
                        worstCaseResult = res
                        worstCaseTP = obj.vTP.Data(i)
                    End If
                End If
            Next
        End If
        Return worstCaseTP
    End Function
#End Region

#Region "Display Routines"
    ''' <summary>
    ''' Binds the current data to the two property grids, then refreshes the result and the beam
    ''' display. Handlers are removed before they are added, so repeated calls leave one
    ''' MoveOrbitalPositionRoutine subscription per handler. RemoveHandler on a handler that is not
    ''' attached does nothing.
    ''' </summary>
    Private Sub DisplayData()
        ' The snapshot is taken before anything is rebound, so a later orbital move or undo step
        ' starts from this state.
        prevData = objInit.currentData.Clone

        'victim notice data
        objInit.currentData.vData.HideFieldsNotNeeded()
        objInit.currentData.vData.RemoveEventHandlers()
        objInit.currentData.vData.AddEventHandlers()
        pgInputVictim.SelectedObject = objInit.currentData.vData
        RemoveHandler objInit.currentData.vData.MoveOrbitalPositionRoutine, AddressOf MoveVictimOrbitalPosition
        AddHandler objInit.currentData.vData.MoveOrbitalPositionRoutine, AddressOf MoveVictimOrbitalPosition

        'interferer notice data
        objInit.currentData.iData.HideFieldsNotNeeded()
        objInit.currentData.iData.RemoveEventHandlers()
        objInit.currentData.iData.AddEventHandlers()
        pgInputInterferer.SelectedObject = objInit.currentData.iData
        RemoveHandler objInit.currentData.iData.MoveOrbitalPositionRoutine, AddressOf MoveInterfererOrbitalPosition
        AddHandler objInit.currentData.iData.MoveOrbitalPositionRoutine, AddressOf MoveInterfererOrbitalPosition

        'results
        UpdateResult()

        'beam data
        UpdateToolbar()
        ' When ReInitializeBeamData returns True, the existing viewer is reused with a partial
        ' refresh; otherwise InitializeBeamData rebuilds it.
        If ReInitializeBeamData(objInit.currentData, cBeamDataViewer) = True Then
            cBeamDataViewer.RefreshDisplay(False)
        Else
            InitializeBeamData(objInit.currentData, cBeamDataViewer)
        End If

        ' Viewer state is saved into objInit.cBeamData only when none is stored yet, after a full
        ' refresh.
        If objInit.cBeamData Is Nothing Then
            cBeamDataViewer.RefreshDisplay(True)
            objInit.cBeamData = New ctrlBeamDataViewer.SaveData(cBeamDataViewer)
        End If
    End Sub

    ''' <summary>
    ''' Shows either a message panel or the result grid, with exactly one of the two split panels
    ''' visible. A result passed in, as FindESLocation does, is shown without recomputation;
    ''' otherwise ConstructResult runs on the current data. The frequency is checked first because
    ''' gResult needs Freq_Value.Value.
    ''' </summary>
    Private Sub UpdateResult(Optional ByVal result As Coordination.Appendix30B_Annex4.Result = Nothing)
        Dim strError As String = ""
        If objInit.currentData.vData.Freq_Value Is Nothing Then
            strError = "No frequency value specified."
        Else
            If result Is Nothing Then
                result = ConstructResult(objInit.currentData, strError)
            End If
        End If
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
            pgResult.SelectedObject = New gResult(result, objInit.currentData.vData.Freq_Value.Value)
        End If
    End Sub
#End Region

#Region "Undo/Redo"
    ''' <summary>
    ''' Stores obj.Clone rather than obj in the undo list, then updates the toolbar. Callers pass
    ''' prevData, which was captured before the change.
    ''' </summary>
    Private Sub AddUndoOperation(ByVal strChange As String, ByVal obj As InputDataHolder)
        objInit.AddUndoOperation(strChange, obj.Clone)
        UpdateToolbar()
    End Sub

    ''' <summary>
    ''' Handles the victim notice's request to move its orbital position. e.oldSatPos must parse as
    ''' a Single; when it does not, or the move fails, e.blnFailed is set True for the raiser to
    ''' read. prevData is cloned before the move so the undo entry holds the earlier state. The move
    ''' works on tree node Nodes(0).Nodes(0), the victim branch.
    ''' </summary>
    Private Sub MoveVictimOrbitalPosition(ByVal sender As Object, ByVal e As Coordination.Data.gNoticeData.MoveEventArgs)
        Dim satPos As Single
        If Single.TryParse(e.oldSatPos, satPos) = True Then
            'make a copy of the current data object
            prevData = objInit.currentData.Clone

            'find the victim notice
            If BeamDataObjects.GlobalRoutines.PerformMoveOrbitalLocation(Me, cBeamDataViewer.treeData.Nodes(0).Nodes(0), satPos, e.newSatPos) = True Then
                'add the undo operation
                AddUndoOperation("Move Victim Orbital Position", prevData)

                'refresh the display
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
    ''' Mirrors MoveVictimOrbitalPosition for the interferer, using tree node Nodes(0).Nodes(1), the
    ''' branch ConstructGridPoints also searches for grid data.
    ''' </summary>
    Private Sub MoveInterfererOrbitalPosition(ByVal sender As Object, ByVal e As Coordination.Data.gNoticeData.MoveEventArgs)
        Dim satPos As Single
        If Single.TryParse(e.oldSatPos, satPos) = True Then
            'make a copy of the current data object
            prevData = objInit.currentData.Clone

            'find the interferer notice
            If BeamDataObjects.GlobalRoutines.PerformMoveOrbitalLocation(Me, cBeamDataViewer.treeData.Nodes(0).Nodes(1), satPos, e.newSatPos) = True Then
                'add the undo operation
                AddUndoOperation("Move Interferer Orbital Position", prevData)

                'refresh the display
                cBeamDataViewer.RefreshDisplay(False)
                e.blnFailed = False
            Else
                e.blnFailed = True
            End If
        Else
            e.blnFailed = True
        End If
    End Sub
#End Region

#Region "Map Calculations"
    ''' <summary>
    ''' Regenerates the uplink map only while toolMapAutoUpdate is checked and a map node exists
    ''' under the tree root. The viewer is refreshed only when GenerateMap returns True.
    ''' </summary>
    Private Sub UpdateMap()
        If toolMapAutoUpdate.Checked Then
            Dim node As TreeNode = Nothing
            BeamDataObjects.GlobalRoutines.FindChildByType(cBeamDataViewer.treeData.Nodes(0), GetType(BeamDataObjects.bAppendix30BA4UplinkMap), node)
            If Not node Is Nothing Then
                If CType(node.Tag, BeamDataObjects.bAppendix30BA4UplinkMap).GenerateMap Then
                    cBeamDataViewer.RefreshDisplay(False)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Moves the interferer earth station to the candidate point with the highest degradation when
    ''' blnWorstCase is True, or the lowest otherwise. That point's Result is then shown without
    ''' being recalculated. Any strError from ConstructResults is shown after the search.
    ''' </summary>
    Private Sub FindESLocation(ByVal blnWorstCase As Boolean, ByVal blnIncludeGrid As Boolean, ByVal blnIncludeTP As Boolean)
        'shortcuts
        Cursor = Cursors.WaitCursor
        Dim strError As String = ""
        With objInit.currentData
            ' Is and = evaluate left to right, so this tests that the orbital position is set.
            ' When it is not, strError stays empty and no message appears.
            If .iData.Notice.OrbitalPosition_Value Is Nothing = False Then
                'find all of the points
                Dim lst As List(Of PointF) = ConstructGridPoints(objInit.currentData, blnIncludeGrid, blnIncludeTP)
                ' The list is empty, for example, when both include flags are False.
                If lst.Count = 0 Then
                    strError = "No visible points found within service area for beam " & .iData.Beam.BeamName & "."
                Else
                    'construct the results
                    Dim results As List(Of Coordination.Appendix30B_Annex4.Result) = ConstructResults(objInit.currentData, lst, strError, Nothing, Nothing)
                    If results Is Nothing Then results = New List(Of Coordination.Appendix30B_Annex4.Result)

                    'find the best result
                    Dim bestValue As Double? = Nothing
                    Dim bestIdx As Integer? = Nothing
                    For idx As Integer = 0 To results.Count - 1
                        If Not results(idx) Is Nothing Then
                            ' Degradations of 1.2, 3.5 and 0.8 give index 1 in worst-case mode and
                            ' index 2 in best-case mode. Strict comparisons keep the earlier index
                            ' on ties, and Nothing entries are skipped.
                            Dim val As Double = Coordination.Appendix30B_Annex4.ResultUplink.DegradationLookup(results(idx))
                            If blnWorstCase Then
                                If bestValue Is Nothing OrElse val > bestValue Then
                                    bestIdx = idx
                                    bestValue = val
                                End If
                            Else
                                If bestValue Is Nothing OrElse val < bestValue Then
                                    bestIdx = idx
                                    bestValue = val
                                End If
                            End If
                        End If
                    Next

                    'move the interferer to the best point
                    If Not bestIdx Is Nothing AndAlso lst.Count > bestIdx.Value Then
                        ' Indexing lst with a results index works because ConstructResults keeps
                        ' its results aligned with the points. The Count test also rejects an
                        ' index past the end.
                        Cursor = Cursors.Default
                        Dim pt As PointF = lst(bestIdx.Value)
                        'ok, move the interfererer end station
                        .iES.PerformMove(pt)
                        UpdateResult(results(bestIdx.Value))
                        cBeamDataViewer.RefreshDisplay(False)
                    Else
                        ' When validation failed, the results list is empty, so this message
                        ' appears and the strError message follows it.
                        If blnWorstCase Then
                            Main.MessageBox(Me, "frmAppendix30B_A4_Uplink.FindESLocation.WorstLocationNotFound", "Error Finding Worst Case Location", frmMessage.enumMessage.typError, "No worst case earth station location was found.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                        Else
                            Main.MessageBox(Me, "frmAppendix30B_A4_Uplink.FindESLocation.BestLocationNotFound", "Error Finding Best Case Location", frmMessage.enumMessage.typError, "No best case earth station location was found.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                        End If
                    End If
                End If
            End If
        End With
        If strError <> "" Then
            If blnWorstCase Then
                Main.MessageBox(Me, "frmAppendix30B_A4_Uplink.FindESLocation.WorstError", "Error Finding Worst Case Location", frmMessage.enumMessage.typError, "The following error occurred trying to find the worst case earth station location: '" & strError & "'", frmMessage.enumButton.Button1, "OK", "", "", "", False)
            Else
                Main.MessageBox(Me, "frmAppendix30B_A4_Uplink.FindESLocation.BestError", "Error Finding Best Case Location", frmMessage.enumMessage.typError, "The following error occurred trying to find the best case earth station location: '" & strError & "'", frmMessage.enumButton.Button1, "OK", "", "", "", False)
            End If
        End If
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Collects candidate interferer locations. It takes the grid stored under the interferer tree
    ''' branch or, when no grid node exists, a grid generated from obj.iSA at the configured
    ''' resolution. Each interferer test point not already present is then appended. List.Contains
    ''' compares PointF values exactly, so a test point slightly off a grid point is added as a
    ''' separate entry.
    ''' </summary>
    Private Function ConstructGridPoints(ByVal obj As InputDataHolder, ByVal blnIncludeGrid As Boolean, ByVal blnIncludeTP As Boolean) As List(Of PointF)
        Dim lst As New List(Of PointF)
        If blnIncludeGrid Then
            'now the grid
            Dim nodeGrid As TreeNode = Nothing
            BeamDataObjects.GlobalRoutines.FindChildByType(cBeamDataViewer.treeData.Nodes(0).Nodes(1), GetType(BeamDataObjects.bGridData), nodeGrid)
            If nodeGrid Is Nothing Then
                'grid data not found.. we need to generate it
                If Not obj.iSA Is Nothing Then
                    lst = obj.iSA.SA.Grid(Options.Options.GridResolution, Nothing, True, Nothing)
                End If
            Else
                lst = CType(nodeGrid.Tag, BeamDataObjects.bGridData).ToListOfPointF
            End If
        End If

        'include test points
        If blnIncludeTP Then
            For Each k As BeamDataObjects.bEarthStationList.bEarthStationChild In obj.iTP.Data
                If Not lst.Contains(k.Location) Then
                    lst.Add(k.Location)
                End If
            Next
        End If

        'finish
        Return lst
    End Function
#End Region

End Class
