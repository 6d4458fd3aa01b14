Namespace PFD_Downlink_Limits
    ''' <summary>
    ''' Article 21.16 Limit Case 19A
    ''' </summary>
    <Serializable()> Public Class Article21_16Limit19CaseA
        Inherits StandardFixed


        Public Sub New()
            Name = "Article 21.16 Limit (Case 19a)"
            Description = "17.7 - 19.3 GHz. Fixed-satellite (space-to-earth) Meteorological-satellite (space-to-earth) services for geostationary-satellite orbit."
            ' Reference bandwidth 1000, as in Case 18.
            PFD_ReferenceBandwidth = 1000
        End Sub

        Public Overrides Function CanApply(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByRef strMessage As String) As Boolean
            Dim testFreqs As Frequency = New Frequency(17700000000, 19300000000)
            If iGroup.Freq.IsOverlap(testFreqs) Then
                ' Either the FSS or the Metereological class is enough for the group to pass.
                If iGroup.ServiceClasses.Contains(FilingData.ServiceClassData.typClass.FSS) OrElse iGroup.ServiceClasses.Contains(FilingData.ServiceClassData.typClass.Metereological) Then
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
                    ' The limit is -115 up to 5, rises 0.5 per unit to -105 at 25, then stays
                    ' flat. Example: θ = 9 gives -115 + 0.5 × 4 = -113.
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
            Return New Article21_16Limit19CaseA With {.Name = Me.Name, .Description = Me.Description, .blnEnabled = Me.blnEnabled}
        End Function

        Public Overrides Function AllowArticle21SteerableMethod() As Boolean
            Return True
        End Function

        Public Overrides Function SortOrder() As Integer
            ' 619.
            Return 619
        End Function

    End Class
End Namespace
