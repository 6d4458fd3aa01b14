Imports ZendaDor.ServiceArea_EarthStation


Namespace PFD_Downlink_Limits
    '''<summary>Coordination trigger for coordination in the band in the band 2483.5 - 2500 MHz MSS - RAS</summary>
    '''<summary> For case 4, velocity must be zero
    ''' In the band 2483.5–2500 MHz, the potential for interference to the radio astronomy service is limited to 2485-2495 MHz (spectral line). Interference into the continuum part of this band is not of concern
    ''' As the RAS definition makes reference to a protected facility and the MSS definition is unqualified with no maximum earth station size specified, coordination is triggered between any earth station with a receive antenna diameter larger than 4.5m and all RAS stations operating in the band 2483.5 – 2495 MHz. Refer to Table 2-1 of the RAS Instrument Handbook.
    ''' These band overlaps have been removed from the scope of Appendix 7 (Table 2-1, 2-2 and 2-4) in ECC Decision (04)10.
    ''' </summary>
    <Serializable>
    Public Class Appendix5Table5_2Limit4
        Inherits StandardFixed

        ''' <summary>
        ''' This constructor sets no reference bandwidth, because the limit calculation assigns it
        ''' on every call.
        ''' </summary>
        Public Sub New()
            Me.Name = "Appendix 5, Table 5-2 Coordination Trigger (Case 4)"
            Me.Description = "Coordination trigger in the 2483.5 - 2500 MHz band for the mobile satellite service with respect to terrestrial services."
        End Sub

        'In the band 2483.5–2500 MHz, the potential for interference to the radio astronomy service is limited to 2485-2495 MHz
        'or generally speaking the lower part of the band

        Public Overrides Function CanApply(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByRef strMessage As String) As Boolean
            ' The whole 2483.5 to 2500 MHz range is tested, not only the lower part named in the
            ' comment above.
            Dim freq1 As New Frequency(2483500000, 2500000000)
            If iGroup.Freq.IsOverlap(freq1) Then
                ' Besides the band test, the interferer must carry at least one of the ISM, ISS,
                ' ISR or ISN service classes. A group in the band with none of them is rejected
                ' with a message about services rather than frequency.
                If iGroup.ServiceClasses.Contains(FilingData.ServiceClassData.typClass.ISM) OrElse
               iGroup.ServiceClasses.Contains(FilingData.ServiceClassData.typClass.ISS) OrElse
               iGroup.ServiceClasses.Contains(FilingData.ServiceClassData.typClass.ISR) OrElse
               iGroup.ServiceClasses.Contains(FilingData.ServiceClassData.typClass.ISN) Then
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
        ''' Both masks are evaluated against the interferer's PFD, each in its own reference
        ''' bandwidth. The bandwidth is set before each PFDInsideReferenceBandwidth call so that the
        ''' measurement matches the mask. The mask with the smaller margin is kept, and a tie goes to
        ''' 4.
        ''' </summary>
        Public Overrides Function PFDLimitInsideReferenceBandwidth(ByVal vGroup As ZendaDor.Coordination.Data.cGroupData, ByVal iGroup As ZendaDor.Coordination.Data.cGroupData, ByVal objResult As Coordination.PFD_DownlinkGSO.Result) As Double
            Dim value1 As Double = PFDLimitInsideReferenceBandwidth1(vGroup, iGroup, objResult)
            PFD_ReferenceBandwidth = 4
            Dim delta1 As Double = value1 - PFDInsideReferenceBandwidth(vGroup, iGroup, objResult)
            Dim value2 As Double = PFDLimitInsideReferenceBandwidth2(vGroup, iGroup, objResult)
            PFD_ReferenceBandwidth = 1000
            Dim delta2 As Double = value2 - PFDInsideReferenceBandwidth(vGroup, iGroup, objResult)

            ' The bandwidth is reassigned to the winner, so PFD and PFD_ReferenceBandwidth stay a
            ' consistent pair after the call.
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
        ''' The mask is -146 at up to 5 degrees, then +0.5 dB per degree, reaching -136 at 25
        ''' degrees. At 15 degrees it is -141.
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
        ''' The mask is -128 at up to 5 degrees, then +0.5 dB per degree to -118 at 25 degrees. At
        ''' 15 degrees it is -123.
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
            Return New Appendix5Table5_2Limit4 With {
                .Name = Me.Name,
                .Description = Me.Description,
                .blnEnabled = Me.blnEnabled
            }
        End Function
        Public Overrides Function SortOrder() As Integer
            Return 60
        End Function
    End Class
End Namespace
