' Shows, for one coordination provision, the satellite networks affected by a notice, and runs a
' per-network resolution-of-difficulties analysis on demand. Initialize takes the processing
' states and the provision-filtered ITU and SC notice data from an ItemTag, then DisplayData asks
' the parent, through RequestIndexData and RequestHomeData, for home indices and notices and
' builds one list row per pair. Each row's ItemCache tag holds the analysis result once computed.
' Selecting a row shows that cached result, and double-clicking starts PerformNetworkAnalysis. The
' analysis feeds API_ResolutionOfDifficulties events into the shared curItemCache, and a
' CancellationTokenSource plus a one-slot queue allow only one analysis at a time.
Imports System.Threading

Public Class ctrl9_1_AffectedNetworks
    Implements IFIC_Processing.CoordinationRequirements

    ''' <summary>
    ''' The tool images are assigned after InitializeComponent because the tool strip items do not
    ''' exist before it runs.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        toolExportText.Image = FileOperations.FileOperations.ImageTXT
        toolExportCSV.Image = FileOperations.FileOperations.ImageCSV
    End Sub

    ''' <summary>
    ''' Built in Initialize from the provision enum. It selects the notice-level data, names export
    ''' files and decides which API result event is accumulated.
    ''' </summary>
    Public Provision As Coordination.Space_Coordination_Provision = Nothing 'Space_Coordination_Provision
    ''' <summary>
    ''' Source item whose processing states, ITU/SC notices and interfering notice (iNotice) drive
    ''' the whole display. It is set only by Initialize.
    ''' </summary>
    Public Data As IFIC_Processing.ItemTag                                 'ItemTag object
    Public Property Admin As String Implements IFIC_Processing.CoordinationRequirements.Admin
    Public Property NetworkOrganisation As String Implements IFIC_Processing.CoordinationRequirements.NetworkOrganisation

    ''' <summary>
    ''' Order matters: the analysis states and the filtered data must be set before DisplayData,
    ''' because DisplayData and ColourRow read them. Columns must exist before DisplayData, because
    ''' cells are built by matching column names.
    ''' </summary>
    Public Sub Initialize(ByVal _Admin As String, ByVal _NetworkOrganisation As String, ByVal _prov As Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision, ByVal _data As IFIC_Processing.ItemTag)
        Admin = _Admin
        NetworkOrganisation = _NetworkOrganisation
        Data = _data
        Provision = New Coordination.Space_Coordination_Provision(_prov)

        ' These states decide in ColourRow whether rows are coloured at all.
        analysisITU = Data.processStateITU
        analysisSC = Data.processStateSC

        ' Either result may be Nothing; DisplayData then treats that source as contributing no
        ' notices or items.
        dataITU = IFIC_Processing.NoticeLevelData.FindDataByProvision(Provision, Data.noticeITU)
        dataSC = IFIC_Processing.NoticeLevelData.FindDataByProvision(Provision, Data.noticeSC)
        InitializeColumns()

        ' Resets the result pane before rows exist, since no row is selected yet.
        ctrlResult.ShowNoItem()
        DisplayData()
        UpdateButtons()
    End Sub

    'use to cancel any running processes
    Public Sub CancelRunningProcesses()
        ' Only signals cancellation; the running PerformNetworkAnalysis clears and disposes the
        ' token in its Finally block.
        If csCalculate IsNot Nothing Then
            csCalculate.Cancel()
        End If
    End Sub

