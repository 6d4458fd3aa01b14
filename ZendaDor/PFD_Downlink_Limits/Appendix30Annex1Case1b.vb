' Defines a coordination trigger whose PFD limit follows the geocentric angle between the victim
' and interferer notices. Both notices must be AP30. CanApply screens out pairs that are not both
' AP30 or whose angle is not below 9 degrees. PFDLimitInsideReferenceBandwidth then picks one of
' four piecewise formulas and stores the result in the shared PFD field before returning it.
' RequireVictim returns True because every step reads the victim's grandparent notice.
Namespace PFD_Downlink_Limits
    '''<summary>Coordination trigger under AP30#4.1.1A or AP30#4.1.1B</summary>
    <Serializable>
    Public Class Appendix30Annex1Case1b
        Inherits PFD_Downlink_Limits.StandardFixed

        Sub New()
            Name = "Appendix 30 Annex 1 Coordination Trigger (Case 1b)"
            Me.Description = "Coordination trigger under AP30#4.1.1A or AP30#4.1.1B"
            PFD_ReferenceBandwidth = 27000
        End Sub

        Public Overrides Function CanApply(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByRef strMessage As String) As Boolean
            If iGroup Is Nothing OrElse iGroup.Parent Is Nothing OrElse iGroup.Parent.Parent Is Nothing Then strMessage = "Interferer data required" : Return False
            If vGroup Is Nothing OrElse vGroup.Parent Is Nothing OrElse vGroup.Parent.Parent Is Nothing Then strMessage = "Victim data required" : Return False

            If iGroup.Parent.Parent.PlanID = FilingData.NoticeData.typPlanID.AP30 AndAlso
                    vGroup.Parent.Parent.PlanID = FilingData.NoticeData.typPlanID.AP30 Then
                'check Ap30 seperation
                Dim OrbitalSeparation As System.Nullable(Of Single) = vGroup.Parent.Parent.CalculateGeoCentricAngle(iGroup.Parent.Parent)
                ' A missing angle is rejected just like an angle of 9 or more. Every rejected case
                ' falls through to the final Return False.
                If OrbitalSeparation.HasValue AndAlso OrbitalSeparation.Value < 9 Then
                    strMessage = "" : Return True
                Else
                    strMessage = "Victim and Interferer need to have a geocentric orbital separation of less than 9 degrees"
                End If
            Else
                strMessage = "Victim and Inteferer need to be an Appendix 30 Region 1 or 3 plan or list notice"
            End If
            Return False

        End Function
        Public Overrides Function PFDLimitInsideReferenceBandwidth(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByVal obj As Coordination.PFD_DownlinkGSO.Result) As Double
            If vGroup Is Nothing OrElse vGroup.Parent Is Nothing OrElse vGroup.Parent.Parent Is Nothing Then Throw New LimitException("No Victim data was found")
            If iGroup Is Nothing OrElse iGroup.Parent Is Nothing OrElse iGroup.Parent.Parent Is Nothing Then Throw New LimitException("No Interferer data was found")

            ' The angle is worked out again here, so calling this on a pair that CanApply would
            ' reject throws a LimitException rather than returning a value.
            Dim OrbitalSeparation As System.Nullable(Of Single) = vGroup.Parent.Parent.CalculateGeoCentricAngle(iGroup.Parent.Parent)
            If OrbitalSeparation.HasValue Then
                ' The segments roughly meet at their edges. At 0.23 degrees the log form gives
                ' about -147.02. At 2 degrees it gives about -130.36, against -130.06 from the
                ' square form. At 3.59 degrees the square form gives about -115.31 and the last
                ' log form about -115.33.
                If OrbitalSeparation.Value < 0.23 Then
                    PFD = -147
                ElseIf OrbitalSeparation.Value < 2 Then
                    PFD = -135.7 + 17.74 * Math.Log10(OrbitalSeparation.Value)
                ElseIf OrbitalSeparation.Value < 3.59 Then
                    PFD = -136.7 + 1.66 * Math.Pow(OrbitalSeparation.Value, 2)
                ElseIf OrbitalSeparation.Value < 9 Then
                    PFD = -129.2 + 25 * Math.Log10(OrbitalSeparation.Value)
                Else
                    Throw New LimitException("Geocentric orbital separation must be less than 9 degrees")
                End If
                Return PFD
            Else
                Throw New LimitException("No geocentric angular separation could be calculated")
            End If

        End Function
        Public Overrides Function RequireVictim() As Boolean
            Return True
        End Function
        ''' <summary>
        ''' PFD is not copied. It is recalculated on every limit call, and the constructor supplies
        ''' the 27000 bandwidth.
        ''' </summary>
        Public Overrides Function Clone() As interfaceLimit
            Return New Appendix30Annex1Case1b With {
                .Name = Me.Name,
                .Description = Me.Description,
                .blnEnabled = Me.blnEnabled
            }
        End Function

        Public Overrides Function SortOrder() As Integer
            Return 101
        End Function
    End Class
End Namespace
