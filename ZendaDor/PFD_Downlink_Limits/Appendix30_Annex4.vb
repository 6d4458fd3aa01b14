Namespace PFD_Downlink_Limits
''' <summary>
''' The Annex 4 limits in Case1 to Case4 order. Each new instance holds fresh limit objects created
''' by its constructor.
''' </summary>
<Serializable()> Public Class Appendix30Annex4List
    Inherits List(Of interfaceLimit)
    Implements interfaceLimitList

    ''' <summary>
    ''' Sets Name and Description through the auto-properties declared further down, then adds the
    ''' limits in the order of the Add calls. That order, not SortOrder, is the order a caller sees
    ''' when it enumerates the list.
    ''' </summary>
    Sub New()
        Name = "Appendix 30 Annex 4 Limits"
        Description = "The coordination triggers detailed in Appendix 30 Annex 4"

        ' The local list only stages the four limits. Its ToArray copy is appended once by
        ' AddRange and the local list is not kept afterwards.
        Dim lst As New List(Of interfaceLimit)
        lst.Add(New Appendix30Annex4Case1)
        lst.Add(New Appendix30Annex4Case2)
        lst.Add(New Appendix30Annex4Case3)
        lst.Add(New Appendix30Annex4Case4)

        AddRange(lst.ToArray)
    End Sub

    Public Property Description As String Implements interfaceLimitList.Description

    ''' <summary>
    ''' Builds an independent copy: a new list with the same Name and Description, holding a clone
    ''' of each current limit in the same order. Editing the copy's limits or enabled flags does not
    ''' touch this list.
    ''' </summary>
    Public Function Clone() As interfaceLimitList Implements interfaceLimitList.Clone
        Dim objClone As New Appendix30Annex4List
        With objClone
            ' These assignments overwrite the default Name and Description that the new list's
            ' constructor has just set, so any renamed text carries over.
            .Name = Name
            .Description = Description

            ' The new list's constructor has already added four default limits. Clearing prevents
            ' eight entries and leaves only clones of this list's limits, with their enabled
            ' flags.
            .Clear()
            ' Enumerates this list while adding to objClone, which is a different list, so the
            ' loop does not modify the collection it iterates.
            For Each lim In Me
                ' Each limit is cloned rather than shared with the copy.
                .Add(lim.Clone)
            Next
        End With
        Return objClone
    End Function

    ''' <summary>
    ''' Set by the constructor and copied by Clone. Nothing else in this class reads it.
    ''' </summary>
    Public Property Name As String Implements interfaceLimitList.Name
End Class

''' <summary>
''' Unplanned interferer against an AP30 victim. Case1 and Case2 split this pair on the victim's M
''' finding date, so at most one of them applies.
''' </summary>
<Serializable()> Public Class Appendix30Annex4Case1
    Inherits StandardFixed

    ''' <summary>
    ''' The 27000 reference bandwidth matches Case2 and Case3, and each Clone gets it back by
    ''' running this constructor.
    ''' </summary>
    Sub New()
        Name = "Appendix 30 Annex 4 Coordination Trigger (Case 1)"
        Description = "Coordination trigger under AP30#7.1 or AP30#7.2 with respect to Regions 1 and 3 plan or list assignments."

        PFD_ReferenceBandwidth = 27000
    End Sub

    Public Overrides Function CanApply(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByRef strMessage As String) As Boolean
        ' Plan IDs and findings are read from the group's grandparent notice. Each side therefore
        ' needs the group, its Parent and its Parent.Parent, and a missing level on either side
        ' returns False with its own message.
        If iGroup IsNot Nothing AndAlso
           iGroup.Parent IsNot Nothing AndAlso
           iGroup.Parent.Parent IsNot Nothing Then
            If vGroup IsNot Nothing AndAlso
               vGroup.Parent IsNot Nothing AndAlso
               vGroup.Parent.Parent IsNot Nothing Then
                ' PlanID None is the unplanned interferer. An interferer with any plan ID gets the
                ' unplanned-bands message.
                If iGroup.Parent.Parent.PlanID = FilingData.NoticeData.typPlanID.None Then
                    ' Only AP30 victims reach the M finding split. An AP30_A_R2 victim fails here
                    ' and is handled by Case3 instead.
                    If vGroup.Parent.Parent.PlanID = FilingData.NoticeData.typPlanID.AP30 Then
                        ' An M finding dated before the cut-off hands the pair to Case2. An absent
                        ' M finding, or one without a date, stays with this case.
                        Dim M_finding = vGroup.FindFinding("M")
                        ' The comparison is strict. An M finding dated exactly on the cut-off day
                        ' is not earlier, so it stays with Case1, and Case2 rejects it.
                        If M_finding IsNot Nothing AndAlso
                                M_finding.FindingDate IsNot Nothing AndAlso
                                M_finding.FindingDate.Value < #06/09/2003# Then
                            ' A non-empty message is set even though this returns False, unlike
                            ' the usual failure messages.
                            strMessage = "Special case applies"
                            Return False
                        End If

                        ' Reached when the M finding is missing, has no date, or is dated on or
                        ' after the cut-off.
                        strMessage = ""
                        Return True
                    Else
                        strMessage = "Victim need to be an Appendix 30 Region 1 or 3 plan or list notice"
                    End If
                Else
                    strMessage = "Inteferer need to be an unplanned bands notice"
                End If
            Else
                strMessage = "Victim data required"
            End If
        Else
            strMessage = "Interferer data required"
        End If

        ' Each failed branch above sets strMessage before falling through, so a False result
        ' always carries a message.
        Return False
    End Function

    ''' <summary>
    ''' The victim is checked before the interferer, so if both are missing the victim exception is
    ''' thrown. The separation comes from the victim's notice measured against the interferer's
    ''' notice, and the result is stored in PFD as well as returned.
    ''' </summary>
    Public Overrides Function PFDLimitInsideReferenceBandwidth(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByVal obj As Coordination.PFD_DownlinkGSO.Result) As Double
        If vGroup IsNot Nothing AndAlso
            vGroup.Parent IsNot Nothing AndAlso
            vGroup.Parent.Parent IsNot Nothing Then
            If iGroup IsNot Nothing AndAlso
                    iGroup.Parent IsNot Nothing AndAlso
                    iGroup.Parent.Parent IsNot Nothing Then
                ' dAlpha is nullable. If it has no value, the method throws LimitException instead
                ' of using a default limit.
                Dim dAlpha = vGroup.Parent.Parent.CalculateGeoCentricAngle(iGroup.Parent.Parent)
                If dAlpha.HasValue Then
                    ' Same curve as Annex 1 case 3b, with breakpoints at 2 and 3.59. Example: at 5
                    ' degrees, -129.2 + 25*0.699 is about -111.7.
                    If dAlpha.Value < 0.23 Then
                        PFD = -147
                    ElseIf dAlpha.Value < 2 Then
                        ' Example: at 1 degree log10 is 0, giving -135.7. At 0.5 degrees it is
                        ' -135.7 + 17.74*(-0.301), about -141.0.
                        PFD = -135.7 + 17.74 * Math.Log10(dAlpha.Value)
                    ElseIf dAlpha.Value < 3.59 Then
                        ' Example: at 2.5 degrees, -136.7 + 1.66*6.25 = -126.325.
                        PFD = -136.7 + 1.66 * dAlpha.Value ^ 2
                    ElseIf dAlpha.Value < 10.57 Then
                        PFD = -129.2 + 25 * Math.Log10(dAlpha.Value)
                    Else
                        ' Any separation of 10.57 degrees or more gets this constant, so 20
                        ' degrees also gives -103.6.
                        PFD = -103.6
                    End If

                    Return PFD
                Else
                    Throw New LimitException("No geocentric angular separation could be calculated")
                End If

            Else
                Throw New LimitException("No Interferer data was found")
            End If

        Else
            Throw New LimitException("No Victim data was found")
        End If
    End Function

    ''' <summary>
    ''' Marks the limit as needing a victim group, which matches the victim checks in both CanApply
    ''' and the PFD calculation.
    ''' </summary>
    Public Overrides Function RequireVictim() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Copies only Name, Description and blnEnabled; the constructor sets the reference bandwidth
    ''' again.
    ''' </summary>
    Public Overrides Function Clone() As interfaceLimit
        ' The constructor runs first, so the copy keeps the 27000 reference bandwidth while taking
        ' this instance's Name, Description and enabled flag.
        Return New Appendix30Annex4Case1 With {
            .Name = Name,
            .Description = Description,
            .blnEnabled = blnEnabled}
    End Function

    ''' <summary>
    ''' Annex 4 cases use 200 upward; Annex 1 cases use 102 to 107.
    ''' </summary>
    Public Overrides Function SortOrder() As Integer
        ' Case2 and Case3 return 201 and 202, so this case comes first when limits are ordered by
        ' this value.
        Return 200
    End Function
End Class

''' <summary>
''' Counterpart of Case1. It is taken only when the victim's M finding exists, has a date and is
''' earlier than the cut-off.
''' </summary>
<Serializable()> Public Class Appendix30Annex4Case2
    Inherits StandardFixed

    ''' <summary>
    ''' Only Name and Description differ from Case1. The reference bandwidth is the same 27000.
    ''' </summary>
    Sub New()
        Name = "Appendix 30 Annex 4 Coordination Trigger (Case 2)"
        Description = "Coordination trigger under AP30#7.1 or AP30#7.2 with respect to Regions 1 and 3 plan or list assignments, special case for administration in Region 3 that has notified and brought into use its BSS plan assignments before 9 June 2003."

        PFD_ReferenceBandwidth = 27000
    End Sub

    ''' <summary>
    ''' The plan checks are the same as in Case1. Only the outcome of the M finding test is
    ''' reversed.
    ''' </summary>
    Public Overrides Function CanApply(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByRef strMessage As String) As Boolean
        If iGroup IsNot Nothing AndAlso
               iGroup.Parent IsNot Nothing AndAlso
               iGroup.Parent.Parent IsNot Nothing Then
            If vGroup IsNot Nothing AndAlso
                   vGroup.Parent IsNot Nothing AndAlso
                   vGroup.Parent.Parent IsNot Nothing Then
                If iGroup.Parent.Parent.PlanID = FilingData.NoticeData.typPlanID.None Then
                    If vGroup.Parent.Parent.PlanID = FilingData.NoticeData.typPlanID.AP30 Then
                        ' FindFinding may return Nothing, and the test below allows for that
                        ' before it reads FindingDate.
                        Dim M_finding = vGroup.FindFinding("M")
                        ' Exactly the test that makes Case1 return False, so the two cases never
                        ' both apply.
                        If M_finding IsNot Nothing AndAlso
                                M_finding.FindingDate IsNot Nothing AndAlso
                                M_finding.FindingDate.Value < #06/09/2003# Then
                            ' An empty message on success, the same convention as the other cases.
                            strMessage = ""
                            Return True
                        Else
                            ' Covers all three ways the date test can fail: no M finding, no date
                            ' on it, or a date that is not earlier than the cut-off.
                            strMessage = "Victim data information needs to have been received before specific dates"
                        End If
                    Else
                        strMessage = "Victim need to be an Appendix 30 Region 1 or 3 plan or list notice"
                    End If
                Else
                    strMessage = "Inteferer need to be an unplanned bands notice"
                End If
            Else
                strMessage = "Victim data required"
            End If
        Else
            strMessage = "Interferer data required"
        End If

        Return False
    End Function

    ''' <summary>
    ''' The validation and exceptions match Case1. Only the breakpoints of the middle pieces differ.
    ''' </summary>
    Public Overrides Function PFDLimitInsideReferenceBandwidth(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByVal obj As Coordination.PFD_DownlinkGSO.Result) As Double
        If vGroup IsNot Nothing AndAlso
            vGroup.Parent IsNot Nothing AndAlso
            vGroup.Parent.Parent IsNot Nothing Then
            If iGroup IsNot Nothing AndAlso
                    iGroup.Parent IsNot Nothing AndAlso
                    iGroup.Parent.Parent IsNot Nothing Then
                Dim dAlpha = vGroup.Parent.Parent.CalculateGeoCentricAngle(iGroup.Parent.Parent)
                If dAlpha.HasValue Then
                    ' Uses the 1.8 and 5 degree breakpoints of Annex 1 case 3a, unlike Case1 here.
                    ' Example: at 3 degrees, -134 + 0.89*9 = -125.99.
                    If dAlpha.Value < 0.23 Then
                        PFD = -147
                    ElseIf dAlpha.Value < 1.8 Then
                        PFD = -135.7 + 17.74 * Math.Log10(dAlpha.Value)
                    ElseIf dAlpha.Value < 5 Then
                        ' Example: at 4 degrees, -134 + 0.89*16 = -119.76.
                        PFD = -134 + 0.89 * dAlpha.Value ^ 2
                    ElseIf dAlpha.Value < 10.57 Then
                        ' Example: at 7 degrees, -129.2 + 25*0.845, about -108.1.
                        PFD = -129.2 + 25 * Math.Log10(dAlpha.Value)
                    Else
                        PFD = -103.6
                    End If

                    Return PFD
                Else
                    Throw New LimitException("No geocentric angular separation could be calculated")
                End If

            Else
                Throw New LimitException("No Interferer data was found")
            End If

        Else
            Throw New LimitException("No Victim data was found")
        End If
    End Function

    Public Overrides Function RequireVictim() As Boolean
        Return True
    End Function

    Public Overrides Function Clone() As interfaceLimit
        Return New Appendix30Annex4Case2 With {
            .Name = Name,
            .Description = Description,
            .blnEnabled = blnEnabled}
    End Function

    Public Overrides Function SortOrder() As Integer
        ' Places this case directly after Case1 when limits are ordered by this value.
        Return 201
    End Function
End Class

''' <summary>
''' Unplanned interferer against an AP30_A_R2 victim, with no split on finding dates.
''' </summary>
<Serializable()> Public Class Appendix30Annex4Case3
    Inherits StandardFixed

    ''' <summary>
    ''' Same reference bandwidth and naming pattern as Case1 and Case2.
    ''' </summary>
    Sub New()
        Name = "Appendix 30 Annex 4 Coordination Trigger (Case 3)"
        Description = "Coordination trigger under AP30#7.1 or AP30#7.2 with respect to Region 2 plan or mod assignements."

        PFD_ReferenceBandwidth = 27000
    End Sub

    ''' <summary>
    ''' No finding lookup is made here. With an unplanned interferer, an AP30 victim goes to Case1
    ''' or Case2 and an AP30_A_R2 victim comes here.
    ''' </summary>
    Public Overrides Function CanApply(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByRef strMessage As String) As Boolean
        If iGroup IsNot Nothing AndAlso
            iGroup.Parent IsNot Nothing AndAlso
            iGroup.Parent.Parent IsNot Nothing Then
            If vGroup IsNot Nothing AndAlso
                vGroup.Parent IsNot Nothing AndAlso
                vGroup.Parent.Parent IsNot Nothing Then
                If iGroup.Parent.Parent.PlanID = FilingData.NoticeData.typPlanID.None Then
                    ' Any victim plan other than AP30_A_R2, including an unplanned victim, returns
                    ' False with the Region 2 message.
                    If vGroup.Parent.Parent.PlanID = FilingData.NoticeData.typPlanID.AP30_A_R2 Then
                        strMessage = ""
                        Return True
                    Else
                        strMessage = "Victim need to be an Appendix 30 Region 2 plan or mod notice"
                    End If
                Else
                    strMessage = "Inteferer need to be an unplanned bands notice"
                End If
            Else
                strMessage = "Victim data required"
            End If
        Else
            strMessage = "Interferer data required"
        End If

        Return False
    End Function

    ''' <summary>
    ''' The body repeats Case2's instead of sharing code with it, so an edit to one curve does not
    ''' reach the other.
    ''' </summary>
    Public Overrides Function PFDLimitInsideReferenceBandwidth(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByVal obj As Coordination.PFD_DownlinkGSO.Result) As Double
        If vGroup IsNot Nothing AndAlso
            vGroup.Parent IsNot Nothing AndAlso
            vGroup.Parent.Parent IsNot Nothing Then
            If iGroup IsNot Nothing AndAlso
                    iGroup.Parent IsNot Nothing AndAlso
                    iGroup.Parent.Parent IsNot Nothing Then
                Dim dAlpha = vGroup.Parent.Parent.CalculateGeoCentricAngle(iGroup.Parent.Parent)
                If dAlpha.HasValue Then
                    ' Same curve as Case2. At 10.57 degrees the log piece reaches -103.6, which
                    ' matches the flat tail.
                    If dAlpha.Value < 0.23 Then
                        PFD = -147
                    ElseIf dAlpha.Value < 1.8 Then
                        ' Example: at 0.5 degrees, -135.7 + 17.74*(-0.301), about -141.0. At 0.23
                        ' degrees this piece gives about -147.0, meeting the floor.
                        PFD = -135.7 + 17.74 * Math.Log10(dAlpha.Value)
                    ElseIf dAlpha.Value < 5 Then
                        ' Example: at 4 degrees, -134 + 0.89*16 = -119.76. At 5 degrees it gives
                        ' -111.75, close to the -111.7 of the next piece.
                        PFD = -134 + 0.89 * dAlpha.Value ^ 2
                    ElseIf dAlpha.Value < 10.57 Then
                        PFD = -129.2 + 25 * Math.Log10(dAlpha.Value)
                    Else
                        PFD = -103.6
                    End If

                    ' PFD keeps this value after the call returns, so it still holds the last
                    ' computed limit.
                    Return PFD
                Else
                    Throw New LimitException("No geocentric angular separation could be calculated")
                End If

            Else
                Throw New LimitException("No Interferer data was found")
            End If

        Else
            Throw New LimitException("No Victim data was found")
        End If
    End Function

    ''' <summary>
    ''' True here, as in Case1 and Case2, because every path in this class reads the victim notice.
    ''' </summary>
    Public Overrides Function RequireVictim() As Boolean
        Return True
    End Function

    Public Overrides Function Clone() As interfaceLimit
        ' Returns a new Case3 whose reference bandwidth comes from its constructor. Only the three
        ' listed properties are copied.
        Return New Appendix30Annex4Case3 With {
            .Name = Name,
            .Description = Description,
            .blnEnabled = blnEnabled}
    End Function

    Public Overrides Function SortOrder() As Integer
        ' Annex 4 cases are numbered in sequence from 200, after the Annex 1 cases.
        Return 202
    End Function
End Class
End Namespace
