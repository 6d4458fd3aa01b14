Namespace PFD_Downlink_Limits
    ''' <summary>
    ''' Article 21.16 Limit Case 23A
    ''' </summary>
    <Serializable()> Public Class Article21_16Limit23CaseA
        Inherits StandardFixed


        Public Sub New()
            Name = "Article 21.16 Limit (Case 23A)"
            Description = "31.0- 31.3 GHz. Space research service."
            ' Reference bandwidth 1000.
            PFD_ReferenceBandwidth = 1000
        End Sub

        Public Overrides Function CanApply(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByRef strMessage As String) As Boolean
            ' Band in Hz. Only the SpaceResearch class passes, so an FSS group inside the band is
            ' rejected with the services message.
            Dim testFreqs As Frequency = New Frequency(31000000000, 31300000000)
            If iGroup.Freq.IsOverlap(testFreqs) Then
                If iGroup.ServiceClasses.Contains(FilingData.ServiceClassData.typClass.SpaceResearch) Then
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
            ' Throws LimitException rather than returning a limit when no angle can be computed.
            Dim theta As Single? = SharedRoutines.AngleOfArrival(obj.satLong, obj.esLocation)

            If (theta.HasValue) Then
                'calculate limit....
                If theta.Value <= 5 Then
                    ' Example: θ = 13 gives -115 + 0.5 × 8 = -111; from θ = 25 on the limit stays
                    ' at -105.
                    PFD = -115
                ElseIf theta.Value < 25 Then
                    PFD = -115 + (0.5 * (theta.Value - 5))
                Else
                    PFD = -105
                End If
                Return PFD
            Else
                'No angle of arrival could be calculated
                Throw New LimitException("No angle of arrival could be calculated")
            End If
        End Function

        Public Overrides Function Clone() As interfaceLimit
            ' Copies only Name, Description and blnEnabled.
            Return New Article21_16Limit23CaseA With {.Name = Me.Name, .Description = Me.Description, .blnEnabled = Me.blnEnabled}
        End Function

        Public Overrides Function AllowArticle21SteerableMethod() As Boolean
            Return True
        End Function

        Public Overrides Function SortOrder() As Integer
            ' 621.
            Return 621
        End Function

    End Class
End Namespace
