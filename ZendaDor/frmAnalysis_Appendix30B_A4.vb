Imports System.Threading
Imports ZendaDor.Coordination

''' <summary>Appendix 30B Annex 4 analysis between the victim and interferer filings.</summary>
Public Class frmAnalysis_Appendix30B_A4
    Inherits frmAnalysisBase

    ''' <summary>
    ''' Ties the base init data to the Annex 4 victim and interferer types. It adds no fields of its
    ''' own, so everything it carries is held by InitObjectBase.
    ''' </summary>
    <Serializable()> Public Class InitObject
        Inherits frmAnalysisBase.InitObjectBase

        Public Sub New()
        End Sub

        Public Sub New(ByVal vNotices As List(Of cNoticeData), ByVal iNotices As List(Of cNoticeData), ByVal objResults As ctrlAnalysisResults.SaveData)
            ' These two types must stay the same as VictimType and InterfererType below, or the
            ' stored init data and the form would name different data sets.
            MyBase.New(vNotices, iNotices, gDataType.Appendix30B_Annex4_Victim, gDataType.Appendix30B_Annex4_Interferer, objResults)
        End Sub
    End Class

    Protected Overrides ReadOnly Property LicenceModule As ModuleStatus
        Get
            Return MODULE_AP30B_A4
        End Get
    End Property

    Protected Overrides ReadOnly Property DataName As String
        Get
            Return "Appendix 30B Annex 4"
        End Get
    End Property

    ''' <summary>
    ''' Matches the victim type passed in InitObject; change both together.
    ''' </summary>
    Protected Overrides ReadOnly Property VictimType As gDataType
        Get
            Return gDataType.Appendix30B_Annex4_Victim
        End Get
    End Property

    Protected Overrides ReadOnly Property InterfererType As gDataType
        Get
            Return gDataType.Appendix30B_Annex4_Interferer
        End Get
    End Property

    Protected Overrides Function CreateResults() As ctrlAnalysisResults
        ' Each analysis form supplies its own results control; this one shows Annex 4 rows.
        Return New ctrlAppendix30B_A4Results
    End Function

    Protected Overrides Sub PopulateNotice(ByVal objNotice As FilingData.NoticeData)
        ' Fills the notice with its Annex 4 data.
        objNotice.PopulateAppendix30B_Annex4Data()
    End Sub

    ''' <summary>
    ''' Results are gathered through event handlers, not a return value. The lambdas capture rows,
    ''' and all three handlers must be attached before Run is called or their results are lost. Rows
    ''' appear in the order Run raises the events.
    ''' </summary>
    Public Overrides Function Analyse(ByVal vNotices As List(Of cNoticeData), ByVal iNotices As List(Of cNoticeData), ByVal objProgress As IProgress(Of ProgressEventArgs), ByVal ct As CancellationToken) As List(Of ctrlAnalysisResults.Row)
        Dim rows As New List(Of ctrlAnalysisResults.Row)
        Dim ap30b As New Appendix30B_Annex4
        AddHandler ap30b.PerformedCalculation_Downlink, Sub(s, e)
                                                            Dim r As Appendix30B_Annex4.ResultDownlink = e.Result
                                                            ' One row per downlink pair. The overlap label shows
                                                            ' the shared frequencies; degradation and pass come
                                                            ' straight from the result.
                                                            rows.Add(New ctrlAnalysisResults.Row(r.vEmiss.Parent, r.iEmiss.Parent, r.freq.overlap, e.Result.Degradation, e.Result.Pass))
                                                        End Sub
        AddHandler ap30b.PerformedCalculation_Uplink, Sub(s, e)
                                                          Dim r As Appendix30B_Annex4.ResultUplink = e.Result
                                                          rows.Add(New ctrlAnalysisResults.Row(r.vEmiss.Parent, r.iEmiss.Parent, r.freq.overlap, e.Result.Degradation, e.Result.Pass))
                                                      End Sub
        ' Aggregate rows use the label "Aggregate" in place of a frequency overlap. The victim and
        ' interferer are taken from the downlink part when present, otherwise from the uplink
        ' part. When both parts are Nothing, no row is added.
        AddHandler ap30b.PerformedCalculation_Aggregate, Sub(s, e)
                                                             Dim r As Appendix30B_Annex4.ResultAggregate = e.Result
                                                             If r.objDown IsNot Nothing Then
                                                                 rows.Add(New ctrlAnalysisResults.Row(r.objDown.vEmiss.Parent, r.objDown.iEmiss.Parent, "Aggregate", e.Result.Degradation, e.Result.Pass))
                                                             ElseIf r.objUp IsNot Nothing Then
                                                                 rows.Add(New ctrlAnalysisResults.Row(r.objUp.vEmiss.Parent, r.objUp.iEmiss.Parent, "Aggregate", e.Result.Degradation, e.Result.Pass))
                                                             End If
                                                         End Sub
        ' The returned list holds whatever the handlers have added by the time Run returns.
        ap30b.Run(vNotices, iNotices, objProgress, ct)
        Return rows
    End Function
End Class
