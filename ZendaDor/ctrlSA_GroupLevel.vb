' A WinForms user control that lists group-level satellite data as one row per group and
' administration, and runs a coordination calculation for a row when it is double-clicked.
' Initialize stores the inputs, builds the columns and fills the list through DisplayData, which
' also lowers State through ColourRow. A double-click gives the row a fresh ItemCache and starts
' PerformNetworkAnalysis. That method trims the filing's notice to the row's group on a worker
' thread, then runs whichever calculator Provision selects. The calculator's PerformedCalculation
' handlers collect countries into the shared curItemCache. Only one analysis runs at a time:
' csCalculate marks a run as active, and a request made during a run is queued and started when
' that run ends.
Imports ZendaDor.Coordination.Data
Imports ZendaDor.IFIC_Processing

Public Class ctrlSA_GroupLevel
    Inherits System.Windows.Forms.UserControl
    Implements IFIC_Processing.CoordinationRequirements

#Region "Variables"

    ''' <summary>
    ''' Source of the process state, the group-level data set and the filing notice. Initialize must
    ''' assign it before DisplayData or an analysis reads it.
    ''' </summary>
    Public Data As IFIC_Processing.ItemTag
    ''' <summary>
    ''' Decides which calculator PerformNetworkAnalysis runs and how ColourRow colours rows. Its
    ''' ToString also prefixes export file names.
    ''' </summary>
    Public Provision As Coordination.Space_Coordination_Provision

#End Region

#Region "Properties"

    Public Property Admin As String Implements IFIC_Processing.CoordinationRequirements.Admin
    Public Property Countries As List(Of String)
    Public Property NetworkOrganisation As String Implements IFIC_Processing.CoordinationRequirements.NetworkOrganisation
    ''' <summary>
    ''' Starts at E_NoData. ColourRow only assigns a state when the current one is greater, so
    ''' during a display pass the state only moves down the enum order.
    ''' </summary>
    Private _state As IFIC_Processing.tabState = IFIC_Processing.tabState.E_NoData
    Public Property State As IFIC_Processing.tabState Implements IFIC_Processing.CoordinationRequirements.State
        Get
            Return _state
        End Get
        Set(value As IFIC_Processing.tabState)
            _state = value
            ' StateChanged is raised on every assignment, even when the value does not change.
            OnStateChanged(New IFIC_Processing.StateChangedEventArgs(value))
        End Set
    End Property

#End Region

