' Shows, in a list view, the networks affected under eighteen Appendix 30B coordination provisions
' for one notice, and runs an Annex 4 analysis for a chosen row. Initialize looks up per-provision
' notice-level data from the ITU and SC sets held in the supplied ItemTag. Row building asks the
' host for indices and notices through the RequestIndexData and RequestHomeData events, and row
' colouring lowers the tab State as a side effect. Double-clicking a row starts an asynchronous
' analysis whose result events fill a shared current cache, which is cloned into the row's Tag
' when the run ends. Only one analysis runs at a time; a newer request is queued and the running
' one is cancelled.
Imports System.IO
Imports ZendaDor.Coordination
Imports ZendaDor.IFIC_Processing

Public Class ctrlAP30B_A4_AffectedNetworks
    Implements IFIC_Processing.CoordinationRequirements

    ''' <summary>
    ''' Filled in Initialize in a fixed order. Its positions 0 to 17 are paired with the
    ''' dataITU_/dataSC_ fields below and drive the loop in DisplayData. It is cleared first, so a
    ''' second Initialize does not duplicate provisions.
    ''' </summary>
    Public lstProv As New List(Of Space_Coordination_Provision)
#Region "Properties"
    ''' <summary>
    ''' The notice bundle handed to Initialize, and Nothing until then. It supplies the ITU and SC
    ''' notice-level sets and the Appendix 30B degradation sets used by the Max. Deg. column. Its
    ''' iNotice is this control's own notice, used for orbital separation and as one side of each
    ''' analysis.
    ''' </summary>
    Public Data As IFIC_Processing.ItemTag
    Public Property Admin As String Implements IFIC_Processing.CoordinationRequirements.Admin
    Public Property NetworkOrganisation As String Implements IFIC_Processing.CoordinationRequirements.NetworkOrganisation
    ''' <summary>
    ''' Starts at E_NoData. ColourRow only assigns a value when it is lower than the current one, so
    ''' after a display State holds the lowest category reached by any row.
    ''' </summary>
    Private _state As tabState = tabState.E_NoData
    Public Property State As tabState Implements CoordinationRequirements.State
        Get
            Return _state
        End Get
        Set(value As tabState)
            _state = value
            ' Every assignment raises StateChanged, even when the value is unchanged; ColourRow
            ' limits the raises by assigning only lower values.
            OnStateChanged(New StateChangedEventArgs(value))
        End Set
    End Property
#End Region
#Region "Events"
    ''' <summary>
    ''' Row building and analysis depend on host handlers of RequestIndexData and RequestHomeData to
    ''' fill in the event arguments. Without a handler, those arguments keep their empty starting
    ''' values and no rows are produced.
    ''' </summary>
    Public Event BrowseToHomeData As EventHandler(Of HomeDataEventArgs) Implements CoordinationRequirements.BrowseToHomeData
    Public Event BrowseToInterfererData As EventHandler(Of InterfererDataEventArgs) Implements CoordinationRequirements.BrowseToInterfererData
    Public Event RequestAllHomeData As EventHandler(Of RequestAllHomeDataEventArgs) Implements CoordinationRequirements.RequestAllHomeData
    Public Event RequestHomeData As EventHandler(Of RequestHomeDataEventArgs) Implements CoordinationRequirements.RequestHomeData
    Public Event RequestIndexData As EventHandler(Of RequestIndexDataEventArgs) Implements CoordinationRequirements.RequestIndexData
    Public Event ShowForm As EventHandler(Of ShowFormEventArgs) Implements IFIC_Processing.CoordinationRequirements.ShowForm
    Public Event StateChanged As EventHandler(Of IFIC_Processing.StateChangedEventArgs) Implements IFIC_Processing.CoordinationRequirements.StateChanged

    ''' <summary>
    ''' Error, warning and message events from the analysis engine are passed on through these
    ''' unchanged.
    ''' </summary>
    Public Event ErrorOccurred As EventHandler(Of InterfaceDataEventArgs) Implements CoordinationRequirements.ErrorOccurred
    Public Event WarningOccurred As EventHandler(Of InterfaceDataEventArgs) Implements CoordinationRequirements.WarningOccurred
    Public Event MessageOccurred As EventHandler(Of InterfaceDataEventArgs) Implements CoordinationRequirements.MessageOccurred
