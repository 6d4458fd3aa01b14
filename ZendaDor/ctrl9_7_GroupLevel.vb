' Lists, for one filing and coordination provision, the groups flagged by the ITU and SC
' group-level analyses and lets the user drill into the networks that affect a group. Initialize
' loads both data sets, and DisplayData merges them into one row per group and administration,
' colouring disagreements through ColourRow and ColourCell, which also lower State.
' Double-clicking a row runs PerformNetworkAnalysis, which trims the filing to that group, runs
' ap5 against every network the host supplies, and caches the notices hit in the row Tag through
' the ap5 handlers. Double-clicking a listed network runs ap5b, whose handlers fill an ItemCacheB
' by service-class pair.
Imports System.Threading

Public Class ctrl9_7_GroupLevel
    Implements IFIC_Processing.CoordinationRequirements
    ''' <summary>
    ''' Analysis record supplied to Initialize; its notice, process states and ITU and SC group data
    ''' feed every later step, so it must be set before DisplayData or PerformNetworkAnalysis run.
    ''' </summary>
    Public Data As IFIC_Processing.ItemTag
    ''' <summary>
    ''' Defaults to the 9.7 causing provision until Initialize replaces it. Its Data value decides
    ''' whether the Arc and Opt columns exist and whether ap5b files optional uplink and downlink
    ''' results separately, and its text names the exported files.
    ''' </summary>
    Public Provision As Coordination.Space_Coordination_Provision = New Coordination.Space_Coordination_Provision(Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_7Causing)

    Private _Admin As String
    Private _NetworkOrganisation As String
    ''' <summary>
    ''' Starts at E_NoData. ColourRow assigns a new value only when it is lower in enum order than
    ''' the current one, so after a display pass this holds the lowest target reached by any row.
    ''' </summary>
    Private _state As IFIC_Processing.tabState = IFIC_Processing.tabState.E_NoData

    Public Property Admin As String Implements IFIC_Processing.CoordinationRequirements.Admin
        Get
            Return _Admin
        End Get
        Set(value As String)
            _Admin = value
        End Set
    End Property

    Public Property NetworkOrganisation As String Implements IFIC_Processing.CoordinationRequirements.NetworkOrganisation
        Get
            Return _NetworkOrganisation
        End Get
        Set(value As String)
            _NetworkOrganisation = value
        End Set
    End Property

    ''' <summary>
    ''' The setter raises StateChanged on every assignment, even when the value is unchanged;
    ''' ColourRow avoids repeated events by assigning only when the new state is lower.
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
    ''' Process states copied from Data in Initialize. ColourRow and ColourCell colour anything only
    ''' when both are Completed; otherwise rows stay uncoloured and State is held at B_SC_ITU or
    ''' lower.
    ''' </summary>
    Private analysisITU As IFIC_Processing.ItemTag.enumprocessState = IFIC_Processing.ItemTag.enumprocessState.NotPerformed

    Private analysisSC As IFIC_Processing.ItemTag.enumprocessState = IFIC_Processing.ItemTag.enumprocessState.NotPerformed

    ''' <summary>
    ''' Group-level results for the current provision from the ITU and SC analyses. Either may be
    ''' Nothing when FindDataByProvision finds none; DisplayData then treats that side as having no
    ''' groups, admins or items.
    ''' </summary>
    Private dataITU As IFIC_Processing.GroupLevelData = Nothing

    Private dataSC As IFIC_Processing.GroupLevelData = Nothing

    ''' <summary>
    ''' Both analysis engines are configured alike: of the listed provisions only the 9.7 checks
    ''' run, in both causing and receiving directions, with priority and the optional 9.7 results
    ''' included. ap5 feeds PerformNetworkAnalysis and ap5b feeds the per-network detail view.
    ''' </summary>
    Public Sub New()
        'This call is required by the designer.
        InitializeComponent()

        'Configure analysis
        ap5.Include9_7 = True
        ap5.Include9_12 = False
        ap5.Include9_12A = False
        ap5.Include9_13 = False
        ap5.Include9_21A = False
        ap5.Include9_21B = False
        ap5.Include9_7 = True
        ap5.Include9_7Causing = True
        ap5.Include9_7Receiving = True
        ap5.UsePriority = True
        ap5.Include9_7_Optional = True

        ap5b.Include9_7 = True
        ap5b.Include9_12 = False
        ap5b.Include9_12A = False
        ap5b.Include9_13 = False
        ap5b.Include9_21A = False
        ap5b.Include9_21B = False
        ap5b.Include9_7Causing = True
        ap5b.Include9_7Receiving = True
        ap5b.UsePriority = True
        ap5b.Include9_7_Optional = True

        ' The export menu entries take their icons from the shared file-operations images.
        Me.toolExportText.Image = FileOperations.FileOperations.ImageTXT
        Me.toolExportCSV.Image = FileOperations.FileOperations.ImageCSV
    End Sub

    ''' <summary>
    ''' Initializes the control.
    ''' </summary>
    ''' <param name="_Admin">Administration</param>
    ''' <param name="_provision">Space Coordination Provision</param>
    ''' <param name="_data">Analysis information</param>
    Public Sub Initialize(_Admin As String, _NetworkOrganisation As String, _provision As Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision, _data As IFIC_Processing.ItemTag)
        ' Order matters here: Provision must be set before the group data are looked up and before
        ' InitializeColumns, which reads it to decide on the Arc and Opt columns, and the columns
        ' must exist before DisplayData, which builds each cell by column name.
        Me.Admin = _Admin
        Me.NetworkOrganisation = _NetworkOrganisation
        Me.Data = _data
        ' A new provision object wraps the enum value passed in, replacing the field's default.
        Me.Provision = New Coordination.Space_Coordination_Provision(_provision)

        'Get analysis state
        Me.analysisITU = Data.processStateITU
        Me.analysisSC = Data.processStateSC

        'Get group level datas

        Me.dataITU = IFIC_Processing.GroupLevelData.FindDataByProvision(Me.Provision, Data.groupITU)
        Me.dataSC = IFIC_Processing.GroupLevelData.FindDataByProvision(Me.Provision, Data.groupSC)

        'Initialize Controls
        InitializeColumns()
        ' The results panel starts with nothing selected. DisplayData then fills only the group
        ' list, and the ColourRow calls inside it may lower State, so the host can receive
        ' StateChanged while Initialize is still running.
        Me.ctrlResult.ShowNoItem()

        'Fill in data
        DisplayData()

        'Update Controls
        UpdateButtons()
    End Sub

    ''' <summary>
    ''' Only requests cancellation; the source itself is disposed and cleared in the Finally of
    ''' PerformNetworkAnalysis, which also starts any queued request.
    ''' </summary>
    Public Sub CancelRunningProcesses()
        If csCalculate IsNot Nothing Then
            csCalculate.Cancel()
        End If
    End Sub

    ''' <summary>
    ''' Each On method below just raises the matching interface event with this control as sender;
    ''' being Overridable, a derived control can intercept or extend any of them.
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
    ''' Headers are first built in a temporary collection tied to a throwaway ListView, then cloned
    ''' into lvData so they can be centred and named. The Name keys are what DisplayData and
    ''' ColourCell switch on, and grp_id must stay third because the browse button and
    ''' PerformNetworkAnalysis read the group ID from SubItems(2).
    ''' </summary>
    Private Sub InitializeColumns()
        Dim colHeaders As New ListView.ColumnHeaderCollection(New ListView())

        colHeaders.Add("beam", "Beam", 60)
        colHeaders.Add("direction", "Emi-Rcp", 80)
        colHeaders.Add("grp_id", "Group ID.", 150)
        colHeaders.Add("freq", "GHz", 60)
        colHeaders.Add("DT", "DeltaT/T", 60)
        colHeaders.Add("Res554", "Res554", 60)
        ' Under No9_41 the Arc and Opt columns are left out, so DisplayData creates no cells for
        ' them and ColourCell is never asked about them.
        If Me.Provision.Data <> Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_41 Then
            colHeaders.Add("Arc", "Arc", 60)
            colHeaders.Add("Opt", "Opt", 60)
        End If

        'initialize columns
        Me.lvData.Columns.Clear()
        For Each col As ColumnHeader In colHeaders
            Dim newCol As ColumnHeader = col.Clone()
            ' Set again on the clone because the Name is the lookup key for every later cell and
            ' colour decision.
            newCol.Name = col.Name
            newCol.TextAlign = HorizontalAlignment.Center
            Me.lvData.Columns.Add(newCol)
        Next
    End Sub

    ''' <summary>
    ''' Builds one row per distinct group ID and administration found in either analysis. Group IDs
    ''' from both sides are united and sorted, then for each group the admins from both sides are
    ''' united and sorted, and FindItem is asked on each side for that admin and group. Descriptive
    ''' columns come from the ITU item when present, otherwise from the SC item, while the four flag
    ''' columns show the admin name when either side carries the flag.
    ''' </summary>
    Private Sub DisplayData()
        Dim itemsCollection As New List(Of ListViewItem)

        'Retrieve Group List
        Dim lstITU As New List(Of Integer)
        If dataITU IsNot Nothing Then
            lstITU = dataITU.RetrieveGroupList
        End If

        Dim lstSC As New List(Of Integer)
        If dataSC IsNot Nothing Then
            lstSC = dataSC.RetrieveGroupList
        End If

        ' Union drops duplicates, so a group flagged by both analyses yields a single entry.
        ' Example: ITU groups 5, 3 and SC groups 3, 8 give 5, 3, 8, sorted to 3, 5, 8.
        Dim lstGroupList As List(Of Integer) = lstITU.Union(lstSC).ToList
        lstGroupList.Sort()

        ' The sorted list is copied into a HashSet, and rows are produced in the order that set
        ' enumerates.
        Dim hashSet As New HashSet(Of Integer)
        If lstGroupList IsNot Nothing Then
            For Each item As Integer In lstGroupList
                hashSet.Add(item)
            Next
        End If

        'Loop through Group ID list
        For Each intGroupID As Integer In hashSet
            'Retrieve admin list
            Dim lstITUAdmin As New List(Of String)
            If dataITU IsNot Nothing Then
                lstITUAdmin = dataITU.RetrieveAdminList(intGroupID)
            End If

            Dim lstSCAdmin As New List(Of String)
            If dataSC IsNot Nothing Then
                lstSCAdmin = dataSC.RetrieveAdminList(intGroupID)
            End If

            ' The same merge for administrations: an admin listed under this group by either side
            ' gets one row, even if FindItem then returns an item from only one side.
            Dim lstAdmin As List(Of String) = lstITUAdmin.Union(lstSCAdmin).ToList
            lstAdmin.Sort()

            Dim hashAdminSet As New HashSet(Of String)
            If lstAdmin IsNot Nothing Then
                For Each item As String In lstAdmin
                    hashAdminSet.Add(item)
                Next
            End If

            For Each strAdmin As String In hashAdminSet
                Dim itemITU As IFIC_Processing.GroupLevelData.Item = Nothing
                If dataITU IsNot Nothing Then
                    itemITU = dataITU.FindItem(strAdmin, intGroupID)
                End If

                Dim itemSC As IFIC_Processing.GroupLevelData.Item = Nothing
                If dataSC IsNot Nothing Then
                    itemSC = dataSC.FindItem(strAdmin, intGroupID)
                End If

                ' No row is produced when neither side returns an item for this admin and group.
                If itemITU IsNot Nothing OrElse itemSC IsNot Nothing Then
                    'determine columns
                    Dim lstSubItems As New List(Of ctrlListViewExtended.SubItem)

                    ' Computed once per row before the cells, because it also updates State and
                    ' decides whether per-cell colours are looked at at all.
                    Dim rowColour As Color? = ColourRow(itemITU, itemSC)

                    ' The ITU values are preferred and SC is the fallback; the guard above ensures
                    ' itemSC is set whenever itemITU is not, so the Else branches cannot see two
                    ' missing items.
                    Dim strBeamName As String = ""
                    If itemITU IsNot Nothing Then
                        strBeamName = itemITU.BeamName
                    Else
                        strBeamName = itemSC.BeamName
                    End If
                    Dim strDirection As String = ""
                    If itemITU IsNot Nothing Then
                        strDirection = itemITU.Direction.ToString
                    Else
                        strDirection = itemSC.Direction.ToString
                    End If
                    Dim intFreqItem As Integer = 0
                    If itemITU IsNot Nothing Then
                        intFreqItem = itemITU.Freq
                    Else
                        intFreqItem = itemSC.Freq
                    End If

                    ' Res554 counts only a plain Mandatory flag: on at least one side the item
                    ' must carry Mandatory without Arc and without DToverT. Example: ITU code
                    ' Mandatory plus Arc gives no Res554 mark but an Arc mark, while an SC code of
                    ' Mandatory alone marks Res554.
                    Dim blnDnMand As Boolean = (itemITU IsNot Nothing AndAlso itemITU.code.HasFlag(IFIC_Processing.GroupLevelData.Item.flagsCode.Mandatory) AndAlso Not itemITU.code.HasFlag(IFIC_Processing.GroupLevelData.Item.flagsCode.Arc) AndAlso Not itemITU.code.HasFlag(IFIC_Processing.GroupLevelData.Item.flagsCode.DToverT)) OrElse (itemSC IsNot Nothing AndAlso itemSC.code.HasFlag(IFIC_Processing.GroupLevelData.Item.flagsCode.Mandatory) AndAlso Not itemSC.code.HasFlag(IFIC_Processing.GroupLevelData.Item.flagsCode.Arc) AndAlso Not itemSC.code.HasFlag(IFIC_Processing.GroupLevelData.Item.flagsCode.DToverT))
                    ' The other three marks are a plain OR of their flag over whichever items
                    ' exist.
                    Dim blnDT As Boolean = (itemITU IsNot Nothing AndAlso itemITU.code.HasFlag(IFIC_Processing.GroupLevelData.Item.flagsCode.DToverT)) OrElse (itemSC IsNot Nothing AndAlso itemSC.code.HasFlag(IFIC_Processing.GroupLevelData.Item.flagsCode.DToverT))
                    Dim blnArc As Boolean = (itemITU IsNot Nothing AndAlso itemITU.code.HasFlag(IFIC_Processing.GroupLevelData.Item.flagsCode.Arc)) OrElse (itemSC IsNot Nothing AndAlso itemSC.code.HasFlag(IFIC_Processing.GroupLevelData.Item.flagsCode.Arc))
                    Dim blnOpt As Boolean = (itemITU IsNot Nothing AndAlso itemITU.code.HasFlag(IFIC_Processing.GroupLevelData.Item.flagsCode.Opt)) OrElse (itemSC IsNot Nothing AndAlso itemSC.code.HasFlag(IFIC_Processing.GroupLevelData.Item.flagsCode.Opt))

                    ' Cells follow lvData's column order, so each row matches whatever columns
                    ' InitializeColumns created for the current provision.
                    For Each col As ColumnHeader In Me.lvData.Columns
                        Dim subItem As ctrlListViewExtended.SubItem = Nothing
                        Select Case col.Name
                            Case "beam"
                                subItem = New ctrlListViewExtended.SubItem(strBeamName, strBeamName)
                            Case "direction"
                                subItem = New ctrlListViewExtended.SubItem(strDirection, strDirection)
                            Case "grp_id"
                                subItem = New ctrlListViewExtended.SubItem(intGroupID.ToString, intGroupID)
                            Case "freq"
                                subItem = New ctrlListViewExtended.SubItem(intFreqItem.ToString, intFreqItem)
                            Case "DT"
                                ' Flag columns show the administration name in place of a tick,
                                ' and an empty string when the flag is absent on both sides.
                                If blnDT Then
                                    subItem = New ctrlListViewExtended.SubItem(strAdmin, strAdmin)
                                Else
                                    subItem = New ctrlListViewExtended.SubItem("", "")
                                End If
                            Case "Res554"
                                If blnDnMand Then
                                    subItem = New ctrlListViewExtended.SubItem(strAdmin, strAdmin)
                                Else
                                    subItem = New ctrlListViewExtended.SubItem("", "")
                                End If
                            Case "Arc"
                                If blnArc Then
                                    subItem = New ctrlListViewExtended.SubItem(strAdmin, strAdmin)
                                Else
                                    subItem = New ctrlListViewExtended.SubItem("", "")
                                End If
                            Case "Opt"
                                If blnOpt Then
                                    subItem = New ctrlListViewExtended.SubItem(strAdmin, strAdmin)
                                Else
                                    subItem = New ctrlListViewExtended.SubItem("", "")
                                End If
                        End Select

                        'Determine colour of cell
                        Dim cellColor As Color? = Nothing
                        ' A row colour overrides any cell colour. Cells are compared only when
                        ' ColourRow gave none and both analyses hold the item.
                        If rowColour Is Nothing AndAlso itemITU IsNot Nothing AndAlso itemSC IsNot Nothing Then
                            cellColor = ColourCell(itemITU, itemSC, col.Name)
                        End If

                        ' Example with both analyses completed: an ITU item alone makes ColourRow
                        ' return yellow, so every cell of the row is yellow. With both items
                        ' present ColourRow returns Nothing, so each flag cell is coloured by
                        ' ColourCell while the beam, direction, group and frequency cells stay
                        ' plain.
                        If rowColour IsNot Nothing Then
                            subItem.backColor = rowColour
                        ElseIf cellColor IsNot Nothing Then
                            subItem.backColor = cellColor
                        End If

                        If subItem IsNot Nothing Then
                            lstSubItems.Add(subItem)
                        End If
                    Next

                    ' Each row gets a fresh, unprocessed ItemCache; PerformNetworkAnalysis
                    ' recognises rows by this Tag type and replaces it with a processed clone when
                    ' it finishes.
                    Dim objItem As ListViewItem = New ctrlListViewExtended.Item(Nothing, lstSubItems).ToItem(Me.lvData.Font)
                    objItem.Tag = New ItemCache
                    itemsCollection.Add(objItem)
                End If
            Next
        Next

        'Show View List
        Me.lvData.Items.Clear()
        If itemsCollection.Count > 0 Then
            ' Rows are added in one batch between BeginUpdate and EndUpdate so the list repaints
            ' once.
            Me.lvData.BeginUpdate()
            Me.lvData.Items.AddRange(itemsCollection.ToArray)
            Me.lvData.EndUpdate()

            'Swap panels
            Me.splitCompatibility.Panel2Collapsed = False
            Me.splitCompatibility.Panel1Collapsed = True
        Else
            Me.lblCompatibility.Text = "No affected group data found."

            ' With no rows there is nothing to refresh, so the refresh button is hidden along with
            ' the list.
            Me.btnCompatibilityRefresh.Visible = False

            'Swap panels
            Me.splitCompatibility.Panel1Collapsed = False
            Me.splitCompatibility.Panel2Collapsed = True
        End If
    End Sub

    ''' <summary>
    ''' Returns a notice reduced to the single beam and group whose GroupID matches, for use as the
    ''' home side of ap5.Run. The filing's Appendix 5 data is populated first under the given token,
    ''' the result is wrapped in a new cNoticeData, and then every other beam and every other group
    ''' of the matching beam are removed. Returns Nothing when Data has no notice or no group
    ''' carries the ID.
    ''' </summary>
    Private Function ConstructGroupNoticeData(intGroupID As Integer, ct As CancellationToken) As Coordination.Data.cNoticeData
        'Construct notice data
        Dim iNotice As FilingData.NoticeData = Me.Data.iNotice
        If iNotice IsNot Nothing Then
            iNotice.PopulateAppendix5Data(Nothing, ct)

            Dim iNoticeDataNew As New Coordination.Data.cNoticeData(iNotice)
            'Remove unnecessary groups
            Dim beamRemove As Coordination.Data.cBeamData = Nothing
            Dim groupRemove As Coordination.Data.cGroupData = Nothing

            For Each beam As Coordination.Data.cBeamData In iNoticeDataNew.Beams
                For Each group As Coordination.Data.cGroupData In beam.Groups
                    ' The search does not stop at a match, so if several groups share the ID the
                    ' last one found is kept.
                    If group.GroupID.HasValue AndAlso group.GroupID.Value = intGroupID Then
                        beamRemove = beam
                        groupRemove = group
                    End If
                Next
            Next

            If beamRemove Is Nothing Then Return Nothing

            ' Both removals walk the lists backwards so RemoveAt does not shift entries still to
            ' be visited. Example: beams A, B, C with the group in B: index 2 removes C, index 1
            ' keeps B, index 0 removes A, leaving only B.
            For i As Integer = iNoticeDataNew.Beams.Count - 1 To 0 Step -1
                If iNoticeDataNew.Beams(i) IsNot beamRemove Then
                    iNoticeDataNew.Beams.RemoveAt(i)
                End If
            Next
            For i As Integer = beamRemove.Groups.Count - 1 To 0 Step -1
                If beamRemove.Groups(i) IsNot groupRemove Then
                    beamRemove.Groups.RemoveAt(i)
                End If
            Next

            Return iNoticeDataNew
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Counts every notice of every network, including notices without a NoticeID that the analysis
    ''' loop skips, so progress advances per notice even past skipped ones. Example: networks with 3
    ''' and 1 notices give 4; at the third notice the shown progress is CInt(2 * 100 / 4) = 50.
    ''' </summary>
    Private Function CountNoticeData(notices As List(Of FilingData)) As Integer
        Dim count As Integer = 0
        For Each network As FilingData In notices
            For Each iNotice As FilingData.NoticeData In network.Notices
                count += 1
            Next
        Next
        Return count
    End Function

    ''' <summary>
    ''' Browse is enabled only for exactly one selected row, because tool_Click reads the group ID
    ''' from that single row.
    ''' </summary>
    Private Sub UpdateButtons()
        'Disable all buttons
        Me.toolBrowseData.Enabled = False

        'Determine appropriate states
        If Me.lvData.SelectedItems.Count = 1 Then
            'Enable browse to data if one entry selected
            Me.toolBrowseData.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Colours a whole row by which analyses found it and lowers State to match. With both analyses
    ''' completed: found by both gives no colour and B_SC_ITU; ITU only gives yellow and
    ''' D_notSC_ITU; SC only gives red and A_SC_notITU when a comment is required, or blue and
    ''' C_SCoptional_notITU when one is optional, otherwise no colour and no state change. If either
    ''' analysis is not completed no row is coloured and State is lowered to B_SC_ITU.
    ''' </summary>
    Private Function ColourRow(itemITU As IFIC_Processing.GroupLevelData.Item, itemSC As IFIC_Processing.GroupLevelData.Item) As Nullable(Of Color)
        If Me.analysisITU = IFIC_Processing.ItemTag.enumprocessState.Completed AndAlso Me.analysisSC = IFIC_Processing.ItemTag.enumprocessState.Completed Then
            If itemITU IsNot Nothing AndAlso itemSC IsNot Nothing Then
                ' A state already lower in enum order than the target is kept, so across all rows
                ' the lowest target wins regardless of the order rows are built in.
                If Me.State > IFIC_Processing.tabState.B_SC_ITU Then
                    Me.State = IFIC_Processing.tabState.B_SC_ITU
                End If
                Return Nothing
            ElseIf itemITU IsNot Nothing Then
                If Me.State > IFIC_Processing.tabState.D_notSC_ITU Then
                    Me.State = IFIC_Processing.tabState.D_notSC_ITU
                End If
                Return frmIFICProcessing.COLOUR_YELLOW
            ElseIf itemSC IsNot Nothing Then
                If itemSC.RequireComment Then
                    If Me.State > IFIC_Processing.tabState.A_SC_notITU Then
                        Me.State = IFIC_Processing.tabState.A_SC_notITU
                    End If
                    Return frmIFICProcessing.COLOUR_RED
                ElseIf itemSC.OptionalComment Then
                    If Me.State > IFIC_Processing.tabState.C_SCoptional_notITU Then
                        Me.State = IFIC_Processing.tabState.C_SCoptional_notITU
                    End If
                    Return frmIFICProcessing.COLOUR_BLUE
                End If
            End If
        Else
            If Me.State > IFIC_Processing.tabState.B_SC_ITU Then
                Me.State = IFIC_Processing.tabState.B_SC_ITU
            End If
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Compares one flag column between the ITU and SC items, called only when both exist and
    ''' ColourRow left the row uncoloured. For DT, Res554 and Arc a flag set only in ITU gives
    ''' yellow and only in SC gives red; for Opt, ITU only gives yellow and SC only gives blue.
    ''' Agreement, any other column, or an analysis not completed gives Nothing.
    ''' </summary>
    Private Function ColourCell(itemITU As IFIC_Processing.GroupLevelData.Item, itemSC As IFIC_Processing.GroupLevelData.Item, columnName As String) As Nullable(Of Color)
        If Me.analysisITU = IFIC_Processing.ItemTag.enumprocessState.Completed AndAlso Me.analysisSC = IFIC_Processing.ItemTag.enumprocessState.Completed Then
            Select Case columnName
                Case "DT"
                    Dim blnDT As Boolean = itemITU.code.HasFlag(IFIC_Processing.GroupLevelData.Item.flagsCode.DToverT)
                    Dim blnDTOpp As Boolean = itemSC.code.HasFlag(IFIC_Processing.GroupLevelData.Item.flagsCode.DToverT)
                    If blnDT Then
                        If blnDTOpp Then
                            Return Nothing
                        Else
                            'DT OPP not there
                            Return frmIFICProcessing.COLOUR_YELLOW
                        End If
                    Else
                        If blnDTOpp Then
                            'DT not there
                            Return frmIFICProcessing.COLOUR_RED
                        Else
                            Return Nothing
                        End If
                    End If
                Case "Res554"
                    ' Uses the same plain-Mandatory test as DisplayData, so the colour shows which
                    ' side put the admin name into the Res554 cell. Example: ITU Mandatory and SC
                    ' Mandatory plus DToverT gives yellow here, while the DT cell of the same row
                    ' is red.
                    Dim blnDnMand As Boolean = itemITU.code.HasFlag(IFIC_Processing.GroupLevelData.Item.flagsCode.Mandatory) AndAlso Not itemITU.code.HasFlag(IFIC_Processing.GroupLevelData.Item.flagsCode.Arc) AndAlso Not itemITU.code.HasFlag(IFIC_Processing.GroupLevelData.Item.flagsCode.DToverT)
                    Dim blnDnMandOpp As Boolean = itemSC.code.HasFlag(IFIC_Processing.GroupLevelData.Item.flagsCode.Mandatory) AndAlso Not itemSC.code.HasFlag(IFIC_Processing.GroupLevelData.Item.flagsCode.Arc) AndAlso Not itemSC.code.HasFlag(IFIC_Processing.GroupLevelData.Item.flagsCode.DToverT)
                    If blnDnMand Then
                        If blnDnMandOpp Then
                            Return Nothing
                        Else
                            'Only in ITU
                            Return frmIFICProcessing.COLOUR_YELLOW
                        End If
                    Else
                        If blnDnMandOpp Then
                            Return frmIFICProcessing.COLOUR_RED
                        Else
                            Return Nothing
                        End If
                    End If
                Case "Arc"
                    Dim blnArc As Boolean = itemITU.code.HasFlag(IFIC_Processing.GroupLevelData.Item.flagsCode.Arc)
                    Dim blnArcOpp As Boolean = itemSC.code.HasFlag(IFIC_Processing.GroupLevelData.Item.flagsCode.Arc)
                    If blnArc Then
                        If blnArcOpp Then
                            Return Nothing
                        Else
                            Return frmIFICProcessing.COLOUR_YELLOW
                        End If
                    Else
                        If blnArcOpp Then
                            Return frmIFICProcessing.COLOUR_RED
                        Else
                            Return Nothing
                        End If
                    End If
                Case "Opt"
                    Dim blnOpt As Boolean = itemITU.code.HasFlag(IFIC_Processing.GroupLevelData.Item.flagsCode.Opt)
                    Dim blnOptOpp As Boolean = itemSC.code.HasFlag(IFIC_Processing.GroupLevelData.Item.flagsCode.Opt)
                    If blnOpt Then
                        If blnOptOpp Then
                            Return Nothing
                        Else
                            Return frmIFICProcessing.COLOUR_YELLOW
                        End If
                    Else
                        If blnOptOpp Then
                            Return frmIFICProcessing.COLOUR_BLUE
                        Else
                            Return Nothing
                        End If
                    End If
            End Select

            Return Nothing
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Starts the network search for the double-clicked row. DoEvents lets the loading view paint
    ''' before PerformNetworkAnalysis begins the part it runs before its first Await.
    ''' </summary>
    Private Sub lvData_DoubleClick(sender As Object, e As EventArgs) Handles lvData.DoubleClick
        If Me.lvData.SelectedItems.Count = 1 Then
            Dim objItem As ListViewItem = Me.lvData.SelectedItems(0)
            If TypeOf objItem.Tag Is ItemCache Then
                'Update ui
                Me.ctrlResult.ShowLoading()
                Application.DoEvents()
                'Perform analysis
                PerformNetworkAnalysis(objItem)
            Else
                Me.ctrlResult.ShowNoData()
            End If
        Else
            'Update gui
            Me.ctrlResult.ShowNoItem()
        End If
    End Sub

    ''' <summary>
    ''' Any selection change cancels the running search, including one for the row just selected; a
    ''' processed row shows its cached notice list, an unprocessed one shows no data until it is
    ''' double-clicked.
    ''' </summary>
    Private Sub lvData_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvData.SelectedIndexChanged
        'One of the conditions have changed, cancel
        CancelRunningProcesses()

        If Me.lvData.SelectedItems.Count = 1 Then
            Dim objItem As ListViewItem = Me.lvData.SelectedItems(0)
            If TypeOf objItem.Tag Is ItemCache Then
                Dim objCache As ItemCache = DirectCast(objItem.Tag, ItemCache)
                If objCache.blnProcessed Then
                    Me.ctrlResult.UpdateData(objCache.iNotice, objCache.lstNoticeIndex, False)
                    ' Focus goes back to the group list after the results control has been
                    ' refilled.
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
    ''' One handler serves the whole toolbar and the sender type picks the action. The browse button
    ''' raises BrowseToInterfererData with the filing's network name and the group ID from the
    ''' selected row's third cell; the export split button's own click forwards to the text export;
    ''' the two menu items write the list to a new file and open it when hosted in a frmDock.
    ''' </summary>
    Private Sub tool_Click(sender As Object, e As EventArgs) Handles toolBrowseData.Click, toolExport.ButtonClick, toolExportCSV.Click, toolExportText.Click
        If TypeOf sender Is ToolStripButton Then
            If DirectCast(sender, ToolStripButton).Name = Me.toolBrowseData.Name Then
                If Me.lvData.SelectedItems.Count = 1 Then
                    Dim strGroupID As String = Me.lvData.SelectedItems(0).SubItems(2).Text
                    OnBrowseToInterfererData(New IFIC_Processing.InterfererDataEventArgs(Me.Data.iNotice.SatelliteNetworkName, CInt(strGroupID)))
                End If
            End If
        ElseIf TypeOf sender Is ToolStripSplitButton Then
            If DirectCast(sender, ToolStripSplitButton).Name = Me.toolExport.Name Then
                ' Passing the menu item as sender routes the call into the ToolStripMenuItem
                ' branch below; the empty EventArgs is never read.
                tool_Click(Me.toolExportText, Nothing)
            End If
        ElseIf TypeOf sender Is ToolStripMenuItem Then
            Select Case DirectCast(sender, ToolStripMenuItem).Name
                Case Me.toolExportText.Name
                    Dim file As IO.FileInfo = FileOperations.FileOperations.ConstructOutputFileName(Me.Provision.ToString & " Affected Groups", "txt", True, Nothing)
                    Using wFile As New IO.StreamWriter(file.FullName)
                        ' The text export separates fields with tabs, while the CSV export below
                        ' uses the current culture's list separator; the other ExportData
                        ' arguments are the same for both.
                        wFile.Write(Me.lvData.ExportData(True, False, vbTab, True))
                    End Using

                    If TypeOf Me.ParentForm Is frmDock Then
                        ' The written file is opened only when the parent form is a frmDock;
                        ' otherwise it is just left on disk.
                        Main.OpenLink(Me.ParentForm, file.FullName)
                    End If
                Case Me.toolExportCSV.Name
                    Dim file As IO.FileInfo = FileOperations.FileOperations.ConstructOutputFileName(Me.Provision.ToString & " Affected Groups", "csv", True, Nothing)
                    Using wFile As New IO.StreamWriter(file.FullName)
                        wFile.Write(Me.lvData.ExportData(True, False, Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator, True))
                    End Using

                    If TypeOf Me.ParentForm Is frmDock Then
                        Main.OpenLink(Me.ParentForm, file.FullName)
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Builds the detail view for one network in the results list. The clicked item's Tag gives a
    ''' NoticeIndex, either directly or from an earlier ItemCacheB; a RequestHomeData event asks the
    ''' host for that notice, and ap5b.Run is then called directly on this thread with e.iNotice as
    ''' the second notice, curItemCacheB collecting results through the ap5b handlers. The new view
    ''' is handed back through e.ctrl.
    ''' </summary>
    Private Sub ctrlResult_ListViewItemDoubleClick(sender As Object, e As ctrlResultByNetwork.ClickEventArgs) Handles ctrlResult.ListViewItemDoubleClick
        If Me.lvData.SelectedItems.Count = 1 Then
            If TypeOf e.objItem.Tag Is ctrlResultByNetwork.NoticeIndex OrElse TypeOf e.objItem.Tag Is ItemCacheB Then
                'Get information to retrieve result
                Dim objNoticeIndex As ctrlResultByNetwork.NoticeIndex = Nothing

                If TypeOf e.objItem.Tag Is ctrlResultByNetwork.NoticeIndex Then
                    objNoticeIndex = DirectCast(e.objItem.Tag, ctrlResultByNetwork.NoticeIndex)
                Else
                    objNoticeIndex = DirectCast(e.objItem.Tag, ItemCacheB).objNoticeIndex
                End If
                'Broadcast request for notice data
                Dim eventArgs As New IFIC_Processing.RequestHomeDataEventArgs(objNoticeIndex.Index, objNoticeIndex.NoticeID, Nothing)
                OnRequestHomeData(eventArgs)

                Dim iNotice As FilingData.NoticeData = eventArgs.Notice
                ' A Nothing notice after the event means the host supplied none, so only a message
                ' is shown in the side panel.
                If iNotice Is Nothing Then
                    'Notice is nothing 
                    Me.ctrlResult.ShowMessage_SidePanel("No victim notice data found.")
                Else
                    'Notice is found
                    Me.Cursor = Cursors.WaitCursor
                    Dim ctrl9_7_GroupLevelCause As New ctrl9_7_Results
                    ctrl9_7_GroupLevelCause.Category = "Victim vs Interferer Service"
                    AddHandler ctrl9_7_GroupLevelCause.ShowForm, AddressOf ctrlGenerated_ShowForm
                    ctrl9_7_GroupLevelCause.ShowLoading()
                    Application.DoEvents()
                    ' curItemCacheB must be set before Run, since every ap5b handler writes into
                    ' it through a With block.
                    curItemCacheB = New ItemCacheB(objNoticeIndex)
                    Me.ap5b.Run(New Coordination.Data.cNoticeData(iNotice), e.iNotice, Nothing, Nothing)

                    ' The clone gives the Tag its own dictionaries before the working cache is
                    ' released, so a later single click can show this result without rerunning
                    ' ap5b.
                    e.objItem.Tag = curItemCacheB.Clone
                    ctrl9_7_GroupLevelCause.UpdateData(curItemCacheB.dictC, curItemCacheB.dictCRes554, curItemCacheB.dictR, curItemCacheB.dictArc, curItemCacheB.dictOpt, curItemCacheB.dictFO)
                    curItemCacheB = Nothing

                    e.ctrl = ctrl9_7_GroupLevelCause

                    Me.Cursor = Cursors.Default
                End If
            Else
                Me.ctrlResult.ShowNoData_SidePanel()
            End If
        Else
            Me.ctrlResult.ShowNoItem_SidePanel()
        End If
    End Sub

    ''' <summary>
    ''' Shows a previously computed detail view without rerunning anything: an ItemCacheB Tag
    ''' rebuilds the view from its dictionaries, while a bare NoticeIndex means no detail has been
    ''' computed yet.
    ''' </summary>
    Private Sub ctrlResult_ListViewItemSingleClick(sender As Object, e As ctrlResultByNetwork.ClickEventArgs) Handles ctrlResult.ListViewItemSingleClick
        If Me.lvData.SelectedItems.Count = 1 Then
            If TypeOf e.objItem.Tag Is ctrlResultByNetwork.NoticeIndex Then
                Me.ctrlResult.ShowNoData_SidePanel()
            ElseIf TypeOf e.objItem.Tag Is ItemCacheB Then
                Dim objCache As ItemCacheB = DirectCast(e.objItem.Tag, ItemCacheB)
                If objCache IsNot Nothing Then
                    Dim ctrl9_7_GroupLevelCause As New ctrl9_7_Results
                    ctrl9_7_GroupLevelCause.Category = "Victim vs Interferer Service"
                    AddHandler ctrl9_7_GroupLevelCause.ShowForm, AddressOf ctrlGenerated_ShowForm
                    ctrl9_7_GroupLevelCause.UpdateData(objCache.dictC, objCache.dictCRes554, objCache.dictR, objCache.dictArc, objCache.dictOpt, objCache.dictFO)

                    e.ctrl = ctrl9_7_GroupLevelCause
                End If
            Else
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
    ''' Attached to the detail views created in the click handlers so their form requests reach the
    ''' host in the same way as those of ctrlResult.
    ''' </summary>
    Private Sub ctrlGenerated_ShowForm(sender As Object, e As IFIC_Processing.ShowFormEventArgs)
        OnShowForm(e)
    End Sub

    Private Sub ctrlResult_RequestHomeData(sender As Object, e As IFIC_Processing.RequestHomeDataEventArgs) Handles ctrlResult.RequestHomeData
        OnRequestHomeData(e)
    End Sub

    ''' <summary>
    ''' Engine for the group-level search; its result handlers below only record which notices were
    ''' hit, into curItemCache.
    ''' </summary>
    Private WithEvents ap5 As Coordination.Appendix5 = New Coordination.Appendix5
    ''' <summary>
    ''' Working cache of the row being analysed, set by PerformNetworkAnalysis before any ap5.Run
    ''' and cleared when the row is finished; the ap5 handlers write into it.
    ''' </summary>
    Private curItemCache As ItemCache
    ''' <summary>
    ''' Index into the host's network list of the network currently run against; stamped into every
    ''' recorded NoticeIndex so the notice can be found again, and -1 between runs.
    ''' </summary>
    Private curIndex As Integer = -1

    ''' <summary>
    ''' Progress reports arriving after cancellation has been requested are dropped so they do not
    ''' overwrite the results panel.
    ''' </summary>
    Private Sub ProgressChanged(sender As Object, e As Coordination.ProgressEventArgs)
        If Not Me.csCalculate.IsCancellationRequested Then
            Me.ctrlResult.ShowProgress(e.intPercent, e.strMessage)
        End If
    End Sub

    ''' <summary>
    ''' Records the notice behind a Case II result in curItemCache.lstNoticeIndex, once per notice
    ''' ID and network index. For causing or unspecified interference the notice is taken three
    ''' Parent steps above the interfering emission, for receiving two steps above the victim group;
    ''' results of another type, or a Nothing notice ID, are ignored.
    ''' </summary>
    Private Sub ap5_No9_7_AP8_CaseII(sender As Object, e As Coordination.Appendix5.AP8ResultEventArgs) Handles ap5.No9_7_AP8_CaseII
        If TypeOf e.Data Is Coordination.Appendix5.Data9_7 AndAlso TypeOf e.Result Is Coordination.Appendix8.ResultCaseII Then
            Dim iResult As Coordination.Appendix8.ResultCaseII = e.Result
            Dim passData As Coordination.Appendix5.Data9_7 = e.Data

            With curItemCache
                'Identify notice
                Select Case passData.blnType
                    Case Coordination.Appendix5.typInterference.typNone, Coordination.Appendix5.typInterference.typCausing
                        'Add to notice
                        Dim nullableNoticeID As Integer? = iResult.iEmiss.Parent.Parent.Parent.NoticeID
                        If nullableNoticeID IsNot Nothing AndAlso Not .lstNoticeIndex.Contains(New ctrlResultByNetwork.NoticeIndex(nullableNoticeID, curIndex)) Then
                            .lstNoticeIndex.Add(New ctrlResultByNetwork.NoticeIndex(nullableNoticeID, curIndex))
                        End If
                    Case Coordination.Appendix5.typInterference.typReceiving
                        'Add to notice
                        Dim nullableNoticeID As Integer? = iResult.vGroup.Parent.Parent.NoticeID
                        If nullableNoticeID IsNot Nothing AndAlso Not .lstNoticeIndex.Contains(New ctrlResultByNetwork.NoticeIndex(nullableNoticeID, curIndex)) Then
                            .lstNoticeIndex.Add(New ctrlResultByNetwork.NoticeIndex(nullableNoticeID, curIndex))
                        End If
                End Select
            End With
        End If
    End Sub

    ''' <summary>
    ''' Same recording as Case II with the sides swapped for the unspecified type: causing results
    ''' take the notice above the interfering emission, while receiving or unspecified ones take it
    ''' three Parent steps above the victim earth station.
    ''' </summary>
    Private Sub ap5_No9_7_AP8_Downlink(sender As Object, e As Coordination.Appendix5.AP8ResultEventArgs) Handles ap5.No9_7_AP8_Downlink
        If TypeOf e.Data Is Coordination.Appendix5.Data9_7 AndAlso TypeOf e.Result Is Coordination.Appendix8.ResultCaseI_Downlink Then
            Dim iResult As Coordination.Appendix8.ResultCaseI_Downlink = e.Result
            Dim passData As Coordination.Appendix5.Data9_7 = e.Data

            'Add to cache
            With curItemCache
                'Identify notice
                Select Case passData.blnType
                    Case Coordination.Appendix5.typInterference.typNone, Coordination.Appendix5.typInterference.typReceiving
                        'Add to notice
                        Dim nullableNoticeID As Integer? = iResult.vES.Parent.Parent.Parent.NoticeID
                        If nullableNoticeID IsNot Nothing AndAlso Not .lstNoticeIndex.Contains(New ctrlResultByNetwork.NoticeIndex(nullableNoticeID, curIndex)) Then
                            .lstNoticeIndex.Add(New ctrlResultByNetwork.NoticeIndex(nullableNoticeID, curIndex))
                        End If
                    Case Coordination.Appendix5.typInterference.typCausing
                        'Add to notice
                        Dim nullableNoticeID As Integer? = iResult.iEmiss.Parent.Parent.Parent.NoticeID
                        If nullableNoticeID IsNot Nothing AndAlso Not .lstNoticeIndex.Contains(New ctrlResultByNetwork.NoticeIndex(nullableNoticeID, curIndex)) Then
                            .lstNoticeIndex.Add(New ctrlResultByNetwork.NoticeIndex(nullableNoticeID, curIndex))
                        End If
                End Select
            End With
        End If
    End Sub

    ''' <summary>
    ''' Causing results take the notice three steps above the interfering emission; receiving or
    ''' unspecified ones take it two Parent steps above the victim group.
    ''' </summary>
    Private Sub ap5_No9_7_AP8_Uplink(sender As Object, e As Coordination.Appendix5.AP8ResultEventArgs) Handles ap5.No9_7_AP8_Uplink
        If TypeOf e.Data Is Coordination.Appendix5.Data9_7 AndAlso TypeOf e.Result Is Coordination.Appendix8.ResultCaseI_Uplink Then
            Dim iResult As Coordination.Appendix8.ResultCaseI_Uplink = e.Result
            Dim passData As Coordination.Appendix5.Data9_7 = e.Data

            'Add to cache
            With curItemCache
                'Identify notice
                Select Case passData.blnType
                    Case Coordination.Appendix5.typInterference.typCausing
                        'Add to notice
                        Dim nullableNoticeID As Integer? = iResult.iEmiss.Parent.Parent.Parent.NoticeID
                        If nullableNoticeID IsNot Nothing AndAlso Not .lstNoticeIndex.Contains(New ctrlResultByNetwork.NoticeIndex(nullableNoticeID, curIndex)) Then
                            .lstNoticeIndex.Add(New ctrlResultByNetwork.NoticeIndex(nullableNoticeID, curIndex))
                        End If
                    Case Coordination.Appendix5.typInterference.typNone, Coordination.Appendix5.typInterference.typReceiving
                        'Add to notice
                        Dim nullableNoticeID As Integer? = iResult.vGroup.Parent.Parent.NoticeID
                        If nullableNoticeID IsNot Nothing AndAlso Not .lstNoticeIndex.Contains(New ctrlResultByNetwork.NoticeIndex(nullableNoticeID, curIndex)) Then
                            .lstNoticeIndex.Add(New ctrlResultByNetwork.NoticeIndex(nullableNoticeID, curIndex))
                        End If
                End Select
            End With
        End If
    End Sub

    ''' <summary>
    ''' Arc results carry groups rather than emissions: causing takes the notice two steps above the
    ''' interfering group, receiving or unspecified two steps above the victim group.
    ''' </summary>
    Private Sub ap5_No9_7_Arc(sender As Object, e As Coordination.Appendix5.GroupResultEventArgs) Handles ap5.No9_7_Arc
        If TypeOf e.Data Is Coordination.Appendix5.Data9_7 Then
            Dim passData As Coordination.Appendix5.Data9_7 = e.Data

            'Add to cache
            With curItemCache
                'Identify notice
                Select Case passData.blnType
                    Case Coordination.Appendix5.typInterference.typCausing
                        Dim nullableNoticeID As Integer? = e.iGroup.Parent.Parent.NoticeID
                        If nullableNoticeID IsNot Nothing AndAlso Not .lstNoticeIndex.Contains(New ctrlResultByNetwork.NoticeIndex(nullableNoticeID, curIndex)) Then
                            .lstNoticeIndex.Add(New ctrlResultByNetwork.NoticeIndex(nullableNoticeID, curIndex))
                        End If
                    Case Coordination.Appendix5.typInterference.typNone, Coordination.Appendix5.typInterference.typReceiving
                        'Add to notice
                        Dim nullableNoticeID As Integer? = e.vGroup.Parent.Parent.NoticeID
                        If nullableNoticeID IsNot Nothing AndAlso Not .lstNoticeIndex.Contains(New ctrlResultByNetwork.NoticeIndex(nullableNoticeID, curIndex)) Then
                            .lstNoticeIndex.Add(New ctrlResultByNetwork.NoticeIndex(nullableNoticeID, curIndex))
                        End If
                End Select
            End With
        End If
    End Sub

    ''' <summary>
    ''' Handled exactly like the Arc results, with the same choice of side by interference type.
    ''' </summary>
    Private Sub ap5_No9_7_FO(sender As Object, e As Coordination.Appendix5.GroupResultEventArgs) Handles ap5.No9_7_FO
        If TypeOf e.Data Is Coordination.Appendix5.Data9_7 Then
            Dim passData As Coordination.Appendix5.Data9_7 = e.Data

            'Add to cache
            With curItemCache
                'Identify notice
                Select Case passData.blnType
                    Case Coordination.Appendix5.typInterference.typCausing
                        Dim nullableNoticeID As Integer? = e.iGroup.Parent.Parent.NoticeID
                        If nullableNoticeID IsNot Nothing AndAlso Not .lstNoticeIndex.Contains(New ctrlResultByNetwork.NoticeIndex(nullableNoticeID, curIndex)) Then
                            .lstNoticeIndex.Add(New ctrlResultByNetwork.NoticeIndex(nullableNoticeID, curIndex))
                        End If
                    Case Coordination.Appendix5.typInterference.typNone, Coordination.Appendix5.typInterference.typReceiving
                        'Add to notice
                        Dim nullableNoticeID As Integer? = e.vGroup.Parent.Parent.NoticeID
                        If nullableNoticeID IsNot Nothing AndAlso Not .lstNoticeIndex.Contains(New ctrlResultByNetwork.NoticeIndex(nullableNoticeID, curIndex)) Then
                            .lstNoticeIndex.Add(New ctrlResultByNetwork.NoticeIndex(nullableNoticeID, curIndex))
                        End If
                End Select
            End With
        End If
    End Sub

    ''' <summary>
    ''' Res554 results are recorded from the victim group's notice regardless of interference type,
    ''' without checking for a Data9_7 payload.
    ''' </summary>
    Private Sub ap5_No9_7_Res554(sender As Object, e As Coordination.Appendix5.Res554ResultEventArgs) Handles ap5.No9_7_Res554
        'Add to cache
        With curItemCache
            'Add to notice
            Dim nullableNoticeID As Integer? = e.vGroup.Parent.Parent.NoticeID
            If nullableNoticeID IsNot Nothing AndAlso Not .lstNoticeIndex.Contains(New ctrlResultByNetwork.NoticeIndex(nullableNoticeID, curIndex)) Then
                .lstNoticeIndex.Add(New ctrlResultByNetwork.NoticeIndex(nullableNoticeID, curIndex))
            End If
        End With
    End Sub

    ''' <summary>
    ''' Errors from both engines are passed on unchanged through this control's own ErrorOccurred
    ''' event, as are messages and warnings in the two handlers below.
    ''' </summary>
    Private Sub ap5_ErrorOccurred(sender As Object, e As Coordination.InterfaceDataEventArgs) Handles ap5.ErrorOccurred, ap5b.ErrorOccurred
        OnErrorOccurred(e)
    End Sub

    Private Sub ap5_MessageOccured(sender As Object, e As Coordination.InterfaceDataEventArgs) Handles ap5.MessageOccurred, ap5b.MessageOccurred
        OnMessageOccurred(e)
    End Sub

    Private Sub ap5_WarningOccured(sender As Object, e As Coordination.InterfaceDataEventArgs) Handles ap5.WarningOccurred, ap5b.WarningOccurred
        OnWarningOccurred(e)
    End Sub

    ''' <summary>
    ''' Engine for the per-network detail view, run synchronously from the results list; its
    ''' handlers fill curItemCacheB by service-class category.
    ''' </summary>
    Private WithEvents ap5b As Coordination.Appendix5 = New Coordination.Appendix5

    Private curItemCacheB As ItemCacheB

    ''' <summary>
    ''' Files a Case II result under every pairing of a victim service class with an interferer
    ''' service class, keyed as their converter strings joined by vs. Causing results go to dictC
    ''' and receiving ones to dictR, or either to dictOpt when optional. Frequencies are merged into
    ''' the uplink or downlink set by the direction of the victim group's beam. Example: victim
    ''' classes A and B with interferer class C give categories A vs. C and B vs. C.
    ''' </summary>
    Private Sub ap5b_No9_7_AP8_CaseII(sender As Object, e As Coordination.Appendix5.AP8ResultEventArgs) Handles ap5b.No9_7_AP8_CaseII
        If TypeOf e.Data Is Coordination.Appendix5.Data9_7 AndAlso TypeOf e.Result Is Coordination.Appendix8.ResultCaseII Then
            Dim iResult As Coordination.Appendix8.ResultCaseII = e.Result
            Dim passData As Coordination.Appendix5.Data9_7 = e.Data

            'Add to cache
            With curItemCacheB
                'Find/Create dictionary group
                For Each c1 As FilingData.ServiceClassData.typClass In passData.vServiceClasses
                    For Each c2 As FilingData.ServiceClassData.typClass In passData.iServiceClasses
                        Dim strC1 As String = System.ComponentModel.TypeDescriptor.GetConverter(GetType(FilingData.ServiceClassData.typClass)).ConvertToString(c1)
                        Dim strC2 As String = System.ComponentModel.TypeDescriptor.GetConverter(GetType(FilingData.ServiceClassData.typClass)).ConvertToString(c2)
                        Dim strCategory As String = strC1 & " vs. " & strC2
                        Select Case passData.blnType
                            Case Coordination.Appendix5.typInterference.typCausing
                                Dim dictData As ctrlAppendix8ResultByCategory.Appendix8ResultData
                                If passData.blnOptional Then
                                    'Add to Opt
                                    If Not .dictOpt.ContainsKey(strCategory) Then
                                        .dictOpt.Add(strCategory, New ctrlAppendix8ResultByCategory.Appendix8ResultData(New Frequencies, New Frequencies, Nothing))
                                    End If
                                    dictData = .dictOpt(strCategory)
                                Else
                                    If Not .dictC.ContainsKey(strCategory) Then
                                        .dictC.Add(strCategory, New ctrlAppendix8ResultByCategory.Appendix8ResultData(New Frequencies, New Frequencies, Nothing))
                                    End If
                                    dictData = .dictC(strCategory)
                                End If
                                'Update result
                                If dictData.result Is Nothing Then
                                    dictData.result = iResult
                                Else
                                    ' Replacement needs a strictly larger DeltaToverT: results of
                                    ' 6 then 4 keep 6, results of 4 then 6 end with 6, and a tie
                                    ' keeps the first one.
                                    If dictData.result.DeltaToverT < iResult.DeltaToverT Then
                                        dictData.result = iResult
                                    End If
                                End If
                                'Add frequency range
                                Select Case iResult.vGroup.Parent.Direction
                                    Case FilingData.BeamData.typEmissionDirection.Uplink
                                        dictData.freqUp = dictData.freqUp.Union(passData.freq)
                                    Case FilingData.BeamData.typEmissionDirection.Downlink
                                        dictData.freqDn = dictData.freqDn.Union(passData.freq)
                                End Select

                            Case Coordination.Appendix5.typInterference.typReceiving
                                If Not passData.blnOptional AndAlso Not .dictR.ContainsKey(strCategory) Then
                                    .dictR.Add(strCategory, New ctrlAppendix8ResultByCategory.Appendix8ResultData(New Frequencies, New Frequencies, Nothing))
                                End If
                                Dim dictData As ctrlAppendix8ResultByCategory.Appendix8ResultData
                                If passData.blnOptional Then
                                    'Add to Opt
                                    If Not .dictOpt.ContainsKey(strCategory) Then
                                        .dictOpt.Add(strCategory, New ctrlAppendix8ResultByCategory.Appendix8ResultData(New Frequencies, New Frequencies, Nothing))
                                    End If
                                    dictData = .dictOpt(strCategory)
                                Else
                                    If Not .dictR.ContainsKey(strCategory) Then
                                        .dictR.Add(strCategory, New ctrlAppendix8ResultByCategory.Appendix8ResultData(New Frequencies, New Frequencies, Nothing))
                                    End If
                                    dictData = .dictR(strCategory)
                                End If
                                'Update result
                                If dictData.result Is Nothing Then
                                    dictData.result = iResult
                                Else
                                    If dictData.result.DeltaToverT < iResult.DeltaToverT Then
                                        dictData.result = iResult
                                    End If
                                End If
                                'Add frequency range
                                Select Case iResult.vGroup.Parent.Direction
                                    Case FilingData.BeamData.typEmissionDirection.Uplink
                                        dictData.freqUp = dictData.freqUp.Union(passData.freq)
                                    Case FilingData.BeamData.typEmissionDirection.Downlink
                                        dictData.freqDn = dictData.freqDn.Union(passData.freq)
                                End Select
                        End Select
                    Next
                Next
            End With
        End If
    End Sub

    ''' <summary>
    ''' Differs from Case II in two ways: optional results go to dictOpt only when the provision is
    ''' not No9_41, otherwise into dictC or dictR like the others, and the frequencies always go
    ''' into the downlink set.
    ''' </summary>
    Private Sub ap5b_No9_7_AP8_Downlink(sender As Object, e As Coordination.Appendix5.AP8ResultEventArgs) Handles ap5b.No9_7_AP8_Downlink
        If TypeOf e.Data Is Coordination.Appendix5.Data9_7 AndAlso TypeOf e.Result Is Coordination.Appendix8.ResultCaseI_Downlink Then
            Dim iResult As Coordination.Appendix8.ResultCaseI_Downlink = e.Result
            Dim passData As Coordination.Appendix5.Data9_7 = e.Data

            'Add to cache
            With curItemCacheB
                'Find/Create dictionary group
                For Each c1 As FilingData.ServiceClassData.typClass In passData.vServiceClasses
                    For Each c2 As FilingData.ServiceClassData.typClass In passData.iServiceClasses
                        Dim strC1 As String = System.ComponentModel.TypeDescriptor.GetConverter(GetType(FilingData.ServiceClassData.typClass)).ConvertToString(c1)
                        Dim strC2 As String = System.ComponentModel.TypeDescriptor.GetConverter(GetType(FilingData.ServiceClassData.typClass)).ConvertToString(c2)
                        Dim strCategory As String = strC1 & " vs. " & strC2
                        Select Case passData.blnType
                            Case Coordination.Appendix5.typInterference.typCausing
                                Dim dictData As ctrlAppendix8ResultByCategory.Appendix8ResultData
                                If passData.blnOptional AndAlso Me.Provision.Data <> Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_41 Then
                                    If Not .dictOpt.ContainsKey(strCategory) Then
                                        .dictOpt.Add(strCategory, New ctrlAppendix8ResultByCategory.Appendix8ResultData(New Frequencies, New Frequencies, Nothing))
                                    End If
                                    dictData = .dictOpt(strCategory)
                                Else
                                    If Not .dictC.ContainsKey(strCategory) Then
                                        .dictC.Add(strCategory, New ctrlAppendix8ResultByCategory.Appendix8ResultData(New Frequencies, New Frequencies, Nothing))
                                    End If
                                    dictData = .dictC(strCategory)
                                End If
                                'Update result
                                If dictData.result Is Nothing Then
                                    dictData.result = iResult
                                Else
                                    If dictData.result.DeltaToverT < iResult.DeltaToverT Then
                                        dictData.result = iResult
                                    End If
                                End If
                                'Add frequency range
                                dictData.freqDn = dictData.freqDn.Union(passData.freq)

                            Case Coordination.Appendix5.typInterference.typReceiving
                                Dim dictData As ctrlAppendix8ResultByCategory.Appendix8ResultData
                                If passData.blnOptional AndAlso Me.Provision.Data <> Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_41 Then
                                    If Not .dictOpt.ContainsKey(strCategory) Then
                                        .dictOpt.Add(strCategory, New ctrlAppendix8ResultByCategory.Appendix8ResultData(New Frequencies, New Frequencies, Nothing))
                                    End If
                                    dictData = .dictOpt(strCategory)
                                Else
                                    If Not .dictR.ContainsKey(strCategory) Then
                                        .dictR.Add(strCategory, New ctrlAppendix8ResultByCategory.Appendix8ResultData(New Frequencies, New Frequencies, Nothing))
                                    End If
                                    dictData = .dictR(strCategory)
                                End If
                                'Update result
                                If dictData.result Is Nothing Then
                                    dictData.result = iResult
                                Else
                                    If dictData.result.DeltaToverT < iResult.DeltaToverT Then
                                        dictData.result = iResult
                                    End If
                                End If
                                'Add frequency range
                                dictData.freqDn = dictData.freqDn.Union(passData.freq)

                        End Select
                    Next
                Next
            End With
        End If
    End Sub

    ''' <summary>
    ''' Mirror of the downlink handler with frequencies always merged into the uplink set; the same
    ''' No9_41 rule decides whether optional results get their own table.
    ''' </summary>
    Private Sub ap5b_No9_7_AP8_Uplink(sender As Object, e As Coordination.Appendix5.AP8ResultEventArgs) Handles ap5b.No9_7_AP8_Uplink
        If TypeOf e.Data Is Coordination.Appendix5.Data9_7 AndAlso TypeOf e.Result Is Coordination.Appendix8.ResultCaseI_Uplink Then
            Dim iResult As Coordination.Appendix8.ResultCaseI_Uplink = e.Result
            Dim passData As Coordination.Appendix5.Data9_7 = e.Data

            'Add to cache
            With curItemCacheB
                'Find/Create dictionary group
                For Each c1 As FilingData.ServiceClassData.typClass In passData.vServiceClasses
                    For Each c2 As FilingData.ServiceClassData.typClass In passData.iServiceClasses
                        Dim strC1 As String = System.ComponentModel.TypeDescriptor.GetConverter(GetType(FilingData.ServiceClassData.typClass)).ConvertToString(c1)
                        Dim strC2 As String = System.ComponentModel.TypeDescriptor.GetConverter(GetType(FilingData.ServiceClassData.typClass)).ConvertToString(c2)
                        Dim strCategory As String = strC1 & " vs. " & strC2
                        Select Case passData.blnType
                            Case Coordination.Appendix5.typInterference.typCausing
                                Dim dictData As ctrlAppendix8ResultByCategory.Appendix8ResultData
                                If passData.blnOptional AndAlso Me.Provision.Data <> Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_41 Then
                                    If Not .dictOpt.ContainsKey(strCategory) Then
                                        .dictOpt.Add(strCategory, New ctrlAppendix8ResultByCategory.Appendix8ResultData(New Frequencies, New Frequencies, Nothing))
                                    End If
                                    dictData = .dictOpt(strCategory)
                                Else
                                    If Not .dictC.ContainsKey(strCategory) Then
                                        .dictC.Add(strCategory, New ctrlAppendix8ResultByCategory.Appendix8ResultData(New Frequencies, New Frequencies, Nothing))
                                    End If
                                    dictData = .dictC(strCategory)
                                End If
                                'Update result
                                If dictData.result Is Nothing Then
                                    dictData.result = iResult
                                Else
                                    If dictData.result.DeltaToverT < iResult.DeltaToverT Then
                                        dictData.result = iResult
                                    End If
                                End If
                                'Add frequency range
                                dictData.freqUp = dictData.freqUp.Union(passData.freq)

                            Case Coordination.Appendix5.typInterference.typReceiving
                                Dim dictData As ctrlAppendix8ResultByCategory.Appendix8ResultData
                                If passData.blnOptional AndAlso Me.Provision.Data <> Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_41 Then
                                    If Not .dictOpt.ContainsKey(strCategory) Then
                                        .dictOpt.Add(strCategory, New ctrlAppendix8ResultByCategory.Appendix8ResultData(New Frequencies, New Frequencies, Nothing))
                                    End If
                                    dictData = .dictOpt(strCategory)
                                Else
                                    If Not .dictR.ContainsKey(strCategory) Then
                                        .dictR.Add(strCategory, New ctrlAppendix8ResultByCategory.Appendix8ResultData(New Frequencies, New Frequencies, Nothing))
                                    End If
                                    dictData = .dictR(strCategory)
                                End If
                                'Update result
                                If dictData.result Is Nothing Then
                                    dictData.result = iResult
                                Else
                                    If dictData.result.DeltaToverT < iResult.DeltaToverT Then
                                        dictData.result = iResult
                                    End If
                                End If
                                'Add frequency range
                                dictData.freqUp = dictData.freqUp.Union(passData.freq)

                        End Select
                    Next
                Next
            End With
        End If
    End Sub

    ''' <summary>
    ''' Arc results carry no value to compare, so each category only accumulates frequencies, split
    ''' by the direction of the victim group's beam, and every interference type lands in dictArc.
    ''' </summary>
    Private Sub ap5b_No9_7_Arc(sender As Object, e As Coordination.Appendix5.GroupResultEventArgs) Handles ap5b.No9_7_Arc
        If TypeOf e.Data Is Coordination.Appendix5.Data9_7 Then
            Dim passData As Coordination.Appendix5.Data9_7 = e.Data

            'Add to cache
            With curItemCacheB
                'Find/Create dictionary group
                For Each c1 As FilingData.ServiceClassData.typClass In passData.vServiceClasses
                    For Each c2 As FilingData.ServiceClassData.typClass In passData.iServiceClasses
                        Dim strC1 As String = System.ComponentModel.TypeDescriptor.GetConverter(GetType(FilingData.ServiceClassData.typClass)).ConvertToString(c1)
                        Dim strC2 As String = System.ComponentModel.TypeDescriptor.GetConverter(GetType(FilingData.ServiceClassData.typClass)).ConvertToString(c2)
                        Dim strCategory As String = strC1 & " vs. " & strC2
                        If Not .dictArc.ContainsKey(strCategory) Then
                            .dictArc.Add(strCategory, New ctrlFreqResultByCategory.FreqResultData(New Frequencies, New Frequencies))
                        End If
                        Dim dictData As ctrlFreqResultByCategory.FreqResultData = .dictArc(strCategory)
                        'Add frequency range
                        Select Case e.vGroup.Parent.Direction
                            Case FilingData.BeamData.typEmissionDirection.Uplink
                                dictData.freqUp = dictData.freqUp.Union(passData.freq)
                            Case FilingData.BeamData.typEmissionDirection.Downlink
                                dictData.freqDn = dictData.freqDn.Union(passData.freq)
                        End Select
                    Next
                Next
            End With
        End If
    End Sub

    ''' <summary>
    ''' Same as the Arc handler, but the frequencies are collected into dictFO.
    ''' </summary>
    Private Sub ap5b_No9_7_FO(sender As Object, e As Coordination.Appendix5.GroupResultEventArgs) Handles ap5b.No9_7_FO
        If TypeOf e.Data Is Coordination.Appendix5.Data9_7 Then
            Dim passData As Coordination.Appendix5.Data9_7 = e.Data

            'Add to cache
            With curItemCacheB
                'Find/Create dictionary group
                For Each c1 As FilingData.ServiceClassData.typClass In passData.vServiceClasses
                    For Each c2 As FilingData.ServiceClassData.typClass In passData.iServiceClasses
                        Dim strC1 As String = System.ComponentModel.TypeDescriptor.GetConverter(GetType(FilingData.ServiceClassData.typClass)).ConvertToString(c1)
                        Dim strC2 As String = System.ComponentModel.TypeDescriptor.GetConverter(GetType(FilingData.ServiceClassData.typClass)).ConvertToString(c2)
                        Dim strCategory As String = strC1 & " vs. " & strC2
                        If Not .dictFO.ContainsKey(strCategory) Then
                            .dictFO.Add(strCategory, New ctrlFreqResultByCategory.FreqResultData(New Frequencies, New Frequencies))
                        End If
                        Dim dictData As ctrlFreqResultByCategory.FreqResultData = .dictFO(strCategory)
                        'Add frequency range
                        Select Case e.vGroup.Parent.Direction
                            Case FilingData.BeamData.typEmissionDirection.Uplink
                                dictData.freqUp = dictData.freqUp.Union(passData.freq)
                            Case FilingData.BeamData.typEmissionDirection.Downlink
                                dictData.freqDn = dictData.freqDn.Union(passData.freq)
                        End Select
                    Next
                Next
            End With
        End If
    End Sub

    ''' <summary>
    ''' Collects Res554 results per category in dictCRes554, keeping the one with the smallest Delta
    ''' from its limit. A new category starts with the incoming result, so on first insert both
    ''' values are equal and nothing is replaced. Example: stored Delta 2.5 and incoming -1.0 gives
    ''' a replacement, while an incoming 3.0 is ignored.
    ''' </summary>
    Private Sub ap5b_No9_7_Res554(sender As Object, e As Coordination.Appendix5.Res554ResultEventArgs) Handles ap5b.No9_7_Res554
        'Add to cache
        With curItemCacheB
            'Find/Create dictionary group
            For Each c1 As FilingData.ServiceClassData.typClass In e.Data.vServiceClasses
                For Each c2 As FilingData.ServiceClassData.typClass In e.Data.iServiceClasses
                    Dim strC1 As String = System.ComponentModel.TypeDescriptor.GetConverter(GetType(FilingData.ServiceClassData.typClass)).ConvertToString(c1)
                    Dim strC2 As String = System.ComponentModel.TypeDescriptor.GetConverter(GetType(FilingData.ServiceClassData.typClass)).ConvertToString(c2)
                    Dim strCategory As String = strC1 & " vs. " & strC2
                    If Not .dictCRes554.ContainsKey(strCategory) Then
                        .dictCRes554.Add(strCategory, New ctrlRes554ResultByCategory.Res554ResultData(New Frequencies, New Frequencies, e.DataRes554))
                    End If
                    Dim dictData As ctrlRes554ResultByCategory.Res554ResultData = .dictCRes554(strCategory)
                    'Update result if higher priority
                    Dim existingValue As Double = dictData.result.Limit.Delta(dictData.result.vGroup, dictData.result.iEmiss.Parent, dictData.result.Result)
                    Dim newValue As Double = e.DataRes554.Limit.Delta(e.DataRes554.vGroup, e.DataRes554.iEmiss.Parent, e.DataRes554.Result)
                    If newValue < existingValue Then
                        dictData.result = e.DataRes554
                    End If
                    'Add frequency range
                    Select Case e.vGroup.Parent.Direction
                        Case FilingData.BeamData.typEmissionDirection.Uplink
                            dictData.freqUp = dictData.freqUp.Union(e.Data.freq)
                        Case FilingData.BeamData.typEmissionDirection.Downlink
                            dictData.freqDn = dictData.freqDn.Union(e.Data.freq)
                    End Select
                Next
            Next
        End With
    End Sub

    ''' <summary>
    ''' Per-row cache kept in lvData's Tag: the trimmed group notice, the notices found against it,
    ''' and whether the search finished; only blnProcessed True lets the selection handler show the
    ''' list.
    ''' </summary>
    <Serializable>
    Public Class ItemCache
        Public iNotice As Coordination.Data.cNoticeData
        Public lstNoticeIndex As New List(Of ctrlResultByNetwork.NoticeIndex)
        Public blnProcessed As Boolean = False

        ''' <summary>
        ''' iNotice is assigned as is while each NoticeIndex is cloned into a new list, so later
        ''' edits to the original list do not reach the copy.
        ''' </summary>
        Public Function Clone() As ItemCache
            Dim obj As New ItemCache
            With obj
                .iNotice = Me.iNotice
                If Me.lstNoticeIndex IsNot Nothing Then
                    For Each i As ctrlResultByNetwork.NoticeIndex In Me.lstNoticeIndex
                        .lstNoticeIndex.Add(i.Clone)
                    Next
                End If
                .blnProcessed = Me.blnProcessed
            End With

            Return obj
        End Function
    End Class

    ''' <summary>
    ''' Per-network detail cache stored in the results list item's Tag; the six tables hold causing,
    ''' Res554, receiving, arc, optional and FO results, in the order ctrl9_7_Results.UpdateData
    ''' takes them.
    ''' </summary>
    <Serializable>
    Public Class ItemCacheB
        Public dictC As New Dictionary(Of String, ctrlAppendix8ResultByCategory.Appendix8ResultData)
        Public dictCRes554 As New Dictionary(Of String, ctrlRes554ResultByCategory.Res554ResultData)
        Public dictR As New Dictionary(Of String, ctrlAppendix8ResultByCategory.Appendix8ResultData)
        Public dictArc As New Dictionary(Of String, ctrlFreqResultByCategory.FreqResultData)
        Public dictOpt As New Dictionary(Of String, ctrlAppendix8ResultByCategory.Appendix8ResultData)
        Public dictFO As New Dictionary(Of String, ctrlFreqResultByCategory.FreqResultData)
        Public objNoticeIndex As ctrlResultByNetwork.NoticeIndex

        Public Sub New(_objNoticeIndex As ctrlResultByNetwork.NoticeIndex)
            objNoticeIndex = _objNoticeIndex
        End Sub

        ''' <summary>
        ''' New dictionaries are built from the current ones, so adding or removing categories later
        ''' does not affect the copy, but the value entries are not cloned one by one.
        ''' </summary>
        Public Function Clone() As ItemCacheB
            Dim obj As New ItemCacheB(Me.objNoticeIndex.Clone)
            With obj
                .dictC = New Dictionary(Of String, ctrlAppendix8ResultByCategory.Appendix8ResultData)(Me.dictC)
                .dictCRes554 = New Dictionary(Of String, ctrlRes554ResultByCategory.Res554ResultData)(Me.dictCRes554)
                .dictR = New Dictionary(Of String, ctrlAppendix8ResultByCategory.Appendix8ResultData)(Me.dictR)
                .dictArc = New Dictionary(Of String, ctrlFreqResultByCategory.FreqResultData)(Me.dictArc)
                .dictOpt = New Dictionary(Of String, ctrlAppendix8ResultByCategory.Appendix8ResultData)(Me.dictOpt)
                .dictFO = New Dictionary(Of String, ctrlFreqResultByCategory.FreqResultData)(Me.dictFO)
            End With
            Return obj
        End Function
    End Class

    ''' <summary>
    ''' Set only while a network search is running; PerformNetworkAnalysis uses it as its busy flag
    ''' and clears it in Finally.
    ''' </summary>
    Private csCalculate As CancellationTokenSource = Nothing
    ''' <summary>
    ''' Latest row requested while a search was running; it replaces any earlier queued row and is
    ''' started from Finally when the current search ends.
    ''' </summary>
    Private objQueuePerformNetworkAnalysis As ListViewItem = Nothing
    ''' <summary>
    ''' Row of the search in progress; a repeated request for that same row is queued without
    ''' cancelling the running search.
    ''' </summary>
    Private objPerformNetworkAnalysis As ListViewItem = Nothing

    ''' <summary>
    ''' Runs the group-level search for one row: trims the filing to the row's group, asks the host
    ''' for all networks, and for each notice with an ID populates its Appendix 5 data and runs ap5
    ''' against the trimmed notice, doing the work on the thread pool and showing progress between
    ''' steps. One search runs at a time; a request while busy is queued and cancels the current
    ''' search unless it is for the same row.
    ''' </summary>
    Private Async Sub PerformNetworkAnalysis(objItem As ListViewItem)
        Dim objProgress As Progress(Of Coordination.ProgressEventArgs) = Nothing
        If csCalculate IsNot Nothing Then
            'There is an on-going analysis, queue new analysis request
            objQueuePerformNetworkAnalysis = objItem
            ' Example: while a search for row 1 runs, double-clicking row 2 queues row 2 and
            ' cancels row 1; double-clicking row 1 again instead queues it without cancelling, so
            ' it runs a second time after the first finishes.
            If objItem IsNot objPerformNetworkAnalysis Then
                'cancel existing analysis
                csCalculate.Cancel()
            End If
            Exit Sub
        Else
            objQueuePerformNetworkAnalysis = Nothing
            'Reset all flags
            objPerformNetworkAnalysis = objItem
            objProgress = New Progress(Of Coordination.ProgressEventArgs)
            AddHandler objProgress.ProgressChanged, AddressOf ProgressChanged
            csCalculate = New CancellationTokenSource
            Me.ctrlResult.ShowLoading(csCalculate)
        End If

        Try
            '1. Generate notice data
            Dim intGroupID As Integer
            ' The group ID is read from the third cell, as in tool_Click; a row whose cell does
            ' not parse or whose Tag is not an ItemCache is skipped without touching its cache.
            If Integer.TryParse(objItem.SubItems(2).Text, intGroupID) AndAlso TypeOf objItem.Tag Is ItemCache Then 'Group ID
                Me.ctrlResult.ShowProgress(0, "Retrieving data for group " & intGroupID)
                ' The row's own cache object is worked on directly, and the ap5 handlers append to
                ' it while Run executes.
                curItemCache = objItem.Tag

                Dim taskNotice As Task(Of Coordination.Data.cNoticeData) = Task.Run(Function()
                                                                                        Return ConstructGroupNoticeData(intGroupID, csCalculate.Token)
                                                                                    End Function)
                Await taskNotice
                ' A Nothing notice, from no filing notice or no matching group, skips the search,
                ' but the row is still marked processed with an empty notice list.
                curItemCache.iNotice = taskNotice.Result

                If curItemCache.iNotice IsNot Nothing Then
                    'Perform Appendix 5 analysis

                    'Step 1. Retrieve all networks
                    Dim networks As New List(Of FilingData)
                    Dim eventArgs As New IFIC_Processing.RequestAllHomeDataEventArgs(networks)
                    ' The host fills lstNetworks in its handler; the index i into this list is
                    ' what curIndex and every recorded NoticeIndex refer to.
                    OnRequestAllHomeData(eventArgs)
                    networks = eventArgs.lstNetworks

                    'Reset counter
                    Dim count As Integer = 0
                    Dim countMax As Integer = CountNoticeData(networks)

                    'Step 2. Perform appendix 5 analysis
                    For i As Integer = 0 To networks.Count - 1
                        For Each iNoticeB As FilingData.NoticeData In networks(i).Notices
                            If iNoticeB.NoticeID IsNot Nothing Then
                                ' Set before each run so the ap5 handlers stamp their hits with
                                ' the network being analysed.
                                curIndex = i
                                Me.ctrlResult.ShowProgress(CInt(count * 100 / countMax), "Retrieving data for " & iNoticeB.ToString)
                                ' Both the data population and the analysis run on the thread pool
                                ' with the shared token, so a cancellation observed by the called
                                ' code surfaces here as OperationCanceledException.
                                Await Task.Run(Function() iNoticeB.PopulateAppendix5Data(Nothing, csCalculate.Token))

                                Me.ctrlResult.ShowProgress(CInt(count * 100 / countMax), "Performing Appendix 5 Analysis (vs. " & iNoticeB.ToString & ")")

                                Await Task.Run(Function() ap5.Run(New Coordination.Data.cNoticeData(iNoticeB), curItemCache.iNotice, Nothing, csCalculate.Token))
                            End If

                            'Add to count
                            count += 1
                        Next
                    Next
                End If

                ' A clone of the filled cache goes into the Tag, the working cache and curIndex
                ' are reset, and the selection handler then shows the result if this row is still
                ' selected.
                curItemCache.blnProcessed = True
                objItem.Tag = curItemCache.Clone
                curItemCache = Nothing
                curIndex = -1

                Me.lvData_SelectedIndexChanged(Nothing, Nothing)
            End If
        Catch ex As OperationCanceledException
            ' A cancelled search leaves the row unprocessed; the panel is reset only if that row
            ' is still the single selection, so a newly selected row's view is not overwritten.
            If lvData.SelectedItems.Count = 1 AndAlso lvData.SelectedItems(0) Is objItem Then
                Me.ctrlResult.ShowNoData()
            End If
        Finally
            ' Detaches the progress handler added when this search started.
            RemoveHandler objProgress.ProgressChanged, AddressOf Me.ProgressChanged

            ' The source is disposed and cleared before any queued search is started, so that call
            ' finds the control idle and begins a fresh search with a new source.
            If csCalculate IsNot Nothing Then
                csCalculate.Dispose()
                csCalculate = Nothing
            End If

            If objQueuePerformNetworkAnalysis IsNot Nothing Then
                PerformNetworkAnalysis(objQueuePerformNetworkAnalysis)
            End If
        End Try
    End Sub
End Class
