Imports ZendaDor.Coordination.CommonRoutines
Imports System.CodeDom
Imports ZendaDor.Interference

Namespace Coordination
Partial Public Class Appendix5
#Region " Article 9 "

    ''' <summary>
    ''' Perform coordination analysis as per RR9.7B
    ''' </summary>
    ''' <param name="vNotice">The victim notice</param>
    ''' <param name="iNotice">The causing notice</param>
    ''' <remarks>As per RR Articles 9.7, 9.7A & 9.7b</remarks>
    Public Sub Run9_7B(ByVal vNotice As Data.cNoticeData, ByVal iNotice As Data.cNoticeData)
        ' Only a specific earth station victim against a non-geostationary interferer is examined.
        ' Every other pairing returns without raising anything.
        If vNotice.NoticeType = FilingData.NoticeData.typNoticeType.SpecificES Then
            If iNotice.NoticeType = FilingData.NoticeData.typNoticeType.NonGeo Then
                ' Bands in Hz are 10.7-11.7, 11.7-12.2, 12.2-12.75, 17.8-18.6 and 19.7-20.2 GHz.
                ' Only the part of a group overlap that lies inside these bands can be reported.
                Dim oFreqs As New Frequencies(New List(Of Frequency) From {
                    New Frequency(10700000000L, 11700000000L),
                    New Frequency(11700000000L, 12200000000L),
                    New Frequency(12200000000L, 12750000000L),
                    New Frequency(17800000000L, 18600000000L),
                    New Frequency(19700000000L, 20200000000L)
                }, True, 0L)
                ' Every victim beam is paired with every interferer beam, then every victim group
                ' with every interferer group, so the work grows with the product of all four
                ' counts. One event is raised per qualifying group pair, so a single pair of
                ' notices can raise many events.
                For Each vBeam In vNotice.Beams
                    For Each iBeam In iNotice.Beams
                        ' Only downlink beams of the interferer are considered. The direction of
                        ' the victim beam is not checked.
                        If iBeam.Direction = FilingData.BeamData.typEmissionDirection.Downlink Then
                            ' The beam-level overlap is only a pre-filter. The exact band is taken
                            ' from the group frequencies below.
                            If vBeam.ToFrequencies.IsOverlap(iBeam.ToFrequencies) Then
                                For Each vGroup In vBeam.Groups
                                    If FilingData.GroupData.IsSubjectToCoordination(vGroup.FindingsRemark) Then
                                        If (Not UseVictimConformityWithRR) OrElse (ConformsWithRR(vGroup)) Then
                                            ' A victim group in a secondary service never triggers
                                            ' 9.7B, even when every other test passes.
                                            If Not FilingData.GroupData.IsSecondaryService(vGroup.FindingsRemark) Then
                                                For Each iGroup In iBeam.Groups
                                                    If FilingData.GroupData.IsSubjectToCoordination(iGroup.FindingsRemark) Then
                                                        If (Not UseInterfererConformityWithRR) OrElse (ConformsWithRR(iGroup)) Then
                                                            ' With UsePriority off, the order of the two filings
                                                            ' is ignored and any pair qualifies.
                                                            If (Not UsePriority) OrElse (HasPriority(vGroup, iGroup)) Then
                                                                ' For example, a victim at 11.5-12.0 GHz and an
                                                                ' interferer at 11.9-12.5 GHz share 11.9-12.0 GHz.
                                                                ' That range lies inside the 11.7-12.2 GHz band, so
                                                                ' it survives the second intersection.
                                                                Dim Overlap As Frequencies = vGroup.Freq.Intersect(iGroup.Freq).Intersect(oFreqs)
                                                                If Overlap.Data.Count > 0 Then
                                                                    ' Include9_7B is read only here, after the overlap
                                                                    ' is found. With it off the loops still run, but
                                                                    ' nothing is raised.
                                                                    If Include9_7B Then
                                                                        'make sure is passes the 9.7A threshold
                                                                        If Pass9_7ABThreshold(Overlap, vGroup) Then
                                                                            'Notify that files apply
                                                                            OnNo9_7B(New Group2ResultEventArgs(vGroup, iGroup, Overlap))
                                                                        End If
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                    ' Cancellation is checked after each interferer
                                                    ' group and again after each interferer beam. A
                                                    ' cancelled run stops with an
                                                    ' OperationCanceledException, and events already
                                                    ' raised stay raised.
                                                    ct.ThrowIfCancellationRequested()
                                                Next
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        End If
                        ' This is reached even when the beams do not overlap, so a long run of
                        ' non-overlapping beams still responds to cancellation.
                        ct.ThrowIfCancellationRequested()
                    Next
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Perform coordination analysis as per RR9.12 (NGSO vs NGSO)
    ''' </summary>
    ''' <param name="vNotice">The victim notice</param>
    ''' <param name="iNotice">The causing notice</param>
    ''' <remarks>As per RR Article 5 Table 5.2 and Article 9.7</remarks>
    Public Sub Run9_12(ByVal vNotice As Data.cNoticeData, ByVal iNotice As Data.cNoticeData)
        ' A new RR9_11A is created on each call. The 9.12, 9.12A and 9.13 routines all use it and
        ' differ only in the notice types they accept and the event they raise.
        Dim fn As New RR9_11A
        'Continue only if the victim notice is non-geo
        If vNotice.NoticeType = FilingData.NoticeData.typNoticeType.NonGeo Then
            'Continue only if the causing notice is non-geo
            If iNotice.NoticeType = FilingData.NoticeData.typNoticeType.NonGeo Then
                'Continue only if both notices are both in Plan(1) or non-Plan(0) bands
                If vNotice.PlanID = FilingData.NoticeData.typPlanID.None AndAlso iNotice.PlanID = FilingData.NoticeData.typPlanID.None Then
                    ' Only pairs where both PlanID values are 0 reach here. A nonzero PlanID on
                    ' either notice skips the whole pair.
                    For Each vBeam In vNotice.Beams
                        For Each iBeam In iNotice.Beams
                            'Continue only if the causing beam frequencies overlap the victim beam freqs
                            If vBeam.ToFrequencies.IsOverlap(iBeam.ToFrequencies) Then
                                For Each vGroup In vBeam.Groups
                                    'Continue only if the victim GROUP is subject to coordination
                                    If FilingData.GroupData.IsSubjectToCoordination(vGroup.FindingsRemark) Then
                                        'If necessary check if the victim Group conforms to the RR
                                        If (Not UseVictimConformityWithRR) OrElse (ConformsWithRR(vGroup)) Then
                                            For Each iGroup In iBeam.Groups
                                                'Continue only if the victim GROUP is subject to coordination
                                                If FilingData.GroupData.IsSubjectToCoordination(iGroup.FindingsRemark) Then
                                                    'If necessary check if the causing Group conforms to the RR
                                                    If (Not UseInterfererConformityWithRR) OrElse (ConformsWithRR(iGroup)) Then
                                                        'Continue only if victim is of higher or equal priority 
                                                        If (Not UsePriority) OrElse (HasPriority(vGroup, iGroup)) Then
                                                            ' An empty intersection means the groups share no
                                                            ' spectrum, and nothing is raised for them.
                                                            Dim fOverlap As Frequencies = vGroup.Freq.Intersect(iGroup.Freq)
                                                            If fOverlap.Data.Count > 0 Then
                                                                ' Applies may return Nothing or an empty list, and
                                                                ' both mean no event. Otherwise one event is raised
                                                                ' per returned entry, each carrying its own services
                                                                ' and frequency range.
                                                                Dim lServices = fn.Applies(fOverlap, vGroup, iGroup)
                                                                If Not lServices Is Nothing AndAlso lServices.Count > 0 Then
                                                                    For Each itm In lServices
                                                                        OnNo9_12(New GroupExResultEventArgs(vGroup, iGroup, itm.Services, itm.Freq))
                                                                    Next
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                                ct.ThrowIfCancellationRequested()
                                            Next
                                        End If
                                    End If
                                Next
                            End If
                            ct.ThrowIfCancellationRequested()
                        Next
                    Next
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Perform coordination analysis as per RR9.12A (NGSO vs GSO)
    ''' </summary>
    ''' <param name="vNotice">The victim notice</param>
    ''' <param name="iNotice">The causing notice</param>
    ''' <remarks>As per RR Article 5 Table 5.2 and Article 9.7</remarks>
    Public Sub Run9_12A(ByVal vNotice As Data.cNoticeData, ByVal iNotice As Data.cNoticeData)
        ' The victim must be GSO and the interferer NGSO. Run9_13 handles the opposite pairing.
        Dim fn As New RR9_11A
        'Continue only if the victim notice is geo
        If vNotice.NoticeType = FilingData.NoticeData.typNoticeType.Geo Then
            'Continue only if the causing notice is non-geo
            If iNotice.NoticeType = FilingData.NoticeData.typNoticeType.NonGeo Then
                'Continue only if both notices are both in Plan(1) or non-Plan(0) bands
                If vNotice.PlanID = FilingData.NoticeData.typPlanID.None AndAlso iNotice.PlanID = FilingData.NoticeData.typPlanID.None Then
                    For Each vBeam In vNotice.Beams
                        For Each iBeam In iNotice.Beams
                            'Continue only if the causing beam frequencies overlap the victim beam freqs
                            If vBeam.ToFrequencies.IsOverlap(iBeam.ToFrequencies) Then
                                For Each vGroup In vBeam.Groups
                                    'Continue only if the victim GROUP is subject to coordination
                                    If FilingData.GroupData.IsSubjectToCoordination(vGroup.FindingsRemark) Then
                                        'If necessary check if the victim Group conforms to the RR
                                        If (Not UseVictimConformityWithRR) OrElse (ConformsWithRR(vGroup)) Then
                                            For Each iGroup In iBeam.Groups
                                                'Continue only if the victim GROUP is subject to coordination
                                                If FilingData.GroupData.IsSubjectToCoordination(iGroup.FindingsRemark) Then
                                                    'If necessary check if the causing Group conforms to the RR
                                                    If (Not UseInterfererConformityWithRR) OrElse (ConformsWithRR(iGroup)) Then
                                                        'Continue only if victim is of higher or equal priority 
                                                        If (Not UsePriority) OrElse (HasPriority(vGroup, iGroup)) Then
                                                            Dim fOverlap As Frequencies = vGroup.Freq.Intersect(iGroup.Freq)
                                                            If fOverlap.Data.Count > 0 Then
                                                                Dim lServices = fn.Applies(fOverlap, vGroup, iGroup)
                                                                If Not lServices Is Nothing AndAlso lServices.Count > 0 Then
                                                                    For Each itm In lServices
                                                                        OnNo9_12A(New GroupExResultEventArgs(vGroup, iGroup, itm.Services, itm.Freq))
                                                                    Next
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                                ct.ThrowIfCancellationRequested()
                                            Next
                                        End If
                                    End If
                                Next
                            End If
                            ct.ThrowIfCancellationRequested()
                        Next
                    Next
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Perform coordination analysis as per RR9.13 (GSO vs NGSO)
    ''' </summary>
    ''' <param name="vNotice">The victim notice</param>
    ''' <param name="iNotice">The causing notice</param>
    ''' <remarks>As per RR Article 5 Table 5.2 and Article 9.7</remarks>
    Public Sub Run9_13(ByVal vNotice As Data.cNoticeData, ByVal iNotice As Data.cNoticeData)
        ' The victim must be NGSO and the interferer GSO, the mirror of Run9_12A.
        Dim fn As New RR9_11A
        'Continue only if the victim notice is non-geo
        If vNotice.NoticeType = FilingData.NoticeData.typNoticeType.NonGeo Then
            'Continue only if the causing notice is geo
            If iNotice.NoticeType = FilingData.NoticeData.typNoticeType.Geo Then
                'Continue only if both notices are both in Plan(1) or non-Plan(0) bands
                If vNotice.PlanID = FilingData.NoticeData.typPlanID.None AndAlso iNotice.PlanID = FilingData.NoticeData.typPlanID.None Then
                    For Each vBeam In vNotice.Beams
                        For Each iBeam In iNotice.Beams
                            'Continue only if the causing beam frequencies overlap the victim beam freqs
                            If vBeam.ToFrequencies.IsOverlap(iBeam.ToFrequencies) Then
                                For Each vGroup In vBeam.Groups
                                    'Continue only if the victim GROUP is subject to coordination
                                    If FilingData.GroupData.IsSubjectToCoordination(vGroup.FindingsRemark) Then
                                        'If necessary check if the victim Group conforms to the RR
                                        If (Not UseVictimConformityWithRR) OrElse (ConformsWithRR(vGroup)) Then
                                            For Each iGroup In iBeam.Groups
                                                'Continue only if the victim GROUP is subject to coordination
                                                If FilingData.GroupData.IsSubjectToCoordination(iGroup.FindingsRemark) Then
                                                    'If necessary check if the causing Group conforms to the RR
                                                    If (Not UseInterfererConformityWithRR) OrElse (ConformsWithRR(iGroup)) Then
                                                        'Continue only if victim is of higher or equal priority 
                                                        If (Not UsePriority) OrElse (HasPriority(vGroup, iGroup)) Then
                                                            Dim fOverlap As Frequencies = vGroup.Freq.Intersect(iGroup.Freq)
                                                            If fOverlap.Data.Count > 0 Then
                                                                Dim lServices = fn.Applies(fOverlap, vGroup, iGroup)
                                                                If Not lServices Is Nothing AndAlso lServices.Count > 0 Then
                                                                    For Each itm In lServices
                                                                        OnNo9_13(New GroupExResultEventArgs(vGroup, iGroup, itm.Services, itm.Freq))
                                                                    Next
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                                ct.ThrowIfCancellationRequested()
                                            Next
                                        End If
                                    End If
                                Next
                            End If
                            ct.ThrowIfCancellationRequested()
                        Next
                    Next
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Perform coordination analysis as per RR9.21A (for all possible combinations)
    ''' </summary>
    ''' <param name="vNotice">The victim notice</param>
    ''' <param name="iNotice">The causing notice</param>
    ''' <remarks>As per RR Articles 9.14, 9.16 & 9.17 & 9.21A (as modified by WRC15)</remarks>
    Public Sub Run9_21A(ByVal vNotice As Data.cNoticeData, ByVal iNotice As Data.cNoticeData)
        ' RR9_21 decides which overlapping services apply. Both 9.21A and 9.21B use it.
        Dim fn As New RR9_21
        'Continue only if the victim notice is GSO
        If vNotice.NoticeType = FilingData.NoticeData.typNoticeType.Geo Then
            'Continue only if the causing notice is GSO or NGSO
            If iNotice.NoticeType = FilingData.NoticeData.typNoticeType.Geo OrElse iNotice.NoticeType = FilingData.NoticeData.typNoticeType.NonGeo Then
                FilingData.GeoData.OrbitalSeparation(vNotice.OrbitalPosition, iNotice.OrbitalPosition)
                ' The angle is computed once per notice pair and reused for every group pair. The
                ' GSO branch below reads .Value, which throws if the angle is Nothing, so a GSO
                ' pair must yield an angle.
                Dim GeoAngle As Single? = vNotice.CalculateGeoCentricAngle(iNotice)
                'Continue only if they are both in non-Plan bands
                If vNotice.PlanID = FilingData.NoticeData.typPlanID.None AndAlso iNotice.PlanID = FilingData.NoticeData.typPlanID.None Then
                    For Each vBeam In vNotice.Beams
                        For Each iBeam In iNotice.Beams
                            'Continue only if the causing beam frequencies overlap the victim beam freqs
                            If vBeam.ToFrequencies.IsOverlap(iBeam.ToFrequencies) Then
                                For Each vGroup In vBeam.Groups
                                    'Continue only if the victim GROUP is subject to coordination
                                    If FilingData.GroupData.IsSubjectToCoordination(vGroup.FindingsRemark) Then
                                        'If necessary check if the victim Group conforms to the RR
                                        If (Not UseVictimConformityWithRR) OrElse (ConformsWithRR(vGroup)) Then
                                            For Each iGroup In iBeam.Groups
                                                'Continue only if the victim GROUP is subject to coordination
                                                If FilingData.GroupData.IsSubjectToCoordination(iGroup.FindingsRemark) Then
                                                    'If necessary check if the causing Group conforms to the RR
                                                    If (Not UseInterfererConformityWithRR) OrElse (ConformsWithRR(iGroup)) Then
                                                        'Continue only if victim is of higher or equal priority 
                                                        If (Not UsePriority) OrElse (HasPriority(vGroup, iGroup)) Then
                                                            Dim fOverlap As Frequencies = vGroup.Freq.Intersect(iGroup.Freq)
                                                            If fOverlap.Data.Count > 0 Then
                                                                Dim lServices = fn.Applies(fOverlap, vGroup, iGroup)
                                                                If Not lServices Is Nothing AndAlso lServices.Count > 0 Then
                                                                    For Each itm In lServices
                                                                        ' A GSO interferer goes through the Appendix 8
                                                                        ' calculation, which delivers its own results. An
                                                                        ' NGSO interferer raises 9.21A at once, with no
                                                                        ' interference calculation.
                                                                        Select Case iNotice.NoticeType
                                                                            Case FilingData.NoticeData.typNoticeType.Geo
                                                                                ' Data9_21 is not Data9_7, so RunAppendix8 runs both
                                                                                ' the receiving and the causing passes for it,
                                                                                ' whatever the 9.7 settings are.
                                                                                Dim o9_21 As New Data9_21(itm.Freq)
                                                                                o9_21.iServiceClasses = itm.Services
                                                                                'Run with Uplink parameters of the GSO causing network
                                                                                RunAppendix8(o9_21, vGroup, iGroup, GeoAngle.Value, itm.Freq)
                                                                            Case FilingData.NoticeData.typNoticeType.NonGeo
                                                                                Dim o9_21 As New Data9_21(itm.Freq)
                                                                                o9_21.iServiceClasses = itm.Services
                                                                                'Notify that files apply
                                                                                OnNo9_21A(New GroupResultEventArgs(vGroup, iGroup, o9_21))
                                                                        End Select
                                                                    Next
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                                ct.ThrowIfCancellationRequested()
                                            Next
                                        End If
                                    End If
                                Next
                            End If
                            ct.ThrowIfCancellationRequested()
                        Next
                    Next
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Perform coordination analysis as per RR9.21B (for NGSO --> NGSO and  NGSO --> GSO)
    ''' </summary>
    ''' <param name="vNotice">The victim notice</param>
    ''' <param name="iNotice">The causing notice</param>
    ''' <remarks>As per RR Articles 9.14, 9.16 & 9.17 & 9.21B (as modified by WRC15)</remarks>
    Public Sub Run9_21B(ByVal vNotice As Data.cNoticeData, ByVal iNotice As Data.cNoticeData)
        ' No orbital angle is computed here because no Appendix 8 calculation is run. Every
        ' applicable service raises 9.21B directly.
        Dim fn As New RR9_21
        'Continue only if the victim notice is NGSO
        If vNotice.NoticeType = FilingData.NoticeData.typNoticeType.NonGeo Then
            'Continue only if the causing notice is GSO or NGSO
            If iNotice.NoticeType = FilingData.NoticeData.typNoticeType.Geo OrElse iNotice.NoticeType = FilingData.NoticeData.typNoticeType.NonGeo Then
                'Continue only if they are both in non-Plan bands
                If vNotice.PlanID = FilingData.NoticeData.typPlanID.None AndAlso iNotice.PlanID = FilingData.NoticeData.typPlanID.None Then
                    For Each vBeam In vNotice.Beams
                        For Each iBeam In iNotice.Beams
                            'Continue only if the causing beam frequencies overlap the victim beam freqs
                            If vBeam.ToFrequencies.IsOverlap(iBeam.ToFrequencies) Then
                                For Each vGroup In vBeam.Groups
                                    'Continue only if the victim GROUP is subject to coordination
                                    If FilingData.GroupData.IsSubjectToCoordination(vGroup.FindingsRemark) Then
                                        'If necessary check if the victim Group conforms to the RR
                                        If (Not UseVictimConformityWithRR) OrElse (ConformsWithRR(vGroup)) Then
                                            For Each iGroup In iBeam.Groups
                                                'Continue only if the victim GROUP is subject to coordination
                                                If FilingData.GroupData.IsSubjectToCoordination(iGroup.FindingsRemark) Then
                                                    'If necessary check if the causing Group conforms to the RR
                                                    If (Not UseInterfererConformityWithRR) OrElse (ConformsWithRR(iGroup)) Then
                                                        'Continue only if victim is of higher or equal priority 
                                                        If (Not UsePriority) OrElse (HasPriority(vGroup, iGroup)) Then
                                                            Dim fOverlap As Frequencies = vGroup.Freq.Intersect(iGroup.Freq)
                                                            If fOverlap.Data.Count > 0 Then
                                                                Dim lServices = fn.Applies(fOverlap, vGroup, iGroup)
                                                                If Not lServices Is Nothing AndAlso lServices.Count > 0 Then
                                                                    For Each itm In lServices
                                                                        ' A new result object is created for each entry, so
                                                                        ' the raised events share no state.
                                                                        Dim o9_21 As New Data9_21(itm.Freq)
                                                                        o9_21.iServiceClasses = itm.Services
                                                                        'Notify that files apply
                                                                        OnNo9_21B(New GroupResultEventArgs(vGroup, iGroup, o9_21))
                                                                    Next
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                                ct.ThrowIfCancellationRequested()
                                            Next
                                        End If
                                    End If
                                Next
                            End If
                            ct.ThrowIfCancellationRequested()
                        Next
                    Next
                End If
            End If
        End If
    End Sub

