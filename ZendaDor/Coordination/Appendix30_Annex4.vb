' Checks a wanted geostationary downlink notice under the AP30 or AP30_A_R2 plan against an
' interfering geostationary notice whose PlanID is None, group by group. It reports each
' interferer emission, earth-station point and Annex 4 limit combination where the limit is not
' passed. The public Run filters notices, beams and groups and hands each overlapping group pair
' to the private Run, which narrows the overlap to the plan's band and calls Annex4. Annex4 gets a
' list of points with gains from Retrieve_ESGridTP or Retrieve_ESGrid, which build them and store
' them in the shared DataCache held in Data. Outcomes leave only through events, and the
' cancellation token stored by the public Run is read by all later steps, so that call must come
' first.
Imports ZendaDor.PFD_Downlink_Limits
Imports ZendaDor.Coordination.CommonRoutines
Imports ZendaDor.Permitted_Stations_Import
Imports System.Threading
Imports ZendaDor.Antenna_SpaceStation
Imports ZendaDor.ServiceArea_SpaceStation

Namespace Coordination
    ''' <summary>
    ''' The class is serializable, but its events, cache, token and progress fields are
    ''' NonSerialized. A deserialized instance therefore has no subscribers, a Data field that is
    ''' Nothing and a default token until Run is called again.
    ''' </summary>
    <Serializable> Public Class Appendix30_Annex4

#Region "Public Events"

        ''' <summary>
        ''' ErrorOccurred reports failures that stop one case, such as missing diagrams or a failed
        ''' service-area test. The affected case is skipped and the run goes on.
        ''' </summary>
        <NonSerialized> Public Event ErrorOccurred As EventHandler(Of InterfaceDataEventArgs)
        ''' <summary>
        ''' WarningOccurred reports absent inputs such as interferer gain, emission power, PSD,
        ''' bandwidth or service area number. Only the case concerned is skipped.
        ''' </summary>
        <NonSerialized> Public Event WarningOccurred As EventHandler(Of InterfaceDataEventArgs)
        <NonSerialized> Public Event MessageOccurred As EventHandler(Of InterfaceDataEventArgs)
        ''' <summary>
        ''' Raised once for each combination of interferer emission, grid point and limit that
        ''' applies but is not passed; passing combinations raise nothing.
        ''' </summary>
        <NonSerialized> Public Event PerformedCalculation As EventHandler(Of ResultEventArgs)

#End Region

#Region "Public Properties"

        ''' <summary>
        ''' When True, a group pair is evaluated only if HasPriority(vGroup, iGroup) returns True.
        ''' Setting it to False evaluates every pair regardless of priority.
        ''' </summary>
        Public Property UsePriority() As Boolean = True

        ''' <summary>
        ''' When True, wanted groups that fail ConformsWithRR are skipped; False evaluates all
        ''' wanted groups.
        ''' </summary>
        Public Property UseVictimConformityWithRR() As Boolean = True

        ''' <summary>
        ''' When True, interfering groups that fail ConformsWithRR are skipped; False evaluates all
        ''' interfering groups.
        ''' </summary>
        Public Property UseInterfererConformityWithRR() As Boolean = True

#End Region

#Region "Public Methods"

        ''' <summary>
        ''' Payload of PerformedCalculation. Result holds the wanted group, point, emission,
        ''' calculated value and failing limit, and Data holds the case label and the frequency
        ''' overlap that led to the check.
        ''' </summary>
        <Serializable> Public Class ResultEventArgs
            Inherits EventArgs

            Public Property Result() As ResultData
            Public Property Data() As DataAP30Annex4

            Public Sub New(_result As ResultData, _data As DataAP30Annex4)
                Me.Result = _result
                Me.Data = _data
            End Sub
        End Class

        ''' <summary>
        ''' Bundles one failing check. The fields are public, and the parameterless constructor
        ''' leaves them Nothing so that Clone can fill them.
        ''' </summary>
        <Serializable> Public Class ResultData
            Public vGroup As cGroupData
            Public iEmiss As cEmissionData
            Public vESLocation As PointF?

            Public Result As PFD_DownlinkGSO.Result
            Public Limit As interfaceLimit

            Public Sub New()

            End Sub

            Public Sub New(_vGroup As cGroupData, _vESLocation As PointF?, _iEmiss As cEmissionData, _result As PFD_DownlinkGSO.Result, _limit As interfaceLimit)
                vGroup = _vGroup
                vESLocation = _vESLocation
                iEmiss = _iEmiss
                Result = _result
                Limit = _limit
            End Sub

            ''' <summary>
            ''' Builds a copy in which the group and the emission each hang from their own cloned
            ''' ancestors. Every level is cloned separately and the clones are then relinked through
            ''' Parent, so the copy's parent chain is made of separate objects from the original's.
            ''' vGroup needs a beam and station above it, and iEmiss needs a group, beam and
            ''' station.
            ''' </summary>
            Public Function Clone() As ResultData
                Dim res As New ResultData
                res.vGroup = Me.vGroup.Clone

                Dim vBeam = Me.vGroup.Parent.Clone
                Dim vStation = Me.vGroup.Parent.Parent.Clone
                res.vGroup.Parent = vBeam
                vBeam.Parent = vStation

                res.iEmiss = Me.iEmiss.Clone
                Dim iGroup = Me.iEmiss.Parent.Clone
                Dim iBeam = Me.iEmiss.Parent.Parent.Clone
                Dim iStation = Me.iEmiss.Parent.Parent.Parent.Clone
                res.iEmiss.Parent = iGroup
                iGroup.Parent = iBeam
                iBeam.Parent = iStation

                ' PointF? is a value type, so this assignment copies the location.
                res.vESLocation = Me.vESLocation
                res.Result = Me.Result.Clone
                res.Limit = Me.Limit.Clone

                Return res
            End Function

        End Class


        ''' <summary>
        ''' Calculate for a pair of transmitter and receiver notices
        ''' </summary>
        ''' <param name="vNotice">Wanted notice</param>
        ''' <param name="iNotice">Interfering notice</param>
        ''' <param name="_objProgress">Interface to provide calculation progress</param>
        ''' <param name="_ct">Interface to listen for interruption of call</param>
        ''' <returns>True; problems are reported through the events</returns>
        Public Function Run(vNotice As cNoticeData, iNotice As cNoticeData,
                             _objProgress As IProgress(Of ProgressEventArgs),
                             _ct As CancellationToken) _
                           As Boolean

            ' These fields are stored for the private steps: Annex4, Retrieve_ESGridTP and
            ' Retrieve_ESGrid read ct from this field, so it must be set before they run.
            objProgress = _objProgress
            ct = _ct

            ' Only pairs where both notices are geostationary go further. Any other pair returns
            ' True with no event, as do the plan checks below.
            If vNotice.NoticeType <> FilingData.NoticeData.typNoticeType.Geo OrElse iNotice.NoticeType <> FilingData.NoticeData.typNoticeType.Geo Then
                Return True
            End If

            ' The wanted notice must be in the AP30 or AP30_A_R2 plan, and the interferer must
            ' have PlanID None.
            If vNotice.PlanID <> FilingData.NoticeData.typPlanID.AP30 AndAlso vNotice.PlanID <> FilingData.NoticeData.typPlanID.AP30_A_R2 Then Return True

            If iNotice.PlanID <> FilingData.NoticeData.typPlanID.None Then Return True

            ' Returns a nullable value. Nothing means the angle could not be derived, and the
            ' whole pair is abandoned with one error event.
            Dim geoAngle = vNotice.CalculateGeoCentricAngle(iNotice)

            If Not geoAngle.HasValue Then
                OnErrorOccurred(New InterfaceDataEventArgs(vNotice, "Unable to calculate geocentric anglular separation."))
                Return True
            End If

            For Each vBeam In vNotice.Beams
                For Each iBeam In iNotice.Beams
                    ' A beam pair is considered only when both beams are downlink and their
                    ' frequency ranges overlap. The group-level overlap is computed further down.
                    If vBeam.ToFrequencies.IsOverlap(iBeam.ToFrequencies) AndAlso vBeam.Direction = FilingData.BeamData.typEmissionDirection.Downlink AndAlso iBeam.Direction = FilingData.BeamData.typEmissionDirection.Downlink Then
                        For Each vGroup In vBeam.Groups
                            If Not UseVictimConformityWithRR OrElse ConformsWithRR(vGroup) Then
                                For Each iGroup In iBeam.Groups
                                    If Not UseInterfererConformityWithRR OrElse ConformsWithRR(iGroup) Then
                                        If Not UsePriority OrElse HasPriority(vGroup, iGroup) Then
                                            ' Intersect gives the frequencies shared by the two
                                            ' groups. An empty Data list means nothing is computed
                                            ' for this group pair.
                                            Dim overlap = vGroup.Freq.Intersect(iGroup.Freq)
                                            If overlap.Data.Count > 0 Then
                                                Run(vGroup, iGroup, geoAngle.Value, overlap)
                                                ' Cancellation is checked after each group pair and
                                                ' again after each beam pair, so it surfaces as an
                                                ' OperationCanceledException rather than as a False
                                                ' return.
                                                ct.ThrowIfCancellationRequested()
                                            End If
                                        End If
                                    End If

                                Next
                            End If
                        Next
                    End If
                    ct.ThrowIfCancellationRequested()

                Next
            Next

            Return True

        End Function

        ''' <summary>
        ''' Cache of earth-station grids and their gains, shared by all calls to Run on this
        ''' instance until ClearCache. Entries are matched by object reference, so notices loaded as
        ''' new objects never hit older entries.
        ''' </summary>
        <NonSerialized> Public Data As New DataCache()
        <NonSerialized> Private ct As CancellationToken
        <NonSerialized> Private objProgress As IProgress(Of ProgressEventArgs)

        ''' <summary>
        ''' Replaces the cache with a new, empty one. Because Find matches only by reference, cached
        ''' gains would otherwise be reused for the same beam objects even after their diagrams
        ''' change.
        ''' </summary>
        Public Sub ClearCache()
            Data = New DataCache()
        End Sub

#End Region

#Region "Private Events and Delegates"

        ''' <summary>
        ''' Overridable so that a subclass can intercept errors. The base method only raises the
        ''' event, which does nothing when no handler is attached.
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

        Protected Overridable Sub OnPerformedCalculation(e As ResultEventArgs)
            RaiseEvent PerformedCalculation(Me, e)
        End Sub

