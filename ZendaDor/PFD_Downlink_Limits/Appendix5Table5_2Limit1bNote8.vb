Imports ZendaDor.ServiceArea_EarthStation


Namespace PFD_Downlink_Limits
    ''' <summary>Coordination trigger for 1 - Coordination trigger for 1 - Receive mobile stations, in the land mobile satellite service in the band 1518 – 1520 MHz,
    ''' 1529.5 - 1530 MHz, 1534 - 1544 MHz, 1617 -1618 MHz, 1626.5 - 1645.5 MHz and 1645.5 - 1646.5 MHz, is determined by the one or more constituent earth stations, any one of which is able to cause unacceptable interference to stations of existing or planned terrestrial radiocommunication services (stations in the fixed, mobile, radiolocation and fixed satellite services and stations in the radio astronomy service subject to preliminary coordination). Such coordination triggers for protection of terrestrial services under the Radio Regulations: If exceeded, coordination of the land mobile earth station with the appropriate terrestrial service(s) may be required under No. 9.11A or No. 9.21 of the Radio Regulations; or Case 1a, land mobile satellite service in the frequency band 1530 – 1610 MHz, as detailed in Appendix 5 of the Radio Regulations (Resolution 212).
    ''' </summary>
    <Serializable>
    Public Class Appendix5Table5_2Limit1bNote8
        Inherits StandardFixed

        Public Sub New()
            Me.Name = "Appendix 5, Table 5-2 Coordination Trigger (Note 8)"
            Me.Description = "Coordination trigger in the 1518 - 1520 MHz band with respect to terrestrial services (Note 8)."
            Me.PFD_ReferenceBandwidth = 1000
        End Sub

        ''' <summary>
        ''' Only the interferer's frequency range is tested here, and the victim group plays no
        ''' part. Any overlap with 1518 to 1520 MHz is enough, even a partial one.
        ''' </summary>
        Public Overrides Function CanApply(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByRef strMessage As String) As Boolean
            Dim freq1 As New Frequency(1518000000, 1520000000)
            If iGroup.Freq.IsOverlap(freq1) Then
                strMessage = ""
                Return True
            Else
                strMessage = "Does not apply to interferer frequency range"
                Return False
            End If
        End Function
        ''' <summary>
        ''' This overload decides by earth station location. It applies only when the point maps to
        ''' the administration code "AUS". A failed lookup and a point outside that territory both
        ''' return False, but with different messages.
        ''' </summary>
        Public Overrides Function CanApply(vGroup As Coordination.Data.cGroupData, iGroup As Coordination.Data.cGroupData, pt As System.Drawing.PointF, ByRef strMessage As String) As Boolean
            Dim strAdmin As String = ""
            If SharedRoutines.AdminLookup(pt, strAdmin) Then
                If strAdmin = "AUS" Then
                    strMessage = ""
                    Return True
                Else
                    strMessage = "Earth Station not in territory of Australia"
                End If
            Else
                strMessage = "Unable to check location is in territory of notifying administration"
            End If
            Return False
        End Function

        ''' <summary>
        ''' This field is not serialized, so a deserialized copy rebuilds the region on first use.
        ''' The region is built from the first iGroup passed and then returned for every later call
        ''' on this instance.
        ''' </summary>
        <NonSerialized>
        Private CachedRegion As ZendaDor.ServiceArea_SpaceStation.interfaceSpaceStationSA
        'Defined in PNAFP-2 GEOMETRIC AND ENVIRONMENTAL PROPAGATION SHARING ANALYSIS CRITERIA FOR THE FIXED AND MOBILE SERVICES
        'this can be approximated by the whole of Australia although technically it is within the Australian Exclusive Economic Zone
        'minus the external Territories
        Public Overrides Function ApplicableRegion(ByVal iGroup As Coordination.Data.cGroupData, ByRef strMessage As String) As ZendaDor.ServiceArea_SpaceStation.interfaceSpaceStationSA
            If CachedRegion Is Nothing Then
                CachedRegion = SharedRoutines.ConstructApplicableAreaByITUCode(iGroup, "AUS")
            End If
            Return CachedRegion
        End Function

        'Using PFD-AOA mask for Administration Table 5-2
        Public Overrides Function PFDLimitInsideReferenceBandwidth(ByVal vGroup As ZendaDor.Coordination.Data.cGroupData, ByVal iGroup As ZendaDor.Coordination.Data.cGroupData, ByVal obj As Coordination.PFD_DownlinkGSO.Result) As Double
            ' The limit is flat at -138 up to 5 degrees. It then rises 0.65 dB per degree to -125
            ' at 25 degrees and stays flat above that. At 15 degrees it is -138 + 0.65 × 10 =
            ' -131.5. Both ends meet the flat parts, so the boundary tests cause no step.
            Dim aoa As System.Nullable(Of Single) = SharedRoutines.AngleOfArrival(obj.satLong, obj.esLocation)
            If aoa.HasValue Then
                If aoa.Value <= 5 Then
                    PFD = -138
                ElseIf aoa < 25 Then
                    PFD = -138 + 0.65 * (aoa.Value - 5)
                Else
                    PFD = -125
                End If
                Return PFD
            Else
                Throw New LimitException("No angle of arrival could be calculated")
            End If
        End Function

        ''' <summary>
        ''' Only the name, description and enabled flag are copied. The reference bandwidth comes
        ''' from the constructor, and the cached region is rebuilt on demand.
        ''' </summary>
        Public Overrides Function Clone() As interfaceLimit
            Return New Appendix5Table5_2Limit1bNote8 With {
                .Name = Me.Name,
                .Description = Me.Description,
                .blnEnabled = Me.blnEnabled
            }
        End Function

        Public Overrides Function SortOrder() As Integer
            Return 55
        End Function
    End Class
End Namespace
