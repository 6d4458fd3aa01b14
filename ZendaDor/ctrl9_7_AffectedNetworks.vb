' Shows the networks affected by the IFIC notice being processed under one coordination provision,
' merging two notice-level result sets (ITU and subcommittee) into one list and colouring rows and
' cells where the sets disagree. Initialize takes a snapshot of the analysis states and result
' sets, builds the columns and fills the list, and the row colouring lowers the control's State as
' it goes. Selecting a row shows the row's cached Appendix 5 results; double-clicking resets that
' cache and starts PerformNetworkAnalysis, whose ap5 event handlers write into curItemCache while
' the run is in progress. Only one run is active at a time: a newer request cancels the current
' one and is started from the current run's Finally block. Notices come from the host through the
' RequestIndexData and RequestHomeData events, whose handlers fill the argument objects that this
' control then reads back.
Imports ZendaDor.Coordination
Imports ZendaDor.IFIC_Processing
Imports System.ComponentModel
Imports System.Threading

''' <summary>
''' control to display a summary of the affected networks in Appendix 5 analysis, especially including short-circuit Appendix 8 analysis
''' </summary>
Public Class ctrl9_7_AffectedNetworks
    Implements CoordinationRequirements

    ''' <summary>
    ''' Defaults to the 9.7 provision so the field can be used before Initialize. Initialize
    ''' replaces it, and InitializeColumns, the 9.41 checks in the Downlink and Uplink handlers and
    ''' the export file names all read it.
    ''' </summary>
    Public Provision As New Coordination.Space_Coordination_Provision(Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_7)
    ''' <summary>
    ''' Set by Initialize, and it must be set before DisplayData, PerformNetworkAnalysis or
    ''' RetrieveVictimInterfererData run. They dereference it for the analysis states, the notice
    ''' sets and data.iNotice, which is the notice every listed network is compared against.
    ''' </summary>
    Public data As IFIC_Processing.ItemTag

    Private _Admin As String
    Public Property Admin() As String Implements CoordinationRequirements.Admin
        Get
            Return _Admin
        End Get
        Set(value As String)
            _Admin = value
        End Set
    End Property
    Private _NetworkOrganisation As String
    Public Property NetworkOrganisation() As String Implements CoordinationRequirements.NetworkOrganisation
        Get
            Return _NetworkOrganisation
        End Get
        Set(value As String)
            _NetworkOrganisation = value
        End Set
    End Property
    ''' <summary>
    ''' Starts at E_NoData. ColourRow only ever lowers it through &gt; comparisons, so after
    ''' DisplayData it holds the smallest state reached by any row, or stays at E_NoData when no row
    ''' set it.
    ''' </summary>
    Private _state As tabState = tabState.E_NoData
    Public Property State() As tabState Implements CoordinationRequirements.State
        Get
            Return _state
        End Get
        Set(value As tabState)
            _state = value
            ' StateChanged is raised on every assignment, even when the value does not change.
            ' ColourRow avoids redundant events by assigning only when the new state is lower.
            OnStateChanged(New StateChangedEventArgs(value))
        End Set
    End Property

    ''' <summary>
    ''' These events are declared by CoordinationRequirements. The Request* events are answered by
    ''' the host filling in the argument object during the RaiseEvent, and this control reads the
    ''' argument back immediately afterwards.
    ''' </summary>
    Public Event BrowseToHomeData As EventHandler(Of HomeDataEventArgs) Implements CoordinationRequirements.BrowseToHomeData
    Public Event BrowseToInterfererData As EventHandler(Of InterfererDataEventArgs) Implements CoordinationRequirements.BrowseToInterfererData
    Public Event RequestAllHomeData As EventHandler(Of RequestAllHomeDataEventArgs) Implements CoordinationRequirements.RequestAllHomeData
    Public Event RequestHomeData As EventHandler(Of RequestHomeDataEventArgs) Implements CoordinationRequirements.RequestHomeData
    Public Event RequestIndexData As EventHandler(Of RequestIndexDataEventArgs) Implements CoordinationRequirements.RequestIndexData
    Public Event ShowForm As EventHandler(Of ShowFormEventArgs) Implements CoordinationRequirements.ShowForm
    Public Event StateChanged As EventHandler(Of StateChangedEventArgs) Implements CoordinationRequirements.StateChanged
    Public Event ErrorOccurred As EventHandler(Of Coordination.InterfaceDataEventArgs) Implements CoordinationRequirements.ErrorOccurred
    Public Event WarningOccurred As EventHandler(Of Coordination.InterfaceDataEventArgs) Implements CoordinationRequirements.WarningOccurred
    Public Event MessageOccurred As EventHandler(Of Coordination.InterfaceDataEventArgs) Implements CoordinationRequirements.MessageOccurred

    ''' <summary>
    ''' Configures ap5 to run only the 9.7 checks, covering causing, receiving and optional cases
    ''' with priority in use, and turns the other provisions' Include flags off. It also sets the
    ''' category label of the result control and the images of the export buttons.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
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

        'set category of appendix 8 results
        ctrlResult.Category = "Victim vs Interferer Service"

        'Set Button image
        toolExportText.Image = FileOperations.FileOperations.ImageTXT
        toolExportCSV.Image = FileOperations.FileOperations.ImageCSV

    End Sub

    ''' <summary>
    ''' Analysis states copied from data in Initialize. ColourRow and ColourCell choose colours only
    ''' when both states are Completed.
    ''' </summary>
    Private analysisITU As IFIC_Processing.ItemTag.enumprocessState = ItemTag.enumprocessState.NotPerformed
    Private analysisSC As IFIC_Processing.ItemTag.enumprocessState = ItemTag.enumprocessState.NotPerformed
    ''' <summary>
    ''' Notice-level result sets for the current provision, taken from data in Initialize. Either
    ''' one may be Nothing; DisplayData then treats that set's notice list as empty and its items as
    ''' absent.
    ''' </summary>
    Private dataSC As NoticeLevelData = Nothing
    Private dataITU As NoticeLevelData = Nothing

    ''' <summary>
    ''' Call this before the control is used. The order of steps matters: data must be assigned
    ''' before its process states and notice sets are read, the columns must exist before
    ''' DisplayData walks lvData.Columns, and UpdateButtons runs last against the freshly filled
    ''' list, where no row is selected.
    ''' </summary>
    Public Sub Initialize(_Admin As String, _NetworkOrganisation As String, _provision As Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision, _data As IFIC_Processing.ItemTag)
        Admin = _Admin
        NetworkOrganisation = _NetworkOrganisation
        data = _data
        Provision = New Coordination.Space_Coordination_Provision(_provision)

        'grab the current analysis states
        analysisITU = data.processStateITU
        analysisSC = data.processStateSC

        'grab the data to iterate through
        dataITU = NoticeLevelData.FindDataByProvision(Provision, data.noticeITU)
        dataSC = NoticeLevelData.FindDataByProvision(Provision, data.noticeSC)

        'Add the columns
        InitializeColumns()

        'No item is selected - hide the result
        ctrlResult.ShowNoItem()

        'Display the data
        DisplayData()

        'update the buttons
        UpdateButtons()

    End Sub

    ''' <summary>
    ''' Only signals the token. The source is disposed and cleared in PerformNetworkAnalysis's
    ''' Finally block once the awaited work stops. When no run is active, the method does nothing.
    ''' </summary>
    Public Sub CancelRunningProcesses()
        If Not csCalculate Is Nothing Then
            csCalculate.Cancel()
        End If
    End Sub

#Region "RaiseEvents"
    ''' <summary>
    ''' Each On* method raises its matching event with this control as the sender. Because they are
    ''' Overridable, a derived control can intercept or extend a notification by overriding the
    ''' method.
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
#End Region

