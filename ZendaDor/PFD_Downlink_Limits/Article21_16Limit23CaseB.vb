' Decides whether the Article 21.16 Case 23B limit applies and computes the same angle-based limit
' as Case 23A. The limit covers a space-research group in 34.7–35.2 GHz and an earth station in
' one of the administrations in lstAdmin. The group test and the point test are separate
' overloads, and the point test checks only the administration. ApplicableRegion builds the area
' from lstAdmin through SharedRoutines and caches it per interfering-group object rather than per
' orbital position.
Namespace PFD_Downlink_Limits
    ''' <summary>
    ''' Article 21.16 Limit Case 23B
    ''' </summary>
    <Serializable()> Public Class Article21_16Limit23CaseB
        Inherits StandardFixed


        ''' <summary>list of admins could apply to</summary>
        Private lstAdmin As New List(Of String) From {"ARS", "BHR", "BGD", "EGY", "UAE", _
                     "GAB", "INS", "IRN", "IRQ", "ISR", "JOR", "KWT", _
                     "LBN", "LBY", "MLA", "MLI", "MRC", "MTN", "NPL", "NIG", _
                     "OMA", "PAK", "PHL", "QAT", "SYR", "COD", "SNG", "SOM", _
                     "SDN", "SSD", "CLN", "TGO", "TUN", "YEM"}

        ''' <summary>
        ''' Both cache fields are NonSerialized, so a deserialized copy rebuilds the area on first
        ''' use.
        ''' </summary>
        <NonSerialized()> Private cachedRegion As ServiceArea_SpaceStation.interfaceSpaceStationSA

        ''' <summary>The interferer group that cachedRegion was built for.</summary>
        <NonSerialized()> Private cachedGroup As Coordination.Data.cGroupData

        Public Sub New()
            Name = "Article 21.16 Limit (Case 23B)"
            Description = "34.7 - 35.2 GHz. Space research service."
            PFD_ReferenceBandwidth = 1000
        End Sub

        Public Overrides Function CanApply(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByRef strMessage As String) As Boolean
            ' 34.7 to 35.2 GHz in Hz; only the SpaceResearch class passes.
            Dim testFreqs As Frequency = New Frequency(34700000000, 35200000000)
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

        ''' <summary>
        ''' Administration-only test: this overload checks neither Main.ITU_IDWM, the ITU region nor
        ''' the frequency, unlike the Case 17 Region 1 point test.
        ''' </summary>
        Public Overrides Function CanApply(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByVal pt As System.Drawing.PointF, ByRef strMessage As String) As Boolean
            Dim admin As String = ""

            If (SharedRoutines.AdminLookup(pt, admin)) Then
                If lstAdmin.Contains(admin) Then
                    strMessage = ""
                    Return True
                Else
                    'Outside administration
                    strMessage = "Earth Station not in applicable territory"
                End If
            Else
                'check the ES is within a particular administration
                strMessage = "Unable to check location is in required territory"
            End If

            Return False
        End Function

        Public Overrides Function ApplicableRegion(ByVal iGroup As Coordination.Data.cGroupData, ByRef strMessage As String) As ServiceArea_SpaceStation.interfaceSpaceStationSA
            ' Built from lstAdmin and reused only while the same iGroup is asked for again. A Nothing result leaves
            ' the cache empty, so the next call builds it again.
            If cachedRegion Is Nothing OrElse cachedGroup IsNot iGroup Then
                ' No Lock/UnLock is taken in this method, unlike the Case 17 areas.
                cachedRegion = SharedRoutines.ConstructApplicableAreaByITUCode(iGroup, lstAdmin)
                ' cachedGroup is set even when the result is Nothing; the cachedRegion Is Nothing
                ' test still forces the next rebuild.
                cachedGroup = iGroup
            End If

            Return cachedRegion
        End Function

        Public Overrides Function PFDLimitInsideReferenceBandwidth(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByVal obj As Coordination.PFD_DownlinkGSO.Result) As Double
            ' Throws LimitException rather than returning a limit when no angle can be computed.
            Dim theta As Single? = SharedRoutines.AngleOfArrival(obj.satLong, obj.esLocation)

            If (theta.HasValue) Then
                'calculate limit....
                If theta.Value <= 5 Then
                    ' Example: θ = 25 falls to the last branch and gives -105, the value the
                    ' middle formula also reaches there.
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
            ' The copy gets the same lstAdmin contents from its field initializer, along with
            ' empty caches.
            Return New Article21_16Limit23CaseB With {.Name = Me.Name, .Description = Me.Description, .blnEnabled = Me.blnEnabled}
        End Function

        Public Overrides Function AllowArticle21SteerableMethod() As Boolean
            Return True
        End Function

        Public Overrides Function SortOrder() As Integer
            ' 622, the last in the 615–622 sequence of this group.
            Return 622
        End Function
    End Class
End Namespace
