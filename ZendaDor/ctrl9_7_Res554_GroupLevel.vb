''' <summary>
''' Lists the groups affected under Resolution 554 for one notice, with one row per group and
''' administration, merged from the ITU and SC group-level data, and runs Appendix 5 checks on
''' request. Initialize loads both sources and fills the list, and DisplayData colours the rows and
''' lowers State as it goes. Double-clicking a row starts an asynchronous analysis of that group
''' against the home notices. This uses one cancellation source and at most one queued follow-up,
''' and stores the hits in the row's ItemCache. Double-clicking a hit in the result panel runs a
''' second, synchronous Appendix 5 pass and caches its lowest-delta result as ItemCacheB on that
''' hit. Errors, warnings, messages and data requests are passed outward as events.
''' </summary>
Public Class ctrl9_7_Res554_GroupLevel
    Implements IFIC_Processing.CoordinationRequirements

    Public Data As IFIC_Processing.ItemTag
    ''' <summary>
    ''' The provision is fixed to Resolution 554 and is used both to pick the group-level data in
    ''' Initialize and to name the export files.
    ''' </summary>
    Public Provision As Coordination.Space_Coordination_Provision = New Coordination.Space_Coordination_Provision(Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.Resolution_554)

    Public Property Admin As String Implements IFIC_Processing.CoordinationRequirements.Admin
    Public Property NetworkOrganisation As String Implements IFIC_Processing.CoordinationRequirements.NetworkOrganisation

    ''' <summary>
    ''' Starts at E_NoData and is lowered only through the State setter, mostly from ColourRow while
    ''' rows are built.
    ''' </summary>
    Private _state As IFIC_Processing.tabState = IFIC_Processing.tabState.E_NoData
    ''' <summary>
    ''' The setter raises StateChanged on every assignment, even when the value does not change, so
    ''' a listener may see repeats during one DisplayData pass.
    ''' </summary>
    Public Property State As IFIC_Processing.tabState Implements IFIC_Processing.CoordinationRequirements.State
        Get
            Return Me._state
        End Get
        Set(value As IFIC_Processing.tabState)
            Me._state = value
            OnStateChanged(New IFIC_Processing.StateChangedEventArgs(value))
        End Set
    End Property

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

    ''' <summary>
    ''' These hold the completion state of the ITU and SC processing, copied in Initialize.
    ''' ColourRow colours rows only when both are Completed.
    ''' </summary>
    Private analysisITU As IFIC_Processing.ItemTag.enumprocessState = IFIC_Processing.ItemTag.enumprocessState.NotPerformed
    Private analysisSC As IFIC_Processing.ItemTag.enumprocessState = IFIC_Processing.ItemTag.enumprocessState.NotPerformed
    ''' <summary>
    ''' The group-level items for this provision from each source. Either may stay Nothing, and
    ''' DisplayData and ColourRow treat Nothing as having no items.
    ''' </summary>
    Private dataITU As IFIC_Processing.GroupLevelData = Nothing
    Private dataSC As IFIC_Processing.GroupLevelData = Nothing

    ''' <summary>
    ''' Sets both Appendix 5 engines to run only the 9.7 checks with priority and optional items.
    ''' ap5 does the group-wide pass and ap5b the single-notice pass.
    ''' </summary>
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        With ap5
            .Include9_7 = True
            .Include9_12 = False
            .Include9_12A = False
            .Include9_13 = False
            .Include9_21A = False
            .Include9_21B = False
            .Include9_7 = True
            .Include9_7Causing = True
            .Include9_7Receiving = True
            .UsePriority = True
            .Include9_7_Optional = True
        End With
        With ap5b
            .Include9_7 = True
            .Include9_12 = False
            .Include9_12A = False
            .Include9_13 = False
            .Include9_21A = False
            .Include9_21B = False
            .Include9_7Causing = True
            .Include9_7Receiving = True
            .UsePriority = True
            .Include9_7_Optional = True
        End With
        Me.toolExportText.Image = FileOperations.FileOperations.ImageTXT
        Me.toolExportCSV.Image = FileOperations.FileOperations.ImageCSV
    End Sub

    ''' <summary>
    ''' Must run before the control is used, because DisplayData, the analysis and the browse button
    ''' all read Data. Callers supply the owning administration, the organisation and the processed
    ''' item whose ITU and SC results are shown.
    ''' </summary>
    Public Sub Initialize(_Admin As String, _NetworkOrganisation As String, _data As IFIC_Processing.ItemTag)
        Me.Admin = _Admin
        Me.NetworkOrganisation = _NetworkOrganisation
        Me.Data = _data
        Me.analysisITU = Me.Data.processStateITU
        Me.analysisSC = Me.Data.processStateSC

        ' FindDataByProvision picks the entry for Resolution 554 from each source's group list.
        ' The result can be Nothing when a source holds no such entry.
        Me.dataITU = IFIC_Processing.GroupLevelData.FindDataByProvision(Me.Provision, Me.Data.groupITU)
        Me.dataSC = IFIC_Processing.GroupLevelData.FindDataByProvision(Me.Provision, Me.Data.groupSC)

        ' The columns must exist before DisplayData, because DisplayData fills cells by matching
        ' each column's Name.
        InitializeColumns()

        ' Starts the result panel with no selection, since the list is rebuilt and nothing is
        ' selected yet.
        Me.ctrlResult.ShowNoItem()
        DisplayData()
        UpdateButtons()
    End Sub

    ''' <summary>
    ''' Cancelling the token makes the running PerformNetworkAnalysis throw
    ''' OperationCanceledException, which it catches. Its Finally block then clears csCalculate and
    ''' starts any queued item.
    ''' </summary>
    Public Sub CancelRunningProcesses()
        If csCalculate IsNot Nothing Then csCalculate.Cancel()
    End Sub

    ''' <summary>
    ''' Each On... method from here down raises the matching interface event with this control as
    ''' sender. Handlers can fill the event arguments, and the request events depend on this to
    ''' return data.
    ''' </summary>
    Protected Overridable Sub OnBrowseToHomeData(e As IFIC_Processing.HomeDataEventArgs)
        RaiseEvent BrowseToHomeData(Me, e)
    End Sub

    Protected Overridable Sub OnBrowseToInterfererData(e As IFIC_Processing.InterfererDataEventArgs)
        RaiseEvent BrowseToInterfererData(Me, e)
    End Sub

    Protected Overridable Sub OnRequestAllHomeData(e As IFIC_Processing.RequestAllHomeDataEventArgs)
        RaiseEvent RequestAllHomeData(Me, e)
    End Sub

    Protected Overridable Sub OnRequestHomeData(e As IFIC_Processing.RequestHomeDataEventArgs)
        RaiseEvent RequestHomeData(Me, e)
    End Sub

    Protected Overridable Sub OnRequestIndexData(e As IFIC_Processing.RequestIndexDataEventArgs)
        RaiseEvent RequestIndexData(Me, e)
    End Sub

    Protected Overridable Sub OnShowForm(e As IFIC_Processing.ShowFormEventArgs)
        RaiseEvent ShowForm(Me, e)
    End Sub

    Protected Overridable Sub OnStateChanged(e As IFIC_Processing.StateChangedEventArgs)
        RaiseEvent StateChanged(Me, e)
    End Sub

    Protected Overridable Sub OnErrorOccurred(e As Coordination.InterfaceDataEventArgs)
        RaiseEvent ErrorOccurred(Me, e)
    End Sub

    Protected Overridable Sub OnWarningOccurred(e As Coordination.InterfaceDataEventArgs)
        RaiseEvent WarningOccurred(Me, e)
    End Sub

    Protected Overridable Sub OnMessageOccurred(e As Coordination.InterfaceDataEventArgs)
        RaiseEvent MessageOccurred(Me, e)
    End Sub

    ''' <summary>
    ''' The headers are built in a collection tied to a throwaway ListView and then cloned into
    ''' lvData. Each copy gets its Name set again, because DisplayData and the exports rely on these
    ''' keys.
    ''' </summary>
    Private Sub InitializeColumns()
        'set up the column headers for the data listview
        Dim chc As ListView.ColumnHeaderCollection = New System.Windows.Forms.ListView.ColumnHeaderCollection(New ListView())
        chc.Add("beam", "Beam", 60)
        chc.Add("direction", "Emi-Rcp", 80)
        ' The group ID must stay the third column, because tool_Click and PerformNetworkAnalysis
        ' read it as SubItems(2).
        chc.Add("grp_id", "Group ID.", 150)
        chc.Add("freq", "GHz", 60)
        chc.Add("adm", "Admin", 60)

        Me.lvData.Columns.Clear()
        For Each c As ColumnHeader In chc
            Dim ch As ColumnHeader = CType(c.Clone, ColumnHeader)
            ch.Name = c.Name
            Me.lvData.Columns.Add(ch)
        Next
    End Sub

    ''' <summary>
    ''' Builds one row for each group and administration pair found in either source. A group in
    ''' both sources with admins A and B, for example, gives two rows.
    ''' </summary>
    Private Sub DisplayData()
        Dim lstItems As List(Of ListViewItem) = New List(Of ListViewItem)
        Dim lstGrpITU As List(Of Integer) = New List(Of Integer)
        If Me.dataITU IsNot Nothing Then
            lstGrpITU = Me.dataITU.RetrieveGroupList
        End If
        Dim lstGrpSC As List(Of Integer) = New List(Of Integer)
        If Me.dataSC IsNot Nothing Then
            lstGrpSC = Me.dataSC.RetrieveGroupList
        End If
        ' Union removes duplicates, so a group present in both ITU and SC data produces one entry
        ' before sorting.
        Dim lstGrp As List(Of Integer) = lstGrpITU.Union(lstGrpSC).ToList
        lstGrp.Sort()
        'now,from the group numbers, retrieve the group data
        Dim hsGrp As HashSet(Of Integer) = New HashSet(Of Integer)
        If lstGrp IsNot Nothing Then
            For Each iGrp As Integer In lstGrp
                hsGrp.Add(iGrp)
            Next
        End If
        ' For each group, the administrations from both sources are merged in the same way.
        For Each iGrp As Integer In hsGrp
            'retrieve the administrations
            Dim lstAdminITU As List(Of String) = New List(Of String)
            If Me.dataITU IsNot Nothing Then
                lstAdminITU = dataITU.RetrieveAdminList(iGrp)
            End If
            Dim lstAdminSC As List(Of String) = New List(Of String)
            If Me.dataSC IsNot Nothing Then
                lstAdminSC = dataSC.RetrieveAdminList(iGrp)
            End If
            Dim lstAdmin As List(Of String) = lstAdminITU.Union(lstAdminSC).ToList
            lstAdmin.Sort()
            'now, from the administration names, retrieve the data
            Dim hsAdm As HashSet(Of String) = New HashSet(Of String)
            If lstAdmin IsNot Nothing Then
                For Each strAdm As String In lstAdmin
                    hsAdm.Add(strAdm)
                Next
            End If
            ' An admin listed for the group may still have no item in one source. The row is made
            ' only if at least one of the two lookups finds an item.
            For Each strAdm As String In hsAdm
                Dim dataGrpITU As IFIC_Processing.GroupLevelData.Item = Nothing
                If Me.dataITU IsNot Nothing Then
                    dataGrpITU = Me.dataITU.FindItem(strAdm, iGrp)
                End If
                Dim dataGrpSC As IFIC_Processing.GroupLevelData.Item = Nothing
                If Me.dataSC IsNot Nothing Then
                    dataGrpSC = Me.dataSC.FindItem(strAdm, iGrp)
                End If
                If (dataGrpITU IsNot Nothing) OrElse (dataGrpSC IsNot Nothing) Then
                    Dim lstSubItems As List(Of ctrlListViewExtended.SubItem) = New List(Of ctrlListViewExtended.SubItem)
                    ' ColourRow is called once per row and can lower State as a side effect. After
                    ' the pass, State holds the lowest value asked for by any row.
                    Dim backRow As System.Nullable(Of System.Drawing.Color) = ColourRow(dataGrpITU, dataGrpSC)
                    ' Beam, direction and frequency come from the ITU item when it exists,
                    ' otherwise from the SC item. The check above guarantees that one of them is
                    ' present.
                    Dim strBeam As String = ""
                    If dataGrpITU IsNot Nothing Then
                        strBeam = dataGrpITU.BeamName
                    Else
                        strBeam = dataGrpSC.BeamName
                    End If
                    Dim iDirection As String = ""
                    If dataGrpITU IsNot Nothing Then
                        iDirection = dataGrpITU.Direction.ToString
                    Else
                        iDirection = dataGrpSC.Direction.ToString
                    End If
                    Dim iFreq As Integer = 0
                    If dataGrpITU IsNot Nothing Then
                        iFreq = dataGrpITU.Freq
                    Else
                        iFreq = dataGrpSC.Freq
                    End If

                    ' One sub-item is made per column, in column order, so the row lines up with
                    ' the headers even if the columns are rearranged in InitializeColumns.
                    For Each clm As ColumnHeader In Me.lvData.Columns
                        Dim lvItem As ctrlListViewExtended.SubItem = Nothing
                        Select Case clm.Name
                            Case "beam"
                                lvItem = New ctrlListViewExtended.SubItem(strBeam, strBeam)
                            Case "direction"
                                lvItem = New ctrlListViewExtended.SubItem(iDirection, iDirection)
                            Case "grp_id"
                                lvItem = New ctrlListViewExtended.SubItem(iGrp.ToString, iGrp)
                            Case "freq"
                                lvItem = New ctrlListViewExtended.SubItem(iFreq.ToString, iFreq)
                            Case "adm"
                                lvItem = New ctrlListViewExtended.SubItem(strAdm, strAdm)
                        End Select
                        'set foreground and backcolor of item
                        Dim backColor As System.Nullable(Of System.Drawing.Color) = Nothing
                        ' A row colour takes precedence over any cell colour, so ColourCell is
                        ' asked only when the row has no colour.
                        If Not backRow.HasValue Then backColor = ColourCell(dataGrpITU, dataGrpSC, clm.Name)
                        If backRow.HasValue Then
                            lvItem.backColor = backRow.Value
                        ElseIf backColor.HasValue Then
                            lvItem.backColor = backColor.Value
                        End If
                        If lvItem IsNot Nothing Then lstSubItems.Add(lvItem)
                    Next
                    Dim item As ListViewItem = New ctrlListViewExtended.Item(Nothing, lstSubItems).ToItem(Me.lvData.Font)
                    ' A fresh ItemCache marks the row as not yet analysed.
                    ' lvData_SelectedIndexChanged shows no data until blnProcessed is set.
                    item.Tag = New ItemCache
                    lstItems.Add(item)
                End If
            Next
        Next
        Me.lvData.Items.Clear()
        ' With rows, the list panel is shown and the message panel hidden. With none, the message
        ' panel shows the text instead and its refresh button is hidden.
        If lstItems.Count > 0 Then
            Me.lvData.BeginUpdate()
            Me.lvData.Items.AddRange(lstItems.ToArray)
            Me.lvData.EndUpdate()
            Me.splitCompatibility.Panel2Collapsed = False
            Me.splitCompatibility.Panel1Collapsed = True
        Else
            Me.lblCompatibility.Text = "No affected group data found."
            Me.btnCompatibilityRefresh.Visible = False
            Me.splitCompatibility.Panel1Collapsed = False
            Me.splitCompatibility.Panel2Collapsed = True
        End If

    End Sub

    ''' <summary>
    ''' Builds a copy of the control's own notice that keeps only the beam and group with the given
    ''' group ID, so that Appendix 5 runs for that single group. Returns Nothing when there is no
    ''' notice or no group matches.
    ''' </summary>
    Private Function ConstructGroupNoticeData(intGroupID As Integer, ct As System.Threading.CancellationToken) As Coordination.Data.cNoticeData
        Dim iNotice As FilingData.NoticeData = Me.Data.iNotice
        If iNotice IsNot Nothing Then
            ' The notice's Appendix 5 data must be filled before it is wrapped, and the token lets
            ' a cancellation stop the work.
            iNotice.PopulateAppendix5Data(Nothing, ct)
            Dim noticeVictim As Coordination.Data.cNoticeData = New Coordination.Data.cNoticeData(iNotice)
            Dim victimBeam As Coordination.Data.cBeamData = Nothing
            Dim victimGroup As Coordination.Data.cGroupData = Nothing
            ' The loops do not stop at the first match, so if several groups share the ID, the
            ' last one found is kept.
            For Each beam As Coordination.Data.cBeamData In noticeVictim.Beams
                For Each group As Coordination.Data.cGroupData In beam.Groups
                    If group.GroupID.HasValue AndAlso group.GroupID.Value = intGroupID Then
                        victimBeam = beam : victimGroup = group
                    End If
                Next
            Next
            If victimBeam Is Nothing Then Return Nothing
            ' Items are removed from the end so the indices still to be visited stay valid.
            ' Afterwards Beams holds only victimBeam, and victimBeam.Groups holds only
            ' victimGroup.
            For j As Integer = noticeVictim.Beams.Count - 1 To 0 Step -1
                If Not noticeVictim.Beams.Item(j) Is victimBeam Then noticeVictim.Beams.RemoveAt(j)
            Next
            For j As Integer = victimBeam.Groups.Count - 1 To 0 Step -1
                If Not victimBeam.Groups.Item(j) Is victimGroup Then victimBeam.Groups.RemoveAt(j)
            Next
            Return noticeVictim
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Counts every notice in every filing, including those without a NoticeID. This matches the
    ''' way intCount advances in PerformNetworkAnalysis, so the percentage reaches the full total.
    ''' </summary>
    Private Function CountNoticeData(notices As List(Of FilingData)) As Integer
        Dim i As Integer = 0
        For Each filing As FilingData In notices
            For Each iNotice As FilingData.NoticeData In filing.Notices
                i += 1
            Next
        Next
        Return i
    End Function

    ''' <summary>
    ''' Browsing needs exactly one selected row, because tool_Click reads the group ID from that
    ''' row.
    ''' </summary>
    Private Sub UpdateButtons()
        Me.toolBrowseData.Enabled = False
        If Me.lvData.SelectedItems.Count = 1 Then
            Me.toolBrowseData.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Picks a row colour from which sources hold an item, and lowers State to the matching level.
    ''' If the State is already lower, it is left alone.
    ''' </summary>
    Private Function ColourRow(itemITU As IFIC_Processing.GroupLevelData.Item, itemSC As IFIC_Processing.GroupLevelData.Item) As System.Nullable(Of System.Drawing.Color)
        Dim col As System.Nullable(Of System.Drawing.Color) = Nothing
        ' Colours are used only when both ITU and SC processing have completed. Otherwise every
        ' row just caps State at B_SC_ITU and gets no colour.
        If Me.analysisITU = IFIC_Processing.ItemTag.enumprocessState.Completed AndAlso Me.analysisSC = IFIC_Processing.ItemTag.enumprocessState.Completed Then
            ' When both sources have the item, the row gets no colour and State is capped at
            ' B_SC_ITU.
            If itemITU IsNot Nothing AndAlso itemSC IsNot Nothing Then
                If Me.State > IFIC_Processing.tabState.B_SC_ITU Then
                    Me.State = IFIC_Processing.tabState.B_SC_ITU
                End If
            ElseIf itemITU IsNot Nothing Then
                If Me.State > IFIC_Processing.tabState.D_notSC_ITU Then
                    Me.State = IFIC_Processing.tabState.D_notSC_ITU
                End If
                col = My.Forms.frmIFICProcessing.COLOUR_YELLOW
            ElseIf itemSC IsNot Nothing Then
                ' SC only gives red and A_SC_notITU when a comment is required, blue and
                ' C_SCoptional_notITU when one is optional, and otherwise no colour with State
                ' unchanged.
                If itemSC.RequireComment Then
                    If Me.State > IFIC_Processing.tabState.A_SC_notITU Then
                        Me.State = IFIC_Processing.tabState.A_SC_notITU
                    End If
                    col = My.Forms.frmIFICProcessing.COLOUR_RED
                ElseIf itemSC.OptionalComment Then
                    If Me.State > IFIC_Processing.tabState.C_SCoptional_notITU Then
                        Me.State = IFIC_Processing.tabState.C_SCoptional_notITU
                    End If
                    col = My.Forms.frmIFICProcessing.COLOUR_BLUE
                End If
            End If
        Else
            If Me.State > IFIC_Processing.tabState.B_SC_ITU Then
                Me.State = IFIC_Processing.tabState.B_SC_ITU
            End If
        End If
        Return col
    End Function

    Private Function ColourCell(itemITU As IFIC_Processing.GroupLevelData.Item, itemSC As IFIC_Processing.GroupLevelData.Item, columnName As String) As System.Nullable(Of System.Drawing.Color)
        Return Nothing
    End Function

    <Serializable>
    Public Class ItemCache
        Public iNotice As Coordination.Data.cNoticeData
        Public lstNoticeIndex As List(Of ctrlResultByNetwork.NoticeIndex)
        Public blnProcessed As Boolean
        Public Sub New()
            Me.lstNoticeIndex = New List(Of ctrlResultByNetwork.NoticeIndex)
            Me.blnProcessed = False
        End Sub
        ''' <summary>
        ''' The index list is copied element by element, with each NoticeIndex cloned. iNotice is
        ''' copied as a reference, so the copy and the original share one notice object.
        ''' </summary>
        Public Function Clone() As ItemCache
            Dim cacheCopy As ItemCache = New ItemCache
            With cacheCopy
                .iNotice = Me.iNotice
                If Me.lstNoticeIndex IsNot Nothing Then
                    For Each index As ctrlResultByNetwork.NoticeIndex In Me.lstNoticeIndex
                        .lstNoticeIndex.Add(index.Clone)
                    Next
                End If
                .blnProcessed = Me.blnProcessed
            End With
            Return cacheCopy
        End Function
    End Class

    ''' <summary>
    ''' Replaces any earlier result with an empty ItemCache, so a double-click always runs the
    ''' analysis again. DoEvents lets the loading view paint before the work starts.
    ''' </summary>
    Private Sub lvData_DoubleClick(sender As Object, e As EventArgs) Handles lvData.DoubleClick
        If Me.lvData.SelectedItems.Count = 1 Then
            Dim lvItem As ListViewItem = Me.lvData.SelectedItems.Item(0)
            If TypeOf (lvItem.Tag) Is ItemCache Then
                Dim cache As ItemCache = New ItemCache
                lvItem.Tag = cache
                Me.ctrlResult.ShowLoading()
                System.Windows.Forms.Application.DoEvents()
                PerformNetworkAnalysis(lvItem)
            Else
                Me.ctrlResult.ShowNoData()
            End If
        Else
            Me.ctrlResult.ShowNoItem()
        End If
    End Sub

    Private Sub lvData_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles lvData.SelectedIndexChanged
        ' Any change of selection cancels the running analysis. The cancelled item is not queued
        ' here, so it must be double-clicked again to finish.
        CancelRunningProcesses()
        If Me.lvData.SelectedItems.Count = 1 Then
            Dim item As ListViewItem = Me.lvData.SelectedItems.Item(0)
            If TypeOf (item.Tag) Is ItemCache Then
                Dim cache As ItemCache = CType(item.Tag, ItemCache)
                ' Only a finished cache is shown. An unfinished one shows no data, including a row
                ' whose analysis is still running or was cancelled.
                If cache.blnProcessed Then
                    Me.ctrlResult.UpdateData(cache.iNotice, cache.lstNoticeIndex, False)
                    Me.lvData.Focus()
                Else
                    Me.ctrlResult.ShowNoData()
                End If
            Else
                Me.ctrlResult.ShowNoData()
            End If
        Else
            Me.ctrlResult.ShowNoItem()
        End If
        UpdateButtons()
    End Sub

    ''' <summary>
    ''' One handler serves all four tool items and tells them apart first by the sender's type, then
    ''' by its name.
    ''' </summary>
    Private Sub tool_Click(sender As Object, e As EventArgs) Handles toolExport.ButtonClick, toolExportCSV.Click, toolExportText.Click, toolBrowseData.Click
        If TypeOf (sender) Is ToolStripButton Then
            If CType(sender, ToolStripButton).Name = Me.toolBrowseData.Name Then
                If Me.lvData.SelectedItems.Count = 1 Then
                    ' Column index 2 is the group ID set in InitializeColumns. CInt then turns its
                    ' text back into the number for the browse event.
                    Dim strGrpID As String = Me.lvData.SelectedItems.Item(0).SubItems(2).Text
                    OnBrowseToInterfererData(New IFIC_Processing.InterfererDataEventArgs(Me.Data.iNotice.SatelliteNetworkName, CInt(strGrpID)))
                End If
            End If
        ElseIf TypeOf (sender) Is ToolStripSplitButton Then
            If CType(sender, ToolStripSplitButton).Name = Me.toolExport.Name Then
                ' A click on the split button's main part does the same as choosing the text
                ' export.
                tool_Click(Me.toolExportText, Nothing)
            End If
        ElseIf TypeOf (sender) Is ToolStripMenuItem Then
            Select Case CType(sender, ToolStripMenuItem).Name
                Case Me.toolExportText.Name
                    ' The text export uses tab separators. The CSV export below uses the current
                    ' culture's list separator, so the delimiter can differ between locales. Both
                    ' open the file afterwards when hosted in a frmDock.
                    Dim info As System.IO.FileInfo = FileOperations.FileOperations.ConstructOutputFileName(Me.Provision.ToString & " Affected Groups", "txt", True, Nothing)
                    Using writer As System.IO.StreamWriter = New System.IO.StreamWriter(info.FullName)
                        writer.Write(Me.lvData.ExportData(True, False, vbTab, True))
                    End Using
                    If TypeOf (Me.ParentForm) Is frmDock Then Main.OpenLink(CType(Me.ParentForm, frmDock), info.FullName)
                Case Me.toolExportCSV.Name
                    Dim info As System.IO.FileInfo = FileOperations.FileOperations.ConstructOutputFileName(Me.Provision.ToString & " Affected Groups", "csv", True, Nothing)
                    Using writer As System.IO.StreamWriter = New System.IO.StreamWriter(info.FullName)
                        writer.Write(Me.lvData.ExportData(True, False, System.Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator, True))
                    End Using
                    If TypeOf (Me.ParentForm) Is frmDock Then Main.OpenLink(CType(Me.ParentForm, frmDock), info.FullName)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Runs a detailed Appendix 5 pass between one home notice and the selected group's notice, and
    ''' hands the results control back through e.ctrl. The tag can be an unprocessed NoticeIndex or
    ''' an earlier ItemCacheB, whose index is reused.
    ''' </summary>
    Private Sub ctrlResult_ListViewItemDoubleClick(sender As Object, e As ctrlResultByNetwork.ClickEventArgs) Handles ctrlResult.ListViewItemDoubleClick
        If Me.lvData.SelectedItems.Count = 1 Then 'make sure an item is selected
            'get the selected item and validate that it is a notice index item
            If TypeOf (e.objItem.Tag) Is ctrlResultByNetwork.NoticeIndex OrElse TypeOf (e.objItem.Tag) Is ItemCacheB Then
                Dim objIndex As ctrlResultByNetwork.NoticeIndex = Nothing
                If TypeOf (e.objItem.Tag) Is ctrlResultByNetwork.NoticeIndex Then
                    objIndex = CType(e.objItem.Tag, ctrlResultByNetwork.NoticeIndex)
                Else
                    objIndex = CType(e.objItem.Tag, ItemCacheB).objNoticeIndex
                End If
                ' The handler of RequestHomeData is expected to fill Notice in these arguments. It
                ' is read back right after the event returns.
                Dim argHomeData As IFIC_Processing.RequestHomeDataEventArgs = New IFIC_Processing.RequestHomeDataEventArgs(objIndex.Index, objIndex.NoticeID, Nothing)
                OnRequestHomeData(argHomeData)
                Dim noticeVictim As FilingData.NoticeData = argHomeData.Notice
                If noticeVictim IsNot Nothing Then 'make sure the group victim notice data is not null
                    Dim ctrl9_7_Results As ctrl9_7_Res554_Results = New ctrl9_7_Res554_Results
                    AddHandler ctrl9_7_Results.ShowForm, AddressOf ctrlGenerated_ShowForm

                    Me.Cursor = Cursors.WaitCursor
                    ctrl9_7_Results.ShowLoading()

                    ' DoEvents lets the loading view and wait cursor show, because ap5b.Run below
                    ' runs on the UI thread with no cancellation token.
                    System.Windows.Forms.Application.DoEvents()

                    ' curItemCacheB must be set before Run, because ap5b_No9_7_Res554 writes into
                    ' it while Run executes.
                    Me.curItemCacheB = New ItemCacheB(objIndex)

                    ap5b.Run(New Coordination.Data.cNoticeData(noticeVictim), e.iNotice, Nothing, Nothing)

                    ' A clone is stored on the hit and the working cache is cleared, so a later
                    ' single click can rebuild the view from the tag without running the analysis
                    ' again.
                    e.objItem.Tag = curItemCacheB.Clone
                    ctrl9_7_Results.UpdateData(curItemCacheB.data)
                    curItemCacheB = Nothing
                    e.ctrl = ctrl9_7_Results
                    Me.Cursor = Cursors.Default
                Else
                    Me.ctrlResult.ShowMessage_SidePanel("No victim notice data found.")
                End If
            Else
                Me.ctrlResult.ShowNoData_SidePanel()
            End If
        Else
            'display no item
            Me.ctrlResult.ShowNoItem_SidePanel()
        End If
    End Sub

    ''' <summary>
    ''' Shows a hit that was already analysed. A bare NoticeIndex or any other tag has no detailed
    ''' result yet, so the side panel shows no data.
    ''' </summary>
    Private Sub ctrlResult_ListViewItemSingleClick(sender As Object, e As ctrlResultByNetwork.ClickEventArgs) Handles ctrlResult.ListViewItemSingleClick
        If Me.lvData.SelectedItems.Count = 1 Then
            If TypeOf (e.objItem.Tag) Is ctrlResultByNetwork.NoticeIndex Then
                'notice has not been processed yet, show message
                Me.ctrlResult.ShowNoData_SidePanel()
            ElseIf TypeOf (e.objItem.Tag) Is ItemCacheB Then
                Dim cacheB As ItemCacheB = CType(e.objItem.Tag, ItemCacheB)
                If cacheB IsNot Nothing Then
                    Dim ctrl9_7_Results As ctrl9_7_Res554_Results = New ctrl9_7_Res554_Results
                    AddHandler ctrl9_7_Results.ShowForm, AddressOf ctrlGenerated_ShowForm
                    ctrl9_7_Results.UpdateData(cacheB.data)
                    e.ctrl = ctrl9_7_Results
                End If
            Else
                'item not processed
                Me.ctrlResult.ShowNoData_SidePanel()
            End If
        Else
            Me.ctrlResult.ShowNoItem_SidePanel()
        End If
    End Sub

    Private Sub ctrlResult_ShowForm(sender As Object, e As IFIC_Processing.ShowFormEventArgs) Handles ctrlResult.ShowForm
        OnShowForm(e)
    End Sub

    ''' <summary>
    ''' Attached by AddHandler to each results control created here, so their ShowForm requests are
    ''' passed outward as well.
    ''' </summary>
    Private Sub ctrlGenerated_ShowForm(sender As Object, e As IFIC_Processing.ShowFormEventArgs)
        OnShowForm(e)
    End Sub

    Private Sub ctrlResult_RequestHomeData(sender As Object, e As IFIC_Processing.RequestHomeDataEventArgs) Handles ctrlResult.RequestHomeData
        OnRequestHomeData(e)
    End Sub