#Region "DISPLAY OF DATA"

    ''' <summary>
    ''' Builds the headers in a throwaway collection, then adds centred clones of them to lvData.
    ''' Column order is relied on elsewhere: the notice ID is read back as SubItems(7) and the
    ''' network name as SubItems(2). Inserting or moving columns ahead of ntcID therefore breaks
    ''' those reads in RetrieveVictimInterfererData, PerformNetworkAnalysis and tool_Click.
    ''' </summary>
    Private Sub InitializeColumns()

        Dim col As New System.Windows.Forms.ListView.ColumnHeaderCollection(New System.Windows.Forms.ListView)
        col.Add("adm", "Admin", 60)
        col.Add("netOrg", "Sat. Org.", 60)
        col.Add("netName", "Sat. Network.", 130)
        col.Add("orbPos", "Orb. Long.", 65)
        col.Add("orbSep", "Orb. Sep.", 65)
        col.Add("ntfRsn", "Ntf. Rsn.", 60)
        col.Add("status", "A/T", 40)
        col.Add("ntcID", "Id. No.", 75)

        col.Add("C", "C", 60)
        col.Add("R", "R", 60)
        ' C and R are always added. Arc and Opt are added only for provisions other than 9.41;
        ' when they are absent, DisplayData's Select Case never reaches those cases. This matches
        ' the handlers that send 9.41 optional results into dictC or dictR instead of dictOpt.
        If (Provision.Data <> Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_41) Then
            col.Add("Arc", "Arc", 60)
            col.Add("Opt", "Opt", 60)
        End If

        'Add the columns to the item
        lvData.Columns.Clear()
        For Each h As ColumnHeader In col
            Dim cH As ColumnHeader = CType(h.Clone, ColumnHeader)
            ' Name is the key that DisplayData's Select Case and ColourCell switch on, so it is
            ' set explicitly on each clone.
            cH.Name = h.Name
            cH.TextAlign = HorizontalAlignment.Center
            lvData.Columns.Add(cH)
        Next

    End Sub
    ''' <summary>
    ''' Builds one list row for each pair of home notice and target index that has an entry in
    ''' either result set and for which the host returns a notice. For each home ID, the host
    ''' supplies the target indexes through RequestIndexData. The ITU item is looked up by home ID
    ''' alone, and the subcommittee item by target index and home ID. Rows are collected first and
    ''' added in one batch, so the list is cleared only once.
    ''' </summary>
    Private Sub DisplayData()

        'objects to store all the listview items
        Dim col As New List(Of ListViewItem)

        'Get the list of notices to be analysed from this subcommittee
        Dim colSC As New List(Of Integer)
        If Not dataITU Is Nothing Then
            colSC = dataITU.RetrieveNoticeList
        End If

        'Get the list of notices to be analysed by the ITU
        Dim colITU As New List(Of Integer)
        If Not dataSC Is Nothing Then
            colITU = dataSC.RetrieveNoticeList
        End If

        'Create combined list of items to be displayed
        Dim combinedList As List(Of Integer) = colSC.Union(colITU).ToList
        combinedList.Sort()

        'Create a hash-set of unique 'home' notices
        Dim uniqueList As New HashSet(Of Integer)
        If Not combinedList Is Nothing Then
            For Each h In combinedList
                uniqueList.Add(h)
            Next
        End If

        'Cycle across all unique 'home' notices
        For Each home_id In uniqueList

            'Retrieve "home" notice
            Dim reqArgs As New RequestIndexDataEventArgs(home_id, New List(Of Integer))
            ' The host fills reqArgs.lstIndex during the event. If no handler is attached, the
            ' list stays empty and this home ID contributes no rows.
            OnRequestIndexData(reqArgs)
            Dim colTargets As List(Of Integer) = reqArgs.lstIndex

            'Find the home notice
            Dim itemITU As NoticeLevelData.Item = Nothing
            If Not dataITU Is Nothing Then
                ' Looked up once per home ID, so the same ITU item applies to every target in the
                ' inner loop. Only the subcommittee item varies per target.
                itemITU = dataITU.FindItem(home_id)
            End If

            'Iterate through all interfering notices
            For Each targetIndex In colTargets

                'Grab "interferer" data for this ITU run
                Dim itemSC As NoticeLevelData.Item = Nothing
                If Not dataSC Is Nothing Then
                    itemSC = dataSC.FindItem(targetIndex, home_id)
                End If

                'if the interference notice was defined in either ITU data or that of the subcommittee
                If itemITU IsNot Nothing OrElse itemSC IsNot Nothing Then

                    'retrieve the notice
                    Dim reqArgsTarget As New RequestHomeDataEventArgs(targetIndex, home_id, Nothing)
                    ' A Nothing notice from the host skips the row entirely, even when one of the
                    ' result sets contains the pair.
                    OnRequestHomeData(reqArgsTarget)
                    Dim iTarget As FilingData.NoticeData = reqArgsTarget.Notice

                    If Not iTarget Is Nothing Then

                        '#Create the subitems
                        Dim col1 As New List(Of ctrlListViewExtended.SubItem)

                        'retrieve the colour code
                        Dim fndColour As System.Nullable(Of Color) = ColourRow(itemITU, itemSC)

                        'determine whether to display C / R / A / O

                        Dim blnC As Boolean = (itemITU IsNot Nothing AndAlso itemITU.code.HasFlag(NoticeLevelData.Item.flagsCode.Causing)) _
                            OrElse (itemSC IsNot Nothing AndAlso itemSC.code.HasFlag(NoticeLevelData.Item.flagsCode.Causing))

                        ' Each flag is shown when either set carries it. For example, Causing
                        ' present only in the ITU item and Receiving present only in the
                        ' subcommittee item shows both C and R, and the cell colours then indicate
                        ' which set each came from.
                        Dim blnR As Boolean = (itemITU IsNot Nothing AndAlso itemITU.code.HasFlag(NoticeLevelData.Item.flagsCode.Receiving)) _
                            OrElse (itemSC IsNot Nothing AndAlso itemSC.code.HasFlag(NoticeLevelData.Item.flagsCode.Receiving))

                        Dim blnA As Boolean = (itemITU IsNot Nothing AndAlso itemITU.code.HasFlag(NoticeLevelData.Item.flagsCode.Arc)) _
                            OrElse (itemSC IsNot Nothing AndAlso itemSC.code.HasFlag(NoticeLevelData.Item.flagsCode.Arc))

                        Dim blnO As Boolean = (itemITU IsNot Nothing AndAlso itemITU.code.HasFlag(NoticeLevelData.Item.flagsCode.Opt)) _
                            OrElse (itemSC IsNot Nothing AndAlso itemSC.code.HasFlag(NoticeLevelData.Item.flagsCode.Opt))

                        'update the text for each column
                        For Each column As ColumnHeader In lvData.Columns
                            Dim subItem As ctrlListViewExtended.SubItem = Nothing
                            Dim cC As System.Nullable(Of Color)

                            ' Each subitem takes display text plus a raw value (a string, Single,
                            ' enum or integer). The orbSep column passes the separation as a
                            ' Single, and ntcID passes the integer ID.
                            Select Case column.Name
                                Case "adm" : subItem = New ctrlListViewExtended.SubItem(iTarget.Admin, iTarget.Admin)
                                Case "netOrg" : subItem = New ctrlListViewExtended.SubItem(iTarget.NetworkOrganisation, iTarget.NetworkOrganisation)
                                Case "netName" : subItem = New ctrlListViewExtended.SubItem(iTarget.SatelliteNetworkName, iTarget.SatelliteNetworkName)
                                Case "orbPos" : subItem = New ctrlListViewExtended.SubItem(OrbitalPosition(iTarget.OrbitalPosition), iTarget.OrbitalPosition)
                                Case "orbSep" :
                                    ' A separation needs both longitudes. If either notice has no
                                    ' orbital position, as for a non-geostationary one, the cell
                                    ' shows "-".
                                    If iTarget.OrbitalPosition.HasValue AndAlso data.iNotice.OrbitalPosition.HasValue Then
                                        Dim sep As Single = FilingData.GeoData.OrbitalSeparation(iTarget.OrbitalPosition.Value, data.iNotice.OrbitalPosition.Value)
                                        subItem = New ctrlListViewExtended.SubItem(sep.ToString, sep)
                                    Else
                                        subItem = New ctrlListViewExtended.SubItem("-", "-")
                                    End If
                                Case "ntfRsn" : subItem = New ctrlListViewExtended.SubItem(iTarget.NotificationReason.ToString, iTarget.NotificationReason)
                                Case "status"
                                    Dim status As String = "T"
                                    Dim statusValue As Integer
                                    ' Only a ProcessingStatus that parses to 50 shows A. Any other
                                    ' number, and any text that does not parse, shows T.
                                    If Integer.TryParse(iTarget.ProcessingStatus, statusValue) Then
                                        If statusValue = 50 Then status = "A"
                                    End If
                                    subItem = New ctrlListViewExtended.SubItem(status, status)
                                Case "ntcID" : subItem = New ctrlListViewExtended.SubItem(iTarget.NoticeID.ToString, iTarget.NoticeID)
                                Case "C"
                                    If blnC Then
                                        subItem = New ctrlListViewExtended.SubItem("C", "C")
                                    Else
                                        subItem = New ctrlListViewExtended.SubItem("", "")
                                    End If
                                Case "R"
                                    If blnR Then
                                        subItem = New ctrlListViewExtended.SubItem("R", "R")
                                    Else
                                        subItem = New ctrlListViewExtended.SubItem("", "")
                                    End If
                                Case "Arc"
                                    If blnA Then
                                        subItem = New ctrlListViewExtended.SubItem("A", "A")
                                    Else
                                        subItem = New ctrlListViewExtended.SubItem("", "")
                                    End If
                                Case "Opt"
                                    If blnO Then
                                        subItem = New ctrlListViewExtended.SubItem("O", "O")
                                    Else
                                        subItem = New ctrlListViewExtended.SubItem("", "")
                                    End If

                            End Select

                            '#Colour the subitem
                            'retrieve the colour code for this cell
                            cC = Nothing
                            ' ColourCell is consulted only when no row colour applies. That
                            ' happens when both items exist, when a subcommittee-only item needs
                            ' no comment, or when the two analyses are not both Completed, in
                            ' which case ColourCell also returns no colour.
                            If Not fndColour.HasValue Then cC = ColourCell(itemITU, itemSC, column.Name)

                            If fndColour.HasValue Then
                                subItem.backColor = fndColour.Value
                            ElseIf cC.HasValue Then
                                subItem.backColor = cC.Value
                            End If

                            If Not subItem Is Nothing Then col1.Add(subItem)
                        Next

                        ' The tag holds a fresh ItemCache for the target index. Its dictionaries
                        ' stay empty and blnProcessed stays False until a double-click runs the
                        ' analysis for this row.
                        Dim lvItem As ListViewItem = New ctrlListViewExtended.Item(Nothing, col1).ToItem(lvData.Font)
                        lvItem.Tag = New ItemCache(targetIndex)
                        col.Add(lvItem)
                    End If

                End If

            Next

        Next

        'Add the data to the list box
        lvData.Items.Clear()
        ' With rows, the list panel is shown and the message panel is hidden. With none, the
        ' message panel shows the no-data text and its refresh button is hidden.
        If col.Count > 0 Then

            '#Populate the listview
            lvData.BeginUpdate()
            lvData.Items.AddRange(col.ToArray)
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
    ''' Formats a longitude given in degrees. Negative values are west and zero or positive values
    ''' are east: for example, -15.5 gives "15.5 W" and 30 gives "30 E". A missing position is shown
    ''' as NGSO.
    ''' </summary>
    Private Function OrbitalPosition(orbPos As System.Nullable(Of Single)) As String
        If Not orbPos.HasValue Then
            Return "NGSO"
        ElseIf orbPos < 0 Then
            Return Math.Abs(orbPos.Value).ToString & " W"
        Else
            Return Math.Abs(orbPos.Value).ToString & " E"
        End If
    End Function
    ''' <summary>
    ''' The browse and analysis buttons require exactly one selected row. Each analysis menu entry
    ''' is further gated on whether its module is available, and those entries are updated only when
    ''' a single row is selected.
    ''' </summary>
    Private Sub UpdateButtons()

        'clear all
        toolBrowseData.Enabled = False
        toolAnalysis.Enabled = False

        'If an item is selected, then enable the filing data and evaluation buttons
        If lvData.SelectedItems.Count = 1 Then
            toolBrowseData.Enabled = True
            toolAnalysis.Enabled = True
            mnuAnalysisAP8.Enabled = MODULE_AP8.Available
            mnuAnalysisCI.Enabled = MODULE_CI.Available
            mnuAnalysisPFD.Enabled = MODULE_PFD.Available
        End If

    End Sub
