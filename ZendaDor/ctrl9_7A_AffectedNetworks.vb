' Shows the networks that a 9.7A coordination check finds affected by one notice. It compares the
' ITU and SC notice-level results and colours rows or cells where they disagree, and it runs an
' Appendix 5 frequency analysis for a chosen row on request. Initialize stores the inputs, picks
' the ITU and SC result sets for the provision, builds the columns and fills the list through
' DisplayData. DisplayData gets index lists and home notices from the host by raising request
' events. Double-clicking a row runs the Appendix5 calculator in the background, and ap5_No9_7A
' collects frequencies into that row's ItemCache through the shared curItemCache field.
Imports System.IO
Imports ZendaDor.Methods.Frequencies
Imports System.Threading

''' <summary>
''' The host calls Initialize and CancelRunningProcesses, and it must handle the request events so
''' that DisplayData and PerformNetworkAnalysis can get index lists and notices.
''' </summary>
Public Class ctrl9_7A_AffectedNetworks
    Implements IFIC_Processing.CoordinationRequirements

    ''' <summary>
    ''' Configures the shared Appendix5 calculator once, before any analysis runs, so that every
    ''' later Run uses the same option set.
    ''' </summary>
    Public Sub New()

        InitializeComponent()

        ' Every Appendix5 option is turned off except Include9_7A, so a run is set up for the 9.7A
        ' check whose results arrive through ap5_No9_7A.
        ap5.Include9_12 = False
        ap5.Include9_12A = False
        ap5.Include9_13 = False
        ap5.Include9_21A = False
        ap5.Include9_21B = False
        ap5.Include9_7 = False
        ap5.Include9_7Causing = False
        ap5.Include9_7Receiving = False
        ap5.UsePriority = False
        ap5.Include9_7_Optional = False

        ap5.Include9_7A = True
        ap5.Include9_7B = False

        ' The tool items only exist after InitializeComponent, so their images must be assigned
        ' after that call.
        Me.toolExportText.Image = FileOperations.ImageTXT
        Me.toolExportCSV.Image = FileOperations.ImageCSV

    End Sub

#Region "IPC Properties"

    Public Property Admin As String Implements IFIC_Processing.CoordinationRequirements.Admin
    Public Property NetworkOrganisation As String Implements IFIC_Processing.CoordinationRequirements.NetworkOrganisation

    ''' <summary>
    ''' Starts at E_NoData; ColourRow only assigns a new state when it is lower than the current
    ''' one, so State ends up holding the lowest value reached across all rows.
    ''' </summary>
    Private _state As IFIC_Processing.tabState = IFIC_Processing.tabState.E_NoData
    Public Property State As IFIC_Processing.tabState Implements IFIC_Processing.CoordinationRequirements.State
        Get
            Return _state
        End Get
        Set(value As IFIC_Processing.tabState)
            ' Raises StateChanged on every assignment, even if the value is unchanged; the guarded
            ' assignments in ColourRow keep that from repeating for each row.
            _state = value
            OnStateChanged(New IFIC_Processing.StateChangedEventArgs(value))
        End Set
    End Property

    ''' <summary>
    ''' The host consumes these events; the request events also carry data back, because handlers
    ''' fill the event args that this control reads after raising them.
    ''' </summary>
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