#End Region

#Region " Interface "

    ''' <summary>
    ''' Each On method only raises its event, and a derived class can override it to intercept the
    ''' result. Handlers run synchronously inside the analysis loops, so a slow handler slows the
    ''' run and an exception in a handler ends it.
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

    Protected Overridable Sub OnNo9_7_FO(ByVal e As GroupResultEventArgs)
        RaiseEvent No9_7_FO(Me, e)
    End Sub

    Protected Overridable Sub OnNo9_7_Arc(ByVal e As GroupResultEventArgs)
        RaiseEvent No9_7_Arc(Me, e)
    End Sub

    Protected Overridable Sub OnNo9_7_Res554(ByVal e As Res554ResultEventArgs)
        RaiseEvent No9_7_Res554(Me, e)
    End Sub

    Protected Overridable Sub OnNo9_7_AP8_Downlink(ByVal e As AP8ResultEventArgs)
        RaiseEvent No9_7_AP8_Downlink(Me, e)
    End Sub

    Protected Overridable Sub OnNo9_7_AP8_Uplink(ByVal e As AP8ResultEventArgs)
        RaiseEvent No9_7_AP8_Uplink(Me, e)
    End Sub

    Protected Overridable Sub OnNo9_7_AP8_CaseI_Overall(ByVal e As AP8ResultEventArgs)
        RaiseEvent No9_7_AP8_CaseI_Overall(Me, e)
    End Sub

    Protected Overridable Sub OnNo9_7_AP8_CaseII(ByVal e As AP8ResultEventArgs)
        RaiseEvent No9_7_AP8_CaseII(Me, e)
    End Sub

    Protected Overridable Sub OnNo9_7_AP8_CaseII_Overall(ByVal e As AP8ResultEventArgs)
        RaiseEvent No9_7_AP8_CaseII_Overall(Me, e)
    End Sub

    Protected Overridable Sub OnNo9_7A(ByVal e As Group2ResultEventArgs)
        RaiseEvent No9_7A(Me, e)
    End Sub

    Protected Overridable Sub OnNo9_7B(ByVal e As Group2ResultEventArgs)
        RaiseEvent No9_7B(Me, e)
    End Sub

    Protected Overridable Sub OnNo9_12(ByVal e As GroupExResultEventArgs)
        RaiseEvent No9_12(Me, e)
    End Sub

    Protected Overridable Sub OnNo9_12A(ByVal e As GroupExResultEventArgs)
        RaiseEvent No9_12A(Me, e)
    End Sub

    Protected Overridable Sub OnNo9_13(ByVal e As GroupExResultEventArgs)
        RaiseEvent No9_13(Me, e)
    End Sub

    Protected Overridable Sub OnNo9_21A_AP8_Downlink(ByVal e As AP8ResultEventArgs)
        RaiseEvent No9_21A_AP8_Downlink(Me, e)
    End Sub

    Protected Overridable Sub OnNo9_21A_AP8_Uplink(ByVal e As AP8ResultEventArgs)
        RaiseEvent No9_21A_AP8_Uplink(Me, e)
    End Sub
    Protected Overridable Sub OnNo9_21A_AP8_CaseI_Overall(ByVal e As AP8ResultEventArgs)
        RaiseEvent No9_21A_AP8_CaseI_Overall(Me, e)
    End Sub

    Protected Overridable Sub OnNo9_21A_AP8_CaseII(ByVal e As AP8ResultEventArgs)
        RaiseEvent No9_21A_AP8_CaseII(Me, e)
    End Sub

    Protected Overridable Sub OnNo9_21A_AP8_CaseII_Overall(ByVal e As AP8ResultEventArgs)
        RaiseEvent No9_21A_AP8_CaseII_Overall(Me, e)
    End Sub

    Protected Overridable Sub OnNo9_21A(ByVal e As GroupResultEventArgs)
        RaiseEvent No9_21A(Me, e)
    End Sub

    Protected Overridable Sub OnNo9_21B(ByVal e As GroupResultEventArgs)
        RaiseEvent No9_21B(Me, e)
    End Sub

