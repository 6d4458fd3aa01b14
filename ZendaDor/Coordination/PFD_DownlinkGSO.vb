' Computes downlink power flux-density results for geostationary interferer networks, either alone
' or against victim GSO networks, and hands each result to subscribers through the
' PerformedCalculation event. The public Run splits the enabled limits into interferer-only and
' victim-dependent sets. It then walks notices, beams and groups through the private Run
' overloads, which apply orbit-separation, direction, antenna, conformity, priority and frequency
' checks before calling PFD_Downlink. PFD_Downlink builds or reuses an earth-station point grid
' for each limit and searches it for the point with the smallest limit margin, optionally using
' the Article 21 steerable-beam method over a pointing grid. Grids and searches are kept in a
' DataCache keyed by object identity, which persists across Run calls until ClearCache. Data
' problems found by the checks are raised as error, warning or message events, while cancellation
' surfaces as an OperationCanceledException from the token.
Imports System.Threading
Imports ZendaDor.Coordination.Data

Namespace Coordination
''' <summary>
''' Instances serialize only their option properties. The events, the cache, the progress sink and
''' the token are excluded, so a deserialized instance starts with no subscribers and a null cache,
''' which the Retrieve methods recreate on first use.
''' </summary>
<Serializable> _
Public Class PFD_DownlinkGSO

#Region "Class Events"
    ''' <summary>
    ''' Each InterfaceDataEventArgs carries the notice, beam or group that caused the problem
    ''' together with a text. These events are raised only through the protected On* methods further
    ''' down.
    ''' </summary>
    <NonSerialized()>
    Public Event ErrorOccurred As EventHandler(Of InterfaceDataEventArgs)
    <NonSerialized()>
    Public Event WarningOccurred As EventHandler(Of InterfaceDataEventArgs)
    <NonSerialized()>
    Public Event MessageOccurred As EventHandler(Of InterfaceDataEventArgs)

    ''' <summary>
    ''' Wraps one ResultDownlink. PFD_Downlink raises one event for each emission and limit whose
    ''' search finds a worst point.
    ''' </summary>
    <Serializable> _
    Public Class ResultEventArgs
        Inherits EventArgs

        Property Data As ResultDownlink
        Sub New(ByVal _data As ResultDownlink)
            Data = _data
        End Sub
    End Class
    <NonSerialized()>
    Public Event PerformedCalculation As EventHandler(Of ResultEventArgs)

#End Region

#Region "Class Properties"
    ''' <summary>
    ''' When True, a victim and interferer group pair is compared only if
    ''' CommonRoutines.HasPriority(vGroup, iGroup) holds. This flag has no effect on the
    ''' interferer-only pass.
    ''' </summary>
    Property UsePriority As Boolean = True
    ''' <summary>
    ''' When True, victim groups failing ConformsWithRR are skipped in the paired pass, but their
    ''' interferer-group count is still added to the progress counter.
    ''' </summary>
    Property UseVictimConformityWithRR As Boolean = True
    ''' <summary>
    ''' Applied in both passes: with True, interferer groups failing ConformsWithRR never reach
    ''' PFD_Downlink.
    ''' </summary>
    Property UseInterfererConformityWithRR As Boolean = True
    Property ShowProgress As Boolean = True
    ''' <summary>
    ''' When True, each limit's ApplicableRegion for the interferer group becomes the limiting
    ''' service area. That area restricts or replaces the earth-station grid, and it becomes part of
    ''' the grid cache key.
    ''' </summary>
    Property UseLimitApplicableRegion As Boolean = False
    ''' <summary>
    ''' This is one of three conditions in PerformArticle21Steerability. The limit must also allow
    ''' the method, and the beam must be steerable.
    ''' </summary>
    Property ApplyArticle21SteerableBeamMethod As Boolean = True
#End Region

#Region "Class Variables"
    ''' <summary>
    ''' Shared by every Run call on this instance. Because it is NonSerialized, each Retrieve method
    ''' checks it for Nothing before use.
    ''' </summary>
    <NonSerialized()>
    Private Data As New DataCache
    ''' <summary>
    ''' Set by the public Run so that the private overloads and the grid constructors can report
    ''' progress and observe cancellation without taking extra parameters.
    ''' </summary>
    <NonSerialized()>
    Private objProgress As IProgress(Of ProgressEventArgs)
    <NonSerialized()>
    Private ct As CancellationToken

    ''' <summary>
    ''' A victim/interferer GSO pair is computed only when the geocentric angle is below this value.
    ''' For example, 170 falls through to the same error event as a missing angle, while 120
    ''' proceeds.
    ''' </summary>
    <NonSerialized()>
    Private Const ORB_SEP_LIMIT As Single = 163.0
    ''' <summary>
    ''' A steerable beam with a peak gain below this value, for example 22.0 dBi, gets a warning and
    ''' is searched with the standard method instead.
    ''' </summary>
    <NonSerialized()>
    Public Const MinSteerableGain As Single = 24.4
#End Region

#Region "Run Function"
    ''' <summary>
    ''' Returns True once both passes finish. Cancellation does not return False; it propagates as
    ''' an exception from ThrowIfCancellationRequested. Limits with blnEnabled False are ignored
    ''' entirely.
    ''' </summary>
    Public Function Run(ByVal vNotices As List(Of cNoticeData), ByVal iNotices As List(Of cNoticeData), ByVal lstLimits As List(Of PFD_Downlink_Limits.interfaceLimit), ByVal _objProgress As IProgress(Of ProgressEventArgs), ByVal _ct As CancellationToken) As Boolean

        objProgress = _objProgress
        ct = _ct

        'Create lists of limits for those that require victim data and those that don't
        Dim lstVLimits As New List(Of PFD_Downlink_Limits.interfaceLimit)
        ' Limits with RequireVictim set are used only in the paired pass. All other enabled limits
        ' are used only in the interferer-only pass, which passes Nothing as the victim group.
        Dim lstILimits As New List(Of PFD_Downlink_Limits.interfaceLimit)
        For Each limit In lstLimits
            If limit.blnEnabled Then
                If limit.RequireVictim Then
                    lstVLimits.Add(limit)
                Else
                    lstILimits.Add(limit)
                End If
            End If
        Next

        'Determine number of actions for reporting
        Dim intTotalActions As Integer = 0
        ' One action per interferer, plus one per victim-interferer pair. For example, with 2
        ' interferers, 3 victims and both limit sets non-empty, the total is 2 + 2*3 = 8. If the
        ' total would be 0, neither loop body runs.
        If lstILimits.Count > 0 Then
            intTotalActions += iNotices.Count
        End If
        If lstVLimits.Count > 0 Then
            intTotalActions += (vNotices.Count * iNotices.Count)
        End If

        'Perform interferer only calculations
        Dim j As Integer = 0
        If lstILimits.Count > 0 Then
            For Each iNotice In iNotices
                If objProgress IsNot Nothing Then
                    ' VB's / on two integers gives a Double. With 8 actions, j = 3 reports 37.5.
                    objProgress.Report(New ProgressEventArgs((j * 100) / intTotalActions, "Calculating: " & iNotice.ToString))
                End If

                ' Gives the overload its share of the bar. For j = 3 of 8, this is the band 37.5
                ' to 50, which it subdivides per beam.
                Run(iNotice, lstILimits, (100 * j) / intTotalActions, (100 * (j + 1)) / intTotalActions)

                ' Cancellation is checked after each interferer notice, in addition to the finer
                ' checks inside the overloads.
                ct.ThrowIfCancellationRequested()
                j += 1 'increment progress iterator
            Next
        End If

        'Perform victim and interferer calculations
        If vNotices.Count > 0 AndAlso lstVLimits.Count > 0 Then
            ' The interferer loop is outer, and j continues from the interferer-only pass, so the
            ' percentages of the two passes join without resetting.
            For Each iNotice In iNotices
                For Each vNotice In vNotices
                    If objProgress IsNot Nothing Then
                        objProgress.Report(New ProgressEventArgs((j * 100) / intTotalActions, "Calculating: " & vNotice.ToString & " vs. " & iNotice.ToString))
                    End If

                    Run(vNotice, iNotice, lstVLimits, (100 * j) / intTotalActions, (100 * (j + 1)) / intTotalActions)

                    ct.ThrowIfCancellationRequested()
                    j += 1 'increment progress iterator
                Next
            Next
        End If

        Return True

    End Function
