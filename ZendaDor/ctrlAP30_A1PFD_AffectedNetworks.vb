' Lists the networks affected by one interfering notice under a single Appendix 30 Annex 1
' provision. Rows are coloured by whether the ITU and SC notice data include each network, and a
' double-clicked row gets its own Annex 1 calculation. The host supplies notice indexes and notice
' data through the RequestIndexData and RequestHomeData events, which this control raises and then
' reads back from the event arguments. Initialize must run after construction: it picks the
' provision flag, loads the notice-level data, builds the columns, fills the list and derives
' State. A calculation stores its result in the row's ItemCache tag, and csCalculate with the
' queued item lets only one calculation run at a time.
Imports System.ComponentModel
Imports System.IO
Imports System.Threading
Imports ZendaDor.Coordination
Imports ZendaDor.Coordination.Data
Imports ZendaDor.FilingData
Imports ZendaDor.IFIC_Processing

Public Class ctrlAP30_A1PFD_AffectedNetworks
    Implements IFIC_Processing.CoordinationRequirements

    ''' <summary>
    ''' Built in Initialize. Its Data value picks the Annex 1 provision flag, it keys the
    ''' notice-level data lookup, and its text starts the export file names.
    ''' </summary>
    Public Provision As Space_Coordination_Provision = Nothing
    ''' <summary>
    ''' Supplied in Initialize. It gives the interfering notice (iNotice), both process states, and
    ''' the ITU and SC notices that the listed networks are looked up in.
    ''' </summary>
    Public Data As ItemTag

    Public Property Admin As String Implements CoordinationRequirements.Admin
    Public Property NetworkOrganisation As String Implements CoordinationRequirements.NetworkOrganisation

    ''' <summary>
    ''' Starts at E_NoData. ColourRow only ever lowers it while DisplayData builds rows.
    ''' </summary>
    Private _state As tabState = tabState.E_NoData
    Public Property State As tabState Implements CoordinationRequirements.State
        Get
            Return Me._state
        End Get
        Set(value As tabState)
            ' StateChanged is raised on every assignment, even when the value does not change.
            Me._state = value
            Me.OnStateChanged(New StateChangedEventArgs(value))
        End Set
    End Property

    Public Event BrowseToHomeData As EventHandler(Of HomeDataEventArgs) Implements CoordinationRequirements.BrowseToHomeData
    Public Event BrowseToInterfererData As EventHandler(Of InterfererDataEventArgs) Implements CoordinationRequirements.BrowseToInterfererData
    Public Event RequestAllHomeData As EventHandler(Of RequestAllHomeDataEventArgs) Implements CoordinationRequirements.RequestAllHomeData
    Public Event RequestHomeData As EventHandler(Of RequestHomeDataEventArgs) Implements CoordinationRequirements.RequestHomeData
    Public Event RequestIndexData As EventHandler(Of RequestIndexDataEventArgs) Implements CoordinationRequirements.RequestIndexData
    Public Event ShowForm As EventHandler(Of ShowFormEventArgs) Implements CoordinationRequirements.ShowForm
    Public Event StateChanged As EventHandler(Of StateChangedEventArgs) Implements CoordinationRequirements.StateChanged

    Public Event ErrorOccurred As EventHandler(Of InterfaceDataEventArgs) Implements CoordinationRequirements.ErrorOccurred
    Public Event WarningOccurred As EventHandler(Of InterfaceDataEventArgs) Implements CoordinationRequirements.WarningOccurred
    Public Event MessageOccurred As EventHandler(Of InterfaceDataEventArgs) Implements CoordinationRequirements.MessageOccurred

    ''' <summary>
    ''' Copied from Data in Initialize. ColourRow colours rows only when both of these are
    ''' Completed.
    ''' </summary>
    Private analysisITU As ItemTag.enumprocessState = ItemTag.enumprocessState.NotPerformed
    Private analysisSC As ItemTag.enumprocessState = ItemTag.enumprocessState.NotPerformed
    ''' <summary>
    ''' Either of these can stay Nothing when the notice has no data for the provision. DisplayData
    ''' then treats that source as an empty notice list.
    ''' </summary>
    Private dataSC As NoticeLevelData = Nothing
    Private dataITU As NoticeLevelData = Nothing

    ''' <summary>
    ''' One shared calculator, reused for every row's analysis. WithEvents lets the
    ''' PerformedCalculation, error, warning and message handlers below receive its results.
    ''' </summary>
    Private WithEvents ap30_a1 As New Appendix30_Annex1

    Public Sub New()

        ' This call is required by the designer.
        Me.InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ap30_a1.UsePriority = True
        ' All provision-specific inclusions start off, so Initialize can switch on the one that
        ' matches the provision. Priority stays on for every run.
        ap30_a1.Include411C = False
        ap30_a1.Include411E = False
        ap30_a1.Include423A = False
        ap30_a1.Include423B = False
        ap30_a1.Include423E6 = False
        ap30_a1.Include423E7 = False
        ap30_a1.Include423F = False

        toolExportText.Image = FileOperations.FileOperations.ImageTXT
        toolExportCSV.Image = FileOperations.FileOperations.ImageCSV

    End Sub

    ''' <summary>
    ''' The order matters. DisplayData reads dataITU and dataSC and builds sub-items by walking
    ''' lvData.Columns, so the lookups and InitializeColumns must run before it.
    ''' </summary>
    Public Sub Initialize(_Admin As String, _NetworkOrganisation As String, _prov As Space_Coordination_Provision.enumSpace_Coordination_Provision, _data As ItemTag)
        Me.Admin = _Admin
        Me.NetworkOrganisation = _NetworkOrganisation
        Me.Data = _data
        Me.Provision = New Space_Coordination_Provision(_prov)

        ' Only these six provision values switch on an inclusion flag. Any other value leaves
        ' every flag off.
        Select Case Provision.Data
            Case Space_Coordination_Provision.enumSpace_Coordination_Provision.AP304_1_1C
                ap30_a1.Include411C = True

            Case Space_Coordination_Provision.enumSpace_Coordination_Provision.AP304_1_1E
                ap30_a1.Include411E = True

            Case Space_Coordination_Provision.enumSpace_Coordination_Provision.AP304_2_3A
                ap30_a1.Include423A = True

            Case Space_Coordination_Provision.enumSpace_Coordination_Provision.AP304_2_3B
                ap30_a1.Include423B = True

            Case Space_Coordination_Provision.enumSpace_Coordination_Provision.AP304_2_3E6
                ap30_a1.Include423E6 = True

            Case Space_Coordination_Provision.enumSpace_Coordination_Provision.AP304_2_3F
                ap30_a1.Include423F = True

        End Select

        Me.analysisITU = Me.Data.processStateITU
        Me.analysisSC = Me.Data.processStateSC

        ' FindDataByProvision may return Nothing, and DisplayData and ColourRow are written to
        ' accept that.
        Me.dataITU = NoticeLevelData.FindDataByProvision(Me.Provision, Me.Data.noticeITU)
        Me.dataSC = NoticeLevelData.FindDataByProvision(Me.Provision, Me.Data.noticeSC)

        Me.InitializeColumns()

        ' The result pane says no item is selected until the user picks a row.
        Me.ctrlResult.ShowNoItem()

        Me.DisplayData()

        Me.UpdateButtons()

    End Sub

    ''' <summary>
    ''' This only signals cancellation. The running PerformNetworkAnalysis catches the
    ''' OperationCanceledException, and its Finally disposes and clears csCalculate. Every selection
    ''' change calls this method.
    ''' </summary>
    Public Sub CancelRunningProcesses()
        If Me.csCalculate IsNot Nothing Then
            Me.csCalculate.Cancel()
        End If

    End Sub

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

    Private Sub InitializeColumns()
        ' The headers are first built in a throwaway collection on a new ListView, then cloned
        ' into lvData. The order fixes the sub-item indexes used elsewhere: index 2 is the network
        ' name and index 7 is the notice ID.
        Dim columns As New Windows.Forms.ListView.ColumnHeaderCollection(New Windows.Forms.ListView())
        columns.Add("adm", "Admin", 60)
        columns.Add("netOrg", "Sat. Org.", 60)
        columns.Add("netName", "Sat. Network.", 130)
        columns.Add("orbPos", "Orb. Long.", 65)
        columns.Add("orbSep", "Orb. Sep.", 65)
        columns.Add("ntfRsn", "Ntf. Rsn.", 60)
        columns.Add("status", "A/T", 40)
        columns.Add("ntcID", "Id. No.", 75)

        Me.lvData.Columns.Clear()

        For Each column As Windows.Forms.ColumnHeader In columns
            Dim objColumn As Windows.Forms.ColumnHeader = DirectCast(column.Clone(), Windows.Forms.ColumnHeader)
            ' DisplayData chooses each cell's content by the column Name, so the copy must carry
            ' the same Name.
            objColumn.Name = column.Name
            objColumn.TextAlign = Windows.Forms.HorizontalAlignment.Center
            Me.lvData.Columns.Add(objColumn)

        Next column

    End Sub

    ''' <summary>
    ''' Builds one row per notice ID and index pair that the ITU or SC data lists and for which the
    ''' host returns a notice. It then shows either the list or a "no data" message.
    ''' </summary>
    Private Sub DisplayData()

        Dim objItems As New List(Of Windows.Forms.ListViewItem)

        Dim itemITU As New List(Of Integer)
        If Me.dataITU IsNot Nothing Then itemITU = Me.dataITU.RetrieveNoticeList
        Dim itemSC As New List(Of Integer)
        If Me.dataSC IsNot Nothing Then itemSC = Me.dataSC.RetrieveNoticeList

        ' Union drops duplicates, and Sort orders the IDs ascending. For example, ITU {12, 5} and
        ' SC {5, 9} give {5, 9, 12}.
        Dim lstItem As List(Of Integer) = itemITU.Union(itemSC).ToList
        lstItem.Sort()

        Dim sortedItems As New HashSet(Of Integer)
        If lstItem IsNot Nothing Then
            For Each intItem In lstItem
                sortedItems.Add(intItem)
            Next
        End If

        For Each noticeID As Integer In sortedItems
            ' The host fills lstIndex with the indexes it holds for this notice ID. An empty list
            ' yields no row for that notice.
            Dim indexArgs As New RequestIndexDataEventArgs(noticeID, New List(Of Integer))
            Me.OnRequestIndexData(indexArgs)
            Dim lstIndex As List(Of Integer) = indexArgs.lstIndex

            Dim cItemITU As NoticeLevelData.Item = Nothing
            ' The ITU item is found by notice ID alone, so one ITU match applies to every index of
            ' the notice. SC items are matched per index and notice ID.
            If Me.dataITU IsNot Nothing Then cItemITU = Me.dataITU.FindItem(noticeID)

            For Each index As Integer In lstIndex
                Dim cItemSC As NoticeLevelData.Item = Nothing
                If Me.dataSC IsNot Nothing Then cItemSC = Me.dataSC.FindItem(index, noticeID)

                If cItemITU IsNot Nothing OrElse cItemSC IsNot Nothing Then
                    Dim hde As New RequestHomeDataEventArgs(index, noticeID, Nothing)
                    ' The host fills hde.Notice. When it stays Nothing, no row is added for this
                    ' pair.
                    OnRequestHomeData(hde)

                    Dim cNotice As FilingData.NoticeData = hde.Notice
                    If cNotice IsNot Nothing Then
                        Dim lstSubItems As New List(Of ctrlListViewExtended.SubItem)
                        ' Computed once per row and applied to every cell. This call also lowers
                        ' State as a side effect.
                        Dim backColour As Color? = Me.ColourRow(cItemITU, cItemSC)
                        For Each objColumn As Windows.Forms.ColumnHeader In Me.lvData.Columns

                            Dim objSubItem As ctrlListViewExtended.SubItem = Nothing
                            Select Case objColumn.Name
                                Case "adm"
                                    objSubItem = New ctrlListViewExtended.SubItem(cNotice.Admin, cNotice.Admin)

                                Case "netOrg"
                                    objSubItem = New ctrlListViewExtended.SubItem(cNotice.NetworkOrganisation, cNotice.NetworkOrganisation)

                                Case "netName"
                                    objSubItem = New ctrlListViewExtended.SubItem(cNotice.SatelliteNetworkName, cNotice.SatelliteNetworkName)

                                Case "orbPos"
                                    objSubItem = New ctrlListViewExtended.SubItem(Me.OrbitalPosition(cNotice.OrbitalPosition), cNotice.OrbitalPosition)

                                Case "orbSep"
                                    ' The separation needs both orbital positions. A
                                    ' non-geostationary notice on either side shows "-".
                                    If cNotice.OrbitalPosition.HasValue AndAlso Me.Data.iNotice.OrbitalPosition.HasValue Then
                                        Dim orbSep As Single = FilingData.GeoData.OrbitalSeparation(cNotice.OrbitalPosition.Value, Me.Data.iNotice.OrbitalPosition.Value)
                                        objSubItem = New ctrlListViewExtended.SubItem(orbSep.ToString, orbSep)
                                    Else
                                        objSubItem = New ctrlListViewExtended.SubItem("-", "-")
                                    End If

                                Case "ntfRsn"
                                    Dim ntfRsn As FilingData.NoticeData.typNotificationReason = cNotice.NotificationReason
                                    objSubItem = New ctrlListViewExtended.SubItem(ntfRsn.ToString, cNotice.NotificationReason)

                                Case "status"
                                    ' Only a ProcessingStatus that parses to the integer 50 shows
                                    ' "A". For example, "50" gives "A", while "40", "" or
                                    ' non-numeric text give "T".
                                    Dim status As String = "T"
                                    Dim val As Integer
                                    If Integer.TryParse(cNotice.ProcessingStatus, val) Then
                                        If val = 50 Then status = "A"
                                    End If
                                    objSubItem = New ctrlListViewExtended.SubItem(status, status)

                                Case "ntcID"
                                    objSubItem = New ctrlListViewExtended.SubItem(cNotice.NoticeID.ToString, cNotice.NoticeID)

                            End Select

                            Dim backColourCell As Color? = ColourCell(cItemITU, cItemSC, objColumn.Name)
                            ' The row colour takes precedence, and the cell colour is used only
                            ' when the row has none.
                            If backColour IsNot Nothing Then
                                objSubItem.backColor = backColour.Value
                            ElseIf backColourCell IsNot Nothing Then
                                objSubItem.backColor = backColourCell.Value

                            End If

                            If objSubItem IsNot Nothing Then
                                lstSubItems.Add(objSubItem)

                            End If

                        Next

                        Dim objListItem As ListViewItem = New ctrlListViewExtended.Item(Nothing, lstSubItems).ToItem(Me.lvData.Font)
                        ' The tag starts with only the index. The analysis later fills in Data and
                        ' blnProcessed, and the selection, browse and analysis code all require
                        ' the tag to be an ItemCache.
                        objListItem.Tag = New ItemCache(index)
                        objItems.Add(objListItem)

                    End If

                End If

            Next

        Next

        ' The list is replaced in one AddRange between BeginUpdate and EndUpdate, so it repaints
        ' once.
        Me.lvData.Items.Clear()

        If objItems.Count > 0 Then
            Me.lvData.BeginUpdate()
            Me.lvData.Items.AddRange(objItems.ToArray)
            Me.lvData.EndUpdate()

            ' Exactly one panel is visible: Panel2 holds the list and Panel1 holds the message
            ' label.
            Me.splitCompatibility.Panel2Collapsed = False
            Me.splitCompatibility.Panel1Collapsed = True

        Else
            Me.lblCompatibility.Text = "No affected network data found."

            Me.btnCompatibilityRefresh.Visible = False
            Me.splitCompatibility.Panel1Collapsed = False
            Me.splitCompatibility.Panel2Collapsed = True

        End If


    End Sub

    ''' <summary>
    ''' A negative longitude is shown as West and anything else as East, using the absolute value.
    ''' For example, -30.5 gives "30.5 W", 0 gives "0 E" and Nothing gives "NGSO".
    ''' </summary>
    Private Function OrbitalPosition(orbPos As Single?) As String
        If orbPos IsNot Nothing Then
            Return If(CBool(orbPos < 0), Math.Abs(CSng(orbPos)).ToString & " W", Math.Abs(CSng(orbPos)).ToString & " E")
        Else
            Return "NGSO"
        End If

    End Function


    ''' <summary>
    ''' The browse and analysis tools work only with exactly one selected row. The three analysis
    ''' menu items follow each module's availability, but only while a single row is selected.
    ''' </summary>
    Private Sub UpdateButtons()

        Me.toolBrowseData.Enabled = False
        Me.toolAnalysis.Enabled = False

        If Me.lvData.SelectedItems.Count = 1 Then
            Me.toolBrowseData.Enabled = True
            Me.toolAnalysis.Enabled = True

            Me.mnuAnalysisAP8.Enabled = Main.MODULE_AP8.Available
            Me.mnuAnalysisCI.Enabled = Main.MODULE_CI.Available
            Me.mnuAnalysisPFD.Enabled = Main.MODULE_PFD.Available

        End If

    End Sub


    ''' <summary>
    ''' State only moves to a lower tabState value here, so after DisplayData it reflects the most
    ''' significant row found. With both analyses Completed: ITU and SC gives B with no colour, ITU
    ''' only gives D and yellow, SC needing a comment gives A and red, SC optional gives C and blue,
    ''' and any other SC item leaves both unchanged.
    ''' </summary>
    Private Function ColourRow(itemITU As NoticeLevelData.Item, itemSC As NoticeLevelData.Item) As Color?
        Dim bColor As Color?
        If Me.analysisITU = ItemTag.enumprocessState.Completed AndAlso Me.analysisSC = ItemTag.enumprocessState.Completed Then
            If itemITU IsNot Nothing AndAlso itemSC IsNot Nothing Then
                If Me.State > tabState.B_SC_ITU Then Me.State = tabState.B_SC_ITU

            ElseIf itemITU IsNot Nothing Then
                If Me.State > tabState.D_notSC_ITU Then Me.State = tabState.D_notSC_ITU
                bColor = frmIFICProcessing.COLOUR_YELLOW

            ElseIf itemSC IsNot Nothing Then
                If itemSC.RequireComment Then
                    If Me.State > tabState.A_SC_notITU Then Me.State = tabState.A_SC_notITU
                    bColor = frmIFICProcessing.COLOUR_RED

                ElseIf itemSC.OptionalComment Then
                    If Me.State > tabState.C_SCoptional_notITU Then Me.State = tabState.C_SCoptional_notITU
                    bColor = frmIFICProcessing.COLOUR_BLUE

                End If
            End If
        Else
            ' When either analysis is not Completed, every listed row caps State at B_SC_ITU and
            ' gets no row colour.
            If Me.State > tabState.B_SC_ITU Then Me.State = tabState.B_SC_ITU
        End If

        Return bColor
    End Function

    Private Function ColourCell(itemITU As NoticeLevelData.Item, itemSC As NoticeLevelData.Item, columnName As String) As Color?
        Dim bColor As Color?
        Return bColor

    End Function

    ''' <summary>
    ''' Set by PerformNetworkAnalysis before the calculator runs. ap30_a1_PerformedCalculation
    ''' writes into it, and it is cleared once the result is copied to the row tag.
    ''' </summary>
    Private curItemCache As ItemCache

    <Serializable()> _
    Private Class ItemCache
        Public Data As ctrlAppendix30_Annex1Result.Appendix30ResultData
        ''' <summary>
        ''' Stays -1 only for the parameterless constructor, which Clone uses before copying the
        ''' real index.
        ''' </summary>
        Public Index As Integer = -1
        Public blnProcessed As Boolean = False

        Public Sub New()
        End Sub

        Public Sub New(intIndex As Integer)
            Me.Index = intIndex

        End Sub

        Public Function Clone() As ItemCache
            Dim objClone As New ItemCache

            With objClone
                ' Data is copied through its own Clone when present, so the stored copy does not
                ' share the object the live cache keeps writing to.
                If Me.Data IsNot Nothing Then .Data = Me.Data.Clone
                .Index = Me.Index
                .blnProcessed = Me.blnProcessed

            End With

            Return objClone

        End Function

    End Class

    ''' <summary>
    ''' The call leaves curItemCache alone, so the cache that ap30_a1_PerformedCalculation writes
    ''' into is not changed.
    ''' </summary>
    Private Function RetrieveVictimInterfererData(ByRef vNotice As NoticeData, ByRef iNotice As NoticeData) As Boolean
        'Retrieve the Interferer Data
        If Me.lvData.SelectedItems.Count = 1 Then
            Dim objItem As ListViewItem = Me.lvData.SelectedItems.Item(0)
            Dim ntcID As Integer
            ' Column 7 is the Id. No. column, so a non-numeric cell makes the method return False.
            If TypeOf objItem.Tag Is ItemCache AndAlso Integer.TryParse(objItem.SubItems(7).Text, ntcID) Then
                If TypeOf objItem.Tag Is ItemCache Then
                    Dim selCache As ItemCache = DirectCast(objItem.Tag, ItemCache)

                    ' The interferer is always the notice this tab was initialised with. The
                    ' victim is the selected network's notice, as supplied by the host.
                    iNotice = Me.Data.iNotice

                    Dim hde As New RequestHomeDataEventArgs(selCache.Index, ntcID, Nothing)
                    Me.OnRequestHomeData(hde)
                    vNotice = hde.Notice

                    ' True is returned once the host has been asked, even if it left Notice as
                    ' Nothing. The caller passes vNotice on as received.
                    Return True
                End If
            End If
        End If

        Return False
    End Function

    Private Sub lvData_DoubleClick(sender As Object, e As System.EventArgs) Handles lvData.DoubleClick
        If lvData.SelectedItems.Count = 1 Then
            Dim objItem = lvData.SelectedItems.Item(0)
            If TypeOf objItem.Tag Is ItemCache Then
                Dim vCache As ItemCache = DirectCast(objItem.Tag, ItemCache)
                ' A fresh cache keeps only the index, so the new run starts from empty results
                ' instead of adding to an earlier one.
                vCache = New ItemCache(vCache.Index)
                objItem.Tag = vCache

                Me.ctrlResult.ShowLoading()
                ' DoEvents lets the loading view paint before PerformNetworkAnalysis starts its
                ' first await.
                Windows.Forms.Application.DoEvents()

                PerformNetworkAnalysis(objItem)

            Else
                Me.ctrlResult.ShowNoData()

            End If

        Else
            Me.ctrlResult.ShowNoItem()

        End If

    End Sub

    ''' <summary>
    ''' Any running calculation is cancelled first, then the pane shows the cached result for a
    ''' processed row. PerformNetworkAnalysis also calls this with Nothing arguments to refresh the
    ''' pane after a run.
    ''' </summary>
    Private Sub lvData_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles lvData.SelectedIndexChanged
        Me.CancelRunningProcesses()

        'Retrieve the Interferer & Victim Data
        If lvData.SelectedItems.Count = 1 Then
            'Get the currently selected item
            Dim item As ListViewItem = lvData.SelectedItems(0)
            If TypeOf item.Tag Is ItemCache Then
                ' This local shadows the curItemCache field, so reading the selection never
                ' disturbs the cache a running calculation writes into.
                Dim curItemCache As ItemCache = DirectCast(item.Tag, ItemCache)
                If curItemCache.blnProcessed Then
                    Me.ctrlResult.UpdateData(curItemCache.Data)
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
    ''' Dispatches on the sender's type and then its Name. The browse button, the export split
    ''' button and its items, and the three analysis menu items all share this handler.
    ''' </summary>
    Private Sub tool_Click(sender As Object, e As EventArgs) Handles _
        toolBrowseData.Click, _
        toolExport.ButtonClick, toolExportCSV.Click, toolExportText.Click, _
        mnuAnalysisAP8.Click, mnuAnalysisCI.Click, mnuAnalysisPFD.Click

        If TypeOf sender Is ToolStripButton Then
            If DirectCast(sender, ToolStripButton).Name = Me.toolBrowseData.Name Then
                If Me.lvData.SelectedItems.Count = 1 Then
                    Dim item = Me.lvData.SelectedItems(0)
                    If TypeOf item.Tag Is ItemCache Then
                        Dim curItemCache As ItemCache = DirectCast(item.Tag, ItemCache)

                        ' The column order from InitializeColumns puts the notice ID at index 7
                        ' and the network name at index 2. CInt expects the ID cell to be numeric.
                        Dim id_notice As String = item.SubItems(7).Text
                        Dim strNetworkName As String = item.SubItems(2).Text

                        Me.OnBrowseToHomeData(New HomeDataEventArgs(strNetworkName, CInt(id_notice), curItemCache.Index))
                    End If

                End If

            End If

        ElseIf TypeOf sender Is ToolStripSplitButton Then
            If DirectCast(sender, ToolStripSplitButton).Name = Me.toolExport.Name Then
                ' A click on the split button's main part re-enters with the text item as sender,
                ' so the default export is tab-separated text.
                Me.tool_Click(Me.toolExportText, Nothing)
            End If

        ElseIf TypeOf sender Is ToolStripMenuItem Then
            Dim strName As String = DirectCast(sender, ToolStripMenuItem).Name
            If strName = Me.toolExportText.Name Then
                ' The file name is the provision text plus " Affected Networks".
                Dim OutputFile As System.IO.FileInfo = FileOperations.FileOperations.ConstructOutputFileName(Me.Provision.ToString & " Affected Networks", "txt", True, Nothing)
                Using sw As New IO.StreamWriter(OutputFile.FullName)
                    sw.Write(Me.lvData.ExportData(True, False, vbTab, True))
                End Using

                ' The exported file is opened only when the control is hosted in a frmDock.
                If TypeOf Me.ParentForm Is frmDock Then ZendaDor.Main.OpenLink(CType(Me.ParentForm, frmDock), OutputFile.FullName)

            ElseIf strName = Me.toolExportCSV.Name Then
                Dim OutputFile As System.IO.FileInfo = FileOperations.FileOperations.ConstructOutputFileName(Me.Provision.ToString & " Affected Networks", "csv", True, Nothing)
                Using sw As New IO.StreamWriter(OutputFile.FullName)
                    ' The separator follows the current culture's list separator. It is a
                    ' semicolon, for example, where the comma serves as the decimal separator.
                    sw.Write(Me.lvData.ExportData(True, False, Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator, True))
                End Using
                If TypeOf Me.ParentForm Is frmDock Then ZendaDor.Main.OpenLink(CType(Me.ParentForm, frmDock), OutputFile.FullName)

            ElseIf strName = Me.mnuAnalysisAP8.Name Then
                'Retrieve the Victim & Interferer data
                Dim vNotice As FilingData.NoticeData = Nothing
                Dim iNotice As FilingData.NoticeData = Nothing

                If RetrieveVictimInterfererData(vNotice, iNotice) Then
                    'launch the form
                    Dim objAP30_A1 As Object = Nothing
                    ' objAP30_A1 is handed to the host together with the generated form, and
                    ' nothing is shown when no form is returned.
                    Dim objForm = ctrlCoordinationRequirements.GenerateAnalysisForm(vNotice, iNotice, ctrlCoordinationRequirements.enumAnalysis.AP8, objAP30_A1)
                    If objForm IsNot Nothing Then OnShowForm(New ShowFormEventArgs(objForm, objAP30_A1))

                End If

            ElseIf strName = Me.mnuAnalysisCI.Name Then
                'Retrieve the Victim & Interferer data
                Dim vNotice As FilingData.NoticeData = Nothing
                Dim iNotice As FilingData.NoticeData = Nothing

                If RetrieveVictimInterfererData(vNotice, iNotice) Then
                    'launch the form
                    Dim objAP30_A1 As Object = Nothing
                    Dim objForm = ctrlCoordinationRequirements.GenerateAnalysisForm(vNotice, iNotice, ctrlCoordinationRequirements.enumAnalysis.CI, objAP30_A1)
                    If objForm IsNot Nothing Then OnShowForm(New ShowFormEventArgs(objForm, objAP30_A1))

                End If

            ElseIf strName = Me.mnuAnalysisPFD.Name Then
                Dim vNotice As FilingData.NoticeData = Nothing
                Dim iNotice As FilingData.NoticeData = Nothing

                If RetrieveVictimInterfererData(vNotice, iNotice) Then
                    Dim objAP30_A1 As Object = Nothing
                    Dim objForm = ctrlCoordinationRequirements.GenerateAnalysisForm(vNotice, iNotice, ctrlCoordinationRequirements.enumAnalysis.PFD, objAP30_A1)
                    If objForm IsNot Nothing Then OnShowForm(New ShowFormEventArgs(objForm, objAP30_A1))

                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Forwards forms requested by the result control to the host unchanged.
    ''' </summary>
    Private Sub ctrlResult_ShowForm(sender As Object, e As ShowFormEventArgs) Handles ctrlResult.ShowForm
        OnShowForm(e)
    End Sub

    ''' <summary>
    ''' Progress(Of T) raises ProgressChanged through the context captured when it was created, here
    ''' the UI thread. Reports that arrive after cancellation is requested are dropped, so a
    ''' cancelled run does not overwrite the pane.
    ''' </summary>
    Private Sub ProgressChanged(sender As Object, e As Coordination.ProgressEventArgs)
        If Not Me.csCalculate.IsCancellationRequested Then
            Me.ctrlResult.ShowProgress(e.intPercent, e.strMessage)

        End If

    End Sub

    ''' <summary>
    ''' Merges each partial result into curItemCache. The first result creates Data. A later result
    ''' replaces the stored one when the stored Delta is larger: a stored Delta of 3 and a new one
    ''' of -1 keeps the new result. Frequencies are merged per link direction.
    ''' </summary>
    Private Sub ap30_a1_PerformedCalculation(sender As Object, e As Appendix30_Annex1.ResultEventArgs) Handles ap30_a1.PerformedCalculation
        With Me.curItemCache
            If .Data Is Nothing Then .Data = New ctrlAppendix30_Annex1Result.Appendix30ResultData(New Frequencies, New Frequencies, e.Result)
            If .Data.result.Limit.Delta(.Data.result.vGroup, .Data.result.iEmiss.Parent, .Data.result.Result) > e.Result.Limit.Delta(e.Result.vGroup, e.Result.iEmiss.Parent, e.Result.Result) Then
                .Data.result = e.Result
            End If
            Select Case e.Result.vGroup.Parent.Direction
                Case FilingData.BeamData.typEmissionDirection.Downlink
                    .Data.freqDn = .Data.freqDn.Union(e.Data.freq)
                Case FilingData.BeamData.typEmissionDirection.Uplink
                    .Data.freqUp = .Data.freqUp.Union(e.Data.freq)
            End Select
        End With

    End Sub
    ''' <summary>
    ''' Calculator errors, messages and warnings go to the host through this control's own events.
    ''' </summary>
    Private Sub ap30_a1_ErrorOccurred(sender As Object, e As InterfaceDataEventArgs) Handles ap30_a1.ErrorOccurred
        OnErrorOccurred(e)

    End Sub
    Private Sub ap30_a1_MessageOccurred(sender As Object, e As InterfaceDataEventArgs) Handles ap30_a1.MessageOccurred
        OnMessageOccurred(e)

    End Sub
    Private Sub ap30_a1_WarningOccurred(sender As Object, e As InterfaceDataEventArgs) Handles ap30_a1.WarningOccurred
        OnWarningOccurred(e)

    End Sub

    ''' <summary>
    ''' A non-Nothing value means a calculation is running. PerformNetworkAnalysis uses it as the
    ''' gate that prevents a second concurrent run.
    ''' </summary>
    Private csCalculate As CancellationTokenSource = Nothing

    ''' <summary>
    ''' The queue holds only the most recently requested row, so earlier requests made during a run
    ''' are replaced. The second field holds the row currently being calculated.
    ''' </summary>
    Private objQueuePerformNetworkAnalysis As ListViewItem = Nothing
    Private objPerformNetworkAnalysis As ListViewItem = Nothing

    ''' <summary>
    ''' When a run is already active, the new row is queued and the run is cancelled unless the row
    ''' is the same one. A queued row runs when the active run's Finally restarts this method.
    ''' Re-requesting the running row therefore lets it finish and run once more.
    ''' </summary>
    Private Async Sub PerformNetworkAnalysis(objItem As ListViewItem)
        If Me.csCalculate IsNot Nothing Then
            'Cancel the previously running calculation
            Me.objQueuePerformNetworkAnalysis = objItem
            If objItem IsNot Me.objPerformNetworkAnalysis Then Me.csCalculate.Cancel()
        Else
            Me.objQueuePerformNetworkAnalysis = Nothing
            Me.objPerformNetworkAnalysis = objItem

            Dim progAP30_A1 As New Progress(Of Coordination.ProgressEventArgs)
            AddHandler progAP30_A1.ProgressChanged, AddressOf Me.ProgressChanged
            Me.csCalculate = New CancellationTokenSource
            ' The loading view receives the token source and can use it to cancel.
            Me.ctrlResult.ShowLoading(Me.csCalculate)
            Try
                Dim intNtcId As Integer
                If Integer.TryParse(objItem.SubItems(7).Text, intNtcId) AndAlso TypeOf objItem.Tag Is ItemCache Then
                    Me.curItemCache = DirectCast(objItem.Tag, ItemCache)

                    Dim iNotice As NoticeData = Me.Data.iNotice
                    Dim vNotice As NoticeData = Nothing

                    Dim hde As New RequestHomeDataEventArgs(Me.curItemCache.Index, intNtcId, Nothing)
                    Me.OnRequestHomeData(hde)
                    vNotice = hde.Notice

                    ' Leaving the Try with GoTo still runs Finally, so the token source is
                    ' disposed and any queued row still starts.
                    If vNotice Is Nothing OrElse iNotice Is Nothing Then GoTo CalculateResult_Exit
                    Me.ctrlResult.ShowProgress(0, "Retrieving data for " & vNotice.ToString)

                    ' The victim's data is loaded, then the interferer's, then the analysis runs.
                    ' Each step runs off the UI thread with the same token, so a cancellation
                    ' stops the chain at the next await.
                    Await Task.Run(Function() vNotice.PopulateAppendix5Data(Nothing, Me.csCalculate.Token))

                    Me.ctrlResult.ShowProgress(0, "Retrieving data for " & iNotice.ToString)

                    Await Task.Run(Function() iNotice.PopulateAppendix5Data(Nothing, Me.csCalculate.Token))

                    Me.ctrlResult.ShowProgress(0, "Performing Appendix 30 Annex 1 Analysis (" & iNotice.ToString & " vs. " & vNotice.ToString & ")")

                    ' While Run executes, PerformedCalculation fills curItemCache, which must stay
                    ' set until Run returns.
                    Await Task.Run(Function() ap30_a1.Run(New cNoticeData(vNotice), New cNoticeData(iNotice), progAP30_A1, Me.csCalculate.Token))

                    Me.curItemCache.blnProcessed = True
                    ' The tag receives a copy, and the field is cleared so later runs cannot
                    ' modify the stored result.
                    objItem.Tag = Me.curItemCache.Clone
                    Me.curItemCache = Nothing

                    Me.lvData_SelectedIndexChanged(Nothing, Nothing)

                End If

            Catch ex As OperationCanceledException
                ' The pane is cleared only if the cancelled row is still the selected one, because
                ' another row's view may already be showing.
                If lvData.SelectedItems.Count = 1 AndAlso lvData.SelectedItems(0) Is objItem Then
                    Me.ctrlResult.ShowNoData()
                End If

            Finally
                RemoveHandler progAP30_A1.ProgressChanged, AddressOf Me.ProgressChanged

                If Me.csCalculate IsNot Nothing Then
                    Me.csCalculate.Dispose()
                    ' Clearing the field before the restart below lets the recursive call take the
                    ' branch that starts a new run.
                    Me.csCalculate = Nothing

                End If

                ' The queued row starts only after this run has fully cleaned up, which serialises
                ' calculations one after another.
                If Me.objQueuePerformNetworkAnalysis IsNot Nothing Then Me.PerformNetworkAnalysis(Me.objQueuePerformNetworkAnalysis)

            End Try

        End If

CalculateResult_Exit:


    End Sub
End Class
