' Shows, for one interfering notice under the RRBFM84 provision, the list of affected networks,
' and runs an Appendix 30 Annex 1 analysis for the row the user double-clicks. Initialize loads
' the host's item tag and the ITU and SC notice-level data, then DisplayData builds the rows. To
' do so it raises RequestIndexData and RequestHomeData so the host can fill in the event args with
' database indexes and notices. ColourRow colours each row from the two lookups and can lower
' State as a side effect. A double-click starts PerformNetworkAnalysis, and only one run exists at
' a time while the latest request waits in a queue. The ap30_a1 event handlers build the worst
' result into curItemCache, and when the run ends that cache is cloned into the row's Tag so
' SelectedIndexChanged can show it again later.
Option Strict On
Option Explicit On

Imports System.IO
Imports System.Threading
Imports ZendaDor.Coordination
Imports ZendaDor.FileOperations

Public Class ctrlAP30_A1AP8_AffectedNetworks
    Implements IFIC_Processing.CoordinationRequirements


    ''' <summary>
    ''' Fixed provision used both to pick the provision-specific notice-level data in Initialize and
    ''' to name the exported files.
    ''' </summary>
    Public Provision As Coordination.Space_Coordination_Provision = New Coordination.Space_Coordination_Provision(Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.RRBFM84)
    ''' <summary>
    ''' Set by Initialize and Nothing before it. Its iNotice is the interfering notice that every
    ''' row is measured against for orbital separation and analysis.
    ''' </summary>
    Public Data As IFIC_Processing.ItemTag

#Region "Private Variables"
    Private _Admin As String
    Private _NetworkOrganisation As String
    ''' <summary>
    ''' Starts at E_NoData. ColourRow only ever assigns a smaller enum value than the current one,
    ''' so after DisplayData it holds the lowest value reached across all rows.
    ''' </summary>
    Private _state As IFIC_Processing.tabState = IFIC_Processing.tabState.E_NoData

    ''' <summary>
    ''' Copied from Data in Initialize. Rows are coloured only when both this and analysisSC are
    ''' Completed.
    ''' </summary>
    Private analysisITU As IFIC_Processing.ItemTag.enumprocessState = IFIC_Processing.ItemTag.enumprocessState.NotPerformed
    Private analysisSC As IFIC_Processing.ItemTag.enumprocessState = IFIC_Processing.ItemTag.enumprocessState.NotPerformed
    ''' <summary>
    ''' Stays Nothing when no data is found for the provision. DisplayData then treats it as an
    ''' empty notice list and skips the SC lookups.
    ''' </summary>
    Private dataSC As IFIC_Processing.NoticeLevelData = Nothing
    Private dataITU As IFIC_Processing.NoticeLevelData = Nothing

    ''' <summary>
    ''' A single engine instance is reused for every run. Its calculation events write into
    ''' curItemCache, so curItemCache must point at the row being analysed for the whole of Run.
    ''' </summary>
    Private WithEvents ap30_a1 As Coordination.Appendix30_Annex1 = New Coordination.Appendix30_Annex1()
#End Region

#Region "Public Properties"
    Public Property Admin() As String Implements IFIC_Processing.CoordinationRequirements.Admin
        Get
            Return _Admin
        End Get
        Set(ByVal value As String)
            _Admin = value
        End Set
    End Property

    Public Property NetworkOrganisation() As String Implements IFIC_Processing.CoordinationRequirements.NetworkOrganisation
        Get
            Return _NetworkOrganisation
        End Get
        Set(ByVal value As String)
            _NetworkOrganisation = value
        End Set
    End Property

    Public Property State As IFIC_Processing.tabState Implements IFIC_Processing.CoordinationRequirements.State
        Get
            Return _state
        End Get
        Set(ByVal value As IFIC_Processing.tabState)
            ' The setter raises StateChanged on every assignment, even when the value is
            ' unchanged. Each time ColourRow lowers the state during DisplayData, the host is
            ' notified.
            _state = value
            OnStateChanged(New IFIC_Processing.StateChangedEventArgs(value))
        End Set
    End Property
#End Region

