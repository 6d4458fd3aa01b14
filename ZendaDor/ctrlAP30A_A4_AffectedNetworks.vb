' Lists the networks affected by one filing, colours the rows and cells where two analyses (ITU
' and SC results for one provision) disagree, and runs an Appendix 30A Annex 4 calculation on a
' chosen row. Initialize must be called first: it stores the item tag, takes each analysis's
' process state and provision data, then builds the columns and fills the list. Row indexes and
' home notices come from the host through RequestIndexData and RequestHomeData, whose handlers
' fill in the event arguments. A double-click starts PerformNetworkAnalysis, which does its work
' on background tasks under one CancellationTokenSource and keeps at most one row waiting in a
' queue. The calculation event handlers gather results into the row's ItemCache, and the selection
' handler then shows the cached result in ctrlResult.
Imports System.Threading
Public Class ctrlAP30A_A4_AffectedNetworks
    Inherits UserControl
    Implements IFIC_Processing.CoordinationRequirements

#Region "Private Variables"
    ''' <summary>
    ''' Fixed to the AFF_SN provision. Initialize uses it to pick this provision's data out of each
    ''' notice, and the export actions use its text in the output file name.
    ''' </summary>
    Public Provision As Coordination.Space_Coordination_Provision = New Coordination.Space_Coordination_Provision(Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.AFF_SN)
    Public Property Admin As String Implements IFIC_Processing.CoordinationRequirements.Admin
    Public Property NetworkOrganisation As String Implements IFIC_Processing.CoordinationRequirements.NetworkOrganisation
    Public Data As IFIC_Processing.ItemTag
    ''' <summary>
    ''' Starts at E_NoData. During DisplayData, ColourRow only ever lowers it, so after a refresh it
    ''' holds the lowest category that any row reached. Every assignment goes through the State
    ''' property, so each one raises StateChanged.
    ''' </summary>
    Private _state As IFIC_Processing.tabState = IFIC_Processing.tabState.E_NoData
    ''' <summary>
    ''' Both analysis states are copied from Data in Initialize. ColourRow and ColourCell give
    ''' colours only when both are Completed.
    ''' </summary>
    Private analysisITU As IFIC_Processing.ItemTag.enumprocessState = IFIC_Processing.ItemTag.enumprocessState.NotPerformed 'the state of the ITU to ITU analysis
    Private analysisSC As IFIC_Processing.ItemTag.enumprocessState = IFIC_Processing.ItemTag.enumprocessState.NotPerformed 'the state of the SC to ITU analysis
    ''' <summary>
    ''' Either of these stays Nothing when the notice holds no data for Provision. DisplayData then
    ''' treats that side as an empty notice list, and no row item is found on that side.
    ''' </summary>
    Private dataSC As IFIC_Processing.NoticeLevelData = Nothing
    Private dataITU As IFIC_Processing.NoticeLevelData = Nothing
    ''' <summary>
    ''' Declared WithEvents so that the PerformedCalculation and message handlers below receive its
    ''' events during Run. The constructor sets UsePriority before any run.
    ''' </summary>
    Private WithEvents ap30a_a4 As New Coordination.Appendix30A_Annex4
    ''' <summary>
    ''' Set to the tag of the row being analysed before Run, and read by the calculation handlers.
    ''' RetrieveVictimInterfererData does not assign it.
    ''' </summary>
    Private curItemCache As ItemCache

#End Region

#Region "Manage State"
    ''' <summary>
    ''' The setter raises StateChanged on every assignment, even when the value does not change.
    ''' ColourRow only assigns when the new value is lower, which limits how often the event is
    ''' raised.
    ''' </summary>
    Public Property State() As IFIC_Processing.tabState Implements IFIC_Processing.CoordinationRequirements.State
        Get
            Return _state
        End Get
        Set(ByVal value As IFIC_Processing.tabState)
            _state = value
            OnStateChanged(New IFIC_Processing.StateChangedEventArgs(value))
        End Set
    End Property

#End Region

#Region "Manage Background Processing"
    'Here are the variables and methods that will enable 
    'cancellation. 
    Private csCalculate As CancellationTokenSource = Nothing

#End Region

