''' <summary>
''' Builds the list of band entries that apply to a pair of coordination groups, vGroup and iGroup,
''' whose frequencies overlap in gOverlap. Applies runs every numbered check in a fixed order and
''' concatenates their results. Each check intersects gOverlap with its own hard-coded band set. It
''' then tests conditions on the two groups, such as link direction, whether OrbitalPosition has a
''' value, associated earth stations or secondary status. Finally it passes its class list and
''' iGroup's service classes to CheckApplies, which decides which of iGroup's classes the entry
''' reports. The checks share no state, so their order only fixes the order of the returned entries.
''' </summary>
Public Class RR9_11A
    ''' <summary>
    ''' One matched entry: the frequencies a check found inside its band set, paired with the
    ''' service classes of iGroup that CheckApplies kept for that band.
    ''' </summary>
    Public Class ResultData
        ''' <summary>
        ''' The value returned by gOverlap.Intersect for the band set of the check that produced
        ''' this entry, so it covers only that check's bands and not the whole overlap.
        ''' </summary>
        Public [Freq] As Frequencies
        ''' <summary>
        ''' Service classes of iGroup that matched the check's class list or the three Space_*
        ''' classes that CheckApplies always accepts. No check creates an entry with an empty list
        ''' here.
        ''' </summary>
        Public [Services] As List(Of FilingData.ServiceClassData.typClass)

        ''' <summary>
        ''' Leaves both Freq and Services as Nothing; callers using this constructor must set both
        ''' fields before reading them.
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Stores the given references directly; the lists and Frequencies object are not copied
        ''' here, so later changes to them show through this entry.
        ''' </summary>
        Public Sub New(ByVal _freq As Frequencies, ByVal _services As List(Of FilingData.ServiceClassData.typClass))
            [Freq] = _freq
            [Services] = _services
        End Sub

    End Class

    ''' <summary>
    ''' Calls every check with the same three arguments and appends each returned list in call
    ''' order, so entries from lower-numbered checks come first. Overlapping band sets are not
    ''' merged or deduplicated. One overlap can yield several entries: 14 and 15, 29A and 30, 44A
    ''' and 44B, 48A and 48B, and 49 and 50 all share frequencies. Only iGroup's service classes are
    ''' ever matched; vGroup supplies only the conditions. The result is empty, never Nothing, when
    ''' no check matches.
    ''' </summary>
    Public Function Applies(ByVal gOverlap As Frequencies, ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim lst As New List(Of ResultData)

        ' Each check returns a new list, possibly empty, so AddRange never receives Nothing from
        ' these calls.
        lst.AddRange(Applies1(gOverlap, vGroup, iGroup))
        lst.AddRange(Applies2(gOverlap, vGroup, iGroup))
        lst.AddRange(Applies3(gOverlap, vGroup, iGroup))
        lst.AddRange(Applies4(gOverlap, vGroup, iGroup))
        lst.AddRange(Applies5(gOverlap, vGroup, iGroup))
        lst.AddRange(Applies6(gOverlap, vGroup, iGroup))
        lst.AddRange(Applies7(gOverlap, vGroup, iGroup))
        lst.AddRange(Applies8(gOverlap, vGroup, iGroup))
        lst.AddRange(Applies9(gOverlap, vGroup, iGroup))
        lst.AddRange(Applies10(gOverlap, vGroup, iGroup))
        lst.AddRange(Applies11(gOverlap, vGroup, iGroup))
        lst.AddRange(Applies12(gOverlap, vGroup, iGroup))
        lst.AddRange(Applies13(gOverlap, vGroup, iGroup))
        lst.AddRange(Applies14(gOverlap, vGroup, iGroup))
        lst.AddRange(Applies15(gOverlap, vGroup, iGroup))
        lst.AddRange(Applies16(gOverlap, vGroup, iGroup))
        lst.AddRange(Applies17(gOverlap, vGroup, iGroup))
        lst.AddRange(Applies18(gOverlap, vGroup, iGroup))
        lst.AddRange(Applies19(gOverlap, vGroup, iGroup))
        lst.AddRange(Applies20(gOverlap, vGroup, iGroup))
        lst.AddRange(Applies21(gOverlap, vGroup, iGroup))
        lst.AddRange(Applies22(gOverlap, vGroup, iGroup))
        lst.AddRange(Applies23(gOverlap, vGroup, iGroup))
        lst.AddRange(Applies24(gOverlap, vGroup, iGroup))
        lst.AddRange(Applies25(gOverlap, vGroup, iGroup))
        lst.AddRange(Applies26(gOverlap, vGroup, iGroup))
        lst.AddRange(Applies27(gOverlap, vGroup, iGroup))
        lst.AddRange(Applies28(gOverlap, vGroup, iGroup))
        lst.AddRange(Applies29A(gOverlap, vGroup, iGroup))
        lst.AddRange(Applies29B(gOverlap, vGroup, iGroup))
        lst.AddRange(Applies30(gOverlap, vGroup, iGroup))
        lst.AddRange(Applies31(gOverlap, vGroup, iGroup))
        lst.AddRange(Applies32(gOverlap, vGroup, iGroup))
        lst.AddRange(Applies33(gOverlap, vGroup, iGroup))
        lst.AddRange(Applies34(gOverlap, vGroup, iGroup))
        lst.AddRange(Applies35(gOverlap, vGroup, iGroup))
        lst.AddRange(Applies36(gOverlap, vGroup, iGroup))
        lst.AddRange(Applies37(gOverlap, vGroup, iGroup))
        lst.AddRange(Applies38(gOverlap, vGroup, iGroup))
        lst.AddRange(Applies39(gOverlap, vGroup, iGroup))
        lst.AddRange(Applies40(gOverlap, vGroup, iGroup))
        lst.AddRange(Applies41(gOverlap, vGroup, iGroup))
        lst.AddRange(Applies42A(gOverlap, vGroup, iGroup))
        lst.AddRange(Applies42B(gOverlap, vGroup, iGroup))
        lst.AddRange(Applies43(gOverlap, vGroup, iGroup))
        lst.AddRange(Applies44A(gOverlap, vGroup, iGroup))
        lst.AddRange(Applies44B(gOverlap, vGroup, iGroup))
        lst.AddRange(Applies45(gOverlap, vGroup, iGroup))
        lst.AddRange(Applies46(gOverlap, vGroup, iGroup))
        lst.AddRange(Applies47(gOverlap, vGroup, iGroup))
        lst.AddRange(Applies48A(gOverlap, vGroup, iGroup))
        lst.AddRange(Applies48B(gOverlap, vGroup, iGroup))
        lst.AddRange(Applies49(gOverlap, vGroup, iGroup))
        lst.AddRange(Applies50(gOverlap, vGroup, iGroup))

        ' Entries keep the order of the calls above. Callers that need one entry per band must
        ' merge entries themselves.
        Return lst
    End Function

    ''' <summary>
    ''' Returns the classes of iGroupSC that appear either in footnoteSC or in F8, the three
    ''' Space_Telecommand, Space_Tracking and Space_Telemetry classes. It returns an empty list when
    ''' there is none. Because F8 is joined to every class list, a group whose only matching classes
    ''' are F8 members still yields a non-empty result. For example, footnoteSC {FSS} with iGroupSC
    ''' {MSS_Land, Space_Telemetry} gives {Space_Telemetry}. The F8 classes are therefore accepted
    ''' by every check that calls this.
    ''' </summary>
    Private Function CheckApplies(ByVal footnoteSC As List(Of FilingData.ServiceClassData.typClass), ByVal iGroupSC As List(Of FilingData.ServiceClassData.typClass)) As List(Of FilingData.ServiceClassData.typClass)
        Dim lst As List(Of FilingData.ServiceClassData.typClass)
        ' These three classes are added to every check's class list through the Union below.
        ' Changing this list changes the outcome of all checks at once.
        Dim F8 As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.Space_Telecommand, FilingData.ServiceClassData.typClass.Space_Tracking, FilingData.ServiceClassData.typClass.Space_Telemetry}
        Dim lst2 As List(Of FilingData.ServiceClassData.typClass)

        ' Union removes duplicates, and Intersect returns distinct values in the order they first
        ' occur in iGroupSC. Example: iGroupSC {FSS, MSS_Land, FSS, Space_Tracking} and footnoteSC
        ' {MSS, MSS_Land} give {MSS_Land, Space_Tracking}.
        lst2 = iGroupSC.Intersect(footnoteSC.Union(F8)).ToList

        ' With no class of iGroupSC in footnoteSC or F8, control falls through to the empty list
        ' at the end.
        If lst2.Count > 0 Then
            ' This branch is taken when iGroup shares at least one class with the footnote list
            ' itself. The returned lst2 then also keeps any F8 classes iGroup has, as in
            ' {MSS_Land, Space_Tracking} above.
            If iGroupSC.Intersect(footnoteSC).ToList.Count > 0 Then
                lst = lst2
            ElseIf lst2.Except(F8).Count = 0 Then
                lst = lst2
            Else
                lst = New List(Of FilingData.ServiceClassData.typClass)
            End If

            Return lst
        End If

        ' An empty result makes the calling check add no entry, because every caller tests
        ' GSC.Count before adding.
        Return New List(Of FilingData.ServiceClassData.typClass)

    End Function

    ''' <summary>
    ''' Covers 137–137.025 and 137.175–137.825 MHz. It requires both groups' parent beams to be
    ''' Downlink. Its class list is the broadest among the checks: the MSS variants plus
    ''' SpaceOperations, Metereological and the SpaceResearch classes. An overlap that lies wholly
    ''' in the 137.025–137.175 MHz gap, such as 137.05–137.15, gives nothing here; Applies2 covers
    ''' that gap.
    ''' </summary>
    Private Function Applies1(ByVal gOverlap As Frequencies, ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim lst As New List(Of ResultData)
        ' The two sub-bands form one Frequencies value, so one entry covers whichever parts of
        ' gOverlap fall in either sub-band.
        Dim F As New Frequencies(New List(Of Frequency) From {New Frequency("137", "137.025", Frequency.enumType.MHz), New Frequency("137.175", "137.825", Frequency.enumType.MHz)}, False, 0L)
        Dim F1 As Frequencies
        Dim GSC As List(Of FilingData.ServiceClassData.typClass)

        ' The check continues only when this intersection has at least one element in Data. An
        ' overlap outside both sub-bands ends the check with an empty list.
        F1 = gOverlap.Intersect(F)
        If F1.Data.Count > 0 Then
            ' Both groups must be Downlink. A mixed pair, or two Uplink groups, adds nothing even
            ' when the frequencies match.
            If vGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Downlink AndAlso iGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Downlink Then
                Dim serviceClasses As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.MSS, FilingData.ServiceClassData.typClass.MSS_Aeronautical, FilingData.ServiceClassData.typClass.MSS_Aeronautical_OR, FilingData.ServiceClassData.typClass.MSS_Aeronautical_R, FilingData.ServiceClassData.typClass.MSS_Land, FilingData.ServiceClassData.typClass.MSS_Maritime, FilingData.ServiceClassData.typClass.SpaceOperations, FilingData.ServiceClassData.typClass.Metereological, FilingData.ServiceClassData.typClass.SpaceResearch, FilingData.ServiceClassData.typClass.SpaceResearchActive, FilingData.ServiceClassData.typClass.SpaceResearchPassive}
                ' Only iGroup's classes are tested against the list. vGroup's own classes play no
                ' part, so swapping the two groups can change the result.
                GSC = CheckApplies(serviceClasses, iGroup.ServiceClasses)
                If GSC.Count > 0 Then
                    ' F1, not gOverlap, goes into the entry, so Freq covers only the part of the
                    ' overlap that this check's bands contain.
                    lst.Add(New ResultData(F1, GSC))
                End If
            End If
        End If

        Return lst
    End Function

    ''' <summary>
    ''' Covers the gaps left by Applies1, 137.025–137.175 and 137.825–138 MHz. It also requires both
    ''' beams to be Downlink, but accepts only the MSS variants. An iGroup holding just
    ''' SpaceResearch therefore matches here only through the F8 classes. Adjacent to Applies1 at
    ''' 137.025, 137.175 and 137.825, so an overlap that straddles one of these edges can yield one
    ''' entry from each check.
    ''' </summary>
    Private Function Applies2(ByVal gOverlap As Frequencies, ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim lst As New List(Of ResultData)
        ' Both gap sub-bands share this single Frequencies value, so one entry reports both parts
        ' when the overlap spans them.
        Dim F As New Frequencies(New List(Of Frequency) From {New Frequency("137.025", "137.175", Frequency.enumType.MHz), New Frequency("137.825", "138", Frequency.enumType.MHz)}, False, 0L)
        Dim F1 As Frequencies
        Dim GSC As List(Of FilingData.ServiceClassData.typClass)

        F1 = gOverlap.Intersect(F)
        If F1.Data.Count > 0 Then
            If vGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Downlink AndAlso iGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Downlink Then
                Dim serviceClasses As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.MSS, FilingData.ServiceClassData.typClass.MSS_Aeronautical, FilingData.ServiceClassData.typClass.MSS_Aeronautical_OR, FilingData.ServiceClassData.typClass.MSS_Aeronautical_R, FilingData.ServiceClassData.typClass.MSS_Land, FilingData.ServiceClassData.typClass.MSS_Maritime}

                GSC = CheckApplies(serviceClasses, iGroup.ServiceClasses)
                If GSC.Count > 0 Then
                    lst.Add(New ResultData(F1, GSC))
                End If
            End If
        End If
        Return lst

    End Function

    ''' <summary>
    ''' Covers 148–149.9 MHz with the MSS variants. Both parent beams must be Uplink, the opposite
    ''' of the Downlink checks around it.
    ''' </summary>
    Private Function Applies3(ByVal gOverlap As Frequencies, ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim lst As New List(Of ResultData)
        Dim F As New Frequencies(New List(Of Frequency) From {New Frequency("148", "149.9", Frequency.enumType.MHz)}, False, 0L)
        Dim F1 As Frequencies
        Dim GSC As List(Of FilingData.ServiceClassData.typClass)

        F1 = gOverlap.Intersect(F)
        If F1.Data.Count > 0 Then
            ' An Uplink/Downlink pair, or any direction other than Uplink on either side, skips
            ' the class test entirely.
            If vGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Uplink AndAlso iGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Uplink Then
                Dim serviceClasses As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.MSS, FilingData.ServiceClassData.typClass.MSS_Aeronautical, FilingData.ServiceClassData.typClass.MSS_Aeronautical_OR, FilingData.ServiceClassData.typClass.MSS_Aeronautical_R, FilingData.ServiceClassData.typClass.MSS_Land, FilingData.ServiceClassData.typClass.MSS_Maritime}

                GSC = CheckApplies(serviceClasses, iGroup.ServiceClasses)
                If GSC.Count > 0 Then
                    lst.Add(New ResultData(F1, GSC))
                End If
            End If
        End If

        Return lst

    End Function

    ''' <summary>
    ''' Covers 149.9–150.5 and 399.9–400.05 MHz for the MSS variants. Only vGroup's grandparent must
    ''' lack an OrbitalPosition value; iGroup's is not checked here. No direction test is made. When
    ''' vGroup's grandparent has a position, the band set is never built and the list stays empty.
    ''' </summary>
    Private Function Applies4(ByVal gOverlap As Frequencies, ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim lst As New List(Of ResultData)
        Dim F1 As Frequencies
        Dim GSC As List(Of FilingData.ServiceClassData.typClass)

        ' Reads vGroup.Parent.Parent. Both levels must be present for this test to run.
        If Not vGroup.Parent.Parent.OrbitalPosition.HasValue Then
            Dim F As New Frequencies(New List(Of Frequency) From {New Frequency("149.9", "150.5", Frequency.enumType.MHz), New Frequency("399.9", "400.05", Frequency.enumType.MHz)}, False, 0L)
            F1 = gOverlap.Intersect(F)
            If F1.Data.Count > 0 Then

                Dim serviceClasses As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.MSS, FilingData.ServiceClassData.typClass.MSS_Aeronautical, FilingData.ServiceClassData.typClass.MSS_Aeronautical_OR, FilingData.ServiceClassData.typClass.MSS_Aeronautical_R, FilingData.ServiceClassData.typClass.MSS_Land, FilingData.ServiceClassData.typClass.MSS_Maritime}

                GSC = CheckApplies(serviceClasses, iGroup.ServiceClasses)
                If GSC.Count > 0 Then
                    lst.Add(New ResultData(F1, GSC))
                End If
            End If
        End If
        Return lst

    End Function

    ''' <summary>
    ''' Covers 312–315 and 387–390 MHz for the MSS variants. It has no direction, orbital or other
    ''' group condition, so any frequency match plus a class match yields an entry.
    ''' </summary>
    Private Function Applies5(ByVal gOverlap As Frequencies, ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim lst As New List(Of ResultData)
        Dim F As New Frequencies(New List(Of Frequency) From {New Frequency("312", "315", Frequency.enumType.MHz), New Frequency("387", "390", Frequency.enumType.MHz)}, False, 0L)
        Dim F1 As Frequencies
        Dim GSC As List(Of FilingData.ServiceClassData.typClass)

        F1 = gOverlap.Intersect(F)
        If F1.Data.Count > 0 Then

            Dim serviceClasses As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.MSS, FilingData.ServiceClassData.typClass.MSS_Aeronautical, FilingData.ServiceClassData.typClass.MSS_Aeronautical_OR, FilingData.ServiceClassData.typClass.MSS_Aeronautical_R, FilingData.ServiceClassData.typClass.MSS_Land, FilingData.ServiceClassData.typClass.MSS_Maritime}
            GSC = CheckApplies(serviceClasses, iGroup.ServiceClasses)
            If GSC.Count > 0 Then
                lst.Add(New ResultData(F1, GSC))
            End If
        End If
        Return lst

    End Function

    ''' <summary>
    ''' Covers 400.15–401 MHz with both beams Downlink. The class list is the MSS variants plus
    ''' Metereological and the SpaceResearch classes; unlike Applies1, it omits SpaceOperations.
    ''' </summary>
    Private Function Applies6(ByVal gOverlap As Frequencies, ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim lst As New List(Of ResultData)
        Dim F As New Frequencies(New List(Of Frequency) From {New Frequency("400.15", "401", Frequency.enumType.MHz)}, False, 0L)
        Dim F1 As Frequencies
        Dim GSC As List(Of FilingData.ServiceClassData.typClass)

        F1 = gOverlap.Intersect(F)
        If F1.Data.Count > 0 Then
            If vGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Downlink AndAlso iGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Downlink Then
                Dim serviceClasses As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.MSS, FilingData.ServiceClassData.typClass.MSS_Aeronautical, FilingData.ServiceClassData.typClass.MSS_Aeronautical_OR, FilingData.ServiceClassData.typClass.MSS_Aeronautical_R, FilingData.ServiceClassData.typClass.MSS_Land, FilingData.ServiceClassData.typClass.MSS_Maritime, FilingData.ServiceClassData.typClass.Metereological, FilingData.ServiceClassData.typClass.SpaceResearch, FilingData.ServiceClassData.typClass.SpaceResearchActive, FilingData.ServiceClassData.typClass.SpaceResearchPassive}
                GSC = CheckApplies(serviceClasses, iGroup.ServiceClasses)
                If GSC.Count > 0 Then
                    lst.Add(New ResultData(F1, GSC))
                End If
            End If
        End If
        Return lst

    End Function

    ''' <summary>
    ''' Covers 454–456 and 459–460 MHz for the MSS variants. It needs vGroup's grandparent to lack
    ''' an OrbitalPosition value and both beams to be Uplink. The orbital test comes first, so the
    ''' frequencies are not intersected at all for a vGroup with a position.
    ''' </summary>
    Private Function Applies7(ByVal gOverlap As Frequencies, ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim lst As New List(Of ResultData)
        Dim F1 As Frequencies
        Dim GSC As List(Of FilingData.ServiceClassData.typClass)

        If Not vGroup.Parent.Parent.OrbitalPosition.HasValue Then
            Dim F As New Frequencies(New List(Of Frequency) From {New Frequency("454", "456", Frequency.enumType.MHz), New Frequency("459", "460", Frequency.enumType.MHz)}, False, 0L)
            F1 = gOverlap.Intersect(F)
            If F1.Data.Count > 0 Then
                If vGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Uplink AndAlso iGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Uplink Then
                    Dim serviceClasses As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.MSS, FilingData.ServiceClassData.typClass.MSS_Aeronautical, FilingData.ServiceClassData.typClass.MSS_Aeronautical_OR, FilingData.ServiceClassData.typClass.MSS_Aeronautical_R, FilingData.ServiceClassData.typClass.MSS_Land, FilingData.ServiceClassData.typClass.MSS_Maritime}
                    GSC = CheckApplies(serviceClasses, iGroup.ServiceClasses)
                    If GSC.Count > 0 Then
                        lst.Add(New ResultData(F1, GSC))
                    End If
                End If
            End If
        End If
        Return lst

    End Function

    ''' <summary>
    ''' Covers 1164–1260 and 1559–1610 MHz for the RadioNavigation, MaritimeRadionavigation and
    ''' AeronauticalRadionavigation classes. It applies only when vGroup and iGroup agree on whether
    ''' they have associated earth stations.
    ''' </summary>
    Private Function Applies8(ByVal gOverlap As Frequencies, ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim lst As New List(Of ResultData)
        Dim F As New Frequencies(New List(Of Frequency) From {New Frequency("1164", "1260", Frequency.enumType.MHz), New Frequency("1559", "1610", Frequency.enumType.MHz)}, False, 0L)
        Dim F1 As Frequencies
        Dim GSC As List(Of FilingData.ServiceClassData.typClass)

        F1 = gOverlap.Intersect(F)
        If F1.Data.Count > 0 Then
            ' The groups must match: both lists non-empty, or both empty. Counts of 3 and 1 pass;
            ' counts of 2 and 0 fail. The actual numbers are not compared beyond zero or non-zero.
            If (vGroup.AssociatedEarthStations.Count > 0 AndAlso iGroup.AssociatedEarthStations.Count > 0) OrElse (vGroup.AssociatedEarthStations.Count = 0 AndAlso iGroup.AssociatedEarthStations.Count = 0) Then
                Dim serviceClasses As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.RadioNavigation, FilingData.ServiceClassData.typClass.MaritimeRadionavigation, FilingData.ServiceClassData.typClass.AeronauticalRadionavigation}
                GSC = CheckApplies(serviceClasses, iGroup.ServiceClasses)
                If GSC.Count > 0 Then
                    lst.Add(New ResultData(F1, GSC))
                End If
            End If
        End If
        Return lst

    End Function

    ''' <summary>
    ''' Covers 1260–1300 MHz with no group conditions. The class list adds EarthExplorationActive
    ''' and SpaceResearchActive to the three navigation classes. Adjacent to the first band of
    ''' Applies8 at 1260 MHz; that check also demands matching earth-station status.
    ''' </summary>
    Private Function Applies9(ByVal gOverlap As Frequencies, ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim lst As New List(Of ResultData)
        Dim F As New Frequencies(New List(Of Frequency) From {New Frequency("1260", "1300", Frequency.enumType.MHz)}, False, 0L)
        Dim F1 As Frequencies
        Dim GSC As List(Of FilingData.ServiceClassData.typClass)

        F1 = gOverlap.Intersect(F)
        If F1.Data.Count > 0 Then
            Dim serviceClasses As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.RadioNavigation, FilingData.ServiceClassData.typClass.MaritimeRadionavigation, FilingData.ServiceClassData.typClass.AeronauticalRadionavigation, FilingData.ServiceClassData.typClass.EarthExplorationActive, FilingData.ServiceClassData.typClass.SpaceResearchActive}
            GSC = CheckApplies(serviceClasses, iGroup.ServiceClasses)
            If GSC.Count > 0 Then
                lst.Add(New ResultData(F1, GSC))
            End If
        End If
        Return lst

    End Function

    ''' <summary>
    ''' Covers 5010–5030 MHz with no group conditions, for the three navigation classes plus
    ''' MSS_Aeronautical_R. Adjacent to Applies27, which starts at 5030 MHz and accepts
    ''' MSS_Aeronautical_R alone.
    ''' </summary>
    Private Function Applies10(ByVal gOverlap As Frequencies, ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim lst As New List(Of ResultData)
        Dim F As New Frequencies(New List(Of Frequency) From {New Frequency("5010", "5030", Frequency.enumType.MHz)}, False, 0L)
        Dim F1 As Frequencies
        Dim GSC As List(Of FilingData.ServiceClassData.typClass)

        F1 = gOverlap.Intersect(F)
        If F1.Data.Count > 0 Then
            Dim serviceClasses As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.RadioNavigation, FilingData.ServiceClassData.typClass.MaritimeRadionavigation, FilingData.ServiceClassData.typClass.AeronauticalRadionavigation, FilingData.ServiceClassData.typClass.MSS_Aeronautical_R}
            GSC = CheckApplies(serviceClasses, iGroup.ServiceClasses)
            If GSC.Count > 0 Then
                lst.Add(New ResultData(F1, GSC))
            End If
        End If
        Return lst

    End Function

    ''' <summary>
    ''' Covers 1518–1525 MHz for the MSS variants, with both parent beams Downlink.
    ''' </summary>
    Private Function Applies11(ByVal gOverlap As Frequencies, ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim lst As New List(Of ResultData)
        Dim F As New Frequencies(New List(Of Frequency) From {New Frequency("1518", "1525", Frequency.enumType.MHz)}, False, 0L)
        Dim F1 As Frequencies
        Dim GSC As List(Of FilingData.ServiceClassData.typClass)

        F1 = gOverlap.Intersect(F)
        If F1.Data.Count > 0 Then
            If vGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Downlink AndAlso iGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Downlink Then
                Dim serviceClasses As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.MSS, FilingData.ServiceClassData.typClass.MSS_Aeronautical, FilingData.ServiceClassData.typClass.MSS_Aeronautical_OR, FilingData.ServiceClassData.typClass.MSS_Aeronautical_R, FilingData.ServiceClassData.typClass.MSS_Land, FilingData.ServiceClassData.typClass.MSS_Maritime}
                GSC = CheckApplies(serviceClasses, iGroup.ServiceClasses)
                If GSC.Count > 0 Then
                    lst.Add(New ResultData(F1, GSC))
                End If
            End If
        End If
        Return lst

    End Function

    ''' <summary>
    ''' Covers 1525–1535 MHz with both beams Downlink. The MSS variants plus SpaceOperations are
    ''' accepted.
    ''' </summary>
    Private Function Applies12(ByVal gOverlap As Frequencies, ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim lst As New List(Of ResultData)
        Dim F As New Frequencies(New List(Of Frequency) From {New Frequency("1525", "1535", Frequency.enumType.MHz)}, False, 0L)
        Dim F1 As Frequencies
        Dim GSC As List(Of FilingData.ServiceClassData.typClass)

        F1 = gOverlap.Intersect(F)
        If F1.Data.Count > 0 Then
            If vGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Downlink AndAlso iGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Downlink Then
                Dim serviceClasses As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.MSS, FilingData.ServiceClassData.typClass.MSS_Aeronautical, FilingData.ServiceClassData.typClass.MSS_Aeronautical_OR, FilingData.ServiceClassData.typClass.MSS_Aeronautical_R, FilingData.ServiceClassData.typClass.MSS_Land, FilingData.ServiceClassData.typClass.MSS_Maritime, FilingData.ServiceClassData.typClass.SpaceOperations}
                GSC = CheckApplies(serviceClasses, iGroup.ServiceClasses)
                If GSC.Count > 0 Then
                    lst.Add(New ResultData(F1, GSC))
                End If
            End If
        End If
        Return lst

    End Function

    ''' <summary>
    ''' Covers 1535–1559 and 1626.5–1660.5 MHz for the MSS variants, with no direction or other
    ''' group condition. Its upper band begins where the bands of Applies14 and Applies15 end, at
    ''' 1626.5 MHz.
    ''' </summary>
    Private Function Applies13(ByVal gOverlap As Frequencies, ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim lst As New List(Of ResultData)
        Dim F As New Frequencies(New List(Of Frequency) From {New Frequency("1535", "1559", Frequency.enumType.MHz), New Frequency("1626.5", "1660.5", Frequency.enumType.MHz)}, False, 0L)
        Dim F1 As Frequencies
        Dim GSC As List(Of FilingData.ServiceClassData.typClass)

        F1 = gOverlap.Intersect(F)
        If F1.Data.Count > 0 Then
            Dim serviceClasses As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.MSS, FilingData.ServiceClassData.typClass.MSS_Aeronautical, FilingData.ServiceClassData.typClass.MSS_Aeronautical_OR, FilingData.ServiceClassData.typClass.MSS_Aeronautical_R, FilingData.ServiceClassData.typClass.MSS_Land, FilingData.ServiceClassData.typClass.MSS_Maritime}
            GSC = CheckApplies(serviceClasses, iGroup.ServiceClasses)
            If GSC.Count > 0 Then
                lst.Add(New ResultData(F1, GSC))
            End If
        End If
        Return lst

    End Function

    ''' <summary>
    ''' Covers 1610–1626.5 MHz for the MSS variants, RadioDetermination, RadioNavigation and
    ''' AeronauticalRadionavigation. It applies only when both groups have the same
    ''' IsSecondaryService value. Its band contains that of Applies15, so a Downlink pair
    ''' overlapping near 1620 MHz can produce two entries, one from each check.
    ''' </summary>
    Private Function Applies14(ByVal gOverlap As Frequencies, ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim lst As New List(Of ResultData)
        Dim F As New Frequencies(New List(Of Frequency) From {New Frequency("1610", "1626.5", Frequency.enumType.MHz)}, False, 0L)
        Dim F1 As Frequencies
        Dim GSC As List(Of FilingData.ServiceClassData.typClass)

        F1 = gOverlap.Intersect(F)
        If F1.Data.Count > 0 Then
            ' True when both groups are secondary or both are not; a mixed pair adds nothing. This
            ' reads the groups' own IsSecondaryService property, whereas Applies43 derives the
            ' status from FindingsRemark.
            If (iGroup.IsSecondaryService AndAlso vGroup.IsSecondaryService) OrElse (Not iGroup.IsSecondaryService AndAlso Not vGroup.IsSecondaryService) Then
                Dim serviceClasses As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.MSS, FilingData.ServiceClassData.typClass.MSS_Aeronautical, FilingData.ServiceClassData.typClass.MSS_Aeronautical_OR, FilingData.ServiceClassData.typClass.MSS_Aeronautical_R, FilingData.ServiceClassData.typClass.MSS_Land, FilingData.ServiceClassData.typClass.MSS_Maritime, FilingData.ServiceClassData.typClass.RadioDetermination, FilingData.ServiceClassData.typClass.RadioNavigation, FilingData.ServiceClassData.typClass.AeronauticalRadionavigation}
                GSC = CheckApplies(serviceClasses, iGroup.ServiceClasses)
                If GSC.Count > 0 Then
                    lst.Add(New ResultData(F1, GSC))
                End If
            End If
        End If
        Return lst

    End Function

    ''' <summary>
    ''' Covers 1613.8–1626.5 MHz, a sub-range of Applies14's band. It requires both beams Downlink
    ''' and accepts only the MSS variants. Its entry's Freq can therefore be narrower than the one
    ''' Applies14 reports for the same overlap.
    ''' </summary>
    Private Function Applies15(ByVal gOverlap As Frequencies, ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim lst As New List(Of ResultData)
        Dim F As New Frequencies(New List(Of Frequency) From {New Frequency("1613.8", "1626.5", Frequency.enumType.MHz)}, False, 0L)
        Dim F1 As Frequencies
        Dim GSC As List(Of FilingData.ServiceClassData.typClass)

        F1 = gOverlap.Intersect(F)
        If F1.Data.Count > 0 Then
            If vGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Downlink AndAlso iGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Downlink Then
                Dim serviceClasses As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.MSS, FilingData.ServiceClassData.typClass.MSS_Aeronautical, FilingData.ServiceClassData.typClass.MSS_Aeronautical_OR, FilingData.ServiceClassData.typClass.MSS_Aeronautical_R, FilingData.ServiceClassData.typClass.MSS_Land, FilingData.ServiceClassData.typClass.MSS_Maritime}
                GSC = CheckApplies(serviceClasses, iGroup.ServiceClasses)
                If GSC.Count > 0 Then
                    lst.Add(New ResultData(F1, GSC))
                End If
            End If
        End If
        Return lst

    End Function

    ''' <summary>
    ''' Covers 1668–1668.4 MHz with both beams Uplink, for the MSS variants and the SpaceResearch
    ''' classes. Applies17 continues the band from 1668.4 MHz with the MSS variants only.
    ''' </summary>
    Private Function Applies16(ByVal gOverlap As Frequencies, ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim lst As New List(Of ResultData)
        Dim F As New Frequencies(New List(Of Frequency) From {New Frequency("1668", "1668.4", Frequency.enumType.MHz)}, False, 0L)
        Dim F1 As Frequencies
        Dim GSC As List(Of FilingData.ServiceClassData.typClass)

        F1 = gOverlap.Intersect(F)
        If F1.Data.Count > 0 Then
            If vGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Uplink AndAlso iGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Uplink Then
                Dim serviceClasses As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.MSS, FilingData.ServiceClassData.typClass.MSS_Aeronautical, FilingData.ServiceClassData.typClass.MSS_Aeronautical_OR, FilingData.ServiceClassData.typClass.MSS_Aeronautical_R, FilingData.ServiceClassData.typClass.MSS_Land, FilingData.ServiceClassData.typClass.MSS_Maritime, FilingData.ServiceClassData.typClass.SpaceResearch, FilingData.ServiceClassData.typClass.SpaceResearchActive, FilingData.ServiceClassData.typClass.SpaceResearchPassive}
                GSC = CheckApplies(serviceClasses, iGroup.ServiceClasses)
                ' Same effect as the block form used elsewhere: an empty GSC leaves lst empty.
                If GSC.Count > 0 Then lst.Add(New ResultData(F1, GSC))
            End If
        End If
        Return lst

    End Function

    ''' <summary>
    ''' Covers 1668.4–1670 MHz with both beams Uplink, accepting only the MSS variants. An iGroup
    ''' with SpaceResearch alone matches in Applies16 but here only through the F8 classes.
    ''' </summary>
    Private Function Applies17(ByVal gOverlap As Frequencies, ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim lst As New List(Of ResultData)
        Dim F As New Frequencies(New List(Of Frequency) From {New Frequency("1668.4", "1670", Frequency.enumType.MHz)}, False, 0L)
        Dim F1 As Frequencies
        Dim GSC As List(Of FilingData.ServiceClassData.typClass)

        F1 = gOverlap.Intersect(F)
        If F1.Data.Count > 0 Then
            If vGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Uplink AndAlso iGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Uplink Then
                Dim serviceClasses As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.MSS, FilingData.ServiceClassData.typClass.MSS_Aeronautical, FilingData.ServiceClassData.typClass.MSS_Aeronautical_OR, FilingData.ServiceClassData.typClass.MSS_Aeronautical_R, FilingData.ServiceClassData.typClass.MSS_Land, FilingData.ServiceClassData.typClass.MSS_Maritime}
                GSC = CheckApplies(serviceClasses, iGroup.ServiceClasses)
                If GSC.Count > 0 Then
                    lst.Add(New ResultData(F1, GSC))
                End If
            End If
        End If
        Return lst

    End Function

    ''' <summary>
    ''' Covers 1670–1675 MHz with no direction test, for the MSS variants plus Metereological.
    ''' </summary>
    Private Function Applies18(ByVal gOverlap As Frequencies, ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim lst As New List(Of ResultData)
        Dim F As New Frequencies(New List(Of Frequency) From {New Frequency("1670", "1675", Frequency.enumType.MHz)}, False, 0L)
        Dim F1 As Frequencies
        Dim GSC As List(Of FilingData.ServiceClassData.typClass)

        F1 = gOverlap.Intersect(F)
        If F1.Data.Count > 0 Then
            Dim serviceClasses As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.MSS, FilingData.ServiceClassData.typClass.MSS_Aeronautical, FilingData.ServiceClassData.typClass.MSS_Aeronautical_OR, FilingData.ServiceClassData.typClass.MSS_Aeronautical_R, FilingData.ServiceClassData.typClass.MSS_Land, FilingData.ServiceClassData.typClass.MSS_Maritime, FilingData.ServiceClassData.typClass.Metereological}
            GSC = CheckApplies(serviceClasses, iGroup.ServiceClasses)
            If GSC.Count > 0 Then
                lst.Add(New ResultData(F1, GSC))
            End If
        End If
        Return lst

    End Function

    ''' <summary>
    ''' Covers the paired bands 1980–2010 and 2170–2200 MHz for the MSS variants, with no group
    ''' conditions. One entry reports whichever parts of the overlap fall in either band.
    ''' </summary>
    Private Function Applies19(ByVal gOverlap As Frequencies, ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim lst As New List(Of ResultData)
        Dim F As New Frequencies(New List(Of Frequency) From {New Frequency("1980", "2010", Frequency.enumType.MHz), New Frequency("2170", "2200", Frequency.enumType.MHz)}, False, 0L)
        Dim F1 As Frequencies
        Dim GSC As List(Of FilingData.ServiceClassData.typClass)

        F1 = gOverlap.Intersect(F)
        If F1.Data.Count > 0 Then
            Dim serviceClasses As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.MSS, FilingData.ServiceClassData.typClass.MSS_Aeronautical, FilingData.ServiceClassData.typClass.MSS_Aeronautical_OR, FilingData.ServiceClassData.typClass.MSS_Aeronautical_R, FilingData.ServiceClassData.typClass.MSS_Land, FilingData.ServiceClassData.typClass.MSS_Maritime}
            GSC = CheckApplies(serviceClasses, iGroup.ServiceClasses)
            If GSC.Count > 0 Then
                lst.Add(New ResultData(F1, GSC))
            End If
        End If
        Return lst

    End Function

    ''' <summary>
    ''' Covers 2010–2025 and 2160–2170 MHz for the MSS variants, with no group conditions. These
    ''' bands adjoin those of Applies19 at 2010 and 2170 MHz, so an overlap across either edge can
    ''' yield an entry from each check.
    ''' </summary>
    Private Function Applies20(ByVal gOverlap As Frequencies, ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim lst As New List(Of ResultData)
        Dim F As New Frequencies(New List(Of Frequency) From {New Frequency("2010", "2025", Frequency.enumType.MHz), New Frequency("2160", "2170", Frequency.enumType.MHz)}, False, 0L)
        Dim F1 As Frequencies
        Dim GSC As List(Of FilingData.ServiceClassData.typClass)

        F1 = gOverlap.Intersect(F)
        If F1.Data.Count > 0 Then
            Dim serviceClasses As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.MSS, FilingData.ServiceClassData.typClass.MSS_Aeronautical, FilingData.ServiceClassData.typClass.MSS_Aeronautical_OR, FilingData.ServiceClassData.typClass.MSS_Aeronautical_R, FilingData.ServiceClassData.typClass.MSS_Land, FilingData.ServiceClassData.typClass.MSS_Maritime}
            GSC = CheckApplies(serviceClasses, iGroup.ServiceClasses)
            If GSC.Count > 0 Then
                lst.Add(New ResultData(F1, GSC))
            End If
        End If
        Return lst

    End Function

    ''' <summary>
    ''' Covers 2483.5–2500 MHz with both beams Downlink. The MSS variants plus RadioDetermination,
    ''' RadioNavigation and AeronauticalRadionavigation are accepted.
    ''' </summary>
    Private Function Applies21(ByVal gOverlap As Frequencies, ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim lst As New List(Of ResultData)
        Dim F As New Frequencies(New List(Of Frequency) From {New Frequency("2483.5", "2500", Frequency.enumType.MHz)}, False, 0L)
        Dim F1 As Frequencies
        Dim GSC As List(Of FilingData.ServiceClassData.typClass)

        F1 = gOverlap.Intersect(F)
        If F1.Data.Count > 0 Then
            If vGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Downlink AndAlso iGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Downlink Then
                Dim serviceClasses As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.MSS, FilingData.ServiceClassData.typClass.MSS_Aeronautical, FilingData.ServiceClassData.typClass.MSS_Aeronautical_OR, FilingData.ServiceClassData.typClass.MSS_Aeronautical_R, FilingData.ServiceClassData.typClass.MSS_Land, FilingData.ServiceClassData.typClass.MSS_Maritime, FilingData.ServiceClassData.typClass.RadioDetermination, FilingData.ServiceClassData.typClass.RadioNavigation, FilingData.ServiceClassData.typClass.AeronauticalRadionavigation}
                GSC = CheckApplies(serviceClasses, iGroup.ServiceClasses)
                If GSC.Count > 0 Then
                    lst.Add(New ResultData(F1, GSC))
                End If
            End If
        End If
        Return lst

    End Function

    ''' <summary>
    ''' Covers 2500–2520 MHz with both beams Downlink. The class list is that of Applies21 with FSS
    ''' added, so an FSS-only iGroup matches here but not in Applies21.
    ''' </summary>
    Private Function Applies22(ByVal gOverlap As Frequencies, ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim lst As New List(Of ResultData)
        Dim F As New Frequencies(New List(Of Frequency) From {New Frequency("2500", "2520", Frequency.enumType.MHz)}, False, 0L)
        Dim F1 As Frequencies
        Dim GSC As List(Of FilingData.ServiceClassData.typClass)

        F1 = gOverlap.Intersect(F)
        If F1.Data.Count > 0 Then
            If vGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Downlink AndAlso iGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Downlink Then
                Dim serviceClasses As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.MSS, FilingData.ServiceClassData.typClass.MSS_Aeronautical, FilingData.ServiceClassData.typClass.MSS_Aeronautical_OR, FilingData.ServiceClassData.typClass.MSS_Aeronautical_R, FilingData.ServiceClassData.typClass.MSS_Land, FilingData.ServiceClassData.typClass.MSS_Maritime, FilingData.ServiceClassData.typClass.RadioDetermination, FilingData.ServiceClassData.typClass.RadioNavigation, FilingData.ServiceClassData.typClass.AeronauticalRadionavigation, FilingData.ServiceClassData.typClass.FSS}
                GSC = CheckApplies(serviceClasses, iGroup.ServiceClasses)
                ' The entry is added only when CheckApplies kept at least one class.
                If GSC.Count > 0 Then lst.Add(New ResultData(F1, GSC))
            End If
        End If
        Return lst

    End Function

    ''' <summary>
    ''' Covers 2520–2535 MHz with both beams Downlink. It accepts the MSS variants, BSS_Sound,
    ''' BSS_TV and FSS, and drops the navigation classes of the band below.
    ''' </summary>
    Private Function Applies23(ByVal gOverlap As Frequencies, ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim lst As New List(Of ResultData)
        Dim F As New Frequencies(New List(Of Frequency) From {New Frequency("2520", "2535", Frequency.enumType.MHz)}, False, 0L)
        Dim F1 As Frequencies
        Dim GSC As List(Of FilingData.ServiceClassData.typClass)

        F1 = gOverlap.Intersect(F)
        If F1.Data.Count > 0 Then
            If vGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Downlink AndAlso iGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Downlink Then
                Dim serviceClasses As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.MSS, FilingData.ServiceClassData.typClass.MSS_Aeronautical, FilingData.ServiceClassData.typClass.MSS_Aeronautical_OR, FilingData.ServiceClassData.typClass.MSS_Aeronautical_R, FilingData.ServiceClassData.typClass.MSS_Land, FilingData.ServiceClassData.typClass.MSS_Maritime, FilingData.ServiceClassData.typClass.BSS_Sound, FilingData.ServiceClassData.typClass.BSS_TV, FilingData.ServiceClassData.typClass.FSS}
                GSC = CheckApplies(serviceClasses, iGroup.ServiceClasses)
                If GSC.Count > 0 Then
                    lst.Add(New ResultData(F1, GSC))
                End If
            End If
        End If
        Return lst

    End Function


    ''' <summary>
    ''' Covers 2630–2655 MHz with both beams Downlink, for BSS_Sound, BSS_TV and FSS only. An
    ''' MSS-only iGroup can match here only through the F8 classes.
    ''' </summary>
    Private Function Applies24(ByVal gOverlap As Frequencies, ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim lst As New List(Of ResultData)
        Dim F As New Frequencies(New List(Of Frequency) From {New Frequency("2630", "2655", Frequency.enumType.MHz)}, False, 0L)
        Dim F1 As Frequencies
        Dim GSC As List(Of FilingData.ServiceClassData.typClass)

        F1 = gOverlap.Intersect(F)
        If F1.Data.Count > 0 Then
            If vGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Downlink AndAlso iGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Downlink Then
                Dim serviceClasses As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.BSS_Sound, FilingData.ServiceClassData.typClass.BSS_TV, FilingData.ServiceClassData.typClass.FSS}
                GSC = CheckApplies(serviceClasses, iGroup.ServiceClasses)
                If GSC.Count > 0 Then
                    lst.Add(New ResultData(F1, GSC))
                End If
            End If
        End If
        Return lst

    End Function


    ''' <summary>
    ''' Covers 2655–2670 MHz with no direction test. Of the MSS variants it accepts only MSS,
    ''' MSS_Land and MSS_Maritime, plus the BSS classes and FSS. An iGroup holding only
    ''' MSS_Aeronautical therefore gets no entry unless it also has an F8 class.
    ''' </summary>
    Private Function Applies25(ByVal gOverlap As Frequencies, ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim lst As New List(Of ResultData)
        Dim F As New Frequencies(New List(Of Frequency) From {New Frequency("2655", "2670", Frequency.enumType.MHz)}, False, 0L)
        Dim F1 As Frequencies
        Dim GSC As List(Of FilingData.ServiceClassData.typClass)

        F1 = gOverlap.Intersect(F)
        If F1.Data.Count > 0 Then
            Dim serviceClasses As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.MSS, FilingData.ServiceClassData.typClass.MSS_Land, FilingData.ServiceClassData.typClass.MSS_Maritime, FilingData.ServiceClassData.typClass.BSS_Sound, FilingData.ServiceClassData.typClass.BSS_TV, FilingData.ServiceClassData.typClass.FSS}
            GSC = CheckApplies(serviceClasses, iGroup.ServiceClasses)
            If GSC.Count > 0 Then
                lst.Add(New ResultData(F1, GSC))
            End If
        End If
        Return lst

    End Function

    ''' <summary>
    ''' Covers 2670–2690 MHz with no group conditions, for all MSS variants plus FSS.
    ''' </summary>
    Private Function Applies26(ByVal gOverlap As Frequencies, ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim lst As New List(Of ResultData)
        Dim F As New Frequencies(New List(Of Frequency) From {New Frequency("2670", "2690", Frequency.enumType.MHz)}, False, 0L)
        Dim F1 As Frequencies
        Dim GSC As List(Of FilingData.ServiceClassData.typClass)

        F1 = gOverlap.Intersect(F)
        If F1.Data.Count > 0 Then
            Dim serviceClasses As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.MSS, FilingData.ServiceClassData.typClass.MSS_Aeronautical, FilingData.ServiceClassData.typClass.MSS_Aeronautical_OR, FilingData.ServiceClassData.typClass.MSS_Aeronautical_R, FilingData.ServiceClassData.typClass.MSS_Land, FilingData.ServiceClassData.typClass.MSS_Maritime, FilingData.ServiceClassData.typClass.FSS}
            GSC = CheckApplies(serviceClasses, iGroup.ServiceClasses)
            If GSC.Count > 0 Then
                lst.Add(New ResultData(F1, GSC))
            End If
        End If
        Return lst

    End Function

    ''' <summary>
    ''' Covers 5030–5091 MHz with no group conditions. MSS_Aeronautical_R is the only listed class.
    ''' Example: iGroup {MSS_Aeronautical_R, FSS} yields Services {MSS_Aeronautical_R}, while iGroup
    ''' {FSS} yields no entry.
    ''' </summary>
    Private Function Applies27(ByVal gOverlap As Frequencies, ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim lst As New List(Of ResultData)
        Dim F As New Frequencies(New List(Of Frequency) From {New Frequency("5030", "5091", Frequency.enumType.MHz)}, False, 0L)
        Dim F1 As Frequencies
        Dim GSC As List(Of FilingData.ServiceClassData.typClass)

        F1 = gOverlap.Intersect(F)
        If F1.Data.Count > 0 Then
            Dim serviceClasses As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.MSS_Aeronautical_R}
            GSC = CheckApplies(serviceClasses, iGroup.ServiceClasses)
            If GSC.Count > 0 Then
                lst.Add(New ResultData(F1, GSC))
            End If
        End If
        Return lst

    End Function

    ''' <summary>
    ''' Covers 5091–5150 MHz with no group conditions, for FSS and MSS_Aeronautical_R.
    ''' </summary>
    Private Function Applies28(ByVal gOverlap As Frequencies, ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim lst As New List(Of ResultData)
        Dim F As New Frequencies(New List(Of Frequency) From {New Frequency("5091", "5150", Frequency.enumType.MHz)}, False, 0L)
        Dim F1 As Frequencies
        Dim GSC As List(Of FilingData.ServiceClassData.typClass)

        F1 = gOverlap.Intersect(F)
        If F1.Data.Count > 0 Then
            Dim serviceClasses As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.FSS, FilingData.ServiceClassData.typClass.MSS_Aeronautical_R}
            GSC = CheckApplies(serviceClasses, iGroup.ServiceClasses)
            If GSC.Count > 0 Then
                lst.Add(New ResultData(F1, GSC))
            End If
        End If
        Return lst

    End Function

    ''' <summary>
    ''' Covers 5150–5250 MHz for FSS, requiring only vGroup's grandparent to lack an OrbitalPosition
    ''' value; direction is not tested. Applies30 shares the top of this band, so an Uplink pair
    ''' overlapping near 5230 MHz can yield two FSS entries with different Freq ranges.
    ''' </summary>
    Private Function Applies29A(ByVal gOverlap As Frequencies, ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim lst As New List(Of ResultData)
        Dim F1 As Frequencies
        Dim GSC As List(Of FilingData.ServiceClassData.typClass)

        If Not vGroup.Parent.Parent.OrbitalPosition.HasValue Then
            Dim F As New Frequencies(New List(Of Frequency) From {New Frequency("5150", "5250", Frequency.enumType.MHz)}, False, 0L)
            F1 = gOverlap.Intersect(F)
            If F1.Data.Count > 0 Then
                Dim serviceClasses As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.FSS}
                GSC = CheckApplies(serviceClasses, iGroup.ServiceClasses)
                If GSC.Count > 0 Then
                    lst.Add(New ResultData(F1, GSC))
                End If
            End If
        End If
        Return lst

    End Function

    ''' <summary>
    ''' Returns a new empty list without reading its arguments, so its call in Applies adds no
    ''' entries.
    ''' </summary>
    Private Function Applies29B(ByVal gOverlap As Frequencies, ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Return New List(Of ResultData)
    End Function

    ''' <summary>
    ''' Covers 5216–5250 MHz for FSS. It requires vGroup's grandparent to lack an OrbitalPosition
    ''' value and both beams to be Uplink. The intersection is computed before the direction test,
    ''' but an empty intersection stops the AndAlso chain before the directions are read.
    ''' </summary>
    Private Function Applies30(ByVal gOverlap As Frequencies, ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim lst As New List(Of ResultData)
        Dim F1 As Frequencies
        Dim GSC As List(Of FilingData.ServiceClassData.typClass)

        If Not vGroup.Parent.Parent.OrbitalPosition.HasValue Then
            Dim F As New Frequencies(New List(Of Frequency) From {New Frequency("5216", "5250", Frequency.enumType.MHz)}, False, 0L)
            F1 = gOverlap.Intersect(F)
            If F1.Data.Count > 0 AndAlso vGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Uplink AndAlso iGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Uplink Then
                Dim serviceClasses As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.FSS}
                GSC = CheckApplies(serviceClasses, iGroup.ServiceClasses)
                If GSC.Count > 0 Then
                    lst.Add(New ResultData(F1, GSC))
                End If
            End If
        End If
        Return lst

    End Function

    ''' <summary>
    ''' Covers 6700–7075 MHz for FSS with no direction test. Unlike Applies29A and Applies30, both
    ''' vGroup's and iGroup's grandparents must lack an OrbitalPosition value.
    ''' </summary>
    Private Function Applies31(ByVal gOverlap As Frequencies, ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim lst As New List(Of ResultData)
        Dim F1 As Frequencies
        Dim GSC As List(Of FilingData.ServiceClassData.typClass)

        ' If either grandparent has a position, the check returns an empty list without touching
        ' the frequencies.
        If Not vGroup.Parent.Parent.OrbitalPosition.HasValue AndAlso Not iGroup.Parent.Parent.OrbitalPosition.HasValue Then
            Dim F As New Frequencies(New List(Of Frequency) From {New Frequency("6700", "7075", Frequency.enumType.MHz)}, False, 0L)
            F1 = gOverlap.Intersect(F)
            If F1.Data.Count > 0 Then
                Dim serviceClasses As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.FSS}
                GSC = CheckApplies(serviceClasses, iGroup.ServiceClasses)
                If GSC.Count > 0 Then
                    lst.Add(New ResultData(F1, GSC))
                End If
            End If
        End If
        Return lst

    End Function

    ''' <summary>
    ''' Covers 10700–11700 MHz for FSS with no direction test. Neither group's grandparent may have
    ''' an OrbitalPosition value.
    ''' </summary>
    Private Function Applies32(ByVal gOverlap As Frequencies, ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim lst As New List(Of ResultData)
        Dim F1 As Frequencies
        Dim GSC As List(Of FilingData.ServiceClassData.typClass)

        If Not vGroup.Parent.Parent.OrbitalPosition.HasValue AndAlso Not iGroup.Parent.Parent.OrbitalPosition.HasValue Then
            Dim F As New Frequencies(New List(Of Frequency) From {New Frequency("10700", "11700", Frequency.enumType.MHz)}, False, 0L)
            F1 = gOverlap.Intersect(F)
            If F1.Data.Count > 0 Then
                Dim serviceClasses As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.FSS}
                GSC = CheckApplies(serviceClasses, iGroup.ServiceClasses)
                If GSC.Count > 0 Then
                    lst.Add(New ResultData(F1, GSC))
                End If
            End If
        End If
        Return lst

    End Function

    ''' <summary>
    ''' Covers 11700–12500 MHz for FSS. It requires both grandparents to lack an OrbitalPosition
    ''' value and both beams to be Downlink.
    ''' </summary>
    Private Function Applies33(ByVal gOverlap As Frequencies, ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim lst As New List(Of ResultData)
        Dim F1 As Frequencies
        Dim GSC As List(Of FilingData.ServiceClassData.typClass)

        If Not vGroup.Parent.Parent.OrbitalPosition.HasValue AndAlso Not iGroup.Parent.Parent.OrbitalPosition.HasValue Then
            Dim F As New Frequencies(New List(Of Frequency) From {New Frequency("11700", "12500", Frequency.enumType.MHz)}, False, 0L)
            F1 = gOverlap.Intersect(F)
            ' The frequency test comes first in the chain, so the directions are read only for a
            ' non-empty intersection.
            If F1.Data.Count > 0 AndAlso vGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Downlink AndAlso iGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Downlink Then
                Dim serviceClasses As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.FSS}
                GSC = CheckApplies(serviceClasses, iGroup.ServiceClasses)
                If GSC.Count > 0 Then
                    lst.Add(New ResultData(F1, GSC))
                End If
            End If
        End If
        Return lst

    End Function

    ''' <summary>
    ''' Covers 12500–12750 MHz for FSS, BSS_Sound and BSS_TV. There is no direction test, and both
    ''' grandparents must lack an OrbitalPosition value.
    ''' </summary>
    Private Function Applies34(ByVal gOverlap As Frequencies, ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim lst As New List(Of ResultData)
        Dim F1 As Frequencies
        Dim GSC As List(Of FilingData.ServiceClassData.typClass)

        If Not vGroup.Parent.Parent.OrbitalPosition.HasValue AndAlso Not iGroup.Parent.Parent.OrbitalPosition.HasValue Then
            Dim F As New Frequencies(New List(Of Frequency) From {New Frequency("12500", "12750", Frequency.enumType.MHz)}, False, 0L)
            F1 = gOverlap.Intersect(F)
            If F1.Data.Count > 0 Then
                Dim serviceClasses As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.FSS, FilingData.ServiceClassData.typClass.BSS_Sound, FilingData.ServiceClassData.typClass.BSS_TV}
                GSC = CheckApplies(serviceClasses, iGroup.ServiceClasses)
                If GSC.Count > 0 Then
                    lst.Add(New ResultData(F1, GSC))
                End If
            End If
        End If
        Return lst

    End Function

    ''' <summary>
    ''' Covers 12750–13250 MHz for FSS. Both grandparents must lack an OrbitalPosition value and
    ''' both beams must be Uplink.
    ''' </summary>
    Private Function Applies35(ByVal gOverlap As Frequencies, ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim lst As New List(Of ResultData)
        Dim F1 As Frequencies
        Dim GSC As List(Of FilingData.ServiceClassData.typClass)

        If Not vGroup.Parent.Parent.OrbitalPosition.HasValue AndAlso Not iGroup.Parent.Parent.OrbitalPosition.HasValue Then
            Dim F As New Frequencies(New List(Of Frequency) From {New Frequency("12750", "13250", Frequency.enumType.MHz)}, False, 0L)
            F1 = gOverlap.Intersect(F)
            If F1.Data.Count > 0 AndAlso vGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Uplink AndAlso iGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Uplink Then
                Dim serviceClasses As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.FSS}
                GSC = CheckApplies(serviceClasses, iGroup.ServiceClasses)
                If GSC.Count > 0 Then
                    lst.Add(New ResultData(F1, GSC))
                End If
            End If
        End If
        Return lst

    End Function

    ''' <summary>
    ''' Covers 13750–14500 MHz for FSS, under the same conditions as Applies35: no OrbitalPosition
    ''' on either grandparent, and both beams Uplink.
    ''' </summary>
    Private Function Applies36(ByVal gOverlap As Frequencies, ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim lst As New List(Of ResultData)
        Dim F1 As Frequencies
        Dim GSC As List(Of FilingData.ServiceClassData.typClass)

        If Not vGroup.Parent.Parent.OrbitalPosition.HasValue AndAlso Not iGroup.Parent.Parent.OrbitalPosition.HasValue Then
            Dim F As New Frequencies(New List(Of Frequency) From {New Frequency("13750", "14500", Frequency.enumType.MHz)}, False, 0L)
            F1 = gOverlap.Intersect(F)
            If F1.Data.Count > 0 AndAlso vGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Uplink AndAlso iGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Uplink Then
                Dim serviceClasses As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.FSS}
                GSC = CheckApplies(serviceClasses, iGroup.ServiceClasses)
                If GSC.Count > 0 Then
                    lst.Add(New ResultData(F1, GSC))
                End If
            End If
        End If
        Return lst

    End Function

    ''' <summary>
    ''' Covers 15430–15630 MHz for FSS, under the same orbital and Uplink conditions as Applies35.
    ''' </summary>
    Private Function Applies37(ByVal gOverlap As Frequencies, ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim lst As New List(Of ResultData)
        Dim F1 As Frequencies
        Dim GSC As List(Of FilingData.ServiceClassData.typClass)

        If Not vGroup.Parent.Parent.OrbitalPosition.HasValue AndAlso Not iGroup.Parent.Parent.OrbitalPosition.HasValue Then
            Dim F As New Frequencies(New List(Of Frequency) From {New Frequency("15430", "15630", Frequency.enumType.MHz)}, False, 0L)
            F1 = gOverlap.Intersect(F)
            If F1.Data.Count > 0 AndAlso vGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Uplink AndAlso iGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Uplink Then
                Dim serviceClasses As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.FSS}
                GSC = CheckApplies(serviceClasses, iGroup.ServiceClasses)
                If GSC.Count > 0 Then lst.Add(New ResultData(F1, GSC))
            End If
        End If
        Return lst

    End Function

    ''' <summary>
    ''' Covers 17300–17800 MHz for FSS, BSS_TV and BSS_Sound. There is no direction test; both
    ''' grandparents must lack an OrbitalPosition value. The class order differs from Applies34, but
    ''' the result order follows iGroup's list, so this does not affect Services.
    ''' </summary>
    Private Function Applies38(ByVal gOverlap As Frequencies, ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim lst As New List(Of ResultData)
        Dim F1 As Frequencies
        Dim GSC As List(Of FilingData.ServiceClassData.typClass)

        If Not vGroup.Parent.Parent.OrbitalPosition.HasValue AndAlso Not iGroup.Parent.Parent.OrbitalPosition.HasValue Then
            Dim F As New Frequencies(New List(Of Frequency) From {New Frequency("17300", "17800", Frequency.enumType.MHz)}, False, 0L)
            F1 = gOverlap.Intersect(F)
            If F1.Data.Count > 0 Then
                Dim serviceClasses As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.FSS, FilingData.ServiceClassData.typClass.BSS_TV, FilingData.ServiceClassData.typClass.BSS_Sound}
                GSC = CheckApplies(serviceClasses, iGroup.ServiceClasses)
                If GSC.Count > 0 Then
                    lst.Add(New ResultData(F1, GSC))
                End If
            End If
        End If
        Return lst

    End Function

    ''' <summary>
    ''' Covers 17800–18100 MHz for FSS with no direction test. Both grandparents must lack an
    ''' OrbitalPosition value.
    ''' </summary>
    Private Function Applies39(ByVal gOverlap As Frequencies, ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim lst As New List(Of ResultData)
        Dim F1 As Frequencies
        Dim GSC As List(Of FilingData.ServiceClassData.typClass)

        If Not vGroup.Parent.Parent.OrbitalPosition.HasValue AndAlso Not iGroup.Parent.Parent.OrbitalPosition.HasValue Then
            Dim F As New Frequencies(New List(Of Frequency) From {New Frequency("17800", "18100", Frequency.enumType.MHz)}, False, 0L)
            F1 = gOverlap.Intersect(F)
            If F1.Data.Count > 0 Then
                Dim serviceClasses As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.FSS}
                GSC = CheckApplies(serviceClasses, iGroup.ServiceClasses)
                If GSC.Count > 0 Then
                    lst.Add(New ResultData(F1, GSC))
                End If
            End If
        End If
        Return lst

    End Function

    ''' <summary>
    ''' Covers 18100–18600 MHz for FSS. Both grandparents must lack an OrbitalPosition value and
    ''' both beams must be Downlink.
    ''' </summary>
    Private Function Applies40(ByVal gOverlap As Frequencies, ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim lst As New List(Of ResultData)
        Dim F1 As Frequencies
        Dim GSC As List(Of FilingData.ServiceClassData.typClass)

        If Not vGroup.Parent.Parent.OrbitalPosition.HasValue AndAlso Not iGroup.Parent.Parent.OrbitalPosition.HasValue Then
            Dim F As New Frequencies(New List(Of Frequency) From {New Frequency("18100", "18600", Frequency.enumType.MHz)}, False, 0L)
            F1 = gOverlap.Intersect(F)
            If F1.Data.Count > 0 AndAlso vGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Downlink AndAlso iGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Downlink Then
                Dim serviceClasses As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.FSS}
                GSC = CheckApplies(serviceClasses, iGroup.ServiceClasses)
                If GSC.Count > 0 Then
                    lst.Add(New ResultData(F1, GSC))
                End If
            End If
        End If
        Return lst

    End Function

    ''' <summary>
    ''' Covers 18800–19300 MHz for FSS with both beams Downlink. There is no orbital test here, so
    ''' groups with an OrbitalPosition value can match.
    ''' </summary>
    Private Function Applies41(ByVal gOverlap As Frequencies, ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim lst As New List(Of ResultData)
        Dim F As New Frequencies(New List(Of Frequency) From {New Frequency("18800", "19300", Frequency.enumType.MHz)}, False, 0L)
        Dim F1 As Frequencies
        Dim GSC As List(Of FilingData.ServiceClassData.typClass)

        F1 = gOverlap.Intersect(F)
        If F1.Data.Count > 0 AndAlso vGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Downlink AndAlso iGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Downlink Then
            Dim serviceClasses As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.FSS}
            GSC = CheckApplies(serviceClasses, iGroup.ServiceClasses)
            If GSC.Count > 0 Then
                lst.Add(New ResultData(F1, GSC))
            End If
        End If
        Return lst

    End Function

    ''' <summary>
    ''' Covers 19300–19600 MHz for FSS with both beams Uplink and no orbital test. Applies42B spans
    ''' 19300–19700 MHz but needs both beams Downlink. A single pair cannot satisfy both, so at most
    ''' one of the two adds an entry.
    ''' </summary>
    Private Function Applies42A(ByVal gOverlap As Frequencies, ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim lst As New List(Of ResultData)
        Dim F As New Frequencies(New List(Of Frequency) From {New Frequency("19300", "19600", Frequency.enumType.MHz)}, False, 0L)
        Dim F1 As Frequencies
        Dim GSC As List(Of FilingData.ServiceClassData.typClass)

        F1 = gOverlap.Intersect(F)
        If F1.Data.Count > 0 AndAlso vGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Uplink AndAlso iGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Uplink Then
            Dim serviceClasses As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.FSS}
            GSC = CheckApplies(serviceClasses, iGroup.ServiceClasses)
            If GSC.Count > 0 Then
                lst.Add(New ResultData(F1, GSC))
            End If
        End If
        Return lst

    End Function

    ''' <summary>
    ''' Covers 19300–19700 MHz for FSS with both beams Downlink and no orbital test. Its band runs
    ''' 100 MHz beyond that of Applies42A.
    ''' </summary>
    Private Function Applies42B(ByVal gOverlap As Frequencies, ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim lst As New List(Of ResultData)
        Dim F As New Frequencies(New List(Of Frequency) From {New Frequency("19300", "19700", Frequency.enumType.MHz)}, False, 0L)
        Dim F1 As Frequencies
        Dim GSC As List(Of FilingData.ServiceClassData.typClass)

        F1 = gOverlap.Intersect(F)
        If F1.Data.Count > 0 AndAlso vGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Downlink AndAlso iGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Downlink Then
            Dim serviceClasses As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.FSS}
            GSC = CheckApplies(serviceClasses, iGroup.ServiceClasses)
            If GSC.Count > 0 Then
                lst.Add(New ResultData(F1, GSC))
            End If
        End If
        Return lst

    End Function

    ''' <summary>
    ''' Covers 19700–20200 MHz for the MSS variants and FSS. Both grandparents must lack an
    ''' OrbitalPosition value and both beams must be Downlink. Neither group may count as secondary
    ''' when its FindingsRemark is passed to FilingData.GroupData.IsSecondaryService.
    ''' </summary>
    Private Function Applies43(ByVal gOverlap As Frequencies, ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim lst As New List(Of ResultData)
        Dim F1 As Frequencies
        Dim GSC As List(Of FilingData.ServiceClassData.typClass)

        If Not vGroup.Parent.Parent.OrbitalPosition.HasValue AndAlso Not iGroup.Parent.Parent.OrbitalPosition.HasValue Then
            Dim F As New Frequencies(New List(Of Frequency) From {New Frequency("19700", "20200", Frequency.enumType.MHz)}, False, 0L)
            F1 = gOverlap.Intersect(F)
            ' Unlike Applies14, which accepts two secondary groups, this chain rejects the pair as
            ' soon as either FindingsRemark is judged secondary. It also tests the status before
            ' the directions.
            If F1.Data.Count > 0 AndAlso Not FilingData.GroupData.IsSecondaryService(vGroup.FindingsRemark) AndAlso Not FilingData.GroupData.IsSecondaryService(iGroup.FindingsRemark) AndAlso vGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Downlink AndAlso iGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Downlink Then
                Dim serviceClasses As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.MSS, FilingData.ServiceClassData.typClass.MSS_Aeronautical, FilingData.ServiceClassData.typClass.MSS_Aeronautical_OR, FilingData.ServiceClassData.typClass.MSS_Aeronautical_R, FilingData.ServiceClassData.typClass.MSS_Land, FilingData.ServiceClassData.typClass.MSS_Maritime, FilingData.ServiceClassData.typClass.FSS}
                GSC = CheckApplies(serviceClasses, iGroup.ServiceClasses)
                If GSC.Count > 0 Then
                    lst.Add(New ResultData(F1, GSC))
                End If
            End If
        End If
        Return lst

    End Function

    ''' <summary>
    ''' Covers 27500–28600 MHz for FSS. Both grandparents must lack an OrbitalPosition value and
    ''' both beams must be Uplink.
    ''' </summary>
    Private Function Applies44A(ByVal gOverlap As Frequencies, ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim lst As New List(Of ResultData)
        Dim F1 As Frequencies
        Dim GSC As List(Of FilingData.ServiceClassData.typClass)

        If Not vGroup.Parent.Parent.OrbitalPosition.HasValue AndAlso Not iGroup.Parent.Parent.OrbitalPosition.HasValue Then
            Dim F As New Frequencies(New List(Of Frequency) From {New Frequency("27500", "28600", Frequency.enumType.MHz)}, False, 0L)
            F1 = gOverlap.Intersect(F)
            If F1.Data.Count > 0 AndAlso vGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Uplink AndAlso iGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Uplink Then
                Dim serviceClasses As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.FSS}
                GSC = CheckApplies(serviceClasses, iGroup.ServiceClasses)
                If GSC.Count > 0 Then
                    lst.Add(New ResultData(F1, GSC))
                End If
            End If
        End If
        Return lst

    End Function

    ''' <summary>
    ''' Covers 27500–27501 MHz, the bottom of Applies44A's band, for FSS. It has the same orbital
    ''' condition but no direction test. For an Uplink pair whose overlap starts at 27500 MHz, both
    ''' checks add an FSS entry; a Downlink pair gets only this one.
    ''' </summary>
    Private Function Applies44B(ByVal gOverlap As Frequencies, ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim lst As New List(Of ResultData)
        Dim F1 As Frequencies
        Dim GSC As List(Of FilingData.ServiceClassData.typClass)

        If Not vGroup.Parent.Parent.OrbitalPosition.HasValue AndAlso Not iGroup.Parent.Parent.OrbitalPosition.HasValue Then
            Dim F As New Frequencies(New List(Of Frequency) From {New Frequency("27500", "27501", Frequency.enumType.MHz)}, False, 0L)
            F1 = gOverlap.Intersect(F)
            If F1.Data.Count > 0 Then
                Dim serviceClasses As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.FSS}
                GSC = CheckApplies(serviceClasses, iGroup.ServiceClasses)
                If GSC.Count > 0 Then
                    lst.Add(New ResultData(F1, GSC))
                End If
            End If
        End If
        Return lst

    End Function

    ''' <summary>
    ''' Covers 28600–29100 MHz for FSS with both beams Uplink. There is no orbital test, so it
    ''' continues the band of Applies44A even for groups with an OrbitalPosition value.
    ''' </summary>
    Private Function Applies45(ByVal gOverlap As Frequencies, ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim lst As New List(Of ResultData)
        Dim F As New Frequencies(New List(Of Frequency) From {New Frequency("28600", "29100", Frequency.enumType.MHz)}, False, 0L)
        Dim F1 As Frequencies
        Dim GSC As List(Of FilingData.ServiceClassData.typClass)

        F1 = gOverlap.Intersect(F)
        If F1.Data.Count > 0 AndAlso vGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Uplink AndAlso iGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Uplink Then
            Dim serviceClasses As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.FSS}
            GSC = CheckApplies(serviceClasses, iGroup.ServiceClasses)
            If GSC.Count > 0 Then
                lst.Add(New ResultData(F1, GSC))
            End If
        End If
        Return lst

    End Function

    ''' <summary>
    ''' Covers 29100–29500 MHz for FSS with both beams Uplink and no orbital test.
    ''' </summary>
    Private Function Applies46(ByVal gOverlap As Frequencies, ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim lst As New List(Of ResultData)
        Dim F As New Frequencies(New List(Of Frequency) From {New Frequency("29100", "29500", Frequency.enumType.MHz)}, False, 0L)
        Dim F1 As Frequencies
        Dim GSC As List(Of FilingData.ServiceClassData.typClass)

        F1 = gOverlap.Intersect(F)
        If F1.Data.Count > 0 AndAlso vGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Uplink AndAlso iGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Uplink Then
            Dim serviceClasses As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.FSS}
            GSC = CheckApplies(serviceClasses, iGroup.ServiceClasses)
            If GSC.Count > 0 Then
                lst.Add(New ResultData(F1, GSC))
            End If
        End If
        Return lst

    End Function

    ''' <summary>
    ''' Covers 29500–29900 MHz for FSS and the MSS variants. Both grandparents must lack an
    ''' OrbitalPosition value and both beams must be Uplink.
    ''' </summary>
    Private Function Applies47(ByVal gOverlap As Frequencies, ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim lst As New List(Of ResultData)
        Dim F1 As Frequencies
        Dim GSC As List(Of FilingData.ServiceClassData.typClass)

        If Not vGroup.Parent.Parent.OrbitalPosition.HasValue AndAlso Not iGroup.Parent.Parent.OrbitalPosition.HasValue Then
            Dim F As New Frequencies(New List(Of Frequency) From {New Frequency("29500", "29900", Frequency.enumType.MHz)}, False, 0L)
            F1 = gOverlap.Intersect(F)
            If F1.Data.Count > 0 AndAlso vGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Uplink AndAlso iGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Uplink Then
                Dim serviceClasses As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.FSS, FilingData.ServiceClassData.typClass.MSS, FilingData.ServiceClassData.typClass.MSS_Aeronautical, FilingData.ServiceClassData.typClass.MSS_Aeronautical_OR, FilingData.ServiceClassData.typClass.MSS_Aeronautical_R, FilingData.ServiceClassData.typClass.MSS_Land, FilingData.ServiceClassData.typClass.MSS_Maritime}
                GSC = CheckApplies(serviceClasses, iGroup.ServiceClasses)
                If GSC.Count > 0 Then
                    lst.Add(New ResultData(F1, GSC))
                End If
            End If
        End If

        Return lst
    End Function

    ''' <summary>
    ''' Covers 29900–30000 MHz with the same classes and conditions as Applies47. Applies48B tests
    ''' the same band and classes without the direction test, so an Uplink pair gets two entries
    ''' with equal Freq and Services, one from each check.
    ''' </summary>
    Private Function Applies48A(ByVal gOverlap As Frequencies, ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim lst As New List(Of ResultData)
        Dim F1 As Frequencies
        Dim GSC As List(Of FilingData.ServiceClassData.typClass)

        If Not vGroup.Parent.Parent.OrbitalPosition.HasValue AndAlso Not iGroup.Parent.Parent.OrbitalPosition.HasValue Then
            Dim F As New Frequencies(New List(Of Frequency) From {New Frequency("29900", "30000", Frequency.enumType.MHz)}, False, 0L)
            F1 = gOverlap.Intersect(F)
            If F1.Data.Count > 0 AndAlso vGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Uplink AndAlso iGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Uplink Then
                Dim serviceClasses As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.FSS, FilingData.ServiceClassData.typClass.MSS, FilingData.ServiceClassData.typClass.MSS_Aeronautical, FilingData.ServiceClassData.typClass.MSS_Aeronautical_OR, FilingData.ServiceClassData.typClass.MSS_Aeronautical_R, FilingData.ServiceClassData.typClass.MSS_Land, FilingData.ServiceClassData.typClass.MSS_Maritime}
                GSC = CheckApplies(serviceClasses, iGroup.ServiceClasses)
                If GSC.Count > 0 Then
                    lst.Add(New ResultData(F1, GSC))
                End If
            End If
        End If

        Return lst
    End Function

    ''' <summary>
    ''' Same band, class list and orbital condition as Applies48A, but with no direction test. A
    ''' Downlink or mixed pair therefore gets exactly one entry for 29900–30000 MHz, from this
    ''' check.
    ''' </summary>
    Private Function Applies48B(ByVal gOverlap As Frequencies, ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim lst As New List(Of ResultData)
        Dim F1 As Frequencies
        Dim GSC As List(Of FilingData.ServiceClassData.typClass)

        If Not vGroup.Parent.Parent.OrbitalPosition.HasValue AndAlso Not iGroup.Parent.Parent.OrbitalPosition.HasValue Then
            Dim F As New Frequencies(New List(Of Frequency) From {New Frequency("29900", "30000", Frequency.enumType.MHz)}, False, 0L)
            F1 = gOverlap.Intersect(F)
            If F1.Data.Count > 0 Then
                Dim serviceClasses As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.FSS, FilingData.ServiceClassData.typClass.MSS, FilingData.ServiceClassData.typClass.MSS_Aeronautical, FilingData.ServiceClassData.typClass.MSS_Aeronautical_OR, FilingData.ServiceClassData.typClass.MSS_Aeronautical_R, FilingData.ServiceClassData.typClass.MSS_Land, FilingData.ServiceClassData.typClass.MSS_Maritime}
                GSC = CheckApplies(serviceClasses, iGroup.ServiceClasses)
                If GSC.Count > 0 Then
                    lst.Add(New ResultData(F1, GSC))
                End If
            End If
        End If
        Return lst

    End Function

    ''' <summary>
    ''' Covers 37500–42500, 47200–50200 and 50400–51400 MHz in one band set for FSS. Both
    ''' grandparents must lack an OrbitalPosition value, and there is no direction test. Example: an
    ''' overlap of 40000–48000 MHz meets the first two bands, and a single entry reports both parts.
    ''' </summary>
    Private Function Applies49(ByVal gOverlap As Frequencies, ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim lst As New List(Of ResultData)
        Dim F1 As Frequencies
        Dim GSC As List(Of FilingData.ServiceClassData.typClass)

        If Not vGroup.Parent.Parent.OrbitalPosition.HasValue AndAlso Not iGroup.Parent.Parent.OrbitalPosition.HasValue Then
            Dim F As New Frequencies(New List(Of Frequency) From {New Frequency("37500", "42500", Frequency.enumType.MHz), New Frequency("47200", "50200", Frequency.enumType.MHz), New Frequency("50400", "51400", Frequency.enumType.MHz)}, False, 0L)
            F1 = gOverlap.Intersect(F)
            If F1.Data.Count > 0 Then
                Dim serviceClasses As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.FSS}
                GSC = CheckApplies(serviceClasses, iGroup.ServiceClasses)
                If GSC.Count > 0 Then
                    lst.Add(New ResultData(F1, GSC))
                End If
            End If
        End If
        Return lst

    End Function

    ''' <summary>
    ''' Covers 39500–40500 MHz for the MSS variants, with both grandparents lacking an
    ''' OrbitalPosition value. This band lies inside the first band of Applies49. An overlap at 40
    ''' GHz can thus yield an FSS entry from Applies49 and an MSS entry from here, each with its own
    ''' Services list.
    ''' </summary>
    Private Function Applies50(ByVal gOverlap As Frequencies, ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim lst As New List(Of ResultData)
        Dim F1 As Frequencies
        Dim GSC As List(Of FilingData.ServiceClassData.typClass)

        If Not vGroup.Parent.Parent.OrbitalPosition.HasValue AndAlso Not iGroup.Parent.Parent.OrbitalPosition.HasValue Then
            Dim F As New Frequencies(New List(Of Frequency) From {New Frequency("39500", "40500", Frequency.enumType.MHz)}, False, 0L)
            F1 = gOverlap.Intersect(F)
            If F1.Data.Count > 0 Then
                Dim serviceClasses As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.MSS, FilingData.ServiceClassData.typClass.MSS_Aeronautical, FilingData.ServiceClassData.typClass.MSS_Aeronautical_OR, FilingData.ServiceClassData.typClass.MSS_Aeronautical_R, FilingData.ServiceClassData.typClass.MSS_Land, FilingData.ServiceClassData.typClass.MSS_Maritime}
                GSC = CheckApplies(serviceClasses, iGroup.ServiceClasses)
                If GSC.Count > 0 Then
                    lst.Add(New ResultData(F1, GSC))
                End If
            End If
        End If

        Return lst

    End Function

End Class
