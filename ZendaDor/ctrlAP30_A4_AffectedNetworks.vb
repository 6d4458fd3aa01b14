' A user control that lists the home notices found in one ItemTag's ITU and SC notice-level data
' for the AP30_A4 provision. It colours rows and cells by how the two sources agree, and runs an
' Appendix30_Annex4 calculation on a double-clicked row. Initialize must be called first: it
' copies the item's analysis states and data, builds the columns and fills the list. Notice
' details are not held here; they are pulled from the host by raising RequestIndexData and
' RequestHomeData and reading back the filled event arguments. Only one analysis runs at a time: a
' second request cancels the running one, queues its row and starts it from the Finally block.
Imports System.IO
Imports System.Threading
Imports ZendaDor.Coordination
Imports ZendaDor.FilingData

Public Class ctrlAP30_A4_AffectedNetworks
    Implements IFIC_Processing.CoordinationRequirements

#Region "Member variables"

    ''' <summary>
    ''' Fixed to AP30_A4; it selects the notice-level data in Initialize and forms the prefix of
    ''' exported file names.
    ''' </summary>
    Public Provision As Coordination.Space_Coordination_Provision = New Coordination.Space_Coordination_Provision(Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30_A4)
    Public Data As IFIC_Processing.ItemTag
    Public Property Admin As String Implements IFIC_Processing.CoordinationRequirements.Admin
    Public Property NetworkOrganisation As String Implements IFIC_Processing.CoordinationRequirements.NetworkOrganisation

    ''' <summary>
    ''' Starts at E_NoData and is only lowered by ColourRow while rows are built, so a list with no
    ''' rows leaves it at E_NoData.
    ''' </summary>
    Private _state As IFIC_Processing.tabState = IFIC_Processing.tabState.E_NoData
    Public Event BrowseToHomeData As EventHandler(Of IFIC_Processing.HomeDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.BrowseToHomeData
    Public Event BrowseToInterfererData As EventHandler(Of IFIC_Processing.InterfererDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.BrowseToInterfererData
    Public Event RequestAllHomeData As EventHandler(Of IFIC_Processing.RequestAllHomeDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.RequestAllHomeData
    Public Event RequestHomeData As EventHandler(Of IFIC_Processing.RequestHomeDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.RequestHomeData
    Public Event RequestIndexData As EventHandler(Of IFIC_Processing.RequestIndexDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.RequestIndexData

    Public Event ShowForm As EventHandler(Of IFIC_Processing.ShowFormEventArgs) Implements IFIC_Processing.CoordinationRequirements.ShowForm
    Public Event StateChanged As EventHandler(Of IFIC_Processing.StateChangedEventArgs) Implements IFIC_Processing.CoordinationRequirements.StateChanged
    ''' <summary>
    ''' Every assignment raises StateChanged, even when the value is unchanged, so callers that want
    ''' one event per real change must compare first, as ColourRow does.
    ''' </summary>
    Public Property State As IFIC_Processing.tabState Implements IFIC_Processing.CoordinationRequirements.State
        Get
            Return _state
        End Get
        Set(value As IFIC_Processing.tabState)
            _state = value
            OnStateChanged(New IFIC_Processing.StateChangedEventArgs(value))
        End Set
    End Property

    Public Event ErrorOccurred As EventHandler(Of Coordination.InterfaceDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.ErrorOccurred
    Public Event WarningOccurred As EventHandler(Of Coordination.InterfaceDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.WarningOccurred
    Public Event MessageOccurred As EventHandler(Of Coordination.InterfaceDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.MessageOccurred

    ''' <summary>
    ''' Copied from Data in Initialize; rows and cells are coloured only when both of these are
    ''' Completed.
    ''' </summary>
    Private analysisITU As IFIC_Processing.ItemTag.enumprocessState = IFIC_Processing.ItemTag.enumprocessState.NotPerformed
    Private analysisSC As IFIC_Processing.ItemTag.enumprocessState = IFIC_Processing.ItemTag.enumprocessState.NotPerformed
    ''' <summary>
    ''' Either may stay Nothing when the notice has no data for this provision; DisplayData then
    ''' treats that source as empty.
    ''' </summary>
    Private dataSC As IFIC_Processing.NoticeLevelData = Nothing
    Private dataITU As IFIC_Processing.NoticeLevelData = Nothing

#End Region

#Region "Initialisation"

    Public Sub New()
        InitializeComponent()

        ' Set on the analysis engine once, before any run.
        ap30_a4.UsePriority = True

        toolExportText.Image = FileOperations.FileOperations.ImageTXT
        toolExportCSV.Image = FileOperations.FileOperations.ImageCSV
    End Sub

    ''' <summary>
    ''' Data must not be Nothing, since its process states and notices are read at once.
    ''' InitializeColumns must run before DisplayData, because DisplayData builds each row by
    ''' walking lvData.Columns.
    ''' </summary>
    Public Sub Initialize(ByVal _Admin As String, ByVal _NetworkOrganisation As String, ByVal _data As IFIC_Processing.ItemTag)
        Admin = _Admin
        NetworkOrganisation = _NetworkOrganisation
        Data = _data

        ' The states are copied, so later changes on Data are not seen until Initialize is called
        ' again.
        analysisITU = Data.processStateITU
        analysisSC = Data.processStateSC
        dataITU = IFIC_Processing.NoticeLevelData.FindDataByProvision(Provision, Data.noticeITU)
        dataSC = IFIC_Processing.NoticeLevelData.FindDataByProvision(Provision, Data.noticeSC)

        InitializeColumns()
        ' Clears the result panel so no result from a previous item stays shown.
        ctrlResult.ShowNoItem()

        DisplayData()
        UpdateButtons()
    End Sub

    ''' <summary>
    ''' Only requests cancellation; the running PerformNetworkAnalysis disposes the token and clears
    ''' csCalculate in its Finally block.
    ''' </summary>
    Public Sub CancelRunningProcesses()
        If csCalculate IsNot Nothing Then
            csCalculate.Cancel()
        End If
    End Sub

    ''' <summary>
    ''' Each On... method raises the matching event with this control as sender; being Overridable,
    ''' a derived control can intercept any of them.
    ''' </summary>
    Protected Overridable Sub OnBrowseToHomeData(ByVal e As IFIC_Processing.HomeDataEventArgs)
        RaiseEvent BrowseToHomeData(Me, e)
    End Sub

    Protected Overridable Sub OnBrowseToInterfererData(ByVal e As IFIC_Processing.InterfererDataEventArgs)
        RaiseEvent BrowseToInterfererData(Me, e)
    End Sub

    Protected Overridable Sub OnRequestAllHomeData(ByVal e As IFIC_Processing.RequestAllHomeDataEventArgs)
        RaiseEvent RequestAllHomeData(Me, e)
    End Sub

    Protected Overridable Sub OnRequestHomeData(ByVal e As IFIC_Processing.RequestHomeDataEventArgs)
        RaiseEvent RequestHomeData(Me, e)
    End Sub

    Protected Overridable Sub OnRequestIndexData(ByVal e As IFIC_Processing.RequestIndexDataEventArgs)
        RaiseEvent RequestIndexData(Me, e)
    End Sub

    Protected Overridable Sub OnShowForm(ByVal e As IFIC_Processing.ShowFormEventArgs)
        RaiseEvent ShowForm(Me, e)
    End Sub
    Protected Overridable Sub OnStateChanged(ByVal e As IFIC_Processing.StateChangedEventArgs)
        RaiseEvent StateChanged(Me, e)
    End Sub
    Protected Overridable Sub OnErrorOccurred(ByVal e As Coordination.InterfaceDataEventArgs)
        RaiseEvent ErrorOccurred(Me, e)
    End Sub
    Protected Overridable Sub OnWarningOccurred(ByVal e As Coordination.InterfaceDataEventArgs)
        RaiseEvent WarningOccurred(Me, e)
    End Sub
    Protected Overridable Sub OnMessageOccurred(ByVal e As Coordination.InterfaceDataEventArgs)
        RaiseEvent MessageOccurred(Me, e)
    End Sub

#End Region

#Region "Display Data"

    ''' <summary>
    ''' Headers are built in a throwaway ListView's collection and cloned into lvData, so the column
    ''' set is defined in one place and replaced wholesale on each call.
    ''' </summary>
    Private Sub InitializeColumns()
        Dim headers As ListView.ColumnHeaderCollection = New ListView.ColumnHeaderCollection(New ListView())
        headers.Add("adm", "Admin", 60)
        headers.Add("netOrg", "Sat. Org.", 60)
        headers.Add("netName", "Sat. Network.", 130)
        headers.Add("orbPos", "Orb. Long.", 65)
        headers.Add("orbSep", "Orb. Sep.", 65)
        headers.Add("ntfRsn", "Ntf. Rsn.", 60)
        headers.Add("status", "A/T", 40)
        headers.Add("ntcID", "Id. No.", 75)
        ' The C and R columns carry the causing and receiving flags; ColourCell keys on these
        ' exact names.
        headers.Add("C", "C", 60)
        headers.Add("R", "R", 60)

        lvData.Columns.Clear()
        For Each column As ColumnHeader In headers
            Dim newColumn As ColumnHeader = column.Clone()
            ' The name is set explicitly because DisplayData and ColourCell select cell content
            ' and colour by column.Name.
            newColumn.Name = column.Name
            newColumn.TextAlign = HorizontalAlignment.Center
            lvData.Columns.Add(newColumn)
        Next
    End Sub

    ''' <summary>
    ''' Rows are built in memory first and added in one batch between BeginUpdate and EndUpdate, so
    ''' the list repaints once.
    ''' </summary>
    Private Sub DisplayData()
        Dim listItems As Generic.List(Of ListViewItem) = New Generic.List(Of ListViewItem)()

        Dim datITU As Generic.List(Of Integer) = New Generic.List(Of Integer)()
        If dataITU IsNot Nothing Then
            datITU = dataITU.RetrieveNoticeList()
        End If
        Dim datSC As Generic.List(Of Integer) = New Generic.List(Of Integer)()
        If dataSC IsNot Nothing Then
            datSC = dataSC.RetrieveNoticeList()
        End If

        ' Union removes duplicate IDs across both sources. For example, ITU {5, 3} and SC {3, 7}
        ' give {5, 3, 7}, which is sorted to {3, 5, 7}.
        Dim lstHomeNoticeIDs As Generic.List(Of Integer) = Enumerable.ToList(Enumerable.Union(datITU, datSC))
        lstHomeNoticeIDs.Sort()

        ' Union already removed duplicates; the set is what the loop below walks.
        Dim setHomeNoticeIDs As HashSet(Of Integer) = New HashSet(Of Integer)()
        If lstHomeNoticeIDs IsNot Nothing Then
            For Each curID As Integer In lstHomeNoticeIDs
                setHomeNoticeIDs.Add(curID)
            Next
        End If

        For Each curIDr As Integer In setHomeNoticeIDs
            ' The index list starts empty and is filled by the RequestIndexData handler; with no
            ' handler, or none filling it, the ID yields no rows.
            Dim eventIndex As IFIC_Processing.RequestIndexDataEventArgs = New IFIC_Processing.RequestIndexDataEventArgs(curIDr, New Generic.List(Of Integer)())
            OnRequestIndexData(eventIndex)
            Dim lstIndex As Generic.List(Of Integer) = eventIndex.lstIndex

            Dim itemR_ITU As IFIC_Processing.NoticeLevelData.Item = Nothing
            If dataITU IsNot Nothing Then
                ' The ITU item is found by notice ID alone, so the same ITU item applies to every
                ' index row of that ID. The SC item below is looked up per index.
                itemR_ITU = dataITU.FindItem(curIDr)
            End If

            ' One row can result per index. For example, ID 3 with indexes {0, 2} can give two
            ' rows, each tagged with its own index.
            For Each curIndexr As Integer In lstIndex
                Dim itemR_SC As IFIC_Processing.NoticeLevelData.Item = Nothing
                If dataSC IsNot Nothing Then
                    itemR_SC = dataSC.FindItem(curIndexr, curIDr)
                End If

                'Must be present in either ITU or supplementary data
                If itemR_ITU IsNot Nothing OrElse itemR_SC IsNot Nothing Then
                    ' The host fills Notice; if it stays Nothing the row is skipped below.
                    Dim eventHomeData As IFIC_Processing.RequestHomeDataEventArgs = New IFIC_Processing.RequestHomeDataEventArgs(curIndexr, curIDr, Nothing)
                    OnRequestHomeData(eventHomeData)
                    Dim homeNotice As FilingData.NoticeData = eventHomeData.Notice

                    'it is possible that item was present in ITU file
                    'but deleted in the new publication due to 
                    'inconsistencies in notices ID
                    If homeNotice IsNot Nothing Then
                        Dim lItemData As List(Of ctrlListViewExtended.SubItem) = New List(Of ctrlListViewExtended.SubItem)()
                        ' Evaluating ColourRow may also lower State as a side effect, so State
                        ' reflects the worst row once the list is built.
                        Dim ntfBackColour = Me.ColourRow(itemR_ITU, itemR_SC)
                        ' The R column shows "R" when either source has the Receiving flag.
                        Dim requireReceive = (itemR_ITU IsNot Nothing AndAlso itemR_ITU.code.HasFlag(IFIC_Processing.NoticeLevelData.Item.flagsCode.Receiving)) OrElse (itemR_SC IsNot Nothing AndAlso itemR_SC.code.HasFlag(IFIC_Processing.NoticeLevelData.Item.flagsCode.Receiving))

                        ' Every name created by InitializeColumns has a Case here. Sub-items are
                        ' added in column order, which fixes the indexes used elsewhere: 2 is the
                        ' network name and 7 the notice ID.
                        For Each column As ColumnHeader In lvData.Columns
                            Dim itmSub As ctrlListViewExtended.SubItem = Nothing

                            Select Case column.Name
                                Case "adm"
                                    itmSub = New ctrlListViewExtended.SubItem(homeNotice.Admin(), homeNotice.Admin())
                                Case "netOrg"
                                    itmSub = New ctrlListViewExtended.SubItem(homeNotice.NetworkOrganisation(), homeNotice.NetworkOrganisation())
                                Case "netName"
                                    itmSub = New ctrlListViewExtended.SubItem(homeNotice.SatelliteNetworkName(), homeNotice.SatelliteNetworkName())
                                Case "orbPos"
                                    ' Display text and sort value differ: the text is formatted
                                    ' with E/W or NGSO, while the raw nullable position is kept as
                                    ' the value.
                                    itmSub = New ctrlListViewExtended.SubItem(OrbitalPosition(homeNotice.OrbitalPosition()), homeNotice.OrbitalPosition())
                                Case "orbSep"
                                    ' The separation is only computed when both the home and
                                    ' interferer positions exist; otherwise "-" is shown.
                                    If homeNotice.OrbitalPosition().HasValue AndAlso Data.iNotice.OrbitalPosition().HasValue Then
                                        Dim orbSep As Single = FilingData.GeoData.OrbitalSeparation(homeNotice.OrbitalPosition().Value, Data.iNotice.OrbitalPosition().Value)
                                        itmSub = New ctrlListViewExtended.SubItem(orbSep.ToString(), orbSep)
                                    Else
                                        itmSub = New ctrlListViewExtended.SubItem("-", "-")
                                    End If
                                Case "ntfRsn"
                                    Dim ntfRsn As FilingData.NoticeData.typNotificationReason = homeNotice.NotificationReason()
                                    itmSub = New ctrlListViewExtended.SubItem(ntfRsn.ToString(), homeNotice.NotificationReason())
                                Case "status"
                                    Dim strTF As String = "T"
                                    Dim intTF As Integer
                                    ' The cell shows "A" only when ProcessingStatus parses as an
                                    ' integer equal to 50. Any other value, including non-numeric
                                    ' text, shows "T".
                                    If Integer.TryParse(homeNotice.ProcessingStatus(), intTF) AndAlso intTF = 50 Then
                                        strTF = "A"
                                    End If
                                    itmSub = New ctrlListViewExtended.SubItem(strTF, strTF)
                                Case "ntcID"
                                    itmSub = New ctrlListViewExtended.SubItem(homeNotice.NoticeID().ToString(), homeNotice.NoticeID())

                                Case "C"
                                    ' The C cell never has text; the causing flag is shown only
                                    ' through ColourCell's background colour.
                                    itmSub = New ctrlListViewExtended.SubItem("", "")

                                Case "R"
                                    If requireReceive Then
                                        itmSub = New ctrlListViewExtended.SubItem("R", "R")
                                    Else
                                        itmSub = New ctrlListViewExtended.SubItem("", "")
                                    End If
                            End Select

                            ' A row colour takes precedence: the per-cell colour is only computed
                            ' when ColourRow returned Nothing, so C/R highlights appear only on
                            ' uncoloured rows.
                            Dim backColour As Nullable(Of Drawing.Color) = Nothing
                            If Not ntfBackColour.HasValue Then
                                backColour = ColourCell(itemR_ITU, itemR_SC, column.Name)
                            End If

                            If ntfBackColour.HasValue Then
                                itmSub.backColor = ntfBackColour.Value
                            ElseIf backColour.HasValue Then
                                itmSub.backColor = backColour.Value
                            End If

                            'Add data to sub item
                            If itmSub IsNot Nothing Then
                                lItemData.Add(itmSub)
                            End If
                        Next

                        Dim lvItem As ctrlListViewExtended.Item = New ctrlListViewExtended.Item(Nothing, lItemData)
                        Dim newItem As ListViewItem = lvItem.ToItem(lvData.Font)
                        ' Only the index is cached at first; the analysis result is added to this
                        ' cache object when the row is analysed.
                        newItem.Tag = New ItemCache(curIndexr)
                        listItems.Add(newItem)
                    End If
                End If
            Next
        Next

        ' With rows, the list panel is shown; without, a message panel is shown instead and its
        ' refresh button is hidden.
        lvData.Items.Clear()
        If listItems.Count > 0 Then
            lvData.BeginUpdate()
            lvData.Items.AddRange(listItems.ToArray())
            lvData.EndUpdate()

            splitCompatibility.Panel2Collapsed = False
            splitCompatibility.Panel1Collapsed = True
        Else
            lblCompatibility.Text = "No affected network data found."
            btnCompatibilityRefresh.Visible = False

            splitCompatibility.Panel1Collapsed = False
            splitCompatibility.Panel2Collapsed = True
        End If
    End Sub

    ''' <summary>
    ''' The sign gives the hemisphere and the text uses the absolute value. For example, -30.5 gives
    ''' "30.5 W", 0 gives "0 E" and Nothing gives "NGSO".
    ''' </summary>
    Private Function OrbitalPosition(ByVal orbPos As System.Nullable(Of Single)) As String
        If orbPos.HasValue Then
            If orbPos < 0 Then
                Return Math.Abs(orbPos.Value).ToString() & " W"
            Else
                Return Math.Abs(orbPos.Value).ToString() & " E"
            End If
        Else
            Return "NGSO"
        End If
    End Function

    ''' <summary>
    ''' Both tools are disabled first and only re-enabled for exactly one selected row. The three
    ''' analysis entries are then enabled by their module's availability.
    ''' </summary>
    Private Sub UpdateButtons()
        toolBrowseData.Enabled = False
        toolAnalysis.Enabled = False

        If lvData.SelectedItems.Count = 1 Then
            toolBrowseData.Enabled = True
            toolAnalysis.Enabled = True
            mnuAnalysisAP8.Enabled = Main.MODULE_AP8.Available()
            mnuAnalysisCI.Enabled = Main.MODULE_CI.Available()
            mnuAnalysisPFD.Enabled = Main.MODULE_PFD.Available()
        End If
    End Sub

    ''' <summary>
    ''' Only acts when both analyses are Completed, and otherwise lowers State to B_SC_ITU with no
    ''' colour. With both items present it lowers State to B_SC_ITU, returns no colour and leaves
    ''' cell colouring to ColourCell. ITU only lowers State to D_notSC_ITU and gives yellow. SC only
    ''' gives red with A_SC_notITU when a comment is required, blue with C_SCoptional_notITU when a
    ''' comment is optional, and nothing otherwise. State is only ever lowered, so it ends at the
    ''' minimum across all rows.
    ''' </summary>
    Private Function ColourRow(ByVal itemITU As IFIC_Processing.NoticeLevelData.Item, ByVal itemSC As IFIC_Processing.NoticeLevelData.Item) As Nullable(Of Color)
        If analysisITU = IFIC_Processing.ItemTag.enumprocessState.Completed AndAlso analysisSC = IFIC_Processing.ItemTag.enumprocessState.Completed Then
            If itemITU IsNot Nothing AndAlso itemSC IsNot Nothing Then
                If State > IFIC_Processing.tabState.B_SC_ITU Then
                    State = IFIC_Processing.tabState.B_SC_ITU
                End If
            ElseIf itemITU IsNot Nothing Then
                If State > IFIC_Processing.tabState.D_notSC_ITU Then
                    State = IFIC_Processing.tabState.D_notSC_ITU
                End If

                Return My.Forms.frmIFICProcessing.COLOUR_YELLOW
            ElseIf itemSC IsNot Nothing Then
                If itemSC.RequireComment() Then
                    If State > IFIC_Processing.tabState.A_SC_notITU Then
                        State = IFIC_Processing.tabState.A_SC_notITU
                    End If

                    Return My.Forms.frmIFICProcessing.COLOUR_RED
                ElseIf itemSC.OptionalComment() Then
                    If State > IFIC_Processing.tabState.C_SCoptional_notITU Then
                        State = IFIC_Processing.tabState.C_SCoptional_notITU
                    End If

                    Return My.Forms.frmIFICProcessing.COLOUR_BLUE
                End If
            End If
        Else
            If State > IFIC_Processing.tabState.B_SC_ITU Then
                State = IFIC_Processing.tabState.B_SC_ITU
            End If
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Used for the C and R columns only. A cell is coloured when just one source sets the flag:
    ''' yellow for ITU only, red for SC only. When both or neither set it, the cell gets no colour.
    ''' </summary>
    Private Function ColourCell(ByVal itemITU As IFIC_Processing.NoticeLevelData.Item, ByVal itemSC As IFIC_Processing.NoticeLevelData.Item, ByVal columnName As String) As Nullable(Of Color)
        If analysisITU = IFIC_Processing.ItemTag.enumprocessState.Completed AndAlso analysisSC = IFIC_Processing.ItemTag.enumprocessState.Completed Then
            Select Case columnName
                Case "C"
                    Dim causeITU As Boolean = itemITU IsNot Nothing AndAlso itemITU.code.HasFlag(IFIC_Processing.NoticeLevelData.Item.flagsCode.Causing)
                    Dim causeSC As Boolean = itemSC IsNot Nothing AndAlso itemSC.code.HasFlag(IFIC_Processing.NoticeLevelData.Item.flagsCode.Causing)
                    If Not (causeITU AndAlso causeSC) Then
                        If causeITU Then
                            Return My.Forms.frmIFICProcessing.COLOUR_YELLOW
                        ElseIf causeSC Then
                            Return My.Forms.frmIFICProcessing.COLOUR_RED
                        End If
                    End If
                Case "R"
                    Dim receiveITU As Boolean = itemITU IsNot Nothing AndAlso itemITU.code.HasFlag(IFIC_Processing.NoticeLevelData.Item.flagsCode.Receiving)
                    Dim receiveSC As Boolean = itemSC IsNot Nothing AndAlso itemSC.code.HasFlag(IFIC_Processing.NoticeLevelData.Item.flagsCode.Receiving)
                    If Not (receiveITU AndAlso receiveSC) Then
                        If receiveITU Then
                            Return My.Forms.frmIFICProcessing.COLOUR_YELLOW
                        ElseIf receiveSC Then
                            Return My.Forms.frmIFICProcessing.COLOUR_RED
                        End If
                    End If
            End Select
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns True only for a single selected row with an ItemCache tag and a notice ID that
    ''' parses from sub-item 7. The interferer is always Data.iNotice; the home notice is whatever
    ''' the RequestHomeData handler supplies, which may be Nothing.
    ''' </summary>
    Private Function RetrieveVictimInterfererData(ByRef vNotice As NoticeData, ByRef iNotice As NoticeData) As Boolean
        If lvData.SelectedItems.Count = 1 Then
            Dim item As ListViewItem = lvData.SelectedItems(0)
            Dim notice As Integer

            If TypeOf item.Tag Is ItemCache AndAlso Integer.TryParse(item.SubItems(7).Text, notice) Then
                Dim selCache As ItemCache = CType(item.Tag, ItemCache)

                iNotice = Data.iNotice
                Dim eventHome As IFIC_Processing.RequestHomeDataEventArgs = New IFIC_Processing.RequestHomeDataEventArgs(selCache.Index, notice, Nothing)
                OnRequestHomeData(eventHome)
                vNotice = eventHome.Notice

                Return True
            End If
        End If

        Return False
    End Function

#End Region

#Region "Event handling"

    ''' <summary>
    ''' The per-row state stored in ListViewItem.Tag. Index is the home data index used in host
    ''' requests; blnProcessed tells whether Data holds a finished analysis that can be displayed.
    ''' </summary>
    <Serializable()>
    Private Class ItemCache
        Public Data As ctrlAppendix30_Annex4Result.Appendix30ResultData
        Public Index As Integer = -1
        Public blnProcessed As Boolean = False

        Public Sub New()
        End Sub

        Public Sub New(intIndex As Integer)
            Me.Index = intIndex
        End Sub

        ''' <summary>
        ''' Data is copied through its own Clone when present; Index and blnProcessed are copied by
        ''' value.
        ''' </summary>
        Public Function Clone() As ItemCache
            Dim copy As New ItemCache()
            With copy
                If Data IsNot Nothing Then
                    .Data = Data.Clone()
                End If
                .Index = Index
                .blnProcessed = blnProcessed
            End With
            Return copy
        End Function
    End Class
    ''' <summary>
    ''' The cache that ap30_a4_PerformedCalculation writes into; it is set just before a run and
    ''' cleared once the result is stored.
    ''' </summary>
    Private curItemCache As ItemCache
    ''' <summary>
    ''' Non-Nothing exactly while a run is active. PerformNetworkAnalysis uses it to decide whether
    ''' to queue the new row instead of starting at once.
    ''' </summary>
    Dim csCalculate As CancellationTokenSource = Nothing
    ''' <summary>
    ''' The row waiting for the active run to end; it is started from PerformNetworkAnalysis's
    ''' Finally block.
    ''' </summary>
    Dim objQueuePerformNetworkAnalysis As ListViewItem = Nothing
    ''' <summary>
    ''' The row of the active run; it is compared with a new request so a double-click on the same
    ''' row does not restart an uncancelled run.
    ''' </summary>
    Dim objPerformNetworkAnalysis As ListViewItem = Nothing

    Private Sub lvData_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvData.DoubleClick
        If lvData.SelectedItems.Count = 1 Then
            Dim item As ListViewItem = lvData.SelectedItems(0)

            If TypeOf item.Tag Is ItemCache Then
                Dim cache As ItemCache = item.Tag
                ' A fresh cache keeping only the index replaces the old one, so a rerun discards
                ' the previous result and starts accumulating from empty.
                cache = New ItemCache(cache.Index)
                item.Tag = cache
                ctrlResult.ShowLoading()
                ' Lets the loading display paint before PerformNetworkAnalysis starts; being Async
                ' Sub, it returns at its first Await.
                Application.DoEvents()

                PerformNetworkAnalysis(item)
            Else
                ctrlResult.ShowNoData()
            End If
        Else
            ctrlResult.ShowNoItem()
        End If
    End Sub


    Private Sub lvData_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvData.SelectedIndexChanged
        ' Any change of selection cancels a running analysis, so a result for a row that is no
        ' longer selected is not finished. A row queued by that run is still started afterwards.
        CancelRunningProcesses()

        If lvData.SelectedItems.Count = 1 Then
            Dim item As ListViewItem = lvData.SelectedItems(0)

            If TypeOf item.Tag Is ItemCache Then
                Dim cache As ItemCache = item.Tag

                ' Only processed caches have a result to show; unprocessed rows show the no-data
                ' view until analysed.
                If cache.blnProcessed Then
                    ctrlResult.UpdateData(cache.Data)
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

    Private Sub tool_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles toolExport.ButtonClick, toolExportText.Click, toolExportCSV.Click, toolBrowseData.Click, mnuAnalysisCI.Click, mnuAnalysisAP8.Click, mnuAnalysisPFD.Click
        ' A ToolStripSplitButton is not a ToolStripButton, so the export split button falls
        ' through to its own branch.
        If TypeOf sender Is ToolStripButton Then
            If CType(sender, ToolStripButton).Name = toolBrowseData.Name _
                AndAlso lvData.SelectedItems.Count = 1 Then
                Dim item As ListViewItem = lvData.SelectedItems(0)

                If TypeOf item.Tag Is ItemCache Then
                    Dim cache As ItemCache = item.Tag

                    Dim strItemNotice As String = item.SubItems(7).Text
                    Dim strItemNetwork As String = item.SubItems(2).Text
                    ' Sub-item 7 is the notice ID and sub-item 2 the network name, by the column
                    ' order in InitializeColumns.
                    OnBrowseToHomeData(New IFIC_Processing.HomeDataEventArgs(strItemNetwork, strItemNotice, cache.Index))
                End If
            End If
        ElseIf TypeOf sender Is ToolStripSplitButton Then
            If CType(sender, ToolStripSplitButton).Name = toolExport.Name Then
                ' Clicking the main part of the export split button runs the text export.
                tool_Click(toolExportText, Nothing)
            End If
        ElseIf TypeOf sender Is ToolStripMenuItem Then
            Select Case CType(sender, ToolStripMenuItem).Name
                Case toolExportText.Name
                    ' The file is written with a tab separator. It is opened afterwards only when
                    ' the control sits in a frmDock.
                    Dim fi As IO.FileInfo = FileOperations.FileOperations.ConstructOutputFileName(Provision.ToString() & " Affected Networks", "txt", True, Nothing)
                    Using outputFile As StreamWriter = New StreamWriter(fi.FullName)
                        outputFile.Write(lvData.ExportData(True, False, vbTab, True))
                    End Using
                    If TypeOf ParentForm Is frmDock Then
                        Main.OpenLink(ParentForm, fi.FullName)
                    End If
                Case toolExportCSV.Name
                    Dim fi As IO.FileInfo = FileOperations.FileOperations.ConstructOutputFileName(Provision.ToString() & " Affected Networks", "csv", True, Nothing)
                    Using outputFile As StreamWriter = New StreamWriter(fi.FullName)
                        ' The CSV separator follows the current culture's list separator, for
                        ' example a comma for en-US and a semicolon in many European cultures.
                        outputFile.Write(lvData.ExportData(True, False, Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator, True))
                    End Using
                    If TypeOf ParentForm Is frmDock Then
                        Main.OpenLink(ParentForm, fi.FullName)
                    End If

                ' The three analysis entries differ only in the enumAnalysis value. A form is
                ' shown only when a single row resolves and GenerateAnalysisForm returns one.
                Case mnuAnalysisAP8.Name
                    Dim vNotice As FilingData.NoticeData = Nothing
                    Dim iNotice As FilingData.NoticeData = Nothing
                    If RetrieveVictimInterfererData(vNotice, iNotice) Then
                        Dim formTag As Object = Nothing
                        Dim frmAnalysis As frmDock = ctrlCoordinationRequirements.GenerateAnalysisForm(vNotice, iNotice, ctrlCoordinationRequirements.enumAnalysis.AP8, formTag)
                        If frmAnalysis IsNot Nothing Then
                            OnShowForm(New IFIC_Processing.ShowFormEventArgs(frmAnalysis, formTag))
                        End If
                    End If
                Case mnuAnalysisCI.Name
                    Dim vNotice As FilingData.NoticeData = Nothing
                    Dim iNotice As FilingData.NoticeData = Nothing
                    If RetrieveVictimInterfererData(vNotice, iNotice) Then
                        Dim formTag As Object = Nothing
                        Dim frmAnalysis As frmDock = ctrlCoordinationRequirements.GenerateAnalysisForm(vNotice, iNotice, ctrlCoordinationRequirements.enumAnalysis.CI, formTag)
                        If frmAnalysis IsNot Nothing Then
                            OnShowForm(New IFIC_Processing.ShowFormEventArgs(frmAnalysis, formTag))
                        End If
                    End If
                Case mnuAnalysisPFD.Name
                    Dim vNotice As FilingData.NoticeData = Nothing
                    Dim iNotice As FilingData.NoticeData = Nothing
                    If RetrieveVictimInterfererData(vNotice, iNotice) Then
                        Dim formTag As Object = Nothing
                        Dim frmAnalysis As frmDock = ctrlCoordinationRequirements.GenerateAnalysisForm(vNotice, iNotice, ctrlCoordinationRequirements.enumAnalysis.PFD, formTag)
                        If frmAnalysis IsNot Nothing Then
                            OnShowForm(New IFIC_Processing.ShowFormEventArgs(frmAnalysis, formTag))
                        End If
                    End If
            End Select
        End If
    End Sub

    Private Sub ctrlResult_ShowForm(sender As Object, e As IFIC_Processing.ShowFormEventArgs) Handles ctrlResult.ShowForm
        OnShowForm(e)
    End Sub


    Private WithEvents ap30_a4 As New Appendix30_Annex4()

    Private Sub ProgressChanged(sender As Object, e As Coordination.ProgressEventArgs)
        ' Progress reports that arrive after a cancellation request are dropped, so they do not
        ' overwrite the no-data or next-run display.
        If csCalculate.IsCancellationRequested Then
            Return
        End If
        ctrlResult.ShowProgress(e.intPercent, e.strMessage)
    End Sub

    ''' <summary>
    ''' May be raised more than once per run. The first event creates the cached result; later
    ''' events replace it only when the stored result's Limit.Delta is greater than the new one. For
    ''' example, a stored 2.0 against a new -1.5 is replaced, while a new 3.0 is ignored; equal
    ''' values keep the stored result. curItemCache must be set before Run starts.
    ''' </summary>
    Private Sub ap30_a4_PerformedCalculation(sender As Object, e As Coordination.Appendix30_Annex4.ResultEventArgs) Handles ap30_a4.PerformedCalculation
        With curItemCache
            If .Data Is Nothing Then
                .Data = New ctrlAppendix30_Annex4Result.Appendix30ResultData(New Frequencies(), New Frequencies(), e.Result)
            End If

            'Only maintain the frequency with the highest interference to limit
            If .Data.result.Limit.Delta(.Data.result.vGroup, .Data.result.iEmiss.Parent, .Data.result.Result) > e.Result.Limit.Delta(e.Result.vGroup, e.Result.iEmiss.Parent, e.Result.Result) Then
                .Data.result = e.Result
            End If

            'Add frequencies to the frequency list
            Select Case e.Result.vGroup.Parent.Direction
                Case FilingData.BeamData.typEmissionDirection.Uplink
                    .Data.freqUp = .Data.freqUp.Union(e.Data.freq)
                Case FilingData.BeamData.typEmissionDirection.Downlink
                    .Data.freqDn = .Data.freqDn.Union(e.Data.freq)
            End Select
        End With
    End Sub

    Private Sub ap30_a4_ErrorOccurred(sender As Object, e As Coordination.InterfaceDataEventArgs) Handles ap30_a4.ErrorOccurred
        OnErrorOccurred(e)
    End Sub

    Private Sub ap30_a4_MessageOccurred(sender As Object, e As Coordination.InterfaceDataEventArgs) Handles ap30_a4.MessageOccurred
        OnMessageOccurred(e)
    End Sub

    Private Sub ap30_a4_WarningOccurred(sender As Object, e As Coordination.InterfaceDataEventArgs) Handles ap30_a4.WarningOccurred
        OnWarningOccurred(e)
    End Sub

    ''' <summary>
    ''' Returns at the first Await, so callers continue at once. A request while a run is active
    ''' either returns, when it is the same row and not yet cancelled, or queues the row and cancels
    ''' the run.
    ''' </summary>
    Private Async Sub PerformNetworkAnalysis(ByVal objItem As ListViewItem)
        If csCalculate IsNot Nothing Then
            'There is a calculation in progress
            'If the selected object is the currently queued item, do nothing
            'Otherwise, cancel the current process and try again
            If objItem Is objPerformNetworkAnalysis AndAlso Not csCalculate.IsCancellationRequested Then
                Return
            Else
                'Newly selected item
                objQueuePerformNetworkAnalysis = objItem
                csCalculate.Cancel()
                Return
            End If
        End If

        'Keep note of current item
        objQueuePerformNetworkAnalysis = Nothing
        ' Cleared here because the queued row, if any, is the one being started now.
        objPerformNetworkAnalysis = objItem

        'Set progress bar
        Dim myProgress As New Progress(Of Coordination.ProgressEventArgs)
        AddHandler myProgress.ProgressChanged, AddressOf ProgressChanged

        csCalculate = New CancellationTokenSource()
        ctrlResult.ShowLoading(csCalculate)

        Try
            Dim intNoticeID As Integer
            Dim objNewHome As IFIC_Processing.RequestHomeDataEventArgs
            ' Needs a parsable notice ID in sub-item 7 and an ItemCache tag. Without them nothing
            ' runs, but the Finally block still releases the token and starts any queued row.
            If Integer.TryParse(objItem.SubItems(7).Text, intNoticeID) AndAlso TypeOf objItem.Tag Is ItemCache Then

                'Retrieve the data from the ListView item
                curItemCache = CType(objItem.Tag, ItemCache)
                Dim objNewInter As FilingData.NoticeData = Data.iNotice
                objNewHome = New IFIC_Processing.RequestHomeDataEventArgs(curItemCache.Index, intNoticeID, Nothing)
                OnRequestHomeData(objNewHome)

                'Perform the analysis
                If objNewHome.Notice IsNot Nothing AndAlso objNewInter IsNot Nothing Then
                    ctrlResult.ShowProgress(0, "Retrieving data for " & objNewHome.Notice.ToString())
                    ' Both notices are populated in turn on worker threads before the calculation.
                    ' Each step takes the token, so a cancel can stop it with an
                    ' OperationCanceledException.
                    Await Task.Run(Function() objNewHome.Notice.PopulateAppendix30_A_Annex1_4Data(Nothing, csCalculate.Token))
                    ctrlResult.ShowProgress(0, "Retrieving data for " & objNewInter.ToString())
                    Await Task.Run(Function() objNewInter.PopulateAppendix30_A_Annex1_4Data(Nothing, csCalculate.Token))
                    ctrlResult.ShowProgress(0, "Performing Appendix 30 Annex 4 Analysis (" & objNewInter.ToString() & " vs. " & objNewHome.Notice.ToString() & ")")

                    Await Task.Run(Function() ap30_a4.Run(New ZendaDor.Coordination.Data.cNoticeData(objNewHome.Notice), New ZendaDor.Coordination.Data.cNoticeData(objNewInter), myProgress, csCalculate.Token))

                    ' The result is stored on the row as a clone. Later writes through
                    ' curItemCache, from another run, then
                    ' cannot change a result that has already been shown.
                    curItemCache.blnProcessed = True
                    objItem.Tag = curItemCache.Clone()
                    curItemCache = Nothing
                    ' Refreshes the result panel from the current selection, so the new result
                    ' appears only if this row is still the one selected.
                    lvData_SelectedIndexChanged(Nothing, Nothing)
                End If
            End If

        Catch ex As OperationCanceledException
            ' The no-data view is shown only when the cancelled row is still the single selection,
            ' so a newly selected row's display is not overwritten.
            If lvData.SelectedItems.Count = 1 AndAlso lvData.SelectedItems(0) Is objItem Then
                ctrlResult.ShowNoData()
            End If
        Finally
            'Release handler
            RemoveHandler myProgress.ProgressChanged, AddressOf ProgressChanged

            'Release cancellation token
            If csCalculate IsNot Nothing Then
                ' Disposing and clearing the token marks the control as idle, which lets the
                ' queued call below start instead of queueing itself again.
                csCalculate.Dispose()
                csCalculate = Nothing
            End If

            'Handle any queued calculations
            If objQueuePerformNetworkAnalysis IsNot Nothing Then
                ' The recursive call starts the waiting row's run, and that call resets the queue
                ' field.
                PerformNetworkAnalysis(objQueuePerformNetworkAnalysis)
            End If
        End Try
    End Sub

#End Region

End Class