#End Region
#Region "Initialize"
    ''' <summary>
    ''' Copies of the two analysis states taken in Initialize; later changes in Data are not seen
    ''' until Initialize runs again. Italic fonts and both colouring functions act only when both
    ''' states are Completed.
    ''' </summary>
    Private analysisITU As ItemTag.enumprocessState = ItemTag.enumprocessState.NotPerformed
    Private analysisSC As ItemTag.enumprocessState = ItemTag.enumprocessState.NotPerformed
    ''' <summary>
    ''' One lookup result per provision and source, set in Initialize from the lstProv positions. A,
    ''' B and C match the Allotment, List and Pending status texts, and the digits match the
    ''' provision suffix, so A11 belongs to AP30B_6_5A1_1. Any of them stays Nothing when its source
    ''' has no data for that provision.
    ''' </summary>
    Private dataSC_A11 As NoticeLevelData = Nothing, dataITU_A11 As NoticeLevelData = Nothing
    Private dataSC_A12 As NoticeLevelData = Nothing, dataITU_A12 As NoticeLevelData = Nothing
    Private dataSC_A21 As NoticeLevelData = Nothing, dataITU_A21 As NoticeLevelData = Nothing
    Private dataSC_A22 As NoticeLevelData = Nothing, dataITU_A22 As NoticeLevelData = Nothing
    Private dataSC_A31 As NoticeLevelData = Nothing, dataITU_A31 As NoticeLevelData = Nothing
    Private dataSC_A32 As NoticeLevelData = Nothing, dataITU_A32 As NoticeLevelData = Nothing
    Private dataSC_B11 As NoticeLevelData = Nothing, dataITU_B11 As NoticeLevelData = Nothing
    Private dataSC_B12 As NoticeLevelData = Nothing, dataITU_B12 As NoticeLevelData = Nothing
    Private dataSC_B21 As NoticeLevelData = Nothing, dataITU_B21 As NoticeLevelData = Nothing
    Private dataSC_B22 As NoticeLevelData = Nothing, dataITU_B22 As NoticeLevelData = Nothing
    Private dataSC_B31 As NoticeLevelData = Nothing, dataITU_B31 As NoticeLevelData = Nothing
    Private dataSC_B32 As NoticeLevelData = Nothing, dataITU_B32 As NoticeLevelData = Nothing
    Private dataSC_C11 As NoticeLevelData = Nothing, dataITU_C11 As NoticeLevelData = Nothing
    Private dataSC_C12 As NoticeLevelData = Nothing, dataITU_C12 As NoticeLevelData = Nothing
    Private dataSC_C21 As NoticeLevelData = Nothing, dataITU_C21 As NoticeLevelData = Nothing
    Private dataSC_C22 As NoticeLevelData = Nothing, dataITU_C22 As NoticeLevelData = Nothing
    Private dataSC_C31 As NoticeLevelData = Nothing, dataITU_C31 As NoticeLevelData = Nothing
    Private dataSC_C32 As NoticeLevelData = Nothing, dataITU_C32 As NoticeLevelData = Nothing

    Public Sub New()
        InitializeComponent()
        ' Priority mode is set once at construction; the Include direction flags are instead
        ' reassigned before every run in PerformNetworkAnalysis.
        ap30b_a4.UsePriority = True
        toolExportText.Image = FileOperations.FileOperations.ImageTXT
        toolExportCSV.Image = FileOperations.FileOperations.ImageCSV
    End Sub
    ''' <summary>
    ''' Must be called before the control shows anything. It stores the bundle, builds the provision
    ''' list, resolves each provision's ITU and SC data, then sets up the columns, clears the result
    ''' pane and fills the list. InitializeColumns must come before DisplayData, because each row's
    ''' cells are made by iterating lvData.Columns.
    ''' </summary>
    Public Sub Initialize(ByVal _Admin As String, ByVal _NetworkOrganisation As String, ByVal _data As ItemTag)
        Admin = _Admin
        NetworkOrganisation = _NetworkOrganisation
        Data = _data
        analysisITU = Data.processStateITU
        analysisSC = Data.processStateSC

        lstProv.Clear()
        lstProv.Add(New Space_Coordination_Provision(Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5A1_1))
        lstProv.Add(New Space_Coordination_Provision(Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5A1_2))
        lstProv.Add(New Space_Coordination_Provision(Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5A2_1))
        lstProv.Add(New Space_Coordination_Provision(Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5A2_2))
        lstProv.Add(New Space_Coordination_Provision(Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5A3_1))
        lstProv.Add(New Space_Coordination_Provision(Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5A3_2))
        lstProv.Add(New Space_Coordination_Provision(Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5B1_1))
        lstProv.Add(New Space_Coordination_Provision(Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5B1_2))
        lstProv.Add(New Space_Coordination_Provision(Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5B2_1))
        lstProv.Add(New Space_Coordination_Provision(Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5B2_2))
        lstProv.Add(New Space_Coordination_Provision(Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5B3_1))
        lstProv.Add(New Space_Coordination_Provision(Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5B3_2))
        lstProv.Add(New Space_Coordination_Provision(Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5C1_1))
        lstProv.Add(New Space_Coordination_Provision(Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5C1_2))
        lstProv.Add(New Space_Coordination_Provision(Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5C2_1))
        lstProv.Add(New Space_Coordination_Provision(Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5C2_2))
        lstProv.Add(New Space_Coordination_Provision(Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5C3_1))
        lstProv.Add(New Space_Coordination_Provision(Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5C3_2))

        ' Each provision is looked up twice, once in the ITU notice set and once in the SC set.
        ' The lstProv index used here must match the Add order above, so inserting a provision
        ' would shift every later pairing.
        dataITU_A11 = NoticeLevelData.FindDataByProvision(lstProv(0), Data.noticeITU)
        dataSC_A11 = NoticeLevelData.FindDataByProvision(lstProv(0), Data.noticeSC)
        dataITU_A12 = NoticeLevelData.FindDataByProvision(lstProv(1), Data.noticeITU)
        dataSC_A12 = NoticeLevelData.FindDataByProvision(lstProv(1), Data.noticeSC)
        dataITU_A21 = NoticeLevelData.FindDataByProvision(lstProv(2), Data.noticeITU)
        dataSC_A21 = NoticeLevelData.FindDataByProvision(lstProv(2), Data.noticeSC)
        dataITU_A22 = NoticeLevelData.FindDataByProvision(lstProv(3), Data.noticeITU)
        dataSC_A22 = NoticeLevelData.FindDataByProvision(lstProv(3), Data.noticeSC)
        dataITU_A31 = NoticeLevelData.FindDataByProvision(lstProv(4), Data.noticeITU)
        dataSC_A31 = NoticeLevelData.FindDataByProvision(lstProv(4), Data.noticeSC)
        dataITU_A32 = NoticeLevelData.FindDataByProvision(lstProv(5), Data.noticeITU)
        dataSC_A32 = NoticeLevelData.FindDataByProvision(lstProv(5), Data.noticeSC)


        dataITU_B11 = NoticeLevelData.FindDataByProvision(lstProv(6), Data.noticeITU)
        dataSC_B11 = NoticeLevelData.FindDataByProvision(lstProv(6), Data.noticeSC)
        dataITU_B12 = NoticeLevelData.FindDataByProvision(lstProv(7), Data.noticeITU)
        dataSC_B12 = NoticeLevelData.FindDataByProvision(lstProv(7), Data.noticeSC)
        dataITU_B21 = NoticeLevelData.FindDataByProvision(lstProv(8), Data.noticeITU)
        dataSC_B21 = NoticeLevelData.FindDataByProvision(lstProv(8), Data.noticeSC)
        dataITU_B22 = NoticeLevelData.FindDataByProvision(lstProv(9), Data.noticeITU)
        dataSC_B22 = NoticeLevelData.FindDataByProvision(lstProv(9), Data.noticeSC)
        dataITU_B31 = NoticeLevelData.FindDataByProvision(lstProv(10), Data.noticeITU)
        dataSC_B31 = NoticeLevelData.FindDataByProvision(lstProv(10), Data.noticeSC)
        dataITU_B32 = NoticeLevelData.FindDataByProvision(lstProv(11), Data.noticeITU)
        dataSC_B32 = NoticeLevelData.FindDataByProvision(lstProv(11), Data.noticeSC)

        dataITU_C11 = NoticeLevelData.FindDataByProvision(lstProv(12), Data.noticeITU)
        dataSC_C11 = NoticeLevelData.FindDataByProvision(lstProv(12), Data.noticeSC)
        dataITU_C12 = NoticeLevelData.FindDataByProvision(lstProv(13), Data.noticeITU)
        dataSC_C12 = NoticeLevelData.FindDataByProvision(lstProv(13), Data.noticeSC)
        dataITU_C21 = NoticeLevelData.FindDataByProvision(lstProv(14), Data.noticeITU)
        dataSC_C21 = NoticeLevelData.FindDataByProvision(lstProv(14), Data.noticeSC)
        dataITU_C22 = NoticeLevelData.FindDataByProvision(lstProv(15), Data.noticeITU)
        dataSC_C22 = NoticeLevelData.FindDataByProvision(lstProv(15), Data.noticeSC)
        dataITU_C31 = NoticeLevelData.FindDataByProvision(lstProv(16), Data.noticeITU)
        dataSC_C31 = NoticeLevelData.FindDataByProvision(lstProv(16), Data.noticeSC)
        dataITU_C32 = NoticeLevelData.FindDataByProvision(lstProv(17), Data.noticeITU)
        dataSC_C32 = NoticeLevelData.FindDataByProvision(lstProv(17), Data.noticeSC)

        InitializeColumns()
        ctrlResult.ShowNoItem()
        DisplayData()
        ' A freshly filled list has no selection, so this leaves the browse and analysis tools
        ' disabled.
        UpdateButtons()
    End Sub
    ''' <summary>
    ''' Only signals the running analysis's token; nothing happens when no run is active. Disposal,
    ''' clearing csCalculate and starting any queued row all take place in the Finally block of
    ''' PerformNetworkAnalysis.
    ''' </summary>
    Public Sub CancelRunningProcesses()
        If csCalculate IsNot Nothing Then
            csCalculate.Cancel()
        End If
    End Sub

