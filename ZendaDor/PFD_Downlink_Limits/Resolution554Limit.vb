Namespace PFD_Downlink_Limits
''' <summary>
''' This limit applies to determine whether coordination is necessary for BSS in 
''' Region 1 and 3 in the 21.4 - 22 GHz band with respect to other BSS networks.
''' </summary>
<Serializable()> _
Public Class Resolution554Limit
    Inherits StandardFixed

    ''' <summary>
    ''' PFD values computed below are per this reference bandwidth.
    ''' </summary>
    Sub New()
        Name = "Resolution 554 Limit"
        Description = "This limit applies to determine whether coordination is necessary for BSS in Region 1 and 3 in the 21.4 - 22 GHz band with respect to other BSS networks."
        PFD_ReferenceBandwidth = 1000
    End Sub
    ''' <summary>
    ''' Determine if the rule can be applied in relation to to given groups
    ''' </summary>
    ''' <param name="vGroup">Victim Group (or Nothing if unknown)</param>
    ''' <param name="iGroup">Interferer Group</param>
    ''' <param name="strMessage">Returns an user message (in support of why the rule cannot be applied)</param>
    ''' <returns>True if rule can be applied, false if not</returns>
    Public Overrides Function CanApply(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByRef strMessage As String) As Boolean
        'Conditions
        'Frequency Bands 
        'Allocated to the FS and BSS are 21.4 – 22 GHz.
        'Criteria 3 – Use of Resolution 554
        '        Determine whether the WRC-07 decided further requests should take account of any pfd annex conditions that may be relevant, 
        '        which are to be found at www.itu-rrb.org.
        '        For the purposes of this exercise, it may be assumed that no decisions have been taken and therefore apply Resolution 554 

        If vGroup IsNot Nothing AndAlso vGroup.Parent IsNot Nothing AndAlso vGroup.Parent.Parent IsNot Nothing Then
            ' Both groups need a grandparent, because the geocentric angle is taken between the
            ' two Parent.Parent objects. A victim is required even though the summary allows
            ' Nothing.
            If iGroup IsNot Nothing AndAlso iGroup.Parent IsNot Nothing AndAlso iGroup.Parent.Parent IsNot Nothing Then

                Dim sng As Single? = vGroup.Parent.Parent.CalculateGeoCentricAngle(iGroup.Parent.Parent)
                If sng.HasValue Then

                    ' Only the interferer's range is tested against 21.4–22 GHz (in hertz). The
                    ' victim's frequencies are not checked.
                    If iGroup.Freq.IsOverlap(New Frequency(21400000000, 22000000000)) Then

                        ' Victim and interferer may each be Region 1 or Region 3 BSS, in any
                        ' combination.
                        If vGroup.ServiceClasses.Contains(FilingData.ServiceClassData.typClass.BSS_Region1) OrElse vGroup.ServiceClasses.Contains(FilingData.ServiceClassData.typClass.BSS_Region3) Then
                            If iGroup.ServiceClasses.Contains(FilingData.ServiceClassData.typClass.BSS_Region1) OrElse iGroup.ServiceClasses.Contains(FilingData.ServiceClassData.typClass.BSS_Region3) Then
                                ' An interferer carrying finding "E" is excluded with the
                                ' Resolution 553 message. On success strMessage is "".
                                If iGroup.FindFinding("E") Is Nothing Then
                                    strMessage = ""
                                    Return True
                                Else
                                    strMessage = "Special Procedure of Resolution 553 applies to Interferer"
                                End If
                            Else
                                strMessage = "Does not apply to interferer services"
                            End If
                        Else
                            strMessage = "Does not apply to victim services"
                        End If
                    Else
                        strMessage = "Does not apply to interferer frequency range"
                    End If
                Else
                    strMessage = "No geocentric angular separation could be calculated"
                End If
            Else
                strMessage = "Interferer data required"
            End If
        Else
            strMessage = "Victim data required"
        End If
        Return False
    End Function
    ''' <summary>
    ''' Calculation based from spreadsheet
    ''' </summary>
    ''' <param name="obj">Result</param>
    Public Overrides Function PFDLimitInsideReferenceBandwidth(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByVal obj As Coordination.PFD_DownlinkGSO.Result) As Double

        If vGroup IsNot Nothing AndAlso vGroup.Parent IsNot Nothing AndAlso vGroup.Parent.Parent IsNot Nothing Then
            If iGroup IsNot Nothing AndAlso iGroup.Parent IsNot Nothing AndAlso iGroup.Parent.Parent IsNot Nothing Then

                Dim sng As Single? = vGroup.Parent.Parent.CalculateGeoCentricAngle(iGroup.Parent.Parent)
                If sng.HasValue Then
                    ' This is a piecewise limit in the geocentric angle. Each lower boundary
                    ' belongs to the next piece, so exactly 0.6 uses the quadratic. The pieces
                    ' nearly meet: about -142.9 at 1.05, -132.0 at 2.65, -116.5 at 4.35 and -105.0
                    ' at 12.
                    If sng.Value < 0.6 Then
                        PFD = -149.88
                    ElseIf sng.Value < 1.05 Then
                        PFD = -153.2 + 9.3 * sng.Value ^ 2
                    ElseIf sng.Value < 2.65 Then
                        ' Example: an angle of 2 gives -143.5 + 27.2 × 0.301 ≈ -135.3.
                        PFD = -143.5 + 27.2 * Math.Log10(sng.Value)
                    ElseIf sng.Value < 4.35 Then
                        PFD = -141.1 + 1.3 * sng.Value ^ 2
                    ElseIf sng.Value < 12 Then
                        PFD = -133.2 + 26.1 * Math.Log10(sng.Value)
                    Else
                        PFD = -105
                    End If

                    Return PFD

                Else
                    ' Missing data throws LimitException here, whereas CanApply only returns
                    ' False.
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

    ''' <summary>
    ''' Name, Description and enabled state are copied. The reference bandwidth comes from the
    ''' constructor.
    ''' </summary>
    Public Overrides Function Clone() As interfaceLimit
        Dim obj As New Resolution554Limit
        obj.Name = Name
        obj.Description = Description
        obj.blnEnabled = blnEnabled

        Return obj
    End Function

    Public Overrides Function SortOrder() As Integer
        Return 702
    End Function

End Class
End Namespace
