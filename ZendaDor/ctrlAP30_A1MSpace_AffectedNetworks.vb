' Lists the networks affected by one interfering notice in a chosen frequency band, one row per
' notice index, and starts follow-up work from a selected row. Initialize stores the inputs, picks
' the ITU notice-level data for the band, builds the columns and fills the list through
' DisplayData. Index lists and home notices are obtained by raising RequestIndexData and
' RequestHomeData and reading the event args straight after the raise, so the host must fill those
' args in its handlers. Row colouring can lower the shared State, and each assignment to State
' raises StateChanged. The toolbar exports the list to text or CSV, browses to the home data, or
' builds AP8, C/I or PFD analysis forms that are handed to the host through ShowForm.
Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports ZendaDor.FilingData
Imports ZendaDor.IFIC_Processing
Imports ZendaDor.IFIC_Processing.SPSNoticeLevelData
Imports WeifenLuo.WinFormsUI.Docking
Imports ZendaDor.Coordination
Imports ZendaDor.IFIC_Processing.ItemTag
Imports ZendaDor.FileOperations.FileOperations

''' <summary>
''' The control talks to its host only through the CoordinationRequirements events and properties,
''' plus ParentForm when opening exported files.
''' </summary>
Public Class ctrlAP30_A1MSpace_AffectedNetworks
    Implements CoordinationRequirements

    'local variables for Data Processing
    Public Data As ItemTag
    ''' <summary>
    ''' Selects which SPS notice-level data set in Data is shown; set only by Initialize.
    ''' </summary>
    Public FreqBand As enumFreqBand
    Private _Admin As String
    Private _NetworkOrganisation As String

    ''' <summary>
    ''' Starts at E_NoData; ColourRow only ever moves it to a lower enum value, so it keeps the
    ''' lowest state met across all rows.
    ''' </summary>
    Private _state As tabState = tabState.E_NoData

    'events to communicate with WinForm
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

    'analysis state and notice level data
    Private analysisITU As enumprocessState = enumprocessState.NotPerformed
    ''' <summary>
    ''' Copied from Data in Initialize; ColourRow returns a row colour only when both are Completed.
    ''' </summary>
    Private analysisSC As enumprocessState = enumprocessState.NotPerformed
    ''' <summary>
    ''' Stays Nothing when the band has no ITU data, in which case DisplayData builds no rows and
    ''' shows the empty message.
    ''' </summary>
    Private dataITU As SPSNoticeLevelData = Nothing
    ''' <summary>
    ''' Initialize always sets this to Nothing, so every ColourRow call in this control gets no SC
    ''' item.
    ''' </summary>
    Private dataSC As SPSNoticeLevelData = Nothing

#Region "Properties"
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

    ''' <summary>
    ''' The setter raises StateChanged on every assignment, even when the value does not change.
    ''' </summary>
    Public Property State As tabState Implements CoordinationRequirements.State
        Get
            Return _state
        End Get
        Set(value As tabState)
            _state = value
            OnStateChanged(New StateChangedEventArgs(value))
        End Set
    End Property
#End Region

#Region "Initialize Form"
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        toolExportText.Image = ImageTXT
        toolExportCSV.Image = ImageCSV
    End Sub

    ''' <summary>
    ''' Fields are set before InitializeColumns and DisplayData because DisplayData reads dataITU,
    ''' Data.iNotice and the column names. Host handlers for RequestIndexData and RequestHomeData
    ''' must be attached before this call, or no rows can be built.
    ''' </summary>
    Public Sub Initialize(_Admin As String, _NetworkOrganisation As String, _freqBand As enumFreqBand, _data As ItemTag)
        Me.Admin = _Admin
        Me.NetworkOrganisation = _NetworkOrganisation
        Me.Data = _data
        Me.FreqBand = _freqBand

        'find relevant SPSNoticeLevelData objects
        analysisITU = Data.processStateITU
        analysisSC = Data.processStateSC
        ' dataITU may be Nothing here; DisplayData and later code check for that.
        dataITU = FindDataByFreqBand(FreqBand, Data.spsnoticeITU)
        dataSC = Nothing

        'initialize data display columns
        InitializeColumns()

        'load data from the notices into the listview
        splitMain.Panel2Collapsed = True
        DisplayData()
        ' The reloaded list has no selection, so this leaves Browse and Analysis disabled.
        UpdateButtons()
    End Sub