#End Region
#Region "Event raisers"
    ''' <summary>
    ''' Each On… method raises its matching interface event with this control as the sender, and a
    ''' derived control can override it to step in.
    ''' </summary>
    Protected Overridable Sub OnBrowseToHomeData(ByVal e As HomeDataEventArgs)
        RaiseEvent BrowseToHomeData(Me, e)
    End Sub
    Protected Overridable Sub OnBrowseToInterfererData(ByVal e As InterfererDataEventArgs)
        RaiseEvent BrowseToInterfererData(Me, e)
    End Sub

    Protected Overridable Sub OnRequestAllHomeData(ByVal e As RequestAllHomeDataEventArgs)
        RaiseEvent RequestAllHomeData(Me, e)
    End Sub
    Protected Overridable Sub OnRequestHomeData(ByVal e As RequestHomeDataEventArgs)
        RaiseEvent RequestHomeData(Me, e)
    End Sub
    Protected Overridable Sub OnRequestIndexData(ByVal e As RequestIndexDataEventArgs)
        RaiseEvent RequestIndexData(Me, e)
    End Sub
    Protected Overridable Sub OnShowForm(ByVal e As ShowFormEventArgs)
        RaiseEvent ShowForm(Me, e)
    End Sub
    Protected Overridable Sub OnStateChanged(ByVal e As StateChangedEventArgs)
        RaiseEvent StateChanged(Me, e)
    End Sub


    Protected Overridable Sub OnErrorOccurred(ByVal e As InterfaceDataEventArgs)
        RaiseEvent ErrorOccurred(Me, e)
    End Sub
    Protected Overridable Sub OnWarningOccurred(ByVal e As InterfaceDataEventArgs)
        RaiseEvent WarningOccurred(Me, e)
    End Sub
    Protected Overridable Sub OnMessageOccurred(ByVal e As InterfaceDataEventArgs)
        RaiseEvent MessageOccurred(Me, e)
    End Sub
