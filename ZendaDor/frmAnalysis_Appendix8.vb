Imports System.Threading
Imports ZendaDor.Coordination

''' <summary>Appendix 8 (ΔT/T) analysis between the victim and interferer filings.</summary>
Public Class frmAnalysis_Appendix8
    Inherits frmAnalysisBase

    ''' <summary>
    ''' Ties the base init data to the Appendix 8 victim and interferer types. No extra settings are
    ''' stored.
    ''' </summary>
    <Serializable()> Public Class InitObject
        Inherits frmAnalysisBase.InitObjectBase

        Public Sub New()
        End Sub

        Public Sub New(ByVal vNotices As List(Of cNoticeData), ByVal iNotices As List(Of cNoticeData), ByVal objResults As ctrlAnalysisResults.SaveData)
            ' These must match VictimType and InterfererType below.
            MyBase.New(vNotices, iNotices, gDataType.Appendix8_Victim, gDataType.Appendix8_Interferer, objResults)
        End Sub
    End Class

    Protected Overrides ReadOnly Property LicenceModule As ModuleStatus
        Get
            Return MODULE_AP8
        End Get
    End Property

    Protected Overrides ReadOnly Property DataName As String
        Get
            Return "Appendix 8"
        End Get
    End Property

    Protected Overrides ReadOnly Property VictimType As gDataType
        Get
            Return gDataType.Appendix8_Victim
        End Get
    End Property

    Protected Overrides ReadOnly Property InterfererType As gDataType
        Get
            Return gDataType.Appendix8_Interferer
        End Get
    End Property

    Protected Overrides Function CreateResults() As ctrlAnalysisResults
        ' The results control for the ΔT/T rows.
        Return New ctrlAppendix8Results
    End Function

    Protected Overrides Sub PopulateNotice(ByVal objNotice As FilingData.NoticeData)
        objNotice.PopulateAppendix8Data()
    End Sub

    ''' <summary>
    ''' Five handlers feed one list. Each must be attached before Run, since rows come only from the
    ''' raised events. Every row's value is ΔT/T, and its pass flag is taken from the result rather
    ''' than worked out here.
    ''' </summary>
    Public Overrides Function Analyse(ByVal vNotices As List(Of cNoticeData), ByVal iNotices As List(Of cNoticeData), ByVal objProgress As IProgress(Of ProgressEventArgs), ByVal ct As CancellationToken) As List(Of ctrlAnalysisResults.Row)
        Dim rows As New List(Of ctrlAnalysisResults.Row)
        Dim ap8 As New Appendix8
        AddHandler ap8.PerformedCalculation_CaseI_Downlink, Sub(s, e)
                                                                  Dim r As Appendix8.ResultCaseI_Downlink = e.Result
                                                                  rows.Add(New ctrlAnalysisResults.Row(r.vES.Parent, r.iEmiss.Parent, r.freq.overlap, e.Result.DeltaToverT, r.Pass))
                                                              End Sub
        AddHandler ap8.PerformedCalculation_CaseI_Uplink, Sub(s, e)
                                                                Dim r As Appendix8.ResultCaseI_Uplink = e.Result
                                                                rows.Add(New ctrlAnalysisResults.Row(r.vGroup, r.iEmiss.Parent, r.freq.overlap, e.Result.DeltaToverT, r.Pass))
                                                            End Sub
        AddHandler ap8.PerformedCalculation_CaseII, Sub(s, e)
                                                          Dim r As Appendix8.ResultCaseII = e.Result
                                                          ' Case II also reports against the victim group
                                                          ' directly.
                                                          rows.Add(New ctrlAnalysisResults.Row(r.vGroup, r.iEmiss.Parent, r.freq.overlap, e.Result.DeltaToverT, r.Pass))
                                                      End Sub
        ' With NGMA data only the overall results are raised.
        AddHandler ap8.PerformedCalculation_CaseI_Overall, Sub(s, e)
                                                                 ' Prefers the downlink part and falls back to the
                                                                 ' uplink part. The frequency overlap comes from
                                                                 ' whichever part is used, so the row keeps a real
                                                                 ' frequency label. When both parts are Nothing, no
                                                                 ' row is added.
                                                                 Dim r As Appendix8.ResultOverall_CaseI = e.Result
                                                                 If r.objDown IsNot Nothing Then
                                                                     rows.Add(New ctrlAnalysisResults.Row(r.objDown.vES.Parent, r.objDown.iEmiss.Parent, r.objDown.freq.overlap, e.Result.DeltaToverT, r.Pass))
                                                                 ElseIf r.objUp IsNot Nothing Then
                                                                     rows.Add(New ctrlAnalysisResults.Row(r.objUp.vGroup, r.objUp.iEmiss.Parent, r.objUp.freq.overlap, e.Result.DeltaToverT, r.Pass))
                                                                 End If
                                                             End Sub
        AddHandler ap8.PerformedCalculation_CaseII_Overall, Sub(s, e)
                                                                  Dim r As Appendix8.ResultOverall_CaseII = e.Result
                                                                  ' r.obj is read with no Nothing check, so every Case
                                                                  ' II overall event must carry it.
                                                                  rows.Add(New ctrlAnalysisResults.Row(r.obj.vGroup, r.obj.iEmiss.Parent, r.obj.freq.overlap, e.Result.DeltaToverT, r.Pass))
                                                              End Sub
        ' Rows holds what the handlers added by the time Run returns.
        ap8.Run(vNotices, iNotices, objProgress, ct)
        Return rows
    End Function
End Class
