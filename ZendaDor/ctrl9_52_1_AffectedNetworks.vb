' Lists the networks that the 9.52.1 comments in the ITU and SC notice-level data name as affected
' by the current notice, and runs an Article 9.52.1 analysis on a chosen row. Initialize stores
' the admin, provision and ItemTag, looks up the ITU and SC data for that provision, then builds
' the columns and fills the list. Rows are built by raising RequestIndexData and RequestHomeData,
' which a host answers by filling the event arguments in place, and each row's colour and the
' control's State depend on which source named the network. Double-clicking a row starts a
' background analysis, one at a time with queuing and cancellation, and the No9_52_1 event
' collects frequencies into the row's ItemCache, which the results panel shows on selection. The
' export buttons write the list as tab-separated text or as CSV.
Imports System.IO
Imports System.Threading
Imports ZendaDor.Coordination
Imports ZendaDor.FileOperations
Imports ZendaDor.FilingData
Imports ZendaDor.IFIC_Processing
Imports ZendaDor.Main

''' <summary>
''' Implements CoordinationRequirements, so a host can drive it through Admin, NetworkOrganisation,
''' State and the shared set of events.
''' </summary>
Public Class ctrl9_52_1_AffectedNetworks
    Implements CoordinationRequirements


#Region " Class Variables "

    ''' <summary>
    ''' Built in Initialize from the provision enum; its Data is checked in the No9_52_1 handler and
    ''' its text names the export files.
    ''' </summary>
    Public Provision As Space_Coordination_Provision = Nothing
    ''' <summary>
    ''' The processing item whose ITU and SC notices and states feed this control; Data.iNotice is
    ''' the receiving notice used for orbital separation and for the analysis.
    ''' </summary>
    Public Data As ItemTag

    Private _Admin As String
    Private _NetworkOrganisation As String

    ''' <summary>
    ''' Starts at E_NoData; ColourRow only ever moves it to a lower tabState, so the lowest value
    ''' met across the rows wins.
    ''' </summary>
    Private _state As tabState = tabState.E_NoData

#End Region

#Region " Properties "

    Public Property Admin As String Implements CoordinationRequirements.Admin
        Get
            Return _Admin
        End Get
        Set(value As String)
            _Admin = value
        End Set
    End Property

    Public Property NetworkOrganisation As String Implements CoordinationRequirements.NetworkOrganisation
        Get
            Return _NetworkOrganisation
        End Get
        Set(value As String)
            _NetworkOrganisation = value
        End Set
    End Property

    Public Property State As tabState Implements CoordinationRequirements.State
        Get
            Return _state
        End Get
        Set(value As tabState)
            ' Every set raises StateChanged, whether or not the value differs.
            _state = value
            OnStateChanged(New StateChangedEventArgs(value))
        End Set
    End Property

#End Region