#End Region
#Region "COLOURING OF DATA"
    ''' <summary>
    ''' Chooses a whole-row colour based on which result sets contain the pair, and lowers State to
    ''' the matching level. Both sets present gives no row colour; ITU only gives yellow.
    ''' Subcommittee only gives red when a comment is required, or blue when a comment is optional.
    ''' If either analysis is not Completed, no colour is chosen and State is held at or below
    ''' B_SC_ITU.
    ''' </summary>
    Private Function ColourRow(itemITU As NoticeLevelData.Item, itemSC As NoticeLevelData.Item) As System.Nullable(Of Color)
        Dim fndColor As System.Nullable(Of Color) = Nothing

        'Update the colour of the cell.
        If analysisITU = ItemTag.enumprocessState.Completed AndAlso analysisSC = ItemTag.enumprocessState.Completed Then

            'Set the current state of the tab to the least preferred state possible
            If Not itemITU Is Nothing AndAlso Not itemSC Is Nothing Then
                ' State is assigned only when lowering it. As a result, State ends at the lowest
                ' level met across all rows, and StateChanged is not raised for unchanged values.
                If State > tabState.B_SC_ITU Then State = tabState.B_SC_ITU
            ElseIf Not itemITU Is Nothing Then
                If State > tabState.D_notSC_ITU Then State = tabState.D_notSC_ITU
                fndColor = frmIFICProcessing.COLOUR_YELLOW
            ElseIf Not itemSC Is Nothing Then
                ' RequireComment takes precedence over OptionalComment. A subcommittee-only item
                ' with neither flag returns no colour and leaves State unchanged, so its flag
                ' cells are then judged by ColourCell.
                If itemSC.RequireComment Then
                    If State > tabState.A_SC_notITU Then State = tabState.A_SC_notITU
                    fndColor = frmIFICProcessing.COLOUR_RED
                ElseIf itemSC.OptionalComment Then
                    If State > tabState.C_SCoptional_notITU Then State = tabState.C_SCoptional_notITU
                    fndColor = frmIFICProcessing.COLOUR_BLUE
                End If
            End If

        ElseIf State > tabState.B_SC_ITU Then : State = tabState.B_SC_ITU
        End If

        Return fndColor
    End Function
    ''' <summary>
    ''' Colours one flag cell when the two sets disagree on that flag. A flag set only in ITU gives
    ''' yellow; set only in the subcommittee item it gives red (blue for Opt). Set in both or
    ''' neither leaves the default colour, and non-flag columns are never coloured. When both
    ''' analyses are Completed, DisplayData reaches this method only with both items present or with
    ''' a subcommittee item alone, because ITU-only rows take the yellow row colour. So itemSC is
    ''' never Nothing at the reads below.
    ''' </summary>
    Private Function ColourCell(itemITU As NoticeLevelData.Item, itemSC As NoticeLevelData.Item, columnName As String) As System.Nullable(Of Color)

        'determine whether to display C / R / O
        Dim fndColor As System.Nullable(Of Color) = Nothing

        'colour cell depending on the status of each column
        If analysisITU = ItemTag.enumprocessState.Completed AndAlso analysisSC = ItemTag.enumprocessState.Completed Then
            Select Case columnName

                ' Example: Causing flagged in ITU but not in the subcommittee item gives yellow;
                ' flagged in the subcommittee item but not in ITU gives red; flagged in both gives
                ' no colour.
                Case "C"
                    Dim ITU_C As Boolean = itemITU IsNot Nothing AndAlso itemITU.code.HasFlag(NoticeLevelData.Item.flagsCode.Causing)
                    Dim SC_C As Boolean = itemSC.code.HasFlag(NoticeLevelData.Item.flagsCode.Causing)
                    If ITU_C AndAlso SC_C Then
                        'Do nothing - already default colour.
                    ElseIf ITU_C Then : fndColor = frmIFICProcessing.COLOUR_YELLOW
                    ElseIf SC_C Then : fndColor = frmIFICProcessing.COLOUR_RED
                    End If

                Case "R"
                    Dim ITU_R As Boolean = itemITU IsNot Nothing AndAlso itemITU.code.HasFlag(NoticeLevelData.Item.flagsCode.Receiving)
                    Dim SC_R As Boolean = itemSC.code.HasFlag(NoticeLevelData.Item.flagsCode.Receiving)
                    If ITU_R AndAlso SC_R Then
                        'Do nothing - already default colour.
                    ElseIf ITU_R Then : fndColor = frmIFICProcessing.COLOUR_YELLOW
                    ElseIf SC_R Then : fndColor = frmIFICProcessing.COLOUR_RED
                    End If

                Case "Arc"
                    Dim ITU_A As Boolean = itemITU IsNot Nothing AndAlso itemITU.code.HasFlag(NoticeLevelData.Item.flagsCode.Arc)
                    Dim SC_A As Boolean = itemSC.code.HasFlag(NoticeLevelData.Item.flagsCode.Arc)
                    If ITU_A AndAlso SC_A Then
                        'Do nothing - already default colour.
                    ElseIf ITU_A Then : fndColor = frmIFICProcessing.COLOUR_YELLOW
                    ElseIf SC_A Then : fndColor = frmIFICProcessing.COLOUR_RED
                    End If

                ' For Opt, the subcommittee-only colour is blue rather than red, matching the
                ' colour ColourRow uses for an optional comment.
                Case "Opt"
                    Dim ITU_O As Boolean = itemITU IsNot Nothing AndAlso itemITU.code.HasFlag(NoticeLevelData.Item.flagsCode.Opt)
                    Dim SC_O As Boolean = itemSC.code.HasFlag(NoticeLevelData.Item.flagsCode.Opt)
                    If ITU_O AndAlso SC_O Then
                        'do nothing - matched case.
                    ElseIf ITU_O Then : fndColor = frmIFICProcessing.COLOUR_YELLOW
                    ElseIf SC_O Then : fndColor = frmIFICProcessing.COLOUR_BLUE
                    End If
            End Select
        End If

        'return results
        Return fndColor
    End Function
#End Region
#Region "RETRIEVE VICTIM / INTERFERER DATA"
    ''' <summary>
    ''' Resolves the two notices for the selected row, for use by the analysis menu entries. iNotice
    ''' becomes data.iNotice, the notice being processed. vNotice is the row's notice, fetched from
    ''' the host with the cache index and the ID in SubItems(7); it is Nothing if the host supplies
    ''' no notice. Returns False and leaves both ByRef arguments untouched unless exactly one row is
    ''' selected, its tag is an ItemCache and the ID text parses as an integer.
    ''' </summary>
    Private Function RetrieveVictimInterfererData(ByRef vNotice As FilingData.NoticeData, ByRef iNotice As FilingData.NoticeData) As Boolean
        'behavior
        'if all are selected, generate the analysis form
        If lvData.SelectedItems.Count = 1 Then
            Dim item = lvData.SelectedItems(0)
            Dim intNoticeID As Integer
            If TypeOf (item.Tag) Is ItemCache AndAlso Integer.TryParse(item.SubItems(7).Text, intNoticeID) Then
                If TypeOf (item.Tag) Is ItemCache Then

                    Dim selCache As ItemCache = DirectCast(item.Tag, ItemCache)
                    iNotice = data.iNotice
                    Dim reqArgsVictim As New RequestHomeDataEventArgs(selCache.Index, intNoticeID, Nothing)
                    ' The same request shape DisplayData used to build the row, so the host
                    ' returns the notice shown in that row.
                    OnRequestHomeData(reqArgsVictim)
                    vNotice = reqArgsVictim.Notice

                    Return True
                End If
            End If
        End If

        'otherwise shown an error message
        Return False
    End Function
