' Handles the IFIC processing form's toolbar, split-button and menu commands, and runs the two
' long jobs: filling the list view and processing its items. tool_Click first checks the sender's
' type, then matches its Name against known controls, and re-enters itself with a default item for
' split buttons. Each job runs its heavy work through Task.Run with a Progress reporter wired to
' ProgressChanged and a CancellationTokenSource held in a field, then disposes and clears that
' field when it finishes. After every awaited task, blnClose is checked before the form is
' touched, so results that arrive while the form is closing are dropped.
Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports ZendaDor.Coordination
Imports ZendaDor.FileOperations
Imports ZendaDor.IFIC_Processing

Partial Public Class frmIFICProcessing
    Inherits frmDock
    Implements frmDockInterface

    ''' <summary>
    ''' Async Sub event handler shared by every command. The three TypeOf branches never overlap,
    ''' because ToolStripButton, ToolStripSplitButton and ToolStripMenuItem are separate types.
    ''' UpdateButtons runs at the end of every command, but only after any awaited processing
    ''' completes.
    ''' </summary>
    Private Async Sub tool_Click(sender As Object, e As EventArgs) Handles _
        toolOpen.Click,
        toolExportText.Click, toolExportCSV.Click, toolExportDetailedText.Click, toolExportDetailedCSV.Click,
        toolRefresh.Click, toolStart.Click, toolStop.Click, toolBrowseData.Click,
        toolData.Click,
        mnuPerformOptions.Click, mnuPerformFull.Click, mnuPerformITU.Click, toolExport.ButtonClick, toolPerformAnalysis.ButtonClick, toolSort.ButtonClick

        If TypeOf sender Is ToolStripButton Then
            Select Case DirectCast(sender, ToolStripButton).Name
                Case Me.toolOpen.Name
                    ' The first subitem's Tag holds a ctrlListViewExtended.SubItem. When it is a
                    ' link, the link-click handler is reused, with Nothing as sender.
                    Dim subitem As ctrlListViewExtended.SubItem = lv.SelectedItems(0).SubItems(0).Tag

                    If subitem.isLink Then
                        lv_LinkClicked(Nothing, New ctrlListViewExtended.ItemEventArgs(subitem))
                    End If

                Case Me.toolData.Name
                    Using frm As New frmIFICProcessingSetup
                        ' The setup dialog edits a clone, so cancelling the dialog leaves
                        ' objInit.objData untouched.
                        frm.Initialize(objInit.objData.Clone)

                        If frm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                            ' If the IFIC data changed, the user must confirm, and the list and
                            ' message data are discarded so Initialize rebuilds them. If it is
                            ' unchanged, only the settings are replaced. In both cases, running
                            ' threads are cancelled before Initialize.
                            If Not frm.Data.IFICData.Equals(objInit.objData.IFICData) Then
                                'different ific number entered so allow to reset.
                                If MessageBox(Me, "frmIFICProcessing.tool_Click.toolData.IFICNumberChange", "IFIC Number Changed", frmMessage.enumMessage.typExclamation, "You have changed the IFIC Number. This will result in a loss of all of the current IFIC processing data as the list will need to be repopulated with the new IFIC items." & ControlChars.NewLine & ControlChars.NewLine & "Are you sure you want to continue?", frmMessage.enumButton.Button1, "No", "Yes", "", "", False) = frmMessage.enumButton.Button2 Then
                                    objInit.objData = frm.Data
                                    objInit.objListData = Nothing
                                    objInit.objMessageData = Nothing

                                    If ThreadIsActive() Then
                                        CancelThreads()
                                    End If

                                    Initialize(objInit)
                                End If
                            Else
                                'data the same as before so no reset.
                                objInit.objData = frm.Data

                                If ThreadIsActive() Then
                                    CancelThreads()
                                End If

                                Initialize(objInit)
                            End If
                        End If
                    End Using

                Case Me.toolRefresh.Name
                    ' A fresh InitObject built from the current settings alone drops the list and
                    ' message data, the same as the confirmed IFIC change.
                    objInit = New InitObject(objInit.objData)

                    If ThreadIsActive() Then
                        CancelThreads()
                    End If

                    Initialize(objInit)

                Case Me.toolStart.Name
                    Await ProcessAllItems()

                Case Me.toolStop.Name
                    CancelThreads()
                Case Me.toolBrowseData.Name
                    If lv.SelectedItems.Count = 1 Then
                        Dim lvi As ListViewItem = lv.SelectedItems(0)

                        ' Reads the notice ID from column 1 and the administration from column 4,
                        ' so these indexes must match the list view's column layout.
                        Dim strNoticeID As String = lvi.SubItems(1).Text
                        Dim admin As String = lvi.SubItems(4).Text

                        Dim strError As String = ""
                        ' There are three outcomes: a non-empty strError shows the error, Nothing
                        ' with no error shows "No Data Found", and otherwise the database is
                        ' browsed. If no criteria can be built, nothing happens.
                        Dim objDatabase As IFIC_Processing.DatabaseData = RetrieveInterfererDatabaseFromNoticeID(strNoticeID, strError)

                        If strError = "" Then
                            If objDatabase Is Nothing Then
                                MessageBox(Me, "frmIFICProcessing.tool_Click.toolBrowseData.NoData", "No Data Found", frmMessage.enumMessage.typExclamation, "No data found associated with this item.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                            Else
                                Dim objInterfererCriteria As ZendaDor.SQL.Search.interfaceCriteria = ConstructInterfererCriteria(ListViewItemToDictionary(lvi), Nothing)

                                If Not objInterfererCriteria Is Nothing Then
                                    BrowseToDatabase(New Database.AccessDatabase(objDatabase.Path), objDatabase.SchemaKey, objInterfererCriteria, admin)
                                End If
                            End If
                        Else
                            MessageBox(Me, "frmIFICProcessing.tool_Click.toolBrowseData.NoData", "Error Finding Notice", frmMessage.enumMessage.typError, "The following error occurred trying to look for the notice data: " & strError, frmMessage.enumButton.Button1, "OK", "", "", "", False)
                        End If
                    End If
            End Select
        ElseIf TypeOf sender Is ToolStripSplitButton Then
            Select Case DirectCast(sender, ToolStripSplitButton).Name
                Case Me.toolExport.Name
                    ' A click on a split button's main area re-enters tool_Click with a default
                    ' item: Export goes to plain text, and Perform Analysis goes to "as options".
                    tool_Click(toolExportText, Nothing)
                Case Me.toolPerformAnalysis.Name
                    tool_Click(mnuPerformOptions, Nothing)
                Case Me.toolSort.Name
                    ' PopulateSortDropDown runs whether or not the sort dialog is confirmed.
                    Using frm As New frmSort
                        frm.Initialize(LVKEY, lv)

                        If frm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                            lv.SortColumn(frm.Data)

                            If lv.SelectedItems.Count > 0 Then lv.SelectedItems(0).EnsureVisible()
                        End If

                        PopulateSortDropDown()
                    End Using
            End Select
        ElseIf TypeOf sender Is ToolStripMenuItem Then
            Select Case DirectCast(sender, ToolStripMenuItem).Name
                Case Me.toolExportText.Name
                    ' The Using block closes the writer before OpenLink, so the file is complete
                    ' and released when it is opened.
                    Dim fi As FileInfo = ConstructOutputFileName("IFIC Processing Output", "txt", True, Nothing)

                    Using sw As New StreamWriter(fi.FullName)
                        sw.Write(lv.ExportData(True, False, vbTab, True))
                    End Using

                    OpenLink(Me, fi.FullName)

                Case Me.toolExportCSV.Name
                    Dim fi As FileInfo = ConstructOutputFileName("IFIC Processing Output", "csv", True, Nothing)

                    Using sw As New StreamWriter(fi.FullName)
                        ' CSV uses the current culture's list separator rather than a fixed comma;
                        ' for example, cultures with a decimal comma use a semicolon.
                        sw.Write(lv.ExportData(True, False, CultureInfo.CurrentCulture.TextInfo.ListSeparator, True))
                    End Using

                    OpenLink(Me, fi.FullName)
                Case Me.toolExportDetailedText.Name
                    Dim fi As FileInfo = ConstructOutputFileName("IFIC Processing Output (Detailed Affected Network)", "txt", True, Nothing)

                    Using sw As New StreamWriter(fi.FullName)
                        sw.Write(ExportDetailedData(vbTab))
                    End Using

                    OpenLink(Me, fi.FullName)

                Case Me.toolExportDetailedCSV.Name
                    Dim fi As FileInfo = ConstructOutputFileName("IFIC Processing Output (Detailed Affected Network)", "csv", True, Nothing)

                    Using sw As New StreamWriter(fi.FullName)
                        sw.Write(ExportDetailedData(CultureInfo.CurrentCulture.TextInfo.ListSeparator))
                    End Using

                    OpenLink(Me, fi.FullName)
                Case Me.mnuPerformFull.Name
                    ' The three menu items map to enumIFICOptions.Full, AsOptions and Minimal (the
                    ' ITU entry).
                    Await ProcessSelectedItem(enumIFICOptions.Full)
                Case Me.mnuPerformOptions.Name
                    Await ProcessSelectedItem(enumIFICOptions.AsOptions)
                Case Me.mnuPerformITU.Name
                    Await ProcessSelectedItem(enumIFICOptions.Minimal)
            End Select
        End If

        UpdateButtons()
    End Sub

    ''' <summary>
    ''' Builds the list items on a worker thread, then adds them all on the UI thread in one
    ''' AddRange between BeginUpdate and EndUpdate. It returns True once the task completes, even
    ''' when the form is closing. On cancellation it closes the form and falls through to return
    ''' False.
    ''' </summary>
    Private Async Function PerformPopulateListView() As Task(Of Boolean)
        Dim lngTicks As Long = Now.Ticks

        'setup the progress reporter
        Dim objProgress As New Progress(Of ProgressEventArgs)

        ' A Progress created here captures the UI synchronization context, so ProgressChanged runs
        ' on the UI thread. The handler is removed in Finally.
        AddHandler objProgress.ProgressChanged, AddressOf Me.ProgressChanged

        csPerformPopulateListView = New CancellationTokenSource

        Try
            Dim objTask = Task.Run(Function()
                                       Return ConstructListViewItems(objProgress, csPerformPopulateListView.Token)
                                   End Function)

            Await objTask

            ' The form may have started closing during the await, so the list and status bar are
            ' only touched when blnClose is False.
            If Not blnClose Then
                lv.BeginUpdate()
                lv.Items.AddRange(objTask.Result.ToArray())
                lv.EndUpdate()

                blnPopulatedListView = True
                ' Ticks are 100 ns units, so a difference of 25,000,000 ticks is reported as 2.5
                ' seconds.
                statusProgressLabel.Text = "Completed list view population. Time taken: " & Main.TimeSpanToString(New TimeSpan(Now.Ticks - lngTicks)) & "."
            End If

            Return True
        Catch ex As OperationCanceledException
            If Not blnClose Then
                Me.Close()
            End If
        Finally
            RemoveHandler objProgress.ProgressChanged, AddressOf Me.ProgressChanged

            ' Disposing and clearing the field means a later run creates a new
            ' CancellationTokenSource.
            If csPerformPopulateListView IsNot Nothing Then
                csPerformPopulateListView.Dispose()

                csPerformPopulateListView = Nothing
            End If
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Queues every item whose tag is not an ItemTag marked Processed, so items with no tag, or a
    ''' tag of another type, are included. It then processes them one at a time with AsOptions, each
    ''' on a worker thread. It returns False when cancelled and True otherwise, including when the
    ''' form closes.
    ''' </summary>
    Private Async Function PerformIFICProcessing() As Task(Of Boolean)
        Dim lngTicks As Long = Now.Ticks

        'setup the progress reporter
        Dim objProgress As New Progress(Of ProgressEventArgs)

        AddHandler objProgress.ProgressChanged, AddressOf Me.ProgressChanged

        ' For example, with five items of which two are marked Processed, three are queued and
        ' intTotalItemsInProcessing becomes 3.
        Dim lvis As New List(Of ListViewItem)
        For Each lvi As ListViewItem In lv.Items
            Dim blnProcess As Boolean = True

            If Not lvi.Tag Is Nothing Then
                If TypeOf lvi.Tag Is ItemTag Then
                    blnProcess = Not CType(lvi.Tag, ItemTag).Processed
                End If
            End If

            If blnProcess Then lvis.Add(lvi)
        Next

        csPerformIFICProcessing = New CancellationTokenSource

        UpdateButtons()

        intTotalItemsInProcessing = lvis.Count
        intCurrentItemInProcessing = 0

        For Each lvi As ListViewItem In lvis
            ' TryCast yields Nothing for items without an ItemTag, and ProcessItem is then passed
            ' Nothing.
            Dim objItemTag As ItemTag = TryCast(lvi.Tag, ItemTag)

            Try
                Dim objTask = Task.Run(Function()
                                           Return ProcessItem(lvi, objItemTag, enumIFICOptions.AsOptions, objProgress, csPerformIFICProcessing.Token)
                                       End Function)

                Await objTask

                If Not blnClose Then
                    ' The value returned by ProcessItem replaces the item's tag, and the row is
                    ' redrawn from it.
                    lvi.Tag = objTask.Result

                    UpdateListViewItem(lvi)
                End If
            Catch ex As OperationCanceledException
                RemoveHandler objProgress.ProgressChanged, AddressOf Me.ProgressChanged

                If csPerformIFICProcessing IsNot Nothing Then
                    csPerformIFICProcessing.Dispose()

                    csPerformIFICProcessing = Nothing
                End If

                If Not blnClose Then
                    statusProgress.Visible = False
                    statusProgressLabel.Text = "IFIC processing stopped. " & intCurrentItemInProcessing.ToString("N0") & " of " & intTotalItemsInProcessing.ToString("N0") & " items processed, time taken: " & Main.TimeSpanToString(New TimeSpan(Now.Ticks - lngTicks)) & "."
                End If

                Return False
            Catch ex As Exception
                ' Any other failure marks only this item, when it has an ItemTag, with both states
                ' set to HadError and the message kept, and the loop goes on to the next item.
                If Not blnClose AndAlso objItemTag IsNot Nothing Then
                    objItemTag.processStateITU = ItemTag.enumprocessState.HadError
                    objItemTag.processStateSC = ItemTag.enumprocessState.HadError
                    objItemTag.strError = ex.Message

                    UpdateListViewItem(lvi)
                End If
            Finally
                ' Finally runs after every item, whether it succeeded, failed or was cancelled,
                ' even when a Catch has already returned. It clears the cached data of the
                ' appendix and article members, and ap5's Tag, so each item starts from an empty
                ' cache. This is skipped when closing.
                If Not blnClose Then
                    'close the art23_13B database
                    art23_13B.ClearCache()

                    'close the ap5 database
                    ap5.Tag = Nothing

                    ap5.ClearCache()

                    'close the ap30_a1 database
                    ap30_a1.ClearCache()

                    'close the ap30_a4 database
                    ap30_a4.ClearCache()

                    'close the ap30a_a1 database
                    ap30a_a1.ClearCache()

                    'close the ap30a_a4 database
                    ap30a_a4.ClearCache()

                    'close the ap30b_a4 database
                    ap30b_a4.ClearCache()

                    'close the ap30b_66 database
                    ap30b_66.ClearCache()

                    UpdateButtons()
                End If
            End Try

            ' When the form is closing, the method stops after the current item and returns True
            ' without the final status update.
            If blnClose Then Return True

            ' The counter rises only after an item finishes, so a cancelled item is not counted in
            ' the "stopped" message.
            intCurrentItemInProcessing += 1
        Next

        ' On a normal end, the handler and cancellation source are released the same way as on
        ' cancellation, and the full total is reported as processed.
        RemoveHandler objProgress.ProgressChanged, AddressOf Me.ProgressChanged

        If csPerformIFICProcessing IsNot Nothing Then
            csPerformIFICProcessing.Dispose()

            csPerformIFICProcessing = Nothing
        End If

        statusProgress.Visible = False
        statusProgressLabel.Text = "IFIC processing completed. " & intTotalItemsInProcessing.ToString("N0") & " items processed, time taken: " & Main.TimeSpanToString(New TimeSpan(Now.Ticks - lngTicks)) & "."

        UpdateButtons()

        Return True
    End Function


End Class
