' Hosts a list of networks affected under the 11.28.1 coordination provision for one studied
' notice, and runs a per-network analysis on demand. Initialize stores the item tag, takes the ITU
' and studied-case notice data for the provision, builds the columns, and fills the list through
' DisplayData. DisplayData gets indexes and notices from the host through the RequestIndexData and
' RequestHomeData events. Double-clicking a row starts PerformNetworkAnalysis, which feeds
' frequency results from the Article11_28_1 events into curItemCache. The finished result is
' stored on the row's Tag for later display. Only one analysis runs at a time: csCalculate marks a
' run in progress, and a single queued row is started when that run ends.
Imports System.IO
Imports ZendaDor.IFIC_Processing
Imports ZendaDor.Coordination

Public Class ctrl11_28_1_AffectedNetworks
    Implements IFIC_Processing.CoordinationRequirements

#Region "Local objects."
    ''' <summary>
    ''' The coordination provision
    ''' </summary>
    Public Provision As Coordination.Space_Coordination_Provision = Nothing
    ''' <summary>
    ''' EPFD specific cache for holding the EPFD data associated with an item within the list view.
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable>
    Private Class ItemCache
        ''' <summary>
        ''' Holds the pfd data required for the presentation of the results.
        ''' </summary>
        Public Data As ctrlFreqResult.FreqResultData = Nothing
        ''' <summary>
        ''' The database index identifing the ITU data
        ''' </summary>
        Public Index As Integer = -1
        ''' <summary>
        ''' Flag indicating that the analysis has been performed previously
        ''' and is cached within this instance.
        ''' </summary>
        Public blnProcessed As Boolean = False

        Public Sub New()

        End Sub

        Public Sub New(_index As Integer)
            Index = _index
        End Sub

        ''' <summary>
        ''' Returns a new cache with the same Index and processed flag, and Data set through
        ''' Data.Clone when Data exists. PerformNetworkAnalysis stores this copy on the row, so the
        ''' row's Tag is a different object from curItemCache, which is then cleared.
        ''' </summary>
        Public Function Clone() As ItemCache
            Dim tmp As New ItemCache
            With tmp
                If (Data IsNot Nothing) Then .Data = Data.Clone
                .Index = Index
                .blnProcessed = blnProcessed
            End With

            Return tmp
        End Function
    End Class
#End Region
#Region "Private variables"
    Public Property Admin As String Implements CoordinationRequirements.Admin
    Public Property NetworkOrganisation As String Implements CoordinationRequirements.NetworkOrganisation

    ''' <summary>
    ''' Item with initialized coordination data. This is used in the validation of data.
    ''' </summary>
    ''' <remarks>If <c>NULL</c>, then no initialized data is available.</remarks>
    Public Data As IFIC_Processing.ItemTag

    ''' <summary>
    ''' record the current workflow state
    ''' </summary>
    ''' <remarks></remarks>
    Private _state As tabState = tabState.E_NoData

    ''' <summary>
    ''' The current workflow state
    ''' </summary>
    Public Property State As tabState Implements CoordinationRequirements.State
        Get
            Return _state
        End Get
        Set(value As tabState)
            ' The event is raised on every set, even when the value does not change. ColourRow
            ' sets this property while DisplayData builds rows, so listeners may be notified
            ' several times during one fill.
            _state = value
            OnStateChanged(New StateChangedEventArgs(value))
        End Set
    End Property

    ''' <summary>
    ''' Analysis state for current ITU data
    ''' </summary>
    ''' <remarks></remarks>
    Private analysisITU As IFIC_Processing.ItemTag.enumprocessState = IFIC_Processing.ItemTag.enumprocessState.NotPerformed
    ''' <summary>
    ''' Analysis state for current SC data
    ''' </summary>
    ''' <remarks></remarks>
    Private analysisSC As IFIC_Processing.ItemTag.enumprocessState = IFIC_Processing.ItemTag.enumprocessState.NotPerformed

    ''' <summary>
    ''' Notice-level results for the chosen provision, found in Initialize from the ITU and
    ''' studied-case notices. Either may be Nothing, and DisplayData then treats that side as having
    ''' no items.
    ''' </summary>
    Private dataITU As NoticeLevelData = Nothing
    Private dataSC As NoticeLevelData = Nothing

    ''' <summary>
    ''' Runs the 11.28.1 analysis. Its events are handled further down: frequency results are merged
    ''' into curItemCache and errors, warnings and messages are passed on to this control's events.
    ''' </summary>
    Private WithEvents art11_28_1 As New Coordination.Article11_28_1

#End Region

