Namespace PFD_Downlink_Limits
    ''' <summary>
    ''' Article 21.16 Limit Case 18
    ''' </summary>
    <Serializable()> Public Class Article21_16Limit18
        Inherits StandardFixed

        Public Sub New()
            Name = "Article 21.16 Limit (Case 18)"
            Description = "15.43 - 15.63 GHz. Fixed-satellite (space-to-earth) service."
            ' Reference bandwidth 1000, against 4 in the Case 17 limits.
            PFD_ReferenceBandwidth = 1000
        End Sub

        Public Overrides Function CanApply(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByRef strMessage As String) As Boolean
            ' 15.43 to 15.63 GHz, in Hz. The group passes on band overlap plus the FSS class, and
            ' each failure gets its own message.
            Dim testFreqs As Frequency = New Frequency(15430000000, 15630000000)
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
            Return False
        End Function

        Public Overrides Function PFDLimitInsideReferenceBandwidth(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByVal obj As Coordination.PFD_DownlinkGSO.Result) As Double
            Dim theta As Single? = SharedRoutines.AngleOfArrival(obj.satLong, obj.esLocation)

            If (theta.HasValue) Then
                'calculate limit....
                If theta.Value <= 20 Then
                    ' Five pieces: -127 up to 20; a quadratic rise of 0.56(θ-20)² to 25; -113 up
                    ' to 29; -136.9 + 25·log10(θ-20) below 31; and -111 beyond. Examples: θ = 22
                    ' gives -127 + 0.56 × 4 = -124.76; θ = 30 gives -136.9 + 25 × 1 = -111.9.
                    PFD = -127
                ElseIf theta.Value < 25 Then
                    PFD = -127 + (0.56 * (theta.Value - 20) ^ 2)
                ElseIf theta <= 29 Then
                    PFD = -113
                ElseIf theta.Value < 31 Then
                    PFD = -136.9 + (25 * Math.Log10(theta.Value - 20))
                Else
                    PFD = -111
                End If
                Return PFD
            Else
                'No angle of arrival could be calculated
                Throw New LimitException("No angle of arrival could be calculated")
            End If
        End Function

        Public Overrides Function Clone() As interfaceLimit
            ' Copies only Name, Description and blnEnabled.
            Return New Article21_16Limit18 With {.Name = Me.Name, .Description = Me.Description, .blnEnabled = Me.blnEnabled}
        End Function

        Public Overrides Function AllowArticle21SteerableMethod() As Boolean
            Return True
        End Function

        Public Overrides Function SortOrder() As Integer
            ' 618.
            Return 618
        End Function

    End Class
End Namespace
