' Shows and analyses, as a list, the satellite groups that appear in either the ITU or the SC
' group-level results for one filing under the AP30 Annex 4 provision. Initialize picks out the
' group data, DisplayData builds one row per group and administration, and ColourRow lowers the
' tab State as rows are coloured. Double-clicking a row runs PerformNetworkAnalysis in the
' background against every home network. It caches the affected notices in the row's ItemCache,
' which selecting the row shows again later. Double-clicking a result runs a second, synchronous
' analyser whose per-beam results are merged into an ItemCacheB.
Imports System.Globalization
Imports System.Math
Imports System.Threading

Public Class ctrlAP30_A4_GroupLevel
    Implements IFIC_Processing.CoordinationRequirements

    Public Property Admin As String Implements IFIC_Processing.CoordinationRequirements.Admin
    Public Property NetworkOrganisation As String Implements IFIC_Processing.CoordinationRequirements.NetworkOrganisation
    ''' <summary>
    ''' The setter raises StateChanged on every assignment, even when the value is unchanged, so
    ''' ColourRow only assigns when the state actually drops.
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
    ''' <summary>
    ''' Starts at E_NoData so that the first row ColourRow judges can lower it.
    ''' </summary>
    Private _state As IFIC_Processing.tabState = IFIC_Processing.tabState.E_NoData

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
    ''' Fixes the provision to AP30_A4; it selects the group-level data in Initialize and prefixes
    ''' the export file names.
    ''' </summary>
    Public Provision As New Coordination.Space_Coordination_Provision(Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30_A4)

    Public Data As IFIC_Processing.ItemTag
    ''' <summary>
    ''' Copied from the ItemTag in Initialize; ColourRow colours rows only when both of these are
    ''' Completed.
    ''' </summary>
    Private analysisITU As IFIC_Processing.ItemTag.enumprocessState = IFIC_Processing.ItemTag.enumprocessState.NotPerformed
    Private analysisSC As IFIC_Processing.ItemTag.enumprocessState = IFIC_Processing.ItemTag.enumprocessState.NotPerformed
    ''' <summary>
    ''' Nothing when the tag holds no group data for this provision; DisplayData then treats that
    ''' side as empty.
    ''' </summary>
    Private dataITU As IFIC_Processing.GroupLevelData = Nothing
    Private dataSC As IFIC_Processing.GroupLevelData = Nothing

    Public Sub New()
        InitializeComponent()
        ' Both analysers use priority, so the background run and the side-panel run apply the same
        ' rules.
        ap30_a4.UsePriority = True
        ap30_a4b.UsePriority = True
        toolExportText.Image = FileOperations.FileOperations.ImageTXT
        toolExportCSV.Image = FileOperations.FileOperations.ImageCSV
    End Sub

    ''' <summary>
    ''' Must be called before the control is used. DisplayData reads dataITU and dataSC, and it
    ''' matches cells to lvData.Columns by name, so the columns are built first.
    ''' </summary>
    Public Sub Initialize(_Admin As String, _NetworkOrganisation As String, _data As IFIC_Processing.ItemTag)
        Admin = _Admin
        NetworkOrganisation = _NetworkOrganisation
        Data = _data
        analysisITU = Data.processStateITU
        analysisSC = Data.processStateSC

        dataITU = IFIC_Processing.GroupLevelData.FindDataByProvision(Provision, Data.groupITU)
        dataSC = IFIC_Processing.GroupLevelData.FindDataByProvision(Provision, Data.groupSC)

        InitializeColumns()
        ctrlResult.ShowNoItem()
        DisplayData()
        UpdateButtons()
    End Sub
    ''' <summary>
    ''' Cancels only the background analysis; its Finally block then disposes the token source and
    ''' starts any queued row.
    ''' </summary>
    Public Sub CancelRunningProcesses()
        If csCalculate IsNot Nothing Then csCalculate.Cancel()
    End Sub


    ''' <summary>
    ''' Each On... method raises the matching interface event with this control as sender, so a
    ''' subclass can override it.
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
    ''' The temporary ListView only provides a collection to build headers in; clones are added to
    ''' lvData.
    ''' </summary>
    Private Sub InitializeColumns()
        Dim objNewColumns As New ListView.ColumnHeaderCollection(New ListView) ' reference issue (difference between ListView.ColumnHeader and System.Windows.Forms.ColumnHeader?) -> using System.Windows.Forms.ListView from ListView Class instead
        objNewColumns.Add("beam", "Beam", 60)
        objNewColumns.Add("direction", "Emi-Rcp", 80)
        objNewColumns.Add("grp_id", "Group ID.", 150)
        objNewColumns.Add("freq", "GHz", 60)
        objNewColumns.Add("adm", "Admin", 60)

        lvData.Columns.Clear()
        For Each c As ColumnHeader In objNewColumns
            Dim col As ColumnHeader = CType(c.Clone(), ColumnHeader)
            ' Name is set explicitly because DisplayData and the exports find cells by column
            ' name, and tool_Click reads the group id at sub-item index 2.
            col.Name = c.Name
            col.TextAlign = HorizontalAlignment.Center
            lvData.Columns.Add(col)
        Next
    End Sub
    Private Sub DisplayData()
        Dim objListViewItems As New List(Of System.Windows.Forms.ListViewItem)

        ' A missing side gives an empty list, so the union below still works when only ITU or only
        ' SC data exists.
        Dim lstITU_group_ids As New List(Of Integer)
        If dataITU IsNot Nothing Then lstITU_group_ids = dataITU.RetrieveGroupList()
        Dim lstSC_group_ids As New List(Of Integer)
        If dataSC IsNot Nothing Then lstSC_group_ids = dataSC.RetrieveGroupList()

        ' Union drops ids found in both sources, for example ITU {5, 9} and SC {9, 12} give 5, 9,
        ' 12, and the sort gives ascending order.
        Dim lstGroupIDs As List(Of Integer) = lstITU_group_ids.Union(lstSC_group_ids).ToList
        lstGroupIDs.Sort()
        Dim hshGroupIDs As New HashSet(Of Integer)
        If lstGroupIDs IsNot Nothing Then
            For Each group_id In lstGroupIDs
                hshGroupIDs.Add(group_id)
            Next
        End If
        For Each group_id In hshGroupIDs

            Dim lstITU_Administrations As New List(Of String)
            If dataITU IsNot Nothing Then lstITU_Administrations = dataITU.RetrieveAdminList(group_id)
            Dim lstSC_Administrations As New List(Of String)
            If dataSC IsNot Nothing Then lstSC_Administrations = dataSC.RetrieveAdminList(group_id)
            Dim lstAdmins As List(Of String) = lstITU_Administrations.Union(lstSC_Administrations).ToList
            lstAdmins.Sort()
            Dim hshAdmins As New HashSet(Of String)
            If lstAdmins IsNot Nothing Then
                For Each strAdmin In lstAdmins
                    hshAdmins.Add(strAdmin)
                Next
            End If
            ' A row is added only when at least one source has an item for this administration and
            ' group.
            For Each strAdmin As String In hshAdmins

                Dim itemITU As IFIC_Processing.GroupLevelData.Item = Nothing
                If dataITU IsNot Nothing Then itemITU = dataITU.FindItem(strAdmin, group_id)
                Dim itemSC As IFIC_Processing.GroupLevelData.Item = Nothing
                If dataSC IsNot Nothing Then itemSC = dataSC.FindItem(strAdmin, group_id)

                If itemITU IsNot Nothing OrElse itemSC IsNot Nothing Then

                    Dim objSubItems As New List(Of ctrlListViewExtended.SubItem)

                    ' A row colour is applied to every cell; ColourCell is consulted only when the
                    ' row has none.
                    Dim row_color As Color? = ColourRow(itemITU, itemSC)

                    ' Beam, direction and frequency come from the ITU item when it exists,
                    ' otherwise from the SC item.
                    Dim beam As String = ""
                    If itemITU IsNot Nothing Then beam = itemITU.BeamName Else beam = itemSC.BeamName

                    Dim direction As String = ""
                    If itemITU IsNot Nothing Then direction = itemITU.Direction.ToString Else direction = itemSC.Direction.ToString

                    Dim frequency As Integer = 0
                    If itemITU IsNot Nothing Then frequency = itemITU.Freq Else frequency = itemSC.Freq

                    For Each col As ColumnHeader In lvData.Columns
                        Dim subItem As ctrlListViewExtended.SubItem = Nothing

                        Select Case col.Name
                            Case "beam" : subItem = New ctrlListViewExtended.SubItem(beam, beam)
                            Case "direction" : subItem = New ctrlListViewExtended.SubItem(direction, direction)
                            Case "grp_id" : subItem = New ctrlListViewExtended.SubItem(group_id.ToString, group_id)
                            Case "freq" : subItem = New ctrlListViewExtended.SubItem(frequency.ToString, frequency)
                            Case "adm" : subItem = New ctrlListViewExtended.SubItem(strAdmin, strAdmin)
                        End Select

                        Dim cell_color As Color? = Nothing
                        If Not row_color.HasValue Then cell_color = ColourCell(itemITU, itemSC, col.Name)

                        If row_color.HasValue Then
                            subItem.backColor = row_color.Value
                        ElseIf cell_color.HasValue Then
                            subItem.backColor = cell_color.Value
                        End If

                        If subItem IsNot Nothing Then objSubItems.Add(subItem)
                    Next

                    ' Every new row gets an empty, unprocessed ItemCache; lvData_DoubleClick
                    ' checks for that type before it starts an analysis.
                    Dim objNewItem As System.Windows.Forms.ListViewItem = New ctrlListViewExtended.Item(Nothing, objSubItems).ToItem(lvData.Font)
                    objNewItem.Tag = New ItemCache
                    objListViewItems.Add(objNewItem)
                End If

            Next

        Next

        lvData.Items.Clear()
        ' With rows, only the list panel is shown; with none, only the message panel is shown and
        ' the refresh button is hidden.
        If objListViewItems.Count > 0 Then
            lvData.BeginUpdate()
            lvData.Items.AddRange(objListViewItems.ToArray())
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
    ''' Builds a notice that holds only the beam and group matching intGroupID, so the analysis runs
    ''' against that group alone. Returns Nothing when the item has no notice or no group matches.
    ''' When several groups match, the last one found is kept.
    ''' </summary>
    Private Function ConstructGroupNoticeData(intGroupID As Integer, ct As CancellationToken) As Coordination.Data.cNoticeData
        Dim tmpNoticeData As FilingData.NoticeData = Data.iNotice
        If tmpNoticeData IsNot Nothing Then
            tmpNoticeData.PopulateAppendix30_A_Annex1_4Data(Nothing, ct)
            Dim tmpItuData As New Coordination.Data.cNoticeData(tmpNoticeData)

            Dim tmpBeamData As Coordination.Data.cBeamData = Nothing
            Dim tmpGroupData As Coordination.Data.cGroupData = Nothing
            For Each objBeamData In tmpItuData.Beams
                For Each objGroupData In objBeamData.Groups
                    If objGroupData.GroupID.HasValue AndAlso objGroupData.GroupID.Value = intGroupID Then
                        tmpBeamData = objBeamData
                        tmpGroupData = objGroupData
                    End If
                Next
            Next

            If tmpBeamData Is Nothing Then Return Nothing

            ' Removal runs from the end so that RemoveAt does not shift the indices still to be
            ' visited.
            For i = tmpItuData.Beams.Count - 1 To 0 Step -1
                If tmpItuData.Beams(i) IsNot tmpBeamData Then
                    tmpItuData.Beams.RemoveAt(i)
                End If
            Next

            For i = tmpBeamData.Groups.Count - 1 To 0 Step -1
                If tmpBeamData.Groups(i) IsNot tmpGroupData Then
                    tmpBeamData.Groups.RemoveAt(i)
                End If
            Next

            Return tmpItuData

        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Counts every notice, including those without a NoticeID, which matches how
    ''' PerformNetworkAnalysis advances count_current.
    ''' </summary>
    Private Function CountNoticeData(notices As List(Of FilingData)) As Integer
        Dim ituCount As Integer = 0

        For Each objITU In notices
            For Each indexITU In objITU.Notices
                ituCount += 1
            Next
        Next

        Return ituCount
    End Function

    ''' <summary>
    ''' Browsing needs exactly one selected row, because tool_Click reads the group id from that
    ''' row.
    ''' </summary>
    Private Sub UpdateButtons()
        toolBrowseData.Enabled = False

        If lvData.SelectedItems.Count = 1 Then
            toolBrowseData.Enabled = True
        End If

    End Sub
    ''' <summary>
    ''' Returns the row colour and can lower State, which only moves down, so the tab ends at the
    ''' lowest state any row produced. Example with both analyses completed: an item only in SC with
    ''' RequireComment gives red and A_SC_notITU; only in ITU gives yellow and D_notSC_ITU; in both
    ''' gives no colour and B_SC_ITU. When either analysis is not completed, no row is coloured and
    ''' the state is capped at B_SC_ITU.
    ''' </summary>
    Private Function ColourRow(itemITU As IFIC_Processing.GroupLevelData.Item, itemSC As IFIC_Processing.GroupLevelData.Item) As Color?
        If analysisITU = IFIC_Processing.ItemTag.enumprocessState.Completed AndAlso analysisSC = IFIC_Processing.ItemTag.enumprocessState.Completed Then
            If itemITU IsNot Nothing AndAlso itemSC IsNot Nothing Then
                If Me.State > IFIC_Processing.tabState.B_SC_ITU Then Me.State = IFIC_Processing.tabState.B_SC_ITU
            ElseIf itemITU IsNot Nothing Then
                If Me.State > IFIC_Processing.tabState.D_notSC_ITU Then Me.State = IFIC_Processing.tabState.D_notSC_ITU
                Return frmIFICProcessing.COLOUR_YELLOW
            ElseIf itemSC IsNot Nothing Then
                If itemSC.RequireComment Then
                    If Me.State > IFIC_Processing.tabState.A_SC_notITU Then Me.State = IFIC_Processing.tabState.A_SC_notITU
                    Return frmIFICProcessing.COLOUR_RED
                ElseIf itemSC.OptionalComment Then
                    If Me.State > IFIC_Processing.tabState.C_SCoptional_notITU Then Me.State = IFIC_Processing.tabState.C_SCoptional_notITU
                    Return frmIFICProcessing.COLOUR_BLUE
                End If
            End If
        Else
            If Me.State > IFIC_Processing.tabState.B_SC_ITU Then Me.State = IFIC_Processing.tabState.B_SC_ITU
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns Nothing for every input, so a row without a row colour keeps the default cell
    ''' colour.
    ''' </summary>
    Private Function ColourCell(itemITU As IFIC_Processing.GroupLevelData.Item, itemSC As IFIC_Processing.GroupLevelData.Item, columnName As String) As Color?
        Return Nothing
    End Function
    Private Sub lvData_DoubleClick(sender As Object, e As EventArgs) Handles lvData.DoubleClick
        If lvData.SelectedItems.Count = 1 Then
            Dim objItem As System.Windows.Forms.ListViewItem = lvData.SelectedItems(0)

            ' Replaces the cache with a fresh one, so a repeated double-click recomputes and drops
            ' any earlier result. DoEvents lets the loading view paint before the analysis starts.
            If TypeOf objItem.Tag Is ItemCache Then
                Dim objCache As New ItemCache
                objItem.Tag = objCache
                ctrlResult.ShowLoading()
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
    ''' Any running analysis is cancelled first, so changing the selection always stops the
    ''' background work. A processed cache is then shown straight away without recomputing.
    ''' </summary>
    Private Sub lvData_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvData.SelectedIndexChanged
        CancelRunningProcesses()

        If lvData.SelectedItems.Count = 1 Then
            Dim objItem As ListViewItem = lvData.SelectedItems(0)

            If TypeOf objItem.Tag Is ItemCache Then
                Dim objCache As ItemCache = CType(objItem.Tag, ItemCache)
                If objCache.blnProcessed Then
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
    ''' <summary>
    ''' One handler serves all four tool items and tells them apart by sender type and name. The
    ''' split button's main part forwards to the text export.
    ''' </summary>
    Private Sub tool_Click(sender As Object, e As EventArgs) Handles toolExport.ButtonClick, toolExportText.Click, toolExportCSV.Click, toolBrowseData.Click
        If TypeOf sender Is ToolStripButton Then

            If CType(sender, ToolStripButton).Name = toolBrowseData.Name Then
                If lvData.SelectedItems.Count = 1 Then
                    ' Index 2 is the grp_id column as InitializeColumns orders it; CInt assumes
                    ' the cell holds the group id written by DisplayData.
                    Dim strGroupID As String = lvData.SelectedItems(0).SubItems(2).Text
                    OnBrowseToInterfererData(New IFIC_Processing.InterfererDataEventArgs(Data.iNotice.SatelliteNetworkName, CInt(strGroupID)))
                End If
            End If

        ElseIf TypeOf sender Is ToolStripSplitButton Then

            If CType(sender, ToolStripSplitButton).Name = toolExport.Name Then
                tool_Click(toolExportText, Nothing)
            End If

        ElseIf TypeOf sender Is ToolStripMenuItem Then

            Select Case CType(sender, ToolStripMenuItem).Name
                Case toolExportText.Name
                    Dim tmpNewFileInfo As IO.FileInfo = FileOperations.FileOperations.ConstructOutputFileName(Provision.ToString & " Affected Groups", "txt", True, Nothing)
                    Using objStreamWriter As New IO.StreamWriter(tmpNewFileInfo.FullName)
                        objStreamWriter.Write(lvData.ExportData(True, False, vbTab, True))
                    End Using

                    If TypeOf Me.ParentForm Is frmDock Then
                        Main.OpenLink(CType(Me.ParentForm, frmDock), tmpNewFileInfo.FullName)
                    End If

                Case toolExportCSV.Name
                    Dim tmpNewFileInfo As IO.FileInfo = FileOperations.FileOperations.ConstructOutputFileName(Provision.ToString & " Affected Groups", "csv", True, Nothing)
                    Using objStreamWriter As New IO.StreamWriter(tmpNewFileInfo.FullName)
                        ' CSV uses the current culture's list separator, so the delimiter depends
                        ' on regional settings.
                        objStreamWriter.Write(lvData.ExportData(True, False, CultureInfo.CurrentCulture.TextInfo.ListSeparator, True))
                    End Using

                    If TypeOf Me.ParentForm Is frmDock Then
                        Main.OpenLink(CType(Me.ParentForm, frmDock), tmpNewFileInfo.FullName)
                    End If

            End Select

        End If

    End Sub

    ''' <summary>
    ''' For a network row in the result panel, requests its home notice through RequestHomeData; a
    ''' handler is expected to fill Notice. It then runs ap30_a4b synchronously while curItemCacheB
    ''' collects the results. The merged data is stored as a clone in the item's Tag, so a later
    ''' single click shows it without rerunning.
    ''' </summary>
    Private Sub ctrlResult_ListViewItemDoubleClick(sender As Object, e As ctrlResultByNetwork.ClickEventArgs) Handles ctrlResult.ListViewItemDoubleClick
        If lvData.SelectedItems.Count = 1 Then
            If TypeOf e.objItem.Tag Is ctrlResultByNetwork.NoticeIndex OrElse TypeOf e.objItem.Tag Is ItemCacheB Then
                Dim objNoticeIndex As ctrlResultByNetwork.NoticeIndex = Nothing
                If TypeOf e.objItem.Tag Is ctrlResultByNetwork.NoticeIndex Then
                    objNoticeIndex = CType(e.objItem.Tag, ctrlResultByNetwork.NoticeIndex)
                Else
                    objNoticeIndex = CType(e.objItem.Tag, ItemCacheB).objNoticeIndex
                End If

                Dim objRequestHomeData As New IFIC_Processing.RequestHomeDataEventArgs(objNoticeIndex.Index, objNoticeIndex.NoticeID, Nothing)
                OnRequestHomeData(objRequestHomeData)
                Dim tmpNoticeData As FilingData.NoticeData = objRequestHomeData.Notice
                If tmpNoticeData Is Nothing Then
                    ctrlResult.ShowMessage_SidePanel("No victim notice data found.")
                    Exit Sub
                End If

                Me.Cursor = Cursors.WaitCursor

                Dim ctrl As New ctrlAppendix30_Annex4Result
                AddHandler ctrl.ShowForm, AddressOf ctrlGenerated_ShowForm
                ctrl.ShowLoading()
                Application.DoEvents()

                curItemCacheB = New ItemCacheB(objNoticeIndex)
                ' curItemCacheB must be set before Run, because ap30_a4b_PerformedCalculation
                ' writes into it while Run executes.
                ap30_a4b.Run(New Coordination.Data.cNoticeData(tmpNoticeData), e.iNotice, Nothing, Nothing)

                e.objItem.Tag = curItemCacheB.Clone
                ctrl.UpdateData(curItemCacheB.Data)
                curItemCacheB = Nothing
                ' The new control is handed back through the event args so the result panel can
                ' show it.
                e.ctrl = ctrl
                Me.Cursor = Cursors.Default
            Else
                ctrlResult.ShowNoData_SidePanel()
            End If
        Else
            ctrlResult.ShowNoItem_SidePanel()
        End If
    End Sub
    ''' <summary>
    ''' Shows a stored ItemCacheB result; a bare NoticeIndex has not been analysed yet, so only the
    ''' no-data side panel is shown.
    ''' </summary>
    Private Sub ctrlResult_ListViewItemSingleClick(sender As Object, e As ctrlResultByNetwork.ClickEventArgs) Handles ctrlResult.ListViewItemSingleClick
        If lvData.SelectedItems.Count = 1 Then
            If TypeOf e.objItem.Tag Is ctrlResultByNetwork.NoticeIndex Then
                ctrlResult.ShowNoData_SidePanel()
                Exit Sub
            ElseIf TypeOf e.objItem.Tag Is ItemCacheB Then
                Dim objData As ItemCacheB = CType(e.objItem.Tag, ItemCacheB)
                If objData IsNot Nothing Then
                    Dim ctrl As New ctrlAppendix30_Annex4Result
                    AddHandler ctrl.ShowForm, AddressOf ctrlGenerated_ShowForm
                    ctrl.UpdateData(objData.Data)
                    e.ctrl = ctrl
                End If
            Else
                ctrlResult.ShowNoData_SidePanel()
            End If
        Else
            ctrlResult.ShowNoItem_SidePanel()
        End If
    End Sub
    Private Sub ctrlResult_ShowForm(sender As Object, e As IFIC_Processing.ShowFormEventArgs) Handles ctrlResult.ShowForm
        OnShowForm(e)
    End Sub
    Private Sub ctrlGenerated_ShowForm(sender As Object, e As IFIC_Processing.ShowFormEventArgs)
        OnShowForm(e)
    End Sub
    Private Sub ctrlResult_RequestHomeData(sender As Object, e As IFIC_Processing.RequestHomeDataEventArgs) Handles ctrlResult.RequestHomeData
        OnRequestHomeData(e)
    End Sub

    ' ------ ap30_a4
    Private WithEvents ap30_a4 As New Coordination.Appendix30_Annex4
#Region "ap30_a4"
    <Serializable>
    Public Class ItemCache
        Public iNotice As Coordination.Data.cNoticeData

        Public lstNoticeIndex As New List(Of ctrlResultByNetwork.NoticeIndex)
        Public blnProcessed As Boolean = False
        ''' <summary>
        ''' The NoticeIndex entries are cloned, but iNotice is assigned as the same reference.
        ''' </summary>
        Public Function Clone() As ItemCache
            Dim objNew As New ItemCache
            With objNew
                .iNotice = iNotice

                If lstNoticeIndex IsNot Nothing Then
                    For Each objNoticeIndex In lstNoticeIndex
                        .lstNoticeIndex.Add(objNoticeIndex.Clone)
                    Next
                End If

                .blnProcessed = blnProcessed
            End With

            Return objNew
        End Function
    End Class
    ''' <summary>
    ''' curItemCache and curIndex are set for the length of each ap30_a4.Run call;
    ''' ap30_a4_PerformedCalculation reads them.
    ''' </summary>
    Private curItemCache As ItemCache
    Private curIndex As Integer = -1
    ''' <summary>
    ''' A non-Nothing value means an analysis is running; PerformNetworkAnalysis uses this to allow
    ''' only one run at a time.
    ''' </summary>
    Private csCalculate As CancellationTokenSource = Nothing
    ''' <summary>
    ''' Holds only the latest row requested during a run; the Finally block starts it when the run
    ''' ends.
    ''' </summary>
    Private objQueuePerformNetworkAnalysis As ListViewItem = Nothing
    Private objPerformNetworkAnalysis As ListViewItem = Nothing

    ''' <summary>
    ''' When a run is active, the request is queued, and the active run is cancelled unless it is
    ''' for the same row. After that, the run builds the group-only notice and fetches every home
    ''' network. It runs the annex 4 analysis against each notice that has a NoticeID, then stores a
    ''' clone of the cache in the row's Tag.
    ''' </summary>
    Private Async Sub PerformNetworkAnalysis(objItem As ListViewItem)
        Dim objProgress As Progress(Of Coordination.ProgressEventArgs) = Nothing
        If csCalculate IsNot Nothing Then
            objQueuePerformNetworkAnalysis = objItem
            If objItem IsNot objPerformNetworkAnalysis Then
                csCalculate.Cancel()
            End If
            Exit Sub
        Else
            objQueuePerformNetworkAnalysis = Nothing
            objPerformNetworkAnalysis = objItem

            objProgress = New Progress(Of Coordination.ProgressEventArgs)
            AddHandler objProgress.ProgressChanged, AddressOf ProgressChanged

            csCalculate = New CancellationTokenSource
            ctrlResult.ShowLoading(csCalculate)
        End If

        Try
            Dim intGroupID As Integer
            ' Sub-item 2 is the group id column. If parsing fails or the Tag is not an ItemCache,
            ' nothing is computed, but Finally still cleans up.
            If Integer.TryParse(objItem.SubItems(2).Text, intGroupID) Then
                If TypeOf objItem.Tag Is ItemCache Then
                    ctrlResult.ShowProgress(0, "Retrieving data for group " & intGroupID)

                    curItemCache = CType(objItem.Tag, ItemCache)

                    curItemCache.iNotice = Await Task.Run(Function() ConstructGroupNoticeData(intGroupID, csCalculate.Token))

                    If curItemCache.iNotice IsNot Nothing Then

                        Dim objRequestAllHomeData As New IFIC_Processing.RequestAllHomeDataEventArgs(New List(Of FilingData))
                        ' A handler is expected to fill lstNetworks; the list starts empty, so
                        ' with no handler the loops do nothing.
                        OnRequestAllHomeData(objRequestAllHomeData)
                        Dim lstITUNetworks = objRequestAllHomeData.lstNetworks

                        Dim count_current As Integer = 0
                        Dim count_total As Integer = CountNoticeData(lstITUNetworks)

                        For i = 0 To lstITUNetworks.Count - 1
                            For Each ituIndex In lstITUNetworks(i).Notices
                                Dim ituNoticeID = ituIndex.NoticeID
                                If ituNoticeID IsNot Nothing Then

                                    curIndex = i
                                    ' The percentage counts every notice processed so far, for
                                    ' example 3 of 12 notices gives 3 * 100 / 12 = 25.
                                    ctrlResult.ShowProgress(CInt(count_current * 100 / count_total), "Retrieving data for " & ituIndex.ToString)

                                    Await Task.Run(Function() ituIndex.PopulateAppendix30_A_Annex1_4Data(Nothing, csCalculate.Token))

                                    ctrlResult.ShowProgress(CInt(count_current * 100 / count_total), "Performing Appendix 30 Annex 4 Analysis (vs. " & ituIndex.ToString & ")")

                                    ' ap30_a4_PerformedCalculation adds each affected notice to
                                    ' curItemCache while this call runs.
                                    Await Task.Run(Function() ap30_a4.Run(New Coordination.Data.cNoticeData(ituIndex), curItemCache.iNotice, Nothing, csCalculate.Token))

                                End If

                                count_current += 1
                            Next
                        Next

                    End If

                    ' A run still counts as processed when no group notice was built, so selecting
                    ' the row then shows an empty result.
                    curItemCache.blnProcessed = True
                    objItem.Tag = curItemCache.Clone

                    curItemCache = Nothing
                    curIndex = -1
                    ' Refreshes the result panel through the selection handler. That handler
                    ' cancels csCalculate, which has no effect here because the work has already
                    ' finished.
                    lvData_SelectedIndexChanged(Nothing, Nothing)

                End If

            End If

        Catch ex As OperationCanceledException
            ' On cancellation the no-data view is shown only when this row is still the one
            ' selected, so a newer selection's view is not overwritten.
            If lvData.SelectedItems.Count = 1 AndAlso lvData.SelectedItems(0) Is objItem Then
                ctrlResult.ShowNoData()
            End If

        Finally
            ' The handler is always attached by now, because the queued path exits before the Try
            ' block.
            RemoveHandler objProgress.ProgressChanged, AddressOf ProgressChanged

            If csCalculate IsNot Nothing Then
                csCalculate.Dispose()
                csCalculate = Nothing
            End If

            ' Chains the queued row; that call clears the queue field and becomes the new active
            ' run.
            If objQueuePerformNetworkAnalysis IsNot Nothing Then
                PerformNetworkAnalysis(objQueuePerformNetworkAnalysis)
            End If
        End Try

    End Sub
    Private Sub ProgressChanged(sender As Object, e As Coordination.ProgressEventArgs)
        ' Progress reports after cancellation are ignored so they do not overwrite the panel.
        If Not csCalculate.IsCancellationRequested Then
            ctrlResult.ShowProgress(e.intPercent, e.strMessage)
        End If
    End Sub

    ''' <summary>
    ''' Adds the notice that owns the result's victim group to the current cache once, paired with
    ''' the network index set in PerformNetworkAnalysis.
    ''' </summary>
    Private Sub ap30_a4_PerformedCalculation(sender As Object, e As Coordination.Appendix30_Annex4.ResultEventArgs) Handles ap30_a4.PerformedCalculation
        Dim objCache As ItemCache = curItemCache

        Dim network_id = e.Result.vGroup.Parent.Parent.NoticeID
        If network_id.HasValue AndAlso Not objCache.lstNoticeIndex.Contains(New ctrlResultByNetwork.NoticeIndex(network_id.Value, curIndex)) Then
            objCache.lstNoticeIndex.Add(New ctrlResultByNetwork.NoticeIndex(network_id.Value, curIndex))
        End If
        objCache = Nothing
    End Sub
    ''' <summary>
    ''' Error, message and warning events from both analysers are forwarded unchanged to this
    ''' control's own events.
    ''' </summary>
    Private Sub ap30_a4_ErrorOccured(sender As Object, e As Coordination.InterfaceDataEventArgs) Handles ap30_a4.ErrorOccurred, ap30_a4b.ErrorOccurred
        OnErrorOccurred(e)
    End Sub
    Private Sub ap30_a4_MessageOccured(sender As Object, e As Coordination.InterfaceDataEventArgs) Handles ap30_a4.MessageOccurred, ap30_a4b.MessageOccurred
        OnMessageOccurred(e)
    End Sub
    Private Sub ap30_a4_WarningOccured(sender As Object, e As Coordination.InterfaceDataEventArgs) Handles ap30_a4.WarningOccurred, ap30_a4b.WarningOccurred
        OnWarningOccurred(e)
    End Sub