#End Region

#Region "Raise Events"
    ''' <summary>
    ''' Each On... method only raises its event; handlers run before the call returns, which lets
    ''' callers read the filled-in event args on the next line.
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

#Region "Initialize Data"
    Private Sub InitializeColumns()
        ' The collection is owned by a throwaway ListView, so each header is cloned before being
        ' added to lvData.
        Dim cols As New ListView.ColumnHeaderCollection(New ListView)
        With cols
            .Add("adm", "Admin", 60)
            .Add("netOrg", "Sat. Org.", 60)
            .Add("netName", "Sat. Network.", 130)
            .Add("orbPos", "Orb. Long.", 65)
            .Add("orbSep", "Orb. Sep.", 65)
            .Add("ntfRsn", "Ntf. Rsn.", 60)
            .Add("status", "A/T", 40)
            .Add("ntcID", "Id. No.", 75)
            .Add("epm", "Max Degredation", 120)
            .Add("pfd", "Max PFD Excess", 120)
        End With

        'reset list of columns to the list we just constructed
        lvData.Columns.Clear()
        ' The Name is copied after Clone because DisplayData matches on column Name. Column order
        ' matters too: Id. No. must stay at position 7 and Sat. Network. at position 2, since
        ' SubItems(7) and SubItems(2) are read by position elsewhere.
        For Each col As ColumnHeader In cols
            Dim colNew As ColumnHeader = col.Clone
            colNew.Name = col.Name
            colNew.TextAlign = HorizontalAlignment.Center
            lvData.Columns.Add(colNew)
        Next
    End Sub

    Private Sub DisplayData()
        'load data from the notices into the listview
        Dim lstItems As New List(Of ListViewItem)

        'first determine which notices have already been stored
        Dim lstNotices As List(Of Integer) = New List(Of Integer)
        ' Without ITU data the list stays empty and the loops below add no rows.
        If dataITU IsNot Nothing Then lstNotices = dataITU.RetrieveNoticeList
        lstNotices.Sort()

        'define HashSet of notices.
        Dim uniqueNotices As New HashSet(Of Integer)
        ' Duplicate notice IDs from the stored list collapse into one entry here, so each notice
        ' is processed once even if it is stored twice.
        If lstNotices IsNot Nothing Then
            For Each ntcID As Integer In lstNotices
                uniqueNotices.Add(ntcID)
            Next
        End If

        'define list font
        Dim fontItalic As New Drawing.Font(lvData.Font.Name, lvData.Font.Size, Drawing.FontStyle.Italic)

        'loop through Unique Notice ID's since each Notice ID is only meant to be on this tab once.
        For Each ntcId As Integer In uniqueNotices

            ' RETRIEVE INDEX AND HOMENOTICE DATA
            Dim argIndex As New RequestIndexDataEventArgs(ntcId, New List(Of Integer))
            ' lstIndex starts as an empty list, so if no handler fills it this notice gives no
            ' rows. One notice can give several rows, one per index.
            OnRequestIndexData(argIndex)
            Dim lstIndex As List(Of Integer) = argIndex.lstIndex

            'SPS Data for this notice. 
            Dim objSPSITU As Item = Nothing
            ' When FindItem finds nothing, every index of this notice is skipped below.
            If dataITU IsNot Nothing Then objSPSITU = dataITU.FindItem(ntcId)

            'loop through each index of this notice
            For Each Index As Integer In lstIndex

                'process the SPS data if it exists.
                If objSPSITU IsNot Nothing Then
                    'RETRIEVE NOTICE DATA
                    Dim argNotice As New RequestHomeDataEventArgs(Index, ntcId, Nothing)
                    ' The home notice is looked up by the pair (index, notice ID); rows whose
                    ' notice the host cannot supply are dropped.
                    OnRequestHomeData(argNotice)
                    Dim homeNotice As NoticeData = argNotice.Notice

                    'check that the home notice was retrieved
                    If homeNotice Is Nothing Then Continue For

                    'CREATE SUBITEMS FOR NOTICE
                    Dim subitems As New List(Of ctrlListViewExtended.SubItem)

                    'FORMAT ROW COLOUR (NULLABLE!)
                    Dim rowColour As Drawing.Color? = ColourRow(objSPSITU, Nothing)

                    'WRITE DATA INTO SUBITEMS
                    For Each col As ColumnHeader In lvData.Columns
                        Dim subitem As ctrlListViewExtended.SubItem = Nothing
                        Dim newColour As Drawing.Color?

                        'Data for each column
                        Select Case col.Name
                            Case "adm"
                                subitem = New ctrlListViewExtended.SubItem(homeNotice.Admin, homeNotice.Admin)
                            Case "netOrg"
                                subitem = New ctrlListViewExtended.SubItem(homeNotice.NetworkOrganisation, homeNotice.NetworkOrganisation)
                            Case "netName"
                                subitem = New ctrlListViewExtended.SubItem(homeNotice.SatelliteNetworkName, homeNotice.SatelliteNetworkName)
                            Case "orbPos"
                                subitem = New ctrlListViewExtended.SubItem(OrbitalPosition(homeNotice.OrbitalPosition), homeNotice.OrbitalPosition)
                            Case "orbSep"
                                ' A separation is only computed when both the home and the
                                ' interfering notice have an orbital position; if either lacks one
                                ' (shown as NGSO), the cell shows "-".
                                If homeNotice.OrbitalPosition.HasValue AndAlso Data.iNotice.OrbitalPosition.HasValue Then
                                    Dim sep As Single = GeoData.OrbitalSeparation(homeNotice.OrbitalPosition.Value, Data.iNotice.OrbitalPosition.Value)
                                    subitem = New ctrlListViewExtended.SubItem(sep.ToString, sep)
                                Else : subitem = New ctrlListViewExtended.SubItem("-", "-")
                                End If
                            Case "ntfRsn"
                                Dim r As NoticeData.typNotificationReason = homeNotice.NotificationReason
                                subitem = New ctrlListViewExtended.SubItem(r.ToString, homeNotice.NotificationReason)
                            Case "status" 'Anticipated or Terminated
                                Dim _str As String = "T"
                                Dim statusValue As Integer
                                ' For example, a ProcessingStatus of "50" gives "A", while "40",
                                ' an empty string or non-numeric text gives "T".
                                If Integer.TryParse(homeNotice.ProcessingStatus, statusValue) AndAlso statusValue = 50 Then _str = "A"    '50 = notification published
                                subitem = New ctrlListViewExtended.SubItem(_str, _str)
                            Case "ntcID"
                                subitem = New ctrlListViewExtended.SubItem(homeNotice.NoticeID.ToString, homeNotice.NoticeID)
                            Case "epm"
                                ' A missing value shows "(none)" as both text and value; the same
                                ' pattern applies to the PFD column.
                                If objSPSITU.epmDeg.HasValue Then _
                                subitem = New ctrlListViewExtended.SubItem(objSPSITU.epmDeg.Value.ToString, objSPSITU.epmDeg.Value) _
                                Else _
                                subitem = New ctrlListViewExtended.SubItem("(none)", "(none)")
                            Case "pfd"
                                If objSPSITU.pfdExc.HasValue Then _
                                    subitem = New ctrlListViewExtended.SubItem(objSPSITU.pfdExc.Value.ToString, objSPSITU.pfdExc.Value) _
                                    Else _
                                    subitem = New ctrlListViewExtended.SubItem("(none)", "(none)")
                        End Select

                        'COLOUR CELL
                        newColour = Nothing
                        ' ColourCell is only asked when the row has no colour. It returns Nothing
                        ' for every column, so a cell is coloured only through its row.
                        If Not rowColour.HasValue Then newColour = ColourCell(objSPSITU, Nothing, col.Name)

                        'set sub-item colour
                        If rowColour.HasValue Then
                            ' A row colour always overrides any cell colour.
                            subitem.backColor = rowColour.Value
                        ElseIf newColour.HasValue Then
                            subitem.backColor = newColour.Value
                        End If

                        'save subitem to list
                        If subitem IsNot Nothing Then subitems.Add(subitem)

                    Next

                    'CREATE LISTVIEWITEM
                    Dim ctrlListViewItem As New ctrlListViewExtended.Item(Nothing, subitems)
                    Dim newItem As ListViewItem = ctrlListViewItem.ToItem(fontItalic)
                    ' The Tag index is read back by the Browse button and by
                    ' RetrieveVictimInterfererData, together with the notice ID from column 7.
                    newItem.Tag = Index 'save the index of the data for each row
                    lstItems.Add(newItem)
                End If
            Next
        Next

        'only display update data if there is relevant data
        lvData.Items.Clear()
        If lstItems.Count > 0 Then
            ' BeginUpdate/EndUpdate stops lvData from redrawing once per added row.
            lvData.BeginUpdate()
            lvData.Items.AddRange(lstItems.ToArray)
            lvData.EndUpdate()
            ' Panel2 holds the list and Panel1 the message; exactly one of them is shown.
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
    ''' Formats a longitude with a hemisphere suffix: -12.5 gives "12.5 W", 30 gives "30 E", 0 gives
    ''' "0 E", and no value gives "NGSO".
    ''' </summary>
    Private Function OrbitalPosition(ByVal orbPos As Single?) As String
        If orbPos.HasValue = False Then Return "NGSO"
        If orbPos < 0 Then
            Return Math.Abs(orbPos.Value).ToString & " W"
        Else
            Return Math.Abs(orbPos.Value).ToString & " E"
        End If
    End Function
