' Implements Article 21.16 Case 2 for 1518–1525 MHz downlinks, which is limited to earth stations
' in USA territory in Region 2 between 71° W and 125° W. The three-argument CanApply screens the
' interferer group by band and service class, and the point overload screens an earth station
' location by longitude, ITU region and administration. ApplicableRegion builds a service area for
' the interferer's orbital position and caches it per position. PFDLimitInsideReferenceBandwidth
' turns the angle of arrival into a limit.
Option Strict On
Option Explicit On

Imports ZendaDor.FilingData
Imports ZendaDor.FilingData.ServiceClassData
Imports ZendaDor.ServiceArea_SpaceStation
Imports ZendaDor.BeamDataObjects


Namespace PFD_Downlink_Limits
    <Serializable()> _
    Public Class Article21_16Limit2
        Inherits StandardFixed

        ''' <summary>
        ''' The area is built on first use and then reused until a later call passes an interferer
        ''' at a different orbital position. Because it is not serialized and Clone makes a new
        ''' instance, copies rebuild it.
        ''' </summary>
        <NonSerialized()> _
        Private cachedRegion As interfaceSpaceStationSA
        ''' <summary>
        ''' Boxed orbital position that the cached area was built for. Object.Equals on a boxed
        ''' value type compares by value, so an equal position reuses the cache.
        ''' </summary>
        <NonSerialized()> _
        Private cachedPos As Object

        Public Sub New()
            Name = "Article 21.16 Limit (Case 2)"
            Description = "1518 - 1525 MHz (applicable to the territory of the United States in Region 2 between the longitudes 71° W and 125° W). Mobile-satellite service (space-to-earth)." 'ges.01.a
            PFD_ReferenceBandwidth = 4 'ges.01.b
        End Sub
        Public Overrides Function CanApply(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByRef strMessage As String) As Boolean
            Dim nFreq As New Frequency(1518000000, 1525000000)
            If iGroup.Freq.IsOverlap(nFreq) Then
                If iGroup.ServiceClasses.Contains(typClass.MSS) OrElse iGroup.ServiceClasses.Contains(typClass.MSS) Then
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
        ''' pt.X is compared as a longitude in degrees, and the test is inclusive: -125 ≤ X ≤ -71.
        ''' For example, X = -100 goes on to the region and administration lookups, while X = -70
        ''' fails at once. A missing IDWM handle or a failed lookup returns False with a message and
        ''' does not throw.
        ''' </summary>
        Public Overrides Function CanApply(vGroup As Coordination.Data.cGroupData, iGroup As Coordination.Data.cGroupData, pt As System.Drawing.PointF, ByRef strMessage As String) As Boolean
            If pt.X <= -71 AndAlso pt.X >= -125 Then 'lmt.01.a
                If ITU_IDWM Is Nothing Then
                    strMessage = "Unable to check location is in territory of USA (IDWM needed)"
                Else
                    Dim nRegion As Integer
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
            ' The area is rebuilt when nothing is cached, or when the interferer's orbital
            ' position is reachable and differs from cachedPos. If the group or its parent chain
            ' is missing but an area is cached, the cached area is returned unchanged.
            If cachedRegion Is Nothing OrElse (Not iGroup Is Nothing AndAlso Not iGroup.Parent Is Nothing AndAlso Not iGroup.Parent.Parent Is Nothing AndAlso iGroup.Parent.Parent.OrbitalPosition.HasValue AndAlso Not Object.Equals(cachedPos, iGroup.Parent.Parent.OrbitalPosition.Value)) Then
                If Not iGroup Is Nothing AndAlso Not iGroup.Parent Is Nothing AndAlso Not iGroup.Parent.Parent Is Nothing AndAlso iGroup.Parent.Parent.OrbitalPosition.HasValue Then
                    Try
                        ' Finally always releases the IDWM lock. cachedRegion is assigned only
                        ' after every step succeeds, so a failure leaves the cache as it was and
                        ' the next call retries.
                        ITU_IDWM.Lock()
                        Dim x As New ServiceArea_SpaceStation.Custom
                        Dim y As New ITUAPI.GIMS.ServiceArea_Data
                        x.Data = y
                        y.sat_pos = iGroup.Parent.Parent.OrbitalPosition.Value
                        'Add USA Limits as serv region
                        Dim z As New ITUAPI.GIMS.Elements.ServiceArea_Region
                        z.Name = "IDWM:USA"
                        ' The served region is two literal points, (-125, 0) and (-71, 90). They
                        ' span the same longitude band that the point overload tests, and are not
                        ' an IDWM country window.
                        z.pos = (New List(Of PointF) From {New PointF(-125, 0), New PointF(-71, 90)}).ToArray
                        y.regions = GlobalRoutines.AddToArray(y.regions, z)
                        'Add XR1 limits as ex_region
                        z = New ITUAPI.GIMS.Elements.ServiceArea_Region
                        z.Name = "IDWM:XR1"
                        ' IDWM windows pass through PointsRadToDeg before being stored, unlike the
                        ' literal USA points above.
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
                    ' Reached only when nothing is cached yet and no orbital position can be read
                    ' from the parent chain.
                    Throw New LimitException("Unable to retrieve orbital location")
                End If
            End If
            Return cachedRegion
        End Function
        Public Overrides Function PFDLimitInsideReferenceBandwidth(vGroup As Coordination.Data.cGroupData, iGroup As Coordination.Data.cGroupData, obj As Coordination.PFD_DownlinkGSO.Result) As Double
            'Limit = -181 dB(W/(m2.MHz)) for angles of arrival of up to 4 degrees above the local horizontal plane,
            'Limit is -193 + 20 * log10(θ) dBW/m2 / 4 MHz for elevation angles between 4 and 20 degrees,
            'Limit is -213.3 + 35.6 * log10(θ) dBW/m2 / 4 MHz for elevation angles between 20 and 60 degrees and
            '-150 dBW/m2 / 4 MHz for elevation angles of 60 degrees and above.
            Dim x As Single? = SharedRoutines.AngleOfArrival(obj.satLong, obj.esLocation)
            If x IsNot Nothing Then

                ' Select Case takes the first matching branch, so boundary angles fall into the
                ' lower band: exactly 4° gives -181, and exactly 20° uses the 20 log formula. The
                ' pieces meet at the joins. θ = 10 gives -193 + 20 × 1 = -173. θ = 20 gives about
                ' -166.98 from both formulas. θ = 60 gives -213.3 + 35.6 × 1.778 ≈ -150.
                Select Case x.Value
                    Case Is <= 4
                        PFD = -181
                    Case Is <= 20
                        PFD = -193 + (20 * Math.Log10(x.Value))
                    Case Is <= 60
                        PFD = -213.3 + (35.6 * Math.Log10(x.Value))
                    Case Else
                        PFD = -150
                End Select
                ' The value is also left in the inherited PFD field, so PFD reflects the most
                ' recent angle computed on this instance.
                Return PFD
            Else
                Throw New LimitException("No angle of arrival could be calculated")
            End If
        End Function
        Public Overrides Function [Clone]() As interfaceLimit
            ' The clone does not carry the PFD left by the last angle calculation; only name,
            ' description and enabled state are copied.
            Return New Article21_16Limit2() With {.Name = Name, .Description = Description, .blnEnabled = blnEnabled}
        End Function
        Public Overrides Function AllowArticle21SteerableMethod() As Boolean
            Return True
        End Function
        Public Overrides Function SortOrder() As Integer
            Return 601
        End Function
    End Class

End Namespace