#Region "Asynchronous calculations"
    ''' <summary>
    ''' Cache of the row being analysed. The No11_28_1 handler writes results into it while a run is
    ''' in progress, and it is set back to Nothing once a run completes.
    ''' </summary>
    Private curItemCache As ItemCache      'current item being processed
    ''' <summary>
    ''' While this is not Nothing, an analysis run is in progress. PerformNetworkAnalysis creates
    ''' it, and only that method's Finally block disposes it and sets it back to Nothing.
    ''' </summary>
    Private csCalculate As System.Threading.CancellationTokenSource = Nothing   'cancellation source for the asynchronous calculation mechanism
    ''' <summary>
    ''' Holds at most one waiting row. A newer request replaces an older one, and the Finally block
    ''' of the current run starts the queued row.
    ''' </summary>
    Private objQueuePerformNetworkAnalysis As ListViewItem = Nothing                       'queue the perform network analysis
    Private objPerformNetworkAnalysis As ListViewItem = Nothing                            'currently performed network analysis
#End Region
#Region "Custom events"
    Public Event BrowseToHomeData As EventHandler(Of IFIC_Processing.HomeDataEventArgs) Implements CoordinationRequirements.BrowseToHomeData
    Public Event BrowseToInterfererData As EventHandler(Of IFIC_Processing.InterfererDataEventArgs) Implements CoordinationRequirements.BrowseToInterfererData
    Public Event RequestAllHomeData As EventHandler(Of IFIC_Processing.RequestAllHomeDataEventArgs) Implements CoordinationRequirements.RequestAllHomeData
    Public Event RequestHomeData As EventHandler(Of IFIC_Processing.RequestHomeDataEventArgs) Implements CoordinationRequirements.RequestHomeData
    Public Event RequestIndexData As EventHandler(Of IFIC_Processing.RequestIndexDataEventArgs) Implements CoordinationRequirements.RequestIndexData
    Public Event ShowForm As EventHandler(Of IFIC_Processing.ShowFormEventArgs) Implements CoordinationRequirements.ShowForm
    Public Event StateChanged As EventHandler(Of StateChangedEventArgs) Implements CoordinationRequirements.StateChanged
    Public Event ErrorOccurred As EventHandler(Of InterfaceDataEventArgs) Implements CoordinationRequirements.ErrorOccurred
    Public Event WarningOccurred As EventHandler(Of InterfaceDataEventArgs) Implements CoordinationRequirements.WarningOccurred
    Public Event MessageOccurred As EventHandler(Of InterfaceDataEventArgs) Implements CoordinationRequirements.MessageOccurred
#End Region


