''' <summary>
''' Lists the networks found in the ITU and SC notice data of an IFIC item for one Appendix 30A
''' provision, and runs an Annex 1 analysis for a chosen row. Initialize selects the provision's
''' notice data, builds the columns and fills the list. The host supplies item indexes and home
''' notices by handling RequestIndexData and RequestHomeData and filling in the event arguments.
''' Double-clicking a row starts PerformNetworkAnalysis, which runs one calculation at a time under
''' a cancellation token. The Appendix30A_Annex1 result events write into the shared curItemCache,
''' and a copy is then stored in the row's Tag. Row colouring lowers State as rows are built, and
''' errors, warnings, messages and forms are passed on to the host as events.
''' </summary>
Public Class ctrlAP30A_A1_AffectedNetworks
    Implements IFIC_Processing.CoordinationRequirements
#Region "Fields & Properties"
    ''' <summary>
    ''' Built in Initialize from the provision enum value; it selects which notice data is read and
    ''' names the export files.
    ''' </summary>
    Public Provision As Coordination.Space_Coordination_Provision = Nothing
    ''' <summary>
    ''' The IFIC item being shown. Its iNotice is the notice that every listed network is compared
    ''' against, both for orbital separation and in the analyses.
    ''' </summary>
    Public Data As IFIC_Processing.ItemTag
    Public Property Admin As String Implements IFIC_Processing.CoordinationRequirements.Admin
    Public Property NetworkOrganisation As String Implements IFIC_Processing.CoordinationRequirements.NetworkOrganisation
    ''' <summary>
    ''' Starts at E_NoData. ColourRow only ever lowers it while rows are being built.
    ''' </summary>
    Private _state As IFIC_Processing.tabState = IFIC_Processing.tabState.E_NoData
    Public Property State As IFIC_Processing.tabState Implements IFIC_Processing.CoordinationRequirements.State
        Get
            Return _state
        End Get
        Set(value As IFIC_Processing.tabState)
            ' The backing field is set before the event is raised, so handlers that read State see
            ' the new value. The event is raised on every assignment, even when the value does not
            ' change.
            _state = value
            OnStateChanged(New IFIC_Processing.StateChangedEventArgs(value))
        End Set
    End Property
#End Region
#Region "Events"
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
#Region "Start up"
    ''' <summary>
    ''' Copies of the item's ITU and SC process states, taken in Initialize. ColourRow colours rows
    ''' only when both are Completed.
    ''' </summary>
    Dim analysisITU As IFIC_Processing.ItemTag.enumprocessState = IFIC_Processing.ItemTag.enumprocessState.NotPerformed
    Dim analysisSC As IFIC_Processing.ItemTag.enumprocessState = IFIC_Processing.ItemTag.enumprocessState.NotPerformed
    ''' <summary>
    ''' Notice-level data for this provision. It stays Nothing when no match is found, and
    ''' DisplayData then treats that source as empty.
    ''' </summary>
    Dim dataSC As IFIC_Processing.NoticeLevelData = Nothing
    Dim dataITU As IFIC_Processing.NoticeLevelData = Nothing
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' All four Annex 4 inclusions start switched off. Initialize switches on at most one of
        ' them, according to the provision.
        ap30a_a1.UsePriority = True
        ap30a_a1.Include411C = False
        ap30a_a1.Include411D = False
        ap30a_a1.Include422A = False
        ap30a_a1.Include422B = False
        toolExportText.Image = FileOperations.FileOperations.ImageTXT
        toolExportCSV.Image = FileOperations.FileOperations.ImageCSV
    End Sub
    ''' <summary>
    ''' The order of steps matters. Data and Provision must be set before the notice data is looked
    ''' up. The analysis states must be copied before DisplayData, because ColourRow reads them. The
    ''' columns must exist before DisplayData switches on their names.
    ''' </summary>
    Public Sub Initialize(_Admin As String, _NetworkOrganisation As String, _prov As Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision, _data As IFIC_Processing.ItemTag)
        Me.Admin = _Admin
        Me.NetworkOrganisation = _NetworkOrganisation
        Me.Data = _data
        Provision = New Coordination.Space_Coordination_Provision(_prov)
        ' A provision that is not one of these four cases leaves every Include flag False.
        Select Case Provision.Data
            Case Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30A4_1_1C : ap30a_a1.Include411C = True
            Case Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30A4_1_1D : ap30a_a1.Include411D = True
            Case Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30A4_2_2A : ap30a_a1.Include422A = True
            Case Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30A4_2_2B : ap30a_a1.Include422B = True
        End Select
        analysisITU = Data.processStateITU
        analysisSC = Data.processStateSC
        ' MyClass makes sure that this class's Provision field is used here, not a member that a
        ' derived class might supply.
        dataITU = IFIC_Processing.NoticeLevelData.FindDataByProvision(MyClass.Provision, Data.noticeITU)
        dataSC = IFIC_Processing.NoticeLevelData.FindDataByProvision(MyClass.Provision, Data.noticeSC)
        InitializeColumns()
        ' Puts the result pane into its "no item" state, since nothing is selected straight after
        ' loading.
        ctrlResult.ShowNoItem()
        DisplayData()
        UpdateButtons()
    End Sub
