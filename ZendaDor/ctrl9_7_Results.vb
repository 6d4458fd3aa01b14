' Displays compatibility results in up to six tabs, one per result set, each hosted in its own
' child result control. A caller first uses the status methods (ShowNoItem, ShowNoData,
' ShowLoading, ShowProgress) to show a message panel. It then passes six result dictionaries to
' UpdateData, which rebuilds the tabs and swaps the message panel for them. While loading with a
' cancellation source, the panel button becomes a Cancel button that signals that source. ShowForm
' requests from four of the child controls are re-raised through this control's own ShowForm
' event.
Imports ZendaDor.IFIC_Processing

Public Class ctrl9_7_Results

    Public Event ShowForm As EventHandler(Of ShowFormEventArgs)
    ''' <summary>
    ''' Six result sets, one per tab. Each starts empty and is replaced as a whole by UpdateData,
    ''' never merged.
    ''' </summary>
    Dim dictC As New Dictionary(Of String, ctrlAppendix8ResultByCategory.Appendix8ResultData)
    Dim dictCRes554 As New Dictionary(Of String, ctrlRes554ResultByCategory.Res554ResultData)
    Dim dictR As New Dictionary(Of String, ctrlAppendix8ResultByCategory.Appendix8ResultData)
    Dim dictArc As New Dictionary(Of String, ctrlFreqResultByCategory.FreqResultData)
    Dim dictOpt As New Dictionary(Of String, ctrlAppendix8ResultByCategory.Appendix8ResultData)
    Dim dictFO As New Dictionary(Of String, ctrlFreqResultByCategory.FreqResultData)
    ''' <summary>
    ''' Cancellation source supplied by the caller through ShowLoading(_cs); the Cancel button
    ''' signals it.
    ''' </summary>
    Private cs As Threading.CancellationTokenSource

    ''' <summary>
    ''' Write-only. It pushes the same category to all six child result controls, so every tab works
    ''' on the same category.
    ''' </summary>
    Public WriteOnly Property Category As String
        Set(value As String)
            ctrlAP8C.Category = value
            ctrlAP8R.Category = value
            ctrlAP8Opt.Category = value
            ctrlRes554C.Category = value
            ctrlArc.Category = value
            ctrlFO.Category = value
        End Set
    End Property
    ''' <summary>
    ''' The status states keep Panel1 (message label and progress bars) showing and collapse Panel2
    ''' (the result tabs). The button is hidden because nothing is running that could be cancelled.
    ''' </summary>
    Public Sub ShowNoItem()
        ctrlProgress.Visible = False
        ctrlProgressMarquee.Visible = False
        ctrlProgressMarquee.ProgressStop()
        lblCompatibility.Text = "No item selected."
        btnCompatibilityRefresh.Visible = False
        splitCompatibility.Panel1Collapsed = False
        splitCompatibility.Panel2Collapsed = True
    End Sub
    Public Sub ShowNoData()
        ctrlProgress.Visible = False
        ctrlProgressMarquee.Visible = False
        ctrlProgressMarquee.ProgressStop()
        lblCompatibility.Text = "Double click on an item to show the details for that item."
        btnCompatibilityRefresh.Visible = False
        splitCompatibility.Panel1Collapsed = False
        splitCompatibility.Panel2Collapsed = True
    End Sub
    ''' <summary>
    ''' Loading without a cancellation source, so no progress bar and no Cancel button are shown,
    ''' unlike the overload below.
    ''' </summary>
    Public Sub ShowLoading()
        ctrlProgress.Visible = False
        ctrlProgressMarquee.Visible = False
        ctrlProgressMarquee.ProgressStop()
        lblCompatibility.Text = "Updating data please wait..."
        btnCompatibilityRefresh.Visible = False
        splitCompatibility.Panel1Collapsed = False
        splitCompatibility.Panel2Collapsed = True
    End Sub
    ''' <summary>
    ''' The source is stored before the button is shown, so a click cancels this particular load.
    ''' The button text is set to Cancel each time.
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
    ''' <summary>
    ''' An empty text keeps the current label. A progress of -1 switches to the animated marquee for
    ''' work of unknown length. Any other value shows the determinate bar instead, e.g. 40 stops the
    ''' marquee and sets the bar to 40.
    ''' </summary>
    Public Sub ShowProgress(ByVal intProgress As Integer, ByVal strProgressText As String)
        If strProgressText <> "" Then lblCompatibility.Text = strProgressText
        If intProgress = -1 Then
            ctrlProgressMarquee.Visible = True
            ctrlProgressMarquee.ProgressStart()
            ctrlProgress.Visible = False
        Else
            ctrlProgress.Visible = True
            ctrlProgressMarquee.Visible = False
            ctrlProgressMarquee.ProgressStop()
            ctrlProgress.Value = intProgress
        End If
    End Sub
    ''' <summary>
    ''' Replaces all six result sets with the caller's dictionaries, then rebuilds the tabs. An
    ''' empty dictionary leaves its tab hidden.
    ''' </summary>
    Public Sub UpdateData(ByVal _dictC As Dictionary(Of String, ctrlAppendix8ResultByCategory.Appendix8ResultData), ByVal _dictCRes554 As Dictionary(Of String, ctrlRes554ResultByCategory.Res554ResultData), ByVal _dictR As Dictionary(Of String, ctrlAppendix8ResultByCategory.Appendix8ResultData), ByVal _dictArc As Dictionary(Of String, ctrlFreqResultByCategory.FreqResultData), ByVal _dictOpt As Dictionary(Of String, ctrlAppendix8ResultByCategory.Appendix8ResultData), ByVal _dictFO As Dictionary(Of String, ctrlFreqResultByCategory.FreqResultData))
        dictC = _dictC
        dictCRes554 = _dictCRes554
        dictR = _dictR
        dictArc = _dictArc
        dictOpt = _dictOpt
        dictFO = _dictFO

        DisplayData()

    End Sub
    ''' <summary>
    ''' Raises ShowForm with this control as sender, so handlers see this control rather than the
    ''' child that asked.
    ''' </summary>
    Protected Overridable Sub OnShowForm(ByVal e As ShowFormEventArgs)
        RaiseEvent ShowForm(Me, e)
    End Sub
    Private Sub DisplayData()

        ' All six tabs are removed first and the non-empty ones added back in a fixed order. This
        ' keeps the tab order the same on every refresh, whatever was shown before.
        If tabMain.Contains(tabCausing) Then tabMain.TabPages.Remove(tabCausing)
        If tabMain.Contains(tabReceivingRes554) Then tabMain.TabPages.Remove(tabReceivingRes554)
        If tabMain.Contains(tabReceiving) Then tabMain.TabPages.Remove(tabReceiving)
        If tabMain.Contains(tabArc) Then tabMain.TabPages.Remove(tabArc)
        If tabMain.Contains(tabOptional) Then tabMain.TabPages.Remove(tabOptional)
        If tabMain.Contains(tabFO) Then tabMain.TabPages.Remove(tabFO)

        If dictC.Count > 0 Then
            tabMain.TabPages.Add(tabCausing)
            ctrlAP8C.ShowLoading()
            ctrlAP8C.UpdateData(dictC)
        End If
        If dictCRes554.Count > 0 Then
            tabMain.TabPages.Add(tabReceivingRes554)
            ctrlRes554C.ShowLoading()
            ctrlRes554C.UpdateData(dictCRes554)
        End If

        If dictR.Count > 0 Then
            tabMain.TabPages.Add(tabReceiving)
            ctrlAP8R.ShowLoading()
            ctrlAP8R.UpdateData(dictR)
        End If
        ' The two frequency-result tabs are reset with ShowNoData, rather than ShowLoading, before
        ' their data is passed in.
        If dictArc.Count > 0 Then
            tabMain.TabPages.Add(tabArc)
            ctrlArc.ShowNoData()
            ctrlArc.UpdateData(dictArc)
        End If
        If dictOpt.Count > 0 Then
            tabMain.TabPages.Add(tabOptional)
            ctrlAP8Opt.ShowLoading()
            ctrlAP8Opt.UpdateData(dictOpt)
        End If
        If dictFO.Count > 0 Then
            tabMain.TabPages.Add(tabFO)
            ctrlFO.ShowNoData()
            ctrlFO.UpdateData(dictFO)
        End If

        ' If no result set had entries, fall back to the message panel with "No data found."
        ' Otherwise collapse the message panel and show the tabs.
        If tabMain.TabCount = 0 Then
            ctrlProgress.Visible = False
            ctrlProgressMarquee.Visible = False
            ctrlProgressMarquee.ProgressStop()
            lblCompatibility.Text = "No data found."
            splitCompatibility.Panel1Collapsed = False
            splitCompatibility.Panel2Collapsed = True
            btnCompatibilityRefresh.Visible = False

        Else
            splitCompatibility.Panel2Collapsed = False
            splitCompatibility.Panel1Collapsed = True
        End If

    End Sub

    ''' <summary>
    ''' Forwards ShowForm from four of the child result controls; ctrlArc and ctrlFO are not wired
    ''' to this handler.
    ''' </summary>
    Private Sub ctrlAP8_ShowForm(sender As Object, e As ShowFormEventArgs) Handles ctrlAP8C.ShowForm, ctrlAP8R.ShowForm, ctrlAP8Opt.ShowForm, ctrlRes554C.ShowForm
        OnShowForm(e)
    End Sub

    ''' <summary>
    ''' The button is only shown in the cancellable loading state, where it reads Cancel; a click
    ''' signals the stored source.
    ''' </summary>
    Private Sub btnCompatibilityRefresh_Click(sender As Object, e As EventArgs) Handles btnCompatibilityRefresh.Click
        cs.Cancel()
    End Sub

End Class