#End Region

#Region "Private Methods"

        ''' <summary>
        ''' Dispatches on the wanted notice's plan, which is reached through the chain group, beam,
        ''' notice. Any other plan value does nothing.
        ''' </summary>
        Private Sub Run(vGroup As cGroupData, iGroup As cGroupData, geoAngle As Single, overlap As Frequencies)
            Select Case vGroup.Parent.Parent.PlanID
                Case FilingData.NoticeData.typPlanID.AP30
                    ' For AP30 the overlap is cut to the ranges 11700000000 to 12200000000 and
                    ' 12200000000 to 12500000000 of this list. For example, an overlap of
                    ' 12400000000 to 12600000000 keeps only 12400000000 to 12500000000 before
                    ' Annex4 runs.
                    Dim f1 = New Frequencies(New List(Of Frequency)({New Frequency(11700000000, 12200000000), New Frequency(12200000000, 12500000000)}), True)
                    Dim overlap1 = overlap.Intersect(f1)
                    If overlap1.Data.Count > 0 Then
                        Call Annex4(vGroup, iGroup, geoAngle, overlap1)
                    End If
                Case FilingData.NoticeData.typPlanID.AP30_A_R2
                    ' For AP30_A_R2 the overlap is cut to the range 12500000000 to 12700000000
                    ' instead.
                    Dim f2 = New Frequencies(New List(Of Frequency)({New Frequency(12500000000, 12700000000), New Frequency(12500000000, 12700000000)}), True)
                    Dim overlap2 = overlap.Intersect(f2)
                    If overlap2.Data.Count > 0 Then
                        Call Annex4(vGroup, iGroup, geoAngle, overlap2)
                    End If
            End Select
        End Sub


        ''' <summary>
        ''' Evaluates one group pair. It picks the points in the wanted coverage, gets the
        ''' interferer beam's gain toward each point, and tests every interferer emission at every
        ''' point against each applicable limit.
        ''' </summary>
        Private Sub Annex4(vGroup As cGroupData, iGroup As cGroupData, geoAngle As Single, overlap As Frequencies)

            ' Without a maximum gain no absolute gain can be formed, so the pair is skipped with a
            ' warning.
            If iGroup.Parent.Gain Is Nothing Then
                OnWarningOccurred(New InterfaceDataEventArgs(iGroup.Parent, "Interferer beam has no maximum gain, so case ignored."))
                Exit Sub
            End If

            Dim iG = iGroup.Parent.Gain.Value

            Select Case vGroup.Parent.Parent.PlanID
                Case FilingData.NoticeData.typPlanID.AP30A
                Case FilingData.NoticeData.typPlanID.AP30, FilingData.NoticeData.typPlanID.AP30_A_R2
                    Dim vESGrid As List(Of System.Drawing.PointF) = Nothing
                    Dim vESGain As List(Of Single) = Nothing
                    ' For R13Plan and R2Plan notices, the points come from the wanted group's test
                    ' points when the wanted beam has no service-area contours, and otherwise from
                    ' the service-area grid. All other plan codes always use the service-area
                    ' grid.
                    If vGroup.Parent.Parent.PlanCode = FilingData.NoticeExtraData.typPlanCode.R13Plan OrElse vGroup.Parent.Parent.PlanCode = FilingData.NoticeExtraData.typPlanCode.R2Plan Then
                        If vGroup.Parent.Diagrams Is Nothing OrElse vGroup.Parent.Diagrams.saCO Is Nothing OrElse vGroup.Parent.Diagrams.saCO.Count = 0 Then
                            ' Gains are computed for the interferer beam (blnWanted False), so
                            ' vESGain(j) is the interferer's gain value toward vESGrid(j). Both
                            ' lists come back sorted by that gain, highest first.
                            Dim esTP = Retrieve_ESGridTP(vGroup, iGroup.Parent, False)
                            If esTP IsNot Nothing Then
                                vESGrid = esTP.grid
                                vESGain = esTP.gain
                            End If
                        Else
                            Dim esSA = Retrieve_ESGrid(vGroup.Parent, vGroup, iGroup.Parent, False)
                            If esSA IsNot Nothing Then
                                vESGrid = esSA.grid
                                vESGain = esSA.gain
                            End If
                        End If
                    Else
                        Dim esSA = Retrieve_ESGrid(vGroup.Parent, vGroup, iGroup.Parent, False)
                        If esSA IsNot Nothing Then
                            vESGrid = esSA.grid
                            vESGain = esSA.gain
                        End If
                    End If

                    ' A Nothing or empty grid ends the pair here without a new event. Whenever a
                    ' retrieval method returns Nothing, it has already raised the reason.
                    If Not vESGrid Is Nothing AndAlso vESGrid.Count > 0 Then
                        ' A fresh limit list is built for each pair. The pre-scan stops at the
                        ' first limit whose group-level CanApply is True, and serves only to
                        ' choose between calculating and the "No Annex 4 case" message.
                        Dim limits As New Appendix30Annex4List
                        Dim canApply = False
                        For Each limit In limits
                            If limit.CanApply(vGroup, iGroup, "") Then
                                canApply = True
                                Exit For
                            End If
                        Next
                        If canApply Then

                            'Calculate results and draw curves
                            For Each iEmiss In iGroup.Emissions
                                ' Each emission needs power, PSD and bandwidth to build a Result.
                                ' The first missing value is reported, and only that emission is
                                ' skipped.
                                If iEmiss.MaxPower Is Nothing Then
                                    OnWarningOccurred(New InterfaceDataEventArgs(iEmiss, "Interferer emission has no maximum power, so case ignored."))
                                ElseIf iEmiss.MaxPSD Is Nothing Then
                                    OnWarningOccurred(New InterfaceDataEventArgs(iEmiss, "Interferer emission has no maximum PSD, so case ignored."))
                                ElseIf iEmiss.NecessaryBandwidth Is Nothing Then
                                    OnWarningOccurred(New InterfaceDataEventArgs(iEmiss, "Interferer emission has no necessary bandwidth, so case ignored."))
                                Else
                                    ' Points are visited in descending interferer gain, the order
                                    ' stored in the cache.
                                    For j = 0 To vESGrid.Count - 1
                                        Dim vESLocation = vESGrid(j)
                                        ' The gain passed is iG plus the point's gain value; for
                                        ' example, iG 38 and vESGain(j) -4 give 34. The
                                        ' interfering notice's orbital position is read with
                                        ' .Value, so it must be set.
                                        Dim result As New PFD_DownlinkGSO.Result(vESLocation, iGroup.Parent.Parent.OrbitalPosition.Value, iG + vESGain(j), iEmiss.MaxPower, iEmiss.MaxPSD, iEmiss.NecessaryBandwidth)

                                        ' A limit yields an event only when it applies to the
                                        ' group pair, its Pass returns False for this result, and
                                        ' it applies both at this location and to this result.
                                        ' Pass is evaluated before the location and result checks.
                                        For Each limit In limits
                                            If limit.CanApply(vGroup, iGroup, "") Then

                                                If Not limit.Pass(vGroup, iGroup, result) Then
                                                    If limit.CanApply(vGroup, iGroup, vESLocation, "") Then
                                                        If limit.CanApply(vGroup, iGroup, result, "") Then
                                                            ' DataAP30Annex4 carries the overlap already
                                                            ' narrowed to the plan band by the private Run.
                                                            OnPerformedCalculation(New ResultEventArgs(New ResultData(vGroup, vESLocation, iEmiss, result, limit), New DataAP30Annex4("R13", overlap)))
                                                        End If
                                                    End If
                                                End If

                                            End If
                                            ' Cancellation is checked after every limit, so a long
                                            ' grid can be interrupted between single checks.
                                            ct.ThrowIfCancellationRequested()

                                        Next
                                    Next
                                End If
                            Next

                        Else
                            OnMessageOccurred(New InterfaceDataEventArgs(vGroup, "No Annex 4 case identified, so case ignored."))
                        End If
                    End If
                ' Same procedure as the branch above, but it always uses the service-area grid,
                ' with no test-point alternative.
                Case FilingData.NoticeData.typPlanID.None
                    Dim es = Retrieve_ESGrid(vGroup.Parent, vGroup, iGroup.Parent, False)

                    If Not es Is Nothing AndAlso es.grid.Count > 0 Then
                        Dim limits As New Appendix30Annex4List
                        Dim canApply = False
                        For Each limit In limits
                            If limit.CanApply(vGroup, iGroup, "") Then
                                canApply = True
                                Exit For
                            End If
                        Next
                        If canApply Then

                            'Calculate results and draw curves
                            For Each iEmiss In iGroup.Emissions
                                If iEmiss.MaxPower Is Nothing Then
                                    OnWarningOccurred(New InterfaceDataEventArgs(iEmiss, "Interferer emission has no maximum power, so case ignored."))
                                ElseIf iEmiss.MaxPSD Is Nothing Then
                                    OnWarningOccurred(New InterfaceDataEventArgs(iEmiss, "Interferer emission has no maximum PSD, so case ignored."))
                                ElseIf iEmiss.NecessaryBandwidth Is Nothing Then
                                    OnWarningOccurred(New InterfaceDataEventArgs(iEmiss, "Interferer emission has no necessary bandwidth, so case ignored."))
                                Else
                                    For j = 0 To es.grid.Count - 1
                                        Dim vESLocation = es.grid(j)
                                        ' es.gain lines up index by index with es.grid, because
                                        ' both are filled in the same loop of the cache classes.
                                        Dim result As New PFD_DownlinkGSO.Result(vESLocation, iGroup.Parent.Parent.OrbitalPosition.Value, iG + es.gain(j), iEmiss.MaxPower, iEmiss.MaxPSD, iEmiss.NecessaryBandwidth)

                                        For Each limit In limits
                                            If limit.CanApply(vGroup, iGroup, "") Then

                                                If Not limit.Pass(vGroup, iGroup, result) Then
                                                    If limit.CanApply(vGroup, iGroup, vESLocation, "") Then
                                                        If limit.CanApply(vGroup, iGroup, result, "") Then
                                                            OnPerformedCalculation(New ResultEventArgs(New ResultData(vGroup, vESLocation, iEmiss, result, limit), New DataAP30Annex4("R13", overlap)))
                                                        End If
                                                    End If
                                                End If

                                            End If
                                            ct.ThrowIfCancellationRequested()

                                        Next
                                    Next
                                End If
                            Next

                        Else
                            OnMessageOccurred(New InterfaceDataEventArgs(vGroup, "No Annex 4 case identified, so case ignored."))
                        End If
                    End If
            End Select

        End Sub

#End Region

#Region "Private classes to speed up calculations"

        ''' <summary>
        ''' Holds two memo lists. Test-point grids are keyed by wanted group and gain beam, and
        ''' service-area grids by service area and gain beam. Lookups are linear scans that compare
        ''' references with Is.
        ''' </summary>
        <Serializable> Public Class DataCache
            Public lstESGridTP As New ESGridListTP
            <Serializable> Public Class ESGridListTP
                Inherits List(Of ESGridTP)
                Public Function Find(saGroup As cGroupData, cBeam As cBeamData) As ESGridTP
                    For Each rec In Me
                        If rec.cBeam Is cBeam AndAlso rec.saGroup Is saGroup Then Return rec
                    Next
                    Return Nothing
                End Function

            End Class

            <Serializable> Public Class ESGridTP
                Public cBeam As cBeamData
                Public saGroup As cGroupData
                Public grid As New List(Of PointF)
                Public gain As New List(Of Single)
                ''' <summary>
                ''' Collects the Location of each associated earth station of type TestPoint,
                ''' skipping those without a location. It then asks the beam's antennaCO diagram for
                ''' one gain per point.
                ''' </summary>
                Public Sub New(_saGroup As cGroupData, _cBeam As cBeamData, blnWanted As Boolean, ct As CancellationToken)
                    cBeam = _cBeam
                    saGroup = _saGroup

                    Dim ts As New List(Of PointF)
                    If Not saGroup.AssociatedEarthStations Is Nothing Then
                        For Each aes In saGroup.AssociatedEarthStations
                            Select Case aes.Type
                                Case FilingData.AssociatedEarthStationData.typAssociatedEarthStation.TestPoint
                                    If Not aes.Location Is Nothing Then
                                        ts.Add(aes.Location.Value)
                                    End If
                            End Select
                        Next
                    End If
                    Dim g As List(Of Single?)
                    If blnWanted Then
                        ' blnWanted selects typGain.Wanted or typGain.Interferer. An
                        ' Antenna_SpaceStationException raised here is caught by
                        ' Retrieve_ESGridTP.
                        g = _cBeam.Diagrams.antennaCO.lstGain(Nothing, ts, typGain.Wanted, Nothing, ct)
                    Else
                        g = _cBeam.Diagrams.antennaCO.lstGain(Nothing, ts, typGain.Interferer, Nothing, ct)
                    End If
                    ' Points whose gain is Nothing are dropped, so grid and gain keep the same
                    ' length and stay aligned.
                    If Not ts Is Nothing Then
                        For j = 0 To ts.Count - 1
                            If g(j) IsNot Nothing Then
                                grid.Add(ts(j))
                                gain.Add(g(j))
                            End If
                        Next
                    End If

                    Dim arrLoc = grid.ToArray
                    Dim arrGain = gain.ToArray
                    ' Array.Sort with a key array reorders arrLoc along with arrGain in ascending
                    ' gain, and the reverse loop then refills the lists highest gain first. For
                    ' example, gains 3, 7, 5 for A, B, C sort to A 3, C 5, B 7 and are stored as B
                    ' 7, C 5, A 3.
                    Array.Sort(arrGain, arrLoc)
                    grid.Clear()
                    gain.Clear()
                    For j = arrLoc.Count - 1 To 0 Step -1
                        grid.Add(arrLoc(j))
                        gain.Add(arrGain(j))
                    Next
                End Sub
            End Class

            Public lstESGrid As New ESGridList
            <Serializable> Public Class ESGridList
                Inherits List(Of ESGrid)
                Public Function Find(SA As interfaceSpaceStationSA, cBeam As cBeamData) As ESGrid
                    For Each rec In Me
                        If rec.cBeam Is cBeam AndAlso rec.SA Is SA Then Return rec
                    Next
                    Return Nothing
                End Function

            End Class

            <Serializable> Public Class ESGrid
                Public cBeam As cBeamData
                Public SA As interfaceSpaceStationSA
                Public grid As New List(Of PointF)
                Public gain As New List(Of Single)
                ''' <summary>
                ''' Works like ESGridTP, except that the points come from the service area's grid at
                ''' Options.GridResolution. Grid density and run time therefore follow that option.
                ''' </summary>
                Public Sub New(_SA As interfaceSpaceStationSA, _cBeam As cBeamData, blnWanted As Boolean, ct As CancellationToken)
                    cBeam = _cBeam
                    SA = _SA

                    Dim ts As List(Of PointF) = SA.Grid(Options.GridResolution, Nothing, True, ct)
                    Dim g As List(Of Single?)
                    If blnWanted Then
                        g = _cBeam.Diagrams.antennaCO.lstGain(Nothing, ts, typGain.Wanted, Nothing, ct)
                    Else
                        g = _cBeam.Diagrams.antennaCO.lstGain(Nothing, ts, typGain.Interferer, Nothing, ct)
                    End If

                    If Not ts Is Nothing Then
                        For j = 0 To ts.Count - 1
                            If g(j) IsNot Nothing Then
                                grid.Add(ts(j))
                                gain.Add(g(j))
                            End If
                        Next
                    End If

                    ' Applies the same descending-gain reorder as ESGridTP, keeping grid(j)
                    ' matched to gain(j).
                    Dim arrLoc = grid.ToArray
                    Dim arrGain = gain.ToArray
                    Array.Sort(arrGain, arrLoc)
                    grid.Clear()
                    gain.Clear()
                    For j = arrLoc.Count - 1 To 0 Step -1
                        grid.Add(arrLoc(j))
                        gain.Add(arrGain(j))
                    Next
                End Sub

            End Class

            ''' <summary>
            ''' Empties both lists in place, whereas ClearCache swaps in a new DataCache.
            ''' </summary>
            Public Sub Clear()
                lstESGridTP.Clear()
                lstESGrid.Clear()
            End Sub

        End Class

        ''' <summary>
        ''' Case label and frequency range attached to each PerformedCalculation event; the
        ''' parameterless constructor leaves both Nothing.
        ''' </summary>
        <Serializable> Public Class DataAP30Annex4
            Public strCase As String
            Public Property freq As Frequencies


            Public Sub New()
            End Sub

            Public Sub New(_strCase As String, _freq As Frequencies)
                strCase = _strCase
                freq = _freq
            End Sub

        End Class

        ''' <summary>
        ''' Returns the cached test-point grid for this group and gain beam, building it on first
        ''' use. The beam's diagrams must have antennaCO and pass
        ''' Diagrams_SpaceStation_TestAntennaCO, where an empty string means they are valid.
        ''' Failures raise ErrorOccurred, return Nothing and are not cached, so the next pair
        ''' retries and reports them again.
        ''' </summary>
        Private Function Retrieve_ESGridTP(saGroup As cGroupData, cBeam As cBeamData, blnWanted As Boolean) As DataCache.ESGridTP
            ' Data is NonSerialized, so it is Nothing after deserialization and is recreated here.
            If Data Is Nothing Then Data = New DataCache
            Dim res = Data.lstESGridTP.Find(saGroup, cBeam)

            If res Is Nothing Then
                If cBeam.Diagrams Is Nothing OrElse cBeam.Diagrams.antennaCO Is Nothing Then
                    OnErrorOccurred(New InterfaceDataEventArgs(cBeam, "No gain contour data found."))
                    Return Nothing
                Else
                    Dim strErr = Diagrams_SpaceStation_TestAntennaCO(cBeam.Diagrams)
                    If strErr = "" Then
                        Try
                            res = New DataCache.ESGridTP(saGroup, cBeam, blnWanted, ct)
                            Data.lstESGridTP.Add(res)
                        Catch ex As Antenna_SpaceStationException
                            OnErrorOccurred(New InterfaceDataEventArgs(cBeam, ex.Message))
                            Return Nothing
                        End Try
                    Else
                        OnErrorOccurred(New InterfaceDataEventArgs(cBeam, strErr))
                        Return Nothing
                    End If
                End If
            End If
            Return res
        End Function

        ''' <summary>
        ''' Looks up saGroup's service area among saBeam's saCO contours by SANumber and requires
        ''' SA.Test to return an empty string. It then returns the cached grid for that area and
        ''' gain beam, or builds one.
        ''' </summary>
        Private Function Retrieve_ESGrid(saBeam As cBeamData, saGroup As cGroupData, cBeam As cBeamData, blnWanted As Boolean) As DataCache.ESGrid
            If Data Is Nothing Then Data = New DataCache
            Dim SA As interfaceSpaceStationSA = Nothing
            If saBeam.Diagrams Is Nothing OrElse saBeam.Diagrams.saCO Is Nothing OrElse saBeam.Diagrams.saCO.Count = 0 Then
                OnErrorOccurred(New InterfaceDataEventArgs(saBeam, "No service area data found."))
                Return Nothing
            Else
                ' A group without an SANumber raises a warning rather than an error, but still
                ' yields Nothing.
                If saGroup.SANumber IsNot Nothing Then
                    SA = saBeam.Diagrams.FindSA(saGroup.SANumber.Value, True)
                    If SA Is Nothing Then
                        OnErrorOccurred(New InterfaceDataEventArgs(saBeam, "No service area data found with service area number: " & saGroup.SANumber.Value & "."))
                        Return Nothing
                    Else
                        Dim strErr = SA.Test()
                        If strErr = "" Then
                            'continue on
                        Else
                            OnErrorOccurred(New InterfaceDataEventArgs(saBeam, strErr))
                            Return Nothing
                        End If
                    End If
                Else
                    OnWarningOccurred(New InterfaceDataEventArgs(saGroup, "No service area number found."))
                    Return Nothing
                End If
            End If

            ' The cache key is the resolved service area, so groups that share one area and the
            ' same gain beam share one grid.
            Dim res = Data.lstESGrid.Find(SA, cBeam)

            If res Is Nothing Then
                If cBeam.Diagrams Is Nothing OrElse cBeam.Diagrams.antennaCO Is Nothing Then
                    OnErrorOccurred(New InterfaceDataEventArgs(cBeam, "No beam diagrams found."))
                    Return Nothing
                Else
                    Dim strErr = Diagrams_SpaceStation_TestAntennaCO(cBeam.Diagrams)
                    If strErr = "" Then
                        Try
                            res = New DataCache.ESGrid(SA, cBeam, blnWanted, ct)
                            Data.lstESGrid.Add(res)
                        Catch ex As Antenna_SpaceStationException
                            OnErrorOccurred(New InterfaceDataEventArgs(cBeam, ex.Message))
                            Return Nothing
                        End Try
                    Else
                        OnErrorOccurred(New InterfaceDataEventArgs(cBeam, strErr))
                        Return Nothing
                    End If
                End If
            End If

            Return res
        End Function

#End Region

    End Class

End Namespace