#Region "Events & Event Handlers"

    ''' <summary>
    ''' These interface events reach the host only through the protected On* raisers below. The two
    ''' calculators' error, warning and message events are forwarded through the same raisers.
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

    ''' <summary>
    ''' Only the export menu icons are set here. The control shows no data until Initialize is
    ''' called.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        toolExportText.Image = FileOperations.FileOperations.ImageTXT
        toolExportCSV.Image = FileOperations.FileOperations.ImageCSV
    End Sub

    ''' <summary>
    ''' Order matters here. Data must be assigned before its SC state and data set are copied, and
    ''' the columns must exist before DisplayData, because DisplayData picks each cell by column
    ''' name. The result pane is reset to its no-item view before the list is refilled.
    ''' </summary>
    Public Sub Initialize(_Admin As String, _NetworkOrganisation As String, _Provision As Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision, _lstCountries As List(Of String), _data As IFIC_Processing.ItemTag)
        Admin = _Admin
        NetworkOrganisation = _NetworkOrganisation
        Countries = _lstCountries
        Provision = New Coordination.Space_Coordination_Provision(_Provision)
        Data = _data
        ' Only the SC state and data set are copied, so analysisITU and dataITU keep their
        ' defaults of NotPerformed and Nothing.
        analysisSC = Data.processStateSC
        dataSC = Data.saDataSC
        Call InitializeColumns()
        ctrlResult.ShowNoItem()
        Call DisplayData()
        Call UpdateButtons()
    End Sub

    Public Sub CancelRunningProcesses()
        ' This only requests cancellation. PerformNetworkAnalysis's Finally block disposes the
        ' source and clears the field.
        If csCalculate IsNot Nothing Then csCalculate.Cancel()
    End Sub

    ''' <summary>
    ''' Overridable raisers, so a subclass can intercept an event before it reaches subscribers.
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

    ''' <summary>
    ''' The headers are built in a collection owned by a throwaway ListView and then cloned into
    ''' lvData, so a header is never shared between two lists. The order fixes "grp_id" at sub-item
    ''' index 2, which PerformNetworkAnalysis and tool_Click read by position.
    ''' </summary>
    Private Sub InitializeColumns()
        Dim objColumns As New ListView.ColumnHeaderCollection(New ListView)
        With objColumns
            .Add("beam", "Beam", 60)
            .Add("direction", "Emi-Rcp", 80)
            .Add("grp_id", "Group ID.", 150)
            .Add("freq", "GHz", 60)
            .Add("adm", "Admin", 60)
            .Add("ctry", "Countries", 150)
        End With
        lvData.Columns.Clear()
        For Each col As ColumnHeader In objColumns
            Dim objNewCol As ColumnHeader = col.Clone
            ' The name is set explicitly because DisplayData matches cells on col.Name.
            objNewCol.Name = col.Name
            objNewCol.TextAlign = HorizontalAlignment.Center
            lvData.Columns.Add(objNewCol)
        Next
    End Sub
    ''' <summary>
    ''' Builds one row for each group and administration pair for which FindItem returns an item,
    ''' replacing the whole list. For example, groups [5,3,5] sort to [3,5,5] and reduce to {3,5}.
    ''' Each admin of group 3 and of group 5 is then looked up, and only pairs that are found become
    ''' rows.
    ''' </summary>
    Private Sub DisplayData()
        Dim objNewItems As New List(Of ListViewItem)

        Dim setGroups As New List(Of Integer)
        If dataSC IsNot Nothing Then setGroups = dataSC.RetrieveGroupList
        setGroups.Sort()

        ' remove duplicates
        Dim setGroups2 As New HashSet(Of Integer)
        If setGroups IsNot Nothing Then
            For Each item In setGroups
                setGroups2.Add(item)
            Next
        End If

        For Each grp_id In setGroups2

            Dim setAdmins As New List(Of String)
            If dataSC IsNot Nothing Then setAdmins = dataSC.RetrieveAdminList(grp_id)
            setAdmins.Sort()

            ' remove duplicates
            Dim setAdmins2 As New HashSet(Of String)
            If setAdmins IsNot Nothing Then
                For Each item In setAdmins
                    setAdmins2.Add(item)
                Next
            End If

            For Each admin As String In setAdmins2

                Dim setCountries As New List(Of String)
                Dim beamITU As SAGrouplevelData.Item = Nothing
                Dim beamSC As SAGrouplevelData.Item = Nothing

                ' setCountries is handed to FindItem and later read for the Countries column, so
                ' whatever FindItem puts into it is what that cell shows.
                If dataSC IsNot Nothing Then beamSC = dataSC.FindItem(admin, grp_id, setCountries)

                If beamSC IsNot Nothing Then

                    Dim objSubItems As New List(Of ctrlListViewExtended.SubItem)

                    ' Besides choosing a row colour, ColourRow may lower State, which raises
                    ' StateChanged while the list is being built.
                    Dim crColour As Nullable(Of Color) = ColourRow(beamITU, beamSC)

                    Dim strBeam As String = beamSC.BeamName
                    Dim strDirection As String = beamSC.Direction.ToString
                    Dim intFreq As Integer = beamSC.Freq

                    For Each col As ColumnHeader In lvData.Columns
                        Dim objSubItem As ctrlListViewExtended.SubItem = Nothing
                        Select Case col.Name
                            Case "beam" : objSubItem = New ctrlListViewExtended.SubItem(strBeam, strBeam)
                            Case "direction" : objSubItem = New ctrlListViewExtended.SubItem(strDirection, strDirection)
                            Case "grp_id" : objSubItem = New ctrlListViewExtended.SubItem(grp_id.ToString, grp_id)
                            Case "freq" : objSubItem = New ctrlListViewExtended.SubItem(intFreq.ToString, intFreq)
                            Case "adm" : objSubItem = New ctrlListViewExtended.SubItem(admin, admin)
                            Case "ctry"
                                Dim ctry As String = ""
                                ' Countries are joined with the current culture's list separator,
                                ' for example ["D","F"] with "," gives "D,F". An empty list leaves
                                ' the cell as "".
                                If setCountries.Count > 0 Then ctry = Join(setCountries.ToArray, Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator)
                                objSubItem = New ctrlListViewExtended.SubItem(ctry, ctry)
                        End Select

                        ' A row colour takes precedence. The cell colour is only computed when the
                        ' row has no colour.
                        Dim crColourCell As Nullable(Of Color) = Nothing
                        If crColour Is Nothing Then
                            crColourCell = ColourCell(beamITU, beamSC, col.Name)
                        End If
                        If crColour IsNot Nothing Then
                            objSubItem.backColor = crColour
                        ElseIf crColourCell IsNot Nothing Then
                            objSubItem.backColor = crColourCell
                        End If
                        If objSubItem IsNot Nothing Then objSubItems.Add(objSubItem)
                    Next

                    ' The tag starts as an empty, unprocessed ItemCache. This lets the
                    ' double-click type check pass, and selecting the row shows the no-data view
                    ' until an analysis completes.
                    Dim objItem As ListViewItem = New ctrlListViewExtended.Item(Nothing, objSubItems).ToItem(lvData.Font)
                    objItem.Tag = New ItemCache
                    objNewItems.Add(objItem)
                End If
            Next
        Next

        ' The list is cleared even when nothing was found. The two panels are toggled so that
        ' exactly one of them, the list or the message, is visible.
        lvData.Items.Clear()
        If objNewItems.Count > 0 Then
            lvData.BeginUpdate()
            lvData.Items.AddRange(objNewItems.ToArray)
            lvData.EndUpdate()

            splitCompatibility.Panel2Collapsed = False
            splitCompatibility.Panel1Collapsed = True
        Else
            ' The refresh button is hidden because this view has nothing to refresh.
            lblCompatibility.Text = "No affected group data found."
            btnCompatibilityRefresh.Visible = False

            splitCompatibility.Panel1Collapsed = False
            splitCompatibility.Panel2Collapsed = True
        End If
    End Sub
    ''' <summary>
    ''' Runs on a worker thread. It returns Nothing when the filing has no notice or no group's
    ''' GroupID equals intGroupID. Otherwise it
    ''' trims adminNotice down to the one beam and group whose GroupID equals intGroupID. If several
    ''' groups match, the last one found is kept.
    ''' </summary>
    Private Function ConstructGroupNoticeData(intGroupID As Integer, ct As Threading.CancellationToken) As cNoticeData
        Dim iNotice As FilingData.NoticeData = Data.iNotice
        If iNotice Is Nothing Then Return Nothing

        ' The notice's data is populated before it is wrapped, and the same token lets a
        ' cancellation stop this step as well.
        Call iNotice.PopulateArt21_13BData(Nothing, ct)
        ' All trimming below works on adminNotice's Beams list and on the Groups list of the
        ' matching beam.
        Dim adminNotice As New cNoticeData(iNotice)

        Dim beamIndex As cBeamData = Nothing
        Dim beamGroup As cGroupData = Nothing
        For Each beam As cBeamData In adminNotice.Beams
            For Each group As cGroupData In beam.Groups
                If group.GroupID IsNot Nothing Then
                    If group.GroupID.Value = intGroupID Then
                        beamIndex = beam
                        beamGroup = group
                    End If
                End If
            Next
        Next

        If beamIndex Is Nothing Then Return Nothing

        ' Both loops run backwards so that RemoveAt does not shift indices still to be visited.
        ' Matching is by reference. For example, with three beams and a match at index 1, indices
        ' 2 and 0 are removed, leaving one beam.
        For indexBeam As Integer = adminNotice.Beams.Count - 1 To 0 Step -1
            If adminNotice.Beams(indexBeam) IsNot beamIndex Then
                adminNotice.Beams.RemoveAt(indexBeam)
            End If
        Next
        For indexGroup As Integer = beamIndex.Groups.Count - 1 To 0 Step -1
            If beamIndex.Groups(indexGroup) IsNot beamGroup Then
                beamIndex.Groups.RemoveAt(indexGroup)
            End If
        Next

        Return adminNotice
    End Function
    ''' <summary>
    ''' Totals the Notices entries across all filings. An empty list gives 0.
    ''' </summary>
    Private Function CountNoticeData(notices As List(Of FilingData)) As Integer
        Dim i As Integer = 0
        For Each iNotice In notices
            For Each noticeA In iNotice.Notices
                i += 1
            Next
        Next
        Return i
    End Function
    Private Sub UpdateButtons()
        ' Browsing needs exactly one selected row, because the group ID is read from that row.
        toolBrowseData.Enabled = False
        If lvData.SelectedItems.Count = 1 Then toolBrowseData.Enabled = True
    End Sub
    ''' <summary>
    ''' When both analyses are Completed, the result depends on which items exist. With both items,
    ''' State drops to B and the row gets no colour. With only the ITU item, State drops to D and
    ''' the row is yellow. With only the SC item, AP30B_6_6 gives A and red, and No23_13B gives C
    ''' and blue. Otherwise, if SC alone is Completed, AP30B_6_6 gives B with no colour and No23_13B
    ''' gives C and blue. If SC is not Completed either, State drops to B.
    ''' </summary>
    Private Function ColourRow(itemITU As SAGrouplevelData.Item, itemSC As SAGrouplevelData.Item) As Nullable(Of Color)
        If analysisITU = ItemTag.enumprocessState.Completed AndAlso
                analysisSC = ItemTag.enumprocessState.Completed Then
            If itemITU IsNot Nothing AndAlso itemSC IsNot Nothing Then
                If State > ZendaDor.IFIC_Processing.tabState.B_SC_ITU Then State = ZendaDor.IFIC_Processing.tabState.B_SC_ITU
                Return Nothing
            ElseIf itemITU IsNot Nothing Then
                If State > ZendaDor.IFIC_Processing.tabState.D_notSC_ITU Then State = ZendaDor.IFIC_Processing.tabState.D_notSC_ITU
                Return frmIFICProcessing.COLOUR_YELLOW
            ElseIf itemSC IsNot Nothing Then
                Select Case Provision.Data
                    Case Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_6
                        If State > ZendaDor.IFIC_Processing.tabState.A_SC_notITU Then State = ZendaDor.IFIC_Processing.tabState.A_SC_notITU
                        Return frmIFICProcessing.COLOUR_RED
                    Case Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No23_13B
                        If State > ZendaDor.IFIC_Processing.tabState.C_SCoptional_notITU Then State = ZendaDor.IFIC_Processing.tabState.C_SCoptional_notITU
                        Return frmIFICProcessing.COLOUR_BLUE
                End Select
            End If
        Else
            If analysisSC = ItemTag.enumprocessState.Completed Then
                Select Case Provision.Data
                    Case Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_6
                        If State > ZendaDor.IFIC_Processing.tabState.B_SC_ITU Then State = ZendaDor.IFIC_Processing.tabState.B_SC_ITU
                    Case Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No23_13B
                        If State > ZendaDor.IFIC_Processing.tabState.C_SCoptional_notITU Then State = ZendaDor.IFIC_Processing.tabState.C_SCoptional_notITU
                        Return frmIFICProcessing.COLOUR_BLUE
                End Select
            ElseIf State > ZendaDor.IFIC_Processing.tabState.B_SC_ITU Then
                State = ZendaDor.IFIC_Processing.tabState.B_SC_ITU
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns Nothing for every input, so cells get a colour only from their row.
    ''' </summary>
    Private Function ColourCell(itemITU As SAGrouplevelData.Item, itemSC As SAGrouplevelData.Item, columnName As String) As Nullable(Of Color)
        Return Nothing
    End Function

    ''' <summary>
    ''' Holds one row's analysis result. blnProcessed decides whether selecting the row shows the
    ''' result.
    ''' </summary>
    <Serializable>
    Public Class ItemCache
        Public iNotice As cNoticeData
        Public lstCountries As New List(Of String)
        Public blnProcessed As Boolean = False
        ''' <summary>
        ''' The country list is copied, but iNotice is the same reference in the original and the
        ''' clone.
        ''' </summary>
        Public Function Clone() As ItemCache
            Dim objClone As New ItemCache
            objClone.iNotice = iNotice
            objClone.lstCountries = New List(Of String)(lstCountries)
            objClone.blnProcessed = blnProcessed
            Return objClone
        End Function
    End Class
    ''' <summary>
    ''' ColourRow compares both process states against Completed.
    ''' </summary>
    Private analysisITU As ItemTag.enumprocessState = ItemTag.enumprocessState.NotPerformed
    Private analysisSC As ItemTag.enumprocessState = ItemTag.enumprocessState.NotPerformed
    Private dataITU As SAGrouplevelData = Nothing
    Private dataSC As SAGrouplevelData = Nothing
    ''' <summary>
    ''' WithEvents wires these calculators to the PerformedCalculation, error, warning and message
    ''' handlers below.
    ''' </summary>
    Private WithEvents art2313b As New Coordination.Article23_13B
    Private WithEvents ap30b_6_6 As New Coordination.Appendix30B_6_6
    ''' <summary>
    ''' The cache of the analysis that is running now. The PerformedCalculation handlers write
    ''' countries into it, so it must be set before either calculator runs.
    ''' </summary>
    Private curItemCache As ItemCache
    ''' <summary>
    ''' A double-click discards any earlier result by giving the row a new ItemCache, so the country
    ''' list is rebuilt from empty.
    ''' </summary>
    Private Sub lvData_DoubleClick(sender As Object, e As EventArgs) Handles lvData.DoubleClick
        If lvData.SelectedItems.Count <> 1 Then
            ctrlResult.ShowNoItem()
            Exit Sub
        End If

        Dim item As ListViewItem = lvData.SelectedItems(0)
        If TypeOf item.Tag IsNot ItemCache Then
            ctrlResult.ShowNoData()
            Exit Sub
        End If

        Dim itemNew As New ItemCache
        item.Tag = itemNew
        Call PerformNetworkAnalysis(item)
    End Sub
    ''' <summary>
    ''' A non-Nothing source means an analysis is running. objPerformNetworkAnalysis is the row
    ''' being analysed, and the queue field holds the last row requested during that run.
    ''' </summary>
    Private csCalculate As Threading.CancellationTokenSource = Nothing
    Private objQueuePerformNetworkAnalysis As ListViewItem = Nothing
    Private objPerformNetworkAnalysis As ListViewItem = Nothing
    ''' <summary>
    ''' When a run is active, the new row is queued, and the current run is cancelled only if the
    ''' new row is a different one. For example, if row A is running and B is double-clicked, B is
    ''' queued and A is cancelled; A's Finally then starts B. Double-clicking A again only queues A,
    ''' so A runs again after the current run finishes.
    ''' </summary>
    Private Async Sub PerformNetworkAnalysis(objItem As ListViewItem)
        If csCalculate IsNot Nothing Then
            objQueuePerformNetworkAnalysis = objItem

            If objItem IsNot objPerformNetworkAnalysis Then
                csCalculate.Cancel()
                Exit Sub
            End If

            Exit Sub
        End If

        ' new process
        objQueuePerformNetworkAnalysis = Nothing
        objPerformNetworkAnalysis = objItem

        Dim objProgress As New Progress(Of Coordination.ProgressEventArgs)
        ' Progress(Of T) posts reports to the context it was created in, here the UI thread, so
        ' ProgressChanged can update the result pane directly.
        AddHandler objProgress.ProgressChanged, AddressOf ProgressChanged
        csCalculate = New Threading.CancellationTokenSource
        Call ctrlResult.ShowLoading(csCalculate)
        Try
            Dim intGroupID As Integer
            ' The group ID comes from column index 2. Text that is not a number jumps to the end
            ' of the Try block, the Finally block still runs, and the row stays unprocessed.
            If Not Integer.TryParse(objItem.SubItems(2).Text, intGroupID) Then GoTo skipItem ' Group ID
            If TypeOf objItem.Tag IsNot ItemCache Then GoTo skipItem
            curItemCache = objItem.Tag

            ' The trimming runs on the thread pool to keep the UI responsive. The lambda reads
            ' csCalculate.Token when it runs.
            Dim taConstructNoticeData As Task(Of cNoticeData) = Task.Run(Function() ConstructGroupNoticeData(intGroupID, csCalculate.Token))
            Await taConstructNoticeData
            curItemCache.iNotice = taConstructNoticeData.Result
            ' If the notice has no matching group, the row is left unprocessed and shows no data.
            If curItemCache.iNotice Is Nothing Then GoTo skipItem

            ' For any other provision value, neither calculator runs, but the row is still marked
            ' as processed below.
            Select Case Provision.Data
                Case Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_6
                    Await Task.Run(Function() ap30b_6_6.Run(Countries, curItemCache.iNotice, objProgress, csCalculate.Token))
                Case Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No23_13B
                    Await Task.Run(Function() art2313b.Run(Countries, curItemCache.iNotice, objProgress, csCalculate.Token))
            End Select

            curItemCache.blnProcessed = True

            ' A clone is stored so the row's tag is separate from the working cache, which is then
            ' released.
            objItem.Tag = curItemCache.Clone
            curItemCache = Nothing

            ' Calls the selection handler directly to show the new result when this row is
            ' selected.
            lvData_SelectedIndexChanged(Nothing, Nothing)