#Region "New and initialisation"
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Me.toolExportText.Image = FileOperations.FileOperations.ImageTXT
        Me.toolExportCSV.Image = FileOperations.FileOperations.ImageCSV
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Initializes the calculated data for the given item tag.
    ''' </summary>
    ''' <param name="_data">Initialized coordination data</param>
    ''' <remarks></remarks>
    Public Sub Initialize(_Admin As String, _NetworkOrganisation As String, _prov As Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision, _data As IFIC_Processing.ItemTag)

        ' Order matters. Data must be set before its process states and notices are read. Columns
        ' must exist before DisplayData, because DisplayData picks each cell's value by column
        ' name. Passing Nothing for _data fails at the next lines.
        Admin = _Admin
        NetworkOrganisation = _NetworkOrganisation
        Data = _data
        ' Provision wraps the enum value. Later steps use it to look up the notice data, to check
        ' which provision applies in the No11_28_1 handler, and to name export files.
        Provision = New Space_Coordination_Provision(_prov)

        analysisITU = Data.processStateITU
        analysisSC = Data.processStateSC

        dataITU = NoticeLevelData.FindDataByProvision(Provision, Data.noticeITU)
        dataSC = NoticeLevelData.FindDataByProvision(Provision, Data.noticeSC)

        InitializeColumns()
        ctrlResult.ShowNoItem()
        DisplayData()
        UpdateButtons()
    End Sub

    Public Sub CancelRunningProcesses()
        ' This only signals cancellation. Disposing the source and starting any queued row happen
        ' in the Finally block of PerformNetworkAnalysis when the awaited task ends.
        If (csCalculate IsNot Nothing) Then
            csCalculate.Cancel()
        End If
    End Sub

    ''' <summary>
    ''' The On... methods raise the matching interface events with this control as sender. Because
    ''' they are overridable, a derived control can intercept any notification before it is raised.
    ''' </summary>
    Protected Overridable Sub OnBrowseToHomeData(e As HomeDataEventArgs)
        RaiseEvent BrowseToHomeData(Me, e)
    End Sub
    Protected Overridable Sub OnBrowseToInterfererData(e As InterfererDataEventArgs)
        RaiseEvent BrowseToInterfererData(Me, e)
    End Sub
    Protected Overridable Sub OnRequestAllHomeData(e As RequestAllHomeDataEventArgs)
        RaiseEvent RequestAllHomeData(Me, e)
    End Sub

    Protected Overridable Sub OnRequestHomeData(e As RequestHomeDataEventArgs)
        RaiseEvent RequestHomeData(Me, e)
    End Sub

    Protected Overridable Sub OnRequestIndexData(e As RequestIndexDataEventArgs)
        RaiseEvent RequestIndexData(Me, e)
    End Sub

    Protected Overridable Sub OnShowForm(e As ShowFormEventArgs)
        RaiseEvent ShowForm(Me, e)
    End Sub

    Protected Overridable Sub OnStateChanged(e As StateChangedEventArgs)
        RaiseEvent StateChanged(Me, e)
    End Sub

    Protected Overridable Sub OnErrorOccurred(e As InterfaceDataEventArgs)
        RaiseEvent ErrorOccurred(Me, e)
    End Sub

    Protected Overridable Sub OnWarningOccurred(e As InterfaceDataEventArgs)
        RaiseEvent WarningOccurred(Me, e)
    End Sub

    Protected Overridable Sub OnMessageOccurred(e As InterfaceDataEventArgs)
        RaiseEvent MessageOccurred(Me, e)
    End Sub

    Private Sub InitializeColumns()
        ' The headers are first built in a collection owned by a throwaway ListView. Each is then
        ' cloned into lvData with its key copied to Name, because DisplayData and the exports find
        ' columns by that key.
        Dim tmpCol As New ListView.ColumnHeaderCollection(New ListView)

        tmpCol.Add("adm", "Admin", 60)
        tmpCol.Add("netOrg", "Sat. Org.", 60)
        tmpCol.Add("netName", "Sat. Network.", 130)
        tmpCol.Add("orbPos", "Orb. Long.", 65)
        tmpCol.Add("orbSep", "Orb. Sep.", 65)
        tmpCol.Add("ntfRsn", "Ntf. Rsn.", 60)
        tmpCol.Add("status", "A/T", 40)
        ' The order of these columns fixes the sub-item positions. tool_Click and
        ' PerformNetworkAnalysis read the network name at index 2 and the Id. No. at index 7, so
        ' adding or reordering columns must keep those positions.
        tmpCol.Add("ntcID", "Id. No.", 75)

        lvData.Columns.Clear()
        For Each tmp As ColumnHeader In tmpCol
            Dim col As ColumnHeader = tmp.Clone
            col.Name = tmp.Name
            col.TextAlign = HorizontalAlignment.Center
            lvData.Columns.Add(col)
        Next
    End Sub

    Private Sub DisplayData()
        Dim lstItemsView As New List(Of ListViewItem)

        Dim lstITU As List(Of Integer) = New List(Of Integer)  'initialize array
        If (dataITU IsNot Nothing) Then lstITU = dataITU.RetrieveNoticeList()

        Dim lstStudiedCase As List(Of Integer) = New List(Of Integer)  'initialize array
        If (dataSC IsNot Nothing) Then lstStudiedCase = dataSC.RetrieveNoticeList()

        'union all items together into a sorted list
        Dim lstReference As List(Of Integer) = lstITU.Union(lstStudiedCase).ToList()
        ' The union merges notice indexes from both sources into one list, and Sort puts them in
        ' ascending order. For example, ITU [12, 5] and studied case [5, 9] give [5, 9, 12].
        lstReference.Sort()

        'remove any identical references
        Dim lstDistinct As New HashSet(Of Integer)
        If (lstReference IsNot Nothing) Then
            For Each aIndex As Integer In lstReference
                lstDistinct.Add(aIndex)
            Next
        End If

        'now process each remaining item
        For Each indexNetwork As Integer In lstDistinct
            ' The host's RequestIndexData handler is expected to fill the supplied empty list with
            ' the assignment indexes linked to this network. If no handler adds anything, the
            ' network produces no rows.
            Dim args As New IFIC_Processing.RequestIndexDataEventArgs(indexNetwork, New List(Of Integer))
            OnRequestIndexData(args)

            Dim lstIndex As List(Of Integer) = args.lstIndex   'extract all index to which this network relates

            Dim itemITU As NoticeLevelData.Item = Nothing
            ' The ITU item is looked up by network index only, while the studied-case item below
            ' is matched on both the assignment and the network. So one ITU item can mark every
            ' assignment of that network.
            If (dataITU IsNot Nothing) Then itemITU = dataITU.FindItem(indexNetwork)

            For Each indexAssignment In lstIndex
                Dim itemSC As NoticeLevelData.Item = Nothing
                If (dataSC IsNot Nothing) Then itemSC = dataSC.FindItem(indexAssignment, indexNetwork)

                ' A row is produced for each assignment with an ITU or studied-case item whose
                ' notice the host supplies through RequestHomeData. For example, network 7 with
                ' assignments [3, 4] and an ITU item gives two rows, if both notices are returned.
                If ((itemITU IsNot Nothing) OrElse (itemSC IsNot Nothing)) Then
                    Dim netArgs As New IFIC_Processing.RequestHomeDataEventArgs(indexAssignment, indexNetwork, Nothing)
                    OnRequestHomeData(netArgs)

                    Dim objNetwork As FilingData.NoticeData = netArgs.Notice
                    If (objNetwork IsNot Nothing) Then
                        ' Create the item to be added to the List View
                        Dim lstSubItems As List(Of ctrlListViewExtended.SubItem) = New List(Of ctrlListViewExtended.SubItem)
                        ' ColourRow may also lower the control's State as a side effect, so
                        ' building the list also decides the tab's workflow state.
                        Dim rowColour As Color? = ColourRow(itemITU, itemSC)   'colour the entire row according to cause / receive code

                        ' Each flag is true when either source has it set on its code. For
                        ' example, ITU Receiving with studied-case Causing sets both blnCausing
                        ' and blnReceiving.
                        Dim blnCausing As Boolean = ((itemITU IsNot Nothing) AndAlso (itemITU.code.HasFlag(NoticeLevelData.Item.flagsCode.Causing))) _
                                        OrElse ((itemSC IsNot Nothing) AndAlso (itemSC.code.HasFlag(NoticeLevelData.Item.flagsCode.Causing)))
                        Dim blnReceiving As Boolean = ((itemITU IsNot Nothing) AndAlso (itemITU.code.HasFlag(NoticeLevelData.Item.flagsCode.Receiving))) _
                                        OrElse ((itemSC IsNot Nothing) AndAlso (itemSC.code.HasFlag(NoticeLevelData.Item.flagsCode.Receiving)))
                        Dim blnArticle4 As Boolean = ((itemITU IsNot Nothing) AndAlso (itemITU.code.HasFlag(NoticeLevelData.Item.flagsCode.Arc))) _
                                        OrElse ((itemSC IsNot Nothing) AndAlso (itemSC.code.HasFlag(NoticeLevelData.Item.flagsCode.Arc)))
                        Dim blnOption As Boolean = ((itemITU IsNot Nothing) AndAlso (itemITU.code.HasFlag(NoticeLevelData.Item.flagsCode.Opt))) _
                                        OrElse ((itemSC IsNot Nothing) AndAlso (itemSC.code.HasFlag(NoticeLevelData.Item.flagsCode.Opt)))

                        For Each col As ColumnHeader In lvData.Columns
                            Dim obj As ctrlListViewExtended.SubItem = Nothing
                            Dim cellColour As Color? = Nothing

                            Select Case col.Name
                                Case "adm"
                                    obj = New ctrlListViewExtended.SubItem(objNetwork.Admin, objNetwork.Admin)
                                Case "netOrg"
                                    obj = New ctrlListViewExtended.SubItem(objNetwork.NetworkOrganisation, objNetwork.NetworkOrganisation)
                                Case "netName"
                                    obj = New ctrlListViewExtended.SubItem(objNetwork.SatelliteNetworkName, objNetwork.SatelliteNetworkName)
                                Case "orbPos"
                                    ' The text shows the longitude with a W or E suffix, while the
                                    ' sort value stays the raw signed position.
                                    obj = New ctrlListViewExtended.SubItem(OrbitalPosition(objNetwork.OrbitalPosition), objNetwork.OrbitalPosition)
                                Case "orbSep"
                                    ' Separation can only be computed when both this network and
                                    ' the studied notice have an orbital position. Otherwise the
                                    ' cell shows "-" for both its text and its value.
                                    If (objNetwork.OrbitalPosition.HasValue AndAlso Data.iNotice.OrbitalPosition.HasValue) Then
                                        Dim value As Single = FilingData.GeoData.OrbitalSeparation(objNetwork.OrbitalPosition.Value, Data.iNotice.OrbitalPosition.Value)
                                        obj = New ctrlListViewExtended.SubItem(value.ToString, value)
                                    Else
                                        obj = New ctrlListViewExtended.SubItem("-", "-")
                                    End If
                                Case "ntfRsn"
                                    Dim Rsn As FilingData.NoticeData.typNotificationReason = objNetwork.NotificationReason
                                    obj = New ctrlListViewExtended.SubItem(Rsn.ToString, objNetwork.NotificationReason)
                                Case "status"
                                    Dim val As String = "T"
                                    Dim intVal As Integer
                                    ' Only a processing status that parses to exactly 50 shows
                                    ' "A". Any other number, or text that is not a number, shows
                                    ' "T".
                                    If (Integer.TryParse(objNetwork.ProcessingStatus, intVal)) Then
                                        If (intVal = 50) Then
                                            val = "A"
                                        End If
                                    End If
                                    obj = New ctrlListViewExtended.SubItem(val, val)
                                Case "ntcID"
                                    obj = New ctrlListViewExtended.SubItem(objNetwork.NoticeID.ToString, objNetwork.NoticeID)
                                Case "C"
                                    If (blnCausing) Then
                                        obj = New ctrlListViewExtended.SubItem("C", "C")
                                    Else
                                        obj = New ctrlListViewExtended.SubItem("", "")
                                    End If
                                Case "R"
                                    If (blnReceiving) Then
                                        obj = New ctrlListViewExtended.SubItem("R", "R")
                                    Else
                                        obj = New ctrlListViewExtended.SubItem("", "")
                                    End If
                                Case "Arc"
                                    If (blnArticle4) Then
                                        obj = New ctrlListViewExtended.SubItem("A", "A")
                                    Else
                                        obj = New ctrlListViewExtended.SubItem("", "")
                                    End If
                                Case "Opt"
                                    If (blnArticle4) Then
                                        obj = New ctrlListViewExtended.SubItem("O", "O")
                                    Else
                                        obj = New ctrlListViewExtended.SubItem("", "")
                                    End If
                            End Select

                            'colour the cell according to the code flag (provided know row colouring is empty)
                            '  Colours - ITU - Yellow
                            '            SC  - No Art. 9.1, Article 11.44 - Red
                            '                         Info Only - Blue
                            If (Not rowColour.HasValue) Then cellColour = ColourCell(itemITU, itemSC, col.Name)

                            If (rowColour.HasValue) Then
                                obj.backColor = rowColour.Value
                            ElseIf (cellColour.HasValue) Then
                                obj.backColor = cellColour.Value
                            End If

                            If (obj IsNot Nothing) Then lstSubItems.Add(obj)
                        Next

                        'create the item based on the provided sub-items
                        Dim vItem As ListViewItem = New ctrlListViewExtended.Item(Nothing, lstSubItems).ToItem(lvData.Font)
                        ' Each row starts with a fresh, unprocessed cache that only records its
                        ' assignment index. Results are added later by PerformNetworkAnalysis.
                        vItem.Tag = New ItemCache(indexAssignment)     'store cache data

                        lstItemsView.Add(vItem)
                    End If
                End If
            Next
        Next

        'add the constructed list into the list view
        lvData.Items.Clear()
        ' With rows present, the list panel is shown and the message panel hidden. With none, the
        ' message panel is shown instead and its refresh button is hidden. BeginUpdate and
        ' EndUpdate wrap the bulk add so the list is redrawn only once.
        If (lstItemsView.Count > 0) Then
            lvData.BeginUpdate()
            lvData.Items.AddRange(lstItemsView.ToArray)
            lvData.EndUpdate()

            Me.splitCompatibility.Panel2Collapsed = False
            Me.splitCompatibility.Panel1Collapsed = True
        Else
            lblCompatibility.Text = "No affected network data found."
            btnCompatibilityRefresh.Visible = False

            Me.splitCompatibility.Panel1Collapsed = False
            Me.splitCompatibility.Panel2Collapsed = True
        End If
    End Sub

    ''' <summary>
    ''' Negative longitudes are shown west and all others east, with the sign removed. For example,
    ''' -30.5 gives "30.5 W", 19.2 gives "19.2 E" and 0 gives "0 E". A position with no value gives
    ''' "NGSO".
    ''' </summary>
    Private Function OrbitalPosition(orbPos As Single?) As String
        If (orbPos.HasValue) Then
            If (orbPos < 0) Then
                Return Math.Abs(orbPos.Value).ToString & " W"
            Else
                Return Math.Abs(orbPos.Value).ToString & " E"
            End If
        Else
            Return "NGSO"
        End If
    End Function
    Private Sub UpdateButtons()
        toolBrowseData.Enabled = False

        If (lvData.SelectedItems.Count = 1) Then
            'enable the ability to browse to home and interferer data
            toolBrowseData.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Returns a row colour, lowering State on the way. State is only ever assigned a lower enum
    ''' value than it holds, so after all rows are built it holds the lowest value any row required.
    ''' </summary>
    Private Function ColourRow(itemITU As NoticeLevelData.Item, itemSC As NoticeLevelData.Item) As Color?
        ' Both the ITU and studied-case analyses must be Completed before a colour is chosen.
        ' Until then, every row only caps State at B_SC_ITU and no colour is returned.
        If (analysisITU = ItemTag.enumprocessState.Completed) AndAlso (analysisSC = ItemTag.enumprocessState.Completed) Then   'only process after both Studied and ITU data has been processed
            ' A network in both sources caps State at B_SC_ITU but returns no colour, so its cells
            ' fall through to ColourCell.
            If (itemITU IsNot Nothing) AndAlso (itemSC IsNot Nothing) Then
                If (State > tabState.B_SC_ITU) Then
                    State = tabState.B_SC_ITU
                End If
            ElseIf (itemITU IsNot Nothing) Then
                If (State > tabState.D_notSC_ITU) Then
                    State = tabState.D_notSC_ITU
                End If
                Return frmIFICProcessing.COLOUR_YELLOW
            ElseIf (itemSC IsNot Nothing) Then
                ' A studied-case-only item is red when a comment is required, or blue when a
                ' comment is optional. With neither, it gets no colour and leaves State unchanged.
                If (itemSC.RequireComment) Then
                    If (State > tabState.A_SC_notITU) Then
                        State = tabState.A_SC_notITU
                    End If
                    Return frmIFICProcessing.COLOUR_RED
                ElseIf (itemSC.OptionalComment) Then
                    If (State > tabState.C_SCoptional_notITU) Then
                        State = tabState.C_SCoptional_notITU
                    End If
                    Return frmIFICProcessing.COLOUR_BLUE
                End If
            End If
        Else
            If (State > tabState.B_SC_ITU) Then 'data is not complete
                State = tabState.B_SC_ITU
            End If
        End If

        Return Nothing  'default colour
    End Function

    Private Function ColourCell(itemITU As NoticeLevelData.Item, itemSC As NoticeLevelData.Item, columnName As String) As Color?

        'default return
        Return Nothing
    End Function
