' A panel that shows either a status message or a plot of uplink and downlink frequencies. The
' split container switches between the two: Panel1 holds the message label and Panel2 holds the
' plot. Callers set the state through the Show methods, report progress with ShowProgress, and
' finish with UpdateData, which shows the plot or, when given Nothing, a no-results message. The
' ShowLoading overload that takes a cancellation source stores it, so the Cancel button can cancel
' that source.
Imports ITUAPI.GIMS

Public Class ctrlFreqResult
    ' data
    <Serializable()> _
    Public Class FreqResultData
        ' freq
        Public freqUp As Frequencies
        Public freqDn As Frequencies

        Public Sub New(_freqUp As Frequencies, _freqDn As Frequencies)
            freqUp = _freqUp
            freqDn = _freqDn
        End Sub

        Public Function Clone() As FreqResultData
            ' Calls Clone on both frequency sets, so both freqUp and freqDn must be set before
            ' cloning.
            Return New FreqResultData(freqUp.Clone(), freqDn.Clone())
        End Function

    End Class

    Public Data As FreqResultData
    ''' <summary>
    ''' Set only by the ShowLoading overload that takes a source, and read by the button's click
    ''' handler.
    ''' </summary>
    Private cs As Threading.CancellationTokenSource

    ' cover
    Public Sub ShowNoItem()
        ' hide progress
        ctrlProgress.Visible = False
        ' show no selected text
        lblCompatibility.Text = "No item selected."
        ' hide refresh
        btnCompatibilityRefresh.Visible = False
        ' hide graph
        splitCompatibility.Panel1Collapsed = False
        ' Collapsing Panel2 leaves only the message visible. UpdateData reverses both flags to
        ' show the plot.
        splitCompatibility.Panel2Collapsed = True
    End Sub

    Public Sub ShowNoData()
        ' hide progress
        ctrlProgress.Visible = False
        ' show no data text
        lblCompatibility.Text = "Double click on an item to show the details for that item."
        ' hide refresh
        btnCompatibilityRefresh.Visible = False
        ' hide graph
        splitCompatibility.Panel1Collapsed = False
        splitCompatibility.Panel2Collapsed = True
    End Sub

    Public Sub ShowLoading()
        ' hide progress
        ctrlProgress.Visible = False
        ' show loading text
        lblCompatibility.Text = "Updating data please wait..."
        ' hide refresh
        btnCompatibilityRefresh.Visible = False
        ' hide graph
        splitCompatibility.Panel1Collapsed = False
        splitCompatibility.Panel2Collapsed = True
    End Sub

    ''' <summary>
    ''' Cancellable variant: it keeps the source and turns the refresh button into a visible Cancel
    ''' button with a progress bar.
    ''' </summary>
    Public Sub ShowLoading(_cs As Threading.CancellationTokenSource)
        cs = _cs

        ctrlProgress.Visible = True

        lblCompatibility.Text = "Updating data please wait..."

        btnCompatibilityRefresh.Text = "Cancel"
        btnCompatibilityRefresh.Visible = True
        ' hide graph
        splitCompatibility.Panel1Collapsed = False
        splitCompatibility.Panel2Collapsed = True
    End Sub

    ' progress
    Public Sub ShowProgress(intProgress As Integer, strProgressText As String)
        ' Empty text keeps the current message, so callers can update only the progress value.
        If strProgressText <> "" Then
            lblCompatibility.Text = strProgressText
        End If

        ctrlProgress.Value = intProgress
    End Sub

    ' show data
    Public Sub UpdateData(_data As FreqResultData)
        ' update data
        Data = _data

        ' if no data
        If Data Is Nothing Then
            ctrlProgress.Visible = False

            ' show no results text
            lblCompatibility.Text = "No Frequency results found."

            ' hide refresh
            btnCompatibilityRefresh.Visible = False

            ' hide graph
            splitCompatibility.Panel1Collapsed = False
            splitCompatibility.Panel2Collapsed = True

            ' Returns before DisplayData, which reads Data.freqDn and Data.freqUp and needs Data
            ' to be set.
            Return
        End If

        ' change view
        DisplayData()

        ' show graph
        splitCompatibility.Panel1Collapsed = True
        splitCompatibility.Panel2Collapsed = False
    End Sub

    ' draw
    Private Sub DisplayData()
        ' Clears the plot first, so repeated UpdateData calls replace the old diagram instead of
        ' stacking onto it.
        freqPlot.Clear()

        ' add frequency mask
        Dim lstTransponder As New List(Of ctrlFreqPlot.Transponder)

        ' add down
        For Each f As Frequency In Data.freqDn.Data
            lstTransponder.Add(New ctrlFreqPlot.Transponder("", f, Direction.Downlink))
        Next
        ' add up
        For Each f As Frequency In Data.freqUp.Data
            lstTransponder.Add(New ctrlFreqPlot.Transponder("", f, Direction.Uplink))
        Next

        ' sort
        lstTransponder.Sort()

        ' create diagram
        Dim dia As ctrlFreqPlot.Diagram = New ctrlFreqPlot.Diagram("Frequencies Applicable", lstTransponder)
        dia.blnShowTitle = False

        freqPlot.AddData(dia)
        freqPlot.ResetView()
    End Sub

    Private Sub btnCompatibilityRefresh_Click(sender As Object, e As EventArgs) Handles btnCompatibilityRefresh.Click
        ' Cancels the source stored by ShowLoading, which signals the running operation that holds
        ' its token.
        cs.Cancel()
    End Sub
End Class
