Imports System.Threading
Imports ZendaDor.Coordination

''' <summary>C/I analysis between the victim and interferer filings, under the constraints set with toolSettings.</summary>
Public Class frmAnalysis_CI
    Inherits frmAnalysisBase

    ''' <summary>
    ''' Besides the base data, stores the C/I constraints and the result type, so both persist with
    ''' the analysis.
    ''' </summary>
    <Serializable()> Public Class InitObject
        Inherits frmAnalysisBase.InitObjectBase
        ''' <summary>
        ''' Initialised here, so it is never Nothing after either constructor runs.
        ''' </summary>
        Public objConstraints As New Constraints
        ''' <summary>
        ''' Defaults to margin, the same default as the constructor's optional parameter.
        ''' </summary>
        Public resType As Coordination.CI.enumResultType = Coordination.CI.enumResultType.typMargin

        Public Sub New()
        End Sub

        ''' <summary>
        ''' A Nothing _objConstraints keeps the freshly created default Constraints rather than
        ''' clearing the field.
        ''' </summary>
        Public Sub New(ByVal vNotices As List(Of cNoticeData), ByVal iNotices As List(Of cNoticeData), Optional ByVal _objConstraints As Constraints = Nothing, Optional ByVal _resType As Coordination.CI.enumResultType = Coordination.CI.enumResultType.typMargin, Optional ByVal objResults As ctrlAnalysisResults.SaveData = Nothing)
            MyBase.New(vNotices, iNotices, gDataType.CoverI_Victim, gDataType.CoverI_Interferer, objResults)
            If _objConstraints IsNot Nothing Then objConstraints = _objConstraints
            resType = _resType
        End Sub
    End Class

    Public Sub New()
        MyBase.New()
        ' Turns on the shared settings button and labels it for editing constraints.
        toolSettings.Text = "Constraints..."
        toolSettings.Visible = True
    End Sub

    Protected Overrides ReadOnly Property LicenceModule As ModuleStatus
        Get
            Return MODULE_CI
        End Get
    End Property

    Protected Overrides ReadOnly Property DataName As String
        Get
            Return "C/I"
        End Get
    End Property

    Protected Overrides ReadOnly Property VictimType As gDataType
        Get
            Return gDataType.CoverI_Victim
        End Get
    End Property

    Protected Overrides ReadOnly Property InterfererType As gDataType
        Get
            Return gDataType.CoverI_Interferer
        End Get
    End Property

    Protected Overrides Function CreateResults() As ctrlAnalysisResults
        ' The results control for C/I rows.
        Return New ctrlCIResults
    End Function

    Protected Overrides Sub PopulateNotice(ByVal objNotice As FilingData.NoticeData)
        objNotice.PopulateCIData()
    End Sub

    Protected Overrides Sub EditSettings()
        ' objInit must hold this form's InitObject; any other type makes the cast throw.
        Dim obj As InitObject = CType(objInit, InitObject)
        Using frm As New frmCI_Constraints
            ' Allows downlink, uplink and bidirectional conditions together by combining the flags
            ' with Or.
            frm.Initialize("C/I Analysis", obj.objConstraints, Constraint.enumConditionType.Downlink Or Constraint.enumConditionType.Uplink Or Constraint.enumConditionType.BiDirectional)
            ' The constraints are replaced only on OK. Cancelling leaves the previous set
            ' untouched.
            If frm.ShowDialog = DialogResult.OK Then obj.objConstraints = frm.Data
        End Using
    End Sub

    ''' <summary>
    ''' Runs with the constraints and result type stored in the init object. Handlers are attached
    ''' first, so every raised result becomes a row.
    ''' </summary>
    Public Overrides Function Analyse(ByVal vNotices As List(Of cNoticeData), ByVal iNotices As List(Of cNoticeData), ByVal objProgress As IProgress(Of ProgressEventArgs), ByVal ct As CancellationToken) As List(Of ctrlAnalysisResults.Row)
        Dim obj As InitObject = CType(objInit, InitObject)
        Dim rows As New List(Of ctrlAnalysisResults.Row)
        Dim ci As New Coordination.CI
        AddHandler ci.PerformedCalculation_Downlink, Sub(s, e)
                                                         Dim r As Coordination.CI.ResultDownlink = e.Result
                                                         ' The row value and pass flag both come from Margin,
                                                         ' whatever resType was passed to Run. A margin of
                                                         ' exactly 0 passes, while -0.1 fails.
                                                         rows.Add(New ctrlAnalysisResults.Row(r.vEmiss.Parent, r.iEmiss.Parent, r.freq.overlap, r.Result.Margin, r.Result.Margin >= 0))
                                                     End Sub
        AddHandler ci.PerformedCalculation_Uplink, Sub(s, e)
                                                       Dim r As Coordination.CI.ResultUplink = e.Result
                                                       rows.Add(New ctrlAnalysisResults.Row(r.vEmiss.Parent, r.iEmiss.Parent, r.freq.overlap, r.Result.Margin, r.Result.Margin >= 0))
                                                   End Sub
        ' Bidirectional results are reported the same way as the one-way cases.
        AddHandler ci.PerformedCalculation_BI, Sub(s, e)
                                                   Dim r As Coordination.CI.ResultBI = e.Result
                                                   rows.Add(New ctrlAnalysisResults.Row(r.vEmiss.Parent, r.iEmiss.Parent, r.freq.overlap, r.Result.Margin, r.Result.Margin >= 0))
                                               End Sub
        ci.Run(vNotices, iNotices, obj.objConstraints, obj.resType, objProgress, ct)
        Return rows
    End Function
End Class
