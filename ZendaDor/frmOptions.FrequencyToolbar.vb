' Handles the options form's frequency-band editing and import, and runs three background database
' updates with progress and cancellation. The band handlers either edit lvFreq rows directly and
' then refresh with UpdateFreqData and UpdateFreqPlot, or replace Options.FreqBands and redraw
' through DisplayFreqBandData. Each update button follows the same path. It disables itself, keeps
' a new CancellationTokenSource in a form field, and runs UpdateDatabase on the thread pool,
' writing into a temp file. On success it copies that file over the database path, and its Finally
' block tears everything down. The shared blnClose flag makes the cancellation and cleanup code
' skip control updates while the form is closing.
Partial Public Class frmOptions
    Inherits frmDock

    ''' <summary>
    ''' One handler serves all three toolbar buttons and picks a branch by comparing the sender's
    ''' Name with each button's Name. The refresh calls at the end run after every branch, even when
    ''' a dialog was cancelled.
    ''' </summary>
    Private Sub toolFreq_Click(sender As Object, e As System.EventArgs) Handles toolFreqAdd.Click, toolFreqEdit.Click, toolFreqRemove.Click

        'add new freq band
        Select Case CType(sender, ToolStripButton).Name
            Case toolFreqAdd.Name

                Using frm As New frmInputFrequencyBand

                    ' The dialog starts from an empty Band, and a row is added only when the user
                    ' confirms with OK.
                    frm.Initialize("Add User Defined Frequency Band", New FrequencyBands.Band)
                    If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
                        lvFreq.Items.Add(CreateFreqListViewItem(frm.Data))
                    End If

                End Using

            ' Relies on a selected row and removes only the first selected one.
            Case toolFreqRemove.Name

                'remove selected freq band
                lvFreq.SelectedItems(0).Remove()

            Case toolFreqEdit.Name

                'edit freq band
                If TypeOf lvFreq.SelectedItems(0).Tag Is FrequencyBands.Band Then

                    Using frm As New frmInputFrequencyBand

                        Dim objBand As FrequencyBands.Band = CType(lvFreq.SelectedItems(0).Tag, FrequencyBands.Band)

                        frm.Initialize("Edit User Defined Frequency Band", objBand)
                        If frm.ShowDialog = Windows.Forms.DialogResult.OK Then

                            ' Each column's Text and its SubItem Tag are given the same value so
                            ' that the two stay in step.
                            Dim objItem As ListViewItem = lvFreq.SelectedItems(0)
                            objItem.Tag = frm.Data
                            objItem.SubItems(0).Text = frm.Data.Name
                            objItem.SubItems(0).Tag = New ctrlListViewExtended.SubItem(frm.Data.Name, frm.Data.Name)
                            ' The start frequency is divided by one million and rounded to two
                            ' decimals, so 1234567890 becomes 1234.57.
                            Dim strStart As String = Math.Round(frm.Data.startFreq / 1000000, 2).ToString
                            objItem.SubItems(1).Text = strStart
                            objItem.SubItems(1).Tag = New ctrlListViewExtended.SubItem(strStart, strStart)
                            Dim strStop As String = Math.Round(frm.Data.stopFreq / 1000000, 2).ToString
                            objItem.SubItems(2).Text = strStop
                            objItem.SubItems(2).Tag = New ctrlListViewExtended.SubItem(strStop, strStop)

                        End If

                    End Using

                End If

        End Select

        UpdateFreqData()
        UpdateFreqPlot()

    End Sub
    ''' <summary>
    ''' Both import menu items share this handler, and the sender's Name selects the branch.
    ''' </summary>
    Private Sub mnuFreqImport_Click(sender As Object, e As System.EventArgs) Handles mnuFreqImportDefault.Click, mnuFreqImportText.Click

        'import freq bands

        Select Case CType(sender, ToolStripMenuItem).Name

            Case mnuFreqImportDefault.Name

                ' Replaces the whole band set with the defaults, then redraws the list from it.
                Options.FreqBands = Options.DefaultFreqBands
                DisplayFreqBandData()

            Case mnuFreqImportText.Name

                'select file
                Dim strFileName As String = ""
                ' Continues only when the file dialog helper returns True.
                If OpenFileDialog(strFileName, Nothing, "Frequency Band Data", "Frequency Band Data (*.txt)|*.txt") Then

                    Dim objBands As New FrequencyBands
                    ' A read failure is reported here and execution then falls through. If the
                    ' failed read left Bands empty or Nothing, the second message below is also
                    ' shown.
                    Try
                        objBands.ImportFromFile(strFileName)
                    Catch ex As Exception
                        'error reading file
                        MessageBox(Me, "mnuFreqImport_Click.mnuFreqImportText.Error", "Error Importing Frequency Bands", frmMessage.enumMessage.typError, "The following error occurred attempting to import the frequency bands: '" & ex.Message & "'", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                    End Try

                    ' Exit Sub leaves Options.FreqBands as it was, so an empty or unreadable file
                    ' never wipes the current bands.
                    If objBands.Bands Is Nothing OrElse objBands.Bands.Count = 0 Then
                        'none found
                        MessageBox(Me, "mnuFreqImport_Click.mnuFreqImportText.NoBands", "Error Importing Frequency Bands", frmMessage.enumMessage.typError, "No frequency band data was found in the file specified.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                        Exit Sub
                    End If

                    Options.FreqBands = objBands
                    DisplayFreqBandData()

                End If

        End Select

    End Sub

    ''' <summary>
    ''' Updates the SNL Part-B database. The worker returns two IFIC numbers, and the message shown
    ''' depends on how they compare.
    ''' </summary>
    Private Async Sub btnUpdateSNLB_Click(sender As Object, e As System.EventArgs) Handles btnUpdateSNLB.Click
        btnUpdateSNLB.Enabled = False : lblSNLBFinished.Visible = False
        ' Each run gets its own token source, and the disabled button stops a second run from
        ' starting while this one is active.
        csSNLB = New Threading.CancellationTokenSource
        Dim p As New Progress(Of Database.UpdateDatabaseProgress)
        AddHandler p.ProgressChanged, AddressOf SNLB_ProgressChanged
        Dim dtStart As Date = Now
        ' The update is written into a temp file and copied over the real database only on the
        ' success path, so a failed or cancelled run leaves the existing file untouched.
        Dim fiTempFile = FileOperations.ConstructTempFileName("snlpartc", "mdb")
        Try
            ' Task.Run keeps the UI responsive. Await resumes on the UI thread, and the Progress
            ' object, created on that thread, raises ProgressChanged there too.
            Dim Data = Await Task.Run(Function() DB_SNLB.UpdateDatabase(p, csSNLB, fiTempFile))
            ' A first value above the second means nothing new. For example, (1001, 1000) reports
            ' "no new IFICs, updated to IFIC 1000", (1001, 1001) reports one IFIC added, and
            ' (1001, 1003) reports a range.
            If Data.Item1 > Data.Item2 Then
                'no updates - copy temp db to proper location
                fiTempFile.CopyTo(DB_SNLB.objPath.FullName, True)
                ' Elapsed time is the tick difference between now and dtStart.
                lblSNLBFinished.Text = "Completed, no new IFICs found. Updated to IFIC " & Data.Item2.ToString & ", time taken: " & TimeSpanToString(New TimeSpan(Now.Ticks - dtStart.Ticks))
            Else
                'copy temp db to proper location
                fiTempFile.CopyTo(DB_SNLB.objPath.FullName, True)
                If Data.Item1 = Data.Item2 Then
                    lblSNLBFinished.Text = "Completed. Added IFIC" & Data.Item1.ToString & ", time taken: " & TimeSpanToString(New TimeSpan(Now.Ticks - dtStart.Ticks))
                Else
                    lblSNLBFinished.Text = "Completed. Added IFIC" & Data.Item1.ToString & " to IFIC" & Data.Item2.ToString & ", time taken: " & TimeSpanToString(New TimeSpan(Now.Ticks - dtStart.Ticks))
                End If
            End If
            lblSNLBFinished.Visible = True
            ' The caption reflects whether the database file exists after the copy.
            If DB_SNLB.Exists Then btnUpdateSNLB.Text = "Update SNL Part-B Database" Else btnUpdateSNLB.Text = "Create SNL Part-B Database"
        Catch ex As ErrorHandling.HandledError
            ' Only codes 1, 3 and 4 expose the support button. Its Tag carries a (title, body)
            ' pair built from the error message and data.
            Select Case ex.intCode

                Case 1, 3, 4

                    'add support button

                    btnSNLBSupport.Tag = New Tuple(Of String, String)("ZendaDor Support Request", ex.strMessage & vbCrLf & "Data: " & ex.objData.ToString)
                    btnSNLBSupport.Visible = True

            End Select
            lblSNLBFinished.Visible = True : lblSNLBFinished.Text = ex.strMessage
        Catch ex As OperationCanceledException
            ' While the form is closing, the cancellation is swallowed without touching any
            ' controls.
            If Not blnClose Then
                ' A cancellation that this token did not request is reported as a network timeout
                ' rather than as a user cancel.
                If csSNLB IsNot Nothing AndAlso csSNLB.IsCancellationRequested Then
                    lblSNLBFinished.Visible = True : lblSNLBFinished.Text = "Cancelled"
                Else
                    lblSNLBFinished.Visible = True : lblSNLBFinished.Text = "A request for data from the ITU website timed out. Please ensure your network is working correctly."
                End If
            End If
        Catch ex As Exception
            lblSNLBFinished.Visible = True : lblSNLBFinished.Text = "Error: " & ex.Message
        Finally
            ' The handler is detached first so that no more progress events reach the form. The
            ' token source is then disposed and the field cleared, so no later code reaches a
            ' disposed source.
            RemoveHandler p.ProgressChanged, AddressOf SNLB_ProgressChanged
            If csSNLB IsNot Nothing Then csSNLB.Dispose()
            csSNLB = Nothing
            progSNLB.ProgressStop()
            ' Controls are reset and validation rerun only when the form is not closing.
            If Not blnClose Then
                lblSNLBProgress.Visible = False
                progSNLB.Visible = False
                btnUpdateSNLB.Enabled = True
                Validation_Browse()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as the Part-B update, but the worker returns a count of records added. Only
    ''' URLNotAvailable errors expose the support button.
    ''' </summary>
    Private Async Sub btnUpdateSNLC_Click(sender As Object, e As System.EventArgs) Handles btnUpdateSNLC.Click
        btnUpdateSNLC.Enabled = False : lblSNLCFinished.Visible = False
        csSNLC = New Threading.CancellationTokenSource
        Dim p As New Progress(Of Database.UpdateDatabaseProgress)
        AddHandler p.ProgressChanged, AddressOf SNLC_ProgressChanged
        Dim dtStart As Date = Now
        Dim fiTempFile = FileOperations.ConstructTempFileName("snlpartc", "mdb")
        Try
            ' Blocking work runs on the thread pool and resumes here on the UI thread with the
            ' number of records added.
            Dim RecordsUpdated As Integer = Await Task.Run(Function() DB_SNLC.UpdateDatabase(p, csSNLC, fiTempFile))

            'copy temp db to proper location
            fiTempFile.CopyTo(DB_SNLC.objPath.FullName, True)

            ' The record count is joined into the message by string concatenation, with elapsed
            ' time taken from the ticks.
            lblSNLCFinished.Visible = True : lblSNLCFinished.Text = "Completed, records added: " & RecordsUpdated & ", time taken: " & TimeSpanToString(New TimeSpan(Now.Ticks - dtStart.Ticks))

            If DB_SNLC.Exists Then btnUpdateSNLC.Text = "Update SNL Part-C Database" Else btnUpdateSNLC.Text = "Create SNL Part-C Database"
        Catch ex As ErrorHandling.HandledError
            Select Case ex.intCode
                Case ErrorHandling.HandledError.ErrorType.URLNotAvailable
                    'add support button

                    btnSNLCSupport.Tag = New Tuple(Of String, String)("ZendaDor Support Request", ex.strMessage & vbCrLf & "Data: " & ex.objData.ToString)
                    btnSNLCSupport.Visible = True
            End Select
            lblSNLCFinished.Visible = True : lblSNLCFinished.Text = ex.strMessage
        Catch ex As OperationCanceledException
            ' Closing the form suppresses the message, and otherwise a cancel this token did not
            ' request is treated as a timeout.
            If Not blnClose Then
                If csSNLC IsNot Nothing AndAlso csSNLC.IsCancellationRequested Then
                    lblSNLCFinished.Visible = True : lblSNLCFinished.Text = "Cancelled"
                Else
                    lblSNLCFinished.Visible = True : lblSNLCFinished.Text = "A request for data from the ITU website timed out. Please ensure your network is working correctly."
                End If
            End If
        Catch ex As Exception
            lblSNLCFinished.Visible = True : lblSNLCFinished.Text = "Error: " & ex.Message
        Finally
            ' Cleanup runs on every outcome, and the field is cleared after disposal.
            RemoveHandler p.ProgressChanged, AddressOf SNLC_ProgressChanged
            If csSNLC IsNot Nothing Then csSNLC.Dispose()
            csSNLC = Nothing
            progSNLC.ProgressStop()
            If Not blnClose Then
                lblSNLCProgress.Visible = False
                progSNLC.Visible = False
                btnUpdateSNLC.Enabled = True
                Validation_Browse()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as the Part-C update, for the BIU database, using its own temp file prefix and
    ''' token field.
    ''' </summary>
    Private Async Sub btnUpdateSNLBIU_Click(sender As Object, e As System.EventArgs) Handles btnUpdateSNLBIU.Click
        btnUpdateSNLBIU.Enabled = False : lblSNLBIUFinished.Visible = False
        csSNLBIU = New Threading.CancellationTokenSource
        Dim p As New Progress(Of Database.UpdateDatabaseProgress)
        AddHandler p.ProgressChanged, AddressOf SNLBIU_ProgressChanged
        Dim dtStart As Date = Now
        Dim fiTempFile = FileOperations.ConstructTempFileName("snlbiu", "mdb")
        Try
            ' Returns the number of records added once the temp file has been written.
            Dim RecordsUpdated As Integer = Await Task.Run(Function() DB_SNL_BIU.UpdateDatabase(p, csSNLBIU, fiTempFile))

            'copy temp db to proper location
            fiTempFile.CopyTo(DB_SNL_BIU.objPath.FullName, True)

            lblSNLBIUFinished.Visible = True : lblSNLBIUFinished.Text = "Completed, records added: " & RecordsUpdated & ", time taken: " & TimeSpanToString(New TimeSpan(Now.Ticks - dtStart.Ticks))

            If DB_SNL_BIU.Exists Then btnUpdateSNLBIU.Text = "Update SNL BIU Database" Else btnUpdateSNLBIU.Text = "Create SNL BIU Database"
        Catch ex As ErrorHandling.HandledError
            ' Only URLNotAvailable attaches support details to the button Tag and shows the
            ' button.
            Select Case ex.intCode
                Case ErrorHandling.HandledError.ErrorType.URLNotAvailable
                    'add support button

                    btnSNLBIUSupport.Tag = New Tuple(Of String, String)("ZendaDor Support Request", ex.strMessage & vbCrLf & "Data: " & ex.objData.ToString)
                    btnSNLBIUSupport.Visible = True
            End Select
            lblSNLBIUFinished.Visible = True : lblSNLBIUFinished.Text = ex.strMessage
        Catch ex As OperationCanceledException
            ' On cancel, the message distinguishes a user request from a timeout and is skipped
            ' when the form is closing.
            If Not blnClose Then
                If csSNLBIU IsNot Nothing AndAlso csSNLBIU.IsCancellationRequested Then
                    lblSNLBIUFinished.Visible = True : lblSNLBIUFinished.Text = "Cancelled"
                Else
                    lblSNLBIUFinished.Visible = True : lblSNLBIUFinished.Text = "A request for data from the ITU website timed out. Please ensure your network is working correctly."
                End If
            End If
        Catch ex As Exception
            lblSNLBIUFinished.Visible = True : lblSNLBIUFinished.Text = "Error: " & ex.Message
        Finally
            ' Detaches progress, disposes and clears the token source, and stops the progress bar
            ' before the conditional control reset.
            RemoveHandler p.ProgressChanged, AddressOf SNLBIU_ProgressChanged
            If csSNLBIU IsNot Nothing Then csSNLBIU.Dispose()
            csSNLBIU = Nothing
            progSNLBIU.ProgressStop()
            If Not blnClose Then
                lblSNLBIUProgress.Visible = False
                progSNLBIU.Visible = False
                btnUpdateSNLBIU.Enabled = True
                Validation_Browse()
            End If
        End Try
    End Sub

End Class