#End Region

#Region "Cache Functions"
    Public Sub ClearCache()
        Me.Data = New DataCache
    End Sub
#End Region

#Region "Run Function - iNOTICE"
    ''' <summary>
    ''' Check the architecture of the interferer notice and all of the beams to determine if calculations can/should be carried out
    ''' </summary>
    ''' <param name="iNotice"></param>
    ''' <param name="curLimits"></param>
    ''' <remarks></remarks>
    Private Sub Run(ByVal iNotice As cNoticeData, ByVal curLimits As List(Of PFD_Downlink_Limits.interfaceLimit), ByVal dblProgressStart As Double, ByVal dblProgressStop As Double)

        ' Non-GSO interferer notices are skipped without any event.
        If iNotice.NoticeType = FilingData.NoticeData.typNoticeType.Geo Then

            'Loop through each beam in interferer network
            Dim n As Integer = iNotice.Beams.Count
            ' Beam i of n receives an equal slice of the band. For example, with a band of 25 to
            ' 50 and 5 beams, beam 2 reports 35 and its groups fill 35 to 40.
            Dim i As Integer = 0
            For Each iBeam In iNotice.Beams
                Dim dblProgress1 As Double = dblProgressStart + (CDbl(i) / CDbl(n)) * (dblProgressStop - dblProgressStart)
                Dim dblProgress2 As Double = dblProgressStart + (CDbl(i + 1) / CDbl(n)) * (dblProgressStop - dblProgressStart)
                If objProgress IsNot Nothing Then
                    objProgress.Report(New ProgressEventArgs(dblProgress1, ""))
                End If

                ' A missing gain is reported only for downlink beams. Beams in other directions
                ' are skipped silently.
                If iBeam.Direction = FilingData.BeamData.typEmissionDirection.Downlink AndAlso iBeam.Gain Is Nothing Then
                    OnErrorOccurred(New InterfaceDataEventArgs(iBeam, "No Satellite gain value found."))
                ElseIf iBeam.Direction = FilingData.BeamData.typEmissionDirection.Downlink Then
                    ' The test returns an empty string when the beam's diagrams are usable. Any
                    ' other text is reported as the error for this beam, and its groups are
                    ' skipped.
                    Dim strError As String = CommonRoutines.Diagrams_SpaceStation_TestAntennaCO(iBeam.Diagrams)
                    If strError = "" Then

                        'loop through all groups in beam (all groups are interferer cases)
                        Dim m As Integer = iBeam.Groups.Count
                        Dim t As Integer = 0
                        For Each iGroup In iBeam.Groups
                            ' A non-conforming group is skipped, but t still advances, so later
                            ' groups keep their progress positions.
                            If Not UseInterfererConformityWithRR OrElse CommonRoutines.ConformsWithRR(iGroup) Then
                                If objProgress IsNot Nothing Then
                                    objProgress.Report(New ProgressEventArgs(dblProgress1 + ((CDbl(t) / CDbl(m)) * (dblProgress2 - dblProgress1)), ""))
                                End If

                                ' Nothing as the victim makes PFD_Downlink use the interferer's
                                ' full frequency range, build its grid from a default service
                                ' area, and evaluate limits without victim data.
                                PFD_Downlink(Nothing, iGroup, curLimits, ct)
                            End If

                            ct.ThrowIfCancellationRequested()
                            t += 1
                        Next

                    Else
                        OnErrorOccurred(New InterfaceDataEventArgs(iBeam, strError))
                    End If
                End If

                ct.ThrowIfCancellationRequested()
                i += 1
            Next

        End If

    End Sub
#End Region

