' Runs Appendix 8 calculations for a pair of notices, a victim (vNotice) and an interferer
' (iNotice), choosing a coordination provision from their plan IDs and plan codes, and re-raises
' the results and messages of an internal Appendix8 instance as this class's own events. Run
' copies the options onto clsAP8 and then runs the annex 5 check followed by the annex 6 check.
' Each check that applies stores a DataAP30AAnnex1 (case string plus provision) in clsAP8.Tag
' before calling clsAP8.Run. The result handlers read that Tag back and attach it to each
' forwarded result. Results for which Result(6.0) is true are not forwarded.
Namespace Coordination
<Serializable()>
Public Class Appendix30A_Annex1
    ''' <summary>
    ''' Events are NonSerialized, so a deserialized instance starts with no subscribers and callers
    ''' must attach their handlers again.
    ''' </summary>
    <NonSerialized()> Public Event ErrorOccurred As EventHandler(Of InterfaceDataEventArgs)
    <NonSerialized()> Public Event WarningOccurred As EventHandler(Of InterfaceDataEventArgs)
    <NonSerialized()> Public Event MessageOccurred As EventHandler(Of InterfaceDataEventArgs)
    <NonSerialized()> Public Event PerformedCalculation_CaseI_Downlink As EventHandler(Of AP8ResultEventArgs)
    <NonSerialized()> Public Event PerformedCalculation_CaseI_Uplink As EventHandler(Of AP8ResultEventArgs)
    <NonSerialized()> Public Event PerformedCalculation_CaseII As EventHandler(Of AP8ResultEventArgs)

    Public Sub New()
        ' clsAP8 is created here, and again on use if deserialization left it empty. Its events
        ' reach this class through the Handles clauses below.
        clsAP8 = New Appendix8
    End Sub

    ''' <summary>
    ''' These three options are copied onto clsAP8 at the start of every Run, so a change takes
    ''' effect on the next Run and not during one.
    ''' </summary>
    Public Property UsePriority As Boolean = True
    Public Property UseVictimConformityWithRR As Boolean = True
    Public Property UseInterfererConformityWithRR As Boolean = True

    ''' <summary>
    ''' Each flag enables one provision case. When a flag is False, the matching branch builds no
    ''' request and clsAP8.Run is not called for that case.
    ''' </summary>
    Public Property Include411C As Boolean = True
    Public Property Include411D As Boolean = True
    Public Property Include422A As Boolean = True
    Public Property Include422B As Boolean = True

    ''' <summary>
    ''' Set at the start of each Run and passed unchanged to every clsAP8.Run call. Being
    ''' NonSerialized, they hold defaults after deserialization until Run sets them again.
    ''' </summary>
    <NonSerialized()> Private ct As Threading.CancellationToken
    <NonSerialized()> Private objProgress As IProgress(Of ProgressEventArgs)
    ''' <summary>
    ''' WithEvents lets the Handles clauses below follow whichever instance is assigned here. It is
    ''' NonSerialized, so it is Nothing after deserialization, which is why Run and ClearCache
    ''' re-create it.
    ''' </summary>
    <NonSerialized()> Private WithEvents clsAP8 As Appendix8
    ''' <summary>
    ''' Always returns True. Work happens only when both notices are Geo. The annex 5 and annex 6
    ''' conditions need vNotice.PlanID to be AP30_A_R2, AP30A or None respectively, so one call
    ''' starts at most one clsAP8.Run.
    ''' </summary>
    Public Function Run(ByVal vNotice As Data.cNoticeData, ByVal iNotice As Data.cNoticeData, ByVal _objProgress As IProgress(Of ProgressEventArgs), ByVal _ct As Threading.CancellationToken) As Boolean
        objProgress = _objProgress
        ct = _ct
        If clsAP8 Is Nothing Then clsAP8 = New Appendix8
        clsAP8.UsePriority = UsePriority
        clsAP8.UseVictimConformityWithRR = UseVictimConformityWithRR
        clsAP8.UseInterfererConformityWithRR = UseInterfererConformityWithRR

        If vNotice.NoticeType = FilingData.NoticeData.typNoticeType.Geo AndAlso iNotice.NoticeType = FilingData.NoticeData.typNoticeType.Geo Then
            Appendix30A_Annex1_5(vNotice, iNotice)
            Appendix30A_Annex1_6(vNotice, iNotice)
        End If
        Return True
    End Function
    ''' <summary>
    ''' Delegates to clsAP8, creating it first if deserialization left it empty, so this can be
    ''' called before any Run.
    ''' </summary>
    Public Sub ClearCache()
        If clsAP8 Is Nothing Then clsAP8 = New Appendix8
        clsAP8.ClearCache()
    End Sub

    ''' <summary>
    ''' Overridable raisers let a derived class intercept or extend each event before subscribers
    ''' see it.
    ''' </summary>
    Protected Overridable Sub OnErrorOccurred(ByVal e As InterfaceDataEventArgs)
        RaiseEvent ErrorOccurred(Me, e)
    End Sub
    Protected Overridable Sub OnWarningOccurred(ByVal e As InterfaceDataEventArgs)
        RaiseEvent WarningOccurred(Me, e)
    End Sub
    Protected Overridable Sub OnMessageOccurred(ByVal e As InterfaceDataEventArgs)
        RaiseEvent MessageOccurred(Me, e)
    End Sub
    Protected Overridable Sub OnPerformedCalculation_CaseI_Downlink(ByVal e As AP8ResultEventArgs)
        RaiseEvent PerformedCalculation_CaseI_Downlink(Me, e)
    End Sub
    Protected Overridable Sub OnPerformedCalculation_CaseI_Uplink(ByVal e As AP8ResultEventArgs)
        RaiseEvent PerformedCalculation_CaseI_Uplink(Me, e)
    End Sub
    Protected Overridable Sub OnPerformedCalculation_CaseII(ByVal e As AP8ResultEventArgs)
        RaiseEvent PerformedCalculation_CaseII(Me, e)
    End Sub

    ''' <summary>
    ''' Annex 5 has two mirrored directions. If iNotice is AP30A and vNotice is AP30_A_R2, it uses
    ''' 411C. If iNotice is AP30_A_R2 and vNotice is AP30A, the provision depends on
    ''' vNotice.PlanCode. The Geo test repeats Run's guard, so the routine is still guarded if it is
    ''' called on its own.
    ''' </summary>
    Private Sub Appendix30A_Annex1_5(ByVal vNotice As Data.cNoticeData, ByVal iNotice As Data.cNoticeData)
        If vNotice.NoticeType = FilingData.NoticeData.typNoticeType.Geo AndAlso iNotice.NoticeType = FilingData.NoticeData.typNoticeType.Geo Then
            If iNotice.PlanID = FilingData.NoticeData.typPlanID.AP30A AndAlso vNotice.PlanID = FilingData.NoticeData.typPlanID.AP30_A_R2 Then
                'Station AP30A (I) with the earth station of AP30_A_R2 (V)
                If Include411C Then
                    'Run Procedure
                    Dim dataref As New DataAP30AAnnex1("5", New Space_Coordination_Provision(Space_Coordination_Provision.enumSpace_Coordination_Provision.Item33_411C))
                    ' The result handlers read clsAP8.Tag when each result event arrives, so it is
                    ' set before Run to label the results of this request.
                    clsAP8.Tag = dataref
                    clsAP8.Run(New List(Of Data.cNoticeData) From {vNotice}, New List(Of Data.cNoticeData) From {iNotice}, objProgress, ct)
                End If
            ElseIf iNotice.PlanID = FilingData.NoticeData.typPlanID.AP30_A_R2 AndAlso vNotice.PlanID = FilingData.NoticeData.typPlanID.AP30A Then
                'Station AP30_A_R2 (I) with the earth station of AP30A (V)
                Dim sprov As Space_Coordination_Provision = Nothing
                ' Only R13Plan (422A) and R13List (422B) give a provision. For example, a vNotice
                ' with PlanCode R13List while Include422B is False leaves sprov Nothing, and
                ' nothing runs. Any other plan code behaves the same way.
                Select Case vNotice.PlanCode
                    Case FilingData.NoticeExtraData.typPlanCode.R13Plan
                        '422A
                        If Include422A Then
                            sprov = New Space_Coordination_Provision(Space_Coordination_Provision.enumSpace_Coordination_Provision.Item35_422A)
                        End If
                    Case FilingData.NoticeExtraData.typPlanCode.R13List
                        '422B
                        If Include422B Then
                            sprov = New Space_Coordination_Provision(Space_Coordination_Provision.enumSpace_Coordination_Provision.Item36_422B)
                        End If
                End Select
                If sprov IsNot Nothing Then
                    Dim dataref As New DataAP30AAnnex1("5", sprov)
                    clsAP8.Tag = dataref
                    clsAP8.Run(New List(Of Data.cNoticeData) From {vNotice}, New List(Of Data.cNoticeData) From {iNotice}, objProgress, ct)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Annex 6 applies only when iNotice is AP30A, vNotice has PlanID None and Include411D is True.
    ''' The request is labelled case "6" with provision 411D.
    ''' </summary>
    Private Sub Appendix30A_Annex1_6(ByVal vNotice As Data.cNoticeData, ByVal iNotice As Data.cNoticeData)
        If vNotice.NoticeType = FilingData.NoticeData.typNoticeType.Geo AndAlso iNotice.NoticeType = FilingData.NoticeData.typNoticeType.Geo Then
            If iNotice.PlanID = FilingData.NoticeData.typPlanID.AP30A AndAlso vNotice.PlanID = FilingData.NoticeData.typPlanID.None AndAlso Include411D Then
                'Station AP30A (I) with the terrestrial station (V)
                'Run Procedure
                Dim dataref As New DataAP30AAnnex1("6", New Space_Coordination_Provision(Space_Coordination_Provision.enumSpace_Coordination_Provision.Item34_411D))
                clsAP8.Tag = dataref
                clsAP8.Run(New List(Of Data.cNoticeData) From {vNotice}, New List(Of Data.cNoticeData) From {iNotice}, objProgress, ct)
            End If
        End If
    End Sub

    Private Sub clsAP8_ErrorOccurred(sender As Object, e As InterfaceDataEventArgs) Handles clsAP8.ErrorOccurred
        OnErrorOccurred(e)
    End Sub
    Private Sub clsAP8_MessageOccurred(sender As Object, e As InterfaceDataEventArgs) Handles clsAP8.MessageOccurred
        OnMessageOccurred(e)
    End Sub
    Private Sub clsAP8_WarningOccurred(sender As Object, e As InterfaceDataEventArgs) Handles clsAP8.WarningOccurred
        OnWarningOccurred(e)
    End Sub

    ''' <summary>
    ''' Forwards a downlink result only when it is not flagged blnUpperbound and Result(6.0) is
    ''' False. dataref stays Nothing if Tag holds anything other than a DataAP30AAnnex1, and the
    ''' event is still raised in that case.
    ''' </summary>
    Private Sub clsAP8_PerformedCalculation_CaseI_Downlink(ByVal sender As Object, ByVal e As Appendix8.ResultEventArgs) Handles clsAP8.PerformedCalculation_CaseI_Downlink
        If TypeOf (e.Result) Is Appendix8.ResultCaseI_Downlink Then
            With CType(e.Result, Appendix8.ResultCaseI_Downlink)
                If Not .Result.blnUpperbound AndAlso Not .Result(6.0) Then
                    'Run Procedure

                    Dim dataref As DataAP30AAnnex1 = Nothing
                    If TypeOf (clsAP8.Tag) Is DataAP30AAnnex1 Then
                        dataref = clsAP8.Tag
                    End If

                    OnPerformedCalculation_CaseI_Downlink(New AP8ResultEventArgs(CType(e.Result, Appendix8.ResultCaseI_Downlink), dataref))
                End If
            End With
        End If
    End Sub
    ''' <summary>
    ''' Same filter as the downlink handler, applied to uplink results.
    ''' </summary>
    Private Sub clsAP8_PerformedCalculation_CaseI_Uplink(ByVal sender As Object, ByVal e As Appendix8.ResultEventArgs) Handles clsAP8.PerformedCalculation_CaseI_Uplink
        If TypeOf (e.Result) Is Appendix8.ResultCaseI_Uplink Then
            With CType(e.Result, Appendix8.ResultCaseI_Uplink)
                If Not .Result.blnUpperbound AndAlso Not .Result(6.0) Then
                    'Run Procedure

                    Dim dataref As DataAP30AAnnex1 = Nothing
                    If TypeOf (clsAP8.Tag) Is DataAP30AAnnex1 Then
                        dataref = clsAP8.Tag
                    End If

                    OnPerformedCalculation_CaseI_Uplink(New AP8ResultEventArgs(CType(e.Result, Appendix8.ResultCaseI_Uplink), dataref))
                End If
            End With
        End If
    End Sub
    ''' <summary>
    ''' Case II results are filtered only on Result(6.0). No blnUpperbound test applies to them.
    ''' </summary>
    Private Sub clsAP8_PerformedCalculation_CaseII(ByVal sender As Object, ByVal e As Appendix8.ResultEventArgs) Handles clsAP8.PerformedCalculation_CaseII
        If TypeOf (e.Result) Is Appendix8.ResultCaseII Then
            With CType(e.Result, Appendix8.ResultCaseII)
                If Not .Result(6.0) Then
                    'Run Procedure

                    Dim dataref As DataAP30AAnnex1 = Nothing
                    If TypeOf (clsAP8.Tag) Is DataAP30AAnnex1 Then
                        dataref = clsAP8.Tag
                    End If

                    OnPerformedCalculation_CaseII(New AP8ResultEventArgs(CType(e.Result, Appendix8.ResultCaseII), dataref))
                End If
            End With
        End If
    End Sub

    Private Sub clsAP8_PerformedUpperBoundCheck_CaseI_Downlink(ByVal sender As Object, ByVal e As Appendix8.ResultEventArgs) Handles clsAP8.PerformedUpperBoundCheck_CaseI_Downlink
        If TypeOf (e.Result) Is Appendix8.ResultCaseI_Downlink AndAlso CType(e.Result, Appendix8.ResultCaseI_Downlink).Result(6.0) Then
            e.blnSkip = True
        End If
    End Sub
    ''' <summary>
    ''' Uplink counterpart of the downlink upper-bound handler, with the same Result(6.0) test.
    ''' </summary>
    Private Sub clsAP8_PerformedUpperBoundCheck_CaseI_Uplink(ByVal sender As Object, ByVal e As Appendix8.ResultEventArgs) Handles clsAP8.PerformedUpperBoundCheck_CaseI_Uplink
        If TypeOf (e.Result) Is Appendix8.ResultCaseI_Uplink AndAlso CType(e.Result, Appendix8.ResultCaseI_Uplink).Result(6.0) Then
            e.blnSkip = True
        End If
    End Sub


    ''' <summary>
    ''' Carries a forwarded result together with the request data that was in Tag. Data can be
    ''' Nothing when Tag held no DataAP30AAnnex1.
    ''' </summary>
    <Serializable()>
    Public Class AP8ResultEventArgs
        Inherits EventArgs

        Public Property Result() As Appendix8.ResultOutput
        Public Property Data() As DataAP30AAnnex1
        Public Sub New(ByVal _result As Appendix8.ResultOutput, ByVal _data As DataAP30AAnnex1)
            Result = _result
            Me.Data = _data
        End Sub
    End Class

    ''' <summary>
    ''' Labels one Appendix8 request. In this class strCase is "5" or "6", naming the annex check
    ''' that built it. The parameterless constructor leaves both fields Nothing.
    ''' </summary>
    <Serializable()>
    Public Class DataAP30AAnnex1
        Public strCase As String
        Public provision As Space_Coordination_Provision
        Public Sub New()

        End Sub
        Public Sub New(ByVal _strCase As String, _prov As Space_Coordination_Provision)
            Me.strCase = _strCase
            Me.provision = _prov
        End Sub
    End Class
End Class
End Namespace