#End Region

#Region "Button Handlers"
    ''' <summary>
    ''' Everything is disabled first, so any selection other than exactly one row leaves Browse and
    ''' Analysis off.
    ''' </summary>
    Private Sub UpdateButtons()
        toolBrowseData.Enabled = False
        toolAnalysis.Enabled = False
        If lvData.SelectedItems.Count <> 1 Then Exit Sub

        toolBrowseData.Enabled = True
        toolAnalysis.Enabled = True
        ' Each analysis entry is enabled only when its module reports itself available, even with
        ' one row selected.
        mnuAnalysisAP8.Enabled = MODULE_AP8.Available
        mnuAnalysisCI.Enabled = MODULE_CI.Available
        mnuAnalysisPFD.Enabled = MODULE_PFD.Available

    End Sub
#End Region

#Region "Formatting"

    ''' <summary>
    ''' Returns the row's background colour or Nothing. It also lowers State to the case it finds,
    ''' so State ends up at the lowest case met across all rows.
    ''' </summary>
    Private Function ColourRow(ByVal itemITU As SPSNoticeLevelData.Item, itemSC As SPSNoticeLevelData.Item) As Drawing.Color?
        If analysisITU = enumprocessState.Completed AndAlso _
            analysisSC = enumprocessState.Completed Then
            'both have performed and both results should be viewed

            If itemITU IsNot Nothing AndAlso itemSC IsNot Nothing Then 'Both ITU and SC reported data
                ' Comparing with ">" means State only ever goes down, never back up.
                If State > tabState.B_SC_ITU Then State = tabState.B_SC_ITU
                Return Nothing

            ElseIf itemITU IsNot Nothing Then
                'only ITU reported a Notice
                If State > tabState.D_notSC_ITU Then State = tabState.D_notSC_ITU
                Return My.Forms.frmIFICProcessing.COLOUR_YELLOW

            ElseIf itemSC IsNot Nothing Then
                'format based on comment status.
                If itemSC.RequireComment Then
                    If State > tabState.A_SC_notITU Then State = tabState.A_SC_notITU
                    Return My.Forms.frmIFICProcessing.COLOUR_RED

                ElseIf itemSC.OptionalComment Then
                    If State > tabState.C_SCoptional_notITU Then State = tabState.C_SCoptional_notITU
                    Return My.Forms.frmIFICProcessing.COLOUR_BLUE

                End If
            End If

        Else
            'both haven't performed
            If State > tabState.B_SC_ITU Then State = tabState.B_SC_ITU
            ' Any other combination, including ITU Completed with SC not Completed, lowers State
            ' to B_SC_ITU and gives no colour.
            Return Nothing
        End If
    End Function

    Private Function ColourCell(ByVal itemITU As SPSNoticeLevelData.Item, ByVal objSC As SPSNoticeLevelData.Item, ByVal columnName As String) As Drawing.Color?
        Return Nothing
    End Function
