''' <summary>
''' Decides which band-specific coordination cases apply to a pair of frequency groups, the victim
''' vGroup and the interferer iGroup, given their frequency overlap. Applies runs 25 band checks in
''' a fixed order (Applies1 to Applies24, plus Applies10bis) and joins their results. Each check
''' intersects the overlap with fixed MHz ranges, then tests conditions of its own: the direction
''' taken from each group's Parent, and in some checks secondary status, the administrations two
''' levels up, or the victim's classes and associated stations. The interferer's service classes are
''' then filtered through CheckApplies, and every match becomes a ResultData. The checks share no
''' state, so they do not depend on one another or on the order of calls.
''' </summary>
Public Class RR9_21

    ''' <summary>
    ''' Each band check runs on its own and adds its matches in call order. The same frequency range
    ''' can appear in more than one result with different services; for example, 1610 to 1626.5 MHz
    ''' is tested by Applies9, Applies10 and Applies10bis. If nothing matches, an empty list is
    ''' returned, never Nothing.
    ''' </summary>
    Public Function Applies(gOverlap As Frequencies, vGroup As Coordination.Data.cGroupData, iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        ' Each check builds and returns its own list, so AddRange only gathers their ResultData
        ' objects here and no check can see or change another's output.
        Dim result As New List(Of ResultData)
        ' Every check receives the same overlap and groups, and none of them stops the later ones,
        ' so one pair can collect several results from different checks.
        result.AddRange(Applies1(gOverlap, vGroup, iGroup))
        result.AddRange(Applies2(gOverlap, vGroup, iGroup))
        result.AddRange(Applies3(gOverlap, vGroup, iGroup))
        result.AddRange(Applies4(gOverlap, vGroup, iGroup))
        result.AddRange(Applies5(gOverlap, vGroup, iGroup))
        result.AddRange(Applies6(gOverlap, vGroup, iGroup))
        result.AddRange(Applies7(gOverlap, vGroup, iGroup))
        result.AddRange(Applies8(gOverlap, vGroup, iGroup))
        result.AddRange(Applies9(gOverlap, vGroup, iGroup))
        result.AddRange(Applies10(gOverlap, vGroup, iGroup))
        result.AddRange(Applies10bis(gOverlap, vGroup, iGroup))
        result.AddRange(Applies11(gOverlap, vGroup, iGroup))
        result.AddRange(Applies12(gOverlap, vGroup, iGroup))
        result.AddRange(Applies13(gOverlap, vGroup, iGroup))
        result.AddRange(Applies14(gOverlap, vGroup, iGroup))
        result.AddRange(Applies15(gOverlap, vGroup, iGroup))
        result.AddRange(Applies16(gOverlap, vGroup, iGroup))
        result.AddRange(Applies17(gOverlap, vGroup, iGroup))
        result.AddRange(Applies18(gOverlap, vGroup, iGroup))
        result.AddRange(Applies19(gOverlap, vGroup, iGroup))
        result.AddRange(Applies20(gOverlap, vGroup, iGroup))
        result.AddRange(Applies21(gOverlap, vGroup, iGroup))
        result.AddRange(Applies22(gOverlap, vGroup, iGroup))
        result.AddRange(Applies23(gOverlap, vGroup, iGroup))
        ' Results follow the order of these calls, not frequency order: a match in 5000 to 5150
        ' MHz from Applies24 comes after a 13.4 GHz match from Applies23 and after a 7250 MHz
        ' match from Applies21.
        result.AddRange(Applies24(gOverlap, vGroup, iGroup))
        ' Nothing here removes repeats. For example, an interferer whose only class is
        ' Space_Telemetry, overlapping 1610 to 1626.5 MHz, gets the same range with
        ' {Space_Telemetry} from both Applies9 and Applies10, because the associated
        ' space-operation classes pass every class test.
        Return result
    End Function

    ''' <summary>
    ''' A new list is built on every call, so a caller that changes it does not affect later checks.
    ''' </summary>
    Private Function AssociatedSpaceOperations() As List(Of FilingData.ServiceClassData.typClass)
        Return {FilingData.ServiceClassData.typClass.Space_Tracking, FilingData.ServiceClassData.typClass.Space_Telemetry, FilingData.ServiceClassData.typClass.Space_Telecommand}.ToList
    End Function

    ''' <summary>
    ''' Returns the interfering group's service classes that are either named for this band or are
    ''' associated space-operation classes (tracking, telemetry, telecommand). An empty list means
    ''' this band does not apply to the pair.
    ''' </summary>
    Private Function CheckApplies(footnoteSC As List(Of FilingData.ServiceClassData.typClass), iGroupSC As List(Of FilingData.ServiceClassData.typClass)) As List(Of FilingData.ServiceClassData.typClass)
        ' The space-operation list is fetched once and used twice, first to widen the footnote set
        ' and then to test what is left of SC.
        Dim ascOperations = AssociatedSpaceOperations()
        ' Example with footnote {MSS}: iGroupSC {MSS, Space_Telemetry, FSS} gives SC {MSS,
        ' Space_Telemetry}, and FSS is dropped. If iGroupSC is {FSS} alone, SC is empty and the
        ' empty list is returned.
        Dim SC = iGroupSC.Intersect(footnoteSC.Union(ascOperations)).ToList
        ' Worked case with footnote {MSS} and iGroupSC {Space_Telecommand, FSS}: SC is
        ' {Space_Telecommand}, no footnote class is present, and removing the space classes leaves
        ' nothing, so {Space_Telecommand} is returned. SC keeps the order of iGroupSC, because
        ' Intersect yields elements in the order of its first sequence.
        If SC.Count > 0 Then
            ' When at least one footnote class is present, the space-operation classes that come
            ' with it are reported too.
            If iGroupSC.Intersect(footnoteSC).ToList.Count > 0 Then Return SC
            ' When no footnote class is present, SC can only hold space-operation classes, so a
            ' group carrying just tracking, telemetry or telecommand among the relevant classes
            ' still qualifies.
            If SC.Except(ascOperations).Count = 0 Then Return SC
        End If
        ' A fresh empty list is returned rather than Nothing, so every caller can test SC.Count
        ' directly.
        Return New List(Of FilingData.ServiceClassData.typClass)
    End Function

    ''' <summary>
    ''' This check covers 148 to 149.9 MHz for space operations, and both groups must be uplink.
    ''' Direction is read from each group's Parent without a null test, so once the overlap reaches
    ''' this band, a group with no Parent throws a NullReferenceException.
    ''' </summary>
    Private Function Applies1(gOverlap As Frequencies, vGroup As Coordination.Data.cGroupData, iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim result As New List(Of ResultData)
        ' The range is given as strings in MHz and wrapped in a Frequencies set, because Intersect
        ' is called with a Frequencies argument.
        Dim TestFreq As Frequencies = New Frequencies(New List(Of Frequency) From {New Frequency("148", "149.9", Frequency.enumType.MHz)}, False, 0L)
        ' The result carries this intersection rather than the whole table band, so only the part
        ' of the overlap that falls inside the band is reported. For example, an overlap of 1600
        ' to 1620 MHz against 1610 to 1626.5 MHz would be reported as 1610 to 1620 MHz.
        Dim FreqRef = gOverlap.Intersect(TestFreq)
        ' AndAlso reads the directions only after the intersection has been found non-empty, so an
        ' overlap outside 148 to 149.9 MHz never touches Parent. A mixed pair, such as an uplink
        ' victim with a downlink interferer, fails here.
        If FreqRef.Data.Count > 0 AndAlso
                vGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Uplink AndAlso
                iGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Uplink Then
            ' With the space-operation classes added, an interferer holding SpaceOperations and
            ' Space_Tracking gives SC {SpaceOperations, Space_Tracking}, and both classes go into
            ' the result.
            Dim footnoteSC = {FilingData.ServiceClassData.typClass.SpaceOperations}.ToList
            ' Only the interferer's service classes are tested. The victim takes part here only
            ' through its direction.
            Dim SC = CheckApplies(footnoteSC, iGroup.ServiceClasses)
            ' Each call adds at most one ResultData, holding whatever the intersection contains.
            If SC.Count > 0 Then result.Add(New ResultData(FreqRef, SC))
        End If
        Return result
    End Function

    ''' <summary>
    ''' This check is the same space-operations test as Applies1, but for 163 to 167 MHz with both
    ''' groups downlink, so an uplink pair in this band yields nothing.
    ''' </summary>
    Private Function Applies2(gOverlap As Frequencies, vGroup As Coordination.Data.cGroupData, iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim result As New List(Of ResultData)
        Dim TestFreq As Frequencies = New Frequencies(New List(Of Frequency) From {New Frequency("163", "167", Frequency.enumType.MHz)}, False, 0L)
        Dim FreqRef = gOverlap.Intersect(TestFreq)
        If FreqRef.Data.Count > 0 AndAlso
                vGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Downlink AndAlso
                iGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Downlink Then
            Dim footnoteSC = {FilingData.ServiceClassData.typClass.SpaceOperations}.ToList
            Dim SC = CheckApplies(footnoteSC, iGroup.ServiceClasses)
            If SC.Count > 0 Then result.Add(New ResultData(FreqRef, SC))
        End If
        Return result
    End Function

    ''' <summary>
    ''' This check covers 174 to 184 MHz with both groups downlink. Its class set is the same as in
    ''' Applies5, Applies7 and Applies11.
    ''' </summary>
    Private Function Applies3(gOverlap As Frequencies, vGroup As Coordination.Data.cGroupData, iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim result As New List(Of ResultData)
        Dim TestFreq As Frequencies = New Frequencies(New List(Of Frequency) From {New Frequency("174", "184", Frequency.enumType.MHz)}, False, 0L)
        Dim FreqRef = gOverlap.Intersect(TestFreq)
        If FreqRef.Data.Count > 0 AndAlso
                vGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Downlink AndAlso
                iGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Downlink Then
            ' Union and Intersect yield each class once, so the repeated SpaceResearch entries do
            ' not change the outcome. In effect the footnote set is SpaceOperations and
            ' SpaceResearch.
            Dim footnoteSC = {FilingData.ServiceClassData.typClass.SpaceOperations,
                              FilingData.ServiceClassData.typClass.SpaceResearch,
                              FilingData.ServiceClassData.typClass.SpaceResearch,
                              FilingData.ServiceClassData.typClass.SpaceResearch}.ToList
            Dim SC = CheckApplies(footnoteSC, iGroup.ServiceClasses)
            If SC.Count > 0 Then result.Add(New ResultData(FreqRef, SC))
        End If
        Return result
    End Function

    ''' <summary>
    ''' This check covers two ranges for the mobile-satellite classes. The gap from 322 to 335.4 MHz
    ''' belongs to neither range.
    ''' </summary>
    Private Function Applies4(gOverlap As Frequencies, vGroup As Coordination.Data.cGroupData, iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim result As New List(Of ResultData)
        Dim Freq1 As New Frequency("235", "322", Frequency.enumType.MHz)
        Dim Freq2 As New Frequency("335.4", "399.9", Frequency.enumType.MHz)
        Dim TestFreq As Frequencies = New Frequencies(New List(Of Frequency) From {Freq1, Freq2}, False, 0L)
        ' An overlap of 300 to 350 MHz touches both ranges. Whatever the intersection holds is
        ' reported in a single ResultData, not one per range.
        Dim FreqRef = gOverlap.Intersect(TestFreq)
        ' This band has no direction condition. Uplink, downlink and mixed pairs all qualify once
        ' the frequencies and classes match.
        If FreqRef.Data.Count > 0 Then
            Dim footnoteSC = {FilingData.ServiceClassData.typClass.MSS,
                              FilingData.ServiceClassData.typClass.MSS_Aeronautical,
                              FilingData.ServiceClassData.typClass.MSS_Aeronautical_OR,
                              FilingData.ServiceClassData.typClass.MSS_Aeronautical_R,
                              FilingData.ServiceClassData.typClass.MSS_Land,
                              FilingData.ServiceClassData.typClass.MSS_Maritime}.ToList
            ' SpaceOperations is in neither this list nor the associated space list, so an
            ' interferer with {MSS_Land, SpaceOperations} gives SC {MSS_Land}.
            Dim SC = CheckApplies(footnoteSC, iGroup.ServiceClasses)
            If SC.Count > 0 Then result.Add(New ResultData(FreqRef, SC))
        End If
        Return result
    End Function

    ''' <summary>
    ''' This band is only 0.5 MHz wide, 449.75 to 450.25 MHz, and both groups must be uplink.
    ''' </summary>
    Private Function Applies5(gOverlap As Frequencies, vGroup As Coordination.Data.cGroupData, iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim result As New List(Of ResultData)
        Dim TestFreq As Frequencies = New Frequencies(New List(Of Frequency) From {New Frequency("449.75", "450.25", Frequency.enumType.MHz)}, False, 0L)
        Dim FreqRef = gOverlap.Intersect(TestFreq)
        If FreqRef.Data.Count > 0 AndAlso
                vGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Uplink AndAlso
                iGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Uplink Then
            Dim footnoteSC = {FilingData.ServiceClassData.typClass.SpaceOperations,
                              FilingData.ServiceClassData.typClass.SpaceResearch,
                              FilingData.ServiceClassData.typClass.SpaceResearch,
                              FilingData.ServiceClassData.typClass.SpaceResearch}.ToList
            Dim SC = CheckApplies(footnoteSC, iGroup.ServiceClasses)
            If SC.Count > 0 Then result.Add(New ResultData(FreqRef, SC))
        End If
        Return result
    End Function

    ''' <summary>
    ''' This check covers 460 to 470 MHz with both groups downlink. IsSecondaryService comes before
    ''' Parent in each AndAlso chain, so a secondary victim is rejected before its direction is
    ''' read.
    ''' </summary>
    Private Function Applies6(gOverlap As Frequencies, vGroup As Coordination.Data.cGroupData, iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim result As New List(Of ResultData)
        Dim TestFreq As Frequencies = New Frequencies(New List(Of Frequency) From {New Frequency("460", "470", Frequency.enumType.MHz)}, False, 0L)
        Dim FreqRef = gOverlap.Intersect(TestFreq)
        ' Here both groups must also be non-secondary. If either one is a secondary service, the
        ' band does not apply, even when direction and class match.
        If FreqRef.Data.Count > 0 AndAlso
                Not vGroup.IsSecondaryService AndAlso
                vGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Downlink AndAlso
                Not iGroup.IsSecondaryService AndAlso
                iGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Downlink Then
            Dim footnoteSC = {FilingData.ServiceClassData.typClass.Metereological}.ToList
            Dim SC = CheckApplies(footnoteSC, iGroup.ServiceClasses)
            If SC.Count > 0 Then result.Add(New ResultData(FreqRef, SC))
        End If
        Return result
    End Function

    ''' <summary>
    ''' This band starts where the band of Applies6 ends, so an overlap of 465 to 475 MHz reaches
    ''' both checks, and each reports only its own part of the overlap.
    ''' </summary>
    Private Function Applies7(gOverlap As Frequencies, vGroup As Coordination.Data.cGroupData, iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim result As New List(Of ResultData)
        Dim TestFreq As Frequencies = New Frequencies(New List(Of Frequency) From {New Frequency("470", "485", Frequency.enumType.MHz)}, False, 0L)
        Dim FreqRef = gOverlap.Intersect(TestFreq)
        If FreqRef.Data.Count > 0 AndAlso
                vGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Downlink AndAlso
                iGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Downlink Then
            Dim footnoteSC = {FilingData.ServiceClassData.typClass.SpaceOperations,
                              FilingData.ServiceClassData.typClass.SpaceResearch,
                              FilingData.ServiceClassData.typClass.SpaceResearch,
                              FilingData.ServiceClassData.typClass.SpaceResearch}.ToList
            Dim SC = CheckApplies(footnoteSC, iGroup.ServiceClasses)
            If SC.Count > 0 Then result.Add(New ResultData(FreqRef, SC))
        End If
        Return result
    End Function

    ''' <summary>
    ''' This check covers two ranges, 806 to 890 MHz and 942 to 960 MHz, with no direction test.
    ''' Parent is never read here, so a group without a parent does not fail in this check.
    ''' </summary>
    Private Function Applies8(gOverlap As Frequencies, vGroup As Coordination.Data.cGroupData, iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim result As New List(Of ResultData)
        Dim Freq1 As New Frequency("806", "890", Frequency.enumType.MHz)
        Dim Freq2 As New Frequency("942", "960", Frequency.enumType.MHz)
        Dim TestFreq As Frequencies = New Frequencies(New List(Of Frequency) From {Freq1, Freq2}, False, 0L)
        Dim FreqRef = gOverlap.Intersect(TestFreq)
        ' No direction check here either. The class list differs from Applies4 in that it does not
        ' include MSS_Aeronautical_R.
        If FreqRef.Data.Count > 0 Then
            Dim footnoteSC = {FilingData.ServiceClassData.typClass.MSS,
                              FilingData.ServiceClassData.typClass.MSS_Aeronautical,
                              FilingData.ServiceClassData.typClass.MSS_Aeronautical_OR,
                              FilingData.ServiceClassData.typClass.MSS_Land,
                              FilingData.ServiceClassData.typClass.MSS_Maritime}.ToList
            Dim SC = CheckApplies(footnoteSC, iGroup.ServiceClasses)
            If SC.Count > 0 Then result.Add(New ResultData(FreqRef, SC))
        End If
        Return result
    End Function

    ''' <summary>
    ''' This check covers 1610 to 1626.5 MHz for RadioNavigation in any direction. Applies10 and
    ''' Applies10bis test the same range with other classes.
    ''' </summary>
    Private Function Applies9(gOverlap As Frequencies, vGroup As Coordination.Data.cGroupData, iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim result As New List(Of ResultData)
        Dim TestFreq As Frequencies = New Frequencies(New List(Of Frequency) From {New Frequency("1610", "1626.5", Frequency.enumType.MHz)}, False, 0L)
        Dim FreqRef = gOverlap.Intersect(TestFreq)
        If FreqRef.Data.Count > 0 Then
            Dim footnoteSC = {FilingData.ServiceClassData.typClass.RadioNavigation}.ToList
            Dim SC = CheckApplies(footnoteSC, iGroup.ServiceClasses)
            If SC.Count > 0 Then result.Add(New ResultData(FreqRef, SC))
        End If
        Return result
    End Function

    ''' <summary>
    ''' An interferer holding both RadioNavigation and MSS_Aeronautical_R gets two results over the
    ''' same range, one from Applies9 and one from here. Each result lists only that check's class
    ''' plus any space-operation classes.
    ''' </summary>
    Private Function Applies10(gOverlap As Frequencies, vGroup As Coordination.Data.cGroupData, iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim result As New List(Of ResultData)
        Dim TestFreq As Frequencies = New Frequencies(New List(Of Frequency) From {New Frequency("1610", "1626.5", Frequency.enumType.MHz)}, False, 0L)
        Dim FreqRef = gOverlap.Intersect(TestFreq)
        If FreqRef.Data.Count > 0 Then
            Dim footnoteSC = {FilingData.ServiceClassData.typClass.MSS_Aeronautical_R}.ToList
            Dim SC = CheckApplies(footnoteSC, iGroup.ServiceClasses)
            If SC.Count > 0 Then result.Add(New ResultData(FreqRef, SC))
        End If
        Return result
    End Function

    ''' <summary>
    ''' When the overlap reaches the band, the Admin of both groups' notices two levels up is read
    ''' without a null test. The victim and the interferer therefore each need a Parent.Parent on
    ''' this path.
    ''' </summary>
    Private Function Applies10bis(gOverlap As Frequencies, vGroup As Coordination.Data.cGroupData, iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim result As New List(Of ResultData)
        Dim TestFreq As Frequencies = New Frequencies(New List(Of Frequency) From {New Frequency("1610", "1626.5", Frequency.enumType.MHz)}, False, 0L)
        Dim FreqRef = gOverlap.Intersect(TestFreq)
        If FreqRef.Data.Count > 0 Then
            ' List.Contains compares whole strings exactly, so Admin must be in this same exact
            ' form to match.
            Dim AfricanArabStates As New List(Of String) From {"AGL", "AUS", "CHN", "ERI", "IND", "IRN", "ISR", "LBN", "LBR", "MDG", "MLI", "PAK", "PNG", "SYR",
                "COD", "SDN", "SSD", "TGO", "ZMB"}
            ' Three conditions must all hold: the interferer's administration is in the list, the
            ' victim's administration is not, and the interferer transmits uplink. The victim's
            ' direction is never checked for this band.
            If AfricanArabStates.Contains(iGroup.Parent.Parent.Admin) AndAlso
                    Not AfricanArabStates.Contains(vGroup.Parent.Parent.Admin) AndAlso
                    iGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Uplink Then
                ' The repeated RadioDetermination entry has no effect, so in effect the set is
                ' RadioDetermination and RadioNavigation.
                Dim footnoteSC = {FilingData.ServiceClassData.typClass.RadioDetermination,
                                  FilingData.ServiceClassData.typClass.RadioNavigation,
                                  FilingData.ServiceClassData.typClass.RadioDetermination}.ToList
                Dim SC = CheckApplies(footnoteSC, iGroup.ServiceClasses)
                If SC.Count > 0 Then result.Add(New ResultData(FreqRef, SC))
            End If
        End If

        Return result
    End Function

    ''' <summary>
    ''' This check covers 1750 to 1850 MHz with both groups uplink, using the same space-operations
    ''' and space-research set as Applies3.
    ''' </summary>
    Private Function Applies11(gOverlap As Frequencies, vGroup As Coordination.Data.cGroupData, iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim result As New List(Of ResultData)
        Dim TestFreq As Frequencies = New Frequencies(New List(Of Frequency) From {New Frequency("1750", "1850", Frequency.enumType.MHz)}, False, 0L)
        Dim FreqRef = gOverlap.Intersect(TestFreq)
        If FreqRef.Data.Count > 0 AndAlso
                vGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Uplink AndAlso
                iGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Uplink Then
            Dim footnoteSC = {FilingData.ServiceClassData.typClass.SpaceOperations,
                              FilingData.ServiceClassData.typClass.SpaceResearch,
                              FilingData.ServiceClassData.typClass.SpaceResearch,
                              FilingData.ServiceClassData.typClass.SpaceResearch}.ToList
            Dim SC = CheckApplies(footnoteSC, iGroup.ServiceClasses)
            If SC.Count > 0 Then result.Add(New ResultData(FreqRef, SC))
        End If
        Return result
    End Function

    ''' <summary>
    ''' 1770 to 1790 MHz lies inside the band of Applies11, with no direction test. An uplink
    ''' interferer holding SpaceResearch and Metereological that overlaps 1780 MHz therefore gets
    ''' one result from each check.
    ''' </summary>
    Private Function Applies12(gOverlap As Frequencies, vGroup As Coordination.Data.cGroupData, iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim result As New List(Of ResultData)
        Dim TestFreq As Frequencies = New Frequencies(New List(Of Frequency) From {New Frequency("1770", "1790", Frequency.enumType.MHz)}, False, 0L)
        Dim FreqRef = gOverlap.Intersect(TestFreq)
        If FreqRef.Data.Count > 0 Then
            Dim footnoteSC = {FilingData.ServiceClassData.typClass.Metereological}.ToList
            Dim SC = CheckApplies(footnoteSC, iGroup.ServiceClasses)
            If SC.Count > 0 Then result.Add(New ResultData(FreqRef, SC))
        End If
        Return result
    End Function

    ''' <summary>
    ''' This band starts at 2500 MHz, where the band of Applies14 also begins, so a downlink pair
    ''' overlapping 2500 to 2516.5 MHz can match both.
    ''' </summary>
    Private Function Applies13(gOverlap As Frequencies, vGroup As Coordination.Data.cGroupData, iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim result As New List(Of ResultData)
        Dim TestFreq As Frequencies = New Frequencies(New List(Of Frequency) From {New Frequency("2500", "2516.5", Frequency.enumType.MHz)}, False, 0L)
        Dim FreqRef = gOverlap.Intersect(TestFreq)
        If FreqRef.Data.Count > 0 AndAlso
                vGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Downlink AndAlso
                iGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Downlink Then
            Dim footnoteSC = {FilingData.ServiceClassData.typClass.RadioDetermination,
                              FilingData.ServiceClassData.typClass.RadioNavigation,
                              FilingData.ServiceClassData.typClass.RadioDetermination}.ToList
            Dim SC = CheckApplies(footnoteSC, iGroup.ServiceClasses)
            If SC.Count > 0 Then result.Add(New ResultData(FreqRef, SC))
        End If
        Return result
    End Function

    ''' <summary>
    ''' This check covers 2500 to 2690 MHz for FSS in any direction. It is the widest of the three
    ''' nested bands tested by Applies14, Applies15 and Applies16.
    ''' </summary>
    Private Function Applies14(gOverlap As Frequencies, vGroup As Coordination.Data.cGroupData, iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim result As New List(Of ResultData)
        Dim TestFreq As Frequencies = New Frequencies(New List(Of Frequency) From {New Frequency("2500", "2690", Frequency.enumType.MHz)}, False, 0L)
        Dim FreqRef = gOverlap.Intersect(TestFreq)
        If FreqRef.Data.Count > 0 Then
            Dim footnoteSC = {FilingData.ServiceClassData.typClass.FSS}.ToList
            Dim SC = CheckApplies(footnoteSC, iGroup.ServiceClasses)
            If SC.Count > 0 Then result.Add(New ResultData(FreqRef, SC))
        End If
        Return result
    End Function

    Private Function Applies15(gOverlap As Frequencies, vGroup As Coordination.Data.cGroupData, iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim result As New List(Of ResultData)
        ' This range lies inside the band of Applies14, so one overlap can give both a
        ' fixed-satellite result and a broadcasting-satellite result.
        Dim TestFreq As Frequencies = New Frequencies(New List(Of Frequency) From {New Frequency("2520", "2670", Frequency.enumType.MHz)}, False, 0L)
        Dim FreqRef = gOverlap.Intersect(TestFreq)
        If FreqRef.Data.Count > 0 Then
            Dim footnoteSC = {FilingData.ServiceClassData.typClass.BSS_TV,
                              FilingData.ServiceClassData.typClass.BSS_Sound}.ToList
            ' An interferer with BSS_TV and FSS overlapping 2600 MHz gets {BSS_TV} here and {FSS}
            ' from Applies14, as two separate results.
            Dim SC = CheckApplies(footnoteSC, iGroup.ServiceClasses)
            If SC.Count > 0 Then result.Add(New ResultData(FreqRef, SC))
        End If
        Return result
    End Function

    Private Function Applies16(gOverlap As Frequencies, vGroup As Coordination.Data.cGroupData, iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim result As New List(Of ResultData)
        ' This range lies inside the ranges of Applies14 and Applies15 but adds a condition that
        ' both groups be uplink.
        Dim TestFreq As Frequencies = New Frequencies(New List(Of Frequency) From {New Frequency("2655", "2670", Frequency.enumType.MHz)}, False, 0L)
        Dim FreqRef = gOverlap.Intersect(TestFreq)
        If FreqRef.Data.Count > 0 AndAlso
                vGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Uplink AndAlso
                iGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Uplink Then
            ' Only three of the mobile-satellite classes count in this band. An interferer with
            ' just MSS_Aeronautical gives an empty SC unless it also has space-operation classes.
            Dim footnoteSC = {FilingData.ServiceClassData.typClass.MSS,
                              FilingData.ServiceClassData.typClass.MSS_Land,
                              FilingData.ServiceClassData.typClass.MSS_Maritime}.ToList
            Dim SC = CheckApplies(footnoteSC, iGroup.ServiceClasses)
            If SC.Count > 0 Then result.Add(New ResultData(FreqRef, SC))
        End If
        Return result
    End Function

    Private Function Applies17(gOverlap As Frequencies, vGroup As Coordination.Data.cGroupData, iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim result As New List(Of ResultData)
        ' Here both groups must be downlink. Applies18 uses the same class but requires uplink
        ' instead.
        Dim TestFreq As Frequencies = New Frequencies(New List(Of Frequency) From {New Frequency("4200", "4204", Frequency.enumType.MHz)}, False, 0L)
        Dim FreqRef = gOverlap.Intersect(TestFreq)
        If FreqRef.Data.Count > 0 AndAlso
                vGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Downlink AndAlso
                iGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Downlink Then
            ' Applies17 and Applies18 use this same single class. They differ only in band and
            ' direction: 4200 to 4204 MHz downlink here, 6425 to 6429 MHz uplink there.
            Dim footnoteSC = {FilingData.ServiceClassData.typClass.AeronauticalRadionavigation}.ToList
            Dim SC = CheckApplies(footnoteSC, iGroup.ServiceClasses)
            If SC.Count > 0 Then result.Add(New ResultData(FreqRef, SC))
        End If
        Return result
    End Function

    ''' <summary>
    ''' This check covers 6425 to 6429 MHz with both groups uplink. A downlink pair in this band
    ''' gives nothing.
    ''' </summary>
    Private Function Applies18(gOverlap As Frequencies, vGroup As Coordination.Data.cGroupData, iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim result As New List(Of ResultData)
        Dim TestFreq As Frequencies = New Frequencies(New List(Of Frequency) From {New Frequency("6425", "6429", Frequency.enumType.MHz)}, False, 0L)
        Dim FreqRef = gOverlap.Intersect(TestFreq)
        If FreqRef.Data.Count > 0 AndAlso
                vGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Uplink AndAlso
                iGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Uplink Then
            Dim footnoteSC = {FilingData.ServiceClassData.typClass.AeronauticalRadionavigation}.ToList
            Dim SC = CheckApplies(footnoteSC, iGroup.ServiceClasses)
            If SC.Count > 0 Then result.Add(New ResultData(FreqRef, SC))
        End If
        Return result
    End Function

    ''' <summary>
    ''' This check covers 5150 to 5216 MHz. Since only iGroup.Parent is read, the victim may have no
    ''' parent without causing an error here.
    ''' </summary>
    Private Function Applies19(gOverlap As Frequencies, vGroup As Coordination.Data.cGroupData, iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim result As New List(Of ResultData)
        Dim TestFreq As Frequencies = New Frequencies(New List(Of Frequency) From {New Frequency("5150", "5216", Frequency.enumType.MHz)}, False, 0L)
        Dim FreqRef = gOverlap.Intersect(TestFreq)
        ' Only the interferer's direction is tested here, so any victim direction passes.
        If FreqRef.Data.Count > 0 AndAlso
                iGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Downlink Then
            Dim footnoteSC = {FilingData.ServiceClassData.typClass.RadioDetermination,
                              FilingData.ServiceClassData.typClass.RadioNavigation,
                              FilingData.ServiceClassData.typClass.RadioDetermination}.ToList
            Dim SC = CheckApplies(footnoteSC, iGroup.ServiceClasses)
            If SC.Count > 0 Then result.Add(New ResultData(FreqRef, SC))
        End If
        Return result
    End Function

    ''' <summary>
    ''' This check covers space operations in 7100 to 7235 MHz with both groups uplink.
    ''' </summary>
    Private Function Applies20(gOverlap As Frequencies, vGroup As Coordination.Data.cGroupData, iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim result As New List(Of ResultData)
        Dim Freq1 As New Frequency("7100", "7190", Frequency.enumType.MHz)
        ' The two ranges meet at 7190 MHz and together cover 7100 to 7235 MHz. They are tested as
        ' a single band and reported as one result.
        Dim Freq2 As New Frequency("7190", "7235", Frequency.enumType.MHz)
        Dim TestFreq As Frequencies = New Frequencies(New List(Of Frequency) From {Freq1, Freq2}, False, 0L)
        Dim FreqRef = gOverlap.Intersect(TestFreq)
        If FreqRef.Data.Count > 0 AndAlso
                vGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Uplink AndAlso
                iGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Uplink Then
            Dim footnoteSC = {FilingData.ServiceClassData.typClass.SpaceOperations}.ToList
            Dim SC = CheckApplies(footnoteSC, iGroup.ServiceClasses)
            If SC.Count > 0 Then result.Add(New ResultData(FreqRef, SC))
        End If
        Return result
    End Function

    ''' <summary>
    ''' This check covers 7250 to 7375 MHz with both groups downlink. Its list holds all six
    ''' mobile-satellite classes, MSS_Aeronautical_R included.
    ''' </summary>
    Private Function Applies21(gOverlap As Frequencies, vGroup As Coordination.Data.cGroupData, iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim result As New List(Of ResultData)
        Dim TestFreq As Frequencies = New Frequencies(New List(Of Frequency) From {New Frequency("7250", "7375", Frequency.enumType.MHz)}, False, 0L)
        Dim FreqRef = gOverlap.Intersect(TestFreq)
        If FreqRef.Data.Count > 0 AndAlso
                vGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Downlink AndAlso
                iGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Downlink Then
            Dim footnoteSC = {FilingData.ServiceClassData.typClass.MSS,
                              FilingData.ServiceClassData.typClass.MSS_Aeronautical,
                              FilingData.ServiceClassData.typClass.MSS_Aeronautical_OR,
                              FilingData.ServiceClassData.typClass.MSS_Land,
                              FilingData.ServiceClassData.typClass.MSS_Maritime,
                              FilingData.ServiceClassData.typClass.MSS_Aeronautical_R}.ToList
            Dim SC = CheckApplies(footnoteSC, iGroup.ServiceClasses)
            If SC.Count > 0 Then result.Add(New ResultData(FreqRef, SC))
        End If
        Return result
    End Function

    ''' <summary>
    ''' This check uses the same six classes as Applies21, but for 7900 to 8025 MHz with both groups
    ''' uplink.
    ''' </summary>
    Private Function Applies22(gOverlap As Frequencies, vGroup As Coordination.Data.cGroupData, iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim result As New List(Of ResultData)
        Dim TestFreq As Frequencies = New Frequencies(New List(Of Frequency) From {New Frequency("7900", "8025", Frequency.enumType.MHz)}, False, 0L)
        Dim FreqRef = gOverlap.Intersect(TestFreq)
        If FreqRef.Data.Count > 0 AndAlso
                vGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Uplink AndAlso
                iGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Uplink Then
            Dim footnoteSC = {FilingData.ServiceClassData.typClass.MSS,
                              FilingData.ServiceClassData.typClass.MSS_Aeronautical,
                              FilingData.ServiceClassData.typClass.MSS_Aeronautical_OR,
                              FilingData.ServiceClassData.typClass.MSS_Land,
                              FilingData.ServiceClassData.typClass.MSS_Maritime,
                              FilingData.ServiceClassData.typClass.MSS_Aeronautical_R}.ToList
            Dim SC = CheckApplies(footnoteSC, iGroup.ServiceClasses)
            If SC.Count > 0 Then result.Add(New ResultData(FreqRef, SC))
        End If
        Return result
    End Function

    ''' <summary>
    ''' vGroup.Parent.Parent is read first, before the frequency test, so every call to Applies
    ''' needs the victim's notice two levels up, even when the overlap is far from 13.4 GHz.
    ''' </summary>
    Private Function Applies23(gOverlap As Frequencies, vGroup As Coordination.Data.cGroupData, iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim result As New List(Of ResultData)
        ' This band is tested only when the victim's filing has an orbital position. With Nothing
        ' here the result is always empty, whatever the frequencies.
        If vGroup.Parent.Parent.OrbitalPosition IsNot Nothing Then
            Dim TestFreq As Frequencies = New Frequencies(New List(Of Frequency) From {New Frequency("13400", "13650", Frequency.enumType.MHz)}, False, 0L)
            Dim FreqRef = gOverlap.Intersect(TestFreq)
            If FreqRef.Data.Count > 0 AndAlso
                    vGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Downlink AndAlso
                    iGroup.Parent.Direction = FilingData.BeamData.typEmissionDirection.Downlink Then
                Dim footnoteSC = {FilingData.ServiceClassData.typClass.FSS}.ToList
                Dim ascOperations = AssociatedSpaceOperations()
                ' This repeats the class test in CheckApplies inline, because here the test must
                ' only run after the victim's own classes and stations have been checked.
                Dim SC = iGroup.ServiceClasses.Intersect(footnoteSC.Union(ascOperations)).ToList
                ' When the interferer has neither FSS nor any space-operation class, SC is empty
                ' and nothing further is checked.
                If SC.Count > 0 Then
                    ' Intersect yields each class once, so these three entries act as the single
                    ' SpaceResearch class.
                    Dim vSC = {FilingData.ServiceClassData.typClass.SpaceResearch,
                               FilingData.ServiceClassData.typClass.SpaceResearch,
                               FilingData.ServiceClassData.typClass.SpaceResearch}.ToList
                    ' Unlike the other bands, this one also looks at the victim's service classes.
                    ' It needs at least one space research class, counting the deep-space and
                    ' near-Earth variants.
                    If vGroup.ServiceClasses.Intersect(vSC).ToList.Count > 0 Then
                        ' Only an associated space station of type NonGeo can trigger this band. A
                        ' victim with no stations, or only other types, yields no result.
                        For Each tSpace In vGroup.AssociatedSpaceStations
                            ' The station type is the only per-station test. Stations of other
                            ' types are skipped, and the loop continues to the next one.
                            If tSpace.Type = FilingData.AssociatedSpaceStationData.typStationType.NonGeo Then
                                ' With FSS present, the result carries all of SC, including any
                                ' space-operation classes, e.g. {FSS, Space_Telecommand}.
                                If iGroup.ServiceClasses.Intersect(footnoteSC).ToList.Count > 0 Then
                                    result.Add(New ResultData(FreqRef, SC))
                                    Exit For
                                End If
                                ' This line is reached only when the interferer has no FSS, so SC
                                ' holds only space-operation classes and the test passes. An
                                ' interferer with {Space_Telemetry} therefore adds a result here.
                                If SC.Except(ascOperations).Count = 0 Then
                                    result.Add(New ResultData(FreqRef, SC))
                                    Exit For
                                End If
                                ' The tests inside this loop do not depend on which station is
                                ' being looked at, so the first NonGeo station settles the
                                ' outcome. Each call adds at most one result.
                                Exit For
                            End If
                        Next tSpace
                    End If
                End If
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' This check tests MSS_Aeronautical_R in any direction. Applies10 and Applies21 also include
    ''' this class, in other bands.
    ''' </summary>
    Private Function Applies24(gOverlap As Frequencies, vGroup As Coordination.Data.cGroupData, iGroup As Coordination.Data.cGroupData) As List(Of ResultData)
        Dim result As New List(Of ResultData)
        ' The gap from 5030 to 5091 MHz is not part of this band, so an overlap lying only in that
        ' gap gives no result.
        Dim TestFreq As Frequencies = New Frequencies(New List(Of Frequency) From {New Frequency("5000", "5030", Frequency.enumType.MHz), New Frequency("5091", "5150", Frequency.enumType.MHz)}, False, 0L)
        Dim FreqRef = gOverlap.Intersect(TestFreq)
        If FreqRef.Data.Count > 0 Then
            Dim footnoteSC = {FilingData.ServiceClassData.typClass.MSS_Aeronautical_R}.ToList
            Dim SC = CheckApplies(footnoteSC, iGroup.ServiceClasses)
            If SC.Count > 0 Then result.Add(New ResultData(FreqRef, SC))
        End If
        Return result
    End Function

    ''' <summary>
    ''' One matched band: the part of the overlap inside it and the interferer's classes that made
    ''' it apply.
    ''' </summary>
    Public Class ResultData
        ''' <summary>
        ''' This is the intersection of the overlap with the band, not the full table band.
        ''' </summary>
        Public Freq As Frequencies
        ''' <summary>
        ''' These are the interferer's matching classes, in the order of iGroup.ServiceClasses, and
        ''' they can include the space-operation classes that came along.
        ''' </summary>
        Public Services As List(Of FilingData.ServiceClassData.typClass)
        ''' <summary>
        ''' With this constructor, Freq and Services are left as Nothing until they are assigned.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Both arguments are stored as given. Each call to CheckApplies, and each pass through
        ''' Applies23, builds a new SC, so no two results share a Services list.
        ''' </summary>
        Public Sub New(_freq As Frequencies, _services As List(Of FilingData.ServiceClassData.typClass))
            Freq = _freq
            Services = _services
        End Sub
    End Class

End Class