#Region "Analysis"

    ''' <summary>
    ''' The engine for the group-wide pass. Its No9_7_Res554 events fill curItemCache while
    ''' PerformNetworkAnalysis runs.
    ''' </summary>
    Private WithEvents ap5 As Coordination.Appendix5 = New Coordination.Appendix5

    ''' <summary>
    ''' curItemCache and curIndex are shared with ap5_No9_7_Res554: the cache receives the hits, and
    ''' curIndex is the position of the network being checked. Both are reset after each run.
    ''' </summary>
    Private curItemCache As ItemCache
    Private curIndex As Integer = -1
    Private csCalculate As System.Threading.CancellationTokenSource = Nothing
    ''' <summary>
    ''' objQueuePerformNetworkAnalysis holds at most one item waiting for the running analysis to
    ''' end, and a newer request overwrites it. objPerformNetworkAnalysis is the item being
    ''' analysed.
    ''' </summary>
    Private objQueuePerformNetworkAnalysis As ListViewItem = Nothing
    Private objPerformNetworkAnalysis As ListViewItem = Nothing

    ''' <summary>
    ''' Analyses one row's group against the notices returned by RequestAllHomeData. The result is
    ''' stored in a clone of the row's ItemCache, and the row is marked processed even if no group
    ''' notice could be built.
    ''' </summary>
    Private Async Sub PerformNetworkAnalysis(objItem As ListViewItem)
        'an analysis is already running: queue the item and cancel the running one if needed
        If Me.csCalculate IsNot Nothing Then
            Me.objQueuePerformNetworkAnalysis = objItem
            If objItem IsNot Me.objPerformNetworkAnalysis Then Me.csCalculate.Cancel()
            Exit Sub
        End If
        Me.objQueuePerformNetworkAnalysis = Nothing
        Me.objPerformNetworkAnalysis = objItem
        Dim progress As Progress(Of Coordination.ProgressEventArgs) = New Progress(Of Coordination.ProgressEventArgs)
        AddHandler progress.ProgressChanged, AddressOf ProgressChanged
        Me.csCalculate = New System.Threading.CancellationTokenSource
        Me.ctrlResult.ShowLoading(Me.csCalculate)
        Try
            Try
                Dim intGroupID As Integer
                ' The group ID is read from the third column. A row without a numeric ID or an
                ' ItemCache tag is skipped, and the Finally block still cleans up.
                If Integer.TryParse(objItem.SubItems(2).Text, intGroupID) AndAlso TypeOf (objItem.Tag) Is ItemCache Then
                    Me.ctrlResult.ShowProgress(0, "Retrieving data for group " & CStr(intGroupID))
                    Me.curItemCache = CType(objItem.Tag, ItemCache)
                    ' ConstructGroupNoticeData runs off the UI thread. After the Await, execution
                    ' returns to the UI context to update the cache and the panel.
                    Dim taskNotice As Task(Of Coordination.Data.cNoticeData) = Task.Run(Function() ConstructGroupNoticeData(intGroupID, Me.csCalculate.Token))
                    Await taskNotice
                    Me.curItemCache.iNotice = taskNotice.Result
                    If Me.curItemCache.iNotice IsNot Nothing Then
                        'retrieve all home networks
                        Dim argAllHomeData As IFIC_Processing.RequestAllHomeDataEventArgs = New IFIC_Processing.RequestAllHomeDataEventArgs(New List(Of FilingData))
                        OnRequestAllHomeData(argAllHomeData)
                        Dim lstNetworks As List(Of FilingData) = argAllHomeData.lstNetworks
                        Dim intCount As Integer = 0
                        ' Progress is intCount * 100 / intTotal across all networks. For example,
                        ' 3 of 12 notices done gives 25. Notices without a NoticeID are skipped
                        ' but still counted.
                        Dim intTotal As Integer = CountNoticeData(lstNetworks)
                        For i As Integer = 0 To lstNetworks.Count - 1
                            For Each iNotice As FilingData.NoticeData In lstNetworks(i).Notices
                                If iNotice.NoticeID.HasValue Then
                                    ' curIndex records which network in lstNetworks is being
                                    ' checked, so the hits reported by ap5 point back to that
                                    ' network.
                                    Me.curIndex = i
                                    Me.ctrlResult.ShowProgress(CInt(intCount * 100 / intTotal), "Retrieving data for " & iNotice.ToString)
                                    ' Each home notice needs its Appendix 5 data filled before ap5
                                    ' compares it with the single-group notice. Both steps honour
                                    ' the same token.
                                    Await Task.Run(Function() iNotice.PopulateAppendix5Data(Nothing, Me.csCalculate.Token))
                                    Me.ctrlResult.ShowProgress(CInt(intCount * 100 / intTotal), "Performing Appendix 5 Analysis (vs. " & iNotice.ToString & ")")
                                    Await Task.Run(Function() Me.ap5.Run(New Coordination.Data.cNoticeData(iNotice), Me.curItemCache.iNotice, Nothing, Me.csCalculate.Token))
                                End If
                                intCount += 1
                            Next
                        Next
                    End If
                    Me.curItemCache.blnProcessed = True
                    ' The finished cache is cloned onto the row, and the selection handler is then
                    ' called directly so the panel shows the new result if this row is selected.
                    objItem.Tag = Me.curItemCache.Clone
                    Me.curItemCache = Nothing
                    Me.curIndex = -1
                    lvData_SelectedIndexChanged(Nothing, Nothing)
                End If
            Catch ex As OperationCanceledException
                ' After a cancellation the panel is cleared only if this row is still the one
                ' selected. Otherwise the new selection's view is left alone.
                If lvData.SelectedItems.Count = 1 AndAlso lvData.SelectedItems(0) Is objItem Then
                    Me.ctrlResult.ShowNoData()
                End If
            End Try
        Finally
            RemoveHandler progress.ProgressChanged, AddressOf ProgressChanged
            ' The source is cleared before any queued item starts. Otherwise the queued call would
            ' see a run in progress and only queue itself again.
            If Me.csCalculate IsNot Nothing Then
                Me.csCalculate.Dispose()
                Me.csCalculate = Nothing
            End If
            If Me.objQueuePerformNetworkAnalysis IsNot Nothing Then
                PerformNetworkAnalysis(Me.objQueuePerformNetworkAnalysis)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Updates are dropped once cancellation has been requested, so a stopped run cannot overwrite
    ''' the panel.
    ''' </summary>
    Private Sub ProgressChanged(sender As Object, e As Coordination.ProgressEventArgs)
        If Not Me.csCalculate.IsCancellationRequested Then
            Me.ctrlResult.ShowProgress(e.intPercent, e.strMessage)
        End If
    End Sub

    ''' <summary>
    ''' Records each home notice that ap5 reports for the group. The NoticeID is found two Parent
    ''' levels above the reported group and paired with curIndex. An index is added only if the list
    ''' has no equal one yet.
    ''' </summary>
    Private Sub ap5_No9_7_Res554(sender As Object, e As Coordination.Appendix5.Res554ResultEventArgs) Handles ap5.No9_7_Res554
        With Me.curItemCache
            Dim notID As Integer? = e.vGroup.Parent.Parent.NoticeID
            If notID.HasValue Then
                If Not .lstNoticeIndex.Contains(New ctrlResultByNetwork.NoticeIndex(notID.Value, curIndex)) Then
                    .lstNoticeIndex.Add(New ctrlResultByNetwork.NoticeIndex(notID.Value, curIndex))
                End If
            End If
        End With
    End Sub

    Private Sub ap5_ErrorOccurred(sender As Object, e As Coordination.InterfaceDataEventArgs) Handles ap5.ErrorOccurred, ap5b.ErrorOccurred
        OnErrorOccurred(e)
    End Sub

    Private Sub ap5_MessageOccurred(sender As Object, e As Coordination.InterfaceDataEventArgs) Handles ap5.MessageOccurred, ap5b.MessageOccurred
        OnMessageOccurred(e)
    End Sub

    Private Sub ap5_WarningOccurred(sender As Object, e As Coordination.InterfaceDataEventArgs) Handles ap5.WarningOccurred, ap5b.WarningOccurred
        OnWarningOccurred(e)
    End Sub

    <Serializable>
    Public Class ItemCacheB
        Public data As ctrl9_7_Res554_Results.Res554ResultData
        Public objNoticeIndex As ctrlResultByNetwork.NoticeIndex
        Public Sub New(_objNoticeIndex As ctrlResultByNetwork.NoticeIndex)
            Me.objNoticeIndex = _objNoticeIndex
        End Sub
        Public Function Clone() As ItemCacheB
            Return New ItemCacheB(Me.objNoticeIndex.Clone) With {.data = Me.data.clone}
        End Function
    End Class

    ''' <summary>
    ''' The engine for the detailed single-notice pass, driven synchronously from
    ''' ctrlResult_ListViewItemDoubleClick.
    ''' </summary>
    Private WithEvents ap5b As Coordination.Appendix5 = New Coordination.Appendix5
    Private curItemCacheB As ItemCacheB

    ''' <summary>
    ''' Collects ap5b's findings into curItemCacheB. The first event creates the data with empty
    ''' uplink and downlink frequency sets and its own result.
    ''' </summary>
    Private Sub ap5b_No9_7_Res554(sender As Object, e As Coordination.Appendix5.Res554ResultEventArgs) Handles ap5b.No9_7_Res554
        With Me.curItemCacheB
            If .data Is Nothing Then
                .data = New ctrl9_7_Res554_Results.Res554ResultData(New Frequencies, New Frequencies, e.DataRes554)
            End If
            ' The stored result is replaced when its limit delta is larger than the new one's, so
            ' the result with the smallest delta is kept. On the first event the delta is compared
            ' with itself and nothing is replaced.
            If .data.result.Limit.Delta(.data.result.vGroup, .data.result.iEmiss.Parent, .data.result.Result) > e.DataRes554.Limit.Delta(e.vGroup, e.iGroup, e.DataRes554.Result) Then
                .data.result = e.DataRes554
            End If
            ' The reported frequencies are added to the uplink or downlink set depending on the
            ' direction of the reported group's beam.
            Select Case e.vGroup.Parent.Direction
                Case FilingData.BeamData.typEmissionDirection.Uplink
                    .data.freqUp = .data.freqUp.Union(e.Data.freq)
                Case FilingData.BeamData.typEmissionDirection.Downlink
                    .data.freqDn = .data.freqDn.Union(e.Data.freq)
            End Select
        End With
    End Sub

#End Region

End Class