#End Region
#Region "Methods"
    Public Sub CancelRunningProcesses()
        ' Cancelling only signals the token. The running PerformNetworkAnalysis handles the
        ' resulting OperationCanceledException, then disposes the source and clears it in its
        ' Finally block.
        If Not (csCalculate Is Nothing) Then csCalculate.Cancel()
    End Sub
    ''' <summary>
    ''' Each On… method raises the matching interface event with this control as the sender. A
    ''' subclass can override one to change or add to how that event is raised.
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
#Region "User Intrface"
    ''' <summary>
    ''' Initialise the List View columns
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitializeColumns()
        ' The headers are first built in a collection owned by a throwaway ListView. Each one is
        ' then cloned into lvData, so none of them belongs to two lists.
        Dim columns As New ListView.ColumnHeaderCollection(New ListView)
        ' The key of each header becomes its Name. DisplayData chooses each cell's content by that
        ' Name, so these keys must match its Case labels.
        columns.Add(key:="adm", text:="Admin", width:=60)
        columns.Add(key:="netOrg", text:="Sat. Org.", width:=60)
        columns.Add(key:="netName", text:="Sat. Network.", width:=130)
        columns.Add(key:="orbPos", text:="Orb. Long.", width:=65)
        columns.Add(key:="orbSep", text:="Orb. Sep.", width:=65)
        columns.Add(key:="ntfRsn", text:="Ntf. Rsn.", width:=60)
        columns.Add(key:="status", text:="A/T", width:=40)
        ' This is the eighth column, which is SubItems(7). The row handlers read the notice ID
        ' from that position, and netName at position 2, so changing the order of these columns
        ' would break them.
        columns.Add(key:="ntcID", text:="Id. No.", width:=75)
        lvData.Columns.Clear()
        For Each column As ColumnHeader In columns
            Dim ctrCol As ColumnHeader = column.Clone
            ' Name is assigned explicitly because DisplayData and the export code look columns up
            ' by this Name.
            ctrCol.Name = column.Name
            ctrCol.TextAlign = HorizontalAlignment.Center
            lvData.Columns.Add(ctrCol)
        Next
    End Sub
    ''' <summary>
    ''' Show the known data
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DisplayData()
        ' Initialise
        Dim lRows As New List(Of ListViewItem)
        ' GATHER DATA
        Dim lstITU As List(Of Integer) = New List(Of Integer)
        ' When a source has no data, an empty list is used instead, so the union below still
        ' works. For example, ITU {5, 9} and no SC data gives {5, 9}.
        If dataITU IsNot Nothing Then lstITU = dataITU.RetrieveNoticeList
        Dim lstSC As List(Of Integer) = New List(Of Integer)
        If dataSC IsNot Nothing Then lstSC = dataSC.RetrieveNoticeList
        ' Union already drops duplicates, so ITU {3, 7} and SC {7, 2} gives {3, 7, 2}. After
        ' sorting, this becomes 2, 3, 7.
        Dim lOrderItems As List(Of Integer) = lstITU.Union(lstSC).ToList
        ' Order the list into ascending ID Number....this means that Duplicates will be next to each other :)
        lOrderItems.Sort()
        ' A HashSet keeps each notice ID only once. Rows are then visited in the order the set
        ' yields them.
        Dim lstIDs As HashSet(Of Integer) = New HashSet(Of Integer)
        If Not (lOrderItems Is Nothing) Then
            For Each idNtc As Integer In lOrderItems
                lstIDs.Add(idNtc)
            Next
        End If
        For Each ntcIndex As Integer In lstIDs
            ' The host fills lstIndex with the item indexes that belong to this notice ID. If
            ' nobody handles the event, the list stays empty and the notice produces no rows.
            Dim arguments As New IFIC_Processing.RequestIndexDataEventArgs(ntcIndex, New List(Of Integer))
            OnRequestIndexData(arguments)
            Dim overallList As List(Of Integer) = arguments.lstIndex
            ' Get the ITU notice if it exists
            Dim itemITU As IFIC_Processing.NoticeLevelData.Item = Nothing
            ' The ITU item is found by notice ID alone, so the same ITU item is reused for every
            ' item index in the loop below. The SC item is found by both the item index and the
            ' notice ID.
            If dataITU IsNot Nothing Then itemITU = dataITU.FindItem(ntcIndex)
            ' For the ADM ID, cycle through the list of Item indexes to identify those that match the ADM ID and construct the appropriate listview item.
            ' there should be only one valid comparison
            For Each itemIndex As Integer In overallList
                ' Get the SpaceCap notice if it exists
                Dim itemSC As IFIC_Processing.NoticeLevelData.Item = Nothing
                If dataSC IsNot Nothing Then itemSC = dataSC.FindItem(itemIndex, ntcIndex)
                ' A row is built when either source knows the notice. It is also dropped if the
                ' host returns no home notice for it.
                If (itemITU IsNot Nothing) OrElse (itemSC IsNot Nothing) Then
                    ' ATTENTION: Home Space Station should always be comming from the ITU IFIC
                    Dim arg0 As New IFIC_Processing.RequestHomeDataEventArgs(itemIndex, New Integer?(ntcIndex), Nothing)
                    OnRequestHomeData(arg0)
                    Dim iNotice As FilingData.NoticeData = arg0.Notice
                    If iNotice IsNot Nothing Then
                        Dim itemData As New List(Of ctrlListViewExtended.SubItem)
                        ' The row colour is worked out once per row. As a side effect, ColourRow
                        ' may lower State.
                        Dim rowColour As Color? = ColourRow(itemITU, itemSC)
                        For Each item As ColumnHeader In lvData.Columns
                            Dim subItem As ctrlListViewExtended.SubItem = Nothing
                            Dim colColour As Color? = Nothing
                            Select Case item.Name
                                Case "adm" : subItem = New ctrlListViewExtended.SubItem(iNotice.Admin, iNotice.Admin)
                                Case "netOrg" : subItem = New ctrlListViewExtended.SubItem(iNotice.NetworkOrganisation, iNotice.NetworkOrganisation)
                                Case "netName" : subItem = New ctrlListViewExtended.SubItem(iNotice.SatelliteNetworkName, iNotice.SatelliteNetworkName)
                                Case "orbPos" : subItem = New ctrlListViewExtended.SubItem(OrbitalPosition(iNotice.OrbitalPosition), iNotice.OrbitalPosition)
                                Case "orbSep"
                                    ' A separation is shown only when both the listed notice and
                                    ' this item's notice have an orbital position. If either is
                                    ' missing, for example a non-geostationary notice, the cell
                                    ' shows "-".
                                    If iNotice.OrbitalPosition.HasValue AndAlso Me.Data.iNotice.OrbitalPosition.HasValue Then
                                        Dim orbSep As Single = FilingData.GeoData.OrbitalSeparation(iNotice.OrbitalPosition.Value, Me.Data.iNotice.OrbitalPosition.Value)
                                        subItem = New ctrlListViewExtended.SubItem(orbSep.ToString, orbSep)
                                    Else : subItem = New ctrlListViewExtended.SubItem("-", "-")
                                    End If
                                ' The notification reason is displayed as its enum name, and the
                                ' raw value is kept as the cell's second argument.
                                Case "ntfRsn" : Dim txt As FilingData.NoticeData.typNotificationReason = iNotice.NotificationReason : subItem = New ctrlListViewExtended.SubItem(txt.ToString, iNotice.NotificationReason)
                                Case "status"
                                    Dim strStatus As String = "T"
                                    Dim status As Integer
                                    ' Only a processing status that parses to exactly 50 is shown
                                    ' as "A". For example, "50" gives A, while "40", an empty
                                    ' string or text that is not a number gives T.
                                    If Integer.TryParse(iNotice.ProcessingStatus, status) AndAlso status = 50 Then
                                        strStatus = "A"
                                    End If
                                    subItem = New ctrlListViewExtended.SubItem(strStatus, strStatus)
                                Case "ntcID" : subItem = New ctrlListViewExtended.SubItem(iNotice.NoticeID.ToString, iNotice.NoticeID)
                            End Select
                            ' specific cell colouring, only where the row has no colour
                            If rowColour Is Nothing Then
                                colColour = ColourCell(itemITU, itemSC, item.Name)
                            End If
                            ' add colour if one has been identified
                            If rowColour IsNot Nothing Then
                                subItem.backColor = rowColour.Value
                            ElseIf colColour IsNot Nothing Then
                                subItem.backColor = colColour.Value
                            End If
                            If subItem IsNot Nothing Then itemData.Add(subItem)
                        Next
                        ' The ItemCache holds only the item index. Analysis results are added to
                        ' it later by PerformNetworkAnalysis.
                        Dim itmCoord As ListViewItem = New ctrlListViewExtended.Item(Nothing, itemData).ToItem(lvData.Font)
                        itmCoord.Tag = New ItemCache(itemIndex)
                        lRows.Add(itmCoord)
                    End If
                End If
            Next
        Next
        ' The list is always cleared, so calling DisplayData again replaces the old rows rather
        ' than adding to them.
        lvData.Items.Clear()
        ' With rows present, the list panel is shown and the message panel hidden. With no rows,
        ' the message panel is shown and its refresh button hidden.
        If lRows.Count > 0 Then
            ' BeginUpdate and EndUpdate stop the list from redrawing while all the rows are added
            ' in one AddRange call.
            lvData.BeginUpdate()
            lvData.Items.AddRange(lRows.ToArray)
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
    ''' Determine the Orbital Position as a string
    ''' </summary>
    ''' <param name="orbPos"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function OrbitalPosition(ByVal orbPos As Single?) As String
        ' A missing position is treated as non-geostationary. A negative value is shown as west
        ' and anything else as east. For example, -12.5 gives "12.5 W", and 0 gives "0 E".
        If orbPos Is Nothing Then Return "NGSO"
        If orbPos < 0 Then Return Math.Abs(orbPos.Value).ToString & " W"
        Return Math.Abs(orbPos.Value).ToString & " E"
    End Function
    ''' <summary>
    ''' Updates the enabled properties of the buttons based on current data
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateButtons()
        ' Browsing and analysis both need exactly one selected row, so both start disabled. Each
        ' analysis menu item is then also limited by whether its module is available.
        toolBrowseData.Enabled = False
        toolAnalysis.Enabled = False
        If lvData.SelectedItems.Count = 1 Then
            toolBrowseData.Enabled = True
            toolAnalysis.Enabled = True
            mnuAnalysisAP8.Enabled = Main.MODULE_AP8.Available
            mnuAnalysisCI.Enabled = Main.MODULE_CI.Available
            mnuAnalysisPFD.Enabled = Main.MODULE_PFD.Available
        End If
    End Sub
    ''' <summary>
    ''' Provides the colour of the row
    ''' </summary>
    ''' <param name="itemITU">The ITU Item of the row</param>
    ''' <param name="itemSC">The SpaceCap Item of the row</param>
    ''' <returns>A Colour</returns>
    ''' <remarks></remarks>
    Private Function ColourRow(ByVal itemITU As IFIC_Processing.NoticeLevelData.Item, ByVal itemSC As IFIC_Processing.NoticeLevelData.Item) As Color?
        ' ONLY perform this analysis if the comparison itself is completed
        If (analysisITU = IFIC_Processing.ItemTag.enumprocessState.Completed) AndAlso (analysisSC = IFIC_Processing.ItemTag.enumprocessState.Completed) Then
            ' Outcomes when both analyses are complete. Present in both sources: no colour, State
            ' is capped at B. ITU only: yellow, cap D. SC only and requiring a comment: red, cap
            ' A. SC only with an optional comment: blue, cap C. SC only with neither flag: no
            ' colour.
            If (itemITU IsNot Nothing) AndAlso (itemSC IsNot Nothing) Then
                ' Each cap is applied only when State is greater than it, so State can go down but
                ' never up. Across all the rows, it ends at the lowest cap that any row reached.
                If State > IFIC_Processing.tabState.B_SC_ITU Then State = IFIC_Processing.tabState.B_SC_ITU
            ElseIf (itemITU IsNot Nothing) Then
                If State > IFIC_Processing.tabState.D_notSC_ITU Then State = IFIC_Processing.tabState.D_notSC_ITU
                Return frmIFICProcessing.COLOUR_YELLOW
            ElseIf (itemSC IsNot Nothing) Then
                If itemSC.RequireComment Then
                    If State > IFIC_Processing.tabState.A_SC_notITU Then State = IFIC_Processing.tabState.A_SC_notITU
                    Return frmIFICProcessing.COLOUR_RED
                ElseIf itemSC.OptionalComment Then
                    If State > IFIC_Processing.tabState.C_SCoptional_notITU Then State = IFIC_Processing.tabState.C_SCoptional_notITU
                    Return frmIFICProcessing.COLOUR_BLUE
                End If
            End If
        Else : If State > IFIC_Processing.tabState.B_SC_ITU Then State = IFIC_Processing.tabState.B_SC_ITU
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Provides the colour of an individual cell
    ''' </summary>
    ''' <param name="itemITU">The ITU Item of the row</param>
    ''' <param name="itemSC">The SpaceCap Item of the row</param>
    ''' <param name="columnName">The column name of the cell</param>
    ''' <returns>A colour</returns>
    ''' <remarks></remarks>
    Private Function ColourCell(ByVal itemITU As IFIC_Processing.NoticeLevelData.Item, ByVal itemSC As IFIC_Processing.NoticeLevelData.Item, ByVal columnName As String) As Color?
        Return Nothing
    End Function
    ''' <summary>
    ''' Determine Victim and Interferer data (used for analysis)
    ''' </summary>
    ''' <param name="vNotice">By Reference.  Returns the potential victim data</param>
    ''' <param name="iNotice">By Reference. Returns the potential interferer data</param>
    ''' <returns>True if successful, false otherwise</returns>
    ''' <remarks></remarks>
    Private Function RetrieveVictimInterfererData(ByRef vNotice As FilingData.NoticeData, ByRef iNotice As FilingData.NoticeData) As Boolean
        ' Succeeds only when exactly one row is selected and that row has an ItemCache and a
        ' notice ID in column 7 that parses as a number. Otherwise the ByRef arguments are left
        ' untouched and False is returned.
        If lvData.SelectedItems.Count = 1 Then
            Dim itm As ListViewItem = lvData.SelectedItems(0)
            Dim intNtc As Integer
            If TypeOf (itm.Tag) Is ItemCache AndAlso Integer.TryParse(itm.SubItems(7).Text, intNtc) AndAlso TypeOf (itm.Tag) Is ItemCache Then
                Dim selCache As ItemCache = itm.Tag
                ' Here this item's notice is returned as the interferer, and the selected row's
                ' home notice, fetched from the host, as the victim.
                iNotice = Me.Data.iNotice
                ' ATTENTION: Home Space Station should always be comming from the ITU IFIC
                Dim arg0 As New IFIC_Processing.RequestHomeDataEventArgs(selCache.Index, New Integer?(intNtc), Nothing)
                OnRequestHomeData(arg0)
                vNotice = arg0.Notice
                ' True is returned once the request has been made, whether or not the host
                ' supplied a notice.
                Return True
            End If
        End If
        Return False
    End Function