#End Region

#Region " Routines "

    ''' <summary>
    ''' Article 5.328B
    ''' A The frequency band 1 164-1 215 MHz is excluded from the application of the provisions of No. 9.21 with respect to earth stations receiving in the frequency band 1 215-1 300 MHz from space stations of other countries;
    ''' B The operation of earth stations in the frequency band 1 559-1 610 MHz of all services shall conform to the provisions of Resolution 739 (Rev.WRC-07). In addition, in the aeronautical radionavigation service and mobile-satellite service in the frequency band 1 559-1 610 MHz, earth stations which meet the provisions of Resolution 741 (WRC-07) shall have priority over the assignments in these services in this frequency band.
    ''' </summary>
    ''' <param name="gOverlap">The Group frequency overlap</param>
    ''' <param name="vGroup">The victim Group</param>
    ''' <param name="iGroup">The causing GROUP</param>
    ''' <returns>TRUE if the 5.328B applies</returns>
    Private Function Art5_328BApplies(ByVal gOverlap As Frequencies, ByVal vGroup As Data.cGroupData, ByVal iGroup As Data.cGroupData) As Boolean
        ' The excluded set is 1164-1300 MHz and 1559-1610 MHz, built from text values given in
        ' MHz.
        Dim fExcluded As Frequencies = Nothing
        'Art5.328B(b)
        fExcluded = New Frequencies(New List(Of Frequency) From {
            New Frequency("1164", "1300", Frequency.enumType.MHz),
            New Frequency("1559", "1610", Frequency.enumType.MHz)
        }, False, 0L)
        ' Any overlap with either range is enough. The overlap does not need to lie wholly inside
        ' it.
        If gOverlap.Intersect(fExcluded).Data.Count > 0 Then
            ' AndAlso binds tighter than OrElse, so this reads as (victim uplink with associated
            ' space stations) or (interferer uplink with associated space stations). Either side
            ' alone makes 5.328B apply.
            If vGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Uplink AndAlso vGroup.AssociatedSpaceStations.Count > 0 OrElse iGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Uplink AndAlso iGroup.AssociatedSpaceStations.Count > 0 Then
                Return True
            End If
        End If
        ' This is also the result when the overlap is empty.
        Return False
    End Function

    ''' <summary>
    ''' Appendix 8 is run in two passes. The first has vGroup receiving interference from iGroup,
    ''' and the second swaps the roles so vGroup is the causing group. Both passes share objData,
    ''' and blnType is overwritten before each one, so after return it holds typCausing whenever the
    ''' causing pass ran.
    ''' </summary>
    Private Sub RunAppendix8(ByVal objData As DataResult, ByVal vGroup As Data.cGroupData, ByVal iGroup As Data.cGroupData, ByVal geoAngle As Single, ByVal restricted As Frequencies)
        ' All three flags start False and are set below before they are read.
        Dim blnAP8_9_7 As Boolean
        Dim blnAP8_9_7_Recieving As Boolean
        Dim blnAP8_9_7_Causing As Boolean
        ' Only 9.7 data is gated by the Include9_7 settings. Any other result type, such as
        ' Data9_21, always runs both passes.
        If TypeOf objData Is Data9_7 Then
            Dim o9_7 As Data9_7 = DirectCast(objData, Data9_7)
            blnAP8_9_7 = Include9_7
            blnAP8_9_7_Recieving = Include9_7Receiving
        Else
            blnAP8_9_7 = True
            blnAP8_9_7_Recieving = True
        End If
        If blnAP8_9_7 Then
            If blnAP8_9_7_Recieving Then
                ' The flag is set before Tag is assigned, so the object handed to clsAP8 already
                ' marks the receiving pass.
                objData.blnType = typInterference.typReceiving
                'Indicate that the we should use the 'True' power 
                clsAP8.Tag = objData
                Select Case vGroup.Parent.Direction
                    Case FilingData.BeamData.typEmissionDirection.Uplink
                        Select Case iGroup.Parent.Direction
                            Case FilingData.BeamData.typEmissionDirection.Uplink
                                ' Uplink against uplink, like downlink against downlink, needs
                                ' earth stations associated with both groups. Otherwise the pair
                                ' is skipped without any notice.
                                If vGroup.AssociatedEarthStations.Count > 0 AndAlso iGroup.AssociatedEarthStations.Count > 0 Then
                                    'Run the uplink
                                    clsAP8.RunUplink(vGroup, iGroup, geoAngle, Appendix8.AP8_AssignmentData(vGroup, iGroup, restricted), Me.ct)
                                End If
                            Case FilingData.BeamData.typEmissionDirection.Downlink
                                ' A victim uplink against an interferer downlink uses the
                                ' bidirectional case, with no earth-station check.
                                clsAP8.RunBidirectional(vGroup, iGroup, geoAngle, Appendix8.AP8_AssignmentData(vGroup, iGroup, restricted), Me.ct)
                        End Select
                    ' A downlink victim facing an uplink interferer is left to the causing pass,
                    ' where it runs with the roles swapped.
                    Case FilingData.BeamData.typEmissionDirection.Downlink
                        Select Case iGroup.Parent.Direction
                            Case FilingData.BeamData.typEmissionDirection.Uplink
                                'Do nothing
                            Case FilingData.BeamData.typEmissionDirection.Downlink
                                If vGroup.AssociatedEarthStations.Count > 0 AndAlso iGroup.AssociatedEarthStations.Count > 0 Then
                                    clsAP8.RunDownlink(vGroup, iGroup, geoAngle, Appendix8.AP8_AssignmentData(vGroup, iGroup, restricted), Me.ct)
                                End If
                        End Select
                End Select
            End If
        End If

        'AP8 9.7 Case I & II with vGroup being the causing group
        If TypeOf objData Is Data9_7 Then
            Dim o9_7 As Data9_7 = DirectCast(objData, Data9_7)
            blnAP8_9_7 = Include9_7
            blnAP8_9_7_Causing = Include9_7Causing
        Else
            blnAP8_9_7 = True
            blnAP8_9_7_Causing = True
        End If
        If blnAP8_9_7 Then
            If blnAP8_9_7_Causing Then
                ' From here iGroup is passed first and vGroup second, both to the run and to
                ' AP8_AssignmentData, so vGroup is treated as the source of interference.
                objData.blnType = typInterference.typCausing
                'Indicate that the we should use the 'True' power
                clsAP8.Tag = objData
                Select Case vGroup.Parent.Direction
                    Case FilingData.BeamData.typEmissionDirection.Uplink
                        Select Case iGroup.Parent.Direction
                            Case FilingData.BeamData.typEmissionDirection.Uplink
                                If vGroup.AssociatedEarthStations.Count > 0 AndAlso iGroup.AssociatedEarthStations.Count > 0 Then
                                    'Run the uplink
                                    clsAP8.RunUplink(iGroup, vGroup, geoAngle, Appendix8.AP8_AssignmentData(iGroup, vGroup, restricted), Me.ct)
                                End If
                            ' An uplink victim against a downlink interferer was already covered
                            ' by the receiving pass.
                            Case FilingData.BeamData.typEmissionDirection.Downlink
                                'Do nothing
                        End Select
                    Case FilingData.BeamData.typEmissionDirection.Downlink
                        Select Case iGroup.Parent.Direction
                            Case FilingData.BeamData.typEmissionDirection.Uplink
                                ' This mirrors the bidirectional run of the receiving pass and
                                ' again has no earth-station check.
                                clsAP8.RunBidirectional(iGroup, vGroup, geoAngle, Appendix8.AP8_AssignmentData(iGroup, vGroup, restricted), Me.ct)
                            Case FilingData.BeamData.typEmissionDirection.Downlink
                                'Run the power from the collocated space stations
                                If vGroup.AssociatedEarthStations.Count > 0 AndAlso iGroup.AssociatedEarthStations.Count > 0 Then
                                    clsAP8.RunDownlink(iGroup, vGroup, geoAngle, Appendix8.AP8_AssignmentData(iGroup, vGroup, restricted), Me.ct)
                                End If
                        End Select
                End Select
            End If
        End If
    End Sub

#End Region

End Class
End Namespace