#End Region


#Region "Form interaction"
    Private Sub lvData_DoubleClick(sender As Object, e As EventArgs) Handles lvData.DoubleClick
        If (lvData.SelectedItems.Count = 1) Then
            Dim item As ListViewItem = lvData.SelectedItems(0)
            If (TypeOf item.Tag Is ItemCache) Then
                Dim objCache As ItemCache = item.Tag
                ' The cache is replaced with a fresh one that keeps only the index. Any earlier
                ' result is dropped, so the analysis starts again from empty frequency sets.
                objCache = New ItemCache(objCache.Index)
                item.Tag = objCache
                PerformNetworkAnalysis(item)
            Else
                ctrlResult.ShowNoData()
            End If
        Else
            ctrlResult.ShowNoItem()
        End If
    End Sub

    Private Sub lvData_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvData.SelectedIndexChanged
        'cancel any running calculations and refresh the display.
        CancelRunningProcesses()

        If (lvData.SelectedItems.Count = 1) Then
            Dim item As ListViewItem = lvData.SelectedItems(0)

            If (TypeOf item.Tag Is ItemCache) Then  'contains cached data
                Dim objCache As ItemCache = item.Tag

                ' Stored results are shown only once a run has completed. An unprocessed row shows
                ' the no-data view rather than partial frequencies.
                If (objCache.blnProcessed) Then
                    ctrlResult.UpdateData(objCache.Data)
                    lvData.Focus()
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

    Private Sub tool_Click(sender As Object, e As EventArgs) Handles toolBrowseData.Click _
                                                                   , toolExportText.Click, toolExportCSV.Click _
                                                                   , toolExport.ButtonClick


        If (TypeOf sender Is ToolStripButton) Then
            Select Case DirectCast(sender, ToolStripButton).Name
                Case toolBrowseData.Name
                    If (lvData.SelectedItems.Count = 1) Then
                        Dim item As ListViewItem = lvData.SelectedItems(0)

                        If (TypeOf item.Tag Is ItemCache) Then  'contains cached data
                            Dim objCache As ItemCache = item.Tag

                            ' The Id. No. and network name are read by column position, which
                            ' relies on the order set in InitializeColumns. CInt throws if the Id.
                            ' No. text cannot be converted.
                            Dim strId As String = item.SubItems(7).Text
                            Dim strNetworkName As String = item.SubItems(2).Text

                            OnBrowseToHomeData(New IFIC_Processing.HomeDataEventArgs(strNetworkName, CInt(strId), objCache.Index))
                        End If
                    End If
            End Select
        ElseIf (TypeOf sender Is ToolStripSplitButton) Then
            ' Clicking the main part of the split button runs the same path as the text export
            ' menu item.
            Select Case DirectCast(sender, ToolStripSplitButton).Name
                Case toolExport.Name
                    tool_Click(toolExportText, Nothing)
            End Select
        ElseIf (TypeOf sender Is ToolStripMenuItem) Then
            Select Case DirectCast(sender, ToolStripMenuItem).Name
                Case toolExportText.Name
                    ' The text export uses tab separators. The CSV export below uses the current
                    ' culture's list separator, such as a comma, instead of a fixed character.
                    Dim file As FileInfo = FileOperations.FileOperations.ConstructOutputFileName(Me.Provision.ToString & " Affected Networks", "txt", True, Nothing)

                    Using oSW As New StreamWriter(file.FullName)
                        oSW.Write(Me.lvData.ExportData(True, False, vbTab, True))
                    End Using

                    ' The written file is only opened automatically when the control is hosted in
                    ' a frmDock. It is still written in every case.
                    If (Me.ParentForm IsNot Nothing) AndAlso (TypeOf Me.ParentForm Is frmDock) Then
                        Main.OpenLink(Me.ParentForm, file.FullName)
                    End If
                Case toolExportCSV.Name
                    Dim file As FileInfo = FileOperations.FileOperations.ConstructOutputFileName(Me.Provision.ToString & " Affected Networks", "csv", True, Nothing)
                    Using oSW As New StreamWriter(file.FullName)
                        oSW.Write(Me.lvData.ExportData(True, False, System.Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator, True))
                    End Using

                    If (Me.ParentForm IsNot Nothing) AndAlso (TypeOf Me.ParentForm Is frmDock) Then
                        Main.OpenLink(Me.ParentForm, file.FullName)
                    End If
            End Select
        End If
    End Sub
