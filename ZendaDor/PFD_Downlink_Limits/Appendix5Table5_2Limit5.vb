Imports ZendaDor.ServiceArea_EarthStation

Namespace PFD_Downlink_Limits
    '''<summary>Coordination trigger for coordination in the band in the band 2483.5 - 2500 MHz RDSS - RAS</summary>
    '''<summary> For case 5, velocity must be zero
    ''' In the band 2483.5–2500 MHz, the potential for interference to the radio astronomy service is limited to 2485-2495 MHz (spectral line). Interference into the continuum part of this band is not of concern
    ''' As the RAS definition makes reference to a protected facility and the RDSS definition is unqualified with no maximum earth station size specified, coordination is triggered between any earth station with a receive antenna diameter larger than 4.5m and all RAS stations operating in the band 2483.5 – 2495 MHz. Refer to Table 2-1 of the RAS Instrument Handbook.
    ''' </summary>
    <Serializable>
    Public Class Appendix5Table5_2Limit5
        Inherits StandardFixed

        Public Sub New()
            Me.Name = "Appendix 5, Table 5-2 Coordination Trigger (Case 5)"
            Me.Description = "Coordination trigger in the 2483.5 - 2500 MHz band for radiodetermination satellite service with respect to terrestrial services."
        End Sub

        ''' <summary>
        ''' The notice two levels up supplies the notification reason, so a missing parent chain is
        ''' rejected before any other test.
        ''' </summary>
        Public Overrides Function CanApply(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByRef strMessage As String) As Boolean
            Dim freq1 As New Frequency(2483500000, 2500000000)
            If iGroup IsNot Nothing AndAlso iGroup.Parent IsNot Nothing AndAlso iGroup.Parent.Parent IsNot Nothing Then
                If iGroup.Freq.IsOverlap(freq1) Then
                    ' Only the RSM, RSS and RSR service classes qualify. A group in the band
                    ' without them fails with a services message.
                    If iGroup.ServiceClasses.Contains(FilingData.ServiceClassData.typClass.RSM) OrElse
                   iGroup.ServiceClasses.Contains(FilingData.ServiceClassData.typClass.RSS) OrElse
                       iGroup.ServiceClasses.Contains(FilingData.ServiceClassData.typClass.RSR) Then
                        'RR No. 21.16C or No. 21.16D
                        If iGroup.Parent.Parent.NotificationReason = FilingData.NoticeData.typNotificationReason.C Then
                            If iGroup.RegulatoryDateReceipt.HasValue AndAlso iGroup.RegulatoryDateReceipt > #2/17/2012# Then
                                strMessage = ""
                                Return True
                            End If
                        ElseIf iGroup.Parent.Parent.NotificationReason = FilingData.NoticeData.typNotificationReason.N Then
                            ' For reason N the K finding is looked up on the interferer group, and its
                            ' date must be on or after the cut-off. The C test is strictly after
                            ' one day and the N test is from the next day on, so both start on the
                            ' same day when dates carry no time part.
                            Dim f As Coordination.Data.cFindingData = iGroup.FindFinding("K")
                            If f IsNot Nothing AndAlso f.FindingDate.HasValue AndAlso f.FindingDate.Value >= #2/18/2012# Then
                                strMessage = ""
                                Return True
                            End If
                        End If
                        ' The C and N paths fall through to this message when their date test
                        ' fails. Any other notification reason lands here as well.
                        strMessage = "Does not apply to systems for which complete coordination information submitted before 18 February 2012"
                    Else
                        strMessage = "Does not apply to interferer services"
                    End If
                Else
                    strMessage = "Does not apply to interferer frequency range"
                End If
            Else
                strMessage = "Interferer data required"
            End If
            Return False
        End Function

        ''' <summary>
        ''' The 4 and 1000 masks are compared by margin, each against the PFD taken in its own
        ''' bandwidth. The bandwidth is set before each measurement and set again to match the
        ''' winner. A tie keeps the 4 mask.
        ''' </summary>
        Public Overrides Function PFDLimitInsideReferenceBandwidth(ByVal vGroup As ZendaDor.Coordination.Data.cGroupData, ByVal iGroup As ZendaDor.Coordination.Data.cGroupData, ByVal objResult As Coordination.PFD_DownlinkGSO.Result) As Double
            Dim value1 As Double = PFDLimitInsideReferenceBandwidth1(vGroup, iGroup, objResult)
            PFD_ReferenceBandwidth = 4
            Dim delta1 As Double = value1 - PFDInsideReferenceBandwidth(vGroup, iGroup, objResult)
            Dim value2 As Double = PFDLimitInsideReferenceBandwidth2(vGroup, iGroup, objResult)
            PFD_ReferenceBandwidth = 1000
            Dim delta2 As Double = value2 - PFDInsideReferenceBandwidth(vGroup, iGroup, objResult)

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
        ''' This mask is a constant -152 with no dependence on angle, so no angle is computed and no
        ''' exception is thrown.
        ''' </summary>
        Private Function PFDLimitInsideReferenceBandwidth1(ByVal vGroup As ZendaDor.Coordination.Data.cGroupData, ByVal iGroup As ZendaDor.Coordination.Data.cGroupData, ByVal obj As Coordination.PFD_DownlinkGSO.Result) As Double
            PFD = -152
            Return PFD
        End Function

        ''' <summary>
        ''' This mask is a constant -128, which is 24 dB above the first mask.
        ''' </summary>
        Private Function PFDLimitInsideReferenceBandwidth2(ByVal vGroup As ZendaDor.Coordination.Data.cGroupData, ByVal iGroup As ZendaDor.Coordination.Data.cGroupData, ByVal obj As Coordination.PFD_DownlinkGSO.Result) As Double
            PFD = -128
            Return PFD
        End Function

        Public Overrides Function Clone() As interfaceLimit
            Return New Appendix5Table5_2Limit5 With {
                .Name = Me.Name,
                .Description = Me.Description,
                .blnEnabled = Me.blnEnabled
            }
        End Function

        Public Overrides Function SortOrder() As Integer
            Return 61
        End Function
    End Class
End Namespace
