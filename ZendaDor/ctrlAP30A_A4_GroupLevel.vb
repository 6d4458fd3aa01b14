' Provides the user control for the Appendix 30A Annex 4 group-level tab. Initialize takes an item
' tag, pulls the ITU and SC group-level data for this provision, and lists one row per group ID
' and administration. Each row is coloured, and the tab State is lowered, according to which
' source holds the item. Double-clicking a row runs a background analysis of that group against
' every notice supplied through RequestAllHomeData, and keeps the notices that the ap30a_a4 engine
' reports in an ItemCache on the row's Tag. Only one analysis runs at a time: a newer request is
' queued, the active one is cancelled, and the Finally block starts the queued row.
' Double-clicking a result then runs the second engine, ap30a_a4b, synchronously against the
' victim notice obtained through RequestHomeData, and keeps the worst result in an ItemCacheB.
Imports ZendaDor.Coordination.Data
Imports ZendaDor.Coordination.Appendix8

Public Class ctrlAP30A_A4_GroupLevel
    Implements IFIC_Processing.CoordinationRequirements

    ''' <summary>
    ''' Item tag passed to Initialize; its processing states, group data and notice feed every later
    ''' step, so Initialize must run before any row is displayed or analysed.
    ''' </summary>
    Public Data As IFIC_Processing.ItemTag
    ''' <summary>
    ''' Fixed provision used both to pick the matching group-level data in Initialize and to name
    ''' exported files.
    ''' </summary>
    Public Provision As New Coordination.Space_Coordination_Provision(Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30A_Annex4)

    Public Property Admin As String Implements IFIC_Processing.CoordinationRequirements.Admin
    Public Property NetworkOrganisation As String Implements IFIC_Processing.CoordinationRequirements.NetworkOrganisation
#Region "Properties"
    ''' <summary>
    ''' Starts at E_NoData; ColourRow only ever lowers it, so the lowest enum value reached across
    ''' all rows is what remains.
    ''' </summary>
    Private _state As IFIC_Processing.tabState = ZendaDor.IFIC_Processing.tabState.E_NoData
    Public Property State As IFIC_Processing.tabState Implements IFIC_Processing.CoordinationRequirements.State
        Get
            Return _state
        End Get
        Set(ByVal value As IFIC_Processing.tabState)
            _state = value
            ' StateChanged is raised on every assignment; ColourRow assigns only when lowering, so
            ' each lowering notifies listeners once.
            Me.OnStateChanged(New IFIC_Processing.StateChangedEventArgs(value))
        End Set
    End Property