#Region " Events "

    Public Event BrowseToHomeData As EventHandler(Of HomeDataEventArgs) Implements CoordinationRequirements.BrowseToHomeData
    Public Event BrowseToInterfererData As EventHandler(Of InterfererDataEventArgs) Implements CoordinationRequirements.BrowseToInterfererData
    ''' <summary>
    ''' The host answers these two request events by filling the event args in place; DisplayData
    ''' and PerformNetworkAnalysis read lstIndex and Notice back after raising them, so rows and
    ''' analyses depend on a handler being attached.
    ''' </summary>
    Public Event RequestAllHomeData As EventHandler(Of RequestAllHomeDataEventArgs) Implements CoordinationRequirements.RequestAllHomeData
    Public Event RequestHomeData As EventHandler(Of RequestHomeDataEventArgs) Implements CoordinationRequirements.RequestHomeData
    Public Event RequestIndexData As EventHandler(Of RequestIndexDataEventArgs) Implements CoordinationRequirements.RequestIndexData
    Public Event ShowForm As EventHandler(Of ShowFormEventArgs) Implements CoordinationRequirements.ShowForm
    Public Event StateChanged As EventHandler(Of StateChangedEventArgs) Implements CoordinationRequirements.StateChanged
    Public Event ErrorOccurred As EventHandler(Of InterfaceDataEventArgs) Implements CoordinationRequirements.ErrorOccurred
    Public Event WarningOccurred As EventHandler(Of InterfaceDataEventArgs) Implements CoordinationRequirements.WarningOccurred
    Public Event MessageOccurred As EventHandler(Of InterfaceDataEventArgs) Implements CoordinationRequirements.MessageOccurred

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

    ''' <summary>
    ''' Copies of the ITU and SC processing states taken in Initialize; ColourRow colours rows only
    ''' when both are Completed.
    ''' </summary>
    Dim analysisITU As ItemTag.enumprocessState = ItemTag.enumprocessState.NotPerformed
    Dim analysisSC As ItemTag.enumprocessState = ItemTag.enumprocessState.NotPerformed

    ''' <summary>
    ''' Notice-level data for this provision from the ITU and SC notices; either may be Nothing, and
    ''' then that source adds no notices or items.
    ''' </summary>
    Dim dataITU As NoticeLevelData = Nothing
    Dim dataSC As NoticeLevelData = Nothing

#Region " Constructor Routine "

    Public Sub New()

        InitializeComponent()
        ' The export menu items take their icons from the shared images in FileOperations.
        toolExportText.Image = FileOperations.FileOperations.ImageTXT
        toolExportCSV.Image = FileOperations.FileOperations.ImageCSV

    End Sub

#End Region

#Region " Initializing Routines "

    Public Sub Initialize(_Admin As String,
                          _NetworkOrganisation As String,
                          _prov As Space_Coordination_Provision.enumSpace_Coordination_Provision,
                          _data As ItemTag)

        ' Order matters here. Data must be set before the provision lookups read its notices.
        ' Columns must exist before DisplayData, which fills cells by column name, and before
        ' tool_Click, which reads sub-items by position.
        Admin = _Admin
        NetworkOrganisation = _NetworkOrganisation
        Data = _data

        Provision = New Space_Coordination_Provision(_prov)
        analysisITU = Data.processStateITU
        analysisSC = Data.processStateSC

        ' FindDataByProvision picks the part of each notice that belongs to this provision; a
        ' Nothing result leaves that source empty for the list.
        dataITU = NoticeLevelData.FindDataByProvision(Provision, Data.noticeITU)
        dataSC = NoticeLevelData.FindDataByProvision(Provision, Data.noticeSC)

        InitializeColumns()
        ctrlResult.ShowNoItem()
        DisplayData()
        UpdateButtons()

    End Sub

    ''' <summary>
    ''' Cancels the analysis in flight, if any; the Finally block in PerformNetworkAnalysis then
    ''' disposes the source and starts any queued row.
    ''' </summary>
    Public Sub CancelRunningProcesses()

        If csCalculate IsNot Nothing Then
            csCalculate.Cancel()
        End If

    End Sub

#End Region

#Region " Interface List View "

#Region " Initialization "

    Private Sub InitializeColumns()

        ' A throwaway ListView supplies a collection so headers can be built with keys, text and
        ' widths. Each header is cloned into lvData, and Name is set explicitly on the copy
        ' because DisplayData chooses cell content by column name. The column order fixes the
        ' sub-item indexes used elsewhere: netName is 2 and ntcID is 7.
        Dim colhdr As New ListView.ColumnHeaderCollection(New ListView)
        colhdr.Add("adm", "Admin", 60)
        colhdr.Add("netOrg", "Sat. Org.", 60)
        colhdr.Add("netName", "Sat. Network.", 130)
        colhdr.Add("orbPos", "Orb. Long.", 65)
        colhdr.Add("orbSep", "Orb. Sep.", 65)
        colhdr.Add("ntfRsn", "Ntf. Rsn.", 60)
        colhdr.Add("status", "A/T", 40)
        colhdr.Add("ntcID", "Id. No.", 75)

        lvData.Columns.Clear()
        For Each col As ColumnHeader In colhdr
            Dim col2 As ColumnHeader = CType(col.Clone, ColumnHeader)
            col2.Name = col.Name
            col2.TextAlign = HorizontalAlignment.Center
            lvData.Columns.Add(col2)
        Next col

    End Sub

#End Region

#Region " Populate Listview with Data "

    Private Sub DisplayData()

        Dim lstItems As New List(Of ListViewItem)

        ' Retrieve the list of all notices identified as affected networks in the 9.52.1 comments of either ITU or SC comments.
        Dim lstNoticeITU As New List(Of Integer)
        If dataITU IsNot Nothing Then lstNoticeITU = dataITU.RetrieveNoticeList()
        Dim lstNoticeSC As New List(Of Integer)
        If dataSC IsNot Nothing Then lstNoticeSC = dataSC.RetrieveNoticeList()

        ' Retrieve the list of all indexes to these notices (from either ITU or SC)
        Dim lstNoticeList As List(Of Integer) = lstNoticeITU.Union(lstNoticeSC).ToList
        lstNoticeList.Sort() ' sort the list of notices.

        ' Make a list of all indexes to be read in the filing submissions
        Dim hstIndex As New HashSet(Of Integer)
        If lstNoticeList IsNot Nothing Then
            For Each intNtcId As Integer In lstNoticeList
                hstIndex.Add(intNtcId)
            Next
        End If

        ' Read all the necessary filings and identify the affected networks
        ' Note that the code will need to repeat the addition of the same network,
        ' as the association of community addition will depend on the supplementary
        ' 9.52.1 comments associated with the item concerned, not be on the primary
        ' item in the filing submissior. (4 December 2020)
        For Each intIndex As Integer In hstIndex

            ' Get the list of all "home" networks for this notice
            Dim objRequestIndex As New RequestIndexDataEventArgs(intIndex, New List(Of Integer))
            ' The host fills lstIndex with the home network indexes for this notice, so one notice
            ' can yield several rows.
            OnRequestIndexData(objRequestIndex)
            Dim lstHomeNets As List(Of Integer) = objRequestIndex.lstIndex

            Dim itemITU As NoticeLevelData.Item = Nothing
            ' The ITU item is found by notice alone, so it applies to every home network of that
            ' notice; the SC item is matched per home network and notice inside the loop.
            If dataITU IsNot Nothing Then itemITU = dataITU.FindItem(intIndex)

            For Each intHomeNet In lstHomeNets

                Dim itemSC As NoticeLevelData.Item = Nothing
                If dataSC IsNot Nothing Then itemSC = dataSC.FindItem(intHomeNet, intIndex)

                ' A row is made only when ITU or SC names the pair and the host returns a home
                ' notice; otherwise the pair is skipped with no message.
                If itemITU IsNot Nothing OrElse itemSC IsNot Nothing Then

                    Dim objRequestHomeData As New RequestHomeDataEventArgs(intHomeNet, intIndex, Nothing)
                    OnRequestHomeData(objRequestHomeData)
                    Dim homeNotice As NoticeData = objRequestHomeData.Notice

                    If homeNotice IsNot Nothing Then
                        Dim lstSub As New List(Of ctrlListViewExtended.SubItem)

                        ' Determine the row colour for this record.
                        ' The row colour is determined by which form contains an affected network entry.
                        ' If a network has been identified as an affected network by the ITU, and by a network operator for the same notice,
                        ' then no row colour is applied. If a network has been identified as an affected network by the ITU but not the
                        ' network operator then the row colour shall be yellow. So, row colour shall only be specifically computed for networks
                        ' identified as affected networks by a network operator that have not been identified by the ITU.
                        Dim rowColour As Color? = ColourRow(itemITU, itemSC)

                        ' Each flag is true if either source sets it. For example, an ITU code
                        ' with Causing and an SC code with Receiving make both boolCausingNetwork
                        ' and boolReceivingNetwork true.
                        Dim boolCausingNetwork As Boolean = (itemITU IsNot Nothing AndAlso itemITU.code.HasFlag(NoticeLevelData.Item.flagsCode.Causing)) OrElse
                                                                (itemSC IsNot Nothing AndAlso itemSC.code.HasFlag(NoticeLevelData.Item.flagsCode.Causing))
                        Dim boolReceivingNetwork As Boolean = (itemITU IsNot Nothing AndAlso itemITU.code.HasFlag(NoticeLevelData.Item.flagsCode.Receiving)) OrElse
                                                                (itemSC IsNot Nothing AndAlso itemSC.code.HasFlag(NoticeLevelData.Item.flagsCode.Receiving))
                        Dim boolArcNetwork As Boolean = (itemITU IsNot Nothing AndAlso itemITU.code.HasFlag(NoticeLevelData.Item.flagsCode.Arc)) OrElse
                                                                (itemSC IsNot Nothing AndAlso itemSC.code.HasFlag(NoticeLevelData.Item.flagsCode.Arc))
                        Dim boolOptCommentNetwork As Boolean = (itemITU IsNot Nothing AndAlso itemITU.code.HasFlag(NoticeLevelData.Item.flagsCode.Opt)) OrElse
                                                                (itemSC IsNot Nothing AndAlso itemSC.code.HasFlag(NoticeLevelData.Item.flagsCode.Opt))

                        ' Cells are built in lvData's column order, so the sub-items line up with
                        ' the headers.
                        For Each col As ColumnHeader In lvData.Columns

                            Dim cell As ctrlListViewExtended.SubItem = Nothing
                            Select Case col.Name
                                Case "adm"
                                    cell = New ctrlListViewExtended.SubItem(homeNotice.Admin, homeNotice.Admin)
                                Case "netOrg"
                                    cell = New ctrlListViewExtended.SubItem(homeNotice.NetworkOrganisation, homeNotice.NetworkOrganisation)
                                Case "netName"
                                    cell = New ctrlListViewExtended.SubItem(homeNotice.SatelliteNetworkName, homeNotice.SatelliteNetworkName)
                                Case "orbPos"
                                    ' The text shows the hemisphere through OrbitalPosition, while
                                    ' the raw nullable longitude is kept as the cell's sort value.
                                    cell = New ctrlListViewExtended.SubItem(OrbitalPosition(homeNotice.OrbitalPosition), homeNotice.OrbitalPosition)
                                Case "orbSep"
                                    ' Separation needs both longitudes; when either is missing
                                    ' (shown as NGSO), the cell shows "-".
                                    If homeNotice.OrbitalPosition.HasValue AndAlso Data.iNotice.OrbitalPosition.HasValue Then
                                        Dim orbSep As Single = FilingData.GeoData.OrbitalSeparation(homeNotice.OrbitalPosition.Value, Data.iNotice.OrbitalPosition.Value)
                                        cell = New ctrlListViewExtended.SubItem(orbSep.ToString, orbSep)
                                    Else
                                        cell = New ctrlListViewExtended.SubItem("-", "-")
                                    End If

                                Case "ntfRsn"
                                    Dim ntfRsn As FilingData.NoticeData.typNotificationReason = homeNotice.NotificationReason
                                    cell = New ctrlListViewExtended.SubItem(ntfRsn.ToString, homeNotice.NotificationReason)
                                Case "status"
                                    Dim status As String = "T"
                                    Dim intStatus As Integer
                                    ' A processing status of 50 shows A; any other number, or text
                                    ' that does not parse, shows T. For example, "50" gives A,
                                    ' while "12" or "" gives T.
                                    If Integer.TryParse(homeNotice.ProcessingStatus, intStatus) AndAlso intStatus = 50 Then status = "A"
                                    cell = New ctrlListViewExtended.SubItem(status, status)
                                Case "ntcID"
                                    cell = New ctrlListViewExtended.SubItem(homeNotice.NoticeID.ToString, homeNotice.NoticeID)
                                ' These cases fill columns named C, R, Arc or Opt when lvData has
                                ' them; each shows a letter when either source sets the flag, and
                                ' an empty cell otherwise.
                                Case "C"
                                    If boolCausingNetwork Then
                                        cell = New ctrlListViewExtended.SubItem("C", "C")
                                    Else
                                        cell = New ctrlListViewExtended.SubItem("", "")
                                    End If
                                Case "R"
                                    If boolReceivingNetwork Then
                                        cell = New ctrlListViewExtended.SubItem("R", "R")
                                    Else
                                        cell = New ctrlListViewExtended.SubItem("", "")
                                    End If
                                Case "Arc"
                                    If boolArcNetwork Then
                                        cell = New ctrlListViewExtended.SubItem("A", "A")
                                    Else
                                        cell = New ctrlListViewExtended.SubItem("", "")
                                    End If
                                Case "Opt"
                                    If boolOptCommentNetwork Then
                                        cell = New ctrlListViewExtended.SubItem("O", "O")
                                    Else
                                        cell = New ctrlListViewExtended.SubItem("", "")
                                    End If
                            End Select

                            Dim cellColour As Color? = Nothing
                            ' ColourCell is consulted only when the row has no colour, so a row
                            ' colour always takes precedence over a cell colour.
                            If Not rowColour IsNot Nothing Then cellColour = ColourCell(itemITU, itemSC, col.Name)

                            If rowColour IsNot Nothing Then
                                cell.backColor = rowColour.Value
                            ElseIf cellColour IsNot Nothing Then
                                cell.backColor = cellColour.Value
                            End If

                            If cell IsNot Nothing Then lstSub.Add(cell)

                        Next
                        ' Each row carries an ItemCache holding the home network index; that cache
                        ' later receives the analysis result for the row.
                        Dim itmAffNet As ListViewItem = New ctrlListViewExtended.Item(Nothing, lstSub).ToItem(lvData.Font)

                        itmAffNet.Tag = New ItemCache(intHomeNet)
                        lstItems.Add(itmAffNet)

                    End If

                End If

            Next
        Next

        ' Now add the information to the listview
        lvData.Items.Clear()
        ' Rows are added in one batch between BeginUpdate and EndUpdate. The split panels switch
        ' between the list and a "no data" message, and the refresh button is hidden in the empty
        ' case.
        If lstItems.Count > 0 Then
            lvData.BeginUpdate()
            lvData.Items.AddRange(lstItems.ToArray)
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
    ''' Compose the orbital longitude based on the original filing long as a string.
    ''' </summary>
    ''' <param name="orbPos">A single value of the orbital longitude, expressed in the original filing in the
    ''' sign notation format. Blank if not available.</param>
    ''' <returns>The longitude with an E or W suffix, or NGSO if no value is available.</returns>
    Private Function OrbitalPosition(orbPos As Single?) As String

        ' For example, -45.5 gives "45.5 W", 13 gives "13 E", 0 gives "0 E", and Nothing gives
        ' "NGSO".
        Dim orbPosText As String
        If orbPos IsNot Nothing Then
            If orbPos < 0 Then        ' Sign convention used. (<0: west, >0: east.)
                orbPosText = Math.Abs(orbPos.Value).ToString & " W"
            Else
                orbPosText = Math.Abs(orbPos.Value).ToString & " E"
            End If
        Else
            orbPosText = "NGSO"     ' if no value is provided in the affected networks, assume that it is not a GSO network.
        End If

        Return orbPosText

    End Function