#Region "Events declarations"
    Public Event BrowseToHomeData As EventHandler(Of IFIC_Processing.HomeDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.BrowseToHomeData
    Public Event BrowseToInterfererData As EventHandler(Of IFIC_Processing.InterfererDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.BrowseToInterfererData
    Public Event RequestAllHomeData As EventHandler(Of IFIC_Processing.RequestAllHomeDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.RequestAllHomeData
    Public Event RequestHomeData As EventHandler(Of IFIC_Processing.RequestHomeDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.RequestHomeData
    Public Event RequestIndexData As EventHandler(Of IFIC_Processing.RequestIndexDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.RequestIndexData
    Public Event ShowForm As EventHandler(Of IFIC_Processing.ShowFormEventArgs) Implements IFIC_Processing.CoordinationRequirements.ShowForm
    Public Event StateChanged As EventHandler(Of IFIC_Processing.StateChangedEventArgs) Implements IFIC_Processing.CoordinationRequirements.StateChanged
    Public Event ErrorOccurred As EventHandler(Of Coordination.InterfaceDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.ErrorOccurred
    Public Event WarningOccurred As EventHandler(Of Coordination.InterfaceDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.WarningOccurred
    Public Event MessageOccurred As EventHandler(Of Coordination.InterfaceDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.MessageOccurred
#End Region

#Region "Public Functions"

    ''' <summary>
    ''' Data must not be Nothing, because its process states and notices are read at once. The
    ''' columns must exist before DisplayData, because DisplayData picks cell content by column
    ''' Name.
    ''' </summary>
    Public Sub Initialize(ByVal _Admin As String, ByVal _NetworkOrganisation As String, ByVal _data As IFIC_Processing.ItemTag)
        Admin = _Admin
        NetworkOrganisation = _NetworkOrganisation

        ' Update Data
        Data = _data
        Me.analysisITU = Data.processStateITU
        Me.analysisSC = Data.processStateSC
        ' Both lookups use the same provision, so rows always compare the ITU and SC views of that
        ' one provision.
        Me.dataITU = IFIC_Processing.NoticeLevelData.FindDataByProvision(Provision, Data.noticeITU)
        Me.dataSC = IFIC_Processing.NoticeLevelData.FindDataByProvision(Provision, Data.noticeSC)

        ' Intialize Table Columns
        InitializeColumns()

        ' Show No Item
        ctrlResult.ShowNoItem()

        ' Diplay Data
        DisplayData()
        ' DisplayData has just cleared and refilled the list, so nothing is selected and
        ' UpdateButtons disables both tools.
        UpdateButtons()
    End Sub

    ''' <summary>
    ''' Only signals the token. PerformNetworkAnalysis's Finally block disposes the source and
    ''' starts any queued row.
    ''' </summary>
    Public Sub CancelRunningProcesses()
        If csCalculate IsNot Nothing Then
            csCalculate.Cancel()
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Default engine settings: priority is used, and of the allocation switches set here only
    ''' Include423E7 is on. Every analysis this control runs uses these settings.
    ''' </summary>
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        ' default values
        ap30_a1.UsePriority = True

        ' inlcude/exclude allocations 

        ap30_a1.Include411C = False
        ap30_a1.Include411E = False
        ap30_a1.Include423A = False
        ap30_a1.Include423B = False
        ap30_a1.Include423E6 = False
        ap30_a1.Include423E7 = True
        ap30_a1.Include423F = False

        ' Set toolstrip icons
        toolExportText.Image = FileOperations.FileOperations.ImageTXT
        toolExportCSV.Image = FileOperations.FileOperations.ImageCSV

    End Sub

#Region "Protected Functions (Events)"
    ''' <summary>
    ''' Each On* method raises its matching interface event with this control as sender. Because
    ''' they are Overridable, a derived control can intercept them.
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
    ''' <summary>
    ''' The error, warning and message events from ap30_a1 are passed up to the host through these
    ''' three methods.
    ''' </summary>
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

#Region "Private Functions: Data Manipulation"
    ''' <summary>
    ''' The headers are built on a throwaway ListView's collection and then cloned into lvData with
    ''' centred text. Their order fixes the SubItems positions: index 2 is the network name and
    ''' index 7 is the ID, and other methods read cells by those positions.
    ''' </summary>
    Private Sub InitializeColumns()
        ' Initialize columns
        Dim headers As New System.Windows.Forms.ListView.ColumnHeaderCollection(New System.Windows.Forms.ListView())
        headers.Add("adm", "Admin", 60)
        headers.Add("netOrg", "Sat. Org.", 60)
        headers.Add("netName", "Sat. Network.", 130)
        headers.Add("orbPos", "Orb. Long.", 65)
        headers.Add("orbSep", "Orb. Sep.", 65)
        headers.Add("ntfRsn", "Ntf. Rsn.", 60)
        headers.Add("status", "A/T", 40)
        headers.Add("ntcID", "Id. No.", 75)
        lvData.Columns.Clear()
        For Each column As ColumnHeader In headers
            Dim nc As ColumnHeader = CType(column.Clone, ColumnHeader)
            ' Each clone is given the source's Name explicitly, because DisplayData selects cell
            ' content by column Name.
            nc.Name = column.Name
            nc.TextAlign = HorizontalAlignment.Center
            lvData.Columns.Add(nc)
        Next
    End Sub
    ''' <summary>
    ''' Builds one row per pair of notice ID and database index that the host returns, when either
    ''' the ITU or the SC lookup has an item for it. The rows are added to the list in one batch.
    ''' </summary>
    Private Sub DisplayData()
        ' Create list of row items
        Dim items As New List(Of Windows.Forms.ListViewItem)

        ' Create the list of Allotment Notices to process
        ' For each ITU Notice that exists in working set
        '   Determine if relevant SC Notices that exist in working set
        Dim itu_ntfList As New List(Of Integer)
        ' With no ITU data this list stays empty, and the network list comes only from the SC
        ' side.
        If Not (dataITU Is Nothing) Then itu_ntfList = dataITU.RetrieveNoticeList()

        Dim sc_ntfList As New List(Of Integer)
        If Not (dataSC Is Nothing) Then sc_ntfList = dataSC.RetrieveNoticeList()

        ' Sort Network List
        Dim networkList As List(Of Integer) = itu_ntfList.Union(sc_ntfList).ToList
        ' Union drops duplicates. For example, ITU {5,3} and SC {3,9} give {5,3,9}, which sorts to
        ' {3,5,9}.
        networkList.Sort()

        ' Create Unique List of Networks
        Dim networkHashset As New HashSet(Of Integer)
        If networkList IsNot Nothing Then
            For Each i As Integer In networkList
                networkHashset.Add(i)
            Next
        End If

        ' Retrieve All Relevant Data
        For Each ntfID As Integer In networkHashset


            ' Request Database Indexes for Relevant Allotment Notices
            Dim reqIndex As New IFIC_Processing.RequestIndexDataEventArgs(ntfID, New List(Of Integer))
            ' The host's handler fills lstIndex. With no handler, the list stays empty and this ID
            ' produces no rows.
            OnRequestIndexData(reqIndex)
            Dim record_index As List(Of Integer) = reqIndex.lstIndex

            Dim itu_item As IFIC_Processing.NoticeLevelData.Item = Nothing
            ' The ITU item is looked up by notice ID only, while the SC item below is looked up
            ' per database index. So one ITU item pairs with each index's SC item.
            If Not (dataITU Is Nothing) Then itu_item = Me.dataITU.FindItem(ntfID)


            For Each index As Integer In record_index


                Dim sc_item As IFIC_Processing.NoticeLevelData.Item = Nothing
                If Not (dataSC Is Nothing) Then sc_item = Me.dataSC.FindItem(index, ntfID)

                ' A row is built only when at least one side has an item. When both lookups fail,
                ' the index is skipped.
                If Not ((itu_item Is Nothing) And (sc_item Is Nothing)) Then
                    ' Find Data in Database
                    Dim reqData As New IFIC_Processing.RequestHomeDataEventArgs(index, ntfID, Nothing)
                    ' The host fills reqData.Notice. If it stays Nothing, no row is added for this
                    ' index.
                    OnRequestHomeData(reqData)

                    Dim noticeData As FilingData.NoticeData = reqData.Notice
                    If noticeData IsNot Nothing Then

                        ' Create List of SubItems
                        Dim subItems As List(Of ctrlListViewExtended.SubItem) = New List(Of ctrlListViewExtended.SubItem)
                        ' Computed once per row. The call may also lower State.
                        Dim rowItem As Nullable(Of Color) = ColourRow(itu_item, sc_item)

                        For Each column As ColumnHeader In Me.lvData.Columns
                            Dim subItem As ctrlListViewExtended.SubItem = Nothing
                            Dim cellItem As Nullable(Of Color)

                            ' Every column that InitializeColumns creates has a case here, and
                            ' each case fills both display text and a sort value.
                            Select Case column.Name
                                Case "adm" : subItem = New ctrlListViewExtended.SubItem(noticeData.Admin, noticeData.Admin)
                                Case "netOrg" : subItem = New ctrlListViewExtended.SubItem(noticeData.NetworkOrganisation, noticeData.NetworkOrganisation)
                                Case "netName" : subItem = New ctrlListViewExtended.SubItem(noticeData.SatelliteNetworkName, noticeData.SatelliteNetworkName)
                                Case "orbPos" : subItem = New ctrlListViewExtended.SubItem(OrbitalPosition(noticeData.OrbitalPosition), noticeData.OrbitalPosition)
                                Case "orbSep"
                                    ' Needs both positions. A row or interferer without one, for
                                    ' example a NGSO network, shows "-".
                                    If (noticeData.OrbitalPosition.HasValue) AndAlso (Me.Data.iNotice.OrbitalPosition.HasValue) Then
                                        Dim orbSep As Single = FilingData.GeoData.OrbitalSeparation(noticeData.OrbitalPosition.Value, Me.Data.iNotice.OrbitalPosition.Value)
                                        subItem = New ctrlListViewExtended.SubItem(orbSep.ToString, orbSep)
                                    Else
                                        subItem = New ctrlListViewExtended.SubItem("-", "-")
                                    End If
                                Case "ntfRsn"
                                    Dim ntfRsn As FilingData.NoticeData.typNotificationReason = noticeData.NotificationReason
                                    subItem = New ctrlListViewExtended.SubItem(ntfRsn.ToString, noticeData.NotificationReason)
                                Case "status"
                                    Dim status As String = "T"
                                    Dim iStatus As Integer = 0
                                    ' A row is "A" only when ProcessingStatus parses as the
                                    ' integer 50. Any other number, or text that isn't numeric,
                                    ' leaves "T".
                                    If Integer.TryParse(noticeData.ProcessingStatus, iStatus) Then If iStatus = 50 Then status = "A"
                                    subItem = New ctrlListViewExtended.SubItem(status, status)
                                Case "ntcID"
                                    subItem = New ctrlListViewExtended.SubItem(noticeData.NoticeID.ToString, noticeData.NoticeID)
                            End Select

                            ' Obtain Cell Colour (if not row colour)
                            cellItem = Nothing
                            ' The cell colour is asked for only when the row has no colour.
                            ' ColourCell currently returns Nothing, so cells end up with the row
                            ' colour or the default.
                            If rowItem Is Nothing Then cellItem = ColourCell(itu_item, sc_item, column.Name)

                            ' Colour Cell
                            If Not (rowItem Is Nothing) Then
                                subItem.backColor = rowItem.Value
                            ElseIf Not (cellItem Is Nothing) Then
                                subItem.backColor = cellItem.Value
                            End If

                            If Not (subItem Is Nothing) Then subItems.Add(subItem)

                        Next

                        ' Create Item
                        Dim item As Windows.Forms.ListViewItem = (New ctrlListViewExtended.Item(Nothing, subItems)).ToItem(Me.lvData.Font)
                        ' The Tag holds only the database index. blnProcessed stays False until an
                        ' analysis stores its result here.
                        item.Tag = New ItemCache(index)

                        ' Add Item to List
                        items.Add(item)
                    End If
                End If
            Next

        Next

        ' Add Items to List View
        lvData.Items.Clear()
        ' When there are rows, the list panel is shown and the message panel is collapsed. When
        ' there are none, the message is shown and the refresh button is hidden.
        If items.Count > 0 Then
            lvData.BeginUpdate()
            lvData.Items.AddRange(items.ToArray)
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
    ''' A negative longitude becomes West and zero or positive becomes East: -12.5 gives "12.5 W"
    ''' and 0 gives "0 E". A missing position is shown as "NGSO". The number is formatted with the
    ''' current culture.
    ''' </summary>
    Private Function OrbitalPosition(ByVal orbPos As Nullable(Of Single)) As [String]
        If orbPos.HasValue Then
            If (orbPos < 0) Then
                Return Math.Abs(orbPos.Value).ToString + " W"
            Else
                Return Math.Abs(orbPos.Value).ToString + " E"
            End If
        Else
            Return "NGSO"
        End If
    End Function

    ''' <summary>
    ''' Both tools are disabled first and enabled only when exactly one row is selected. The
    ''' analysis menu items are updated only in that case, and each follows its module's Available
    ''' flag.
    ''' </summary>
    Private Sub UpdateButtons()
        toolBrowseData.Enabled = False
        toolAnalysis.Enabled = False

        If (lvData.SelectedItems.Count = 1) Then
            toolBrowseData.Enabled = True
            toolAnalysis.Enabled = True

            mnuAnalysisAP8.Enabled = MODULE_AP8.Available
            mnuAnalysisCI.Enabled = MODULE_CI.Available
            mnuAnalysisPFD.Enabled = MODULE_PFD.Available
        End If
    End Sub

    ''' <summary>
    ''' When both analyses are Completed: both items present gives no colour and State at most B.
    ''' ITU only gives yellow and State at most D. SC only gives red and A when a comment is
    ''' required, or blue and C when it is optional. An SC item with neither flag changes nothing.
    ''' When the analyses are not both Completed, State is capped at B and no colour is returned.
    ''' </summary>
    Private Function ColourRow(ByVal itemITU As IFIC_Processing.NoticeLevelData.Item, ByVal itemSC As IFIC_Processing.NoticeLevelData.Item) As Nullable(Of Color)
        If (analysisITU = IFIC_Processing.ItemTag.enumprocessState.Completed) AndAlso (analysisSC = IFIC_Processing.ItemTag.enumprocessState.Completed) Then
            If Not (itemITU Is Nothing) AndAlso (Not (itemSC Is Nothing)) Then
                If Me.State > IFIC_Processing.tabState.B_SC_ITU Then Me.State = IFIC_Processing.tabState.B_SC_ITU
                Return Nothing
            ElseIf Not (itemITU Is Nothing) Then
                If Me.State > IFIC_Processing.tabState.D_notSC_ITU Then Me.State = IFIC_Processing.tabState.D_notSC_ITU
                Return frmIFICProcessing.COLOUR_YELLOW
            ElseIf Not (itemSC Is Nothing) Then
                If itemSC.RequireComment Then
                    If Me.State > IFIC_Processing.tabState.A_SC_notITU Then Me.State = IFIC_Processing.tabState.A_SC_notITU
                    Return frmIFICProcessing.COLOUR_RED
                ElseIf itemSC.OptionalComment Then
                    If Me.State > IFIC_Processing.tabState.C_SCoptional_notITU Then Me.State = IFIC_Processing.tabState.C_SCoptional_notITU
                    Return frmIFICProcessing.COLOUR_BLUE
                End If
            End If
        ElseIf Me.State > IFIC_Processing.tabState.B_SC_ITU Then
            Me.State = IFIC_Processing.tabState.B_SC_ITU
        End If

        Return Nothing
    End Function
    ''' <summary>
    ''' Always returns Nothing, so DisplayData colours cells by row only.
    ''' </summary>
    Private Function ColourCell(ByVal itemITU As IFIC_Processing.NoticeLevelData.Item, ByVal itemSC As IFIC_Processing.NoticeLevelData.Item, ByVal columnName As String) As Nullable(Of Color)
        Return Nothing
    End Function


#End Region

#Region "Private Functions: Analysis"

    ''' <summary>
    ''' Returns True only for a single selected row with an ItemCache tag and a numeric ID column;
    ''' otherwise the ByRef arguments are left as passed. vNotice can still be Nothing after True
    ''' when the host finds no notice. The call leaves curItemCache alone.
    ''' </summary>
    Private Function RetrieveVictimInterfererData(ByRef vNotice As FilingData.NoticeData, ByRef iNotice As FilingData.NoticeData) As Boolean
        If lvData.SelectedItems.Count = 1 Then
            Dim selItem As ListViewItem = lvData.SelectedItems.Item(0)
            Dim ntfID As Integer
            ' Index 7 is the Id. No. column, by the column order set in InitializeColumns.
            If (TypeOf (selItem.Tag) Is ItemCache) AndAlso (Integer.TryParse(selItem.SubItems(7).Text, ntfID)) Then
                If TypeOf (selItem.Tag) Is ItemCache Then
                    Dim selCache As ItemCache = CType(selItem.Tag, ItemCache)

                    ' The interferer is always the control's own notice. Only the victim comes
                    ' from the selected row.
                    iNotice = Me.Data.iNotice

                    ' Find Data in Database
                    Dim reqData As New IFIC_Processing.RequestHomeDataEventArgs(selCache.Index, ntfID, Nothing)
                    OnRequestHomeData(reqData)
                    vNotice = reqData.Notice

                    Return True
                End If
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' Replaces the Tag with a fresh ItemCache that has the same index. This drops any cached
    ''' result, so the selection view shows no data until the new run finishes. DoEvents lets the
    ''' loading display paint before the analysis starts.
    ''' </summary>
    Private Sub lvData_DoubleClick(sender As Object, e As EventArgs) Handles lvData.DoubleClick
        If lvData.SelectedItems.Count = 1 Then
            Dim item As ListViewItem = lvData.SelectedItems(0)
            If TypeOf (item.Tag) Is ItemCache Then

                Dim cache As ItemCache = CType(item.Tag, ItemCache)
                cache = New ItemCache(cache.Index)
                item.Tag = cache

                ctrlResult.ShowLoading()
                Application.DoEvents()

                PerformNetworkAnalysis(item)
            Else
                ctrlResult.ShowNoData()
            End If
        Else
            ctrlResult.ShowNoItem()
        End If
    End Sub

    Private Sub lvData_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvData.SelectedIndexChanged
        ' Any change of selection cancels the running analysis. A queued row still starts from
        ' PerformNetworkAnalysis's Finally block.
        CancelRunningProcesses()
        If lvData.SelectedItems.Count = 1 Then
            Dim item As ListViewItem = lvData.SelectedItems(0)
            If TypeOf (item.Tag) Is ItemCache Then

                Dim cache As ItemCache = CType(item.Tag, ItemCache)
                ' Only a row whose analysis finished shows its cached result. A row that was never
                ' run, or was reset by a double-click, shows no data.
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

        ' Update Buttons
        UpdateButtons()
    End Sub
    ''' <summary>
    ''' One handler serves every toolstrip item and dispatches on the sender's type and Name.
    ''' Clicking the main part of the export split button does the same as exporting text.
    ''' </summary>
    Private Sub tool_Click(sender As Object, e As EventArgs) Handles toolBrowseData.Click, toolExport.ButtonClick, toolExportCSV.Click, toolExportText.Click, mnuAnalysisAP8.Click, mnuAnalysisCI.Click, mnuAnalysisPFD.Click
        If (TypeOf (sender) Is ToolStripButton) AndAlso (CType(sender, ToolStripButton).Name = toolBrowseData.Name) Then
            If lvData.SelectedItems.Count = 1 Then
                Dim item As ListViewItem = lvData.SelectedItems(0)
                If TypeOf (item.Tag) Is ItemCache Then
                    Dim cache As ItemCache = CType(item.Tag, ItemCache)

                    Dim strNtfID As String = item.SubItems(7).Text
                    Dim strNetworkName As String = item.SubItems(2).Text

                    ' The ID and network name are read back from the row's cells by position, and
                    ' the database index from its Tag. CInt assumes the ID cell is numeric.
                    OnBrowseToHomeData(New IFIC_Processing.HomeDataEventArgs(strNetworkName, CInt(strNtfID), cache.Index))
                End If
            End If
        ElseIf (TypeOf (sender) Is ToolStripSplitButton) AndAlso (CType(sender, ToolStripSplitButton).Name = toolExport.Name) Then
            tool_Click(toolExportText, Nothing)
        ElseIf (TypeOf (sender) Is ToolStripMenuItem) Then
            Select Case (CType(sender, ToolStripMenuItem).Name)
                Case toolExportText.Name


                    ' The file name comes from the provision's text plus "Affected Networks". The
                    ' list is written tab-separated.
                    Dim fi As FileInfo = FileOperations.FileOperations.ConstructOutputFileName(Provision.ToString & " Affected Networks", "txt", True, Nothing)

                    Using writer As New StreamWriter(fi.FullName)
                        writer.Write(lvData.ExportData(True, False, vbTab, True))
                    End Using


                    ' The exported file is opened only when the control is hosted in a frmDock.
                    If TypeOf (Me.ParentForm) Is frmDock Then
                        Main.OpenLink(CType(Me.ParentForm, frmDock), fi.FullName)
                    End If
                Case toolExportCSV.Name


                    Dim fi As FileInfo = FileOperations.FileOperations.ConstructOutputFileName(Provision.ToString & " Affected Networks", "csv", True, Nothing)

                    Using writer As New StreamWriter(fi.FullName)
                        ' The separator is the current culture's list separator, so the file
                        ' matches the user's regional settings instead of always using a comma.
                        writer.Write(lvData.ExportData(True, False, System.Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator, True))
                    End Using

                    If TypeOf (Me.ParentForm) Is frmDock Then
                        Main.OpenLink(CType(Me.ParentForm, frmDock), fi.FullName)
                    End If
                Case mnuAnalysisAP8.Name
                    Dim vNotice As FilingData.NoticeData = Nothing
                    Dim iNotice As FilingData.NoticeData = Nothing
                    If RetrieveVictimInterfererData(vNotice, iNotice) Then
                        Dim analysisData As Object = Nothing
                        ' GenerateAnalysisForm also fills analysisData through its ByRef argument.
                        ' When it returns Nothing, no form is shown.
                        Dim form As frmDock = ctrlCoordinationRequirements.GenerateAnalysisForm(vNotice, iNotice, ctrlCoordinationRequirements.enumAnalysis.AP8, analysisData)
                        If Not (form Is Nothing) Then
                            OnShowForm(New IFIC_Processing.ShowFormEventArgs(form, analysisData))
                        End If
                    End If
                Case mnuAnalysisCI.Name
                    Dim vNotice As FilingData.NoticeData = Nothing
                    Dim iNotice As FilingData.NoticeData = Nothing
                    If RetrieveVictimInterfererData(vNotice, iNotice) Then
                        Dim analysisData As Object = Nothing
                        Dim form As frmDock = ctrlCoordinationRequirements.GenerateAnalysisForm(vNotice, iNotice, ctrlCoordinationRequirements.enumAnalysis.CI, analysisData)
                        If Not (form Is Nothing) Then
                            OnShowForm(New IFIC_Processing.ShowFormEventArgs(form, analysisData))
                        End If
                    End If
                Case mnuAnalysisPFD.Name
                    Dim vNotice As FilingData.NoticeData = Nothing
                    Dim iNotice As FilingData.NoticeData = Nothing
                    If RetrieveVictimInterfererData(vNotice, iNotice) Then
                        Dim analysisData As Object = Nothing
                        Dim form As frmDock = ctrlCoordinationRequirements.GenerateAnalysisForm(vNotice, iNotice, ctrlCoordinationRequirements.enumAnalysis.PFD, analysisData)
                        If Not (form Is Nothing) Then
                            OnShowForm(New IFIC_Processing.ShowFormEventArgs(form, analysisData))
                        End If
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Passes forms requested by the result control on to the host unchanged.
    ''' </summary>
    Private Sub ctrlResult_ShowForm(sender As Object, e As IFIC_Processing.ShowFormEventArgs) Handles ctrlResult.ShowForm
        OnShowForm(e)
    End Sub

    ''' <summary>
    ''' Per-row state kept in ListViewItem.Tag: the database index, the accumulated analysis result,
    ''' and whether a run completed. Index is -1 when it isn't set.
    ''' </summary>
    <Serializable()> Private Class ItemCache
        Public Data As ctrlAppendix30A_Annex4Result.Appendix30AResultData
        Public Index As Integer = -1
        Public blnProcessed As Boolean = False

        Public Sub New()
        End Sub

        Public Sub New(ByVal intIndex As Integer)
            Index = intIndex
        End Sub

        Public Function Clone() As ItemCache
            ' Copies the result through its own Clone, so the row's cached data stays separate
            ' from the working cache that the event handlers write into.
            Return New ItemCache With {.Data = If(Me.Data Is Nothing, Nothing, Me.Data.Clone), .Index = Me.Index, .blnProcessed = Me.blnProcessed}
        End Function
    End Class

    ''' <summary>
    ''' Points at the cache of the row being analysed. It is set when a run begins and cleared only
    ''' after a successful run.
    ''' </summary>
    Private curItemCache As ItemCache

    ''' <summary>
    ''' A non-Nothing value means a run is in progress. The source is created and disposed only
    ''' inside PerformNetworkAnalysis.
    ''' </summary>
    Private csCalculate As CancellationTokenSource = Nothing
    ''' <summary>
    ''' The queue holds only the latest row asked for during a run, and a later request overwrites
    ''' an earlier one. objPerformNetworkAnalysis is the row being run.
    ''' </summary>
    Private objQueuePerformNetworkAnalysis As ListViewItem = Nothing
    Private objPerformNetworkAnalysis As ListViewItem = Nothing
    ''' <summary>
    ''' While a run is active, a new request is queued. The run is cancelled only if the new request
    ''' is for a different row. For example, with row A running, double-clicking B queues B and
    ''' cancels A, and A's Finally block then starts B. Double-clicking A again only queues A, so A
    ''' reruns after it finishes.
    ''' </summary>
    Private Async Sub PerformNetworkAnalysis(ByVal objItem As ListViewItem)
        If (csCalculate IsNot Nothing) Then
            objQueuePerformNetworkAnalysis = objItem
            If (objItem IsNot objPerformNetworkAnalysis) Then
                csCalculate.Cancel()
            End If
            Exit Sub
        End If

        Dim pr As Progress(Of Coordination.ProgressEventArgs)

        ' Set Loading Information
        objQueuePerformNetworkAnalysis = Nothing
        objPerformNetworkAnalysis = objItem
        pr = New Progress(Of Coordination.ProgressEventArgs)
        ' Progress is created on the UI thread, so its ProgressChanged callbacks are posted back
        ' there. The handler is removed in the Finally block.
        AddHandler pr.ProgressChanged, AddressOf Me.ProgressChanged
        csCalculate = New CancellationTokenSource
        ctrlResult.ShowLoading(csCalculate)

        Try
            ' Retrieve Data
            Dim intNtfID As Integer

            ' The run needs a numeric ID cell and an ItemCache Tag. Otherwise it only passes
            ' through the Finally block's cleanup.
            If (Integer.TryParse(objItem.SubItems(7).Text, intNtfID)) AndAlso (TypeOf (objItem.Tag) Is ItemCache) Then
                ' Create Victim Notice
                curItemCache = CType(objItem.Tag, ItemCache)
                Dim vNotice As FilingData.NoticeData
                Dim iNotice As FilingData.NoticeData = Me.Data.iNotice

                ' Find Data in Database

                Dim reqData As New IFIC_Processing.RequestHomeDataEventArgs(curItemCache.Index, intNtfID, Nothing)
                OnRequestHomeData(reqData)
                vNotice = reqData.Notice

                If (Not (vNotice Is Nothing)) AndAlso (Not (iNotice Is Nothing)) Then
                    ctrlResult.ShowProgress(0, "Retrieving data for " & vNotice.ToString)
                    ' Data is loaded on pool threads, victim first and then interferer, and each
                    ' step is awaited before the engine runs.
                    Await Task.Run(Function() vNotice.PopulateAppendix30_A_Annex1_4Data(Nothing, csCalculate.Token))
                    ctrlResult.ShowProgress(0, "Retrieving data for " & iNotice.ToString)
                    Await Task.Run(Function() iNotice.PopulateAppendix30_A_Annex1_4Data(Nothing, csCalculate.Token))

                    ' Performing calculations
                    ctrlResult.ShowProgress(0, "Performing Appendix 30 Annex 1 Analysis (" & iNotice.ToString & " vs. " & vNotice.ToString & ")")
                    ' While Run executes, the PerformedCalculation handlers below build the worst
                    ' result and overlapping frequencies into curItemCache.
                    Await Task.Run(Function() ap30_a1.Run(New Coordination.Data.cNoticeData(vNotice), _
                                                          New Coordination.Data.cNoticeData(iNotice), _
                                                          pr, csCalculate.Token))

                    ' Results
                    curItemCache.blnProcessed = True
                    ' A clone is stored in the Tag so that clearing curItemCache doesn't touch the
                    ' saved result. Calling the selection handler then shows it if the row is
                    ' still selected.
                    objItem.Tag = curItemCache.Clone
                    curItemCache = Nothing
                    lvData_SelectedIndexChanged(Nothing, Nothing)
                End If
            End If

        Catch ex As OperationCanceledException
            ' The result view is reset only when the cancelled row is still the single selection,
            ' so a newly selected row's display is left alone.
            If lvData.SelectedItems.Count = 1 AndAlso lvData.SelectedItems(0) Is objItem Then
                ctrlResult.ShowNoData()
            End If
        Finally
            RemoveHandler pr.ProgressChanged, AddressOf Me.ProgressChanged
            ' Clearing the source before the queued call lets that call start a new run instead of
            ' queuing itself again.
            If (csCalculate IsNot Nothing) Then
                csCalculate.Dispose()
                csCalculate = Nothing
            End If
            If (objQueuePerformNetworkAnalysis IsNot Nothing) Then
                PerformNetworkAnalysis(objQueuePerformNetworkAnalysis)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Progress posted after cancellation is ignored, so a stale message doesn't overwrite the
    ''' display.
    ''' </summary>
    Private Sub ProgressChanged(ByVal sender As Object, ByVal e As Coordination.ProgressEventArgs)
        If Not (csCalculate.IsCancellationRequested) Then
            ctrlResult.ShowProgress(e.intPercent, e.strMessage)
        End If
    End Sub

    ' Our approach is to combine everything into a single table for each network
    Private Sub ap30_a1_PerformedCalculation_CaseI_Downlink(sender As Object, e As Appendix30_Annex1.AP8ResultEventArgs) Handles ap30_a1.PerformedCalculation_CaseI_Downlink
        ' Keeps the result with the largest DeltaToverT. If the stored value is 3.2, a new 5.1
        ' replaces it and a new 2.0 doesn't. The first result creates the data with empty uplink
        ' and downlink frequency sets, and curItemCache must be set.
        If TypeOf (e.Result) Is Appendix8.ResultCaseI_Downlink Then
            Dim res As Appendix8.ResultCaseI_Downlink = CType(e.Result, Appendix8.ResultCaseI_Downlink)

            With Me.curItemCache
                ' Update Results
                If (.Data Is Nothing) OrElse (.Data.result.DeltaToverT < res.DeltaToverT) Then
                    If (.Data Is Nothing) Then
                        .Data = New ctrlAppendix30A_Annex4Result.Appendix30AResultData(New Frequencies(), New Frequencies(), res)
                    Else
                        .Data.result = res
                    End If
                End If

                ' Update overlapping frequencies
                Select Case res.vES.Parent.Parent.Direction
                    ' The overlap between victim and interferer frequencies is added to the uplink
                    ' or downlink set by direction, whichever result was kept. Other directions
                    ' are ignored.
                    Case FilingData.BeamData.typEmissionDirection.Uplink : .Data.freqUp = .Data.freqUp.Union(res.vES.Parent.Freq.Intersect(res.iEmiss.Parent.Freq))
                    Case FilingData.BeamData.typEmissionDirection.Downlink : .Data.freqDn = .Data.freqDn.Union(res.vES.Parent.Freq.Intersect(res.iEmiss.Parent.Freq))
                End Select
            End With
        End If
    End Sub
    Private Sub ap30_a1_PerformedCalculation_CaseI_Uplink(sender As Object, e As Appendix30_Annex1.AP8ResultEventArgs) Handles ap30_a1.PerformedCalculation_CaseI_Uplink
        If TypeOf (e.Result) Is Appendix8.ResultCaseI_Uplink Then
            Dim res As Appendix8.ResultCaseI_Uplink = CType(e.Result, Appendix8.ResultCaseI_Uplink)

            With Me.curItemCache
                ' Update Results
                If (.Data Is Nothing) OrElse (.Data.result.DeltaToverT < res.DeltaToverT) Then
                    If (.Data Is Nothing) Then
                        .Data = New ctrlAppendix30A_Annex4Result.Appendix30AResultData(New Frequencies(), New Frequencies(), res)
                    Else
                        .Data.result = res
                    End If
                End If

                ' Update overlapping frequencies
                Select Case res.vGroup.Parent.Direction
                    Case FilingData.BeamData.typEmissionDirection.Uplink : .Data.freqUp = .Data.freqUp.Union(res.vGroup.Freq.Intersect(res.iEmiss.Parent.Freq))
                    Case FilingData.BeamData.typEmissionDirection.Downlink : .Data.freqDn = .Data.freqDn.Union(res.vGroup.Freq.Intersect(res.iEmiss.Parent.Freq))
                End Select
            End With
        End If
    End Sub
    Private Sub ap30a_a4_PerformedCalculation_CaseII(sender As Object, e As Appendix30_Annex1.AP8ResultEventArgs) Handles ap30_a1.PerformedCalculation_CaseII
        If TypeOf (e.Result) Is Appendix8.ResultCaseII Then
            Dim res As Appendix8.ResultCaseII = CType(e.Result, Appendix8.ResultCaseII)

            With Me.curItemCache
                ' Update Results
                If (.Data Is Nothing) OrElse (.Data.result.DeltaToverT < res.DeltaToverT) Then
                    If (.Data Is Nothing) Then
                        .Data = New ctrlAppendix30A_Annex4Result.Appendix30AResultData(New Frequencies(), New Frequencies(), res)
                    Else
                        .Data.result = res
                    End If
                End If

                ' Update overlapping frequencies
                Select Case res.vGroup.Parent.Direction
                    Case FilingData.BeamData.typEmissionDirection.Uplink : .Data.freqUp = .Data.freqUp.Union(res.vGroup.Freq.Intersect(res.iEmiss.Parent.Freq))
                    Case FilingData.BeamData.typEmissionDirection.Downlink : .Data.freqDn = .Data.freqDn.Union(res.vGroup.Freq.Intersect(res.iEmiss.Parent.Freq))
                End Select
            End With
        End If
    End Sub
    ''' <summary>
    ''' The engine's error, message and warning events go out through this control's own events, so
    ''' the host sees them with this control as sender.
    ''' </summary>
    Private Sub ap30_a1_ErrorOccurred(sender As Object, e As InterfaceDataEventArgs) Handles ap30_a1.ErrorOccurred
        OnErrorOccurred(e)
    End Sub
    Private Sub ap30_a1_MessageOccurred(sender As Object, e As InterfaceDataEventArgs) Handles ap30_a1.MessageOccurred
        OnMessageOccurred(e)
    End Sub
    Private Sub ap30_a1_WarningOccurred(sender As Object, e As InterfaceDataEventArgs) Handles ap30_a1.WarningOccurred
        OnWarningOccurred(e)
    End Sub


#End Region

End Class