#End Region
#Region "Events"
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

    ''' <summary>
    ''' Order matters: the processing states and group data must be filled before DisplayData,
    ''' because ColourRow reads analysisITU and analysisSC; InitializeColumns must run first,
    ''' because DisplayData builds each cell by column name.
    ''' </summary>
    Public Sub Initialize(ByVal _Admin As String, ByVal _NetworkOrganisation As String, ByVal _data As IFIC_Processing.ItemTag)
        Admin = _Admin
        NetworkOrganisation = _NetworkOrganisation
        Data = _data
        analysisITU = Data.processStateITU
        analysisSC = Data.processStateSC

        ' Either lookup may yield Nothing; DisplayData then treats that source as having no groups
        ' and no items.
        dataITU = IFIC_Processing.GroupLevelData.FindDataByProvision(Provision, Data.groupITU)
        dataSC = IFIC_Processing.GroupLevelData.FindDataByProvision(Provision, Data.groupSC)

        InitializeColumns()
        ctrlResult.ShowNoItem()
        DisplayData()
        UpdateButtons()
    End Sub
    ''' <summary>
    ''' Cancelling only signals the token; PerformNetworkAnalysis catches the resulting
    ''' OperationCanceledException, and its Finally block disposes the source and clears
    ''' csCalculate.
    ''' </summary>
    Public Sub CancelRunningProcesses()
        If Not (csCalculate Is Nothing) Then
            csCalculate.Cancel()
        End If
    End Sub

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Both analysis engines are configured the same way before any run.
        ap30a_a4.UsePriority = True
        ap30a_a4b.UsePriority = True

        toolExportText.Image = FileOperations.FileOperations.ImageTXT
        toolExportCSV.Image = FileOperations.FileOperations.ImageCSV
    End Sub

    ''' <summary>
    ''' The On* methods below only raise the matching event with this control as sender; a derived
    ''' class can override them to intercept each event.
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

    ''' <summary>
    ''' Builds the five columns in a throwaway collection owned by a dummy ListView, then copies
    ''' clones into lvData; this order fixes SubItems(2) as the group ID that tool_Click and
    ''' PerformNetworkAnalysis read.
    ''' </summary>
    Private Sub InitializeColumns()
        Dim dummy As ListView = New ListView
        Dim colsignal As New ListView.ColumnHeaderCollection(dummy)

        colsignal.Add("beam", "Beam", 60)
        colsignal.Add("direction", "Emi-Rcp", 80)
        colsignal.Add("grp_id", "Group ID.", 150)
        colsignal.Add("freq", "GHz", 60)
        colsignal.Add("adm", "Admin", 60)

        lvData.Columns.Clear()
        For Each h As ColumnHeader In colsignal
            Dim clone As ColumnHeader = h.Clone
            ' Name is set on each clone because DisplayData picks each cell's content by hd.Name.
            clone.Name = h.Name
            lvData.Columns.Add(clone)
        Next
    End Sub
    ''' <summary>
    ''' Builds one row per (group ID, administration) pair present in either the ITU or the SC data,
    ''' then shows either the list or the message panel.
    ''' </summary>
    Private Sub DisplayData()
        Dim lstlvitem As New List(Of ListViewItem)

        Dim lstITUGrp_ID As New List(Of Integer)
        If Not (dataITU Is Nothing) Then lstITUGrp_ID = dataITU.RetrieveGroupList()
        Dim lstSCGrp_ID As New List(Of Integer)
        If Not (dataSC Is Nothing) Then lstSCGrp_ID = dataSC.RetrieveGroupList()
        ' Union drops duplicates; for example, ITU groups {5, 7} and SC groups {7, 9} give {5, 7,
        ' 9}, sorted to 5, 7, 9.
        Dim lstGrp_ID As List(Of Integer) = lstITUGrp_ID.Union(lstSCGrp_ID).ToList
        lstGrp_ID.Sort()

        Dim lstGrpID As New HashSet(Of Integer)
        If Not (lstGrp_ID Is Nothing) Then
            For Each g As Integer In lstGrp_ID
                lstGrpID.Add(g)
            Next
        End If

        For Each kvp1 In lstGrpID

            Dim lstITUAdmin As New List(Of String)
            If Not (dataITU Is Nothing) Then lstITUAdmin = dataITU.RetrieveAdminList(kvp1)
            Dim lstSCAdmin As New List(Of String)
            If Not (dataSC Is Nothing) Then lstSCAdmin = dataSC.RetrieveAdminList(kvp1)
            ' Administrations for the current group are merged the same way, so an administration
            ' listed by only one source still gets a row.
            Dim lstAdmin As List(Of String) = lstITUAdmin.Union(lstSCAdmin).ToList
            lstAdmin.Sort()

            Dim lstAdm As New HashSet(Of String)
            If Not (lstAdmin Is Nothing) Then
                For Each kvp2 In lstAdmin
                    lstAdm.Add(kvp2)
                Next
            End If

            For Each kvp2 In lstAdm
                Dim itemITU As IFIC_Processing.GroupLevelData.Item = Nothing
                ' FindItem takes the administration first and the group ID second, and is called
                ' only on sources that exist.
                If Not (dataITU Is Nothing) Then itemITU = dataITU.FindItem(kvp2, kvp1)
                Dim itemSC As IFIC_Processing.GroupLevelData.Item = Nothing
                If Not (dataSC Is Nothing) Then itemSC = dataSC.FindItem(kvp2, kvp1)
                ' A pair is skipped only when neither source has an item for it; otherwise at
                ' least one item exists, which the beam, direction and frequency choices below
                ' rely on.
                If Not (itemITU Is Nothing AndAlso itemSC Is Nothing) Then

                    Dim lstSubItems As New List(Of ctrlListViewExtended.SubItem)

                    ' ColourRow may also lower State as a side effect, so every row built
                    ' contributes to the tab state.
                    Dim clrRow As Color? = ColourRow(itemITU, itemSC)

                    ' Beam, direction and frequency come from the ITU item when it exists and from
                    ' the SC item otherwise.
                    Dim str_Beam As String = ""
                    If Not itemITU Is Nothing Then
                        str_Beam = itemITU.BeamName
                    Else
                        str_Beam = itemSC.BeamName
                    End If
                    Dim str_Dir As String = ""
                    If Not (itemITU Is Nothing) Then
                        str_Dir = itemITU.Direction.ToString
                    Else
                        str_Dir = itemSC.Direction.ToString
                    End If
                    Dim valFreq As Integer = 0
                    If Not (itemITU Is Nothing) Then valFreq = itemITU.Freq Else valFreq = itemSC.Freq

                    For Each hd As ColumnHeader In lvData.Columns
                        Dim subitem As ctrlListViewExtended.SubItem = Nothing
                        Select Case hd.Name
                            Case "beam" : subitem = New ctrlListViewExtended.SubItem(str_Beam, str_Beam)
                            Case "direction" : subitem = New ctrlListViewExtended.SubItem(str_Dir, str_Dir)
                            ' Group ID and frequency pass their integer as the second argument
                            ' beside the text; group 12, for example, shows "12" with value 12.
                            Case "grp_id" : subitem = New ctrlListViewExtended.SubItem(kvp1.ToString, kvp1)
                            Case "freq" : subitem = New ctrlListViewExtended.SubItem(valFreq.ToString, valFreq)
                            Case "adm" : subitem = New ctrlListViewExtended.SubItem(kvp2, kvp2)
                        End Select

                        Dim cell_ClrRow As Color? = Nothing
                        ' Cell colouring is consulted only when the whole row has no colour, so a
                        ' row colour always wins.
                        If Not (clrRow.HasValue) Then cell_ClrRow = ColourCell(itemITU, itemSC, hd.Name)
                        If (clrRow.HasValue) Then
                            subitem.backColor = clrRow.Value
                        ElseIf (cell_ClrRow.HasValue) Then
                            subitem.backColor = cell_ClrRow.Value
                        End If

                        If Not (subitem Is Nothing) Then
                            lstSubItems.Add(subitem)
                        End If
                    Next

                    Dim lvitem As ListViewItem = New ctrlListViewExtended.Item(Nothing, lstSubItems).ToItem(lvData.Font)
                    ' Each row starts with an empty ItemCache whose blnProcessed is False;
                    ' lvData_DoubleClick requires an ItemCache tag before it starts an analysis.
                    lvitem.Tag = New ItemCache
                    lstlvitem.Add(lvitem)
                End If
            Next
        Next

        lvData.Items.Clear()
        ' When rows exist, the list panel is shown and the message panel collapsed; otherwise the
        ' message panel shows the text and the refresh button is hidden.
        If (lstlvitem.Count > 0) Then
            lvData.BeginUpdate()
            lvData.Items.AddRange(lstlvitem.ToArray)
            lvData.EndUpdate()
            splitCompatibility.Panel2Collapsed = False
            splitCompatibility.Panel1Collapsed = True

        Else
            lblCompatibility.Text = "No affected group data found."
            btnCompatibilityRefresh.Visible = False
            splitCompatibility.Panel1Collapsed = False
            splitCompatibility.Panel2Collapsed = True
        End If
    End Sub
    ''' <summary>
    ''' Returns a cNoticeData narrowed to the one beam and group whose GroupID equals intGroupID, or
    ''' Nothing when the item has no notice or no group matches; it runs on a worker thread inside
    ''' PerformNetworkAnalysis.
    ''' </summary>
    Private Function ConstructGroupNoticeData(ByVal intGroupID As Integer, ByVal ct As Threading.CancellationToken) As Coordination.Data.cNoticeData
        Dim objNoticeData As FilingData.NoticeData = Data.iNotice
        If Not (objNoticeData Is Nothing) Then
            ' Fills the notice's Appendix 30A data first, passing the token so that a cancelled
            ' run can stop here.
            objNoticeData.PopulateAppendix30_A_Annex1_4Data(Nothing, ct)
            Dim objGroupNoticeData As New Coordination.Data.cNoticeData(objNoticeData)
            Dim objBeamTarget As cBeamData = Nothing
            Dim objGroupData As cGroupData = Nothing
            ' Every beam and group is scanned without stopping, so when several groups share the
            ' ID, the last one found is the one kept.
            For Each b As cBeamData In objGroupNoticeData.Beams
                For Each g As cGroupData In b.Groups
                    If Not (g.GroupID Is Nothing) AndAlso g.GroupID.Value = intGroupID Then
                        objBeamTarget = b : objGroupData = g
                    End If
                Next
            Next

            If objBeamTarget Is Nothing Then Return Nothing

            ' Removing backwards keeps the indices of unvisited beams stable; the comparison is by
            ' reference, so only the exact target beam survives.
            For b As Integer = objGroupNoticeData.Beams.Count - 1 To 0 Step -1
                If Not (objGroupNoticeData.Beams(b) Is objBeamTarget) Then
                    objGroupNoticeData.Beams.RemoveAt(b)
                End If
            Next
            ' The same backward pruning inside the kept beam leaves one group; for example, with
            ' groups at 0, 1 and 2 and the target at 1, index 2 is removed and then index 0.
            For g As Integer = objBeamTarget.Groups.Count - 1 To 0 Step -1
                If Not (objBeamTarget.Groups(g) Is objGroupData) Then
                    objBeamTarget.Groups.RemoveAt(g)
                End If
            Next

            Return objGroupNoticeData
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Counts every notice of every network, including those without a NoticeID, so the total
    ''' matches how intCurrent advances in PerformNetworkAnalysis.
    ''' </summary>
    Private Function CountNoticeData(ByVal notices As List(Of FilingData)) As Integer
        Dim intNoticeCount As Integer = 0
        For Each n As FilingData In notices
            For Each nn As FilingData.NoticeData In n.Notices
                intNoticeCount += 1
            Next
        Next
        Return intNoticeCount
    End Function

#Region "Button & Toolbar"
    ''' <summary>
    ''' Browsing needs exactly one selected row, since tool_Click reads the group ID from that row.
    ''' </summary>
    Private Sub UpdateButtons()

        toolBrowseData.Enabled = False
        If (lvData.SelectedItems.Count = 1) Then
            toolBrowseData.Enabled = True
        End If
    End Sub