#End Region

#End Region

#Region " Control Handlers "

    ''' <summary>
    ''' Browse is enabled only when exactly one row is selected, because tool_Click reads that row's
    ''' notice ID and network name.
    ''' </summary>
    Private Sub UpdateButtons()

        toolBrowseData.Enabled = False
        If lvData.SelectedItems.Count = 1 Then toolBrowseData.Enabled = True

    End Sub

#Region " Color coding "

    ''' <summary>
    ''' Determines the colour to apply to the entire row.
    ''' </summary>
    Private Function ColourRow(itemITU As NoticeLevelData.Item, itemSC As NoticeLevelData.Item) As Color?

        ' Colours are assigned only once both the ITU and SC analyses are Completed. With both
        ' items there is no colour and state B. With the ITU item only, the row is yellow and the
        ' state is D. With the SC item only, the row is red and the state is A when the item
        ' requires a comment, blue and state C when the comment is optional, and uncoloured
        ' otherwise. If either analysis is incomplete, the state is B and there is no colour.
        Dim outColor As Color? = Nothing
        If analysisITU = ItemTag.enumprocessState.Completed AndAlso analysisSC = ItemTag.enumprocessState.Completed Then

            If itemITU IsNot Nothing AndAlso itemSC IsNot Nothing Then

                If State > tabState.B_SC_ITU Then State = tabState.B_SC_ITU

            ElseIf itemITU IsNot Nothing Then

                If State > tabState.D_notSC_ITU Then State = tabState.D_notSC_ITU
                outColor = frmIFICProcessing.COLOUR_YELLOW

            ElseIf itemSC IsNot Nothing Then

                If itemSC.RequireComment Then

                    If State > tabState.A_SC_notITU Then State = tabState.A_SC_notITU
                    outColor = frmIFICProcessing.COLOUR_RED

                ElseIf itemSC.OptionalComment Then

                    If State > tabState.C_SCoptional_notITU Then State = tabState.C_SCoptional_notITU
                    outColor = frmIFICProcessing.COLOUR_BLUE
                End If
            End If

        Else
            If State > tabState.B_SC_ITU Then State = tabState.B_SC_ITU
        End If

        Return outColor

    End Function

    Private Function ColourCell(itemITU As NoticeLevelData.Item, itemSC As NoticeLevelData.Item, columnName As String) As Color?

        Return Nothing

    End Function

#End Region

    ''' <summary>
    ''' Double-clicking discards any earlier result by replacing the row's ItemCache with a fresh
    ''' one that holds only the index, then starts the analysis.
    ''' </summary>
    Private Sub lvData_DoubleClick(sender As Object, e As EventArgs) Handles lvData.DoubleClick

        If lvData.SelectedItems.Count = 1 Then
            Dim item As ListViewItem = lvData.SelectedItems(0)

            If TypeOf item.Tag Is ItemCache Then
                Dim cache As ItemCache = CType(item.Tag, ItemCache)
                cache = New ItemCache(cache.Index)
                item.Tag = cache

                PerformNetworkAnalysis(item)

            Else

                ctrlResult.ShowNoData()

            End If

        Else
            ctrlResult.ShowNoItem()
        End If

    End Sub

    ''' <summary>
    ''' This method is used to switch between affected network entries.
    ''' If the affected network is the first ever obtained, or has been
    ''' solved before, then simply display the result.
    ''' </summary>
    Private Sub lvData_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvData.SelectedIndexChanged

        ' Any running analysis is cancelled first, so changing the selection stops work for the
        ' previously chosen row.
        CancelRunningProcesses()

        If lvData.SelectedItems.Count = 1 Then
            Dim item As ListViewItem = lvData.SelectedItems(0)

            If TypeOf item.Tag Is ItemCache Then
                Dim cache As ItemCache = CType(item.Tag, ItemCache)

                ' Only rows whose cache is marked processed show a result; the others show the
                ' empty state until they are double-clicked.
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

        UpdateButtons()

    End Sub

