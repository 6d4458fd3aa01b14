' Computes carrier-to-interference results between geostationary filings by pairing each victim
' notice with each interferer notice and descending through beam pairs, group pairs, frequency
' segments, earth stations and emission pairs. Chained private Run overloads filter by frequency
' overlap, conformity and priority, then route each group pair to the uplink, downlink or
' bidirectional path by emission direction. Those paths choose earth-station locations, fill a
' Result with gains, path lengths and losses, and hand it to PerformCalculation, which applies
' constraints and raises a result event. Bad data raises error, warning or message events and
' skips the case; cancellation throws. Costly lookups are memoised in a DataCache kept across runs
' until ClearCache.
Imports ZendaDor.ServiceArea_SpaceStation
Imports ZendaDor.Antenna_EarthStation
Imports ZendaDor.Antenna_SpaceStation
Imports ZendaDor.Coordination.Data

Namespace Coordination
''' <summary>
''' Only the option properties carry over when an instance is serialised: the events, the cache and
''' the per-run fields are all marked NonSerialized, so a deserialised instance starts without
''' handlers or cached data, and the public Run sets the token and progress sink again.
''' </summary>
<Serializable> _
Public Class CI
    ''' <summary>
    ''' Raised when a case is dropped because filing data is missing or unusable; the argument names
    ''' the notice, beam, group, earth station or emission concerned, and processing goes on with
    ''' the next case rather than stopping the run.
    ''' </summary>
    <NonSerialized()> Public Event ErrorOccurred As EventHandler(Of InterfaceDataEventArgs)
    ''' <summary>
    ''' Raised for recoverable conditions, such as a group without a service area number or an
    ''' earth-station pattern that failed and was replaced by the default pattern.
    ''' </summary>
    <NonSerialized()> Public Event WarningOccurred As EventHandler(Of InterfaceDataEventArgs)
    ''' <summary>
    ''' Raised for informational notes, including an interferer beam that cannot see the victim
    ''' earth station and the notes a constraint collects while being applied.
    ''' </summary>
    <NonSerialized()> Public Event MessageOccurred As EventHandler(Of InterfaceDataEventArgs)
    ''' <summary>
    ''' The three result events fire once per emission pair that passes its constraints. When no
    ''' constraints apply, the Result inside the arguments is the same object the calling loop goes
    ''' on overwriting for the next emission pair, so a handler that keeps values beyond its own
    ''' call has to copy them, for example with Result.Clone.
    ''' </summary>
    <NonSerialized()> Public Event PerformedCalculation_Downlink As EventHandler(Of ResultEventArgs)
    <NonSerialized()> Public Event PerformedCalculation_Uplink As EventHandler(Of ResultEventArgs)
    <NonSerialized()> Public Event PerformedCalculation_BI As EventHandler(Of ResultEventArgs)
    ''' <summary>
    ''' The three Include switches are tested at the start of RunUplink, RunDownlink and
    ''' RunBidirectional; switching one off drops that whole path without raising any event.
    ''' </summary>
    Public Property IncludeUplink As Boolean = True
    Public Property IncludeDownlink As Boolean = True
    Public Property IncludeBiDirectional As Boolean = True
    ''' <summary>
    ''' When False, CheckPriority lets every group pair through; when True,
    ''' CommonRoutines.HasPriority decides which pairs are examined at all.
    ''' </summary>
    Public Property UsePriority As Boolean = True
    ''' <summary>
    ''' When these two are False the matching conformity check passes every group, so groups that do
    ''' not conform are still calculated.
    ''' </summary>
    Public Property UseVictimConformityWithRR As Boolean = True
    Public Property UseInterfererConformityWithRR As Boolean = True
    ''' <summary>
    ''' True treats the victim and interferer group frequencies as whole sets and splits their
    ''' overlap by constraints; False first forms every overlapping assignment pair and splits each
    ''' one separately, which can give more candidate overlaps per group pair.
    ''' </summary>
    Public Property Assumption_FrequencyTakeMaxBWOverlapOnly As Boolean = True
    ''' <summary>
    ''' Chooses the interpolated gain cache over the lookup cache in Retrieve_OffAxisGain and is
    ''' copied into each uplink and downlink result for its consumers.
    ''' </summary>
    Public Property AssumptionUseESInterpolation As Boolean = False
    Public Property AssumptionUseITUMethodology As Boolean = False
    ''' <summary>
    ''' Memo for grids, worst locations and gains, created on first use and replaced by ClearCache.
    ''' Entries are matched by object reference and exact frequency, so after filing objects are
    ''' edited in place the cached values keep reflecting the old data until the cache is cleared.
    ''' </summary>
    <NonSerialized()> Private Data As DataCache
    ''' <summary>
    ''' Selects which of the cached worst downlink locations is used; overwritten at the start of
    ''' every public Run.
    ''' </summary>
    <NonSerialized()> Private resType As enumResultType = enumResultType.typMargin
    ''' <summary>
    ''' Both are set by the public Run before any private overload uses them; the token is polled
    ''' after each notice pair, beam pair, group pair, frequency segment and grid point.
    ''' </summary>
    <NonSerialized()> Private ct As Threading.CancellationToken
    <NonSerialized()> Private objProgress As IProgress(Of ProgressEventArgs)
    ''' <summary>
    ''' Group pairs whose geocentric separation is at or above this limit skip the uplink and
    ''' downlink paths silently; the bidirectional path does not test it and relies on the
    ''' obscured-zone test instead.
    ''' </summary>
    <NonSerialized()> Private Const ORB_SEP_LIMIT As Single = 163
    ''' <summary>
    ''' Runs every victim notice against every interferer notice, in victim-major order, and spreads
    ''' progress evenly over the pairs. Each pair gets the slice from its own start share to the
    ''' next one, so with 2 victims and 3 interferers the fourth pair (index 3) reports 50 and is
    ''' given 50 to about 66.7 for its beam-level reports. Returns True whenever it finishes; a
    ''' cancelled token throws instead.
    ''' </summary>
    Public Function Run(vNotices As List(Of cNoticeData), iNotices As List(Of cNoticeData), objConstraints As Constraints, _resType As enumResultType, _objProgress As IProgress(Of ProgressEventArgs), _ct As Threading.CancellationToken) As Boolean
        Me.resType = _resType
        Me.ct = _ct
        Me.objProgress = _objProgress
        ' Zero when either list is empty, but then the loops never run, so the divisions below are
        ' never reached with a zero divisor.
        Dim intTotalNumber As Integer = vNotices.Count * iNotices.Count
        Dim intTotalNumberInit As Integer = 0
        For Each vNotice As cNoticeData In vNotices
            For Each iNotice As cNoticeData In iNotices
                If objProgress IsNot Nothing Then
                    ' Reported before the pair is processed, so the text names the pair now being
                    ' worked on rather than the one just finished.
                    objProgress.Report(New ProgressEventArgs(100 * intTotalNumberInit / intTotalNumber, "Calculating: " & vNotice.ToString & " vs. " & iNotice.ToString))
                End If
                ' Constraints are narrowed here to those relevant to this notice pair and are
                ' narrowed again at the beam, group, earth-station and emission levels by further
                ' Applies calls.
                Dim objPairConstraints As Constraints = objConstraints.Applies(vNotice, iNotice)
                Run(vNotice, iNotice, objPairConstraints, 100 * intTotalNumberInit / intTotalNumber, 100 * (intTotalNumberInit + 1) / intTotalNumber)
                ' Cancellation is checked after each notice pair as well as in the deeper loops;
                ' it throws OperationCanceledException out of Run, and cache entries built before
                ' that point stay in place.
                ct.ThrowIfCancellationRequested()
                intTotalNumberInit += 1
            Next
        Next
        Return True
    End Function
    ''' <summary>
    ''' Drops every memoised grid, worst location and gain. Needed after filings are changed or
    ''' after Options.Options.GridResolution is altered, because ESGrid reads the resolution only
    ''' when a grid is first built.
    ''' </summary>
    Public Sub ClearCache()
        Me.Data = New DataCache
    End Sub
    ''' <summary>
    ''' Handles one notice pair. Only geostationary against geostationary is calculated; any other
    ''' combination returns without an event. If the geocentric angle cannot be found, the whole
    ''' pair is reported as one error and none of its beams is examined.
    ''' </summary>
    Private Sub Run(vNotice As cNoticeData, iNotice As cNoticeData, objConstraints As Constraints, dblProgressStart As Double, dblProgressStop As Double)
        If vNotice.NoticeType = FilingData.NoticeData.typNoticeType.Geo Then
            If iNotice.NoticeType = FilingData.NoticeData.typNoticeType.Geo Then
                ' The angle depends only on the two notices, so it is computed once here and
                ' reused for every beam and group below.
                Dim geoAngle As Single? = vNotice.CalculateGeoCentricAngle(iNotice)
                If geoAngle IsNot Nothing Then
                    ' Beam pairs share the notice pair's progress slice evenly: a slice of 50 to
                    ' 66.7 with four beam pairs gives each about 4.2 points.
                    Dim intTotalNumberBeams As Integer = vNotice.Beams.Count * iNotice.Beams.Count
                    Dim intTotalNumberInitBeams As Integer = 0
                    For Each vBeam As cBeamData In vNotice.Beams
                        For Each iBeam As cBeamData In iNotice.Beams
                            If objProgress IsNot Nothing Then
                                objProgress.Report(New ProgressEventArgs(dblProgressStart + (intTotalNumberInitBeams / intTotalNumberBeams) * (dblProgressStop - dblProgressStart), ""))
                            End If
                            ' The end of each beam slice is start plus (done + 1) / total of the
                            ' width, so the last beam pair ends at dblProgressStop.
                            Run(vBeam, iBeam, objConstraints.Applies(vBeam, iBeam), geoAngle.Value, dblProgressStart + (intTotalNumberInitBeams / intTotalNumberBeams) * (dblProgressStop - dblProgressStart), dblProgressStart + (intTotalNumberInitBeams + 1) / intTotalNumberBeams * (dblProgressStop - dblProgressStart))
                            ct.ThrowIfCancellationRequested()
                            intTotalNumberInitBeams += 1
                        Next
                    Next
                Else
                    OnErrorOccurred(New InterfaceDataEventArgs(vNotice, "Unable to calculate geocentric angular separation."))
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Handles one beam pair. The beams' combined frequencies are tested first so that
    ''' non-overlapping beams skip the group loops entirely. Group pairs are then filtered in a
    ''' fixed order, victim conformity, interferer conformity, priority, group frequency overlap,
    ''' and only pairs passing all four reach the direction dispatch; failing pairs are dropped
    ''' silently.
    ''' </summary>
    Private Sub Run(vBeam As cBeamData, iBeam As cBeamData, objConstraints As Constraints, geoAngle As Single, dblProgressStart As Double, dblProgressStop As Double)
        If vBeam.ToFrequencies.IsOverlap(iBeam.ToFrequencies) Then
            ' Counts group pairs for progress; a pair that fails a filter still advances the
            ' counter so later reports stay in step.
            Dim intTotalNumberBeams As Integer = vBeam.Groups.Count * iBeam.Groups.Count
            Dim intTotalNumberInitBeams As Integer = 0
            For Each vGroup As cGroupData In vBeam.Groups
                If CheckConformityWithRRVictim(vGroup) Then
                    For Each iGroup As cGroupData In iBeam.Groups
                        If CheckConformityWithRRInterferer(iGroup) Then 'RA12a, RA 8.5
                            If CheckPriority(vGroup, iGroup) Then 'RA 9.38
                                ' Group frequencies must overlap; pairs that pass conformity and
                                ' priority but share no frequency are dropped without a progress
                                ' report.
                                If vGroup.Freq.IsOverlap(iGroup.Freq) Then
                                    If objProgress IsNot Nothing Then
                                        objProgress.Report(New ProgressEventArgs(dblProgressStart + (intTotalNumberInitBeams / intTotalNumberBeams) * (dblProgressStop - dblProgressStart), ""))
                                    End If
                                    Run(vGroup, iGroup, objConstraints.Applies(vGroup, iGroup), geoAngle)
                                End If
                            End If
                        End If
                        ct.ThrowIfCancellationRequested()
                        intTotalNumberInitBeams += 1
                    Next
                Else
                    ct.ThrowIfCancellationRequested()
                    ' When the victim group fails conformity none of its interferer pairings are
                    ' tried, so the counter jumps by the whole interferer group count at once.
                    intTotalNumberInitBeams += iBeam.Groups.Count
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Routes a group pair by emission direction: uplink against uplink goes to RunUplink, victim
    ''' uplink against interferer downlink goes to RunBidirectional, and downlink against downlink
    ''' goes to RunDownlink. A victim downlink against an interferer uplink, and any other direction
    ''' value, produces nothing.
    ''' </summary>
    Private Sub Run(vGroup As cGroupData, iGroup As cGroupData, objConstraints As Constraints, geoAngle As Single)
        Select Case vGroup.Parent.Direction
            Case FilingData.BeamData.typEmissionDirection.Uplink
                Select Case iGroup.Parent.Direction
                    Case FilingData.BeamData.typEmissionDirection.Uplink
                        RunUplink(vGroup, iGroup, objConstraints, geoAngle)
                    Case FilingData.BeamData.typEmissionDirection.Downlink
                        RunBidirectional(vGroup, iGroup, objConstraints, geoAngle)
                End Select
            Case FilingData.BeamData.typEmissionDirection.Downlink
                Select Case iGroup.Parent.Direction
                    Case FilingData.BeamData.typEmissionDirection.Uplink
                        'Do nothing
                    Case FilingData.BeamData.typEmissionDirection.Downlink
                        RunDownlink(vGroup, iGroup, objConstraints, geoAngle)
                End Select
        End Select
    End Sub
    ''' <summary>
    ''' Downlink path, where both satellites transmit toward the victim earth station. Preconditions
    ''' are checked in order: path enabled, separation under the limit, both beam gains present,
    ''' both co-polar antenna diagrams valid. The first failure ends the pair; the switch and the
    ''' limit fail silently, the others raise one error naming the beam at fault. An empty string
    ''' from the diagram test means the diagrams passed.
    ''' </summary>
    Private Sub RunDownlink(vGroup As cGroupData, iGroup As cGroupData, objConstraints As Constraints, geoAngle As Single)
        If IncludeDownlink Then
            ' Separation at or above the limit ends the downlink pair without any event.
            If geoAngle < ORB_SEP_LIMIT Then 'RA 12c
                If vGroup.Parent.Gain IsNot Nothing Then 'RA 11.1 et seq.
                    If iGroup.Parent.Gain IsNot Nothing Then
                        Dim s As String = CommonRoutines.Diagrams_SpaceStation_TestAntennaCO(vGroup.Parent.Diagrams)
                        If s = "" Then
                            Dim t As String = CommonRoutines.Diagrams_SpaceStation_TestAntennaCO(iGroup.Parent.Diagrams)
                            If t = "" Then
                                ' Each returned entry is one frequency segment with a uniform
                                ' constraint set and the widest assignment overlap inside it, so
                                ' the earth-station work below runs once per segment.
                                Dim lstFreq As List(Of AssignmentOverlapDataByConstraint) = RetrieveFrequenciesToCheck(vGroup.Freq, iGroup.Freq, objConstraints.Applies(vGroup, iGroup)) 'RA 12d
                                For Each freq In lstFreq
                                    ' Beam peak gains are passed down as a base; location-specific
                                    ' pattern values are added to them later.
                                    CI_Downlink(vGroup, iGroup, freq, geoAngle, vGroup.Parent.Gain.Value, iGroup.Parent.Gain.Value)
                                    ct.ThrowIfCancellationRequested()
                                Next
                            Else
                                OnErrorOccurred(New InterfaceDataEventArgs(iGroup.Parent, t))
                            End If
                        Else
                            OnErrorOccurred(New InterfaceDataEventArgs(vGroup.Parent, s))
                        End If
                    Else
                        OnErrorOccurred(New InterfaceDataEventArgs(iGroup.Parent, "No interferer satellie gain value found"))
                    End If
                Else
                    OnErrorOccurred(New InterfaceDataEventArgs(vGroup.Parent, "No victim satellie gain value found"))
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Downlink per victim group: tries each associated earth station that has an antenna, a
    ''' maximum gain and a noise temperature. Specific stations and test points use their filed
    ''' location, with the victim beam's wanted pattern and the interferer beam's interference
    ''' pattern read there. Typical stations use a two-beam grid over the victim service area and
    ''' the worst point chosen for the current result type.
    ''' </summary>
    Private Sub CI_Downlink(vGroup As cGroupData, iGroup As cGroupData, objAss As AssignmentOverlapDataByConstraint, geoAngle As Single, vBeamGain As Single, iBeamGain As Single)
        ' Built on first use by a typical station and then shared by later typical stations in
        ' this call; if building fails it stays Nothing and is attempted again, raising its error
        ' again, for the next typical station.
        Dim vESGrid As DataCache.ESGrid = Nothing
        For Each vES As cAssociatedEarthStationData In vGroup.AssociatedEarthStations
            If vES.CoAntenna IsNot Nothing Then
                ' The three station checks run in order and raise one error for the first missing
                ' item; the station is then skipped and the loop moves to the next one.
                If vES.CoAntenna.GainMax IsNot Nothing Then 'RA 11.1 et seq.,(ES receive gain)
                    If vES.Noise IsNot Nothing Then 'RA 11.1 et seq.,(ES noise value)
                        Select Case vES.Type
                            Case FilingData.AssociatedEarthStationData.typAssociatedEarthStation.Specific, FilingData.AssociatedEarthStationData.typAssociatedEarthStation.TestPoint
                                If vES.Location IsNot Nothing Then 'CR Vol 2 Ap 5 Section 2.2.1
                                    Dim vESpoint As DataCache.ESPoint = Retrieve_ESPoint(vES, vGroup.Parent, True)
                                    If vESpoint.gain IsNot Nothing Then
                                        Dim iESpoint As DataCache.ESPoint = Retrieve_ESPoint(vES, iGroup.Parent, False)
                                        If iESpoint.gain IsNot Nothing Then
                                            ' Gains are combined by addition, so a beam peak of 30
                                            ' and a pattern value of −3 at the station give 27 for
                                            ' that side.
                                            CI_Downlink(vES, iGroup, objAss, geoAngle, vES.Location.Value, vBeamGain + vESpoint.gain.Value, iBeamGain + iESpoint.gain.Value)
                                        Else
                                            ' Raised as a message rather than an error, since the
                                            ' interferer pattern gives no value at the victim
                                            ' station and no interference case arises from it.
                                            OnMessageOccurred(New InterfaceDataEventArgs(vES, "Victim Specific Earth Station cannot be seen from interferer location."))
                                        End If
                                    Else
                                        OnErrorOccurred(New InterfaceDataEventArgs(vES, "Victim Specific Earth Station has no location"))
                                    End If
                                Else
                                    If vES.Type = FilingData.AssociatedEarthStationData.typAssociatedEarthStation.Specific Then
                                        OnErrorOccurred(New InterfaceDataEventArgs(vES, "A specific earth station has no location, therefore this case has been ignored."))
                                    ElseIf vES.Type = FilingData.AssociatedEarthStationData.typAssociatedEarthStation.TestPoint Then
                                        OnErrorOccurred(New InterfaceDataEventArgs(vES, "A test point has no location, therefore this case has been ignored."))
                                    End If
                                End If
                            ' A typical station stands for any point of the victim service area,
                            ' so a grid point replaces a filed location.
                            Case FilingData.AssociatedEarthStationData.typAssociatedEarthStation.Typical 'RA 12e
                                ' The two-beam grid keeps only points where both patterns yield a
                                ' value; gain holds the victim values and gain2 the interferer
                                ' values at the same index.
                                If vESGrid Is Nothing Then vESGrid = Retrieve_ESGrid(vGroup.Parent, vGroup, vGroup.Parent, True, iGroup.Parent, False)
                                ' An absent grid has already been reported by Retrieve_ESGrid; an
                                ' empty one skips the station with no event at all.
                                If vESGrid IsNot Nothing AndAlso vESGrid.grid IsNot Nothing AndAlso vESGrid.grid.Count > 0 Then
                                    ' The worst point is cached per frequency, station, victim
                                    ' beam, service area number, interferer beam and result type,
                                    ' so repeated overlaps at the same frequency reuse it.
                                    Dim wlES As DataCache.WorstLocationDownlink = Retrieve_DownlinkESLocation(geoAngle, objAss.objData.overlap.Assigned(Frequency.enumType.MHz), vES, iGroup, resType, vESGrid)
                                    ' pointIndex is Nothing when no grid point produced an
                                    ' off-axis gain; the count test keeps a stored index inside
                                    ' this grid.
                                    If wlES IsNot Nothing AndAlso wlES.pointIndex IsNot Nothing AndAlso vESGrid.grid.Count > wlES.pointIndex.Value Then
                                        CI_Downlink(vES, iGroup, objAss, geoAngle, vESGrid.grid(wlES.pointIndex.Value), vBeamGain + vESGrid.gain(wlES.pointIndex.Value), iBeamGain + vESGrid.gain2(wlES.pointIndex.Value))
                                    Else
                                        OnErrorOccurred(New InterfaceDataEventArgs(vES, "No worst case victim earth station location found."))
                                    End If
                                End If
                        End Select
                    Else
                        OnErrorOccurred(New InterfaceDataEventArgs(vES, "Victim Earth Station has no noise temperature"))
                    End If
                Else
                    OnErrorOccurred(New InterfaceDataEventArgs(vES, "Victim Earth Station has no maximum gain"))
                End If
            Else
                OnErrorOccurred(New InterfaceDataEventArgs(vES, "Victim Earth Station antenna is not defined"))
            End If
        Next
    End Sub
    ''' <summary>
    ''' Calculates one downlink case at a known victim location. The victim path runs from that
    ''' location to the victim satellite and the interferer path from the same location to the
    ''' interferer satellite; the topocentric angle between the two satellites as seen from the
    ''' station gives its off-axis receive gain toward the interferer. The wanted carrier is
    ''' received on the station's maximum gain. Every valid victim emission is then combined with
    ''' every valid interferer emission, one PerformCalculation each.
    ''' </summary>
    Private Sub CI_Downlink(vES As cAssociatedEarthStationData, iGroup As cGroupData, objAss As AssignmentOverlapDataByConstraint, geoAngle As Single, vESLocation As PointF, vTransmitGain As Single, iTransmitGain As Single)
        ' The assigned frequency of the overlap, in MHz, feeds the free-space losses; the overlap
        ' bandwidth is stored in kHz.
        Dim freqFound As Single = objAss.objData.overlap.Assigned(Frequency.enumType.MHz)
        Dim objConstraint As Constraints = objAss.objConstraint.Applies(vES, Nothing)
        Dim objResult As New Result 'RA 12e
        With objResult
            .vTransmitGain = vTransmitGain
            .iTransmitGain = iTransmitGain
            .OverlapBW = objAss.objData.overlap.Bandwidth(Frequency.enumType.kHz)
            ' Distances use the orbital positions of the two notices, reached through the parent
            ' chain station, group, beam, notice for the victim and group, beam, notice for the
            ' interferer.
            .vPathLength = CommonRoutines.DistanceEStoSat(vES.Parent.Parent.Parent.OrbitalPosition.Value, vESLocation)
            .iPathLength = CommonRoutines.DistanceEStoSat(iGroup.Parent.Parent.OrbitalPosition.Value, vESLocation)
            .vFSL = CommonRoutines.FreeSpaceLoss(freqFound, .vPathLength)
            .iFSL = CommonRoutines.FreeSpaceLoss(freqFound, .iPathLength)
            ' The off-axis angle at the station follows from the two slant ranges and the
            ' geocentric separation of the satellites.
            .ESOffAxisAngle = CommonRoutines.TopocentricAngle(.vPathLength, .iPathLength, geoAngle)
            Dim ESGainOffAxis As Single? = Retrieve_OffAxisGain(vES, .ESOffAxisAngle)
            ' With no off-axis gain the location is dropped; Retrieve_OffAxisGain has already
            ' raised the reason.
            If ESGainOffAxis IsNot Nothing Then
                .vReceiveGain = vES.CoAntenna.GainMax.Value
                .iReceiveGain = ESGainOffAxis.Value
                .vNoise = vES.Noise.Value
                ' One Result is reused: victim fields are written once per victim emission and
                ' interferer fields once per interferer emission just before each calculation, so
                ' the object passed on holds the current pair's values only until the next pass.
                For Each vEmiss As cEmissionData In vES.Parent.Emissions
                    If vEmiss.MaxPower IsNot Nothing Then
                        If vEmiss.MaxPSD IsNot Nothing Then
                            If vEmiss.NecessaryBandwidth IsNot Nothing Then
                                ' The victim uses its minimum power and PSD where filed, the
                                ' interferer its maximum, so the wanted carrier is taken at its
                                ' weakest and the interference at its strongest.
                                .vPower = RetrieveVictimPower(vEmiss) 'RA 8.17, RA 8.18
                                .vPSD = RetrieveVictimPSD(vEmiss.Parent.Parent.Parent, vEmiss.Parent, vEmiss)
                                .vNecessaryBandwidth = vEmiss.NecessaryBandwidth.Value
                                .vCN = vEmiss.CN
                                .vEmissionType = vEmiss.EmissionType
                                For Each iEmiss As cEmissionData In iGroup.Emissions
                                    If iEmiss.MaxPower IsNot Nothing Then
                                        If iEmiss.MaxPSD IsNot Nothing Then
                                            If iEmiss.NecessaryBandwidth IsNot Nothing Then
                                                ' Constraints narrowed to this emission pair travel
                                                ' with the result; PerformCalculation applies them.
                                                Dim objConstraintEmiss As Constraints = objConstraint.Applies(vEmiss, iEmiss)
                                                .iPower = RetrieveInterfererPower(iEmiss)
                                                .iPSD = RetrieveInterfererPSD(iGroup.Parent.Parent, iGroup, iEmiss)
                                                .iNecessaryBandwidth = iEmiss.NecessaryBandwidth.Value
                                                .iEmissionType = iEmiss.EmissionType
                                                PerformCalculation(New ResultDownlink(vES, vESLocation, vEmiss, iEmiss, objAss.objData, objResult, objConstraintEmiss, AssumptionUseESInterpolation))
                                            Else
                                                OnErrorOccurred(New InterfaceDataEventArgs(iEmiss, "Interferer Emission has no necessary bandwidth"))
                                                ' The first interferer emission with missing data
                                                ' raises one error and abandons the remaining
                                                ' interferer emissions for this victim emission
                                                ' only; the outer loop carries on, so the same error
                                                ' is raised again for each later victim emission
                                                ' that reaches it.
                                                Exit For
                                            End If
                                        Else
                                            OnErrorOccurred(New InterfaceDataEventArgs(iEmiss, "Interferer Emission has no maximum PSD"))
                                            Exit For
                                        End If
                                    Else
                                        OnErrorOccurred(New InterfaceDataEventArgs(iEmiss, "Interferer Emission has no maximum power"))
                                        Exit For
                                    End If
                                Next
                            Else
                                OnErrorOccurred(New InterfaceDataEventArgs(vEmiss, "Victim Emission has no necessary bandwidth"))
                                ' A victim emission with missing data raises one error and ends
                                ' the victim loop, so later victim emissions of this station are
                                ' not examined.
                                Exit For
                            End If
                        Else
                            OnErrorOccurred(New InterfaceDataEventArgs(vEmiss, "Victim Emission has no maximum PSD"))
                            Exit For
                        End If
                    Else
                        OnErrorOccurred(New InterfaceDataEventArgs(vEmiss, "Victim Emission has no maximum power"))
                        Exit For
                    End If
                Next
            End If
        End With
    End Sub
    ''' <summary>
    ''' Uplink path, where both earth stations transmit toward the victim satellite. Needs the path
    ''' enabled, separation under the limit, a victim beam gain, a victim group noise temperature
    ''' and a valid victim co-polar diagram; the interferer satellite's antenna plays no part, since
    ''' the interference reaches the victim satellite from the interferer earth station.
    ''' </summary>
    Private Sub RunUplink(vGroup As cGroupData, iGroup As cGroupData, objConstraints As Constraints, geoAngle As Single)
        If IncludeUplink Then 'RA 11.1 et seq.
            ' Same silent separation limit as the downlink.
            If geoAngle < ORB_SEP_LIMIT Then 'RA 12c
                If vGroup.Parent.Gain IsNot Nothing Then 'RA 11.1 et seq. 
                    If vGroup.Noise IsNot Nothing Then 'RA 11.1 et seq. (beam noise)
                        Dim s As String = CommonRoutines.Diagrams_SpaceStation_TestAntennaCO(vGroup.Parent.Diagrams)
                        If s = "" Then
                            Dim lstFreq As List(Of AssignmentOverlapDataByConstraint) = RetrieveFrequenciesToCheck(vGroup.Freq, iGroup.Freq, objConstraints.Applies(vGroup, iGroup))
                            For Each freq In lstFreq
                                ' The group noise is converted to Single before it is passed down.
                                CI_Uplink(vGroup, iGroup, freq, geoAngle, vGroup.Parent.Gain.Value, CSng(vGroup.Noise.Value))
                                ct.ThrowIfCancellationRequested()
                            Next
                        Else
                            OnErrorOccurred(New InterfaceDataEventArgs(vGroup.Parent, s))
                        End If
                    Else
                        OnErrorOccurred(New InterfaceDataEventArgs(vGroup, "Victim group has no noise temperature"))
                    End If
                Else
                    OnErrorOccurred(New InterfaceDataEventArgs(vGroup.Parent, "No victim satellie gain value found"))
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Uplink per victim group: fixes the victim earth-station location, then hands over to the
    ''' interferer earth-station loop. Specific stations and test points use their filed location
    ''' and the victim beam's wanted pattern there. Typical stations use a single-beam grid over the
    ''' victim service area, choosing the point whose gain minus free-space loss is lowest, where
    ''' the wanted carrier reaches the satellite weakest.
    ''' </summary>
    Private Sub CI_Uplink(vGroup As cGroupData, iGroup As cGroupData, objAss As AssignmentOverlapDataByConstraint, geoAngle As Single, vBeamGain As Single, vNoise As Single)
        Dim vESGrid As DataCache.ESGrid = Nothing
        ' Passed by value, so a grid the callee builds into its parameter does not come back to
        ' this variable; reuse of the interferer grid between victim stations comes from the
        ' DataCache instead.
        Dim iESGrid As DataCache.ESGrid = Nothing
        For Each vES As cAssociatedEarthStationData In vGroup.AssociatedEarthStations
            If vES.CoAntenna IsNot Nothing Then 'RA 11.1 et seq.
                If vES.CoAntenna.GainMax IsNot Nothing Then 'RA 11.1 et seq.,(ES receive gain)
                    Select Case vES.Type
                        Case FilingData.AssociatedEarthStationData.typAssociatedEarthStation.Specific, FilingData.AssociatedEarthStationData.typAssociatedEarthStation.TestPoint
                            ' A specific station or test point without a location raises an error
                            ' and contributes nothing.
                            If vES.Location IsNot Nothing Then 'CR Vol 2 Ap 5 Section 2.2.1
                                Dim vESpoint As DataCache.ESPoint = Retrieve_ESPoint(vES, vGroup.Parent, True)
                                If vESpoint.gain IsNot Nothing Then
                                    ' vBeamGain is passed twice: once as the base for the victim
                                    ' satellite's gain toward interferer stations, and once with
                                    ' the pattern value added as the receive gain for the wanted
                                    ' carrier.
                                    CI_Uplink(vES, iGroup, objAss, geoAngle, vES.Location.Value, vBeamGain, vBeamGain + vESpoint.gain.Value, vNoise, iESGrid)
                                Else
                                    OnErrorOccurred(New InterfaceDataEventArgs(vES, "Victim Specific Earth Station has no gain defined at its location."))
                                End If
                            Else
                                OnErrorOccurred(New InterfaceDataEventArgs(vES, "Victim Specific Earth Station has no location"))
                            End If
                        Case FilingData.AssociatedEarthStationData.typAssociatedEarthStation.Typical 'RA 12e
                            If vESGrid Is Nothing Then vESGrid = Retrieve_ESGrid(vGroup.Parent, vGroup, vGroup.Parent, True)
                            If vESGrid IsNot Nothing AndAlso vESGrid.grid IsNot Nothing AndAlso vESGrid.grid.Count > 0 Then
                                ' The cache key has no earth station, so every typical victim
                                ' station of the same beam, service area and frequency lands on
                                ' the same grid point.
                                Dim wlES As DataCache.WorstLocationUplinkVictim = Retrieve_UplinkWantedESLocation(geoAngle, objAss.objData.overlap.Assigned(Frequency.enumType.MHz), vGroup, vESGrid)
                                If wlES IsNot Nothing AndAlso wlES.pointIndex IsNot Nothing AndAlso vESGrid.grid.Count > wlES.pointIndex.Value Then
                                    CI_Uplink(vES, iGroup, objAss, geoAngle, vESGrid.grid(wlES.pointIndex.Value), vBeamGain, vBeamGain + vESGrid.gain(wlES.pointIndex.Value), vNoise, iESGrid)
                                Else
                                    OnErrorOccurred(New InterfaceDataEventArgs(vES, "No worst case victim earth station location found."))
                                End If
                            End If
                    End Select
                Else
                    OnErrorOccurred(New InterfaceDataEventArgs(vES, "Victim Earth Station has no maximum gain"))
                End If
            Else
                OnErrorOccurred(New InterfaceDataEventArgs(vES, "Victim Earth Station antenna is not defined"))
            End If
        Next
    End Sub
    ''' <summary>
    ''' Uplink per victim location: loops the interferer group's earth stations and works out the
    ''' victim satellite's receive gain toward each. Specific stations and test points read the
    ''' victim beam's interference pattern at their filed location. Typical stations use a grid over
    ''' the interferer group's service area, evaluated with the victim beam, and the point where the
    ''' interference arriving at the victim satellite is strongest.
    ''' </summary>
    Private Sub CI_Uplink(vES As cAssociatedEarthStationData, iGroup As cGroupData, objAss As AssignmentOverlapDataByConstraint, geoAngle As Single, vESLocation As PointF, vBeamGain As Single, vReceiveGain As Single, vNoise As Single, iGrid As DataCache.ESGrid)
        For Each iES As cAssociatedEarthStationData In iGroup.AssociatedEarthStations
            If iES.CoAntenna IsNot Nothing Then
                If iES.CoAntenna.GainMax IsNot Nothing Then 'RA 11.1 et seq.,(ES receive gain)
                    Select Case iES.Type
                        Case FilingData.AssociatedEarthStationData.typAssociatedEarthStation.Specific, FilingData.AssociatedEarthStationData.typAssociatedEarthStation.TestPoint
                            If iES.Location IsNot Nothing Then 'CR Vol 2 Ap 5 Section 2.2.1
                                Dim iESpoint As DataCache.ESPoint = Retrieve_ESPoint(iES, vES.Parent.Parent, False)
                                If iESpoint.gain IsNot Nothing Then
                                    CI_Uplink(vES, iES, objAss, geoAngle, vESLocation, vReceiveGain, iES.Location.Value, vBeamGain + iESpoint.gain.Value)
                                Else
                                    OnErrorOccurred(New InterfaceDataEventArgs(iES, "Interferer specific Earth Station has no gain defined at its location."))
                                End If
                            Else
                                OnErrorOccurred(New InterfaceDataEventArgs(iES, "Interferer specific Earth Station has no location"))
                            End If
                        Case FilingData.AssociatedEarthStationData.typAssociatedEarthStation.Typical 'RA 12e
                            ' Keyed by the interferer group's service area and the victim beam,
                            ' which is how this grid differs from the victim grid built one level
                            ' up.
                            If iGrid Is Nothing Then iGrid = Retrieve_ESGrid(iGroup.Parent, iGroup, vES.Parent.Parent, False)
                            If iGrid IsNot Nothing AndAlso iGrid.grid IsNot Nothing AndAlso iGrid.grid.Count > 0 Then
                                Dim wlES As DataCache.WorstLocationUplinkInterferer = Retrieve_UplinkInterfererESLocation(geoAngle, objAss.objData.overlap.Assigned(Frequency.enumType.MHz), iES, vES.Parent, iGrid)
                                ' pointIndex is Nothing when the scan found no usable point; the
                                ' count test keeps the index within this grid.
                                If wlES.pointIndex IsNot Nothing AndAlso iGrid.grid.Count > wlES.pointIndex.Value Then
                                    ' vBeamGain here is the victim beam's peak, so the sum is the
                                    ' victim satellite's gain toward the chosen interferer point.
                                    CI_Uplink(vES, iES, objAss, geoAngle, vESLocation, vReceiveGain, iGrid.grid(wlES.pointIndex.Value), vBeamGain + iGrid.gain(wlES.pointIndex.Value))
                                Else
                                    OnErrorOccurred(New InterfaceDataEventArgs(iES, "No worst case interferer earth station location found."))
                                End If
                            End If
                    End Select
                Else
                    OnErrorOccurred(New InterfaceDataEventArgs(iES, "Interferer Earth Station has no maximum gain"))
                End If
            Else
                OnErrorOccurred(New InterfaceDataEventArgs(iES, "Interferer Earth Station antenna is not defined"))
            End If
        Next
    End Sub
    ''' <summary>
    ''' Calculates one uplink case from two fixed station locations. The victim station transmits on
    ''' its maximum gain; the victim satellite receives both carriers with the gains passed in. The
    ''' interferer station's transmit gain toward the victim satellite comes from its off-axis
    ''' angle, found from its distances to its own and to the victim satellite plus the geocentric
    ''' angle. Emission pairs then proceed as on the downlink, with interferer emissions taken from
    ''' the interferer station's group.
    ''' </summary>
    Private Sub CI_Uplink(vES As cAssociatedEarthStationData, iES As cAssociatedEarthStationData, objAss As AssignmentOverlapDataByConstraint, geoAngle As Single, vESLocation As PointF, vReceiveGain As Single, iESLocation As PointF, iReceiveGain As Single)
        Dim FreqFound As Single = objAss.objData.overlap.Assigned(Frequency.enumType.MHz)
        Dim objConstraint As Constraints = objAss.objConstraint.Applies(vES, iES)
        Dim objResult As New Result 'RA 12e
        With objResult
            .vTransmitGain = vES.CoAntenna.GainMax.Value
            .vReceiveGain = vReceiveGain
            .iReceiveGain = iReceiveGain
            ' Noise comes from the victim station's group, the receiving side on an uplink.
            .vNoise = vES.Parent.Noise.Value
            .OverlapBW = objAss.objData.overlap.Bandwidth(Frequency.enumType.kHz)
            .vPathLength = CommonRoutines.DistanceEStoSat(vES.Parent.Parent.Parent.OrbitalPosition.Value, vESLocation)
            .vFSL = CommonRoutines.FreeSpaceLoss(FreqFound, .vPathLength)
            ' Two paths start at the interferer station: this one to the victim satellite, which
            ' is the interference path, and the next one to its own satellite, used only for the
            ' off-axis angle.
            .iPathLength = CommonRoutines.DistanceEStoSat(vES.Parent.Parent.Parent.OrbitalPosition.Value, iESLocation)
            Dim iESPathLength As Single = CommonRoutines.DistanceEStoSat(iES.Parent.Parent.Parent.OrbitalPosition.Value, iESLocation)
            .iFSL = CommonRoutines.FreeSpaceLoss(FreqFound, .iPathLength)
            ' The angle at the interferer station between its own satellite and the victim
            ' satellite.
            .ESOffAxisAngle = CommonRoutines.TopocentricAngle(iESPathLength, .iPathLength, geoAngle)
            Dim ESGainOffAxis As Single? = Retrieve_OffAxisGain(iES, .ESOffAxisAngle)
            If ESGainOffAxis IsNot Nothing Then
                ' Without an off-axis gain no emission pair is calculated for this station pair;
                ' the reason was raised already.
                .iTransmitGain = ESGainOffAxis.Value
                For Each vEmiss As cEmissionData In vES.Parent.Emissions
                    If vEmiss.MaxPower IsNot Nothing Then
                        If vEmiss.MaxPSD IsNot Nothing Then
                            If vEmiss.NecessaryBandwidth IsNot Nothing Then
                                .vPower = RetrieveVictimPower(vEmiss) 'RA 8.17, RA 8.18
                                .vPSD = RetrieveVictimPSD(vEmiss.Parent.Parent.Parent, vEmiss.Parent, vEmiss)
                                .vNecessaryBandwidth = vEmiss.NecessaryBandwidth.Value
                                .vCN = vEmiss.CN
                                .vEmissionType = vEmiss.EmissionType
                                For Each iEmiss As cEmissionData In iES.Parent.Emissions
                                    If iEmiss.MaxPower IsNot Nothing Then
                                        If iEmiss.MaxPSD IsNot Nothing Then
                                            If iEmiss.NecessaryBandwidth IsNot Nothing Then
                                                Dim objConstraintEmiss As Constraints = objConstraint.Applies(vEmiss, iEmiss)
                                                .iPower = RetrieveInterfererPower(iEmiss)
                                                .iPSD = RetrieveInterfererPSD(iEmiss.Parent.Parent.Parent, iEmiss.Parent, iEmiss)
                                                .iNecessaryBandwidth = iEmiss.NecessaryBandwidth.Value
                                                .iEmissionType = iEmiss.EmissionType
                                                PerformCalculation(New ResultUplink(vES, vESLocation, vEmiss, iES, iESLocation, iEmiss, objAss.objData, objResult, objConstraintEmiss, AssumptionUseESInterpolation))
                                            Else
                                                OnErrorOccurred(New InterfaceDataEventArgs(iEmiss, "Interferer Emission has no necessary bandwidth"))
                                                Exit For
                                            End If
                                        Else
                                            OnErrorOccurred(New InterfaceDataEventArgs(iEmiss, "Interferer Emission has no maximum PSD"))
                                            Exit For
                                        End If
                                    Else
                                        OnErrorOccurred(New InterfaceDataEventArgs(iEmiss, "Interferer Emission has no maximum power"))
                                        Exit For
                                    End If
                                Next
                            Else
                                OnErrorOccurred(New InterfaceDataEventArgs(vEmiss, "Victim Emission has no necessary bandwidth"))
                                Exit For
                            End If
                        Else
                            OnErrorOccurred(New InterfaceDataEventArgs(vEmiss, "Victim Emission has no maximum PSD"))
                            Exit For
                        End If
                    Else
                        OnErrorOccurred(New InterfaceDataEventArgs(vEmiss, "Victim Emission has no maximum power"))
                        Exit For
                    End If
                Next
            End If
        End With
    End Sub
    ''' <summary>
    ''' Bidirectional path, where the interferer satellite's downlink reaches the victim satellite's
    ''' uplink receiver directly. Both beams need valid AG/GSO diagrams and an AG/GSO gain toward
    ''' the other satellite's orbital position, and the victim beam needs a peak gain and its group
    ''' a noise temperature; the first failure raises one error.
    ''' </summary>
    Private Sub RunBidirectional(vGroup As cGroupData, iGroup As cGroupData, objConstraints As Constraints, geoAngle As Single)
        If IncludeBiDirectional Then
            ' The obscured-zone test runs in both directions; either one true skips the pair
            ' without an event.
            If ITUAPI.GIMS.GSO_Data.InObscuredZone(vGroup.Parent.Parent.OrbitalPosition.Value, iGroup.Parent.Parent.OrbitalPosition.Value) = False Then 'R1.175
                If ITUAPI.GIMS.GSO_Data.InObscuredZone(iGroup.Parent.Parent.OrbitalPosition.Value, vGroup.Parent.Parent.OrbitalPosition.Value) = False Then 'R1.175
                    If vGroup.Parent.Gain IsNot Nothing Then 'RA 11.1 et seq.
                        If vGroup.Noise IsNot Nothing Then 'RA 11.1 et seq. (beam noise)
                            Dim s As String = CommonRoutines.Diagrams_SpaceStation_TestAGGSOCO(vGroup.Parent, vGroup.Parent.Diagrams)
                            If s = "" Then
                                ' The victim beam's gain toward the interferer's orbital position,
                                ' used as the receive gain for the interference.
                                Dim CatAGGSO As Single? = Retrieve_AGGSO(vGroup.Parent, iGroup.Parent.Parent.OrbitalPosition.Value) 'R1.175, R4.11f
                                If CatAGGSO IsNot Nothing Then
                                    Dim t As String = CommonRoutines.Diagrams_SpaceStation_TestAGGSOCO(iGroup.Parent, iGroup.Parent.Diagrams)
                                    If t = "" Then
                                        ' The interferer beam's gain toward the victim's orbital
                                        ' position, used as the transmit gain of the interference.
                                        Dim CiAGGSO As Single? = Retrieve_AGGSO(iGroup.Parent, vGroup.Parent.Parent.OrbitalPosition.Value) 'R1.175
                                        If CiAGGSO IsNot Nothing Then
                                            Dim lstFreq As List(Of AssignmentOverlapDataByConstraint) = RetrieveFrequenciesToCheck(vGroup.Freq, iGroup.Freq, objConstraints.Applies(vGroup, iGroup)) 'RA 12d
                                            For Each freq In lstFreq
                                                CI_Bidirectional(vGroup, iGroup, freq, geoAngle, vGroup.Parent.Gain.Value, vGroup.Noise.Value, CatAGGSO.Value, CiAGGSO.Value)
                                                ct.ThrowIfCancellationRequested()
                                            Next
                                        Else
                                            OnErrorOccurred(New InterfaceDataEventArgs(iGroup.Parent, "No AG/GSO data found for interferer beam"))
                                        End If
                                    Else
                                        OnErrorOccurred(New InterfaceDataEventArgs(iGroup.Parent, t))
                                    End If
                                Else
                                    OnErrorOccurred(New InterfaceDataEventArgs(vGroup.Parent, "No AG/GSO data found for victim beam"))
                                End If
                            Else
                                OnErrorOccurred(New InterfaceDataEventArgs(vGroup.Parent, s))
                            End If
                        Else
                            OnErrorOccurred(New InterfaceDataEventArgs(vGroup, "Victim group has no noise temperature"))
                        End If
                    Else
                        OnErrorOccurred(New InterfaceDataEventArgs(vGroup.Parent, "No victim satellite gain value found"))
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Bidirectional per group. For each victim earth station the location is fixed by its type,
    ''' the station transmits on its maximum gain and the victim satellite receives with beam peak
    ''' plus pattern value there. Each valid victim emission of the group is then combined with each
    ''' valid interferer emission, with the same early-exit handling of missing emission data as the
    ''' other paths.
    ''' </summary>
    Private Sub CI_Bidirectional(vGroup As cGroupData, iGroup As cGroupData, objAss As AssignmentOverlapDataByConstraint, geoAngle As Single, vBeamGain As Single, vNoise As Single, iReceiveGain As Single, iTransmitGain As Single)
        Dim freqFound As Single = objAss.objData.overlap.Assigned(Frequency.enumType.MHz)
        Dim objResult As New Result 'RA 12e
        With objResult
            .OverlapBW = objAss.objData.overlap.Bandwidth(Frequency.enumType.kHz)
            .vNoise = vNoise
            ' Satellite-to-satellite distance from the geocentric angle alone, so it and its loss
            ' are shared by all stations and emissions in this overlap.
            .iPathLength = CommonRoutines.DistanceSattoSat(geoAngle)
            .iFSL = CommonRoutines.FreeSpaceLoss(freqFound, .iPathLength)
            .iReceiveGain = iReceiveGain 'R1.175
            .iTransmitGain = iTransmitGain 'R1.175
            ' Built by the first typical station and reused by later ones in this call.
            Dim vESGrid As DataCache.ESGrid = Nothing
            For Each vES As cAssociatedEarthStationData In vGroup.AssociatedEarthStations
                If vES.CoAntenna IsNot Nothing Then
                    If vES.CoAntenna.GainMax IsNot Nothing Then
                        ' The station's maximum gain is the transmit gain for the wanted carrier.
                        .vTransmitGain = vES.CoAntenna.GainMax.Value
                        Dim vESLocation As PointF? = Nothing
                        Select Case vES.Type
                            Case FilingData.AssociatedEarthStationData.typAssociatedEarthStation.Typical 'RA 12e
                                If vESGrid Is Nothing Then vESGrid = Retrieve_ESGrid(vGroup.Parent, vGroup, vGroup.Parent, True)
                                ' An absent or empty grid leaves vESLocation at Nothing, so the
                                ' station is skipped by the location test further down.
                                If vESGrid IsNot Nothing AndAlso vESGrid.grid IsNot Nothing AndAlso vESGrid.grid.Count > 0 Then
                                    ' Uses the uplink victim worst point: the grid point with the
                                    ' lowest gain minus loss toward the victim satellite.
                                    Dim wlES As DataCache.WorstLocationUplinkVictim = Retrieve_UplinkWantedESLocation(geoAngle, freqFound, vGroup, vESGrid)
                                    If wlES.pointIndex IsNot Nothing AndAlso vESGrid.grid.Count > wlES.pointIndex.Value Then
                                        vESLocation = vESGrid.grid(wlES.pointIndex.Value)
                                        .vReceiveGain = vBeamGain + vESGrid.gain(wlES.pointIndex.Value)
                                    Else
                                        OnErrorOccurred(New InterfaceDataEventArgs(vES, "No worst case victim earth station location found."))
                                    End If
                                End If
                            Case FilingData.AssociatedEarthStationData.typAssociatedEarthStation.Specific, FilingData.AssociatedEarthStationData.typAssociatedEarthStation.TestPoint
                                If vES.Location IsNot Nothing Then
                                    Dim vESPoint As DataCache.ESPoint = Retrieve_ESPoint(vES, vGroup.Parent, True)
                                    If vESPoint.gain IsNot Nothing Then
                                        vESLocation = vES.Location
                                        .vReceiveGain = vGroup.Parent.Gain.Value + vESPoint.gain.Value
                                    Else
                                        OnErrorOccurred(New InterfaceDataEventArgs(vES, "Victim Specific Earth Station has no gain defined at its location."))
                                    End If
                                Else
                                    OnErrorOccurred(New InterfaceDataEventArgs(vES, "Victim Specific Earth Station has no location"))
                                End If
                            Case Else
                                ' Typical, specific and test-point stations are handled; any other
                                ' type is reported and skipped.
                                OnErrorOccurred(New InterfaceDataEventArgs(vES, "Victim Earth Station type unknown"))
                        End Select
                        ' Reached only when a location and receive gain were set in the branch
                        ' above for this station.
                        If vESLocation IsNot Nothing Then
                            Dim objConstraint As Constraints = objAss.objConstraint.Applies(vES, Nothing)
                            .vPathLength = CommonRoutines.DistanceEStoSat(vGroup.Parent.Parent.OrbitalPosition.Value, vESLocation.Value)
                            .vFSL = CommonRoutines.FreeSpaceLoss(freqFound, .vPathLength)
                            For Each vEmiss As cEmissionData In vGroup.Emissions
                                If vEmiss.MaxPower IsNot Nothing Then
                                    If vEmiss.MaxPSD IsNot Nothing Then
                                        If vEmiss.NecessaryBandwidth IsNot Nothing Then
                                            .vPower = RetrieveVictimPower(vEmiss) 'RA 8.17, RA 8.18
                                            .vPSD = RetrieveVictimPSD(vGroup.Parent.Parent, vGroup, vEmiss)
                                            .vNecessaryBandwidth = vEmiss.NecessaryBandwidth.Value
                                            .vCN = vEmiss.CN
                                            .vEmissionType = vEmiss.EmissionType
                                            For Each iEmiss As cEmissionData In iGroup.Emissions
                                                If iEmiss.MaxPower IsNot Nothing Then
                                                    If iEmiss.MaxPSD IsNot Nothing Then
                                                        If iEmiss.NecessaryBandwidth IsNot Nothing Then
                                                            Dim objConstraintEmiss As Constraints = objConstraint.Applies(vEmiss, iEmiss)
                                                            .iPower = RetrieveInterfererPower(iEmiss)
                                                            .iPSD = RetrieveInterfererPSD(iGroup.Parent.Parent, iGroup, iEmiss)
                                                            .iNecessaryBandwidth = iEmiss.NecessaryBandwidth.Value
                                                            .iEmissionType = iEmiss.EmissionType
                                                            PerformCalculation(New ResultBI(vES, vESLocation, vEmiss, iEmiss, objAss.objData, objResult, objConstraintEmiss))
                                                        Else
                                                            OnErrorOccurred(New InterfaceDataEventArgs(iEmiss, "Interferer Emission has no necessary bandwidth"))
                                                            Exit For
                                                        End If
                                                    Else
                                                        OnErrorOccurred(New InterfaceDataEventArgs(iEmiss, "Interferer Emission has no maximum PSD"))
                                                        Exit For
                                                    End If
                                                Else
                                                    OnErrorOccurred(New InterfaceDataEventArgs(iEmiss, "Interferer Emission has no maximum power"))
                                                    Exit For
                                                End If
                                            Next
                                        Else
                                            OnErrorOccurred(New InterfaceDataEventArgs(vEmiss, "Victim Emission has no necessary bandwidth"))
                                            Exit For
                                        End If
                                    Else
                                        OnErrorOccurred(New InterfaceDataEventArgs(vEmiss, "Victim Emission has no maximum PSD"))
                                        Exit For
                                    End If
                                Else
                                    OnErrorOccurred(New InterfaceDataEventArgs(vEmiss, "Victim Emission has no maximum power"))
                                    Exit For
                                End If
                            Next
                        End If
                    Else
                        OnErrorOccurred(New InterfaceDataEventArgs(vES, "Victim Earth Station has no maximum gain"))
                    End If
                Else
                    OnErrorOccurred(New InterfaceDataEventArgs(vES, "No Victim Earth Station antenna defined"))
                End If
            Next
        End With
    End Sub
    ''' <summary>
    ''' The On methods raise their events synchronously on the thread running Run, so handler time
    ''' adds to calculation time; overriding one in a subclass lets it filter or redirect reports
    ''' before or instead of raising the event.
    ''' </summary>
    Protected Overridable Sub OnErrorOccurred(e As InterfaceDataEventArgs)
        RaiseEvent ErrorOccurred(Me, e)
    End Sub
    Protected Overridable Sub OnWarningOccurred(e As InterfaceDataEventArgs)
        RaiseEvent WarningOccurred(Me, e)
    End Sub
    Protected Overridable Sub OnMessageOccurred(e As InterfaceDataEventArgs)
        RaiseEvent MessageOccurred(Me, e)
    End Sub
    Protected Overridable Sub OnPerformedCalculation_Downlink(e As ResultEventArgs)
        RaiseEvent PerformedCalculation_Downlink(Me, e)
    End Sub
    Protected Overridable Sub OnPerformedCalculation_Uplink(e As ResultEventArgs)
        RaiseEvent PerformedCalculation_Uplink(Me, e)
    End Sub
    Protected Overridable Sub OnPerformedCalculation_BI(e As ResultEventArgs)
        RaiseEvent PerformedCalculation_BI(Me, e)
    End Sub
#Region "Checks"
    ''' <summary>
    ''' Conformity and priority checks are switchable; each returns True outright when its option is
    ''' off.
    ''' </summary>
    Private Function CheckConformityWithRRVictim(group As cGroupData) As Boolean 'RA 8.5
        If UseVictimConformityWithRR = False Then Return True
        Return CommonRoutines.ConformsWithRR(group)
    End Function
    Private Function CheckConformityWithRRInterferer(group As cGroupData) As Boolean 'RA 8.5
        If UseInterfererConformityWithRR = False Then Return True
        Return CommonRoutines.ConformsWithRR(group)
    End Function
    Private Function CheckPriority(vGroup As cGroupData, iGroup As cGroupData) As Boolean 'RA 9.38
        If UsePriority = False Then Return True
        Return CommonRoutines.HasPriority(vGroup, iGroup)
    End Function
#End Region
#Region "Assignment Overlap Calculations"
    ''' <summary>
    ''' Chooses how a group pair's overlap is divided. With the option on, the whole victim and
    ''' interferer frequency sets are intersected and cut by constraints at once. With it off, each
    ''' overlapping assignment pair is cut separately and the lists are joined, so a victim
    ''' assignment overlapping two interferer assignments contributes candidates for both.
    ''' </summary>
    Private Function RetrieveFrequenciesToCheck(vFreq As Frequencies, iFreq As Frequencies, objConstraints As Constraints) As List(Of AssignmentOverlapDataByConstraint)
        If Assumption_FrequencyTakeMaxBWOverlapOnly Then
            Return GenerateAssignmentOverlapByConstraintList(vFreq, iFreq, objConstraints)
        Else
            Dim lst As List(Of AssignmentOverlapData) = GenerateAssignmentOverlapList(vFreq, iFreq)
            Dim lst2 As New List(Of AssignmentOverlapDataByConstraint)
            For Each objAss As AssignmentOverlapData In lst
                Dim lstByConstraint As List(Of AssignmentOverlapDataByConstraint) = GenerateAssignmentOverlapByConstraintList(objAss, objConstraints)
                lst2.AddRange(lstByConstraint)
            Next
            Return lst2
        End If
    End Function
    ''' <summary>
    ''' Lists every victim assignment that overlaps an interferer assignment together with their
    ''' intersection; for instance 10–20 against 15–30 gives 15–20. With restrictRange set, only
    ''' intersections overlapping that range are kept.
    ''' </summary>
    Private Function GenerateAssignmentOverlapList(vFrequencies As Frequencies, iFrequencies As Frequencies, Optional restrictRange As Frequencies = Nothing) As List(Of AssignmentOverlapData)
        Dim lstOverlaps As New List(Of AssignmentOverlapData)
        For Each vFreq As Frequency In vFrequencies.Data
            For Each iFreq As Frequency In iFrequencies.Data
                If vFreq.IsOverlap(iFreq) Then
                    Dim objOverlap As Frequency = vFreq.Intersect(iFreq)
                    If restrictRange Is Nothing Then
                        lstOverlaps.Add(New AssignmentOverlapData(vFreq, iFreq, objOverlap))
                    Else
                        If restrictRange.IsOverlap(objOverlap) Then
                            lstOverlaps.Add(New AssignmentOverlapData(vFreq, iFreq, objOverlap))
                        End If
                    End If
                End If
            Next
        Next
        Return lstOverlaps
    End Function
    ''' <summary>
    ''' Wraps one assignment pair into single-element sets so the set-based overload splits that
    ''' pair's overlap by constraints alone.
    ''' </summary>
    Private Function GenerateAssignmentOverlapByConstraintList(objAss As AssignmentOverlapData, objConstraints As Constraints) As List(Of AssignmentOverlapDataByConstraint)
        Return GenerateAssignmentOverlapByConstraintList(New Frequencies(New List(Of Frequency) From {objAss.vFreq}, False), New Frequencies(New List(Of Frequency) From {objAss.iFreq}, False), objConstraints)
    End Function
    ''' <summary>
    ''' Splits the overlap into segments sharing one set of constraints and picks the widest
    ''' assignment overlap in each. All edges of the overlap and of the constraint ranges are
    ''' collected, deduplicated and sorted into elementary intervals; each interval is tagged −1 if
    ''' it lies in the overlap plus the index of every constraint covering it. Intervals with equal
    ''' tag sets are merged. If touching edges do not count as overlap, an overlap 100–200 with one
    ''' constraint 150–180 gives 100–150 and 180–200 tagged {−1} and 150–180 tagged {−1, 0}: two
    ''' segments.
    ''' </summary>
    Private Function GenerateAssignmentOverlapByConstraintList(vFreq As Frequencies, iFreq As Frequencies, objConstraints As Constraints) As List(Of AssignmentOverlapDataByConstraint)
        Dim objOverlap As Frequencies = vFreq.Intersect(iFreq)
        ' Constraints are cut down here to those touching the overlap, so the indices used as tags
        ' refer to this reduced list.
        objConstraints = objConstraints.AppliesByFrequency(objOverlap)
        Dim points = New HashSet(Of Long)
        For Each item As Frequency In objOverlap.Data
            points.Add(item.Min)
            points.Add(item.Max)
        Next
        Dim lstCons As New List(Of Frequencies)
        For Each item As Constraint In objConstraints
            lstCons.Add(item.ToFrequencies)
        Next
        For Each freq As Frequencies In lstCons
            For Each item As Frequency In freq.Data
                points.Add(item.Min)
                points.Add(item.Max)
            Next
        Next
        Dim lst As List(Of Long) = points.ToList
        lst.Sort()
        Dim lstByFrequency As New List(Of FrequencyByConstraint)
        ' Fewer than two distinct edges give no intervals, so an empty overlap with no constraints
        ' returns an empty list and nothing is calculated for the pair.
        For intCount As Integer = 1 To lst.Count - 1
            lstByFrequency.Add(New FrequencyByConstraint(New Frequency(lst(intCount - 1), lst(intCount))))
        Next
        For Each item As FrequencyByConstraint In lstByFrequency
            If objOverlap.IsOverlap(item.Data) Then
                item.AddConstraint(-1)
            End If
            For intCount As Integer = 0 To lstCons.Count - 1
                If lstCons(intCount).IsOverlap(item.Data) Then
                    item.AddConstraint(intCount)
                End If
            Next
        Next
        Dim lstByFrequencyAndConstraint As New List(Of FrequencyByConstraint)
        For Each freq As FrequencyByConstraint In lstByFrequency
            Dim blnFound As Boolean = False
            For Each item1 As FrequencyByConstraint In lstByFrequencyAndConstraint
                If freq.lst.SetEquals(item1.lst) Then
                    blnFound = True
                    item1.AddFrequencies(freq.Data)
                    Exit For
                End If
            Next
            If blnFound = False Then
                ' Clone copies the tag set but shares the Frequencies object, so frequencies
                ' merged later also land in the original interval entry, which is not read again.
                lstByFrequencyAndConstraint.Add(freq.Clone)
            End If
        Next
        For Each item1 As FrequencyByConstraint In lstByFrequencyAndConstraint
            item1.Data = New Frequencies(item1.Data.Data, True)
        Next
        Dim lst1 As New List(Of AssignmentOverlapDataByConstraint)
        For Each lst2 As FrequencyByConstraint In lstByFrequencyAndConstraint
            ' A segment that no assignment intersection reaches gives an empty list and is
            ' dropped; otherwise the list is sorted widest first, ties going to the lower start,
            ' and only the first entry is kept.
            Dim lst3 As List(Of AssignmentOverlapData) = GenerateAssignmentOverlapList(vFreq, iFreq, lst2.Data)
            If lst3.Count > 0 Then
                lst3.Sort(New AssignmentOverlapData.FreqOverlapDataSorterByBW)
                Dim objData As AssignmentOverlapData = lst3.Item(0)
                ' The segment's tag set, which may include the −1 marker, picks from the reduced
                ' list the constraints that go with this overlap.
                lst1.Add(New AssignmentOverlapDataByConstraint(objData, objConstraints.RestrictByIndexes(lst2.lst)))
            End If
        Next
        Return lst1
    End Function
#End Region
#Region "CI Calculations"
    ''' <summary>
    ''' Applies constraints to one finished result and raises the matching result event. With no
    ''' constraints the result is raised as it stands. Otherwise the Result is cloned first, the
    ''' constraints are applied to the copy, and the event is raised only if they reported no error.
    ''' Notes, warnings and errors gathered while applying are raised afterwards, in that order,
    ''' whether or not the result event fired.
    ''' </summary>
    Private Sub PerformCalculation(obj As ResultOutput)
        Dim objMessage As New Messages
        If TypeOf obj Is ResultDownlink Then
            Dim objDownlink As ResultDownlink = obj
            ' Nothing and an empty set both count as no constraints.
            If objDownlink.objConstraints Is Nothing OrElse objDownlink.objConstraints.Count = 0 Then
                OnPerformedCalculation_Downlink(New ResultEventArgs(objDownlink))
            Else
                ' Cloning keeps whatever the constraints change on this copy, so the Result reused
                ' by the calling loop is not altered for the next emission pair.
                objDownlink.Result = objDownlink.Result.Clone
                objDownlink.objConstraints.ApplyDown(objDownlink, objMessage)
                If objMessage.Errors Is Nothing OrElse objMessage.Errors.Count = 0 Then
                    OnPerformedCalculation_Downlink(New ResultEventArgs(objDownlink))
                End If
            End If
        ElseIf TypeOf obj Is ResultUplink Then
            Dim objUplink As ResultUplink = obj
            If objUplink.objConstraints Is Nothing OrElse objUplink.objConstraints.Count = 0 Then
                OnPerformedCalculation_Uplink(New ResultEventArgs(objUplink))
            Else
                objUplink.Result = objUplink.Result.Clone
                objUplink.objConstraints.ApplyUp(objUplink, objMessage)
                If objMessage.Errors Is Nothing OrElse objMessage.Errors.Count = 0 Then
                    OnPerformedCalculation_Uplink(New ResultEventArgs(objUplink))
                End If
            End If
        ElseIf TypeOf obj Is ResultBI Then
            Dim objBI As ResultBI = obj
            If objBI.objConstraints Is Nothing OrElse objBI.objConstraints.Count = 0 Then
                OnPerformedCalculation_BI(New ResultEventArgs(objBI))
            Else
                objBI.Result = objBI.Result.Clone
                objBI.objConstraints.ApplyBi(objBI, objMessage)
                If objMessage.Errors Is Nothing OrElse objMessage.Errors.Count = 0 Then
                    OnPerformedCalculation_BI(New ResultEventArgs(objBI))
                End If
            End If
        End If
        ' These lists are filled only when constraints ran, so the unconstrained branch raises
        ' nothing here.
        If objMessage.nw.Count > 0 Then
            For Each err As InterfaceDataEventArgs In objMessage.nw
                OnMessageOccurred(err)
            Next
        End If
        If objMessage.Warnings.Count > 0 Then
            For Each wrn As InterfaceDataEventArgs In objMessage.Warnings
                OnWarningOccurred(wrn)
            Next
        End If
        If objMessage.Errors.Count > 0 Then
            For Each err As InterfaceDataEventArgs In objMessage.Errors
                OnErrorOccurred(err)
            Next
        End If
    End Sub
    ''' <summary>
    ''' One cache entry per beam, with values memoised per exact Single argument, so 10 and 10.00001
    ''' are separate entries. Returns Nothing when the beam has no AG/GSO diagram.
    ''' </summary>
    Private Function Retrieve_AGGSO(beam As cBeamData, lng As Single) As Single?
        If Me.Data Is Nothing Then Me.Data = New DataCache
        Dim aggso As DataCache.AGGSOCachedGain = Me.Data.lstAGGSOCached.Find(beam)
        If aggso Is Nothing Then
            aggso = New DataCache.AGGSOCachedGain(beam)
            Me.Data.lstAGGSOCached.Add(aggso)
        End If
        Return aggso.CachedAGGSO(lng)
    End Function
    ''' <summary>
    ''' Cached by earth station and beam only; blnWanted is not part of the key, so the pattern type
    ''' of the first request for a station and beam is the one kept.
    ''' </summary>
    Private Function Retrieve_ESPoint(es As cAssociatedEarthStationData, Beam As cBeamData, blnWanted As Boolean) As DataCache.ESPoint
        If Me.Data Is Nothing Then Me.Data = New DataCache
        Dim obj As DataCache.ESPoint = Me.Data.lstESPoint.Find(es, Beam)
        If obj Is Nothing Then
            obj = New DataCache.ESPoint(es, Beam, blnWanted)
            Me.Data.lstESPoint.Add(obj)
        End If
        Return obj
    End Function
    ''' <summary>
    ''' Single-beam grid over a group's service area. Checks run in order: the beam has service-area
    ''' diagrams, the group has a service area number (missing is a warning, not an error), that
    ''' number resolves to a service area, and that area passes its own test. A cached grid for the
    ''' same area and beam is reused; otherwise the pattern beam's diagrams are validated and the
    ''' grid built.
    ''' </summary>
    Private Function Retrieve_ESGrid(saBeam As cBeamData, saGroup As cGroupData, cBeam As cBeamData, blnWanted As Boolean) As DataCache.ESGrid
        If Me.Data Is Nothing Then Me.Data = New DataCache
        Dim SA As interfaceSpaceStationSA = Nothing
        If saBeam.Diagrams Is Nothing OrElse saBeam.Diagrams.saCO Is Nothing OrElse saBeam.Diagrams.saCO.Count = 0 Then
            OnErrorOccurred(New InterfaceDataEventArgs(saBeam, "No service area data found."))
            Return Nothing
        End If
        If saGroup.SANumber IsNot Nothing Then
            SA = saBeam.Diagrams.FindSA(saGroup.SANumber.Value, True)
            If SA Is Nothing Then
                OnErrorOccurred(New InterfaceDataEventArgs(saBeam, "No service area data found with service area number: " & saGroup.SANumber.Value & "."))
                Return Nothing
            Else
                Dim s As String = SA.Test
                If s <> "" Then
                    OnErrorOccurred(New InterfaceDataEventArgs(saBeam, s))
                    Return Nothing
                End If
            End If
        Else
            OnWarningOccurred(New InterfaceDataEventArgs(saGroup, "No service area number found."))
            Return Nothing
        End If
        ' Matching is by reference on the service area and pattern beam; blnWanted is not in the
        ' key.
        Dim obj As DataCache.ESGrid = Me.Data.lstESGrid.Find(SA, cBeam)
        If obj Is Nothing Then
            If cBeam.Diagrams Is Nothing OrElse cBeam.Diagrams.antennaCO Is Nothing Then
                OnErrorOccurred(New InterfaceDataEventArgs(cBeam, "No beam diagrams found."))
                Return Nothing
            End If
            Dim s As String = CommonRoutines.Diagrams_SpaceStation_TestAntennaCO(cBeam.Diagrams)
            If s = "" Then
                Try
                    ' Building the grid is the costly step; only an antenna exception from it is
                    ' turned into an error and Nothing, other exceptions propagate out of Run.
                    obj = New DataCache.ESGrid(SA, cBeam, blnWanted, ct)
                    Me.Data.lstESGrid.Add(obj)
                Catch ex As Antenna_SpaceStationException
                    OnErrorOccurred(New InterfaceDataEventArgs(cBeam, ex.Message))
                    Return Nothing
                End Try
            Else
                OnErrorOccurred(New InterfaceDataEventArgs(cBeam, s))
                Return Nothing
            End If
        End If
        Return obj
    End Function
    ''' <summary>
    ''' Two-beam variant for the downlink, matching on the service area and both pattern beams.
    ''' Validation mirrors the single-beam version with both beams checked; its grid keeps only
    ''' points where both patterns have a value and is left in service-area order rather than sorted
    ''' by gain.
    ''' </summary>
    Private Function Retrieve_ESGrid(saBeam As cBeamData, saGroup As cGroupData, cBeam As cBeamData, blnWanted As Boolean, cBeam2 As cBeamData, blnWanted2 As Boolean) As DataCache.ESGrid
        If Me.Data Is Nothing Then Me.Data = New DataCache
        Dim SA As interfaceSpaceStationSA = Nothing
        If saBeam.Diagrams Is Nothing OrElse saBeam.Diagrams.saCO Is Nothing OrElse saBeam.Diagrams.saCO.Count = 0 Then
            OnErrorOccurred(New InterfaceDataEventArgs(saBeam, "No service area data found."))
            Return Nothing
        End If
        If saGroup.SANumber IsNot Nothing Then
            SA = saBeam.Diagrams.FindSA(saGroup.SANumber.Value, True)
            If SA Is Nothing Then
                OnErrorOccurred(New InterfaceDataEventArgs(saBeam, "No service area data found with service area number: " & saGroup.SANumber.Value & "."))
                Return Nothing
            Else
                Dim s As String = SA.Test
                If s <> "" Then
                    OnErrorOccurred(New InterfaceDataEventArgs(saBeam, s))
                    Return Nothing
                End If
            End If
        Else
            OnWarningOccurred(New InterfaceDataEventArgs(saGroup, "No service area number found."))
            Return Nothing
        End If
        Dim obj As DataCache.ESGrid = Me.Data.lstESGrid.Find(SA, cBeam, cBeam2)
        If obj Is Nothing Then
            If cBeam.Diagrams Is Nothing OrElse cBeam.Diagrams.antennaCO Is Nothing Then
                OnErrorOccurred(New InterfaceDataEventArgs(cBeam, "No beam diagrams found."))
                Return Nothing
            End If
            If cBeam2.Diagrams Is Nothing OrElse cBeam2.Diagrams.antennaCO Is Nothing Then
                OnErrorOccurred(New InterfaceDataEventArgs(cBeam2, "No beam diagrams found."))
                Return Nothing
            End If
            Dim s As String = CommonRoutines.Diagrams_SpaceStation_TestAntennaCO(cBeam.Diagrams)
            If s = "" Then
                Dim s2 As String = CommonRoutines.Diagrams_SpaceStation_TestAntennaCO(cBeam2.Diagrams)
                If s2 = "" Then
                    Try
                        obj = New DataCache.ESGrid(SA, cBeam, blnWanted, cBeam2, blnWanted2, ct)
                        Me.Data.lstESGrid.Add(obj)
                    Catch ex As Antenna_SpaceStationException
                        OnErrorOccurred(New InterfaceDataEventArgs(cBeam2, ex.Message))
                        Return Nothing
                    End Try
                Else
                    OnErrorOccurred(New InterfaceDataEventArgs(cBeam2, s2))
                    Return Nothing
                End If
            Else
                OnErrorOccurred(New InterfaceDataEventArgs(cBeam, s))
                Return Nothing
            End If
        End If
        Return obj
    End Function
    ''' <summary>
    ''' Returns the earth station's gain at an off-axis angle. The interpolation or lookup helper,
    ''' cached per station, is tried first; a coordination exception raises an error and returns
    ''' Nothing, while a pattern-library or antenna exception raises a warning and sets
    ''' useDefaultPattern so later calls for that station go straight to the built-in default
    ''' pattern. If the default pattern also fails the case is reported as an error and Nothing is
    ''' returned.
    ''' </summary>
    Private Function Retrieve_OffAxisGain(es As cAssociatedEarthStationData, offaxisAngle As Single) As Single?
        If es.CoAntenna Is Nothing Then
            OnErrorOccurred(New InterfaceDataEventArgs(es, "No earth station data found, so this case has been ignored."))
            Return Nothing
        End If
        If AssumptionUseESInterpolation Then
            Dim obj As CommonDataCache.ESInterpolateGain = Data.lstESInterpolate.Find(es)
            If obj Is Nothing Then
                obj = New CommonDataCache.ESInterpolateGain(es)
                Data.lstESInterpolate.Add(obj)
            End If
            ' Because the flag stays on the cached helper, the fallback warning is raised once per
            ' station per cache lifetime, and separately for the interpolation and lookup helpers.
            If obj.useDefaultPattern = False Then
                Try
                    Return obj.Gain(offaxisAngle)
                Catch ex As CoordinationException
                    OnErrorOccurred(New InterfaceDataEventArgs(es, ex.Message))
                    Return Nothing
                Catch ex As ITUAPI.APL.APLException 'RA 12f
                    OnWarningOccurred(New InterfaceDataEventArgs(es, "Unable to retrieve earth station off axis gain, error: " & ex.Message & ", so default pattern used (See Appendix 8)."))
                    obj.useDefaultPattern = True
                Catch ex As Antenna_EarthStationException
                    OnWarningOccurred(New InterfaceDataEventArgs(es, "Unable to retrieve earth station off axis gain, error: " & ex.Message & ", so default pattern used (See Appendix 8)."))
                    obj.useDefaultPattern = True
                End Try
            End If
        Else
            Dim obj As CommonDataCache.ESLookupGain = Data.lstESLookup.Find(es)
            If obj Is Nothing Then
                obj = New CommonDataCache.ESLookupGain(es)
                Data.lstESLookup.Add(obj)
            End If
            If obj.useDefaultPattern = False Then
                Try
                    Return obj.Gain(offaxisAngle)
                Catch ex As CoordinationException
                    OnErrorOccurred(New InterfaceDataEventArgs(es, ex.Message))
                    Return Nothing
                Catch ex As ITUAPI.APL.APLException 'RA 12f
                    OnWarningOccurred(New InterfaceDataEventArgs(es, "Unable to retrieve earth station off axis gain, error code: " & ex.Message & ", so default pattern used (See Appendix 8)."))
                    obj.useDefaultPattern = True
                Catch ex As Antenna_EarthStationException
                    OnWarningOccurred(New InterfaceDataEventArgs(es, "Unable to retrieve earth station off axis gain, error code: " & ex.Message & ", so default pattern used (See Appendix 8)."))
                    obj.useDefaultPattern = True
                End Try
            End If
        End If
        ' Reached when the helper is flagged for the default pattern or has just been flagged by a
        ' caught exception.
        Try
            ' The built-in default pattern needs only the station's maximum gain.
            Dim objDefault As New Antenna_EarthStation.BuiltIn(Antenna_EarthStation.BuiltIn.typAntenna.AP8_DEFAULT, es.CoAntenna.GainMax)
            Return objDefault.Gain(offaxisAngle)
        Catch ex As Antenna_EarthStationException
            OnErrorOccurred(New InterfaceDataEventArgs(es, "Unable to retrieve earth station off axis gain through the default pattern, error code: " & ex.Message & ", so this case has been ignored."))
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Picks the victim uplink grid point with the lowest gain minus free-space loss, the weakest
    ''' wanted carrier at the satellite. With point A at −2 gain and 200 loss (−202) and point B at
    ''' −5 and 199 (−204), B is chosen; ties keep the earlier point. Reaching here needs a group
    ''' service area number, which Retrieve_ESGrid already required.
    ''' </summary>
    Private Function Retrieve_UplinkWantedESLocation(geoAngle As Single, freq As Single, vGroup As cGroupData, grid As DataCache.ESGrid) As DataCache.WorstLocationUplinkVictim
        If Me.Data Is Nothing Then Me.Data = New DataCache
        Dim obj As DataCache.WorstLocationUplinkVictim = Me.Data.lstWorstLocationUplinkVictim.Find(freq, vGroup.Parent, vGroup.SANumber.Value)
        If obj Is Nothing Then
            Dim minISL As Double? = Nothing
            Dim minISLPoint As Integer? = Nothing
            For intCount As Integer = 0 To grid.grid.Count - 1
                Dim pathLength As Single = CommonRoutines.DistanceEStoSat(vGroup.Parent.Parent.OrbitalPosition.Value, grid.grid(intCount))
                Dim fspl As Single = CommonRoutines.FreeSpaceLoss(freq, pathLength)
                Dim vRxG As Single = grid.gain(intCount) - fspl
                If minISL Is Nothing OrElse vRxG < minISL.Value Then
                    minISL = vRxG
                    minISLPoint = intCount
                End If
                ct.ThrowIfCancellationRequested()
            Next
            obj = New DataCache.WorstLocationUplinkVictim(freq, vGroup.Parent, vGroup.SANumber.Value, minISLPoint)
            Me.Data.lstWorstLocationUplinkVictim.Add(obj)
        End If
        Return obj
    End Function
    ''' <summary>
    ''' Picks the interferer uplink grid point where victim satellite gain plus the interferer
    ''' station's off-axis transmit gain minus free-space loss is highest: −1 + 20 − 205 = −186
    ''' against −4 + 32 − 206 = −178 selects the second point. If any point gives no off-axis gain
    ''' the scan stops there and the best of the points already scanned, possibly none, is cached.
    ''' </summary>
    Private Function Retrieve_UplinkInterfererESLocation(geoAngle As Single, freq As Single, iES As cAssociatedEarthStationData, vGroup As cGroupData, grid As DataCache.ESGrid) As DataCache.WorstLocationUplinkInterferer
        If Me.Data Is Nothing Then Me.Data = New DataCache
        Dim obj As DataCache.WorstLocationUplinkInterferer = Me.Data.lstWorstLocationUplinkInterferer.Find(freq, iES, vGroup.Parent, iES.Parent.SANumber.Value)
        If obj Is Nothing Then
            Dim minISL As Single? = Nothing
            Dim minISLPoint As Integer? = Nothing
            For intCount As Integer = 0 To grid.grid.Count - 1
                Dim iESPathLength As Single = CommonRoutines.DistanceEStoSat(iES.Parent.Parent.Parent.OrbitalPosition.Value, grid.grid(intCount))
                Dim iPathLength As Single = CommonRoutines.DistanceEStoSat(vGroup.Parent.Parent.OrbitalPosition.Value, grid.grid(intCount))
                Dim GammaAngle As Single = CommonRoutines.TopocentricAngle(iESPathLength, iPathLength, geoAngle)
                Dim iFSL As Single = CommonRoutines.FreeSpaceLoss(freq, iPathLength)
                Dim transmitGain As Single? = Retrieve_OffAxisGain(iES, GammaAngle) 'RA 12e
                If transmitGain Is Nothing Then Exit For
                Dim vTI As Single = grid.gain(intCount) + transmitGain.Value - iFSL
                If minISL Is Nothing OrElse vTI > minISL.Value Then
                    minISL = vTI
                    minISLPoint = intCount
                End If
                ct.ThrowIfCancellationRequested()
            Next
            obj = New DataCache.WorstLocationUplinkInterferer(freq, iES, vGroup.Parent, iES.Parent.SANumber.Value, minISLPoint)
            Me.Data.lstWorstLocationUplinkInterferer.Add(obj)
        End If
        Return obj
    End Function
    ''' <summary>
    ''' Finds two downlink worst points in one pass and caches them under all seven result types. At
    ''' each point the wanted level is victim gain minus its loss and the interference level is
    ''' interferer gain plus off-axis gain minus its loss; the isolation is their difference. The
    ''' lowest isolation serves the margin and the four C/I-style types, the highest interference
    ''' the two I/N types. Points without an off-axis gain are skipped.
    ''' </summary>
    Private Function Retrieve_DownlinkESLocation(geoAngle As Single, freq As Single, vES As cAssociatedEarthStationData, iGroup As cGroupData, resType As enumResultType, grid As DataCache.ESGrid) As DataCache.WorstLocationDownlink
        If Me.Data Is Nothing Then Me.Data = New DataCache
        Dim obj As DataCache.WorstLocationDownlink = Me.Data.lstWorstLocationDownlink.Find(freq, vES, vES.Parent.Parent, vES.Parent.SANumber.Value, iGroup.Parent, resType)
        If obj Is Nothing Then
            Dim minISL As Double? = Nothing
            Dim minISLPoint As Integer? = Nothing
            Dim minIoverN As Double? = Nothing
            Dim minIoverNPoint As Integer? = Nothing
            For intCount As Integer = 0 To grid.grid.Count - 1
                Dim C As Single = grid.gain(intCount)
                Dim I As Single = grid.gain2(intCount)
                Dim vESPathLength As Single = CommonRoutines.DistanceEStoSat(vES.Parent.Parent.Parent.OrbitalPosition.Value, grid.grid(intCount))
                Dim iESPathLength As Single = CommonRoutines.DistanceEStoSat(iGroup.Parent.Parent.OrbitalPosition.Value, grid.grid(intCount))
                Dim GammaAngle As Single = CommonRoutines.TopocentricAngle(vESPathLength, iESPathLength, geoAngle)
                Dim vFSL As Single = CommonRoutines.FreeSpaceLoss(freq, vESPathLength)
                Dim iFSL As Single = CommonRoutines.FreeSpaceLoss(freq, iESPathLength)
                Dim GrIS As Single? = Retrieve_OffAxisGain(vES, GammaAngle)
                If GrIS IsNot Nothing Then
                    ' Worked example: gain −3, loss 205, interferer −10, off-axis 15, loss 206
                    ' gives −208 − (−201) = −7; a second point at −1 and 205 with −2, 10 and 206
                    ' gives −206 − (−198) = −8, so the second point has the lowest isolation and,
                    ' with −198 above −201, also the strongest interference.
                    Dim vISL As Single = C - vFSL - (I + GrIS.Value - iFSL)
                    If minISL Is Nothing OrElse vISL < minISL.Value Then
                        minISL = vISL
                        minISLPoint = intCount
                    End If
                    Dim IoverN As Single = I + GrIS.Value - iFSL
                    ' The interference tracker keeps the greater value, so it ends on the point of
                    ' strongest interference.
                    If minIoverN Is Nothing OrElse IoverN > minIoverN.Value Then
                        minIoverN = IoverN
                        minIoverNPoint = intCount
                    End If
                End If
                ct.ThrowIfCancellationRequested()
            Next
            ' All seven types are stored together, so a later run with a different result type
            ' finds its point without another scan.
            Me.Data.lstWorstLocationDownlink.Add(New DataCache.WorstLocationDownlink(freq, vES, vES.Parent.Parent, vES.Parent.SANumber.Value, iGroup.Parent, minISLPoint, enumResultType.typMargin))
            Me.Data.lstWorstLocationDownlink.Add(New DataCache.WorstLocationDownlink(freq, vES, vES.Parent.Parent, vES.Parent.SANumber.Value, iGroup.Parent, minISLPoint, enumResultType.typCI))
            Me.Data.lstWorstLocationDownlink.Add(New DataCache.WorstLocationDownlink(freq, vES, vES.Parent.Parent, vES.Parent.SANumber.Value, iGroup.Parent, minISLPoint, enumResultType.typC0I0))
            Me.Data.lstWorstLocationDownlink.Add(New DataCache.WorstLocationDownlink(freq, vES, vES.Parent.Parent, vES.Parent.SANumber.Value, iGroup.Parent, minISLPoint, enumResultType.typCNI))
            Me.Data.lstWorstLocationDownlink.Add(New DataCache.WorstLocationDownlink(freq, vES, vES.Parent.Parent, vES.Parent.SANumber.Value, iGroup.Parent, minISLPoint, enumResultType.typC0N0I0))
            Me.Data.lstWorstLocationDownlink.Add(New DataCache.WorstLocationDownlink(freq, vES, vES.Parent.Parent, vES.Parent.SANumber.Value, iGroup.Parent, minIoverNPoint, enumResultType.typIN))
            Me.Data.lstWorstLocationDownlink.Add(New DataCache.WorstLocationDownlink(freq, vES, vES.Parent.Parent, vES.Parent.SANumber.Value, iGroup.Parent, minIoverNPoint, enumResultType.typI0N0))
        End If
        ' Looked up again after the adds, so the same key returns the entry for the requested type
        ' whether it was computed now or earlier.
        Return Me.Data.lstWorstLocationDownlink.Find(freq, vES, vES.Parent.Parent, vES.Parent.SANumber.Value, iGroup.Parent, resType)
    End Function
    ''' <summary>
    ''' Victim power is the filed minimum when present, else the maximum; callers have already
    ''' checked MaxPower, and the interferer side always takes the maximum.
    ''' </summary>
    Public Shared Function RetrieveVictimPower(emiss As cEmissionData) As Single
        If emiss.MinPower IsNot Nothing Then Return emiss.MinPower.Value 'RA 8.18 a
        Return emiss.MaxPower.Value 'RA 8.18 a
    End Function
    Public Shared Function RetrieveInterfererPower(emiss As cEmissionData) As Single
        Return emiss.MaxPower.Value 'RA 8.17
    End Function
    ''' <summary>
    ''' Victim PSD uses the minimum when filed; both branches apply the same bandwidth rescaling.
    ''' </summary>
    Public Shared Function RetrieveVictimPSD(notice As cNoticeData, group As cGroupData, emiss As cEmissionData) As Single
        If emiss.MinPSD IsNot Nothing Then
            Return CalculateMinPSD(notice, group, emiss)
        Else
            Return CalculateMaxPSD(notice, group, emiss)
        End If
    End Function
    Public Shared Function RetrieveInterfererPSD(notice As cNoticeData, group As cGroupData, emiss As cEmissionData) As Single
        Return CalculateMaxPSD(notice, group, emiss)
    End Function
    ''' <summary>
    ''' Under the older power rules the maximum PSD is rescaled to the necessary bandwidth when that
    ''' bandwidth is below a threshold. Groups wholly at or above 15000 MHz use a 60 dB reference
    ''' term and a threshold of 1000: PSD −40 with bandwidth 100 gives −40 + 60 − 50 = −30. Groups
    ''' wholly below 15000 MHz use 4000 and a threshold of 4: bandwidth 2 gives −40 + 36.0 − 33.0 =
    ''' −37.0. Groups straddling 15000, and filings outside the older rules, keep the filed value.
    ''' </summary>
    Public Shared Function CalculateMaxPSD(notice As cNoticeData, group As cGroupData, emiss As cEmissionData) As Single 'RA 8.17(e)
        If WRC12OldPowerRulesApply(notice, group) Then
            If emiss.NecessaryBandwidth IsNot Nothing Then
                If group.Freq.Minimum(Frequency.enumType.MHz) >= 15000 Then
                    If emiss.NecessaryBandwidth < 1000 Then
                        Return emiss.MaxPSD.Value + 10 * Math.Log10(1000 * 1000) - 10 * Math.Log10(emiss.NecessaryBandwidth.Value * 1000)
                    End If
                ElseIf group.Freq.Maximum(Frequency.enumType.MHz) < 15000 Then
                    If emiss.NecessaryBandwidth < 4 Then
                        Return emiss.MaxPSD.Value + 10 * Math.Log10(4000) - 10 * Math.Log10(emiss.NecessaryBandwidth.Value * 1000)
                    End If
                End If
            End If
        End If
        Return emiss.MaxPSD.Value
    End Function
    ''' <summary>
    ''' Same rescaling applied to the minimum PSD; called only when MinPSD is filed, since the final
    ''' line reads its Value.
    ''' </summary>
    Public Shared Function CalculateMinPSD(notice As cNoticeData, group As cGroupData, emiss As cEmissionData) As Single
        If WRC12OldPowerRulesApply(notice, group) Then
            If emiss.NecessaryBandwidth IsNot Nothing Then
                If group.Freq.Minimum(Frequency.enumType.MHz) >= 15000 Then
                    If emiss.NecessaryBandwidth < 1000 Then
                        Return emiss.MinPSD.Value + 10 * Math.Log10(1000 * 1000) - 10 * Math.Log10(emiss.NecessaryBandwidth.Value * 1000)
                    End If
                ElseIf group.Freq.Maximum(Frequency.enumType.MHz) < 15000 Then
                    If emiss.NecessaryBandwidth < 4 Then
                        Return emiss.MinPSD.Value + 10 * Math.Log10(4000) - 10 * Math.Log10(emiss.NecessaryBandwidth.Value * 1000)
                    End If
                End If
            End If
        End If
        Return emiss.MinPSD.Value
    End Function
    ''' <summary>
    ''' True for notification reasons B, C, P or N when the group has a regulatory receipt date
    ''' before the fixed cutoff; a missing date or any other reason gives False.
    ''' </summary>
    Private Shared Function WRC12OldPowerRulesApply(notice As cNoticeData, group As cGroupData) As Boolean
        Select Case notice.NotificationReason
            Case FilingData.NoticeData.typNotificationReason.B, FilingData.NoticeData.typNotificationReason.C, FilingData.NoticeData.typNotificationReason.P
                If group.RegulatoryDateReceipt IsNot Nothing AndAlso group.RegulatoryDateReceipt.Value < #1/1/2013# Then Return True
            Case FilingData.NoticeData.typNotificationReason.N
                If group.RegulatoryDateReceipt IsNot Nothing AndAlso group.RegulatoryDateReceipt.Value < #1/1/2013# Then Return True
        End Select
        Return False
    End Function