skipItem:
        Catch ex As OperationCanceledException
            If lvData.SelectedItems.Count = 1 AndAlso lvData.SelectedItems(0) Is objItem Then
                ctrlResult.ShowNoData()
            End If
        Finally
            ' The source is disposed and cleared, which lets the next run start. Any queued row is
            ' then started from here.
            RemoveHandler objProgress.ProgressChanged, AddressOf ProgressChanged
            If csCalculate IsNot Nothing Then
                csCalculate.Dispose()
                csCalculate = Nothing
            End If

            If objQueuePerformNetworkAnalysis IsNot Nothing Then
                Call PerformNetworkAnalysis(objQueuePerformNetworkAnalysis)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' A selection change cancels any running analysis first. The pane then shows the cached
    ''' countries and notice only for a single processed row.
    ''' </summary>
    Private Sub lvData_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvData.SelectedIndexChanged

        CancelRunningProcesses()

        If lvData.SelectedItems.Count <> 1 Then
            ctrlResult.ShowNoItem()
        Else

            Dim item As ListViewItem = lvData.SelectedItems(0)
            If TypeOf item.Tag Is ItemCache Then
                Dim itemcache As ItemCache = item.Tag
                If itemcache.blnProcessed Then
                    ctrlResult.UpdateData(itemcache.lstCountries, itemcache.iNotice)
                    lvData.Focus()
                Else
                    ctrlResult.ShowNoData()
                End If
            Else
                ctrlResult.ShowNoData()
            End If
        End If

        UpdateButtons()
    End Sub

    Private Sub ProgressChanged(sender As Object, e As Coordination.ProgressEventArgs)
        ' Reports that arrive after a cancellation request are ignored, so they do not overwrite
        ' the pane.
        If csCalculate.IsCancellationRequested Then Exit Sub
        ctrlResult.ShowProgress(e.intPercent, e.strMessage)
    End Sub
    Private Sub art2313b_PerformedCalculation(sender As Object, e As Coordination.Article23_13B.ResultEventArgs) Handles art2313b.PerformedCalculation
        ' Each reported country is added to the running cache at most once.
        With curItemCache
            If Not .lstCountries.Contains(e.Data.vCountry) Then
                .lstCountries.Add(e.Data.vCountry)
            End If
        End With
    End Sub
    Private Sub art2313b_ErrorOccured(sender As Object, e As Coordination.InterfaceDataEventArgs) Handles art2313b.ErrorOccurred
        ' Calculator errors, messages and warnings are re-raised as this control's own events.
        OnErrorOccurred(e)
    End Sub
    Private Sub art2313b_MessageOccured(sender As Object, e As Coordination.InterfaceDataEventArgs) Handles art2313b.MessageOccurred
        OnMessageOccurred(e)
    End Sub
    Private Sub art2313b_WarningOccured(sender As Object, e As Coordination.InterfaceDataEventArgs) Handles art2313b.WarningOccurred
        OnWarningOccurred(e)
    End Sub
    Private Sub ap30b_6_6_PerformedCalculation(sender As Object, e As Coordination.Appendix30B_6_6.ResultEventArgs) Handles ap30b_6_6.PerformedCalculation
        ' Same collection as the 23.13B handler, but the country is read from e.Result rather than
        ' e.Data.
        With curItemCache
            If Not .lstCountries.Contains(e.Result.vCountry) Then
                .lstCountries.Add(e.Result.vCountry)
            End If
        End With
    End Sub
    Private Sub ap30b_6_6_ErrorOccured(sender As Object, e As Coordination.InterfaceDataEventArgs) Handles ap30b_6_6.ErrorOccurred
        OnErrorOccurred(e)
    End Sub
    Private Sub ap30b_6_6_MessageOccured(sender As Object, e As Coordination.InterfaceDataEventArgs) Handles ap30b_6_6.MessageOccurred
        OnMessageOccurred(e)
    End Sub
    Private Sub ap30b_6_6_WarningOccured(sender As Object, e As Coordination.InterfaceDataEventArgs) Handles ap30b_6_6.WarningOccurred
        OnWarningOccurred(e)
    End Sub

    ''' <summary>
    ''' One handler dispatches on the sender's type and name. The split button's main click reuses
    ''' the text export by calling this handler with toolExportText as the sender.
    ''' </summary>
    Private Sub tool_Click(sender As Object, e As EventArgs) Handles toolBrowseData.Click, toolExportText.Click, toolExportCSV.Click, toolExport.ButtonClick
        If TypeOf sender Is ToolStripButton Then

            Select Case DirectCast(sender, ToolStripButton).Name
                Case toolBrowseData.Name
                    If lvData.SelectedItems.Count = 1 Then
                        Dim strGroupID As String = lvData.SelectedItems(0).SubItems(2).Text
                        ' Raises the browse request with the network name and the selected row's
                        ' group ID. CInt converts the text from column index 2.
                        OnBrowseToInterfererData(New ZendaDor.IFIC_Processing.InterfererDataEventArgs(Data.iNotice.SatelliteNetworkName, CInt(strGroupID)))
                    End If
            End Select

        ElseIf TypeOf sender Is ToolStripSplitButton Then

            Select Case DirectCast(sender, ToolStripSplitButton).Name
                Case toolExport.Name
                    Call tool_Click(toolExportText, Nothing)
            End Select

        ElseIf TypeOf sender Is ToolStripMenuItem Then

            Select Case DirectCast(sender, ToolStripMenuItem).Name
                Case toolExportText.Name
                    ' The file name combines the provision text with " Affected Groups". Text
                    ' export uses tabs, and CSV export uses the culture's list separator. The file
                    ' is opened afterwards only when the parent form is a frmDock.
                    Dim finfo As IO.FileInfo = FileOperations.FileOperations.ConstructOutputFileName(Provision.ToString & " Affected Groups", "txt", True, Nothing)
                    Using fout As New IO.StreamWriter(finfo.FullName)
                        fout.Write(lvData.ExportData(True, False, vbTab, True))
                    End Using
                    If TypeOf ParentForm Is frmDock Then Main.OpenLink(DirectCast(ParentForm, frmDock), finfo.FullName)
                Case toolExportCSV.Name
                    Dim finfo As IO.FileInfo = FileOperations.FileOperations.ConstructOutputFileName(Provision.ToString & " Affected Groups", "csv", True, Nothing)
                    Using fout As New IO.StreamWriter(finfo.FullName)
                        fout.Write(lvData.ExportData(True, False, Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator, True))
                    End Using
                    If TypeOf ParentForm Is frmDock Then Main.OpenLink(DirectCast(ParentForm, frmDock), finfo.FullName)
            End Select

        End If
    End Sub

End Class
