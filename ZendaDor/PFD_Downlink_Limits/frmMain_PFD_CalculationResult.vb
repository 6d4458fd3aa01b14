' Defines ten interference limit classes, each derived from StandardFixed, for one case of
' downlink pfd limits. Each constructor sets a display name, a band description and a
' PFD_ReferenceBandwidth. CanApply decides from the interferer group's frequency overlap and
' service classes (and, for Cases 6 and 13, a geostationary notice type) whether the limit is
' relevant, and writes the reason for a refusal into strMessage. All classes but Case 9 compute
' the limit in PFDLimitInsideReferenceBandwidth from the angle of arrival. Case 4C also checks the
' earth station's territory and builds a cached service-area region from a fixed list of
' administrations.
Imports ITU1546.PredictionData
Imports ZendaDor.Coordination
Imports ZendaDor.Coordination.PFD_DownlinkGSO
Imports ZendaDor.Coordination.PFD_RX_STPBO
Imports ZendaDor.Coordination.Data

Namespace PFD_Downlink_Limits
    ''' <summary> C2: Case (4) (c) for pfd limits and ES emissions </summary>
	<Serializable()> Public Class Article21_16Limit4CaseC
		Inherits StandardFixed
        ''' <summary>
        ''' Administration codes shared by the location check in CanApply and the region builder in
        ''' ApplicableRegion. List.Contains compares strings exactly and case-sensitively, so
        ''' AdminLookup must yield codes in this same form for a match.
        ''' </summary>
        Private lstApplicableCountries As New List(Of String)(New String() {"AFG", "CUB", "IND", "IRN", "PAK", "ARS", "ARM", "AZE", "BHR", "BLR", "COG", "EGY", "UAE", "ERI", "ETH", "RUS", "GUI", "IRQ", "ISR", "JOR", "KAZ", "KWT", "MKD", "LBN", "MTN", "MDA", "MNG", "OMA", "UZB", "POL", "QAT", "SYR", "KGZ", "SOM", "TJK", "TZA", "TKM", "UKR", "YEM", "KRE"})
        ''' <summary>
        ''' Filled by a successful ApplicableRegion call, using that call's iGroup orbital
        ''' position. It is rebuilt when a later call passes a different orbital position.
        ''' Clone does not copy it, so a clone builds its own.
        ''' </summary>
        Private cachedRegion As ZendaDor.ServiceArea_SpaceStation.interfaceSpaceStationSA = Nothing
        ''' <summary>
        ''' Holds the orbital position that cachedRegion was built for. It is not serialized, so
        ''' after deserialization it is Nothing. The Object.Equals test in ApplicableRegion then
        ''' fails against any real position, and the first call that has a position rebuilds the
        ''' region.
        ''' </summary>
        <NonSerialized()> Private cachedRegionPos As Object = Nothing
        Public Sub New()
            Me.Name = "Article 21.16 Limit (Case 4C)"
            Me.Description = "1690 - 1700 MHz. Meteorological-satellite (space-to-earth) service."
            ' The reference bandwidth differs per case (4 here, 1000 in Cases 5, 10 and 11b).
            ' Clone does not copy it, so each clone gets the value from its own constructor.
            Me.PFD_ReferenceBandwidth = 4
        End Sub
		''' <summary>
		''' Band first, then service. A group that overlaps 1690000000 to 1700000000 but lacks
		''' EESS_Pas_Space_to_Earth gets the services message. A group outside the band gets the
		''' frequency message whatever its services are.
		''' </summary>
		Public Overrides Function CanApply(ByVal vGroup As cGroupData, ByVal iGroup As cGroupData, ByRef strMessage As String) As Boolean
            Dim rangeL2 As New Frequency(1690000000, 1700000000)
            ' iGroup is used without a null check here, unlike the guarded CanApply in Cases 6 and
            ' 13.
            If (iGroup.Freq.IsOverlap(rangeL2)) Then
                If (iGroup.ServiceClasses.Contains(FilingData.ServiceClassData.typClass.EESS_Pas_Space_to_Earth)) Then
                    ' cases 4c only
                    strMessage = ""
                    Return True
                Else
                    strMessage = "Does not apply to interferer services"
                End If
            Else
                strMessage = "Does not apply to interferer frequency range"
			End If
			Return False
		End Function
        ''' <summary>
        ''' Location overload: the limit applies only when the point falls in one of the listed
        ''' administrations. When Main.ITU_IDWM is missing, the message says so and the result is
        ''' False.
        ''' </summary>
        Public Overrides Function CanApply(ByVal vGroup As cGroupData, ByVal iGroup As cGroupData, ByVal pt As PointF, ByRef strMessage As String) As Boolean
            If Main.ITU_IDWM Is Nothing Then
                strMessage = "Unable to check location is in necessary territory"
            Else
                Dim strAdmin As String = ""
                ' If AdminLookup returns False, no branch below sets strMessage. The method
                ' returns False with strMessage left as the caller passed it.
                If SharedRoutines.AdminLookup(pt, strAdmin) Then
                    If lstApplicableCountries.Contains(strAdmin) Then
                        strMessage = ""
                        Return True
                    Else
                        strMessage = "Earth Station not in the correct territory"
                    End If
                End If
            End If
            Return False
        End Function
        ''' <summary>
        ''' Returns one custom service area made of every listed country's window, built for the
        ''' interferer's orbital position and reused on later calls while that position stays the
        ''' same.
        ''' </summary>
        Public Overrides Function ApplicableRegion(ByVal iGroup As cGroupData, ByRef strMessage As String) As ServiceArea_SpaceStation.interfaceSpaceStationSA
            ' The cache is dropped only when the new group carries an orbital position that
            ' differs from the cached one. Example: built at 10.0, then called with 20.0, so the
            ' cache is cleared and rebuilt. A call whose group has no position keeps and returns
            ' any existing cache, because every condition must hold before the cache is cleared.
            If cachedRegion IsNot Nothing AndAlso iGroup IsNot Nothing AndAlso iGroup.Parent IsNot Nothing AndAlso iGroup.Parent.Parent IsNot Nothing AndAlso iGroup.Parent.Parent.OrbitalPosition.HasValue AndAlso Not Object.Equals(cachedRegionPos, iGroup.Parent.Parent.OrbitalPosition.Value) Then
                cachedRegion = Nothing
            End If
            If cachedRegion Is Nothing Then
                ' Without a usable orbital position, a new region cannot be built, so this path
                ' ends in the LimitException below. That exception is reached only when no cache
                ' survived the check above.
                If iGroup IsNot Nothing AndAlso iGroup.Parent IsNot Nothing AndAlso iGroup.Parent.Parent IsNot Nothing AndAlso iGroup.Parent.Parent.OrbitalPosition.HasValue Then
                    Dim R As New ServiceArea_SpaceStation.Custom
                    Dim sas As New ITUAPI.GIMS.ServiceArea_Data
                    ' R.Data points at sas before the regions are filled in. Regions appended to
                    ' sas in the loop are therefore visible through R.
                    R.Data = sas
                    sas.sat_pos = iGroup.Parent.Parent.OrbitalPosition.Value
                    Try
                        ' The lock is held across the whole loop so that all country windows are
                        ' read in one locked section. Finally releases it even if
                        ' RetrieveCountryWindow throws. In that case cachedRegion stays Nothing
                        ' and the next call tries again.
                        Main.ITU_IDWM.Lock()

                        For Each country In lstApplicableCountries
                            Dim region1 As New ITUAPI.GIMS.Elements.ServiceArea_Region
                            region1.Name = "IDWM:" & country
                            ' Skips a country whose "IDWM:" region name is already present, so no
                            ' region is appended twice for the same code.
                            If sas.RegionNames().Contains(region1.Name) = False Then
                                ' The country window points pass through PointsRadToDeg before
                                ' they are stored as the region's pos array.
                                region1.pos = ZendaDor.BeamDataObjects.GlobalRoutines.PointsRadToDeg(Main.ITU_IDWM.RetrieveCountryWindow(country).ToArray).ToArray
                                sas.regions = ZendaDor.BeamDataObjects.GlobalRoutines.AddToArray(sas.regions, region1)
                            End If
                        Next
                    Finally
                        Main.ITU_IDWM.UnLock()
                    End Try
                    ' The region and its position are stored together, after the loop has
                    ' finished. A failure part-way through therefore leaves no half-built cache.
                    cachedRegion = R
                    cachedRegionPos = iGroup.Parent.Parent.OrbitalPosition.Value

                Else
                    ' Callers must handle LimitException, because this method either returns a
                    ' region or throws.
                    Throw New LimitException("Unable to retrieve orbital location")
                End If
            End If
            Return cachedRegion
        End Function
        ''' <summary>
        ''' Three-segment limit against the angle of arrival. At 5 or less it is -154. Between 5 and
        ''' 25 it rises 0.5 per unit, so an angle of 15 gives -154 + 0.5*10 = -149. At 25 or more it
        ''' is -144. The middle segment reaches -144 at 25, so the limit is continuous. The result
        ''' is also stored in Me.PFD.
        ''' </summary>
        Public Overrides Function PFDLimitInsideReferenceBandwidth(ByVal vGroup As cGroupData, ByVal iGroup As cGroupData, ByVal obj As PFD_DownlinkGSO.Result) As Double
            ' AngleOfArrival uses the satellite longitude and the earth station location from the
            ' result object. When it returns no value, the exception below is thrown and Me.PFD
            ' keeps its previous value.
            Dim angle As Single? = SharedRoutines.AngleOfArrival(obj.satLong, obj.esLocation)
            If angle.HasValue Then
                ' The comparison uses the lifted nullable Single operators, which is valid here
                ' only because HasValue was checked above.
                If angle <= 5 Then
                    Me.PFD = -154
                ElseIf angle < 25 Then
                    Me.PFD = -154 + 0.5 * (angle.Value - 5)
                Else
                    Me.PFD = -144
                End If
                Return Me.PFD
            Else
                Throw New LimitException("No angle of arrival could be calculated")
            End If
        End Function

        Public Overrides Function Clone() As interfaceLimit
            ' Copies only Name, Description and blnEnabled. PFD, the reference bandwidth and the
            ' cached region come from the new instance's constructor and defaults, not from this
            ' object.
            Return New Article21_16Limit4CaseC() With {.Name = Name, .Description = Description, .blnEnabled = blnEnabled}
        End Function
        Public Overrides Function AllowArticle21SteerableMethod() As Boolean
            Return True
        End Function
        ''' <summary>
        ''' The values 605 to 614 rise through the classes in this file in case order, so Case 4C
        ''' gets the lowest and Case 13 the highest.
        ''' </summary>
        Public Overrides Function SortOrder() As Integer
            Return 605
        End Function
	End Class
    ''' <summary> C2 Case 5 for pfd limits and ES emissions </summary>
    <Serializable()> Public Class Article21_16Limit5
		Inherits StandardFixed
		''' <summary>
		''' Uses a reference bandwidth of 1000 and a steeper slope than the other cases.
		''' </summary>
		Public Sub New()
            Me.Name = "Article 21.16 Limit (Case 5)"
            Me.Description = "2500 - 2690 MHz, 2520 - 2670 MHz, 2500 - 2516.5 MHz, 2500 - 2520 MHz, 2520 - 2535 MHz. Fixed-satellite, Broadcasting-satellite, Radiodetermination-satellite, Mobile-satellite, Mobile-satellite (except aeronautical mobile-satellite) services."
            Me.PFD_ReferenceBandwidth = 1000
		End Sub
		''' <summary>
		''' Five band and service pairs are tried in order, and the first match returns True.
		''' Example: FSS at 2600 MHz matches the first pair. A BSS_TV group only at 2510 MHz matches
		''' none, because the BSS pair needs overlap with 2520 to 2670 MHz. It falls through to the
		''' combined frequency-or-services message.
		''' </summary>
		Public Overrides Function CanApply(ByVal vGroup As cGroupData, ByVal iGroup As cGroupData, ByRef strMessage As String) As Boolean
            Dim rangeC1 As New Frequency(2500000000, 2690000000)
            If (iGroup.Freq.IsOverlap(rangeC1) AndAlso iGroup.ServiceClasses.Contains(FilingData.ServiceClassData.typClass.FSS)) Then
                strMessage = ""
                Return True
            Else
                Dim rangeC2 As New Frequency(2520000000, 2670000000)
                ' Either broadcasting class is enough, but only inside 2520 to 2670 MHz. FSS alone
                ' in that band was already accepted by the first test.
                If (iGroup.Freq.IsOverlap(rangeC2) AndAlso (iGroup.ServiceClasses.Contains(FilingData.ServiceClassData.typClass.BSS_Sound) OrElse iGroup.ServiceClasses.Contains(FilingData.ServiceClassData.typClass.BSS_TV))) Then
                    strMessage = ""
                    Return True
                Else
                    Dim rangeC3 As New Frequency(2500000000, 2516500000)
                    If (iGroup.Freq.IsOverlap(rangeC3) AndAlso (iGroup.ServiceClasses.Contains(FilingData.ServiceClassData.typClass.RadioDetermination) OrElse iGroup.ServiceClasses.Contains(FilingData.ServiceClassData.typClass.RLS_Earth) OrElse iGroup.ServiceClasses.Contains(FilingData.ServiceClassData.typClass.MetAids_Earth))) Then
                        strMessage = ""
                        Return True
                    Else
                        Dim rangeC4 As New Frequency(2500000000, 2520000000)
                        ' Any overlap between the group's service classes and this set of four
                        ' mobile classes counts. Mob_Except_Aero_to_land is accepted here but not
                        ' in the 2520 to 2535 MHz test below.
                        If (iGroup.Freq.IsOverlap(rangeC4) AndAlso iGroup.ServiceClasses.Intersect(New List(Of FilingData.ServiceClassData.typClass)(New FilingData.ServiceClassData.typClass() {FilingData.ServiceClassData.typClass.Mob_Except_Aero, FilingData.ServiceClassData.typClass.Mob_Except_Aero_to_land, FilingData.ServiceClassData.typClass.Naut_Mobile, FilingData.ServiceClassData.typClass.Land_Mobile})).Count() > 0) Then
                            strMessage = ""
                            Return True
                        Else
                            Dim rangeC5 As New Frequency(2520000000, 2535000000)
                            If (iGroup.Freq.IsOverlap(rangeC5) AndAlso iGroup.ServiceClasses.Intersect(New List(Of FilingData.ServiceClassData.typClass)(New FilingData.ServiceClassData.typClass() {FilingData.ServiceClassData.typClass.Mob_Except_Aero, FilingData.ServiceClassData.typClass.Naut_Mobile, FilingData.ServiceClassData.typClass.Land_Mobile})).Count() > 0) Then
                                strMessage = ""
                                Return True
                            Else
                                ' Only one message covers every failure, because the band and
                                ' service tests are combined in each condition.
                                strMessage = "Does not apply to interferer frequency range and/or interferer services"
                            End If
                        End If
                    End If
                End If
            End If
			Return False
		End Function
        ''' <summary>
        ''' The slope is 0.55 per unit rather than 0.5. At 5 or less the limit is -136. At 15 it is
        ''' -136 + 0.55*10 = -130.5. At 25 the middle segment gives -136 + 11 = -125, which matches
        ''' the flat upper value.
        ''' </summary>
        Public Overrides Function PFDLimitInsideReferenceBandwidth(ByVal vGroup As cGroupData, ByVal iGroup As cGroupData, ByVal obj As PFD_DownlinkGSO.Result) As Double
            Dim angle As Single? = SharedRoutines.AngleOfArrival(obj.satLong, obj.esLocation)
            If angle.HasValue Then
                If angle <= 5 Then
                    Me.PFD = -136
                ElseIf angle < 25 Then
                    Me.PFD = -136 + 0.55 * (angle.Value - 5)
                Else
                    Me.PFD = -125
                End If
                Return Me.PFD
            Else
                Throw New LimitException("No angle of arrival could be calculated")
            End If
		End Function
		''' <summary>
		''' Like the other Clone methods, this builds a fresh instance, so its constructor's
		''' PFD_ReferenceBandwidth of 1000 applies to the copy.
		''' </summary>
		Public Overrides Function Clone() As interfaceLimit
            Return New Article21_16Limit5 With {.Name = Name, .Description = Description, .blnEnabled = blnEnabled}
        End Function
        Public Overrides Function AllowArticle21SteerableMethod() As Boolean
            Return True
        End Function
        Public Overrides Function SortOrder() As Integer
            Return 606
        End Function
	End Class
    ''' <summary> C2: Case (6) for pfd limits and ES emissions </summary>
    <Serializable()> Public Class Article21_16Limit6
		Inherits StandardFixed
		Public Sub New()
            Me.Name = "Article 21.16 Limit (Case 6)"
            Me.Description = "3400 - 4200 MHz. Fixed-satellite (space-to-earth) service for geostationary-satellite orbit."
            Me.PFD_ReferenceBandwidth = 4
		End Sub
		''' <summary>
		''' This case and Case 13 check iGroup and both parent levels for Nothing before reading
		''' NoticeType. That gives a distinct "Interferer data required" message instead of a null
		''' dereference.
		''' </summary>
		Public Overrides Function CanApply(ByVal vGroup As cGroupData, ByVal iGroup As cGroupData, ByRef strMessage As String) As Boolean
            If iGroup IsNot Nothing AndAlso iGroup.Parent IsNot Nothing AndAlso iGroup.Parent.Parent IsNot Nothing Then
                ' Non-geostationary notices are rejected before any frequency test. A non-GSO FSS
                ' group in 3400 to 4200 MHz therefore gets the geostationary message, not the band
                ' message.
                If iGroup.Parent.Parent.NoticeType = ITUAPI.InternalAPI.typNoticeType.GeoSatellite Then
                    Dim rangeC1 As New Frequency(3400000000, 4200000000)
                    If (iGroup.Freq.IsOverlap(rangeC1)) Then
                        If iGroup.ServiceClasses.Contains(FilingData.ServiceClassData.typClass.FSS) Then ' FS (B1.2.4) C1
                            strMessage = ""
                            Return True
                        Else
                            strMessage = "Does not apply to interferer services"
                        End If
                    Else
                        strMessage = "Does not apply to interferer frequency range"
                    End If
                Else
                    strMessage = "Only applies to geostationary interferer notices"
                End If
            Else
                strMessage = "Interferer data required"
            End If
            Return False
        End Function
        ''' <summary>
        ''' Same shape as Case 4C but offset by 2: -152 up to 5, then -152 + 0.5*(angle - 5), for
        ''' example -147 at 15, and -142 from 25 onward.
        ''' </summary>
        Public Overrides Function PFDLimitInsideReferenceBandwidth(ByVal vGroup As cGroupData, ByVal iGroup As cGroupData, ByVal obj As PFD_DownlinkGSO.Result) As Double
            Dim angle As Single? = SharedRoutines.AngleOfArrival(obj.satLong, obj.esLocation)
            If angle.HasValue Then
                If angle <= 5 Then
                    Me.PFD = -152
                ElseIf angle < 25 Then
                    Me.PFD = -152 + 0.5 * (angle.Value - 5)
                Else
                    Me.PFD = -142
                End If
                Return Me.PFD
            Else
                Throw New LimitException("No angle of arrival could be calculated")
            End If
        End Function
        Public Overrides Function Clone() As interfaceLimit
            Return New Article21_16Limit6 With {.Name = Name, .Description = Description, .blnEnabled = blnEnabled}
        End Function
        Public Overrides Function AllowArticle21SteerableMethod() As Boolean
            Return True
        End Function
        Public Overrides Function SortOrder() As Integer
            Return 607
        End Function
	End Class
    ''' <summary> C2 Case 8 for pfd limits and ES emissions </summary>
    <Serializable()> Public Class Article21_16Limit8
		Inherits StandardFixed
		Public Sub New()
            Me.Name = "Article 21.16 Limit (Case 8)"
            Me.Description = "4500 - 4800 MHz, 5670 - 5725 MHz, 7250 - 7900 MHz. Fixed-satellite (space-to-earth), Meteorological-satellite (space-to-earth), Mobile-satellite and Space research services."
            Me.PFD_ReferenceBandwidth = 4
		End Sub
		''' <summary>
		''' The three bands and seven service classes are tested independently, with no pairing of a
		''' service to a band. For example, SRS_Passive overlapping 4500 to 4800 MHz is accepted
		''' just as FSS at 7300 MHz is.
		''' </summary>
		Public Overrides Function CanApply(ByVal vGroup As cGroupData, ByVal iGroup As cGroupData, ByRef strMessage As String) As Boolean
            ' The band set is rebuilt on each call from three separate Frequency ranges. A group
            ' passes if it overlaps any of them.
            Dim rangeC1 As New Frequencies(New List(Of Frequency)(New Frequency() {New Frequency(4500000000, 4800000000), New Frequency(5670000000, 5725000000), New Frequency(7250000000, 7900000000)}), True, 0)
            If (iGroup.Freq.IsOverlap(rangeC1)) Then
                If iGroup.ServiceClasses.Intersect(New List(Of FilingData.ServiceClassData.typClass)(New FilingData.ServiceClassData.typClass() {FilingData.ServiceClassData.typClass.FSS, FilingData.ServiceClassData.typClass.EESS_Pas_Space_to_Earth, FilingData.ServiceClassData.typClass.Mob_Except_Aero, FilingData.ServiceClassData.typClass.Mob_Except_Aero_to_land,
                    FilingData.ServiceClassData.typClass.Naut_Mobile, FilingData.ServiceClassData.typClass.Land_Mobile, FilingData.ServiceClassData.typClass.SRS_Passive})).Count() > 0 Then
                    strMessage = ""
                    Return True
                Else
                    strMessage = "Does not apply to interferer services"
                End If
            Else
                strMessage = "Does not apply to interferer frequency range"
            End If
            Return False
        End Function
        ''' <summary>
        ''' Identical breakpoints and values to Case 6: -152 at 5 or less, -142 at 25 or more, and
        ''' linear between them. For example, an angle of 10 gives -149.5.
        ''' </summary>
        Public Overrides Function PFDLimitInsideReferenceBandwidth(ByVal vGroup As cGroupData, ByVal iGroup As cGroupData, ByVal obj As PFD_DownlinkGSO.Result) As Double
            Dim angle As Single? = SharedRoutines.AngleOfArrival(obj.satLong, obj.esLocation)
            If angle.HasValue Then
                If angle <= 5 Then
                    Me.PFD = -152
                ElseIf angle < 25 Then
                    Me.PFD = -152 + 0.5 * (angle.Value - 5)
                Else
                    Me.PFD = -142
                End If
                Return Me.PFD
            Else
                Throw New LimitException("No angle of arrival could be calculated")
            End If
		End Function
        Public Overrides Function Clone() As interfaceLimit
            Return New Article21_16Limit8 With {.Name = Name, .Description = Description, .blnEnabled = blnEnabled}
        End Function
        Public Overrides Function AllowArticle21SteerableMethod() As Boolean
            Return True
        End Function
        Public Overrides Function SortOrder() As Integer
            Return 608
        End Function
	End Class
    ''' <summary> C2 Case 9 for pfd limits and ES emissions </summary>
    <Serializable()> Public Class Article21_16Limit9
		Inherits StandardFixed
		''' <summary>
		''' Unlike every other class here, Case 9 fixes PFD at -164 in the constructor and does not
		''' override PFDLimitInsideReferenceBandwidth. It therefore relies on the inherited
		''' StandardFixed behaviour with no angle dependence.
		''' </summary>
		Public Sub New()
            Me.Name = "Article 21.16 Limit (Case 9)"
            Me.Description = "5150 - 5216 MHz. Fixed-satellite (space-to-earth) services."
            Me.PFD = -164
            Me.PFD_ReferenceBandwidth = 4
		End Sub
		Public Overrides Function CanApply(ByVal vGroup As cGroupData, ByVal iGroup As cGroupData, ByRef strMessage As String) As Boolean
            Dim rangeC1 As New Frequency(5150000000, 5216000000)
            If (iGroup.Freq.IsOverlap(rangeC1)) Then
                If iGroup.ServiceClasses.Contains(FilingData.ServiceClassData.typClass.FSS) Then ' FS (B1.2.4) C1
                    strMessage = ""
                    Return True
                Else
                    strMessage = "Does not apply to interferer services"
                End If
            Else
                strMessage = "Does not apply to interferer frequency range"
            End If
            Return False
        End Function
		''' <summary>
		''' A clone of Case 9 still gets PFD = -164 because its constructor sets it, even though PFD
		''' is not among the copied properties.
		''' </summary>
		Public Overrides Function Clone() As interfaceLimit
            Return New Article21_16Limit9 With {.Name = Name, .Description = Description, .blnEnabled = blnEnabled}
        End Function
        Public Overrides Function AllowArticle21SteerableMethod() As Boolean
            Return True
        End Function
        Public Overrides Function SortOrder() As Integer
            Return 609
        End Function
	End Class
    ''' <summary> C2: Case (10) for pfd limits and ES emissions </summary>
    <Serializable()> Public Class Article21_16Limit10
		Inherits StandardFixed
		Public Sub New()
            Me.Name = "Article 21.16 Limit (Case 10)"
            Me.Description = "6700 - 6825 MHz. Fixed-satellite (space-to-earth) services."
            Me.PFD_ReferenceBandwidth = 1000
		End Sub
		''' <summary>
		''' Plain band-then-service check with no null guard on iGroup. It is accepted only for FSS
		''' overlapping 6700 to 6825 MHz.
		''' </summary>
		Public Overrides Function CanApply(ByVal vGroup As cGroupData, ByVal iGroup As cGroupData, ByRef strMessage As String) As Boolean
            Dim rangeC1 As New Frequency(6700000000, 6825000000)
            If (iGroup.Freq.IsOverlap(rangeC1)) Then
                If iGroup.ServiceClasses.Contains(FilingData.ServiceClassData.typClass.FSS) Then ' FS (B1.2.4) C1
                    strMessage = ""
                    Return True
                Else
                    strMessage = "Does not apply to interferer services"
                End If
            Else
                strMessage = "Does not apply to interferer frequency range"
            End If
            Return False
        End Function
        ''' <summary>
        ''' Ranges from -137 at 5 or less to -127 at 25 or more. The middle segment gives -132 at
        ''' 15. It pairs with a reference bandwidth of 1000.
        ''' </summary>
        Public Overrides Function PFDLimitInsideReferenceBandwidth(ByVal vGroup As cGroupData, ByVal iGroup As cGroupData, ByVal obj As PFD_DownlinkGSO.Result) As Double
            Dim angle As Single? = SharedRoutines.AngleOfArrival(obj.satLong, obj.esLocation)
            If angle.HasValue Then
                If angle <= 5 Then
                    Me.PFD = -137
                ElseIf angle < 25 Then
                    Me.PFD = -137 + 0.5 * (angle.Value - 5)
                Else
                    Me.PFD = -127
                End If
                Return Me.PFD
            Else
                Throw New LimitException("No angle of arrival could be calculated")
            End If
		End Function
		Public Overrides Function Clone() As interfaceLimit
            Return New Article21_16Limit10 With {.Name = Name, .Description = Description, .blnEnabled = blnEnabled}
        End Function
        Public Overrides Function AllowArticle21SteerableMethod() As Boolean
            Return True
        End Function
        Public Overrides Function SortOrder() As Integer
            Return 610
        End Function
	End Class
    ''' <summary> C2 Cases 11A and 11B for pfd limits and ES emissions </summary>
    <Serializable()> Public Class Article21_16Limit11CaseA
		Inherits StandardFixed
		Public Sub New()
            Me.Name = "Article 21.16 Limit (Case 11a)"
            Me.Description = "6825 - 7025 MHz. Fixed-satellite (space-to-earth) services. First of two limits that apply simultaneously."
            Me.PFD_ReferenceBandwidth = 4
		End Sub
		''' <summary>
		''' CanApply is identical in Cases 11a and 11b, so any group that passes one also passes the
		''' other. Both limits are then evaluated for the same interferer, differing only in
		''' reference bandwidth and values.
		''' </summary>
		Public Overrides Function CanApply(ByVal vGroup As cGroupData, ByVal iGroup As cGroupData, ByRef strMessage As String) As Boolean
            Dim rangeC1 As New Frequency(6825000000, 7025000000)
            If (iGroup.Freq.IsOverlap(rangeC1)) Then
                If iGroup.ServiceClasses.Contains(FilingData.ServiceClassData.typClass.FSS) Then ' FS (B1.2.4) C1
                    strMessage = ""
                    Return True
                Else
                    strMessage = "Does not apply to interferer services"
                End If
            Else
                strMessage = "Does not apply to interferer frequency range"
            End If
            Return False
        End Function
        ''' <summary>
        ''' Uses reference bandwidth 4 with -154 to -144. Case 11b applies -134 to -124 at reference
        ''' bandwidth 1000 over the same angles. At an angle of 15 this gives -149 against 11b's
        ''' -129.
        ''' </summary>
        Public Overrides Function PFDLimitInsideReferenceBandwidth(ByVal vGroup As cGroupData, ByVal iGroup As cGroupData, ByVal obj As PFD_DownlinkGSO.Result) As Double
            Dim angle As Single? = SharedRoutines.AngleOfArrival(obj.satLong, obj.esLocation)
            If angle.HasValue Then
                If angle <= 5 Then
                    Me.PFD = -154
                ElseIf angle < 25 Then
                    Me.PFD = -154 + 0.5 * (angle.Value - 5)
                Else
                    Me.PFD = -144
                End If
                Return Me.PFD
            Else
                Throw New LimitException("No angle of arrival could be calculated")
            End If
		End Function
        Public Overrides Function Clone() As interfaceLimit
            Return New Article21_16Limit11CaseA With {.Name = Name, .Description = Description, .blnEnabled = blnEnabled}
        End Function
        Public Overrides Function AllowArticle21SteerableMethod() As Boolean
            Return True
        End Function
        Public Overrides Function SortOrder() As Integer
            Return 611
        End Function
	End Class
	''' <summary>
	''' Second half of the Case 11 pair: same band and service test as Case 11a, with its own limit
	''' values and reference bandwidth.
	''' </summary>
	<Serializable()> Public Class Article21_16Limit11CaseB
		Inherits StandardFixed
		Public Sub New()
            Me.Name = "Article 21.16 Limit (Case 11b)"
            Me.Description = "6825 - 7025 MHz. Fixed-satellite (space-to-earth) services. Second of two limits that apply simultaneously."
            Me.PFD_ReferenceBandwidth = 1000
		End Sub
		Public Overrides Function CanApply(ByVal vGroup As cGroupData, ByVal iGroup As cGroupData, ByRef strMessage As String) As Boolean
            Dim rangeC1 As New Frequency(6825000000, 7025000000)
            If (iGroup.Freq.IsOverlap(rangeC1)) Then
                If iGroup.ServiceClasses.Contains(FilingData.ServiceClassData.typClass.FSS) Then ' FS (B1.2.4) C1
                    strMessage = ""
                    Return True
                Else
                    strMessage = "Does not apply to interferer services"
                End If
            Else
                strMessage = "Does not apply to interferer frequency range"
            End If
            Return False
        End Function
        ''' <summary>
        ''' -134 at 5 or less, -134 + 0.5*(angle - 5) in between (for example -131.5 at 10), and
        ''' -124 from 25 onward.
        ''' </summary>
        Public Overrides Function PFDLimitInsideReferenceBandwidth(ByVal vGroup As cGroupData, ByVal iGroup As cGroupData, ByVal obj As PFD_DownlinkGSO.Result) As Double
            Dim angle As Single? = SharedRoutines.AngleOfArrival(obj.satLong, obj.esLocation)
            If angle.HasValue Then
                If angle <= 5 Then
                    Me.PFD = -134
                ElseIf angle < 25 Then
                    Me.PFD = -134 + 0.5 * (angle.Value - 5)
                Else
                    Me.PFD = -124
                End If
                Return Me.PFD
            Else
                Throw New LimitException("No angle of arrival could be calculated")
            End If
		End Function
		Public Overrides Function Clone() As interfaceLimit
            Return New Article21_16Limit11CaseB With {.Name = Name, .Description = Description, .blnEnabled = blnEnabled}
        End Function
        Public Overrides Function AllowArticle21SteerableMethod() As Boolean
            Return True
        End Function
        Public Overrides Function SortOrder() As Integer
            Return 612
        End Function
	End Class
    ''' <summary> C2 Cases 12 for pfd limits and ES emissions </summary>
    <Serializable()> Public Class Article21_16Limit12
		Inherits StandardFixed
		Public Sub New()
            Me.Name = "Article 21.16 Limit (Case 12)"
            Me.Description = "8025 - 8500 MHz. Earth exploration-satellite (space-to-earth), Space research (space-to-earth) services."
            Me.PFD_ReferenceBandwidth = 4
		End Sub
		Public Overrides Function CanApply(ByVal vGroup As cGroupData, ByVal iGroup As cGroupData, ByRef strMessage As String) As Boolean
            Dim rangeC1 As New Frequency(8025000000, 8500000000)
            If (iGroup.Freq.IsOverlap(rangeC1)) Then
                ' Either EESS_Pas_Space_to_Earth or SRS_Passive qualifies, provided the group
                ' overlaps 8025 to 8500 MHz.
                If iGroup.ServiceClasses.Contains(FilingData.ServiceClassData.typClass.EESS_Pas_Space_to_Earth) OrElse iGroup.ServiceClasses.Contains(FilingData.ServiceClassData.typClass.SRS_Passive) Then
                    strMessage = ""
                    Return True
                Else
                    strMessage = "Does not apply to interferer services"
                End If
            Else
                strMessage = "Does not apply to interferer frequency range"
            End If
            Return False
        End Function
        ''' <summary>
        ''' -150 at 5 or less, -140 at 25 or more, and linear in between, for example -145 at 15.
        ''' Case 13 uses the same numbers with a different CanApply.
        ''' </summary>
        Public Overrides Function PFDLimitInsideReferenceBandwidth(ByVal vGroup As cGroupData, ByVal iGroup As cGroupData, ByVal obj As PFD_DownlinkGSO.Result) As Double
            Dim angle As Single? = SharedRoutines.AngleOfArrival(obj.satLong, obj.esLocation)
            If angle.HasValue Then
                If angle <= 5 Then
                    Me.PFD = -150
                ElseIf angle < 25 Then
                    Me.PFD = -150 + 0.5 * (angle.Value - 5)
                Else
                    Me.PFD = -140
                End If
                Return Me.PFD
            Else
                Throw New LimitException("No angle of arrival could be calculated")
            End If
		End Function
		Public Overrides Function Clone() As interfaceLimit
            Return New Article21_16Limit12 With {.Name = Name, .Description = Description, .blnEnabled = blnEnabled}
        End Function
        Public Overrides Function AllowArticle21SteerableMethod() As Boolean
            Return True
        End Function
        Public Overrides Function SortOrder() As Integer
            Return 613
        End Function
	End Class
    ''' <summary> C2: Case (13) for pfd limits and ES emissions </summary>
    <Serializable()> Public Class Article21_16Limit13
		Inherits StandardFixed
		Public Sub New()
            Me.Name = "Article 21.16 Limit (Case 13)"
            Me.Description = "10.7 - 11.7 GHz. Fixed-satellite (space-to-earth) service for geostationary-satellite orbit."
            Me.PFD_ReferenceBandwidth = 4
		End Sub
		''' <summary>
		''' Same guard order as Case 6: null data, then geostationary notice type, then a
		''' 10700000000 to 11700000000 overlap, then FSS. Each failure sets its own message.
		''' </summary>
		Public Overrides Function CanApply(ByVal vGroup As cGroupData, ByVal iGroup As cGroupData, ByRef strMessage As String) As Boolean
            If iGroup IsNot Nothing AndAlso iGroup.Parent IsNot Nothing AndAlso iGroup.Parent.Parent IsNot Nothing Then
                If iGroup.Parent.Parent.NoticeType = ITUAPI.InternalAPI.typNoticeType.GeoSatellite Then
                    Dim rangeC1 As New Frequency(10700000000, 11700000000)
                    If (iGroup.Freq.IsOverlap(rangeC1)) Then
                        If iGroup.ServiceClasses.Contains(FilingData.ServiceClassData.typClass.FSS) Then
                            strMessage = ""
                            Return True
                        Else
                            strMessage = "Does not apply to interferer services"
                        End If
                    Else
                        strMessage = "Does not apply to interferer frequency range"
                    End If
                Else
                    strMessage = "Only applies to geostationary interferer notices"
                End If
            Else
                strMessage = "Interferer data required"
            End If
            Return False
        End Function
        ''' <summary>
        ''' The values match Case 12: an angle of 20 gives -150 + 0.5*15 = -142.5, and any angle of
        ''' 25 or more gives -140.
        ''' </summary>
        Public Overrides Function PFDLimitInsideReferenceBandwidth(ByVal vGroup As cGroupData, ByVal iGroup As cGroupData, ByVal obj As PFD_DownlinkGSO.Result) As Double
            Dim angle As Single? = SharedRoutines.AngleOfArrival(obj.satLong, obj.esLocation)
            If angle.HasValue Then
                If angle <= 5 Then
                    Me.PFD = -150
                ElseIf angle < 25 Then
                    Me.PFD = -150 + 0.5 * (angle.Value - 5)
                Else
                    Me.PFD = -140
                End If
                Return Me.PFD
            Else
                Throw New LimitException("No angle of arrival could be calculated")
            End If
        End Function
        Public Overrides Function Clone() As interfaceLimit
            Return New Article21_16Limit13 With {.Name = Name, .Description = Description, .blnEnabled = blnEnabled}
        End Function
        Public Overrides Function AllowArticle21SteerableMethod() As Boolean
            Return True
        End Function
        Public Overrides Function SortOrder() As Integer
            Return 614
        End Function
	End Class
End Namespace