#End Region
    ''' <summary>
    ''' Carries one result to the result events; handlers cast Result to ResultDownlink,
    ''' ResultUplink or ResultBI according to which event fired.
    ''' </summary>
    <Serializable> _
    Public Class ResultEventArgs
        Inherits EventArgs
        Public Property Result As ResultOutput
        Public Sub New(_result As ResultOutput)
            Me.Result = _result
        End Sub
    End Class
    ''' <summary>
    ''' Filled by the constraint Apply methods; nw is raised through MessageOccurred, Warnings
    ''' through WarningOccurred and Errors through ErrorOccurred, and any error suppresses the
    ''' result event.
    ''' </summary>
    <Serializable> _
    Public Class Messages
        Public nw As New List(Of InterfaceDataEventArgs)
        Public Warnings As New List(Of InterfaceDataEventArgs)
        Public Errors As New List(Of InterfaceDataEventArgs)
    End Class
    ''' <summary>
    ''' Link-budget inputs and derived figures for one emission pair. Powers, gains and losses are
    ''' combined by plain addition and subtraction, and noise is 10·log10 of k times temperature and
    ''' bandwidth, so the fields are used as decibel values. Optional fields left Nothing mean the
    ''' computed value is used; when set, they override or adjust it.
    ''' </summary>
    <Serializable> _
    Public Class Result
        ''' <summary>
        ''' Boltzmann's constant in joules per kelvin; Clone leaves it to this initializer rather
        ''' than copying it.
        ''' </summary>
        Public k As Double = 1.38E-23
        Public vPower As Single
        Public vPSD As Single
        Public vCN As Single?
        Public vEmissionType As FilingData.EmissionData.typCarrier
        Public vNecessaryBandwidth As Single
        Public vNoise As Single
        Public vTransmitGain As Single
        Public vReceiveGain As Single
        Public vPathLength As Single
        Public vFSL As Single
        Public iPower As Single
        Public iPSD As Single
        Public iEmissionType As FilingData.EmissionData.typCarrier
        Public iNecessaryBandwidth As Single
        Public iTransmitGain As Single
        Public iReceiveGain As Single
        Public iPathLength As Single
        Public iFSL As Single
        Public OverlapBW As Single? = Nothing
        ''' <summary>
        ''' When set, added to both C/I ratios and subtracted from both I/N ratios.
        ''' </summary>
        Public AdditionalIsolation As Single? = Nothing 'RA 9.39 b
        Public ESOffAxisAngle As Single
        ''' <summary>
        ''' When set, replaces the carrier-type-based adjustment in IoverN and CoverI.
        ''' </summary>
        Public BWAdjustmentFactor As Single? = Nothing 'RA Attachment 2 Section 1
        ''' <summary>
        ''' RequiredCI overrides the computed criterion outright; RequiredCICap only lowers it when
        ''' the computed value exceeds the cap.
        ''' </summary>
        Public RequiredCI As Single? = Nothing 'RA Attachment 2 Section 1
        Public RequiredCICap As Single? = Nothing 'RA Attachment 2 Section 1 (a) (iv)
        ''' <summary>
        ''' Every field copied is a value type or nullable, so the copy is independent of the
        ''' original.
        ''' </summary>
        Public Function Clone() As Result
            Return New Result With {.vPower = Me.vPower,
                                    .vPSD = Me.vPSD, .vCN = Me.vCN, .vEmissionType = Me.vEmissionType,
                                    .vNecessaryBandwidth = Me.vNecessaryBandwidth, .vNoise = Me.vNoise,
                                    .iPower = Me.iPower, .iPSD = Me.iPSD,
                                    .iEmissionType = Me.iEmissionType,
                                    .iNecessaryBandwidth = Me.iNecessaryBandwidth, .vTransmitGain = Me.vTransmitGain,
                                    .vReceiveGain = Me.vReceiveGain, .vPathLength = Me.vPathLength, .vFSL = Me.vFSL,
                                    .iTransmitGain = Me.iTransmitGain, .iReceiveGain = Me.iReceiveGain,
                                    .iPathLength = Me.iPathLength, .iFSL = Me.iFSL, .OverlapBW = Me.OverlapBW, .AdditionalIsolation = Me.AdditionalIsolation,
                                    .ESOffAxisAngle = Me.ESOffAxisAngle, .BWAdjustmentFactor = Me.BWAdjustmentFactor, .RequiredCI = Me.RequiredCI, .RequiredCICap = Me.RequiredCICap}
        End Function
        ''' <summary>
        ''' For example power 10, transmit gain 50, receive gain 40 and loss 200 give 10 + 50 + 40 −
        ''' 200 = −100.
        ''' </summary>
        Public ReadOnly Property C As Single
            Get
                Return vPower + vTransmitGain + vReceiveGain - vFSL ' RA Eq 2
            End Get
        End Property
        Public ReadOnly Property C0 As Single
            Get
                Return vPSD + vTransmitGain + vReceiveGain - vFSL 'RA Eq 11
            End Get
        End Property
        ''' <summary>
        ''' Noise power from k·T·B with the bandwidth multiplied by 1000; T = 500 and bandwidth 1000
        ''' give 10·log10(6.9e−15) ≈ −141.6.
        ''' </summary>
        Public ReadOnly Property N As Single
            Get
                Return 10 * Math.Log10(k * vNoise * vNecessaryBandwidth * 1000)
            End Get
        End Property
        ''' <summary>
        ''' Noise density from k·T alone; T = 500 gives 10·log10(6.9e−21) ≈ −201.6.
        ''' </summary>
        Public ReadOnly Property N0 As Single
            Get
                Return 10 * Math.Log10(k * vNoise)
            End Get
        End Property
        Public ReadOnly Property I As Single
            Get
                Return iPower + iTransmitGain + iReceiveGain - iFSL
            End Get
        End Property
        Public ReadOnly Property I0 As Single
            Get
                Return iPSD + iTransmitGain + iReceiveGain - iFSL 'RA 7.31
            End Get
        End Property
        Public ReadOnly Property C0overN0_Calculated As Single
            Get
                Return C0 - N0
            End Get
        End Property
        Public ReadOnly Property CoverN_Calculated As Single
            Get
                Return C - N
            End Get
        End Property
        ''' <summary>
        ''' Combines C/I and C/N by power addition; two ratios of 20 give −10·log10(0.01 + 0.01) ≈
        ''' 17.0.
        ''' </summary>
        Public ReadOnly Property CoverNPlusI As Single
            Get
                Return PowerAddition(CoverI, CoverN) 'RA 8.22 b
            End Get
        End Property
        Public ReadOnly Property C0overN0PlusI0 As Single
            Get
                Return PowerAddition(C0overI0, C0overN0)
            End Get
        End Property
        ''' <summary>
        ''' The calculated C/N is capped by the filed value when one exists: 25 calculated against
        ''' 18 filed gives 18. C0overN0 applies the same cap.
        ''' </summary>
        Public ReadOnly Property CoverN As Single
            Get
                Dim val1 As Single = CoverN_Calculated
                If vCN IsNot Nothing Then
                    Dim val2 As Single = vCN.Value
                    Return Math.Min(val1, val2) 'RA 8.18 a
                Else
                    Return val1
                End If
            End Get
        End Property
        Public ReadOnly Property C0overN0 As Single
            Get
                Dim val1 As Single = C0overN0_Calculated
                If vCN IsNot Nothing Then
                    Dim val2 As Single = vCN.Value
                    Return Math.Min(val1, val2) 'RA 8.18 a
                Else
                    Return val1
                End If
            End Get
        End Property
        Public ReadOnly Property I0overN0_Basic As Single
            Get
                Return I0 - N0
            End Get
        End Property 'RA 8.22 d
        ''' <summary>
        ''' Isolation, when set, lowers the interference-to-noise density ratio by its full amount.
        ''' </summary>
        Public ReadOnly Property I0overN0 As Single
            Get
                If AdditionalIsolation IsNot Nothing Then
                    Return I0overN0_Basic - AdditionalIsolation.Value 'RA 8.20 g
                End If
                Return I0overN0_Basic
            End Get
        End Property
        ''' <summary>
        ''' Converts I0/N0 to a percentage: −10 gives 10 and −20 gives 1.
        ''' </summary>
        Public ReadOnly Property DToverT As Single
            Get
                Return 10 ^ (I0overN0 / 10) * 100 'R1.164, depending on value
            End Get
        End Property
        Public ReadOnly Property IoverN_Basic As Single
            Get
                Return I - N
            End Get
        End Property
        ''' <summary>
        ''' Adds the bandwidth adjustment, then removes any isolation.
        ''' </summary>
        Public ReadOnly Property IoverN As Single
            Get
                If AdditionalIsolation IsNot Nothing Then
                    Return IoverN_Basic + BandwidthAdjustmentFactor - AdditionalIsolation.Value 'RA 8.20 g
                End If
                Return IoverN_Basic + BandwidthAdjustmentFactor
            End Get
        End Property
        Public ReadOnly Property C0overI0_Basic As Single
            Get
                Return C0 - I0
            End Get
        End Property
        ''' <summary>
        ''' Only the isolation adjusts the density ratio; the bandwidth factor is not used here.
        ''' </summary>
        Public ReadOnly Property C0overI0 As Single
            Get
                If AdditionalIsolation IsNot Nothing Then
                    Return C0overI0_Basic + AdditionalIsolation.Value
                End If
                Return C0overI0_Basic
            End Get
        End Property
        Public ReadOnly Property CoverI_Basic As Single
            Get
                Return C - I 'RA 8.19 (e)
            End Get
        End Property
        Public ReadOnly Property CoverI As Single
            Get
                If AdditionalIsolation IsNot Nothing Then
                    Return CoverI_Basic - BandwidthAdjustmentFactor + AdditionalIsolation.Value 'RA 8.20 g
                End If
                Return CoverI_Basic - BandwidthAdjustmentFactor
            End Get
        End Property
        Public ReadOnly Property BandwidthAdjustmentFactor_Calculated As Single
            Get
                Return GetAdjustmentFactor()
            End Get
        End Property
        Public ReadOnly Property BandwidthAdjustmentFactor As Single
            Get
                If BWAdjustmentFactor IsNot Nothing Then
                    Return BWAdjustmentFactor.Value
                End If
                Return BandwidthAdjustmentFactor_Calculated
            End Get
        End Property
        Public ReadOnly Property CIRequired_Calculated As Single
            Get
                Return ProtectionCriteria()
            End Get
        End Property
        ''' <summary>
        ''' A fixed RequiredCI wins; otherwise the cap, when set, takes the lower of itself and the
        ''' computed value, so computed 30 with cap 26 gives 26.
        ''' </summary>
        Public ReadOnly Property CIRequired As Single
            Get
                If RequiredCI IsNot Nothing Then
                    Return RequiredCI.Value
                End If
                If RequiredCICap IsNot Nothing Then
                    Return Math.Min(RequiredCICap.Value, CIRequired_Calculated)
                End If
                Return CIRequired_Calculated
            End Get
        End Property
        ''' <summary>
        ''' Positive when C/I exceeds the requirement: C/I 24 against a requirement of 20 gives 4.
        ''' </summary>
        Public ReadOnly Property Margin As Single
            Get
                Return CoverI - CIRequired
            End Get
        End Property
        ''' <summary>
        ''' Required C/I by victim and interferer carrier type, mostly as the capped C/N plus a
        ''' fixed step. Each of the four carrier types is handled on both sides, so the exception is
        ''' reached only for another carrier value, and it surfaces wherever CIRequired or Margin is
        ''' read.
        ''' </summary>
        Private Function ProtectionCriteria() As Single 'RA Attachment 2 Section 1 (c)
            Dim obj As Single = CoverN
            Select Case vEmissionType
                Case FilingData.EmissionData.typCarrier.Digital
                    Select Case iEmissionType
                        Case FilingData.EmissionData.typCarrier.Analogue, FilingData.EmissionData.typCarrier.Other
                            ' vBW holds the victim's necessary bandwidth. With 2000 the
                            ' requirement is C/N + 5.5 + 3.5·log10(2) ≈ C/N + 6.55. When vBW is
                            ' wider than the interferer's equivalent bandwidth, the requirement is
                            ' C/N + 12.2.
                            Dim vBW As Single = vNecessaryBandwidth
                            Dim iEBW As Single = FilingData.EmissionData.EquivalentBandwidth(iPower, iPSD)
                            If vBW <= iEBW Then
                                Return obj + 5.5 + 3.5 * Math.Log10(vBW / 1000)
                            Else
                                Return obj + 12.2
                            End If
                        ' A digital or FM-TV interferer needs 12.2 above C/N; C/N 15 gives 27.2.
                        Case FilingData.EmissionData.typCarrier.Digital, FilingData.EmissionData.typCarrier.TVFM
                            Return obj + 12.2
                    End Select
                Case FilingData.EmissionData.typCarrier.TVFM
                    ' An FM-TV victim needs 14 above C/N whatever the interferer.
                    Return obj + 14
                Case FilingData.EmissionData.typCarrier.Analogue 'RA Attachment 2 Section 1 (c) (ii)
                    Select Case iEmissionType
                        Case FilingData.EmissionData.typCarrier.Analogue, FilingData.EmissionData.typCarrier.Other
                            Dim vBW As Single = vNecessaryBandwidth
                            ' Against an analogue or other interferer this value does not use C/N:
                            ' a victim bandwidth of 2000 gives 11.4 + 2·log10(2) ≈ 12.0.
                            Return 11.4 + 2 * Math.Log10(vBW / 1000)
                        Case FilingData.EmissionData.typCarrier.Digital, FilingData.EmissionData.typCarrier.TVFM
                            Return obj + 12.2
                    End Select
                Case FilingData.EmissionData.typCarrier.Other
                    Select Case iEmissionType
                        Case FilingData.EmissionData.typCarrier.Analogue, FilingData.EmissionData.typCarrier.Other
                            Dim vBW As Single = vNecessaryBandwidth
                            Return 11.4 + 2 * Math.Log10(vBW / 1000)
                        Case FilingData.EmissionData.typCarrier.Digital, FilingData.EmissionData.typCarrier.TVFM
                            ' An other-type victim against a digital or FM-TV interferer needs 14
                            ' above C/N.
                            Return obj + 14
                    End Select
            End Select
            Throw New Exception("Unknown carrier types found")
        End Function
        ''' <summary>
        ''' Chooses the bandwidth adjustment by interferer type: an FM-TV interferer against a
        ''' non-FM-TV victim uses the FM-TV rule, every other combination the digital rule. A
        ''' carrier type outside the four, or an FM-TV interferer with such a victim, throws.
        ''' </summary>
        Private Function GetAdjustmentFactor() As Single
            Select Case iEmissionType
                Case FilingData.EmissionData.typCarrier.Digital
                    Return AdjustmentFactor_Digital()
                Case FilingData.EmissionData.typCarrier.TVFM
                    Select Case vEmissionType 'RA 8.22
                        Case FilingData.EmissionData.typCarrier.Analogue, FilingData.EmissionData.typCarrier.Digital, FilingData.EmissionData.typCarrier.Other
                            Return AdjustmentFactor_FMTV()
                        Case FilingData.EmissionData.typCarrier.TVFM
                            Return AdjustmentFactor_Digital() 'RA 8.22 a
                    End Select
                Case FilingData.EmissionData.typCarrier.Analogue, FilingData.EmissionData.typCarrier.Other
                    Return AdjustmentFactor_Digital()
            End Select
            Throw New Exception("Unknown carrier types found.")
        End Function
        ''' <summary>
        ''' Three cases. A victim wider than the interferer's necessary bandwidth gives a positive
        ''' factor, so 2000 against 500 gives 10·log10(4) ≈ 6.0. A victim between the interferer's
        ''' equivalent and necessary bandwidths gives 0. Otherwise the factor is zero or negative:
        ''' 500 against necessary and equivalent bandwidths of 1000 gives ≈ −3.0.
        ''' </summary>
        Private Function AdjustmentFactor_Digital() As Single
            Dim vBW As Single = vNecessaryBandwidth
            ' Equivalent bandwidth derived from the interferer's power and PSD by the filing
            ' library.
            Dim iEBW As Single = FilingData.EmissionData.EquivalentBandwidth(iPower, iPSD)
            If vBW > Me.iNecessaryBandwidth Then
                Return 10 * Math.Log10(vBW / Me.iNecessaryBandwidth)
            ElseIf vBW > iEBW Then
                Return 0
            Else
                Return 10 * Math.Log10(vBW / iEBW)
            End If
        End Function
        ''' <summary>
        ''' The first two cases both use the ratio to the interferer's necessary bandwidth, so a
        ''' victim of 800 against 1000 necessary and 600 equivalent gives 10·log10(0.8) ≈ −0.97; a
        ''' victim no wider than the equivalent bandwidth gives 0.
        ''' </summary>
        Private Function AdjustmentFactor_FMTV() As Single
            Dim vBW As Single = vNecessaryBandwidth
            Dim iEBW As Single = FilingData.EmissionData.EquivalentBandwidth(iPower, iPSD)
            If vBW > Me.iNecessaryBandwidth Then
                Return 10 * Math.Log10(vBW / Me.iNecessaryBandwidth)
            ElseIf vBW > iEBW Then
                Return 10 * Math.Log10(vBW / Me.iNecessaryBandwidth)
            Else
                Return 0
            End If
        End Function
        ''' <summary>
        ''' Adds ratios given in decibels as reciprocal linear powers, so the result is lower than
        ''' the smallest input; with no arguments the sum is zero and the result is positive
        ''' infinity.
        ''' </summary>
        Private Function PowerAddition(ParamArray val() As Single) As Single
            Dim dblSum As Double
            For Each obj As Single In val
                dblSum += 10 ^ (-obj / 10)
            Next
            Return -10 * Math.Log10(dblSum)
        End Function
    End Class
    ''' <summary>
    ''' Downlink result record: victim station and location, the emission pair, the assignment
    ''' overlap and the constraints that applied. Clone copies the filing objects and rebuilds their
    ''' parent chains so the copy owns its group, beam and notice on each side, but it shares the
    ''' same Result object with the original.
    ''' </summary>
    <Serializable> _
    Public Class ResultDownlink
        Implements ResultOutput
        Public vES As cAssociatedEarthStationData
        Public vESLocation As PointF?
        Public vEmiss As cEmissionData
        Public iEmiss As cEmissionData
        Public freq As AssignmentOverlapData
        Public objConstraints As Constraints
        Public Property Result As Result Implements ResultOutput.Result
        Public Property AssumptionUseESInterpolation As Boolean
        ''' <summary>
        ''' Parameterless constructor used by Clone before it fills the fields.
        ''' </summary>
        Public Sub New()

        End Sub
        Public Sub New(_vES As cAssociatedEarthStationData, _vESLocation As PointF?, _vEmiss As cEmissionData, _iEmiss As cEmissionData, _freq As AssignmentOverlapData, _result As Result, _objConstraints As Constraints, _AssumptionUseESInterpolation As Boolean)
            Me.vES = _vES
            Me.vESLocation = _vESLocation
            Me.vEmiss = _vEmiss
            Me.iEmiss = _iEmiss
            Me.freq = _freq
            Me.Result = _result
            Me.objConstraints = _objConstraints
            Me.AssumptionUseESInterpolation = _AssumptionUseESInterpolation
        End Sub
        Public Function Clone() As ResultOutput Implements ResultOutput.Clone
            Dim obj As New ResultDownlink
            With obj
                .vES = Me.vES.Clone
                .vEmiss = Me.vEmiss.Clone
                Dim group As cGroupData = Me.vES.Parent.Clone
                Dim beam As cBeamData = Me.vES.Parent.Parent.Clone
                Dim notice As cNoticeData = Me.vES.Parent.Parent.Parent.Clone
                .vES.Parent = group
                .vEmiss.Parent = group
                group.Parent = beam
                beam.Parent = notice
                .iEmiss = Me.iEmiss.Clone
                Dim igroup As cGroupData = Me.iEmiss.Parent.Clone
                Dim ibeam As cBeamData = Me.iEmiss.Parent.Parent.Clone
                Dim inotice As cNoticeData = Me.iEmiss.Parent.Parent.Parent.Clone
                .iEmiss.Parent = igroup
                igroup.Parent = ibeam
                ibeam.Parent = inotice
                .freq = Me.freq.Clone
                .vESLocation = Me.vESLocation
                ' The Result is assigned by reference, not copied.
                .Result = Me.Result
                If Me.objConstraints IsNot Nothing Then .objConstraints = Me.objConstraints.Clone
                .AssumptionUseESInterpolation = Me.AssumptionUseESInterpolation
            End With
            Return obj
        End Function
    End Class
    ''' <summary>
    ''' Uplink result record, adding the interferer station and its location; in Clone the
    ''' interferer station and emission are re-parented to one shared copy of their group.
    ''' </summary>
    <Serializable> _
    Public Class ResultUplink
        Implements ResultOutput
        Public vES As cAssociatedEarthStationData
        Public vESLocation As PointF?
        Public vEmiss As cEmissionData
        Public iES As cAssociatedEarthStationData
        Public iESLocation As PointF?
        Public iEmiss As cEmissionData
        Public freq As AssignmentOverlapData
        Public objConstraints As Constraints
        Public Property Result As Result Implements ResultOutput.Result
        Public Property AssumptionUseESInterpolation As Boolean
        Public Sub New()

        End Sub
        Public Sub New(_vES As cAssociatedEarthStationData, _vESLocation As PointF?, _vEmiss As cEmissionData, _iES As cAssociatedEarthStationData, _iESLocation As PointF?, _iEmiss As cEmissionData, _freq As AssignmentOverlapData, _result As Result, _objConstraints As Constraints, _AssumptionUseESInterpolation As Boolean)
            Me.vES = _vES
            Me.vESLocation = _vESLocation
            Me.vEmiss = _vEmiss
            Me.iES = _iES
            Me.iESLocation = _iESLocation
            Me.iEmiss = _iEmiss
            Me.freq = _freq
            Me.Result = _result
            Me.objConstraints = _objConstraints
            Me.AssumptionUseESInterpolation = _AssumptionUseESInterpolation
        End Sub
        Public Function Clone() As ResultOutput Implements ResultOutput.Clone
            Dim obj As New ResultUplink
            With obj
                .vES = Me.vES.Clone
                .vEmiss = Me.vEmiss.Clone
                Dim group As cGroupData = Me.vES.Parent.Clone
                Dim beam As cBeamData = Me.vES.Parent.Parent.Clone
                Dim notice As cNoticeData = Me.vES.Parent.Parent.Parent.Clone
                .vES.Parent = group
                .vEmiss.Parent = group
                group.Parent = beam
                beam.Parent = notice
                .iES = Me.iES.Clone
                .iEmiss = Me.iEmiss.Clone
                Dim igroup As cGroupData = Me.iEmiss.Parent.Clone
                Dim ibeam As cBeamData = Me.iEmiss.Parent.Parent.Clone
                Dim inotice As cNoticeData = Me.iEmiss.Parent.Parent.Parent.Clone
                .iES.Parent = igroup
                .iEmiss.Parent = igroup
                igroup.Parent = ibeam
                ibeam.Parent = inotice
                .freq = Me.freq.Clone
                .vESLocation = Me.vESLocation
                .iESLocation = Me.iESLocation
                .Result = Me.Result
                If Me.objConstraints IsNot Nothing Then .objConstraints = Me.objConstraints.Clone
                .AssumptionUseESInterpolation = Me.AssumptionUseESInterpolation
            End With
            Return obj
        End Function
    End Class
    ''' <summary>
    ''' Bidirectional result record, shaped like the downlink one without the interpolation flag;
    ''' Clone follows the same copy and re-parent pattern.
    ''' </summary>
    <Serializable> _
    Public Class ResultBI
        Implements ResultOutput
        Public vES As cAssociatedEarthStationData
        Public vESLocation As PointF?
        Public vEmiss As cEmissionData
        Public iEmiss As cEmissionData
        Public freq As AssignmentOverlapData
        Public objConstraints As Constraints
        Public Property Result As Result Implements ResultOutput.Result
        Public Sub New()

        End Sub
        Public Sub New(_vES As cAssociatedEarthStationData, _vESLocation As PointF?, _vEmiss As cEmissionData, _iEmiss As cEmissionData, _freq As AssignmentOverlapData, _result As Result, _objConstraints As Constraints)
            Me.vES = _vES
            Me.vESLocation = _vESLocation
            Me.vEmiss = _vEmiss
            Me.iEmiss = _iEmiss
            Me.freq = _freq
            Me.Result = _result
            Me.objConstraints = _objConstraints
        End Sub
        Public Function Clone() As ResultOutput Implements ResultOutput.Clone
            Dim obj As New ResultBI
            With obj
                .vES = Me.vES.Clone
                .vEmiss = Me.vEmiss.Clone
                Dim group As cGroupData = Me.vES.Parent.Clone
                Dim beam As cBeamData = Me.vES.Parent.Parent.Clone
                Dim notice As cNoticeData = Me.vES.Parent.Parent.Parent.Clone
                .vES.Parent = group
                .vEmiss.Parent = group
                group.Parent = beam
                beam.Parent = notice
                .iEmiss = Me.iEmiss.Clone
                Dim igroup As cGroupData = Me.iEmiss.Parent.Clone
                Dim ibeam As cBeamData = Me.iEmiss.Parent.Parent.Clone
                Dim inotice As cNoticeData = Me.iEmiss.Parent.Parent.Parent.Clone
                .iEmiss.Parent = igroup
                igroup.Parent = ibeam
                ibeam.Parent = inotice
                .freq = Me.freq.Clone
                .vESLocation = Me.vESLocation
                .Result = Me.Result
                If Me.objConstraints IsNot Nothing Then .objConstraints = Me.objConstraints.Clone
            End With
            Return obj
        End Function
    End Class
    ''' <summary>
    ''' Common shape of the three result records, letting PerformCalculation and the event arguments
    ''' carry any of them.
    ''' </summary>
    Public Interface ResultOutput
        Property Result As Result
        Function Clone() As ResultOutput
    End Interface
    ''' <summary>
    ''' Lists searched linearly by reference identity; they only grow, so lookups slow as a long
    ''' session adds entries, until ClearCache starts afresh.
    ''' </summary>
    <Serializable> _
    Public Class DataCache
        Public lstESGrid As New ESGridList
        Public lstWorstLocationUplinkInterferer As New WorstLocationUplinkInterfererList
        Public lstWorstLocationUplinkVictim As New WorstLocationUplinkVictimList
        Public lstWorstLocationDownlink As New WorstLocationDownlinkList 'RA 12e
        Public lstESPoint As New ESPointList
        Public lstESLookup As New CommonDataCache.ESLookupGainList
        Public lstESInterpolate As New CommonDataCache.ESInterpolateGainList
        Public lstAGGSOCached As New AGGSOCachedGainList 'RA 12e
        <Serializable> _
        Public Class ESGridList
            Inherits List(Of ESGrid)
            Public Overloads Function Find(SA As interfaceSpaceStationSA, cBeam As cBeamData) As ESGrid
                For Each obj As ESGrid In Me
                    If obj.cBeam Is cBeam AndAlso obj.SA Is SA Then Return obj
                Next
                Return Nothing
            End Function
            Public Overloads Function Find(SA As interfaceSpaceStationSA, cBeam As cBeamData, cBeam2 As cBeamData) As ESGrid
                For Each obj As ESGrid In Me
                    If obj.cBeam Is cBeam AndAlso obj.cBeam2 Is cBeam2 AndAlso obj.SA Is SA Then Return obj
                Next
                Return Nothing
            End Function
        End Class
        <Serializable> _
        Public Class ESGrid
            Public cBeam As cBeamData
            Public cBeam2 As cBeamData
            Public SA As interfaceSpaceStationSA
            Public grid As New List(Of PointF)
            Public gain As New List(Of Single)
            Public gain2 As New List(Of Single)
            ''' <summary>
            ''' Builds the grid at Options.Options.GridResolution, evaluates the beam's wanted or
            ''' interference pattern at each point, keeps points with a value, then orders them by
            ''' gain from highest to lowest.
            ''' </summary>
            Public Sub New(_SA As interfaceSpaceStationSA, _cBeam As cBeamData, blnWanted As Boolean, ct As Threading.CancellationToken)
                Me.cBeam = _cBeam
                Me.SA = _SA
                Dim lst As List(Of PointF) = SA.Grid(Options.Options.GridResolution, Nothing, True, ct)
                Dim lstGain As List(Of Single?)
                If blnWanted Then
                    lstGain = _cBeam.Diagrams.antennaCO.lstGain(Nothing, lst, typGain.Wanted, Nothing, ct)
                Else
                    lstGain = _cBeam.Diagrams.antennaCO.lstGain(Nothing, lst, typGain.Interferer, Nothing, ct)
                End If
                If lst IsNot Nothing Then
                    For intCount As Integer = 0 To lst.Count - 1
                        'Make sure it is within earth and i space
                        If lstGain(intCount) IsNot Nothing Then
                            Me.grid.Add(lst(intCount))
                            Me.gain.Add(lstGain(intCount).Value)
                        End If
                    Next
                End If
                Dim arrGrid As PointF() = Me.grid.ToArray
                Dim arrGain As Single() = Me.gain.ToArray
                ' Array.Sort orders both arrays by ascending gain and the loop below reads them
                ' backwards, so gains −3, −1, −6 end up as −1, −3, −6 with their points moved
                ' alongside.
                Array.Sort(arrGain, arrGrid)
                Me.grid.Clear()
                Me.gain.Clear()
                For intCount As Integer = arrGrid.Count - 1 To 0 Step -1
                    Me.grid.Add(arrGrid(intCount))
                    Me.gain.Add(arrGain(intCount))
                Next
            End Sub
            ''' <summary>
            ''' Two-beam grid: both patterns are evaluated on the same points and a point is kept
            ''' only when both give a value; the order of the service-area grid is kept.
            ''' </summary>
            Public Sub New(_SA As interfaceSpaceStationSA, _cBeam As cBeamData, blnWanted As Boolean, _cBeam2 As cBeamData, blnWanted2 As Boolean, ct As Threading.CancellationToken)
                Me.cBeam = _cBeam
                Me.cBeam2 = _cBeam2
                Me.SA = _SA
                Dim lst As List(Of PointF) = SA.Grid(Options.Options.GridResolution, Nothing, True, ct)
                Dim lstGain As List(Of Single?)
                Dim lstGain2 As List(Of Single?)
                If blnWanted Then
                    lstGain = _cBeam.Diagrams.antennaCO.lstGain(Nothing, lst, typGain.Wanted, Nothing, ct)
                Else
                    lstGain = _cBeam.Diagrams.antennaCO.lstGain(Nothing, lst, typGain.Interferer, Nothing, ct)
                End If
                If blnWanted2 Then
                    lstGain2 = _cBeam2.Diagrams.antennaCO.lstGain(Nothing, lst, typGain.Wanted, Nothing, ct)
                Else
                    lstGain2 = _cBeam2.Diagrams.antennaCO.lstGain(Nothing, lst, typGain.Interferer, Nothing, ct)
                End If
                If lst IsNot Nothing Then
                    For intCount As Integer = 0 To lst.Count - 1
                        'Make sure it is within earth and i space
                        If lstGain(intCount) IsNot Nothing AndAlso lstGain2(intCount) IsNot Nothing Then
                            Me.grid.Add(lst(intCount))
                            Me.gain.Add(lstGain(intCount).Value) 'Use cBeam2 gains to be subtracted from cBeam gains
                            Me.gain2.Add(lstGain2(intCount).Value)
                        End If
                    Next
                End If
            End Sub
        End Class
        <Serializable> _
        Public Class WorstLocationUplinkInterfererList
            Inherits List(Of WorstLocationUplinkInterferer)
            ''' <summary>
            ''' Exact Single comparison on frequency, so a frequency from another overlap reuses an
            ''' entry only when it compares equal.
            ''' </summary>
            Public Overloads Function Find(freq As Single, ES As cAssociatedEarthStationData, beam As cBeamData, saNumber As Integer) As WorstLocationUplinkInterferer
                For Each obj As WorstLocationUplinkInterferer In Me
                    If obj.freq = freq AndAlso obj.ES Is ES AndAlso obj.beam Is beam AndAlso obj.saNumber = saNumber Then Return obj
                Next
                Return Nothing
            End Function
        End Class
        <Serializable> _
        Public Class WorstLocationUplinkInterferer
            Public freq As Single
            Public ES As cAssociatedEarthStationData
            Public beam As cBeamData
            Public saNumber As Integer
            Public pointIndex As Integer?
            Public Sub New(_freq As Single, _ES As cAssociatedEarthStationData, _Beam As cBeamData, _saNumber As Integer, _pointIndex As Integer?)
                Me.freq = _freq
                Me.ES = _ES
                Me.beam = _Beam
                Me.saNumber = _saNumber
                Me.pointIndex = _pointIndex
            End Sub
        End Class
        <Serializable> _
        Public Class WorstLocationUplinkVictimList
            Inherits List(Of WorstLocationUplinkVictim)
            ''' <summary>
            ''' Matches only entries stored without an interferer group; entries stored with one are
            ''' reachable only through the second overload.
            ''' </summary>
            Public Overloads Function Find(freq As Single, beam As cBeamData, saNumber As Integer) As WorstLocationUplinkVictim
                For Each obj As WorstLocationUplinkVictim In Me
                    If obj.freq = freq AndAlso obj.beam Is beam AndAlso obj.saNumber = saNumber AndAlso obj.iGroup Is Nothing Then Return obj
                Next
                Return Nothing
            End Function
            Public Overloads Function Find(freq As Single, beam As cBeamData, saNumber As Integer, iGroup As cGroupData) As WorstLocationUplinkVictim
                For Each obj As WorstLocationUplinkVictim In Me
                    If obj.freq = freq AndAlso obj.beam Is beam AndAlso obj.saNumber = saNumber AndAlso obj.iGroup Is iGroup Then Return obj
                Next
                Return Nothing
            End Function
        End Class
        <Serializable> _
        Public Class WorstLocationUplinkVictim
            Public freq As Single
            Public beam As cBeamData
            Public saNumber As Integer
            Public pointIndex As Integer?
            Public iGroup As cGroupData
            Public Sub New(_freq As Single, _Beam As cBeamData, _saNumber As Integer, _pointIndex As Integer?)
                Me.freq = _freq
                Me.beam = _Beam
                Me.saNumber = _saNumber
                Me.pointIndex = _pointIndex
                Me.iGroup = Nothing
            End Sub
            Public Sub New(_freq As Single, _Beam As cBeamData, _saNumber As Integer, _iGroup As cGroupData, _pointIndex As Integer?)
                Me.freq = _freq
                Me.beam = _Beam
                Me.saNumber = _saNumber
                Me.pointIndex = _pointIndex
                Me.iGroup = _iGroup
            End Sub
        End Class
        <Serializable> _
        Public Class WorstLocationDownlinkList
            Inherits List(Of WorstLocationDownlink)
            ''' <summary>
            ''' One entry per result type is stored for each key, so resType is part of the match.
            ''' </summary>
            Public Overloads Function Find(freq As Single, es As cAssociatedEarthStationData, vbeam As cBeamData, saNumber As Integer, iBeam As cBeamData, resType As enumResultType) As WorstLocationDownlink
                For Each obj As WorstLocationDownlink In Me
                    If obj.freq = freq AndAlso obj.ES Is es AndAlso obj.vBeam Is vbeam AndAlso obj.saNumber = saNumber AndAlso obj.iBeam Is iBeam AndAlso obj.resType = resType Then Return obj
                Next
                Return Nothing
            End Function
        End Class
        <Serializable> _
        Public Class WorstLocationDownlink
            Public freq As Single
            Public ES As cAssociatedEarthStationData
            Public vBeam As cBeamData
            Public saNumber As Integer
            Public iBeam As cBeamData
            Public pointIndex As Integer?
            Public resType As enumResultType
            Public Sub New(_freq As Single, _es As cAssociatedEarthStationData, _vBeam As cBeamData, _saNumber As Integer, _iBeam As cBeamData, _pointIndex As Integer?, _resType As enumResultType)
                Me.freq = _freq
                Me.ES = _es
                Me.vBeam = _vBeam
                Me.saNumber = _saNumber
                Me.iBeam = _iBeam
                Me.pointIndex = _pointIndex
                Me.resType = _resType
            End Sub
        End Class
        <Serializable> _
        Public Class ESPointList
            Inherits List(Of ESPoint)
            Public Overloads Function Find(ES As cAssociatedEarthStationData, Beam As cBeamData) As ESPoint
                For Each obj As ESPoint In Me
                    If obj.ES Is ES AndAlso obj.Beam Is Beam Then Return obj
                Next
                Return Nothing
            End Function
        End Class
        <Serializable> _
        Public Class ESPoint
            Public ES As cAssociatedEarthStationData
            Public Beam As cBeamData
            Public gain As Single?
            ''' <summary>
            ''' Reads the co-polar pattern once at the station's location, which must be set; gain
            ''' is Nothing when the pattern gives no value there.
            ''' </summary>
            Public Sub New(_es As cAssociatedEarthStationData, cBeam As cBeamData, blnWanted As Boolean)
                ES = _es
                Beam = cBeam
                If blnWanted Then
                    gain = cBeam.Diagrams.antennaCO.Gain(Nothing, _es.Location.Value, typGain.Wanted)
                Else
                    gain = cBeam.Diagrams.antennaCO.Gain(Nothing, _es.Location.Value, typGain.Interferer)
                End If
            End Sub
        End Class
        <Serializable> _
        Public Class AGGSOCachedGainList
            Inherits List(Of AGGSOCachedGain)
            Public Overloads Function Find(beam As cBeamData) As AGGSOCachedGain
                For Each item As AGGSOCachedGain In Me
                    If item.beam Is beam Then
                        Return item
                    End If
                Next
                Return Nothing
            End Function
        End Class
        <Serializable> _
        Public Class AGGSOCachedGain
            Public beam As cBeamData
            Public cachedCustom As AGGSO_SpaceStation.Custom
            Public cachedPoints As New Dictionary(Of Single, Single)
            Public Sub New(_beam As cBeamData)
                Me.beam = _beam
            End Sub
            ''' <summary>
            ''' Returns a memoised value for the exact argument, else builds the custom AG/GSO
            ''' pattern on first need and stores its gain. A beam without an AG/GSO diagram returns
            ''' Nothing, and since that outcome is not remembered the diagram check is repeated on
            ''' every such call. A NaN argument throws.
            ''' </summary>
            Public Function CachedAGGSO(lng As Single) As Single?
                If Double.IsNaN(lng) Then Throw New Exception("Off axis angle is not a valid number")
                Dim val As Single
                If cachedPoints.TryGetValue(lng, val) Then
                    Return val
                End If
                If cachedCustom Is Nothing Then retrieveCustom()
                If cachedCustom Is Nothing Then
                    Return Nothing
                Else
                    Dim obj As Single? = Nothing
                    obj = cachedCustom.GainGSO(lng)
                    cachedPoints.Add(lng, obj.Value)
                    Return obj
                End If
            End Function
            ''' <summary>
            ''' Leaves cachedCustom Nothing when the beam has no diagrams or no AG/GSO diagram.
            ''' </summary>
            Private Sub retrieveCustom()
                If cachedCustom Is Nothing Then
                    If beam.Diagrams Is Nothing Then
                        cachedCustom = Nothing
                        Return
                    End If
                    If beam.Diagrams.aggsoCO Is Nothing Then
                        cachedCustom = Nothing
                        Return
                    End If
                    cachedCustom = beam.Diagrams.aggsoCO.ToCustom("")
                End If
            End Sub
        End Class
    End Class
    ''' <summary>
    ''' A victim assignment, the interferer assignment it overlaps and their intersection; Clone
    ''' copies all three.
    ''' </summary>
    <Serializable> _
    Public Class AssignmentOverlapData
        Public vFreq As Frequency
        Public iFreq As Frequency
        Public overlap As Frequency
        Public Sub New(_vFreq As Frequency, _iFreq As Frequency, _overlap As Frequency)
            Me.vFreq = _vFreq
            Me.iFreq = _iFreq
            Me.overlap = _overlap
        End Sub
        Public Function Clone() As AssignmentOverlapData
            Return New AssignmentOverlapData(Me.vFreq.Clone, Me.iFreq.Clone, Me.overlap.Clone)
        End Function
        <Serializable> _
        Public Class FreqOverlapDataSorterByBW
            Implements IComparer(Of AssignmentOverlapData)
            ''' <summary>
            ''' Negating the bandwidth comparison sorts widest first; equal widths fall back to the
            ''' lower start, so 20 kHz at 100 precedes 20 kHz at 150, and both precede 10 kHz.
            ''' </summary>
            Public Function Compare(x As AssignmentOverlapData, y As AssignmentOverlapData) As Integer Implements IComparer(Of AssignmentOverlapData).Compare
                Dim result As Integer = x.overlap.Bandwidth(Frequency.enumType.kHz).CompareTo(y.overlap.Bandwidth(Frequency.enumType.kHz)) * -1
                If result = 0 Then Return x.overlap.Min.CompareTo(y.overlap.Min)
                Return result
            End Function
        End Class
    End Class
    ''' <summary>
    ''' A frequency set with its tag set: −1 means inside the victim-interferer overlap, other
    ''' values index the reduced constraint list.
    ''' </summary>
    <Serializable> _
    Public Class FrequencyByConstraint
        Public Data As Frequencies
        Public lst As New HashSet(Of Integer)
        Public Sub New(obj As Frequency)
            Me.Data = New Frequencies(New List(Of Frequency) From {obj}, False)
        End Sub
        Public Sub New(obj As Frequencies)
            Me.Data = obj
        End Sub
        Public Sub AddConstraint(obj As Integer)
            Me.lst.Add(obj)
        End Sub
        Public Sub AddFrequencies(obj As Frequencies)
            Me.Data.Add(obj)
        End Sub
        Public Function Clone() As FrequencyByConstraint
            Dim obj As New FrequencyByConstraint(Me.Data)
            For Each item As Integer In Me.lst
                obj.AddConstraint(item)
            Next
            Return obj
        End Function
    End Class
    ''' <summary>
    ''' One candidate overlap with the constraints that apply to its segment.
    ''' </summary>
    <Serializable> _
    Public Class AssignmentOverlapDataByConstraint
        Public objData As AssignmentOverlapData
        Public objConstraint As Constraints
        Public Sub New(_objData As AssignmentOverlapData, _objConstraint As Constraints)
            Me.objData = _objData
            Me.objConstraint = _objConstraint
        End Sub
    End Class
    ''' <summary>
    ''' Worst downlink location criterion: the first five types share the minimum-isolation point,
    ''' while typIN and typI0N0 share the strongest-interference point.
    ''' </summary>
    Public Enum enumResultType As Byte
        typMargin 'Will determine first by margin
        typCI
        typC0I0
        typCNI
        typC0N0I0
        typIN 'Will determine first by N/I
        typI0N0
    End Enum
End Class
End Namespace