#End Region

#Region "Until user input is modified"
    Private Sub ProgressChanged(sender As Object, e As ProgressEventArgs)
        'if ProgressChange (1st gen) versus ProgressChangeEx (2nd gen) considerations, 1st gen did not handle reentrancy very well; especially with respect to the   
        '   event being allocated (control was in the process of closing), in which a check of event arguments prior to accessing ensured reentrancy (multi-threading) 
        '   shouldn't be an issue.
        '   However, the object instance should be disposed as soon as possible on dispose of a control. Even so; GUI instructions occur on the GUI thread which form
        '   control hasn't been disposed and no refereces to a disposed object should occur, so this shouldn't warrent any additional checks in the code.
        '   UNTIL class is designed such that it guarantees events data never survive past event initialization, then this code should remain free of reference checks.
        If (Not csCalculate.IsCancellationRequested) Then
            ctrlResult.ShowProgress(e.intPercent, e.strMessage)
        End If
    End Sub
    Private Sub art11_28_1_No11_28_1(sender As Object, e As Coordination.Article11_28_1.ResultEventArgs) Handles art11_28_1.No11_28_1
        With curItemCache
            ' Frequencies are only collected when the provision is No11_28_1. The result data is
            ' created on first use with empty uplink and downlink sets.
            If (Me.Provision.Data = Space_Coordination_Provision.enumSpace_Coordination_Provision.No11_28_1) Then
                If (.Data Is Nothing) Then
                    .Data = New ctrlFreqResult.FreqResultData(New Frequencies, New Frequencies)
                End If

                ' Each reported frequency set is merged by union into the uplink or downlink set,
                ' according to the beam's emission direction. Any other direction is ignored.
                Select Case e.vBeam.EmissionDirection
                    Case FilingData.BeamData.typEmissionDirection.Uplink
                        .Data.freqUp = .Data.freqUp.Union(e.freq)
                    Case FilingData.BeamData.typEmissionDirection.Downlink
                        .Data.freqDn = .Data.freqDn.Union(e.freq)
                End Select
            End If
        End With
    End Sub
    Private Sub art11_28_1_ErrorOccured(sender As Object, e As InterfaceDataEventArgs) Handles art11_28_1.ErrorOccurred
        OnErrorOccurred(e)
    End Sub
    Private Sub art11_28_1_MessageOccured(sender As Object, e As InterfaceDataEventArgs) Handles art11_28_1.MessageOccurred
        OnMessageOccurred(e)
    End Sub
    Private Sub art11_28_1_WarningOccured(sender As Object, e As InterfaceDataEventArgs) Handles art11_28_1.WarningOccurred
        OnWarningOccurred(e)
    End Sub
