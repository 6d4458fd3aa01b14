' Runs a chosen set of coordination checks between a victim notice and an interfering notice and
' reports each finding by raising events. Run stores the cancellation token and progress sink in
' shared fields, clears the Appendix 8 cache, then calls each enabled routine in a fixed order.
' Run9_7 pairs every victim beam with every interferer beam that overlaps it in frequency, then
' branches on the two beam directions. Same-direction pairs go to the numbered sub-checks when
' orbital separation allows, and opposite-direction pairs go to the Appendix 8 calculation.
' Cancellation throws from inside the loops rather than making Run return False.
Imports System.Threading
Imports ZendaDor.Coordination.Appendix8
Imports ZendaDor.FilingData

Namespace Coordination
Partial Public Class Appendix5

    ''' <summary>
    ''' The attribute keeps subscribed handlers out of serialization of this object, so handlers
    ''' must be attached again after deserialization.
    ''' </summary>
    <NonSerialized>
    Public Event No9_21A_AP8_Downlink As EventHandler(Of Appendix5.AP8ResultEventArgs)
    <NonSerialized>
    Public Event No9_21A_AP8_Uplink As EventHandler(Of Appendix5.AP8ResultEventArgs)
    <NonSerialized>
    Public Event No9_21A_AP8_CaseI_Overall As EventHandler(Of Appendix5.AP8ResultEventArgs)
    <NonSerialized>
    Public Event No9_21A_AP8_CaseII As EventHandler(Of Appendix5.AP8ResultEventArgs)
    <NonSerialized>
    Public Event No9_21A_AP8_CaseII_Overall As EventHandler(Of Appendix5.AP8ResultEventArgs)
    <NonSerialized>
    Public Event No9_21A As EventHandler(Of Appendix5.GroupResultEventArgs)
    <NonSerialized>
    Public Event No9_21B As EventHandler(Of Appendix5.GroupResultEventArgs)

    ''' <summary>
    ''' Switches for the Run9_7 stage; Include9_7 is tested again inside Run9_7 before any result is
    ''' raised.
    ''' </summary>
    Public Property Include9_7 As Boolean
    Public Property Include9_7_Optional As Boolean
    Public Property Include9_7_Arc As Boolean
    ''' <summary>
    ''' Gates the Appendix 8 calls for opposite-direction beam pairs; without it those pairs compute
    ''' an overlap but report nothing.
    ''' </summary>
    Public Property Include9_7_AP8 As Boolean
    Public Property Include9_7_FO As Boolean
    Public Property Include9_7Receiving As Boolean
    Public Property Include9_7Causing As Boolean

    ''' <summary>
    ''' Each switch enables one routine in Run; all default to False, so a new instance runs nothing
    ''' until at least one is set.
    ''' </summary>
    Public Property Include9_7A As Boolean
    Public Property Include9_7B As Boolean
    Public Property Include9_12 As Boolean
    Public Property Include9_12A As Boolean
    Public Property Include9_13 As Boolean

    Public Property Include9_21A As Boolean
    Public Property Include9_21B As Boolean

    ''' <summary>
    ''' When True, a victim/interferer group pair is evaluated only if
    ''' CommonRoutines.HasPriority(vGroup, iGroup) is True; when False, priority is ignored.
    ''' </summary>
    Public Property UsePriority As Boolean
    ''' <summary>
    ''' When True, victim groups must pass CommonRoutines.ConformsWithRR before any interferer group
    ''' is tried.
    ''' </summary>
    Public Property UseVictimConformityWithRR As Boolean
    ''' <summary>
    ''' When True, each interferer group must pass CommonRoutines.ConformsWithRR; this applies in
    ''' all three direction branches of Run9_7.
    ''' </summary>
    Public Property UseInterfererConformityWithRR As Boolean
    Public Property UseWRCRules As WRCRules

    Public Property Tag As Object


    ''' <summary>
    ''' Always returns True if it finishes; a cancelled token makes ThrowIfCancellationRequested
    ''' inside the routines raise OperationCanceledException, so callers must catch that rather than
    ''' test for False.
    ''' </summary>
    Public Function Run(ByVal vNotice As Data.cNoticeData, ByVal iNotice As Data.cNoticeData, ByVal _objProgress As IProgress(Of ProgressEventArgs), ByVal _ct As CancellationToken) As Boolean

        ' Initialize progress objects and cancellation token
        Me.ct = _ct
        ' The token and progress sink are stored in instance fields, so the routines read them
        ' rather than taking them as arguments; one instance should not serve two concurrent runs.
        objProgress = _objProgress

        ' Clear the cache to free memory
        clsAP8.ClearCache()

        ' Run the different RR Appendix 5 routines
        If Me.Include9_7 Then Call Run9_7(vNotice, iNotice)
        ' The routines run one after another in this order, and each one's events are raised
        ' before the next routine starts.
        If Me.Include9_7A Then Call Run9_7A(vNotice, iNotice)
        If Me.Include9_7B Then Call Run9_7B(vNotice, iNotice)
        If Me.Include9_12 Then Call Run9_12(vNotice, iNotice)
        If Me.Include9_12A Then Call Run9_12A(vNotice, iNotice)
        If Me.Include9_13 Then Call Run9_13(vNotice, iNotice)
        If Me.Include9_21A Then Call Run9_21A(vNotice, iNotice)
        If Me.Include9_21B Then Call Run9_21B(vNotice, iNotice)

        ' Success
        Run = True

    End Function

    ''' <summary>
    ''' Resets the whole instance cache, whereas Run clears only the Appendix 8 cache, so Data
    ''' survives between calls to Run until this is called.
    ''' </summary>
    Public Sub ClearCache()

        Me.Data = New DataCache
        clsAP8.ClearCache()

    End Sub

    Public Sub Run9_7(ByVal vNotice As Data.cNoticeData, ByVal iNotice As Data.cNoticeData)

        ' Only handles two Geo notices that both have PlanID None; for any other combination the
        ' method returns without raising anything.
        If vNotice.NoticeType = FilingData.NoticeData.typNoticeType.Geo AndAlso iNotice.NoticeType = FilingData.NoticeData.typNoticeType.Geo AndAlso vNotice.PlanID = FilingData.NoticeData.typPlanID.None AndAlso iNotice.PlanID = FilingData.NoticeData.typPlanID.None Then

            ' Both values are nullable; if either cannot be computed, the pair is skipped
            ' entirely.
            Dim orbSep As Single? = FilingData.GeoData.OrbitalSeparation(vNotice.OrbitalPosition, iNotice.OrbitalPosition)
            Dim geoAngle As Single? = vNotice.CalculateGeoCentricAngle(iNotice)

            If orbSep.HasValue AndAlso geoAngle.HasValue Then

                For Each vBeam As Data.cBeamData In vNotice.Beams
                    For Each iBeam As Data.cBeamData In iNotice.Beams

                        ' A cheap beam-level frequency test comes first, so group pairs are only
                        ' examined for beams that share spectrum.
                        If vBeam.ToFrequencies.IsOverlap(iBeam.ToFrequencies) Then

                            ' Uplink/uplink and downlink/downlink pairs take this branch; the two
                            ' mixed cases follow as ElseIf branches.
                            If (vBeam.Direction = FilingData.BeamData.typEmissionDirection.Uplink AndAlso iBeam.Direction = FilingData.BeamData.typEmissionDirection.Uplink) OrElse (vBeam.Direction = FilingData.BeamData.typEmissionDirection.Downlink AndAlso iBeam.Direction = FilingData.BeamData.typEmissionDirection.Downlink) Then

                                ' Same-direction pairs are examined only below ORB_SEP_LIMIT; at
                                ' or above it they produce no result.
                                If orbSep.Value < ORB_SEP_LIMIT Then
                                    For Each vGroup As Data.cGroupData In vBeam.Groups
                                        ' A victim group must be subject to coordination, pass the
                                        ' optional conformity test and not be a secondary service
                                        ' before any interferer group is tried.
                                        If FilingData.GroupData.IsSubjectToCoordination(vGroup.FindingsRemark) Then
                                            If Not Me.UseVictimConformityWithRR OrElse CommonRoutines.ConformsWithRR(vGroup) Then
                                                If Not FilingData.GroupData.IsSecondaryService(vGroup.FindingsRemark) Then
                                                    For Each iGroup As Data.cGroupData In iBeam.Groups
                                                        If FilingData.GroupData.IsSubjectToCoordination(iGroup.FindingsRemark) Then
                                                            If Not Me.UseInterfererConformityWithRR OrElse CommonRoutines.ConformsWithRR(iGroup) Then
                                                                If Not Me.UsePriority OrElse CommonRoutines.HasPriority(vGroup, iGroup) Then
                                                                    ' Group-level overlap; an empty intersection
                                                                    ' (Data.Count = 0) means the pair shares no spectrum
                                                                    ' and nothing is raised.
                                                                    Dim gOverlap As Frequencies = vGroup.Freq.Intersect(iGroup.Freq)
                                                                    If gOverlap.Data.Count > 0 AndAlso Me.Include9_7 Then
                                                                        ' When 5.328B applies, one FO event tagged "5.328B"
                                                                        ' is raised and all ten sub-checks are skipped for
                                                                        ' this pair.
                                                                        If Art5_328BApplies(gOverlap, vGroup, iGroup) Then
                                                                            OnNo9_7_FO(New Appendix5.GroupResultEventArgs(vGroup, iGroup, New Appendix5.Data9_7("5.328B", False, gOverlap, vGroup.ServiceClasses, iGroup.ServiceClasses)))
                                                                        Else
                                                                            ' Each sub-check gets the same separation, angle,
                                                                            ' overlap and groups and raises its own events, so
                                                                            ' one pair can produce several results.
                                                                            Call Run9_7_1(orbSep.Value, geoAngle.Value, gOverlap, vGroup, iGroup)
                                                                            Call Run9_7_2(orbSep.Value, geoAngle.Value, gOverlap, vGroup, iGroup)
                                                                            Call Run9_7_3(orbSep.Value, geoAngle.Value, gOverlap, vGroup, iGroup)
                                                                            Call Run9_7_4(orbSep.Value, geoAngle.Value, gOverlap, vGroup, iGroup)
                                                                            Call Run9_7_5(orbSep.Value, geoAngle.Value, gOverlap, vGroup, iGroup)
                                                                            Call Run9_7_6(orbSep.Value, geoAngle.Value, gOverlap, vGroup, iGroup)
                                                                            Call Run9_7_6bis(orbSep.Value, geoAngle.Value, gOverlap, vGroup, iGroup)
                                                                            Call Run9_7_7(orbSep.Value, geoAngle.Value, gOverlap, vGroup, iGroup)
                                                                            Call Run9_7_8(orbSep.Value, geoAngle.Value, gOverlap, vGroup, iGroup)
                                                                            Call Run9_7_9(orbSep.Value, geoAngle.Value, gOverlap, vGroup, iGroup)
                                                                        End If
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                        ' Checked once per interferer group, so cancellation
                                                        ' takes effect between pairs, not inside a
                                                        ' sub-check.
                                                        ct.ThrowIfCancellationRequested()
                                                    Next
                                                End If
                                            End If
                                        End If
                                        ct.ThrowIfCancellationRequested()
                                    Next
                                End If

                            ElseIf vBeam.Direction = FilingData.BeamData.typEmissionDirection.Uplink AndAlso iBeam.Direction = FilingData.BeamData.typEmissionDirection.Downlink Then

                                ' Uplink victim against downlink interferer, with no orbital
                                ' separation limit; interferer groups here are filtered only by
                                ' the optional conformity and priority tests.
                                For Each vGroup As Data.cGroupData In vBeam.Groups
                                    If FilingData.GroupData.IsSubjectToCoordination(vGroup.FindingsRemark) Then
                                        If Not Me.UseVictimConformityWithRR OrElse CommonRoutines.ConformsWithRR(vGroup) Then
                                            If Not FilingData.GroupData.IsSecondaryService(vGroup.FindingsRemark) Then
                                                For Each iGroup As Data.cGroupData In iBeam.Groups
                                                    If Not Me.UseInterfererConformityWithRR OrElse CommonRoutines.ConformsWithRR(iGroup) Then
                                                        If Not Me.UsePriority OrElse CommonRoutines.HasPriority(vGroup, iGroup) Then
                                                            Dim gOverlap As Frequencies = vGroup.Freq.Intersect(iGroup.Freq)
                                                            ' Here the 5.328B test is made on the raw
                                                            ' intersection, before the range exclusion.
                                                            If gOverlap.Data.Count > 0 AndAlso Me.Include9_7 AndAlso Art5_328BApplies(gOverlap, vGroup, iGroup) Then
                                                                OnNo9_7_FO(New Appendix5.GroupResultEventArgs(vGroup, iGroup, New Appendix5.Data9_7("5.328B", False, gOverlap, vGroup.ServiceClasses, iGroup.ServiceClasses)))
                                                            Else
                                                                ' The 1559 to 1610 MHz range is removed from the
                                                                ' overlap before Appendix 8, only in this
                                                                ' uplink-victim branch.
                                                                Dim excluded As Frequencies = New Frequencies(New List(Of Frequency) From {New Frequency("1559", "1610", Frequency.enumType.MHz)}, False, 0L)
                                                                gOverlap = gOverlap.Except(excluded)
                                                                ' If the overlap lay wholly inside 1559 to 1610 MHz
                                                                ' nothing remains, and neither a result nor an
                                                                ' Appendix 8 call follows.
                                                                If gOverlap.Data.Count > 0 Then
                                                                    ' The result is tagged "9", unlike the "5.328B" tag
                                                                    ' used above, so handlers can tell the two outcomes
                                                                    ' apart.
                                                                    Dim data97 As Appendix5.Data9_7 = New Appendix5.Data9_7("9", False, gOverlap, vGroup.ServiceClasses, iGroup.ServiceClasses)
                                                                    If Me.Include9_7 AndAlso Me.Include9_7_AP8 Then
                                                                        ' The geocentric angle is passed to Appendix 8;
                                                                        ' orbital separation plays no part in this path.
                                                                        Call RunAppendix8(data97, vGroup, iGroup, geoAngle.Value, Nothing)
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                Next
                                            End If
                                        End If
                                    End If
                                Next

                            ElseIf vBeam.Direction = FilingData.BeamData.typEmissionDirection.Downlink AndAlso iBeam.Direction = FilingData.BeamData.typEmissionDirection.Uplink Then

                                ' Downlink victim against uplink interferer; same filters as the
                                ' previous branch, but the full overlap goes to Appendix 8 with no
                                ' band removed.
                                For Each vGroup As Data.cGroupData In vBeam.Groups
                                    If FilingData.GroupData.IsSubjectToCoordination(vGroup.FindingsRemark) Then
                                        If Not Me.UseVictimConformityWithRR OrElse CommonRoutines.ConformsWithRR(vGroup) Then
                                            If Not FilingData.GroupData.IsSecondaryService(vGroup.FindingsRemark) Then
                                                For Each iGroup As Data.cGroupData In iBeam.Groups
                                                    If Not Me.UseInterfererConformityWithRR OrElse CommonRoutines.ConformsWithRR(iGroup) Then
                                                        If Not Me.UsePriority OrElse CommonRoutines.HasPriority(vGroup, iGroup) Then
                                                            Dim gOverlap As Frequencies = vGroup.Freq.Intersect(iGroup.Freq)
                                                            If gOverlap.Data.Count > 0 AndAlso Me.Include9_7 Then
                                                                If Art5_328BApplies(gOverlap, vGroup, iGroup) Then
                                                                    OnNo9_7_FO(New Appendix5.GroupResultEventArgs(vGroup, iGroup, New Appendix5.Data9_7("5.328B", False, gOverlap, vGroup.ServiceClasses, iGroup.ServiceClasses)))
                                                                Else
                                                                    ' Built only after the 5.328B test fails, so a pair
                                                                    ' produces either the FO event or an Appendix 8 run,
                                                                    ' never both.
                                                                    Dim data97 As Appendix5.Data9_7 = New Appendix5.Data9_7("9", False, gOverlap, vGroup.ServiceClasses, iGroup.ServiceClasses)
                                                                    If Me.Include9_7 AndAlso Me.Include9_7_AP8 Then
                                                                        Call RunAppendix8(data97, vGroup, iGroup, geoAngle.Value, Nothing)
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                Next
                                            End If
                                        End If
                                    End If
                                Next

                            End If

                        End If

                        ' The opposite-direction branches have no per-group checks, so
                        ' cancellation there is noticed only here, after all groups of the beam
                        ' pair are done.
                        ct.ThrowIfCancellationRequested()
                    Next
                    ct.ThrowIfCancellationRequested()
                Next

            End If

        End If

    End Sub

    ''' <summary>
    ''' Chooses the rule set from the interferer group: WRC12 runs the WRC12 variant, and every
    ''' other value falls through to the WRC15 variant.
    ''' </summary>
    Private Sub Run9_7_1(ByVal orbSep As Single, ByVal geoAngle As Single, ByVal gOverlap As Frequencies, ByVal vGroup As Data.cGroupData, ByVal iGroup As Data.cGroupData)

        ' The rule set comes from ApplicableWRCRules(iGroup), so the interfering group's data
        ' decides the variant here.
        Dim rules As WRCRules = ApplicableWRCRules(iGroup)
        If rules = WRCRules.WRC12 Then
            Call Run9_7_1_WRC12(orbSep, geoAngle, gOverlap, vGroup, iGroup)
            Exit Sub
        End If
        Call Run9_7_1_WRC15(orbSep, geoAngle, gOverlap, vGroup, iGroup)

    End Sub

#Region "Appendix 8"

#End Region

End Class
End Namespace