#End Region
#Region "User Interface"
    ''' <summary>
    ''' Perform automatic calculation
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lvData_DoubleClick(sender As Object, e As EventArgs) Handles lvData.DoubleClick
        ' Double-clicking one row with an ItemCache starts a fresh analysis for it. Anything else
        ' only resets the result pane.
        If lvData.SelectedItems.Count = 1 Then
            Dim objItem As ListViewItem = lvData.SelectedItems(0)
            If TypeOf (objItem.Tag) Is ItemCache Then
                Dim itmCache As ItemCache = objItem.Tag
                ' A new cache with the same index replaces the old one. Any earlier result and
                ' processed flag are dropped, so the rerun starts from empty data.
                itmCache = New ItemCache(itmCache.Index) ' reinitialise
                objItem.Tag = itmCache
                ctrlResult.ShowLoading()
                ' DoEvents lets the loading display paint before the analysis is started.
                System.Windows.Forms.Application.DoEvents()
                PerformNetworkAnalysis(objItem)
            Else : ctrlResult.ShowNoData()
            End If
        Else : ctrlResult.ShowNoItem()
        End If
    End Sub
    ''' <summary>
    ''' When an item is selected, attempt to display the data for the coordination request if it exists
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lvData_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvData.SelectedIndexChanged
        ' cancel any processing
        CancelRunningProcesses()
        ' update the results display if only ONE antity has been selected
        If lvData.SelectedItems.Count = 1 Then
            Dim objItem As ListViewItem = lvData.SelectedItems(0)
            If TypeOf (objItem.Tag) Is ItemCache Then
                Dim cache As ItemCache = objItem.Tag
                If cache.blnProcessed Then
                    ctrlResult.UpdateData(cache.Data)
                    ' Focus returns to the list after UpdateData, so the keyboard stays on the
                    ' list.
                    lvData.Focus()
                Else : ctrlResult.ShowNoData()
                End If
            Else : ctrlResult.ShowNoData()
            End If
        Else : ctrlResult.ShowNoItem()
        End If
        ' update buttons
        UpdateButtons()
    End Sub
    ''' <summary>
    ''' One handler serves all of the toolbar and menu items. It tells them apart first by the
    ''' sender's type, then by its Name.
    ''' </summary>
    Private Sub tool_Click(sender As Object, e As EventArgs) Handles toolBrowseData.Click, toolExport.ButtonClick, mnuAnalysisPFD.Click, mnuAnalysisCI.Click, mnuAnalysisAP8.Click, toolExportText.Click, toolExportCSV.Click
        If TypeOf (sender) Is ToolStripButton Then
            If DirectCast(sender, ToolStripButton).Name = toolBrowseData.Name Then
                If lvData.SelectedItems.Count = 1 Then
                    Dim objHome As ListViewItem = lvData.SelectedItems(0)
                    If TypeOf (objHome.Tag) Is ItemCache Then
                        Dim itmCache As ItemCache = objHome.Tag
                        ' The notice ID and network name are read by position from the row's
                        ' subitems, following the column order set in InitializeColumns.
                        Dim strNoticeID As String = objHome.SubItems(7).Text
                        Dim strNetworkName As String = objHome.SubItems(2).Text
                        OnBrowseToHomeData(New IFIC_Processing.HomeDataEventArgs(strNetworkName, New Integer?(CInt(strNoticeID)), itmCache.Index))
                    End If
                End If
            End If
        ElseIf TypeOf (sender) Is ToolStripSplitButton Then
            ' Clicking the main part of the export split button acts like choosing the text export
            ' item.
            If DirectCast(sender, ToolStripSplitButton).Name = toolExport.Name Then tool_Click(toolExportText, Nothing)
        ElseIf TypeOf (sender) Is ToolStripMenuItem Then
            Select Case DirectCast(sender, ToolStripMenuItem).Name
                Case toolExportText.Name
                    ' The output file name is built from the provision's text. Once written, the
                    ' file is opened only when this control sits on a frmDock form.
                    Dim file As IO.FileInfo = FileOperations.FileOperations.ConstructOutputFileName(Me.Provision.ToString & " Affected Networks", "txt", True, Nothing)
                    Using sw As New IO.StreamWriter(file.FullName) : sw.Write(lvData.ExportData(True, False, vbTab, True)) : End Using
                    If (TypeOf (Me.ParentForm) Is frmDock) Then Main.OpenLink(Me.ParentForm, file.FullName)
                Case toolExportCSV.Name
                    Dim file As IO.FileInfo = FileOperations.FileOperations.ConstructOutputFileName(Me.Provision.ToString & " Affected Networks", "csv", True, Nothing)
                    ' The CSV separator comes from the current culture's list separator, so the
                    ' output matches what local spreadsheet tools expect. For example, this is ";"
                    ' in cultures that use a decimal comma.
                    Using sw As New IO.StreamWriter(file.FullName) : sw.Write(lvData.ExportData(True, False, System.Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator, True)) : End Using
                    If (TypeOf (Me.ParentForm) Is frmDock) Then Main.OpenLink(Me.ParentForm, file.FullName)

                Case mnuAnalysisAP8.Name
                    Dim vNotice As FilingData.NoticeData = Nothing
                    Dim iNotice As FilingData.NoticeData = Nothing
                    ' The three analysis cases differ only in the enumAnalysis value passed in. A
                    ' form is shown only when GenerateAnalysisForm returns one, and arg is passed
                    ' along with it.
                    If RetrieveVictimInterfererData(vNotice, iNotice) Then
                        Dim arg As Object = Nothing
                        Dim frm As frmDock = ctrlCoordinationRequirements.GenerateAnalysisForm(vNotice, iNotice, ctrlCoordinationRequirements.enumAnalysis.AP8, arg)
                        If Not (frm Is Nothing) Then OnShowForm(New IFIC_Processing.ShowFormEventArgs(frm, arg))
                    End If
                Case mnuAnalysisCI.Name
                    Dim vNotice As FilingData.NoticeData = Nothing
                    Dim iNotice As FilingData.NoticeData = Nothing
                    If RetrieveVictimInterfererData(vNotice, iNotice) Then
                        Dim arg As Object = Nothing
                        Dim frm As frmDock = ctrlCoordinationRequirements.GenerateAnalysisForm(vNotice, iNotice, ctrlCoordinationRequirements.enumAnalysis.CI, arg)
                        If Not (frm Is Nothing) Then OnShowForm(New IFIC_Processing.ShowFormEventArgs(frm, arg))
                    End If
                Case mnuAnalysisPFD.Name
                    Dim vNotice As FilingData.NoticeData = Nothing
                    Dim iNotice As FilingData.NoticeData = Nothing
                    If RetrieveVictimInterfererData(vNotice, iNotice) Then
                        Dim arg As Object = Nothing
                        Dim frm As frmDock = ctrlCoordinationRequirements.GenerateAnalysisForm(vNotice, iNotice, ctrlCoordinationRequirements.enumAnalysis.PFD, arg)
                        If Not (frm Is Nothing) Then OnShowForm(New IFIC_Processing.ShowFormEventArgs(frm, arg))
                    End If
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Forms that the result pane asks to show are passed on to this control's host.
    ''' </summary>
    Private Sub ctrlResult_ShowForm(sender As Object, e As IFIC_Processing.ShowFormEventArgs) Handles ctrlResult.ShowForm
        OnShowForm(e)
    End Sub
#End Region
#Region "Calculate Space Coordinations"
    <Serializable>
    Private Class ItemCache
        ''' <summary>
        ''' Holds the result with the largest DeltaToverT, together with the overlapping downlink
        ''' and uplink frequencies, built up by the Annex 1 result handlers.
        ''' </summary>
        Public Data As ctrlAppendix30A_Annex4Result.Appendix30AResultData
        ''' <summary>
        ''' The -1 default appears only through the parameterless constructor. The list rows are
        ''' always created with a real item index.
        ''' </summary>
        Public Index As Integer = -1
        Public blnProcessed As Boolean = False
        Public Sub New()
        End Sub
        Public Sub New(intIndex As Integer)
            Me.Index = intIndex
        End Sub
        ''' <summary>
        ''' Clone calls Data.Clone when Data is set, and leaves Data as Nothing otherwise.
        ''' </summary>
        Public Function Clone() As ItemCache
            ' The new cache copies the index and the processed flag and clones Data. This lets the
            ' row's Tag be kept apart from the working cache that the handlers write into.
            Return New ItemCache With {.Data = If(Me.Data Is Nothing, Nothing, Me.Data.Clone), .Index = Me.Index, .blnProcessed = Me.blnProcessed}
        End Function
    End Class
    ''' <summary>
    ''' Declared WithEvents so that the Handles clauses below receive its result, error, warning and
    ''' message events.
    ''' </summary>
    Private WithEvents ap30a_a1 As New Coordination.Appendix30A_Annex1
    ''' <summary>
    ''' The working cache that the result handlers write into while Run is in progress. It is set
    ''' just before the calculation and cleared after the result is stored.
    ''' </summary>
    Private curItemCache As ItemCache
    ''' <summary>
    ''' While this is not Nothing, a calculation is running. It also acts as the lock that allows
    ''' only one analysis at a time.
    ''' </summary>
    Private csCalculate As System.Threading.CancellationTokenSource = Nothing
    ''' <summary>
    ''' A row waiting to be analysed once the current run ends, and the row currently being
    ''' analysed.
    ''' </summary>
    Private objQueuePerformNetworkAnalysis As ListViewItem = Nothing
    Private objPerformNetworkAnalysis As ListViewItem = Nothing
    ''' <summary>
    ''' Async Sub: it returns to the caller at the first Await. Because WinForms captures the UI
    ''' context, the code after each Await carries on on the UI thread.
    ''' </summary>
    Private Async Sub PerformNetworkAnalysis(objItem As ListViewItem)
        Dim progress As Progress(Of Coordination.ProgressEventArgs) = Nothing
        ' ONLY perform one calculation at a time...use Cancellation Token and Thread as an object depencendency
        If csCalculate Is Nothing Then
            ' Cache which calculation is being performed
            objQueuePerformNetworkAnalysis = Nothing
            ' A new run clears any queued request and records the row being processed. The
            ' progress reporter and token source are created here, before the Try, so the Finally
            ' block can release them.
            objPerformNetworkAnalysis = objItem
            ' Asign the progress tracking event
            progress = New Progress(Of Coordination.ProgressEventArgs)
            AddHandler progress.ProgressChanged, AddressOf ProgressChanged
            ' commission a new cancellation token source
            csCalculate = New System.Threading.CancellationTokenSource
            ctrlResult.ShowLoading(csCalculate)
        Else
            ' Queue the requested analysis
            objQueuePerformNetworkAnalysis = objItem
            ' Do not perform two different analysis at the same time!
            If Not (objPerformNetworkAnalysis Is objItem) Then
                ' Cancel the analysis
                csCalculate.Cancel()
            Else
                ' ignore the analysis...as it is occurring
            End If
            ' A second request while a run is active does not start anything. The row is queued,
            ' and if it is a different row the current run is cancelled. Leaving before the Try
            ' also means the Finally block does not run for this call.
            Exit Sub
        End If
        Try
            Dim indexNtc As Integer
            ' The notice ID from column 7 and the row's cache are both needed. If either is
            ' missing, nothing is calculated, and the Finally block still clears the token source.
            If (Integer.TryParse(objItem.SubItems(7).Text, indexNtc)) AndAlso TypeOf (objItem.Tag) Is ItemCache Then
                Me.curItemCache = objItem.Tag
                ' This item's notice is the victim. The host's home notice for the row, fetched
                ' next, is the interferer.
                Dim vNotice As FilingData.NoticeData = Me.Data.iNotice
                ' find the other notice...
                Dim arg0 As New IFIC_Processing.RequestHomeDataEventArgs(Me.curItemCache.Index, New Integer?(indexNtc), Nothing)
                OnRequestHomeData(arg0)
                Dim iNotice As FilingData.NoticeData = arg0.Notice
                If Not (iNotice Is Nothing) AndAlso Not (vNotice Is Nothing) Then
                    ' Load data from file
                    ctrlResult.ShowProgress(0, "Retrieving data for " & iNotice.ToString)
                    ' Each notice loads its Annex data on a worker thread, sharing the run's token
                    ' so that a cancel stops the loading as well.
                    Dim blnLoadFromFile0 As Boolean = Await Task.Run(Of Boolean)(Function() iNotice.PopulateAppendix30_A_Annex1_4Data(Nothing, csCalculate.Token))
                    ctrlResult.ShowProgress(0, "Retrieving data for " & vNotice.ToString)
                    Dim blnLoadFromFile1 As Boolean = Await Task.Run(Of Boolean)(Function() vNotice.PopulateAppendix30_A_Annex1_4Data(Nothing, csCalculate.Token))
                    ' Perform Appendix 30A Annex 1 calculations
                    ctrlResult.ShowProgress(0, "Performing Appendix 30A Annex 1 Analysis (" & vNotice.ToString & " vs. " & iNotice.ToString & ")")
                    ' Run is given copies wrapped in cNoticeData. While it runs, the result events
                    ' fill curItemCache. Progress reports arrive through the Progress object,
                    ' which was created on the UI thread.
                    Dim blnCalculate As Boolean = Await Task.Run(Of Boolean)(Function() ap30a_a1.Run(New Coordination.Data.cNoticeData(iNotice), New Coordination.Data.cNoticeData(vNotice), progress, csCalculate.Token))
                    ' Mark notice as processed
                    Me.curItemCache.blnProcessed = True
                    ' The row gets a clone of the finished cache, so clearing curItemCache
                    ' afterwards does not affect the stored result.
                    objItem.Tag = Me.curItemCache.Clone
                    Me.curItemCache = Nothing
                    ' Display Results
                    Me.lvData_SelectedIndexChanged(Nothing, Nothing)
                End If
            End If
        Catch ex As OperationCanceledException
            ' After a cancel, the pane is reset only if the cancelled row is still the single
            ' selection. Otherwise the pane belongs to another row and is left alone.
            If lvData.SelectedItems.Count = 1 AndAlso lvData.SelectedItems(0) Is objItem Then
                ctrlResult.ShowNoData()
            End If
        Finally
            ' The handler is removed, and the token source is disposed and cleared, before any
            ' queued row starts. That next call then sees no running calculation and begins
            ' straight away.
            RemoveHandler progress.ProgressChanged, AddressOf ProgressChanged
            If Not (csCalculate Is Nothing) Then
                csCalculate.Dispose()
                csCalculate = Nothing
            End If
            If Not (objQueuePerformNetworkAnalysis Is Nothing) Then
                ' The queued row is started without an Await. Its own Finally block will pick up
                ' any row queued after it.
                PerformNetworkAnalysis(objQueuePerformNetworkAnalysis)
            End If
        End Try
    End Sub
    Private Sub ProgressChanged(sender As Object, e As Coordination.ProgressEventArgs)
        ' Progress arriving after a cancel is ignored, so it cannot write over the pane that the
        ' cancellation has just reset.
        If Not csCalculate.IsCancellationRequested Then
            ctrlResult.ShowProgress(e.intPercent, e.strMessage)
        End If
    End Sub
    Private Sub ap30a_a1_PerformedCalculation_CaseI_Downlink(sender As Object, e As Coordination.Appendix30A_Annex1.AP8ResultEventArgs) Handles ap30a_a1.PerformedCalculation_CaseI_Downlink
        If TypeOf (e.Result) Is Coordination.Appendix8.ResultCaseI_Downlink Then
            Dim res As Coordination.Appendix8.ResultCaseI_Downlink = DirectCast(e.Result, Coordination.Appendix8.ResultCaseI_Downlink)
            With curItemCache
                ' Only the worst case is kept. For example, if 3.2 is stored, a result of 5.1
                ' replaces it and 1.0 does not. The frequency overlap below is still added for
                ' every result.
                If .Data Is Nothing OrElse (.Data.result.DeltaToverT < res.DeltaToverT) Then
                    If .Data Is Nothing Then
                        .Data = New ctrlAppendix30A_Annex4Result.Appendix30AResultData(New Frequencies, New Frequencies, res)
                    Else : .Data.result = res
                    End If
                End If
                ' Allocate the frequencies that the coordination is performed on
                Select Case res.vES.Parent.Parent.Direction
                    Case FilingData.BeamData.typEmissionDirection.Downlink
                        .Data.freqDn = .Data.freqDn.Union(res.vES.Parent.Freq.Intersect(res.iEmiss.Parent.Freq))
                    Case FilingData.BeamData.typEmissionDirection.Uplink
                        .Data.freqUp = .Data.freqUp.Union(res.vES.Parent.Freq.Intersect(res.iEmiss.Parent.Freq))
                End Select
            End With
        End If
    End Sub
    Private Sub ap30a_a1_PerformedCalculation_CaseI_Uplink(sender As Object, e As Coordination.Appendix30A_Annex1.AP8ResultEventArgs) Handles ap30a_a1.PerformedCalculation_CaseI_Uplink
        If TypeOf (e.Result) Is Coordination.Appendix8.ResultCaseI_Uplink Then
            Dim res As Coordination.Appendix8.ResultCaseI_Uplink = DirectCast(e.Result, Coordination.Appendix8.ResultCaseI_Uplink)
            With curItemCache
                ' This follows the same keep-the-largest-DeltaToverT rule as the downlink handler.
                ' Here the victim frequencies and the direction come from the victim group rather
                ' than from its earth station.
                If .Data Is Nothing OrElse (.Data.result.DeltaToverT < res.DeltaToverT) Then
                    If .Data Is Nothing Then
                        .Data = New ctrlAppendix30A_Annex4Result.Appendix30AResultData(New Frequencies, New Frequencies, res)
                    Else : .Data.result = res
                    End If
                End If
                ' Allocate the frequencies that the coordination is performed on
                Select Case res.vGroup.Parent.Direction
                    Case FilingData.BeamData.typEmissionDirection.Downlink
                        .Data.freqDn = .Data.freqDn.Union(res.vGroup.Freq.Intersect(res.iEmiss.Parent.Freq))
                    Case FilingData.BeamData.typEmissionDirection.Uplink
                        .Data.freqUp = .Data.freqUp.Union(res.vGroup.Freq.Intersect(res.iEmiss.Parent.Freq))
                End Select
            End With
        End If
    End Sub
    Private Sub ap30a_a1_PerformedCalculation_CaseII(sender As Object, e As Coordination.Appendix30A_Annex1.AP8ResultEventArgs) Handles ap30a_a1.PerformedCalculation_CaseII
        If TypeOf (e.Result) Is Coordination.Appendix8.ResultCaseII Then
            Dim res As Coordination.Appendix8.ResultCaseII = DirectCast(e.Result, Coordination.Appendix8.ResultCaseII)
            With curItemCache
                If .Data Is Nothing OrElse (.Data.result.DeltaToverT < res.DeltaToverT) Then
                    If .Data Is Nothing Then
                        .Data = New ctrlAppendix30A_Annex4Result.Appendix30AResultData(New Frequencies, New Frequencies, res)
                    Else : .Data.result = res
                    End If
                End If
                ' Allocate the frequencies that the coordination is performed on
                Select Case res.vGroup.Parent.Direction
                    Case FilingData.BeamData.typEmissionDirection.Downlink
                        .Data.freqDn = .Data.freqDn.Union(res.vGroup.Freq.Intersect(res.iEmiss.Parent.Freq))
                    Case FilingData.BeamData.typEmissionDirection.Uplink
                        .Data.freqUp = .Data.freqUp.Union(res.vGroup.Freq.Intersect(res.iEmiss.Parent.Freq))
                End Select
            End With
        End If
    End Sub
    ''' <summary>
    ''' Errors, messages and warnings from the calculation engine are passed on unchanged as this
    ''' control's own interface events.
    ''' </summary>
    Private Sub ap30a_a1_ErrorOccurred(sender As Object, e As Coordination.InterfaceDataEventArgs) Handles ap30a_a1.ErrorOccurred
        OnErrorOccurred(e)
    End Sub
    Private Sub ap30a_a1_MessageOccurred(sender As Object, e As Coordination.InterfaceDataEventArgs) Handles ap30a_a1.MessageOccurred
        OnMessageOccurred(e)
    End Sub
    Private Sub ap30a_a1_WarningOccurred(sender As Object, e As Coordination.InterfaceDataEventArgs) Handles ap30a_a1.WarningOccurred
        OnWarningOccurred(e)
    End Sub
#End Region

End Class