#End Region

#Region " Tool buttons "

    ''' <summary>
    ''' One handler serves all the tool items and dispatches on the sender's type and name; clicking
    ''' the split button itself repeats the text export by calling back with toolExportText.
    ''' </summary>
    Private Sub tool_Click(sender As Object, e As EventArgs) Handles _
         toolExportCSV.Click, toolExportText.Click,
         toolExport.ButtonClick, toolBrowseData.Click

        If TypeOf (sender) Is ToolStripButton Then
            Select Case CType(sender, ToolStripButton).Name
                Case toolBrowseData.Name
                    If lvData.SelectedItems.Count = 1 Then
                        Dim item As ListViewItem = lvData.SelectedItems(0)

                        If TypeOf item.Tag Is ItemCache Then
                            Dim cache As ItemCache = CType(item.Tag, ItemCache)

                            ' Indexes 7 and 2 are the ntcID and netName columns set up in
                            ' InitializeColumns; CInt needs the notice ID text to be numeric.
                            Dim strNtcId As String = item.SubItems(7).Text
                            Dim strNetwork As String = item.SubItems(2).Text
                            OnBrowseToHomeData(New HomeDataEventArgs(strNetwork, CInt(strNtcId), cache.Index))
                        End If
                    End If
            End Select

        ElseIf TypeOf (sender) Is ToolStripSplitButton Then
            Select Case CType(sender, ToolStripSplitButton).Name
                Case toolExport.Name
                    tool_Click(toolExportText, Nothing)
            End Select

        ElseIf TypeOf (sender) Is ToolStripMenuItem Then
            Select Case CType(sender, ToolStripMenuItem).Name
                Case toolExportText.Name
                    ' The file name comes from the provision text; after writing, the file is
                    ' opened only when the parent form is a frmDock.
                    Dim fiHome As FileInfo = FileOperations.FileOperations.ConstructOutputFileName(Provision.ToString & " Affected Networks", "txt", True, Nothing)
                    Using sw As New StreamWriter(fiHome.FullName)
                        sw.Write(lvData.ExportData(True, False, vbTab, True))
                    End Using
                    If TypeOf (Me.ParentForm) Is frmDock Then OpenLink(CType(Me.ParentForm, frmDock), fiHome.FullName)

                Case toolExportCSV.Name
                    Dim fiHome As FileInfo = FileOperations.FileOperations.ConstructOutputFileName(Provision.ToString & " Affected Networks", "csv", True, Nothing)
                    Using sw As New StreamWriter(fiHome.FullName)
                        ' The separator is the current culture's list separator, so it may be ";"
                        ' rather than "," depending on regional settings.
                        sw.Write(lvData.ExportData(True, False, System.Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator, True))
                    End Using
                    If TypeOf (Me.ParentForm) Is frmDock Then OpenLink(CType(Me.ParentForm, frmDock), fiHome.FullName)
            End Select
        End If
    End Sub