#Region "Run Function - vNOTICE & iNOTICE"
    ''' <summary>
    ''' Check the architecture of the interferer and victim notices and all of their beams and groups to determine if calculations can/should be carried out.
    ''' </summary>
    ''' <param name="vNotice"></param>
    ''' <param name="iNotice"></param>
    ''' <param name="curLimits"></param>
    ''' <remarks></remarks>
    Private Sub Run(ByVal vNotice As cNoticeData, ByVal iNotice As cNoticeData, ByVal curLimits As List(Of PFD_Downlink_Limits.interfaceLimit), ByVal dblProgressStart As Double, ByVal dblProgressStop As Double)

        ' Both notices must be GSO. Any other combination returns without an event.
        If vNotice.NoticeType = FilingData.NoticeData.typNoticeType.Geo AndAlso iNotice.NoticeType = FilingData.NoticeData.typNoticeType.Geo Then

            'Check geocentric angular separation between GSO networks
            Dim sngVal1 = vNotice.CalculateGeoCentricAngle(iNotice)
            ' A missing angle, or an angle not below ORB_SEP_LIMIT, skips the beam loops and
            ' reaches the error event after them.
            If sngVal1.HasValue Then
                If sngVal1 < ORB_SEP_LIMIT Then

                    'Loop through each beam in interferer network
                    Dim n As Integer = vNotice.Beams.Count * iNotice.Beams.Count
                    ' Progress is divided over every victim-beam by interferer-beam pair, n =
                    ' vBeams * iBeams, in the same way as the single-notice overload.
                    Dim i As Integer = 0
                    For Each vBeam In vNotice.Beams
                        For Each iBeam In iNotice.Beams
                            Dim dblProgress1 As Double = dblProgressStart + (CDbl(i) / CDbl(n)) * (dblProgressStop - dblProgressStart)
                            Dim dblProgress2 As Double = dblProgressStart + (CDbl(i + 1) / CDbl(n)) * (dblProgressStop - dblProgressStart)
                            If objProgress IsNot Nothing Then
                                objProgress.Report(New ProgressEventArgs(dblProgress1, ""))
                            End If

                            ' The interferer gain check comes before the direction check. A
                            ' gainless interferer beam is therefore reported even when one of the
                            ' two beams is not a downlink.
                            If iBeam.Gain Is Nothing Then
                                OnErrorOccurred(New InterfaceDataEventArgs(iBeam, "No Satellite gain value found."))
                            ElseIf vBeam.Direction = FilingData.BeamData.typEmissionDirection.Downlink AndAlso iBeam.Direction = FilingData.BeamData.typEmissionDirection.Downlink Then
                                Dim strError As String = CommonRoutines.Diagrams_SpaceStation_TestAntennaCO(iBeam.Diagrams)
                                ' An empty string means the interferer antenna diagrams passed the
                                ' test. The beam-level frequency check that follows prunes the
                                ' pair before any group loop.
                                If strError = "" Then

                                    'Check frequency overlap
                                    If vBeam.ToFrequencies.IsOverlap(iBeam.ToFrequencies) Then

                                        'loop through all groups in victim beam
                                        Dim m As Integer = (vBeam.Groups.Count * iBeam.Groups.Count)
                                        ' k counts group pairs out of m = vGroups * iGroups, so
                                        ' each pair, whether computed or skipped, moves the
                                        ' progress position by the same step.
                                        Dim k As Integer = 0
                                        For Each vGroup In vBeam.Groups
                                            If Not UseVictimConformityWithRR OrElse CommonRoutines.ConformsWithRR(vGroup) Then

                                                'loop through all groups in interferer beam
                                                For Each iGroup In iBeam.Groups
                                                    If Not UseInterfererConformityWithRR OrElse CommonRoutines.ConformsWithRR(iGroup) Then
                                                        ' The group pair must pass priority before the
                                                        ' group-level frequency overlap is tested and
                                                        ' PFD_Downlink is called.
                                                        If Not UsePriority OrElse CommonRoutines.HasPriority(vGroup, iGroup) Then
                                                            If objProgress IsNot Nothing Then
                                                                objProgress.Report(New ProgressEventArgs(dblProgress1 + ((CDbl(k) / CDbl(m)) * (dblProgress2 - dblProgress1)), ""))
                                                            End If

                                                            'Check frequency overlap
                                                            If vGroup.Freq.IsOverlap(iGroup.Freq) Then
                                                                PFD_Downlink(vGroup, iGroup, curLimits, ct)
                                                            End If
                                                        End If
                                                    End If

                                                    ct.ThrowIfCancellationRequested()
                                                    k += 1
                                                Next
                                            Else
                                                'Increment stats by group count of beam
                                                'This is to ensure that the progress continues to increment for all groups
                                                k += iBeam.Groups.Count
                                            End If
                                        Next
                                    End If
                                Else
                                    OnErrorOccurred(New InterfaceDataEventArgs(iBeam, strError))
                                End If
                            End If

                            ct.ThrowIfCancellationRequested()
                            i += 1
                        Next
                    Next
                    ' Returning here means the error below is raised only when the angle is
                    ' missing or at least ORB_SEP_LIMIT.
                    Exit Sub
                End If
            End If
            OnErrorOccurred(New InterfaceDataEventArgs(vNotice, "Unable to calculate geocentric anglular separation."))

        End If

    End Sub
#End Region

#Region "PFD Down-Link Point Calculation"
    ''' <summary>
    ''' vGroup is Nothing for the interferer-only pass. Each applicable limit is evaluated for every
    ''' interferer emission, and a result event is raised whenever a worst point is found.
    ''' </summary>
    Private Sub PFD_Downlink(ByVal vGroup As cGroupData, ByVal iGroup As cGroupData, ByVal curLimits As List(Of PFD_Downlink_Limits.interfaceLimit), ByVal ct As CancellationToken)

        If iGroup.Emissions IsNot Nothing AndAlso iGroup.Emissions.Count > 0 Then 'Do not perform unneccessary calculations if there are no emissions to calculate

            'Get the service area
            Dim vSA As ServiceArea_SpaceStation.interfaceSpaceStationSA = Nothing
            ' A victim group whose service area cannot be found only raises a warning. The
            ' computation continues with vSA Nothing, and the ES grid is then built from the
            ' victim group's own specific and test-point earth stations.
            If vGroup IsNot Nothing Then
                If vGroup.SANumber IsNot Nothing AndAlso vGroup.Parent.Diagrams IsNot Nothing Then
                    vSA = vGroup.Parent.Diagrams.FindSA(vGroup.SANumber, True)
                End If
                If vSA Is Nothing Then
                    OnWarningOccurred(New InterfaceDataEventArgs(vGroup, "No Service Area found associated with this group."))
                End If
            End If

            'Determine frequency overlap
            Dim overlap As Frequencies = iGroup.Freq
            ' With a victim, the reported overlap is the intersection of the two groups'
            ' frequencies. Without one, it is the interferer group's whole range.
            If vGroup IsNot Nothing Then
                overlap = vGroup.Freq.Intersect(iGroup.Freq)
            End If

            'Create list of limits to investigate
            Dim lstLimits As New List(Of PFD_Downlink_Limits.interfaceLimit)
            ' The empty string passed as the third argument is the same value used for
            ' ApplicableRegion below. CanApply decides per group pair which enabled limits take
            ' part.
            For Each limit In curLimits
                If limit.CanApply(vGroup, iGroup, "") Then
                    lstLimits.Add(limit)
                End If
            Next

            'Perform worst point search for each limit
            For Each iLimit In lstLimits
                ' The Try covers one limit at a time. A LimitException turns into an error event
                ' and the next limit is still checked, while other exceptions, including
                ' cancellation, leave this method.
                Dim lSA As ServiceArea_SpaceStation.interfaceSpaceStationSA = Nothing
                Try
                    'Get limiting service area
                    If UseLimitApplicableRegion Then
                        ' When the option is off, or the region comes back Nothing, lSA stays
                        ' Nothing and the grid is not restricted by the limit.
                        lSA = iLimit.ApplicableRegion(iGroup, "")
                    End If

                    'Retrieve ES Grid
                    Dim objGrid As DataCache.ESGrid = Retrieve_ESGrid(vGroup, vSA, lSA, iGroup)
                    ' An empty grid skips this limit silently, with no event.
                    If objGrid IsNot Nothing AndAlso objGrid.grid.Count > 0 Then

                        'Calculate For Each Emission in Interferer Group
                        For Each iEmiss In iGroup.Emissions
                            ' This runs inside the emission loop, so its warnings for a
                            ' non-qualifying steerable beam repeat once per emission.
                            If PerformArticle21Steerability(iGroup.Parent, iLimit) Then 'Calculations need to be performed for Art21 case

                                'Get pointing list
                                Dim objGridP As DataCache.ESGridPointing = Retrieve_ESGridPointing(iGroup)
                                ' A missing or empty pointing grid is reported as a message, not
                                ' an error, and no result is produced for this emission and limit.
                                If objGridP Is Nothing OrElse objGridP.grid.Count = 0 Then
                                    OnMessageOccurred(New InterfaceDataEventArgs(iGroup, "No valid pointing directions were found for the beam associated with this group."))
                                Else
                                    'Retrieve Steerable Limit Data
                                    Dim wGridP As DataCache.WorstESLocationWithPointing = Retrieve_WorstESLocationWithPointing(vGroup, iEmiss, objGrid, objGridP, iLimit, lSA, ct)
                                    ct.ThrowIfCancellationRequested()

                                    ' The search result is cached by grid, pointing grid and limit
                                    ' instance. Later emissions with the same three objects reuse
                                    ' it.
                                    If wGridP IsNot Nothing Then

                                        ' pointIndex selects from the ES grid and pointingIndex
                                        ' from the pointing grid. The gainPoint used below is the
                                        ' capped relative gain found for that pair.
                                        Dim esCoord As PointF = objGrid.grid(wGridP.pointIndex)
                                        Dim satLong As Single = iEmiss.Parent.Parent.Parent.OrbitalPosition
                                        ' Peak gain plus the relative gain at the point. For
                                        ' example, a 30 dBi peak and a capped -5 dB give 25 dBi.
                                        Dim sGain As Double = iEmiss.Parent.Parent.Gain + wGridP.gainPoint
                                        Dim res As New Result(esCoord, satLong, sGain, iEmiss.MaxPower, iEmiss.MaxPSD, iEmiss.NecessaryBandwidth)

                                        'Package results
                                        OnPerformedCalculation(New ResultEventArgs(New ResultDownlink(vGroup, iEmiss, objGridP.grid(wGridP.pointingIndex), overlap, iLimit, res)))
                                    End If

                                End If
                            Else

                                'Retrieve Standard Limit Data
                                Dim objGridW As DataCache.WorstESLocation = Retrieve_WorstESLocation(vGroup, iEmiss, objGrid, iLimit, ct)
                                ct.ThrowIfCancellationRequested()

                                If objGridW IsNot Nothing Then

                                    ' Because objGrid.gain is relative to the beam peak, a 30 dBi
                                    ' beam and a -3 dB grid gain give sGain 27.
                                    Dim esCoord As PointF = objGrid.grid(objGridW.pointIndex)
                                    Dim satLong As Single = iEmiss.Parent.Parent.Parent.OrbitalPosition
                                    Dim sGain As Double = iEmiss.Parent.Parent.Gain + objGrid.gain(objGridW.pointIndex)
                                    Dim res As New Result(esCoord, satLong, sGain, iEmiss.MaxPower, iEmiss.MaxPSD, iEmiss.NecessaryBandwidth)

                                    'Package results
                                    OnPerformedCalculation(New ResultEventArgs(New ResultDownlink(vGroup, iEmiss, overlap, iLimit, res)))
                                End If

                            End If
                        Next

                    End If

                Catch exL As PFD_Downlink_Limits.LimitException
                    ' Only this limit is abandoned. The message names the limit through its
                    ' ToString and appends the exception text.
                    OnErrorOccurred(New InterfaceDataEventArgs(iGroup, "Checking " & iLimit.ToString & " caused the following error: " & exL.Message))
                End Try
            Next

        End If

    End Sub
#End Region

#Region "Event Functions"
    ''' <summary>
    ''' Overridable so that a derived class can intercept or suppress any of the four notifications.
    ''' RaiseEvent does nothing when there are no subscribers.
    ''' </summary>
    Protected Overridable Sub OnErrorOccurred(ByVal e As InterfaceDataEventArgs)
        RaiseEvent ErrorOccurred(Me, e)
    End Sub

    Protected Overridable Sub OnWarningOccurred(ByVal e As InterfaceDataEventArgs)
        RaiseEvent WarningOccurred(Me, e)
    End Sub

    Protected Overridable Sub OnMessageOccurred(ByVal e As InterfaceDataEventArgs)
        RaiseEvent MessageOccurred(Me, e)
    End Sub

    Protected Overridable Sub OnPerformedCalculation(ByVal e As ResultEventArgs)
        RaiseEvent PerformedCalculation(Me, e)
    End Sub
#End Region

#Region "Data Cache"

#Region "Get Pointing Grid"
    ''' <summary>
    ''' Returns the pointing grid built from the interferer group's own service area, cached per
    ''' service area and beam instance. If that area cannot be found, it raises a warning and
    ''' returns Nothing, and the caller reports this as a message.
    ''' </summary>
    Private Function Retrieve_ESGridPointing(ByVal iGroup As cGroupData) As DataCache.ESGridPointing

        If Data Is Nothing Then
            Data = New DataCache
        End If

        'Get the SA associated to the beam
        Dim iSA As ServiceArea_SpaceStation.interfaceSpaceStationSA = Nothing
        If iGroup IsNot Nothing Then
            If iGroup.SANumber IsNot Nothing AndAlso iGroup.Parent.Diagrams IsNot Nothing Then
                iSA = iGroup.Parent.Diagrams.FindSA(iGroup.SANumber, True)
            End If
            If iSA Is Nothing Then
                OnWarningOccurred(New InterfaceDataEventArgs(iGroup, "No Service Area found associated with this group."))
                Return Nothing
            End If
        End If

        'Retrieve Grid
        Dim objGrid As DataCache.ESGridPointing = Nothing
        ' Matching is by reference. An equal but separately loaded service area or beam produces a
        ' new grid.
        objGrid = Data.lstESGridPointing.Find(iSA, iGroup.Parent)
        If objGrid Is Nothing Then
            objGrid = New DataCache.ESGridPointing(iSA, iGroup.Parent, ct)
            Data.lstESGridPointing.Add(objGrid)
        End If

        Return objGrid

    End Function
