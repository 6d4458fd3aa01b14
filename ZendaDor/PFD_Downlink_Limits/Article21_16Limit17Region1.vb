' Decides whether the Article 21.16 Case 17 Region 1 limit applies and, when it does, supplies the
' limit value and the service area it covers. The first CanApply screens the interfering group on
' three tests: a GSO space-station notice, overlap with 12.5–12.75 GHz, and the FSS class. The
' point overload screens an earth-station location by ITU region, the same band and membership of
' lstApplicableCountries. ApplicableRegion merges the IDWM outline of every listed country into
' one custom area, cached per instance with the orbital position it was built for.
' PFDLimitInsideReferenceBandwidth turns the angle of arrival into a piecewise-linear limit.
Namespace PFD_Downlink_Limits
    ''' <summary>
    ''' Article 21.16 Limit Case 17 Region 1
    ''' </summary>
    <Serializable()> Public Class Article21_16Limit17Region1
        Inherits StandardFixed

        ''' <summary>List of applicable country codes</summary>
        Private lstApplicableCountries As New List(Of String) From _
            {"ALG", "AGL", "ARS", "BHR", "CME", "CAF", "COG", "CTI", "DJI", "EGY", "UAE", _
             "ERI", "ETH", "GAB", "GHA", "GUI", "IRQ", "ISR", "JOR", "KWT", "LBN", "LBY", _
             "MDG", "MLI", "MRC", "MNG", "NIG", "OMA", "QAT", "SYR", "SOM", "SDN", "SSD", _
             "TCD", "TGO", "YEM", "AUT", "AZE", "KGZ", "TKM"}

        ''' <summary>
        ''' Area last built by ApplicableRegion, reused by every call on this instance until the
        ''' orbital position changes. It is not marked NonSerialized, so a deserialized copy keeps
        ''' the area while its cachedSatPos comes back Nothing; that Nothing forces one rebuild on
        ''' the next call with a known position.
        ''' </summary>
        Private cachedRegion As ServiceArea_SpaceStation.interfaceSpaceStationSA = Nothing

        ''' <summary>Orbital position the cached area was built for.</summary>
        <NonSerialized()> Private cachedSatPos As Double? = Nothing

        ''' <summary>
        ''' Clone relies on this constructor for the reference bandwidth, because it copies only
        ''' Name, Description and blnEnabled.
        ''' </summary>
        Public Sub New()
            Name = "Article 21.16 Limit (Case 17) Region 1"
            Description = "12.5 - 12.75 GHz (some countries of Region 1). Fixed-satellite (space-to-earth) service for geostationary-satellite orbit."
            PFD_ReferenceBandwidth = 4
        End Sub

        Public Overrides Function CanApply(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByRef strMessage As String) As Boolean
            ' Each failed test returns False with a message naming the first condition that
            ' failed, and True always comes with an empty message. The notice type is read from
            ' iGroup.Parent.Parent, so both parents must exist.
            If iGroup IsNot Nothing AndAlso iGroup.Parent IsNot Nothing AndAlso iGroup.Parent.Parent IsNot Nothing Then
                If iGroup.Parent.Parent.NoticeType = ITU_Circular_Letters.Reference_Network.eNoticeTypes.GSO_Space_Station Then
                    ' Band edges are in Hz, 12.5 to 12.75 GHz, as stated in Description.
                    Dim testFreqs As Frequency = New Frequency(12500000000, 12750000000)
                    If iGroup.Freq.IsOverlap(testFreqs) Then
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
        ''' Location test for one earth-station point pt. When Main.ITU_IDWM is Nothing, every check
        ''' is skipped and the method returns False.
        ''' </summary>
        Public Overrides Function CanApply(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByVal pt As System.Drawing.PointF, ByRef strMessage As String) As Boolean
            If Main.ITU_IDWM Is Nothing Then
                strMessage = "Unable to check location is in necessary territory"
            Else
                'only applicable to ITU Region 1. Just use IDWM ...
                Dim Region As Integer
                ' RegionLookup fills Region through its ByRef argument and returns False when it
                ' cannot place pt. That case gets the same message as a failed AdminLookup.
                If (SharedRoutines.RegionLookup(pt, Region)) Then
                    If Region = 1 Then
                        Dim testFreqs As Frequency = New Frequency(12500000000, 12750000000)
                        ' Repeats the band test from the first overload, so this overload rejects
                        ' an out-of-band group on its own.
                        If iGroup.Freq.IsOverlap(testFreqs) Then
                            'check the point is in one of the applicable countries
                            Dim Admin As String = ""

                            If (SharedRoutines.AdminLookup(pt, Admin)) Then
                                ' A point in Region 1 whose administration code is absent from
                                ' lstApplicableCountries is rejected here.
                                If lstApplicableCountries.Contains(Admin) Then
                                    strMessage = ""
                                    Return True
                                Else
                                    strMessage = "Earth Station not in the correct territory"
                                End If
                            Else
                                'check the ES is within a particular administration
                                strMessage = "Unable to check location is in correct territory"
                            End If
                        Else
                            strMessage = "Does not apply to interferer frequency range"
                        End If
                    Else
                        strMessage = "Earth Station not in ITU Region 1"
                    End If
                Else
                    strMessage = "Unable to check location is in correct territory"
                End If
            End If
            Return False
        End Function

        Public Overrides Function ApplicableRegion(ByVal iGroup As Coordination.Data.cGroupData, ByRef strMessage As String) As ServiceArea_SpaceStation.interfaceSpaceStationSA
            ' Rebuilds when no area is cached, or when iGroup gives an orbital position different
            ' from cachedSatPos. A Nothing cachedSatPos never equals a value, so it also triggers
            ' a rebuild. If iGroup has no position but an area exists, the cached area is returned
            ' unchanged.
            If cachedRegion Is Nothing OrElse (iGroup IsNot Nothing AndAlso iGroup.Parent IsNot Nothing AndAlso iGroup.Parent.Parent IsNot Nothing AndAlso iGroup.Parent.Parent.OrbitalPosition.HasValue AndAlso Not cachedSatPos.Equals(CDbl(iGroup.Parent.Parent.OrbitalPosition))) Then
                If iGroup IsNot Nothing AndAlso iGroup.Parent IsNot Nothing AndAlso iGroup.Parent.Parent IsNot Nothing AndAlso iGroup.Parent.Parent.OrbitalPosition.HasValue Then
                    Dim ret As New ServiceArea_SpaceStation.Custom
                    Dim sas As New ITUAPI.GIMS.ServiceArea_Data
                    ret.Data = sas
                    ' CDbl unwraps the nullable position, whose HasValue was checked just above.
                    sas.sat_pos = CDbl(iGroup.Parent.Parent.OrbitalPosition)

                    Try
                        ' The lock is held for the whole country loop, and Finally releases it
                        ' even when a lookup throws. The cache fields are assigned only after the
                        ' loop, so a failure leaves the previous area and position untouched.
                        Main.ITU_IDWM.Lock()
                        For Each country In lstApplicableCountries
                            'get the shape
                            Dim toAdd As New ITUAPI.GIMS.Elements.ServiceArea_Region
                            toAdd.Name = "IDWM:" & country
                            ' Skips a name that RegionNames already reports, so a repeated code
                            ' adds only one region.
                            If sas.RegionNames.Contains(toAdd.Name) Then Continue For

                            ' The country outline from IDWM goes through PointsRadToDeg before
                            ' being stored as the region's points.
                            toAdd.pos = BeamDataObjects.GlobalRoutines.PointsRadToDeg(Main.ITU_IDWM.RetrieveCountryWindow(country).ToArray).ToArray

                            sas.regions = BeamDataObjects.GlobalRoutines.AddToArray(sas.regions, toAdd)
                        Next

                        cachedRegion = ret
                        cachedSatPos = sas.sat_pos
                    Finally
                        Main.ITU_IDWM.UnLock()
                    End Try
                Else
                    ' Reached only when no area is cached yet and iGroup cannot supply an orbital
                    ' position, because the outer test demands a position whenever an area already
                    ' exists.
                    Throw New LimitException("Unable to retrieve orbital location")
                End If
            End If

            Return cachedRegion
        End Function

        Public Overrides Function PFDLimitInsideReferenceBandwidth(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByVal obj As Coordination.PFD_DownlinkGSO.Result) As Double
            ' If the angle of arrival comes back Nothing, the Else branch throws instead of
            ' returning a value.
            Dim theta As Single? = SharedRoutines.AngleOfArrival(obj.satLong, obj.esLocation)

            If (theta.HasValue) Then
                'calculate limit....
                If theta.Value <= 5 Then
                    ' The limit is -148 up to theta 5, rises 0.5 per unit to -138 at 25, then
                    ' stays flat. Example: theta = 15 gives -148 + 0.5 × 10 = -143. At theta = 25
                    ' the last branch gives -138, the same value the middle formula reaches there.
                    PFD = -148
                ElseIf theta < 25 Then
                    PFD = -148 + (0.5 * (theta.Value - 5))
                Else
                    PFD = -138
                End If

                ' The value is stored in PFD before it is returned, so PFD holds the last limit
                ' computed by this instance.
                Return PFD
            Else
                'No angle of arrival could be calculated
                Throw New LimitException("No angle of arrival could be calculated")
            End If
        End Function

        Public Overrides Function Clone() As interfaceLimit
            ' The copy starts with empty caches and the reference bandwidth set by the
            ' constructor.
            Return New Article21_16Limit17Region1 With {.Name = Me.Name, .Description = Me.Description, .blnEnabled = Me.blnEnabled}
        End Function

        Public Overrides Function AllowArticle21SteerableMethod() As Boolean
            Return True
        End Function

        Public Overrides Function SortOrder() As Integer
            ' The Case 17 through Case 23B limits in this group return 615 to 622 in sequence.
            Return 615
        End Function

    End Class
End Namespace
