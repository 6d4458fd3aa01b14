' Shows the groups of one item's own satellite notice that appear in the ITU and SC group-level
' data, and lets the user drill into each group. Initialize loads both group sets and fills the
' list view with one row per group and administration. Each row is coloured by which side reported
' it, and State is lowered as rows are added. Double-clicking a row runs that group against every
' home network on background tasks, with ap5 collecting the hit notices into the row's ItemCache.
' Double-clicking a hit then runs ap5b for that notice to gather uplink and downlink frequencies
' into an ItemCacheB. Only one network analysis runs at a time: csCalculate marks a live run, and
' a later request is queued and started when that run ends.
Imports System.Threading
Imports System.Threading.Tasks
Imports ZendaDor.Coordination
Imports ZendaDor.Coordination.Data
Imports ZendaDor.FileOperations
Imports ZendaDor.IFIC_Processing

Public Class ctrl9_7B_GroupLevel
    Implements CoordinationRequirements


    ''' <summary>
    ''' Item whose notice, group-level data and process states this control shows. Initialize sets
    ''' it, and it must be set before any display or analysis, since ConstructGroupNoticeData and
    ''' the browse action also read it.
    ''' </summary>
    Public Data As IFIC_Processing.ItemTag
    ''' <summary>
    ''' Defaults to No9_7B until Initialize replaces it. ap5b_No9_7B only gathers frequencies while
    ''' it is No9_7B, and its text also names the export files.
    ''' </summary>
    Public Provision As Space_Coordination_Provision = New Space_Coordination_Provision(Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_7B)
    Public Property Admin As String Implements CoordinationRequirements.Admin
    Public Property NetworkOrganisation As String Implements CoordinationRequirements.NetworkOrganisation
    ''' <summary>
    ''' Starts at E_NoData. ColourRow only ever lowers it, so after DisplayData it holds the lowest
    ''' of its start value and the values any row set.
    ''' </summary>
    Private _state As tabState = tabState.E_NoData
    ''' <summary>
    ''' Every assignment raises StateChanged, even when the value is unchanged.
    ''' </summary>
    Public Property State As tabState Implements CoordinationRequirements.State
        Set(value As tabState)
            _state = value
            OnStateChanged(New StateChangedEventArgs(value))
        End Set
        Get
            Return _state
        End Get
    End Property

    ''' <summary>
    ''' Copied from Data in Initialize. ColourRow and ColourCell colour nothing unless both are
    ''' Completed.
    ''' </summary>
    Private analysisITU As ItemTag.enumprocessState = ItemTag.enumprocessState.NotPerformed
    Private analysisSC As ItemTag.enumprocessState = ItemTag.enumprocessState.NotPerformed
    ''' <summary>
    ''' Group-level data for the current provision from each side. Either may be Nothing, in which
    ''' case that side contributes no groups, admins or items.
    ''' </summary>
    Private dataITU As GroupLevelData = Nothing
    Private dataSC As GroupLevelData = Nothing

#Region "Events"
    Public Event BrowseToHomeData As EventHandler(Of HomeDataEventArgs) Implements CoordinationRequirements.BrowseToHomeData
    Public Event BrowseToInterfererData As EventHandler(Of InterfererDataEventArgs) Implements CoordinationRequirements.BrowseToInterfererData
    Public Event RequestAllHomeData As EventHandler(Of RequestAllHomeDataEventArgs) Implements CoordinationRequirements.RequestAllHomeData
    Public Event RequestHomeData As EventHandler(Of RequestHomeDataEventArgs) Implements CoordinationRequirements.RequestHomeData
    Public Event RequestIndexData As EventHandler(Of RequestIndexDataEventArgs) Implements CoordinationRequirements.RequestIndexData
    Public Event ShowForm As EventHandler(Of ShowFormEventArgs) Implements CoordinationRequirements.ShowForm
    Public Event StateChanged As EventHandler(Of StateChangedEventArgs) Implements CoordinationRequirements.StateChanged

    Public Event ErrorOccurred As EventHandler(Of InterfaceDataEventArgs) Implements CoordinationRequirements.ErrorOccurred
    Public Event WarningOccurred As EventHandler(Of InterfaceDataEventArgs) Implements CoordinationRequirements.WarningOccurred
    Public Event MessageOccurred As EventHandler(Of InterfaceDataEventArgs) Implements CoordinationRequirements.MessageOccurred

