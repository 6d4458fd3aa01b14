' A user control that shows one Resolution 554 result. ShowNoItem, ShowNoData and both ShowLoading
' overloads show a message in the first split panel and collapse the second, while ShowProgress
' updates that message and the bar. UpdateData stores the result in Data, has DisplayData fill a
' frequency plot and property grid, then swaps to the detail panel. The toolbar handlers read
' Data.result, so they rely on UpdateData having stored a non-null result first. Opened result
' forms are handed to the host through the ShowForm event rather than shown here.
Imports ITUAPI.GIMS
Imports ZendaDor.Coordination

Public Class ctrl9_7_Res554_Results
    Public Event ShowForm As EventHandler(Of IFIC_Processing.ShowFormEventArgs)

    Public Sub ShowNoItem()
        ctrlProgress.Visible = False
        lblCompatibility.Text = "No item selected."
        btnCompatibilityRefresh.Visible = False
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

    Private cs As Threading.CancellationTokenSource
    ''' <summary>
    ''' Keeps the token source so the Cancel button can cancel it later; the parameterless overload
    ''' hides that button and leaves any earlier source in cs.
    ''' </summary>
    Public Sub ShowLoading(ByVal _cs As Threading.CancellationTokenSource)
        cs = _cs
        ctrlProgress.Visible = True
        lblCompatibility.Text = "Updating data please wait..."
        btnCompatibilityRefresh.Text = "Cancel"
        btnCompatibilityRefresh.Visible = True
        splitCompatibility.Panel1Collapsed = False
        splitCompatibility.Panel2Collapsed = True
    End Sub

    Public Sub ShowProgress(ByVal intProgress As Integer, ByVal strProgressText As String)
        ' An empty text keeps the current label message, so only the bar value changes.
        If strProgressText <> "" Then lblCompatibility.Text = strProgressText
        ctrlProgress.Value = intProgress
    End Sub

    <Serializable()>
    Public Class Res554ResultData
        Public freqUp As Frequencies
        Public freqDn As Frequencies
        Public result As Appendix5.Res554Data

        Public Sub New(ByVal _freqUp As Frequencies, ByVal _freqDn As Frequencies, ByVal _result As Appendix5.Res554Data)
            freqUp = _freqUp
            freqDn = _freqDn
            result = _result
        End Sub

        Public Function clone() As Res554ResultData
            Return New Res554ResultData(freqUp.Clone, freqDn.Clone, result.Clone)
        End Function
    End Class

    Public Data As Res554ResultData = Nothing
    Public Sub UpdateData(ByVal _data As Res554ResultData)
        Data = _data

        ' Missing data or a missing result both end here with the message panel shown, so
        ' DisplayData only runs when Data.result is present.
        If Data Is Nothing OrElse Data.result Is Nothing Then
            ctrlProgress.Visible = False
            lblCompatibility.Text = "No Resolution 554 results found."
            btnCompatibilityRefresh.Visible = False
            splitCompatibility.Panel1Collapsed = False
            splitCompatibility.Panel2Collapsed = True
            Return
        End If

        DisplayData()

        ' Collapsing Panel1 only after drawing swaps the message view for the filled detail view.
        splitCompatibility.Panel1Collapsed = True
        splitCompatibility.Panel2Collapsed = False
    End Sub

    Protected Overridable Sub OnShowForm(ByVal e As IFIC_Processing.ShowFormEventArgs)
        RaiseEvent ShowForm(Me, e)
    End Sub

    Private Sub DisplayData()
        freqPlot.Clear()

        If Not Data Is Nothing Then
            Dim lstTrans As New List(Of ctrlFreqPlot.Transponder)

            ' Downlinks are added before uplinks, but the list is sorted afterwards, so plot order
            ' follows the Transponder comparison rather than insertion order.
            For Each f As Frequency In Data.freqDn.Data
                lstTrans.Add(New ctrlFreqPlot.Transponder("", f, Direction.Downlink))
            Next

            For Each f As Frequency In Data.freqUp.Data
                lstTrans.Add(New ctrlFreqPlot.Transponder("", f, Direction.Uplink))
            Next

            lstTrans.Sort()

            Dim diag As New ctrlFreqPlot.Diagram("Frequencies Applicable", lstTrans)
            diag.blnShowTitle = False
            freqPlot.AddData(diag)
            freqPlot.ResetView()

            ' The property grid shows a gResult built from the result's group, the emission's
            ' parent, the result value and the limit.
            pg.SelectedObject = New frmPFD_Downlink.gResult(Data.result.vGroup, Data.result.iEmiss.Parent, Data.result.Result, Data.result.Limit)
        End If
    End Sub

    Private Sub tool_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolShowFreq.Click, toolOpenResult.Click, toolReport.ButtonClick, mnuReportDefault.Click, mnuReportCustom.Click
        If TypeOf sender Is ToolStripButton Then
            Dim strName As String = CType(sender, ToolStripButton).Name

            If strName = toolShowFreq.Name Then
                ' The frequency plot panel is shown exactly when the toggle button is checked.
                splitMain.Panel2Collapsed = Not toolShowFreq.Checked
            ElseIf strName = toolOpenResult.Name Then
                Dim linkObject As Object = Nothing
                ' GenerateOutputForm can fill linkObject, which travels with the form in the event
                ' arguments; a Nothing form raises no event.
                Dim newForm As frmDock = ctrlCoordinationRequirements.GenerateOutputForm(Data.result, linkObject)

                If newForm IsNot Nothing Then
                    OnShowForm(New IFIC_Processing.ShowFormEventArgs(newForm, linkObject))
                End If
            End If
        ElseIf TypeOf sender Is ToolStripSplitButton Then
            Dim strName As String = CType(sender, ToolStripSplitButton).Name

            If strName = toolReport.Name Then
                ' Clicking the main part of the split button runs the default report by
                ' re-entering this handler with the default menu item as sender.
                tool_Click(mnuReportDefault, Nothing)
                Return
            End If
        ElseIf TypeOf sender Is ToolStripMenuItem Then
            Dim strName As String = CType(sender, ToolStripMenuItem).Name

            If strName = mnuReportDefault.Name Then
                ctrlCoordinationRequirements.GenerateOutputReportDefault(Me.ParentForm, Data.result)
            ElseIf strName = mnuReportCustom.Name Then
                ctrlCoordinationRequirements.GenerateOutputReportCustom(Me.ParentForm, Data.result)
            End If
        End If
    End Sub


    Private Sub btnCompatibilityRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCompatibilityRefresh.Click
        ' Cancels the source stored by ShowLoading(_cs), the only call that makes this button
        ' visible with the Cancel text.
        cs.Cancel()
    End Sub
End Class