#End Region

#Region "Listview Colour"
    ''' <summary>
    ''' Returns the row colour and lowers State to the most severe case seen; lower tabState values
    ''' win, so State only moves down.
    ''' </summary>
    Private Function ColourRow(ByVal itemITU As IFIC_Processing.GroupLevelData.Item, ByVal itemSC As IFIC_Processing.GroupLevelData.Item) As Color?
        ' Note: COLOUR.YELLOW = When NOT processed by SC but processed by ITU
        ' Note: COLOUR.RED = When processed by SC, no need to compare with ITU and needs comment
        ' Note: COLOUR.BLUE = When processed by SC, no need to compare with ITU, and does not need comment

        If analysisITU = IFIC_Processing.ItemTag.enumprocessState.Completed AndAlso analysisSC = IFIC_Processing.ItemTag.enumprocessState.Completed Then
            ' When both sources have the item, State drops to B_SC_ITU but the row stays
            ' uncoloured.
            If Not (itemITU Is Nothing) AndAlso Not (itemSC Is Nothing) Then
                If (State > ZendaDor.IFIC_Processing.tabState.B_SC_ITU) Then State = ZendaDor.IFIC_Processing.tabState.B_SC_ITU

            ElseIf Not (itemITU Is Nothing) AndAlso (itemSC Is Nothing) Then
                If (State > ZendaDor.IFIC_Processing.tabState.D_notSC_ITU) Then State = ZendaDor.IFIC_Processing.tabState.D_notSC_ITU
                Return frmIFICProcessing.COLOUR_YELLOW

            ElseIf (itemITU Is Nothing) AndAlso Not (itemSC Is Nothing) Then
                ' An SC-only item needing neither a required nor an optional comment falls through
                ' to no colour and leaves State unchanged.
                If (itemSC.RequireComment) Then
                    If (State > ZendaDor.IFIC_Processing.tabState.A_SC_notITU) Then State = ZendaDor.IFIC_Processing.tabState.A_SC_notITU
                    Return frmIFICProcessing.COLOUR_RED
                ElseIf (itemSC.OptionalComment) Then
                    If (State > ZendaDor.IFIC_Processing.tabState.C_SCoptional_notITU) Then State = ZendaDor.IFIC_Processing.tabState.C_SCoptional_notITU
                    Return frmIFICProcessing.COLOUR_BLUE
                End If

            End If
        Else
            ' If either analysis has not completed, the two sources are not compared: State is
            ' capped at B_SC_ITU and rows are left uncoloured.
            If (State > ZendaDor.IFIC_Processing.tabState.B_SC_ITU) Then State = ZendaDor.IFIC_Processing.tabState.B_SC_ITU
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns no colour for any column, so rows without a row colour keep the list's default
    ''' background.
    ''' </summary>
    Private Function ColourCell(ByVal itemITU As IFIC_Processing.GroupLevelData.Item, ByVal itemSC As IFIC_Processing.GroupLevelData.Item, ByVal columnName As String) As Color?
        Return Nothing
    End Function
