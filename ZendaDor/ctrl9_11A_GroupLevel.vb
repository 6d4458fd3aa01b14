' Shows the groups affected under one Appendix 5 coordination provision for a home filing, merging
' the ITU-side and SC-side group-level results into one list whose rows are coloured by which
' sides report them. Initialize must run first: it switches on the chosen provision in two
' Appendix5 analysers, loads both result sets, builds the columns and fills the list.
' Double-clicking a row runs an asynchronous analysis of that group against every notice the host
' supplies through RequestAllHomeData. Hits are collected into an ItemCache stored on the row's
' Tag; only one run is active at a time, and a newer request cancels it and is started from the
' Finally block. Double-clicking a result in the by-network control runs the second analyser
' synchronously and gathers frequencies per service class into an ItemCacheB. The host is reached
' only through the raised events, including State, which row colouring only ever lowers.
Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Threading

''' <summary>
''' Appendix 5: No. 9.11A Group Level Compatibility Analysis
''' </summary>
Public Class ctrl9_11A_GroupLevel : Implements IFIC_Processing.CoordinationRequirements
    ''' <summary>
    ''' Starts as No. 9.11A and is replaced in Initialize with the provision passed in; its ToString
    ''' also prefixes the export file names.
    ''' </summary>
    Public Provision As New Coordination.Space_Coordination_Provision(Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_11A)
    ''' <summary>
    ''' Source item for the tab; Initialize reads its process states, ITU and SC group data and home
    ''' notice from it, so it must be set before DisplayData or any analysis runs.
    ''' </summary>
    Public Data As IFIC_Processing.ItemTag


    Private _Admin As String
    ''' <summary>
    ''' Gets or sets the owner's administration.
    ''' </summary>
    Public Property Admin() As String Implements IFIC_Processing.CoordinationRequirements.Admin
        Get
            Return Me._Admin
        End Get
        Set(ByVal value As String)
            Me._Admin = value
        End Set
    End Property

    Private _NetworkOrganisation As String
    ''' <summary>
    ''' Gets or sets the owner's network or organisation.
    ''' </summary>
    Public Property NetworkOrganisation() As String Implements IFIC_Processing.CoordinationRequirements.NetworkOrganisation
        Get
            Return Me._NetworkOrganisation
        End Get
        Set(ByVal value As String)
            Me._NetworkOrganisation = value
        End Set
    End Property

    ''' <summary>
    ''' Starts at E_NoData; ColourRow only ever assigns a smaller value, so once the list is filled
    ''' it holds the lowest state any row produced.
    ''' </summary>
    Private _state As IFIC_Processing.tabState = IFIC_Processing.tabState.E_NoData
    ''' <summary>
    ''' Gets or sets the state of this object.
    ''' </summary>
    Public Property State() As IFIC_Processing.tabState Implements IFIC_Processing.CoordinationRequirements.State
        Get
            Return Me._state
        End Get
        Set(ByVal value As IFIC_Processing.tabState)
            Me._state = value
            ' StateChanged is raised on every assignment, even when the value is unchanged.
            Me.OnStateChanged(New IFIC_Processing.StateChangedEventArgs(value))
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
    ''' Copied from Data in Initialize; ColourRow colours rows only when both of these are
    ''' Completed.
    ''' </summary>
    Private analysisITU As IFIC_Processing.ItemTag.enumprocessState = IFIC_Processing.ItemTag.enumprocessState.NotPerformed
    Private analysisSC As IFIC_Processing.ItemTag.enumprocessState = IFIC_Processing.ItemTag.enumprocessState.NotPerformed
    ''' <summary>
    ''' Group-level results matching Provision for each side, or Nothing when FindDataByProvision
    ''' finds none; every use checks for Nothing and falls back to empty lists.
    ''' </summary>
    Private dataITU As IFIC_Processing.GroupLevelData = Nothing
    Private dataSC As IFIC_Processing.GroupLevelData = Nothing

    ''' <summary>
    ''' Analyser for the background per-group analysis; its provision events append notice indexes
    ''' to curItemCache.
    ''' </summary>
    Private WithEvents ap5 As New Coordination.Appendix5()
    ''' <summary>
    ''' Cache being filled by the running analysis; it is set before ap5 runs and cleared after it
    ''' has been cloned onto the row.
    ''' </summary>
    Private curItemCache As ItemCache
    ''' <summary>
    ''' Position in the network list of the notice being analysed, stamped into each NoticeIndex
    ''' recorded by ap5's handler; -1 between runs.
    ''' </summary>
    Private curIndex As Integer = -1
    ''' <summary>
    ''' Non-Nothing exactly while PerformNetworkAnalysis is running, so it doubles as the busy flag;
    ''' that method's Finally block disposes and clears it.
    ''' </summary>
    Private csCalculate As CancellationTokenSource = Nothing
    ''' <summary>
    ''' Row waiting to be analysed once the current run ends; only the most recent request is kept.
    ''' </summary>
    Private objQueuePerformNetworkAnalysis As ListViewItem = Nothing
    ''' <summary>
    ''' Row whose analysis is running, compared against new requests so that asking for the same row
    ''' again does not cancel it.
    ''' </summary>
    Private objPerformNetworkAnalysis As ListViewItem = Nothing

    ''' <summary>
    ''' Second analyser, run synchronously from the result control; its provision events add
    ''' frequencies into curItemCacheB.
    ''' </summary>
    Private WithEvents ap5b As New Coordination.Appendix5()
    Private curItemCacheB As ItemCacheB

    ''' <summary>
    ''' Creates the control and sets up both Appendix 5 analysers.
    ''' </summary>
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ap5.Include9_7 = False
        ' Every provision starts disabled; Initialize switches on only the one matching the chosen
        ' provision, in both analysers.
        ap5.Include9_12 = False
        ap5.Include9_12A = False
        ap5.Include9_13 = False
        ap5.Include9_21A = False
        ap5.Include9_21B = False
        ap5.Include9_7Causing = False
        ap5.Include9_7Receiving = False
        ap5.Include9_7_Optional = False
        ap5.UsePriority = True

        ' Configured the same as ap5, so both analyses use the same set of provisions.
        ap5b.Include9_7 = False
        ap5b.Include9_12 = False
        ap5b.Include9_12A = False
        ap5b.Include9_13 = False
        ap5b.Include9_21A = False
        ap5b.Include9_21B = False
        ap5b.Include9_7Causing = False
        ap5b.Include9_7Receiving = False
        ap5b.Include9_7_Optional = False
        ap5b.UsePriority = True

        Me.toolExportText.Image = FileOperations.FileOperations.ImageTXT
        Me.toolExportCSV.Image = FileOperations.FileOperations.ImageCSV

    End Sub

    ''' <summary>
    ''' Initializes the control with the owner, the provision and the data to display.
    ''' </summary>
    Public Sub Initialize(ByVal _Admin As String, _
                          ByVal _NetworkOrganisation As String, _
                          ByVal _Provision As Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision, _
                          ByVal _data As IFIC_Processing.ItemTag)
        ' Data must not be Nothing, because its fields are read below without a check.
        Me.Admin = _Admin
        Me.NetworkOrganisation = _NetworkOrganisation
        Me.Data = _data
        Me.Provision = New Coordination.Space_Coordination_Provision(_Provision)

        ' Only these three provisions enable anything; any other value leaves every Include flag
        ' False in both analysers.
        Select Case _Provision
            Case Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_12
                Me.ap5.Include9_12 = True
                Me.ap5b.Include9_12 = True

            Case Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_12A
                Me.ap5.Include9_12A = True
                Me.ap5b.Include9_12A = True


            Case Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_13
                Me.ap5.Include9_13 = True
                Me.ap5b.Include9_13 = True
        End Select

        Me.analysisITU = Me.Data.processStateITU
        Me.analysisSC = Me.Data.processStateSC

        ' Picks out each side's results for this provision; Nothing here makes DisplayData treat
        ' that side as empty.
        Me.dataITU = IFIC_Processing.GroupLevelData.FindDataByProvision(Me.Provision, Me.Data.groupITU)
        Me.dataSC = IFIC_Processing.GroupLevelData.FindDataByProvision(Me.Provision, Me.Data.groupSC)

        ' Columns must exist before DisplayData, which builds each cell by matching column names;
        ' the detail pane starts in its no-selection state.
        Me.InitializeColumns()
        Me.ctrlResult.ShowNoItem()
        Me.DisplayData()
        Me.UpdateButtons()

    End Sub

    ''' <summary>
    ''' Cancels all long running processes.
    ''' </summary>
    Public Sub CancelRunningProcesses()
        ' Only requests cancellation; the running PerformNetworkAnalysis observes it through the
        ' token, and its Finally block disposes the source and clears the field.
        If (csCalculate IsNot Nothing) Then
            csCalculate.Cancel()
        End If

    End Sub

    ''' <summary>
    ''' Each On method raises the matching event with this control as sender; being Overridable, a
    ''' subclass can act before the event is raised.
    ''' </summary>
    Protected Overridable Sub OnBrowseToHomeData(ByVal e As IFIC_Processing.HomeDataEventArgs)
        RaiseEvent BrowseToHomeData(Me, e)
    End Sub
    Protected Overridable Sub OnBrowseToInterfererData(ByVal e As IFIC_Processing.InterfererDataEventArgs)
        RaiseEvent BrowseToInterfererData(Me, e)
    End Sub
    ''' <summary>
    ''' Handlers fill the list inside the argument; PerformNetworkAnalysis reads lstNetworks back
    ''' from that same argument afterwards.
    ''' </summary>
    Protected Overridable Sub OnRequestAllHomeData(ByVal e As IFIC_Processing.RequestAllHomeDataEventArgs)
        RaiseEvent RequestAllHomeData(Me, e)
    End Sub
    ''' <summary>
    ''' Callers read Notice from the argument right after raising, so a handler has to fill it
    ''' synchronously.
    ''' </summary>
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
    ''' Templates are built in a throwaway collection and cloned into lvData so that every column is
    ''' centred and keeps its Name key. The order matters: grp_id is third, and tool_Click and
    ''' PerformNetworkAnalysis read the group ID as SubItems(2).
    ''' </summary>
    Private Sub InitializeColumns()
        Const MinColWidth As Integer = 60

        Dim colList As New ListView.ColumnHeaderCollection(New ListView())
        colList.Add("beam", "Beam", MinColWidth)
        colList.Add("direction", "Emi-Rcp", 80)
        colList.Add("grp_id", "Group ID.", 150)
        colList.Add("freq", "GHz", MinColWidth)
        colList.Add("adm", "Admin", MinColWidth)

        Dim objList As ListView.ColumnHeaderCollection = Me.lvData.Columns
        objList.Clear()
        For Each objCol As ColumnHeader In colList
            Dim objClone As ColumnHeader = CType(objCol.Clone(), ColumnHeader)

            ' The Name is set explicitly because DisplayData selects each cell's content by it.
            objClone.Name = objCol.Name
            objClone.TextAlign = HorizontalAlignment.Center
            objList.Add(objClone)
        Next

    End Sub

    ''' <summary>
    ''' Builds one row per pair of group ID and administration present on either side. Example: ITU
    ''' groups {3,1} and SC groups {1,5} give the ascending list 1,3,5; for group 1 with ITU admins
    ''' {A} and SC admins {A,B}, rows (1,A) and (1,B) are added when FindItem returns an item for
    ''' each pair.
    ''' </summary>
    Private Sub DisplayData()
        Dim itemList As New List(Of ListViewItem)

        Dim groupID_ITU As New List(Of Integer)
        If (Me.dataITU IsNot Nothing) Then
            groupID_ITU = Me.dataITU.RetrieveGroupList()
        End If
        Dim groupID_SC As New List(Of Integer)
        If (Me.dataSC IsNot Nothing) Then
            groupID_SC = Me.dataSC.RetrieveGroupList()
        End If
        ' Union drops duplicate IDs, and sorting puts them in ascending order before they are
        ' copied into the set.
        Dim groupID_All As List(Of Integer) = groupID_ITU.Union(groupID_SC).ToList()
        groupID_All.Sort()
        Dim groupID_AllUnique As New HashSet(Of Integer)
        If (groupID_All IsNot Nothing) Then
            For Each intGroupID As Integer In groupID_All
                groupID_AllUnique.Add(intGroupID)
            Next
        End If

        For Each intGroupID As Integer In groupID_AllUnique
            Dim adm_ITU As New List(Of String)
            If (Me.dataITU IsNot Nothing) Then
                adm_ITU = Me.dataITU.RetrieveAdminList(intGroupID)
            End If
            Dim adm_SC As New List(Of String)
            If (Me.dataSC IsNot Nothing) Then
                adm_SC = Me.dataSC.RetrieveAdminList(intGroupID)
            End If
            Dim adm_All As List(Of String) = adm_ITU.Union(adm_SC).ToList()
            adm_All.Sort()

            Dim adm_AllUnique As New HashSet(Of String)
            If (adm_All IsNot Nothing) Then
                For Each strAdmin As String In adm_All
                    adm_AllUnique.Add(strAdmin)
                Next
            End If

            ' A row is added only when at least one side has an item for this admin and group.
            For Each strAdmin As String In adm_AllUnique
                Dim itemITU As IFIC_Processing.GroupLevelData.Item = Nothing
                If (Me.dataITU IsNot Nothing) Then
                    itemITU = Me.dataITU.FindItem(strAdmin, intGroupID)
                End If
                Dim itemSC As IFIC_Processing.GroupLevelData.Item = Nothing
                If (Me.dataSC IsNot Nothing) Then
                    itemSC = Me.dataSC.FindItem(strAdmin, intGroupID)
                End If
                If (itemITU IsNot Nothing) OrElse (itemSC IsNot Nothing) Then
                    Dim subItemList As New List(Of ctrlListViewExtended.SubItem)
                    Dim clrRow As Color? = Me.ColourRow(itemITU, itemSC)

                    ' Beam, direction and frequency come from the ITU item when present, otherwise
                    ' from the SC item; the enclosing If guarantees that one of them is not
                    ' Nothing.
                    Dim strBeam As String = ""
                    If (itemITU IsNot Nothing) Then
                        strBeam = itemITU.BeamName
                    Else
                        strBeam = itemSC.BeamName
                    End If
                    Dim strDirection As String = ""
                    If (itemITU IsNot Nothing) Then
                        strDirection = itemITU.Direction.ToString
                    Else
                        strDirection = itemSC.Direction.ToString
                    End If
                    Dim intFreq As Integer = 0
                    If (itemITU IsNot Nothing) Then
                        intFreq = itemITU.Freq
                    Else
                        intFreq = itemSC.Freq
                    End If

                    ' Cells are produced in column order by matching each column's Name; each
                    ' SubItem carries a display string and a typed value.
                    For Each objCol As ColumnHeader In Me.lvData.Columns
                        Dim subItem As ctrlListViewExtended.SubItem = Nothing
                        Select Case objCol.Name
                            Case "beam" : subItem = New ctrlListViewExtended.SubItem(strBeam, strBeam)
                            Case "direction" : subItem = New ctrlListViewExtended.SubItem(strDirection, strDirection)
                            Case "grp_id" : subItem = New ctrlListViewExtended.SubItem(intGroupID.ToString, intGroupID)
                            Case "freq" : subItem = New ctrlListViewExtended.SubItem(intFreq.ToString, intFreq)
                            Case "adm" : subItem = New ctrlListViewExtended.SubItem(strAdmin, strAdmin)
                        End Select

                        Dim clrCell As Color? = Nothing
                        ' A row colour overrides everything. Cell colours are asked for only when
                        ' ColourRow returned Nothing, and ColourCell returns Nothing for every
                        ' column, so such rows stay uncoloured.
                        If (clrRow Is Nothing) Then
                            clrCell = Me.ColourCell(itemITU, itemSC, objCol.Name)
                        End If
                        If (clrRow IsNot Nothing) Then
                            subItem.backColor = clrRow.Value
                        ElseIf (clrCell IsNot Nothing) Then
                            subItem.backColor = clrCell.Value
                        End If

                        If (subItem IsNot Nothing) Then
                            subItemList.Add(subItem)
                        End If
                    Next

                    ' A fresh, unprocessed ItemCache marks the row as analysable; selecting it
                    ' shows no data until a double-click completes an analysis.
                    Dim item As ListViewItem = New ctrlListViewExtended.Item(Nothing, subItemList).ToItem(Me.lvData.Font)

                    item.Tag = New ItemCache()

                    itemList.Add(item)
                End If
            Next
        Next

        ' With rows, the list pane is shown and the message pane hidden; with none, only the
        ' message pane is shown, with its refresh button hidden.
        Me.lvData.Items.Clear()
        If (itemList.Count > 0) Then
            Me.lvData.BeginUpdate()
            Me.lvData.Items.AddRange(itemList.ToArray())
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
    ''' Runs on a worker thread. It loads Appendix 5 data for the home notice, wraps it, and finds
    ''' the beam and group whose GroupID matches; the loops never stop early, so the last match
    ''' wins. Every other beam, and every other group of that beam, is then removed, leaving one
    ''' beam with one group. Example: beams A (groups 1,2) and B (group 3) with ID 3 leave only B
    ''' holding group 3. Returns Nothing when the home notice is Nothing or no group matches.
    ''' </summary>
    Private Function ConstructGroupNoticeData(ByVal intGroupID As Integer, ByVal ct As CancellationToken) As Coordination.Data.cNoticeData
        Dim iNotice As FilingData.NoticeData = Me.Data.iNotice
        If (iNotice IsNot Nothing) Then
            iNotice.PopulateAppendix5Data(Nothing, ct)

            Dim icNotice As New Coordination.Data.cNoticeData(iNotice)

            Dim icBeam As Coordination.Data.cBeamData = Nothing
            Dim icGroup As Coordination.Data.cGroupData = Nothing
            For Each vBeam As Coordination.Data.cBeamData In icNotice.Beams
                For Each vGroup As Coordination.Data.cGroupData In vBeam.Groups
                    If (vGroup.GroupID IsNot Nothing AndAlso vGroup.GroupID = intGroupID) Then
                        icBeam = vBeam
                        icGroup = vGroup
                    End If
                Next
            Next

            If icBeam Is Nothing Then Return Nothing

            ' Removal runs backwards so that RemoveAt does not shift indexes still to be visited.
            For i As Integer = icNotice.Beams.Count - 1 To 0 Step -1
                If (icNotice.Beams(i) IsNot icBeam) Then
                    icNotice.Beams.RemoveAt(i)
                End If
            Next
            For i As Integer = icBeam.Groups.Count - 1 To 0 Step -1
                If (icBeam.Groups(i) IsNot icGroup) Then
                    icBeam.Groups.RemoveAt(i)
                End If
            Next

            Return icNotice
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Total notices across all networks, used as the progress denominator; notices without a
    ''' NoticeID are counted too, matching intCur, which advances for every notice.
    ''' </summary>
    Private Function CountNoticeData(ByVal notices As List(Of FilingData)) As Integer
        Dim intCount As Integer = 0

        'Count number of networks.
        For Each network As FilingData In notices
            'Count number of notices under the networks.
            For Each nData As FilingData.NoticeData In network.Notices
                intCount += 1
            Next
        Next

        Return intCount
    End Function

    ''' <summary>
    ''' Browsing needs exactly one selected row.
    ''' </summary>
    Private Sub UpdateButtons()
        Me.toolBrowseData.Enabled = False

        If (Me.lvData.SelectedItems.Count = 1) Then
            Me.toolBrowseData.Enabled = True

        End If
    End Sub

    ''' <summary>
    ''' Chooses a whole-row colour and lowers State, but only when both ITU and SC processing are
    ''' Completed. Both sides present gives no colour and caps State at B_SC_ITU. ITU only gives
    ''' yellow and D_notSC_ITU. SC only gives red with A_SC_notITU when a comment is required, or
    ''' blue with C_SCoptional_notITU when one is optional, and otherwise no colour. If either side
    ''' is not Completed, no row is coloured and State is capped at B_SC_ITU.
    ''' </summary>
    Private Function ColourRow(ByVal itemITU As IFIC_Processing.GroupLevelData.Item, ByVal itemSC As IFIC_Processing.GroupLevelData.Item) As Color?
        'If both processing for ITU and SC side are performed...
        If (Me.analysisITU = IFIC_Processing.ItemTag.enumprocessState.Completed AndAlso Me.analysisSC = IFIC_Processing.ItemTag.enumprocessState.Completed) Then
            'If Both sides exist...
            If (itemITU IsNot Nothing AndAlso itemSC IsNot Nothing) Then
                If (Me.State > IFIC_Processing.tabState.B_SC_ITU) Then
                    Me.State = IFIC_Processing.tabState.B_SC_ITU
                End If
                'There's no need to highlight data.

            ElseIf (itemITU IsNot Nothing) Then
                If (Me.State > IFIC_Processing.tabState.D_notSC_ITU) Then
                    Me.State = IFIC_Processing.tabState.D_notSC_ITU
                End If
                Return frmIFICProcessing.COLOUR_YELLOW

            ElseIf (itemSC IsNot Nothing) Then
                If (itemSC.RequireComment) Then
                    If (Me.State > IFIC_Processing.tabState.A_SC_notITU) Then
                        Me.State = IFIC_Processing.tabState.A_SC_notITU
                    End If
                    Return frmIFICProcessing.COLOUR_RED

                ElseIf (itemSC.OptionalComment) Then
                    If (Me.State > IFIC_Processing.tabState.C_SCoptional_notITU) Then
                        Me.State = IFIC_Processing.tabState.C_SCoptional_notITU
                    End If
                    Return frmIFICProcessing.COLOUR_BLUE
                End If

            End If
        Else
            If (Me.State > IFIC_Processing.tabState.B_SC_ITU) Then
                Me.State = IFIC_Processing.tabState.B_SC_ITU
            End If
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Per-cell colouring, consulted by DisplayData only for rows without a row colour; it returns
    ''' Nothing for every column.
    ''' </summary>
    Private Function ColourCell(ByVal itemITU As IFIC_Processing.GroupLevelData.Item, ByVal itemSC As IFIC_Processing.GroupLevelData.Item, ByVal columnName As String) As Color?
        Return Nothing
    End Function

    ''' <summary>
    ''' Starts an analysis for the selected row. The Tag is replaced by a new empty ItemCache first,
    ''' so a rerun starts from an empty notice index list instead of adding to earlier results.
    ''' DoEvents lets the loading view paint before the call.
    ''' </summary>
    Private Sub lvData_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lvData.DoubleClick
        If (Me.lvData.SelectedItems.Count = 1) Then
            Dim objItem As ListViewItem = Me.lvData.SelectedItems(0)

            If (TypeOf objItem.Tag Is ItemCache) Then
                Dim objCache As ItemCache = CType(objItem.Tag, ItemCache)
                objCache = New ItemCache()
                objItem.Tag = objCache

                Me.ctrlResult.ShowLoading()
                Application.DoEvents()

                Me.PerformNetworkAnalysis(objItem)

            Else
                Me.ctrlResult.ShowNoData()

            End If

        Else
            Me.ctrlResult.ShowNoItem()

        End If
    End Sub

    ''' <summary>
    ''' Any selection change cancels a running analysis before the detail pane is refreshed. A
    ''' processed cache is shown in ctrlResult; an unprocessed one shows no data.
    ''' PerformNetworkAnalysis also calls this with Nothing arguments to show results as soon as
    ''' they are stored.
    ''' </summary>
    Private Sub lvData_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lvData.SelectedIndexChanged
        Me.CancelRunningProcesses()

        If (Me.lvData.SelectedItems.Count = 1) Then
            Dim objItem As ListViewItem = Me.lvData.SelectedItems(0)

            If (TypeOf objItem.Tag Is ItemCache) Then
                Dim objCache As ItemCache = CType(objItem.Tag, ItemCache)

                If (objCache.blnProcessed) Then
                    Me.ctrlResult.UpdateData(objCache.iNotice, objCache.lstNoticeIndex, False)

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

        Me.UpdateButtons()
    End Sub

    ''' <summary>
    ''' One handler for all toolbar items, dispatched on the sender's type and Name. Browse raises
    ''' BrowseToInterfererData with the home satellite network name and the selected group ID. Both
    ''' exports write the list to a generated file name and, when hosted in a frmDock, open that
    ''' file.
    ''' </summary>
    Private Sub tool_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolBrowseData.Click, toolExport.ButtonClick, toolExportCSV.Click, toolExportText.Click
        If (TypeOf sender Is ToolStripButton) Then
            Select Case CType(sender, ToolStripButton).Name
                Case Me.toolBrowseData.Name
                    If (Me.lvData.SelectedItems.Count = 1) Then
                        ' Index 2 is the grp_id column set up by InitializeColumns; its text is
                        ' the integer written by DisplayData, so CInt succeeds.
                        Dim strGroupID As String = Me.lvData.SelectedItems(0).SubItems(2).Text

                        Me.OnBrowseToInterfererData(New IFIC_Processing.InterfererDataEventArgs(Me.Data.iNotice.SatelliteNetworkName, CInt(strGroupID)))
                    End If
            End Select

        ElseIf (TypeOf sender Is ToolStripSplitButton) Then
            Select Case CType(sender, ToolStripSplitButton).Name
                Case Me.toolExport.Name
                    ' Clicking the face of the split button acts as choosing the text export.
                    Me.tool_Click(Me.toolExportText, Nothing)
            End Select

        ElseIf (TypeOf sender Is ToolStripMenuItem) Then
            Select Case CType(sender, ToolStripMenuItem).Name
                Case Me.toolExportText.Name
                    Dim infoOutput As FileInfo = FileOperations.FileOperations.ConstructOutputFileName(Me.Provision.ToString + " Affected Groups", "txt", True, Nothing)
                    Using objWriter As New StreamWriter(infoOutput.FullName)
                        objWriter.Write(Me.lvData.ExportData(True, False, vbTab, True))
                    End Using

                    If (TypeOf Me.ParentForm Is frmDock) Then
                        Main.OpenLink(CType(Me.ParentForm, frmDock), infoOutput.FullName)
                    End If

                Case Me.toolExportCSV.Name
                    Dim infoOutput As FileInfo = FileOperations.FileOperations.ConstructOutputFileName(Me.Provision.ToString + " Affected Groups", "csv", True, Nothing)

                    Using objWriter As New StreamWriter(infoOutput.FullName)
                        ' Fields are separated by the current culture's list separator, which is a
                        ' comma in en-US and a semicolon in cultures such as de-DE.
                        objWriter.Write(Me.lvData.ExportData(True, False, CultureInfo.CurrentCulture.TextInfo.ListSeparator, True))
                    End Using

                    If (TypeOf Me.ParentForm Is frmDock) Then
                        Main.OpenLink(CType(Me.ParentForm, frmDock), infoOutput.FullName)
                    End If

            End Select

        End If

    End Sub

