' Sets up a docked form that processes IFIC data and runs its long jobs one at a time through a
' small flag-based queue. Initialize checks the init object, the licence and the template data in
' turn, then either shows a compatibility message or lays out the panels and drains the queue.
' Each Process method runs its job directly when no thread is active; otherwise it sets a queue
' flag, cancels the threads and leaves the job for a later RunQueue call. The queue flags, the
' queued list item and its options are state shared by all of these methods.
Imports ZendaDor.Main

Partial Public Class frmIFICProcessing
    Inherits frmDock
    Implements frmDockInterface

    ''' <summary>
    ''' Each check that fails puts its message in the compatibility panel and hides the main panel;
    ''' the refresh button is shown only for a licence failure or a PopulateHomeData failure. Only
    ''' the checks after the licence check leave IsLocked cleared.
    ''' </summary>
    Public Async Sub Initialize(obj As Object) Implements frmDockInterface.Initialize
        'Initialize the data for the processing
        If TypeOf obj Is InitObject Then
            objInit = obj
            If MODULE_IFIC.Available() Then
                If objInit.objData IsNot Nothing Then
                    If objInit.objData.IFICData IsNot Nothing Then
                        If objInit.objData.Template IsNot Nothing Then
                            If objInit.objData.Template.Admin IsNot Nothing Then 'Admin required to process data
                                UpdateCache()

                                Dim strError As String = ""
                                ' A True result can still carry text in strError, which is logged
                                ' as a template error further down; a False result shows strError
                                ' as the compatibility message instead.
                                If PopulateHomeData(strError) = True Then
                                    'Initialize the listview
                                    If objInit.objListData Is Nothing Then 'Initialize the linear listview
                                        ' A new list is only given columns here; filling it is
                                        ' queued, and so is a full IFIC run if the auto-start
                                        ' option is set. The call to RunQueue below performs both,
                                        ' list first.
                                        InitializeColumns(lv)
                                        blnPerformListViewInQueue = True
                                        blnPerformIFICProcessingInQueue = Options.Options.IFICProcessingAutoStart
                                    Else 'Otherwise, populate the listview with the existing data
                                        ' Reused list data is drawn straight away, so no list job
                                        ' is queued and auto-start processing is not queued
                                        ' either.
                                        objInit.objListData.PopulateListView(lv)
                                        UpdatePDFLinks(lv)
                                        blnPopulatedListView = True
                                    End If

                                    'Initialize the messaging list
                                    If objInit.objMessageData IsNot Nothing Then
                                        messages.Data = objInit.objMessageData
                                        messages.DrawList()
                                    Else
                                        messages.Initialize()
                                        messages.Clear()
                                    End If

                                    If strError <> "" Then messages.AddItem(ctrlMessageList.ItemType.typError, strError, Nothing, "IFIC Template") 'Add the template error to the list if it exists

                                    'Set default visible components
                                    toolShowContents.Checked = objInit.blnShowContents
                                    toolShowResults.Checked = objInit.blnShowResults
                                    toolShowMessages.Checked = objInit.blnShowMessageList

                                    'Populate the view by date/name descriptions
                                    PopulateSortDropDown()

                                    ' The message split is hidden only when all three toggles are
                                    ' off. For example, with contents off, results on and messages
                                    ' off it stays visible, with Panel1 shown and Panel2
                                    ' collapsed.
                                    splitMessage.Visible = toolShowContents.Checked OrElse toolShowMessages.Checked OrElse toolShowResults.Checked

                                    splitMain.Panel1Collapsed = Not toolShowContents.Checked
                                    splitMain.Panel2Collapsed = Not toolShowResults.Checked
                                    ' Panel1 of the message split holds the main split, so it
                                    ' collapses only when both contents and results are off.
                                    splitMessage.Panel1Collapsed = Not toolShowContents.Checked AndAlso Not toolShowResults.Checked
                                    splitMessage.Panel2Collapsed = Not toolShowMessages.Checked

                                    'Ensure ific compatibility is not shown
                                    splitCompatibility.Panel1Collapsed = True
                                    ' Shows the main view and hides the compatibility message left
                                    ' by any earlier failed initialization.
                                    splitCompatibility.Panel2Collapsed = False

                                    'Load form settings
                                    APP_SETTINGS.LoadFormSettings(Me, Name, False)
                                    ' The form-specific settings are applied after the
                                    ' application-level ones, so they are the ones left in place
                                    ' wherever both set the same value.
                                    If settingsForm IsNot Nothing Then settingsForm.LoadFormSettings(Me, "", False)

                                    UpdateButtons() 'Update the buttons on the control
                                    ' Marked as initialized before the selection handler and the
                                    ' queue run, which follow.
                                    IsInitialized = True 'Note that this control has been loaded

                                    ' Calls the selection handler directly, with Nothing as its
                                    ' event arguments.
                                    lv_SelectedIndexChanged(Me, Nothing) 'Update processing requirements
                                    Await RunQueue()
                                Else
                                    'Display the compatibility label
                                    lblCompatibility.Text = strError
                                    btnCompatibilityRefresh.Visible = True
                                    splitCompatibility.Panel1Collapsed = False
                                    splitCompatibility.Panel2Collapsed = True
                                End If
                            Else
                                lblCompatibility.Text = "No Admin specified in the IFIC template."
                                btnCompatibilityRefresh.Visible = False
                                splitCompatibility.Panel1Collapsed = False
                                splitCompatibility.Panel2Collapsed = True
                            End If
                        Else
                            lblCompatibility.Text = "No IFIC template information specified."
                            btnCompatibilityRefresh.Visible = False
                            splitCompatibility.Panel1Collapsed = False
                            splitCompatibility.Panel2Collapsed = True
                        End If
                    Else
                        lblCompatibility.Text = "No administration information specified."
                        btnCompatibilityRefresh.Visible = False
                        splitCompatibility.Panel1Collapsed = False
                        splitCompatibility.Panel2Collapsed = True
                    End If
                Else
                    lblCompatibility.Text = "No IFIC processing setup data specified."
                    btnCompatibilityRefresh.Visible = False
                    splitCompatibility.Panel1Collapsed = False
                    splitCompatibility.Panel2Collapsed = True
                End If
                ' Reached for every data-check outcome once the licence is valid, so a data
                ' problem does not leave the form locked.
                IsLocked = False
            Else
                lblCompatibility.Text = "You do not have a valid licence to view this ific processing data. Please check your licence details in the options."
                btnCompatibilityRefresh.Visible = True
                splitCompatibility.Panel1Collapsed = False
                splitCompatibility.Panel2Collapsed = True
                IsLocked = True
            End If
        Else
            lblCompatibility.Text = "The initialization object associated with this ific processing was not valid."
            btnCompatibilityRefresh.Visible = False
            splitCompatibility.Panel1Collapsed = False
            splitCompatibility.Panel2Collapsed = True
        End If
    End Sub

    ''' <summary>
    ''' When a thread is active this only queues the list job and cancels the threads, returning at
    ''' once without filling the list. It returns True on both paths.
    ''' </summary>
    Private Async Function ProcessPopulateListView() As Task(Of Boolean)
        'First check if the thread is active - if so, add it to the queue
        If Me.ThreadIsActive Then
            blnPerformListViewInQueue = True
            CancelThreads()
        Else
            Await PerformPopulateListView()
            Await RunQueue() 'Run the processing queue
        End If
        Return True
    End Function
    Private Async Function ProcessSelectedItem(objOptions As enumIFICOptions) As Task(Of Boolean)
        'If there is only 1 item selected
        If lv.SelectedItems.Count = 1 Then
            Dim lvItem As ListViewItem = lv.SelectedItems(0)
            ' Skips an item that is already queued. A different item replaces the queued one, and
            ' its options overwrite the queued options, so only the latest request is kept.
            If lvItem IsNot objPerformItemProcessingInQueue Then
                'If the thread is active - add it to the queue
                If ThreadIsActive() Then
                    'Wait until the thread has been cancelled and then run the process IFIC data
                    blnPerformItemProcessingInQueue = True
                    objPerformItemProcessingInQueue = lvItem
                    objPerformitemProcessingInQueueOptions = objOptions
                    CancelThreads()
                    ' Loading is shown even though the job is only queued, so the summary shows it
                    ' is busy while it waits.
                    summary.ShowLoading()
                Else
                    summary.ShowLoading()
                    Await Me.PerformItemProcessing(lvItem, objOptions)
                    Await RunQueue() 'Run the processing queue
                End If
            End If
        End If
        Return True
    End Function
    Private Async Function ProcessAllItems() As Task(Of Boolean)
        'If the thread is active - add it to the queue
        If Me.ThreadIsActive Then
            'Wait until the thread has been cancelled and then run the process IFIC data
            blnPerformIFICProcessingInQueue = True
            CancelThreads()
            summary.ShowLoading()
        Else
            summary.ShowLoading()
            Await Me.PerformIFICProcessing()
            Await RunQueue() 'Run the processing queue
        End If
        Return True
    End Function
    ''' <summary>
    ''' Runs one flagged job in a fixed order: list, single item, then all items. It then calls
    ''' itself until no flag is set. Each flag is cleared before its job is awaited, so a request
    ''' made during that job sets the flag again and is picked up by the next call. For example,
    ''' with the list and IFIC flags both set, the first call fills the list, the second runs the
    ''' IFIC processing and the third finds nothing and returns True.
    ''' </summary>
    Private Async Function RunQueue() As Task(Of Boolean)
        If blnPerformListViewInQueue Then
            blnPerformListViewInQueue = False
            Await PerformPopulateListView()
            Await RunQueue()
        ElseIf blnPerformItemProcessingInQueue Then
            blnPerformItemProcessingInQueue = False
            ' The item is copied and the field cleared before processing, so ProcessSelectedItem
            ' no longer treats this item as queued. The queued options are not cleared.
            Dim lvQueuedItem As ListViewItem = objPerformItemProcessingInQueue
            objPerformItemProcessingInQueue = Nothing
            summary.ShowLoading()
            Await PerformItemProcessing(lvQueuedItem, objPerformitemProcessingInQueueOptions)
            Await RunQueue()
        ElseIf blnPerformIFICProcessingInQueue Then
            blnPerformIFICProcessingInQueue = False
            summary.ShowLoading()
            Await PerformIFICProcessing()
            Await RunQueue()
        End If
        Return True
    End Function

    ''' <summary>
    ''' A double-click sends the selected item through the same queue logic using the AsOptions
    ''' option.
    ''' </summary>
    Private Async Sub lv_DoubleClick(sender As Object, e As EventArgs) Handles lv.DoubleClick
        Await ProcessSelectedItem(enumIFICOptions.AsOptions)
    End Sub

End Class
