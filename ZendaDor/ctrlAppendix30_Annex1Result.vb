' A WinForms user control that shows one Appendix 30 Annex 1 result, either as a status panel (no
' item, no data, loading, progress) or as a detail panel with a frequency plot and property grid.
' While work runs, callers drive it through the Show methods. When the work finishes, they pass
' the data to UpdateData, which picks the panel and builds the plot. The cancellable ShowLoading
' stores a CancellationTokenSource that the Cancel button later triggers. Output forms from the
' toolbar go back to the host through the ShowForm event.
Imports System.Threading
Imports ITU_Tools.Core.ITU_Excel
Imports ITU_Tools.Core.ITU_Annexes

Public Class ctrlAppendix30_Annex1Result
    Public Event ShowForm As EventHandler(Of IFIC_Processing.ShowFormEventArgs)

    <Serializable()>
    Public Class Appendix30ResultData
        Public freqUp As Frequencies
        Public freqDn As Frequencies
        Public result As Coordination.Appendix30_Annex1.ResultData
        Public Sub New(
            ByVal _freqUp As Frequencies,
            ByVal _freqDn As Frequencies,
            ByVal _result As Coordination.Appendix30_Annex1.ResultData
            )

            freqUp = _freqUp
            freqDn = _freqDn

            result = _result
        End Sub

        Public Function Clone() As Appendix30ResultData
            ' Each member's own Clone is called, so all three members must be set or this throws.
            Return New Appendix30ResultData(freqUp.Clone, freqDn.Clone, result.Clone)
        End Function
    End Class


    Public Data As Appendix30ResultData = Nothing
    Public Sub New()
        InitializeComponent()
    End Sub


    ''' <summary>
    ''' Set only by the cancellable ShowLoading overload, which is also the only method that shows
    ''' the button that uses it.
    ''' </summary>
    Private cs As CancellationTokenSource
    Public Sub ShowNoItem()
        ctrlProgress.Visible = False
        lblCompatibility.Text = "No item selected."
        btnCompatibilityRefresh.Visible = False

        ' Every status method shows panel 1 and hides panel 2; only UpdateData with a result swaps
        ' them.
        splitCompatibility.Panel1Collapsed = False
        splitCompatibility.Panel2Collapsed = True
    End Sub

    Public Sub ShowNoData()
        ctrlProgress.Visible = False
        lblCompatibility.Text = "Double click on an item to show the details for that item."
        btnCompatibilityRefresh.Visible = False

        splitCompatibility.Panel1Collapsed = False
        splitCompatibility.Panel2Collapsed = True
    End Sub

    Public Sub ShowLoading()
        ctrlProgress.Visible = False
        lblCompatibility.Text = "Updating data please wait..."
        btnCompatibilityRefresh.Visible = False

        splitCompatibility.Panel1Collapsed = False
        splitCompatibility.Panel2Collapsed = True
    End Sub

    Public Sub ShowLoading(
        ByVal _cs As CancellationTokenSource
        )

        ' Keeps the caller's source so that pressing the button cancels the caller's own work.
        cs = _cs

        ctrlProgress.Visible = True
        lblCompatibility.Text = "Updating data please wait..."
        btnCompatibilityRefresh.Text = "Cancel"
        btnCompatibilityRefresh.Visible = True

        splitCompatibility.Panel1Collapsed = False
        splitCompatibility.Panel2Collapsed = True
    End Sub

    Public Sub ShowProgress(
        ByVal intProgress As Integer,
        ByVal strProgressText As String
        )

        ' An empty text keeps the current label, so callers can move only the bar; the value must
        ' lie within the bar's Minimum to Maximum range.
        If strProgressText <> "" Then lblCompatibility.Text = strProgressText
        ctrlProgress.Value = intProgress
    End Sub

    Public Sub UpdateData(ByVal _data As Appendix30ResultData)
        ' Data is replaced before the check, so a call with no result also drops any earlier data.
        Data = _data

        If Data Is Nothing OrElse Data.result Is Nothing Then
            ctrlProgress.Visible = False
            lblCompatibility.Text = "No Appendix 30 results found."
            btnCompatibilityRefresh.Visible = False
            splitCompatibility.Panel1Collapsed = False
            splitCompatibility.Panel2Collapsed = True
            Return
        End If

        'Display Data
        DisplayData()

        ' The detail panel is shown only after DisplayData has filled the plot and grid.
        splitCompatibility.Panel1Collapsed = True
        splitCompatibility.Panel2Collapsed = False
    End Sub

    Protected Overridable Sub OnShowForm(e As IFIC_Processing.ShowFormEventArgs)
        RaiseEvent ShowForm(Me, e)
    End Sub

    Private Sub DisplayData()
        ' Clearing first keeps plots from earlier data from piling up.
        freqPlot.Clear()

        If Data IsNot Nothing Then
            'Update Applicable Frequency Range
            Dim lst = New List(Of ctrlFreqPlot.Transponder)
            For Each f As Frequency In Data.freqDn.Data
                lst.Add(New ctrlFreqPlot.Transponder("", f, ITUAPI.GIMS.Direction.Downlink))
            Next

            For Each f As Frequency In Data.freqUp.Data
                lst.Add(New ctrlFreqPlot.Transponder("", f, ITUAPI.GIMS.Direction.Uplink))
            Next

            ' Downlink and uplink entries are merged into one list and ordered by the Transponder
            ' type's own comparison.
            lst.Sort()

            Dim d As New ctrlFreqPlot.Diagram("Frequencies Applicable", lst)
            d.blnShowTitle = False
            freqPlot.AddData(d)

            freqPlot.ResetView()

            'Update Result
            pg.SelectedObject = New frmPFD_Downlink.gResult(Data.result.vGroup, Data.result.iEmiss.Parent, Data.result.Result, Data.result.Limit)
        End If
    End Sub

    ''' <summary>
    ''' One handler serves every toolbar item and dispatches on the sender's type, then its name.
    ''' </summary>
    Private Sub tool_Click(sender As Object, e As EventArgs) Handles toolShowFreq.Click, toolReport.ButtonClick, mnuReportDefault.Click, mnuReportCustom.Click, toolOpenResult.Click
        If TypeOf sender Is ToolStripButton Then
            Select Case DirectCast(sender, ToolStripButton).Name
                Case toolShowFreq.Name
                    splitMain.Panel2Collapsed = Not toolShowFreq.Checked
                Case toolOpenResult.Name
                    Dim objTitle As Object = Nothing
                    ' GenerateOutputForm may return Nothing, and then no form is raised.
                    Dim frm As frmDock = ctrlCoordinationRequirements.GenerateOutputForm(Data.result, objTitle)
                    If frm IsNot Nothing Then OnShowForm(New IFIC_Processing.ShowFormEventArgs(frm, objTitle))
            End Select
        ElseIf TypeOf sender Is ToolStripSplitButton Then
            Select Case DirectCast(sender, ToolStripSplitButton).Name
                Case toolReport.Name
                    ' Clicking the body of the split button re-enters with the default menu item,
                    ' so both run the same report.
                    tool_Click(mnuReportDefault, Nothing)
            End Select
        ElseIf TypeOf sender Is ToolStripMenuItem Then
            Select Case DirectCast(sender, ToolStripMenuItem).Name
                Case mnuReportDefault.Name
                    ctrlCoordinationRequirements.GenerateOutputReportDefault(Me.ParentForm, Data.result)
                Case mnuReportCustom.Name
                    ctrlCoordinationRequirements.GenerateOutputReportCustom(Me.ParentForm, Data.result)
            End Select
        End If
    End Sub

    Private Sub btnCompatibilityRefresh_Click(sender As Object, e As EventArgs) Handles btnCompatibilityRefresh.Click
        ' This only signals the token; the panel stays in its loading state until the caller calls
        ' another Show method or UpdateData.
        cs.Cancel()
    End Sub
End Class