#End Region

#Region "List"
    ''' <summary>
    ''' Double-clicking starts the analysis for the chosen row; an existing ItemCache tag is
    ''' replaced by a fresh one, so earlier results are discarded and computed again.
    ''' </summary>
    Private Sub lvData_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvData.DoubleClick
        If lvData.SelectedItems.Count = 1 Then

            ' Construct the data cache
            Dim objItem As ListViewItem = lvData.SelectedItems(0)

            If (TypeOf objItem.Tag Is ItemCache) Then
                Dim objCache As ItemCache = New ItemCache
                objItem.Tag = objCache

                ctrlResult.ShowLoading()
                ' DoEvents lets the loading view paint before PerformNetworkAnalysis reaches its
                ' first Await.
                Application.DoEvents()

                PerformNetworkAnalysis(objItem)

            Else
                ctrlResult.ShowNoData()
            End If
        Else
            ctrlResult.ShowNoItem()
        End If
    End Sub
    ''' <summary>
    ''' Any selection change cancels a running analysis first; the cancelled run then resets the
    ''' view only if its row is still selected.
    ''' </summary>
    Private Sub lvData_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvData.SelectedIndexChanged
        CancelRunningProcesses()

        If lvData.SelectedItems.Count = 1 Then
            Dim objItem As ListViewItem = lvData.SelectedItems(0)

            If TypeOf objItem.Tag Is ItemCache Then
                Dim objCache As ItemCache = objItem.Tag
                ' A processed cache is shown straight from the tag without recomputing; an
                ' unprocessed row shows the no-data view until it is double-clicked.
                If (objCache.blnProcessed) Then
                    ctrlResult.UpdateData(objCache.iNotice, objCache.lstNoticeIndex, False)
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
#End Region

#Region "Toolbar"
    ''' <summary>
    ''' One handler serves all four toolbar controls and dispatches first by the sender's type and
    ''' then by its name.
    ''' </summary>
    Private Sub tool_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles toolBrowseData.Click, toolExport.ButtonClick, toolExportText.Click, toolExportCSV.Click

        If TypeOf sender Is ToolStripButton Then
            If DirectCast(sender, ToolStripButton).Name = toolBrowseData.Name Then
                If (lvData.SelectedItems.Count = 1) Then
                    ' SubItems(2) is the "grp_id" column fixed by InitializeColumns; CInt turns
                    ' its text back into the group number.
                    Dim str_id As String = lvData.SelectedItems(0).SubItems(2).Text
                    OnBrowseToInterfererData(New IFIC_Processing.InterfererDataEventArgs(Data.iNotice.SatelliteNetworkName, CInt(str_id)))
                End If
            End If

        ElseIf TypeOf sender Is ToolStripSplitButton Then
            ' Clicking the main part of the split button behaves like choosing the text export
            ' item.
            If DirectCast(sender, ToolStripSplitButton).Name = toolExport.Name Then tool_Click(toolExportText, Nothing)

        ElseIf TypeOf sender Is ToolStripMenuItem Then
            Dim strName As String = DirectCast(sender, ToolStripMenuItem).Name
            If strName = toolExportText.Name Then
                ' Text export separates columns with tabs.
                Dim fiOut As IO.FileInfo = FileOperations.FileOperations.ConstructOutputFileName(Provision.ToString & " Affected Groups", "txt", True, Nothing)
                ' The Using block closes the writer before the file is opened, so the file is
                ' complete when it is shown.
                Using sw As New IO.StreamWriter(fiOut.FullName)
                    sw.Write(lvData.ExportData(True, False, vbTab, True))
                End Using
                If TypeOf (Me.ParentForm) Is frmDock Then Call Main.OpenLink(Me.ParentForm, fiOut.FullName)

            ElseIf strName = toolExportCSV.Name Then
                Dim fiOut As IO.FileInfo = FileOperations.FileOperations.ConstructOutputFileName(Provision.ToString & " Affected Groups", "csv", True, Nothing)
                Using sw As New IO.StreamWriter(fiOut.FullName)
                    ' CSV export uses the current culture's list separator: for example, a comma
                    ' on English locales and a semicolon on many European ones.
                    sw.Write(lvData.ExportData(True, False, Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator, True))
                End Using

                If TypeOf (Me.ParentForm) Is frmDock Then Call Main.OpenLink(Me.ParentForm, fiOut.FullName)

            End If
        End If
    End Sub
#End Region

