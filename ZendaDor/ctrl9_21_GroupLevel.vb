' Lists the affected groups for one notice and one coordination provision, drawn from ITU and SC
' group-level data, with one row per group and admin, and runs Appendix 5 analyses on them.
' Initialize loads the data and fills the list. Double-clicking a row reduces the entry notice to
' that group, runs ap5 against every home notice and collects the notice indexes it hits in the
' row's ItemCache. Double-clicking one of those hits runs ap5b on that single pair and caches
' per-service-class results in ItemCacheB or ItemCacheC. Both analyzers report through events
' whose handlers write into the current cache field, so each field is set before Run and cleared
' after.
Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports ZendaDor.Coordination
Imports ZendaDor.Coordination.Appendix5
Imports ZendaDor.IFIC_Processing

''' <summary>
''' Serves as one provision tab for a host that talks to it only through the
''' CoordinationRequirements members. Initialize supplies the data, State reports a summary of the
''' row colours, and the events carry navigation, home-data requests and analyzer messages back out.
''' </summary>
Public Class ctrl9_21_GroupLevel
    Implements IFIC_Processing.CoordinationRequirements

    ''' <summary>
    ''' Both analyzers start with every provision switched off and priority use on. Initialize later
    ''' switches on 9.21A or 9.21B alone; any other provision leaves all of them off.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        '' 9.21A Criteria

        ap5.Include9_7 = False
        ap5.Include9_12 = False
        ap5.Include9_12A = False
        ap5.Include9_13 = False
        ap5.Include9_21A = False  '' will be overridden by the Initialize provision argument
        ap5.Include9_21B = False  '' will be overridden by the Initialize provision argument
        ap5.Include9_7Causing = False
        ap5.Include9_7Receiving = False
        ap5.Include9_7_Optional = False
        ap5.UsePriority = True

        ' ap5b gets the same flags as ap5, so the single-pair criteria run uses the same provision
        ' settings as the list-wide analysis.
        ap5b.Include9_7 = False
        ap5b.Include9_12 = False
        ap5b.Include9_12A = False
        ap5b.Include9_13 = False
        ap5b.Include9_21A = False
        ap5b.Include9_21B = False
        ap5b.Include9_7Causing = False
        ap5b.Include9_7Receiving = False
        ap5b.Include9_7_Optional = False
        ap5b.UsePriority = True

        Me.toolExportText.Image = FileOperations.FileOperations.ImageTXT
        Me.toolExportCSV.Image = FileOperations.FileOperations.ImageCSV

    End Sub

    ''' <summary>
    ''' Stays NotApplicable until Initialize replaces it. tool_Click puts its text in export file
    ''' names, and the results double-click handler chooses its view from its Data.
    ''' </summary>
    Public Provision As New Coordination.Space_Coordination_Provision(Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.NotApplicable)
    Public Data As IFIC_Processing.ItemTag

    Public Property Admin As String Implements IFIC_Processing.CoordinationRequirements.Admin

    Public Property NetworkOrganisation As String Implements IFIC_Processing.CoordinationRequirements.NetworkOrganisation

    ''' <summary>
    ''' Call this once before use. It switches the provision on in both analyzers and pulls the
    ''' analysis states and provision-specific group data from the ItemTag. It then builds the
    ''' columns before filling the rows, because DisplayData creates sub-items by walking the column
    ''' names. For example, passing No9_21B sets Include9_21B on ap5 and ap5b and leaves 9.21A off.
    ''' </summary>
    Public Sub Initialize(_Admin As String, _NetworkOrganisation As String, _Provision As Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision, _data As IFIC_Processing.ItemTag)
        Me.Admin = _Admin
        Me.NetworkOrganisation = _NetworkOrganisation
        Me.Data = _data
        Me.Provision = New Coordination.Space_Coordination_Provision(_Provision)

        Select Case _Provision
            Case Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_21A
                Me.ap5.Include9_21A = True
                Me.ap5b.Include9_21A = True
            Case Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_21B
                Me.ap5.Include9_21B = True
                Me.ap5b.Include9_21B = True
        End Select

        ' ColourRow uses these states to decide whether rows are coloured at all. Either group
        ' data result may be Nothing; DisplayData then adds no groups or admins from that side.
        Me.analysisITU = Me.Data.processStateITU
        Me.analysisSC = Me.Data.processStateSC
        Me.dataITU = IFIC_Processing.GroupLevelData.FindDataByProvision(Me.Provision, Me.Data.groupITU)
        Me.dataSC = IFIC_Processing.GroupLevelData.FindDataByProvision(Me.Provision, Me.Data.groupSC)

        Me.InitializeColumns()
        ' The results pane starts in its no-selection view, and UpdateButtons then disables
        ' browsing because nothing is selected yet.
        Me.ctrlResult.ShowNoItem()
        Me.DisplayData()
        Me.UpdateButtons()
    End Sub

    ''' <summary>
    ''' This only requests cancellation. The running PerformNetworkAnalysis catches the
    ''' cancellation, and its Finally block disposes and clears csCalculate.
    ''' </summary>
    Public Sub CancelRunningProcesses()
        If Me.csCalculate IsNot Nothing Then
            Me.csCalculate.Cancel()
        End If
    End Sub

