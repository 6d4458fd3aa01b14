Imports ZendaDor.ServiceArea_EarthStation

Namespace PFD_Downlink_Limits
    '''<summary>Coordination trigger for 3 - Transmit and receive mobile stations, in the mobile satellite service in the band 2160 - 2200 MHz, is determined by the one or more constituent earth stations, any one of which is able to cause unacceptable interference to stations of existing or planned terrestrial radiocommunication services (stations in the fixed, mobile, radiolocation and fixed satellite services and stations in the radio astronomy service subject to preliminary coordination). Such coordination triggers for protection of terrestrial services under the Radio Regulations: If exceeded, coordination of the land mobile earth station with the appropriate terrestrial service(s) may be required under No. 9.11A or No. 9.21 of the Radio Regulations; or In the case of an analogue FS telephony (voice) system, assignments in the spectrum overlap (frequency separation ≤ half the sum of necessary bandwidths), the predicted PFDwanted and PFDinterference are to agree better than or equal to the protection ratio, 14 dB for co-channel, minus 54 dB for adjacent channel, as recommended by ITU-R Rec. M.1830-1.
    ''' Note this does not apply to IMT systems
    ''' </summary>
    <Serializable>
    Public Class Appendix5Table5_2Limit3a
        Inherits StandardFixed

        ''' <summary>
        ''' This constructor sets no reference bandwidth, because each limit calculation assigns it.
        ''' </summary>
        Public Sub New()
            Me.Name = "Appendix 5, Table 5-2 Coordination Trigger (Case 3a)"
            Me.Description = "Coordination trigger in the 2160 - 2200 MHz band with respect to terrestrial services (analogue FS telephony). Note this does not apply to IMT systems."
        End Sub


        ''' <summary>
        ''' Any overlap with 2160 to 2200 MHz returns True. The IMT exclusion in the description is
        ''' not tested here.
        ''' </summary>
        Public Overrides Function CanApply(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByRef strMessage As String) As Boolean
            Dim freq1 As New Frequency(2160000000, 2200000000)
            If iGroup.Freq.IsOverlap(freq1) Then
                strMessage = ""
                Return True
            Else
                strMessage = "Does not apply to interferer frequency range"
                Return False
            End If
        End Function

        ''' <summary>
        ''' Two masks are compared by margin, each in its own reference bandwidth. The bandwidth is
        ''' assigned before each PFDInsideReferenceBandwidth call so that the measured PFD matches
        ''' the mask. The smaller margin wins, and a tie goes to the 4 mask.
        ''' </summary>
        Public Overrides Function PFDLimitInsideReferenceBandwidth(ByVal vGroup As ZendaDor.Coordination.Data.cGroupData, ByVal iGroup As ZendaDor.Coordination.Data.cGroupData, ByVal objResult As Coordination.PFD_DownlinkGSO.Result) As Double
            Dim value1 As Double = PFDLimitInsideReferenceBandwidth1(vGroup, iGroup, objResult)
            PFD_ReferenceBandwidth = 4
            Dim delta1 As Double = value1 - PFDInsideReferenceBandwidth(vGroup, iGroup, objResult)
            Dim value2 As Double = PFDLimitInsideReferenceBandwidth2(vGroup, iGroup, objResult)
            PFD_ReferenceBandwidth = 1000
            Dim delta2 As Double = value2 - PFDInsideReferenceBandwidth(vGroup, iGroup, objResult)

            ' The bandwidth is reset to match the chosen limit. Otherwise it would be left at 1000
            ' even when value1 is returned.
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
        ''' The mask is -146 up to 5 degrees, then +0.5 dB per degree to -136 at 25 degrees. At 20
        ''' degrees it is -138.5.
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
        ''' This mask has the same shape 18 dB higher, from -128 to -118. At 20 degrees it is
        ''' -120.5.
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
            Return New Appendix5Table5_2Limit3a With {
                .Name = Me.Name,
                .Description = Me.Description,
                .blnEnabled = Me.blnEnabled
            }
        End Function

        Public Overrides Function SortOrder() As Integer
            Return 58
        End Function
    End Class
End Namespace
