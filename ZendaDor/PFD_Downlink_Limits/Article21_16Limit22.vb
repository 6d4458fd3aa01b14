Namespace PFD_Downlink_Limits
    ''' <summary>
    ''' Article 21.16 Limit Case 22
    ''' </summary>
    <Serializable()> Public Class Article21_16Limit22
        Inherits StandardFixed

        Public Sub New()
            Name = "Article 21.16 Limit (Case 22)"
            Description = "19.3 - 19.7 GHz, 21.4 - 22 GHz (Regions 1 and 3), 22.55 - 23.55 GHz, 24.45 - 24.75 GHz, 25.25 - 27.5 GHz, 27.5 - 27.501 GHz. Fixed-satellite (space-to-earth), Broadcasting-satellite, Earth exploration-satellite (space-to-earth), Inter-satellite, Space research (space-to-earth) services."
            ' Reference bandwidth 1000.
            PFD_ReferenceBandwidth = 1000
        End Sub

        Public Overrides Function CanApply(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByRef strMessage As String) As Boolean
            ' Six ranges in Hz are gathered into one Frequencies object, so a single IsOverlap
            ' call checks them all. The last two ranges share the 27.5 GHz edge.
            Dim testFreqs As New Frequencies( _
             New List(Of Frequency) _
             From {New Frequency(19300000000, 19700000000), _
                         New Frequency(21400000000, 22000000000), _
                         New Frequency(22550000000, 23550000000), _
                         New Frequency(24450000000, 24750000000), _
                         New Frequency(25250000000, 27500000000), _
                         New Frequency(27500000000, 27501000000)}, True, 0)
            If iGroup.Freq.IsOverlap(testFreqs) Then
                ' Any one of these classes qualifies, U and vsmall_letter_u included.
                Dim opsClassFilter As New List(Of FilingData.ServiceClassData.typClass) _
                From {FilingData.ServiceClassData.typClass.FSS, FilingData.ServiceClassData.typClass.BSS_Sound, FilingData.ServiceClassData.typClass.BSS_TV, FilingData.ServiceClassData.typClass.U, FilingData.ServiceClassData.typClass.vsmall_letter_u, FilingData.ServiceClassData.typClass.EarthExploration, FilingData.ServiceClassData.typClass.SpaceResearch}

                ' Intersect yields distinct values, so Count > 0 simply means the group holds at
                ' least one listed class.
                If iGroup.ServiceClasses.Intersect(opsClassFilter).Count > 0 Then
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
                'https://en.wikipedia.org/wiki/Piecewise

                If theta.Value <= 5 Then
                    ' Examples: θ = 5 gives -115; θ = 17 gives -115 + 0.5 × 12 = -109; θ ≥ 25
                    ' gives -105.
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
            Return New Article21_16Limit22 With {.Name = Me.Name, .Description = Me.Description, .blnEnabled = Me.blnEnabled}
        End Function

        Public Overrides Function AllowArticle21SteerableMethod() As Boolean
            Return True
        End Function

        Public Overrides Function SortOrder() As Integer
            ' 620.
            Return 620
        End Function
    End Class
End Namespace