#End Region

#Region " Class Variables "

    ''' <summary>
    ''' Raises the No9_52_1 results and the error, warning and message events handled below while
    ''' Run executes.
    ''' </summary>
    Private WithEvents art9_52_1 As New Article9_52_1
    <Serializable>
    Private Class ItemCache
        Public Data As ctrlFreqResult.FreqResultData = Nothing
        Public Index As Integer = -1

        Public blnProcessed As Boolean = False

        Public Sub New()

        End Sub

        Public Sub New(_index As Integer)
            Index = _index
        End Sub

        ''' <summary>
        ''' Copies the result through Data.Clone, so the row's Tag gets its own result object rather
        ''' than the working cache's.
        ''' </summary>
        Public Function Clone() As ItemCache
            Dim newClone As New ItemCache
            With newClone
                If Data IsNot Nothing Then .Data = Data.Clone
                .Index = Index
                .blnProcessed = blnProcessed
            End With
            Return newClone
        End Function

    End Class
    ''' <summary>
    ''' The working cache for the row under analysis; the No9_52_1 handler writes into it, so it is
    ''' set before Run and cleared once the result is stored.
    ''' </summary>
    Private curItemCache As ItemCache

    ''' <summary>
    ''' Non-Nothing while an analysis runs, and PerformNetworkAnalysis uses it as its busy flag.
    ''' </summary>
    Private csCalculate As CancellationTokenSource = Nothing
    ''' <summary>
    ''' The latest row requested while busy, and the row currently being analysed.
    ''' </summary>
    Private objQueuePerformNetworkAnalysis As ListViewItem = Nothing
    Private objPerformNetworkAnalysis As ListViewItem = Nothing

