' Implements Article 21.16 Cases 3, 4A and 4B, each a limit whose value depends on the angle of
' arrival at the earth station. Case 3 covers USA territory in Region 2 outside the 71° W–125° W
' band. Case 4A covers SpaceOperations in regions other than 2. Case 4B covers four bands between
' 1670 and 2300 MHz. In each class, the three-argument CanApply screens the interferer group by
' band and service. Cases 3 and 4A add a point overload for the earth station location and an
' ApplicableRegion built from IDWM country windows and cached per orbital position.
Option Strict On
Option Explicit On

Imports ZendaDor.FilingData
Imports ZendaDor.FilingData.ServiceClassData
Imports ZendaDor.ServiceArea_SpaceStation
Imports ZendaDor.BeamDataObjects


Namespace PFD_Downlink_Limits
    <Serializable()> _
    Public Class Article21_16Limit3
        Inherits StandardFixed

        ''' <summary>
        ''' Cached the same way as in Case 2: rebuilt for a different orbital position and never
        ''' carried over by Clone or serialization.
        ''' </summary>
        <NonSerialized()> _
        Private cachedRegion As interfaceSpaceStationSA
        <NonSerialized()> _
        Private cachedPos As Object

        Public Sub New()
            Name = "Article 21.16 Limit (Case 3)"
            Description = "1518 - 1525 MHz (applicable to the territory of the United Status in Region 2 not covered by previous case). Mobile-satellite service (space-to-earth)." 'ges.01.a
            ' PFD is not set here; PFDLimitInsideReferenceBandwidth writes it for each angle.
            PFD_ReferenceBandwidth = 4 'ges.01.b
        End Sub
        Public Overrides Function CanApply(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByRef strMessage As String) As Boolean
            Dim nFreq As New Frequency(1518000000, 1525000000)
            ' Band is checked first, so the service message appears only for interferers that
            ' overlap 1518–1525 MHz.
            If iGroup.Freq.IsOverlap(nFreq) Then
                ' Any one of MSS, MOBILE, RadioNavigation or RADIONAVIGATION is enough.
                If iGroup.ServiceClasses.Contains(typClass.MSS) OrElse iGroup.ServiceClasses.Contains(typClass.MOBILE) _
                    OrElse iGroup.ServiceClasses.Contains(typClass.RadioNavigation) OrElse iGroup.ServiceClasses.Contains(typClass.RADIONAVIGATION) Then
                    strMessage = ""
                    Return True 'code.02
                Else
                    strMessage = "Does not apply to interferer services"
                End If
            Else
                strMessage = "Does not apply to interferer frequency range"
            End If
            Return False
        End Function
        Public Overrides Function CanApply(vGroup As Coordination.Data.cGroupData, iGroup As Coordination.Data.cGroupData, pt As System.Drawing.PointF, ByRef strMessage As String) As Boolean
            ' This is the exact complement of Case 2's longitude test. X = -70 or X = -130
            ' proceeds to the lookups, while X = -100 and the boundary values -71 and -125 are
            ' rejected here and left to Case 2. The region and administration checks that follow
            ' are the same as in Case 2.
            If pt.X > -71 OrElse pt.X < -125 Then 'lmt.01.a
                If ITU_IDWM Is Nothing Then
                    strMessage = "Unable to check location is in territory of USA (IDWM needed)"
                Else
                    Dim nRegion As Integer
                    ' A lookup that returns False yields an "unable to check" message and False,
                    ' not an exception.
                    If RegionLookup(pt, nRegion) Then
                        If nRegion = 2 Then
                            Dim nAdmin As String = ""
                            If AdminLookup(pt, nAdmin) Then
                                If nAdmin = "USA" Then
                                    strMessage = ""
                                    Return True 'code.01
                                Else
                                    strMessage = "Earth Station not in territory of the USA"
                                End If
                            Else
                                strMessage = "Unable to check location is in territory of USA"
                            End If
                        Else
                            strMessage = "Earth Station not in ITU Region 2"
                        End If
                    Else
                        strMessage = "Unable to check location is in territory of USA"
                    End If
                End If
            Else
                strMessage = "Earth Station longitude outside applicable range"
            End If
            Return False
        End Function
        Public Overrides Function ApplicableRegion(iGroup As Coordination.Data.cGroupData, ByRef strMessage As String) As interfaceSpaceStationSA
            ' With an empty cache and no reachable orbital position the method throws
            ' LimitException. With a cached area and a missing parent chain it returns the cached
            ' area.
            If cachedRegion Is Nothing OrElse (Not iGroup Is Nothing AndAlso Not iGroup.Parent Is Nothing AndAlso Not iGroup.Parent.Parent Is Nothing AndAlso iGroup.Parent.Parent.OrbitalPosition.HasValue AndAlso Not Object.Equals(cachedPos, iGroup.Parent.Parent.OrbitalPosition.Value)) Then
                If Not iGroup Is Nothing AndAlso Not iGroup.Parent Is Nothing AndAlso Not iGroup.Parent.Parent Is Nothing AndAlso iGroup.Parent.Parent.OrbitalPosition.HasValue Then
                    Try
                        ITU_IDWM.Lock()
                        Dim x As New ServiceArea_SpaceStation.Custom
                        Dim y As New ITUAPI.GIMS.ServiceArea_Data
                        x.Data = y
                        y.sat_pos = iGroup.Parent.Parent.OrbitalPosition.Value
                        'Add USA Limits as serv region
                        Dim z As New ITUAPI.GIMS.Elements.ServiceArea_Region
                        z.Name = "IDWM:USA"
                        ' Here the served region is the IDWM country window for USA rather than
                        ' two literal longitude points, with XR1 and XR3 again added as
                        ' exclusions.
                        z.pos = GlobalRoutines.PointsRadToDeg(ITU_IDWM.RetrieveCountryWindow("USA").ToArray).ToArray
                        y.regions = GlobalRoutines.AddToArray(y.regions, z)
                        'Add XR1 limits as ex_region
                        z = New ITUAPI.GIMS.Elements.ServiceArea_Region
                        z.Name = "IDWM:XR1"
                        z.pos = GlobalRoutines.PointsRadToDeg(ITU_IDWM.RetrieveCountryWindow("XR1").ToArray).ToArray
                        y.ex_regions = GlobalRoutines.AddToArray(y.ex_regions, z)
                        'Add XR3 limits as ex_region
                        z = New ITUAPI.GIMS.Elements.ServiceArea_Region
                        z.Name = "IDWM:XR3"
                        z.pos = GlobalRoutines.PointsRadToDeg(ITU_IDWM.RetrieveCountryWindow("XR3").ToArray).ToArray
                        y.ex_regions = GlobalRoutines.AddToArray(y.ex_regions, z)
                        cachedRegion = x
                        cachedPos = iGroup.Parent.Parent.OrbitalPosition.Value
                    Finally
                        ITU_IDWM.UnLock()
                    End Try
                Else
                    ' Reached only when nothing is cached and the parent chain gives no orbital
                    ' position.
                    Throw New LimitException("Unable to retrieve orbital location")
                End If
            End If
            Return cachedRegion
        End Function
        Public Overrides Function PFDLimitInsideReferenceBandwidth(vGroup As Coordination.Data.cGroupData, iGroup As Coordination.Data.cGroupData, obj As Coordination.PFD_DownlinkGSO.Result) As Double
            ' When AngleOfArrival yields no value the method throws rather than returning a
            ' default limit, so callers must handle LimitException.
            Dim x As Single? = SharedRoutines.AngleOfArrival(obj.satLong, obj.esLocation)
            If x IsNot Nothing Then
                ' First match wins: angles up to and including 43.4° give a flat -155, and the log
                ' formula applies above that. At 43.4° the formula gives -213.3 + 35.6 ×
                ' log10(43.4) ≈ -155.0, so the curve is continuous. For θ = 50, 35.6 × 1.699 ≈
                ' 60.5, so the limit is about -152.8. Above 60° it is -150.
                Select Case x.Value
                    Case Is <= 43.4
                        PFD = -155
                    Case Is <= 60
                        PFD = (-213.3) + (35.6 * Math.Log10(x.Value))
                    Case Else
                        PFD = -150
                End Select
                ' As in Case 2, the result is also left in the inherited PFD field.
                Return PFD
            Else
                Throw New LimitException("No angle of arrival could be calculated")
            End If
        End Function
        Public Overrides Function [Clone]() As interfaceLimit
            ' The copy rebuilds its area on first use and does not carry the last computed PFD.
            Return New Article21_16Limit3() With {.Name = Name, .Description = Description, .blnEnabled = blnEnabled}
        End Function
        Public Overrides Function AllowArticle21SteerableMethod() As Boolean
            Return True
        End Function
        Public Overrides Function SortOrder() As Integer
            Return 602
        End Function
    End Class

    ''' <summary>
    ''' Case 4A: 1525–1530 MHz SpaceOperations, limited only for earth stations whose ITU region is
    ''' not 2.
    ''' </summary>
    <Serializable()> _
    Public Class Article21_16Limit4CaseA
        Inherits StandardFixed

        ''' <summary>
        ''' Area and orbital-position cache for ApplicableRegion, excluded from serialization like
        ''' the Case 3 fields.
        ''' </summary>
        <NonSerialized()> _
        Private cachedRegion As interfaceSpaceStationSA
        <NonSerialized()> _
        Private cachedPos As Object

        Public Sub New()
            Name = "Article 21.16 Limit (Case 4A)"
            Description = "1525 - 1530 MHz, Regions 1 and 3. Space operation (space-to-earth / earth-to-space) service." 'ges.01.a
            PFD_ReferenceBandwidth = 4 'ges.01.b
        End Sub
        Public Overrides Function CanApply(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByRef strMessage As String) As Boolean
            Dim nFreq As New Frequency(1525000000, 1530000000)
            ' The band 1525–1530 MHz is checked before the service class, so an out-of-band group
            ' gets the frequency message.
            If iGroup.Freq.IsOverlap(nFreq) Then
                ' Only SpaceOperations qualifies; a band overlap alone is not enough.
                If iGroup.ServiceClasses.Contains(typClass.SpaceOperations) Then
                    strMessage = ""
                    Return True 'code.02
                Else
                    strMessage = "Does not apply to interferer services"
                End If
            Else
                strMessage = "Does not apply to interferer frequency range"
            End If
            Return False
        End Function
        ''' <summary>
        ''' There is no longitude pre-filter here; the region lookup alone decides. Every region
        ''' number other than 2 is accepted, so a station in Region 1 or 3 passes, and one in Region
        ''' 2 gets the "not in Region 1 or 3" message.
        ''' </summary>
        Public Overrides Function CanApply(vGroup As Coordination.Data.cGroupData, iGroup As Coordination.Data.cGroupData, pt As System.Drawing.PointF, ByRef strMessage As String) As Boolean
            If ITU_IDWM Is Nothing Then
                strMessage = "Unable to check location is in required region (IDWM needed)"
            Else
                Dim nRegion As Integer
                If RegionLookup(pt, nRegion) Then
                    If nRegion <> 2 Then
                        strMessage = ""
                        Return True 'code.01
                    Else
                        strMessage = "Earth Station not in ITU Region 1 or 3"
                    End If
                Else
                    strMessage = "Unable to check location is in required region"
                End If
            End If
            Return False
        End Function
        Public Overrides Function PFDLimitInsideReferenceBandwidth(vGroup As Coordination.Data.cGroupData, iGroup As Coordination.Data.cGroupData, obj As Coordination.PFD_DownlinkGSO.Result) As Double
            'Limit is −154 dB(W/(m2.MHz)) for angles of arrival between 0 and 5 degrees above the local horizontal plane, 
            'Limit is –154 + 0.5 * (θ-5) dB(W/(m2.MHz)) for angles of arrival between 5 and 25 degrees, and 
            'Limit is −144 dB(W/(m2.MHz)) for angles of arrival of 25 degrees and above.
            Dim x As Single? = SharedRoutines.AngleOfArrival(obj.satLong, obj.esLocation)
            If x IsNot Nothing Then
                ' The two joins are handled differently. Exactly 5° takes the flat -154 branch.
                ' Exactly 25° falls to Case Else because the middle test is strict, giving -144,
                ' which equals -154 + 0.5 × 20, so the curve stays continuous. For θ = 15 the
                ' slope gives -154 + 0.5 × 10 = -149.
                Select Case x.Value
                    Case Is <= 5
                        PFD = -154
                    Case Is < 25
                        PFD = -154 + 0.5 * (x.Value - 5)
                    Case Else
                        PFD = -144
                End Select
                ' PFD keeps this value after the call returns.
                Return PFD
            Else
                Throw New LimitException("No angle of arrival could be calculated")
            End If
        End Function
        ''' <summary>
        ''' Unlike Cases 2 and 3, XR1 and XR3 are served regions here, not exclusions. It is built
        ''' once per orbital position, needs it, and otherwise throws LimitException.
        ''' </summary>
        Public Overrides Function ApplicableRegion(iGroup As Coordination.Data.cGroupData, ByRef strMessage As String) As interfaceSpaceStationSA
            ' If no group is given but an area is cached, the cached area is returned, whatever
            ' orbital position it was built for.
            If cachedRegion Is Nothing OrElse (Not iGroup Is Nothing AndAlso Not iGroup.Parent Is Nothing AndAlso Not iGroup.Parent.Parent Is Nothing AndAlso iGroup.Parent.Parent.OrbitalPosition.HasValue AndAlso Not Object.Equals(cachedPos, iGroup.Parent.Parent.OrbitalPosition.Value)) Then
                If Not iGroup Is Nothing AndAlso Not iGroup.Parent Is Nothing AndAlso Not iGroup.Parent.Parent Is Nothing AndAlso iGroup.Parent.Parent.OrbitalPosition.HasValue Then
                    Try
                        ' Both windows are read under one lock. The cache fields are set only
                        ' after the second window is added, so a failed retrieval keeps the
                        ' previous area.
                        ITU_IDWM.Lock()
                        Dim x As New ServiceArea_SpaceStation.Custom
                        Dim y As New ITUAPI.GIMS.ServiceArea_Data
                        x.Data = y
                        y.sat_pos = iGroup.Parent.Parent.OrbitalPosition.Value
                        Dim z As New ITUAPI.GIMS.Elements.ServiceArea_Region
                        'Add XR1 limits as serv region
                        z = New ITUAPI.GIMS.Elements.ServiceArea_Region
                        z.Name = "IDWM:XR1"
                        z.pos = GlobalRoutines.PointsRadToDeg(ITU_IDWM.RetrieveCountryWindow("XR1").ToArray).ToArray
                        y.regions = GlobalRoutines.AddToArray(y.regions, z)
                        'Add XR3 limits as serv region
                        z = New ITUAPI.GIMS.Elements.ServiceArea_Region
                        z.Name = "IDWM:XR3"
                        z.pos = GlobalRoutines.PointsRadToDeg(ITU_IDWM.RetrieveCountryWindow("XR3").ToArray).ToArray
                        ' Both windows go into y.regions, so ex_regions is never assigned in this
                        ' case.
                        y.regions = GlobalRoutines.AddToArray(y.regions, z)
                        cachedRegion = x
                        cachedPos = iGroup.Parent.Parent.OrbitalPosition.Value
                    Finally
                        ITU_IDWM.UnLock()
                    End Try
                Else
                    Throw New LimitException("Unable to retrieve orbital location")
                End If
            End If
            Return cachedRegion
        End Function
        Public Overrides Function [Clone]() As interfaceLimit
            Return New Article21_16Limit4CaseA() With {.Name = Name, .Description = Description, .blnEnabled = blnEnabled}
        End Function
        Public Overrides Function AllowArticle21SteerableMethod() As Boolean
            Return True
        End Function
        Public Overrides Function SortOrder() As Integer
            Return 603
        End Function
    End Class

    ''' <summary>
    ''' Case 4B: four bands between 1670 and 2300 MHz checked together as one Frequencies set. Its
    ''' CanApply screens by band and service, and its angle curve is the same as Case 4A's.
    ''' </summary>
    <Serializable()> _
    Public Class Article21_16Limit4CaseB
        Inherits StandardFixed

        Public Sub New()
            Name = "Article 21.16 Limit (Case 4B)"
            Description = "1670 - 1690 MHz, 1700 - 1710 MHz, 2025 - 2110 MHz, 2200 - 2300 MHz. Meteorological-satellite (space-to-earth), Space research (space-to-earth / earth-to-space), Space operation (space-to-earth / earth-to-space), Earth exploration-satellite (space-to-earth / earth-to-space) services." 'ges.01.a
            ' As in Case 4A, PFD is left to the angle calculation, and the reference bandwidth is
            ' 4.
            PFD_ReferenceBandwidth = 4 'ges.01.b
        End Sub
        Public Overrides Function CanApply(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByRef strMessage As String) As Boolean
            ' The interferer band is tested against all four ranges at once: 1670–1690, 1700–1710,
            ' 2025–2110 and 2200–2300 MHz. The gap from 1690 to 1700 MHz is not in the set.
            Dim nFreq As New Frequencies(New List(Of Frequency) From {New Frequency(1670000000, 1690000000), New Frequency(1700000000, 1710000000), New Frequency(2025000000, 2110000000), New Frequency(2200000000, 2300000000)}, False)
            If iGroup.Freq.IsOverlap(nFreq) Then
                ' Any one of the four service classes suffices.
                If iGroup.ServiceClasses.Contains(typClass.EarthExploration) OrElse iGroup.ServiceClasses.Contains(typClass.SpaceResearch) _
                    OrElse iGroup.ServiceClasses.Contains(typClass.SpaceOperations) OrElse iGroup.ServiceClasses.Contains(typClass.Metereological) Then
                    strMessage = ""
                    Return True 'code.02
                Else
                    strMessage = "Does not apply to interferer services"
                End If
            Else
                strMessage = "Does not apply to interferer frequency range"
            End If
            Return False
        End Function
        Public Overrides Function PFDLimitInsideReferenceBandwidth(vGroup As Coordination.Data.cGroupData, iGroup As Coordination.Data.cGroupData, obj As Coordination.PFD_DownlinkGSO.Result) As Double
            'Limit is −154 dB(W/(m2.MHz)) for angles of arrival between 0 and 5 degrees above the local horizontal plane, 
            'Limit is –154 + 0.5 * (θ-5) dB(W/(m2.MHz)) for angles of arrival between 5 and 25 degrees, and 
            'Limit is −144 dB(W/(m2.MHz)) for angles of arrival of 25 degrees and above.
            Dim x As Single? = SharedRoutines.AngleOfArrival(obj.satLong, obj.esLocation)
            If x IsNot Nothing Then
                ' Same piecewise curve and boundaries as Case 4A. For example, θ = 3 gives -154, θ
                ' = 9 gives -154 + 0.5 × 4 = -152, and θ = 40 gives -144.
                Select Case x.Value
                    Case Is <= 5
                        PFD = -154
                    Case Is < 25
                        PFD = -154 + 0.5 * (x.Value - 5)
                    Case Else
                        PFD = -144
                End Select
                Return PFD
            Else
                Throw New LimitException("No angle of arrival could be calculated")
            End If
        End Function
        Public Overrides Function [Clone]() As interfaceLimit
            Return New Article21_16Limit4CaseB() With {.Name = Name, .Description = Description, .blnEnabled = blnEnabled}
        End Function
        Public Overrides Function AllowArticle21SteerableMethod() As Boolean
            Return True
        End Function
        Public Overrides Function SortOrder() As Integer
            Return 604
        End Function
    End Class


End Namespace