#End Region

#Region "Send Data to Other Applications"
    ''' <summary>
    ''' Returns the selected row's home notice as the victim (vNotice) and Data.iNotice as the
    ''' interferer. Both come back through ByRef arguments.
    ''' </summary>
    Private Function RetrieveVictimInterfererData(ByRef vNotice As NoticeData, ByRef iNotice As NoticeData) As Boolean
        'verify that only one row is selected
        If lvData.SelectedItems.Count <> 1 Then Return False

        'retrieve selected row
        With lvData.SelectedItems.Item(0)
            'check validity in tag
            Dim indexInt As Integer
            ' SubItems(7) is the Id. No. column, so indexInt holds the notice ID, and Tag holds
            ' the index set by DisplayData.
            If TypeOf (.Tag) Is Integer AndAlso _
                Integer.TryParse(.SubItems.Item(7).Text, indexInt) = True AndAlso _
                TypeOf (.Tag) Is Integer = True Then

                'RETRIEVE INTERFERING NOTICE
                iNotice = Data.iNotice

                'RETRIEVE NOTICE DATA
                Dim argNotice As New RequestHomeDataEventArgs(CInt(.Tag), indexInt, Nothing)
                ' The arguments go in the same (index, notice ID) order DisplayData uses.
                OnRequestHomeData(argNotice)

                'return receive notice data
                vNotice = argNotice.Notice
                ' This returns True whenever the row checks pass, so vNotice is whatever the
                ' handler supplied.
                Return True
            End If
        End With

        Return False
    End Function