#Region "Cache for currently selected item"
    ''' <summary>
    ''' Stored in each list row's Tag. Index is the home filing index that is passed back through
    ''' RequestHomeData. blnProcessed becomes True only in the copy stored after a completed
    ''' analysis. Data holds the worst result and the overlapping uplink and downlink frequencies.
    ''' </summary>
    <Serializable()> Private Class ItemCache
        Public Data As ctrlAppendix30A_Annex4Result.Appendix30AResultData
        Public Index As Integer = -1
        Public blnProcessed As Boolean = False

        Public Sub New()
        End Sub

        Public Sub New(ByVal intIndex As Integer)
            Index = intIndex
        End Sub

        ''' <summary>
        ''' Makes the copy that PerformNetworkAnalysis stores back into the row's Tag once a run
        ''' completes. Data is copied through its own Clone, and a Nothing Data stays Nothing.
        ''' </summary>
        Public Function Clone() As ItemCache
            Return New ItemCache With {.Data = If(Data Is Nothing, Nothing, Data.Clone), .Index = Index, .blnProcessed = blnProcessed}
        End Function
    End Class

#End Region

#Region "IFIC_Processing.Events"
    'typical event arguments passed back to IFIM document
    Public Event BrowseToHomeData As EventHandler(Of IFIC_Processing.HomeDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.BrowseToHomeData
    Public Event BrowseToInterfererData As EventHandler(Of IFIC_Processing.InterfererDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.BrowseToInterfererData
    Public Event RequestAllHomeData As EventHandler(Of IFIC_Processing.RequestAllHomeDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.RequestAllHomeData
    Public Event RequestHomeData As EventHandler(Of IFIC_Processing.RequestHomeDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.RequestHomeData
    Public Event RequestIndexData As EventHandler(Of IFIC_Processing.RequestIndexDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.RequestIndexData
    Public Event ShowForm As EventHandler(Of IFIC_Processing.ShowFormEventArgs) Implements IFIC_Processing.CoordinationRequirements.ShowForm
    Public Event StateChanged As EventHandler(Of IFIC_Processing.StateChangedEventArgs) Implements IFIC_Processing.CoordinationRequirements.StateChanged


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
#End Region

#Region "Coordination.Events"
    'typical event arguments passed back to IFIM document

    Public Event ErrorOccurred As EventHandler(Of Coordination.InterfaceDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.ErrorOccurred
    Public Event WarningOccurred As EventHandler(Of Coordination.InterfaceDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.WarningOccurred
    Public Event MessageOccurred As EventHandler(Of Coordination.InterfaceDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.MessageOccurred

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

#Region "Constructors"
    ''' <summary>
    ''' The priority setting on the calculation object is made once here, so it applies to every
    ''' analysis this control runs.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ap30a_a4.UsePriority = True

        toolExportText.Image = FileOperations.FileOperations.ImageTXT
        toolExportCSV.Image = FileOperations.FileOperations.ImageCSV
    End Sub

#End Region

#Region "Initialisation"
    ''' <summary>
    ''' The order matters. The process states and dataITU/dataSC must be set before DisplayData,
    ''' because DisplayData and the colouring functions read them. Data must not be Nothing, since
    ''' its members are read right away.
    ''' </summary>
    Public Sub Initialize(ByVal _Admin As String, ByVal _NetworkOrganisation As String, ByVal _data As IFIC_Processing.ItemTag)
        Me.Admin = _Admin
        Me.NetworkOrganisation = _NetworkOrganisation
        Me.Data = _data

        analysisITU = Data.processStateITU
        analysisSC = Data.processStateSC

        dataITU = IFIC_Processing.NoticeLevelData.FindDataByProvision(Provision, Data.noticeITU)
        dataSC = IFIC_Processing.NoticeLevelData.FindDataByProvision(Provision, Data.noticeSC)

        InitializeColumns()
        ctrlResult.ShowNoItem()
        DisplayData()
        UpdateButtons()
    End Sub
#End Region

#Region "Cancel running processes"
    ''' <summary>
    ''' Only signals the token. The running PerformNetworkAnalysis sees the
    ''' OperationCanceledException, and its Finally block disposes the source and starts any queued
    ''' row.
    ''' </summary>
    Public Sub CancelRunningProcesses()
        If Not csCalculate Is Nothing Then
            csCalculate.Cancel()
        End If
    End Sub

#End Region