#End Region
#Region "Config data"
    ''' <summary>
    ''' Headers are first built in a temporary collection owned by a throwaway ListView, then cloned
    ''' into lvData with centred text. The order fixes each cell's position: other code reads
    ''' position 4 as the network name and position 5 as the ID number, so moving a column breaks
    ''' browsing and analysis.
    ''' </summary>
    Private Sub InitializeColumns()
        Dim lst As New ListView.ColumnHeaderCollection(New ListView)
        lst.Add("prov", "Provision", 80)
        lst.Add("adm", "Admin", 60)
        lst.Add("netOrg", "Sat. Org.", 60)
        lst.Add("status", "Status", 60)
        lst.Add("netName", "Sat. Network.", 130)
        lst.Add("ntcID", "Id. No.", 75)
        lst.Add("orbPos", "Orb. Long.", 65)
        lst.Add("orbSep", "Orb. Sep.", 65)
        lst.Add("deg", "Max. Deg.", 80)
        lvData.Columns.Clear()
        For Each col As ColumnHeader In lst
            Dim newCol As ColumnHeader = col.Clone
            ' The key is set on the copy explicitly because row building chooses each cell's
            ' content by column Name.
            newCol.Name = col.Name
            newCol.TextAlign = HorizontalAlignment.Center
            lvData.Columns.Add(newCol)
        Next
    End Sub
    ''' <summary>
    ''' Collects the rows for every provision first and adds them in one batch inside
    ''' BeginUpdate/EndUpdate. If there are rows, the list panel is shown and the message panel
    ''' collapsed. If there are none, the message panel is shown instead and its refresh button
    ''' hidden.
    ''' </summary>
    Private Sub DisplayData()
        Dim lstItems As New List(Of ListViewItem)
        For Each objProv As Space_Coordination_Provision In lstProv
            Dim tmpList As List(Of ListViewItem) = ConstrustListViewItems(objProv)
            If tmpList.Count > 0 Then
                lstItems.AddRange(tmpList)
            End If
        Next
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
    ''' Builds the rows for one provision. The provision selects its cached ITU and SC data, a
    ''' status text and a frequency band, and the network IDs from both sources are merged. For each
    ''' ID, the host supplies the index list and the notice through events. A row is added for each
    ''' index where either source has an item and the host returns a notice; colouring the rows also
    ''' updates State.
    ''' </summary>
    Private Function ConstrustListViewItems(ByVal prov As Space_Coordination_Provision) As List(Of ListViewItem)
        Dim lst As New List(Of ListViewItem)

        ' This local shadows the typCase field. Here it only decides which degradation value the
        ' Max. Deg. column shows.
        Dim typCase As enumDirectionCase = DirectionCaseFromProvision(prov)
        ' These defaults apply only to a provision that matches no case below; each of the 18
        ' listed cases overrides them.
        Dim strSectionCase As String = "Allotment"
        Dim typBand As AP30BNoticeLevelData.enumFreqBand = AP30BNoticeLevelData.enumFreqBand.None
        Dim dataITU As NoticeLevelData = Nothing
        Dim dataSC As NoticeLevelData = Nothing
        ' Each case copies the matching cached data (Nothing stays Nothing). It sets the status
        ' text by section letter (A Allotment, B List, C Pending) and the band by suffix (_1 C
        ' band, _2 Ku band). Example: AP30B_6_5B2_2 takes the B22 data, the status List and the Ku
        ' band.
        Select Case prov.Data
            Case Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5A1_1
                If dataITU_A11 IsNot Nothing Then dataITU = dataITU_A11
                If dataSC_A11 IsNot Nothing Then dataSC = dataSC_A11
                strSectionCase = "Allotment"
                typBand = AP30BNoticeLevelData.enumFreqBand.CBand
            Case Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5A1_2
                If dataITU_A12 IsNot Nothing Then dataITU = dataITU_A12
                If dataSC_A12 IsNot Nothing Then dataSC = dataSC_A12
                strSectionCase = "Allotment"
                typBand = AP30BNoticeLevelData.enumFreqBand.KuBand
            Case Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5A2_1
                If dataITU_A21 IsNot Nothing Then dataITU = dataITU_A21
                If dataSC_A21 IsNot Nothing Then dataSC = dataSC_A21
                strSectionCase = "Allotment"
                typBand = AP30BNoticeLevelData.enumFreqBand.CBand
            Case Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5A2_2
                If dataITU_A22 IsNot Nothing Then dataITU = dataITU_A22
                If dataSC_A22 IsNot Nothing Then dataSC = dataSC_A22
                strSectionCase = "Allotment"
                typBand = AP30BNoticeLevelData.enumFreqBand.KuBand
            Case Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5A3_1
                If dataITU_A31 IsNot Nothing Then dataITU = dataITU_A31
                If dataSC_A31 IsNot Nothing Then dataSC = dataSC_A31
                strSectionCase = "Allotment"
                typBand = AP30BNoticeLevelData.enumFreqBand.CBand
            Case Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5A3_2
                If dataITU_A32 IsNot Nothing Then dataITU = dataITU_A32
                If dataSC_A32 IsNot Nothing Then dataSC = dataSC_A32
                strSectionCase = "Allotment"
                typBand = AP30BNoticeLevelData.enumFreqBand.KuBand
            Case Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5B1_1
                If dataITU_B11 IsNot Nothing Then dataITU = dataITU_B11
                If dataSC_B11 IsNot Nothing Then dataSC = dataSC_B11
                strSectionCase = "List"
                typBand = AP30BNoticeLevelData.enumFreqBand.CBand
            Case Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5B1_2
                If dataITU_B12 IsNot Nothing Then dataITU = dataITU_B12
                If dataSC_B12 IsNot Nothing Then dataSC = dataSC_B12
                strSectionCase = "List"
                typBand = AP30BNoticeLevelData.enumFreqBand.KuBand
            Case Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5B2_1
                If dataITU_B21 IsNot Nothing Then dataITU = dataITU_B21
                If dataSC_B21 IsNot Nothing Then dataSC = dataSC_B21
                strSectionCase = "List"
                typBand = AP30BNoticeLevelData.enumFreqBand.CBand
            Case Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5B2_2
                If dataITU_B22 IsNot Nothing Then dataITU = dataITU_B22
                If dataSC_B22 IsNot Nothing Then dataSC = dataSC_B22
                strSectionCase = "List"
                typBand = AP30BNoticeLevelData.enumFreqBand.KuBand
            Case Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5B3_1
                If dataITU_B31 IsNot Nothing Then dataITU = dataITU_B31
                If dataSC_B31 IsNot Nothing Then dataSC = dataSC_B31
                strSectionCase = "List"
                typBand = AP30BNoticeLevelData.enumFreqBand.CBand
            Case Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5B3_2
                If dataITU_B32 IsNot Nothing Then dataITU = dataITU_B32
                If dataSC_B32 IsNot Nothing Then dataSC = dataSC_B32
                strSectionCase = "List"
                typBand = AP30BNoticeLevelData.enumFreqBand.KuBand
            Case Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5C1_1
                If dataITU_C11 IsNot Nothing Then dataITU = dataITU_C11
                If dataSC_C11 IsNot Nothing Then dataSC = dataSC_C11
                strSectionCase = "Pending"
                typBand = AP30BNoticeLevelData.enumFreqBand.CBand
            Case Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5C1_2
                If dataITU_C12 IsNot Nothing Then dataITU = dataITU_C12
                If dataSC_C12 IsNot Nothing Then dataSC = dataSC_C12
                strSectionCase = "Pending"
                typBand = AP30BNoticeLevelData.enumFreqBand.KuBand
            Case Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5C2_1
                If dataITU_C21 IsNot Nothing Then dataITU = dataITU_C21
                If dataSC_C21 IsNot Nothing Then dataSC = dataSC_C21
                strSectionCase = "Pending"
                typBand = AP30BNoticeLevelData.enumFreqBand.CBand
            Case Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5C2_2
                If dataITU_C22 IsNot Nothing Then dataITU = dataITU_C22
                If dataSC_C22 IsNot Nothing Then dataSC = dataSC_C22
                strSectionCase = "Pending"
                typBand = AP30BNoticeLevelData.enumFreqBand.KuBand
            Case Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5C3_1
                If dataITU_C31 IsNot Nothing Then dataITU = dataITU_C31
                If dataSC_C31 IsNot Nothing Then dataSC = dataSC_C31
                strSectionCase = "Pending"
                typBand = AP30BNoticeLevelData.enumFreqBand.CBand
            Case Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5C3_2
                If dataITU_C32 IsNot Nothing Then dataITU = dataITU_C32
                If dataSC_C32 IsNot Nothing Then dataSC = dataSC_C32
                strSectionCase = "Pending"
                typBand = AP30BNoticeLevelData.enumFreqBand.KuBand
        End Select

        ' A missing source contributes an empty list. Union drops IDs that appear in both, so ITU
        ' [5, 9] and SC [9, 12] give [5, 9, 12] after sorting, and each network ID is visited once
        ' below.
        Dim lstITU As New List(Of Integer)
        If dataITU IsNot Nothing Then lstITU = dataITU.RetrieveNoticeList
        Dim lstSC As New List(Of Integer)
        If dataSC IsNot Nothing Then lstSC = dataSC.RetrieveNoticeList
        Dim tmpList As List(Of Integer) = lstITU.Union(lstSC).ToList
        tmpList.Sort()

        Dim lstNeworks As New HashSet(Of Integer)
        If tmpList IsNot Nothing Then
            For Each intIDNo As Integer In tmpList
                lstNeworks.Add(intIDNo)
            Next
        End If

        'Override font if not Analysed
        Dim lvFont As New Font(lvData.Font.Name, lvData.Font.Size)
        ' Italic marks provisions not in AnalysedByZendaDor, but only once both analyses are
        ' Completed. Before that, every row uses the regular font.
        If analysisITU = ItemTag.enumprocessState.Completed _
                AndAlso analysisSC = ItemTag.enumprocessState.Completed _
                AndAlso Not Space_Coordination_Provision.AnalysedByZendaDor.Contains(prov) Then
            ' The regular font is disposed before it is replaced, so only the italic font is kept
            ' for this provision's rows.
            lvFont.Dispose()
            lvFont = New Font(lvData.Font.Name, lvData.Font.Size, FontStyle.Italic)
        End If
        ' For each network, the host fills e.lstIndex through RequestIndexData. If no handler adds
        ' indices, the list stays empty and the network yields no rows.
        For Each intIDNo As Integer In lstNeworks
            'Retrieve Index.
            Dim e As New RequestIndexDataEventArgs(intIDNo, New List(Of Integer))
            OnRequestIndexData(e)
            Dim lstIndex As List(Of Integer) = e.lstIndex

            Dim itemITU As NoticeLevelData.Item = Nothing
            ' The ITU item depends only on the network ID, so it is the same for every index,
            ' while the SC item is looked up by index and ID. Example: the indices are 1 and 2,
            ' ITU has the ID, and SC has it only for index 2. Both indices still get rows, because
            ' the ITU item alone qualifies.
            If dataITU IsNot Nothing Then itemITU = dataITU.FindItem(intIDNo)
            For Each intIndex As Integer In lstIndex
                Dim itemSC As NoticeLevelData.Item = Nothing
                If dataSC IsNot Nothing Then itemSC = dataSC.FindItem(intIndex, intIDNo)
                If (itemITU IsNot Nothing OrElse itemSC IsNot Nothing) Then

                    'Construct ListViewItem
                    Dim f As New RequestHomeDataEventArgs(intIndex, intIDNo, Nothing)
                    ' The host returns the network's notice in f.Notice. If it returns none, the
                    ' index is skipped even though an item was found.
                    OnRequestHomeData(f)
                    Dim objData As FilingData.NoticeData = f.Notice
                    If objData IsNot Nothing Then
                        Dim lstSI As New List(Of ctrlListViewExtended.SubItem)
                        ' The row colour is worked out once per row and takes precedence over
                        ' every per-cell colour.
                        Dim backColorRow As Color? = ColourRow(itemITU, itemSC)

                        Dim blnReceiving As Boolean = ((itemITU IsNot Nothing AndAlso itemITU.code.HasFlag(NoticeLevelData.Item.flagsCode.Receiving)) OrElse (itemSC IsNot Nothing AndAlso itemSC.code.HasFlag(NoticeLevelData.Item.flagsCode.Receiving)))

                        ' Cells are made in column order by matching each column Name. The second
                        ' SubItem argument carries the underlying value next to the display text,
                        ' for example the unrounded degradation.
                        For Each dtc As ColumnHeader In lvData.Columns
                            Dim objSI As ctrlListViewExtended.SubItem = Nothing
                            Dim backColor As Color?
                            Select Case dtc.Name
                                Case "prov"
                                    objSI = New ctrlListViewExtended.SubItem(prov.ToString, prov.ToString)

                                Case "adm"
                                    objSI = New ctrlListViewExtended.SubItem(objData.Admin, objData.Admin)

                                Case "netOrg"
                                    objSI = New ctrlListViewExtended.SubItem(objData.NetworkOrganisation, objData.NetworkOrganisation)

                                Case "status"
                                    objSI = New ctrlListViewExtended.SubItem(strSectionCase, strSectionCase)

                                Case "netName"
                                    objSI = New ctrlListViewExtended.SubItem(objData.SatelliteNetworkName, objData.SatelliteNetworkName)

                                Case "orbPos"
                                    ' The display text comes from OrbitalPosition, so -12.5 shows
                                    ' as "12.5 W", while the stored value keeps the sign.
                                    objSI = New ctrlListViewExtended.SubItem(OrbitalPosition(objData.OrbitalPosition), objData.OrbitalPosition)

                                Case "orbSep"
                                    ' The separation needs both the row's position and this
                                    ' control's notice position; if either is missing, the cell
                                    ' shows "-".
                                    If objData.OrbitalPosition.HasValue AndAlso Data.iNotice.OrbitalPosition.HasValue Then
                                        Dim sDelta As Single = FilingData.GeoData.OrbitalSeparation(objData.OrbitalPosition.Value, Data.iNotice.OrbitalPosition.Value)
                                        objSI = New ctrlListViewExtended.SubItem(sDelta.ToString, sDelta)
                                    Else
                                        objSI = New ctrlListViewExtended.SubItem("-", "-")
                                    End If

                                Case "ntfRsn"
                                    objSI = New ctrlListViewExtended.SubItem(objData.NotificationReason.ToString, objData.NotificationReason)

                                Case "ntcID"
                                    objSI = New ctrlListViewExtended.SubItem(objData.NoticeID.ToString, objData.NoticeID)

                                Case "deg"
                                    ' Degradation is found by notice ID in the Appendix 30B data
                                    ' for this provision's band, taken from ITU first with SC as
                                    ' the fallback. The direction case picks degUp, MaxDown or
                                    ' degAgg. The display is rounded to three places, so 1.23456
                                    ' shows as 1.235, while the stored value keeps full precision.
                                    ' Any missing piece gives an empty cell.
                                    If objData.NoticeID.HasValue Then
                                        Dim ap30ItemITU As AP30BNoticeLevelData.Item = Nothing
                                        Dim ap30ItemSC As AP30BNoticeLevelData.Item = Nothing
                                        If Data.ap30bnoticeITU IsNot Nothing Then
                                            Dim ap30Data As AP30BNoticeLevelData = AP30BNoticeLevelData.FindDataByFreqBand(typBand, Data.ap30bnoticeITU)
                                            If ap30Data IsNot Nothing Then ap30ItemITU = ap30Data.FindItem(objData.NoticeID)
                                        End If
                                        If Data.ap30bnoticeSC IsNot Nothing Then
                                            Dim ap30Data As AP30BNoticeLevelData = AP30BNoticeLevelData.FindDataByFreqBand(typBand, Data.ap30bnoticeSC)
                                            If ap30Data IsNot Nothing Then ap30ItemSC = ap30Data.FindItem(objData.NoticeID)
                                        End If

                                        Select Case typCase
                                            Case enumDirectionCase.Uplink
                                                If ap30ItemITU IsNot Nothing AndAlso ap30ItemITU.degUp.HasValue Then
                                                    objSI = New ctrlListViewExtended.SubItem(Math.Round(CDbl(ap30ItemITU.degUp), 3).ToString, ap30ItemITU.degUp)
                                                ElseIf ap30ItemSC IsNot Nothing AndAlso ap30ItemSC.degUp.HasValue Then
                                                    objSI = New ctrlListViewExtended.SubItem(Math.Round(CDbl(ap30ItemSC.degUp), 3).ToString, ap30ItemSC.degUp)
                                                Else
                                                    objSI = New ctrlListViewExtended.SubItem("", "")
                                                End If

                                            Case enumDirectionCase.Downlink
                                                If ap30ItemITU IsNot Nothing AndAlso ap30ItemITU.MaxDown.HasValue Then
                                                    objSI = New ctrlListViewExtended.SubItem(Math.Round(CDbl(ap30ItemITU.MaxDown), 3).ToString, ap30ItemITU.MaxDown)
                                                ElseIf ap30ItemSC IsNot Nothing AndAlso ap30ItemSC.MaxDown.HasValue Then
                                                    objSI = New ctrlListViewExtended.SubItem(Math.Round(CDbl(ap30ItemSC.MaxDown), 3).ToString, ap30ItemSC.MaxDown)
                                                Else
                                                    objSI = New ctrlListViewExtended.SubItem("", "")
                                                End If

                                            Case enumDirectionCase.Aggregate
                                                If ap30ItemITU IsNot Nothing AndAlso ap30ItemITU.degAgg.HasValue Then
                                                    objSI = New ctrlListViewExtended.SubItem(Math.Round(CDbl(ap30ItemITU.degAgg), 3).ToString, ap30ItemITU.degAgg)
                                                ElseIf ap30ItemSC IsNot Nothing AndAlso ap30ItemSC.degAgg.HasValue Then
                                                    objSI = New ctrlListViewExtended.SubItem(Math.Round(CDbl(ap30ItemSC.degAgg), 3).ToString, ap30ItemSC.degAgg)
                                                Else
                                                    objSI = New ctrlListViewExtended.SubItem("", "")
                                                End If

                                            Case Else
                                                objSI = New ctrlListViewExtended.SubItem("", "")
                                        End Select
                                    Else
                                        objSI = New ctrlListViewExtended.SubItem("", "")
                                    End If
                            End Select

                            ' A per-cell colour is worked out only when the row has no colour;
                            ' otherwise the row colour is applied to every cell.
                            backColor = Nothing
                            If Not backColorRow.HasValue Then backColor = ColourCell(itemITU, itemSC, dtc.Name)
                            If backColorRow.HasValue Then
                                objSI.backColor = backColorRow.Value
                            ElseIf backColor.HasValue Then
                                objSI.backColor = backColor.Value
                            End If
                            If objSI IsNot Nothing Then lstSI.Add(objSI)
                        Next

                        ' The row's Tag holds a new ItemCache with only the index. A finished
                        ' analysis later replaces it with a processed clone.
                        Dim lvItem As ListViewItem = New ctrlListViewExtended.Item(Nothing, lstSI).ToItem(lvFont)
                        lvItem.Tag = New ItemCache(intIndex)
                        lst.Add(lvItem)
                    End If
                End If
            Next
        Next

        Return lst
    End Function
    ''' <summary>
    ''' Maps a provision to an analysis direction by the digit after its section letter: 1 Uplink, 2
    ''' Downlink, 3 Aggregate, for all three sections and both bands. Example: AP30B_6_5C2_1 gives
    ''' Downlink. An unlisted provision gives None, which leaves the Max. Deg. cell empty and turns
    ''' off every analysis mode.
    ''' </summary>
    Private Function DirectionCaseFromProvision(ByVal prov As Space_Coordination_Provision) As enumDirectionCase
        Select Case prov.Data
            Case Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5A1_1
                Return enumDirectionCase.Uplink
            Case Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5A1_2
                Return enumDirectionCase.Uplink
            Case Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5A2_1
                Return enumDirectionCase.Downlink
            Case Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5A2_2
                Return enumDirectionCase.Downlink
            Case Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5A3_1
                Return enumDirectionCase.Aggregate
            Case Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5A3_2
                Return enumDirectionCase.Aggregate
            Case Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5B1_1
                Return enumDirectionCase.Uplink
            Case Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5B1_2
                Return enumDirectionCase.Uplink
            Case Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5B2_1
                Return enumDirectionCase.Downlink
            Case Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5B2_2
                Return enumDirectionCase.Downlink
            Case Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5B3_1
                Return enumDirectionCase.Aggregate
            Case Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5B3_2
                Return enumDirectionCase.Aggregate
            Case Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5C1_1
                Return enumDirectionCase.Uplink
            Case Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5C1_2
                Return enumDirectionCase.Uplink
            Case Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5C2_1
                Return enumDirectionCase.Downlink
            Case Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5C2_2
                Return enumDirectionCase.Downlink
            Case Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5C3_1
                Return enumDirectionCase.Aggregate
            Case Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5C3_2
                Return enumDirectionCase.Aggregate
        End Select
        Return enumDirectionCase.None
    End Function
    ''' <summary>
    ''' Negative longitudes show as west, and zero or positive ones as east, using the absolute
    ''' value: -30 gives "30 W" and 0 gives "0 E". A value with nothing in it shows "NGSO".
    ''' </summary>
    Private Function OrbitalPosition(ByVal orbPos As Single?) As String
        If orbPos.HasValue Then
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
    ''' Browse and analysis require exactly one selected row. The analysis menu item is also tied to
    ''' whether the Annex 4 module is available.
    ''' </summary>
    Private Sub UpdateButtons()
        toolBrowseData.Enabled = False
        toolAnalysis.Enabled = False
        If lvData.SelectedItems.Count = 1 Then
            toolBrowseData.Enabled = True
            toolAnalysis.Enabled = True

            mnuAnalysisAP30B_A4.Enabled = Main.MODULE_AP30B_A4.Available
        End If
    End Sub
    ''' <summary>
    ''' A row gets a colour only when both analyses are Completed. An item in both sources gives no
    ''' colour, and ITU only gives yellow. SC only gives red when a comment is required, blue when
    ''' one is optional, and otherwise no colour. Each case also lowers State to its category.
    ''' Before both analyses are complete, every row lowers State to B_SC_ITU, so building the list
    ''' is what sets the tab's State.
    ''' </summary>
    Private Function ColourRow(ByVal itemITU As NoticeLevelData.Item, ByVal itemSC As NoticeLevelData.Item) As Color?
        If analysisITU = ItemTag.enumprocessState.Completed _
            AndAlso analysisSC = ItemTag.enumprocessState.Completed Then
            If itemITU IsNot Nothing AndAlso itemSC IsNot Nothing Then
                If State > tabState.B_SC_ITU Then
                    State = tabState.B_SC_ITU
                End If
            ElseIf itemITU IsNot Nothing Then
                If State > tabState.D_notSC_ITU Then
                    State = tabState.D_notSC_ITU
                End If
                Return frmIFICProcessing.COLOUR_YELLOW
            ElseIf itemSC IsNot Nothing Then
                If itemSC.RequireComment Then
                    If State > tabState.A_SC_notITU Then
                        State = tabState.A_SC_notITU
                    End If
                    Return frmIFICProcessing.COLOUR_RED
                ElseIf itemSC.OptionalComment Then
                    If State > tabState.C_SCoptional_notITU Then
                        State = tabState.C_SCoptional_notITU
                    End If
                    Return frmIFICProcessing.COLOUR_BLUE
                End If
            End If
        Else
            If State > tabState.B_SC_ITU Then
                State = tabState.B_SC_ITU
            End If
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Colours only the Max. Deg. cell, and only when exactly one source flags the item as causing:
    ''' ITU alone gives yellow and SC alone gives red, while both or neither give none. It is called
    ''' only for rows that have no row colour.
    ''' </summary>
    Private Function ColourCell(ByVal itemITU As NoticeLevelData.Item, ByVal itemSC As NoticeLevelData.Item, ByVal columnName As String) As Color?
        If analysisITU = ItemTag.enumprocessState.Completed _
            AndAlso analysisSC = ItemTag.enumprocessState.Completed Then
            Select Case columnName
                Case "deg"
                    Dim causeITU As Boolean = itemITU IsNot Nothing AndAlso itemITU.code.HasFlag(NoticeLevelData.Item.flagsCode.Causing)
                    Dim causeSC As Boolean = itemSC IsNot Nothing AndAlso itemSC.code.HasFlag(NoticeLevelData.Item.flagsCode.Causing)
                    If Not (causeITU AndAlso causeSC) Then
                        If causeITU Then
                            Return frmIFICProcessing.COLOUR_YELLOW
                        ElseIf causeSC Then
                            Return frmIFICProcessing.COLOUR_RED
                        End If
                    End If
            End Select
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Fills in the notices for the analysis form from the single selected row. iNotice is this
    ''' control's own notice, and vNotice is the row's network, fetched from the host using the
    ''' cached index and the ID read at position 5. It also sets curItemCache to the row's cache. It
    ''' returns False when there is not exactly one selection, the Tag has another type or the ID
    ''' text is not numeric; it returns True even if the host supplies no notice.
    ''' </summary>
    Private Function RetrieveVictimInterfererData(ByRef vNotice As FilingData.NoticeData, ByRef iNotice As FilingData.NoticeData) As Boolean
        Dim lvItem As ListViewItem
        If lvData.SelectedItems.Count = 1 Then
            Dim intID As Integer
            lvItem = lvData.SelectedItems(0)
            If TypeOf lvItem.Tag Is ItemCache _
                    AndAlso Integer.TryParse(lvItem.SubItems(5).Text, intID) Then
                Dim cache As ItemCache = TryCast(lvItem.Tag, ItemCache)
                If cache IsNot Nothing Then
                    Me.curItemCache = cache

                    iNotice = Data.iNotice

                    Dim eArgsHome As New RequestHomeDataEventArgs(cache.Index, intID, Nothing)
                    OnRequestHomeData(eArgsHome)
                    vNotice = eArgsHome.Notice

                    Return True
                End If
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' A double-click always starts a fresh analysis: the Tag is replaced by a new cache holding
    ''' only the index, which discards any earlier result.
    ''' </summary>
    Private Sub lvData_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvData.DoubleClick
        If lvData.SelectedItems.Count = 1 Then
            Dim lvItem As ListViewItem = lvData.SelectedItems(0)
            If TypeOf lvItem.Tag Is ItemCache Then
                Dim cache As ItemCache = TryCast(lvItem.Tag, ItemCache)
                cache = New ItemCache(cache.Index)
                lvItem.Tag = cache

                PerformNetworkAnalysis(lvItem)
            Else
                ctrlResult.ShowNoData()
            End If
        Else
            ctrlResult.ShowNoItem()
        End If
    End Sub
    ''' <summary>
    ''' Changing the selection cancels any running analysis first. A row whose cache is processed
    ''' shows its stored result; otherwise, or when the selection is not exactly one row, the pane
    ''' shows a placeholder. PerformNetworkAnalysis also calls this directly with Nothing arguments
    ''' to refresh the pane after a run.
    ''' </summary>
    Private Sub lvData_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvData.SelectedIndexChanged
        'Cancel any running processes
        CancelRunningProcesses()

        If lvData.SelectedItems.Count = 1 Then
            Dim lvItem As ListViewItem = lvData.SelectedItems(0)
            If TypeOf lvItem.Tag Is ItemCache Then
                Dim cache As ItemCache = TryCast(lvItem.Tag, ItemCache)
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
    ''' <summary>
    ''' One handler serves the toolbar and the menu: senders are told apart first by type, then by
    ''' Name. A click on the split button itself goes to the text export by calling back with
    ''' toolExportText, which lands in the menu item branch.
    ''' </summary>
    Private Sub tool_Click(ByVal sender As Object, ByVal e As EventArgs) Handles toolBrowseData.Click, mnuAnalysisAP30B_A4.Click, toolExport.ButtonClick, toolExportText.Click, toolExportCSV.Click
        If TypeOf sender Is ToolStripButton Then
            Select Case CType(sender, ToolStripButton).Name
                Case toolBrowseData.Name
                    If lvData.SelectedItems.Count = 1 Then
                        Dim lvItem As ListViewItem = lvData.SelectedItems(0)
                        Dim cache As ItemCache = TryCast(lvItem.Tag, ItemCache)
                        If cache IsNot Nothing Then
                            ' The ID and network name are read by position, so they depend on the
                            ' column order set in InitializeColumns.
                            Dim strID As String = lvItem.SubItems(5).Text
                            Dim strNetworkName As String = lvItem.SubItems(4).Text
                            OnBrowseToHomeData(New HomeDataEventArgs(strNetworkName, CInt(strID), cache.Index))
                        End If
                    End If
            End Select
        ElseIf TypeOf sender Is ToolStripSplitButton Then
            Select Case CType(sender, ToolStripSplitButton).Name
                Case toolExport.Name
                    tool_Click(toolExportText, Nothing)
            End Select
        ElseIf TypeOf sender Is ToolStripMenuItem Then
            Select Case CType(sender, ToolStripMenuItem).Name
                Case toolExportText.Name
                    ' The text export separates fields with tabs, and the CSV export uses the
                    ' current culture's list separator, which can be a semicolon rather than a
                    ' comma. The written file is opened afterwards only when the parent form is a
                    ' frmDock.
                    Dim newFile As FileInfo = FileOperations.FileOperations.ConstructOutputFileName("Appendix 30B Annex 4 Affected Networks", "txt", True, Nothing)
                    Using objStreamWriter As New StreamWriter(newFile.FullName)
                        objStreamWriter.Write(lvData.ExportData(True, False, vbTab, True))
                    End Using
                    If TypeOf Me.ParentForm Is frmDock Then OpenLink(CType(Me.ParentForm, frmDock), newFile.FullName)

                Case toolExportCSV.Name
                    Dim newFile As FileInfo = FileOperations.FileOperations.ConstructOutputFileName("Appendix 30B Annex 4 Affected Networks", "csv", True, Nothing)
                    Using objStreamWriter As New StreamWriter(newFile.FullName)
                        objStreamWriter.Write(lvData.ExportData(True, False, Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator, True))
                    End Using
                    If TypeOf Me.ParentForm Is frmDock Then OpenLink(CType(Me.ParentForm, frmDock), newFile.FullName)

                ' Opens a separate Annex 4 analysis form for the selected row. The host shows it
                ' through ShowForm, together with the extra object returned by
                ' GenerateAnalysisForm.
                Case mnuAnalysisAP30B_A4.Name
                    Dim vNotice As FilingData.NoticeData = Nothing
                    Dim iNotice As FilingData.NoticeData = Nothing
                    If RetrieveVictimInterfererData(vNotice, iNotice) Then
                        Dim i As Object = Nothing
                        Dim objForm As frmDock = ctrlCoordinationRequirements.GenerateAnalysisForm(vNotice, iNotice, ctrlCoordinationRequirements.enumAnalysis.AP30B_A4, i)
                        If objForm IsNot Nothing Then OnShowForm(New ShowFormEventArgs(objForm, i))
                    End If
            End Select
        End If
    End Sub
    ''' <summary>
    ''' ShowForm requests from the result pane are passed on to the host unchanged.
    ''' </summary>
    Private Sub ctrlResult_ShowForm(ByVal sender As Object, e As ShowFormEventArgs) Handles ctrlResult.ShowForm
        OnShowForm(e)
    End Sub

