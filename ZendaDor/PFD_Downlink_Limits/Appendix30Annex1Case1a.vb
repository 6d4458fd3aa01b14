' Defines a fixed hard limit of -103.6 over a 27000 reference bandwidth. CanApply accepts a pair
' only when the interferer's grandparent notice is under the AP30 plan, and it never looks at the
' victim. The reason for each decision is returned through strMessage, which is empty on success.
' Clone copies only the name, the description and the enabled flag; the constructor that runs
' inside Clone sets the fixed PFD and bandwidth again.
Namespace PFD_Downlink_Limits
    ''' <summary>Limit that applies to a proposed new or modified assignment in the Region 1 and 3 list</summary>
    <Serializable>
    Public Class Appendix30Annex1Case1a
        Inherits PFD_Downlink_Limits.StandardFixed

        Sub New()
            Name = "Appendix 30 Annex 1 Hard Limit"
            Me.Description = "Limit that applies to a proposed new or modified assignment in the Region 1 and 3 list."
            PFD = -103.6
            PFD_ReferenceBandwidth = 27000
        End Sub

        Public Overrides Function CanApply(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByRef strMessage As String) As Boolean
            ' Both parent levels must exist because the plan is read from iGroup.Parent.Parent.
            If iGroup Is Nothing OrElse iGroup.Parent Is Nothing OrElse iGroup.Parent.Parent Is Nothing Then strMessage = "Interferer data required" : Return False

            If iGroup.Parent.Parent.PlanID = FilingData.NoticeData.typPlanID.AP30 Then
                strMessage = "" : Return True
            Else
                strMessage = "Interferer needs to be an Appendix 30 notice" : Return False
            End If
        End Function

        ''' <summary>
        ''' The copy gets its PFD and bandwidth from the constructor, not from this instance.
        ''' </summary>
        Public Overrides Function Clone() As interfaceLimit
            Return New Appendix30Annex1Case1a With {
                .Name = Name,
                .Description = Me.Description,
                .blnEnabled = Me.blnEnabled
            }
        End Function

        Public Overrides Function SortOrder() As Integer
            Return 100
        End Function
    End Class
End Namespace
