' A WinForms user control for the 9.7A provision that lists every beam, group and administration
' found in the item's ITU and SC group data, and colours each row by which of the two sets holds
' it. Initialize copies the process states and group data from the item, then builds the columns
' and rows. Double-clicking a row starts PerformNetworkAnalysis, which cuts the item's notice down
' to that one group, asks the host for all home networks, and runs ap5 against each of their
' notices; ap5_No9_7A collects the matching notices into the row's ItemCache. Selecting a
' processed row shows those notices in ctrlResult, and double-clicking one of them there runs
' ap5b, whose handler gathers uplink and downlink frequencies into an ItemCacheB. Row colouring
' only ever lowers State, and a new analysis request cancels the running one and waits in a
' one-item queue until it ends.
Imports System.ComponentModel
Imports System.Threading
Imports sc = ZendaDor
Imports ZendaDor.IFIC_Processing.ItemTag.enumprocessState
Imports scf = ZendaDor.FilingData
Imports scic = ZendaDor.IFIC_Processing
''' <summary>
''' Implements CoordinationRequirements, so the host talks to this control only through the
''' properties and events below. The control reaches the host through those events, including to
''' fetch home data.
''' </summary>
Public Class ctrl9_7A_GroupLevel : Implements IFIC_Processing.CoordinationRequirements
    ''' <summary>
    ''' Set by Initialize, which must run before any display or analysis. It supplies the ITU and SC
    ''' process states and group lists, and the notice (iNotice) that is cut down to a single group
    ''' for analysis.
    ''' </summary>
    Public Data As IFIC_Processing.ItemTag
    ''' <summary>
    ''' The No9_7A default is replaced in Initialize. ap5b_No9_7A only collects frequencies while
    ''' Provision is No9_7A, and the export file names start with Provision.ToString.
    ''' </summary>
    Public Provision As New Coordination.Space_Coordination_Provision(Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_7A)
    Public Property Admin As String Implements IFIC_Processing.CoordinationRequirements.Admin
    Public Property NetworkOrganisation As String Implements IFIC_Processing.CoordinationRequirements.NetworkOrganisation
    ''' <summary>
    ''' Starts at E_NoData. ColourRow compares tabState values by order and only assigns a lower
    ''' one, so after DisplayData this holds the lowest state any row reached.
    ''' </summary>
    Private _state As IFIC_Processing.tabState = IFIC_Processing.tabState.E_NoData
    Public Property State As IFIC_Processing.tabState Implements IFIC_Processing.CoordinationRequirements.State
        Get
            Return _state
        End Get
        Set(value As IFIC_Processing.tabState)
            _state = value
            ' Every assignment raises StateChanged, even if the value is unchanged. Since
            ' ColourRow only assigns when the new value is lower, the host gets one event per step
            ' down.
            OnStateChanged(New IFIC_Processing.StateChangedEventArgs(value))
        End Set
    End Property

    Public Event BrowseToHomeData As EventHandler(Of IFIC_Processing.HomeDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.BrowseToHomeData
    Public Event BrowseToInterfererData As EventHandler(Of IFIC_Processing.InterfererDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.BrowseToInterfererData
    ''' <summary>
    ''' The host is expected to fill lstNetworks on the event args. PerformNetworkAnalysis then
    ''' reads that list back as the set of home networks to test against.
    ''' </summary>
    Public Event RequestAllHomeData As EventHandler(Of IFIC_Processing.RequestAllHomeDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.RequestAllHomeData
    ''' <summary>
    ''' The host answers by setting Notice on the event args. The side-panel double-click treats a
    ''' Nothing reply as "no victim notice data".
    ''' </summary>
    Public Event RequestHomeData As EventHandler(Of IFIC_Processing.RequestHomeDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.RequestHomeData
    Public Event RequestIndexData As EventHandler(Of IFIC_Processing.RequestIndexDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.RequestIndexData
    Public Event ShowForm As EventHandler(Of IFIC_Processing.ShowFormEventArgs) Implements IFIC_Processing.CoordinationRequirements.ShowForm
    Public Event StateChanged As EventHandler(Of IFIC_Processing.StateChangedEventArgs) Implements IFIC_Processing.CoordinationRequirements.StateChanged
    Public Event ErrorOccurred As EventHandler(Of Coordination.InterfaceDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.ErrorOccurred
    Public Event WarningOccurred As EventHandler(Of Coordination.InterfaceDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.WarningOccurred
    Public Event MessageOccurred As EventHandler(Of Coordination.InterfaceDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.MessageOccurred

    ''' <summary>
    ''' Copied from Data in Initialize. ColourRow and ColourCell only give colours when both states
    ''' are Completed.
    ''' </summary>
    Private analysisITU As IFIC_Processing.ItemTag.enumprocessState = NotPerformed
    Private analysisSC As IFIC_Processing.ItemTag.enumprocessState = NotPerformed
    ''' <summary>
    ''' Nothing when FindDataByProvision finds no group data for the provision. DisplayData treats
    ''' Nothing as an empty group list.
    ''' </summary>
    Private dataITU As scic.GroupLevelData = Nothing
    Private dataSC As scic.GroupLevelData = Nothing

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' ap5 serves the per-group analysis. Include9_7 is set again to False further down, so
        ' after these lines only 9.7A is on, with priority used.
        ap5.Include9_7 = True
        ap5.Include9_12 = False
        ap5.Include9_12A = False
        ap5.Include9_13 = False
        ap5.Include9_21A = False
        ap5.Include9_21B = False
        ap5.Include9_7 = False
        ap5.Include9_7Causing = False
        ap5.Include9_7Receiving = False
        ap5.Include9_7A = True
        ap5.Include9_7B = False
        ap5.UsePriority = True
        ap5.Include9_7_Optional = False

        ' ap5b serves the per-notice frequency breakdown. It includes 9.7A plus 9.7 causing and
        ' receiving, and its results arrive in ap5b_No9_7A.
        ap5b.Include9_7 = False
        ap5b.Include9_12 = False
        ap5b.Include9_12A = False
        ap5b.Include9_13 = False
        ap5b.Include9_21A = False
        ap5b.Include9_21B = False
        ap5b.Include9_7Causing = True
        ap5b.Include9_7Receiving = True
        ap5b.Include9_7A = True
        ap5b.Include9_7B = False
        ap5b.UsePriority = True
        ap5b.Include9_7_Optional = False

        toolExportText.Image = FileOperations.FileOperations.ImageTXT
        toolExportCSV.Image = FileOperations.FileOperations.ImageCSV
        ' Hides the result control's send-to-analysis option, since this control runs the analysis
        ' itself on double-click.
        ctrlResult.ShowSendToAnalysis = False
    End Sub

    ''' <summary>
    ''' The order matters. Provision must be replaced before FindDataByProvision uses it, and
    ''' InitializeColumns must run before DisplayData, which fills cells by matching column names.
    ''' UpdateButtons runs last and leaves Browse disabled, because nothing is selected yet.
    ''' </summary>
    Public Sub Initialize(ByVal _Admin As String, ByVal _NetworkOrganisation As String, ByVal _provision As Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision, ByVal _data As IFIC_Processing.ItemTag)
        Admin = _Admin
        NetworkOrganisation = _NetworkOrganisation
        Data = _data
        Provision = New sc.Coordination.Space_Coordination_Provision(_provision)

        ' The process states are copied once here. If the item's analyses finish later, the
        ' colours do not change until Initialize is called again.
        analysisITU = Data.processStateITU
        analysisSC = Data.processStateSC
        dataITU = scic.GroupLevelData.FindDataByProvision(Provision, Data.groupITU)
        dataSC = scic.GroupLevelData.FindDataByProvision(Provision, Data.groupSC)

        InitializeColumns()
        ctrlResult.ShowNoItem()
        DisplayData()
        UpdateButtons()
    End Sub

    ''' <summary>
    ''' Only signals cancellation. The Finally block of the running PerformNetworkAnalysis disposes
    ''' and clears csCalculate, and then starts any queued row.
    ''' </summary>
    Public Sub CancelRunningProcesses()
        If csCalculate IsNot Nothing Then csCalculate.Cancel()
    End Sub

#Region "RaiseEvents"
    ''' <summary>
    ''' Each On method raises the matching interface event with this control as sender. They are
    ''' Overridable, so a derived control can intercept one before it reaches the host.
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
    ''' Builds the headers in a temporary collection tied to a throwaway ListView, then adds a
    ''' centred clone of each to lvData. The column order matters: other code reads the group ID
    ''' from SubItems(2), so grp_id must stay third.
    ''' </summary>
    Private Sub InitializeColumns()
        Dim objColumns As New ListView.ColumnHeaderCollection(New ListView)
        objColumns.Add("beam", "Beam", 60)
        objColumns.Add("direction", "Emi-Rcp", 80)
        objColumns.Add("grp_id", "Group ID.", 150)
        objColumns.Add("freq", "GHz", 60)
        objColumns.Add("adm", "Admin", 60)

        lvData.Columns.Clear()
        For Each objHeader As ColumnHeader In objColumns
            Dim objNewHeader As ColumnHeader = objHeader.Clone
            ' Name is set on the clone because DisplayData picks each cell's content by column
            ' Name.
            objNewHeader.Name = objHeader.Name
            objNewHeader.TextAlign = HorizontalAlignment.Center
            lvData.Columns.Add(objNewHeader)
        Next
    End Sub

    ''' <summary>
    ''' Rows come from the sorted union of group IDs in both data sets, and for each group from the
    ''' sorted union of administrations. For example, ITU groups {3,5} and SC groups {5,7} give
    ''' 3,5,7. For each group and administration pair, FindItem is tried on both sides, and a row is
    ''' made when either side returns an item.
    ''' </summary>
    Private Sub DisplayData()
        Dim lstItems As New List(Of ListViewItem)
        Dim ITU_GroupList As New List(Of Integer)
        If dataITU IsNot Nothing Then
            ITU_GroupList = dataITU.RetrieveGroupList
        End If
        Dim SC_GroupList As New List(Of Integer)
        If dataSC IsNot Nothing Then
            SC_GroupList = dataSC.RetrieveGroupList
        End If
        Dim Group_List As List(Of Integer) = ITU_GroupList.Union(SC_GroupList).ToList
        Group_List.Sort()

        Dim Unique_GroupList As New HashSet(Of Integer)
        If Group_List IsNot Nothing Then
            For Each group_id As Integer In Group_List
                Unique_GroupList.Add(group_id)
            Next
        End If

        For Each group_id As Integer In Unique_GroupList
            Dim ITU_AdminList As New List(Of String)
            If dataITU IsNot Nothing Then
                ITU_AdminList = dataITU.RetrieveAdminList(group_id)
            End If
            Dim SC_AdminList As New List(Of String)
            If dataSC IsNot Nothing Then
                SC_AdminList = dataSC.RetrieveAdminList(group_id)
            End If
            Dim Admin_List As List(Of String) = ITU_AdminList.Union(SC_AdminList).ToList
            Admin_List.Sort()

            Dim Unique_adminList As New HashSet(Of String)
            If Admin_List IsNot Nothing Then
                For Each strAdmin As String In Admin_List
                    Unique_adminList.Add(strAdmin)
                Next
            End If

            For Each strAdmin As String In Unique_adminList
                Dim itemITU As scic.GroupLevelData.Item = Nothing
                If dataITU IsNot Nothing Then
                    itemITU = dataITU.FindItem(strAdmin, group_id)
                End If

                Dim itemSC As scic.GroupLevelData.Item = Nothing
                If dataSC IsNot Nothing Then
                    itemSC = dataSC.FindItem(strAdmin, group_id)
                End If

                ' An administration listed for a group can still give Nothing from FindItem on
                ' both sides, and then no row is made.
                If itemITU IsNot Nothing OrElse itemSC IsNot Nothing Then

                    Dim lstSubItems As New List(Of ctrlListViewExtended.SubItem)
                    ' ColourRow also lowers State as a side effect, so filling the list is what
                    ' sets this tab's state.
                    Dim objRowColour As Color? = ColourRow(itemITU, itemSC)

                    ' Beam, direction and frequency come from the ITU item when it exists,
                    ' otherwise from the SC item. When both exist and differ, only the ITU values
                    ' are shown.
                    Dim beamName As String = ""
                    If itemITU IsNot Nothing Then
                        beamName = itemITU.BeamName
                    Else
                        beamName = itemSC.BeamName
                    End If
                    Dim direction As String = ""
                    If itemITU IsNot Nothing Then
                        direction = itemITU.Direction.ToString
                    Else
                        direction = itemSC.Direction.ToString
                    End If
                    Dim freq As Integer = 0
                    If itemITU IsNot Nothing Then
                        freq = itemITU.Freq
                    Else
                        freq = itemSC.Freq
                    End If
                    Dim bln_DT As Boolean = (itemITU IsNot Nothing AndAlso itemITU.code.HasFlag(scic.GroupLevelData.Item.flagsCode.DToverT)) OrElse (itemSC IsNot Nothing AndAlso itemSC.code.HasFlag(scic.GroupLevelData.Item.flagsCode.DToverT))

                    ' Cells are built in column order, and the content is chosen by column Name.
                    ' The second SubItem argument carries the raw value, which is an Integer for
                    ' grp_id and freq.
                    For Each objColumn As ColumnHeader In lvData.Columns
                        Dim objColumnItem As ctrlListViewExtended.SubItem = Nothing

                        Select Case objColumn.Name
                            Case "beam"
                                objColumnItem = New ctrlListViewExtended.SubItem(beamName, beamName)

                            Case "direction"
                                objColumnItem = New ctrlListViewExtended.SubItem(direction, direction)

                            Case "grp_id"
                                objColumnItem = New ctrlListViewExtended.SubItem(group_id.ToString, group_id)

                            Case "freq"
                                objColumnItem = New ctrlListViewExtended.SubItem(freq.ToString, freq)

                            Case "adm"
                                objColumnItem = New ctrlListViewExtended.SubItem(strAdmin, strAdmin)

                        End Select

                        Dim objCellColour As Color? = Nothing
                        ' A cell colour is only asked for when there is no row colour and both
                        ' items exist, because ColourCell reads the flags of both items without
                        ' checking for Nothing.
                        If objRowColour Is Nothing AndAlso itemITU IsNot Nothing AndAlso itemSC IsNot Nothing Then objCellColour = ColourCell(itemITU, itemSC, objColumn.Name)

                        ' A row colour always takes precedence over a cell colour.
                        If objRowColour IsNot Nothing Then
                            objColumnItem.backColor = CType(objRowColour, Color)
                        ElseIf objCellColour IsNot Nothing Then
                            objColumnItem.backColor = CType(objCellColour, Color)
                        End If

                        ' A column whose Name matches no Case gives Nothing, and that cell is left
                        ' out of the row.
                        If objColumnItem IsNot Nothing Then lstSubItems.Add(objColumnItem)
                    Next

                    Dim objItem As ListViewItem = (New ctrlListViewExtended.Item(Nothing, lstSubItems)).ToItem(lvData.Font)

                    ' Every row starts with a fresh, unprocessed ItemCache. The double-click and
                    ' selection handlers check for this Tag type, and PerformNetworkAnalysis fills
                    ' it.
                    objItem.Tag = New ItemCache
                    lstItems.Add(objItem)

                End If
            Next
        Next

        lvData.Items.Clear()
        ' With rows, the list panel is shown and the message panel collapsed. Otherwise the
        ' message panel explains that nothing was found and hides its refresh button.
        If lstItems.Count > 0 Then
            lvData.BeginUpdate()
            lvData.Items.AddRange(lstItems.ToArray)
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
    ''' Runs on a worker thread through Task.Run. It populates the item notice's Appendix 5 data,
    ''' wraps it, and finds the beam and group whose GroupID matches; a later match overwrites an
    ''' earlier one. Then it removes every other beam and every other group in that beam. For
    ''' example, beams B1{10,11} and B2{12} with group 12 leave only B2 holding group 12. It returns
    ''' Nothing when there is no notice or no matching group.
    ''' </summary>
    Private Function ConstructGroupNoticeData(ByVal intGroupID As Integer, ByVal ct As CancellationToken) As Coordination.Data.cNoticeData
        Dim iNoticeData As scf.NoticeData = Data.iNotice
        If iNoticeData IsNot Nothing Then
            iNoticeData.PopulateAppendix5Data(Nothing, ct)

            Dim objFullNotice As New Coordination.Data.cNoticeData(iNoticeData)
            Dim objBeamData As Coordination.Data.cBeamData = Nothing
            Dim objGroupdata As Coordination.Data.cGroupData = Nothing
            For Each beam As Coordination.Data.cBeamData In objFullNotice.Beams
                For Each group As Coordination.Data.cGroupData In beam.Groups
                    If group.GroupID.HasValue AndAlso group.GroupID.Value = intGroupID Then
                        objBeamData = beam
                        objGroupdata = group
                    End If
                Next
            Next

            If objBeamData Is Nothing Then Return Nothing

            ' Both loops run backwards, so RemoveAt never shifts an index that is still to be
            ' visited.
            For iCnt As Integer = objFullNotice.Beams.Count - 1 To 0 Step -1
                If objFullNotice.Beams(iCnt) IsNot objBeamData Then objFullNotice.Beams.RemoveAt(iCnt)
            Next
            For iCnt As Integer = objBeamData.Groups.Count - 1 To 0 Step -1
                If objBeamData.Groups(iCnt) IsNot objGroupdata Then objBeamData.Groups.RemoveAt(iCnt)
            Next

            Return objFullNotice
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Counts every notice in every network, including those without a NoticeID, which the analysis
    ''' skips. For example, networks with 3 and 1 notices give 4. The result is the progress
    ''' denominator.
    ''' </summary>
    Private Function CountNoticeData(ByVal notices As List(Of scf)) As Integer
        Dim totalNotices As Integer = 0
        For Each network As scf In notices
            For Each noticedata As scf.NoticeData In network.Notices
                totalNotices += 1
            Next
        Next
        Return totalNotices
    End Function

    ''' <summary>
    ''' Browse is enabled only when exactly one row is selected, because tool_Click reads the group
    ''' ID from that single row.
    ''' </summary>
    Private Sub UpdateButtons()
        toolBrowseData.Enabled = False

        If lvData.SelectedItems.Count = 1 Then
            toolBrowseData.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' With both analyses Completed: an item on both sides gives no colour and state B; ITU only
    ''' gives yellow and state D; SC only gives red and state A if it requires a comment, blue and
    ''' state C if the comment is optional, and otherwise no colour. If either analysis is not
    ''' Completed, no row is coloured and State drops to B. For example, from E, one SC-only row
    ''' requiring a comment gives A, and no later row can raise it.
    ''' </summary>
    Private Function ColourRow(ByVal itemITU As scic.GroupLevelData.Item, ByVal itemSC As scic.GroupLevelData.Item) As Color?
        If analysisITU = IFIC_Processing.ItemTag.enumprocessState.Completed AndAlso analysisSC = IFIC_Processing.ItemTag.enumprocessState.Completed Then
            If itemITU IsNot Nothing AndAlso itemSC IsNot Nothing Then
                If State > scic.tabState.B_SC_ITU Then State = scic.tabState.B_SC_ITU
                Return Nothing
            ElseIf itemITU IsNot Nothing Then
                If State > scic.tabState.D_notSC_ITU Then State = scic.tabState.D_notSC_ITU
                Return frmIFICProcessing.COLOUR_YELLOW
            ElseIf itemSC IsNot Nothing Then
                If itemSC.RequireComment Then
                    If State > scic.tabState.A_SC_notITU Then State = scic.tabState.A_SC_notITU
                    Return frmIFICProcessing.COLOUR_RED
                ElseIf itemSC.OptionalComment Then
                    If State > scic.tabState.C_SCoptional_notITU Then State = scic.tabState.C_SCoptional_notITU
                    Return frmIFICProcessing.COLOUR_BLUE
                End If
            End If
        Else
            If State > scic.tabState.B_SC_ITU Then State = scic.tabState.B_SC_ITU
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Compares one flag of the two items for the given column. The same value on both sides gives
    ''' no colour, ITU only gives yellow, and SC only gives red for DT and Arc or blue for Opt. Any
    ''' other column name, or any analysis not Completed, gives Nothing.
    ''' </summary>
    Private Function ColourCell(ByVal itemITU As scic.GroupLevelData.Item, ByVal itemSC As scic.GroupLevelData.Item, ByVal columnName As String) As Color?
        If analysisITU = IFIC_Processing.ItemTag.enumprocessState.Completed AndAlso analysisSC = IFIC_Processing.ItemTag.enumprocessState.Completed Then
            Select Case columnName
                Case "DT"
                    Dim itu_dt As Boolean = itemITU.code.HasFlag(scic.GroupLevelData.Item.flagsCode.DToverT)
                    Dim sc_dt As Boolean = itemSC.code.HasFlag(scic.GroupLevelData.Item.flagsCode.DToverT)

                    ' The empty branch makes "both set" fall through to Return Nothing, the same
                    ' as "neither set".
                    If itu_dt AndAlso sc_dt Then
                    ElseIf itu_dt Then
                        Return frmIFICProcessing.COLOUR_YELLOW
                    ElseIf sc_dt Then
                        Return frmIFICProcessing.COLOUR_RED
                    End If

                Case "Arc"
                    Dim itu_arc As Boolean = itemITU.code.HasFlag(scic.GroupLevelData.Item.flagsCode.Arc)
                    Dim sc_arc As Boolean = itemSC.code.HasFlag(scic.GroupLevelData.Item.flagsCode.Arc)

                    If itu_arc AndAlso sc_arc Then
                    ElseIf itu_arc Then
                        Return frmIFICProcessing.COLOUR_YELLOW
                    ElseIf sc_arc Then
                        Return frmIFICProcessing.COLOUR_RED
                    End If

                Case "Opt"
                    Dim itu_opt As Boolean = itemITU.code.HasFlag(scic.GroupLevelData.Item.flagsCode.Opt)
                    Dim sc_opt As Boolean = itemSC.code.HasFlag(scic.GroupLevelData.Item.flagsCode.Opt)

                    If itu_opt AndAlso sc_opt Then
                    ElseIf itu_opt Then
                        Return frmIFICProcessing.COLOUR_YELLOW
                    ElseIf sc_opt Then
                        Return frmIFICProcessing.COLOUR_BLUE
                    End If

            End Select
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' DoEvents lets the loading view paint before PerformNetworkAnalysis starts. That method is
    ''' Async Sub, so it returns here at its first Await, and the UI stays responsive.
    ''' </summary>
    Private Sub lvData_DoubleClick(sender As Object, e As EventArgs) Handles lvData.DoubleClick
        If lvData.SelectedItems.Count = 1 Then
            Dim objItem As ListViewItem = lvData.SelectedItems(0)
            If TypeOf objItem.Tag Is ItemCache Then
                Dim objCurCache As ItemCache = CType(objItem.Tag, ItemCache)
                Dim objNewCache As New ItemCache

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
    ''' Any running analysis is cancelled first, so moving to another row stops work on the previous
    ''' one. Nothing is queued by this, so that row is not restarted.
    ''' </summary>
    Private Sub lvData_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvData.SelectedIndexChanged
        CancelRunningProcesses()

        If lvData.SelectedItems.Count = 1 Then
            Dim objItem As ListViewItem = lvData.SelectedItems(0)
            If TypeOf objItem.Tag Is ItemCache Then
                Dim objCache As ItemCache = CType(objItem.Tag, ItemCache)
                If objCache.blnProcessed Then
                    ' A processed row shows its trimmed group notice and the matching home notices
                    ' found by ap5. Focus goes back to the list afterwards, so keyboard navigation
                    ' keeps working.
                    ctrlResult.UpdateData(objCache.iNotice, objCache.lstNoticeIndex, True)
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
    ''' One handler for the browse button, the export split button and its two menu items. It
    ''' branches on the sender's type and then on its Name.
    ''' </summary>
    Private Sub tool_Click(sender As Object, e As EventArgs) Handles toolBrowseData.Click, toolExport.ButtonClick, toolExportCSV.Click, toolExportText.Click
        If TypeOf sender Is ToolStripButton Then
            'De Regular Ones
            If CType(sender, ToolStripButton).Name = toolBrowseData.Name Then
                If lvData.SelectedItems.Count = 1 Then
                    ' The group ID is read as text from the third cell, grp_id, and converted with
                    ' CInt.
                    Dim strGroupID As String = lvData.SelectedItems(0).SubItems(2).Text
                    OnBrowseToInterfererData(New IFIC_Processing.InterfererDataEventArgs(Data.iNotice.SatelliteNetworkName, CInt(strGroupID)))
                End If
            End If
        ElseIf TypeOf sender Is ToolStripSplitButton Then
            If CType(sender, ToolStripSplitButton).Name = toolExport.Name Then
                ' A click on the split button's main part is handled as if the text export item
                ' had been chosen.
                tool_Click(toolExportText, Nothing)
                Exit Sub
            End If
        ElseIf TypeOf sender Is ToolStripMenuItem Then

            Select Case CType(sender, ToolStripMenuItem).Name
                'Text
                Case toolExportText.Name
                    ' The file name is built from Provision and "Affected Groups". The text export
                    ' uses tab separators, and the CSV export uses the current culture's list
                    ' separator (for example ";" where "," is the decimal mark). The file is
                    ' opened afterwards only when the control sits in a frmDock.
                    Dim finfo As System.IO.FileInfo = FileOperations.FileOperations.ConstructOutputFileName(Provision.ToString & " Affected Groups", "txt", True, Nothing)
                    Using sw As New System.IO.StreamWriter(finfo.FullName)
                        sw.Write(lvData.ExportData(True, False, vbTab, True))
                    End Using

                    If TypeOf Me.ParentForm Is frmDock Then Main.OpenLink(CType(Me.ParentForm, frmDock), finfo.FullName)

                    'CSV
                Case toolExportCSV.Name
                    Dim finfo As System.IO.FileInfo = FileOperations.FileOperations.ConstructOutputFileName(Provision.ToString & " Affected Groups", "csv", True, Nothing)
                    Using sw As New System.IO.StreamWriter(finfo.FullName)
                        sw.Write(lvData.ExportData(True, False, System.Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator, True))
                    End Using

                    If TypeOf Me.ParentForm Is frmDock Then Main.OpenLink(CType(Me.ParentForm, frmDock), finfo.FullName)

            End Select
        End If


    End Sub

    ''' <summary>
    ''' The notice index comes either from a fresh entry or from an ItemCacheB left by an earlier
    ''' run, so double-clicking again re-runs the analysis. The victim notice is fetched from the
    ''' host. ap5b then runs on the UI thread with no cancellation token, and the resulting
    ''' frequency view is handed back through e.ctrl for the side panel.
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

                Dim eRequest As New IFIC_Processing.RequestHomeDataEventArgs(objNoticeIndex.Index, objNoticeIndex.NoticeID, Nothing)
                OnRequestHomeData(eRequest)
                Dim indexData As scf.NoticeData = eRequest.Notice
                If indexData Is Nothing Then
                    ctrlResult.ShowMessage_SidePanel("No victim notice data found.")
                    Exit Sub
                End If

                Cursor = Cursors.WaitCursor
                Dim ctrlFreqResult As New ctrlFreqResult()
                ctrlFreqResult.ShowLoading()
                Application.DoEvents()

                ' curItemCacheB must be set before Run, because ap5b_No9_7A writes into it during
                ' the run. It is cleared afterwards so that a stray event has nowhere to write.
                curItemCacheB = New ItemCacheB(objNoticeIndex)
                ap5b.Run(New Coordination.Data.cNoticeData(indexData), e.iNotice, Nothing, Nothing)
                ' A clone is stored in the Tag, so a later single click can show the frequencies
                ' without running ap5b again.
                e.objItem.Tag = curItemCacheB.Clone
                ctrlFreqResult.UpdateData(curItemCacheB.Data)
                curItemCacheB = Nothing

                e.ctrl = ctrlFreqResult
                Cursor = Cursors.Default
            Else
                ctrlResult.ShowNoData_SidePanel()
            End If
        Else
            ctrlResult.ShowNoItem_SidePanel()
        End If
    End Sub

    ''' <summary>
    ''' A plain NoticeIndex means the notice has not been analysed yet, so nothing is shown. An
    ''' ItemCacheB shows its stored frequencies.
    ''' </summary>
    Private Sub ctrlResult_ListViewItemSingleClick(sender As Object, e As ctrlResultByNetwork.ClickEventArgs) Handles ctrlResult.ListViewItemSingleClick
        If lvData.SelectedItems.Count = 1 Then
            If TypeOf e.objItem.Tag Is ctrlResultByNetwork.NoticeIndex Then
                ctrlResult.ShowNoData_SidePanel()
            ElseIf TypeOf e.objItem.Tag Is ItemCacheB Then
                Dim objItemCache As ItemCacheB = CType(e.objItem.Tag, ItemCacheB)
                If objItemCache IsNot Nothing Then
                    Dim ctrlFreqResult As New ctrlFreqResult()
                    ctrlFreqResult.UpdateData(objItemCache.Data)
                    e.ctrl = ctrlFreqResult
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
#End Region

#Region "Calculate"
    ''' <summary>
    ''' Declared WithEvents so that the Handles clauses can bind its result, error, warning and
    ''' message events. The same instance is reused for every run.
    ''' </summary>
    Private WithEvents ap5 As New Coordination.Appendix5
    ''' <summary>
    ''' The row cache that ap5_No9_7A writes into while PerformNetworkAnalysis runs. It is Nothing
    ''' between runs.
    ''' </summary>
    Dim curItemCache As ItemCache

    ''' <summary>
    ''' The position in the host's network list of the network being analysed, stamped into each
    ''' NoticeIndex. It is -1 when idle.
    ''' </summary>
    Private curIndex As Integer = -1
    ''' <summary>
    ''' Not Nothing exactly while an analysis runs, so PerformNetworkAnalysis uses it as its busy
    ''' flag.
    ''' </summary>
    Private csCalculate As CancellationTokenSource = Nothing
    ''' <summary>
    ''' The latest row waiting for the running analysis to finish. A newer request overwrites it.
    ''' </summary>
    Private objQueuePerformNetworkAnalysis As ListViewItem = Nothing
    Private objPerformNetworkAnalysis As ListViewItem = Nothing
    ''' <summary>
    ''' Progress is not shown once cancellation has been requested, so a cancelled run does not
    ''' overwrite the view that replaced it.
    ''' </summary>
    Private Sub ProgressChanged(sender As Object, e As Coordination.ProgressEventArgs)
        If Not csCalculate.IsCancellationRequested Then
            ctrlResult.ShowProgress(e.intPercent, e.strMessage)
        End If
    End Sub
    ''' <summary>
    ''' Each 9.7A result adds the notice that owns the group (the group's parent beam's parent)
    ''' together with curIndex. The Contains check skips a pair that is already listed.
    ''' </summary>
    Private Sub ap5_No9_7A(ByVal sender As Object, ByVal e As Coordination.Appendix5.Group2ResultEventArgs) Handles ap5.No9_7A
        With curItemCache
            Dim intNoticeID As Integer? = e.vGroup.Parent.Parent.NoticeID
            If intNoticeID IsNot Nothing Then
                If Not .lstNoticeIndex.Contains(New ctrlResultByNetwork.NoticeIndex(intNoticeID.Value, curIndex)) Then .lstNoticeIndex.Add(New ctrlResultByNetwork.NoticeIndex(intNoticeID.Value, curIndex))
            End If
        End With
    End Sub

    ''' <summary>
    ''' Errors, messages and warnings from both Appendix5 instances are passed on to the host
    ''' unchanged.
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

#Region "Appendix 5 - ap5b"
    Private WithEvents ap5b As New Coordination.Appendix5
    Private curItemCacheB As ItemCacheB

    ''' <summary>
    ''' Results count only while Provision is 9.7A. Data is created on the first hit with empty
    ''' frequency sets, and each result's frequencies are merged into the uplink or downlink set by
    ''' the direction of the group's beam. Other directions are ignored.
    ''' </summary>
    Private Sub ap5b_No9_7A(ByVal sender As Object, ByVal e As Coordination.Appendix5.Group2ResultEventArgs) Handles ap5b.No9_7A
        With curItemCacheB
            If Provision.Data = Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_7A Then
                If .Data Is Nothing Then .Data = New ctrlFreqResult.FreqResultData(New Frequencies, New Frequencies)
                Select Case e.vGroup.Parent.Direction
                    Case scf.BeamData.typEmissionDirection.Uplink
                        .Data.freqUp = .Data.freqUp.Union(e.freq)
                    Case scf.BeamData.typEmissionDirection.Downlink
                        .Data.freqDn = .Data.freqDn.Union(e.freq)
                End Select
            End If
        End With
    End Sub
#End Region


#End Region

    ''' <summary>
    ''' Per-row analysis state: the trimmed group notice, the matching home notices, and whether the
    ''' run finished. Clone assigns iNotice as it is but clones each NoticeIndex.
    ''' </summary>
    <Serializable> Public Class ItemCache
        Public iNotice As Coordination.Data.cNoticeData
        Public lstNoticeIndex As List(Of ctrlResultByNetwork.NoticeIndex) = New List(Of ctrlResultByNetwork.NoticeIndex)
        Public blnProcessed As Boolean = False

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
    ''' Per-notice frequency results for the side panel, keyed by the NoticeIndex that was clicked.
    ''' Clone copies Data through its own Clone and keeps the same NoticeIndex.
    ''' </summary>
    <Serializable> Private Class ItemCacheB
        Public Data As ctrlFreqResult.FreqResultData = Nothing
        Public Index As Integer = -1
        Public blnProcessed As Boolean = False
        Public objNoticeIndex As ctrlResultByNetwork.NoticeIndex

        Public Sub New(ByVal _objNoticeIndex As ctrlResultByNetwork.NoticeIndex)
            objNoticeIndex = _objNoticeIndex
        End Sub

        Public Function Clone() As ItemCacheB
            Dim objNew As New ItemCacheB(objNoticeIndex)
            With objNew
                If Data IsNot Nothing Then .Data = Data.Clone
                .Index = Index
                .blnProcessed = blnProcessed
            End With
            Return objNew
        End Function
    End Class

    ''' <summary>
    ''' If a run is active, a repeat request for the same row is ignored unless that run is being
    ''' cancelled. Any other request becomes the queued row and cancels the active run, and the
    ''' Finally block of that run starts it. Otherwise a new run starts at once.
    ''' </summary>
    Private Async Sub PerformNetworkAnalysis(ByVal objItem As ListViewItem)
        If csCalculate IsNot Nothing Then
            If objItem Is objPerformNetworkAnalysis AndAlso Not csCalculate.IsCancellationRequested Then Exit Sub
            objQueuePerformNetworkAnalysis = objItem
            csCalculate.Cancel()
        Else
            objQueuePerformNetworkAnalysis = Nothing
            objPerformNetworkAnalysis = objItem

            Dim progressIndicator = New Progress(Of Coordination.ProgressEventArgs)()
            AddHandler progressIndicator.ProgressChanged, AddressOf ProgressChanged

            csCalculate = New CancellationTokenSource
            ' The token source is passed to the result control so that its loading view can cancel
            ' the run too.
            ctrlResult.ShowLoading(csCalculate)

            Try
                Dim groupID As Integer
                ' If the third cell is not a number or the Tag is not an ItemCache, nothing is
                ' analysed, but Finally still runs.
                If Integer.TryParse(objItem.SubItems(2).Text, groupID) AndAlso TypeOf objItem.Tag Is ItemCache Then
                    ctrlResult.ShowProgress(0, String.Concat("Retrieving data for group ", CStr(groupID)))

                    curItemCache = CType(objItem.Tag, ItemCache)
                    ' Built off the UI thread. Nothing means the group is not in the item's
                    ' notice, and the row then stays unprocessed.
                    curItemCache.iNotice = Await Task.Run(Function() ConstructGroupNoticeData(groupID, csCalculate.Token))
                    If curItemCache.iNotice IsNot Nothing Then
                        ' The host fills the list. An empty list means no work is done, and the
                        ' row is still marked processed with no matches.
                        Dim networkevent As New IFIC_Processing.RequestAllHomeDataEventArgs(New List(Of scf))
                        OnRequestAllHomeData(networkevent)
                        Dim networks As List(Of scf) = networkevent.lstNetworks
                        Dim curDataCount As Integer = 0
                        Dim totalDataCount As Integer = CountNoticeData(networks)
                        For networkIndex = 0 To networks.Count - 1
                            For Each indexData As scf.NoticeData In networks(networkIndex).Notices
                                Dim noticeID As Integer? = indexData.NoticeID
                                If noticeID IsNot Nothing Then
                                    ' Set before ap5 runs, so ap5_No9_7A tags each match with this
                                    ' network's position.
                                    curIndex = networkIndex
                                    ' Percent is done×100/total; for example, after 1 of 4 notices
                                    ' it is 25. A notice without a NoticeID still advances
                                    ' curDataCount, so the percentages stay in step with
                                    ' CountNoticeData.
                                    ctrlResult.ShowProgress(curDataCount * 100 / totalDataCount, String.Concat("Retrieving data for ", indexData.ToString))
                                    Await Task.Run(Function() indexData.PopulateAppendix5Data(Nothing, csCalculate.Token))

                                    ctrlResult.ShowProgress(curDataCount * 100 / totalDataCount, String.Concat("Performing Appendix 5 Analysis (vs. ", indexData.ToString, ")"))
                                    ' Runs the analysis of this home notice against the
                                    ' single-group notice. A cancelled token ends the run with the
                                    ' OperationCanceledException caught below.
                                    Await Task.Run(Function() ap5.Run(New Coordination.Data.cNoticeData(indexData), curItemCache.iNotice, Nothing, csCalculate.Token))
                                End If
                                curDataCount += 1
                            Next
                        Next

                        curItemCache.blnProcessed = True
                        ' A clone is stored, so the row keeps its results after curItemCache is
                        ' cleared for the next run. The selection handler then redraws the result
                        ' panel from this Tag.
                        objItem.Tag = curItemCache.Clone
                        curItemCache = Nothing
                        curIndex = -1
                        lvData_SelectedIndexChanged(Nothing, Nothing)
                    End If
                End If
            Catch ex As OperationCanceledException
                ' The panel is cleared only if the cancelled row is still the one selected, so a
                ' view that already replaced it is left alone.
                If lvData.SelectedItems.Count = 1 AndAlso lvData.SelectedItems(0) Is objItem Then
                    ctrlResult.ShowNoData()
                End If
            Finally
                ' The token source is disposed and cleared before the queued row starts, because
                ' the recursive call treats a Nothing csCalculate as idle.
                RemoveHandler progressIndicator.ProgressChanged, AddressOf ProgressChanged
                If csCalculate IsNot Nothing Then
                    csCalculate.Dispose() : csCalculate = Nothing
                End If
                If objQueuePerformNetworkAnalysis IsNot Nothing Then
                    PerformNetworkAnalysis(objQueuePerformNetworkAnalysis)
                End If
            End Try
        End If
    End Sub

End Class