#Region "State Events"

    ''' <summary>
    ''' Each On* method raises its event with this control as sender; they are Overridable so a
    ''' derived control can intercept or add to a notification.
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

#End Region

#Region "Local"

    '// notice data
    Public data As IFIC_Processing.ItemTag

    '// analysis state
    Private analysisITU As IFIC_Processing.ItemTag.enumprocessState = IFIC_Processing.ItemTag.enumprocessState.NotPerformed
    ''' <summary>
    ''' Both analysis states are copied from the notice at Initialize; ColourRow and ColourCell
    ''' colour anything only when both are Completed.
    ''' </summary>
    Private analysisSC As IFIC_Processing.ItemTag.enumprocessState = IFIC_Processing.ItemTag.enumprocessState.NotPerformed

    '// notice level data
    Private dataSC As IFIC_Processing.NoticeLevelData = Nothing
    ''' <summary>
    ''' Either result set stays Nothing when the notice has no data for this provision; DisplayData
    ''' then treats that side as having no networks.
    ''' </summary>
    Private dataITU As IFIC_Processing.NoticeLevelData = Nothing

    '// coordination data
    Public Provision As New Coordination.Space_Coordination_Provision(Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_7A)

    '// calculation class
    Private WithEvents ap5 As New Coordination.Appendix5

    ''' <summary>
    ''' Must be called before the control shows anything; it replaces the notice, the provision and
    ''' both result sets, then rebuilds the columns and rows.
    ''' </summary>
    Public Sub Initialize(_Admin As String, _NetworkOrganisation As String, _provision As Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision, _data As IFIC_Processing.ItemTag)

        '// save parameters
        Me.Admin = _Admin
        Me.NetworkOrganisation = _NetworkOrganisation
        Me.data = _data
        Me.Provision = New Coordination.Space_Coordination_Provision(_provision)

        '// reset
        Me.analysisITU = data.processStateITU
        ' The process states are read from the notice here and not while drawing, so colouring
        ' reflects the states at the time of this call.
        Me.analysisSC = data.processStateSC
        ' The ITU result set is searched in noticeITU and the SC set in noticeSC; either lookup
        ' can return Nothing.
        Me.dataITU = IFIC_Processing.NoticeLevelData.FindDataByProvision(Me.Provision, data.noticeITU)
        Me.dataSC = IFIC_Processing.NoticeLevelData.FindDataByProvision(Me.Provision, data.noticeSC)

        ' Columns must exist before DisplayData, because DisplayData builds each cell by walking
        ' lvData.Columns and matching on column Name.
        InitializeColumns()

        ' The result pane is reset because the list is rebuilt and no row is selected afterwards.
        Me.ctrlResult.ShowNoItem()
        DisplayData()

        UpdateButtons()

    End Sub

    ''' <summary>
    ''' Builds the headers in a throwaway ListView's collection and then copies clones into lvData
    ''' with centred text.
    ''' </summary>
    Private Sub InitializeColumns()

        '// create column headers
        Dim _cols As New ListView.ColumnHeaderCollection(New ListView)
        ' Column order fixes the SubItems positions: Admin is index 0 and Id. No. is index 8.
        ' tool_Click and PerformNetworkAnalysis read those positions directly.
        _cols.Add("adm", "Admin", 60)
        _cols.Add("netOrg", "Sat. Org.", 60)
        _cols.Add("netName", "Sat. Network.", 130)
        _cols.Add("esName", "ES. Name.", 130)
        _cols.Add("orbPos", "Orb. Long.", 65)
        _cols.Add("orbSep", "Orb. Sep.", 65)
        _cols.Add("ntfRsn", "Ntf. Rsn.", 60)
        _cols.Add("status", "A/T", 40)
        _cols.Add("ntcID", "Id. No.", 75)
        _cols.Add("C", "C", 60)
        _cols.Add("R", "R", 60)

        '// initialize columns
        Me.lvData.Columns.Clear()

        For Each _col As ColumnHeader In _cols

            ' Name is set again after cloning because DisplayData and ColourCell select content
            ' and colour by column Name.
            Dim _column As ColumnHeader = DirectCast(_col.Clone(), ColumnHeader)
            _column.Name = _col.Name
            _column.TextAlign = HorizontalAlignment.Center

            Me.lvData.Columns.Add(_column)

        Next

    End Sub

    ''' <summary>
    ''' Builds one row per pair of (IFIC source index, notice ID) found in either result set, then
    ''' shows either the list or a "no data" message.
    ''' </summary>
    Private Sub DisplayData()

        '// retrieve all data into list of listviewitems
        Dim _loItems As New List(Of ListViewItem)

        '// retrieve all notices
        Dim lstNoticesITU As New List(Of Integer)
        If dataITU IsNot Nothing Then lstNoticesITU = dataITU.RetrieveNoticeList()
        Dim lstNoticesSC As New List(Of Integer)
        If dataSC IsNot Nothing Then lstNoticesSC = dataSC.RetrieveNoticeList()

        ' Union removes duplicate IDs; for example, ITU {5, 3} and SC {3, 7} give {3, 5, 7} after
        ' sorting.
        Dim lstUnionNotices = lstNoticesITU.Union(lstNoticesSC).ToList()
        lstUnionNotices.Sort()

        '// get IFIC indexes
        Dim lstIndexes As New HashSet(Of Integer)
        ' The HashSet guards against any ID being handled twice.
        If lstUnionNotices IsNot Nothing Then
            For Each no In lstUnionNotices
                lstIndexes.Add(no)
            Next
        End If

        '// get IFIC index data
        For Each intNoticeID In lstIndexes

            '// get IFIC indexes
            Dim args = New IFIC_Processing.RequestIndexDataEventArgs(intNoticeID, New List(Of Integer))
            ' The host fills args.lstIndex with the IFIC source indexes for this notice ID; if it
            ' comes back empty, this notice produces no rows.
            OnRequestIndexData(args)
            Dim lstNoticeSource = args.lstIndex

            '// get itu item
            Dim itemITU As IFIC_Processing.NoticeLevelData.Item = Nothing
            ' The ITU item is found by notice ID alone, so it is shared by every source index of
            ' that ID. The SC item below is found per source index.
            If Me.dataITU IsNot Nothing Then itemITU = Me.dataITU.FindItem(intNoticeID)

            '// scan each ific index
            For Each intNoticeSource In lstNoticeSource

                '// get sc item
                Dim itemSC As IFIC_Processing.NoticeLevelData.Item = Nothing
                ' The SC lookup uses both the source index and the notice ID.
                If Me.dataSC IsNot Nothing Then itemSC = Me.dataSC.FindItem(intNoticeSource, intNoticeID)

                '// check if data exists
                If itemITU Is Nothing AndAlso itemSC Is Nothing Then Continue For

                ' Asks the host for the affected network's filing; the host sets homeArgs.Notice,
                ' which stays Nothing if it cannot supply one.
                Dim homeArgs As New IFIC_Processing.RequestHomeDataEventArgs(intNoticeSource, intNoticeID, Nothing)
                OnRequestHomeData(homeArgs)

                Dim data As FilingData.NoticeData = homeArgs.Notice

                ' A row is only added when a filing is available, even if the ITU or SC results
                ' list the network.
                If data Is Nothing Then Continue For

                '// set sub-items
                Dim loSubItems As New List(Of ctrlListViewExtended.SubItem)

                '// determine if need to colour
                Dim rowColour As Color? = ColourRow(itemITU, itemSC)

                ' A flag counts as present when either result set has it, so the C column shows
                ' "C" if ITU, SC or both flag Causing.
                Dim hasCausing As Boolean = (itemITU IsNot Nothing AndAlso itemITU.code.HasFlag(IFIC_Processing.NoticeLevelData.Item.flagsCode.Causing)) OrElse
                                            (itemSC IsNot Nothing AndAlso itemSC.code.HasFlag(IFIC_Processing.NoticeLevelData.Item.flagsCode.Causing))
                Dim hasReceiving As Boolean = (itemITU IsNot Nothing AndAlso itemITU.code.HasFlag(IFIC_Processing.NoticeLevelData.Item.flagsCode.Receiving)) OrElse
                                              (itemSC IsNot Nothing AndAlso itemSC.code.HasFlag(IFIC_Processing.NoticeLevelData.Item.flagsCode.Receiving))

                Dim hasArc As Boolean = If(itemITU IsNot Nothing AndAlso itemITU.code.HasFlag(IFIC_Processing.NoticeLevelData.Item.flagsCode.Arc), True, If(itemSC IsNot Nothing AndAlso itemSC.code.HasFlag(IFIC_Processing.NoticeLevelData.Item.flagsCode.Arc), True, False))

                Dim hasOpt As Boolean = If(itemITU IsNot Nothing AndAlso itemITU.code.HasFlag(IFIC_Processing.NoticeLevelData.Item.flagsCode.Opt), True, If(itemSC IsNot Nothing AndAlso itemSC.code.HasFlag(IFIC_Processing.NoticeLevelData.Item.flagsCode.Opt), True, False))

                ' Builds one subitem per column, in the order the columns were created, so
                ' SubItems positions match InitializeColumns.
                For Each col As ColumnHeader In Me.lvData.Columns

                    Dim _si As ctrlListViewExtended.SubItem = Nothing

                    Select Case col.Name
                        Case "adm"
                            _si = New ctrlListViewExtended.SubItem(data.Admin, data.Admin)

                        Case "netOrg"
                            _si = New ctrlListViewExtended.SubItem(data.NetworkOrganisation, data.NetworkOrganisation)

                        Case "netName"
                            _si = New ctrlListViewExtended.SubItem(data.SatelliteNetworkName, data.SatelliteNetworkName)

                        Case "esName"
                            _si = New ctrlListViewExtended.SubItem(data.EarthStationName, data.EarthStationName)

                        Case "orbPos"
                            ' The cell shows formatted text, for example "45.5 W", and also
                            ' carries the raw position value.
                            _si = New ctrlListViewExtended.SubItem(OrbitalPosition(data.OrbitalPosition), data.OrbitalPosition)

                        Case "orbSep"
                            ' Separation needs both the affected network's position and this
                            ' notice's position; if either is missing (NGSO), the cell shows "-".
                            If data.OrbitalPosition IsNot Nothing AndAlso Me.data.iNotice.OrbitalPosition IsNot Nothing Then
                                Dim orbSep = FilingData.GeoData.OrbitalSeparation(data.OrbitalPosition.Value, Me.data.iNotice.OrbitalPosition.Value)
                                _si = New ctrlListViewExtended.SubItem(orbSep.ToString(), orbSep)
                            Else
                                _si = New ctrlListViewExtended.SubItem("-", "-")
                            End If

                        Case "ntfRsn"
                            Dim ntfRsn = data.NotificationReason
                            _si = New ctrlListViewExtended.SubItem(ntfRsn.ToString, data.NotificationReason)

                        Case "status"
                            Dim status = "T"
                            Dim intStatus As Integer
                            ' Only a ProcessingStatus that parses to exactly 50 shows "A". For
                            ' example, "50" gives "A", while "48", an empty string or non-numeric
                            ' text gives "T".
                            If Integer.TryParse(data.ProcessingStatus, intStatus) AndAlso intStatus = 50 Then status = "A"
                            _si = New ctrlListViewExtended.SubItem(status, status)

                        Case "ntcID"
                            _si = New ctrlListViewExtended.SubItem(data.NoticeID.ToString, data.NoticeID)

                        Case "C"
                            If hasCausing Then
                                _si = New ctrlListViewExtended.SubItem("C", "C")
                            Else
                                _si = New ctrlListViewExtended.SubItem("", "")
                            End If

                        Case "R"
                            If hasReceiving Then
                                _si = New ctrlListViewExtended.SubItem("R", "R")
                            Else
                                _si = New ctrlListViewExtended.SubItem("", "")
                            End If

                    End Select

                    '// get colour for subitem
                    Dim _colour As Color? = Nothing
                    ' A row colour takes priority, so per-cell colours are only looked up when the
                    ' whole row is uncoloured.
                    If rowColour Is Nothing Then
                        _colour = ColourCell(itemITU, itemSC, col.Name)
                    End If

                    '// assign background color
                    If rowColour IsNot Nothing Then
                        _si.backColor = rowColour.Value
                    ElseIf _colour IsNot Nothing Then
                        _si.backColor = _colour.Value

                    End If

                    If _si IsNot Nothing Then loSubItems.Add(_si)

                Next
                ' The Tag holds an ItemCache keyed by the source index; analysis results are
                ' stored there later, and browsing reads the index from it.
                Dim _item As ListViewItem = New ctrlListViewExtended.Item(Nothing, loSubItems).ToItem(Me.lvData.Font)
                _item.Tag = New ItemCache(intNoticeSource)
                _loItems.Add(_item)

            Next

        Next

        '// clear existing items
        Me.lvData.Items.Clear()

        '// display
        If _loItems.Count > 0 Then

            ' Adding all rows in one update avoids a redraw for each row.
            Me.lvData.BeginUpdate()
            Me.lvData.Items.AddRange(_loItems.ToArray)
            Me.lvData.EndUpdate()

            ' When there are rows, the list panel is shown and the message panel is hidden; the
            ' empty case below does the reverse.
            Me.splitCompatibility.Panel2Collapsed = False
            Me.splitCompatibility.Panel1Collapsed = True

        Else

            ' The refresh button is hidden because nothing in this control repopulates the list
            ' from this message panel.
            Me.lblCompatibility.Text = "No affected network data found."
            Me.btnCompatibilityRefresh.Visible = False
            Me.splitCompatibility.Panel1Collapsed = False
            Me.splitCompatibility.Panel2Collapsed = True

        End If

    End Sub

    ''' <summary>
    ''' Negative longitudes become West and all others East, for example -45.5 gives "45.5 W" and 0
    ''' gives "0 E"; a missing position is shown as "NGSO".
    ''' </summary>
    Private Function OrbitalPosition(orbPos As Single?) As String
        If orbPos IsNot Nothing Then
            If orbPos < 0 Then
                Return Math.Abs(orbPos.Value).ToString & " W"
            Else
                Return Math.Abs(orbPos.Value).ToString & " E"
            End If
        Else
            Return "NGSO"
        End If
    End Function

#End Region

#Region "Methods"

    ''' <summary>
    ''' Browsing needs exactly one selected row, because tool_Click reads that single row's notice
    ''' ID and ItemCache.
    ''' </summary>
    Private Sub UpdateButtons()

        Me.toolBrowseData.Enabled = False

        If Me.lvData.SelectedItems.Count = 1 Then
            Me.toolBrowseData.Enabled = True

        End If

    End Sub

    ''' <summary>
    ''' Returns the background for a whole row and may lower State along the way. Nothing means the
    ''' row is not coloured, and ColourCell may then colour single cells.
    ''' </summary>
    Private Function ColourRow(itemITU As IFIC_Processing.NoticeLevelData.Item, itemSC As IFIC_Processing.NoticeLevelData.Item) As Color?

        ' Rows are only compared when both the ITU and SC analyses have completed; otherwise no
        ' row is coloured.
        If Me.analysisITU = IFIC_Processing.ItemTag.enumprocessState.Completed AndAlso Me.analysisSC = IFIC_Processing.ItemTag.enumprocessState.Completed Then

            '// colour rows
            If itemITU IsNot Nothing AndAlso itemSC IsNot Nothing Then
                '// network found in both SC and ITU - matching
                If Me.State > IFIC_Processing.tabState.B_SC_ITU Then Me.State = IFIC_Processing.tabState.B_SC_ITU
                ' Present in both sets means the two sides agree on this network, so the row keeps
                ' its default colour.
                Return Nothing

            ElseIf itemITU IsNot Nothing Then
                '// network found in ITU - no comment required
                If Me.State > IFIC_Processing.tabState.D_notSC_ITU Then Me.State = IFIC_Processing.tabState.D_notSC_ITU
                ' Present only in ITU results: yellow, with State lowered to at most D_notSC_ITU.
                Return frmIFICProcessing.COLOUR_YELLOW

            ElseIf itemSC IsNot Nothing Then
                '// network found in SC
                If itemSC.RequireComment Then
                    ' Present only in SC and the SC item requires a comment: red, with State
                    ' lowered to at most A_SC_notITU.
                    If Me.State > IFIC_Processing.tabState.A_SC_notITU Then Me.State = IFIC_Processing.tabState.A_SC_notITU
                    Return frmIFICProcessing.COLOUR_RED
                ElseIf itemSC.OptionalComment Then
                    ' The optional-comment case is only checked when a comment is not required,
                    ' and it gives blue.
                    If Me.State > IFIC_Processing.tabState.C_SCoptional_notITU Then Me.State = IFIC_Processing.tabState.C_SCoptional_notITU
                    Return frmIFICProcessing.COLOUR_BLUE
                End If

            End If

        Else

            ' With either analysis incomplete, State is still lowered to at most B_SC_ITU and no
            ' row is coloured.
            If Me.State > IFIC_Processing.tabState.B_SC_ITU Then Me.State = IFIC_Processing.tabState.B_SC_ITU
            Return Nothing

        End If

        ' Reached for an SC-only item that neither requires nor allows a comment, so that row is
        ' uncoloured and State is unchanged.
        Return Nothing

    End Function

    ''' <summary>
    ''' Colours single cells only when both analyses completed and both items exist, meaning the row
    ''' itself matched. Each flag is checked in both sets for the given column.
    ''' </summary>
    Private Function ColourCell(itemITU As IFIC_Processing.NoticeLevelData.Item, itemSC As IFIC_Processing.NoticeLevelData.Item, columnName As String) As Color?

        If Me.analysisITU = IFIC_Processing.ItemTag.enumprocessState.Completed AndAlso Me.analysisSC = IFIC_Processing.ItemTag.enumprocessState.Completed AndAlso itemITU IsNot Nothing AndAlso itemSC IsNot Nothing Then

            Select Case columnName
                Case "C"
                    Dim isCausingITU = itemITU.code.HasFlag(IFIC_Processing.NoticeLevelData.Item.flagsCode.Causing)
                    Dim isCausingSC = itemSC.code.HasFlag(IFIC_Processing.NoticeLevelData.Item.flagsCode.Causing)
                    ' When both sides have the flag or neither does, the cell stays uncoloured.
                    ' When only one side has it, the colour shows which side: ITU-only gives
                    ' yellow, SC-only gives red, or blue for Opt.
                    If Not (isCausingITU AndAlso isCausingSC) Then
                        If isCausingITU Then
                            ' Causing for ITU but not SC, colour yellow
                            Return frmIFICProcessing.COLOUR_YELLOW
                        ElseIf isCausingSC Then
                            ' Causing for SC but not ITU, colour red
                            Return frmIFICProcessing.COLOUR_RED
                        End If
                    End If
                Case "R"
                    Dim isReceivingITU = itemITU.code.HasFlag(IFIC_Processing.NoticeLevelData.Item.flagsCode.Receiving)
                    Dim isReceivingSC = itemSC.code.HasFlag(IFIC_Processing.NoticeLevelData.Item.flagsCode.Receiving)
                    If Not (isReceivingITU AndAlso isReceivingSC) Then
                        If isReceivingITU Then
                            ' Receiving for ITU but not SC, colour yellow
                            Return frmIFICProcessing.COLOUR_YELLOW
                        ElseIf isReceivingSC Then
                            ' Receiving for SC but not ITU, colour red
                            Return frmIFICProcessing.COLOUR_RED
                        End If
                    End If
                Case "Arc"
                    Dim isArcITU = itemITU.code.HasFlag(IFIC_Processing.NoticeLevelData.Item.flagsCode.Arc)
                    Dim isArcSC = itemSC.code.HasFlag(IFIC_Processing.NoticeLevelData.Item.flagsCode.Arc)
                    If Not (isArcITU AndAlso isArcSC) Then
                        If isArcITU Then
                            ' Arc for ITU but not SC, colour yellow
                            Return frmIFICProcessing.COLOUR_YELLOW
                        ElseIf isArcSC Then
                            ' Arc for SC but not ITU, colour red
                            Return frmIFICProcessing.COLOUR_RED
                        End If
                    End If
                Case "Opt"
                    Dim isOptITU = itemITU.code.HasFlag(IFIC_Processing.NoticeLevelData.Item.flagsCode.Opt)
                    Dim isOptSC = itemSC.code.HasFlag(IFIC_Processing.NoticeLevelData.Item.flagsCode.Opt)
                    If Not (isOptITU AndAlso isOptSC) Then
                        If isOptITU Then
                            ' Optional for ITU but not SC, colour yellow
                            Return frmIFICProcessing.COLOUR_YELLOW
                        ElseIf isOptSC Then
                            ' Optional for SC but not ITU, colour blue
                            Return frmIFICProcessing.COLOUR_BLUE
                        End If
                    End If
            End Select

        End If

        Return Nothing

    End Function

#Region "Perform Calculations"

    ''' <summary>
    ''' Per-row state kept in ListViewItem.Tag. Index is the IFIC source index, Data accumulates the
    ''' analysis frequencies, and blnProcessed marks a finished run.
    ''' </summary>
    <Serializable>
    Private Class ItemCache
        Public Data As ctrlFreqResult.FreqResultData = Nothing
        ''' <summary>
        ''' -1 marks a cache made with the parameterless constructor, which only Clone uses before
        ''' copying the real Index.
        ''' </summary>
        Public Index As Integer = -1
        Public blnProcessed As Boolean = False

        Public Sub New()
        End Sub

        Public Sub New(_index As Integer)
            Index = _index
        End Sub

        ''' <summary>
        ''' Data is cloned, not shared, so the copy placed in a row's Tag is separate from the cache
        ''' that was filled during the run.
        ''' </summary>
        Public Function Clone() As ItemCache
            Dim _clone As New ItemCache
            With _clone
                If Data IsNot Nothing Then .Data = Data.Clone()
                .Index = Index
                .blnProcessed = blnProcessed
            End With
            Return _clone
        End Function

    End Class

    ''' <summary>
    ''' Shared between PerformNetworkAnalysis, its Finally block and the event handlers. A
    ''' non-Nothing csCalculate means a run is in progress, and curItemCache is the cache that
    ''' ap5_No9_7A writes into.
    ''' </summary>
    Private csCalculate As CancellationTokenSource = Nothing
    Private objQueuePerformNetworkAnalysis As ListViewItem = Nothing
    Private objPerformNetworkAnalysis As ListViewItem = Nothing
    Private curItemCache As ItemCache

    ''' <summary>
    ''' Runs the Appendix 5 analysis for one row, with at most one run at a time. If a different row
    ''' is requested during a run, that row is queued, the run is cancelled, and its Finally starts
    ''' the queued row. Example: double-click row A, then row B; B is queued, A is cancelled, and
    ''' A's Finally starts B.
    ''' </summary>
    Private Async Sub PerformNetworkAnalysis(objItem As ListViewItem)

        Dim intID As Integer

        If csCalculate IsNot Nothing Then
            ' When the same item is already running, it is left running and not cancelled.
            If objItem Is objPerformNetworkAnalysis AndAlso Not csCalculate.IsCancellationRequested Then Exit Sub
            ' Only the latest request is kept; a newer request replaces any row that is already
            ' queued.
            objQueuePerformNetworkAnalysis = objItem

            csCalculate.Cancel()
            Exit Sub

        End If

        ' Starting a run clears the queue, so the recursive call from Finally does not start the
        ' same row again.
        objQueuePerformNetworkAnalysis = Nothing
        objPerformNetworkAnalysis = objItem

        '// create handler
        Dim objProgress As New Progress(Of Coordination.ProgressEventArgs)
        ' Progress is created on the UI thread, so ProgressChanged reports are posted back to it
        ' and can update ctrlResult directly.
        AddHandler objProgress.ProgressChanged, AddressOf ProgressChanged

        '// create canellation token
        csCalculate = New CancellationTokenSource

        '// show loading
        Me.ctrlResult.ShowLoading(csCalculate)

        ' The notice ID comes from SubItems(8), the Id. No. column. A row without a valid ID or an
        ' ItemCache tag shows "no data" instead of running.
        Try
            '// get notice id
            If Not Integer.TryParse(objItem.SubItems(8).Text, intID) OrElse
                    TypeOf objItem.Tag IsNot ItemCache Then
                Me.ctrlResult.ShowNoData()
                Exit Try
            End If

            '// save current query
            Me.curItemCache = CType(objItem.Tag, ItemCache)

            '// retrieve data
            Dim noticeITU As FilingData.NoticeData = Me.data.iNotice

            '// request home data
            Dim args As IFIC_Processing.RequestHomeDataEventArgs = New IFIC_Processing.RequestHomeDataEventArgs(Me.curItemCache.Index, intID, Nothing)
            OnRequestHomeData(args)

            Dim noticeSC As FilingData.NoticeData = args.Notice

            If noticeSC Is Nothing OrElse noticeITU Is Nothing Then
                Me.ctrlResult.ShowNoData()
                Exit Try
            End If

            ' Both filings get their Appendix 5 data first, the affected network and then this
            ' notice, each on a worker thread and cancellable with the same token.
            Me.ctrlResult.ShowProgress(0, "Retrieving data for " & noticeSC.ToString)
            Await Task.Run(Function() noticeSC.PopulateAppendix5Data(Nothing, Me.csCalculate.Token))

            Me.ctrlResult.ShowProgress(0, "Retrieving data for " & noticeITU.ToString)
            Await Task.Run(Function() noticeITU.PopulateAppendix5Data(Nothing, Me.csCalculate.Token))

            Me.ctrlResult.ShowProgress(0, "Performing Appendix 5 Analysis (" & noticeITU.ToString & " vs. " & noticeSC.ToString & ")")
            ' The affected network's notice is passed first and this notice second. Results arrive
            ' through ap5_No9_7A while this runs.
            Await Task.Run(Function() Me.ap5.Run(New Coordination.Data.cNoticeData(noticeSC), New Coordination.Data.cNoticeData(noticeITU), objProgress, Me.csCalculate.Token))


            '// indicate that this has been processed
            Me.curItemCache.blnProcessed = True
            ' The filled cache is marked processed and stored in the Tag as a copy. curItemCache
            ' is then cleared so handler calls after the run cannot write into it.
            objItem.Tag = Me.curItemCache.Clone
            Me.curItemCache = Nothing

            '// show selected item
            Me.lvData_SelectedIndexChanged(Nothing, Nothing)

        Catch ex As OperationCanceledException
            ' A cancelled row shows "no data" only if it is still the single selected row, so the
            ' pane is left alone when the user has moved on.
            If lvData.SelectedItems.Count = 1 AndAlso lvData.SelectedItems(0) Is objItem Then
                Me.ctrlResult.ShowNoData()
            End If

        Finally
            ' Clean-up runs on success, cancellation and error alike, and disposing and clearing
            ' csCalculate is what allows the next run to start.
            RemoveHandler objProgress.ProgressChanged, AddressOf ProgressChanged

            If csCalculate IsNot Nothing Then
                csCalculate.Dispose()
                csCalculate = Nothing
            End If

            ' Starts the row that was queued while this run was being cancelled.
            If objQueuePerformNetworkAnalysis IsNot Nothing Then
                PerformNetworkAnalysis(objQueuePerformNetworkAnalysis)
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Reports that arrive after cancellation are dropped, so they cannot overwrite what the result
    ''' pane shows after cancelling.
    ''' </summary>
    Private Sub ProgressChanged(sender As Object, e As Coordination.ProgressEventArgs)
        If csCalculate.IsCancellationRequested Then Exit Sub
        Me.ctrlResult.ShowProgress(e.intPercent, e.strMessage)
    End Sub

    ''' <summary>
    ''' Messages from the calculator are passed on to the host unchanged.
    ''' </summary>
    Private Sub ap5_ErrorOccurred(sender As Object, e As Coordination.InterfaceDataEventArgs) Handles ap5.ErrorOccurred
        OnErrorOccurred(e)
    End Sub

    Private Sub ap5_MessageOccurred(sender As Object, e As Coordination.InterfaceDataEventArgs) Handles ap5.MessageOccurred
        OnMessageOccurred(e)
    End Sub

    Private Sub ap5_WarningOccurred(sender As Object, e As Coordination.InterfaceDataEventArgs) Handles ap5.WarningOccurred
        OnWarningOccurred(e)
    End Sub

    ''' <summary>
    ''' Adds each 9.7A result's frequencies to the cache of the running row; uplink and downlink are
    ''' kept in separate sets.
    ''' </summary>
    Private Sub ap5_No9_7A(sender As Object, e As Coordination.Appendix5.Group2ResultEventArgs) Handles ap5.No9_7A
        Dim objITC = Me.curItemCache

        ' Results are ignored unless this control's provision is 9.7A.
        If Not Provision.Data = Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_7A Then Exit Sub

        ' The frequency data is created on the first result, so a run with no results leaves Data
        ' as Nothing.
        If objITC.Data Is Nothing Then
            objITC.Data = New ctrlFreqResult.FreqResultData(New Frequencies, New Frequencies)
        End If

        ' The beam direction of the result's group decides the set; any other direction adds
        ' nothing.
        Select Case e.vGroup.Parent.Direction
            Case FilingData.BeamData.typEmissionDirection.Uplink
                objITC.Data.freqUp = objITC.Data.freqUp.Union(e.freq)

            Case FilingData.BeamData.typEmissionDirection.Downlink
                objITC.Data.freqDn = objITC.Data.freqDn.Union(e.freq)

        End Select

    End Sub

#End Region

#End Region

#Region "ListView"

    ''' <summary>
    ''' One handler for all toolbar items; it uses the sender's type and then its Name to choose the
    ''' action.
    ''' </summary>
    Private Sub tool_Click(sender As Object, e As EventArgs) Handles toolBrowseData.Click, toolExport.ButtonClick, toolExportText.Click, toolExportCSV.Click
        If TypeOf sender Is ToolStripButton Then

            Select Case DirectCast(sender, ToolStripButton).Name

                Case toolBrowseData.Name
                    ' Browsing needs exactly one selected row that carries an ItemCache, because
                    ' the host needs the admin, the notice ID and the source index.
                    If Me.lvData.SelectedItems.Count <> 1 Then Exit Sub

                    Dim itm As ListViewItem = Me.lvData.SelectedItems.Item(0)

                    If TypeOf itm.Tag IsNot ItemCache Then Exit Sub

                    Dim itmCache As ItemCache = DirectCast(itm.Tag, ItemCache)

                    Dim noticeID As String = itm.SubItems(8).Text ' identifies selected notice
                    Dim adminName As String = itm.SubItems(0).Text ' identifies selected administration

                    Dim args As New IFIC_Processing.HomeDataEventArgs(adminName, CInt(noticeID), itmCache.Index)
                    OnBrowseToHomeData(args)

                    Exit Select
            End Select

        ElseIf TypeOf sender Is ToolStripSplitButton Then

            Select Case DirectCast(sender, ToolStripSplitButton).Name

                Case toolExport.Name
                    ' Clicking the main part of the split button runs the text export.
                    tool_Click(toolExportText, Nothing)

            End Select

        ElseIf TypeOf sender Is ToolStripMenuItem Then

            Select Case DirectCast(sender, ToolStripMenuItem).Name

                Case toolExportText.Name

                    ' Writes the list to a tab-separated text file named after the provision, and
                    ' then opens it when the control is hosted in a frmDock.
                    Dim fFile = FileOperations.ConstructOutputFileName(Provision.ToString & " Affected Networks", "txt", True, Nothing)
                    Using outfile = New StreamWriter(fFile.FullName)
                        outfile.Write(lvData.ExportData(True, False, vbTab, True))
                    End Using

                    If TypeOf Me.ParentForm Is frmDock Then
                        Main.OpenLink(CType(Me.ParentForm, frmDock), fFile.FullName)
                    End If

                Case toolExportCSV.Name

                    Dim fFile = FileOperations.ConstructOutputFileName(Provision.ToString & " Affected Networks", "csv", True, Nothing)
                    Using outfile = New StreamWriter(fFile.FullName)
                        ' The CSV separator follows the current culture's list separator, for
                        ' example "," in en-US and ";" in many European cultures.
                        outfile.Write(lvData.ExportData(True, False, System.Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator, True))
                    End Using

                    If TypeOf Me.ParentForm Is frmDock Then
                        Main.OpenLink(CType(Me.ParentForm, frmDock), fFile.FullName)
                    End If

            End Select
        End If
    End Sub

    '// forward show form
    Private Sub ctrlResults_ShowForm(sender As Object, e As IFIC_Processing.ShowFormEventArgs)
        OnShowForm(e)
    End Sub


    ''' <summary>
    ''' Starts a fresh analysis for the single selected row; any other selection only resets the
    ''' result pane.
    ''' </summary>
    Private Sub lvData_DoubleClick(sender As Object, e As EventArgs) Handles lvData.DoubleClick

        If Me.lvData.SelectedItems.Count <> 1 Then

            Me.ctrlResult.ShowNoItem()

        Else

            Dim itm As ListViewItem = Me.lvData.SelectedItems.Item(0)

            If TypeOf itm.Tag Is ItemCache Then

                Dim itc As ItemCache = DirectCast(itm.Tag, ItemCache)

                '// reset data
                itc = New ItemCache(itc.Index)
                ' A new ItemCache with the same Index replaces the old one, so earlier frequency
                ' results are dropped and the run starts from empty sets.
                itm.Tag = itc

                '// show loading
                Me.ctrlResult.ShowLoading()
                ' DoEvents lets the loading display paint before the run starts.
                Application.DoEvents()

                '// perform calculations
                PerformNetworkAnalysis(itm)

            Else

                Me.ctrlResult.ShowNoData()

            End If

        End If

    End Sub


    ''' <summary>
    ''' Every selection change cancels a running analysis and then shows the cached frequencies of
    ''' the newly selected row, if that row was processed.
    ''' </summary>
    Private Sub lvData_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvData.SelectedIndexChanged

        '// cancel running processes
        CancelRunningProcesses()

        If Me.lvData.SelectedItems.Count <> 1 Then

            Me.ctrlResult.ShowNoItem()

        Else

            ' Get the selected item from the lv control.
            Dim Item = Me.lvData.SelectedItems.Item(0)

            If TypeOf Item.Tag Is ItemCache Then

                Dim itc As ItemCache = DirectCast(Item.Tag, ItemCache)

                ' Only processed rows have frequency data; unprocessed rows need a double-click
                ' first.
                If itc.blnProcessed Then
                    '// show frequency data
                    Me.ctrlResult.UpdateData(itc.Data)

                    '// make sure focus remains on listview
                    Me.lvData.Focus()
                Else
                    Me.ctrlResult.ShowNoData()
                End If

            Else
                Me.ctrlResult.ShowNoData()

            End If
        End If

        ' The buttons are refreshed last, so they match the final selection count.
        UpdateButtons()

    End Sub

#End Region

#Region "Main Window"

    ''' <summary>
    ''' Requests cancellation without waiting; PerformNetworkAnalysis's Finally block disposes the
    ''' token source and starts any queued row.
    ''' </summary>
    Public Sub CancelRunningProcesses()

        If Me.csCalculate IsNot Nothing Then Me.csCalculate.Cancel()

    End Sub

#End Region

End Class
