Option Strict Off
Option Explicit On

Imports System.Threading
Imports System.Runtime.Serialization

Namespace Coordination
<Serializable()> _
Public Class Appendix30A_Annex4

#Region "Public Events"
    <NonSerialized()> Public Event ErrorOccurred As EventHandler(Of InterfaceDataEventArgs)
    <NonSerialized()> Public Event WarningOccurred As EventHandler(Of InterfaceDataEventArgs)
    <NonSerialized()> Public Event MessageOccurred As EventHandler(Of InterfaceDataEventArgs)

    ''' <summary>
    ''' Carries one Appendix8 result to subscribers; the constructor assigns it through the Result
    ''' property.
    ''' </summary>
    <Serializable()> _
    Public Class AP8ResultEventArgs
        Inherits EventArgs
        Private _Result As Appendix8.ResultOutput
        Public Property Result() As Appendix8.ResultOutput
            Get
                Return _Result
            End Get
            Set(ByVal value As Appendix8.ResultOutput)
                _Result = value
            End Set
        End Property
        Public Sub New(ByVal _result As Appendix8.ResultOutput)
            Me.Result = _result
        End Sub
    End Class


    <NonSerialized()> Public Event PerformedCalculation_CaseI_Downlink As EventHandler(Of AP8ResultEventArgs)
    <NonSerialized()> Public Event PerformedCalculation_CaseI_Uplink As EventHandler(Of AP8ResultEventArgs)
    <NonSerialized()> Public Event PerformedCalculation_CaseII As EventHandler(Of AP8ResultEventArgs)

#End Region

    ''' <summary>
    ''' Defaults to True and is copied onto clsAP8 only at the start of Run, so a change takes
    ''' effect on the next Run.
    ''' </summary>
    Private _UsePriority As Boolean = True
    Public Property UsePriority() As Boolean
        Get
            Return _UsePriority
        End Get
        Set(ByVal value As Boolean)
            _UsePriority = value
        End Set
    End Property

    Private _UseVictimConformityWithRR As Boolean = True
    Public Property UseVictimConformityWithRR() As Boolean
        Get
            Return _UseVictimConformityWithRR
        End Get
        Set(ByVal value As Boolean)
            _UseVictimConformityWithRR = value
        End Set
    End Property


    Private _UseInterfererConformityWithRR As Boolean = True
    Public Property UseInterfererConformityWithRR() As Boolean
        Get
            Return _UseInterfererConformityWithRR
        End Get
        Set(ByVal value As Boolean)
            _UseInterfererConformityWithRR = value
        End Set
    End Property