#Region "Events"

    ''' <summary>
    ''' These events implement the interface members. Each one is raised only through its matching
    ''' overridable On method below, with this control as sender.
    ''' </summary>
    Public Event BrowseToHomeData As EventHandler(Of HomeDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.BrowseToHomeData
    Public Event BrowseToInterfererData As EventHandler(Of InterfererDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.BrowseToInterfererData
    Public Event RequestAllHomeData As EventHandler(Of RequestAllHomeDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.RequestAllHomeData
    Public Event RequestHomeData As EventHandler(Of RequestHomeDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.RequestHomeData
    Public Event RequestIndexData As EventHandler(Of RequestIndexDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.RequestIndexData
    Public Event ShowForm As EventHandler(Of ShowFormEventArgs) Implements IFIC_Processing.CoordinationRequirements.ShowForm
    Public Event StateChanged As EventHandler(Of StateChangedEventArgs) Implements IFIC_Processing.CoordinationRequirements.StateChanged
    Public Event ErrorOccurred As EventHandler(Of Coordination.InterfaceDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.ErrorOccurred
    Public Event WarningOccurred As EventHandler(Of Coordination.InterfaceDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.WarningOccurred
    Public Event MessageOccurred As EventHandler(Of Coordination.InterfaceDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.MessageOccurred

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

#Region "Process Data"

    ''' <summary>
    ''' Starts at E_NoData. ColourRow only ever assigns a value lower than the current one, so State
    ''' ends at the lowest value that any row produced.
    ''' </summary>
    Private _state As tabState = tabState.E_NoData
    Public Property State As tabState Implements IFIC_Processing.CoordinationRequirements.State
        Get
            Return _state
        End Get
        Set(value As tabState)
            ' Every assignment raises StateChanged, even when the value is unchanged, so each set
            ' notifies the host.
            _state = value
            Me.OnStateChanged(New StateChangedEventArgs(value))
        End Set
    End Property

    ''' <summary>
    ''' Copied from the ItemTag in Initialize. ColourRow colours rows only when both of these are
    ''' Completed.
    ''' </summary>
    Private analysisITU As ItemTag.enumprocessState = ItemTag.enumprocessState.NotPerformed
    Private analysisSC As ItemTag.enumprocessState = ItemTag.enumprocessState.NotPerformed
    ''' <summary>
    ''' Group-level data for this provision from the ITU and SC sets. Either may be Nothing, and
    ''' DisplayData then treats that side as empty.
    ''' </summary>
    Private dataITU As GroupLevelData = Nothing
    Private dataSC As GroupLevelData = Nothing

#End Region

#Region "Network Analysis"
    ''' <summary>
    ''' Runs the list-wide analysis for a selected group. Its result events add notice indexes into
    ''' curItemCache, so curItemCache and curIndex must be set before each Run.
    ''' </summary>
    Private WithEvents ap5 As New Appendix5

    ''' <summary>
    ''' Held in a row's Tag. iNotice is the entry notice reduced to one group, lstNoticeIndex holds
    ''' the notices the analysis hit, and blnProcessed tells the selection handler whether there is
    ''' a result to show.
    ''' </summary>
    <Serializable>
    Public Class ItemCache
        Public iNotice As Data.cNoticeData
        Public lstNoticeIndex As List(Of ctrlResultByNetwork.NoticeIndex)
        Public blnProcessed As Boolean
        Public Sub New()
            lstNoticeIndex = New List(Of ctrlResultByNetwork.NoticeIndex)
            blnProcessed = False
        End Sub
        ''' <summary>
        ''' Copies the notice index list item by item through each item's Clone, while iNotice is
        ''' shared by reference. A Nothing list on the source gives an empty list on the copy.
        ''' </summary>
        Public Function Clone() As ItemCache
            Dim NewItem As New ItemCache
            With NewItem
                .iNotice = Me.iNotice
                If Me.lstNoticeIndex IsNot Nothing Then
                    For Each Item In Me.lstNoticeIndex
                        .lstNoticeIndex.Add(Item.Clone)
                    Next
                End If
                .blnProcessed = Me.blnProcessed
            End With
            Return NewItem
        End Function
    End Class
    ''' <summary>
    ''' curItemCache is the cache that the ap5 handlers write to during a run. curIndex is the
    ''' position, within the RequestAllHomeData list, of the network now being analysed; it is
    ''' stored in each NoticeIndex and is -1 between runs.
    ''' </summary>
    Private curItemCache As ItemCache
    Private curIndex As Integer = -1
    ''' <summary>
    ''' Non-Nothing while a PerformNetworkAnalysis run is in progress. It acts as the busy flag that
    ''' makes new requests queue instead of starting.
    ''' </summary>
    Private csCalculate As System.Threading.CancellationTokenSource = Nothing
    ''' <summary>
    ''' The row waiting to run after the current one finishes, and the row that is running now. Only
    ''' the latest queued row is kept.
    ''' </summary>
    Private objQueuePerformNetworkAnalysis As ListViewItem = Nothing
    Private objPerformNetworkAnalysis As ListViewItem = Nothing

#End Region

#Region "Criteria Setup"
    ''' <summary>
    ''' Runs the single-pair criteria analysis started by a double-click in the results pane. Its
    ''' handlers write into curItemCacheB or curItemCacheC, depending on the result type.
    ''' </summary>
    Private WithEvents ap5b As New Appendix5

    ''' <summary>
    ''' Holds per-service-class frequency results for one victim notice, keyed by the service class
    ''' name as a string. It also keeps the NoticeIndex it came from, so later clicks can find the
    ''' notice again.
    ''' </summary>
    <Serializable>
    Public Class ItemCacheB
        Public Data As Dictionary(Of String, ctrlFreqResultByCategory.FreqResultData)
        Public objNoticeIndex As ctrlResultByNetwork.NoticeIndex
        Public Sub New(_objNoticeIndex As ctrlResultByNetwork.NoticeIndex)
            Data = New Dictionary(Of String, ctrlFreqResultByCategory.FreqResultData)
            objNoticeIndex = _objNoticeIndex
        End Sub
        ''' <summary>
        ''' The NoticeIndex is cloned and the dictionary is rebuilt with the copy constructor, so
        ''' adding or removing keys on the copy leaves the original untouched. The entries are
        ''' carried over by that constructor rather than through a Clone call.
        ''' </summary>
        Public Function Clone() As ItemCacheB
            Return New ItemCacheB(Me.objNoticeIndex.Clone) With {.Data = New Dictionary(Of String, ctrlFreqResultByCategory.FreqResultData)(Me.Data)}
        End Function
    End Class

    ''' <summary>
    ''' Same shape as ItemCacheB, but each service class keeps Appendix 8 data: up and down
    ''' frequencies plus the result with the largest DeltaToverT.
    ''' </summary>
    <Serializable>
    Public Class ItemCacheC
        Public Data As Dictionary(Of String, ctrlAppendix8ResultByCategory.Appendix8ResultData)
        Public objNoticeIndex As ctrlResultByNetwork.NoticeIndex
        Public Sub New(_objNoticeIndex As ctrlResultByNetwork.NoticeIndex)
            Data = New Dictionary(Of String, ctrlAppendix8ResultByCategory.Appendix8ResultData)
            objNoticeIndex = _objNoticeIndex
        End Sub
        Public Function Clone() As ItemCacheC
            Return New ItemCacheC(Me.objNoticeIndex.Clone) With {.Data = New Dictionary(Of String, ctrlAppendix8ResultByCategory.Appendix8ResultData)(Me.Data)}
        End Function
    End Class

    ''' <summary>
    ''' Set only while ap5b.Run executes inside the results double-click handler, and cleared right
    ''' after. ap5b events raised at any other time would find Nothing here.
    ''' </summary>
    Private curItemCacheB As ItemCacheB
    Private curItemCacheC As ItemCacheC
#End Region

#Region "Initialize and Display Data"

    ''' <summary>
    ''' Builds the headers in a throwaway collection, then clones each one into lvData with centred
    ''' text. The Name keys drive the Select Case in DisplayData. The order also matters: the browse
    ''' and analysis code read the group ID from sub-item index 2, which is the grp_id column.
    ''' </summary>
    Private Sub InitializeColumns()
        Dim colHeader As New ListView.ColumnHeaderCollection(New ListView())
        colHeader.Add("beam", "Beam", 60)
        colHeader.Add("direction", "Emi-Rcp", 80)
        colHeader.Add("grp_id", "Group ID.", 150)
        colHeader.Add("freq", "GHz", 60)
        colHeader.Add("adm", "Admin", 60)

        With Me.lvData
            'header
            .Columns.Clear()

            For Each objColumn As ColumnHeader In colHeader
                Dim objNewCol As ColumnHeader
                objNewCol = CType(objColumn.Clone, ColumnHeader)
                ' Name is copied explicitly, so the key used in the Select Case in DisplayData is
                ' present on the cloned header.
                objNewCol.Name = objColumn.Name
                objNewCol.TextAlign = HorizontalAlignment.Center
                .Columns.Add(objNewCol)
            Next
        End With
    End Sub

    ''' <summary>
    ''' Builds one row for each group and admin pair that has an item in either the ITU or the SC
    ''' data. It then swaps the split panels so that either the list or a no-data message shows.
    ''' </summary>
    Private Sub DisplayData()
        Dim objItems As New List(Of ListViewItem)

        ' First level is all of the Group ID data from both ITU and SC
        Dim lstGroups As New List(Of Integer)
        If dataITU IsNot Nothing Then lstGroups = dataITU.RetrieveGroupList
        Dim lstGroupsSC As New List(Of Integer)
        If dataSC IsNot Nothing Then lstGroupsSC = dataSC.RetrieveGroupList
        ' Union drops repeated IDs and Sort puts them in ascending order. For example, ITU {7, 3}
        ' and SC {3, 9} give 3, 7, 9.
        Dim lstGroupsFull As List(Of Integer) = lstGroups.Union(lstGroupsSC).ToList
        lstGroupsFull.Sort()
        Dim lstDistinctGroups As New HashSet(Of Integer)
        If lstGroupsFull IsNot Nothing Then
            For Each intGroupID As Integer In lstGroupsFull
                lstDistinctGroups.Add(intGroupID)
            Next
        End If

        ' Loop through each Group ID
        For Each intGroupID As Integer In lstDistinctGroups

            ' Admins are merged the same way for each group, so a group listed by only one source
            ' still shows that source's admins.
            Dim lstAdmin As New List(Of String)
            If dataITU IsNot Nothing Then lstAdmin = dataITU.RetrieveAdminList(intGroupID)
            Dim lstAdminSC As New List(Of String)
            If dataSC IsNot Nothing Then lstAdminSC = dataSC.RetrieveAdminList(intGroupID)
            Dim lstAdminFull As List(Of String) = lstAdmin.Union(lstAdminSC).ToList
            lstAdminFull.Sort()
            Dim lstDistinctAdmin As New HashSet(Of String)
            If lstAdminFull IsNot Nothing Then
                For Each sAdmin As String In lstAdminFull
                    lstDistinctAdmin.Add(sAdmin)
                Next
            End If

            ' Loop through each Admin within each Group ID
            For Each sAdmin As String In lstDistinctAdmin
                Dim dataItem As IFIC_Processing.GroupLevelData.Item = Nothing
                If dataITU IsNot Nothing Then dataItem = dataITU.FindItem(sAdmin, intGroupID)
                Dim dataItemSC As IFIC_Processing.GroupLevelData.Item = Nothing
                If dataSC IsNot Nothing Then dataItemSC = dataSC.FindItem(sAdmin, intGroupID)

                ' An admin listed for a group may still have no item in either set for that exact
                ' pair; such pairs produce no row.
                If dataItem IsNot Nothing OrElse dataItemSC IsNot Nothing Then
                    Dim lstSubItems As New List(Of ctrlListViewExtended.SubItem)
                    ' Computing the row colour also lowers State as a side effect, so State
                    ' reflects every row built here.
                    Dim rowColour As Nullable(Of Color) = Me.ColourRow(dataItem, dataItemSC)

                    ' Beam, direction and frequency come from the ITU item when it exists, and
                    ' from the SC item otherwise. The If above ensures that at least one of them
                    ' is present.
                    Dim sBeamName As String = ""
                    If dataItem IsNot Nothing Then
                        sBeamName = dataItem.BeamName
                    Else : sBeamName = dataItemSC.BeamName
                    End If

                    Dim sDirection As String = ""
                    If dataItem IsNot Nothing Then
                        sDirection = dataItem.Direction.ToString
                    Else : sDirection = dataItemSC.Direction.ToString
                    End If

                    ' Assigning Nothing to an Integer gives 0. This is only a starting value,
                    ' because one of the branches below always overwrites it.
                    Dim intFreq As Integer = Nothing
                    If dataItem IsNot Nothing Then
                        intFreq = dataItem.Freq
                    Else : intFreq = dataItemSC.Freq
                    End If

                    ' Sub-items are created in column order by matching each column's Name. A
                    ' column with an unrecognised name gets no sub-item, so the later cells in
                    ' that row move one place left.
                    For Each objColumn As ColumnHeader In Me.lvData.Columns
                        Dim objSubItem As ctrlListViewExtended.SubItem = Nothing

                        Select Case objColumn.Name
                            Case "beam"
                                objSubItem = New ctrlListViewExtended.SubItem(sBeamName, sBeamName)
                            Case "direction"
                                objSubItem = New ctrlListViewExtended.SubItem(sDirection, sDirection)
                            Case "grp_id"
                                objSubItem = New ctrlListViewExtended.SubItem(intGroupID.ToString, intGroupID)
                            Case "freq"
                                objSubItem = New ctrlListViewExtended.SubItem(intFreq.ToString, intFreq)
                            Case "adm"
                                objSubItem = New ctrlListViewExtended.SubItem(sAdmin, sAdmin)
                        End Select

                        ' ColourCell is consulted only when the row has no colour of its own, and
                        ' a row colour always takes precedence over a cell colour.
                        Dim cellColour As Nullable(Of Color) = Nothing
                        If Not rowColour.HasValue Then cellColour = ColourCell(dataItem, dataItemSC, objColumn.Name)
                        If rowColour.HasValue Then
                            objSubItem.backColor = rowColour.Value
                        ElseIf cellColour.HasValue Then
                            objSubItem.backColor = cellColour.Value
                        End If

                        If objSubItem IsNot Nothing Then lstSubItems.Add(objSubItem)
                    Next

                    ' Every row starts with an empty, unprocessed ItemCache, which the selection
                    ' handler treats as having no result yet.
                    Dim objItem As ListViewItem = New ctrlListViewExtended.Item(Nothing, lstSubItems).ToItem(Me.lvData.Font)
                    objItem.Tag = New ItemCache
                    objItems.Add(objItem)
                End If
            Next
        Next

        ' BeginUpdate and EndUpdate wrap the bulk add, so the list repaints once instead of after
        ' each item.
        Me.lvData.Items.Clear()
        If objItems.Count > 0 Then
            Me.lvData.BeginUpdate()
            Me.lvData.Items.AddRange(objItems.ToArray)
            Me.lvData.EndUpdate()

            Me.splitCompatibility.Panel2Collapsed = False
            Me.splitCompatibility.Panel1Collapsed = True
        Else
            ' With no rows, the refresh button is hidden and the message panel takes the list's
            ' place.
            Me.lblCompatibility.Text = "No affected group data found."
            Me.btnCompatibilityRefresh.Visible = False

            Me.splitCompatibility.Panel1Collapsed = False
            Me.splitCompatibility.Panel2Collapsed = True
        End If
    End Sub

#End Region

#Region "Build Data"

    ''' <summary>
    ''' Runs on a worker thread, called from PerformNetworkAnalysis. It loads Appendix 5 data into
    ''' the entry notice, wraps it in a new cNoticeData, and trims that down to the one beam and
    ''' group whose GroupID matches. It returns Nothing when there is no entry notice or no group
    ''' matches. The caller then skips the analysis but still marks the row as processed.
    ''' </summary>
    Private Function ConstructGroupNoticeData(intGroupID As Integer, ct As System.Threading.CancellationToken) As Data.cNoticeData
        ' Find the entry provision notice
        Dim iEntry As FilingData.NoticeData = Me.Data.iNotice
        If iEntry IsNot Nothing Then
            iEntry.PopulateAppendix5Data(Nothing, ct)
            Dim NewGroupNoticeData As New Data.cNoticeData(iEntry)

            ' Remove all beam & group data, except for the specified group id
            Dim retBeam As Data.cBeamData = Nothing
            Dim retGroup As Data.cGroupData = Nothing
            ' The search does not stop at the first match. If the ID appears in several groups,
            ' the last one in beam and group order is kept.
            For Each cBeam As Data.cBeamData In NewGroupNoticeData.Beams
                For Each cGroup As Data.cGroupData In cBeam.Groups
                    If cGroup.GroupID.HasValue AndAlso cGroup.GroupID.Value = intGroupID Then
                        retBeam = cBeam
                        retGroup = cGroup
                    End If
                Next
            Next
            If retBeam Is Nothing Then Return Nothing
            ' Removal runs from the end so that RemoveAt does not shift indexes still to be
            ' visited. Beams and groups are compared by reference against the ones found above.
            For i As Integer = NewGroupNoticeData.Beams.Count - 1 To 0 Step -1
                If NewGroupNoticeData.Beams(i) IsNot retBeam Then NewGroupNoticeData.Beams.RemoveAt(i)
            Next
            For i As Integer = retBeam.Groups.Count - 1 To 0 Step -1
                If retBeam.Groups(i) IsNot retGroup Then retBeam.Groups.RemoveAt(i)
            Next

            Return NewGroupNoticeData
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Counts every notice in every network, including those without a NoticeID that the analysis
    ''' loop skips. The result is the denominator for the progress percentage.
    ''' </summary>
    Private Function CountNoticeData(notices As List(Of FilingData)) As Integer
        Dim ret As Integer = 0
        For Each Item As FilingData In notices
            For Each iNotice As FilingData.NoticeData In Item.Notices
                ret += 1
            Next
        Next
        Return ret
    End Function
#End Region

#Region "Update Buttons"

    ''' <summary>
    ''' Browsing needs exactly one selected row, because it reads that row's group ID.
    ''' </summary>
    Private Sub UpdateButtons()
        Me.toolBrowseData.Enabled = False
        If Me.lvData.SelectedItems.Count = 1 Then
            Me.toolBrowseData.Enabled = True
        End If
    End Sub

#End Region

#Region "Update Colours"

    ''' <summary>
    ''' Returns the row colour and lowers State to match. This applies only when both ITU and SC
    ''' analyses are Completed. Both items present gives no colour and B_SC_ITU. ITU only gives
    ''' yellow and D_notSC_ITU. SC only gives red and A_SC_notITU when a comment is required,
    ''' otherwise blue and C_SCoptional_notITU when a comment is optional, otherwise no colour and
    ''' no change to State. If either analysis is not Completed, no row is coloured and State is
    ''' lowered to B_SC_ITU.
    ''' </summary>
    Private Function ColourRow(itemITU As GroupLevelData.Item, itemSC As GroupLevelData.Item) As Nullable(Of Color)
        If Me.analysisITU = ItemTag.enumprocessState.Completed AndAlso Me.analysisSC = ItemTag.enumprocessState.Completed Then

            If itemITU IsNot Nothing AndAlso itemSC IsNot Nothing Then
                ' The comparison keeps the lowest State reached across all rows. Once an earlier
                ' row has set a value below B_SC_ITU, later rows with both items leave it
                ' unchanged.
                If Me.State > tabState.B_SC_ITU Then
                    Me.State = tabState.B_SC_ITU
                End If
                Return Nothing
            ElseIf itemITU IsNot Nothing Then
                If Me.State > tabState.D_notSC_ITU Then
                    Me.State = tabState.D_notSC_ITU
                End If
                Return frmIFICProcessing.COLOUR_YELLOW
            ElseIf itemSC IsNot Nothing Then
                If itemSC.RequireComment Then
                    If Me.State > tabState.A_SC_notITU Then
                        Me.State = tabState.A_SC_notITU
                    End If
                    Return frmIFICProcessing.COLOUR_RED
                ElseIf itemSC.OptionalComment Then
                    If Me.State > tabState.C_SCoptional_notITU Then
                        Me.State = tabState.C_SCoptional_notITU
                    End If
                    Return frmIFICProcessing.COLOUR_BLUE
                End If
            End If
        Else
            If Me.State > tabState.B_SC_ITU Then
                Me.State = tabState.B_SC_ITU
            End If
        End If
        Return Nothing
    End Function

    Private Function ColourCell(itemITU As GroupLevelData.Item, itemSC As GroupLevelData.Item, columnName As String) As Nullable(Of Color)
        Return Nothing
    End Function

#End Region

#Region "GUI Functions"

    ''' <summary>
    ''' A double-click starts or restarts the analysis for the row. The Tag is replaced by a fresh
    ''' ItemCache, which discards any previous result, and DoEvents lets the loading view paint
    ''' before PerformNetworkAnalysis begins.
    ''' </summary>
    Private Sub lvData_DoubleClick(sender As Object, e As System.EventArgs) Handles lvData.DoubleClick
        If Me.lvData.SelectedItems.Count = 1 Then
            Dim objItem As ListViewItem = Me.lvData.SelectedItems(0)
            If TypeOf objItem.Tag Is ItemCache Then
                Dim objCriteriaChange As New ItemCache
                objItem.Tag = objCriteriaChange

                Me.ctrlResult.ShowLoading()
                Application.DoEvents()
                Me.PerformNetworkAnalysis(objItem)
            Else
                Me.ctrlResult.ShowNoData()
            End If
        Else
            Me.ctrlResult.ShowNoItem()
        End If
    End Sub

    ''' <summary>
    ''' Any selection change cancels a running analysis first. A processed row shows its cached
    ''' notice and index list, and an unprocessed or untagged row shows the no-data view. Anything
    ''' other than exactly one selected row shows the no-item view. PerformNetworkAnalysis also
    ''' calls this with Nothing arguments to refresh the view after a run.
    ''' </summary>
    Private Sub lvData_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles lvData.SelectedIndexChanged
        Me.CancelRunningProcesses()

        If Me.lvData.SelectedItems.Count = 1 Then
            Dim objItem As ListViewItem = Me.lvData.SelectedItems(0)
            If TypeOf objItem.Tag Is ItemCache Then
                Dim objCriteria As ItemCache = DirectCast(objItem.Tag, ItemCache)
                If objCriteria.blnProcessed Then
                    Me.ctrlResult.UpdateData(objCriteria.iNotice, objCriteria.lstNoticeIndex, False)
                    Me.lvData.Focus()
                Else
                    Me.ctrlResult.ShowNoData()
                End If
            Else
                Me.ctrlResult.ShowNoData()
            End If
        Else
            Me.ctrlResult.ShowNoItem()
        End If

        Me.UpdateButtons()
    End Sub

    ''' <summary>
    ''' One handler serves every toolbar item, telling them apart by sender type and then by Name.
    ''' The split button's own click behaves like the text export item, because it calls this
    ''' handler again with that item as the sender.
    ''' </summary>
    Private Sub tool_Click(sender As Object, e As System.EventArgs) Handles toolBrowseData.Click, toolExport.ButtonClick, toolExportCSV.Click, toolExportText.Click
        If TypeOf sender Is ToolStripButton Then
            If DirectCast(sender, ToolStripButton).Name = Me.toolBrowseData.Name AndAlso Me.lvData.SelectedItems.Count = 1 Then
                Dim objItem As ListViewItem = Me.lvData.SelectedItems(0)
                ' Column 2 is grp_id, so strGroupID holds the group ID, and CInt expects it to be
                ' numeric.
                Dim strGroupID As String = objItem.SubItems(2).Text

                ' The entry notice's network name and the row's group ID together tell the host
                ' which interferer group to browse to.
                Me.OnBrowseToInterfererData(New IFIC_Processing.InterfererDataEventArgs(
                                                    Me.Data.iNotice.SatelliteNetworkName,
                                                    CInt(strGroupID)))
            End If
        ElseIf TypeOf sender Is ToolStripSplitButton Then
            If DirectCast(sender, ToolStripSplitButton).Name = Me.toolExport.Name Then
                Me.tool_Click(Me.toolExportText, Nothing)
            End If
        ElseIf TypeOf sender Is ToolStripMenuItem Then
            Select Case DirectCast(sender, ToolStripMenuItem).Name
                Case Me.toolExportText.Name
                    ' The file name is built from the provision text plus a fixed suffix. The
                    ' export is tab-separated, and when the parent form is a frmDock the file is
                    ' opened through Main.OpenLink afterwards.
                    Dim F As IO.FileInfo = FileOperations.FileOperations.ConstructOutputFileName(Me.Provision.ToString & " Affected Groups", "txt", True, Nothing)
                    Using oStreamWriter As New StreamWriter(F.FullName)
                        oStreamWriter.Write(Me.lvData.ExportData(True, False, vbTab, True))
                    End Using

                    If TypeOf (Me.ParentForm) Is frmDock Then Call Main.OpenLink(CType(Me.ParentForm, frmDock), F.FullName)
                Case Me.toolExportCSV.Name
                    Dim F As IO.FileInfo = FileOperations.FileOperations.ConstructOutputFileName(Me.Provision.ToString & " Affected Groups", "csv", True, Nothing)
                    Using oStreamWriter As New StreamWriter(F.FullName)
                        ' The CSV separator is the current culture's list separator, so it is a
                        ' comma under en-US and a semicolon under many European cultures.
                        oStreamWriter.Write(Me.lvData.ExportData(True, False, CultureInfo.CurrentCulture.TextInfo.ListSeparator, True))
                    End Using

                    If TypeOf (Me.ParentForm) Is frmDock Then Call Main.OpenLink(CType(Me.ParentForm, frmDock), F.FullName)
            End Select
        End If
    End Sub

#End Region

#Region "Network Analysis"

    ''' <summary>
    ''' Only one run happens at a time. If a run is active, the new row is queued, replacing any
    ''' earlier queued row. The active run is cancelled unless it is for this same row; in that case
    ''' it finishes and the row runs again afterwards. The Finally block clears csCalculate and then
    ''' starts the queued row, and that run clears the queue when it starts.
    ''' </summary>
    Private Async Sub PerformNetworkAnalysis(objItem As ListViewItem)
        If Me.csCalculate IsNot Nothing Then
            Me.objQueuePerformNetworkAnalysis = objItem
            If objItem IsNot Me.objPerformNetworkAnalysis Then
                Me.csCalculate.Cancel()
            End If
            Return
        End If

        Me.objQueuePerformNetworkAnalysis = Nothing
        Me.objPerformNetworkAnalysis = objItem
        ' The Progress handler only updates the results pane. Progress in this method itself is
        ' reported by calling ShowProgress directly.
        Dim objProgress As New Progress(Of ProgressEventArgs)
        AddHandler objProgress.ProgressChanged, AddressOf Me.ProgressChanged
        Me.csCalculate = New System.Threading.CancellationTokenSource
        Me.ctrlResult.ShowLoading(Me.csCalculate)

        Try
            Try
                Dim intGroupID As Integer
                ' A row whose group cell does not parse, or whose Tag is not an ItemCache, does
                ' nothing apart from the cleanup in Finally.
                If Integer.TryParse(objItem.SubItems(2).Text, intGroupID) AndAlso TypeOf objItem.Tag Is ItemCache Then
                    Me.ctrlResult.ShowProgress(0, "Retrieving data for group " & intGroupID)
                    Me.curItemCache = CType(objItem.Tag, ItemCache)

                    ' The group notice is built off the UI thread. After the Await, execution
                    ' resumes on the UI context before the result is stored.
                    Dim tskGroupNotice As Task(Of Data.cNoticeData) = Task.Run(Function() Me.ConstructGroupNoticeData(intGroupID, Me.csCalculate.Token))
                    Await tskGroupNotice
                    Me.curItemCache.iNotice = tskGroupNotice.Result

                    If Me.curItemCache.iNotice IsNot Nothing Then
                        ' The host fills lstNetworks with all home networks through
                        ' RequestAllHomeData. The list starts empty, so a host that ignores the
                        ' event leaves nothing to analyse.
                        Dim args As New IFIC_Processing.RequestAllHomeDataEventArgs(New List(Of FilingData))
                        Me.OnRequestAllHomeData(args)
                        Dim lstNetworks As List(Of FilingData) = args.lstNetworks

                        Dim intCount As Integer = 0
                        Dim intTotal As Integer = Me.CountNoticeData(lstNetworks)
                        ' For each notice that has an ID, its Appendix 5 data is loaded and ap5 is
                        ' run with it against the group notice. ap5's events add hits into
                        ' curItemCache, tagged with curIndex, the network's position in
                        ' lstNetworks. The percentage is done notices times 100 divided by all
                        ' notices, so 3 of 12 gives 25. With no notices the loop body never runs,
                        ' so a zero total is never used as a divisor.
                        For i As Integer = 0 To lstNetworks.Count - 1
                            For Each iNotice As FilingData.NoticeData In lstNetworks(i).Notices
                                If iNotice.NoticeID.HasValue Then
                                    Me.curIndex = i
                                    Me.ctrlResult.ShowProgress(CInt(intCount * 100 / intTotal), "Retrieving data for " & iNotice.ToString)
                                    Await Task.Run(Function() iNotice.PopulateAppendix5Data(Nothing, Me.csCalculate.Token))

                                    Me.ctrlResult.ShowProgress(CInt(intCount * 100 / intTotal), "Performing Appendix 5 Analysis (vs. " & iNotice.ToString & ")")
                                    Await Task.Run(Function() Me.ap5.Run(New Data.cNoticeData(iNotice), Me.curItemCache.iNotice, Nothing, Me.csCalculate.Token))
                                End If
                                intCount += 1
                            Next
                        Next
                    End If

                    ' The row is marked processed even when no group notice was built, so it then
                    ' shows an empty result rather than staying unprocessed. The Tag gets a clone,
                    ' the shared cache is released, and the call to the selection handler displays
                    ' the result if the row is still selected.
                    Me.curItemCache.blnProcessed = True
                    objItem.Tag = Me.curItemCache.Clone
                    Me.curItemCache = Nothing
                    Me.curIndex = -1
                    Me.lvData_SelectedIndexChanged(Nothing, Nothing)
                End If
            Catch ex As OperationCanceledException
                ' After cancellation, the no-data view is shown only if the cancelled row is still
                ' the selected one, so the view of a newly selected row is not overwritten.
                If lvData.SelectedItems.Count = 1 AndAlso lvData.SelectedItems(0) Is objItem Then
                    Me.ctrlResult.ShowNoData()
                End If
            End Try
        Finally
            RemoveHandler objProgress.ProgressChanged, AddressOf Me.ProgressChanged
            ' csCalculate is cleared before the queued row starts, so that recursive call starts a
            ' new run instead of queuing itself again.
            If Me.csCalculate IsNot Nothing Then
                Me.csCalculate.Dispose()
                Me.csCalculate = Nothing
            End If
            If Me.objQueuePerformNetworkAnalysis IsNot Nothing Then
                Me.PerformNetworkAnalysis(Me.objQueuePerformNetworkAnalysis)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Updates are dropped once cancellation has been requested for the current run.
    ''' </summary>
    Private Sub ProgressChanged(sender As Object, e As ProgressEventArgs)
        If Not Me.csCalculate.IsCancellationRequested Then
            Me.ctrlResult.ShowProgress(e.intPercent, e.strMessage)
        End If
    End Sub

    ''' <summary>
    ''' Handles a double-click on one result notice. The item's Tag may be a bare NoticeIndex or a
    ''' cache from an earlier click; either way, its NoticeIndex is used to ask the host for the
    ''' home notice through RequestHomeData. ap5b then runs synchronously on this thread for that
    ''' notice against the clicked interfering notice, filling the cache field its handlers write
    ''' to. The generated control is handed back in e.ctrl.
    ''' </summary>
    Private Sub ctrlResult_ListViewItemDoubleClick(sender As Object, e As ctrlResultByNetwork.ClickEventArgs) Handles ctrlResult.ListViewItemDoubleClick
        If Me.lvData.SelectedItems.Count = 1 Then
            If TypeOf e.objItem.Tag Is ctrlResultByNetwork.NoticeIndex OrElse TypeOf e.objItem.Tag Is ItemCacheB OrElse TypeOf e.objItem.Tag Is ItemCacheC Then
                Dim objIndex As ctrlResultByNetwork.NoticeIndex = Nothing
                If TypeOf e.objItem.Tag Is ctrlResultByNetwork.NoticeIndex Then
                    objIndex = CType(e.objItem.Tag, ctrlResultByNetwork.NoticeIndex)
                ElseIf TypeOf e.objItem.Tag Is ItemCacheB Then
                    objIndex = CType(e.objItem.Tag, ItemCacheB).objNoticeIndex
                ElseIf TypeOf e.objItem.Tag Is ItemCacheC Then
                    objIndex = CType(e.objItem.Tag, ItemCacheC).objNoticeIndex
                End If

                Dim args As New IFIC_Processing.RequestHomeDataEventArgs(objIndex.Index, objIndex.NoticeID, Nothing)
                Me.OnRequestHomeData(args)
                Dim iNotice As FilingData.NoticeData = args.Notice
                If iNotice Is Nothing Then
                    Me.ctrlResult.ShowMessage_SidePanel("No victim notice data found.")
                    Return
                End If

                ' Under 9.21A, the Appendix 8 view and ItemCacheC are used when both notices are
                ' space service notices. Otherwise, and always under 9.21B, the frequency view and
                ' ItemCacheB are used. Any other provision leaves e.ctrl unset.
                Select Case Me.Provision.Data
                    Case Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_21A
                        If iNotice.NoticeType = FilingData.NoticeData.typNoticeType.SpaceService AndAlso e.iNotice.NoticeType = FilingData.NoticeData.typNoticeType.SpaceService Then
                            Me.Cursor = Windows.Forms.Cursors.WaitCursor

                            Dim ctrlGenerated As New ctrlAppendix8ResultByCategory
                            ctrlGenerated.Category = "Interferer Service"
                            AddHandler ctrlGenerated.ShowForm, AddressOf ctrlGenerated_ShowForm
                            ctrlGenerated.ShowLoading()
                            Application.DoEvents()

                            ' The cache field is set before Run because ap5b's Appendix 8 handlers
                            ' write into curItemCacheC. It is cleared afterwards so that no later
                            ' event writes into it.
                            Me.curItemCacheC = New ItemCacheC(objIndex)

                            Me.ap5b.Run(New Data.cNoticeData(iNotice), e.iNotice, Nothing, Nothing)

                            ' The clicked item's Tag becomes a clone of the cache, so a later
                            ' single click can rebuild the view without running ap5b again.
                            e.objItem.Tag = Me.curItemCacheC.Clone

                            ctrlGenerated.UpdateData(Me.curItemCacheC.Data)
                            Me.curItemCacheC = Nothing

                            Me.Cursor = Windows.Forms.Cursors.Default
                            e.ctrl = ctrlGenerated
                        Else
                            Me.Cursor = Windows.Forms.Cursors.WaitCursor

                            Dim ctrlGenerated As New ctrlFreqResultByCategory
                            ctrlGenerated.Category = "Interferer Service"
                            ctrlGenerated.ShowLoading()
                            Application.DoEvents()

                            ' During this Run, ap5b's 9.21A group handler writes into
                            ' curItemCacheB.
                            Me.curItemCacheB = New ItemCacheB(objIndex)

                            Me.ap5b.Run(New Data.cNoticeData(iNotice), e.iNotice, Nothing, Nothing)

                            e.objItem.Tag = Me.curItemCacheB.Clone

                            ctrlGenerated.UpdateData(Me.curItemCacheB.Data)
                            Me.curItemCacheB = Nothing

                            Me.Cursor = Windows.Forms.Cursors.Default
                            e.ctrl = ctrlGenerated
                        End If
                    Case Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_21B
                        Me.Cursor = Windows.Forms.Cursors.WaitCursor

                        Dim ctrlGenerated As New ctrlFreqResultByCategory
                        ctrlGenerated.Category = "Interferer Service"
                        ctrlGenerated.ShowLoading()
                        Application.DoEvents()

                        Me.curItemCacheB = New ItemCacheB(objIndex)

                        Me.ap5b.Run(New Data.cNoticeData(iNotice), e.iNotice, Nothing, Nothing)

                        e.objItem.Tag = Me.curItemCacheB.Clone

                        ctrlGenerated.UpdateData(Me.curItemCacheB.Data)
                        Me.curItemCacheB = Nothing

                        Me.Cursor = Windows.Forms.Cursors.Default
                        e.ctrl = ctrlGenerated
                End Select
            Else
                Me.ctrlResult.ShowNoData_SidePanel()
            End If
        Else
            Me.ctrlResult.ShowNoItem_SidePanel()
        End If
    End Sub

    ''' <summary>
    ''' Single clicks never run an analysis. A bare NoticeIndex has no cached result and shows the
    ''' no-data side panel, while ItemCacheB and ItemCacheC tags rebuild their views straight from
    ''' the cached dictionaries.
    ''' </summary>
    Private Sub ctrlResult_ListViewItemSingleClick(sender As Object, e As ctrlResultByNetwork.ClickEventArgs) Handles ctrlResult.ListViewItemSingleClick
        If Me.lvData.SelectedItems.Count = 1 Then
            If TypeOf e.objItem.Tag Is ctrlResultByNetwork.NoticeIndex Then
                Me.ctrlResult.ShowNoData_SidePanel()
            ElseIf TypeOf e.objItem.Tag Is ItemCacheB Then
                ' In the cache
                Dim objCriteria As ItemCacheB = CType(e.objItem.Tag, ItemCacheB)
                If objCriteria IsNot Nothing Then
                    Dim ctrlGenerated As New ctrlFreqResultByCategory
                    ctrlGenerated.Category = "Interferer Service"
                    ctrlGenerated.UpdateData(objCriteria.Data)

                    e.ctrl = ctrlGenerated
                End If
            ElseIf TypeOf e.objItem.Tag Is ItemCacheC Then
                ' In the cache
                Dim objCriteria As ItemCacheC = CType(e.objItem.Tag, ItemCacheC)
                If objCriteria IsNot Nothing Then
                    Dim ctrlGenerated As New ctrlAppendix8ResultByCategory
                    ctrlGenerated.Category = "Interferer Service"
                    ' Only the Appendix 8 view is wired to ShowForm, which matches the
                    ' double-click path.
                    AddHandler ctrlGenerated.ShowForm, AddressOf ctrlGenerated_ShowForm
                    ctrlGenerated.UpdateData(objCriteria.Data)

                    e.ctrl = ctrlGenerated
                End If
            Else
                Me.ctrlResult.ShowNoData_SidePanel()
            End If
        Else
            Me.ctrlResult.ShowNoItem_SidePanel()
        End If
    End Sub

    ''' <summary>
    ''' This handler and the two below pass events from child controls on to the host unchanged.
    ''' </summary>
    Private Sub ctrlResult_ShowForm(sender As Object, e As IFIC_Processing.ShowFormEventArgs) Handles ctrlResult.ShowForm
        Me.OnShowForm(e)
    End Sub

    Private Sub ctrlGenerated_ShowForm(sender As Object, e As IFIC_Processing.ShowFormEventArgs)
        Me.OnShowForm(e)
    End Sub

    Private Sub ctrlResult_RequestHomeData(sender As Object, e As IFIC_Processing.RequestHomeDataEventArgs) Handles ctrlResult.RequestHomeData
        Me.OnRequestHomeData(e)
    End Sub


#End Region

#Region "Network Analysis - No 9.21A"


    ''' <summary>
    ''' Records the notice that holds the victim group, found two Parent steps up from e.vGroup,
    ''' together with curIndex as the network position. Contains skips entries that NoticeIndex's
    ''' equality treats as already present. Groups whose notice has no ID are not recorded.
    ''' </summary>
    Private Sub ap5_No9_21A(sender As Object, e As Appendix5.GroupResultEventArgs) Handles ap5.No9_21A
        Dim ret As ItemCache = Me.curItemCache
        If e.vGroup.Parent.Parent.NoticeID.HasValue Then
            Dim objIndex As New ctrlResultByNetwork.NoticeIndex(e.vGroup.Parent.Parent.NoticeID.Value, Me.curIndex)
            If Not ret.lstNoticeIndex.Contains(objIndex) Then
                ret.lstNoticeIndex.Add(objIndex)
            End If
        End If
        ret = Nothing
    End Sub
    ''' <summary>
    ''' For Case II results, the recorded notice depends on the interference type. Causing takes the
    ''' notice three Parent steps above the interfering emission, while none and receiving take the
    ''' victim group's notice. Any other type records nothing, and results that are not Case II or
    ''' not Data9_21 are ignored.
    ''' </summary>
    Private Sub ap5_No9_21A_AP8_CaseII(sender As Object, e As Appendix5.AP8ResultEventArgs) Handles ap5.No9_21A_AP8_CaseII
        If TypeOf e.Data Is Data9_21 AndAlso TypeOf e.Result Is Appendix8.ResultCaseII Then
            Dim result As Appendix8.ResultCaseII = CType(e.Result, Appendix8.ResultCaseII)
            Dim data As Data9_21 = CType(e.Data, Data9_21)
            Dim ret As ItemCache = Me.curItemCache
            Select Case data.blnType
                Case Appendix5.typInterference.typCausing
                    If result.iEmiss.Parent.Parent.Parent.NoticeID.HasValue Then
                        Dim objIndex As New ctrlResultByNetwork.NoticeIndex(result.iEmiss.Parent.Parent.Parent.NoticeID.Value, Me.curIndex)
                        If Not ret.lstNoticeIndex.Contains(objIndex) Then
                            ret.lstNoticeIndex.Add(objIndex)
                        End If
                    End If
                Case Appendix5.typInterference.typNone, Appendix5.typInterference.typReceiving
                    If result.vGroup.Parent.Parent.NoticeID.HasValue Then
                        Dim objIndex As New ctrlResultByNetwork.NoticeIndex(result.vGroup.Parent.Parent.NoticeID.Value, Me.curIndex)
                        If Not ret.lstNoticeIndex.Contains(objIndex) Then
                            ret.lstNoticeIndex.Add(objIndex)
                        End If
                    End If
            End Select
            ret = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Same as the Case II handler, except that the none and receiving case takes the notice three
    ''' Parent steps above result.vES.
    ''' </summary>
    Private Sub ap5_No9_21A_AP8_Downlink(sender As Object, e As Appendix5.AP8ResultEventArgs) Handles ap5.No9_21A_AP8_Downlink
        If TypeOf e.Data Is Data9_21 AndAlso TypeOf e.Result Is Appendix8.ResultCaseI_Downlink Then
            Dim result As Appendix8.ResultCaseI_Downlink = CType(e.Result, Appendix8.ResultCaseI_Downlink)
            Dim data As Data9_21 = CType(e.Data, Data9_21)
            Dim ret As ItemCache = Me.curItemCache
            Select Case data.blnType
                Case Appendix5.typInterference.typCausing
                    If result.iEmiss.Parent.Parent.Parent.NoticeID.HasValue Then
                        Dim objIndex As New ctrlResultByNetwork.NoticeIndex(result.iEmiss.Parent.Parent.Parent.NoticeID.Value, Me.curIndex)
                        If Not ret.lstNoticeIndex.Contains(objIndex) Then
                            ret.lstNoticeIndex.Add(objIndex)
                        End If
                    End If
                Case Appendix5.typInterference.typNone, Appendix5.typInterference.typReceiving
                    If result.vES.Parent.Parent.Parent.NoticeID.HasValue Then
                        Dim objIndex As New ctrlResultByNetwork.NoticeIndex(result.vES.Parent.Parent.Parent.NoticeID.Value, Me.curIndex)
                        If Not ret.lstNoticeIndex.Contains(objIndex) Then
                            ret.lstNoticeIndex.Add(objIndex)
                        End If
                    End If
            End Select
            ret = Nothing
        End If
    End Sub

    Private Sub ap5_No9_21A_AP8_Uplink(sender As Object, e As Appendix5.AP8ResultEventArgs) Handles ap5.No9_21A_AP8_Uplink
        If TypeOf e.Data Is Data9_21 AndAlso TypeOf e.Result Is Appendix8.ResultCaseI_Uplink Then
            Dim result As Appendix8.ResultCaseI_Uplink = CType(e.Result, Appendix8.ResultCaseI_Uplink)
            Dim data As Data9_21 = CType(e.Data, Data9_21)
            Dim ret As ItemCache = Me.curItemCache
            Select Case data.blnType
                Case Appendix5.typInterference.typCausing
                    If result.iEmiss.Parent.Parent.Parent.NoticeID.HasValue Then
                        Dim objIndex As New ctrlResultByNetwork.NoticeIndex(result.iEmiss.Parent.Parent.Parent.NoticeID.Value, Me.curIndex)
                        If Not ret.lstNoticeIndex.Contains(objIndex) Then
                            ret.lstNoticeIndex.Add(objIndex)
                        End If
                    End If
                Case Appendix5.typInterference.typNone, Appendix5.typInterference.typReceiving
                    If result.vGroup.Parent.Parent.NoticeID.HasValue Then
                        Dim objIndex As New ctrlResultByNetwork.NoticeIndex(result.vGroup.Parent.Parent.NoticeID.Value, Me.curIndex)
                        If Not ret.lstNoticeIndex.Contains(objIndex) Then
                            ret.lstNoticeIndex.Add(objIndex)
                        End If
                    End If
            End Select
            ret = Nothing
        End If
    End Sub

#End Region

#Region "Network Analysis - No 9.21B"


    ''' <summary>
    ''' Records the notice in the same way as the 9.21A group handler, for 9.21B group results.
    ''' </summary>
    Private Sub ap5_No9_21B(sender As Object, e As Appendix5.GroupResultEventArgs) Handles ap5.No9_21B
        Dim ret As ItemCache = Me.curItemCache
        If e.vGroup.Parent.Parent.NoticeID.HasValue Then
            Dim objIndex As New ctrlResultByNetwork.NoticeIndex(e.vGroup.Parent.Parent.NoticeID.Value, Me.curIndex)
            If Not ret.lstNoticeIndex.Contains(objIndex) Then
                ret.lstNoticeIndex.Add(objIndex)
            End If
        End If
        ret = Nothing
    End Sub

#End Region

#Region "Network Analysis - Common"

    ''' <summary>
    ''' Errors, messages and warnings from both analyzers are forwarded unchanged to the host.
    ''' </summary>
    Private Sub ap5_ErrorOccured(sender As Object, e As InterfaceDataEventArgs) Handles ap5.ErrorOccurred, ap5b.ErrorOccurred
        Me.OnErrorOccurred(e)
    End Sub

    Private Sub ap5_MessageOccured(sender As Object, e As InterfaceDataEventArgs) Handles ap5.MessageOccurred, ap5b.MessageOccurred
        Me.OnMessageOccurred(e)
    End Sub

    Private Sub ap5_WarningOccured(sender As Object, e As InterfaceDataEventArgs) Handles ap5.WarningOccurred, ap5b.WarningOccurred
        Me.OnWarningOccurred(e)
    End Sub

#End Region

#Region "Criteria - No 9.21A"

    ''' <summary>
    ''' Each service class in the result is converted to its string form with the type's
    ''' TypeConverter and used as the key. A new key starts with empty up and down Frequencies. The
    ''' result's frequencies are then unioned into up or down according to the victim group's beam
    ''' direction, so repeated results for one class accumulate. Directions other than uplink and
    ''' downlink add nothing.
    ''' </summary>
    Private Sub ap5b_No9_21A(sender As Object, e As Appendix5.GroupResultEventArgs) Handles ap5b.No9_21A
        If TypeOf e.Data Is Data9_21 Then
            Dim data As Data9_21 = CType(e.Data, Data9_21)
            Dim ret As ItemCacheB = Me.curItemCacheB
            For Each sClass As FilingData.ServiceClassData.typClass In data.iServiceClasses
                Dim sClassString As String = System.ComponentModel.TypeDescriptor.GetConverter(GetType(FilingData.ServiceClassData.typClass)).ConvertToString(sClass)
                If Not ret.Data.ContainsKey(sClassString) Then
                    ret.Data.Add(sClassString, New ctrlFreqResultByCategory.FreqResultData(New Frequencies(), New Frequencies()))
                End If

                Dim current As ctrlFreqResultByCategory.FreqResultData = ret.Data.Item(sClassString)
                Select Case e.vGroup.Parent.Direction
                    Case FilingData.BeamData.typEmissionDirection.Uplink
                        current.freqUp = current.freqUp.Union(data.freq)
                    Case FilingData.BeamData.typEmissionDirection.Downlink
                        current.freqDn = current.freqDn.Union(data.freq)
                End Select
            Next
            ret = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Works like the 9.21A group handler, but also keeps the result with the largest DeltaToverT
    ''' for each class. An entry with no result takes the first one, and a later result replaces it
    ''' only if it is strictly larger: 4 then 6 keeps 6, and a later 5 leaves 6. Direction comes
    ''' from the victim group's beam.
    ''' </summary>
    Private Sub ap5b_No9_21A_AP8_CaseII(sender As Object, e As Appendix5.AP8ResultEventArgs) Handles ap5b.No9_21A_AP8_CaseII
        If TypeOf e.Data Is Data9_21 AndAlso TypeOf e.Result Is Appendix8.ResultCaseII Then
            Dim result As Appendix8.ResultCaseII = CType(e.Result, Appendix8.ResultCaseII)
            Dim data As Data9_21 = CType(e.Data, Data9_21)
            Dim ret As ItemCacheC = Me.curItemCacheC
            For Each sClass As FilingData.ServiceClassData.typClass In data.iServiceClasses
                Dim sClassString As String = System.ComponentModel.TypeDescriptor.GetConverter(GetType(FilingData.ServiceClassData.typClass)).ConvertToString(sClass)
                If Not ret.Data.ContainsKey(sClassString) Then
                    ret.Data.Add(sClassString, New ctrlAppendix8ResultByCategory.Appendix8ResultData(New Frequencies(), New Frequencies(), Nothing))
                End If

                Dim current As ctrlAppendix8ResultByCategory.Appendix8ResultData = ret.Data.Item(sClassString)
                If current.result Is Nothing OrElse current.result.DeltaToverT < result.Result.DeltaToverT Then
                    current.result = result
                End If

                Select Case result.vGroup.Parent.Direction
                    Case FilingData.BeamData.typEmissionDirection.Uplink
                        current.freqUp = current.freqUp.Union(data.freq)
                    Case FilingData.BeamData.typEmissionDirection.Downlink
                        current.freqDn = current.freqDn.Union(data.freq)
                End Select
            Next
            ret = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Same as the Case II criteria handler, except that direction is read from the beam two Parent
    ''' steps above result.vES.
    ''' </summary>
    Private Sub ap5b_No9_21A_AP8_Downlink(sender As Object, e As Appendix5.AP8ResultEventArgs) Handles ap5b.No9_21A_AP8_Downlink
        If TypeOf e.Data Is Data9_21 AndAlso TypeOf e.Result Is Appendix8.ResultCaseI_Downlink Then
            Dim result As Appendix8.ResultCaseI_Downlink = CType(e.Result, Appendix8.ResultCaseI_Downlink)
            Dim data As Data9_21 = CType(e.Data, Data9_21)
            Dim ret As ItemCacheC = Me.curItemCacheC
            For Each sClass As FilingData.ServiceClassData.typClass In data.iServiceClasses
                Dim sClassString As String = System.ComponentModel.TypeDescriptor.GetConverter(GetType(FilingData.ServiceClassData.typClass)).ConvertToString(sClass)
                If Not ret.Data.ContainsKey(sClassString) Then
                    ret.Data.Add(sClassString, New ctrlAppendix8ResultByCategory.Appendix8ResultData(New Frequencies(), New Frequencies(), Nothing))
                End If

                Dim current As ctrlAppendix8ResultByCategory.Appendix8ResultData = ret.Data.Item(sClassString)
                If current.result Is Nothing OrElse current.result.DeltaToverT < result.Result.DeltaToverT Then
                    current.result = result
                End If

                Select Case result.vES.Parent.Parent.Direction
                    Case FilingData.BeamData.typEmissionDirection.Uplink
                        current.freqUp = current.freqUp.Union(data.freq)
                    Case FilingData.BeamData.typEmissionDirection.Downlink
                        current.freqDn = current.freqDn.Union(data.freq)
                End Select
            Next
            ret = Nothing
        End If
    End Sub

    Private Sub ap5b_No9_21A_AP8_Uplink(sender As Object, e As Appendix5.AP8ResultEventArgs) Handles ap5b.No9_21A_AP8_Uplink
        If TypeOf e.Data Is Data9_21 AndAlso TypeOf e.Result Is Appendix8.ResultCaseI_Uplink Then
            Dim result As Appendix8.ResultCaseI_Uplink = CType(e.Result, Appendix8.ResultCaseI_Uplink)
            Dim data As Data9_21 = CType(e.Data, Data9_21)
            Dim ret As ItemCacheC = Me.curItemCacheC
            For Each sClass As FilingData.ServiceClassData.typClass In data.iServiceClasses
                Dim sClassString As String = System.ComponentModel.TypeDescriptor.GetConverter(GetType(FilingData.ServiceClassData.typClass)).ConvertToString(sClass)
                If Not ret.Data.ContainsKey(sClassString) Then
                    ret.Data.Add(sClassString, New ctrlAppendix8ResultByCategory.Appendix8ResultData(New Frequencies(), New Frequencies(), Nothing))
                End If

                Dim current As ctrlAppendix8ResultByCategory.Appendix8ResultData = ret.Data.Item(sClassString)
                If current.result Is Nothing OrElse current.result.DeltaToverT < result.Result.DeltaToverT Then
                    current.result = result
                End If

                Select Case result.vGroup.Parent.Direction
                    Case FilingData.BeamData.typEmissionDirection.Uplink
                        current.freqUp = current.freqUp.Union(data.freq)
                    Case FilingData.BeamData.typEmissionDirection.Downlink
                        current.freqDn = current.freqDn.Union(data.freq)
                End Select
            Next
            ret = Nothing
        End If
    End Sub

#End Region

#Region "Criteria - No 9.21B"

    ''' <summary>
    ''' Accumulates in the same way as the 9.21A group criteria handler, applied to 9.21B group
    ''' results.
    ''' </summary>
    Private Sub ap5b_No9_21B(sender As Object, e As Appendix5.GroupResultEventArgs) Handles ap5b.No9_21B
        If TypeOf e.Data Is Data9_21 Then
            Dim data As Data9_21 = CType(e.Data, Data9_21)
            Dim ret As ItemCacheB = Me.curItemCacheB
            For Each sClass As FilingData.ServiceClassData.typClass In data.iServiceClasses
                Dim sClassString As String = System.ComponentModel.TypeDescriptor.GetConverter(GetType(FilingData.ServiceClassData.typClass)).ConvertToString(sClass)
                If Not ret.Data.ContainsKey(sClassString) Then
                    ret.Data.Add(sClassString, New ctrlFreqResultByCategory.FreqResultData(New Frequencies(), New Frequencies()))
                End If

                Dim current As ctrlFreqResultByCategory.FreqResultData = ret.Data.Item(sClassString)
                Select Case e.vGroup.Parent.Direction
                    Case FilingData.BeamData.typEmissionDirection.Uplink
                        current.freqUp = current.freqUp.Union(data.freq)
                    Case FilingData.BeamData.typEmissionDirection.Downlink
                        current.freqDn = current.freqDn.Union(data.freq)
                End Select
            Next
            ret = Nothing
        End If
    End Sub

#End Region

End Class
