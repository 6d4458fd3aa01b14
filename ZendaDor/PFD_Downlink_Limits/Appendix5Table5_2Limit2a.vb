Imports ZendaDor.ServiceArea_EarthStation


Namespace PFD_Downlink_Limits
    ''' <summary>Case 2 - Receive earth stations on mobile platforms, in the mobile-satellite service in the band 1525 - 1530 MHz, is determined by the one or more constituent earth stations, any one of which is able to cause unacceptable interference to stations of existing or planned terrestrial radiocommunication services (stations in the fixed, mobile, radiolocation and fixed satellite services and stations in the radio astronomy service subject to preliminary coordination). Such coordination triggers for protection of terrestrial services under the Radio Regulations: If exceeded, coordination of the land mobile earth station with the appropriate terrestrial service(s) may be required under No. 9.11A or No. 9.21 of the Radio Regulations; or In the case of an analogue FS telephony (voice) system, assignments in the spectrum overlap (frequency separation ≤ half the sum of necessary bandwidths), the predicted PFDwanted and PFDinterference are to agree better than or equal to the protection ratio, 14 dB for co-channel, minus 54 dB for adjacent channel, as recommended by ITU-R Rec. M.1830-1; or
    ''' Case 4 - Receive earth stations on mobile platforms in the Mobile-satellite service in the band 2483.5-2500 MHz is determined by the one or more constituent earth stations, any one of which is able to cause unacceptable interference with respect to the radio astronomy service.
    ''' For coordination triggers for the FSS, the “separation criteria” of Section 8.3 of the Administrative Instructions should be used.
    ''' </summary>
    '''<summary> For case 4, velocity must be zero
    ''' In the band 2483.5–2500 MHz, the potential for interference to the radio astronomy service is limited to 2485-2495 MHz (spectral line). Interference into the continuum part of this band is not of concern
    ''' As the RAS definition makes reference to a protected facility and the MSS definition is unqualified with no maximum earth station size specified, coordination is triggered between any earth station with a receive antenna diameter larger than 4.5m and all RAS stations operating in the band 2483.5 – 2495 MHz. Refer to Table 2-1 of the RAS Instrument Handbook.
    ''' These band overlaps have been removed from the scope of Appendix 7 (Table 2-1, 2-2 and 2-4) in ECC Decision (04)10.
    ''' </summary>
    <Serializable>
    Public Class Appendix5Table5_2Limit2a
        Inherits StandardFixed

        ''' <summary>
        ''' This constructor sets no reference bandwidth, because PFDLimitInsideReferenceBandwidth
        ''' sets it on every call.
        ''' </summary>
        Public Sub New()
            Me.Name = "Appendix 5, Table 5-2 Coordination Trigger (Case 2a)"
            Me.Description = "Coordination trigger in the 1525 - 1530 MHz band with respect to terrestrial services (analogue FS telephony)."
        End Sub

        ''' <summary>
        ''' Any overlap with 1525 to 1530 MHz applies. Case 2b tests the same band, so both classes
        ''' accept the same interferers.
        ''' </summary>
        Public Overrides Function CanApply(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByRef strMessage As String) As Boolean
            Dim freq1 As New Frequency(1525000000, 1530000000)
            If iGroup.Freq.IsOverlap(freq1) Then
                strMessage = ""
                Return True
            Else
                strMessage = "Does not apply to interferer frequency range"
                Return False
            End If
        End Function
        ''' <summary>
        ''' Two masks are tried. Each is compared with the interferer's PFD taken in that mask's own
        ''' reference bandwidth: 4 for the first mask and 1000 for the second. The bandwidth is
        ''' assigned before each PFDInsideReferenceBandwidth call so that the measured PFD and the
        ''' limit share one bandwidth. Each margin is the limit minus that PFD.
        ''' </summary>
        Public Overrides Function PFDLimitInsideReferenceBandwidth(ByVal vGroup As ZendaDor.Coordination.Data.cGroupData, ByVal iGroup As ZendaDor.Coordination.Data.cGroupData, ByVal objResult As Coordination.PFD_DownlinkGSO.Result) As Double
            Dim value1 As Double = PFDLimitInsideReferenceBandwidth1(vGroup, iGroup, objResult)
            PFD_ReferenceBandwidth = 4
            Dim delta1 As Double = value1 - PFDInsideReferenceBandwidth(vGroup, iGroup, objResult)
            Dim value2 As Double = PFDLimitInsideReferenceBandwidth2(vGroup, iGroup, objResult)
            PFD_ReferenceBandwidth = 1000
            Dim delta2 As Double = value2 - PFDInsideReferenceBandwidth(vGroup, iGroup, objResult)

            ' The mask with the smaller margin wins, and a tie goes to the 4 mask. The bandwidth is
            ' set again here so that PFD and PFD_ReferenceBandwidth leave this call as a matching
            ' pair. Without this step the bandwidth would stay at 1000 even when the first mask is
            ' returned.
            If delta1 <= delta2 Then
                PFD = value1
                PFD_ReferenceBandwidth = 4
            Else
                PFD = value2
                PFD_ReferenceBandwidth = 1000
            End If
            Return PFD
        End Function

        ''' <summary>
        ''' The first mask is -146 up to 5 degrees, rises 0.5 dB per degree to -136 at 25 degrees,
        ''' then stays flat. At 15 degrees it is -141. This helper also writes the PFD field, which
        ''' the caller overwrites at the end.
        ''' </summary>
        Private Function PFDLimitInsideReferenceBandwidth1(ByVal vGroup As ZendaDor.Coordination.Data.cGroupData, ByVal iGroup As ZendaDor.Coordination.Data.cGroupData, ByVal obj As Coordination.PFD_DownlinkGSO.Result) As Double
            Dim aoa As System.Nullable(Of Single) = SharedRoutines.AngleOfArrival(obj.satLong, obj.esLocation)
            If aoa.HasValue Then
                If aoa.Value <= 5 Then
                    PFD = -146
                ElseIf aoa <= 25 Then
                    PFD = -146 + 0.5 * (aoa.Value - 5)
                Else
                    PFD = -136
                End If
                Return PFD
            Else
                Throw New LimitException("No angle of arrival could be calculated")
            End If
        End Function

        ''' <summary>
        ''' The second mask has the same shape 18 dB higher, running from -128 to -118. At 15
        ''' degrees it is -123.
        ''' </summary>
        Private Function PFDLimitInsideReferenceBandwidth2(ByVal vGroup As ZendaDor.Coordination.Data.cGroupData, ByVal iGroup As ZendaDor.Coordination.Data.cGroupData, ByVal obj As Coordination.PFD_DownlinkGSO.Result) As Double
            Dim aoa As System.Nullable(Of Single) = SharedRoutines.AngleOfArrival(obj.satLong, obj.esLocation)
            If aoa.HasValue Then
                If aoa.Value <= 5 Then
                    PFD = -128
                ElseIf aoa <= 25 Then
                    PFD = -128 + 0.5 * (aoa.Value - 5)
                Else
                    PFD = -118
                End If
                Return PFD
            Else
                Throw New LimitException("No angle of arrival could be calculated")
            End If
        End Function

        Public Overrides Function Clone() As interfaceLimit
            Return New Appendix5Table5_2Limit2a With {
                .Name = Me.Name,
                .Description = Me.Description,
                .blnEnabled = Me.blnEnabled
            }
        End Function

        Public Overrides Function SortOrder() As Integer
            Return 56
        End Function
    End Class
End Namespace
