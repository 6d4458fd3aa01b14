' Downlink power flux-density limits for Appendix 30 and Appendix 30B, each a StandardFixed
' subclass, plus a list type that bundles the Appendix 30B C-band and Ku-band limits. Each limit's
' constructor sets its name, description and reference bandwidth, and the fixed limits also set a
' constant PFD there. CanApply inspects the interferer group's Parent.Parent object and its
' frequency range. It returns True with an empty message, or False with the reason in strMessage.
' The Case 4 limit instead computes its PFD on each call from the geocentric angle between the
' victim and interferer objects. Clone copies Name, Description and blnEnabled onto a new object
' and leaves the remaining values to its constructor.
Namespace PFD_Downlink_Limits

    ''' <summary>
    ''' Appendix 30 Annex 4 Case 4
    ''' </summary>
    <Serializable()> _
    Public Class Appendix30Annex4Case4
        Inherits StandardFixed

        ''' <summary>
        ''' Only the reference bandwidth is set here; PFD stays unset until
        ''' PFDLimitInsideReferenceBandwidth computes it for a particular victim and interferer
        ''' pair.
        ''' </summary>
        Public Sub New()
            Me.Name = "Appendix 30 Annex 4 Coordination Trigger (Case 4)"
            Me.Description = "Coordination trigger under AP30#7.1 or AP30#7.2 with respect to Regions 1 and 3 plan or list assignments, special case for protection of analogue assingments brought into use before 17 October 1997. To be used until 1 January 2015."

            Me.PFD_ReferenceBandwidth = 27000
        End Sub

        ''' <summary>
        ''' Returns False for every input and always sets the same explanatory message, so this
        ''' limit never reports itself as applicable.
        ''' </summary>
        Public Overrides Function CanApply(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByRef strMessage As String) As Boolean

            strMessage = "This limit only applies prior to 1st Jan 2015"
            Return False

        End Function

        ''' <summary>
        ''' Both groups must reach a Parent.Parent object. The victim is checked first, so when both
        ''' are missing the exception names the victim. The geocentric angle between the two
        ''' Parent.Parent objects then picks one of two pieces of the mask. Every path that cannot
        ''' produce a value throws LimitException instead of returning.
        ''' </summary>
        Public Overrides Function PFDLimitInsideReferenceBandwidth(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByVal obj As Coordination.PFD_DownlinkGSO.Result) As Double

            If vGroup IsNot Nothing AndAlso vGroup.Parent IsNot Nothing AndAlso vGroup.Parent.Parent IsNot Nothing Then
                If iGroup IsNot Nothing AndAlso iGroup.Parent IsNot Nothing AndAlso iGroup.Parent.Parent IsNot Nothing Then
                    ' CalculateGeoCentricAngle yields a nullable Single; a Nothing result is
                    ' reported by the exception in the Else branch below.
                    Dim ga As Single? = vGroup.Parent.Parent.CalculateGeoCentricAngle(iGroup.Parent.Parent)
                    If ga.HasValue Then
                        ' The limit is flat below 0.44. The log curve at 0.44 gives -138 +
                        ' 25·log10(0.44) ≈ -138 - 8.9 = -146.9, so the two pieces almost meet at
                        ' the boundary.
                        If ga.Value < 0.44 Then
                            Me.PFD = -147
                        ElseIf ga < 9 Then
                            ' Worked values: an angle of 1 gives -138, 4 gives -138 + 25·0.602 ≈
                            ' -122.9, and 8 gives about -115.4.
                            Me.PFD = -138 + 25 * Math.Log10(ga.Value)
                        Else
                            ' Angles of 9 or more have no mask defined, so the caller gets an
                            ' exception rather than a value.
                            Throw New LimitException("No applicable limit for this geoAngle")
                        End If
                        ' The result is written to PFD as well as returned, so PFD on this
                        ' instance holds the value from the latest call.
                        Return Me.PFD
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
        ''' True matches PFDLimitInsideReferenceBandwidth, which throws LimitException when the
        ''' victim group or its Parent.Parent is missing.
        ''' </summary>
        Public Overrides Function RequireVictim() As Boolean
            Return True
        End Function

        ''' <summary>
        ''' No PFD is copied because PFDLimitInsideReferenceBandwidth recomputes it; the reference
        ''' bandwidth comes from the constructor.
        ''' </summary>
        Public Overrides Function Clone() As PFD_Downlink_Limits.interfaceLimit
            Return New Appendix30Annex4Case4 With {.Name = Me.Name, .Description = Me.Description, .blnEnabled = Me.blnEnabled}
        End Function

        ''' <summary>
        ''' Returns 203, below the 300 and 301 returned by the Appendix 30B limits in this file.
        ''' </summary>
        Public Overrides Function SortOrder() As Integer
            Return 203
        End Function
    End Class


    ''' <summary>
    ''' A list of limits that also carries its own Name and Description for interfaceLimitList;
    ''' every new instance starts out holding one C-band and one Ku-band limit.
    ''' </summary>
    <Serializable()> _
    Public Class Appendix30BAnnex3List
        Inherits List(Of interfaceLimit)
        Implements interfaceLimitList

        Private _Name As String
        Private _Description As String

        Sub New()
            Me.Name = "Appendix 30B Annex 3 Limits"
            Me.Description = "The hard limits detailed in Appendix 30B Annex 3"

            ' The limits are gathered first and appended in this order, so index 0 is the C-band
            ' limit and index 1 is the Ku-band limit.
            Dim vLimits As New List(Of interfaceLimit)
            vLimits.Add(New Appendix30BAnnex3CBandLimit)
            vLimits.Add(New Appendix30BAnnex3KuBandLimit)

            Me.AddRange(vLimits.ToArray)

        End Sub

        Public Property Name() As String Implements interfaceLimitList.Name
            Get
                Name = _Name
            End Get
            Set(ByVal value As String)
                _Name = value
            End Set
        End Property

        Public Property Description() As String Implements interfaceLimitList.Description
            Get
                Return _Description
            End Get
            Set(ByVal value As String)
                _Description = value
            End Set
        End Property

        Public Function Clone() As PFD_Downlink_Limits.interfaceLimitList Implements PFD_Downlink_Limits.interfaceLimitList.Clone
            Dim n As New Appendix30BAnnex3List
            With n
                .Name = Me.Name
                .Description = Me.Description

                ' Clear is required because New Appendix30BAnnex3List has already added the two
                ' default limits; without it the copy would hold those two plus the cloned ones,
                ' four entries in all.
                .Clear()

                ' Each entry is replaced by its own Clone, so for the limit classes shown, enabled
                ' flags and names set on this list's entries carry over to the copy.
                For Each o In Me
                    .Add(o.Clone)
                Next

            End With
            Return n
        End Function

    End Class

    ''' <summary>
    ''' Runs the same C-band test as Appendix30BAnnex3CBandLimit below, but with a fixed PFD of
    ''' -127.5 instead of -131.4.
    ''' </summary>
    <Serializable()>
    Public Class Appendix30BAnnex3CBandLimitWRC15
        Inherits StandardFixed

        Public Sub New()

            Name = "Appendix 30B Annex 3 C-Band Downlink Limit"
            Description = "Limit applies in the 4500 - 4800 MHz band of a proposed new allotment or assignment under Appendix 30B."
            PFD_ReferenceBandwidth = 1000
            PFD = -127.5

        End Sub

        Public Overrides Function CanApply(vGroup As Coordination.Data.cGroupData, iGroup As Coordination.Data.cGroupData, ByRef strMessage As String) As Boolean

            ' The checks run in order: the interferer's Parent.Parent must exist, its
            ' NotificationReason must be P, and its frequencies must overlap 4500–4800 MHz,
            ' written here in Hz. The first failing check decides strMessage; success sets it to
            ' an empty string.
            If iGroup IsNot Nothing AndAlso iGroup.Parent IsNot Nothing AndAlso iGroup.Parent.Parent IsNot Nothing Then

                If iGroup.Parent.Parent.NotificationReason = FilingData.NoticeData.typNotificationReason.P Then

                    Dim fApplicable As New Frequency(4500000000, 4800000000)

                    If iGroup.Freq.IsOverlap(fApplicable) Then
                        strMessage = ""
                        Return True
                    Else
                        strMessage = "Does not apply to interferer frequency range"
                    End If
                Else
                    strMessage = "Interferer data must be an Appendix 30B notice"
                End If
            Else
                strMessage = "Interferer data required"
            End If

            Return False

        End Function

        Public Overrides Function Clone() As interfaceLimit

            Return New Appendix30BAnnex3CBandLimit With {.Name = Name, .Description = Description, .blnEnabled = blnEnabled}

        End Function

        Public Overrides Function SortOrder() As Integer
            Return 300
        End Function

    End Class

    ''' <summary>
    ''' Constant C-band limit of -131.4 in a reference bandwidth of 1000, set once in the
    ''' constructor and never changed by this class.
    ''' </summary>
    <Serializable()>
    Public Class Appendix30BAnnex3CBandLimit
        Inherits StandardFixed

        Public Sub New()
            Me.Name = "Appendix 30B Annex 3 C-Band Downlink Limit"
            Me.Description = "Limit applies in the 4500 - 4800 MHz band of a proposed new allotment or assignment under Appendix 30B."
            Me.PFD_ReferenceBandwidth = 1000
            Me.PFD = -131.4 ' Values adjusted at WRC15, subsequently endorsed CR/117 - limit doesn't get removed until 2022
        End Sub

        Public Overrides Function CanApply(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByRef strMessage As String) As Boolean

            ' Without iGroup or its Parent.Parent, no other check runs and the message is
            ' "Interferer data required"; vGroup is not consulted at all.
            If iGroup IsNot Nothing AndAlso iGroup.Parent IsNot Nothing AndAlso iGroup.Parent.Parent IsNot Nothing Then

                If iGroup.Parent.Parent.NotificationReason = FilingData.NoticeData.typNotificationReason.P Then

                    ' 4500000000 to 4800000000 Hz is the 4500–4800 MHz band named in the
                    ' description.
                    Dim fApplicable As New Frequency(4500000000, 4800000000)

                    If iGroup.Freq.IsOverlap(fApplicable) Then
                        strMessage = ""
                        Return True
                    Else
                        strMessage = "Does not apply to interferer frequency range"
                    End If
                Else
                    strMessage = "Interferer data must be an Appendix 30B notice"
                End If
            Else
                strMessage = "Interferer data required"
            End If

            Return False

        End Function

        Public Overrides Function Clone() As interfaceLimit
            Return New Appendix30BAnnex3CBandLimit With {.Name = Me.Name, .Description = Me.Description, .blnEnabled = Me.blnEnabled}
        End Function

        ''' <summary>
        ''' Returns 300; the Ku-band limits return 301.
        ''' </summary>
        Public Overrides Function SortOrder() As Integer
            Return 300
        End Function
    End Class

    ''' <summary>
    ''' Ku-band limit with a PFD of -114, set in the constructor; the Ku-band class below runs the
    ''' same checks with -118.4.
    ''' </summary>
    <Serializable()> _
    Public Class Appendix30BAnnex3KuBandLimitOLD
        Inherits StandardFixed

        Public Sub New()

            Me.Name = "Appendix 30B Annex 3 Ku-Band Downlink Limit"
            Me.Description = "Limit applies in the 10.7 - 11.95 GHz and 11.2 - 11.45 GHz bands of a proposed new allotment or assignment under Appendix 30B."
            Me.PFD_ReferenceBandwidth = 1000
            Me.PFD = -114

        End Sub

        Public Overrides Function CanApply(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByRef strMessage As String) As Boolean

            If iGroup IsNot Nothing AndAlso iGroup.Parent IsNot Nothing AndAlso iGroup.Parent.Parent IsNot Nothing Then

                If iGroup.Parent.Parent.NotificationReason = FilingData.NoticeData.typNotificationReason.P Then

                    ' Both Ku-band ranges are wrapped into one Frequencies set so that a single
                    ' IsOverlap call tests them together.
                    Dim fApplicable As New Frequencies({New Frequency(10700000000, 11950000000), New Frequency(11200000000, 11450000000)}.ToList, False)

                    If iGroup.Freq.IsOverlap(fApplicable) Then
                        strMessage = ""
                        Return True
                    Else
                        strMessage = "Does not apply to interferer frequency range"
                    End If
                Else
                    strMessage = "Interferer data must be an Appendix 30B notice"
                End If
            Else
                strMessage = "Interferer data required"
            End If

            Return False

        End Function

        Public Overrides Function Clone() As interfaceLimit
            Return New Appendix30BAnnex3KuBandLimit With {.Name = Me.Name, .Description = Me.Description, .blnEnabled = Me.blnEnabled}
        End Function

        Public Overrides Function SortOrder() As Integer
            Return 301
        End Function
    End Class


    ''' <summary>
    ''' Constant Ku-band limit used by Appendix30BAnnex3List: -118.4 in a reference bandwidth of
    ''' 1000.
    ''' </summary>
    <Serializable()> _
    Public Class Appendix30BAnnex3KuBandLimit
        Inherits StandardFixed

        Public Sub New()

            Me.Name = "Appendix 30B Annex 3 Ku-Band Downlink Limit"
            Me.Description = "Limit applies in the 10.7 - 11.95 GHz and 11.2 - 11.45 GHz bands of a proposed new allotment or assignment under Appendix 30B."
            Me.PFD_ReferenceBandwidth = 1000
            Me.PFD = -118.4 ' Values adjusted at WRC15, subsequently endorsed CR/117 - limit doesn't get removed until 2022

        End Sub

        Public Overrides Function CanApply(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByRef strMessage As String) As Boolean

            If iGroup IsNot Nothing AndAlso iGroup.Parent IsNot Nothing AndAlso iGroup.Parent.Parent IsNot Nothing Then

                ' Only objects whose NotificationReason is P pass; any other reason yields the
                ' Appendix 30B message even when the frequencies would overlap.
                If iGroup.Parent.Parent.NotificationReason = FilingData.NoticeData.typNotificationReason.P Then

                    ' 10.7–11.95 GHz and 11.2–11.45 GHz expressed in Hz, matching the bands in the
                    ' description.
                    Dim fApplicable As New Frequencies({New Frequency(10700000000, 11950000000), New Frequency(11200000000, 11450000000)}.ToList, False)

                    If iGroup.Freq.IsOverlap(fApplicable) Then
                        strMessage = ""
                        Return True
                    Else
                        strMessage = "Does not apply to interferer frequency range"
                    End If
                Else
                    strMessage = "Interferer data must be an Appendix 30B notice"
                End If
            Else
                strMessage = "Interferer data required"
            End If

            Return False

        End Function

        Public Overrides Function Clone() As interfaceLimit
            Return New Appendix30BAnnex3KuBandLimit With {.Name = Me.Name, .Description = Me.Description, .blnEnabled = Me.blnEnabled}
        End Function

        Public Overrides Function SortOrder() As Integer
            Return 301
        End Function
    End Class


End Namespace