#Region "Event Procedures - Result by Network Control"
    ''' <summary>
    ''' Handles a double-click in the by-network result list. Its Tag holds a NoticeIndex before
    ''' analysis or an ItemCacheB after it, and both give the notice index. The notice is fetched
    ''' through RequestHomeData and ap5b runs synchronously on this thread against e.iNotice. A
    ''' clone of the filled cache then replaces the Tag, so a later single click can show it without
    ''' rerunning. The built control is passed back in e.ctrl.
    ''' </summary>
    Private Sub ctrlResult_ListViewItemDoubleClick(ByVal sender As Object, ByVal e As ctrlResultByNetwork.ClickEventArgs) Handles ctrlResult.ListViewItemDoubleClick
        If (Me.lvData.SelectedItems.Count = 1) Then
            If (TypeOf e.objItem.Tag Is ctrlResultByNetwork.NoticeIndex OrElse TypeOf e.objItem.Tag Is ItemCacheB) Then
                Dim _ctrl9_11A_GroupLevel As New ctrlFreqResultByCategory
                _ctrl9_11A_GroupLevel.Category = "Interferer Service"

                Dim objNoticeIndex As ctrlResultByNetwork.NoticeIndex = Nothing
                If (TypeOf e.objItem.Tag Is ctrlResultByNetwork.NoticeIndex) Then
                    objNoticeIndex = CType(e.objItem.Tag, ctrlResultByNetwork.NoticeIndex)
                Else
                    objNoticeIndex = CType(e.objItem.Tag, ItemCacheB).objNoticeIndex

                End If
                Dim _argNotice As New IFIC_Processing.RequestHomeDataEventArgs(objNoticeIndex.Index, objNoticeIndex.NoticeID, Nothing)
                Me.OnRequestHomeData(_argNotice)
                Dim iNoticeUp As FilingData.NoticeData = _argNotice.Notice

                If (iNoticeUp Is Nothing) Then
                    _ctrl9_11A_GroupLevel.ShowMessage("No victim notice data found.")

                    e.ctrl = _ctrl9_11A_GroupLevel
                    Exit Sub
                End If

                Me.Cursor = Cursors.WaitCursor
                _ctrl9_11A_GroupLevel.ShowLoading()
                Application.DoEvents()

                ' curItemCacheB must be set before Run, because ap5b's provision handler adds
                ' frequencies to it during the call; it is cleared once cloned.
                Me.curItemCacheB = New ItemCacheB(objNoticeIndex)
                Me.ap5b.Run(New Coordination.Data.cNoticeData(iNoticeUp), e.iNotice, Nothing, Nothing)
                e.objItem.Tag = Me.curItemCacheB.Clone()

                _ctrl9_11A_GroupLevel.UpdateData(Me.curItemCacheB.Data)
                Me.curItemCacheB = Nothing

                Me.Cursor = Cursors.Default
                e.ctrl = _ctrl9_11A_GroupLevel

            Else
                Me.ctrlResult.ShowNoData_SidePanel()

            End If

        Else
            Me.ctrlResult.ShowNoItem_SidePanel()

        End If
    End Sub

    ''' <summary>
    ''' A single click only shows cached results: an ItemCacheB shows its per-class frequencies,
    ''' while an unanalysed NoticeIndex shows no data.
    ''' </summary>
    Private Sub ctrlResult_ListViewItemSingleClick(ByVal sender As Object, ByVal e As ctrlResultByNetwork.ClickEventArgs) Handles ctrlResult.ListViewItemSingleClick
        If (Me.lvData.SelectedItems.Count = 1) Then
            If (TypeOf e.objItem.Tag Is ctrlResultByNetwork.NoticeIndex) Then
                Me.ctrlResult.ShowNoData_SidePanel()

            ElseIf (TypeOf e.objItem.Tag Is ItemCacheB) Then
                Dim objCache As ItemCacheB = CType(e.objItem.Tag, ItemCacheB)

                If (objCache IsNot Nothing) Then
                    Dim _ctrl9_11A_GroupLevel As New ctrlFreqResultByCategory
                    _ctrl9_11A_GroupLevel.Category = "Interferer Service"
                    _ctrl9_11A_GroupLevel.UpdateData(objCache.Data)

                    e.ctrl = _ctrl9_11A_GroupLevel
                End If

            Else
                Me.ctrlResult.ShowNoData_SidePanel()

            End If

        Else
            Me.ctrlResult.ShowNoItem_SidePanel()

        End If
    End Sub

    Private Sub ctrlResult_ShowForm(ByVal sender As Object, ByVal e As IFIC_Processing.ShowFormEventArgs) Handles ctrlResult.ShowForm
        Me.OnShowForm(e)
    End Sub

    Private Sub ctrlResult_RequestHomeData(ByVal sender As Object, ByVal e As IFIC_Processing.RequestHomeDataEventArgs) Handles ctrlResult.RequestHomeData
        Me.OnRequestHomeData(e)
    End Sub
#End Region

#Region "Event Procedures - Appendix5 Control"
    ''' <summary>
    ''' Subscribed for the duration of a run; updates are skipped once cancellation has been
    ''' requested, so a cancelled run does not overwrite the pane.
    ''' </summary>
    Private Sub ProgressChanged(ByVal sender As Object, ByVal e As Coordination.ProgressEventArgs)
        If (Not Me.csCalculate.IsCancellationRequested) Then
            Me.ctrlResult.ShowProgress(e.intPercent, e.strMessage)
        End If

    End Sub


    ''' <summary>
    ''' Records each notice that ap5 reports for the chosen provision in the current ItemCache, as
    ''' its notice ID paired with curIndex, the network position set just before Run. Example:
    ''' notice 42 found while the third network is processed adds NoticeIndex(42, 2). The ID is
    ''' taken from the group's beam's parent, and an entry that Contains already finds is not added
    ''' again.
    ''' </summary>
    Private Sub ap5_No9_11A(ByVal sender As Object, ByVal e As Coordination.Appendix5.GroupExResultEventArgs) Handles ap5.No9_12, ap5.No9_12A, ap5.No9_13
        Dim _curItem As ItemCache = Me.curItemCache

        Dim intNoticeID As Integer? = e.vGroup.Parent.Parent.NoticeID

        If (intNoticeID IsNot Nothing) Then
            If (Not _curItem.lstNoticeIndex.Contains(New ctrlResultByNetwork.NoticeIndex(intNoticeID.Value, Me.curIndex))) Then
                _curItem.lstNoticeIndex.Add(New ctrlResultByNetwork.NoticeIndex(intNoticeID.Value, Me.curIndex))
            End If
        End If

        _curItem = Nothing
    End Sub

    ''' <summary>
    ''' Errors, warnings and messages from both analysers are forwarded unchanged to this control's
    ''' own events.
    ''' </summary>
    Private Sub ap5_ErrorOccurred(ByVal sender As Object, ByVal e As Coordination.InterfaceDataEventArgs) Handles ap5.ErrorOccurred, ap5b.ErrorOccurred
        Me.OnErrorOccurred(e)
    End Sub

    Private Sub ap5_MessageOccurred(ByVal sender As Object, ByVal e As Coordination.InterfaceDataEventArgs) Handles ap5.MessageOccurred, ap5b.MessageOccurred
        Me.OnMessageOccurred(e)
    End Sub

    Private Sub ap5_WarningOccurred(ByVal sender As Object, ByVal e As Coordination.InterfaceDataEventArgs) Handles ap5.WarningOccurred, ap5b.WarningOccurred
        Me.OnWarningOccurred(e)
    End Sub

