' A user-control tab that lists the networks affected by the interfering notice in Data for one
' coordination provision (No. 9.12, 9.12A or 9.13), built from ITU and SC notice-level data, and
' runs an Appendix 5 frequency analysis on a chosen row. Initialize sets the provision and turns
' on the matching ap5 flag, then fills the list; all notice and index lookups go out through
' RequestIndexData and RequestHomeData, whose handlers fill in the event args. While rows are
' built, ColourRow lowers State. PerformNetworkAnalysis runs one analysis at a time, with
' csCalculate as its busy flag and a single queued row. ap5 result events add frequencies to
' curItemCache, and a copy of it is stored in the row's Tag.
Imports System.Globalization
Imports _IFIC = ZendaDor.IFIC_Processing
Public Class ctrl9_11A_AffectedNetworks
    Implements IFIC_Processing.CoordinationRequirements

#Region "Class-Level Declarations"
    ''' <summary>
    ''' Only a starting value. Initialize replaces it before FindDataByProvision uses it.
    ''' </summary>
    Public Provision As New Coordination.Space_Coordination_Provision(Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_13)
    ''' <summary>
    ''' Set by Initialize. Its iNotice is always the interferer, and DisplayData reads iNotice's
    ''' orbital position for the separation column, so it must be set before rows are built.
    ''' </summary>
    Public Data As _IFIC.ItemTag

    Public Property Admin As String Implements _IFIC.CoordinationRequirements.Admin
    Public Property NetworkOrganisation As String Implements _IFIC.CoordinationRequirements.NetworkOrganisation

    ''' <summary>
    ''' Starts at E_NoData and is only ever lowered by ColourRow, one row at a time.
    ''' </summary>
    Private _state As _IFIC.tabState = _IFIC.tabState.E_NoData
    Public Property State As _IFIC.tabState Implements _IFIC.CoordinationRequirements.State
        Get
            Return _state
        End Get
        Set(value As _IFIC.tabState)
            _state = value
            ' Each assignment raises StateChanged, so ColourRow checks before assigning to avoid
            ' raising it for rows that leave the state unchanged.
            OnStateChanged(New _IFIC.StateChangedEventArgs(value))
        End Set
    End Property

    Public Event BrowseToHomeData As EventHandler(Of _IFIC.HomeDataEventArgs) Implements _IFIC.CoordinationRequirements.BrowseToHomeData
    Public Event BrowseToInterfererData As EventHandler(Of _IFIC.InterfererDataEventArgs) Implements _IFIC.CoordinationRequirements.BrowseToInterfererData
    Public Event RequestAllHomeData As EventHandler(Of _IFIC.RequestAllHomeDataEventArgs) Implements _IFIC.CoordinationRequirements.RequestAllHomeData
    Public Event RequestHomeData As EventHandler(Of _IFIC.RequestHomeDataEventArgs) Implements _IFIC.CoordinationRequirements.RequestHomeData
    Public Event RequestIndexData As EventHandler(Of _IFIC.RequestIndexDataEventArgs) Implements _IFIC.CoordinationRequirements.RequestIndexData
    Public Event ShowForm As EventHandler(Of _IFIC.ShowFormEventArgs) Implements _IFIC.CoordinationRequirements.ShowForm
    Public Event StateChanged As EventHandler(Of _IFIC.StateChangedEventArgs) Implements _IFIC.CoordinationRequirements.StateChanged
    Public Event ErrorOccurred As EventHandler(Of Coordination.InterfaceDataEventArgs) Implements _IFIC.CoordinationRequirements.ErrorOccurred
    Public Event WarningOccurred As EventHandler(Of Coordination.InterfaceDataEventArgs) Implements _IFIC.CoordinationRequirements.WarningOccurred
    Public Event MessageOccurred As EventHandler(Of Coordination.InterfaceDataEventArgs) Implements _IFIC.CoordinationRequirements.MessageOccurred

    ''' <summary>
    ''' Copied from Data in Initialize. ColourRow gives rows their colour-specific state only when
    ''' both of these are Completed.
    ''' </summary>
    Private analysisITU As _IFIC.ItemTag.enumprocessState = _IFIC.ItemTag.enumprocessState.NotPerformed
    Private analysisSC As _IFIC.ItemTag.enumprocessState = _IFIC.ItemTag.enumprocessState.NotPerformed
    ''' <summary>
    ''' May stay Nothing when FindDataByProvision finds nothing; DisplayData then treats that source
    ''' as having no notices.
    ''' </summary>
    Private dataSC As _IFIC.NoticeLevelData = Nothing
    Private dataITU As _IFIC.NoticeLevelData = Nothing

    ''' <summary>
    ''' Its No9_12, No9_12A and No9_13 events all go to ap5_No9_11A, which adds result frequencies
    ''' to curItemCache during a run.
    ''' </summary>
    Private WithEvents ap5 As New Coordination.Appendix5


    ''' <summary>
    ''' Kept in each row's Tag. Index is the related index sent back with the Id. No. in home-data
    ''' requests, Data maps service-class text to uplink and downlink frequencies, and blnProcessed
    ''' is set once an analysis for the row has finished.
    ''' </summary>
    <Serializable> Private Class ItemCache
        Public Data As New Dictionary(Of String, ctrlFreqResultByCategory.FreqResultData)
        Public Index As Integer = -1
        Public blnProcessed As Boolean = False

        Public Sub New()
        End Sub

        Public Sub New(_index As Integer)
            Index = _index
        End Sub

        ''' <summary>
        ''' Builds a new dictionary and calls Clone on each value, so the copy stored in a row does
        ''' not share its dictionary with curItemCache, which is cleared after the run.
        ''' </summary>
        Public Function Clone() As ItemCache
            Dim objItem As New ItemCache
            With objItem
                If Data IsNot Nothing Then
                    For Each kvp In Data
                        .Data.Add(kvp.Key, kvp.Value.Clone)
                    Next
                End If
                .Index = Me.Index
                .blnProcessed = Me.blnProcessed
            End With
            Return objItem
        End Function
    End Class

    ''' <summary>
    ''' Points at the row cache being filled by the current run. PerformNetworkAnalysis sets it
    ''' before ap5.Run and sets it to Nothing after storing the clone.
    ''' </summary>
    Private curItemCache As ItemCache
    ''' <summary>
    ''' Non-Nothing means a run is in progress. PerformNetworkAnalysis checks it to queue work, and
    ''' its Finally disposes and clears it.
    ''' </summary>
    Private csCalculate As Threading.CancellationTokenSource = Nothing

    ''' <summary>
    ''' Holds at most one pending row; a later request overwrites an earlier one that has not
    ''' started yet.
    ''' </summary>
    Private objQueuePerformNetworkAnalysis As ListViewItem = Nothing
    ''' <summary>
    ''' The row of the run that is active or most recently started; a repeat request for this row is
    ''' queued without cancelling the run.
    ''' </summary>
    Private objPerformNetworkAnalysis As ListViewItem = Nothing

#End Region

#Region "Class Initialisation"
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        With ap5
            ' Every inclusion flag starts cleared so that Initialize can turn on just the one its
            ' provision needs.
            .Include9_7 = False
            .Include9_12 = False
            .Include9_12A = False
            .Include9_13 = False
            .Include9_21A = False
            .Include9_21B = False
            .Include9_7Causing = False
            .Include9_7Receiving = False
            .Include9_7_Optional = False
            .UsePriority = True
        End With

        ctrlResult.Category = "Interferer Service"

        toolExportText.Image = FileOperations.FileOperations.ImageTXT
        toolExportCSV.Image = FileOperations.FileOperations.ImageCSV
    End Sub

    ''' <summary>
    ''' Order matters: Provision must be replaced before FindDataByProvision uses it, and the
    ''' columns must exist before DisplayData, which picks cell content by column name.
    ''' </summary>
    Public Sub Initialize(_Admin As String, _NetworkOrganisation As String, _Provision As Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision, _data As _IFIC.ItemTag)
        Admin = _Admin
        NetworkOrganisation = _NetworkOrganisation
        Data = _data
        Provision = New Coordination.Space_Coordination_Provision(_Provision)

        ' Any other provision value leaves every ap5 inclusion flag off.
        Select Case _Provision
            Case Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_12
                ap5.Include9_12 = True
            Case Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_12A
                ap5.Include9_12A = True
            Case Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_13
                ap5.Include9_13 = True
        End Select

        analysisITU = Data.processStateITU
        analysisSC = Data.processStateSC

        dataITU = _IFIC.NoticeLevelData.FindDataByProvision(Provision, Data.noticeITU)
        dataSC = _IFIC.NoticeLevelData.FindDataByProvision(Provision, Data.noticeSC)

        InitializeColumns()
        ctrlResult.ShowNoItem()

        DisplayData()
        UpdateButtons()
    End Sub

    ''' <summary>
    ''' Only requests cancellation. The run's own Finally disposes the token source and starts any
    ''' queued row.
    ''' </summary>
    Public Sub CancelRunningProcesses()
        If csCalculate IsNot Nothing Then
            csCalculate.Cancel()
        End If
    End Sub

    ''' <summary>
    ''' These Overridable raisers are the single place each event is raised, so a derived control
    ''' can intercept them.
    ''' </summary>
    Protected Overridable Sub OnBrowseToHomeData(ByVal e As _IFIC.HomeDataEventArgs)
        RaiseEvent BrowseToHomeData(Me, e)
    End Sub

    Protected Overridable Sub OnBrowseToInterfererData(ByVal e As _IFIC.InterfererDataEventArgs)
        RaiseEvent BrowseToInterfererData(Me, e)
    End Sub

    Protected Overridable Sub OnRequestAllHomeData(ByVal e As _IFIC.RequestAllHomeDataEventArgs)
        RaiseEvent RequestAllHomeData(Me, e)
    End Sub

    Protected Overridable Sub OnRequestHomeData(ByVal e As _IFIC.RequestHomeDataEventArgs)
        RaiseEvent RequestHomeData(Me, e)
    End Sub

    Protected Overridable Sub OnRequestIndexData(ByVal e As _IFIC.RequestIndexDataEventArgs)
        RaiseEvent RequestIndexData(Me, e)
    End Sub

    Protected Overridable Sub OnShowForm(ByVal e As _IFIC.ShowFormEventArgs)
        RaiseEvent ShowForm(Me, e)
    End Sub

    Protected Overridable Sub OnStateChanged(ByVal e As _IFIC.StateChangedEventArgs)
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

#Region "Class Functions"
    ''' <summary>
    ''' Headers are built in a collection owned by a throwaway ListView, then each one is cloned
    ''' into lvData, centred, with its Name copied across. Column order is relied on elsewhere:
    ''' SubItems(7) is read as the Id. No. and SubItems(2) as the network name, so inserting or
    ''' reordering columns before those breaks browsing and analysis.
    ''' </summary>
    Private Sub InitializeColumns()
        Dim colHdr As New ListView.ColumnHeaderCollection(New ListView)
        colHdr.Add("adm", "Admin", 60)
        colHdr.Add("netOrg", "Sat. Org.", 60)
        colHdr.Add("netName", "Sat. Network.", 130)
        colHdr.Add("orbPos", "Orb. Long.", 65)
        colHdr.Add("orbSep", "Orb. Sep.", 65)
        colHdr.Add("ntfRsn", "Ntf. Rsn.", 60)
        colHdr.Add("status", "A/T", 40)
        colHdr.Add("ntcID", "Id. No.", 75)
        lvData.Columns.Clear()
        For Each col As ColumnHeader In colHdr
            Dim newCol As ColumnHeader = col.Clone
            newCol.Name = col.Name
            newCol.TextAlign = HorizontalAlignment.Center
            lvData.Columns.Add(newCol)
        Next

    End Sub

    ''' <summary>
    ''' One row is built per notice id and related index pair. A pair gets a row when the ITU or SC
    ''' data has an item for it and the host returns a notice for it.
    ''' </summary>
    Private Sub DisplayData()
        Dim lstItems As New List(Of ListViewItem)

        Dim lstNoticeITU As New List(Of Integer)
        If dataITU IsNot Nothing Then lstNoticeITU = dataITU.RetrieveNoticeList()
        Dim lstNoticeSC As New List(Of Integer)
        If dataSC IsNot Nothing Then lstNoticeSC = dataSC.RetrieveNoticeList()

        ' Union drops duplicates. For example, ITU {5, 3} and SC {3, 7} become {5, 3, 7}, and
        ' after sorting {3, 5, 7}.
        Dim lstNoticeIDs As List(Of Integer) = (lstNoticeITU.Union(lstNoticeSC)).ToList
        lstNoticeIDs.Sort()

        Dim setAffected As New HashSet(Of Integer)()
        If lstNoticeIDs IsNot Nothing Then
            For Each itm As Integer In lstNoticeIDs
                setAffected.Add(itm)
            Next
        End If
        For Each noticeID As Integer In setAffected
            ' The handler is expected to fill the supplied empty lstIndex; if it adds nothing,
            ' this notice produces no rows.
            Dim indexArgs = New _IFIC.RequestIndexDataEventArgs(noticeID, New List(Of Integer))
            OnRequestIndexData(indexArgs)
            Dim lstIndex As List(Of Integer) = indexArgs.lstIndex
            Dim itemITU As _IFIC.NoticeLevelData.Item = Nothing
            ' The ITU item is looked up by notice id alone, so it is shared by every index of the
            ' notice, while the SC item is looked up per index.
            If dataITU IsNot Nothing Then itemITU = dataITU.FindItem(noticeID)

            For Each index As Integer In lstIndex
                Dim itemSC As _IFIC.NoticeLevelData.Item = Nothing
                If dataSC IsNot Nothing Then itemSC = dataSC.FindItem(index, noticeID)

                If itemITU IsNot Nothing Or itemSC IsNot Nothing Then
                    Dim homeDataEventArgs = New _IFIC.RequestHomeDataEventArgs(index, New Integer?(noticeID), Nothing)
                    OnRequestHomeData(homeDataEventArgs)
                    ' A pair whose home notice comes back Nothing is skipped without a row.
                    Dim noticeAFF As FilingData.NoticeData = homeDataEventArgs.Notice
                    If noticeAFF IsNot Nothing Then
                        Dim lstSubItem As New List(Of ctrlListViewExtended.SubItem)

                        ' Besides choosing a colour, ColourRow may lower State, so filling the
                        ' list is what sets this tab's state.
                        Dim colour As Nullable(Of Drawing.Color) = ColourRow(itemITU, itemSC)
                        ' A flag set on the ITU item wins. Otherwise the SC item decides, and with
                        ' neither item the result is False. For example, ITU without Causing and
                        ' SC with Causing gives True.
                        Dim blnCausing As Boolean = (If(itemITU IsNot Nothing AndAlso itemITU.code.HasFlag(_IFIC.NoticeLevelData.Item.flagsCode.Causing), True, If(itemSC IsNot Nothing, itemSC.code.HasFlag(_IFIC.NoticeLevelData.Item.flagsCode.Causing), False)))
                        Dim blnReceiving As Boolean = (If(itemITU IsNot Nothing AndAlso itemITU.code.HasFlag(_IFIC.NoticeLevelData.Item.flagsCode.Receiving), True, If(itemSC IsNot Nothing, itemSC.code.HasFlag(_IFIC.NoticeLevelData.Item.flagsCode.Receiving), False)))
                        Dim blnArc As Boolean = (If(itemITU IsNot Nothing AndAlso itemITU.code.HasFlag(_IFIC.NoticeLevelData.Item.flagsCode.Arc), True, If(itemSC IsNot Nothing, itemSC.code.HasFlag(_IFIC.NoticeLevelData.Item.flagsCode.Arc), False)))
                        Dim blnOpt As Boolean = (If(itemITU IsNot Nothing AndAlso itemITU.code.HasFlag(_IFIC.NoticeLevelData.Item.flagsCode.Opt), True, If(itemSC IsNot Nothing, itemSC.code.HasFlag(_IFIC.NoticeLevelData.Item.flagsCode.Opt), False)))

                        ' The second SubItem argument is the raw value kept next to the display
                        ' text, such as the nullable position or the NoticeID number.
                        For Each col As ColumnHeader In lvData.Columns
                            Dim subItem As ctrlListViewExtended.SubItem = Nothing
                            Dim colVal As Nullable(Of Drawing.Color)

                            Select Case col.Name
                                Case "adm" : subItem = New ctrlListViewExtended.SubItem(noticeAFF.Admin, noticeAFF.Admin)
                                Case "netOrg" : subItem = New ctrlListViewExtended.SubItem(noticeAFF.NetworkOrganisation, noticeAFF.NetworkOrganisation)
                                Case "netName" : subItem = New ctrlListViewExtended.SubItem(noticeAFF.SatelliteNetworkName, noticeAFF.SatelliteNetworkName)
                                Case "orbPos" : subItem = New ctrlListViewExtended.SubItem(OrbitalPosition(noticeAFF.OrbitalPosition), noticeAFF.OrbitalPosition)
                                Case "orbSep"
                                    ' Separation is computed only when both positions are known;
                                    ' otherwise the cell shows "-".
                                    If (noticeAFF.OrbitalPosition IsNot Nothing AndAlso Data.iNotice.OrbitalPosition IsNot Nothing) Then
                                        Dim orbSep As Single = FilingData.GeoData.OrbitalSeparation(noticeAFF.OrbitalPosition.Value, Data.iNotice.OrbitalPosition.Value)
                                        subItem = New ctrlListViewExtended.SubItem(orbSep.ToString, orbSep)
                                    Else
                                        subItem = New ctrlListViewExtended.SubItem("-", "-")
                                    End If
                                Case "ntfRsn" : Dim ntfRsn As FilingData.NoticeData.typNotificationReason = noticeAFF.NotificationReason : subItem = New ctrlListViewExtended.SubItem(ntfRsn.ToString, noticeAFF.NotificationReason)
                                Case "status"
                                    ' "A" only when ProcessingStatus parses as the integer 50. Any
                                    ' other number, or text that does not parse, gives "T".
                                    Dim status As String = "T"
                                    Dim numStatus As Integer
                                    If Integer.TryParse(noticeAFF.ProcessingStatus, numStatus) Then
                                        If numStatus = 50 Then status = "A"
                                    End If
                                    subItem = New ctrlListViewExtended.SubItem(status, status)
                                Case "ntcID" : subItem = New ctrlListViewExtended.SubItem(noticeAFF.NoticeID.ToString, noticeAFF.NoticeID)
                            End Select

                            ' Reset for each column. A row colour takes precedence, and ColourCell
                            ' is consulted only when there is none. ColourCell always returns
                            ' Nothing, so such cells keep the default colour.
                            colVal = Nothing
                            If colour Is Nothing Then colVal = ColourCell(itemITU, itemSC, col.Name)
                            If colour IsNot Nothing Then
                                subItem.backColor = colour.Value
                            ElseIf colVal IsNot Nothing Then
                                subItem.backColor = colVal.Value
                            End If
                            If subItem IsNot Nothing Then lstSubItem.Add(subItem)
                        Next

                        Dim tmp As ListViewItem = (New ctrlListViewExtended.Item(Nothing, lstSubItem)).ToItem(lvData.Font)
                        ' Index holds the related index. It is later passed back with the Id.
                        ' No. column to request this row's home data.
                        tmp.Tag = New ItemCache(index)
                        lstItems.Add(tmp)
                    End If
                End If
            Next

        Next

        ' The list is cleared even when no rows were found. The split panels switch between the
        ' list and the "no data" label, with the refresh button hidden in the empty case.
        lvData.Items.Clear()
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
    ''' A negative value gives west and zero or above gives east: -30.5 becomes "30.5 W" and 0
    ''' becomes "0 E". A missing position is shown as "NGSO". The number uses current-culture
    ''' formatting.
    ''' </summary>
    Private Function OrbitalPosition(ByVal orbPos As Nullable(Of Single)) As String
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

    ''' <summary>
    ''' Browse and analysis are enabled only for a single selection. The analysis menu items follow
    ''' their modules' Available flags and are updated only in that case; otherwise they keep their
    ''' previous state under the disabled parent.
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
    ''' When both analyses are Completed: ITU and SC together give no colour and state B; ITU only
    ''' gives yellow and D; SC only gives red and A if it requires a comment, or blue and C if a
    ''' comment is optional; SC with neither gives no colour and leaves State alone. If either
    ''' analysis is not Completed, state B is applied. State moves only toward lower enum values, so
    ''' a later row that maps to a higher value does not raise it.
    ''' </summary>
    Private Function ColourRow(ByVal itemITU As _IFIC.NoticeLevelData.Item, ByVal itemSC As _IFIC.NoticeLevelData.Item) As Nullable(Of Drawing.Color)
        If analysisITU = _IFIC.ItemTag.enumprocessState.Completed AndAlso analysisSC = _IFIC.ItemTag.enumprocessState.Completed Then
            If itemITU IsNot Nothing AndAlso itemSC IsNot Nothing Then
                If State > _IFIC.tabState.B_SC_ITU Then State = _IFIC.tabState.B_SC_ITU
            ElseIf itemITU IsNot Nothing Then
                If State > _IFIC.tabState.D_notSC_ITU Then State = _IFIC.tabState.D_notSC_ITU
                Return frmIFICProcessing.COLOUR_YELLOW
            ElseIf itemSC IsNot Nothing Then
                If itemSC.RequireComment Then
                    If State > _IFIC.tabState.A_SC_notITU Then State = _IFIC.tabState.A_SC_notITU
                    Return frmIFICProcessing.COLOUR_RED
                ElseIf itemSC.OptionalComment Then
                    If State > _IFIC.tabState.C_SCoptional_notITU Then State = _IFIC.tabState.C_SCoptional_notITU
                    Return frmIFICProcessing.COLOUR_BLUE
                End If
            End If
        Else
            If State > _IFIC.tabState.B_SC_ITU Then State = _IFIC.tabState.B_SC_ITU
        End If

        Return Nothing
    End Function

    Private Function ColourCell(ByVal itemITU As _IFIC.NoticeLevelData.Item, ByVal itemSC As _IFIC.NoticeLevelData.Item, ByVal columnName As String) As Nullable(Of Drawing.Color)
        Return Nothing
    End Function

    ''' <summary>
    ''' The victim is the affected network, looked up from the row's Index and Id. No. The
    ''' interferer is always Data.iNotice. This returns True once the lookup has been made, even if
    ''' vNotice comes back Nothing. It leaves curItemCache alone.
    ''' </summary>
    Private Function RetrieveVictimInterfererData(ByRef vNotice As FilingData.NoticeData, ByRef iNotice As FilingData.NoticeData) As Boolean
        If lvData.SelectedItems.Count = 1 Then
            Dim lvItem As ListViewItem = lvData.SelectedItems(0)
            Dim intTmp As Integer
            ' Also returns False when the row's Id. No. text does not parse as an integer.
            If TypeOf lvItem.Tag Is ItemCache AndAlso
                    Integer.TryParse(lvItem.SubItems(7).Text, intTmp) Then
                If TypeOf lvItem.Tag Is ItemCache Then
                    Dim selCache As ItemCache = lvItem.Tag

                    iNotice = Data.iNotice
                    Dim homeDataArgs = New _IFIC.RequestHomeDataEventArgs(selCache.Index, New Integer?(intTmp), Nothing)
                    OnRequestHomeData(homeDataArgs)
                    vNotice = homeDataArgs.Notice
                    Return True
                End If
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' The Tag is replaced with a fresh cache that keeps only Index, so earlier results are
    ''' discarded and the rerun starts from empty frequency sets. DoEvents lets the loading view
    ''' paint before the async run begins.
    ''' </summary>
    Private Sub lvData_DoubleClick(sender As Object, e As EventArgs) Handles lvData.DoubleClick
        If lvData.SelectedItems.Count = 1 Then
            Dim lvItem As ListViewItem = lvData.SelectedItems(0)
            If TypeOf lvItem.Tag Is ItemCache Then
                Dim objCache As ItemCache = lvItem.Tag
                objCache = New ItemCache(objCache.Index)
                lvItem.Tag = objCache
                ctrlResult.ShowLoading()
                Application.DoEvents()
                ' This is an Async Sub, so the call returns at its first Await.
                PerformNetworkAnalysis(lvItem)
            Else
                ctrlResult.ShowNoData()
            End If
        Else
            ctrlResult.ShowNoItem()
        End If
    End Sub

    ''' <summary>
    ''' Any running analysis is cancelled first. PerformNetworkAnalysis also calls this directly
    ''' with Nothing arguments after storing results, to show the new cached data.
    ''' </summary>
    Private Sub lvData_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvData.SelectedIndexChanged
        CancelRunningProcesses()
        If lvData.SelectedItems.Count = 1 Then
            Dim lvItem As ListViewItem = lvData.SelectedItems(0)
            If TypeOf lvItem.Tag Is ItemCache Then
                Dim objCache As ItemCache = lvItem.Tag
                ' Only a finished analysis has data worth showing; unprocessed rows show the
                ' no-data view.
                If objCache.blnProcessed Then
                    ctrlResult.UpdateData(objCache.Data)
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
    ''' One handler for every tool and menu item: it dispatches on the sender's type first and then
    ''' on its Name.
    ''' </summary>
    Private Sub tool_Click(sender As Object, e As EventArgs) Handles toolExport.ButtonClick, toolExportText.Click, toolExportCSV.Click, mnuAnalysisPFD.Click, mnuAnalysisAP8.Click, mnuAnalysisCI.Click, toolBrowseData.Click
        If TypeOf sender Is ToolStripButton Then
            If CType(sender, ToolStripButton).Name = toolBrowseData.Name Then
                If lvData.SelectedItems.Count = 1 Then
                    Dim lvItem As ListViewItem = lvData.SelectedItems(0)
                    If TypeOf lvItem.Tag Is ItemCache Then
                        With CType(lvItem.Tag, ItemCache)
                            Dim tmpIndex As String = lvItem.SubItems(7).Text
                            Dim tmpSatNet As String = lvItem.SubItems(2).Text
                            ' CInt on the Id. No. text throws if the cell is not numeric; rows
                            ' built by DisplayData always hold NoticeID.ToString there.
                            OnBrowseToHomeData(New _IFIC.HomeDataEventArgs(tmpSatNet, CInt(tmpIndex), .Index))
                            Exit Sub
                        End With
                    End If
                End If
            End If
        ElseIf TypeOf sender Is ToolStripSplitButton Then
            If CType(sender, ToolStripSplitButton).Name = toolExport.Name Then
                ' Clicking the split button's main part behaves exactly like the text export item.
                tool_Click(toolExportText, Nothing)
            End If
        ElseIf TypeOf sender Is ToolStripMenuItem Then
            Select Case DirectCast(sender, ToolStripMenuItem).Name
                Case toolExportText.Name
                    ' The file opens afterwards only when the hosting form is a frmDock; otherwise
                    ' it is written silently.
                    Dim _fileInfo As IO.FileInfo = FileOperations.FileOperations.ConstructOutputFileName(Provision.ToString & " Affected Networks", "txt", True, Nothing)
                    Using writer As New IO.StreamWriter(_fileInfo.FullName)
                        writer.Write(lvData.ExportData(True, False, vbTab, True))
                    End Using

                    If TypeOf ParentForm Is frmDock Then OpenLink(ParentForm, _fileInfo.FullName)

                Case toolExportCSV.Name
                    Dim _fileInfo As IO.FileInfo = FileOperations.FileOperations.ConstructOutputFileName(Provision.ToString & " Affected Networks", "csv", True, Nothing)
                    Using writer As New IO.StreamWriter(_fileInfo.FullName)
                        ' The CSV separator follows the current culture, so a culture whose list
                        ' separator is ";" gets semicolon-separated output.
                        writer.Write(lvData.ExportData(True, False, CultureInfo.CurrentCulture.TextInfo.ListSeparator, True))
                    End Using

                    If TypeOf ParentForm Is frmDock Then OpenLink(ParentForm, _fileInfo.FullName)

                ' GenerateAnalysisForm may fill objData by reference, and it is passed on with the
                ' form. Nothing is shown when no form comes back, and vNotice is passed through
                ' even when the lookup returned Nothing.
                Case mnuAnalysisAP8.Name
                    Dim vNotice As FilingData.NoticeData = Nothing
                    Dim iNotice As FilingData.NoticeData = Nothing
                    If RetrieveVictimInterfererData(vNotice, iNotice) Then
                        Dim objData As Object = Nothing
                        Dim frm As frmDock = ctrlCoordinationRequirements.GenerateAnalysisForm(vNotice, iNotice, ctrlCoordinationRequirements.enumAnalysis.AP8, objData)
                        If frm IsNot Nothing Then OnShowForm(New _IFIC.ShowFormEventArgs(frm, objData))
                    End If

                Case mnuAnalysisCI.Name
                    Dim vNotice As FilingData.NoticeData = Nothing
                    Dim iNotice As FilingData.NoticeData = Nothing
                    If RetrieveVictimInterfererData(vNotice, iNotice) Then
                        Dim objData As Object = Nothing
                        Dim frm As frmDock = ctrlCoordinationRequirements.GenerateAnalysisForm(vNotice, iNotice, ctrlCoordinationRequirements.enumAnalysis.CI, objData)
                        If frm IsNot Nothing Then OnShowForm(New _IFIC.ShowFormEventArgs(frm, objData))
                    End If

                Case mnuAnalysisPFD.Name
                    Dim vNotice As FilingData.NoticeData = Nothing
                    Dim iNotice As FilingData.NoticeData = Nothing
                    If RetrieveVictimInterfererData(vNotice, iNotice) Then
                        Dim objData As Object = Nothing
                        Dim frm As frmDock = ctrlCoordinationRequirements.GenerateAnalysisForm(vNotice, iNotice, ctrlCoordinationRequirements.enumAnalysis.PFD, objData)
                        If frm IsNot Nothing Then OnShowForm(New _IFIC.ShowFormEventArgs(frm, objData))
                    End If

            End Select
        End If
    End Sub