#End Region
#Region "AP30B_A4"
    ''' <summary>
    ''' Per-row state kept in the ListViewItem Tag: the host index, the analysis result and whether
    ''' an analysis has finished. The parameterless constructor leaves Index at -1.
    ''' </summary>
    <Serializable>
    Private Class ItemCache
        Public Data As ctrlAppendix30B_Annex4Result.Appendix30BResultData
        Public Index As Integer = -1
        Public blnProcessed As Boolean = False

        Public Sub New()
            'Used for Serialization only.
        End Sub
        Public Sub New(ByVal intIndex As Integer)
            Index = intIndex
        End Sub
        ''' <summary>
        ''' Copies the result through its own Clone method when there is one; the index and the
        ''' processed flag are copied as they are.
        ''' </summary>
        Public Function Clone() As ItemCache
            Dim newCache As New ItemCache()

            With newCache
                If Data IsNot Nothing Then .Data = Data.Clone
                .Index = Index
                .blnProcessed = blnProcessed
            End With

            Return newCache
        End Function
    End Class
    Private Enum enumDirectionCase As Byte
        None = 0
        Uplink = 1
        Downlink = 2
        Aggregate = 3
    End Enum

    ''' <summary>
    ''' State shared by the analysis. curItemCache receives result events during a run, and typCase
    ''' decides which result handler acts. csCalculate is set only while a run is in progress, and
    ''' the two ListViewItem fields hold the queued row and the current row.
    ''' </summary>
    Private curItemCache As ItemCache
    Private typCase As enumDirectionCase = enumDirectionCase.None
    Private csCalculate As System.Threading.CancellationTokenSource = Nothing
    Private objQueuePerformNetworkAnalysis As ListViewItem = Nothing
    Private objPerformNetworkAnalysis As ListViewItem = Nothing
    ''' <summary>
    ''' Runs one Annex 4 analysis at a time. A call made during a run stores its row as queued,
    ''' replacing any earlier queued row, and cancels the run unless it is for the same row.
    ''' Example: double-click A, then B while A is loading; B is queued, A is cancelled, and A's
    ''' Finally starts B. Double-clicking A again instead queues A to run once more after the
    ''' current run.
    ''' </summary>
    Private Async Sub PerformNetworkAnalysis(ByVal objItem As ListViewItem)
        'Perform network if it has not been done OR queue it to run after current process is completed.
        If csCalculate IsNot Nothing Then
            objQueuePerformNetworkAnalysis = objItem
            If objItem IsNot objPerformNetworkAnalysis Then csCalculate.Cancel()
            Exit Sub
        End If
        objQueuePerformNetworkAnalysis = Nothing
        objPerformNetworkAnalysis = objItem
        ' A Progress created on the UI thread reports back on that thread's context, so
        ' ProgressChanged can update the result pane directly.
        Dim PC_Progress As New Progress(Of ProgressEventArgs)
        AddHandler PC_Progress.ProgressChanged, AddressOf ProgressChanged 'Adds Progress Changed Handler
        csCalculate = New Threading.CancellationTokenSource()
        'Show calculation page
        ctrlResult.ShowLoading(csCalculate)
        Try
            Dim intIDNo As Integer
            ' The ID is read from position 5. If it is not numeric or the Tag is not an ItemCache,
            ' no analysis runs and only the Finally cleanup happens.
            If Integer.TryParse(objItem.SubItems(5).Text, intIDNo) Then
                If TypeOf objItem.Tag Is ItemCache Then
                    Dim cache As ItemCache = objItem.Tag

                    curItemCache = cache
                    ' Here vNotice is this control's notice and iNotice is the row's network, the
                    ' opposite naming to RetrieveVictimInterfererData. The row's network goes in
                    ' the first list passed to Run and this control's notice in the second.
                    Dim vNotice As FilingData.NoticeData = Data.iNotice

                    Dim e As New RequestHomeDataEventArgs(curItemCache.Index, intIDNo, Nothing)
                    OnRequestHomeData(e)

                    Dim iNotice As FilingData.NoticeData = e.Notice

                    If iNotice IsNot Nothing AndAlso vNotice IsNot Nothing Then
                        ctrlResult.ShowProgress(0, "Retrieving data for " & iNotice.ToString)
                        ' Both notices have their Annex 4 data loaded off the UI thread, one after
                        ' the other, using the shared token so that a cancellation can stop either
                        ' load.
                        Await Task.Run(Function()
                                           'Load data from IFIC databases
                                           Return iNotice.PopulateAppendix30B_Annex4Data(Nothing, csCalculate.Token)
                                       End Function)
                        ctrlResult.ShowProgress(0, "Retrieving data for " & vNotice.ToString)
                        Await Task.Run(Function()
                                           'Load data from IFIC databases
                                           Return vNotice.PopulateAppendix30B_Annex4Data(Nothing, csCalculate.Token)
                                       End Function)

                        ' The provision is rebuilt from the row's first cell, which was written
                        ' from prov.ToString. The direction case therefore depends on the string
                        ' constructor accepting that text.
                        Dim strSectionCode As String = objItem.SubItems(0).Text
                        typCase = DirectionCaseFromProvision(New Space_Coordination_Provision(strSectionCode))

                        'Select analysis modes.
                        ap30b_a4.IncludeDownlink = (typCase = enumDirectionCase.Downlink)
                        ap30b_a4.IncludeUplink = (typCase = enumDirectionCase.Uplink)
                        ap30b_a4.IncludeAggregate = (typCase = enumDirectionCase.Aggregate)

                        'Perform analysis if modes are true.
                        Await Task.Run(Function()
                                           Return ap30b_a4.Run(New List(Of Coordination.Data.cNoticeData) From {
                                                           New Coordination.Data.cNoticeData(iNotice)
                                                       }, New List(Of Coordination.Data.cNoticeData) From {
                                                           New Coordination.Data.cNoticeData(vNotice)
                                                       }, PC_Progress, csCalculate.Token)
                                       End Function)

                        ' The filled cache is cloned into the row's Tag and curItemCache is
                        ' cleared, so the next run builds its own cache. The selection handler
                        ' then shows the new result if this row is selected.
                        curItemCache.blnProcessed = True
                        objItem.Tag = curItemCache.Clone
                        curItemCache = Nothing
                        lvData_SelectedIndexChanged(Nothing, Nothing)
                    End If
                End If
            End If
        Catch ex As OperationCanceledException
            ' On cancellation, the pane is reset only if the cancelled row is still the single
            ' selection; otherwise the pane already belongs to another row.
            If lvData.SelectedItems.Count = 1 AndAlso lvData.SelectedItems(0) Is objItem Then
                ctrlResult.ShowNoData()
            End If
        Finally
            ' Cleanup always runs: the progress handler is detached, the token disposed and
            ' csCalculate cleared. Clearing csCalculate is what allows the queued row to start
            ' here through a fresh call.
            RemoveHandler PC_Progress.ProgressChanged, AddressOf ProgressChanged
            If csCalculate IsNot Nothing Then
                csCalculate.Dispose()
                csCalculate = Nothing
            End If
            If objQueuePerformNetworkAnalysis IsNot Nothing Then
                PerformNetworkAnalysis(objQueuePerformNetworkAnalysis)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Declared WithEvents so its result, error, warning and message events reach the handlers
    ''' below.
    ''' </summary>
    Private WithEvents ap30b_a4 As New ZendaDor.Coordination.Appendix30B_Annex4
    Private Sub ProgressChanged(ByVal sender As Object, ByVal e As ProgressEventArgs)
        ' Progress reports that arrive after a cancellation request are dropped, so they do not
        ' overwrite the pane.
        If Not csCalculate.IsCancellationRequested Then ctrlResult.ShowProgress(e.intPercent, e.strMessage)
    End Sub
    ''' <summary>
    ''' Each result handler acts only for the current run's direction. Passing results are ignored.
    ''' For failing ones, the cache keeps the result with the highest degradation and merges in the
    ''' overlap frequencies of every failing result. Example: failures with degradations 1.2, 0.8
    ''' and 2.5 keep the 2.5 result but merge all three overlaps. If nothing fails, Data stays
    ''' Nothing.
    ''' </summary>
    Private Sub ap30b_a4_PerformedCalculation_Downlink(ByVal sender As Object, e As Coordination.Appendix30B_Annex4.ResultEventArgs) Handles ap30b_a4.PerformedCalculation_Downlink
        If typCase <> enumDirectionCase.Downlink Then
            'Do not process.
        Else
            If TypeOf e.Result Is Coordination.Appendix30B_Annex4.ResultDownlink Then
                Dim i As Coordination.Appendix30B_Annex4.ResultDownlink = e.Result
                With curItemCache
                    If Not i.Pass Then
                        ' The first failure creates the data object. Later failures replace the
                        ' kept result only when strictly worse, so a tie keeps the earlier result.
                        If .Data Is Nothing OrElse .Data.result.Degradation < i.Degradation Then
                            If .Data Is Nothing Then
                                .Data = New ctrlAppendix30B_Annex4Result.Appendix30BResultData(Nothing, New Frequencies, i)
                            Else
                                .Data.result = i.Clone
                            End If
                        End If
                        .Data.freqDn = .Data.freqDn.Union(i.freq.overlap)
                    End If
                End With
            End If
        End If
    End Sub
    ''' <summary>
    ''' Follows the same rules as the downlink handler, except that overlaps are added to the uplink
    ''' frequencies.
    ''' </summary>
    Private Sub ap30b_a4_PerformedCalculation_Uplink(ByVal sender As Object, e As Coordination.Appendix30B_Annex4.ResultEventArgs) Handles ap30b_a4.PerformedCalculation_Uplink
        If typCase <> enumDirectionCase.Uplink Then
            'Do not process.
        Else
            If TypeOf e.Result Is Coordination.Appendix30B_Annex4.ResultUplink Then
                Dim i As Coordination.Appendix30B_Annex4.ResultUplink = e.Result
                With curItemCache
                    If Not i.Pass Then
                        If .Data Is Nothing OrElse .Data.result.Degradation < i.Degradation Then
                            If .Data Is Nothing Then
                                .Data = New ctrlAppendix30B_Annex4Result.Appendix30BResultData(New Frequencies, Nothing, i)
                            Else
                                .Data.result = i.Clone
                            End If
                        End If
                        .Data.freqUp = .Data.freqUp.Union(i.freq.overlap)
                    End If
                End With
            End If
        End If
    End Sub
    ''' <summary>
    ''' An aggregate result can carry a downlink part, an uplink part or both. Each part that is
    ''' present adds its overlap to its own frequency set, and that set is created first if it is
    ''' missing.
    ''' </summary>
    Private Sub ap30b_a4_PerformedCalculation_Aggregate(ByVal sender As Object, e As Coordination.Appendix30B_Annex4.ResultEventArgs) Handles ap30b_a4.PerformedCalculation_Aggregate
        If typCase <> enumDirectionCase.Aggregate Then
            'Do not process.
        Else
            If TypeOf e.Result Is Coordination.Appendix30B_Annex4.ResultAggregate Then
                Dim i As Coordination.Appendix30B_Annex4.ResultAggregate = e.Result
                With curItemCache
                    If Not i.Pass Then
                        If .Data Is Nothing OrElse .Data.result.Degradation < i.Degradation Then
                            If .Data Is Nothing Then
                                .Data = New ctrlAppendix30B_Annex4Result.Appendix30BResultData(New Frequencies, New Frequencies, i)
                            Else
                                .Data.result = i.Clone
                            End If
                        End If
                        If i.objDown IsNot Nothing Then
                            If .Data.freqDn Is Nothing Then .Data.freqDn = New Frequencies
                            .Data.freqDn = .Data.freqDn.Union(i.objDown.freq.overlap)
                        End If
                        If i.objUp IsNot Nothing Then
                            If .Data.freqUp Is Nothing Then .Data.freqUp = New Frequencies
                            .Data.freqUp = .Data.freqUp.Union(i.objUp.freq.overlap)
                        End If
                    End If
                End With
            End If
        End If
    End Sub
    ''' <summary>
    ''' Errors, messages and warnings from the engine go straight to this control's own interface
    ''' events.
    ''' </summary>
    Private Sub ap30b_a4_ErrorOccured(ByVal sender As Object, e As Coordination.InterfaceDataEventArgs) Handles ap30b_a4.ErrorOccurred
        OnErrorOccurred(e)
    End Sub
    Private Sub ap30b_a4_MessageOccured(ByVal sender As Object, e As Coordination.InterfaceDataEventArgs) Handles ap30b_a4.MessageOccurred
        OnMessageOccurred(e)
    End Sub
    Private Sub ap30b_a4_WarningOccured(ByVal sender As Object, e As Coordination.InterfaceDataEventArgs) Handles ap30b_a4.WarningOccurred
        OnWarningOccurred(e)
    End Sub

#End Region

End Class
