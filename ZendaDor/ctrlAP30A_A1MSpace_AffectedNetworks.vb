''' <summary>
''' Shows, in a list view, the networks affected by one interfering notice in one frequency band,
''' and lets the user browse to a row's home data, export the list or open an analysis form for the
''' selected row. Initialize stores the admin, band and item tag, picks the ITU notice-level data
''' for that band, builds the columns and fills the list, so it must run before any other member is
''' useful. Row data is never read directly: the control raises request events whose handlers fill
''' the event args, first with the indices holding each notice, then with the notice data for each
''' index. DisplayData resets State and ColourRow may lower it, and every assignment raises
''' StateChanged. The toolbar actions read back the index stored in each row's Tag and the notice ID
''' shown in the row's Id. No. column.
''' </summary>
Public Class ctrlAP30A_A1MSpace_AffectedNetworks
    Implements IFIC_Processing.CoordinationRequirements

    ''' <summary>
    ''' Item tag passed to Initialize; its process states, ITU notice list and interfering notice
    ''' feed the list and the analysis forms.
    ''' </summary>
    Public Data As IFIC_Processing.ItemTag
    Public FreqBand As IFIC_Processing.SPSNoticeLevelData.enumFreqBand
    Property Admin As String Implements IFIC_Processing.CoordinationRequirements.Admin
    Property NetworkOrganisation As String Implements IFIC_Processing.CoordinationRequirements.NetworkOrganisation

    ''' <summary>
    ''' Backing field for State; starts at E_NoData until DisplayData runs.
    ''' </summary>
    Private _state As IFIC_Processing.tabState = IFIC_Processing.tabState.E_NoData
    Property State As IFIC_Processing.tabState Implements IFIC_Processing.CoordinationRequirements.State
        Get
            Return _state
        End Get
        Set(value As IFIC_Processing.tabState)
            ' The field is written before the event is raised, so handlers reading State see the
            ' new value; the event fires on every set, even when the value does not change.
            _state = value
            OnStateChanged(New IFIC_Processing.StateChangedEventArgs(value))
        End Set
    End Property