#End Region

    ''' <summary>
    ''' Configures the two analysers once. ap5 serves the group search run by
    ''' PerformNetworkAnalysis, with priority on. ap5b also includes the causing, receiving and
    ''' optional cases and serves the per-notice frequency detail built on a result double-click.
    ''' </summary>
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ap5.Include9_7 = True
        ap5.Include9_12 = False
        ap5.Include9_12A = False
        ap5.Include9_13 = False
        ap5.Include9_21A = False
        ap5.Include9_21B = False
        ap5.Include9_7 = False
        ap5.Include9_7Causing = False
        ap5.Include9_7Receiving = False
        ap5.Include9_7A = False
        ap5.Include9_7B = True
        ap5.UsePriority = True
        ap5.Include9_7_Optional = False

        ap5b.Include9_7 = False
        ap5b.Include9_12 = False
        ap5b.Include9_12A = False
        ap5b.Include9_13 = False
        ap5b.Include9_21A = False
        ap5b.Include9_21B = False
        ap5b.Include9_7Causing = True
        ap5b.Include9_7Receiving = True
        ap5b.Include9_7A = False
        ap5b.Include9_7B = True
        ap5b.UsePriority = True
        ap5b.Include9_7_Optional = True

        toolExportText.Image = FileOperations.FileOperations.ImageTXT
        toolExportCSV.Image = FileOperations.FileOperations.ImageCSV

        ctrlResult.ShowSendToAnalysis = False
    End Sub

    ''' <summary>
    ''' Order matters here. Data must be set before the process states and group data are read from
    ''' it, and the columns must exist before DisplayData, which fills cells by matching column
    ''' names. ShowNoItem clears the result pane because nothing is selected yet.
    ''' </summary>
    Public Sub Initialize(ByVal _Admin As String, ByVal _NetworkOrganisation As String, ByVal _provision As Space_Coordination_Provision.enumSpace_Coordination_Provision, _
                          ByVal _data As ItemTag)
        Me.Admin = _Admin
        Me.NetworkOrganisation = _NetworkOrganisation
        Me.Data = _data
        Me.Provision = New Space_Coordination_Provision(_provision)

        Me.analysisITU = Me.Data.processStateITU
        Me.analysisSC = Me.Data.processStateSC

        dataITU = GroupLevelData.FindDataByProvision(Me.Provision, Me.Data.groupITU)
        dataSC = GroupLevelData.FindDataByProvision(Me.Provision, Me.Data.groupSC)

        Me.InitializeColumns()
        Me.ctrlResult.ShowNoItem()

        Me.DisplayData()
        Me.UpdateButtons()
    End Sub

    ''' <summary>
    ''' Only signals cancellation. The running PerformNetworkAnalysis catches
    ''' OperationCanceledException, and its Finally disposes the source and starts any queued row.
    ''' </summary>
    Public Sub CancelRunningProcesses()
        If Me.csCalculate IsNot Nothing Then Me.csCalculate.Cancel()
    End Sub

    ''' <summary>
    ''' Each On method raises the matching interface event so a host can answer requests or react;
    ''' derived classes may override them.
    ''' </summary>
    Protected Overridable Sub OnBrowseToHomeData(ByVal e As HomeDataEventArgs)
        RaiseEvent BrowseToHomeData(Me, e)
    End Sub
    Protected Overridable Sub OnBrowseToInterfererData(ByVal e As InterfererDataEventArgs)
        RaiseEvent BrowseToInterfererData(Me, e)
    End Sub
    Protected Overridable Sub OnRequestAllHomeData(ByVal e As RequestAllHomeDataEventArgs)
        RaiseEvent RequestAllHomeData(Me, e)
    End Sub
    Protected Overridable Sub OnRequestHomeData(ByVal e As RequestHomeDataEventArgs)
        RaiseEvent RequestHomeData(Me, e)
    End Sub
    Protected Overridable Sub OnRequestIndexData(ByVal e As RequestIndexDataEventArgs)
        RaiseEvent RequestIndexData(Me, e)
    End Sub
    Protected Overridable Sub OnShowForm(ByVal e As ShowFormEventArgs)
        RaiseEvent ShowForm(Me, e)
    End Sub
    Protected Overridable Sub OnStateChanged(ByVal e As StateChangedEventArgs)
        RaiseEvent StateChanged(Me, e)
    End Sub


    Protected Overridable Sub OnErrorOccurred(ByVal e As InterfaceDataEventArgs)
        RaiseEvent ErrorOccurred(Me, e)
    End Sub

    Protected Overridable Sub OnWarningOccurred(ByVal e As InterfaceDataEventArgs)
        RaiseEvent WarningOccurred(Me, e)
    End Sub

    Protected Overridable Sub OnMessageOccurred(ByVal e As InterfaceDataEventArgs)
        RaiseEvent MessageOccurred(Me, e)
    End Sub

    ''' <summary>
    ''' Columns are built in a throwaway collection and then cloned, centred, into lvData. Their
    ''' names are the keys DisplayData switches on. grp_id must stay third, because the browse
    ''' action and PerformNetworkAnalysis read the group ID from SubItems(2).
    ''' </summary>
    Private Sub InitializeColumns()
        ' Set the column headers.
        Dim lstColumns As New ListView.ColumnHeaderCollection(New ListView())
        lstColumns.Add("beam", "Beam", 60)
        lstColumns.Add("direction", "Emi-Rcp", 80)
        lstColumns.Add("grp_id", "Group ID.", 150)
        lstColumns.Add("freq", "GHz", 60)
        lstColumns.Add("adm", "Admin", 60)

        lvData.Columns.Clear()
        For Each objColumn As ColumnHeader In lstColumns
            Dim objNewColumn As ColumnHeader = objColumn.Clone
            objNewColumn.Name = objColumn.Name
            objNewColumn.TextAlign = HorizontalAlignment.Center
            lvData.Columns.Add(objNewColumn)
        Next
    End Sub

    ''' <summary>
    ''' Builds one row per distinct pair of group ID and admin found on either side, skipping pairs
    ''' that have no item on either side. Rows take beam, direction and frequency from the ITU item
    ''' when present, else from the SC item. Rows are built into a list first and added to lvData in
    ''' one batch.
    ''' </summary>
    Private Sub DisplayData()
        Dim lstItems As New List(Of ListViewItem)

        ' Get all the group IDs
        Dim lstITUGroupID As New List(Of Integer)
        If dataITU IsNot Nothing Then lstITUGroupID = dataITU.RetrieveGroupList
        Dim lstSCGroupID As New List(Of Integer)
        If dataSC IsNot Nothing Then lstSCGroupID = dataSC.RetrieveGroupList

        ' Build the union
        Dim lstGroupID As List(Of Integer) = lstITUGroupID.Union(lstSCGroupID).ToList
        ' Union has already dropped duplicates, so a group on both sides appears once. For
        ' example, ITU {5, 3} and SC {3, 8} give {5, 3, 8}, which sorts to {3, 5, 8}.
        lstGroupID.Sort()


        ' Put into hashset to remove duplicates
        Dim hshGroupID As New HashSet(Of Integer)
        If lstGroupID IsNot Nothing Then
            For Each intGroupID As Integer In lstGroupID
                hshGroupID.Add(intGroupID)
            Next
        End If

        For Each intGroupID As Integer In hshGroupID
            ' Get all the admin lists
            Dim lstITUAdmin As New List(Of String)
            If dataITU IsNot Nothing Then lstITUAdmin = dataITU.RetrieveAdminList(intGroupID)
            Dim lstSCAdmin As New List(Of String)
            If dataSC IsNot Nothing Then lstSCAdmin = dataSC.RetrieveAdminList(intGroupID)

            ' Build the union
            Dim lstAdmin As List(Of String) = lstITUAdmin.Union(lstSCAdmin).ToList
            lstAdmin.Sort()

            ' Put into hashset to remove duplicates
            Dim hshAdmin As New HashSet(Of String)
            If lstAdmin IsNot Nothing Then
                For Each strAdmin As String In lstAdmin
                    hshAdmin.Add(strAdmin)
                Next
            End If

            For Each strAdmin As String In hshAdmin
                ' Get the item
                Dim itemITU As GroupLevelData.Item = Nothing
                If dataITU IsNot Nothing Then itemITU = dataITU.FindItem(strAdmin, intGroupID)
                Dim itemSC As GroupLevelData.Item = Nothing
                If dataSC IsNot Nothing Then itemSC = dataSC.FindItem(strAdmin, intGroupID)

                ' At least one side holds the item here, so falling back to the SC item for beam,
                ' direction and frequency never reads Nothing.
                If itemITU IsNot Nothing OrElse itemSC IsNot Nothing Then
                    Dim lstItem As New List(Of ctrlListViewExtended.SubItem)

                    ' Get colour of item
                    Dim colour As Color? = Me.ColourRow(itemITU, itemSC)

                    Dim strBeam As String = ""
                    If itemITU IsNot Nothing Then
                        strBeam = itemITU.BeamName
                    Else
                        strBeam = itemSC.BeamName
                    End If
                    Dim strDirection As String = ""
                    If itemITU IsNot Nothing Then
                        strDirection = itemITU.Direction.ToString
                    Else
                        strDirection = itemSC.Direction.ToString
                    End If
                    Dim intFreq As Integer = 0
                    If itemITU IsNot Nothing Then
                        intFreq = itemITU.Freq
                    Else
                        intFreq = itemSC.Freq
                    End If

                    ' Create subitem(s)
                    Dim blnDTOverT As Boolean
                    If itemITU IsNot Nothing AndAlso itemITU.code.HasFlag(GroupLevelData.Item.flagsCode.DToverT) Then
                        blnDTOverT = True
                    ElseIf itemSC IsNot Nothing Then
                        blnDTOverT = itemSC.code.HasFlag(GroupLevelData.Item.flagsCode.DToverT)
                    Else
                        blnDTOverT = False
                    End If

                    For Each objColumn As ColumnHeader In Me.lvData.Columns
                        Dim objSubItem As ctrlListViewExtended.SubItem = Nothing
                        ' Each case keys on a column name set in InitializeColumns, so renaming a
                        ' column there needs the same change here.
                        Select Case objColumn.Name
                            Case "beam"
                                objSubItem = New ctrlListViewExtended.SubItem(strBeam, strBeam)
                            Case "direction"
                                objSubItem = New ctrlListViewExtended.SubItem(strDirection, strDirection)
                            Case "grp_id"
                                objSubItem = New ctrlListViewExtended.SubItem(intGroupID.ToString, intGroupID)
                            Case "freq"
                                objSubItem = New ctrlListViewExtended.SubItem(intFreq.ToString, intFreq)
                            Case "adm"
                                objSubItem = New ctrlListViewExtended.SubItem(strAdmin, strAdmin)
                        End Select
                        Dim colourSubItem As Color? = Nothing
                        ' A row colour from ColourRow, when set, wins, and per-cell colours are
                        ' only looked up when the row has none. ColourRow also lowers State as a
                        ' side effect, once per row.
                        If Not colour.HasValue Then colourSubItem = Me.ColourCell(itemITU, itemSC, objColumn.Name)
                        If colour.HasValue Then
                            objSubItem.backColor = colour.Value
                        ElseIf colourSubItem.HasValue Then
                            objSubItem.backColor = colourSubItem.Value
                        End If

                        If objSubItem IsNot Nothing Then lstItem.Add(objSubItem)
                    Next

                    ' Create row item
                    Dim objRowItem As ListViewItem = (New ctrlListViewExtended.Item(Nothing, lstItem)).ToItem(Me.lvData.Font)
                    ' A fresh ItemCache marks the row as not yet analysed.
                    ' lvData_SelectedIndexChanged shows no data for it until
                    ' PerformNetworkAnalysis sets blnProcessed.
                    objRowItem.Tag = New ItemCache
                    lstItems.Add(objRowItem)
                End If
            Next
        Next


        ' With no rows, the list panel is collapsed and the message panel is shown in its place,
        ' with its refresh button hidden.
        Me.lvData.Items.Clear()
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
    ''' Returns a cNoticeData built from the item's own notice and pruned to the single beam and
    ''' group whose GroupID matches, so ap5 runs against just that group. The search does not stop
    ''' at the first match, so the last matching group wins. For example, with beam B1 holding
    ''' groups 10 and 11 and beam B2 holding group 12, asking for 11 keeps only B1 with group 11.
    ''' Returns Nothing when there is no notice or no match.
    ''' </summary>
    Private Function ConstructGroupNoticeData(ByVal intGroupID As Integer, ByVal ct As CancellationToken) As cNoticeData
        Dim iNotice As FilingData.NoticeData = Me.Data.iNotice
        If iNotice IsNot Nothing Then
            ' Loads the Appendix 5 data before the wrapper is built, passing the run's token so a
            ' cancel can stop it.
            iNotice.PopulateAppendix5Data(Nothing, ct)

            Dim vNotice As New cNoticeData(iNotice)

            Dim vFoundBeam As cBeamData = Nothing
            Dim vFoundGroup As cGroupData = Nothing

            For Each vBeam As cBeamData In vNotice.Beams
                For Each vGroup As cGroupData In vBeam.Groups
                    If vGroup.GroupID.HasValue AndAlso vGroup.GroupID.Value = intGroupID Then
                        vFoundBeam = vBeam
                        vFoundGroup = vGroup
                    End If
                Next
            Next

            If vFoundBeam Is Nothing Then Return Nothing

            ' Both loops run backwards so RemoveAt does not shift the indexes still to be visited.
            For i As Integer = vNotice.Beams.Count - 1 To 0 Step -1
                If vNotice.Beams(i) IsNot vFoundBeam Then vNotice.Beams.RemoveAt(i)
            Next

            For i As Integer = vFoundBeam.Groups.Count - 1 To 0 Step -1
                If vFoundBeam.Groups(i) IsNot vFoundGroup Then vFoundBeam.Groups.RemoveAt(i)
            Next

            Return vNotice
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Counts every notice, with or without a NoticeID. This matches how PerformNetworkAnalysis
    ''' advances intCountCur, so progress is measured against the same total. For example, networks
    ''' with 3 and 1 notices give 4.
    ''' </summary>
    Private Function CountNoticeData(ByVal notices As List(Of FilingData)) As Integer
        Dim intCount As Integer = 0

        For Each objFiling As FilingData In notices
            For Each notice As FilingData.NoticeData In objFiling.Notices
                intCount += 1
            Next
        Next

        Return intCount
    End Function

    ''' <summary>
    ''' Browse is enabled only with exactly one row selected, which tool_Click checks again.
    ''' </summary>
    Private Sub UpdateButtons()
        Me.toolBrowseData.Enabled = False
        If Me.lvData.SelectedItems.Count = 1 Then Me.toolBrowseData.Enabled = True

    End Sub

    ''' <summary>
    ''' Picks a row colour from which sides hold an item, lowering State to each case's value when
    ''' State is above it. With both analyses Completed: both items give no colour and B_SC_ITU. An
    ''' ITU item only gives yellow and D_notSC_ITU. An SC item only gives red and A_SC_notITU when a
    ''' comment is required, blue and C_SCoptional_notITU when a comment is optional, and otherwise
    ''' no colour and no State change. If either analysis is not Completed, no row is coloured and
    ''' State drops to B_SC_ITU.
    ''' </summary>
    Private Function ColourRow(ByVal itemITU As GroupLevelData.Item, ByVal itemSC As GroupLevelData.Item) As Color?
        If Me.analysisITU = ItemTag.enumprocessState.Completed AndAlso Me.analysisSC = ItemTag.enumprocessState.Completed Then
            If itemITU IsNot Nothing AndAlso itemSC IsNot Nothing Then
                If Me.State > tabState.B_SC_ITU Then Me.State = tabState.B_SC_ITU
                Return Nothing
            ElseIf itemITU IsNot Nothing Then
                If Me.State > tabState.D_notSC_ITU Then Me.State = tabState.D_notSC_ITU
                Return frmIFICProcessing.COLOUR_YELLOW
            ElseIf itemSC IsNot Nothing Then
                If itemSC.RequireComment Then
                    If Me.State > tabState.A_SC_notITU Then Me.State = tabState.A_SC_notITU
                    Return frmIFICProcessing.COLOUR_RED
                ElseIf itemSC.OptionalComment Then
                    If Me.State > tabState.C_SCoptional_notITU Then Me.State = tabState.C_SCoptional_notITU
                    Return frmIFICProcessing.COLOUR_BLUE
                End If
            End If
        Else
            If Me.State > tabState.B_SC_ITU Then Me.State = tabState.B_SC_ITU
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Colours one cell by comparing a flag between the two items for the DT, Arc and Opt column
    ''' names. A flag set only on the ITU side gives yellow; set only on the SC side it gives red,
    ''' or blue for Opt. Set on both or on neither, it gives no colour. Any other column name, or
    ''' any analysis not Completed, returns Nothing.
    ''' </summary>
    Private Function ColourCell(ByVal itemITU As GroupLevelData.Item, ByVal itemSC As GroupLevelData.Item, ByVal columnName As String) As Color?
        If Me.analysisITU = ItemTag.enumprocessState.Completed AndAlso Me.analysisSC = ItemTag.enumprocessState.Completed Then
            Select Case columnName
                Case "DT"
                    ' Check for DT over T
                    Dim blnITUDTOverT As Boolean = itemITU.code.HasFlag(GroupLevelData.Item.flagsCode.DToverT)
                    Dim blnSCDTOverT As Boolean = itemSC.code.HasFlag(GroupLevelData.Item.flagsCode.DToverT)

                    If blnITUDTOverT AndAlso blnSCDTOverT Then
                        ' Both same, do nothing
                    ElseIf blnITUDTOverT Then
                        Return frmIFICProcessing.COLOUR_YELLOW
                    ElseIf blnSCDTOverT Then
                        Return frmIFICProcessing.COLOUR_RED
                    End If

                Case "Arc"
                    ' Check for Arc
                    Dim blnITUArc As Boolean = itemITU.code.HasFlag(GroupLevelData.Item.flagsCode.Arc)
                    Dim blnSCArc As Boolean = itemSC.code.HasFlag(GroupLevelData.Item.flagsCode.Arc)

                    If blnITUArc AndAlso blnSCArc Then
                        ' Both same, do nothing
                    ElseIf blnITUArc Then
                        Return frmIFICProcessing.COLOUR_YELLOW
                    ElseIf blnSCArc Then
                        Return frmIFICProcessing.COLOUR_RED
                    End If

                Case "Opt"
                    ' Check for Optional
                    Dim blnITUOpt As Boolean = itemITU.code.HasFlag(GroupLevelData.Item.flagsCode.Opt)
                    Dim blnSCOpt As Boolean = itemSC.code.HasFlag(GroupLevelData.Item.flagsCode.Opt)

                    If blnITUOpt AndAlso blnSCOpt Then
                        ' Both same, do nothing
                    Else
                        If blnITUOpt Then
                            Return frmIFICProcessing.COLOUR_YELLOW
                        ElseIf blnSCOpt Then
                            Return frmIFICProcessing.COLOUR_BLUE
                        End If
                    End If

            End Select
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Starts the analysis for the selected row. ShowLoading followed by DoEvents lets the pane
    ''' repaint before PerformNetworkAnalysis begins.
    ''' </summary>
    Private Sub lvData_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvData.DoubleClick
        If Me.lvData.SelectedItems.Count = 1 Then
            Dim objItem As ListViewItem = Me.lvData.SelectedItems(0)
            If TypeOf objItem.Tag Is ItemCache Then
                Dim objItemCache As ItemCache = objItem.Tag
                Dim objNewItemCache As New ItemCache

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
    ''' Any selection change cancels a running analysis first. A processed row shows its stored
    ''' notice and hit indexes, while an unprocessed row shows no data until it is double-clicked.
    ''' PerformNetworkAnalysis also calls this directly to refresh the pane once a run finishes.
    ''' </summary>
    Private Sub lvData_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvData.SelectedIndexChanged
        ' Cancel running process (if any)
        Me.CancelRunningProcesses()

        If Me.lvData.SelectedItems.Count = 1 Then
            Dim objItem As ListViewItem = Me.lvData.SelectedItems(0)
            If TypeOf objItem.Tag Is ItemCache Then
                Dim objItemCache As ItemCache = objItem.Tag
                If objItemCache.blnProcessed Then
                    ctrlResult.UpdateData(objItemCache.iNotice, objItemCache.lstNoticeIndex, True)
                    Me.lvData.Focus()
                Else
                    ctrlResult.ShowNoData()
                End If
            Else
                ctrlResult.ShowNoData()
            End If
        Else
            ctrlResult.ShowNoItem()
        End If
        Me.UpdateButtons()
    End Sub

    ''' <summary>
    ''' One handler serves four tool items, dispatched first by sender type and then by name.
    ''' Pressing the export split button itself reuses the text export.
    ''' </summary>
    Private Sub tool_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles toolBrowseData.Click, toolExport.ButtonClick, toolExportText.Click, toolExportCSV.Click
        If TypeOf sender Is ToolStripButton Then
            Select Case CType(sender, ToolStripButton).Name
                Case Me.toolBrowseData.Name
                    If Me.lvData.SelectedItems.Count = 1 Then
                        ' The group ID comes from the third column, grp_id, so the column order in
                        ' InitializeColumns must keep it there.
                        Dim strGroupID As String = Me.lvData.SelectedItems(0).SubItems(2).Text
                        Me.OnBrowseToInterfererData(New InterfererDataEventArgs(Data.iNotice.SatelliteNetworkName, CInt(strGroupID)))
                        Exit Select
                    End If
            End Select
        ElseIf TypeOf sender Is ToolStripSplitButton Then
            Select Case CType(sender, ToolStripSplitButton).Name
                Case Me.toolExport.Name
                    Me.tool_Click(Me.toolExportText, Nothing)
            End Select
        ElseIf TypeOf sender Is ToolStripMenuItem Then
            Select Case CType(sender, ToolStripMenuItem).Name
                Case Me.toolExportText.Name
                    ' The file name is built from the provision text, and the output is
                    ' tab-separated.
                    Dim fi As IO.FileInfo = FileOperations.FileOperations.ConstructOutputFileName(Me.Provision.ToString & " Affected Groups", "txt", True, Nothing)

                    Using sw As New IO.StreamWriter(fi.FullName)
                        sw.Write(Me.lvData.ExportData(True, False, vbTab, True))
                    End Using

                    ' The written file is opened only when the control sits in a frmDock.
                    If TypeOf Me.ParentForm Is frmDock Then
                        OpenLink(CType(Me.ParentForm, frmDock), fi.FullName)
                    End If

                Case Me.toolExportCSV.Name
                    Dim fi As IO.FileInfo = FileOperations.FileOperations.ConstructOutputFileName(Me.Provision.ToString & " Affected Groups", "csv", True, Nothing)

                    Using sw As New IO.StreamWriter(fi.FullName)
                        ' Uses the current culture's list separator, so a culture whose separator
                        ' is a semicolon gets semicolon-separated output.
                        sw.Write(Me.lvData.ExportData(True, False, Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator, True))
                    End Using

                    If TypeOf Me.ParentForm Is frmDock Then
                        OpenLink(CType(Me.ParentForm, frmDock), fi.FullName)
                    End If

            End Select
        End If
    End Sub

    ''' <summary>
    ''' Asks the host for the double-clicked victim notice through RequestHomeData, then runs ap5b
    ''' against this item's notice synchronously on the UI thread. ap5b_No9_7B fills curItemCacheB
    ''' during Run. A clone is stored back on the clicked item so later single clicks can show the
    ''' frequencies without rerunning, and the new ctrlFreqResult is handed back through e.ctrl.
    ''' </summary>
    Private Sub ctrlResult_ListViewItemDoubleClick(ByVal sender As Object, ByVal e As ctrlResultByNetwork.ClickEventArgs) Handles ctrlResult.ListViewItemDoubleClick
        If Me.lvData.SelectedItems.Count = 1 Then
            If TypeOf e.objItem.Tag Is ctrlResultByNetwork.NoticeIndex OrElse TypeOf e.objItem.Tag Is ItemCacheB Then
                Dim objNI As ctrlResultByNetwork.NoticeIndex = Nothing
                If TypeOf e.objItem.Tag Is ctrlResultByNetwork.NoticeIndex Then
                    ' The tag is either the NoticeIndex placed by the result pane or an ItemCacheB
                    ' left by an earlier double-click, which carries the same index.
                    objNI = e.objItem.Tag
                Else
                    objNI = CType(e.objItem.Tag, ItemCacheB).objNoticeIndex
                End If

                Dim objArgs As RequestHomeDataEventArgs = New RequestHomeDataEventArgs(objNI.Index, objNI.NoticeID, Nothing)
                OnRequestHomeData(objArgs)
                ' Handlers answer by setting Notice on the args; Nothing is reported as no victim
                ' data.
                Dim objData As FilingData.NoticeData = objArgs.Notice

                If objData Is Nothing Then
                    Me.ctrlResult.ShowMessage_SidePanel("No victim notice data found.")
                Else
                    Me.Cursor = Cursors.WaitCursor
                    Dim objFreqResult As New ctrlFreqResult
                    objFreqResult.ShowLoading()
                    Application.DoEvents()
                    curItemCacheB = New ItemCacheB(objNI)
                    ap5b.Run(New cNoticeData(objData), e.iNotice, Nothing, Nothing)

                    ' Stores a clone so the stored result outlives curItemCacheB, which is cleared
                    ' straight after.
                    e.objItem.Tag = curItemCacheB.Clone
                    objFreqResult.UpdateData(curItemCacheB.Data)
                    curItemCacheB = Nothing
                    e.ctrl = objFreqResult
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
    ''' Shows the cached frequencies for a hit that was double-clicked before. A bare NoticeIndex
    ''' means the hit has not been analysed yet.
    ''' </summary>
    Private Sub ctrlResult_ListViewItemSingleClick(ByVal sender As Object, ByVal e As ctrlResultByNetwork.ClickEventArgs) Handles ctrlResult.ListViewItemSingleClick
        If Me.lvData.SelectedItems.Count = 1 Then
            If TypeOf e.objItem.Tag Is ctrlResultByNetwork.NoticeIndex Then
                Me.ctrlResult.ShowNoData_SidePanel()
            ElseIf TypeOf e.objItem.Tag Is ItemCacheB Then
                Dim objItemCache As ItemCacheB = CType(e.objItem.Tag, ItemCacheB)
                If objItemCache IsNot Nothing Then
                    Dim objFreqResult As New ctrlFreqResult
                    objFreqResult.UpdateData(objItemCache.Data)

                    e.ctrl = objFreqResult
                End If
            Else
                ctrlResult.ShowNoData_SidePanel()
            End If
        Else
            ctrlResult.ShowNoItem_SidePanel()
        End If
    End Sub

    Private Sub ctrlResult_ShowForm(ByVal sender As Object, ByVal e As ShowFormEventArgs) Handles ctrlResult.ShowForm
        OnShowForm(e)
    End Sub

    Private Sub ctrlGenerated_ShowForm(ByVal sender As Object, ByVal e As ShowFormEventArgs)
        OnShowForm(e)
    End Sub

    Private Sub ctrlResult_RequestHomeData(ByVal sender As Object, ByVal e As RequestHomeDataEventArgs) Handles ctrlResult.RequestHomeData
        OnRequestHomeData(e)
    End Sub

