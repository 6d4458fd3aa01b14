' The control shows one Appendix 30 Annex 4 result, either as a status panel (label, progress bar
' and a button) or as a detail panel (frequency plot and property grid). Callers set the status
' with ShowNoItem, ShowNoData, ShowLoading and ShowProgress, then pass data to UpdateData, which
' either goes back to the status panel or calls DisplayData and switches to the detail panel. The
' cancellation source given to ShowLoading is kept so that the button, relabelled Cancel, can stop
' the running work. Toolbar clicks use the stored Data to open a result form, which is passed to
' the host through ShowForm, or to build reports.
Imports ITU.GIMS.GSO.BLL
Imports ITUAPI.GIMS
Imports ITU.GIMS.GSO.Model

Public Class ctrlAppendix30_Annex4Result

    <Serializable()> _
    Class Appendix30ResultData
        Public freqUp As Frequencies
        Public freqDn As Frequencies
        Public result As Coordination.Appendix30_Annex4.ResultData
        Public Sub New(ByVal _freqUp As Frequencies, ByVal _freqDn As Frequencies, ByVal _result As Coordination.Appendix30_Annex4.ResultData)
            freqUp = _freqUp
            freqDn = _freqDn
            result = _result
        End Sub
        ''' <summary>
        ''' Builds a new holder from each part's own Clone, so any part that is Nothing throws here.
        ''' </summary>
        Public Function Clone() As Appendix30ResultData
            Return New Appendix30ResultData(freqUp.Clone, freqDn.Clone, _
                                            result.Clone)
        End Function
    End Class
    Public Event ShowForm As EventHandler(Of IFIC_Processing.ShowFormEventArgs)
    Public Data As Appendix30ResultData = Nothing

    ''' <summary>
    ''' Set only by the ShowLoading overload that takes a source; every other state hides the button
    ''' whose click cancels it.
    ''' </summary>
    Private cs As System.Threading.CancellationTokenSource

    Public Sub ShowNoItem() 'NO ITEM SELECTED
        ctrlProgress.Visible = False
        lblCompatibility.Text = "No item selected."
        btnCompatibilityRefresh.Visible = False
        splitCompatibility.Panel1Collapsed = False
        splitCompatibility.Panel2Collapsed = True
    End Sub
    Public Sub ShowNoData() 'NO DATA
        ctrlProgress.Visible = False
        lblCompatibility.Text = "Double click on an item to show the details for that item."
        btnCompatibilityRefresh.Visible = False
        splitCompatibility.Panel1Collapsed = False
        splitCompatibility.Panel2Collapsed = True
    End Sub
    ''' <summary>
    ''' With no source to cancel, both the progress bar and the button stay hidden.
    ''' </summary>
    Public Sub ShowLoading() 'LOADING
        ctrlProgress.Visible = False
        lblCompatibility.Text = "Updating data please wait..."
        btnCompatibilityRefresh.Visible = False
        splitCompatibility.Panel1Collapsed = False
        splitCompatibility.Panel2Collapsed = True
    End Sub
    Public Sub ShowLoading(ByVal _cs As System.Threading.CancellationTokenSource)
        cs = _cs
        ctrlProgress.Visible = True
        lblCompatibility.Text = "Updating data please wait..."
        btnCompatibilityRefresh.Text = "Cancel"
        btnCompatibilityRefresh.Visible = True
        splitCompatibility.Panel1Collapsed = False
        splitCompatibility.Panel2Collapsed = True
    End Sub
    Public Sub ShowProgress(ByVal intProgress As Integer, ByVal strProgressText As String)
        ' An empty text keeps the current message, so callers can update only the bar.
        If strProgressText <> "" Then
            Me.lblCompatibility.Text = strProgressText
        End If
        ctrlProgress.Value = intProgress
    End Sub
    Public Sub UpdateData(ByVal _data As Appendix30ResultData)
        Data = _data
        ' A holder without a result is treated the same as no holder at all.
        If Data Is Nothing OrElse Data.result Is Nothing Then
            ctrlProgress.Visible = False
            lblCompatibility.Text = "No Appendix 30 results found."
            btnCompatibilityRefresh.Visible = False
            splitCompatibility.Panel1Collapsed = False
            splitCompatibility.Panel2Collapsed = True
        Else
            ' The plot and grid are filled before the detail panel is shown.
            DisplayData()
            splitCompatibility.Panel1Collapsed = True
            splitCompatibility.Panel2Collapsed = False
        End If
    End Sub

    Protected Overridable Sub OnShowForm(ByVal e As IFIC_Processing.ShowFormEventArgs)
        RaiseEvent ShowForm(Me, e)
    End Sub

    Private Sub DisplayData()
        Me.freqPlot.Clear()
        If Not Data Is Nothing Then
            Dim lstCurPlot As New List(Of ctrlFreqPlot.Transponder)
            ' Both directions go into one list, each tagged by direction, and the single Sort
            ' orders them together in one diagram.
            For Each f As Frequency In Data.freqDn.Data 'downlink
                lstCurPlot.Add(New ctrlFreqPlot.Transponder("", f, Direction.DownLink))
            Next
            For Each f As Frequency In Data.freqUp.Data 'uplink
                lstCurPlot.Add(New ctrlFreqPlot.Transponder("", f, Direction.UpLink))
            Next
            lstCurPlot.Sort()
            Dim dgCur As New ctrlFreqPlot.Diagram("Frequencies Applicable", lstCurPlot)
            dgCur.blnShowTitle = False
            Me.freqPlot.AddData(dgCur)
            Me.freqPlot.ResetView()

            ' The property grid shows the result's group, the parent of its emission, the computed
            ' value and the limit.
            Me.pg.SelectedObject = New frmPFD_Downlink.gResult(Data.result.vGroup, Data.result.iEmiss.Parent, Data.result.Result, Data.result.Limit)


        End If
    End Sub

    ''' <summary>
    ''' One handler serves every tool; it branches first on the sender's type and then on its name.
    ''' </summary>
    Private Sub tool_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuReportCustom.Click, mnuReportDefault.Click, toolOpenResult.Click, toolReport.ButtonClick, toolShowFreq.Click
        If TypeOf sender Is ToolStripButton Then
            Select Case CType(sender, ToolStripButton).Name
                Case Me.toolShowFreq.Name
                    Me.splitMain.Panel2Collapsed = Not Me.toolShowFreq.Checked
                Case Me.toolOpenResult.Name
                    Dim link As Object = Nothing
                    ' Data.result is used without a check, so these actions need UpdateData to
                    ' have received real data first.
                    Dim form As frmDock = ctrlCoordinationRequirements.GenerateOutputForm(Data.result, link)
                    If Not form Is Nothing Then
                        OnShowForm(New IFIC_Processing.ShowFormEventArgs(form, link))
                    End If
            End Select
        ElseIf TypeOf sender Is ToolStripSplitButton Then
            Select Case CType(sender, ToolStripSplitButton).Name
                Case Me.toolReport.Name
                    ' Clicking the main part of the split button re-enters this handler as the
                    ' default report item.
                    Me.tool_Click(Me.mnuReportDefault, Nothing)
            End Select
        ElseIf TypeOf sender Is ToolStripMenuItem Then
            Select Case CType(sender, ToolStripMenuItem).Name
                Case Me.mnuReportDefault.Name
                    ctrlCoordinationRequirements.GenerateOutputReportDefault(Me.ParentForm, Data.result)
                Case Me.mnuReportCustom.Name
                    ctrlCoordinationRequirements.GenerateOutputReportCustom(Me.ParentForm, Data.result)
            End Select
        End If
    End Sub

    Private Sub btnCompatibilityRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCompatibilityRefresh.Click
        ' cs stays Nothing until ShowLoading has been called with a source.
        cs.Cancel()
    End Sub
End Class