#Region "Events"
    Public Event BrowseToHomeData As EventHandler(Of IFIC_Processing.HomeDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.BrowseToHomeData
    Public Event BrowseToInterfererData As EventHandler(Of ZendaDor.IFIC_Processing.InterfererDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.BrowseToInterfererData
    Public Event RequestAllHomeData As EventHandler(Of IFIC_Processing.RequestAllHomeDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.RequestAllHomeData
    Public Event RequestHomeData As EventHandler(Of IFIC_Processing.RequestHomeDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.RequestHomeData
    Public Event RequestIndexData As EventHandler(Of IFIC_Processing.RequestIndexDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.RequestIndexData
    Public Event ShowForm As EventHandler(Of ZendaDor.IFIC_Processing.ShowFormEventArgs) Implements IFIC_Processing.CoordinationRequirements.ShowForm
    Public Event StateChanged As EventHandler(Of ZendaDor.IFIC_Processing.StateChangedEventArgs) Implements IFIC_Processing.CoordinationRequirements.StateChanged

    Public Event ErrorOccurred As EventHandler(Of ZendaDor.Coordination.InterfaceDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.ErrorOccurred
    Public Event WarningOccurred As EventHandler(Of ZendaDor.Coordination.InterfaceDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.WarningOccurred
    Public Event MessageOccurred As EventHandler(Of ZendaDor.Coordination.InterfaceDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.MessageOccurred

#End Region

    ''' <summary>
    ''' Copies of the item tag's process states, taken in Initialize; ColourRow highlights rows only
    ''' when both equal Completed.
    ''' </summary>
    Private analysisITU As IFIC_Processing.ItemTag.enumprocessState = IFIC_Processing.ItemTag.enumprocessState.NotPerformed
    Private analysisSC As IFIC_Processing.ItemTag.enumprocessState = IFIC_Processing.ItemTag.enumprocessState.NotPerformed
    ''' <summary>
    ''' Notice-level data for the chosen band, looked up in Initialize; dataSC is set to Nothing
    ''' there, so rows come from the ITU data alone.
    ''' </summary>
    Private dataITU As IFIC_Processing.SPSNoticeLevelData = Nothing
    Private dataSC As IFIC_Processing.SPSNoticeLevelData = Nothing

#Region "Initialize"

    Public Sub New()

        ' Designer setup has to run first, because the next lines set images on toolbar items that
        ' it creates.
        Me.InitializeComponent()

        toolExportText.Image = FileOperations.FileOperations.ImageTXT
        toolExportCSV.Image = FileOperations.FileOperations.ImageCSV

    End Sub

    ''' <summary>
    ''' Call order matters here: the fields and analysis states are set before the ITU data lookup,
    ''' and the columns are built before DisplayData because DisplayData fills cells by walking
    ''' lvData.Columns by name.
    ''' </summary>
    Public Sub Initialize(ByVal _Admin As String, ByVal _NetworkOrganisation As String, ByVal _freqBand As IFIC_Processing.SPSNoticeLevelData.enumFreqBand, ByVal _data As IFIC_Processing.ItemTag)
        Admin = _Admin
        NetworkOrganisation = _NetworkOrganisation
        Data = _data
        FreqBand = _freqBand

        'update analysis states
        analysisITU = Data.processStateITU
        ' These copies are what ColourRow tests, so later changes to the item tag's states have no
        ' effect until Initialize runs again.
        analysisSC = Data.processStateSC

        'retrieve data
        dataITU = IFIC_Processing.SPSNoticeLevelData.FindDataByFreqBand(FreqBand, Data.spsnoticeITU)
        ' Because dataSC stays Nothing, ColourRow is always given Nothing for the SC item in this
        ' control.
        dataSC = Nothing

        'initialise columns
        Me.InitializeColumns()

        'hide compatibility
        Me.splitMain.Panel2Collapsed = True

        'display data
        Me.DisplayData()

        'update buttons
        Me.UpdateButtons()

    End Sub

    ''' <summary>
    ''' Each On* method only raises its matching event with Me as sender. For the Request* events
    ''' the handler answers by filling the args object, which the caller reads right after the raise
    ''' returns.
    ''' </summary>
    Protected Overridable Sub OnBrowseToHomeData(e As IFIC_Processing.HomeDataEventArgs)
        RaiseEvent BrowseToHomeData(Me, e)
    End Sub

    Protected Overridable Sub OnBrowseToInterfererData(e As ZendaDor.IFIC_Processing.InterfererDataEventArgs)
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

    Protected Overridable Sub OnShowForm(e As ZendaDor.IFIC_Processing.ShowFormEventArgs)
        RaiseEvent ShowForm(Me, e)
    End Sub

    Protected Overridable Sub OnStateChanged(e As ZendaDor.IFIC_Processing.StateChangedEventArgs)
        RaiseEvent StateChanged(Me, e)
    End Sub

    Protected Overridable Sub OnErrorOccurred(e As ZendaDor.Coordination.InterfaceDataEventArgs)
        RaiseEvent ErrorOccurred(Me, e)
    End Sub

    Protected Overridable Sub OnWarningOccurred(e As ZendaDor.Coordination.InterfaceDataEventArgs)
        RaiseEvent WarningOccurred(Me, e)
    End Sub

    Protected Overridable Sub OnMessageOccurred(e As ZendaDor.Coordination.InterfaceDataEventArgs)
        RaiseEvent MessageOccurred(Me, e)
    End Sub

    ''' <summary>
    ''' Headers are first built in a throwaway collection on a new ListView, then cloned into lvData
    ''' with centred text. Column order sets subitem positions: ntcID ends up at index 7 and netName
    ''' at index 2, which tool_Click and RetrieveVictimInterfererData read by position.
    ''' </summary>
    Private Sub InitializeColumns()
        Dim lstColumns As New ListView.ColumnHeaderCollection(New ListView)
        lstColumns.Add("adm", "Admin", 60)
        lstColumns.Add("netOrg", "Sat. Org.", 60)
        lstColumns.Add("netName", "Sat. Network.", 130)
        lstColumns.Add("orbPos", "Orb. Long.", 65)
        lstColumns.Add("orbSep", "Orb. Sep.", 65)
        lstColumns.Add("ntfRsn", "Ntf. Rsn.", 60)
        lstColumns.Add("status", "A/T", 40)
        lstColumns.Add("ntcID", "Id. No.", 75)
        lstColumns.Add("epm", "Max Degredation", 120)

        Me.lvData.Columns.Clear()
        For Each col As ColumnHeader In lstColumns
            Dim hdr As ColumnHeader = col.Clone
            ' The Name is assigned on each clone because DisplayData selects cell content with
            ' Select Case on col.Name.
            hdr.Name = col.Name
            hdr.TextAlign = HorizontalAlignment.Center
            Me.lvData.Columns.Add(hdr)
        Next
    End Sub

    ''' <summary>
    ''' Builds one row per pair of affected notice and index that returns home notice data, then
    ''' swaps the panels to show either the list or a no-data message. Each row's Tag keeps the
    ''' index so later actions can ask for the same notice again.
    ''' </summary>
    Private Sub DisplayData()

        'update form
        State = IFIC_Processing.tabState.B_SC_ITU

        '' 1) retrieve notice list
        Dim lstItems As New List(Of ListViewItem)
        Dim lstNotices As New List(Of Integer)

        'retrieve from ITU list
        '  NB, specific SC data is not a subset, it will be found in the following foreach loop
        If dataITU IsNot Nothing Then
            ' When no ITU data was found for the band, lstNotices stays an empty list and no rows
            ' are built.
            lstNotices = dataITU.RetrieveNoticeList()
        End If

        'sort list
        lstNotices.Sort()

        'because multiple Affected IFICS can exist, ensure there is no repeat of information
        Dim ntcList As New HashSet(Of Integer)
        ' Adding to a HashSet collapses duplicates, so notice IDs 5, 3, 5 give two entries, 3 and
        ' 5, and each notice is handled once.
        If lstNotices IsNot Nothing Then
            For Each Notice In lstNotices
                ntcList.Add(Notice)
            Next
        End If

        'Define cell font
        Dim fontItalic = New Font(Me.lvData.Font.Name, Me.lvData.Font.Size, FontStyle.Italic)

        'for each master listing
        For Each intNoticeID In ntcList

            'retrieve all index data for the provided notice
            Dim req As New IFIC_Processing.RequestIndexDataEventArgs(intNoticeID, New List(Of Integer))
            ' The handler is expected to fill req.lstIndex. With no handler the list stays empty
            ' and this notice adds no rows.
            OnRequestIndexData(req)
            ' One notice can be held by several indices, and each index yields its own row.
            Dim lstIndex As List(Of Integer) = req.lstIndex

            'retrieve ITU data
            Dim work_itu As IFIC_Processing.SPSNoticeLevelData.Item = Nothing
            If dataITU IsNot Nothing Then
                ' FindItem can return Nothing, and then the notice adds no rows even when indices
                ' were found.
                work_itu = dataITU.FindItem(intNoticeID)
            End If

            'for each index holding the notice
            For Each idxNtc In lstIndex

                'add notice to listing
                If work_itu IsNot Nothing Then

                    'retrieve filing data
                    Dim hDataArgs As New IFIC_Processing.RequestHomeDataEventArgs(idxNtc, intNoticeID, Nothing)
                    ' The handler sets hDataArgs.Notice; if it leaves it as Nothing, this index is
                    ' skipped.
                    OnRequestHomeData(hDataArgs)
                    Dim home_ntc As FilingData.NoticeData = hDataArgs.Notice

                    If home_ntc IsNot Nothing Then

                        'define SubItems
                        Dim lstSubItems As New List(Of ctrlListViewExtended.SubItem)

                        'ah, shifting colour generation here, so we can pass row colour to cell colour generator
                        Dim newRowColour As Color? = ColourRow(work_itu, Nothing)

                        ' Every column name set in InitializeColumns has a Case below; each
                        ' SubItem takes the shown text first and the value used for sorting or
                        ' export second.
                        For Each col As ColumnHeader In Me.lvData.Columns

                            Dim lvse As ctrlListViewExtended.SubItem = Nothing

                            'column by column data
                            Select Case col.Name

                                Case "adm"
                                    lvse = New ctrlListViewExtended.SubItem(home_ntc.Admin(), home_ntc.Admin())
                                Case "netOrg"
                                    lvse = New ctrlListViewExtended.SubItem(home_ntc.NetworkOrganisation(), home_ntc.NetworkOrganisation())
                                Case "netName"
                                    lvse = New ctrlListViewExtended.SubItem(home_ntc.SatelliteNetworkName(), home_ntc.SatelliteNetworkName())
                                Case "orbPos"
                                    ' The text comes from OrbitalPosition below, while the raw
                                    ' Single? is kept as the value; for example -45.5 shows as
                                    ' "45.5 W".
                                    lvse = New ctrlListViewExtended.SubItem(OrbitalPosition(home_ntc.OrbitalPosition()), home_ntc.OrbitalPosition())
                                Case "orbSep"
                                    Dim orbSep As Single
                                    ' Separation needs both positions; if either is Nothing, as
                                    ' the "NGSO" case of OrbitalPosition shows for a missing
                                    ' position, the cell shows "-".
                                    If home_ntc.OrbitalPosition IsNot Nothing AndAlso Data.iNotice.OrbitalPosition IsNot Nothing Then
                                        orbSep = FilingData.GeoData.OrbitalSeparation(home_ntc.OrbitalPosition, Data.iNotice.OrbitalPosition)
                                        lvse = New ctrlListViewExtended.SubItem(orbSep.ToString, orbSep)
                                    Else
                                        lvse = New ctrlListViewExtended.SubItem("-", "-")
                                    End If

                                Case "ntfRsn"
                                    Dim Rsn As FilingData.NoticeData.typNotificationReason = home_ntc.NotificationReason()
                                    lvse = New ctrlListViewExtended.SubItem(Rsn.ToString, home_ntc.NotificationReason())
                                Case "status"
                                    Dim strAT As String = "T"
                                    Dim AT As Integer
                                    ' A status that parses as 50 shows "A"; any other number, or
                                    ' text that does not parse, such as an empty string, shows
                                    ' "T".
                                    If Integer.TryParse(home_ntc.ProcessingStatus(), AT) Then
                                        If AT = 50 Then strAT = "A"
                                    End If
                                    lvse = New ctrlListViewExtended.SubItem(strAT, strAT)

                                Case "ntcID"
                                    lvse = New ctrlListViewExtended.SubItem(home_ntc.NoticeID.ToString, home_ntc.NoticeID)

                                Case "epm"
                                    If work_itu.epmDeg IsNot Nothing Then
                                        ' epmDeg is nullable, and "(none)" fills the cell when it
                                        ' has no value.
                                        lvse = New ctrlListViewExtended.SubItem(work_itu.epmDeg.Value.ToString, work_itu.epmDeg.Value)
                                    Else
                                        lvse = New ctrlListViewExtended.SubItem("(none)", "(none)")
                                    End If

                            End Select

                            'also colour the cell
                            Dim newCellColour As Color? = Nothing
                            'generate the cell colour if no row colour exists
                            If newRowColour Is Nothing Then newCellColour = ColourCell(work_itu, Nothing, col.Name)

                            'pass through the row colour if it exists, else the cell colour
                            If newRowColour IsNot Nothing Then
                                'row colour exists, override existing cell colour
                                lvse.backColor = newRowColour
                            ElseIf newCellColour IsNot Nothing Then
                                lvse.backColor = newCellColour
                            End If

                            'add cell to subitems
                            If lvse IsNot Nothing Then
                                lstSubItems.Add(lvse)
                            End If

                        Next

                        ' Rows are drawn in italic; ToItem turns the collected SubItems into a
                        ' plain ListViewItem.
                        Dim lvi As ListViewItem = New ctrlListViewExtended.Item(Nothing, lstSubItems).ToItem(fontItalic)
                        ' The Tag keeps the index as an Integer; browsing and the analysis menus
                        ' check TypeOf Tag Is Integer before using it.
                        lvi.Tag = idxNtc
                        lstItems.Add(lvi)

                    End If

                End If

            Next

        Next

        'next, add items to list
        Me.lvData.Items.Clear()

        If lstItems.Count > 0 Then

            'add items to list
            Me.lvData.BeginUpdate()
            ' BeginUpdate and EndUpdate bracket the bulk add so the list redraws once.
            Me.lvData.Items.AddRange(lstItems.ToArray)
            Me.lvData.EndUpdate()

            'show this datapanel only
            Me.splitCompatibility.Panel2Collapsed = False
            Me.splitCompatibility.Panel1Collapsed = True

        Else  ' no data

            Me.lblCompatibility.Text = "No affected network data found."
            ' The refresh button is hidden in the no-data case, so the message offers no action.
            Me.btnCompatibilityRefresh.Visible = False
            Me.splitCompatibility.Panel1Collapsed = False
            Me.splitCompatibility.Panel2Collapsed = True

        End If


    End Sub

#End Region

#Region "Compatibility"

    ''' <summary>
    ''' Formats a longitude with its sign turned into a hemisphere: -30 gives "30 W", 19.2 gives
    ''' "19.2 E", and 0 gives "0 E". A missing position is taken as a non-geostationary network and
    ''' shows "NGSO".
    ''' </summary>
    Private Function OrbitalPosition(ByVal orbPos As Single?) As String

        If orbPos IsNot Nothing Then

            If orbPos < 0 Then
                Return (Math.Abs(orbPos.Value).ToString & " W")
            Else
                Return (Math.Abs(orbPos.Value).ToString & " E")
            End If

        Else
            Return "NGSO"
        End If

    End Function

    ''' <summary>
    ''' Browsing needs exactly one selected row, so the button is disabled for no selection and for
    ''' several rows alike.
    ''' </summary>
    Private Sub UpdateButtons()

        'update toolstrip button status
        Me.toolBrowseData.Enabled = False
        If Me.lvData.SelectedItems.Count = 1 Then
            Me.toolBrowseData.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Picks a row colour and may lower State at the same time. Each branch assigns a level only
    ''' when the current State compares greater than it, so State never rises here. Unless both
    ''' analyses are Completed, no colour is returned. With both Completed and an ITU item but no SC
    ''' item, the row is yellow, which is the case for every row this control builds.
    ''' </summary>
    Private Function ColourRow(ByVal itemITU As IFIC_Processing.SPSNoticeLevelData.Item, ByVal itemSC As IFIC_Processing.SPSNoticeLevelData.Item) As Color?

        'do not perform row highlighting if coord requirement has not been analysed
        If analysisITU = ZendaDor.IFIC_Processing.ItemTag.enumprocessState.Completed AndAlso analysisSC = ZendaDor.IFIC_Processing.ItemTag.enumprocessState.Completed Then

            If itemITU IsNot Nothing AndAlso itemSC IsNot Nothing Then

                'ignore potential paris; handled in compatibility form
                If State > IFIC_Processing.tabState.B_SC_ITU Then State = IFIC_Processing.tabState.B_SC_ITU

            ElseIf itemITU IsNot Nothing Then

                If State > IFIC_Processing.tabState.D_notSC_ITU Then State = IFIC_Processing.tabState.D_notSC_ITU
                Return frmIFICProcessing.COLOUR_YELLOW  ' ITU record with no SC data

            ElseIf itemSC IsNot Nothing Then       ' SC record with no ITU data

                ' SC-only rows are red when a comment is required and blue when one is optional;
                ' otherwise the function falls through to return Nothing.
                If itemSC.RequireComment Then
                    If State > IFIC_Processing.tabState.A_SC_notITU Then State = IFIC_Processing.tabState.A_SC_notITU
                    Return frmIFICProcessing.COLOUR_RED     ' Save for colour key
                ElseIf itemSC.OptionalComment Then
                    If State > IFIC_Processing.tabState.C_SCoptional_notITU Then State = IFIC_Processing.tabState.C_SCoptional_notITU
                    Return frmIFICProcessing.COLOUR_BLUE
                End If

            End If

        Else

            'set this Fiter Level for update progression
            If State > IFIC_Processing.tabState.B_SC_ITU Then State = IFIC_Processing.tabState.B_SC_ITU

            Return Nothing    ' Save for colour key

        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' Returns Nothing for every column, so the cell colour never overrides anything.
    ''' </summary>
    Private Function ColourCell(ByVal itemITU As IFIC_Processing.SPSNoticeLevelData.Item, ByVal objSC As IFIC_Processing.NoticeLevelData.Item, ByVal columnName As String) As Color?
        Return Nothing
    End Function

    ''' <summary>
    ''' Fills both notices ByRef for the selected row and returns True only when exactly one row is
    ''' selected, its Tag is an Integer and column 7 parses as a notice ID. On False, the caller's
    ''' notices keep their Nothing values.
    ''' </summary>
    Private Function RetrieveVictimInterfererData(ByRef vNotice As FilingData.NoticeData, ByRef iNotice As FilingData.NoticeData) As Boolean

        'default result to fail
        Dim result As Boolean = False

        If lvData.SelectedItems.Count = 1 Then

            'retrieve index and ific # from selected item
            '  this control only calls individual notice data, not ific
            Dim lvItem As ListViewItem = lvData.SelectedItems(0)
            Dim intNoticeID As Integer

            ' Column 7 is the Id. No. column set up in InitializeColumns; the Tag is the index
            ' stored in DisplayData.
            If TypeOf (lvItem.Tag) Is Integer AndAlso Integer.TryParse(lvItem.SubItems(7).Text, intNoticeID) AndAlso TypeOf (lvItem.Tag) Is Integer Then

                'interfering notice
                iNotice = Data.iNotice

                'assign different victim notice if required
                Dim req As New IFIC_Processing.RequestHomeDataEventArgs(CInt(lvItem.Tag), intNoticeID, Nothing)
                OnRequestHomeData(req)
                ' The victim comes from the same RequestHomeData handler used to build the row, so
                ' it matches what the row shows, as long as the handler answers the same way.
                vNotice = req.Notice

                'success
                result = True
            End If

        End If

        Return result

    End Function

    ''' <summary>
    ''' Selection changes only affect whether browsing is allowed, so the buttons are re-evaluated
    ''' here.
    ''' </summary>
    Private Sub lvData_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvData.SelectedIndexChanged

        Me.UpdateButtons()

    End Sub

    ''' <summary>
    ''' One handler serves the toolbar button, the export split button, the export menu items and
    ''' the analysis menu items; it branches on the sender's type and then on the item name.
    ''' </summary>
    Private Sub tool_Click(sender As Object, e As EventArgs) Handles toolBrowseData.Click, toolExport.ButtonClick,
                                                                    toolExportText.Click, toolExportCSV.Click,
                                                                    mnuAnalysisAP8.Click, mnuAnalysisCI.Click, mnuAnalysisPFD.Click

        If TypeOf (sender) Is ToolStripButton Then

            'toolstripbutton
            Dim tool As ToolStripButton = sender

            Select Case tool.Name

                Case Me.toolBrowseData.Name
                    If lvData.SelectedItems.Count = 1 Then
                        Dim lvItem As ListViewItem = lvData.SelectedItems(0)
                        If TypeOf lvItem.Tag Is Integer Then
                            Dim index As Integer = CInt(lvItem.Tag)
                            ' Position 7 is Id. No. and position 2 is Sat. Network., following the
                            ' column order from InitializeColumns.
                            Dim vIDstr As String = lvItem.SubItems(7).Text
                            Dim strNetworkName As String = lvItem.SubItems(2).Text
                            OnBrowseToHomeData(New IFIC_Processing.HomeDataEventArgs(strNetworkName, CInt(vIDstr), index))
                            Exit Sub
                        End If
                    End If

            End Select

        ElseIf TypeOf (sender) Is ToolStripSplitButton Then

            Dim tool As ToolStripSplitButton = sender
            Select Case tool.Name
                Case Me.toolExport.Name
                    'default outcome for menu option; select text format
                    tool_Click(toolExportText, Nothing)
                    Exit Sub
            End Select

            'toolstripmenuitem
        ElseIf TypeOf (sender) Is ToolStripMenuItem Then

            Dim mnu As ToolStripMenuItem = sender

            Select Case mnu.Name

                Case toolExportText.Name

                    ' Output goes to a file built by ConstructOutputFileName with a txt extension;
                    ' the list is written with tab separators.
                    Dim fi As IO.FileInfo = FileOperations.FileOperations.ConstructOutputFileName("Appendix 30A Annex 1 MSpace Affected Networks", "txt", True, Nothing)

                    Using writer As New IO.StreamWriter(fi.FullName)
                        writer.Write(lvData.ExportData(True, False, vbTab, True))
                    End Using

                    ' The written file is opened only when the control is hosted in a frmDock;
                    ' otherwise it is just saved.
                    If TypeOf (ParentForm) Is frmDock Then Main.OpenLink(ParentForm, fi.FullName)

                Case toolExportCSV.Name

                    Dim fi As IO.FileInfo = FileOperations.FileOperations.ConstructOutputFileName("Appendix 30A Annex 1 MSpace Affected Networks", "csv", True, Nothing)

                    Using writer As New IO.StreamWriter(fi.FullName)
                        ' The separator follows the current culture's list separator, so in
                        ' regions where that separator is a semicolon the CSV uses semicolons.
                        writer.Write(lvData.ExportData(True, False, Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator, True))
                    End Using

                    If TypeOf (ParentForm) Is frmDock Then Main.OpenLink(ParentForm, fi.FullName)

                ' All three analysis menus share one path and differ only in the analysis kind
                ' passed to GenerateAnalysisForm.
                Case Me.mnuAnalysisAP8.Name, Me.mnuAnalysisCI.Name, Me.mnuAnalysisPFD.Name

                    'required notice data
                    Dim vNotice As FilingData.NoticeData = Nothing
                    Dim iNotice As FilingData.NoticeData = Nothing

                    'retrieve interfering and victim notices
                    If RetrieveVictimInterfererData(vNotice, iNotice) Then

                        ' objTag starts as Nothing and is passed along with the form to the
                        ' ShowForm handler.
                        Dim objTag As Object = Nothing
                        Dim vAnalysis As ctrlCoordinationRequirements.enumAnalysis

                        Select Case mnu.Name
                            Case Me.mnuAnalysisAP8.Name
                                vAnalysis = ctrlCoordinationRequirements.enumAnalysis.AP8
                            Case Me.mnuAnalysisCI.Name
                                vAnalysis = ctrlCoordinationRequirements.enumAnalysis.CI
                            Case Me.mnuAnalysisPFD.Name
                                vAnalysis = ctrlCoordinationRequirements.enumAnalysis.PFD
                        End Select

                        ' GenerateAnalysisForm may return Nothing, and then no ShowForm event is
                        ' raised.
                        Dim form As frmDock = ctrlCoordinationRequirements.GenerateAnalysisForm(vNotice, iNotice, vAnalysis, objTag)
                        If form IsNot Nothing Then
                            OnShowForm(New IFIC_Processing.ShowFormEventArgs(form, objTag))
                        End If
                    End If

            End Select


        End If

    End Sub

#End Region

End Class