#Region "Perform Network Analysis"

    ''' <summary>
    ''' Runs inside Task.Run during PerformNetworkAnalysis, and its No9_7B events are handled by
    ''' ap5_No9_7B.
    ''' </summary>
    Private WithEvents ap5 As New Appendix5()
    ''' <summary>
    ''' Drops updates once cancellation is requested, so a cancelled run does not overwrite the
    ''' pane.
    ''' </summary>
    Private Sub ProgressChanged(ByVal sender As Object, ByVal e As ProgressEventArgs)
        If Me.csCalculate.IsCancellationRequested Then Exit Sub

        Me.ctrlResult.ShowProgress(e.intPercent, e.strMessage)
    End Sub

    ''' <summary>
    ''' curItemCache is the row cache filled by the current run, and curIndex is the position in the
    ''' home network list of the network being analysed. Both are reset after a successful run.
    ''' </summary>
    Private curItemCache As ItemCache
    Private curIndex As Integer = -1
    ''' <summary>
    ''' Records each hit as a NoticeIndex pairing the victim notice ID, reached from the group
    ''' through its beam to its notice, with curIndex. Hits without an ID are skipped, as are pairs
    ''' Contains already finds, so several hits in one notice leave one entry.
    ''' </summary>
    Private Sub ap5_No9_7B(ByVal sender As Object, ByVal e As Appendix5.Group2ResultEventArgs) Handles ap5.No9_7B
        With Me.curItemCache
            Dim intNoticeID As Integer? = e.vGroup.Parent.Parent.NoticeID
            If intNoticeID.HasValue AndAlso Not .lstNoticeIndex.Contains(New ctrlResultByNetwork.NoticeIndex(intNoticeID.Value, Me.curIndex)) Then
                .lstNoticeIndex.Add(New ctrlResultByNetwork.NoticeIndex(intNoticeID.Value, Me.curIndex))
            End If
        End With
    End Sub

    ''' <summary>
    ''' Errors from both analysers are forwarded unchanged to this control's own ErrorOccurred
    ''' event, and the two handlers below do the same for messages and warnings.
    ''' </summary>
    Private Sub ap5_ErrorOccurred(ByVal sender As Object, ByVal e As Coordination.InterfaceDataEventArgs) Handles ap5.ErrorOccurred, ap5b.ErrorOccurred
        OnErrorOccurred(e)
    End Sub

    Private Sub ap5_MessageOccured(ByVal sender As Object, ByVal e As Coordination.InterfaceDataEventArgs) Handles ap5.MessageOccurred, ap5b.MessageOccurred
        OnMessageOccurred(e)
    End Sub

    Private Sub ap5_WarningOccured(ByVal sender As Object, ByVal e As Coordination.InterfaceDataEventArgs) Handles ap5.WarningOccurred, ap5b.WarningOccurred
        OnWarningOccurred(e)
    End Sub

    ''' <summary>
    ''' Used synchronously from ctrlResult_ListViewItemDoubleClick; curItemCacheB is the cache its
    ''' handler fills during that call.
    ''' </summary>
    Private WithEvents ap5b As New Appendix5
    Private curItemCacheB As ItemCacheB

    ''' <summary>
    ''' Merges each hit's frequencies into the uplink or downlink set according to the beam
    ''' direction, creating the result data on the first hit. Other directions, and provisions other
    ''' than No9_7B, add nothing.
    ''' </summary>
    Private Sub ap5b_No9_7B(ByVal sender As Object, ByVal e As Appendix5.Group2ResultEventArgs) Handles ap5b.No9_7B
        With Me.curItemCacheB
            If Me.Provision.Data = Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_7B Then
                If .Data Is Nothing Then .Data = New ctrlFreqResult.FreqResultData(New Frequencies, New Frequencies)
                Select Case e.vGroup.Parent.Direction
                    Case FilingData.BeamData.typEmissionDirection.Uplink
                        .Data.freqUp = .Data.freqUp.Union(e.freq)
                    Case FilingData.BeamData.typEmissionDirection.Downlink
                        .Data.freqDn = .Data.freqDn.Union(e.freq)
                End Select
            End If
        End With
    End Sub

    ''' <summary>
    ''' Per-row result kept in the row's Tag: the pruned own-group notice, the hit notice indexes,
    ''' and whether a run has completed.
    ''' </summary>
    <Serializable()> _
    Public Class ItemCache
        Public iNotice As cNoticeData
        Public lstNoticeIndex As New List(Of ctrlResultByNetwork.NoticeIndex)
        Public blnProcessed As Boolean = False

        ''' <summary>
        ''' iNotice is assigned as-is while each NoticeIndex is cloned, so the new list can change
        ''' independently of this one.
        ''' </summary>
        Public Function Clone() As ItemCache
            Dim objClone As New ItemCache
            With objClone
                .iNotice = Me.iNotice
                If Me.lstNoticeIndex IsNot Nothing Then
                    For Each ni As ctrlResultByNetwork.NoticeIndex In Me.lstNoticeIndex
                        .lstNoticeIndex.Add(ni.Clone)
                    Next
                End If
                .blnProcessed = Me.blnProcessed
            End With
            Return objClone
        End Function
    End Class

    ''' <summary>
    ''' Per-hit result kept in a result-pane item's Tag: the uplink and downlink frequencies
    ''' gathered by ap5b, plus the NoticeIndex they were built for.
    ''' </summary>
    <Serializable()> _
    Private Class ItemCacheB
        Public Data As ctrlFreqResult.FreqResultData = Nothing
        Public Index As Integer = -1
        Public blnProcessed As Boolean = False
        Public objNoticeIndex As ctrlResultByNetwork.NoticeIndex
        Public Sub New(ByVal _objNoticeIndex As ctrlResultByNetwork.NoticeIndex)
            objNoticeIndex = _objNoticeIndex
        End Sub
        ''' <summary>
        ''' Clones Data when present and hands the same NoticeIndex to the new instance.
        ''' </summary>
        Public Function Clone() As ItemCacheB
            Dim objClone As New ItemCacheB(objNoticeIndex)
            With objClone
                If Me.Data IsNot Nothing Then .Data = Me.Data.Clone
                .Index = Me.Index
                .blnProcessed = Me.blnProcessed
            End With
            Return objClone
        End Function
    End Class


    ''' <summary>
    ''' csCalculate is set only while a run is active and acts as the busy flag.
    ''' objPerformNetworkAnalysis is the row being run, and objQueuePerformNetworkAnalysis is the
    ''' latest row requested in the meantime.
    ''' </summary>
    Private csCalculate As CancellationTokenSource = Nothing
    Private objQueuePerformNetworkAnalysis As ListViewItem = Nothing
    Private objPerformNetworkAnalysis As ListViewItem = Nothing
    ''' <summary>
    ''' Analyses one row. It first prunes the own notice to the row's group, then, for each notice
    ''' with an ID across all home networks, loads its Appendix 5 data and runs ap5, collecting hits
    ''' in the row's ItemCache. The heavy steps run in Task.Run while the UI thread awaits them, and
    ''' both progress and cancellation go through csCalculate.
    ''' </summary>
    Private Async Sub PerformNetworkAnalysis(ByVal objItem As ListViewItem)
        Dim objProgress As Progress(Of ProgressEventArgs)
        ' A request made during a run only queues the row. A different row also cancels the
        ' current run, while the same row is left to finish and then runs again from the queue in
        ' Finally.
        If Me.csCalculate IsNot Nothing Then
            Me.objQueuePerformNetworkAnalysis = objItem
            If objItem IsNot Me.objPerformNetworkAnalysis Then Me.csCalculate.Cancel()
            Exit Sub
        Else
            Me.objQueuePerformNetworkAnalysis = Nothing
            Me.objPerformNetworkAnalysis = objItem
            objProgress = New Progress(Of ProgressEventArgs)
            AddHandler objProgress.ProgressChanged, AddressOf Me.ProgressChanged
            Me.csCalculate = New CancellationTokenSource()

            Me.ctrlResult.ShowLoading(Me.csCalculate)
        End If


        Try
            Dim intGroupID As Integer = 0

            ' The group ID is read from the grp_id column text. A non-number ends the run, and
            ' Finally still resets csCalculate.
            If Not Integer.TryParse(objItem.SubItems(2).Text, intGroupID) Then Exit Sub

            If objItem.Tag Is Nothing OrElse Not TypeOf objItem.Tag Is ItemCache Then Exit Sub

            Me.ctrlResult.ShowProgress(0, "Retrieving data for group " & intGroupID)
            Me.curItemCache = CType(objItem.Tag, ItemCache)

            Dim resultConstructGroup As Task(Of cNoticeData) = Task.Run(Function() ConstructGroupNoticeData(intGroupID, Me.csCalculate.Token))
            Await resultConstructGroup
            ' The await has already completed the task, so Result does not block. Nothing means no
            ' matching group, and the row is then still marked processed, with no hits.
            Me.curItemCache.iNotice = resultConstructGroup.Result
            If Me.curItemCache.iNotice IsNot Nothing Then
                ' The home networks are read back from the args after the RequestAllHomeData
                ' handlers have run.
                Dim objArgs As RequestAllHomeDataEventArgs = New RequestAllHomeDataEventArgs(New List(Of FilingData))
                OnRequestAllHomeData(objArgs)
                Dim lstNetworks As List(Of FilingData) = objArgs.lstNetworks

                Dim intCountCur As Integer = 0
                Dim intCountMax As Integer = CountNoticeData(lstNetworks)

                For i As Integer = 0 To lstNetworks.Count - 1
                    For Each iNotice As FilingData.NoticeData In lstNetworks(i).Notices
                        ' Get the notice id
                        Dim intNoticeID As Integer? = iNotice.NoticeID
                        If intNoticeID.HasValue Then
                            ' curIndex tells ap5_No9_7B which network produced the hits of the
                            ' coming Run.
                            Me.curIndex = i
                            ' Progress is the share of notices passed, counting those without an
                            ' ID. For example, after 1 of 4 notices, 1 * 100 / 4 gives 25.
                            ' intCountMax is non-zero whenever this loop body runs.
                            Me.ctrlResult.ShowProgress(intCountCur * 100 / intCountMax, "Retrieving data for " & iNotice.ToString)
                            Await Task.Run(Function() iNotice.PopulateAppendix5Data(Nothing, Me.csCalculate.Token))

                            Me.ctrlResult.ShowProgress(intCountCur * 100 / intCountMax, "Performing Appendix 5 Analysis (vs. " & iNotice.ToString & ")")
                            ' A fresh cNoticeData is built from each victim notice, and the row's
                            ' pruned own notice is the other side of the run.
                            Await Task.Run(Function() Me.ap5.Run(New cNoticeData(iNotice), Me.curItemCache.iNotice, Nothing, Me.csCalculate.Token))

                        End If
                        intCountCur += 1
                    Next
                Next
            End If

            Me.curItemCache.blnProcessed = True
            ' The tag gets a clone so the row's result stays fixed after curItemCache is cleared;
            ' the pane is then refreshed through the selection handler.
            objItem.Tag = Me.curItemCache.Clone
            Me.curItemCache = Nothing
            Me.curIndex = -1

            Me.lvData_SelectedIndexChanged(Nothing, Nothing)
        Catch ex As OperationCanceledException
            ' On cancel, the pane is cleared only if this row is still the sole selection, so the
            ' view of a newer selection is kept.
            If lvData.SelectedItems.Count = 1 AndAlso lvData.SelectedItems(0) Is objItem Then
                Me.ctrlResult.ShowNoData()
            End If
        Finally
            ' Runs on every exit from the Try, including the early Exit Sub paths. It clears the
            ' busy flag before starting any queued row, so that row takes the idle path at the
            ' top.
            RemoveHandler objProgress.ProgressChanged, AddressOf Me.ProgressChanged
            If Me.csCalculate IsNot Nothing Then
                Me.csCalculate.Dispose()
                Me.csCalculate = Nothing
            End If

            If Me.objQueuePerformNetworkAnalysis IsNot Nothing Then Me.PerformNetworkAnalysis(Me.objQueuePerformNetworkAnalysis)
        End Try
    End Sub

#End Region

End Class