#Region "ctrlResult"
    ''' <summary>
    ''' Runs the second engine for one result row. The tag may be an unprocessed NoticeIndex or an
    ''' earlier ItemCacheB, whose stored index is reused, so each double-click recomputes.
    ''' </summary>
    Private Sub ctrlResult_ListViewItemDoubleClick(ByVal sender As Object, ByVal e As ctrlResultByNetwork.ClickEventArgs) Handles ctrlResult.ListViewItemDoubleClick
        If lvData.SelectedItems.Count = 1 Then
            If (TypeOf e.objItem.Tag Is ctrlResultByNetwork.NoticeIndex OrElse TypeOf e.objItem.Tag Is ctrlAP30A_A4_GroupLevel.ItemCacheB) Then

                Dim objValue As ctrlResultByNetwork.NoticeIndex = Nothing
                If (TypeOf e.objItem.Tag Is ctrlResultByNetwork.NoticeIndex) Then
                    objValue = DirectCast(e.objItem.Tag, ctrlResultByNetwork.NoticeIndex)
                Else
                    objValue = DirectCast(e.objItem.Tag, ctrlAP30A_A4_GroupLevel.ItemCacheB).objNoticeIndex
                End If

                ' objArgs.Notice is read back after the event returns, so the notice must be
                ' supplied by a handler; Nothing there leads to the message below.
                Dim objArgs As New IFIC_Processing.RequestHomeDataEventArgs(objValue.Index, objValue.NoticeID, Nothing)
                OnRequestHomeData(objArgs)
                Dim objINotice As FilingData.NoticeData = objArgs.Notice
                If objINotice Is Nothing Then
                    ctrlResult.ShowMessage_SidePanel("No victim notice data found.")
                Else

                    Me.Cursor = Cursors.WaitCursor
                    Dim ctrl As New ctrlAppendix30A_Annex4Result
                    AddHandler ctrl.ShowForm, AddressOf ctrlGenerated_ShowForm
                    ctrl.ShowLoading()
                    Application.DoEvents()

                    ' curItemCacheB must be set before Run, because the ap30a_a4b handlers write
                    ' into it while Run executes.
                    curItemCacheB = New ItemCacheB(objValue)
                    ' This run has no cancellation token and executes synchronously on the UI
                    ' thread, so the wait cursor stays until it finishes.
                    ap30a_a4b.Run(New Coordination.Data.cNoticeData(objINotice), e.iNotice, Nothing, Nothing)
                    ' The tag receives a clone so that later single clicks can show these results
                    ' without rerunning; curItemCacheB is then cleared.
                    e.objItem.Tag = curItemCacheB.Clone
                    ctrl.UpdateData(curItemCacheB.Data)
                    curItemCacheB = Nothing
                    ' Assigning e.ctrl hands the built result control back to ctrlResult for
                    ' display.
                    e.ctrl = ctrl

                    Me.Cursor = Cursors.Default
                End If
            Else
                ctrlResult.ShowNoData_SidePanel()
            End If
        Else
            ctrlResult.ShowNoItem_SidePanel()
        End If
    End Sub
    ''' <summary>
    ''' A single click only displays results: rows already analysed by a double-click show their
    ''' cached ItemCacheB, while unanalysed NoticeIndex rows show the no-data side panel.
    ''' </summary>
    Private Sub ctrlResult_ListViewItemSingleClick(ByVal sender As Object, ByVal e As ctrlResultByNetwork.ClickEventArgs) Handles ctrlResult.ListViewItemSingleClick
        If lvData.SelectedItems.Count = 1 Then
            If (TypeOf e.objItem.Tag Is ctrlResultByNetwork.NoticeIndex) Then
                ctrlResult.ShowNoData_SidePanel()
            ElseIf (TypeOf e.objItem.Tag Is ctrlAP30A_A4_GroupLevel.ItemCacheB) Then
                Dim objCache As ItemCacheB = DirectCast(e.objItem.Tag, ItemCacheB)
                If Not objCache Is Nothing Then
                    Dim ctrl As New ctrlAppendix30A_Annex4Result
                    AddHandler ctrl.ShowForm, AddressOf ctrlGenerated_ShowForm
                    ctrl.UpdateData(objCache.Data)
                    e.ctrl = ctrl
                End If
            Else
                ctrlResult.ShowNoData_SidePanel()
            End If
        Else
            ctrlResult.ShowNoItem_SidePanel()
        End If
    End Sub
    Private Sub ctrlResult_ShowForm(ByVal sender As Object, ByVal e As IFIC_Processing.ShowFormEventArgs) Handles ctrlResult.ShowForm
        OnShowForm(e)
    End Sub
    ''' <summary>
    ''' Shared by every generated result control, so their ShowForm requests surface through this
    ''' control.
    ''' </summary>
    Private Sub ctrlGenerated_ShowForm(ByVal sender As Object, ByVal e As IFIC_Processing.ShowFormEventArgs)
        OnShowForm(e)
    End Sub
    Private Sub ctrlResult_RequestHomeData(ByVal sender As Object, ByVal e As IFIC_Processing.RequestHomeDataEventArgs) Handles ctrlResult.RequestHomeData
        OnRequestHomeData(e)
    End Sub
#End Region

