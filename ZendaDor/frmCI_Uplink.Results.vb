' Builds uplink carrier-to-interference result records in which a victim earth station and an
' interferer earth station both transmit toward the victim satellite, whose beam antenna supplies
' the receive gain for both paths. ConstructResult makes one record for the fixed earth station
' sites held in obj. ConstructResults_VictimES moves the victim earth station across a list of
' points, and ConstructResults_InterfererES moves the interferer earth station in the same way.
' Each method pulls victim and interferer data out of the InputDataHolder and walks the same chain
' of required-value checks. It then fills a Coordination.CI.Result with gains, path lengths,
' free-space losses and the interferer off-axis gain, and passes it through a priority-sorted
' clone of the constraints when any exist. Errors come back through the ByRef strError, which must
' arrive empty; the list methods keep one entry per point, with Nothing where no gain was found.
Partial Public Class frmCI_Uplink
    Inherits frmDock
    Implements frmDockInterface

    ''' <summary>
    ''' Constructs a CI result
    ''' </summary>
    Public Shared Function ConstructResult(ByVal obj As InputDataHolder, ByRef strError As String) As Coordination.CI.Result

        ' Victim-side holders start as Nothing and are assigned by ToVData. The checks further
        ' down read members of all five without testing the objects themselves for Nothing, so
        ' ToVData must leave each of them set.
        Dim vNoticeData As Coordination.Data.cNoticeData = Nothing
        Dim vBeamData As Coordination.Data.cBeamData = Nothing
        Dim vGroupData As Coordination.Data.cGroupData = Nothing
        Dim vEmissionData As Coordination.Data.cEmissionData = Nothing
        Dim vAssociatedES As Coordination.Data.cAssociatedEarthStationData = Nothing

        obj.ToVData(vNoticeData, vBeamData, vGroupData, vEmissionData, vAssociatedES)

        ' Interferer-side holders are filled the same way by ToIData. They are needed for the
        ' angular separation, the interferer antenna and emission checks, and the interferer power
        ' and PSD.
        Dim iNoticeData As Coordination.Data.cNoticeData = Nothing
        Dim iBeamData As Coordination.Data.cBeamData = Nothing
        Dim iGroupData As Coordination.Data.cGroupData = Nothing
        Dim iEmissionData As Coordination.Data.cEmissionData = Nothing
        Dim iAssociatedES As Coordination.Data.cAssociatedEarthStationData = Nothing

        obj.ToIData(iNoticeData, iBeamData, iGroupData, iEmissionData, iAssociatedES)

        Dim Constraints As Constraints = Nothing
        ' Constraints stays Nothing when obj carries none. Otherwise the sort by priority is done
        ' on a clone, so obj.objConstraints itself is not reordered and ApplyUp later receives the
        ' constraints in priority order.
        If (obj.objConstraints IsNot Nothing) Then
            Constraints = obj.objConstraints.Clone
            Constraints.SortByPriority()
        End If

        With obj

            ' Each nested If guards one value the calculation needs. The first missing value sets
            ' strError in its matching Else, and control drops through to the final Return
            ' Nothing. Because the tests run from the outside in, only the first failure is
            ' reported. For example, with both the frequency and the group noise missing, strError
            ' reads "No frequency value specified." and nothing more.
            If (.vData.Freq_Value.HasValue) Then

                ' Geocentric angular separation between the victim and interferer satellites,
                ' taken from the two notices. It is computed once and used again when the
                ' topocentric off-axis angle is formed.
                Dim AngleSeparation As Single? = vNoticeData.CalculateGeoCentricAngle(iNoticeData)
                If (AngleSeparation.HasValue) Then
                    If (vBeamData.Gain.HasValue) Then
                        If (vGroupData.Noise.HasValue) Then
                            ' vCO.Antenna is the victim beam antenna. Both the wanted and the
                            ' interfering uplink are received through it, so its pattern is read
                            ' at each earth station location below.
                            If (.vCO IsNot Nothing AndAlso .vCO.Antenna IsNot Nothing) Then
                                ' The victim earth station is taken to transmit at its maximum
                                ' gain, which becomes vTransmitGain, so GainMax must be present.
                                If (vAssociatedES.CoAntenna IsNot Nothing AndAlso vAssociatedES.CoAntenna.GainMax.HasValue) Then
                                    ' The interferer antenna test is split in two so that a
                                    ' missing antenna and a missing maximum gain each get their
                                    ' own message. iAssociatedES is later handed to the off-axis
                                    ' gain lookup.
                                    If (iAssociatedES.CoAntenna IsNot Nothing) Then
                                        If (iAssociatedES.CoAntenna.GainMax.HasValue) Then
                                            ' Power, PSD and necessary bandwidth are required for
                                            ' both emissions. NecessaryBandwidth.Value is read
                                            ' directly when the record is filled; the power and
                                            ' PSD go through the Retrieve helpers.
                                            If (vEmissionData.MaxPower.HasValue) Then
                                                If (vEmissionData.MaxPSD.HasValue) Then
                                                    If (vEmissionData.NecessaryBandwidth.HasValue) Then
                                                        If (iEmissionData.MaxPower.HasValue) Then
                                                            If (iEmissionData.MaxPSD.HasValue) Then
                                                                If (iEmissionData.NecessaryBandwidth.HasValue) Then

                                                                    ' get received earth station gain
                                                                    Dim vReceiveESGain As Single? = Nothing
                                                                    ' Relative gain of the victim beam toward the victim
                                                                    ' earth station, requested as the wanted signal. A
                                                                    ' missing value or an Antenna_SpaceStationException
                                                                    ' ends the method at once with strError set, so no
                                                                    ' partial result is built.
                                                                    Try
                                                                        vReceiveESGain = .vCO.Antenna.Gain(Nothing, .vES.Location, Antenna_SpaceStation.typGain.Wanted)
                                                                        If (vReceiveESGain.HasValue = False) Then
                                                                            strError = "No victim relative satellite gain value found at earth station location."
                                                                            Return Nothing
                                                                        End If
                                                                    Catch ex As Antenna_SpaceStation.Antenna_SpaceStationException
                                                                        strError = ex.Message
                                                                        Return Nothing
                                                                    End Try

                                                                    ' get received earth station gain
                                                                    Dim iReceiveESGain As Single? = Nothing
                                                                    ' The same victim beam antenna is read at the
                                                                    ' interferer earth station location as the
                                                                    ' interfering signal. The interference is therefore
                                                                    ' weighted by the victim beam pattern, not by any
                                                                    ' interferer satellite antenna.
                                                                    Try
                                                                        iReceiveESGain = .vCO.Antenna.Gain(Nothing, .iES.Location, Antenna_SpaceStation.typGain.Interferer)
                                                                        If (iReceiveESGain.HasValue = False) Then
                                                                            strError = "No interferer relative satellite gain value found at earth station location."
                                                                            Return Nothing
                                                                        End If
                                                                    Catch ex As Antenna_SpaceStation.Antenna_SpaceStationException
                                                                        strError = ex.Message
                                                                        Return Nothing
                                                                    End Try

                                                                    ' From here the record is filled from values that
                                                                    ' passed the checks above, so the .Value reads on
                                                                    ' those checked nullables have a value to return.
                                                                    Dim objResult As New Coordination.CI.Result
                                                                    objResult.OverlapBW = .vData.OverlapBW_Value
                                                                    objResult.vNoise = vGroupData.Noise.Value
                                                                    objResult.vTransmitGain = vAssociatedES.CoAntenna.GainMax.Value
                                                                    ' The victim path runs from the victim notice's
                                                                    ' orbital position to the victim earth station. Its
                                                                    ' free-space loss on the next line uses that length
                                                                    ' at the victim frequency.
                                                                    objResult.vPathLength = Coordination.CommonRoutines.DistanceEStoSat(vNoticeData.OrbitalPosition.Value, .vES.Location)
                                                                    objResult.vFSL = Coordination.CommonRoutines.FreeSpaceLoss(.vData.Freq_Value.Value, objResult.vPathLength)
                                                                    ' Both receive gains add the beam gain to the
                                                                    ' relative gain at a site. With a beam gain of 30
                                                                    ' and a relative gain of -3 at the victim site,
                                                                    ' vReceiveGain is 27; if the interferer site reads
                                                                    ' -12, iReceiveGain is 18.
                                                                    objResult.vReceiveGain = vBeamData.Gain.Value + vReceiveESGain.Value
                                                                    objResult.iReceiveGain = vBeamData.Gain.Value + iReceiveESGain.Value
                                                                    ' The interfering path also ends at the victim
                                                                    ' satellite. iPathLength is therefore measured from
                                                                    ' the victim orbital position to the interferer
                                                                    ' earth station, not from the interferer's own
                                                                    ' satellite.
                                                                    objResult.iPathLength = Coordination.CommonRoutines.DistanceEStoSat(vNoticeData.OrbitalPosition.Value, .iES.Location)

                                                                    'This is the geocentric angle as it relates to the interferer.
                                                                    Dim GeoCentricInterfererAngle As Single = Coordination.CommonRoutines.DistanceEStoSat(iNoticeData.OrbitalPosition.Value, .iES.Location)
                                                                    ' Both free-space losses use the victim frequency,
                                                                    ' so the two paths differ only by their lengths.
                                                                    objResult.iFSL = Coordination.CommonRoutines.FreeSpaceLoss(.vData.Freq_Value.Value, objResult.iPathLength)
                                                                    ' TopocentricAngle combines the value returned by
                                                                    ' DistanceEStoSat for the interferer satellite and
                                                                    ' interferer site, the interferer's path length to
                                                                    ' the victim satellite, and the geocentric
                                                                    ' separation. The resulting off-axis angle is the
                                                                    ' direction in which the interferer earth station
                                                                    ' pattern is sampled next.
                                                                    objResult.ESOffAxisAngle = Coordination.CommonRoutines.TopocentricAngle(GeoCentricInterfererAngle, objResult.iPathLength, AngleSeparation.Value)
                                                                    ' Interferer earth station gain at that off-axis
                                                                    ' angle. A new DataCache is made for this single
                                                                    ' lookup. Retrieve_OffAxisGain reports trouble
                                                                    ' through strError, which is why strError must be
                                                                    ' empty on entry: any text already in it makes the
                                                                    ' next test return Nothing.
                                                                    Dim vOffAxisGain As Single? = Retrieve_OffAxisGain(New Coordination.CI.DataCache, iAssociatedES, objResult.ESOffAxisAngle, obj.AssumptionUseESInterpolation, strError)
                                                                    If (strError <> "") Then Return Nothing

                                                                    ' The interferer transmits toward the victim
                                                                    ' satellite away from its own boresight.
                                                                    ' iTransmitGain is therefore the off-axis gain,
                                                                    ' while vTransmitGain above is the victim's maximum
                                                                    ' gain.
                                                                    objResult.iTransmitGain = vOffAxisGain.Value
                                                                    ' Power and PSD go through the Coordination.CI
                                                                    ' Retrieve helpers rather than being read from
                                                                    ' MaxPower or MaxPSD directly. The PSD helpers also
                                                                    ' receive the notice and group data.
                                                                    objResult.vPower = Coordination.CI.RetrieveVictimPower(vEmissionData)
                                                                    objResult.vPSD = Coordination.CI.RetrieveVictimPSD(vNoticeData, vGroupData, vEmissionData)
                                                                    objResult.vNecessaryBandwidth = vEmissionData.NecessaryBandwidth.Value
                                                                    objResult.vCN = vEmissionData.CN
                                                                    objResult.vEmissionType = vEmissionData.EmissionType
                                                                    objResult.iPower = Coordination.CI.RetrieveInterfererPower(iEmissionData)
                                                                    objResult.iPSD = Coordination.CI.RetrieveInterfererPSD(iNoticeData, iGroupData, iEmissionData)
                                                                    objResult.iNecessaryBandwidth = iEmissionData.NecessaryBandwidth.Value
                                                                    objResult.iEmissionType = iEmissionData.EmissionType
                                                                    ' Isolation, bandwidth adjustment factor and
                                                                    ' required C/I are copied from vData as they stand;
                                                                    ' none of them is tested by the checks above.
                                                                    objResult.AdditionalIsolation = .vData.AdditionalIsolation_Value
                                                                    objResult.BWAdjustmentFactor = .vData.BWAdjustmentFactor_Value
                                                                    objResult.RequiredCI = .vData.RequiredCI_Value

                                                                    ' ConstraintsExist is asked about the sorted clone,
                                                                    ' which is still Nothing when obj has no
                                                                    ' constraints.
                                                                    If (ConstraintsExist(Constraints) = True) Then

                                                                        ' ResultUplink wraps the plain result together with
                                                                        ' both associated earth stations, their locations,
                                                                        ' the emissions and obj.assData. It receives
                                                                        ' obj.objConstraints as given, while ApplyUp runs on
                                                                        ' the sorted clone with a fresh Messages object. The
                                                                        ' method returns whatever Result the wrapper holds
                                                                        ' after ApplyUp.
                                                                        Dim objResultUplink As Coordination.CI.ResultUplink = New Coordination.CI.ResultUplink(vAssociatedES, New PointF?(.vES.Location), vEmissionData, iAssociatedES, New PointF?(.iES.Location), iEmissionData, .assData, objResult, .objConstraints, .AssumptionUseESInterpolation)
                                                                        Constraints.ApplyUp(objResultUplink, New ZendaDor.Coordination.CI.Messages)
                                                                        Return objResultUplink.Result

                                                                    Else
                                                                        ' Without constraints, the plain record is returned
                                                                        ' as built.
                                                                        Return objResult
                                                                    End If

                                                                Else
                                                                    strError = "Interferer Emission has no necessary bandwidth"
                                                                End If
                                                            Else
                                                                strError = "Interferer Emission has no maximum PSD"
                                                            End If
                                                        Else
                                                            strError = "Interferer Emission has no maximum power"
                                                        End If
                                                    Else
                                                        strError = "Victim Emission has no necessary bandwidth"
                                                    End If
                                                Else
                                                    strError = "Victim Emission has no maximum PSD"
                                                End If
                                            Else
                                                strError = "Victim Emission has no maximum power"
                                            End If
                                        Else
                                            strError = "Interferer Earth Station has no maximum gain"
                                        End If
                                    Else
                                        strError = "Interferer Earth Station antenna is not defined."
                                    End If
                                Else
                                    strError = "Victim Earth Station has no maximum gain"
                                End If
                            Else
                                strError = "Victim Beam Antenna is not defined."
                            End If
                        Else
                            strError = "Victim group has no noise temperature"
                        End If
                    Else
                        strError = "No victim satellie gain value found"
                    End If
                Else
                    strError = "Unable to calculate geocentric angular separation"
                End If
            Else
                strError = "No frequency value specified."
            End If

        End With

        ' Reached only when a check failed, with strError set by that check's Else. Every success
        ' path returns earlier.
        Return Nothing

    End Function

    ''' <summary>
    ''' Constructs a result object when the victim tx/rx earth station is variable
    ''' </summary>
    Public Shared Function ConstructResults_VictimES(ByVal obj As InputDataHolder, ByVal pts As List(Of PointF), ByRef strError As String, ByVal objProgress As IProgress(Of Coordination.ProgressEventArgs), ByVal ct As System.Threading.CancellationToken) As List(Of Coordination.CI.Result)

        ' The list holds one entry per point of pts, in the same order. If a check fails before
        ' the loop, the list comes back empty with strError set, whereas ConstructResult returns
        ' Nothing in that case.
        Dim objResultList As New List(Of Coordination.CI.Result)
        Dim vConstraints As Constraints = Nothing
        If (obj.objConstraints IsNot Nothing) Then
            ' The sorted clone is what ApplyUp runs on for every point; obj.objConstraints keeps
            ' its own order.
            vConstraints = obj.objConstraints.Clone
            vConstraints.SortByPriority()
        End If
        ' Decided once before the loop, so every point takes the same branch. The local shares its
        ' name with the shared function, hence the frmCI_Uplink qualifier on the call.
        Dim ConstraintsExist As Boolean = frmCI_Uplink.ConstraintsExist(obj.objConstraints)

        ' Victim and interferer records come from obj exactly as in ConstructResult. In this
        ' method only the victim earth station location changes from point to point.
        Dim vNoticeData As Coordination.Data.cNoticeData = Nothing
        Dim vBeamData As Coordination.Data.cBeamData = Nothing
        Dim vGroupData As Coordination.Data.cGroupData = Nothing
        Dim vEmissionData As Coordination.Data.cEmissionData = Nothing
        Dim vAssociatedES As Coordination.Data.cAssociatedEarthStationData = Nothing

        obj.ToVData(vNoticeData, vBeamData, vGroupData, vEmissionData, vAssociatedES)

        Dim iNoticeData As Coordination.Data.cNoticeData = Nothing
        Dim iBeamData As Coordination.Data.cBeamData = Nothing
        Dim iGroupData As Coordination.Data.cGroupData = Nothing
        Dim iEmissionData As Coordination.Data.cEmissionData = Nothing
        Dim iAssociatedES As Coordination.Data.cAssociatedEarthStationData = Nothing

        obj.ToIData(iNoticeData, iBeamData, iGroupData, iEmissionData, iAssociatedES)

        With obj

            ' Same chain of checks and messages as ConstructResult. When one fails, its Else sets
            ' strError and control falls through to the end, which returns the still-empty
            ' objResultList rather than Nothing.
            If (.vData.Freq_Value.HasValue) Then

                Dim AngleSeparation As Single? = vNoticeData.CalculateGeoCentricAngle(iNoticeData)
                If (AngleSeparation.HasValue) Then
                    If (vBeamData.Gain.HasValue) Then
                        If (vGroupData.Noise.HasValue) Then
                            If (.vCO IsNot Nothing AndAlso .vCO.Antenna IsNot Nothing) Then
                                If (vAssociatedES.CoAntenna IsNot Nothing AndAlso vAssociatedES.CoAntenna.GainMax.HasValue) Then
                                    If (iAssociatedES.CoAntenna IsNot Nothing) Then
                                        If (iAssociatedES.CoAntenna.GainMax.HasValue) Then
                                            If (vEmissionData.MaxPower.HasValue) Then
                                                If (vEmissionData.MaxPSD.HasValue) Then
                                                    If (vEmissionData.NecessaryBandwidth.HasValue) Then
                                                        If (iEmissionData.MaxPower.HasValue) Then
                                                            If (iEmissionData.MaxPSD.HasValue) Then
                                                                If (iEmissionData.NecessaryBandwidth.HasValue) Then

                                                                    ' Get victim gain
                                                                    If (objProgress IsNot Nothing) Then
                                                                        ' Progress is reported at 0 before the per-point
                                                                        ' gain pass. objProgress and ct are handed to
                                                                        ' lstGain so that pass can report and stop on its
                                                                        ' own.
                                                                        objProgress.Report(New Coordination.ProgressEventArgs(0, "Calculating Victim Gain..."))
                                                                    End If
                                                                    ' Victim beam relative gain at every candidate
                                                                    ' point, fetched in one call. The loop reads
                                                                    ' VictimGains.Item(i) for each index up to pts.Count
                                                                    ' - 1, so lstGain must return one entry per point,
                                                                    ' in point order.
                                                                    Dim VictimGains As List(Of Single?) = .vCO.Antenna.lstGain(Nothing, pts, Antenna_SpaceStation.typGain.Wanted, objProgress, ct)

                                                                    ' get received earth station gain
                                                                    Dim iReceiveESGain As Single? = Nothing
                                                                    ' The interferer site is fixed, so its gain is read
                                                                    ' once and shared by every point. Unlike
                                                                    ' ConstructResult, the Catch does not return; it
                                                                    ' leaves iReceiveESGain as Nothing. The test after
                                                                    ' the progress report then returns Nothing, with the
                                                                    ' exception message kept in strError.
                                                                    Try
                                                                        iReceiveESGain = .vCO.Antenna.Gain(Nothing, .iES.Location, Antenna_SpaceStation.typGain.Interferer)
                                                                        If (iReceiveESGain.HasValue = False) Then
                                                                            strError = "No interferer relative satellite gain value found at earth station location."
                                                                            Return Nothing
                                                                        End If
                                                                    Catch ex As Antenna_SpaceStation.Antenna_SpaceStationException
                                                                        strError = ex.Message
                                                                    End Try

                                                                    If (objProgress IsNot Nothing) Then
                                                                        ' 100 is reported once both gain lookups are done
                                                                        ' and before the loop. Nothing further is reported
                                                                        ' per point.
                                                                        objProgress.Report(New Coordination.ProgressEventArgs(100, "Calculating C/I..."))
                                                                    End If

                                                                    ' If either gain source is missing, the whole run
                                                                    ' ends with Nothing instead of a list.
                                                                    If (VictimGains Is Nothing OrElse iReceiveESGain.HasValue = False) Then
                                                                        Return Nothing
                                                                    End If

                                                                    ' One DataCache is shared by the off-axis lookups of
                                                                    ' all points; ConstructResult makes a new one for
                                                                    ' its single lookup.
                                                                    Dim dc As New Coordination.CI.DataCache
                                                                    For i = 0 To pts.Count - 1
                                                                        ' Points without a victim gain still get a slot,
                                                                        ' because the Else adds Nothing. Result index i
                                                                        ' therefore always matches pts index i. With three
                                                                        ' points whose gains are value, Nothing, value, the
                                                                        ' list becomes Result, Nothing, Result.
                                                                        If (VictimGains.Item(i).HasValue) Then
                                                                            Dim objResult As New Coordination.CI.Result
                                                                            objResult.OverlapBW = obj.vData.OverlapBW_Value
                                                                            objResult.vNoise = vGroupData.Noise.Value
                                                                            objResult.vTransmitGain = vAssociatedES.CoAntenna.GainMax.Value
                                                                            ' The victim path length, its free-space loss and
                                                                            ' vReceiveGain use pts.Item(i), so these are the
                                                                            ' values that change from point to point.
                                                                            objResult.vPathLength = Coordination.CommonRoutines.DistanceEStoSat(vNoticeData.OrbitalPosition.Value, pts.Item(i))
                                                                            objResult.vFSL = Coordination.CommonRoutines.FreeSpaceLoss(.vData.Freq_Value.Value, objResult.vPathLength)
                                                                            objResult.vReceiveGain = vBeamData.Gain.Value + VictimGains.Item(i).Value
                                                                            ' Everything on the interferer side depends only on
                                                                            ' the fixed interferer site: iReceiveGain,
                                                                            ' iPathLength, iFSL, the off-axis angle and
                                                                            ' iTransmitGain. These come out the same for every
                                                                            ' point.
                                                                            objResult.iReceiveGain = vBeamData.Gain.Value + iReceiveESGain.Value
                                                                            objResult.iPathLength = Coordination.CommonRoutines.DistanceEStoSat(vNoticeData.OrbitalPosition.Value, .iES.Location)

                                                                            'This is the geocentric angle as it relates to the interferer.
                                                                            Dim GeoCentricInterfererAngle As Single = Coordination.CommonRoutines.DistanceEStoSat(iNoticeData.OrbitalPosition.Value, .iES.Location)
                                                                            objResult.iFSL = Coordination.CommonRoutines.FreeSpaceLoss(.vData.Freq_Value.Value, objResult.iPathLength)
                                                                            objResult.ESOffAxisAngle = Coordination.CommonRoutines.TopocentricAngle(GeoCentricInterfererAngle, objResult.iPathLength, AngleSeparation.Value)
                                                                            ' An error from the off-axis lookup at any point
                                                                            ' discards all results collected so far and returns
                                                                            ' Nothing. A non-empty strError on entry has the
                                                                            ' same effect at the first point that has a victim
                                                                            ' gain.
                                                                            Dim vOffAxisGain As Single? = Retrieve_OffAxisGain(dc, iAssociatedES, objResult.ESOffAxisAngle, obj.AssumptionUseESInterpolation, strError)
                                                                            If (strError <> "") Then Return Nothing

                                                                            objResult.iTransmitGain = vOffAxisGain.Value
                                                                            objResult.vPower = Coordination.CI.RetrieveVictimPower(vEmissionData)
                                                                            objResult.vPSD = Coordination.CI.RetrieveVictimPSD(vNoticeData, vGroupData, vEmissionData)
                                                                            objResult.vNecessaryBandwidth = vEmissionData.NecessaryBandwidth.Value
                                                                            objResult.vCN = vEmissionData.CN
                                                                            objResult.vEmissionType = vEmissionData.EmissionType
                                                                            objResult.iPower = Coordination.CI.RetrieveInterfererPower(iEmissionData)
                                                                            objResult.iPSD = Coordination.CI.RetrieveInterfererPSD(iNoticeData, iGroupData, iEmissionData)
                                                                            objResult.iNecessaryBandwidth = iEmissionData.NecessaryBandwidth.Value
                                                                            objResult.iEmissionType = iEmissionData.EmissionType
                                                                            objResult.AdditionalIsolation = obj.vData.AdditionalIsolation_Value
                                                                            objResult.BWAdjustmentFactor = .vData.BWAdjustmentFactor_Value
                                                                            objResult.RequiredCI = .vData.RequiredCI_Value

                                                                            If (ConstraintsExist) Then
                                                                                ' The wrapper gets pts.Item(i) as the victim
                                                                                ' location, so constraint handling sees the point
                                                                                ' under test; the interferer keeps .iES.Location.
                                                                                Dim objResultUplink As Coordination.CI.ResultUplink = New Coordination.CI.ResultUplink(vAssociatedES, New PointF?(pts.Item(i)), vEmissionData, iAssociatedES, New PointF?(.iES.Location), iEmissionData, .assData, objResult, .objConstraints, .AssumptionUseESInterpolation)
                                                                                vConstraints.ApplyUp(objResultUplink, New ZendaDor.Coordination.CI.Messages)
                                                                                objResultList.Add(objResultUplink.Result)
                                                                            Else
                                                                                objResultList.Add(objResult)
                                                                            End If

                                                                        Else
                                                                            ' This placeholder keeps the list aligned with pts,
                                                                            ' so callers must allow for Nothing entries.
                                                                            objResultList.Add(Nothing)
                                                                        End If

                                                                        ' Checked after every point, including points
                                                                        ' without a gain. Cancellation raises
                                                                        ' OperationCanceledException out of the method, so
                                                                        ' no partial list is returned.
                                                                        ct.ThrowIfCancellationRequested()

                                                                    Next

                                                                Else
                                                                    strError = "Interferer Emission has no necessary bandwidth"
                                                                End If
                                                            Else
                                                                strError = "Interferer Emission has no maximum PSD"
                                                            End If
                                                        Else
                                                            strError = "Interferer Emission has no maximum power"
                                                        End If
                                                    Else
                                                        strError = "Victim Emission has no necessary bandwidth"
                                                    End If
                                                Else
                                                    strError = "Victim Emission has no maximum PSD"
                                                End If
                                            Else
                                                strError = "Victim Emission has no maximum power"
                                            End If
                                        Else
                                            strError = "Interferer Earth Station has no maximum gain"
                                        End If
                                    Else
                                        strError = "Interferer Earth Station antenna is not defined."
                                    End If
                                Else
                                    strError = "Victim Earth Station has no maximum gain"
                                End If
                            Else
                                strError = "Victim Beam Antenna is not defined."
                            End If
                        Else
                            strError = "Victim group has no noise temperature"
                        End If
                    Else
                        strError = "No victim satellie gain value found"
                    End If
                Else
                    strError = "Unable to calculate geocentric angular separation"
                End If
            Else
                strError = "No frequency value specified."
            End If

        End With

        ' Returns the full list after the loop, or an empty list when a check failed; only
        ' strError tells these two cases apart.
        Return objResultList

    End Function

    ''' <summary>
    ''' Constructs results when the interferer tx/rx earth station is variable
    ''' </summary>
    Public Shared Function ConstructResults_InterfererES(ByVal obj As InputDataHolder, ByVal pts As List(Of PointF), ByRef strError As String, ByVal objProgress As IProgress(Of Coordination.ProgressEventArgs), ByVal ct As System.Threading.CancellationToken) As List(Of Coordination.CI.Result)

        ' As in ConstructResults_VictimES, entries line up with pts. Here the points are candidate
        ' interferer earth station sites, and the victim site stays at .vES.Location.
        Dim objResultList As New List(Of Coordination.CI.Result)

        Dim vConstraints As Constraints = Nothing
        If (obj.objConstraints IsNot Nothing) Then
            ' Only the clone is sorted; it is the object ApplyUp runs on for each site.
            vConstraints = obj.objConstraints.Clone
            vConstraints.SortByPriority()
        End If
        ' Decided once from the original constraint set before the loop, under the same qualified
        ' call as in the victim-variable method.
        Dim ConstraintsExist As Boolean = frmCI_Uplink.ConstraintsExist(obj.objConstraints)

        Dim vNoticeData As Coordination.Data.cNoticeData = Nothing
        Dim vBeamData As Coordination.Data.cBeamData = Nothing
        Dim vGroupData As Coordination.Data.cGroupData = Nothing
        Dim vEmissionData As Coordination.Data.cEmissionData = Nothing
        Dim vAssociatedES As Coordination.Data.cAssociatedEarthStationData = Nothing

        obj.ToVData(vNoticeData, vBeamData, vGroupData, vEmissionData, vAssociatedES)

        Dim iNoticeData As Coordination.Data.cNoticeData = Nothing
        Dim iBeamData As Coordination.Data.cBeamData = Nothing
        Dim iGroupData As Coordination.Data.cGroupData = Nothing
        Dim iEmissionData As Coordination.Data.cEmissionData = Nothing
        Dim iAssociatedES As Coordination.Data.cAssociatedEarthStationData = Nothing

        obj.ToIData(iNoticeData, iBeamData, iGroupData, iEmissionData, iAssociatedES)

        With obj

            ' Same validation chain and messages as the other two methods. A failure leaves
            ' objResultList empty and sets strError.
            If (.vData.Freq_Value.HasValue) Then

                Dim AngleSeparation As Single? = vNoticeData.CalculateGeoCentricAngle(iNoticeData)
                If (AngleSeparation.HasValue) Then
                    If (vBeamData.Gain.HasValue) Then
                        If (vGroupData.Noise.HasValue) Then
                            If (.vCO IsNot Nothing AndAlso .vCO.Antenna IsNot Nothing) Then
                                If (vAssociatedES.CoAntenna IsNot Nothing AndAlso vAssociatedES.CoAntenna.GainMax.HasValue) Then
                                    If (iAssociatedES.CoAntenna IsNot Nothing) Then
                                        If (iAssociatedES.CoAntenna.GainMax.HasValue) Then
                                            If (vEmissionData.MaxPower.HasValue) Then
                                                If (vEmissionData.MaxPSD.HasValue) Then
                                                    If (vEmissionData.NecessaryBandwidth.HasValue) Then
                                                        If (iEmissionData.MaxPower.HasValue) Then
                                                            If (iEmissionData.MaxPSD.HasValue) Then
                                                                If (iEmissionData.NecessaryBandwidth.HasValue) Then

                                                                    ' get received earth station gain
                                                                    Dim vReceiveESGain As Single? = Nothing
                                                                    ' The victim site is fixed, so its relative gain is
                                                                    ' read once. A missing value and an
                                                                    ' Antenna_SpaceStationException both return Nothing
                                                                    ' immediately, before any per-point work starts.
                                                                    Try
                                                                        vReceiveESGain = .vCO.Antenna.Gain(Nothing, .vES.Location, Antenna_SpaceStation.typGain.Wanted)
                                                                        If (vReceiveESGain.HasValue = False) Then
                                                                            strError = "No victim relative satellite gain value found at earth station location."
                                                                            Return Nothing
                                                                        End If
                                                                    Catch ex As Antenna_SpaceStation.Antenna_SpaceStationException
                                                                        strError = ex.Message
                                                                        Return Nothing
                                                                    End Try

                                                                    If (objProgress IsNot Nothing) Then
                                                                        ' Progress starts at 0 for the per-site gain pass.
                                                                        ' That pass receives objProgress and ct, just as the
                                                                        ' victim-variable method passes them to lstGain.
                                                                        objProgress.Report(New Coordination.ProgressEventArgs(0, "Calculating Interferer Gain..."))
                                                                    End If

                                                                    ' get interferer gain at various earth station locations
                                                                    Dim InterfererGains As List(Of Single?) = .vCO.Antenna.lstGain(Nothing, pts, Antenna_SpaceStation.typGain.Interferer, objProgress, ct)

                                                                    If (objProgress IsNot Nothing) Then
                                                                        objProgress.Report(New Coordination.ProgressEventArgs(100, "Calculating C/I..."))
                                                                    End If

                                                                    ' By this point vReceiveESGain always has a value,
                                                                    ' since the Try above returns otherwise. In
                                                                    ' practice, then, only a missing InterfererGains
                                                                    ' list ends the run here.
                                                                    If (vReceiveESGain.HasValue = False OrElse InterfererGains Is Nothing) Then
                                                                        Return Nothing
                                                                    End If

                                                                    Dim dc As New Coordination.CI.DataCache
                                                                    For i = 0 To pts.Count - 1
                                                                        ' A site with no interferer gain adds Nothing
                                                                        ' through the Else, so indexes stay matched with
                                                                        ' pts.
                                                                        If (InterfererGains.Item(i).HasValue) Then
                                                                            Dim objResult As New Coordination.CI.Result
                                                                            objResult.OverlapBW = .vData.OverlapBW_Value
                                                                            ' The victim terms (vNoise, vTransmitGain,
                                                                            ' vPathLength, vFSL and vReceiveGain) come from the
                                                                            ' fixed victim site and repeat unchanged for every
                                                                            ' point.
                                                                            objResult.vNoise = vGroupData.Noise.Value
                                                                            objResult.vTransmitGain = vAssociatedES.CoAntenna.GainMax.Value
                                                                            objResult.vPathLength = Coordination.CommonRoutines.DistanceEStoSat(vNoticeData.OrbitalPosition.Value, .vES.Location)
                                                                            objResult.vFSL = Coordination.CommonRoutines.FreeSpaceLoss(.vData.Freq_Value.Value, objResult.vPathLength)
                                                                            objResult.vReceiveGain = vBeamData.Gain.Value + vReceiveESGain.Value
                                                                            ' iReceiveGain, iPathLength and iFSL use the site
                                                                            ' under test; the path runs from the victim orbital
                                                                            ' position to pts.Item(i).
                                                                            objResult.iReceiveGain = vBeamData.Gain.Value + InterfererGains.Item(i).Value
                                                                            objResult.iPathLength = Coordination.CommonRoutines.DistanceEStoSat(vNoticeData.OrbitalPosition.Value, pts.Item(i))
                                                                            objResult.iFSL = Coordination.CommonRoutines.FreeSpaceLoss(.vData.Freq_Value.Value, objResult.iPathLength)

                                                                            'This is the geocentric angle as it relates to the interferer.
                                                                            Dim GeoCentricInterfererAngle As Single = Coordination.CommonRoutines.DistanceEStoSat(iNoticeData.OrbitalPosition.Value, pts.Item(i))
                                                                            objResult.ESOffAxisAngle = Coordination.CommonRoutines.TopocentricAngle(GeoCentricInterfererAngle, objResult.iPathLength, AngleSeparation.Value)
                                                                            ' dc is shared across sites. Any error text from the
                                                                            ' lookup returns Nothing and drops every result
                                                                            ' built so far.
                                                                            Dim vOffAxisGain As Single? = Retrieve_OffAxisGain(dc, iAssociatedES, objResult.ESOffAxisAngle, .AssumptionUseESInterpolation, strError)
                                                                            If (strError <> "") Then Return Nothing

                                                                            objResult.iTransmitGain = vOffAxisGain.Value
                                                                            objResult.vPower = Coordination.CI.RetrieveVictimPower(vEmissionData)
                                                                            objResult.vPSD = Coordination.CI.RetrieveVictimPSD(vNoticeData, vGroupData, vEmissionData)
                                                                            objResult.vNecessaryBandwidth = vEmissionData.NecessaryBandwidth.Value
                                                                            objResult.vCN = vEmissionData.CN
                                                                            objResult.vEmissionType = vEmissionData.EmissionType
                                                                            objResult.iPower = Coordination.CI.RetrieveInterfererPower(iEmissionData)
                                                                            objResult.iPSD = Coordination.CI.RetrieveInterfererPSD(iNoticeData, iGroupData, iEmissionData)
                                                                            objResult.iNecessaryBandwidth = iEmissionData.NecessaryBandwidth.Value
                                                                            objResult.iEmissionType = iEmissionData.EmissionType
                                                                            objResult.AdditionalIsolation = .vData.AdditionalIsolation_Value
                                                                            objResult.BWAdjustmentFactor = .vData.BWAdjustmentFactor_Value
                                                                            objResult.RequiredCI = .vData.RequiredCI_Value

                                                                            If (ConstraintsExist) Then
                                                                                ' The wrapper gets pts.Item(i) as the interferer
                                                                                ' location and .vES.Location for the victim,
                                                                                ' mirroring the victim-variable method.
                                                                                Dim objResultUplink As Coordination.CI.ResultUplink = New Coordination.CI.ResultUplink(vAssociatedES, New PointF?(.vES.Location), vEmissionData, iAssociatedES, New PointF?(pts.Item(i)), iEmissionData, .assData, objResult, .objConstraints, .AssumptionUseESInterpolation)
                                                                                vConstraints.ApplyUp(objResultUplink, New ZendaDor.Coordination.CI.Messages)
                                                                                objResultList.Add(objResultUplink.Result)
                                                                            Else
                                                                                objResultList.Add(objResult)
                                                                            End If

                                                                        Else
                                                                            objResultList.Add(Nothing)
                                                                        End If

                                                                        ' Cancellation is checked after each site and
                                                                        ' escapes as an exception rather than as a partial
                                                                        ' list.
                                                                        ct.ThrowIfCancellationRequested()

                                                                    Next

                                                                Else
                                                                    strError = "Interferer Emission has no necessary bandwidth"
                                                                End If
                                                            Else
                                                                strError = "Interferer Emission has no maximum PSD"
                                                            End If
                                                        Else
                                                            strError = "Interferer Emission has no maximum power"
                                                        End If
                                                    Else
                                                        strError = "Victim Emission has no necessary bandwidth"
                                                    End If
                                                Else
                                                    strError = "Victim Emission has no maximum PSD"
                                                End If
                                            Else
                                                strError = "Victim Emission has no maximum power"
                                            End If
                                        Else
                                            strError = "Interferer Earth Station has no maximum gain"
                                        End If
                                    Else
                                        strError = "Interferer Earth Station antenna is not defined."
                                    End If
                                Else
                                    strError = "Victim Earth Station has no maximum gain"
                                End If
                            Else
                                strError = "Victim Beam Antenna is not defined."
                            End If
                        Else
                            strError = "Victim group has no noise temperature"
                        End If
                    Else
                        strError = "No victim satellie gain value found"
                    End If
                Else
                    strError = "Unable to calculate geocentric angular separation"
                End If
            Else
                strError = "No frequency value specified."
            End If

        End With

        ' Returns the filled list, or an empty one when a check failed before the loop.
        Return objResultList

    End Function

End Class