#End Region

#Region "Get ES Grid"
    ''' <summary>
    ''' Chooses one of four ESGrid constructors and the matching Find overload according to whether
    ''' a victim group and a limiting service area are present. An existing grid is reused, and
    ''' otherwise the new one is built and stored.
    ''' </summary>
    Private Function Retrieve_ESGrid(ByVal vGroup As cGroupData, ByVal victimSA As ServiceArea_SpaceStation.interfaceSpaceStationSA, ByVal limitSA As ServiceArea_SpaceStation.interfaceSpaceStationSA, ByVal iGroup As cGroupData) As DataCache.ESGrid

        If Data Is Nothing Then
            Data = New DataCache
        End If

        Dim objGrid As DataCache.ESGrid = Nothing
        ' Interferer-only pass: the grid is built from a default area derived from the beam's
        ' orbital position, or from that area filtered by the limiting service area.
        If vGroup Is Nothing Then
            If limitSA Is Nothing Then

                'Get ES grid inside the Service Area
                objGrid = Data.lstESGrid.Find(iGroup.Parent)
                ' Keyed on the interferer beam alone, so all groups of one beam share this grid.
                If objGrid Is Nothing Then
                    objGrid = New DataCache.ESGrid(iGroup.Parent, ct)
                    Data.lstESGrid.Add(objGrid)
                End If

            Else

                'Get ES grid inside the Limiting Service Area
                objGrid = Data.lstESGrid.Find(iGroup, limitSA)
                ' Keyed on the interferer group and limiting service area, because
                ' ApplicableRegion is evaluated per group.
                If objGrid Is Nothing Then
                    objGrid = New DataCache.ESGrid(iGroup, limitSA, ct)
                    Data.lstESGrid.Add(objGrid)
                End If

            End If

        Else

            ' Paired pass: the grid is drawn from the victim service area plus the victim group's
            ' earth stations, with the limiting service area applied when present.
            If limitSA Is Nothing Then

                'Get ES grid inside the victim Service Area
                objGrid = Data.lstESGrid.Find(vGroup, victimSA, iGroup.Parent)
                ' victimSA may be Nothing here after the earlier warning. It is stored as part of
                ' the key either way.
                If objGrid Is Nothing Then
                    objGrid = New DataCache.ESGrid(vGroup, victimSA, iGroup.Parent, ct)
                    Data.lstESGrid.Add(objGrid)
                End If

            Else

                'Get ES grid inside the union of the Limiting Service Area
                objGrid = Data.lstESGrid.Find(vGroup, victimSA, iGroup, limitSA)
                ' Keyed on all four objects, because the grid is the intersection of the victim
                ' and limiting areas.
                If objGrid Is Nothing Then
                    objGrid = New DataCache.ESGrid(vGroup, victimSA, iGroup, limitSA, ct)
                    Data.lstESGrid.Add(objGrid)
                End If

            End If

        End If

        Return objGrid

    End Function
#End Region

#Region "Get Worst ES Location"
    ''' <summary>
    ''' Finds the grid point with the smallest Delta, meaning closest to or furthest past the limit,
    ''' for one emission. The result is cached by grid and limit.
    ''' </summary>
    Private Function Retrieve_WorstESLocation(ByVal vGroup As cGroupData, ByVal iEmiss As cEmissionData, ByVal objGrid As DataCache.ESGrid, ByVal objLimit As PFD_Downlink_Limits.interfaceLimit, ByVal ct As CancellationToken) As DataCache.WorstESLocation

        If Data Is Nothing Then
            Data = New DataCache
        End If

        'Check if worst data is stored in the cache
        Dim objRes As DataCache.WorstESLocation = Data.lstWorstESLocation.Find(objGrid, objLimit)

        'If the worst results are not stored, calculate and store
        If objRes Is Nothing Then
            ' The cache key holds only the grid and limit instances, not the emission or victim
            ' group. The first call for a pair fixes the stored index for every later call with
            ' the same pair.
            Dim dblMarginVal As Double? = Nothing
            Dim intIndex As Integer? = Nothing
            For i As Integer = 0 To objGrid.grid.Count - 1 'Iterate through grid
                Dim esCoord As PointF = objGrid.grid(i)
                Dim satLong As Single = iEmiss.Parent.Parent.Parent.OrbitalPosition
                ' Peak beam gain plus the point's relative gain. This is the same sum PFD_Downlink
                ' uses when it rebuilds the result for the chosen point.
                Dim sGain As Double = iEmiss.Parent.Parent.Gain + objGrid.gain(i)
                Dim res As New Result(esCoord, satLong, sGain, iEmiss.MaxPower, iEmiss.MaxPSD, iEmiss.NecessaryBandwidth)

                If res IsNot Nothing Then
                    Dim dblVal As Double = objLimit.Delta(vGroup, iEmiss.Parent, res) 'Determine margin value

                    ' The strict less-than keeps the earliest of tied points. Since the grid is
                    ' sorted by descending gain, that is the higher-gain point. For example,
                    ' deltas 3, -1, -1, 2 select index 1.
                    If dblMarginVal Is Nothing OrElse dblVal < dblMarginVal Then 'Only save values that are closer to (or cross) the limit value
                        intIndex = i
                        dblMarginVal = dblVal
                    End If
                End If

                ct.ThrowIfCancellationRequested()
            Next

            ' Stays Nothing only for an empty grid, in which case nothing is cached and Nothing is
            ' returned.
            If intIndex IsNot Nothing Then 'Should only be nothing if there are no valid values
                objRes = New DataCache.WorstESLocation(objGrid, intIndex, objLimit)
                Data.lstWorstESLocation.Add(objRes)
            End If

        End If

        Return objRes

    End Function
#End Region

#Region "Get Worst ES Location with Pointing"
    ''' <summary>
    ''' Cached by grid, pointing grid and limit instance, like the standard search. The search runs
    ''' with blnWorstCase False.
    ''' </summary>
    Private Function Retrieve_WorstESLocationWithPointing(ByVal vGroup As cGroupData, ByVal iEmiss As cEmissionData, ByVal objGrid As DataCache.ESGrid, ByVal objGridP As DataCache.ESGridPointing, ByVal objLimit As PFD_Downlink_Limits.interfaceLimit, ByVal limitSA As ServiceArea_SpaceStation.interfaceSpaceStationSA, ByVal ct As CancellationToken) As DataCache.WorstESLocationWithPointing

        If Data Is Nothing Then
            Data = New DataCache
        End If

        'Check if worst data is stored in the cache
        Dim objRes As DataCache.WorstESLocationWithPointing = Data.lstWorstESLocationWithPointing.Find(objGrid, objGridP, objLimit)

        'If the worst results are not stored, calculate and store
        If objRes Is Nothing Then

            ' A Nothing result is not cached, so the search is repeated on the next call with the
            ' same keys.
            objRes = Construct_ESLocationWithPointing(vGroup, iEmiss, objGrid, objGridP, objLimit, False, ct)

            If objRes IsNot Nothing Then
                Data.lstWorstESLocationWithPointing.Add(objRes)
            End If

        End If

        Return objRes

    End Function
#End Region

#End Region

#Region "Array24 - Art21 Table"
    ''' <summary>
    ''' The checks run in order: options and steerability first, then Appendix 30B, then the minimum
    ''' gain. A beam reaching the gain test already has a gain value, because both Run overloads
    ''' skip gainless interferer beams.
    ''' </summary>
    Private Function PerformArticle21Steerability(ByVal objBeam As cBeamData, ByVal objLimit As PFD_Downlink_Limits.interfaceLimit) As Boolean
        If ApplyArticle21SteerableBeamMethod AndAlso objLimit.AllowArticle21SteerableMethod AndAlso objBeam.IsSteerable Then
            If objBeam.Parent.PlanID = FilingData.NoticeData.typPlanID.AP30B Then
                OnWarningOccurred(New InterfaceDataEventArgs(objBeam, "Article 21 Steerable Method cannot be used on Appendix 30B beams."))
            ElseIf objBeam.Gain.Value < MinSteerableGain Then
                OnWarningOccurred(New InterfaceDataEventArgs(objBeam, "Beam cannot be treated as steerable as gain is < " & CStr(MinSteerableGain) & " dBi."))
            Else
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' For each pointing direction, moves the boresight of a default Article 21 antenna to that
    ''' direction. It caps each earth station's relative gain, finds the earth station with the
    ''' smallest margin, and then chooses among the pointings by comparing those margins.
    ''' </summary>
    Private Function Construct_ESLocationWithPointing(ByVal vGroup As cGroupData, ByVal iEmiss As cEmissionData, ByVal objGrid As DataCache.ESGrid, ByVal objGridP As DataCache.ESGridPointing, ByVal objLimit As PFD_Downlink_Limits.interfaceLimit, ByVal blnWorstCase As Boolean, ByVal ct As CancellationToken) As DataCache.WorstESLocationWithPointing

        ' A new antenna is created on each call, and its boresight is reassigned for every
        ' pointing. No antenna state is carried between searches.
        Dim objAntenna = New Antenna_SpaceStation.Article21SteerableDefault
        objAntenna.OrbitalLocation = iEmiss.Parent.Parent.Parent.OrbitalPosition
        Dim sngGainMax As Single = iEmiss.Parent.Parent.Gain.Value 'Satellite maximum gain of interfering beam

        Dim maxPointingIndex As Integer? = Nothing 'Index of the pointing coordinate with the worst limit value
        Dim maxPointingMargin As Double? = Nothing 'Limit value compare with link
        Dim maxPointIndex As Integer? = Nothing 'Index of the earth station with the worst limit value
        Dim maxGainRel As Single? = Nothing 'satellite relative gain (dB) towards ES with worst pointing
        For x = 0 To objGridP.grid.Count - 1 'Search all pointing directions
            Dim dblMarginVal As Double? = Nothing
            Dim pointingCoord As PointF = objGridP.grid(x)
            If dblMarginVal Is Nothing OrElse dblMarginVal.Value > 0 Then
                objAntenna.boresight = pointingCoord
                ' The absolute gains are computed for the whole ES grid at the current boresight.
                ' Index y of lstGainAbs lines up with objGrid.grid(y).
                Dim lstGainAbs = objAntenna.lstGain(sngGainMax, objGrid.grid, Antenna_SpaceStation.typGain.IgnorePointingAndRotationalError, Nothing, ct) 'Create a list of ABSOLUTE gains for the earth station location grid prior to applying Art21

                Dim curPointIndex As Integer? = Nothing
                Dim curPointingMargin As Double? = Nothing
                Dim sngCurGainRel As Single? = Nothing
                For y = 0 To objGrid.grid.Count - 1 'loop through earth station location
                    Dim pointCoord As PointF = objGrid.grid(y)
                    ' The capped relative gain is the lower of the beam's own relative gain and
                    ' the steered gain below the peak.
                    Dim sngGainPointRel As Single = Article21AntennaGainLookup(objGrid.gain(y), sngGainMax, lstGainAbs(y)) 'Apply Earth Station Antenna gain cap as per Art21
                    Dim res As New Result(pointCoord, iEmiss.Parent.Parent.Parent.OrbitalPosition, sngGainMax + sngGainPointRel, iEmiss.MaxPower, iEmiss.MaxPSD, iEmiss.NecessaryBandwidth)
                    dblMarginVal = objLimit.Delta(vGroup, iEmiss.Parent, res) 'Determine margin value
                    ' The minimum margin for this pointing, with ties keeping the earliest and
                    ' therefore higher-gain earth station, plus the capped gain that produced it.
                    If curPointIndex Is Nothing OrElse dblMarginVal < curPointingMargin.Value Then 'Save earth station limiting location
                        curPointIndex = y
                        curPointingMargin = dblMarginVal
                        sngCurGainRel = sngGainPointRel
                    End If
                    ct.ThrowIfCancellationRequested()
                Next

                If curPointIndex IsNot Nothing Then
                    ' The first pointing seeds the choice. With blnWorstCase False, the pointing
                    ' whose minimum margin is largest wins. With True, the smallest wins. For
                    ' example, minima of -2 and 1 pick the second pointing when False and the
                    ' first when True.
                    If maxPointIndex Is Nothing OrElse (blnWorstCase AndAlso curPointingMargin.Value < maxPointingMargin.Value) OrElse (Not blnWorstCase AndAlso curPointingMargin.Value > maxPointingMargin.Value) Then
                        maxGainRel = sngCurGainRel
                        maxPointIndex = curPointIndex
                        maxPointingMargin = curPointingMargin
                        maxPointingIndex = x
                    End If
                End If
            End If
            ct.ThrowIfCancellationRequested()
        Next

        ' Stays Nothing only when the pointing grid or the ES grid is empty.
        If maxPointingIndex IsNot Nothing Then
            ' Callers index objGrid with pointIndex and objGridP with pointingIndex, so swapping
            ' these breaks both lookups.
            Return New DataCache.WorstESLocationWithPointing(objGrid, objGridP, maxPointIndex, maxPointingIndex, maxGainRel, objLimit)
        End If

        Return Nothing
    End Function
    ''' <summary>
    ''' Example: relGainGIMS -3, peak 30 and antenna gain 25 give min(-3, -5) = -5. A Nothing
    ''' antenna gain leaves the value at -3.
    ''' </summary>
    Private Function Article21AntennaGainLookup(ByVal relGainGIMS As Single, ByVal sngGainMax As Single, ByVal gainAntenna As Single?) As Single
        If gainAntenna IsNot Nothing Then
            Return Math.Min(relGainGIMS, (gainAntenna - sngGainMax).Value)
        End If
        Return relGainGIMS
    End Function
#End Region

    ''' <summary>
    ''' One reported outcome: the victim group, which is Nothing for the interferer-only pass, the
    ''' emission, the frequency overlap, the limit, and the computed Result.
    ''' </summary>
    <Serializable> _
    Public Class ResultDownlink
        Public vGroup As cGroupData
        ''' <summary>
        ''' Set only by the Article 21 path, to the pointing grid coordinate of the chosen
        ''' boresight.
        ''' </summary>
        Public iPointing As PointF? = Nothing
        Public iEmiss As cEmissionData
        Public overlap As Frequencies
        Public limit As PFD_Downlink_Limits.interfaceLimit
        Public Result As Result

        Public Sub New()
        End Sub
        Public Sub New(ByVal _vGroup As cGroupData, ByVal _iEmiss As cEmissionData, ByVal _overlap As Frequencies, ByVal _limit As PFD_Downlink_Limits.interfaceLimit, ByVal _result As Result)
            vGroup = _vGroup
            iEmiss = _iEmiss
            overlap = _overlap
            limit = _limit
            Result = _result
        End Sub

        Public Sub New(ByVal _vGroup As cGroupData, ByVal _iEmiss As cEmissionData, ByVal _iPointing As PointF?, ByVal _overlap As Frequencies, ByVal _limit As PFD_Downlink_Limits.interfaceLimit, ByVal _result As Result)
            vGroup = _vGroup
            iPointing = _iPointing
            iEmiss = _iEmiss
            overlap = _overlap
            limit = _limit
            Result = _result
        End Sub

        ''' <summary>
        ''' Deep copies the result. The emission's group, beam and notice are cloned and relinked,
        ''' as is the victim group's chain when present, so the copy does not share parent objects
        ''' with live notice data. iEmiss, overlap, Result and limit must all be non-null.
        ''' </summary>
        Function Clone() As ResultDownlink
            Dim res = New ResultDownlink
            With res
                If vGroup IsNot Nothing Then
                    .vGroup = vGroup.Clone
                    Dim vBeam = vGroup.Parent.Clone
                    Dim vNotice = vGroup.Parent.Parent.Clone
                    .vGroup.Parent = vBeam
                    vBeam.Parent = vNotice
                End If
                .iEmiss = iEmiss.Clone
                Dim iGroup = iEmiss.Parent.Clone
                Dim iBeam = iEmiss.Parent.Parent.Clone
                Dim iNotice = iEmiss.Parent.Parent.Parent.Clone
                .iEmiss.Parent = iGroup
                iGroup.Parent = iBeam
                iBeam.Parent = iNotice

                ' PointF? is a value type, so assignment is enough to copy it.
                .iPointing = iPointing
                .overlap = overlap.Clone
                .Result = Result.Clone
                .limit = limit.Clone()
            End With
            Return res
        End Function
    End Class
    ''' <summary>
    ''' The link quantities at one earth-station point. The PFD figures are derived on each read
    ''' from the stored gain, power and distance.
    ''' </summary>
    <Serializable> _
    Public Class Result
        Public esLocation As PointF
        Public satLong As Single
        Public sGain As Double
        ''' <summary>
        ''' When FiledPower is Nothing, Power falls back to the PSD plus the bandwidth term.
        ''' </summary>
        Public FiledPower As Double?
        Public PSD As Double
        Public NecessaryBandwidth As Double

        ReadOnly Property Distance As Double
            Get
                Return CommonRoutines.DistanceEStoSat(satLong, esLocation)
            End Get
        End Property
        ReadOnly Property Power As Double
            Get
                If FiledPower Is Nothing Then
                    ' Example: PSD -40 and NecessaryBandwidth 36 give 10*log10(36000), about
                    ' 45.56, so Power is about 5.56.
                    Return PSD + (10 * (Math.Log10(NecessaryBandwidth * 1000)))
                Else
                    Return FiledPower
                End If
            End Get
        End Property
        ReadOnly Property PFD As Double
            Get
                ' Total-power flux density: gain plus power minus spreading loss. PFDd uses the
                ' density instead of the total power.
                Return sGain + Power - SpreadingLoss
            End Get
        End Property
        ReadOnly Property PFDd() As Double
            Get
                Return sGain + PSD - SpreadingLoss
            End Get
        End Property
        ReadOnly Property SpreadingLoss() As Double
            Get
                ' 10*log10(4*pi*r^2) with r = Distance*1000. For example, Distance 36000 gives r =
                ' 3.6e7 and a loss of about 162.12 dB.
                Return 10 * Math.Log10(12.566370614359172 * Math.Pow(Distance * 1000, 2))
            End Get
        End Property

        Public Sub New()
        End Sub
        Public Sub New(ByVal _esLocation As PointF, ByVal _satLong As Single, ByVal _sGain As Double, ByVal _FiledPower As Nullable(Of Double), ByVal _PSD As Double, ByVal _NecessaryBandwidth As Double)
            esLocation = _esLocation
            satLong = _satLong
            sGain = _sGain
            FiledPower = _FiledPower
            PSD = _PSD
            NecessaryBandwidth = _NecessaryBandwidth
        End Sub

        ''' <summary>
        ''' All members are value types or Nullable, so a new instance built from them shares
        ''' nothing with the original.
        ''' </summary>
        Public Function Clone() As Result
            Return New Result(esLocation, satLong, sGain, FiledPower, PSD, NecessaryBandwidth)
        End Function
    End Class

    ''' <summary>
    ''' Holds four memo lists. Their Find methods compare by reference, so an entry is reused only
    ''' for the very same grid, service area, group, beam and limit objects. Entries are never
    ''' removed; ClearCache replaces the whole cache.
    ''' </summary>
    <Serializable> _
    Public Class DataCache
        Public lstESGrid As ESGridList
        Public lstESGridPointing As ESGridPointingList
        Public lstWorstESLocation As WorstESLocationList
        Public lstWorstESLocationWithPointing As WorstESLocationWithPointingList

        Public Sub New()
            Me.lstESGrid = New ESGridList
            Me.lstESGridPointing = New ESGridPointingList
            Me.lstWorstESLocation = New WorstESLocationList
            Me.lstWorstESLocationWithPointing = New WorstESLocationWithPointingList
        End Sub

        <Serializable> _
        Public Class ESGridList
            Inherits List(Of ESGrid)
            Public Sub New()
                MyBase.New()
            End Sub

            ''' <summary>
            ''' Matches an entry with vSA and iGroup both Nothing and the same beam instance. The
            ''' first match in insertion order is returned.
            ''' </summary>
            Public Overloads Function Find(ByVal iBeam As cBeamData) As ESGrid
                For Each item As ESGrid In Me
                    If item.vSA Is Nothing AndAlso item.iGroup Is Nothing AndAlso item.iBeam Is iBeam Then 'inside iBeam service area
                        Return item
                    End If
                Next
                Return Nothing
            End Function

            ''' <summary>
            ''' Matches on vSA Nothing and the same interferer group and limiting service area
            ''' instances.
            ''' </summary>
            Public Overloads Function Find(ByVal iGroup As cGroupData, ByVal limitSA As ServiceArea_SpaceStation.interfaceSpaceStationSA) As ESGrid
                For Each item As ESGrid In Me
                    If item.vSA Is Nothing AndAlso item.iGroup Is iGroup AndAlso item.limitSA Is limitSA Then 'inside limitSA
                        Return item
                    End If
                Next
                Return Nothing
            End Function

            ''' <summary>
            ''' Matches on the same victim group, victim service area and beam, with iGroup Nothing.
            ''' </summary>
            Public Overloads Function Find(ByVal vGroup As cGroupData, ByVal vSA As ServiceArea_SpaceStation.interfaceSpaceStationSA, ByVal iBeam As cBeamData) As ESGrid
                For Each item As ESGrid In Me
                    If item.vGroup Is vGroup AndAlso item.vSA Is vSA AndAlso item.iGroup Is Nothing AndAlso item.iBeam Is iBeam Then 'inside vSA
                        Return item
                    End If
                Next
                Return Nothing
            End Function

            ''' <summary>
            ''' Matches on all four reference keys.
            ''' </summary>
            Public Overloads Function Find(ByVal vGroup As cGroupData, ByVal vSA As ServiceArea_SpaceStation.interfaceSpaceStationSA, ByVal iGroup As cGroupData, ByVal limitSA As ServiceArea_SpaceStation.interfaceSpaceStationSA) As ESGrid
                For Each item As ESGrid In Me
                    If item.vGroup Is vGroup AndAlso item.vSA Is vSA AndAlso item.iGroup Is iGroup AndAlso item.limitSA Is limitSA Then 'inside vSA union limitSA
                        Return item
                    End If
                Next
                Return Nothing
            End Function
        End Class
        <Serializable> _
        Public Class ESGrid
            Public vSA As ServiceArea_SpaceStation.interfaceSpaceStationSA = Nothing
            Public vGroup As cGroupData = Nothing
            Public iBeam As cBeamData = Nothing
            Public iGroup As cGroupData = Nothing
            Public limitSA As ServiceArea_SpaceStation.interfaceSpaceStationSA = Nothing
            ''' <summary>
            ''' grid and gain are parallel lists: gain(i) is the beam's relative gain at grid(i).
            ''' After GenerateGrid they are ordered by descending gain.
            ''' </summary>
            Public grid As New List(Of PointF)
            Public gain As New List(Of Single)

            Public Sub New(ByVal _iBeam As cBeamData, ByVal ct As CancellationToken)
                iBeam = _iBeam
                GenerateGrid(ct)
            End Sub
            Public Sub New(ByVal _iGroup As cGroupData, ByVal _limitSA As ServiceArea_SpaceStation.interfaceSpaceStationSA, ByVal ct As CancellationToken)
                ' The beam is taken from the group's parent, so the antenna used for gains is the
                ' interferer beam's.
                iBeam = _iGroup.Parent
                iGroup = _iGroup
                limitSA = _limitSA
                GenerateGrid(ct)
            End Sub
            Public Sub New(ByVal _vGroup As cGroupData, ByVal _vSA As ServiceArea_SpaceStation.interfaceSpaceStationSA, ByVal _iBeam As cBeamData, ByVal ct As CancellationToken)
                vSA = _vSA
                vGroup = _vGroup
                iBeam = _iBeam
                GenerateGrid(ct)
            End Sub
            Public Sub New(ByVal _vGroup As cGroupData, ByVal _vSA As ServiceArea_SpaceStation.interfaceSpaceStationSA, ByVal _iGroup As cGroupData, ByVal _limitSA As ServiceArea_SpaceStation.interfaceSpaceStationSA, ByVal ct As CancellationToken)
                vGroup = _vGroup
                vSA = _vSA
                iBeam = _iGroup.Parent
                iGroup = _iGroup
                limitSA = _limitSA
                GenerateGrid(ct)
            End Sub
            ''' <summary>
            ''' Builds the candidate point list from the service areas and earth stations. It then
            ''' keeps only the points where the beam antenna returns a gain, and orders the points
            ''' by descending gain.
            ''' </summary>
            Private Sub GenerateGrid(ByVal ct As CancellationToken)

                'Set default Service Area
                Dim objSA = vSA 'Generally, service area = victim service area
                ' Without a victim group, a simple service area built at the beam antenna's
                ' orbital position replaces vSA.
                If vGroup Is Nothing Then 'If there is no group, generate default service area
                    objSA = New ServiceArea_SpaceStation.Simple(iBeam.Diagrams.antennaCO.OrbitalPosition(), "SA", "1", True)
                End If

                'Get base grid
                Dim baseGrid As New List(Of PointF)
                ' With no limiting area, the grid is every grid point of objSA plus the victim
                ' group's earth stations, or those earth stations alone when objSA is Nothing.
                If limitSA Is Nothing Then
                    If objSA IsNot Nothing Then
                        baseGrid = objSA.Grid(Options.Options.GridResolution, Nothing, True, ct)
                    End If
                    baseGrid.AddRange(EarthStationPoints(vGroup))
                Else
                    ' The limiting area's grid and the earth stations are filtered to those inside
                    ' objSA.
                    Dim lGrid = limitSA.Grid(Options.Options.GridResolution, Nothing, True, ct)
                    lGrid.AddRange(EarthStationPoints(vGroup))
                    If objSA IsNot Nothing Then
                        baseGrid = objSA.lstInsideSA(lGrid, Nothing, ct) 'NOTE: The base grid MUST be inside the victim service area
                    End If
                    ' If nothing survives, the roles are reversed: objSA's grid and the earth
                    ' stations are filtered by the limiting area. The result can still be empty.
                    If baseGrid Is Nothing OrElse baseGrid.Count = 0 Then 'If there are no points from the limiting SA are inside the victim SA, use the limiting SA as the grid
                        Dim vGrid As New List(Of PointF)
                        If objSA IsNot Nothing Then
                            vGrid = objSA.Grid(Options.Options.GridResolution, Nothing, True, ct)
                        End If
                        vGrid.AddRange(EarthStationPoints(vGroup))
                        baseGrid = limitSA.lstInsideSA(vGrid, Nothing, ct)
                    End If
                End If

                'Create antenna gain vectors sorted by greatest gain first
                If baseGrid IsNot Nothing AndAlso baseGrid.Count > 0 Then
                    Dim objAntenna = iBeam.Diagrams.antennaCO
                    ' Passing Nothing as the peak makes lstGain work from the antenna itself.
                    ' Points whose gain is Nothing are dropped so that grid and gain stay aligned.
                    Dim lstGain = objAntenna.lstGain(Nothing, baseGrid, Antenna_SpaceStation.typGain.IgnorePointingAndRotationalError, Nothing, ct)
                    For i = 0 To baseGrid.Count - 1
                        If lstGain(i) IsNot Nothing Then
                            grid.Add(baseGrid(i))
                            gain.Add(lstGain(i))
                        End If
                        ct.ThrowIfCancellationRequested()
                    Next

                    Dim Aval = grid.ToArray
                    Dim Bval = gain.ToArray

                    ' Array.Sort(keys, items) reorders the points by ascending gain. The reverse
                    ' copy below turns this into descending order. For example, gains -3, 0, -10
                    ' end up as 0, -3, -10. Array.Sort is not stable, so points with equal gain
                    ' may change order.
                    Array.Sort(Bval, Aval)

                    grid.Clear()
                    gain.Clear()
                    For i = Aval.Count - 1 To 0 Step -1
                        grid.Add(Aval(i))
                        gain.Add(Bval(i))
                        ct.ThrowIfCancellationRequested()
                    Next
                End If

            End Sub

            ''' <summary>
            ''' Only Specific and TestPoint associated earth stations that have a location are
            ''' added. A Nothing group yields an empty list.
            ''' </summary>
            Private Function EarthStationPoints(ByVal group As cGroupData) As List(Of PointF)
                Dim res As New List(Of PointF)
                If group IsNot Nothing Then
                    For Each item In group.AssociatedEarthStations
                        Select Case item.Type
                            Case FilingData.AssociatedEarthStationData.typAssociatedEarthStation.Specific, FilingData.AssociatedEarthStationData.typAssociatedEarthStation.TestPoint
                                If item.Location IsNot Nothing Then
                                    res.Add(item.Location)
                                End If
                        End Select
                    Next
                End If
                Return res
            End Function
        End Class
        <Serializable> _
        Public Class ESGridPointingList
            Inherits List(Of ESGridPointing)
            Public Sub New()
                MyBase.New()
            End Sub

            ''' <summary>
            ''' Matches by reference on both the beam and the service area.
            ''' </summary>
            Public Overloads Function Find(ByVal iSA As ServiceArea_SpaceStation.interfaceSpaceStationSA, ByVal iBeam As cBeamData) As ESGridPointing
                For Each item As ESGridPointing In Me
                    If item.iBeam Is iBeam AndAlso item.iSA Is iSA Then
                        Return item
                    End If
                Next
                Return Nothing
            End Function
        End Class
        ''' <summary>
        ''' Candidate boresight directions for the Article 21 search, drawn from the interferer
        ''' group's own service area.
        ''' </summary>
        <Serializable> _
        Public Class ESGridPointing
            Public iSA As ServiceArea_SpaceStation.interfaceSpaceStationSA = Nothing
            Public iBeam As cBeamData = Nothing
            Public grid As New List(Of PointF)
            Public gain As New List(Of Single)

            Public Sub New(ByVal _iSA As ServiceArea_SpaceStation.interfaceSpaceStationSA, ByVal _iBeam As cBeamData, ByVal ct As CancellationToken)
                iSA = _iSA
                iBeam = _iBeam
                GenerateGrid(ct)
            End Sub

            Private Sub GenerateGrid(ByVal ct As CancellationToken)
                ' With no service area, the grid stays empty, and the caller reports that no
                ' pointing directions were found.
                If iSA IsNot Nothing Then 'Default grid is the iSA

                    'Get pointing grid
                    Dim baseGrid = iSA.Grid(Options.Options.GridResolution, Nothing, True, ct)

                    'Create antenna gain vectors sorted by greatest gain first
                    If baseGrid IsNot Nothing AndAlso baseGrid.Count > 0 Then
                        Dim objAntenna = iBeam.Diagrams.antennaCO
                        Dim lstGain = objAntenna.lstGain(Nothing, baseGrid, Antenna_SpaceStation.typGain.IgnorePointingAndRotationalError, Nothing, ct)
                        For i = 0 To baseGrid.Count - 1
                            ' Only points where the antenna returns a gain of exactly 0 are kept
                            ' as pointing candidates.
                            If lstGain(i) IsNot Nothing AndAlso lstGain(i) = 0 Then
                                grid.Add(baseGrid(i))
                                gain.Add(lstGain(i))
                            End If
                        Next

                        Dim Aval = grid.ToArray
                        Dim Bval = gain.ToArray

                        Array.Sort(Bval, Aval)

                        grid.Clear()
                        gain.Clear()
                        For i = Aval.Count - 1 To 0 Step -1
                            grid.Add(Aval(i))
                            gain.Add(Bval(i))
                        Next
                    End If

                End If
            End Sub
        End Class

        <Serializable> _
        Public Class WorstESLocationList
            Inherits List(Of WorstESLocation)
            Public Sub New()
                MyBase.New()
            End Sub

            ''' <summary>
            ''' Matches by reference on the grid and limit. Emission and victim group are not part
            ''' of the key.
            ''' </summary>
            Public Overloads Function Find(ByVal objGrid As ESGrid, ByVal objLimit As PFD_Downlink_Limits.interfaceLimit) As WorstESLocation
                For Each item As WorstESLocation In Me
                    If item.objGrid Is objGrid AndAlso item.objLimit Is objLimit Then
                        Return item
                    End If
                Next
                Return Nothing
            End Function
        End Class
        ''' <summary>
        ''' pointIndex refers into objGrid's grid and gain lists.
        ''' </summary>
        <Serializable> _
        Public Class WorstESLocation
            Public objGrid As ESGrid
            Public objLimit As PFD_Downlink_Limits.interfaceLimit
            Public pointIndex As Integer

            Public Sub New(ByVal _objGrid As ESGrid, ByVal _pointIndex As Integer, ByVal _objLimit As PFD_Downlink_Limits.interfaceLimit)
                objGrid = _objGrid
                pointIndex = _pointIndex
                objLimit = _objLimit
            End Sub
        End Class

        <Serializable> _
        Public Class WorstESLocationWithPointingList
            Inherits List(Of WorstESLocationWithPointing)
            Public Sub New()
                MyBase.New()
            End Sub

            ''' <summary>
            ''' Matches by reference on the ES grid, the pointing grid and the limit.
            ''' </summary>
            Public Overloads Function Find(ByVal objGrid As ESGrid, ByVal objGridB As ESGridPointing, ByVal objLimit As PFD_Downlink_Limits.interfaceLimit) As WorstESLocationWithPointing
                For Each item As WorstESLocationWithPointing In Me
                    If item.objGrid Is objGrid AndAlso item.objGridB Is objGridB AndAlso item.objLimit Is objLimit Then
                        Return item
                    End If
                Next
                Return Nothing
            End Function
        End Class
        <Serializable> _
        Public Class WorstESLocationWithPointing
            Public objGrid As ESGrid
            Public objGridB As ESGridPointing
            Public objLimit As PFD_Downlink_Limits.interfaceLimit
            Public pointIndex As Integer
            Public pointingIndex As Integer
            ''' <summary>
            ''' The capped relative gain at pointIndex for the chosen pointing. It is added to the
            ''' beam peak to rebuild the result.
            ''' </summary>
            Public gainPoint As Single

            Public Sub New(ByVal _objGrid As ESGrid, ByVal _objGridB As ESGridPointing, ByVal _pointIndex As Integer, ByVal _pointingIndex As Integer, ByVal _gainPoint As Single, ByVal _objLimit As PFD_Downlink_Limits.interfaceLimit)
                objGrid = _objGrid
                objGridB = _objGridB
                pointIndex = _pointIndex
                gainPoint = _gainPoint
                objLimit = _objLimit
                pointingIndex = _pointingIndex
            End Sub
        End Class
    End Class
End Class
End Namespace