#Region "Initialise Form"
    ''' <summary>
    ''' The headers are built in a collection owned by a throwaway ListView, then cloned into lvData
    ''' with centred text. Name is set on each clone because DisplayData and ColourCell pick columns
    ''' by Name. Other code reads SubItems(2) as the network name and SubItems(7) as the Id. No., so
    ''' this column order must be kept.
    ''' </summary>
    Private Sub InitializeColumns()
        Dim result As New System.Windows.Forms.ListView.ColumnHeaderCollection(New System.Windows.Forms.ListView)
        result.Add("adm", "Admin", 60)
        result.Add("netOrg", "Sat. Org.", 60)
        result.Add("netName", "Sat. Network.", 130)
        result.Add("orbPos", "Orb. Long.", 65)
        result.Add("orbSep", "Orb. Sep.", 65)
        result.Add("ntfRsn", "Ntf. Rsn.", 60)
        result.Add("status", "A/T", 40)
        result.Add("ntcID", "Id. No.", 75)
        result.Add("C", "C", 60)
        result.Add("R", "R", 60)

        lvData.Columns.Clear()

        For Each item As ColumnHeader In result
            Dim clone As ColumnHeader = CType(item.Clone, ColumnHeader)
            clone.Name = item.Name
            clone.TextAlign = HorizontalAlignment.Center
            lvData.Columns.Add(clone)
        Next

    End Sub
    ''' <summary>
    ''' Rebuilds every row. For each notice ID found by either analysis, the host supplies the home
    ''' filing indexes. One row is added for each index where at least one analysis has an item and
    ''' the host returns a notice. Rows are added in one batch, and the split container then shows
    ''' either the list or a "no data" message.
    ''' </summary>
    Private Sub DisplayData()
        Dim result As New List(Of ListViewItem)
        Dim itemsITU As New List(Of Integer)
        If Not dataITU Is Nothing Then itemsITU = dataITU.RetrieveNoticeList
        Dim itemsSC As New List(Of Integer)
        If Not dataSC Is Nothing Then itemsSC = dataSC.RetrieveNoticeList
        ' Union removes duplicates, and the result is sorted. For example, ITU notices {5, 3} and
        ' SC notices {3, 9} give [3, 5, 9].
        Dim items As List(Of Integer) = itemsITU.Union(itemsSC).ToList
        items.Sort()

        Dim noticeIDs As New HashSet(Of Integer)

        If Not items Is Nothing Then
            For Each itemID As Integer In items
                noticeIDs.Add(itemID)
            Next
        End If

        For Each noticeID As Integer In noticeIDs
            ' The arguments start with an empty index list. The indexes used afterwards are
            ' whatever the handler leaves in lstIndex, so with no handler this notice adds no
            ' rows.
            Dim e As New IFIC_Processing.RequestIndexDataEventArgs(noticeID, New List(Of Integer))
            OnRequestIndexData(e)
            Dim indexes As List(Of Integer) = e.lstIndex
            Dim itemITU As IFIC_Processing.NoticeLevelData.Item = Nothing
            ' The ITU item is looked up by notice ID alone, so the same ITU item applies to every
            ' index of that notice. The SC item below is looked up by index and notice ID
            ' together.
            If Not dataITU Is Nothing Then itemITU = dataITU.FindItem(noticeID)

            For Each index As Integer In indexes
                Dim itemSC As IFIC_Processing.NoticeLevelData.Item = Nothing
                If Not dataSC Is Nothing Then itemSC = dataSC.FindItem(index, noticeID)

                ' A row is skipped only when neither analysis has an item for this index and
                ' notice.
                If Not (itemITU Is Nothing AndAlso itemSC Is Nothing) Then
                    Dim eHomeData As New IFIC_Processing.RequestHomeDataEventArgs(index, noticeID, Nothing)
                    OnRequestHomeData(eHomeData)
                    Dim vNotice As FilingData.NoticeData = eHomeData.Notice
                    If Not vNotice Is Nothing Then
                        Dim subItems As New List(Of ctrlListViewExtended.SubItem)

                        ' Besides returning the row colour, ColourRow may lower State. It is
                        ' called once per row that gets this far.
                        Dim backColour As Nullable(Of Color) = ColourRow(itemITU, itemSC)

                        ' The R column shows "R" when either analysis flags this row as Receiving.
                        Dim blnReceiving As Boolean = (Not itemITU Is Nothing AndAlso itemITU.code.HasFlag(IFIC_Processing.NoticeLevelData.Item.flagsCode.Receiving)) OrElse (Not itemSC Is Nothing AndAlso itemSC.code.HasFlag(IFIC_Processing.NoticeLevelData.Item.flagsCode.Receiving))
                        For Each col As ColumnHeader In lvData.Columns
                            Dim dataItem As ctrlListViewExtended.SubItem = Nothing
                            Select Case col.Name
                                Case "adm"
                                    dataItem = New ctrlListViewExtended.SubItem(vNotice.Admin, vNotice.Admin)
                                Case "netOrg"
                                    dataItem = New ctrlListViewExtended.SubItem(vNotice.NetworkOrganisation, vNotice.NetworkOrganisation)
                                Case "netName"
                                    dataItem = New ctrlListViewExtended.SubItem(vNotice.SatelliteNetworkName, vNotice.SatelliteNetworkName)
                                Case "orbPos"
                                    dataItem = New ctrlListViewExtended.SubItem(OrbitalPosition(vNotice.OrbitalPosition), vNotice.OrbitalPosition)
                                Case "orbSep"
                                    ' The separation is shown as "-" when either the affected
                                    ' notice or the item's own notice has no orbital position.
                                    If vNotice.OrbitalPosition Is Nothing OrElse Data.iNotice.OrbitalPosition Is Nothing Then
                                        dataItem = New ctrlListViewExtended.SubItem("-", "-")
                                    Else
                                        Dim res As Single = FilingData.GeoData.OrbitalSeparation(vNotice.OrbitalPosition.Value, Data.iNotice.OrbitalPosition.Value)
                                        dataItem = New ctrlListViewExtended.SubItem(res.ToString, res)
                                    End If
                                Case "ntfRsn"
                                    dataItem = New ctrlListViewExtended.SubItem(vNotice.NotificationReason.ToString, vNotice.NotificationReason)
                                Case "status"
                                    Dim itemData As String = "T"
                                    Dim cat As Integer
                                    ' The status is "A" only when ProcessingStatus parses as the
                                    ' integer 50. Any other number or any non-numeric text gives
                                    ' "T".
                                    If Integer.TryParse(vNotice.ProcessingStatus, cat) AndAlso cat = 50 Then
                                        itemData = "A"
                                    End If
                                    dataItem = New ctrlListViewExtended.SubItem(itemData, itemData)
                                Case "ntcID"
                                    dataItem = New ctrlListViewExtended.SubItem(vNotice.NoticeID.ToString, vNotice.NoticeID)
                                Case "C"
                                    ' The C column never shows text. Its meaning is carried only
                                    ' by the colour that ColourCell gives.
                                    dataItem = New ctrlListViewExtended.SubItem("", "")
                                Case "R"
                                    If blnReceiving Then
                                        dataItem = New ctrlListViewExtended.SubItem("R", "R")
                                    Else
                                        dataItem = New ctrlListViewExtended.SubItem("", "")
                                    End If
                            End Select

                            ' Cell colours are worked out only when the row has no colour of its
                            ' own, so a row colour always overrides a cell colour.
                            Dim specificBackColour As Nullable(Of Color) = Nothing
                            If backColour Is Nothing Then
                                specificBackColour = ColourCell(itemITU, itemSC, col.Name)
                            End If

                            If Not backColour Is Nothing Then
                                dataItem.backColor = backColour.Value
                            ElseIf Not specificBackColour Is Nothing Then
                                dataItem.backColor = specificBackColour.Value
                            End If

                            If Not dataItem Is Nothing Then
                                subItems.Add(dataItem)
                            End If
                        Next

                        ' The sub items are taken in column order. The new Tag holds only the
                        ' filing index, with no result yet and blnProcessed False.
                        Dim item As ListViewItem = New ctrlListViewExtended.Item(Nothing, subItems).ToItem(lvData.Font)
                        item.Tag = New ItemCache(index)
                        result.Add(item)
                    End If
                End If
            Next
        Next

        lvData.Items.Clear()
        ' With rows present, the list panel is shown and the message panel is hidden. With none,
        ' the message is shown and the refresh button is hidden.
        If result.Count > 0 Then
            lvData.BeginUpdate()
            lvData.Items.AddRange(result.ToArray)
            lvData.EndUpdate()

            'show splitCompatibility.Panel2
            'hide splitCompatibility.Panel1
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
    ''' Negative values are west and others are east, with the sign dropped. For example, -30.5
    ''' gives "30.5 W", 19.2 gives "19.2 E" and 0 gives "0 E". A missing position gives "NGSO". The
    ''' number is formatted with the current culture.
    ''' </summary>
    Private Function OrbitalPosition(ByVal orbPos As Nullable(Of Single)) As String
        If Not orbPos Is Nothing Then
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
    ''' Browsing and analysis need exactly one selected row. The three analysis menu items are
    ''' enabled only when their module is available. With any other selection the parent analysis
    ''' button is disabled, which blocks those items.
    ''' </summary>
    Private Sub UpdateButtons()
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
    ''' Applies only when both analyses are Completed. If both items exist, there is no colour and
    ''' State is lowered to B_SC_ITU. If only the ITU item exists, the row is yellow and State is
    ''' lowered to D_notSC_ITU. If only the SC item exists, a required comment gives red and
    ''' A_SC_notITU, an optional comment gives blue and C_SCoptional_notITU, and neither gives no
    ''' colour and no state change. When either analysis is not Completed, State is lowered to
    ''' B_SC_ITU and the row gets no colour.
    ''' </summary>
    Private Function ColourRow(ByVal itemITU As IFIC_Processing.NoticeLevelData.Item, ByVal itemSC As IFIC_Processing.NoticeLevelData.Item) As Nullable(Of Color)
        'if both are missing data, return nothing

        'only return colour if both analysis processes are completed
        If analysisITU = IFIC_Processing.ItemTag.enumprocessState.Completed AndAlso
            analysisSC = IFIC_Processing.ItemTag.enumprocessState.Completed Then
            If Not itemITU Is Nothing AndAlso Not itemSC Is Nothing Then
                If State > IFIC_Processing.tabState.B_SC_ITU Then State = IFIC_Processing.tabState.B_SC_ITU
            ElseIf Not itemITU Is Nothing Then
                'if just itemITU, set state D_notSC_ITU if less
                If State > IFIC_Processing.tabState.D_notSC_ITU Then State = IFIC_Processing.tabState.D_notSC_ITU
                Return frmIFICProcessing.COLOUR_YELLOW
            ElseIf Not itemSC Is Nothing Then
                If itemSC.RequireComment Then
                    If State > IFIC_Processing.tabState.A_SC_notITU Then State = IFIC_Processing.tabState.A_SC_notITU
                    Return frmIFICProcessing.COLOUR_RED
                ElseIf itemSC.OptionalComment Then
                    If State > IFIC_Processing.tabState.C_SCoptional_notITU Then State = IFIC_Processing.tabState.C_SCoptional_notITU
                    Return frmIFICProcessing.COLOUR_BLUE
                End If
            End If
        Else
            If State > IFIC_Processing.tabState.B_SC_ITU Then State = IFIC_Processing.tabState.B_SC_ITU
        End If

        Return Nothing
    End Function
    ''' <summary>
    ''' Colours only the C and R cells, and only when both analyses are Completed. For each flag
    ''' (Causing for C, Receiving for R), the cell is yellow when only the ITU item has the flag and
    ''' red when only the SC item has it. It gets no colour when both or neither have it, and a
    ''' missing item counts as not flagged.
    ''' </summary>
    Private Function ColourCell(ByVal itemITU As IFIC_Processing.NoticeLevelData.Item, ByVal itemSC As IFIC_Processing.NoticeLevelData.Item, ByVal columnName As String) As Nullable(Of Color)
        If analysisITU = IFIC_Processing.ItemTag.enumprocessState.Completed AndAlso
            analysisSC = IFIC_Processing.ItemTag.enumprocessState.Completed Then
            Select Case columnName
                Case "C"
                    'yellow/red if there is a single discrepancy. no colour if both are 
                    'set. no colour if both missing
                    Dim blnCausingITU As Boolean = Not itemITU Is Nothing AndAlso itemITU.code.HasFlag(IFIC_Processing.NoticeLevelData.Item.flagsCode.Causing)
                    Dim blnCausingSC As Boolean = Not itemSC Is Nothing AndAlso itemSC.code.HasFlag(IFIC_Processing.NoticeLevelData.Item.flagsCode.Causing)
                    If blnCausingITU Then
                        If blnCausingSC Then
                            'no colour
                            Return Nothing
                        Else
                            'yellow
                            Return frmIFICProcessing.COLOUR_YELLOW
                        End If
                    Else
                        If blnCausingSC Then
                            'red
                            Return frmIFICProcessing.COLOUR_RED
                        Else
                            'no colour
                            Return Nothing
                        End If
                    End If
                Case "R"
                    Dim blnReceivingITU As Boolean = Not itemITU Is Nothing AndAlso itemITU.code.HasFlag(IFIC_Processing.NoticeLevelData.Item.flagsCode.Receiving)
                    Dim blnReceivingSC As Boolean = Not itemSC Is Nothing AndAlso itemSC.code.HasFlag(IFIC_Processing.NoticeLevelData.Item.flagsCode.Receiving)

                    ' Both flags set means the two analyses agree, so there is no colour. Neither
                    ' flag set also ends at the final Return Nothing.
                    If Not (blnReceivingITU AndAlso blnReceivingSC) Then
                        If blnReceivingITU Then
                            'yellow
                            Return frmIFICProcessing.COLOUR_YELLOW
                        ElseIf blnReceivingSC Then
                            'red
                            Return frmIFICProcessing.COLOUR_RED
                        End If
                    End If
            End Select

        End If

        Return Nothing
    End Function
    ''' <summary>
    ''' Returns False unless exactly one row is selected, its Tag is an ItemCache and its Id. No.
    ''' column parses as an integer. On success, iNotice is the item's own notice and vNotice is
    ''' whatever the host's RequestHomeData handler supplies. vNotice can still be Nothing when this
    ''' returns True.
    ''' </summary>
    Private Function RetrieveVictimInterfererData(ByRef vNotice As FilingData.NoticeData, ByRef iNotice As FilingData.NoticeData) As Boolean
        If lvData.SelectedItems.Count = 1 Then
            Dim item As ListViewItem = lvData.SelectedItems(0)
            Dim ntcID As Integer
            If TypeOf (item.Tag) Is ItemCache AndAlso
                Integer.TryParse(item.SubItems(7).Text, ntcID) AndAlso
                TypeOf (item.Tag) Is ItemCache Then
                Dim selCache As ItemCache = CType(item.Tag, ItemCache)

                iNotice = Data.iNotice

                Dim e As New IFIC_Processing.RequestHomeDataEventArgs(selCache.Index, ntcID, Nothing)
                OnRequestHomeData(e)
                vNotice = e.Notice
                Return True
            End If
        End If
        Return False
    End Function

#End Region

#Region "Control Events"

    ''' <summary>
    ''' Replaces the Tag with a fresh ItemCache that keeps only the index. Earlier results are
    ''' dropped because the calculation handlers replace the stored result only with a larger
    ''' DeltaToverT. Without this, a rerun would be compared against old data.
    ''' </summary>
    Private Sub lvData_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvData.DoubleClick
        If lvData.SelectedItems.Count = 1 Then
            Dim item As ListViewItem = lvData.SelectedItems(0)
            If TypeOf (item.Tag) Is ItemCache Then
                Dim cachedData As ItemCache = CType(item.Tag, ItemCache)
                cachedData = New ItemCache(cachedData.Index)
                item.Tag = cachedData
                ctrlResult.ShowLoading()

                'force a refresh so that the results can be displayed immediately
                Application.DoEvents()
                PerformNetworkAnalysis(item)
            Else
                ctrlResult.ShowNoData()
            End If
        Else
            ctrlResult.ShowNoItem()
        End If

    End Sub
    ''' <summary>
    ''' Every change of selection cancels a running analysis. No row is queued here, so the
    ''' cancelled row's result is lost until it is double-clicked again. PerformNetworkAnalysis also
    ''' calls this with Nothing arguments to show a finished result.
    ''' </summary>
    Private Sub lvData_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvData.SelectedIndexChanged
        CancelRunningProcesses()

        'write new data
        If lvData.SelectedItems.Count = 1 Then
            Dim item As ListViewItem = lvData.SelectedItems(0)
            If TypeOf (item.Tag) Is ItemCache Then
                Dim cachedData As ItemCache = CType(item.Tag, ItemCache)
                ' Only a Tag stored after a completed run has blnProcessed True. A fresh or
                ' cancelled row shows the no-data view.
                If cachedData.blnProcessed Then
                    ctrlResult.UpdateData(cachedData.Data)
                    lvData.Focus()
                Else
                    'data not processed yet
                    ctrlResult.ShowNoData()
                End If
            Else
                'no item Tag. should never happen
                ctrlResult.ShowNoData()
            End If
        Else
            'no single item selected
            ctrlResult.ShowNoItem()
        End If

        UpdateButtons()
    End Sub

    ''' <summary>
    ''' One handler serves several tool items and dispatches on the sender's type and Name. A click
    ''' on the split button's main part calls this again with toolExportText, so the default export
    ''' is text. Browsing reads the network name and Id. No. from fixed column positions.
    ''' </summary>
    Private Sub tool_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles toolBrowseData.Click, toolExport.ButtonClick, toolExportText.Click, toolExportCSV.Click, mnuAnalysisCI.Click, mnuAnalysisAP8.Click, mnuAnalysisPFD.Click
        If TypeOf (sender) Is ToolStripButton Then
            Select Case CType(sender, ToolStripButton).Name
                Case toolBrowseData.Name
                    'browse to the home data
                    If lvData.SelectedItems.Count = 1 Then
                        Dim item As ListViewItem = lvData.SelectedItems(0)
                        If TypeOf (item.Tag) Is ItemCache Then
                            Dim cachedData As ItemCache = CType(item.Tag, ItemCache)
                            Dim nID As String = item.SubItems(7).Text
                            Dim sn As String = item.SubItems(2).Text
                            OnBrowseToHomeData(New IFIC_Processing.HomeDataEventArgs(sn, CInt(nID), cachedData.Index))
                        End If
                    End If
            End Select

        ElseIf TypeOf (sender) Is ToolStripSplitButton Then
            Select Case CType(sender, ToolStripSplitButton).Name
                Case toolExport.Name
                    'default action - perform text export
                    tool_Click(toolExportText, Nothing)
            End Select
        ElseIf TypeOf (sender) Is ToolStripMenuItem Then
            Select Case CType(sender, ToolStripMenuItem).Name
                Case toolExportText.Name
                    'export to text
                    Dim file As IO.FileInfo = FileOperations.FileOperations.ConstructOutputFileName(Provision.ToString & " Affected Networks", "txt", True, Nothing)
                    Using fs As System.IO.StreamWriter = New System.IO.StreamWriter(file.FullName)
                        fs.Write(lvData.ExportData(True, False, vbTab, True))
                    End Using
                    ' The exported file is opened only when the control sits in a frmDock.
                    ' Otherwise it is just written.
                    If TypeOf (Me.ParentForm) Is frmDock Then
                        Main.OpenLink(CType(Me.ParentForm, frmDock), file.FullName)
                    End If

                Case toolExportCSV.Name
                    'export to csv
                    Dim file As IO.FileInfo = FileOperations.FileOperations.ConstructOutputFileName(Provision.ToString & " Affected Networks", "csv", True, Nothing)
                    Using fs As System.IO.StreamWriter = New System.IO.StreamWriter(file.FullName)
                        ' Uses the current culture's list separator, for example "," or ";", so
                        ' the CSV matches local spreadsheet settings.
                        fs.Write(lvData.ExportData(True, False, Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator, True))
                    End Using
                    If TypeOf (Me.ParentForm) Is frmDock Then
                        Main.OpenLink(CType(Me.ParentForm, frmDock), file.FullName)
                    End If

                Case mnuAnalysisAP8.Name
                    'retrieve current selected item
                    Dim vData As FilingData.NoticeData = Nothing
                    Dim iData As FilingData.NoticeData = Nothing
                    ' The three analysis menu items follow the same steps and differ only in the
                    ' enumAnalysis value. A form is shown only if GenerateAnalysisForm returns
                    ' one, and dockData is passed along with it.
                    If RetrieveVictimInterfererData(vData, iData) Then
                        Dim dockData As Object = Nothing
                        Dim form As frmDock = ctrlCoordinationRequirements.GenerateAnalysisForm(vData, iData, ctrlCoordinationRequirements.enumAnalysis.AP8, dockData)
                        If Not form Is Nothing Then
                            OnShowForm(New IFIC_Processing.ShowFormEventArgs(form, dockData))
                        End If
                    End If
                Case mnuAnalysisCI.Name
                    'retrieve current selected item
                    Dim vData As FilingData.NoticeData = Nothing
                    Dim iData As FilingData.NoticeData = Nothing
                    If RetrieveVictimInterfererData(vData, iData) Then
                        Dim dockData As Object = Nothing
                        Dim form As frmDock = ctrlCoordinationRequirements.GenerateAnalysisForm(vData, iData, ctrlCoordinationRequirements.enumAnalysis.CI, dockData)
                        If Not form Is Nothing Then
                            OnShowForm(New IFIC_Processing.ShowFormEventArgs(form, dockData))
                        End If
                    End If
                Case mnuAnalysisPFD.Name
                    'retrieve current selected item
                    Dim vData As FilingData.NoticeData = Nothing
                    Dim iData As FilingData.NoticeData = Nothing
                    If RetrieveVictimInterfererData(vData, iData) Then
                        Dim dockData As Object = Nothing
                        Dim form As frmDock = ctrlCoordinationRequirements.GenerateAnalysisForm(vData, iData, ctrlCoordinationRequirements.enumAnalysis.PFD, dockData)
                        If Not form Is Nothing Then
                            OnShowForm(New IFIC_Processing.ShowFormEventArgs(form, dockData))
                        End If
                    End If
            End Select

        End If
    End Sub

    ''' <summary>
    ''' Forwards forms that the result view asks to show, so the host handles them the same way as
    ''' forms opened from this control.
    ''' </summary>
    Private Sub ctrlResult_ShowForm(ByVal sender As Object, ByVal e As IFIC_Processing.ShowFormEventArgs) Handles ctrlResult.ShowForm
        OnShowForm(e)
    End Sub

