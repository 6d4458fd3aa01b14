' A user control that shows one Appendix 30B Annex 4 result. It switches a split container between
' a message panel (label, progress bar, refresh button) and a result panel that holds a frequency
' plot and a property grid. Callers set the state with ShowNoData, ShowNoItem, ShowLoading and
' ShowProgress, and then pass the finished data to UpdateData. ShowLoading keeps the cancellation
' source that the button later signals. The toolbar handlers work on the stored Data to open a
' result form, which is raised through ShowForm, or to build reports.
Imports System.Threading

Public Class ctrlAppendix30B_Annex4Result
    Public Event ShowForm As EventHandler(Of IFIC_Processing.ShowFormEventArgs)

#Region "Public Functions & Subroutines "
    ''' <summary>
    ''' Collapses the result panel so that only the message panel stays open, and hides the progress
    ''' bar and the button.
    ''' </summary>
    Public Sub ShowNoData()
        ctrlProgress.Visible = False
        lblCompatibility.Text = "Double click on an item to show the details for that item."
        btnCompatibilityRefresh.Visible = False
        splitCompatibility.Panel1Collapsed = False
        splitCompatibility.Panel2Collapsed = True
    End Sub

    Public Sub ShowNoItem()
        ctrlProgress.Visible = False
        lblCompatibility.Text = "No item selected."
        btnCompatibilityRefresh.Visible = False
        splitCompatibility.Panel1Collapsed = False
        splitCompatibility.Panel2Collapsed = True
    End Sub

    ''' <summary>
    ''' Set by ShowLoading. While the button is labelled Cancel, clicking it calls Cancel on this
    ''' source.
    ''' </summary>
    Dim cs As CancellationTokenSource
    Public Sub ShowLoading(_cs As CancellationTokenSource)
        cs = _cs
        ctrlProgress.Visible = True
        lblCompatibility.Text = "Updating data please wait..."
        btnCompatibilityRefresh.Text = "Cancel"
        btnCompatibilityRefresh.Visible = True
        splitCompatibility.Panel1Collapsed = False
        splitCompatibility.Panel2Collapsed = True
    End Sub

    ''' <summary>
    ''' An empty text keeps the current label message, so a caller can move only the bar.
    ''' intProgress goes to the progress control with no range check.
    ''' </summary>
    Public Sub ShowProgress(intProgress As Integer, strProgressText As String)
        If strProgressText <> "" Then
            lblCompatibility.Text = strProgressText
        End If

        ctrlProgress.Value = intProgress
    End Sub

    ''' <summary>
    ''' Serializable holder that pairs the uplink and downlink frequency sets with one result.
    ''' Either frequency set may be Nothing, and DisplayData skips a missing set.
    ''' </summary>
    <Serializable>
    Public Class Appendix30BResultData
        Public freqUp As New Frequencies
        Public freqDn As Frequencies
        Public result As Coordination.Appendix30B_Annex4.ResultOutput

        Public Sub New(_freqUp As Frequencies, _freqDn As Frequencies, _result As Coordination.Appendix30B_Annex4.ResultOutput)
            freqUp = _freqUp
            freqDn = _freqDn
            result = _result
        End Sub

        ''' <summary>
        ''' Deep copy. Each frequency set is cloned only when present, so Nothing stays Nothing. The
        ''' result is cloned with no check, so it must be set before Clone is called.
        ''' </summary>
        Public Function Clone() As Appendix30BResultData
            Dim upFreqs As Frequencies = Nothing
            If Me.freqUp IsNot Nothing Then upFreqs = Me.freqUp.Clone

            Dim dnFreqs As Frequencies = Nothing
            If Me.freqDn IsNot Nothing Then dnFreqs = Me.freqDn.Clone

            Dim str As New Appendix30BResultData(upFreqs, dnFreqs, Me.result.Clone())
            Return str
        End Function
    End Class

    Public Data As Appendix30BResultData
    ''' <summary>
    ''' Data is stored before the check, so the toolbar handlers see whatever was passed, including
    ''' Nothing. A missing data object or result shows the no-results message. Otherwise the result
    ''' panel is filled and shown.
    ''' </summary>
    Public Sub UpdateData(_data As Appendix30BResultData)
        Data = _data

        If Data Is Nothing OrElse Data.result Is Nothing Then
            ctrlProgress.Visible = False
            lblCompatibility.Text = "No Appendix 30B Annex 4 results found."
            btnCompatibilityRefresh.Visible = False
            splitCompatibility.Panel1Collapsed = False
            splitCompatibility.Panel2Collapsed = True

            Return
        End If

        ' The display is filled before the panels swap, so the result panel is complete when it
        ' appears.
        DisplayData()

        '   Show result
        splitCompatibility.Panel1Collapsed = True
        splitCompatibility.Panel2Collapsed = False
    End Sub

    ''' <summary>
    ''' Because raising goes through an overridable method, derived controls can intercept or change
    ''' ShowForm.
    ''' </summary>
    Protected Overridable Sub OnShowForm(e As IFIC_Processing.ShowFormEventArgs)
        RaiseEvent ShowForm(Me, e)
    End Sub
#End Region

#Region "Private Subroutines & functions"
    ''' <summary>
    ''' Clears the plot first, so a later call never leaves transponders from an earlier result.
    ''' </summary>
    Private Sub DisplayData()

        '   Clear the data.
        freqPlot.Clear()

        '   Check
        If Me.Data Is Nothing OrElse TypeOf Me.Data IsNot Appendix30BResultData Then Exit Sub

        '   Show data
        Dim rsltData As Appendix30BResultData = Me.Data

        '   Get applicable frequency
        Dim lstTrx As New List(Of ctrlFreqPlot.Transponder)

        ' Each frequency becomes an unnamed transponder tagged with its direction. Downlink items
        ' are added before uplink items, and then the list is sorted with the default comparison
        ' of Transponder.
        If rsltData.freqDn IsNot Nothing Then
            For Each f As Frequency In rsltData.freqDn.Data
                lstTrx.Add(New ctrlFreqPlot.Transponder("", f, ITUAPI.GIMS.Direction.Downlink))
            Next
        End If

        If rsltData.freqUp IsNot Nothing Then
            For Each f As Frequency In rsltData.freqUp.Data
                lstTrx.Add(New ctrlFreqPlot.Transponder("", f, ITUAPI.GIMS.Direction.Uplink))
            Next
        End If

        lstTrx.Sort()

        Dim d As New ctrlFreqPlot.Diagram("Frequencies Applicable", lstTrx)
        d.blnShowTitle = False

        '   add to graph
        freqPlot.AddData(d)

        '   Show the graph view
        freqPlot.ResetView()

        '   Transfer the values
        Select Case rsltData.result.GetType
            ' Dispatches on the exact runtime type. A result of any other type matches no Case, so
            ' the group title and the grid keep their previous contents.
            Case GetType(ZendaDor.Coordination.Appendix30B_Annex4.ResultDownlink)
                Dim rslt As Coordination.Appendix30B_Annex4.ResultDownlink = DirectCast(rsltData.result, Coordination.Appendix30B_Annex4.ResultDownlink)
                groupResult.Text = "Downlink Appendix30B Annex4 Result"
                ' The downlink and uplink views take the inner result and the overlap in MHz. The
                ' aggregate view instead wraps the whole result in an input-data object.
                pg.SelectedObject = New frmAppendix30B_A4_Downlink.gResult(rslt.Result, rslt.freq.overlap(Frequency.enumType.MHz))

            Case GetType(ZendaDor.Coordination.Appendix30B_Annex4.ResultUplink)
                Dim rslt As Coordination.Appendix30B_Annex4.ResultUplink = DirectCast(rsltData.result, Coordination.Appendix30B_Annex4.ResultUplink)
                groupResult.Text = "Uplink Appendix30B Annex4 Result"
                pg.SelectedObject = New frmAppendix30B_A4_Uplink.gResult(rslt.Result, rslt.freq.overlap(Frequency.enumType.MHz))

            Case GetType(ZendaDor.Coordination.Appendix30B_Annex4.ResultAggregate)
                Dim rslt As Coordination.Appendix30B_Annex4.ResultAggregate = DirectCast(rsltData.result, Coordination.Appendix30B_Annex4.ResultAggregate)
                groupResult.Text = "Aggregate Appendix30B Annex 4 Result"
                pg.SelectedObject = New frmAppendix30B_A4_Aggregate.gResult(New frmAppendix30B_A4_Aggregate.gInputData(rslt))
        End Select

    End Sub

    ''' <summary>
    ''' One handler serves every toolbar item. It branches first on the sender's type and then on
    ''' the item's Name.
    ''' </summary>
    Private Sub tool_Click(sender As Object, e As EventArgs) Handles toolReport.ButtonClick, mnuReportDefault.Click, mnuReportCustom.Click,
                                                                     toolShowFreq.Click,
                                                                     toolOpenResult.Click
        If TypeOf sender Is ToolStripButton Then
            Select Case CType(sender, ToolStripButton).Name
                Case toolShowFreq.Name
                    ' The frequency panel is visible only while the toggle is checked.
                    Me.splitMain.Panel2Collapsed = Not Me.toolShowFreq.Checked

                Case toolOpenResult.Name
                    Dim key As Object = Nothing
                    ' GenerateOutputForm fills key by reference. The form is raised to the host
                    ' only when one was created.
                    Dim objectResult As frmDock = ctrlCoordinationRequirements.GenerateOutputForm(Data.result, key)
                    If objectResult IsNot Nothing Then OnShowForm(New IFIC_Processing.ShowFormEventArgs(objectResult, key))
            End Select
        ElseIf TypeOf sender Is ToolStripSplitButton Then
            Select Case CType(sender, ToolStripSplitButton).Name
                Case toolReport.Name
                    ' Clicking the main part of the split button behaves like the Default report
                    ' menu item.
                    Me.tool_Click(Me.mnuReportDefault, Nothing)
            End Select
        ElseIf TypeOf sender Is ToolStripMenuItem Then
            Select Case CType(sender, ToolStripMenuItem).Name
                Case mnuReportDefault.Name
                    ctrlCoordinationRequirements.GenerateOutputReportDefault(Me.ParentForm, Me.Data.result)
                Case mnuReportCustom.Name
                    ctrlCoordinationRequirements.GenerateOutputReportCustom(Me.ParentForm, Me.Data.result)
            End Select
        End If
    End Sub

    Private Sub btnCompatibilityRefresh_Click(sender As Object, e As EventArgs) Handles btnCompatibilityRefresh.Click
        ' Signals the source that ShowLoading stored, which lets the running update be cancelled.
        cs.Cancel()
    End Sub
#End Region
End Class