#Region "Private Members"

    ''' <summary>
    ''' Both fields are replaced on every Run call and are not serialized, so after deserialization
    ''' they hold defaults until Run is called again.
    ''' </summary>
    <NonSerialized()> Dim ct As CancellationToken
    <NonSerialized()> Dim objProgress As IProgress(Of ProgressEventArgs)
    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below attach to whichever instance is assigned
    ''' here.
    ''' </summary>
    <NonSerialized()> Private WithEvents clsAP8 As New Appendix8

    ''' <summary>
    ''' The inner instance is not serialized, so a fresh one is built after deserialization.
    ''' Assigning the WithEvents field reattaches every handler. Nothing from the previous
    ''' instance's state carries over.
    ''' </summary>
    <OnDeserialized()> Private Sub RestoreAP8(ByVal context As StreamingContext)
        clsAP8 = New Appendix8
    End Sub

#End Region


    Public Function Run(ByVal vNotice As Data.cNoticeData, ByVal iNotice As Data.cNoticeData, _
                        ByVal _objProgress As IProgress(Of ProgressEventArgs), ByVal _ct As System.Threading.CancellationToken) As Boolean

        objProgress = _objProgress
        ct = _ct

        clsAP8.UsePriority = Me.UsePriority
        clsAP8.UseVictimConformityWithRR = Me.UseVictimConformityWithRR
        clsAP8.UseInterfererConformityWithRR = Me.UseInterfererConformityWithRR

        ' Example: a victim with FX01 and AP30A against an interferer with FX01 and None is
        ' calculated. The same victim against an interferer with plan AP30A is silently skipped.
        ' Each notice is wrapped in a one-element list for the inner call.
        If vNotice.NoticeType = FilingData.NoticeData.typNoticeType.FX01 AndAlso iNotice.NoticeType = FilingData.NoticeData.typNoticeType.FX01 Then
            If vNotice.PlanID = FilingData.NoticeData.typPlanID.AP30A OrElse vNotice.PlanID = FilingData.NoticeData.typPlanID.AP30_A_R2 Then
                If iNotice.PlanID = FilingData.NoticeData.typPlanID.None Then
                    clsAP8.Run(New List(Of Data.cNoticeData)() From {vNotice}, New List(Of Data.cNoticeData)() From {iNotice}, objProgress, ct)
                End If
            End If
        End If

        ' Returns True on every path, including when the pairing was skipped.
        Return True
    End Function

    ''' <summary>
    ''' Delegates to the inner instance; it has effect only on whatever state clsAP8 currently
    ''' holds.
    ''' </summary>
    Public Sub ClearCache()
        clsAP8.ClearCache()
    End Sub

#Region "Private Methods"

    Protected Overridable Sub OnErrorOccurred(e As InterfaceDataEventArgs)
        RaiseEvent ErrorOccurred(Me, e)
    End Sub
    Protected Overridable Sub OnWarningOccurred(e As InterfaceDataEventArgs)
        RaiseEvent WarningOccurred(Me, e)
    End Sub
    Protected Overridable Sub OnMessageOccurred(e As InterfaceDataEventArgs)
        RaiseEvent MessageOccurred(Me, e)
    End Sub
    Protected Overridable Sub OnPerformedCalculation_CaseI_Downlink(e As AP8ResultEventArgs)
        RaiseEvent PerformedCalculation_CaseI_Downlink(Me, e)
    End Sub
    Protected Overridable Sub OnPerformedCalculation_CaseI_Uplink(e As AP8ResultEventArgs)
        RaiseEvent PerformedCalculation_CaseI_Uplink(Me, e)
    End Sub
    Protected Overridable Sub OnPerformedCalculation_CaseII(e As AP8ResultEventArgs)
        RaiseEvent PerformedCalculation_CaseII(Me, e)
    End Sub

#End Region

#Region "Event for the case when Coordination not achieved"
    ''' <summary>
    ''' Handlers for the inner instance's events; the three below re-raise the same args from this
    ''' object.
    ''' </summary>
    Private Sub clsAP8_ErrorOccurred(ByVal sender As Object, ByVal e As InterfaceDataEventArgs) Handles clsAP8.ErrorOccurred
        OnErrorOccurred(e)
    End Sub
    Private Sub clsAP8_MessageOccurred(ByVal sender As Object, ByVal e As InterfaceDataEventArgs) Handles clsAP8.MessageOccurred
        OnMessageOccurred(e)
    End Sub
    Private Sub clsAP8_WarningOccurred(ByVal sender As Object, ByVal e As InterfaceDataEventArgs) Handles clsAP8.WarningOccurred
        OnWarningOccurred(e)
    End Sub
    ''' <summary>
    ''' Forwards a downlink result only if it is the downlink result type, is not an upper-bound
    ''' result, and has the NoCoordNoAction bit clear. Otherwise the event is dropped without
    ''' notice.
    ''' </summary>
    Private Sub clsAP8_PerformedCalculation_CaseI_Downlink(ByVal sender As Object, ByVal e As Appendix8.ResultEventArgs) Handles clsAP8.PerformedCalculation_CaseI_Downlink
        If TypeOf (e.Result) Is Appendix8.ResultCaseI_Downlink Then
            With CType(e.Result, Appendix8.ResultCaseI_Downlink)
                With .Result
                    ' Upper-bound results are never forwarded through this event.
                    If Not .blnUpperbound Then
                        If Not .Item(Appendix8.ResultData.DegBit.NoCoordNoAction) Then
                            OnPerformedCalculation_CaseI_Downlink(New AP8ResultEventArgs(CType(e.Result, Appendix8.ResultCaseI_Downlink)))
                        End If
                    End If
                End With
            End With
        End If
    End Sub
    Private Sub clsAP8_PerformedCalculation_CaseI_Uplink(ByVal sender As Object, ByVal e As Appendix8.ResultEventArgs) Handles clsAP8.PerformedCalculation_CaseI_Uplink
        If TypeOf (e.Result) Is Appendix8.ResultCaseI_Uplink Then
            With CType(e.Result, Appendix8.ResultCaseI_Uplink)
                With .Result
                    If Not .blnUpperbound Then
                        If Not .Item(Appendix8.ResultData.DegBit.NoCoordNoAction) Then
                            OnPerformedCalculation_CaseI_Uplink(New AP8ResultEventArgs(CType(e.Result, Appendix8.ResultCaseI_Uplink)))
                        End If
                    End If
                End With
            End With
        End If
    End Sub
    Private Sub clsAP8_PerformedCalculation_CaseII(ByVal sender As Object, ByVal e As Appendix8.ResultEventArgs) Handles clsAP8.PerformedCalculation_CaseII
        If TypeOf (e.Result) Is Appendix8.ResultCaseII Then
            With CType(e.Result, Appendix8.ResultCaseII)
                If Not .Result.Item(Appendix8.ResultData.DegBit.NoCoordNoAction) Then
                    OnPerformedCalculation_CaseII(New AP8ResultEventArgs(CType(e.Result, Appendix8.ResultCaseII)))
                End If
            End With
        End If
    End Sub
    ''' <summary>
    ''' Sets blnSkip on the args object the inner instance raised, so it can see the flag after the
    ''' event returns. A cleared bit leaves blnSkip untouched rather than setting it to False.
    ''' </summary>
    Private Sub clsAP8_PerformedUpperBoundCheck_CaseI_Downlink(ByVal sender As Object, ByVal e As Appendix8.ResultEventArgs) Handles clsAP8.PerformedUpperBoundCheck_CaseI_Downlink
        If TypeOf (e.Result) Is Appendix8.ResultCaseI_Downlink Then
            If CType(e.Result, Appendix8.ResultCaseI_Downlink).Result.Item(Appendix8.ResultData.DegBit.NoCoordNoAction) Then
                e.blnSkip = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same rule as the downlink check, applied to uplink results.
    ''' </summary>
    Private Sub clsAP8_PerformedUpperBoundCheck_CaseI_Uplink(ByVal sender As Object, ByVal e As Appendix8.ResultEventArgs) Handles clsAP8.PerformedUpperBoundCheck_CaseI_Uplink
        If TypeOf (e.Result) Is Appendix8.ResultCaseI_Uplink Then
            If CType(e.Result, Appendix8.ResultCaseI_Uplink).Result.Item(Appendix8.ResultData.DegBit.NoCoordNoAction) Then
                e.blnSkip = True
            End If
        End If
    End Sub
#End Region

End Class
End Namespace
