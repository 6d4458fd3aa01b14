Imports ZendaDor.ServiceArea_EarthStation

Namespace PFD_Downlink_Limits
    '''<summary>Coordination trigger for 3 - Transmit and receive mobile stations, in the mobile satellite service in the band 2160 - 2200 MHz, is determined by the one or more constituent earth stations, any one of which is able to cause unacceptable interference to stations of existing or planned terrestrial radiocommunication services (stations in the fixed, mobile, radiolocation and fixed satellite services and stations in the radio astronomy service subject to preliminary coordination). Such coordination triggers for protection of terrestrial services under the Radio Regulations: If exceeded, coordination of the land mobile earth station with the appropriate terrestrial service(s) may be required under No. 9.11A or No. 9.21 of the Radio Regulations; or In the case of an analogue FS telephony (voice) system, assignments in the spectrum overlap (frequency separation ≤ half the sum of necessary bandwidths), the predicted PFDwanted and PFDinterference are to agree better than or equal to the protection ratio, 14 dB for co-channel, minus 54 dB for adjacent channel, as recommended by ITU-R Rec. M.1830-1.
    ''' Note this does not apply to IMT systems
    ''' </summary>
    <Serializable>
    Public Class Appendix5Table5_2Limit3b
        Inherits StandardFixed

        Public Sub New()
            Me.Name = "Appendix 5, Table 5-2 Coordination Trigger (Case 3b)"
            Me.Description = "Coordination trigger in the 2160 - 2200 MHz band with respect to terrestrial services (other cases). Note this does not apply to IMT systems."
            Me.PFD_ReferenceBandwidth = 1000
        End Sub


        ''' <summary>
        ''' This is the same band test as Case 3a, and IMT systems are not excluded here either.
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
        ''' A single mask in the 1000 bandwidth is used. It is -128 up to 5 degrees, then +0.5 dB
        ''' per degree to -118 at 25 degrees. At 25 degrees both branches give -118.
        ''' </summary>
        Public Overrides Function PFDLimitInsideReferenceBandwidth(ByVal vGroup As ZendaDor.Coordination.Data.cGroupData, ByVal iGroup As ZendaDor.Coordination.Data.cGroupData, ByVal obj As Coordination.PFD_DownlinkGSO.Result) As Double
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

        ''' <summary>
        ''' The reference bandwidth is left to the constructor rather than copied.
        ''' </summary>
        Public Overrides Function Clone() As interfaceLimit
            Return New Appendix5Table5_2Limit3b With {
                .Name = Me.Name,
                .Description = Me.Description,
                .blnEnabled = Me.blnEnabled
            }

        End Function

        Public Overrides Function SortOrder() As Integer
            Return 59
        End Function

    End Class
End Namespace