#End Region

#Region "asynchronous execution implementation"


    Private Async Sub PerformNetworkAnalysis(objItem As ListViewItem)
        ' If a run is already in progress, this request is queued instead. The current run is
        ' cancelled only when the request is for a different row. A repeat request for the same
        ' row lets the run finish, and the queued copy then runs again.
        If (csCalculate IsNot Nothing) Then          'currently processing data
            Me.objQueuePerformNetworkAnalysis = objItem   'initialize as current call to perform network analysis

            If (objItem IsNot Me.objPerformNetworkAnalysis) Then
                Me.csCalculate.Cancel()      'stop processing data
            End If
        Else
            Me.objQueuePerformNetworkAnalysis = Nothing
            Me.objPerformNetworkAnalysis = objItem
            Dim progress As Progress(Of Coordination.ProgressEventArgs)

            'reset the class to receive the events
            progress = New Progress(Of Coordination.ProgressEventArgs)
            AddHandler progress.ProgressChanged, AddressOf ProgressChanged
            csCalculate = New System.Threading.CancellationTokenSource   'used to terminate the protect method

            Me.ctrlResult.ShowLoading(Me.csCalculate)

            Try
                Dim id As Integer
                ' The analysis needs both a numeric Id. No. and a cached row. If either is
                ' missing, the run ends at once and the Finally block still cleans up and starts
                ' any queued row.
                If (Integer.TryParse(objItem.SubItems(7).Text, id) AndAlso (TypeOf objItem.Tag Is ItemCache)) Then
                    Dim asyncTask As Task(Of Boolean)  'asynchronous process
                    Dim objNetwork As FilingData.NoticeData
                    Dim objNetworkITU As FilingData.NoticeData

                    curItemCache = objItem.Tag
                    objNetworkITU = Me.Data.iNotice

                    Dim netArgs As New IFIC_Processing.RequestHomeDataEventArgs(curItemCache.Index, id, Nothing)
                    OnRequestHomeData(netArgs)

                    objNetwork = netArgs.Notice
                    If ((objNetwork IsNot Nothing) AndAlso (objNetworkITU IsNot Nothing)) Then
                        ' The steps run one after another, each on the thread pool with the same
                        ' token. The affected network's resolution data is filled in, then the
                        ' studied notice's, then the 11.28.1 analysis runs. The analysis raises
                        ' No11_28_1 events that fill curItemCache.
                        asyncTask = System.Threading.Tasks.Task(Of Boolean).Run(Function() objNetwork.PopulateNResolutionOfDifficulties(Nothing, csCalculate.Token))
                        Await asyncTask

                        asyncTask = System.Threading.Tasks.Task(Of Boolean).Run(Function() objNetworkITU.PopulateNResolutionOfDifficulties(Nothing, csCalculate.Token))
                        Await asyncTask

                        asyncTask = System.Threading.Tasks.Task(Of Boolean).Run(Function() art11_28_1.Run(objNetwork, objNetworkITU, progress, csCalculate.Token))
                        Await asyncTask

                        'successful run, update with effective frequencies
                        curItemCache.blnProcessed = True
                        objItem.Tag = curItemCache.Clone
                        curItemCache = Nothing

                        lvData_SelectedIndexChanged(Nothing, Nothing)
                    End If
                End If
            Catch ex As OperationCanceledException
                ' After cancellation, the result view is reset only if the cancelled row is still
                ' the single selected row. A view already showing another selection is left as it
                ' is.
                If lvData.SelectedItems.Count = 1 AndAlso lvData.SelectedItems(0) Is objItem Then
                    Me.ctrlResult.ShowNoData()
                End If
            Finally
                RemoveHandler progress.ProgressChanged, AddressOf ProgressChanged

                ' Clearing csCalculate here is what lets the next call start a run. Any queued row
                ' is therefore started only after the source is disposed and set to Nothing.
                If (csCalculate IsNot Nothing) Then
                    csCalculate.Dispose()
                    csCalculate = Nothing
                End If

                If (Me.objQueuePerformNetworkAnalysis IsNot Nothing) Then
                    Me.PerformNetworkAnalysis(Me.objQueuePerformNetworkAnalysis)
                End If
            End Try
        End If
    End Sub


#End Region
End Class