#End Region

    ' ------ ap30_a4b
    Private WithEvents ap30_a4b As New Coordination.Appendix30_Annex4
#Region "ap30_a4b"
    <Serializable>
    Public Class ItemCacheB
        Public Data As ctrlAppendix30_Annex4Result.Appendix30ResultData
        Public objNoticeIndex As ctrlResultByNetwork.NoticeIndex

        Public Sub New(_objNoticeIndex As ctrlResultByNetwork.NoticeIndex)
            objNoticeIndex = _objNoticeIndex
        End Sub

        ''' <summary>
        ''' The clone copies the index and, when present, the result data, so the stored Tag does
        ''' not share them with the working cache.
        ''' </summary>
        Public Function Clone() As ItemCacheB
            Return New ItemCacheB(objNoticeIndex.Clone) With {
                .Data = If(Data Is Nothing, Nothing, Data.Clone)
            }
        End Function
    End Class
    Private curItemCacheB As ItemCacheB

    ''' <summary>
    ''' Called for each beam combination while ap30_a4b.Run executes. The first result creates the
    ''' data object, and later ones replace the stored result only when it has a smaller Delta. For
    ''' example, a stored 2.0 and a new -1.5 keep -1.5.
    ''' </summary>
    Private Sub ap30_a4b_PerformedCalculation(sender As Object, e As Coordination.Appendix30_Annex4.ResultEventArgs) Handles ap30_a4b.PerformedCalculation
        Dim objCache As ItemCacheB = curItemCacheB

        If objCache.Data Is Nothing Then
            objCache.Data = New ctrlAppendix30_Annex4Result.Appendix30ResultData(New Frequencies, New Frequencies, e.Result)
        End If

        'Merge previous beam combo result with this result
        If objCache.Data.result.Limit.Delta(objCache.Data.result.vGroup, objCache.Data.result.iEmiss.Parent, objCache.Data.result.Result) > e.Result.Limit.Delta(e.Result.vGroup, e.Result.iEmiss.Parent, e.Result.Result) Then
            objCache.Data.result = e.Result
        End If

        ' Frequencies are collected separately for uplink and downlink, and each new result's
        ' range is joined to the set for its direction.
        Select Case e.Result.vGroup.Parent.Direction
            Case FilingData.BeamData.typEmissionDirection.Uplink
                objCache.Data.freqUp = objCache.Data.freqUp.Union(e.Data.freq)
            Case FilingData.BeamData.typEmissionDirection.Downlink
                objCache.Data.freqDn = objCache.Data.freqDn.Union(e.Data.freq)
        End Select

        objCache = Nothing
    End Sub

#End Region

End Class
