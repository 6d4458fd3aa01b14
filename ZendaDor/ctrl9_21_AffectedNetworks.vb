''' <summary>
''' Lists the notices affected by the interfering notice in Data under provision No9_21A or No9_21B,
''' and runs an Appendix5 analysis for one row on demand. Initialize stores the admin, provision and
''' ItemTag and picks the matching ITU and SC NoticeLevelData. DisplayData then builds one list row
''' per linked notice, asking the host for index and notice data through events and lowering State
''' as rows are coloured. Double-clicking a row tags it with a fresh ItemCacheB or ItemCacheC and
''' starts PerformNetworkAnalysisB or PerformNetworkAnalysisC; the ap5 event handlers fill the
''' matching working cache with frequencies grouped by station class. Only one analysis runs at a
''' time: a request for another row is queued in a field, the running analysis is cancelled, and its
''' Finally block starts the queued request, while lvData_SelectedIndexChanged shows each row's
''' cached result.
''' </summary>
Public Class ctrl9_21_AffectedNetworks
    Implements IFIC_Processing.CoordinationRequirements

#Region " Properties "

#Region " Inherited ICoordinationRequirements "

    ''' <summary>
    ''' Defaults to No9_21B until Initialize replaces it. It feeds FindDataByProvision, chooses the
    ''' double-click analysis path through Provision.Data, and forms part of the export file name.
    ''' </summary>
    Public Provision As Coordination.Space_Coordination_Provision = New Coordination.Space_Coordination_Provision(Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_21B)
    ''' <summary>
    ''' The ItemTag passed to Initialize. Its iNotice is the interfering notice used for the orbital
    ''' separation column and as the interferer in every analysis. Its processStateITU,
    ''' processStateSC, noticeITU and noticeSC are read only in Initialize.
    ''' </summary>
    Public Data As IFIC_Processing.ItemTag

    Private _Admin As String
    Public Property Admin As String Implements IFIC_Processing.CoordinationRequirements.Admin
        Get
            Return _Admin
        End Get
        Set(value As String)
            _Admin = value
        End Set
    End Property

    Private _NetworkOrganisation As String
    Public Property NetworkOrganisation As String Implements IFIC_Processing.CoordinationRequirements.NetworkOrganisation
        Get
            Return _NetworkOrganisation
        End Get
        Set(value As String)
            _NetworkOrganisation = value
        End Set
    End Property

    ''' <summary>
    ''' Starts at E_NoData. ColourRow only assigns a new State when the current one compares
    ''' greater, so after DisplayData it holds the smallest value any row asked for.
    ''' </summary>
    Private _state As IFIC_Processing.tabState = IFIC_Processing.tabState.E_NoData
    Public Property State As IFIC_Processing.tabState Implements IFIC_Processing.CoordinationRequirements.State
        Get
            Return _state
        End Get
        Set(value As IFIC_Processing.tabState)
            ' Every assignment raises StateChanged, including one that stores the same value
            ' again.
            _state = value
            OnStateChanged(New IFIC_Processing.StateChangedEventArgs(value))
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Copied from Data in Initialize. ColourRow colours rows by ITU/SC presence only when both are
    ''' Completed; otherwise every row is left uncoloured and State is capped at B_SC_ITU.
    ''' </summary>
    Private analysisITU As IFIC_Processing.ItemTag.enumprocessState = IFIC_Processing.ItemTag.enumprocessState.NotPerformed
    Private analysisSC As IFIC_Processing.ItemTag.enumprocessState = IFIC_Processing.ItemTag.enumprocessState.NotPerformed
    ''' <summary>
    ''' Provision-specific notice data for each side, or Nothing when none was found. DisplayData
    ''' treats Nothing as an empty notice list and skips item lookups on that side.
    ''' </summary>
    Private dataSC As IFIC_Processing.NoticeLevelData = Nothing
    Private dataITU As IFIC_Processing.NoticeLevelData = Nothing

    ''' <summary>
    ''' Declared WithEvents so the No9_21A, No9_21B and AP8 result events raised during ap5.Run
    ''' reach the handlers at the end of the class, which write into curItemCacheB and
    ''' curItemCacheC.
    ''' </summary>
    Private WithEvents ap5 As New Coordination.Appendix5

#End Region