#End Region

#Region "Event Procedures - Appendix5 Control 2"
    ''' <summary>
    ''' Adds the frequencies that ap5b reports for this provision into curItemCacheB, keyed by the
    ''' service class name from the type's converter. A class seen for the first time gets empty
    ''' uplink and downlink sets. Frequencies are then unioned into the uplink set for uplink beams
    ''' or into the downlink set for downlink beams, and other directions are ignored. Example: two
    ''' events for the same class on uplink beams merge into one freqUp.
    ''' </summary>
    Private Sub ap5b_No9_11A(ByVal sender As Object, ByVal e As Coordination.Appendix5.GroupExResultEventArgs) Handles ap5b.No9_12, ap5b.No9_12A, ap5b.No9_13
        Dim objItem As ItemCacheB = Me.curItemCacheB
        For Each objClass As FilingData.ServiceClassData.typClass In e.iServiceClasses
            Dim ClassName As String = TypeDescriptor.GetConverter(GetType(FilingData.ServiceClassData.typClass)).ConvertToString(objClass)

            If (Not objItem.Data.ContainsKey(ClassName)) Then
                objItem.Data.Add(ClassName, New ctrlFreqResultByCategory.FreqResultData(New Frequencies, New Frequencies))
            End If
            Dim objData As ctrlFreqResultByCategory.FreqResultData = objItem.Data(ClassName)
            Select Case e.vGroup.Parent.Direction
                Case FilingData.BeamData.typEmissionDirection.Uplink : objData.freqUp = objData.freqUp.Union(e.freq)
                Case FilingData.BeamData.typEmissionDirection.Downlink : objData.freqDn = objData.freqDn.Union(e.freq)
            End Select
        Next

        objItem = Nothing
    End Sub
#End Region

#Region "Data Cache"
    ''' <summary>
    ''' Per-row analysis result: the pruned home notice for the group, the notices found against it,
    ''' and whether a run completed.
    ''' </summary>
    <Serializable()> _
    Public Class ItemCache
        Public iNotice As Coordination.Data.cNoticeData
        Public lstNoticeIndex As New List(Of ctrlResultByNetwork.NoticeIndex)

        Public blnProcessed As Boolean = False

        ''' <summary>
        ''' Copies the notice reference and clones each NoticeIndex, so the row's list is separate
        ''' from the cache used during the run.
        ''' </summary>
        Public Function Clone() As ItemCache
            Dim objItem As New ItemCache

            With objItem
                .iNotice = Me.iNotice

                If (Me.lstNoticeIndex IsNot Nothing) Then
                    For Each objIndex As ctrlResultByNetwork.NoticeIndex In Me.lstNoticeIndex
                        .lstNoticeIndex.Add(objIndex.Clone)
                    Next
                End If

                .blnProcessed = Me.blnProcessed
            End With

            Return objItem
        End Function
    End Class

    <Serializable()> _
    Public Class ItemCacheB
        Public Data As New Dictionary(Of String, ctrlFreqResultByCategory.FreqResultData)
        Public objNoticeIndex As ctrlResultByNetwork.NoticeIndex


        Public Sub New(ByVal _objNoticeIndex As ctrlResultByNetwork.NoticeIndex)
            Me.objNoticeIndex = _objNoticeIndex
        End Sub

        ''' <summary>
        ''' The dictionary is new, but its FreqResultData values are the same instances as in the
        ''' source.
        ''' </summary>
        Public Function Clone() As ItemCacheB
            Dim objItem As New ItemCacheB(Me.objNoticeIndex.Clone)
            objItem.Data = New Dictionary(Of String, ctrlFreqResultByCategory.FreqResultData)(Me.Data)

            Return objItem
        End Function
    End Class
#End Region

#Region "Perform Analysis for Home Notice"
    ''' <summary>
    ''' Runs at most one analysis at a time. While one is running, the new row is queued, replacing
    ''' any earlier queued row, and the running one is cancelled unless it is the same row; the
    ''' Finally block then starts the queued row. Otherwise the row's group is analysed against
    ''' every notice the host supplies, with each load and Appendix 5 run awaited on a worker
    ''' thread, and the filled cache is cloned onto the row.
    ''' </summary>
    Private Async Sub PerformNetworkAnalysis(ByVal objItem As ListViewItem)
        If (csCalculate IsNot Nothing) Then
            Me.objQueuePerformNetworkAnalysis = objItem
            ' The same row is only queued, not cancelled, so it runs again once the current run
            ' finishes.
            If (objItem Is Me.objPerformNetworkAnalysis) Then
            Else
                Me.csCalculate.Cancel()
            End If

        Else
            Me.objQueuePerformNetworkAnalysis = Nothing

            Me.objPerformNetworkAnalysis = objItem
            Dim objProgress As New Progress(Of Coordination.ProgressEventArgs)
            AddHandler objProgress.ProgressChanged, AddressOf Me.ProgressChanged

            Me.csCalculate = New CancellationTokenSource
            Me.ctrlResult.ShowLoading(csCalculate)

            Try
                'Identify Current Group ID
                Dim intGroupID As Integer
                ' The group ID comes from the grp_id cell; a non-numeric value, or a Tag that is
                ' not an ItemCache, ends the run without storing results.
                If (Not Integer.TryParse(objItem.SubItems(2).Text, intGroupID)) Then
                    Exit Try
                End If

                If (Not TypeOf objItem.Tag Is ItemCache) Then
                    Exit Try
                End If

                Me.ctrlResult.ShowProgress(0, "Retrieving data for group " & intGroupID)
                ' ap5's event handler writes into this field, so it must be set before any Run
                ' call.
                Me.curItemCache = CType(objItem.Tag, ItemCache)

                'Import all Notice Data required for processing.
                Me.curItemCache.iNotice = Await Task.Run(Function() Me.ConstructGroupNoticeData(intGroupID, Me.csCalculate.Token))
                'Without Notice Data there is nothing to analyse.
                If (Me.curItemCache.iNotice IsNot Nothing) Then
                    'Request for all network of Assignment /Allotment type.
                    Dim argNetworks As New IFIC_Processing.RequestAllHomeDataEventArgs(New List(Of FilingData))
                    ' Handlers fill argNetworks.lstNetworks before this call returns.
                    Me.OnRequestAllHomeData(argNetworks)

                    Dim networks As List(Of FilingData) = argNetworks.lstNetworks

                    'Import Notice Data from notices.
                    Dim intNoticeCount As Integer = Me.CountNoticeData(networks)
                    Dim intCur As Integer = 0

                    For intNetwork As Integer = 0 To networks.Count - 1
                        'Import Notice Data from each network's notices.
                        For Each _Notice As FilingData.NoticeData In networks(intNetwork).Notices
                            'Get the Notice ID and proceed only if the Notice ID is valid.
                            Dim intNoticeID As Integer? = _Notice.NoticeID

                            If (intNoticeID IsNot Nothing) Then
                                ' Set before each Run so that NoticeIndex entries recorded by
                                ' ap5's handler point at this network.
                                Me.curIndex = intNetwork

                                ' Percent of notices already visited; e.g. with 4 notices and
                                ' intCur 1 it is 25. The loop body runs only when at least one
                                ' notice exists, so the divisor is never zero.
                                Me.ctrlResult.ShowProgress(CInt((intCur * 100) / intNoticeCount), "Retrieving data for " & _Notice.ToString())
                                Await Task.Run(Function() _Notice.PopulateAppendix5Data(Nothing, Me.csCalculate.Token))

                                Me.ctrlResult.ShowProgress(CInt((intCur * 100) / intNoticeCount), "Performing Appendix 5 Analysis (vs. " & _Notice.ToString() & ")")
                                ' The home group notice is analysed against this notice, and the
                                ' token is passed so that a cancellation can end the run.
                                Await Task.Run(Function() Me.ap5.Run(New Coordination.Data.cNoticeData(_Notice), Me.curItemCache.iNotice, Nothing, Me.csCalculate.Token))
                            End If

                            intCur += 1
                        Next
                    Next
                End If

                ' Also reached when no group notice was built, so the row is marked processed with
                ' an empty index list.
                Me.curItemCache.blnProcessed = True
                ' A clone is stored so the row keeps its own copy of the index list.
                objItem.Tag = Me.curItemCache.Clone

                'Inform user that analysis has been performed.
                Me.curItemCache = Nothing
                Me.curIndex = -1
                Me.lvData_SelectedIndexChanged(Nothing, Nothing)

            Catch ex As OperationCanceledException
                'Searching process has been canceled.
                If lvData.SelectedItems.Count = 1 AndAlso lvData.SelectedItems(0) Is objItem Then
                    ' Shows no data only if the cancelled row is still the selected one, so the
                    ' view of a newer selection is not replaced.
                    Me.ctrlResult.ShowNoData()
                End If

            Finally
                RemoveHandler objProgress.ProgressChanged, AddressOf Me.ProgressChanged

                'If another process has been queued, start it once this one has been cleaned up.
                If (Me.csCalculate IsNot Nothing) Then
                    ' Cleared before the queued row starts, since that call would otherwise see a
                    ' running analysis and only queue itself again.
                    Me.csCalculate.Dispose()
                    Me.csCalculate = Nothing
                End If
                If (Me.objQueuePerformNetworkAnalysis IsNot Nothing) Then
                    Me.PerformNetworkAnalysis(Me.objQueuePerformNetworkAnalysis)
                End If

            End Try
        End If

    End Sub
#End Region


End Class