#End Region

#Region "Perform Network Analysis"

    ''' <summary>
    ''' Progress reports stop updating the view once cancellation has been requested, so a cancelled
    ''' run cannot overwrite a newer panel.
    ''' </summary>
    Private Sub ProgressChanged(sender As Object, e As Coordination.ProgressEventArgs)
        If Not csCalculate.IsCancellationRequested Then
            ctrlResult.ShowProgress(e.intPercent, e.strMessage)
        End If
    End Sub

    ''' <summary>
    ''' Each service class in the event gets a dictionary entry keyed by its converter text, created
    ''' with empty uplink and downlink sets the first time. The event's frequencies are then unioned
    ''' into the set for the group's direction; any other direction is ignored. For example, two
    ''' uplink events for the same class with ranges A and B leave freqUp = A ∪ B.
    ''' </summary>
    Private Sub ap5_No9_11A(sender As Object, e As Coordination.Appendix5.GroupExResultEventArgs) Handles ap5.No9_12, ap5.No9_12A, ap5.No9_13
        With curItemCache
            For Each svc As FilingData.ServiceClassData.typClass In e.iServiceClasses
                Dim svcArr As String = ComponentModel.TypeDescriptor.GetConverter(GetType(FilingData.ServiceClassData.typClass)).ConvertToString(svc)
                If Not .Data.ContainsKey(svcArr) Then .Data.Add(svcArr, New ctrlFreqResultByCategory.FreqResultData(New Frequencies, New Frequencies))
                Dim fData As ctrlFreqResultByCategory.FreqResultData = .Data(svcArr)
                Select Case e.vGroup.Parent.Direction
                    Case FilingData.BeamData.typEmissionDirection.Uplink : fData.freqUp = fData.freqUp.Union(e.freq)
                    Case FilingData.BeamData.typEmissionDirection.Downlink : fData.freqDn = fData.freqDn.Union(e.freq)
                End Select
            Next
        End With
    End Sub
    ''' <summary>
    ''' These three handlers forward ap5 diagnostics unchanged to this control's own events.
    ''' </summary>
    Private Sub ap5_ErrorOccured(sender As Object, e As Coordination.InterfaceDataEventArgs) Handles ap5.ErrorOccurred
        OnErrorOccurred(e)
    End Sub
    Private Sub ap5_MessageOccured(sender As Object, e As Coordination.InterfaceDataEventArgs) Handles ap5.MessageOccurred
        OnMessageOccurred(e)
    End Sub
    Private Sub ap5_WarningOccured(sender As Object, e As Coordination.InterfaceDataEventArgs) Handles ap5.WarningOccurred
        OnWarningOccurred(e)
    End Sub

    ''' <summary>
    ''' When a run is already active, the row is queued and the active run is cancelled unless it is
    ''' for this same row; the Finally then starts the queued row. Victim data, interferer data and
    ''' the Appendix 5 run each go through Task.Run in that order with the same token, so a cancel
    ''' at any step skips the rest.
    ''' </summary>
    Private Async Sub PerformNetworkAnalysis(objItem As ListViewItem)
        If csCalculate IsNot Nothing Then
            objQueuePerformNetworkAnalysis = objItem
            If objItem IsNot objPerformNetworkAnalysis Then csCalculate.Cancel()
            Exit Sub
        End If

        objQueuePerformNetworkAnalysis = Nothing
        objPerformNetworkAnalysis = objItem

        Dim objProgress As New Progress(Of Coordination.ProgressEventArgs)
        ' Progress is created here on the UI thread, so ProgressChanged is raised back on the
        ' thread that owns ctrlResult.
        AddHandler objProgress.ProgressChanged, AddressOf ProgressChanged

        csCalculate = New Threading.CancellationTokenSource
        ctrlResult.ShowLoading(csCalculate)

        Try
            Dim j As Integer
            If Integer.TryParse(objItem.SubItems(7).Text, j) Then
                If TypeOf objItem.Tag Is ItemCache Then
                    ' From here the ap5 handlers add results into this row's own cache object
                    ' until the clone is stored.
                    curItemCache = DirectCast(objItem.Tag, ItemCache)
                    Dim iNotice As FilingData.NoticeData = Data.iNotice
                    Dim homeDataArgs = New _IFIC.RequestHomeDataEventArgs(curItemCache.Index, New Integer?(j), Nothing)
                    OnRequestHomeData(homeDataArgs)
                    Dim vNotice As FilingData.NoticeData = homeDataArgs.Notice

                    ' If either notice is missing, no analysis runs and the row stays unprocessed.
                    If vNotice IsNot Nothing AndAlso iNotice IsNot Nothing Then
                        ctrlResult.ShowProgress(0, "Retrieving data for " & vNotice.ToString)
                        Await Task.Run(
                        Function() vNotice.PopulateAppendix5Data(Nothing, csCalculate.Token)
                    )

                        ctrlResult.ShowProgress(0, "Retrieving data for " & iNotice.ToString)
                        Await Task.Run(
                        Function() iNotice.PopulateAppendix5Data(Nothing, csCalculate.Token)
                    )

                        ctrlResult.ShowProgress(0, "Performing Appendix 5 Analysis (" & iNotice.ToString & " vs. " & vNotice.ToString & ")")
                        Await Task.Run(
                        Function() ap5.Run(New Coordination.Data.cNoticeData(vNotice), New Coordination.Data.cNoticeData(iNotice), objProgress, csCalculate.Token)
                    )

                        curItemCache.blnProcessed = True
                        ' The row keeps a separate copy because curItemCache is cleared next and
                        ' the next run points it at another row.
                        objItem.Tag = curItemCache.Clone

                        curItemCache = Nothing
                        lvData_SelectedIndexChanged(Nothing, Nothing)
                    End If
                End If
            End If
        Catch ex As OperationCanceledException
            ' The view is reset only if the cancelled row is still the sole selection, so a newly
            ' selected row's display is left alone.
            If lvData.SelectedItems.Count = 1 AndAlso lvData.SelectedItems(0) Is objItem Then
                ctrlResult.ShowNoData()
            End If
        Finally
            ' Cleanup runs on success, cancellation and failure alike, which clears the busy flag
            ' before any queued row is started.
            RemoveHandler objProgress.ProgressChanged, AddressOf ProgressChanged
            If csCalculate IsNot Nothing Then
                csCalculate.Dispose()
                csCalculate = Nothing
            End If
            ' With csCalculate now Nothing, this call starts the queued row at once instead of
            ' queuing it again.
            If objQueuePerformNetworkAnalysis IsNot Nothing Then
                PerformNetworkAnalysis(objQueuePerformNetworkAnalysis)
            End If
        End Try
    End Sub

#End Region
End Class