#Region " Events "

    Event BrowseToHomeData(ByVal sender As Object, ByVal e As IFIC_Processing.HomeDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.BrowseToHomeData
    Event BrowseToInterfererData(ByVal sender As Object, ByVal e As IFIC_Processing.InterfererDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.BrowseToInterfererData
    Event RequestAllHomeData(ByVal sender As Object, ByVal e As IFIC_Processing.RequestAllHomeDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.RequestAllHomeData
    Event RequestHomeData(ByVal sender As Object, ByVal e As IFIC_Processing.RequestHomeDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.RequestHomeData
    Event RequestIndexData(ByVal sender As Object, ByVal e As IFIC_Processing.RequestIndexDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.RequestIndexData
    Event ShowForm(ByVal sender As Object, ByVal e As IFIC_Processing.ShowFormEventArgs) Implements IFIC_Processing.CoordinationRequirements.ShowForm
    Event StateChanged(ByVal sender As Object, ByVal e As IFIC_Processing.StateChangedEventArgs) Implements IFIC_Processing.CoordinationRequirements.StateChanged

    Event ErrorOccurred(ByVal sender As Object, ByVal e As Coordination.InterfaceDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.ErrorOccurred
    Event WarningOccurred(ByVal sender As Object, ByVal e As Coordination.InterfaceDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.WarningOccurred
    Event MessageOccurred(ByVal sender As Object, ByVal e As Coordination.InterfaceDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.MessageOccurred

#End Region

#Region " Constructor "

    ''' <summary>
    ''' Switches every provision off on ap5 so that Initialize can switch on just the one provision
    ''' this control shows. The Include9_7 causing, receiving and optional options also stay off,
    ''' and priority use is turned on.
    ''' </summary>
    Public Sub New()

        InitializeComponent()

        ap5.Include9_7 = False
        ap5.Include9_12 = False
        ap5.Include9_12A = False
        ap5.Include9_13 = False
        ap5.Include9_21A = False
        ap5.Include9_21B = False

        ap5.Include9_7Causing = False
        ap5.Include9_7Receiving = False
        ap5.Include9_7_Optional = False
        ap5.UsePriority = True

        ' Both result panels label their grouping column the same way, because both caches are
        ' keyed by the interferer's station class string.
        ctrlResultB.Category = "Interferer Service"
        ctrlResultC.Category = "Interferer Service"

        toolExportText.Image = FileOperations.FileOperations.ImageTXT
        toolExportCSV.Image = FileOperations.FileOperations.ImageCSV

    End Sub

#End Region

#Region " Procedures "

#Region " Inherited ICoordinationRequirements "

    ''' <summary>
    ''' Must run before any other use, because DisplayData, the analyses and the exports all read
    ''' Data and Provision. Data is assigned before its process states and notice lists are read,
    ''' and InitializeColumns runs before DisplayData because DisplayData fills cells by matching
    ''' the column Name keys. A provision other than No9_21A or No9_21B leaves every ap5 include
    ''' off.
    ''' </summary>
    Public Sub Initialize(ByVal _Admin As String, ByVal _NetworkOrganisation As String, ByVal _Provision As Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision, ByVal _data As IFIC_Processing.ItemTag)

        Me.Admin = _Admin
        Me.NetworkOrganisation = _NetworkOrganisation

        Me.Data = _data
        Me.Provision = New Coordination.Space_Coordination_Provision(_Provision)

        Select Case _Provision

            Case Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_21A
                ap5.Include9_21A = True

            Case Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_21B
                ap5.Include9_21B = True

        End Select

        ' Snapshots the processing states now; later changes to Data are not seen by ColourRow
        ' until Initialize runs again.
        analysisITU = Me.Data.processStateITU
        analysisSC = Me.Data.processStateSC

        ' Finds the part of each notice list that belongs to this provision. A Nothing result
        ' simply removes that side from the display and from colouring.
        dataITU = IFIC_Processing.NoticeLevelData.FindDataByProvision(Provision, Me.Data.noticeITU)
        dataSC = IFIC_Processing.NoticeLevelData.FindDataByProvision(Provision, Me.Data.noticeSC)

        InitializeColumns()
        ' Both panels start in the no-item state because nothing is selected yet; UpdateButtons
        ' then disables browsing and analysis for the same reason.
        ctrlResultB.ShowNoItem()
        ctrlResultC.ShowNoItem()

        DisplayData()
        UpdateButtons()

    End Sub

    ''' <summary>
    ''' Only requests cancellation. The running asynchronous analysis sees the token, and its
    ''' Finally block disposes the source and sets the field back to Nothing. Because this method
    ''' does not set a queue field, a cancelled run is not restarted.
    ''' </summary>
    Public Sub CancelRunningProcesses()

        If csCalculateB IsNot Nothing Then csCalculateB.Cancel()
        If csCalculateC IsNot Nothing Then csCalculateC.Cancel()

    End Sub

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

    ''' <summary>
    ''' Builds the headers on a throwaway ListView's column collection and clones each one into
    ''' lvData with centred text. Name is set on each clone because DisplayData chooses cell content
    ''' by header Name. The order is relied on elsewhere: netName is sub-item 2 and ntcID is
    ''' sub-item 7, read by position in RetrieveVictimInterfererData, the analyses, the double-click
    ''' handler and Browse.
    ''' </summary>
    Private Sub InitializeColumns()

        Dim lvInit As New ListView.ColumnHeaderCollection(New ListView)

        lvInit.Add("adm", "Admin", 60)
        lvInit.Add("netOrg", "Sat. Org.", 60)
        lvInit.Add("netName", "Sat. Network.", 130)
        lvInit.Add("orbPos", "Orb. Long.", 65)
        lvInit.Add("orbSep", "Orb. Sep.", 65)
        lvInit.Add("ntfRsn", "Ntf. Rsn.", 60)
        lvInit.Add("status", "A/T", 40)
        lvInit.Add("ntcID", "Id. No.", 75)

        ' Clears first, so a repeated Initialize leaves eight columns instead of adding a second
        ' set.
        lvData.Columns.Clear()

        For Each hdr As ColumnHeader In lvInit

            Dim hdrCloned As ColumnHeader = CType(hdr.Clone, ColumnHeader)
            hdrCloned.Name = hdr.Name
            hdrCloned.TextAlign = HorizontalAlignment.Center

            lvData.Columns.Add(hdrCloned)

        Next

    End Sub

    ''' <summary>
    ''' Builds one row for each notice id and home-data index pair that has an ITU or SC item. It
    ''' replaces the list contents in a single batch and switches the split panel between the list
    ''' and a no-data message. Every row's Tag starts as an unprocessed ItemCacheB holding its
    ''' index.
    ''' </summary>
    Private Sub DisplayData()

        ' Retrieve list of notices to be displayed
        Dim lstNotices As New List(Of ListViewItem)

        ' Each side starts as an empty list so that Union works when that side's data is Nothing.
        Dim lstITU As New List(Of Integer)
        If dataITU IsNot Nothing Then lstITU = dataITU.RetrieveNoticeList()

        Dim lstSC As New List(Of Integer)
        If dataSC IsNot Nothing Then lstSC = dataSC.RetrieveNoticeList()

        ' Merges both id lists without duplicates and sorts them. For example, ITU {5, 3} and SC
        ' {3, 9} give {5, 3, 9}, which is sorted to {3, 5, 9}.
        Dim lstAll As List(Of Integer) = lstITU.Union(lstSC).ToList
        lstAll.Sort()

        ' ToList never returns Nothing, so the guard always passes; the set holds each id once.
        Dim hshNotices As New HashSet(Of Integer)
        If lstAll IsNot Nothing Then
            For Each ntcSC In lstAll
                hshNotices.Add(ntcSC)
            Next
        End If

        ' For each id the host is asked, through RequestIndexData, which home-data indices are
        ' linked to it. lstIndex is whatever the handler leaves in the event args, and one
        ' candidate row is tried per index.
        For Each _idNoticeSC As Integer In hshNotices

            ' Retrieve all SC notices linked to ITU data
            Dim eventRequestIndexItemsSC As New IFIC_Processing.RequestIndexDataEventArgs(_idNoticeSC, New List(Of Integer))
            OnRequestIndexData(eventRequestIndexItemsSC)
            Dim lstIndex As List(Of Integer) = eventRequestIndexItemsSC.lstIndex

            Dim itemITU As IFIC_Processing.NoticeLevelData.Item = Nothing
            ' The ITU item is looked up by id alone, so every index of the same id shares it. The
            ' SC item below is looked up by index and id together.
            If dataITU IsNot Nothing Then itemITU = dataITU.FindItem(_idNoticeSC)

            For Each _index As Integer In lstIndex

                Dim itemSC As IFIC_Processing.NoticeLevelData.Item = Nothing
                If dataSC IsNot Nothing Then itemSC = dataSC.FindItem(_index, _idNoticeSC)

                ' A pair is skipped when neither side has an item for it.
                If itemITU IsNot Nothing OrElse itemSC IsNot Nothing Then

                    ' Get notice data
                    Dim eventRequestHomeData As New IFIC_Processing.RequestHomeDataEventArgs(_index, _idNoticeSC, Nothing)
                    ' The host supplies the affected notice for this index and id. A Nothing
                    ' notice drops the row.
                    OnRequestHomeData(eventRequestHomeData)
                    Dim ntcSC As FilingData.NoticeData = eventRequestHomeData.Notice

                    If ntcSC IsNot Nothing Then

                        ' Get list of subitems
                        Dim lstSubitems As New List(Of ctrlListViewExtended.SubItem)
                        ' Called once per row. Besides the colour it may lower State, so State
                        ' reflects every displayed row.
                        Dim colorBack As Color? = ColourRow(itemITU, itemSC)

                        ' Each flag is true when either side's code carries it. For example, ITU
                        ' code Causing with SC code Receiving gives isCausing and isReceiving both
                        ' true.
                        Dim isCausing As Boolean = (itemITU IsNot Nothing AndAlso itemITU.code.HasFlag(IFIC_Processing.NoticeLevelData.Item.flagsCode.Causing)) OrElse (itemSC IsNot Nothing AndAlso itemSC.code.HasFlag(IFIC_Processing.NoticeLevelData.Item.flagsCode.Causing))
                        Dim isReceiving As Boolean = (itemITU IsNot Nothing AndAlso itemITU.code.HasFlag(IFIC_Processing.NoticeLevelData.Item.flagsCode.Receiving)) OrElse (itemSC IsNot Nothing AndAlso itemSC.code.HasFlag(IFIC_Processing.NoticeLevelData.Item.flagsCode.Receiving))
                        Dim isArc As Boolean = (itemITU IsNot Nothing AndAlso itemITU.code.HasFlag(IFIC_Processing.NoticeLevelData.Item.flagsCode.Arc)) OrElse (itemSC IsNot Nothing AndAlso itemSC.code.HasFlag(IFIC_Processing.NoticeLevelData.Item.flagsCode.Arc))
                        Dim isOpt As Boolean = (itemITU IsNot Nothing AndAlso itemITU.code.HasFlag(IFIC_Processing.NoticeLevelData.Item.flagsCode.Opt)) OrElse (itemSC IsNot Nothing AndAlso itemSC.code.HasFlag(IFIC_Processing.NoticeLevelData.Item.flagsCode.Opt))

                        ' Cells are built in column order so that each sub-item lines up with its
                        ' header.
                        For Each hdr As ColumnHeader In lvData.Columns
                            Dim itemSubitem As ctrlListViewExtended.SubItem = Nothing
                            Dim cellColor As Color? = Nothing

                            Select Case hdr.Name

                                Case "adm"
                                    itemSubitem = New ctrlListViewExtended.SubItem(ntcSC.Admin, ntcSC.Admin)

                                Case "netOrg"
                                    itemSubitem = New ctrlListViewExtended.SubItem(ntcSC.NetworkOrganisation, ntcSC.NetworkOrganisation)

                                Case "netName"
                                    itemSubitem = New ctrlListViewExtended.SubItem(ntcSC.SatelliteNetworkName, ntcSC.SatelliteNetworkName)

                                Case "orbPos"
                                    ' The text shows longitude with a W or E suffix, or NGSO,
                                    ' while the raw nullable value is kept as the second argument.
                                    itemSubitem = New ctrlListViewExtended.SubItem(OrbitalPosition(ntcSC.OrbitalPosition), ntcSC.OrbitalPosition)

                                Case "orbSep"
                                    ' A separation needs both positions. When either notice has no
                                    ' orbital position, which OrbitalPosition shows as NGSO, the
                                    ' cell shows "-".
                                    If ntcSC.OrbitalPosition IsNot Nothing AndAlso Data.iNotice.OrbitalPosition IsNot Nothing Then
                                        Dim orbSep As Single = FilingData.GeoData.OrbitalSeparation(ntcSC.OrbitalPosition.Value, Data.iNotice.OrbitalPosition.Value)
                                        itemSubitem = New ctrlListViewExtended.SubItem(orbSep.ToString, orbSep)
                                    Else
                                        itemSubitem = New ctrlListViewExtended.SubItem("-", "-")
                                    End If

                                Case "ntfRsn"
                                    Dim reason As FilingData.NoticeData.typNotificationReason = ntcSC.NotificationReason
                                    ' The enum name is the display text and the enum value is
                                    ' passed as the second argument.
                                    itemSubitem = New ctrlListViewExtended.SubItem(reason.ToString, ntcSC.NotificationReason)

                                Case "status"
                                    ' Shows "A" only when ProcessingStatus parses as the integer
                                    ' 50. Any other number, or text that does not parse (including
                                    ' an empty value), shows "T".
                                    Dim result As String = "T"
                                    Dim statusNumber As Integer
                                    If Integer.TryParse(ntcSC.ProcessingStatus, statusNumber) Then
                                        If statusNumber = 50 Then result = "A"
                                    End If
                                    itemSubitem = New ctrlListViewExtended.SubItem(result, result)

                                Case "ntcID"
                                    itemSubitem = New ctrlListViewExtended.SubItem(ntcSC.NoticeID.ToString, ntcSC.NoticeID)

                            End Select

                            ' A cell colour is only looked up when the row has no colour, and a
                            ' row colour always overrides it.
                            If cellColor Is Nothing AndAlso colorBack Is Nothing Then cellColor = ColourCell(itemITU, itemSC, hdr.Name)
                            If colorBack IsNot Nothing Then
                                itemSubitem.backColor = colorBack.Value
                            ElseIf cellColor IsNot Nothing Then
                                itemSubitem.backColor = cellColor.Value
                            End If

                            ' A header whose Name matches no case yields no sub-item, so that
                            ' column gets no cell.
                            If itemSubitem IsNot Nothing Then
                                lstSubitems.Add(itemSubitem)
                            End If

                        Next

                        ' Create ListViewItem
                        Dim newItem As New ctrlListViewExtended.Item(Nothing, lstSubitems)
                        Dim itemListView As ListViewItem = newItem.ToItem(lvData.Font)
                        ' The home-data index travels in the Tag, because the list shows only the
                        ' notice id. The analyses, browsing and home-data requests read it back
                        ' from there.
                        itemListView.Tag = New ItemCacheB(_index)

                        lstNotices.Add(itemListView)

                    End If

                End If

            Next

        Next

        ' BeginUpdate and EndUpdate batch the insert. Panel2 holds the list and Panel1 holds the
        ' message label, and exactly one of them is shown.
        lvData.Items.Clear()
        If lstNotices.Count > 0 Then
            lvData.BeginUpdate()
            lvData.Items.AddRange(lstNotices.ToArray())
            lvData.EndUpdate()

            splitCompatibility.Panel2Collapsed = False
            splitCompatibility.Panel1Collapsed = True
        Else
            lblCompatibility.Text = "No affected network data found."
            ' Hides the refresh button whenever the message panel shows that no affected network
            ' was found.
            btnCompatibilityRefresh.Visible = False

            splitCompatibility.Panel1Collapsed = False
            splitCompatibility.Panel2Collapsed = True
        End If

    End Sub

    ''' <summary>
    ''' Formats a longitude as its absolute value with a hemisphere letter. For example, -30.5 gives
    ''' "30.5 W", 0 gives "0 E", and Nothing gives "NGSO".
    ''' </summary>
    Private Function OrbitalPosition(ByVal orbPos As Single?) As String

        Dim result As String
        If orbPos IsNot Nothing Then
            If orbPos < 0 Then
                result = Math.Abs(orbPos.Value).ToString & " W"
            Else
                result = Math.Abs(orbPos.Value).ToString & " E"
            End If
        Else
            result = "NGSO"
        End If

        Return result

    End Function

#Region " Buttons "

    ''' <summary>
    ''' Browse and analysis need exactly one selected row. Each analysis menu entry is enabled only
    ''' when its module reports Available. With zero or several rows selected, the menu entries keep
    ''' their previous enabled state and only the parent tools are disabled.
    ''' </summary>
    Private Sub UpdateButtons()

        toolBrowseData.Enabled = False
        toolAnalysis.Enabled = False

        If lvData.SelectedItems.Count = 1 Then

            toolBrowseData.Enabled = True
            toolAnalysis.Enabled = True

            mnuAnalysisAP8.Enabled = MODULE_AP8.Available
            mnuAnalysisCI.Enabled = MODULE_CI.Available
            mnuAnalysisPFD.Enabled = MODULE_PFD.Available

        End If

    End Sub

    ''' <summary>
    ''' Returns the row background and lowers State as a side effect. When both analyses are
    ''' Completed, a row present on both sides gets no colour and state B_SC_ITU. ITU only gives
    ''' yellow and D_notSC_ITU. SC only gives red and A_SC_notITU when a comment is required, blue
    ''' and C_SCoptional_notITU when a comment is optional, and otherwise nothing. If the analyses
    ''' are not both Completed, there is no colour and State is capped at B_SC_ITU.
    ''' </summary>
    Private Function ColourRow(itemITU As IFIC_Processing.NoticeLevelData.Item, itemSC As IFIC_Processing.NoticeLevelData.Item) As Color?

        Dim result As Color? = Nothing

        ' Because State only ever moves to a value that compares lower, one red row keeps State at
        ' A_SC_notITU even if later rows would ask for B_SC_ITU or D_notSC_ITU.
        If analysisITU = IFIC_Processing.ItemTag.enumprocessState.Completed AndAlso analysisSC = IFIC_Processing.ItemTag.enumprocessState.Completed Then

            If itemITU IsNot Nothing AndAlso itemSC IsNot Nothing Then

                ' Available. Also in ITU data
                If State > IFIC_Processing.tabState.B_SC_ITU Then State = IFIC_Processing.tabState.B_SC_ITU

            ElseIf itemITU IsNot Nothing Then

                ' Available. Not in SC data
                If State > IFIC_Processing.tabState.D_notSC_ITU Then State = IFIC_Processing.tabState.D_notSC_ITU
                result = frmIFICProcessing.COLOUR_YELLOW

            ElseIf itemSC IsNot Nothing Then

                If itemSC.RequireComment Then
                    ' Not avaiable but not in ITU data
                    If State > IFIC_Processing.tabState.A_SC_notITU Then State = IFIC_Processing.tabState.A_SC_notITU
                    result = frmIFICProcessing.COLOUR_RED
                ElseIf itemSC.OptionalComment Then
                    ' Not available and not in ITU data
                    If State > IFIC_Processing.tabState.C_SCoptional_notITU Then State = IFIC_Processing.tabState.C_SCoptional_notITU
                    result = frmIFICProcessing.COLOUR_BLUE
                End If

            End If

        Else

            If State > IFIC_Processing.tabState.B_SC_ITU Then State = IFIC_Processing.tabState.B_SC_ITU

        End If

        Return result

    End Function

    ''' <summary>
    ''' Returns Nothing for every input, so a row without a row colour keeps the list's default
    ''' background in all columns.
    ''' </summary>
    Private Function ColourCell(itemITU As IFIC_Processing.NoticeLevelData.Item, itemSC As IFIC_Processing.NoticeLevelData.Item, columnName As String) As Color?

        Return Nothing

    End Function

    ''' <summary>
    ''' Resolves the victim and interferer for the selected row for the analysis menus. The victim
    ''' is fetched from the host using the Tag's index and the id parsed from sub-item 7; the
    ''' interferer is always Data.iNotice. It returns True once the request is made, even if the
    ''' host leaves the notice as Nothing. It also sets curItemCacheB or curItemCacheC to the row's
    ''' own cache.
    ''' </summary>
    Private Function RetrieveVictimInterfererData(ByRef vNotice As FilingData.NoticeData, ByRef iNotice As FilingData.NoticeData) As Boolean

        If lvData.SelectedItems.Count = 1 Then

            Dim lvItem As ListViewItem = lvData.SelectedItems(0)

            If TypeOf lvItem.Tag Is ItemCacheB OrElse
               TypeOf lvItem.Tag Is ItemCacheC Then

                Dim noticeid As Integer
                If Integer.TryParse(lvItem.SubItems(7).Text, noticeid) Then

                    If TypeOf lvItem.Tag Is ItemCacheB Then

                        curItemCacheB = CType(lvItem.Tag, ItemCacheB)

                        iNotice = Data.iNotice
                        Dim reqEventArgs As New IFIC_Processing.RequestHomeDataEventArgs(curItemCacheB.Index, noticeid, Nothing)
                        OnRequestHomeData(reqEventArgs)
                        vNotice = reqEventArgs.Notice
                        Return True

                    ElseIf TypeOf lvItem.Tag Is ItemCacheC Then

                        curItemCacheC = CType(lvItem.Tag, ItemCacheC)

                        iNotice = Data.iNotice
                        Dim reqEventArgs As New IFIC_Processing.RequestHomeDataEventArgs(curItemCacheC.Index, noticeid, Nothing)
                        OnRequestHomeData(reqEventArgs)
                        vNotice = reqEventArgs.Notice
                        Return True

                    End If

                End If

            End If

        End If

        Return False

    End Function

#End Region

#Region " Controls "

    ''' <summary>
    ''' Per-row cache for frequency results. Data maps a station class string to uplink and downlink
    ''' frequencies, Index is the home-data index (-1 when built without one), and blnProcessed
    ''' marks a finished analysis that lvData_SelectedIndexChanged can display.
    ''' </summary>
    <Serializable>
    Private Class ItemCacheB
        Public Data As New Dictionary(Of String, ctrlFreqResultByCategory.FreqResultData)
        Public Index As Integer = -1
        Public blnProcessed As Boolean = False

        Public Sub New()
        End Sub

        Public Sub New(ByVal _index As Integer)
            Index = _index
        End Sub

        ''' <summary>
        ''' Copies each dictionary value through its own Clone, so the Tag stored after an analysis
        ''' holds its own copies, separate from the working cache the ap5 handlers wrote into.
        ''' </summary>
        Public Function Clone() As ItemCacheB
            Dim result As New ItemCacheB

            With result

                If Data IsNot Nothing Then
                    For Each kvp As KeyValuePair(Of String, ctrlFreqResultByCategory.FreqResultData) In Data
                        .Data.Add(kvp.Key, kvp.Value.Clone)
                    Next
                End If

                .Index = Index
                .blnProcessed = blnProcessed

            End With

            Return result

        End Function

    End Class

    ''' <summary>
    ''' Same layout as ItemCacheB, but each station class maps to Appendix8 result data that holds
    ''' frequencies plus the single result kept by the AP8 handlers.
    ''' </summary>
    <Serializable>
    Private Class ItemCacheC
        Public Data As New Dictionary(Of String, ctrlAppendix8ResultByCategory.Appendix8ResultData)
        Public Index As Integer = -1
        Public blnProcessed As Boolean = False

        Public Sub New()
        End Sub

        Public Sub New(ByVal _index As Integer)
            Index = _index
        End Sub

        ''' <summary>
        ''' Copies each value through its own Clone, in the same way as ItemCacheB.Clone.
        ''' </summary>
        Public Function Clone() As ItemCacheC
            Dim result As New ItemCacheC

            With result

                If Data IsNot Nothing Then
                    For Each kvp As KeyValuePair(Of String, ctrlAppendix8ResultByCategory.Appendix8ResultData) In Data
                        .Data.Add(kvp.Key, kvp.Value.Clone)
                    Next
                End If

                .Index = Index
                .blnProcessed = blnProcessed

            End With

            Return result

        End Function

    End Class

    ''' <summary>
    ''' Working caches that the ap5 event handlers write into while ap5.Run is in progress. The
    ''' analyses set them at the start and clear them after storing a clone in the row Tag.
    ''' </summary>
    Private curItemCacheB As ItemCacheB = Nothing
    Private curItemCacheC As ItemCacheC = Nothing

    ''' <summary>
    ''' A non-Nothing source means an analysis is running. Both analysis methods check both fields,
    ''' so the B and C paths never run together.
    ''' </summary>
    Private csCalculateB As Threading.CancellationTokenSource = Nothing
    Private csCalculateC As Threading.CancellationTokenSource = Nothing

#Region " Appendix B "

    ''' <summary>
    ''' The queue field holds a row requested while another analysis was running; the other field
    ''' holds the row the current or last B run works on.
    ''' </summary>
    Private objQueuePerformNetworkAnalysisB As ListViewItem = Nothing
    Private objPerformNetworkAnalysisB As ListViewItem = Nothing

    ''' <summary>
    ''' Async Sub that callers do not await. It either starts an analysis or, when one is running,
    ''' records the request and cancels the running one. Only OperationCanceledException is caught
    ''' here; the Finally block always releases the source and starts any queued request.
    ''' </summary>
    Private Async Sub PerformNetworkAnalysisB(objItem As ListViewItem)

        Dim progress As Progress(Of Coordination.ProgressEventArgs) = Nothing

        If csCalculateB IsNot Nothing Then

            ' Calculation is currently running
            ' Asking again for the item already being analysed does not cancel that run.
            If objItem Is objPerformNetworkAnalysisB AndAlso Not csCalculateB.IsCancellationRequested Then Exit Sub
            objQueuePerformNetworkAnalysisB = objItem

            ' Expect function to run again after cancellation
            csCalculateB.Cancel()
            Exit Sub

        ElseIf csCalculateC IsNot Nothing Then

            ' Calculation is currently running
            objQueuePerformNetworkAnalysisB = objItem

            ' Expect function to run again after cancellation
            csCalculateC.Cancel()
            Exit Sub

        Else

            ' Idle path. It clears the queue so the Finally block does not restart this row,
            ' remembers the row, and creates the progress reporter and token source. The Progress
            ' object is created here, on the calling thread, which is where its ProgressChanged
            ' callbacks are posted.
            objQueuePerformNetworkAnalysisB = Nothing
            objPerformNetworkAnalysisB = objItem

            progress = New Progress(Of Coordination.ProgressEventArgs)
            AddHandler progress.ProgressChanged, AddressOf ProgressChangedB

            csCalculateB = New Threading.CancellationTokenSource
            ctrlResultB.ShowLoading(csCalculateB)

        End If

        Try

            Dim _id As Integer
            Dim _item As ListViewItem = objPerformNetworkAnalysisB

            ' Needs a numeric id in sub-item 7 and an ItemCacheB Tag; otherwise nothing runs, but
            ' the Finally block still cleans up.
            If Integer.TryParse(_item.SubItems(7).Text, _id) AndAlso
               TypeOf _item.Tag Is ItemCacheB Then

                ' Get notice for victim
                curItemCacheB = CType(_item.Tag, ItemCacheB)

                ' Get notice for interferer
                Dim noticeInterferer As FilingData.NoticeData = Data.iNotice

                ' Get notice for home data
                Dim eventRequestHomeData As New IFIC_Processing.RequestHomeDataEventArgs(curItemCacheB.Index, _id, Nothing)
                OnRequestHomeData(eventRequestHomeData)
                Dim ntcVictim As FilingData.NoticeData = eventRequestHomeData.Notice

                If ntcVictim IsNot Nothing AndAlso noticeInterferer IsNot Nothing Then

                    ctrlResultB.ShowProgress(0, "Retrieving data for " & ntcVictim.ToString)
                    ' Three awaited steps in order: load Appendix5 data for the victim, then for
                    ' the interferer, then run ap5 on both. During Run, the No9_21B or No9_21A
                    ' handlers add frequencies to curItemCacheB. Each lambda reads
                    ' csCalculateB.Token when it runs, while the field is still set.
                    Await Task.Run(Function()
                                       Return ntcVictim.PopulateAppendix5Data(Nothing, csCalculateB.Token)
                                   End Function)

                    ctrlResultB.ShowProgress(0, "Retrieving data for " & noticeInterferer.ToString)
                    Await Task.Run(Function()
                                       Return noticeInterferer.PopulateAppendix5Data(Nothing, csCalculateB.Token)
                                   End Function)

                    ctrlResultB.ShowProgress(0, "Performing Appendix 5 Analysis (" & noticeInterferer.ToString & " vs. " & ntcVictim.ToString & ")")
                    Await Task.Run(Function()
                                       Return ap5.Run(New Coordination.Data.cNoticeData(ntcVictim), New Coordination.Data.cNoticeData(noticeInterferer), progress, csCalculateB.Token)
                                   End Function)

                    ' Stores a processed clone in the row and drops the working cache.
                    ' lvData_SelectedIndexChanged then shows whichever row is selected now. Its
                    ' CancelRunningProcesses call reaches only this run's own, already finished
                    ' token source, because the C source is Nothing here.
                    curItemCacheB.blnProcessed = True
                    _item.Tag = curItemCacheB.Clone
                    curItemCacheB = Nothing

                    lvData_SelectedIndexChanged(Nothing, Nothing)

                End If

            End If

        Catch ex As OperationCanceledException

            ' If the user has since selected another row, that row's display is left alone; only a
            ' still-selected cancelled row is reset to no data.
            If lvData.SelectedItems.Count = 1 AndAlso lvData.SelectedItems(0) Is objItem Then
                ctrlResultB.ShowNoData()
            End If

        Finally

            ' Runs after every started analysis. It unhooks progress, disposes the source and sets
            ' the field to Nothing so that the guards see an idle state before the queued request,
            ' B first and then C, is started.
            RemoveHandler progress.ProgressChanged, AddressOf ProgressChangedB

            If csCalculateB IsNot Nothing Then
                csCalculateB.Dispose()
                csCalculateB = Nothing
            End If

            If objQueuePerformNetworkAnalysisB IsNot Nothing Then
                PerformNetworkAnalysisB(objQueuePerformNetworkAnalysisB)
            ElseIf objQueuePerformNetworkAnalysisC IsNot Nothing Then
                PerformNetworkAnalysisC(objQueuePerformNetworkAnalysisC)
            End If

        End Try

    End Sub

#End Region

#Region " Appendix C "

    ''' <summary>
    ''' Same roles as the B fields, for the Appendix8 path.
    ''' </summary>
    Private objQueuePerformNetworkAnalysisC As ListViewItem = Nothing
    Private objPerformNetworkAnalysisC As ListViewItem = Nothing

    ''' <summary>
    ''' Same flow as PerformNetworkAnalysisB, but it fills curItemCacheC through the AP8 handlers.
    ''' It also creates a fresh curItemCacheB with the same index, so that ap5_No9_21A, which writes
    ''' only into curItemCacheB, has a target. The row's Tag becomes whichever cache holds data, C
    ''' first.
    ''' </summary>
    Private Async Sub PerformNetworkAnalysisC(objItem As ListViewItem)

        Dim progress As Progress(Of Coordination.ProgressEventArgs) = Nothing

        If csCalculateC IsNot Nothing Then

            ' Calculation is currently running
            If objItem Is objPerformNetworkAnalysisC AndAlso Not csCalculateC.IsCancellationRequested Then Exit Sub
            objQueuePerformNetworkAnalysisC = objItem

            ' Expect function to run again after cancellation
            csCalculateC.Cancel()
            Exit Sub

        ElseIf csCalculateB IsNot Nothing Then

            ' Calculation is currently running
            objQueuePerformNetworkAnalysisC = objItem

            ' Expect function to run again after cancellation
            csCalculateB.Cancel()
            Exit Sub

        Else

            ' Idle path, mirroring B: it clears the queue, remembers the row, creates progress
            ' reporting on ProgressChangedC and a new token source.
            objQueuePerformNetworkAnalysisC = Nothing
            objPerformNetworkAnalysisC = objItem

            progress = New Progress(Of Coordination.ProgressEventArgs)
            AddHandler progress.ProgressChanged, AddressOf ProgressChangedC

            csCalculateC = New Threading.CancellationTokenSource
            ctrlResultC.ShowLoading(csCalculateC)

        End If

        Try

            Dim _id As Integer
            Dim _item As ListViewItem = objPerformNetworkAnalysisC

            ' Needs a numeric id in sub-item 7 and an ItemCacheC Tag; otherwise only the Finally
            ' block runs.
            If Integer.TryParse(_item.SubItems(7).Text, _id) AndAlso
               TypeOf _item.Tag Is ItemCacheC Then

                ' Get notice for victim
                curItemCacheC = CType(_item.Tag, ItemCacheC)
                ' Used for 9.21A for incumbent DMS check
                curItemCacheB = New ItemCacheB
                curItemCacheB.Index = curItemCacheC.Index

                ' Get notice for interferer
                Dim noticeInterferer As FilingData.NoticeData = Data.iNotice

                ' Get notice for home data
                Dim eventRequestHomeData As New IFIC_Processing.RequestHomeDataEventArgs(curItemCacheC.Index, _id, Nothing)
                OnRequestHomeData(eventRequestHomeData)
                Dim ntcVictim As FilingData.NoticeData = eventRequestHomeData.Notice

                If ntcVictim IsNot Nothing AndAlso noticeInterferer IsNot Nothing Then

                    ctrlResultC.ShowProgress(0, "Retrieving data for " & ntcVictim.ToString)
                    ' The same three ordered steps as the B path, all observing
                    ' csCalculateC.Token.
                    Await Task.Run(Function()
                                       Return ntcVictim.PopulateAppendix5Data(Nothing, csCalculateC.Token)
                                   End Function)

                    ctrlResultC.ShowProgress(0, "Retrieving data for " & noticeInterferer.ToString)
                    Await Task.Run(Function()
                                       Return noticeInterferer.PopulateAppendix5Data(Nothing, csCalculateC.Token)
                                   End Function)

                    ctrlResultC.ShowProgress(0, "Performing Appendix 5 Analysis (" & noticeInterferer.ToString & " vs. " & ntcVictim.ToString & ")")
                    Await Task.Run(Function()
                                       Return ap5.Run(New Coordination.Data.cNoticeData(ntcVictim), New Coordination.Data.cNoticeData(noticeInterferer), progress, csCalculateC.Token)
                                   End Function)

                    ' Both caches are marked processed because either one may become the row's
                    ' Tag.
                    curItemCacheB.blnProcessed = True
                    curItemCacheC.blnProcessed = True

                    ' For example, when the AP8 handlers added nothing but No9_21A added classes,
                    ' the row becomes an ItemCacheB and later selection shows ctrlResultB. With no
                    ' data on either side, an empty processed ItemCacheC is stored.
                    If curItemCacheC.Data IsNot Nothing AndAlso curItemCacheC.Data.Count > 0 Then
                        _item.Tag = curItemCacheC.Clone
                    ElseIf curItemCacheB.Data IsNot Nothing AndAlso curItemCacheB.Data.Count > 0 Then
                        _item.Tag = curItemCacheB.Clone
                    Else
                        _item.Tag = curItemCacheC.Clone
                    End If

                    curItemCacheB = Nothing
                    curItemCacheC = Nothing

                    ' Refreshes the display for the current selection, as in the B path; here it
                    ' only reaches the finished C token source.
                    lvData_SelectedIndexChanged(Nothing, Nothing)

                End If

            End If

        Catch ex As OperationCanceledException

            ' Resets the C panel only when the cancelled row is still the single selection.
            If lvData.SelectedItems.Count = 1 AndAlso lvData.SelectedItems(0) Is objItem Then
                ctrlResultC.ShowNoData()
            End If

        Finally

            ' Mirrors the B Finally block, with the same queue order, so a pending B request is
            ' always served before a pending C one.
            RemoveHandler progress.ProgressChanged, AddressOf ProgressChangedC

            If csCalculateC IsNot Nothing Then
                csCalculateC.Dispose()
                csCalculateC = Nothing
            End If

            If objQueuePerformNetworkAnalysisB IsNot Nothing Then
                PerformNetworkAnalysisB(objQueuePerformNetworkAnalysisB)
            ElseIf objQueuePerformNetworkAnalysisC IsNot Nothing Then
                PerformNetworkAnalysisC(objQueuePerformNetworkAnalysisC)
            End If

        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Starts a fresh analysis for the selected row. The Tag is replaced by an empty cache each
    ''' time, so a repeat double-click discards earlier results. The panel is shown and set to
    ''' loading, and DoEvents lets it repaint before the analysis call.
    ''' </summary>
    Private Sub lvData_DoubleClick(sender As Object, e As EventArgs) Handles lvData.DoubleClick

        If lvData.SelectedItems.Count = 1 Then

            Dim _item As ListViewItem = lvData.SelectedItems(0)

            If TypeOf _item.Tag Is ItemCacheB OrElse
                TypeOf _item.Tag Is ItemCacheC Then

                ' Only the index is kept from the old cache; the new cache type is chosen below
                ' from the provision and notice types.
                Dim index As Integer = -1
                If TypeOf _item.Tag Is ItemCacheB Then
                    index = CType(_item.Tag, ItemCacheB).Index
                Else
                    index = CType(_item.Tag, ItemCacheC).Index
                End If

                Dim _id As Integer
                If Integer.TryParse(_item.SubItems(7).Text, _id) Then

                    ' Get notice for home data
                    Dim eventRequestHomeData As New IFIC_Processing.RequestHomeDataEventArgs(index, _id, Nothing)
                    OnRequestHomeData(eventRequestHomeData)
                    Dim ntcAffected As FilingData.NoticeData = eventRequestHomeData.Notice

                    ' Both panels show the message because it is not yet known which path would
                    ' have run.
                    If ntcAffected Is Nothing Then
                        Me.ctrlResultB.ShowMessage("No victim notice data found.")
                        Me.ctrlResultC.ShowMessage("No victim notice data found.")
                        Exit Sub
                    Else

                        Select Case Provision.Data

                            Case Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_21A

                                ' Can only appendix 8 analysis when both are NGSO
                                Dim ntcInterferer As FilingData.NoticeData = Data.iNotice
                                ' The Appendix8 path needs both notices to be NonGeo; any other
                                ' mix falls back to the frequency path with an ItemCacheB.
                                If ntcAffected.NoticeType = FilingData.NoticeData.typNoticeType.NonGeo AndAlso ntcInterferer.NoticeType = FilingData.NoticeData.typNoticeType.NonGeo Then
                                    Dim itemCache As New ItemCacheC(index)
                                    _item.Tag = itemCache

                                    ctrlResultB.Visible = False
                                    ctrlResultC.Visible = True
                                    ctrlResultC.ShowLoading()
                                    Application.DoEvents()

                                    Me.PerformNetworkAnalysisC(_item)

                                Else

                                    Dim itemCache As New ItemCacheB(index)
                                    _item.Tag = itemCache

                                    ctrlResultB.Visible = True
                                    ctrlResultC.Visible = False
                                    ctrlResultB.ShowLoading()
                                    Application.DoEvents()

                                    Me.PerformNetworkAnalysisB(_item)

                                End If

                            ' No9_21B always uses the frequency path. Any other provision value
                            ' starts nothing.
                            Case Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_21B

                                Dim itemCache As New ItemCacheB(index)
                                _item.Tag = itemCache

                                ctrlResultB.Visible = True
                                ctrlResultC.Visible = False
                                ctrlResultB.ShowLoading()
                                Application.DoEvents()

                                Me.PerformNetworkAnalysisB(_item)

                        End Select

                    End If

                End If

            Else

                ' A row whose Tag is neither cache type cannot be analysed.
                ctrlResultB.ShowNoData()
                ctrlResultC.ShowNoData()

            End If

        Else

            ctrlResultB.ShowNoItem()
            ctrlResultC.ShowNoItem()

        End If

    End Sub

    ''' <summary>
    ''' Cancels any running analysis first, so moving the selection stops work without queuing it.
    ''' It then shows the selected row's cache in the panel matching the Tag type: processed data
    ''' when blnProcessed is set, otherwise the no-data view. The analyses also call it directly
    ''' after storing results.
    ''' </summary>
    Private Sub lvData_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvData.SelectedIndexChanged

        CancelRunningProcesses()

        If lvData.SelectedItems.Count = 1 Then

            Dim lvItem As ListViewItem = lvData.SelectedItems(0)

            If TypeOf lvItem.Tag Is ItemCacheB Then

                Dim Cache As ItemCacheB = CType(lvItem.Tag, ItemCacheB)

                ' Switches panels only when needed, so repeated selections of the same kind do not
                ' toggle visibility.
                If Not ctrlResultB.Visible Then
                    ctrlResultB.Visible = True
                    ctrlResultC.Visible = False
                End If

                If Cache.blnProcessed Then
                    ctrlResultB.UpdateData(Cache.Data)
                    ' Focus goes back to the list so keyboard navigation continues after the panel
                    ' updates.
                    lvData.Focus()
                Else
                    ctrlResultB.ShowNoData()
                End If

            ElseIf TypeOf lvItem.Tag Is ItemCacheC Then

                Dim Cache As ItemCacheC = CType(lvItem.Tag, ItemCacheC)

                If Not ctrlResultC.Visible Then
                    ctrlResultC.Visible = True
                    ctrlResultB.Visible = False
                End If

                If Cache.blnProcessed Then
                    ctrlResultC.UpdateData(Cache.Data)
                    lvData.Focus()
                Else
                    ctrlResultC.ShowNoData()
                End If

            Else

                ctrlResultB.ShowNoData()
                ctrlResultC.ShowNoData()

            End If

        Else

            ctrlResultB.ShowNoItem()
            ctrlResultC.ShowNoItem()

        End If

        ' Button states follow every selection change.
        UpdateButtons()

    End Sub

    ''' <summary>
    ''' One handler for every tool and menu entry. It branches on the sender's type and then on its
    ''' Name. The export split button's main click re-enters with toolExportText as sender, so
    ''' clicking it does the same as choosing text export.
    ''' </summary>
    Private Sub tool_Click(sender As Object, e As EventArgs) Handles mnuAnalysisPFD.Click, mnuAnalysisCI.Click, mnuAnalysisAP8.Click, toolExportText.Click, toolExportCSV.Click, toolExport.ButtonClick, toolBrowseData.Click

        If TypeOf (sender) Is ToolStripButton Then

            Select Case CType(sender, ToolStripButton).Name

                Case toolBrowseData.Name
                    If lvData.SelectedItems.Count = 1 Then

                        Dim lvItem As ListViewItem = lvData.SelectedItems(0)
                        If TypeOf lvItem.Tag Is ItemCacheB OrElse
                            TypeOf lvItem.Tag Is ItemCacheC Then

                            Dim index As Integer = -1
                            If TypeOf lvItem.Tag Is ItemCacheB Then
                                index = CType(lvItem.Tag, ItemCacheB).Index
                            Else
                                index = CType(lvItem.Tag, ItemCacheC).Index
                            End If

                            ' Reads the id and network name by position, matching the column order
                            ' set in InitializeColumns.
                            Dim noticeid As String = lvItem.SubItems(7).Text
                            Dim strNetworkName As String = lvItem.SubItems(2).Text
                            OnBrowseToHomeData(New IFIC_Processing.HomeDataEventArgs(strNetworkName, CInt(noticeid), index))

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

                    ' The file name is built from the provision text. The text export uses tabs,
                    ' and the CSV export below uses the current culture's list separator, for
                    ' example ";" where "," is the decimal mark. The written file is opened only
                    ' when the control sits on an frmDock.
                    Dim FileResult As IO.FileInfo = FileOperations.FileOperations.ConstructOutputFileName(Provision.ToString & " Affected Networks", "txt", True, Nothing)
                    Using File As New IO.StreamWriter(FileResult.FullName)
                        File.Write(lvData.ExportData(True, False, vbTab, True))
                    End Using

                    If TypeOf ParentForm Is frmDock Then
                        OpenLink(CType(ParentForm, frmDock), FileResult.FullName)
                    End If

                Case toolExportCSV.Name

                    Dim FileResult As IO.FileInfo = FileOperations.FileOperations.ConstructOutputFileName(Provision.ToString & " Affected Networks", "csv", True, Nothing)
                    Using File As New IO.StreamWriter(FileResult.FullName)
                        File.Write(lvData.ExportData(True, False, Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator, True))
                    End Using

                    If TypeOf ParentForm Is frmDock Then
                        OpenLink(CType(ParentForm, frmDock), FileResult.FullName)
                    End If

                ' Each analysis entry resolves the victim and interferer, asks
                ' GenerateAnalysisForm for a dock form of its analysis kind, and passes it to the
                ' host through ShowForm. Nothing is shown when resolution fails or no form comes
                ' back.
                Case mnuAnalysisAP8.Name

                    Dim ntcVictim As FilingData.NoticeData = Nothing
                    Dim ntcInterferer As FilingData.NoticeData = Nothing
                    If RetrieveVictimInterfererData(ntcVictim, ntcInterferer) Then
                        Dim objAnalysisInitialisation As Object = Nothing
                        Dim frm As frmDock = ctrlCoordinationRequirements.GenerateAnalysisForm(ntcVictim, ntcInterferer, ctrlCoordinationRequirements.enumAnalysis.AP8, objAnalysisInitialisation)
                        If frm IsNot Nothing Then
                            OnShowForm(New IFIC_Processing.ShowFormEventArgs(frm, objAnalysisInitialisation))
                        End If
                    End If

                Case mnuAnalysisCI.Name

                    Dim ntcVictim As FilingData.NoticeData = Nothing
                    Dim ntcInterferer As FilingData.NoticeData = Nothing
                    If RetrieveVictimInterfererData(ntcVictim, ntcInterferer) Then
                        Dim objAnalysisInitialisation As Object = Nothing
                        Dim frm As frmDock = ctrlCoordinationRequirements.GenerateAnalysisForm(ntcVictim, ntcInterferer, ctrlCoordinationRequirements.enumAnalysis.CI, objAnalysisInitialisation)
                        If frm IsNot Nothing Then
                            OnShowForm(New IFIC_Processing.ShowFormEventArgs(frm, objAnalysisInitialisation))
                        End If
                    End If

                Case mnuAnalysisPFD.Name

                    Dim ntcVictim As FilingData.NoticeData = Nothing
                    Dim ntcInterferer As FilingData.NoticeData = Nothing
                    If RetrieveVictimInterfererData(ntcVictim, ntcInterferer) Then
                        Dim objAnalysisInitialisation As Object = Nothing
                        Dim frm As frmDock = ctrlCoordinationRequirements.GenerateAnalysisForm(ntcVictim, ntcInterferer, ctrlCoordinationRequirements.enumAnalysis.PFD, objAnalysisInitialisation)
                        If frm IsNot Nothing Then
                            OnShowForm(New IFIC_Processing.ShowFormEventArgs(frm, objAnalysisInitialisation))
                        End If
                    End If

            End Select

        End If

    End Sub

    ''' <summary>
    ''' Passes forms requested by the Appendix8 result panel on to the host unchanged.
    ''' </summary>
    Private Sub ctrlResultC_ShowForm(ByVal sender As Object, ByVal e As IFIC_Processing.ShowFormEventArgs) Handles ctrlResultC.ShowForm
        OnShowForm(e)
    End Sub

#End Region

#Region " Appendix 5 Interface "

    ''' <summary>
    ''' Progress reports that arrive after cancellation has been requested are ignored, so a
    ''' cancelled run does not overwrite the panel.
    ''' </summary>
    Private Sub ProgressChangedB(ByVal sender As Object, ByVal e As Coordination.ProgressEventArgs)
        If Not csCalculateB.IsCancellationRequested Then ctrlResultB.ShowProgress(e.intPercent, e.strMessage)
    End Sub

    Private Sub ProgressChangedC(ByVal sender As Object, ByVal e As Coordination.ProgressEventArgs)
        If Not csCalculateC.IsCancellationRequested Then ctrlResultC.ShowProgress(e.intPercent, e.strMessage)
    End Sub

    ''' <summary>
    ''' Adds the group's frequencies under every station class of the interferer group, merging by
    ''' Union into the uplink or downlink set according to the victim group's direction. It writes
    ''' only when curItemCacheB exists, which is the case on the B path and on the C path's fresh
    ''' helper cache.
    ''' </summary>
    Private Sub ap5_No9_21A(ByVal sender As Object, ByVal e As Coordination.Appendix5.GroupResultEventArgs) Handles ap5.No9_21A

        If TypeOf e.Data Is Coordination.Appendix5.Data9_21 Then

            Dim groupData As Coordination.Appendix5.Data9_21 = CType(e.Data, Coordination.Appendix5.Data9_21)

            If curItemCacheB IsNot Nothing Then
                With curItemCacheB

                    ' Group by class of station
                    For Each cls As FilingData.ServiceClassData.typClass In groupData.iServiceClasses
                        ' The type converter's text for the class is the dictionary key, so the
                        ' same class from different groups merges into one entry.
                        Dim strClass As String = ComponentModel.TypeDescriptor.GetConverter(GetType(FilingData.ServiceClassData.typClass)).ConvertToString(cls)

                        If Not .Data.ContainsKey(strClass) Then .Data.Add(strClass, New ctrlFreqResultByCategory.FreqResultData(New Frequencies, New Frequencies))

                        With .Data(strClass)
                            Select Case e.vGroup.Parent.Direction
                                Case FilingData.BeamData.typEmissionDirection.Uplink
                                    .freqUp = .freqUp.Union(groupData.freq)
                                Case FilingData.BeamData.typEmissionDirection.Downlink
                                    .freqDn = .freqDn.Union(groupData.freq)
                            End Select
                        End With
                    Next

                End With
            End If

        End If

    End Sub

    ''' <summary>
    ''' Keeps, for each station class, the AP8 case II result with the largest DeltaToverT. For
    ''' example, a stored 3.0 is replaced by a new 5.0, but kept against a new 2.0. The frequencies
    ''' are merged in any case. It writes into curItemCacheC.
    ''' </summary>
    Private Sub ap5_No9_21A_AP8_CaseII(ByVal sender As Object, ByVal e As Coordination.Appendix5.AP8ResultEventArgs) Handles ap5.No9_21A_AP8_CaseII

        If TypeOf e.Data Is Coordination.Appendix5.Data9_21 AndAlso TypeOf e.Result Is Coordination.Appendix8.ResultCaseII Then

            Dim ap8 As Coordination.Appendix8.ResultCaseII = CType(e.Result, Coordination.Appendix8.ResultCaseII)
            Dim groupData As Coordination.Appendix5.Data9_21 = CType(e.Data, Coordination.Appendix5.Data9_21)

            With curItemCacheC

                ' Group by class of station
                For Each cls As FilingData.ServiceClassData.typClass In groupData.iServiceClasses
                    Dim strClass As String = ComponentModel.TypeDescriptor.GetConverter(GetType(FilingData.ServiceClassData.typClass)).ConvertToString(cls)

                    If Not .Data.ContainsKey(strClass) Then .Data.Add(strClass, New ctrlAppendix8ResultByCategory.Appendix8ResultData(New Frequencies, New Frequencies, Nothing))

                    With .Data(strClass)
                        If .result Is Nothing OrElse .result.DeltaToverT < ap8.Result.DeltaToverT Then .result = ap8
                        Select Case ap8.vGroup.Parent.Direction
                            Case FilingData.BeamData.typEmissionDirection.Uplink
                                .freqUp = .freqUp.Union(groupData.freq)
                            Case FilingData.BeamData.typEmissionDirection.Downlink
                                .freqDn = .freqDn.Union(groupData.freq)
                        End Select
                    End With
                Next

            End With

        End If

    End Sub

    ''' <summary>
    ''' Same merging as case II, but the direction comes from the earth station's grandparent beam,
    ''' vES.Parent.Parent, instead of a group's parent.
    ''' </summary>
    Private Sub ap5_No9_21A_AP8_Downlink(ByVal sender As Object, ByVal e As Coordination.Appendix5.AP8ResultEventArgs) Handles ap5.No9_21A_AP8_Downlink

        If TypeOf e.Data Is Coordination.Appendix5.Data9_21 AndAlso TypeOf e.Result Is Coordination.Appendix8.ResultCaseI_Downlink Then

            Dim ap8 As Coordination.Appendix8.ResultCaseI_Downlink = CType(e.Result, Coordination.Appendix8.ResultCaseI_Downlink)
            Dim groupData As Coordination.Appendix5.Data9_21 = CType(e.Data, Coordination.Appendix5.Data9_21)

            With curItemCacheC

                ' Group by class of station
                For Each cls As FilingData.ServiceClassData.typClass In groupData.iServiceClasses
                    Dim strClass As String = ComponentModel.TypeDescriptor.GetConverter(GetType(FilingData.ServiceClassData.typClass)).ConvertToString(cls)

                    If Not .Data.ContainsKey(strClass) Then .Data.Add(strClass, New ctrlAppendix8ResultByCategory.Appendix8ResultData(New Frequencies, New Frequencies, Nothing))

                    With .Data(strClass)
                        If .result Is Nothing OrElse .result.DeltaToverT < ap8.Result.DeltaToverT Then .result = ap8
                        Select Case ap8.vES.Parent.Parent.Direction
                            Case FilingData.BeamData.typEmissionDirection.Uplink
                                .freqUp = .freqUp.Union(groupData.freq)
                            Case FilingData.BeamData.typEmissionDirection.Downlink
                                .freqDn = .freqDn.Union(groupData.freq)
                        End Select
                    End With
                Next

            End With

        End If

    End Sub

    ''' <summary>
    ''' Same merging as case II; the direction is taken from the victim group's parent beam.
    ''' </summary>
    Private Sub ap5_No9_21A_AP8_Uplink(ByVal sender As Object, ByVal e As Coordination.Appendix5.AP8ResultEventArgs) Handles ap5.No9_21A_AP8_Uplink

        If TypeOf e.Data Is Coordination.Appendix5.Data9_21 AndAlso TypeOf e.Result Is Coordination.Appendix8.ResultCaseI_Uplink Then

            Dim ap8 As Coordination.Appendix8.ResultCaseI_Uplink = CType(e.Result, Coordination.Appendix8.ResultCaseI_Uplink)
            Dim groupData As Coordination.Appendix5.Data9_21 = CType(e.Data, Coordination.Appendix5.Data9_21)

            With curItemCacheC

                ' Group by class of station
                For Each cls As FilingData.ServiceClassData.typClass In groupData.iServiceClasses
                    Dim strClass As String = ComponentModel.TypeDescriptor.GetConverter(GetType(FilingData.ServiceClassData.typClass)).ConvertToString(cls)

                    If Not .Data.ContainsKey(strClass) Then .Data.Add(strClass, New ctrlAppendix8ResultByCategory.Appendix8ResultData(New Frequencies, New Frequencies, Nothing))

                    With .Data(strClass)
                        If .result Is Nothing OrElse .result.DeltaToverT < ap8.Result.DeltaToverT Then .result = ap8
                        Select Case ap8.vGroup.Parent.Direction
                            Case FilingData.BeamData.typEmissionDirection.Uplink
                                .freqUp = .freqUp.Union(groupData.freq)
                            Case FilingData.BeamData.typEmissionDirection.Downlink
                                .freqDn = .freqDn.Union(groupData.freq)
                        End Select
                    End With
                Next

            End With

        End If

    End Sub

    ''' <summary>
    ''' Frequency-only counterpart of ap5_No9_21A for No9_21B. It merges the group's frequencies
    ''' into curItemCacheB under each station class, with the direction taken from the victim
    ''' group's parent.
    ''' </summary>
    Private Sub ap5_No9_21B(ByVal sender As Object, ByVal e As Coordination.Appendix5.GroupResultEventArgs) Handles ap5.No9_21B

        If TypeOf e.Data Is Coordination.Appendix5.Data9_21 Then

            Dim groupData As Coordination.Appendix5.Data9_21 = CType(e.Data, Coordination.Appendix5.Data9_21)

            With curItemCacheB

                ' Group by class of station
                For Each cls As FilingData.ServiceClassData.typClass In groupData.iServiceClasses
                    Dim strClass As String = ComponentModel.TypeDescriptor.GetConverter(GetType(FilingData.ServiceClassData.typClass)).ConvertToString(cls)

                    If Not .Data.ContainsKey(strClass) Then .Data.Add(strClass, New ctrlFreqResultByCategory.FreqResultData(New Frequencies, New Frequencies))

                    With .Data(strClass)
                        Select Case e.vGroup.Parent.Direction
                            Case FilingData.BeamData.typEmissionDirection.Uplink
                                .freqUp = .freqUp.Union(groupData.freq)
                            Case FilingData.BeamData.typEmissionDirection.Downlink
                                .freqDn = .freqDn.Union(groupData.freq)
                        End Select
                    End With
                Next

            End With

        End If

    End Sub

    ''' <summary>
    ''' Errors, messages and warnings from ap5 are passed on to the host as this control's own
    ''' events.
    ''' </summary>
    Private Sub ap5_ErrorOccurred(ByVal sender As Object, ByVal e As Coordination.InterfaceDataEventArgs) Handles ap5.ErrorOccurred
        OnErrorOccurred(e)
    End Sub

    Private Sub ap5_MessageOccured(ByVal sender As Object, ByVal e As Coordination.InterfaceDataEventArgs) Handles ap5.MessageOccurred
        OnMessageOccurred(e)
    End Sub

    Private Sub ap5_WarningOccured(ByVal sender As Object, ByVal e As Coordination.InterfaceDataEventArgs) Handles ap5.WarningOccurred
        OnWarningOccurred(e)
    End Sub

#End Region

#End Region

End Class