#End Region

#Region " Analysis "

    ' Performs a network validation on the highlighted item in listview.
    Private Async Sub PerformNetworkAnalysis(objItem As ListViewItem)

        ' Only one analysis runs at a time. A request that arrives while busy is queued, replacing
        ' any earlier queued row, and cancels the current run unless it is for the same row; that
        ' same row still runs again afterwards, because Finally restarts with the queued row.
        If csCalculate IsNot Nothing Then
            objQueuePerformNetworkAnalysis = objItem
            If objItem IsNot objPerformNetworkAnalysis Then csCalculate.Cancel()
            Exit Sub
        End If

        objQueuePerformNetworkAnalysis = Nothing
        objPerformNetworkAnalysis = objItem

        Dim prog As New Progress(Of Coordination.ProgressEventArgs)
        AddHandler prog.ProgressChanged, AddressOf ProgressChanged

        csCalculate = New CancellationTokenSource
        ctrlResult.ShowLoading(csCalculate)

        Try

            Dim intNtcId As Integer
            ' The notice ID comes from column 7; nothing is analysed unless it parses and the Tag
            ' is an ItemCache.
            If Integer.TryParse(objItem.SubItems(7).Text, intNtcId) AndAlso TypeOf objItem.Tag Is ItemCache Then

                curItemCache = CType(objItem.Tag, ItemCache)

                Dim circRecv As NoticeData = Data.iNotice
                Dim circHome As NoticeData = Nothing

                ' The host supplies the home network notice matched to the cache index and notice
                ' ID, while the receiving notice is the one being processed.
                Dim objRequestHomeData As New RequestHomeDataEventArgs(curItemCache.Index, intNtcId, Nothing)
                OnRequestHomeData(objRequestHomeData)
                circHome = objRequestHomeData.Notice

                If (circHome IsNot Nothing AndAlso circRecv IsNot Nothing) Then

                    ' Both notices are prepared in turn before Article 9.52.1 runs on them, each
                    ' in a background task sharing the same token; a cancel that throws
                    ' OperationCanceledException lands in the Catch below.
                    Await Task.Run(Function() circHome.PopulateNResolutionOfDifficulties(Nothing, csCalculate.Token))

                    Await Task.Run(Function() circRecv.PopulateNResolutionOfDifficulties(Nothing, csCalculate.Token))

                    Await Task.Run(Function() art9_52_1.Run(circHome, circRecv, prog, csCalculate.Token))

                    ' The result is stored as a clone in the row's Tag and the working cache is
                    ' dropped; the selection handler is then called to redraw the panel from the
                    ' stored result.
                    curItemCache.blnProcessed = True
                    objItem.Tag = curItemCache.Clone
                    curItemCache = Nothing

                    lvData_SelectedIndexChanged(Nothing, Nothing)

                End If

            End If

        Catch ex As OperationCanceledException
            ' After a cancel, the empty state is shown only if the cancelled row is still the
            ' single selection, so the view of a newly selected row is left alone.
            If lvData.SelectedItems.Count = 1 AndAlso lvData.SelectedItems(0) Is objItem Then
                ctrlResult.ShowNoData()
            End If
        Finally
            ' Cleanup runs whether the run succeeds, is cancelled or fails: the handler is
            ' detached, and the source is disposed and cleared to release the busy flag. Only then
            ' is the queued row started.
            RemoveHandler prog.ProgressChanged, AddressOf ProgressChanged
            If csCalculate IsNot Nothing Then
                csCalculate.Dispose()
                csCalculate = Nothing
            End If
            If objQueuePerformNetworkAnalysis IsNot Nothing Then PerformNetworkAnalysis(objQueuePerformNetworkAnalysis)
        End Try

    End Sub

    Private Sub ProgressChanged(sender As Object, e As Coordination.ProgressEventArgs)
        ' Progress reports are ignored once cancellation has been requested.
        If Not csCalculate.IsCancellationRequested Then ctrlResult.ShowProgress(e.intPercent, e.strMessage)
    End Sub

    ''' <summary>
    ''' Only for the No9_52_1 provision, the frequencies from each result are merged into the
    ''' working cache by beam direction, uplink into freqUp and downlink into freqDn. The result
    ''' object is created on first use, and other directions are ignored.
    ''' </summary>
    Private Sub art9_52_1_No9_52_1(sender As Object, e As Article9_52_1.ResultEventArgs) Handles art9_52_1.No9_52_1
        With curItemCache

            If Provision.Data = Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_52_1 Then

                ' In the results panel generate the new channel frequencies and add them directly to the panel.
                ' If necessary create a new data object for the results panel.
                If .Data Is Nothing Then .Data = New ctrlFreqResult.FreqResultData(New Frequencies(), New Frequencies())

                ' Get the item data
                Select Case e.vBeam.EmissionDirection
                    Case FilingData.BeamData.typEmissionDirection.Uplink
                        .Data.freqUp = .Data.freqUp.Union(e.freq)
                    Case FilingData.BeamData.typEmissionDirection.Downlink
                        .Data.freqDn = .Data.freqDn.Union(e.freq)
                End Select

            End If

        End With

    End Sub

    ' Error handling
    Private Sub art11_28_1_ErrorOccured(ByVal sender As Object, ByVal e As InterfaceDataEventArgs) Handles art9_52_1.ErrorOccurred
        ' Article 9.52.1 errors, messages and warnings are passed on unchanged through this
        ' control's own events, with this control as the sender.
        OnErrorOccurred(e)
    End Sub
    Private Sub art11_28_1_MessageOccured(ByVal sender As Object, ByVal e As InterfaceDataEventArgs) Handles art9_52_1.MessageOccurred
        OnMessageOccurred(e)
    End Sub
    Private Sub art11_28_1_WarningOccured(ByVal sender As Object, ByVal e As InterfaceDataEventArgs) Handles art9_52_1.WarningOccurred
        OnWarningOccurred(e)
    End Sub

#End Region

End Class