#End Region

#Region "ControlEventHandlers"
    Private Sub lvData_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles lvData.SelectedIndexChanged
        UpdateButtons()
    End Sub

    ''' <summary>
    ''' One handler serves all toolbar and menu entries. It dispatches first on the sender's type,
    ''' then on its Name.
    ''' </summary>
    Private Sub tool_Click(sender As Object, e As System.EventArgs) Handles _
            toolBrowseData.Click, toolExport.ButtonClick, _
            toolExportText.Click, toolExportCSV.Click, _
            mnuAnalysisAP8.Click, mnuAnalysisCI.Click, mnuAnalysisPFD.Click
        If TypeOf (sender) Is ToolStripButton Then
            'Check Selected Item
            If CType(sender, ToolStripButton).Name = toolBrowseData.Name _
                AndAlso lvData.SelectedItems.Count = 1 Then

                'Browse to Data
                With lvData.SelectedItems.Item(0)
                    If TypeOf (.Tag) Is Integer Then
                        Dim Index As Integer = CInt(.Tag)
                        ' These positions rely on the column order built in InitializeColumns: 7
                        ' is Id. No. and 2 is Sat. Network.
                        Dim NoticeID As String = .SubItems(7).Text
                        Dim NetworkName As String = .SubItems(2).Text
                        OnBrowseToHomeData(New HomeDataEventArgs(NetworkName, CInt(NoticeID), Index))
                        Exit Sub

                    End If
                End With
            End If

        ElseIf TypeOf (sender) Is ToolStripSplitButton AndAlso _
            CType(sender, ToolStripSplitButton).Name = toolExport.Name Then
            ' Clicking the main part of the split button acts as a text export. It reaches the
            ' text case only while toolExportText is a ToolStripMenuItem.
            tool_Click(toolExportText, Nothing)
            Exit Sub

        ElseIf TypeOf (sender) Is ToolStripMenuItem Then

            'check user selection
            Select Case CType(sender, ToolStripMenuItem).Name
                Case toolExportText.Name
                    'PREPARE OUTPUT FILE
                    'construct output file name
                    Dim fInfo As System.IO.FileInfo = ConstructOutputFileName("Appendix 30 Annex 1 MSpace Affected Networks", "txt", True, Nothing)

                    'write to file
                    Using writer As New System.IO.StreamWriter(fInfo.FullName)
                        ' Tab is the field separator for the text export.
                        writer.Write(lvData.ExportData(True, False, ControlChars.Tab, True))
                    End Using

                    ' The exported file is opened only when the control sits in a frmDock;
                    ' otherwise it is just written.
                    If TypeOf (Me.ParentForm) Is frmDock = True Then OpenLink(CType(Me.ParentForm, frmDock), fInfo.FullName)
                    Exit Sub
                Case toolExportCSV.Name
                    'PREPARE OUTPUT FILE
                    'construct output file name
                    Dim fInfo As System.IO.FileInfo = ConstructOutputFileName("Appendix 30 Annex 1 MSpace Affected Networks", "csv", True, Nothing)

                    'write to file
                    'use system list separator.
                    Dim listSeparator As String = System.Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator
                    Using writer As New System.IO.StreamWriter(fInfo.FullName)
                        writer.Write(lvData.ExportData(True, False, listSeparator, True))
                    End Using

                    If TypeOf (Me.ParentForm) Is frmDock = True Then OpenLink(CType(Me.ParentForm, frmDock), fInfo.FullName)
                    Exit Sub
                Case mnuAnalysisAP8.Name
                    'Send Data to AP8
                    Dim iNotice As NoticeData = Nothing
                    Dim vNotice As NoticeData = Nothing

                    ' Nothing happens unless exactly one row with a valid index and notice ID is
                    ' selected.
                    If RetrieveVictimInterfererData(vNotice, iNotice) = True Then
                        Dim analysis As ctrlCoordinationRequirements.enumAnalysis = ctrlCoordinationRequirements.enumAnalysis.AP8
                        Dim analysisTag As Object = Nothing
                        ' GenerateAnalysisForm builds the AP8 form for the victim/interferer pair.
                        ' ShowForm is raised only when a form is returned, passing analysisTag
                        ' with it.
                        Dim mdiForm As frmDock = ctrlCoordinationRequirements.GenerateAnalysisForm(vNotice, iNotice, analysis, analysisTag)
                        If mdiForm IsNot Nothing Then OnShowForm(New ShowFormEventArgs(mdiForm, analysisTag))
                    End If

                Case mnuAnalysisCI.Name
                    'Send Data to C/I Analysis
                    Dim iNotice As NoticeData = Nothing
                    Dim vNotice As NoticeData = Nothing

                    If RetrieveVictimInterfererData(vNotice, iNotice) = True Then
                        ' Same flow as AP8, with the C/I analysis selected.
                        Dim analysis As ctrlCoordinationRequirements.enumAnalysis = ctrlCoordinationRequirements.enumAnalysis.CI
                        Dim analysisTag As Object = Nothing
                        Dim mdiForm As frmDock = ctrlCoordinationRequirements.GenerateAnalysisForm(vNotice, iNotice, analysis, analysisTag)
                        If mdiForm IsNot Nothing Then OnShowForm(New ShowFormEventArgs(mdiForm, analysisTag))
                    End If

                Case mnuAnalysisPFD.Name
                    'Send Data to PFD Analysis
                    Dim iNotice As NoticeData = Nothing
                    Dim vNotice As NoticeData = Nothing

                    If RetrieveVictimInterfererData(vNotice, iNotice) = True Then
                        ' Same flow as AP8, with the PFD analysis selected.
                        Dim analysis As ctrlCoordinationRequirements.enumAnalysis = ctrlCoordinationRequirements.enumAnalysis.PFD
                        Dim analysisTag As Object = Nothing
                        Dim mdiForm As frmDock = ctrlCoordinationRequirements.GenerateAnalysisForm(vNotice, iNotice, analysis, analysisTag)
                        If mdiForm IsNot Nothing Then OnShowForm(New ShowFormEventArgs(mdiForm, analysisTag))
                    End If

            End Select
        End If
    End Sub
#End Region

End Class