#End Region
#Region "AppendixCache STRUCTURE"
    ''' <summary>
    ''' Per-row store of analysis output, keyed by "victim class vs. interferer class". dictC, dictR
    ''' and dictOpt hold Appendix 8 results with their frequencies, dictArc and dictFO hold
    ''' frequencies only, and dictCRes554 holds Res554ResultData. Index is the target index passed
    ''' to RequestHomeData, and blnProcessed tells the selection handler whether the dictionaries
    ''' can be displayed.
    ''' </summary>
    <Serializable()> _
    Private Class ItemCache
        Public dictC As New Dictionary(Of String, ctrlAppendix8ResultByCategory.Appendix8ResultData)
        Public dictCRes554 As New Dictionary(Of String, ctrlRes554ResultByCategory.Res554ResultData)
        Public dictR As New Dictionary(Of String, ctrlAppendix8ResultByCategory.Appendix8ResultData)
        Public dictArc As New Dictionary(Of String, ctrlFreqResultByCategory.FreqResultData)
        Public dictFO As New Dictionary(Of String, ctrlFreqResultByCategory.FreqResultData)
        Public dictOpt As New Dictionary(Of String, ctrlAppendix8ResultByCategory.Appendix8ResultData)

        ''' <summary>
        ''' -1 is the value for a cache built with the parameterless constructor. Clone uses that
        ''' constructor and then copies the real index across.
        ''' </summary>
        Public Index As Integer = -1
        Public blnProcessed As Boolean = False

        Public Sub New()
        End Sub
        Public Sub New(ByVal intIndex As Integer)
            Index = intIndex
        End Sub

        ''' <summary>
        ''' Each dictionary is copied into a new one, so later Add calls on the original do not
        ''' reach the clone. The entries themselves are the original's, not deep copies of them.
        ''' </summary>
        Public Function Clone() As ItemCache
            Dim itemCache As New ItemCache
            itemCache.dictC = New Dictionary(Of String, ctrlAppendix8ResultByCategory.Appendix8ResultData)(dictC)
            itemCache.dictCRes554 = New Dictionary(Of String, ctrlRes554ResultByCategory.Res554ResultData)(dictCRes554)
            itemCache.dictR = New Dictionary(Of String, ctrlAppendix8ResultByCategory.Appendix8ResultData)(dictR)
            itemCache.dictArc = New Dictionary(Of String, ctrlFreqResultByCategory.FreqResultData)(dictArc)
            itemCache.dictOpt = New Dictionary(Of String, ctrlAppendix8ResultByCategory.Appendix8ResultData)(dictOpt)
            itemCache.dictFO = New Dictionary(Of String, ctrlFreqResultByCategory.FreqResultData)(dictFO)

            '#Assign what you can
            itemCache.Index = Index
            itemCache.blnProcessed = blnProcessed

            Return itemCache
        End Function
    End Class
#End Region

    'control for the results form
    Private WithEvents ap5 As New Coordination.Appendix5

    ''' <summary>
    ''' Cache of the row currently being analysed. It is set before ap5 runs and cleared after the
    ''' run, and the ap5 result handlers below write into it.
    ''' </summary>
    Private curItemCache As ItemCache
    ''' <summary>
    ''' Non-Nothing while a run is in progress. PerformNetworkAnalysis treats it as its busy flag,
    ''' and its Finally block disposes it and resets it to Nothing.
    ''' </summary>
    Private csCalculate As CancellationTokenSource = Nothing
    ''' <summary>
    ''' The last item requested while a run was busy. A later request overwrites an earlier one, so
    ''' only the newest queued item runs next.
    ''' </summary>
    Private objQueuePerformNetworkAnalysis As ListViewItem = Nothing
    ''' <summary>
    ''' The item of the active run, used to avoid cancelling that run when the same item is
    ''' requested again.
    ''' </summary>
    Private objPerformNetworkAnalysis As ListViewItem = Nothing

    ''' <summary>
    ''' An Async Sub, so callers do not wait for it. The row's notice is fetched from the host as
    ''' the home notice and data.iNotice is taken as the victim. Appendix 5 data is loaded for both
    ''' on worker threads, and then ap5 runs, with its events filling curItemCache. On completion
    ''' the cache is marked processed, the row's tag is replaced with a clone, and the selection
    ''' handler is re-run to display the results.
    ''' </summary>
    Private Async Sub PerformNetworkAnalysis(objItem As ListViewItem)
        'define a cancellation token so that we can calculate a new value before the prior calculation has completed
        If Not csCalculate Is Nothing Then

            'cancel the current calculation and run again
            objQueuePerformNetworkAnalysis = objItem
            ' Re-requesting the item that is already running only queues it without cancelling.
            ' The Finally block then starts that item again after the current run ends.
            If objItem IsNot objPerformNetworkAnalysis Then
                csCalculate.Cancel()
            End If
            Exit Sub

        End If

        'remove any previous operations from the queue.
        objQueuePerformNetworkAnalysis = Nothing
        objPerformNetworkAnalysis = objItem

        'generate the progress class
        Dim progress As New Progress(Of Coordination.ProgressEventArgs)
        ' A Progress(Of T) created on the UI thread captures its SynchronizationContext, so
        ' ProgressChanged is posted back to the UI thread even when reports come from the worker
        ' running ap5.
        AddHandler progress.ProgressChanged, AddressOf ProgressChanged
        csCalculate = New CancellationTokenSource

        'Show the loading message.
        Me.ctrlResult.ShowLoading(Me.csCalculate)

        Try
            Dim intNoticeID As Integer
            ' The ID comes from column 7 (ntcID) and the target index from the ItemCache. If
            ' either is missing, the run produces no output and goes straight to Finally.
            If Integer.TryParse(objItem.SubItems(7).Text, intNoticeID) AndAlso TypeOf (objItem.Tag) Is ItemCache Then

                'retrieve the victim, interferer [home] and [target] notice
                Dim iHome As FilingData.NoticeData
                Dim iVic As FilingData.NoticeData

                'retrieve the cache and the victim notice
                curItemCache = DirectCast(objItem.Tag, ItemCache)
                iVic = data.iNotice
                Dim reqArgsTarget As New RequestHomeDataEventArgs(curItemCache.Index, intNoticeID, Nothing)
                OnRequestHomeData(reqArgsTarget)
                iHome = reqArgsTarget.Notice

                If Not iHome Is Nothing AndAlso Not iVic Is Nothing Then

                    'indicate progress
                    ctrlResult.ShowProgress(-1, "Retrieving data for " & iHome.ToString)

                    'Retrieve the home data
                    Await Task.Run(Function() iHome.PopulateAppendix5Data(Nothing, csCalculate.Token))

                    'indicate progress
                    ctrlResult.ShowProgress(-1, "Retrieving data for " & iVic.ToString)

                    'Retrieve the target data
                    Await Task.Run(Function() iVic.PopulateAppendix5Data(Nothing, csCalculate.Token))

                    'Report status
                    ctrlResult.ShowProgress(-1, "Performing Appendix 5 Analysis (" & iVic.ToString & " vs. " & iHome.ToString & ")")
                    ' The handlers below write into curItemCache as ap5 reports results, so
                    ' curItemCache must stay assigned until this Await returns.
                    Await Task.Run(Function() ap5.Run(New Coordination.Data.cNoticeData(iHome), New Coordination.Data.cNoticeData(iVic), progress, csCalculate.Token))

                    'Finalise the update.
                    curItemCache.blnProcessed = True
                    ' The tag receives a clone, so the dictionaries passed to the result control
                    ' are separate from the ones the handlers wrote into.
                    objItem.Tag = curItemCache.Clone
                    curItemCache = Nothing

                    'Refresh the selected item.
                    lvData_SelectedIndexChanged(Nothing, Nothing)

                End If
            End If
        Catch ex As System.OperationCanceledException
            ' On cancellation, the result pane is reset only if this item is still the selected
            ' one, so another item's display is left alone. A cancelled row keeps blnProcessed
            ' False and shows no data until it is run again.
            If lvData.SelectedItems.Count = 1 AndAlso lvData.SelectedItems(0) Is objItem Then
                ctrlResult.ShowNoData()
            End If
        Finally
            ' Runs on every exit path. The progress handler is detached, and the source is
            ' disposed and cleared so the next call is not treated as busy. Any queued item is
            ' then started by calling this method again.
            RemoveHandler progress.ProgressChanged, AddressOf ProgressChanged

            If Not csCalculate Is Nothing Then
                csCalculate.Dispose()
                csCalculate = Nothing
            End If
            If Not objQueuePerformNetworkAnalysis Is Nothing Then
                PerformNetworkAnalysis(objQueuePerformNetworkAnalysis)
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Reports that arrive after cancellation has been requested are dropped, so a cancelled run's
    ''' progress does not overwrite what the result pane shows.
    ''' </summary>
    Private Sub ProgressChanged(sender As Object, e As Coordination.ProgressEventArgs)
        If csCalculate.IsCancellationRequested Then Exit Sub
        ctrlResult.ShowProgress(e.intPercent, e.strMessage)
    End Sub
    ''' <summary>
    ''' ap5 errors, warnings and messages are forwarded unchanged to this control's own events.
    ''' </summary>
    Private Sub ap5_ErrorOccurred(sender As Object, e As InterfaceDataEventArgs) Handles ap5.ErrorOccurred
        OnErrorOccurred(e)
    End Sub
    Private Sub ap5_MessageOccurred(sender As Object, e As InterfaceDataEventArgs) Handles ap5.MessageOccurred
        OnMessageOccurred(e)
    End Sub
    Private Sub ap5_WarningOccurred(sender As Object, e As InterfaceDataEventArgs) Handles ap5.WarningOccurred
        OnWarningOccurred(e)
    End Sub

    Private Sub ap5_No9_7_AP8_CaseI_Overall(sender As Object, e As Coordination.Appendix5.AP8ResultEventArgs) Handles ap5.No9_7_AP8_CaseI_Overall
        'check that the data was calculated within the 9.7 requirements
        If TypeOf (e.Data) Is Appendix5.Data9_7 AndAlso TypeOf (e.Result) Is Appendix8.ResultOverall_CaseI Then
            Dim data As Appendix5.Data9_7 = CType(e.Data, Appendix5.Data9_7)
            Dim result As Appendix8.ResultOverall_CaseI = CType(e.Result, Appendix8.ResultOverall_CaseI)

            'generate the notice details
            Dim item As ItemCache = curItemCache

            'iterate through all requested classes and insert into the relevant place
            For Each vClass In data.vServiceClasses
                For Each iClass In data.iServiceClasses
                    ' Class names come from the enum's TypeConverter, so the key text follows the
                    ' converter's strings, with the victim class first and " vs. " between the two
                    ' names.
                    Dim strVictimClass As String = System.ComponentModel.TypeDescriptor.GetConverter(GetType(FilingData.ServiceClassData.typClass)).ConvertToString(vClass)
                    Dim strInterferClass As String = System.ComponentModel.TypeDescriptor.GetConverter(GetType(FilingData.ServiceClassData.typClass)).ConvertToString(iClass)
                    Dim strClasses As String = strVictimClass & " vs. " & strInterferClass

                    'add the frequency to the appropriate cell / row.
                    Select Case data.blnType
                        Case Appendix5.typInterference.typCausing
                            Dim objReqData As ctrlAppendix8ResultByCategory.Appendix8ResultData
                            If data.blnOptional Then
                                ' An entry is created on first use with empty downlink and uplink
                                ' frequency sets and no result. The first result seen for the key
                                ' is then stored unconditionally.
                                If Not item.dictOpt.ContainsKey(strClasses) Then item.dictOpt.Add(strClasses, New ctrlAppendix8ResultByCategory.Appendix8ResultData(New Frequencies, New Frequencies, Nothing))
                                objReqData = item.dictOpt(strClasses)
                            Else
                                If Not item.dictC.ContainsKey(strClasses) Then item.dictC.Add(strClasses, New ctrlAppendix8ResultByCategory.Appendix8ResultData(New Frequencies, New Frequencies, Nothing))
                                objReqData = item.dictC(strClasses)
                            End If
                            If objReqData.result Is Nothing Then
                                objReqData.result = result
                            ElseIf objReqData.result.DeltaT < result.CalculateDeltaT Then
                                objReqData.result = result
                            End If

                            Select Case result.dirGenerated
                                ' Directions other than downlink and uplink add no frequencies,
                                ' although the result may still have been stored above.
                                Case FilingData.BeamData.typEmissionDirection.Downlink : objReqData.freqDn = objReqData.freqDn.Union(data.freq)
                                Case FilingData.BeamData.typEmissionDirection.Uplink : objReqData.freqUp = objReqData.freqUp.Union(data.freq)
                            End Select
                        Case Appendix5.typInterference.typReceiving
                            Dim objReqData As ctrlAppendix8ResultByCategory.Appendix8ResultData
                            If data.blnOptional Then
                                If Not item.dictOpt.ContainsKey(strClasses) Then item.dictOpt.Add(strClasses, New ctrlAppendix8ResultByCategory.Appendix8ResultData(New Frequencies, New Frequencies, Nothing))
                                objReqData = item.dictOpt(strClasses)
                            Else
                                If Not item.dictR.ContainsKey(strClasses) Then item.dictR.Add(strClasses, New ctrlAppendix8ResultByCategory.Appendix8ResultData(New Frequencies, New Frequencies, Nothing))
                                objReqData = item.dictR(strClasses)
                            End If
                            If objReqData.result Is Nothing Then
                                objReqData.result = result
                            ElseIf objReqData.result.DeltaT < result.CalculateDeltaT Then
                                objReqData.result = result
                            End If

                            Select Case result.dirGenerated
                                Case FilingData.BeamData.typEmissionDirection.Downlink : objReqData.freqDn = objReqData.freqDn.Union(data.freq)
                                Case FilingData.BeamData.typEmissionDirection.Uplink : objReqData.freqUp = objReqData.freqUp.Union(data.freq)
                            End Select
                    End Select
                Next
            Next
            item = Nothing
        End If
    End Sub
    Private Sub ap5_No9_7_AP8_CaseII_Overall(sender As Object, e As Coordination.Appendix5.AP8ResultEventArgs) Handles ap5.No9_7_AP8_CaseII_Overall
        'Do Nothing - multiple epfd cases will be calculated for each interferer.
    End Sub
    Private Sub ap5_No9_7_AP8_CaseII(sender As Object, e As Coordination.Appendix5.AP8ResultEventArgs) Handles ap5.No9_7_AP8_CaseII
        'check that the data was calculated within the 9.7 requirements
        If TypeOf (e.Data) Is Appendix5.Data9_7 AndAlso TypeOf (e.Result) Is Appendix8.ResultCaseII Then
            Dim data As Appendix5.Data9_7 = CType(e.Data, Appendix5.Data9_7)
            Dim result As Appendix8.ResultCaseII = CType(e.Result, Appendix8.ResultCaseII)

            'generate the notice details
            Dim item As ItemCache = curItemCache

            'iterate through all requested classes and insert into the relevant place
            For Each vClass In data.vServiceClasses
                For Each iClass In data.iServiceClasses
                    Dim strVictimClass As String = System.ComponentModel.TypeDescriptor.GetConverter(GetType(FilingData.ServiceClassData.typClass)).ConvertToString(vClass)
                    Dim strInterferClass As String = System.ComponentModel.TypeDescriptor.GetConverter(GetType(FilingData.ServiceClassData.typClass)).ConvertToString(iClass)
                    Dim strClasses As String = strVictimClass & " vs. " & strInterferClass

                    'add the frequency to the appropriate cell / row.
                    Select Case data.blnType
                        Case Appendix5.typInterference.typCausing
                            Dim objReqData As ctrlAppendix8ResultByCategory.Appendix8ResultData
                            If data.blnOptional Then
                                If Not item.dictOpt.ContainsKey(strClasses) Then item.dictOpt.Add(strClasses, New ctrlAppendix8ResultByCategory.Appendix8ResultData(New Frequencies, New Frequencies, Nothing))
                                objReqData = item.dictOpt(strClasses)
                            Else
                                If Not item.dictC.ContainsKey(strClasses) Then item.dictC.Add(strClasses, New ctrlAppendix8ResultByCategory.Appendix8ResultData(New Frequencies, New Frequencies, Nothing))
                                objReqData = item.dictC(strClasses)
                            End If
                            If objReqData.result Is Nothing Then
                                objReqData.result = result
                            ElseIf objReqData.result.DeltaToverT < result.Result.DeltaToverT Then
                                objReqData.result = result
                            End If

                            Select Case result.vGroup.Parent.Direction
                                Case FilingData.BeamData.typEmissionDirection.Downlink : objReqData.freqDn = objReqData.freqDn.Union(data.freq)
                                Case FilingData.BeamData.typEmissionDirection.Uplink : objReqData.freqUp = objReqData.freqUp.Union(data.freq)
                            End Select
                        Case Appendix5.typInterference.typReceiving
                            If Not data.blnOptional AndAlso Not item.dictR.ContainsKey(strClasses) Then item.dictR.Add(strClasses, New ctrlAppendix8ResultByCategory.Appendix8ResultData(New Frequencies, New Frequencies, Nothing))
                            Dim objReqData As ctrlAppendix8ResultByCategory.Appendix8ResultData
                            If data.blnOptional Then
                                If Not item.dictOpt.ContainsKey(strClasses) Then item.dictOpt.Add(strClasses, New ctrlAppendix8ResultByCategory.Appendix8ResultData(New Frequencies, New Frequencies, Nothing))
                                objReqData = item.dictOpt(strClasses)
                            Else
                                If Not item.dictR.ContainsKey(strClasses) Then item.dictR.Add(strClasses, New ctrlAppendix8ResultByCategory.Appendix8ResultData(New Frequencies, New Frequencies, Nothing))
                                objReqData = item.dictR(strClasses)
                            End If
                            If objReqData.result Is Nothing Then
                                objReqData.result = result
                            ElseIf objReqData.result.DeltaToverT < result.DeltaToverT Then
                                objReqData.result = result
                            End If

                            Select Case result.vGroup.Parent.Direction
                                Case FilingData.BeamData.typEmissionDirection.Downlink : objReqData.freqDn = objReqData.freqDn.Union(data.freq)
                                Case FilingData.BeamData.typEmissionDirection.Uplink : objReqData.freqUp = objReqData.freqUp.Union(data.freq)
                            End Select
                    End Select
                Next
            Next
            item = Nothing
        End If
    End Sub
    Private Sub ap5_No9_7_AP8_Downlink(sender As Object, e As Coordination.Appendix5.AP8ResultEventArgs) Handles ap5.No9_7_AP8_Downlink
        'check that the data was calculated within the 9.7 requirements
        If TypeOf (e.Data) Is Appendix5.Data9_7 AndAlso TypeOf (e.Result) Is Appendix8.ResultCaseI_Downlink Then
            Dim data As Appendix5.Data9_7 = CType(e.Data, Appendix5.Data9_7)
            Dim result As Appendix8.ResultCaseI_Downlink = CType(e.Result, Appendix8.ResultCaseI_Downlink)

            'generate the notice details
            Dim item As ItemCache = curItemCache

            'iterate through all requested classes and insert into the relevant place
            For Each vClass In data.vServiceClasses
                For Each iClass In data.iServiceClasses
                    Dim strVictimClass As String = System.ComponentModel.TypeDescriptor.GetConverter(GetType(FilingData.ServiceClassData.typClass)).ConvertToString(vClass)
                    Dim strInterferClass As String = System.ComponentModel.TypeDescriptor.GetConverter(GetType(FilingData.ServiceClassData.typClass)).ConvertToString(iClass)
                    Dim strClasses As String = strVictimClass & " vs. " & strInterferClass

                    'add the frequency to the appropriate cell / row.
                    Select Case data.blnType
                        Case Appendix5.typInterference.typCausing
                            Dim objReqData As ctrlAppendix8ResultByCategory.Appendix8ResultData
                            If data.blnOptional AndAlso Me.Provision.Data <> Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_41 Then
                                If Not item.dictOpt.ContainsKey(strClasses) Then item.dictOpt.Add(strClasses, New ctrlAppendix8ResultByCategory.Appendix8ResultData(New Frequencies, New Frequencies, Nothing))
                                objReqData = item.dictOpt(strClasses)
                            Else
                                If Not item.dictC.ContainsKey(strClasses) Then item.dictC.Add(strClasses, New ctrlAppendix8ResultByCategory.Appendix8ResultData(New Frequencies, New Frequencies, Nothing))
                                objReqData = item.dictC(strClasses)
                            End If
                            If objReqData.result Is Nothing Then
                                objReqData.result = result
                            ElseIf objReqData.result.DeltaToverT < result.DeltaToverT Then
                                objReqData.result = result
                            End If

                            objReqData.freqDn = objReqData.freqDn.Union(data.freq)

                        Case Appendix5.typInterference.typReceiving
                            Dim objReqData As ctrlAppendix8ResultByCategory.Appendix8ResultData
                            If data.blnOptional AndAlso Me.Provision.Data <> Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_41 Then
                                If Not item.dictOpt.ContainsKey(strClasses) Then item.dictOpt.Add(strClasses, New ctrlAppendix8ResultByCategory.Appendix8ResultData(New Frequencies, New Frequencies, Nothing))
                                objReqData = item.dictOpt(strClasses)
                            Else
                                If Not item.dictR.ContainsKey(strClasses) Then item.dictR.Add(strClasses, New ctrlAppendix8ResultByCategory.Appendix8ResultData(New Frequencies, New Frequencies, Nothing))
                                objReqData = item.dictR(strClasses)
                            End If
                            If objReqData.result Is Nothing Then
                                objReqData.result = result
                            ElseIf objReqData.result.DeltaToverT < result.DeltaToverT Then
                                objReqData.result = result
                            End If

                            objReqData.freqDn = objReqData.freqDn.Union(data.freq)

                    End Select
                Next
            Next
            item = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Uplink counterpart of the downlink handler, with the same routing and the same 9.41 rule for
    ''' optional results; frequencies are always unioned into freqUp.
    ''' </summary>
    Private Sub ap5_No9_7_AP8_Uplink(sender As Object, e As Coordination.Appendix5.AP8ResultEventArgs) Handles ap5.No9_7_AP8_Uplink
        'check that the data was calculated within the 9.7 requirements
        If TypeOf (e.Data) Is Appendix5.Data9_7 AndAlso TypeOf (e.Result) Is Appendix8.ResultCaseI_Uplink Then
            Dim data As Appendix5.Data9_7 = CType(e.Data, Appendix5.Data9_7)
            Dim result As Appendix8.ResultCaseI_Uplink = CType(e.Result, Appendix8.ResultCaseI_Uplink)

            'generate the notice details
            Dim item As ItemCache = curItemCache

            'iterate through all requested classes and insert into the relevant place
            For Each vClass In data.vServiceClasses
                For Each iClass In data.iServiceClasses
                    Dim strVictimClass As String = System.ComponentModel.TypeDescriptor.GetConverter(GetType(FilingData.ServiceClassData.typClass)).ConvertToString(vClass)
                    Dim strInterferClass As String = System.ComponentModel.TypeDescriptor.GetConverter(GetType(FilingData.ServiceClassData.typClass)).ConvertToString(iClass)
                    Dim strClasses As String = strVictimClass & " vs. " & strInterferClass

                    'add the frequency to the appropriate cell / row.
                    Select Case data.blnType
                        Case Appendix5.typInterference.typCausing
                            Dim objReqData As ctrlAppendix8ResultByCategory.Appendix8ResultData
                            If data.blnOptional AndAlso Me.Provision.Data <> Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_41 Then
                                If Not item.dictOpt.ContainsKey(strClasses) Then item.dictOpt.Add(strClasses, New ctrlAppendix8ResultByCategory.Appendix8ResultData(New Frequencies, New Frequencies, Nothing))
                                objReqData = item.dictOpt(strClasses)
                            Else
                                If Not item.dictC.ContainsKey(strClasses) Then item.dictC.Add(strClasses, New ctrlAppendix8ResultByCategory.Appendix8ResultData(New Frequencies, New Frequencies, Nothing))
                                objReqData = item.dictC(strClasses)
                            End If

                            If objReqData.result Is Nothing Then
                                objReqData.result = result
                            ElseIf objReqData.result.DeltaToverT < result.DeltaToverT Then
                                objReqData.result = result
                            End If

                            objReqData.freqUp = objReqData.freqUp.Union(data.freq)

                        Case Appendix5.typInterference.typReceiving
                            Dim objReqData As ctrlAppendix8ResultByCategory.Appendix8ResultData
                            If data.blnOptional AndAlso Me.Provision.Data <> Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_41 Then
                                If Not item.dictOpt.ContainsKey(strClasses) Then item.dictOpt.Add(strClasses, New ctrlAppendix8ResultByCategory.Appendix8ResultData(New Frequencies, New Frequencies, Nothing))
                                objReqData = item.dictOpt(strClasses)
                            Else
                                If Not item.dictR.ContainsKey(strClasses) Then item.dictR.Add(strClasses, New ctrlAppendix8ResultByCategory.Appendix8ResultData(New Frequencies, New Frequencies, Nothing))
                                objReqData = item.dictR(strClasses)
                            End If

                            If objReqData.result Is Nothing Then
                                objReqData.result = result
                            ElseIf objReqData.result.DeltaToverT < result.DeltaToverT Then
                                objReqData.result = result
                            End If

                            objReqData.freqUp = objReqData.freqUp.Union(data.freq)
                    End Select
                Next
            Next
            item = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Records frequencies only, with no result object. For every class pair, the data's
    ''' frequencies are unioned into the dictArc entry's downlink or uplink set, chosen by the
    ''' direction of the victim group's parent beam.
    ''' </summary>
    Private Sub ap5_No9_7_Arc(sender As Object, e As Coordination.Appendix5.GroupResultEventArgs) Handles ap5.No9_7_Arc
        'check that the data was calculated within the 9.7 requirements
        If TypeOf (e.Data) Is Appendix5.Data9_7 Then
            Dim data As Appendix5.Data9_7 = CType(e.Data, Appendix5.Data9_7)

            'generate the notice details
            Dim item As ItemCache = curItemCache

            'iterate through all requested classes and insert into the relevant place
            For Each vClass In data.vServiceClasses
                For Each iClass In data.iServiceClasses
                    Dim strVictimClass As String = System.ComponentModel.TypeDescriptor.GetConverter(GetType(FilingData.ServiceClassData.typClass)).ConvertToString(vClass)
                    Dim strInterferClass As String = System.ComponentModel.TypeDescriptor.GetConverter(GetType(FilingData.ServiceClassData.typClass)).ConvertToString(iClass)
                    Dim strClasses As String = strVictimClass & " vs. " & strInterferClass

                    'check if the entry is already within the dictionary system.
                    If Not item.dictArc.ContainsKey(strClasses) Then item.dictArc.Add(strClasses, New ctrlFreqResultByCategory.FreqResultData(New Frequencies, New Frequencies))
                    Dim objFreq As ctrlFreqResultByCategory.FreqResultData = item.dictArc(strClasses)

                    Select Case e.vGroup.Parent.Direction
                        Case FilingData.BeamData.typEmissionDirection.Downlink : objFreq.freqDn = objFreq.freqDn.Union(data.freq)
                        Case FilingData.BeamData.typEmissionDirection.Uplink : objFreq.freqUp = objFreq.freqUp.Union(data.freq)
                    End Select
                Next
            Next
            item = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Same as the Arc handler, but the frequencies go into dictFO.
    ''' </summary>
    Private Sub ap5_No9_7_FO(ByVal sender As Object, ByVal e As Coordination.Appendix5.GroupResultEventArgs) Handles ap5.No9_7_FO
        'check that the data was calculated within the 9.7 requirements
        If TypeOf (e.Data) Is Appendix5.Data9_7 Then
            Dim data As Appendix5.Data9_7 = CType(e.Data, Appendix5.Data9_7)

            'generate the notice details
            Dim item As ItemCache = curItemCache

            'iterate through all requested classes and insert into the relevant place
            For Each vClass In data.vServiceClasses
                For Each iClass In data.iServiceClasses
                    Dim strVictimClass As String = System.ComponentModel.TypeDescriptor.GetConverter(GetType(FilingData.ServiceClassData.typClass)).ConvertToString(vClass)
                    Dim strInterferClass As String = System.ComponentModel.TypeDescriptor.GetConverter(GetType(FilingData.ServiceClassData.typClass)).ConvertToString(iClass)
                    Dim strClasses As String = strVictimClass & " vs. " & strInterferClass

                    'check if the entry is already within the dictionary system.
                    If Not item.dictFO.ContainsKey(strClasses) Then item.dictFO.Add(strClasses, New ctrlFreqResultByCategory.FreqResultData(New Frequencies, New Frequencies))
                    Dim objFreq As ctrlFreqResultByCategory.FreqResultData = item.dictFO(strClasses)

                    'add the frequency to the appropriate cell / row.
                    Select Case e.vGroup.Parent.Direction
                        Case FilingData.BeamData.typEmissionDirection.Downlink : objFreq.freqDn = objFreq.freqDn.Union(data.freq)
                        Case FilingData.BeamData.typEmissionDirection.Uplink : objFreq.freqUp = objFreq.freqUp.Union(data.freq)
                    End Select
                Next
            Next
            item = Nothing
        End If
    End Sub

    ''' <summary>
    ''' e.Data is used directly as typed by the event arguments, and causing and receiving are not
    ''' split, so every class pair goes into dictCRes554. A new entry is created holding the
    ''' incoming result, so the comparison on that first pass leaves it in place. Later results
    ''' replace it when their Limit.Delta is smaller, so each key keeps the lowest Delta.
    ''' </summary>
    Private Sub ap5_No9_7_Res554(sender As Object, e As Coordination.Appendix5.Res554ResultEventArgs) Handles ap5.No9_7_Res554
        'generate the notice details
        Dim item As ItemCache = curItemCache

        'iterate through all requested classes and insert into the relevant place
        For Each vClass In e.Data.vServiceClasses
            For Each iClass In e.Data.iServiceClasses
                Dim strVictimClass As String = System.ComponentModel.TypeDescriptor.GetConverter(GetType(FilingData.ServiceClassData.typClass)).ConvertToString(vClass)
                Dim strInterferClass As String = System.ComponentModel.TypeDescriptor.GetConverter(GetType(FilingData.ServiceClassData.typClass)).ConvertToString(iClass)
                Dim strClasses As String = strVictimClass & " vs. " & strInterferClass

                'check if the entry is already within the dictionary system.
                If Not item.dictCRes554.ContainsKey(strClasses) Then item.dictCRes554.Add(strClasses, New ctrlRes554ResultByCategory.Res554ResultData(New Frequencies, New Frequencies, e.DataRes554))
                Dim objFreq As ctrlRes554ResultByCategory.Res554ResultData = item.dictCRes554(strClasses)

                'determine whether to add the result
                Dim dblCurrentDelta As Double = objFreq.result.Limit.Delta(objFreq.result.vGroup, objFreq.result.iEmiss.Parent, objFreq.result.Result)
                ' For example, a stored Delta of 2.0 and an incoming Delta of -1.5 makes the
                ' incoming result the stored one, while an incoming 3.0 leaves the stored result
                ' unchanged.
                If e.DataRes554.Limit.Delta(e.DataRes554.vGroup, e.DataRes554.iEmiss.Parent, e.DataRes554.Result) < dblCurrentDelta Then objFreq.result = e.DataRes554

                'add the frequency to the appropriate cell / row.
                Select Case e.vGroup.Parent.Direction
                    Case FilingData.BeamData.typEmissionDirection.Downlink : objFreq.freqDn = objFreq.freqDn.Union(e.Data.freq)
                    Case FilingData.BeamData.typEmissionDirection.Uplink : objFreq.freqUp = objFreq.freqUp.Union(e.Data.freq)
                End Select
            Next
        Next
        item = Nothing
    End Sub

    ''' <summary>
    ''' When the row's tag is an ItemCache, a double-click recomputes the row: the tag is replaced
    ''' with an empty cache for the same index, so results from an earlier run are discarded, and
    ''' the analysis is then started. DoEvents lets the loading message paint before the work
    ''' begins.
    ''' </summary>
    Private Sub lvData_DoubleClick(sender As Object, e As System.EventArgs) Handles lvData.DoubleClick
        'behavior
        'if all are selected, generate the analysis form
        If lvData.SelectedItems.Count = 1 Then
            Dim item = lvData.SelectedItems(0)

            'generate notice data.
            If TypeOf (item.Tag) Is ItemCache Then
                'update the cache object
                Dim objCache As ItemCache = CType(item.Tag, ItemCache)
                objCache = New ItemCache(objCache.Index)
                item.Tag = objCache

                'display the loading message
                ctrlResult.ShowLoading()
                Application.DoEvents()

                'perform analysis
                PerformNetworkAnalysis(item)
                Exit Sub
            Else
                ctrlResult.ShowNoData()
            End If
        Else
            ctrlResult.ShowNoItem()
        End If

    End Sub
    ''' <summary>
    ''' A selection change first cancels any running analysis. It then shows the row's cached
    ''' results if the row was processed, or the no-data or no-item state otherwise.
    ''' PerformNetworkAnalysis also calls this handler after a run finishes, to display the fresh
    ''' cache.
    ''' </summary>
    Private Sub lvData_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvData.SelectedIndexChanged
        CancelRunningProcesses()

        If lvData.SelectedItems.Count = 1 Then
            Dim item = lvData.SelectedItems(0)

            If TypeOf (item.Tag) Is ItemCache Then
                Dim objCache As ItemCache = CType(item.Tag, ItemCache)
                If objCache.blnProcessed Then
                    ' Passes the six dictionaries in the order UpdateData takes them: C, CRes554,
                    ' R, Arc, Opt, FO.
                    ctrlResult.UpdateData(objCache.dictC, objCache.dictCRes554, objCache.dictR, objCache.dictArc, objCache.dictOpt, objCache.dictFO)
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

        'update the buttons
        UpdateButtons()
    End Sub

    ''' <summary>
    ''' One handler for every toolbar and menu command, dispatched first on the sender's type and
    ''' then on its Name. The split button's main part calls this handler again with toolExportText
    ''' as the sender, which the menu-item branch handles as the text export.
    ''' </summary>
    Private Sub tool_Click(sender As Object, e As System.EventArgs) Handles toolBrowseData.Click, toolExportCSV.Click, toolExportText.Click, mnuAnalysisAP8.Click, mnuAnalysisCI.Click, mnuAnalysisPFD.Click, toolExport.ButtonClick
        'Browse to data
        If TypeOf (sender) Is ToolStripButton Then
            If DirectCast(sender, ToolStripButton).Name = toolBrowseData.Name AndAlso lvData.SelectedItems.Count = 1 Then
                Dim lvItem As ListViewItem = lvData.SelectedItems(0)
                If TypeOf (lvItem.Tag) Is ItemCache Then
                    Dim clsTag As ItemCache = CType(lvItem.Tag, ItemCache)
                    Dim strNoticeID As String = lvItem.SubItems(7).Text
                    Dim strNetworkName As String = lvItem.SubItems(2).Text
                    ' The ID comes from column 7 through CInt, and the network name from column 2.
                    OnBrowseToHomeData(New HomeDataEventArgs(strNetworkName, CInt(strNoticeID), clsTag.Index))
                End If
            End If

            'Export as text
        ElseIf TypeOf (sender) Is ToolStripSplitButton Then
            If DirectCast(sender, ToolStripSplitButton).Name = toolExport.Name Then
                tool_Click(toolExportText, Nothing)
            End If
        ElseIf TypeOf (sender) Is ToolStripMenuItem Then
            Select Case DirectCast(sender, ToolStripMenuItem).Name
                Case toolExportText.Name
                    ' The text export is tab-separated. The CSV export below uses the current
                    ' culture's list separator instead, for example ";" where the comma is the
                    ' decimal mark. Either file is opened afterwards only when the control is
                    ' hosted in an frmDock.
                    Dim outputFile As IO.FileInfo = FileOperations.FileOperations.ConstructOutputFileName(Provision.ToString & " Affected Networks", "txt", True, Nothing)
                    Using sw As New IO.StreamWriter(outputFile.FullName)
                        sw.Write(lvData.ExportData(True, False, vbTab, True))
                    End Using
                    If TypeOf Me.ParentForm Is frmDock Then
                        OpenLink(DirectCast(Me.ParentForm, frmDock), outputFile.FullName)
                    End If
                Case toolExportCSV.Name
                    Dim outputFile As IO.FileInfo = FileOperations.FileOperations.ConstructOutputFileName(Provision.ToString & " Affected Networks", "csv", True, Nothing)
                    Using sw As New IO.StreamWriter(outputFile.FullName)
                        sw.Write(lvData.ExportData(True, False, Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator, True))
                    End Using
                    If TypeOf Me.ParentForm Is frmDock Then
                        OpenLink(DirectCast(Me.ParentForm, frmDock), outputFile.FullName)
                    End If

                    'Perform Network Analysis
                Case mnuAnalysisAP8.Name
                    Dim vic As FilingData.NoticeData = Nothing
                    Dim inf As FilingData.NoticeData = Nothing
                    ' Each analysis entry builds a form comparing the selected row's notice with
                    ' data.iNotice and shows it through ShowForm. Nothing happens when the
                    ' selection cannot be resolved or when no form is produced.
                    If RetrieveVictimInterfererData(vic, inf) Then
                        Dim frmEval As frmDock : Dim oTag As Object = Nothing
                        frmEval = ctrlCoordinationRequirements.GenerateAnalysisForm(vic, inf, ctrlCoordinationRequirements.enumAnalysis.AP8, oTag)
                        If Not frmEval Is Nothing Then
                            OnShowForm(New ShowFormEventArgs(frmEval, oTag))
                        End If
                    End If

                Case mnuAnalysisCI.Name
                    Dim vic As FilingData.NoticeData = Nothing
                    Dim inf As FilingData.NoticeData = Nothing
                    If RetrieveVictimInterfererData(vic, inf) Then
                        Dim frmEval As frmDock : Dim oTag As Object = Nothing
                        frmEval = ctrlCoordinationRequirements.GenerateAnalysisForm(vic, inf, ctrlCoordinationRequirements.enumAnalysis.CI, oTag)
                        If Not frmEval Is Nothing Then
                            OnShowForm(New ShowFormEventArgs(frmEval, oTag))
                        End If
                    End If

                Case mnuAnalysisPFD.Name
                    Dim vic As FilingData.NoticeData = Nothing
                    Dim inf As FilingData.NoticeData = Nothing

                    If RetrieveVictimInterfererData(vic, inf) Then
                        Dim frmEval As frmDock : Dim oTag As Object = Nothing
                        frmEval = ctrlCoordinationRequirements.GenerateAnalysisForm(vic, inf, ctrlCoordinationRequirements.enumAnalysis.PFD, oTag)
                        If Not frmEval Is Nothing Then
                            OnShowForm(New ShowFormEventArgs(frmEval, oTag))
                        End If
                    End If
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Forms requested by the result control are raised again as this control's ShowForm, so the
    ''' host handles them in one place.
    ''' </summary>
    Private Sub ctrlResults_ShowForm(sender As Object, e As ShowFormEventArgs) Handles ctrlResult.ShowForm
        OnShowForm(e)
    End Sub


End Class