#End Region

#Region "Perform compatibility analysis"

    ''' <summary>
    ''' objQueuePerformNetworkAnalysis holds at most one row waiting to run, and a newer request
    ''' replaces an older one. objPerformNetworkAnalysis is the row whose run is in progress.
    ''' </summary>
    Private objQueuePerformNetworkAnalysis As ListViewItem = Nothing
    Private objPerformNetworkAnalysis As ListViewItem = Nothing
    ''' <summary>
    ''' Called for each result produced during Run. curItemCache keeps the result with the largest
    ''' DeltaToverT. For example, results of 3, 7 and 5 keep 7. The victim/interferer frequency
    ''' overlap of every result is added to the uplink or downlink set by the victim beam's
    ''' direction, whether or not that result became the stored one. Any other direction adds
    ''' nothing.
    ''' </summary>
    Private Sub ap30a_a4_PerformedCalculation_CaseI_Downlink(sender As Object, e As Coordination.Appendix30A_Annex4.AP8ResultEventArgs) Handles ap30a_a4.PerformedCalculation_CaseI_Downlink
        If TypeOf e.Result Is Coordination.Appendix8.ResultCaseI_Downlink Then
            'station-in-the-network
            Dim result As Coordination.Appendix8.ResultCaseI_Downlink = CType(e.Result, Coordination.Appendix8.ResultCaseI_Downlink)

            With curItemCache
                If (.Data Is Nothing) OrElse (.Data.result.DeltaToverT < result.DeltaToverT) Then
                    If .Data Is Nothing Then
                        .Data = New ctrlAppendix30A_Annex4Result.Appendix30AResultData(New Frequencies, New Frequencies, result)
                    Else
                        .Data.result = result
                    End If
                End If

                Select Case result.vES.Parent.Parent.Direction
                    Case FilingData.BeamData.typEmissionDirection.Uplink
                        .Data.freqUp = .Data.freqUp.Union(result.vES.Parent.Freq.Intersect(result.iEmiss.Parent.Freq))
                    Case FilingData.BeamData.typEmissionDirection.Downlink
                        .Data.freqDn = .Data.freqDn.Union(result.vES.Parent.Freq.Intersect(result.iEmiss.Parent.Freq))
                End Select
            End With

        End If
    End Sub
    ''' <summary>
    ''' Works like the downlink handler, but takes the frequencies and direction from the victim
    ''' group instead of the victim earth station's parent.
    ''' </summary>
    Private Sub ap30a_a4_PerformedCalculation_CaseI_Uplink(sender As Object, e As Coordination.Appendix30A_Annex4.AP8ResultEventArgs) Handles ap30a_a4.PerformedCalculation_CaseI_Uplink
        If TypeOf e.Result Is Coordination.Appendix8.ResultCaseI_Uplink Then
            'station-in-the-network
            Dim result As Coordination.Appendix8.ResultCaseI_Uplink = CType(e.Result, Coordination.Appendix8.ResultCaseI_Uplink)

            With curItemCache
                If (.Data Is Nothing) OrElse (.Data.result.DeltaToverT < result.DeltaToverT) Then
                    If .Data Is Nothing Then
                        .Data = New ctrlAppendix30A_Annex4Result.Appendix30AResultData(New Frequencies, New Frequencies, result)
                    Else
                        .Data.result = result
                    End If
                End If

                Select Case result.vGroup.Parent.Direction
                    Case FilingData.BeamData.typEmissionDirection.Uplink
                        .Data.freqUp = .Data.freqUp.Union(result.vGroup.Freq.Intersect(result.iEmiss.Parent.Freq))
                    Case FilingData.BeamData.typEmissionDirection.Downlink
                        .Data.freqDn = .Data.freqDn.Union(result.vGroup.Freq.Intersect(result.iEmiss.Parent.Freq))
                End Select
            End With

        End If

    End Sub
    ''' <summary>
    ''' Works like the uplink handler and keeps the result with the largest DeltaToverT.
    ''' </summary>
    Private Sub ap30a_a4_PerformedCalculation_CaseII(sender As Object, e As Coordination.Appendix30A_Annex4.AP8ResultEventArgs) Handles ap30a_a4.PerformedCalculation_CaseII
        If TypeOf e.Result Is Coordination.Appendix8.ResultCaseII Then
            'frequency group-in-the-network
            Dim result As Coordination.Appendix8.ResultCaseII = CType(e.Result, Coordination.Appendix8.ResultCaseII)

            With curItemCache
                If (.Data Is Nothing) OrElse (.Data.result.DeltaToverT < result.DeltaToverT) Then
                    If .Data Is Nothing Then
                        .Data = New ctrlAppendix30A_Annex4Result.Appendix30AResultData(New Frequencies, New Frequencies, result)
                    Else
                        .Data.result = result
                    End If
                End If

                Select Case result.vGroup.Parent.Direction
                    Case FilingData.BeamData.typEmissionDirection.Uplink
                        .Data.freqUp = .Data.freqUp.Union(result.vGroup.Freq.Intersect(result.iEmiss.Parent.Freq))
                    Case FilingData.BeamData.typEmissionDirection.Downlink
                        .Data.freqDn = .Data.freqDn.Union(result.vGroup.Freq.Intersect(result.iEmiss.Parent.Freq))
                End Select
            End With

        End If
    End Sub

    ''' <summary>
    ''' The error, message and warning events from the calculation object are passed unchanged to
    ''' this control's own events.
    ''' </summary>
    Private Sub ap30a_a4_ErrorOccured(sender As Object, e As Coordination.InterfaceDataEventArgs) Handles ap30a_a4.ErrorOccurred
        OnErrorOccurred(e)
    End Sub
    Private Sub ap30a_a4_MessageOccured(sender As Object, e As Coordination.InterfaceDataEventArgs) Handles ap30a_a4.MessageOccurred
        OnMessageOccurred(e)
    End Sub
    Private Sub ap30a_a4_WarningOccured(sender As Object, e As Coordination.InterfaceDataEventArgs) Handles ap30a_a4.WarningOccurred
        OnWarningOccurred(e)
    End Sub

    ''' <summary>
    ''' When idle, this starts a run. When busy, it queues the row and cancels the current run. A
    ''' run loads Annex data for the home notice and then for the item notice, then runs the
    ''' calculation, each step in Task.Run with the same token. On success the row's Tag gets a
    ''' processed copy and the view is refreshed. The Finally block detaches progress, disposes the
    ''' token source and then starts any queued row. Callers do not await this Async Sub.
    ''' </summary>
    Private Async Sub PerformNetworkAnalysis(objItem As ListViewItem)
        'here, we have to:
        '6) restore my object to the control and turn on a refresh
        'Cancels any current processing operations
        '1) create a cancellation token on which to cancel processing
        '2) If necessary, show a busy screen in place of my control.
        '3) carry out the processing on a separate thread (BackgroundThread) that will abort if cancelled. Synchronisation must occur!
        '4) If necessary, update the control with results.
        '5) clear the object from my control and trash it

        If csCalculate Is Nothing Then
            'no processing at the moment.
            objQueuePerformNetworkAnalysis = Nothing
            objPerformNetworkAnalysis = objItem
            ' Progress is created on the UI thread, so ProgressChanged is posted back to that
            ' thread and can update ctrlResult directly.
            Dim prog As New Progress(Of Coordination.ProgressEventArgs)
            AddHandler prog.ProgressChanged, AddressOf ProgressChanged
            csCalculate = New CancellationTokenSource
            ' The result view gets the token source along with the loading display.
            ctrlResult.ShowLoading(csCalculate)
            Try
                Dim intNoticeID As Integer
                ' Here intNoticeID holds the value of the Id. No. column and is passed on as the notice
                ' ID. The home filing index comes from curItemCache.Index.
                If Integer.TryParse(objItem.SubItems(7).Text, intNoticeID) AndAlso
                    TypeOf (objItem.Tag) Is ItemCache Then

                    ' Sets the cache the calculation handlers write into. It must be set before
                    ' Run, because they read it while the run is going.
                    curItemCache = CType(objItem.Tag, ItemCache)
                    Dim itemData As FilingData.NoticeData = Data.iNotice
                    Dim eHomeData As New IFIC_Processing.RequestHomeDataEventArgs(curItemCache.Index, intNoticeID, Nothing)
                    OnRequestHomeData(eHomeData)
                    Dim homeData As FilingData.NoticeData = eHomeData.Notice

                    If Not homeData Is Nothing AndAlso Not itemData Is Nothing Then
                        ctrlResult.ShowProgress(0, "Retrieving data for " & homeData.ToString)
                        ' Each await resumes on the UI thread, so the progress text can be set
                        ' between steps. The Boolean results are not used. A cancelled token ends
                        ' the run through OperationCanceledException.
                        Await Task.Run(Of Boolean)(Function() homeData.PopulateAppendix30_A_Annex1_4Data(Nothing, csCalculate.Token))

                        ctrlResult.ShowProgress(0, "Retrieving data for " & itemData.ToString)
                        Await Task.Run(Of Boolean)(Function() itemData.PopulateAppendix30_A_Annex1_4Data(Nothing, csCalculate.Token))

                        ctrlResult.ShowProgress(0, "Performing Appendix 30A Annex 4 Analysis (" & itemData.ToString & " vs. " & homeData.ToString & ")")

                        'perform the analysis of the catalogue satellite against the ITU satellite.
                        Await Task.Run(Of Boolean)(Function() ap30a_a4.Run(New Coordination.Data.cNoticeData(homeData), New Coordination.Data.cNoticeData(itemData), prog, csCalculate.Token))

                        curItemCache.blnProcessed = True

                        ' The completed cache is stored as a copy, and curItemCache is cleared
                        ' until the next run sets it.
                        objItem.Tag = curItemCache.Clone
                        curItemCache = Nothing

                        ' Reuses the selection handler to show whichever row is now selected. If
                        ' that is this row, the new result appears.
                        lvData_SelectedIndexChanged(Nothing, Nothing)
                    End If

                End If

            Catch ex As OperationCanceledException

                ' The no-data view appears only if the cancelled row is still the one selected.
                ' Otherwise the view already belongs to another row.
                If lvData.SelectedItems.Count = 1 AndAlso lvData.SelectedItems(0) Is objItem Then
                    ctrlResult.ShowNoData()
                End If
            Finally
                RemoveHandler prog.ProgressChanged, AddressOf ProgressChanged
                If Not csCalculate Is Nothing Then
                    csCalculate.Dispose()
                    csCalculate = Nothing
                End If

                ' The queued row is started only after csCalculate has been reset, so the call
                ' takes the idle branch and starts at once. The new run clears the queue field
                ' when it begins.
                If Not objQueuePerformNetworkAnalysis Is Nothing Then
                    'if something has been enqueued in the meantime, 
                    'carry out processing.
                    PerformNetworkAnalysis(objQueuePerformNetworkAnalysis)
                End If
            End Try
        Else
            'currently processing, so queue this item and cancel the 
            'currently processing object, unless it is the same item.
            ' Asking again for the item already running does not cancel it, nor queue it again.
            If objItem Is objPerformNetworkAnalysis AndAlso Not csCalculate.IsCancellationRequested Then Exit Sub
            ' For example, with row A running, a double-click on B and then on C queues B and then
            ' replaces it with C. A is cancelled, C runs next and B never runs.
            objQueuePerformNetworkAnalysis = objItem
            csCalculate.Cancel()
        End If
    End Sub
    ''' <summary>
    ''' Progress that arrives after cancellation is ignored, so it does not overwrite the display
    ''' shown for the next state.
    ''' </summary>
    Private Sub ProgressChanged(ByVal sender As Object, ByVal e As Coordination.ProgressEventArgs)
        If Not csCalculate.IsCancellationRequested Then
            ctrlResult.ShowProgress(e.intPercent, e.strMessage)
        End If
    End Sub
#End Region

End Class