#Region "Events, to be redirected to parent form"
    'events
    Public Event BrowseToHomeData As EventHandler(Of IFIC_Processing.HomeDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.BrowseToHomeData
    ''' <summary>
    ''' Each On* method raises its event with this control as sender. The parent handles the
    ''' Request* events and fills the args in place, which DisplayData and PerformNetworkAnalysis
    ''' read back synchronously.
    ''' </summary>
    Protected Overridable Sub OnBrowseToHomeData(e As IFIC_Processing.HomeDataEventArgs)
        RaiseEvent BrowseToHomeData(Me, e)
    End Sub
    Public Event BrowseToInterfererData As EventHandler(Of IFIC_Processing.InterfererDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.BrowseToInterfererData
    Protected Overridable Sub OnBrowseToInterfererData(e As IFIC_Processing.InterfererDataEventArgs)
        RaiseEvent BrowseToInterfererData(Me, e)
    End Sub
    Public Event RequestAllHomeData As EventHandler(Of IFIC_Processing.RequestAllHomeDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.RequestAllHomeData
    Protected Overridable Sub OnRequestAllHomeData(e As IFIC_Processing.RequestAllHomeDataEventArgs)
        RaiseEvent RequestAllHomeData(Me, e)
    End Sub
    Public Event RequestHomeData As EventHandler(Of IFIC_Processing.RequestHomeDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.RequestHomeData
    Protected Overridable Sub OnRequestHomeData(e As IFIC_Processing.RequestHomeDataEventArgs)
        RaiseEvent RequestHomeData(Me, e)
    End Sub
    Public Event RequestIndexData As EventHandler(Of IFIC_Processing.RequestIndexDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.RequestIndexData
    Protected Overridable Sub OnRequestIndexData(e As IFIC_Processing.RequestIndexDataEventArgs)
        RaiseEvent RequestIndexData(Me, e)
    End Sub
    Public Event ShowForm As EventHandler(Of IFIC_Processing.ShowFormEventArgs) Implements IFIC_Processing.CoordinationRequirements.ShowForm
    Protected Overridable Sub OnShowForm(e As IFIC_Processing.ShowFormEventArgs)
        RaiseEvent ShowForm(Me, e)
    End Sub
    Public Event StateChanged As EventHandler(Of IFIC_Processing.StateChangedEventArgs) Implements IFIC_Processing.CoordinationRequirements.StateChanged
    Protected Overridable Sub OnStateChanged(e As IFIC_Processing.StateChangedEventArgs)
        RaiseEvent StateChanged(Me, e)
    End Sub
    Public Event ErrorOccurred As EventHandler(Of Coordination.InterfaceDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.ErrorOccurred
    Protected Overridable Sub OnErrorOccurred(e As Coordination.InterfaceDataEventArgs)
        RaiseEvent ErrorOccurred(Me, e)
    End Sub
    Public Event WarningOccurred As EventHandler(Of Coordination.InterfaceDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.WarningOccurred
    Protected Overridable Sub OnWarningOccurred(e As Coordination.InterfaceDataEventArgs)
        RaiseEvent WarningOccurred(Me, e)
    End Sub
    Public Event MessageOccurred As EventHandler(Of Coordination.InterfaceDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.MessageOccurred
    Protected Overridable Sub OnMessageOccurred(e As Coordination.InterfaceDataEventArgs)
        RaiseEvent MessageOccurred(Me, e)
    End Sub
#End Region

#Region "Objects and variables"
    ''' <summary>
    ''' Starts at E_NoData; ColourRow only moves it to smaller enum values while rows are built.
    ''' </summary>
    Dim _state As IFIC_Processing.tabState = IFIC_Processing.tabState.E_NoData
    Public Property State As IFIC_Processing.tabState Implements IFIC_Processing.CoordinationRequirements.State
        Get
            Return _state
        End Get
        Set(value As IFIC_Processing.tabState)
            ' Every assignment raises StateChanged, even when the value is unchanged.
            _state = value
            OnStateChanged(New IFIC_Processing.StateChangedEventArgs(value))
        End Set
    End Property

    ''' <summary>
    ''' Both default to NotPerformed until Initialize copies them from Data; rows are coloured only
    ''' when both are Completed.
    ''' </summary>
    Dim analysisITU As IFIC_Processing.ItemTag.enumprocessState = IFIC_Processing.ItemTag.enumprocessState.NotPerformed
    Dim analysisSC As IFIC_Processing.ItemTag.enumprocessState = IFIC_Processing.ItemTag.enumprocessState.NotPerformed
    Dim dataITU As IFIC_Processing.NoticeLevelData = Nothing
    Dim dataSC As IFIC_Processing.NoticeLevelData = Nothing

    ''' <summary>
    ''' Non-Nothing exactly while an analysis is running, so it also serves as the busy flag for
    ''' PerformNetworkAnalysis.
    ''' </summary>
    Dim csCalculate As CancellationTokenSource = Nothing
    ''' <summary>
    ''' Holds the most recent analysis request that arrived while another was running; later
    ''' requests overwrite earlier ones, so at most one waits.
    ''' </summary>
    Dim objQueuePerformNetworkAnalysis As ListViewItem = Nothing
    ''' <summary>
    ''' Item of the analysis that is currently running, used to avoid cancelling it when the same
    ''' row is requested again.
    ''' </summary>
    Dim objPerformNetworkAnalysis As ListViewItem = Nothing

    ''' <summary>
    ''' Tag stored on each list row: the home index used to re-request the notice, the accumulated
    ''' uplink/downlink frequency result, and whether the analysis finished.
    ''' </summary>
    <Serializable>
    Private Class ItemCache
        Public Data As ctrlFreqResult.FreqResultData = Nothing
        ''' <summary>
        ''' -1 marks a cache created without an index; DisplayData always passes the home index.
        ''' </summary>
        Public Index As Integer = -1
        ''' <summary>
        ''' Set only after api_res.Run completes without cancellation; selection handling shows Data
        ''' only when this is True.
        ''' </summary>
        Public blnProcessed As Boolean = False

        Public Sub New()
            'do nothing
        End Sub
        Public Sub New(_index As Integer)
            Index = _index
        End Sub

        ''' <summary>
        ''' Copies Data through its own Clone, so the stored tag does not share the result object
        ''' that the event handlers were filling.
        ''' </summary>
        Public Function Clone() As ItemCache
            Dim cache As New ItemCache
            With cache
                If Data IsNot Nothing Then
                    .Data = Data.Clone()
                End If
                .Index = Index
                .blnProcessed = blnProcessed
            End With
            Return cache
        End Function
    End Class
#End Region

#Region "Initialize and populate tree"
    ''' <summary>
    ''' Builds the fixed column set, keyed by name. DisplayData fills cells by matching these keys,
    ''' and tool_Click reads sub-item indices 2 and 7, which follow this order.
    ''' </summary>
    Private Sub InitializeColumns()
        ' The collection needs an owning ListView, so a throwaway one is created; the headers are
        ' copied into lvData below.
        Dim newColumns As New ListView.ColumnHeaderCollection(New ListView())
        newColumns.Add("adm", "Admin", 60)
        newColumns.Add("netOrg", "Sat. Org.", 60)
        newColumns.Add("netName", "Sat. Network.", 130)
        newColumns.Add("orbPos", "Orb. Long.", 65)
        newColumns.Add("orbSep", "Orb. Sep.", 65)
        newColumns.Add("ntfRsn", "Ntf. Rsn.", 60)
        newColumns.Add("status", "A/T", 40)
        newColumns.Add("ntcID", "Id. No.", 75)

        lvData.Columns.Clear()
        For Each col As ColumnHeader In newColumns
            ' Name is assigned again on the copy so that the Select Case in DisplayData can match
            ' the key.
            Dim header As ColumnHeader = CType(col.Clone(), ColumnHeader)
            header.Name = col.Name
            header.TextAlign = HorizontalAlignment.Center

            lvData.Columns.Add(header)
        Next
    End Sub
    ''' <summary>
    ''' Builds every row off-screen, then swaps them into lvData in one update, or shows the
    ''' empty-state panel when nothing is found.
    ''' </summary>
    Private Sub DisplayData()
        'collect data and then populate
        Dim workingData As New List(Of ListViewItem)

        ' A missing source yields an empty list, so the union below still works when one or both
        ' sources are absent.
        Dim lstNoticeITU As New List(Of Integer)
        If dataITU IsNot Nothing Then
            lstNoticeITU = dataITU.RetrieveNoticeList()
        End If
        Dim lstNoticeSC As New List(Of Integer)
        If dataSC IsNot Nothing Then
            lstNoticeSC = dataSC.RetrieveNoticeList()
        End If

        'get notice ID union of both list
        Dim lstNotice = lstNoticeITU.Union(lstNoticeSC).ToList()
        ' Union already drops duplicates; for example, ITU {5,3} and SC {3,8} give {3,5,8} after
        ' sorting.
        lstNotice.Sort()
        ' Notice IDs are copied into a set, so each notice is visited once below.
        Dim hshNotice As New HashSet(Of Integer)
        If lstNotice IsNot Nothing Then
            For Each idx As Integer In lstNotice
                hshNotice.Add(idx)
            Next
        End If

        ' For each notice, the parent supplies the home indices it relates to. With no handler
        ' attached, lstIndex stays empty and the notice adds no rows.
        For Each notice As Integer In hshNotice
            Dim args As New IFIC_Processing.RequestIndexDataEventArgs(notice, New List(Of Integer))
            OnRequestIndexData(args)
            Dim lstIndex = args.lstIndex

            ' The ITU item is looked up by notice only, while the SC item below is looked up per
            ' home index and notice, so one ITU item can pair with several SC items.
            Dim itemITU = If(dataITU IsNot Nothing, dataITU.FindItem(notice), Nothing)

            For Each homeIdx In lstIndex
                Dim itemSC = If(dataSC IsNot Nothing, dataSC.FindItem(homeIdx, notice), Nothing)

                ' A home/notice pair absent from both sources is not shown.
                If itemITU Is Nothing AndAlso itemSC Is Nothing Then
                    Continue For
                End If

                ' The parent fills subargs.Notice; if it stays Nothing, the pair is skipped and no
                ' row is produced.
                Dim subargs As New IFIC_Processing.RequestHomeDataEventArgs(homeIdx, notice, Nothing)
                OnRequestHomeData(subargs)
                Dim noticeData As FilingData.NoticeData = subargs.Notice

                ' Builds one cell per lvData column, in column order, so sub-item positions match
                ' the headers.
                If noticeData IsNot Nothing Then
                    Dim collection As New List(Of ctrlListViewExtended.SubItem)

                    'get background color for an item
                    Dim rowColor As Color? = ColourRow(itemITU, itemSC)

                    ' Each flag is True if either source has it set. For example, ITU with Causing
                    ' and SC with only Receiving give blnCausing and blnReceiving both True.
                    Dim blnCausing As Boolean = If(itemITU IsNot Nothing AndAlso itemITU.code.HasFlag(IFIC_Processing.NoticeLevelData.Item.flagsCode.Causing) OrElse
                                                itemSC IsNot Nothing AndAlso itemSC.code.HasFlag(IFIC_Processing.NoticeLevelData.Item.flagsCode.Causing), True, False)
                    Dim blnReceiving As Boolean = If(itemITU IsNot Nothing AndAlso itemITU.code.HasFlag(IFIC_Processing.NoticeLevelData.Item.flagsCode.Receiving) OrElse
                                                    itemSC IsNot Nothing AndAlso itemSC.code.HasFlag(IFIC_Processing.NoticeLevelData.Item.flagsCode.Receiving), True, False)
                    Dim blnArc As Boolean = If(itemITU IsNot Nothing AndAlso itemITU.code.HasFlag(IFIC_Processing.NoticeLevelData.Item.flagsCode.Arc) OrElse
                                                itemSC IsNot Nothing AndAlso itemSC.code.HasFlag(IFIC_Processing.NoticeLevelData.Item.flagsCode.Arc), True, False)
                    Dim blnOptional As Boolean = If(itemITU IsNot Nothing AndAlso itemITU.code.HasFlag(IFIC_Processing.NoticeLevelData.Item.flagsCode.Opt) OrElse
                                                    itemSC IsNot Nothing AndAlso itemSC.code.HasFlag(IFIC_Processing.NoticeLevelData.Item.flagsCode.Opt), True, False)

                    ' Each cell carries display text and a separate sort value, which lets numeric
                    ' columns sort by number.
                    For Each col As ColumnHeader In lvData.Columns
                        Dim cell As ctrlListViewExtended.SubItem = Nothing
                        Select Case col.Name
                            Case "adm" : cell = New ctrlListViewExtended.SubItem(noticeData.Admin, noticeData.Admin)
                            Case "netOrg" : cell = New ctrlListViewExtended.SubItem(noticeData.NetworkOrganisation, noticeData.NetworkOrganisation)
                            Case "netName" : cell = New ctrlListViewExtended.SubItem(noticeData.SatelliteNetworkName, noticeData.SatelliteNetworkName)
                            ' Text comes from OrbitalPosition, for example -12.5 becomes "12.5 W",
                            ' while the raw nullable value is kept for sorting.
                            Case "orbPos" : cell = New ctrlListViewExtended.SubItem(OrbitalPosition(noticeData.OrbitalPosition), noticeData.OrbitalPosition)
                            Case "orbSep"
                                ' Separation is computed only when both the affected notice and
                                ' the interfering notice have an orbital position; otherwise the
                                ' cell shows "-".
                                If noticeData.OrbitalPosition.HasValue AndAlso Data.iNotice.OrbitalPosition.HasValue Then
                                    Dim orbSep As Single = FilingData.GeoData.OrbitalSeparation(noticeData.OrbitalPosition.Value, Data.iNotice.OrbitalPosition.Value)
                                    cell = New ctrlListViewExtended.SubItem(orbSep.ToString(), orbSep)
                                Else
                                    cell = New ctrlListViewExtended.SubItem("-", "-")
                                End If
                            Case "ntfRsn" : cell = New ctrlListViewExtended.SubItem(noticeData.NotificationReason().ToString(), noticeData.NotificationReason)
                            Case "status"
                                ' Defaults to "T". Only a processing status that parses as the
                                ' integer 50 shows "A"; non-numeric text or any other number stays
                                ' "T".
                                Dim status As String = "T"
                                Dim iStatus As Integer
                                If Integer.TryParse(noticeData.ProcessingStatus(), iStatus) AndAlso iStatus = 50 Then
                                    status = "A"
                                End If
                                cell = New ctrlListViewExtended.SubItem(status, status)
                            Case "ntcID" : cell = New ctrlListViewExtended.SubItem(noticeData.NoticeID.ToString, noticeData.NoticeID)
                            Case "C"
                                If blnCausing Then
                                    cell = New ctrlListViewExtended.SubItem("C", "C")
                                Else : cell = New ctrlListViewExtended.SubItem("", "")
                                End If
                            Case "R"
                                If blnReceiving Then
                                    cell = New ctrlListViewExtended.SubItem("R", "R")
                                Else : cell = New ctrlListViewExtended.SubItem("", "")
                                End If
                            Case "Arc"
                                If blnArc Then
                                    cell = New ctrlListViewExtended.SubItem("A", "A")
                                Else : cell = New ctrlListViewExtended.SubItem("", "")
                                End If
                            Case "Opt"
                                If blnArc Then
                                    cell = New ctrlListViewExtended.SubItem("O", "O")
                                Else : cell = New ctrlListViewExtended.SubItem("", "")
                                End If
                        End Select

                        'get background color for cell
                        Dim cellColor As Color? = Nothing
                        ' ColourCell is consulted only when the row has no colour; it currently
                        ' returns Nothing, so uncoloured rows keep the default background.
                        If Not rowColor.HasValue Then
                            cellColor = ColourCell(itemITU, itemSC, col.Name)
                        End If
                        If rowColor.HasValue Then
                            cell.backColor = rowColor.Value
                        ElseIf cellColor.HasValue Then
                            cell.backColor = cellColor.Value
                        End If

                        If cell IsNot Nothing Then
                            collection.Add(cell)
                        End If
                    Next

                    ' The extended item converts the cell collection into a standard ListViewItem,
                    ' using the list's font.
                    Dim itemAffected As ListViewItem = New ctrlListViewExtended.Item(Nothing, collection).ToItem(lvData.Font)
                    ' A fresh cache with only the home index is attached; results are filled in
                    ' later by PerformNetworkAnalysis.
                    itemAffected.Tag = New ItemCache(homeIdx)

                    workingData.Add(itemAffected)
                End If
            Next
        Next

        ' Existing rows are cleared in both branches, so a repeated call never duplicates rows.
        lvData.Items.Clear()
        ' BeginUpdate/EndUpdate around AddRange avoids repainting per row. The split panels then
        ' switch between the list and the message.
        If workingData.Count > 0 Then
            lvData.BeginUpdate()
            lvData.Items.AddRange(workingData.ToArray)
            lvData.EndUpdate()

            splitCompatibility.Panel2Collapsed = False
            splitCompatibility.Panel1Collapsed = True
        Else
            ' The refresh button is hidden because there is nothing to refresh on this path.
            lblCompatibility.Text = "No affected network data found."
            btnCompatibilityRefresh.Visible = False

            splitCompatibility.Panel1Collapsed = False
            splitCompatibility.Panel2Collapsed = True
        End If
    End Sub

    ''' <summary>
    ''' Formats a longitude: negative values become west and others east, using the absolute value
    ''' (0 gives "0 E"). A missing value means a non-geostationary network, shown as "NGSO".
    ''' </summary>
    Private Function OrbitalPosition(ByVal orbPos As Single?) As String
        If orbPos.HasValue Then
            If orbPos < 0 Then
                Return Math.Abs(orbPos.Value).ToString & " W"
            Else : Return Math.Abs(orbPos.Value).ToString & " E"
            End If
        Else : Return "NGSO"
        End If
    End Function
#End Region

#Region "Button colouring"
    ''' <summary>
    ''' Browsing needs exactly one row, since tool_Click reads a single selected item.
    ''' </summary>
    Private Sub UpdateButtons()
        'tool click
        toolBrowseData.Enabled = False

        'Run only if 1 item is selected 
        If lvData.SelectedItems.Count = 1 Then
            toolBrowseData.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Picks a row colour and at the same time lowers the tab State toward the most severe case
    ''' seen. Because State is only ever lowered, after all rows it holds the smallest enum value
    ''' met.
    ''' </summary>
    Private Function ColourRow(ByVal itemITU As IFIC_Processing.NoticeLevelData.Item, ByVal itemSC As IFIC_Processing.NoticeLevelData.Item) As Color?
        ' Only when both the ITU and SC analyses are Completed are rows compared; otherwise State
        ' is capped at B_SC_ITU and nothing is coloured.
        If analysisITU = IFIC_Processing.ItemTag.enumprocessState.Completed AndAlso analysisSC = IFIC_Processing.ItemTag.enumprocessState.Completed Then
            If itemITU IsNot Nothing AndAlso itemSC IsNot Nothing Then
                ' A network present in both sources lowers State but keeps the default colour.
                If State > IFIC_Processing.tabState.B_SC_ITU Then State = IFIC_Processing.tabState.B_SC_ITU
            ElseIf itemITU IsNot Nothing Then
                If State > IFIC_Processing.tabState.D_notSC_ITU Then State = IFIC_Processing.tabState.D_notSC_ITU
                Return frmIFICProcessing.COLOUR_YELLOW
            ElseIf itemSC IsNot Nothing AndAlso itemSC.RequireComment Then
                If State > IFIC_Processing.tabState.A_SC_notITU Then State = IFIC_Processing.tabState.A_SC_notITU
                Return frmIFICProcessing.COLOUR_RED
            ElseIf itemSC IsNot Nothing AndAlso itemSC.OptionalComment Then
                If State > IFIC_Processing.tabState.C_SCoptional_notITU Then State = IFIC_Processing.tabState.C_SCoptional_notITU
                Return frmIFICProcessing.COLOUR_BLUE
            End If
        Else
            ' An unfinished analysis on either side caps State at B_SC_ITU, the same as the agreed
            ' case.
            If State > IFIC_Processing.tabState.B_SC_ITU Then State = IFIC_Processing.tabState.B_SC_ITU
        End If
        ' Reached for agreed rows, for SC-only rows needing no comment, and for rows whose
        ' analyses are not both complete.
        Return Nothing
    End Function
    ''' <summary>
    ''' Hook for per-cell colouring by column; it has no rules yet and always yields no colour.
    ''' </summary>
    Private Function ColourCell(ByVal itemITU As IFIC_Processing.NoticeLevelData.Item, ByVal itemSC As IFIC_Processing.NoticeLevelData.Item, ByVal columnName As String) As Color?
        Return Nothing
    End Function

#End Region

#Region "Object selection change"
    ''' <summary>
    ''' Double-click always restarts the analysis: the cached result is replaced by an empty cache
    ''' with the same home index before PerformNetworkAnalysis runs.
    ''' </summary>
    Private Sub lvData_DoubleClick(sender As Object, e As EventArgs) Handles lvData.DoubleClick
        'Run only if 1 item is selected 
        If lvData.SelectedItems.Count = 1 Then
            Dim currentItem As ListViewItem = lvData.SelectedItems(0)
            If TypeOf (currentItem.Tag) Is ItemCache Then
                Dim cache As ItemCache = CType(currentItem.Tag, ItemCache)
                ' Clearing Data and blnProcessed here keeps the new result from being unioned into
                ' frequencies left over from an earlier run.
                cache = New ItemCache(cache.Index)
                currentItem.Tag = cache

                ' Perform Network analysis
                PerformNetworkAnalysis(currentItem)
            Else
                ctrlResult.ShowNoData()
            End If
        Else
            ctrlResult.ShowNoItem()
        End If
    End Sub
    ''' <summary>
    ''' Any selection change first cancels a running analysis, then shows the cached result for a
    ''' single processed row, or a placeholder otherwise.
    ''' </summary>
    Private Sub lvData_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvData.SelectedIndexChanged
        'cancel other processes
        CancelRunningProcesses()

        'Run only if 1 item is selected 
        If lvData.SelectedItems.Count = 1 Then
            Dim currentItem As ListViewItem = lvData.SelectedItems(0)
            If TypeOf (currentItem.Tag) Is ItemCache Then
                Dim cache As ItemCache = CType(currentItem.Tag, ItemCache)

                'if previously analyzed
                If cache.blnProcessed Then
                    ' Shows the stored clone, so repeated selection does not recompute.
                    ctrlResult.UpdateData(cache.Data)
                    ' Focus is returned to the list because updating the result pane may take it.
                    lvData.Focus()  'focus control back to lvData
                Else
                    ctrlResult.ShowNoData()
                End If
            Else
                ctrlResult.ShowNoData()
            End If
        Else
            ctrlResult.ShowNoItem()
        End If

        UpdateButtons()
    End Sub
#End Region

#Region "tool click"
    ''' <summary>
    ''' One handler serves all tool items and dispatches on the sender's type and name. The split
    ''' button's main click falls through to the text export.
    ''' </summary>
    Private Sub tool_Click(sender As Object, e As EventArgs) Handles toolBrowseData.Click, toolExportText.Click, toolExportCSV.Click, toolExport.ButtonClick
        If TypeOf (sender) Is ToolStripButton Then
            If CType(sender, ToolStripButton).Name = toolBrowseData.Name Then
                If lvData.SelectedItems.Count <> 1 Then Exit Sub

                Dim objItem As ListViewItem = lvData.SelectedItems(0)
                If TypeOf objItem.Tag IsNot ItemCache Then Exit Sub
                Dim cache As ItemCache = CType(objItem.Tag, ItemCache)

                ' Indices 7 and 2 are the ntcID and netName cells, given the column order from
                ' InitializeColumns; CInt below requires the ID text to be numeric.
                Dim strNoticeID = objItem.SubItems(7).Text
                Dim strNetworkName = objItem.SubItems(2).Text

                ' The parent receives the network name, the notice ID and the home index needed to
                ' locate the home data.
                OnBrowseToHomeData(New IFIC_Processing.HomeDataEventArgs(strNetworkName, CInt(strNoticeID), cache.Index))
            End If
        ElseIf TypeOf (sender) Is ToolStripSplitButton Then
            If CType(sender, ToolStripSplitButton).Name = toolExport.Name Then
                ' Calls itself with the text menu item as sender, which takes the
                ' ToolStripMenuItem branch.
                tool_Click(toolExportText, Nothing)
            End If
        ElseIf TypeOf (sender) Is ToolStripMenuItem Then
            Select Case CType(sender, ToolStripMenuItem).Name
                Case toolExportText.Name
                    ' The file name is derived from the provision text plus a fixed suffix; the
                    ' other arguments are passed through to FileOperations unchanged.
                    Dim file = FileOperations.FileOperations.ConstructOutputFileName(Provision.ToString & " Affected Networks", "txt", True, Nothing)

                    Using sw As New IO.StreamWriter(file.FullName)
                        ' Exports with tab separators; the CSV branch uses the current culture's
                        ' list separator instead, which may be ";" rather than ",".
                        sw.Write(lvData.ExportData(True, False, vbTab, True))
                    End Using

                    ' The exported file is opened only when the control is hosted in a frmDock;
                    ' otherwise it is only written.
                    If TypeOf (Me.ParentForm) Is frmDock Then
                        Main.OpenLink(DirectCast(Me.ParentForm, frmDock), file.FullName)
                    End If
                Case toolExportCSV.Name
                    Dim file = FileOperations.FileOperations.ConstructOutputFileName(Provision.ToString & " Affected Networks", "csv", True, Nothing)

                    Using sw As New IO.StreamWriter(file.FullName)
                        sw.Write(lvData.ExportData(True, False, Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator, True))
                    End Using

                    If TypeOf (Me.ParentForm) Is frmDock Then
                        Main.OpenLink(DirectCast(Me.ParentForm, frmDock), file.FullName)
                    End If
            End Select
        End If
    End Sub
#End Region

#Region "API Resolution of Difficulties"
    ''' <summary>
    ''' Single analysis engine shared by all rows; its result events are routed into curItemCache
    ''' through the handlers below.
    ''' </summary>
    Dim WithEvents api_res As New Coordination.API_ResolutionOfDifficulties

    ''' <summary>
    ''' Progress reports are drawn only while the current run is not cancelled, so a cancelled run
    ''' stops updating the pane.
    ''' </summary>
    Private Sub ProgressChanged(sender As Object, e As Coordination.ProgressEventArgs)
        If csCalculate.IsCancellationRequested = False Then
            ctrlResult.ShowProgress(e.intPercent, e.strMessage)
        End If
    End Sub

    ''' <summary>
    ''' Result of the analysis in progress. The No9_3 and No9_5B handlers add to it, which is why
    ''' only one analysis may run at a time.
    ''' </summary>
    Dim curItemCache As ItemCache
    ''' <summary>
    ''' Accumulates only when this control's provision is No9_3. Each result's frequencies are
    ''' unioned into the uplink or downlink set by beam direction; any other direction is ignored.
    ''' </summary>
    Private Sub api_res_No9_3(sender As Object, e As Coordination.API_ResolutionOfDifficulties.ResultEventArgs) Handles api_res.No9_3
        With curItemCache
            If Provision.Data = Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_3 Then
                If .Data Is Nothing Then
                    .Data = New ctrlFreqResult.FreqResultData(New Frequencies(), New Frequencies())
                End If

                ' Data is created lazily on the first result, so a run with no results leaves Data
                ' as Nothing.
                Select Case e.vBeam.EmissionDirection
                    Case FilingData.BeamData.typEmissionDirection.Uplink
                        .Data.freqUp = .Data.freqUp.Union(e.freq)

                    Case FilingData.BeamData.typEmissionDirection.Downlink
                        .Data.freqDn = .Data.freqDn.Union(e.freq)
                End Select
            End If
        End With
    End Sub
    ''' <summary>
    ''' Same accumulation as the No9_3 handler, but only for the No9_5B provision.
    ''' </summary>
    Private Sub api_res_No9_5B(sender As Object, e As Coordination.API_ResolutionOfDifficulties.ResultEventArgs) Handles api_res.No9_5B
        With curItemCache
            If Provision.Data = Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_5B Then
                If .Data Is Nothing Then
                    .Data = New ctrlFreqResult.FreqResultData(New Frequencies(), New Frequencies())
                End If

                Select Case e.vBeam.EmissionDirection
                    Case FilingData.BeamData.typEmissionDirection.Uplink
                        .Data.freqUp = .Data.freqUp.Union(e.freq)

                    Case FilingData.BeamData.typEmissionDirection.Downlink
                        .Data.freqDn = .Data.freqDn.Union(e.freq)
                End Select
            End If
        End With
    End Sub

    ''' <summary>
    ''' The API's error, message and warning events are passed on unchanged through this control's
    ''' own events.
    ''' </summary>
    Private Sub api_res_ErrorOccured(sender As Object, e As Coordination.InterfaceDataEventArgs) Handles api_res.ErrorOccurred
        OnErrorOccurred(e)
    End Sub
    Private Sub api_res_MessageOccured(sender As Object, e As Coordination.InterfaceDataEventArgs) Handles api_res.MessageOccurred
        OnMessageOccurred(e)
    End Sub
    Private Sub api_res_WarningOccured(sender As Object, e As Coordination.InterfaceDataEventArgs) Handles api_res.WarningOccurred
        OnWarningOccurred(e)
    End Sub

    ''' <summary>
    ''' Runs the analysis for one row, or queues it when another run is active. On a busy call, the
    ''' request replaces any queued one and cancels the active run unless it is for the same row.
    ''' The Finally block then starts whichever item is queued.
    ''' </summary>
    Private Async Sub PerformNetworkAnalysis(objItem As ListViewItem)
        'cancel other processes
        If csCalculate IsNot Nothing Then
            'add this request to queue
            objQueuePerformNetworkAnalysis = objItem
            ' Re-requesting the row already being analysed only queues it, so it runs again after
            ' the current run ends rather than being interrupted.
            If objItem IsNot objPerformNetworkAnalysis Then
                csCalculate.Cancel()
            End If
            Exit Sub
        Else
            'get a new token and remove from queue
            Dim progress = New Progress(Of Coordination.ProgressEventArgs)
            ' Progress(Of T) raises ProgressChanged on the context it was created on, here the UI
            ' thread, so ProgressChanged may touch controls.
            AddHandler progress.ProgressChanged, AddressOf ProgressChanged
            ' The queue slot is cleared before starting, so this run is not repeated by its own
            ' Finally unless a new request arrives meanwhile.
            objQueuePerformNetworkAnalysis = Nothing
            objPerformNetworkAnalysis = objItem
            ' The token source is created before ShowLoading, which receives it.
            csCalculate = New CancellationTokenSource
            ctrlResult.ShowLoading(csCalculate)

            Try
                Dim intNoticeID As Integer
                ' Needs a numeric notice ID in column 7 and an ItemCache tag; otherwise the run
                ' ends silently and only the Finally cleanup happens.
                If Integer.TryParse(objItem.SubItems(7).Text, intNoticeID) AndAlso TypeOf objItem.Tag Is ItemCache Then
                    curItemCache = CType(objItem.Tag, ItemCache)

                    Dim _iNotice As FilingData.NoticeData = Data.iNotice

                    ' The affected network's notice is fetched from the parent again by home index
                    ' and notice ID, as in DisplayData.
                    Dim subargs As New IFIC_Processing.RequestHomeDataEventArgs(curItemCache.Index, intNoticeID, Nothing)
                    OnRequestHomeData(subargs)
                    Dim _rNotice As FilingData.NoticeData = subargs.Notice

                    ' Both notices are prepared for the API off the UI thread and in sequence,
                    ' then the comparison runs with the same token, so a cancel stops the chain at
                    ' the next check.
                    If _rNotice IsNot Nothing AndAlso _iNotice IsNot Nothing Then
                        'PopulateAPIResolutionOfDifficulties
                        Await Task.Run(Function() _rNotice.PopulateAPIResolutionOfDifficulties(Nothing, csCalculate.Token))
                        ' The interfering notice is prepared after the affected one; both must
                        ' finish before api_res.Run starts.
                        Await Task.Run(Function() _iNotice.PopulateAPIResolutionOfDifficulties(Nothing, csCalculate.Token))

                        ' Set before each run on the shared api_res object.
                        api_res.IgnoreIncumbent44NewNot = True
                        ' The result events raised during Run add frequencies to curItemCache.
                        Await Task.Run(Function() api_res.Run(_rNotice, _iNotice, progress, csCalculate.Token))

                        'set processed
                        curItemCache.blnProcessed = True
                        ' Storing a clone and clearing curItemCache keeps late events from
                        ' changing the stored result.
                        objItem.Tag = curItemCache.Clone()
                        curItemCache = Nothing
                        ' Refreshes the result pane through the selection logic, so the result is
                        ' shown only if a single processed row is selected.
                        lvData_SelectedIndexChanged(Nothing, Nothing)
                    End If
                End If
            Catch ex As OperationCanceledException
                ' After cancellation, the pane is reset only if this run's row is still the sole
                ' selection; otherwise the newly selected row's view is left alone.
                If lvData.SelectedItems.Count = 1 AndAlso lvData.SelectedItems(0) Is objItem Then
                    ctrlResult.ShowNoData()
                End If
            Finally
                ' The handler is removed from this run's progress object, so a later run's object
                ' does not stack handlers.
                RemoveHandler progress.ProgressChanged, AddressOf ProgressChanged
                'get rid of token
                If csCalculate IsNot Nothing Then
                    ' Disposing and clearing the token marks the control as idle, which lets the
                    ' queued call below start rather than being queued again.
                    csCalculate.Dispose()
                    csCalculate = Nothing
                End If

                ' now check if there is any other queued analysis
                If objQueuePerformNetworkAnalysis IsNot Nothing Then
                    ' The queued call is not awaited; it runs as a new Async Sub and clears the
                    ' queue slot itself.
                    PerformNetworkAnalysis(objQueuePerformNetworkAnalysis)
                End If
            End Try
        End If
    End Sub
#End Region

End Class