#Region "Perform Network Analysis ITU"
    ''' <summary>
    ''' Per-row cache of the group analysis: the narrowed group notice, the interfering notice
    ''' indexes reported by ap30a_a4, and whether the run finished.
    ''' </summary>
    <Serializable()>
    Public Class ItemCache
        Public iNotice As Coordination.Data.cNoticeData
        Public lstNoticeIndex As List(Of ctrlResultByNetwork.NoticeIndex) = New List(Of ctrlResultByNetwork.NoticeIndex)
        Public blnProcessed As Boolean = False

        ''' <summary>
        ''' iNotice is assigned over, while each NoticeIndex is cloned into the new list, so the
        ''' copy's list can change without touching the original list.
        ''' </summary>
        Public Function Clone() As ItemCache
            Dim cache As New ItemCache
            With cache
                .iNotice = Me.iNotice
                If (Not (lstNoticeIndex Is Nothing)) Then
                    For Each n As ctrlResultByNetwork.NoticeIndex In lstNoticeIndex
                        .lstNoticeIndex.Add(n.Clone)
                    Next
                End If
                .blnProcessed = Me.blnProcessed
            End With
            Return cache
        End Function
    End Class

    ''' <summary>
    ''' ITU and SC processing states copied from the item tag in Initialize; ColourRow colours rows
    ''' only when both are Completed.
    ''' </summary>
    Private analysisITU As IFIC_Processing.ItemTag.enumprocessState = ZendaDor.IFIC_Processing.ItemTag.enumprocessState.NotPerformed, analysisSC As IFIC_Processing.ItemTag.enumprocessState = ZendaDor.IFIC_Processing.ItemTag.enumprocessState.NotPerformed
    Private dataITU As IFIC_Processing.GroupLevelData = Nothing, dataSC As IFIC_Processing.GroupLevelData = Nothing
    ''' <summary>
    ''' Engine for the group analysis; its result events fill curItemCache.
    ''' </summary>
    Private WithEvents ap30a_a4 As New Coordination.Appendix30A_Annex4
    ''' <summary>
    ''' Cache of the row being analysed; the result handlers write into it, and it is set only while
    ''' a run is active.
    ''' </summary>
    Private curItemCache As ItemCache
    ''' <summary>
    ''' Index into the network list of the interferer currently being run; it is stored with each
    ''' NoticeID so the result view can locate the network, and is -1 outside a run.
    ''' </summary>
    Private curIndex As Integer = -1

    ''' <summary>
    ''' Runs the group analysis for one row, at most one run at a time. A non-Nothing csCalculate
    ''' means a run is active: the new row is then queued, and the active run is cancelled unless it
    ''' is for the same row.
    ''' </summary>
    Private Async Sub PerformNetworkAnalysis(ByVal objItem As ListViewItem)
        If Not (csCalculate Is Nothing) Then
            objQueuePerformNetworkAnalysis = objItem
            If Not (objItem Is objPerformNetworkAnalysis) Then
                csCalculate.Cancel()
            End If
        Else
            objQueuePerformNetworkAnalysis = Nothing
            objPerformNetworkAnalysis = objItem
            Dim progressData = New Progress(Of Coordination.ProgressEventArgs)()
            AddHandler progressData.ProgressChanged, AddressOf ProgressChanged
            csCalculate = New Threading.CancellationTokenSource
            ctrlResult.ShowLoading(csCalculate)
            Try
                Dim intGroupNumber As Integer
                ' The group number is parsed from the "grp_id" column; if the text is not an
                ' integer, nothing is analysed and only the Finally cleanup runs.
                If (Integer.TryParse(objItem.SubItems(2).Text, intGroupNumber)) Then
                    If TypeOf objItem.Tag Is ItemCache Then
                        ctrlResult.ShowProgress(0, "Retrieving data for group " & intGroupNumber)
                        curItemCache = objItem.Tag
                        ' The notice is built on a worker thread, and the Await resumes on the UI
                        ' thread so the list and ctrlResult can be updated afterwards.
                        curItemCache.iNotice = Await Task.Run(Function() ConstructGroupNoticeData(intGroupNumber, csCalculate.Token))


                        If Not (curItemCache.iNotice Is Nothing) Then
                            ' Construct the data of the interferer
                            Dim objRequestAllNetworksArgs As New IFIC_Processing.RequestAllHomeDataEventArgs(New List(Of FilingData))
                            ' Handlers of RequestAllHomeData fill lstNetworks with the networks to
                            ' test against; with none, the loops do nothing and the row is still
                            ' marked processed.
                            OnRequestAllHomeData(objRequestAllNetworksArgs)
                            Dim lstAllNetwork As List(Of FilingData) = objRequestAllNetworksArgs.lstNetworks

                            ' intTotal is zero only when there are no notices, and then the loop
                            ' body never runs, so the percentage never divides by zero.
                            Dim intTotal As Integer = CountNoticeData(lstAllNetwork), intCurrent As Integer = 0
                            For n As Integer = 0 To lstAllNetwork.Count - 1
                                For Each objNotice_Interferer As FilingData.NoticeData In lstAllNetwork(n).Notices
                                    Dim int_id As Integer? = objNotice_Interferer.NoticeID
                                    ' Notices without an ID are neither populated nor analysed but
                                    ' still count toward progress.
                                    If Not (int_id Is Nothing) Then
                                        curIndex = n
                                        ' Display the percentage
                                        ctrlResult.ShowProgress(CInt((intCurrent * 100) / intTotal), "Retrieving data for " & objNotice_Interferer.ToString())
                                        Await Task.Run(Function() objNotice_Interferer.PopulateAppendix30_A_Annex1_4Data(Nothing, csCalculate.Token))

                                        ctrlResult.ShowProgress(CInt((intCurrent * 100) / intTotal), "Performing Appendix 30A Annex 4 Analysis (vs. " & objNotice_Interferer.ToString & ")")
                                        ' During Run, the ap30a_a4 result handlers append to
                                        ' curItemCache using the curIndex set above.
                                        Await Task.Run(Function() ap30a_a4.Run(New Coordination.Data.cNoticeData(objNotice_Interferer), curItemCache.iNotice, Nothing, csCalculate.Token))
                                    End If
                                    intCurrent += 1
                                Next
                            Next

                        End If
                        ' add to item cache
                        curItemCache.blnProcessed = True
                        ' Even when no group notice was built, the row is marked processed; the
                        ' tag gets a clone, and curItemCache is cleared so the stored cache is
                        ' separate from the one the handlers wrote into.
                        objItem.Tag = curItemCache.Clone
                        curItemCache = Nothing
                        curIndex = -1
                        ' show
                        Call lvData_SelectedIndexChanged(Nothing, Nothing)
                    End If
                End If
            Catch ex As OperationCanceledException
                ' Only the still-selected row's view is reset; if the selection moved, the newly
                ' selected row has already been handled.
                If lvData.SelectedItems.Count = 1 AndAlso lvData.SelectedItems(0) Is objItem Then
                    ctrlResult.ShowNoData()
                End If
            Finally
                ' This cleanup runs on every exit path, clearing csCalculate so that the queued
                ' row, if any, can start a fresh run.
                RemoveHandler progressData.ProgressChanged, AddressOf ProgressChanged
                If Not (csCalculate Is Nothing) Then
                    Call csCalculate.Dispose()
                    csCalculate = Nothing
                End If

                ' The queued row starts only after this run has ended; the new call clears the
                ' queue before it begins.
                If Not (objQueuePerformNetworkAnalysis Is Nothing) Then
                    Call PerformNetworkAnalysis(objQueuePerformNetworkAnalysis)
                End If
            End Try
        End If
    End Sub
    Private csCalculate As Threading.CancellationTokenSource = Nothing
    Private objQueuePerformNetworkAnalysis As ListViewItem = Nothing, objPerformNetworkAnalysis As ListViewItem = Nothing
    ''' <summary>
    ''' Progress is shown only while the run has not been cancelled.
    ''' </summary>
    Private Sub ProgressChanged(ByVal sender As Object, ByVal e As Coordination.ProgressEventArgs)
        ' Shows the increment
        If Not (csCalculate.IsCancellationRequested) Then ctrlResult.ShowProgress(e.intPercent, e.strMessage)
    End Sub
    ''' <summary>
    ''' Each result records the interfering notice's ID with the current network index once; the
    ''' Contains check prevents repeats, so several hits from one notice give a single entry.
    ''' </summary>
    Private Sub ap30a_a4_PerformedCalculation_CaseI_Downlink(ByVal sender As Object, ByVal e As Coordination.Appendix30A_Annex4.AP8ResultEventArgs) Handles ap30a_a4.PerformedCalculation_CaseI_Downlink
        If (TypeOf e.Result Is ResultCaseI_Downlink) Then
            Dim result As ResultCaseI_Downlink = e.Result
            With curItemCache
                ' Here the NoticeID is reached three parents up from vES, while the uplink and
                ' Case II handlers go two parents up from vGroup.
                Dim intNoticeID As Integer? = result.vES.Parent.Parent.Parent.NoticeID
                If Not (intNoticeID Is Nothing) AndAlso Not (.lstNoticeIndex.Contains(New ctrlResultByNetwork.NoticeIndex(intNoticeID.Value, curIndex))) Then .lstNoticeIndex.Add(New ctrlResultByNetwork.NoticeIndex(intNoticeID.Value, curIndex))

            End With
        End If
    End Sub
    ''' <summary>
    ''' Same recording as the downlink case, using the notice two parents above vGroup.
    ''' </summary>
    Private Sub ap30a_a4_PerformedCalculation_CaseI_Uplink(ByVal sender As Object, ByVal e As Coordination.Appendix30A_Annex4.AP8ResultEventArgs) Handles ap30a_a4.PerformedCalculation_CaseI_Uplink
        If (TypeOf e.Result Is ResultCaseI_Uplink) Then
            Dim result As ResultCaseI_Uplink = e.Result
            With curItemCache
                Dim intNoticeID As Integer? = result.vGroup.Parent.Parent.NoticeID
                If Not (intNoticeID Is Nothing) AndAlso Not (.lstNoticeIndex.Contains(New ctrlResultByNetwork.NoticeIndex(intNoticeID.Value, curIndex))) Then .lstNoticeIndex.Add(New ctrlResultByNetwork.NoticeIndex(intNoticeID.Value, curIndex))
            End With
        End If
    End Sub
    ''' <summary>
    ''' Case II results are recorded the same way, once per notice and network index.
    ''' </summary>
    Private Sub ap30a_a4_PerformedCalculation_CaseII(ByVal sender As Object, ByVal e As Coordination.Appendix30A_Annex4.AP8ResultEventArgs) Handles ap30a_a4.PerformedCalculation_CaseII
        If (TypeOf e.Result Is ResultCaseII) Then
            Dim result As ResultCaseII = e.Result
            With curItemCache
                Dim intNoticeID As Integer? = result.vGroup.Parent.Parent.NoticeID
                If Not (intNoticeID Is Nothing) AndAlso Not (.lstNoticeIndex.Contains(New ctrlResultByNetwork.NoticeIndex(intNoticeID.Value, curIndex))) Then .lstNoticeIndex.Add(New ctrlResultByNetwork.NoticeIndex(intNoticeID.Value, curIndex))
            End With
        End If
    End Sub
    ''' <summary>
    ''' Both engines share these three relays, so errors, warnings and messages from either engine
    ''' surface through this control.
    ''' </summary>
    Private Sub ap30a_a4_ErrorOccurred(ByVal sender As Object, ByVal e As Coordination.InterfaceDataEventArgs) Handles ap30a_a4.ErrorOccurred, ap30a_a4b.ErrorOccurred
        OnErrorOccurred(e)
    End Sub
    Private Sub ap30a_a4_MessageOccurred(ByVal sender As Object, ByVal e As Coordination.InterfaceDataEventArgs) Handles ap30a_a4.MessageOccurred, ap30a_a4b.MessageOccurred
        OnMessageOccurred(e)
    End Sub
    Private Sub ap30a_a4_WarningOccurred(ByVal sender As Object, ByVal e As Coordination.InterfaceDataEventArgs) Handles ap30a_a4.WarningOccurred, ap30a_a4b.WarningOccurred
        OnWarningOccurred(e)
    End Sub

#End Region

#Region "Perform Network Analysis SpaceCom"
    ''' <summary>
    ''' Cache for one result row: the NoticeIndex that identifies the victim notice, and the
    ''' worst-case result data with its uplink and downlink frequency overlaps.
    ''' </summary>
    <Serializable()>
    Public Class ItemCacheB
        Public Data As ctrlAppendix30A_Annex4Result.Appendix30AResultData
        Public objNoticeIndex As ctrlResultByNetwork.NoticeIndex
        Public Sub New(ByVal _objNoticeIndex As ctrlResultByNetwork.NoticeIndex)
            objNoticeIndex = _objNoticeIndex
        End Sub
        ''' <summary>
        ''' The index and, when present, the data are cloned into the new cache; objNoticeIndex must
        ''' not be Nothing.
        ''' </summary>
        Public Function Clone() As ItemCacheB
            Return New ItemCacheB(objNoticeIndex.Clone) With {
                .Data = If(Data Is Nothing, Nothing, Data.Clone)
            }
        End Function
    End Class
    ''' <summary>
    ''' Second engine, run synchronously for the per-notice analysis; its handlers fill
    ''' curItemCacheB.
    ''' </summary>
    Private WithEvents ap30a_a4b As New Coordination.Appendix30A_Annex4
    Private curItemCacheB As ItemCacheB
    ''' <summary>
    ''' Keeps the result with the largest DeltaToverT: a stored 3.2, for example, is replaced by 5.1
    ''' but kept against 2.0. The first result creates the data with empty frequency sets.
    ''' </summary>
    Private Sub ap30a_a4b_PerformedCalculation_CaseI_Downlink(ByVal sender As Object, ByVal e As Coordination.Appendix30A_Annex4.AP8ResultEventArgs) Handles ap30a_a4b.PerformedCalculation_CaseI_Downlink
        If (TypeOf e.Result Is ResultCaseI_Downlink) Then
            Dim result As ResultCaseI_Downlink = e.Result
            With curItemCacheB
                ' determine if a record already existed
                If (.Data Is Nothing) OrElse (.Data.result.DeltaToverT < result.DeltaToverT) Then
                    If (.Data Is Nothing) Then
                        .Data = New ctrlAppendix30A_Annex4Result.Appendix30AResultData(New Frequencies, New Frequencies, result)
                    Else
                        .Data.result = result
                    End If
                End If

                ' The overlap of the two frequency sets is added to the uplink or downlink set by
                ' the beam's direction, whether or not the result replaced the stored one, so
                ' frequencies build up across all results.
                Select Case result.vES.Parent.Parent.Direction
                    Case FilingData.BeamData.typEmissionDirection.Uplink : .Data.freqUp = .Data.freqUp.Union(result.vES.Parent.Freq.Intersect(result.iEmiss.Parent.Freq))
                    Case FilingData.BeamData.typEmissionDirection.Downlink : .Data.freqDn = .Data.freqDn.Union(result.vES.Parent.Freq.Intersect(result.iEmiss.Parent.Freq))
                End Select

            End With
        End If
    End Sub
    ''' <summary>
    ''' Same worst-case rule as the downlink handler, with the direction taken from the group's
    ''' beam.
    ''' </summary>
    Private Sub ap30a_a4b_PerformedCalculation_CaseI_Uplink(ByVal sender As Object, ByVal e As Coordination.Appendix30A_Annex4.AP8ResultEventArgs) Handles ap30a_a4b.PerformedCalculation_CaseI_Uplink
        If (TypeOf e.Result Is ResultCaseI_Uplink) Then
            Dim result As ResultCaseI_Uplink = e.Result
            With curItemCacheB
                ' determine if a record already existed
                If (.Data Is Nothing) OrElse (.Data.result.DeltaToverT < result.DeltaToverT) Then
                    If (.Data Is Nothing) Then
                        .Data = New ctrlAppendix30A_Annex4Result.Appendix30AResultData(New Frequencies, New Frequencies, result)
                    Else
                        .Data.result = result
                    End If
                End If

                Select Case result.vGroup.Parent.Direction
                    Case FilingData.BeamData.typEmissionDirection.Uplink : .Data.freqUp = .Data.freqUp.Union(result.vGroup.Freq.Intersect(result.iEmiss.Parent.Freq))
                    Case FilingData.BeamData.typEmissionDirection.Downlink : .Data.freqDn = .Data.freqDn.Union(result.vGroup.Freq.Intersect(result.iEmiss.Parent.Freq))
                End Select
            End With
        End If
    End Sub
    ''' <summary>
    ''' Case II follows the same rule: the largest DeltaToverT is kept and frequency overlaps are
    ''' added up per direction.
    ''' </summary>
    Private Sub ap30a_a4b_PerformedCalculation_CaseII(ByVal sender As Object, ByVal e As Coordination.Appendix30A_Annex4.AP8ResultEventArgs) Handles ap30a_a4b.PerformedCalculation_CaseII
        If (TypeOf e.Result Is ResultCaseII) Then
            Dim result As ResultCaseII = e.Result
            With curItemCacheB
                ' determine if a record already existed
                If (.Data Is Nothing) OrElse (.Data.result.DeltaToverT < result.DeltaToverT) Then
                    If (.Data Is Nothing) Then
                        .Data = New ctrlAppendix30A_Annex4Result.Appendix30AResultData(New Frequencies, New Frequencies, result)
                    Else
                        .Data.result = result
                    End If
                End If

                Select Case result.vGroup.Parent.Direction
                    Case FilingData.BeamData.typEmissionDirection.Uplink : .Data.freqUp = .Data.freqUp.Union(result.vGroup.Freq.Intersect(result.iEmiss.Parent.Freq))
                    Case FilingData.BeamData.typEmissionDirection.Downlink : .Data.freqDn = .Data.freqDn.Union(result.vGroup.Freq.Intersect(result.iEmiss.Parent.Freq))
                End Select
            End With
        End If
    End Sub
#End Region

End Class
