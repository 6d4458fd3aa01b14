''' <summary>
''' Lists the networks affected under the provision passed to Initialize (No9_7B until then) by
''' merging the ITU and SC notice-level results of the home notice, and runs an Appendix 5 frequency
''' analysis for one chosen row. Initialize must run first: it stores the notice data, finds both
''' notice-level data sets, builds the columns and fills the list through DisplayData, which gets
''' index and notice data from the host through the Request events. While rows are coloured,
''' ColourRow lowers the tab State, and each lowering raises StateChanged. Double-clicking a row
''' starts PerformNetworkAnalysis, which runs the Appendix5 object on worker threads and gathers its
''' No9_7B frequency results into that row's ItemCache through the shared curItemCache field. A
''' request made while an analysis runs is queued, and the running analysis is cancelled if the
''' request is for a different row.
''' </summary>
Public Class ctrl9_7B_AffectedNetworks
    Inherits System.Windows.Forms.UserControl
    Implements IFIC_Processing.CoordinationRequirements

    ''' <summary>
    ''' Replaced by Initialize with the provision it is given, and ap5_No9_7B only records results
    ''' while this still equals No9_7B.
    ''' </summary>
    Public Provision As New Coordination.Space_Coordination_Provision(Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_7B)

    ''' <summary>
    ''' Supplies the processing states and ITU/SC notices read in Initialize, and iNotice, the home
    ''' notice used for orbital separation and as the second notice in the analysis.
    ''' </summary>
    Public data As IFIC_Processing.ItemTag 'received notice data
    Public Property Admin As String Implements IFIC_Processing.CoordinationRequirements.Admin
    Public Property NetworkOrganisation As String Implements IFIC_Processing.CoordinationRequirements.NetworkOrganisation
    Dim _state As IFIC_Processing.tabState = IFIC_Processing.tabState.E_NoData 'this tab's coordination state
    Public Property State As IFIC_Processing.tabState Implements IFIC_Processing.CoordinationRequirements.State
        Get
            Return _state
        End Get
        Set(value As IFIC_Processing.tabState)
            _state = value
            ' Every assignment raises StateChanged, even when the value does not change.
            OnStateChanged(New IFIC_Processing.StateChangedEventArgs(value))
        End Set
    End Property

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

    ''' <summary>
    ''' Copied from the notice data in Initialize; both must be Completed before ColourRow and
    ''' ColourCell compare ITU and SC items.
    ''' </summary>
    Private analysisITU As IFIC_Processing.ItemTag.enumprocessState = IFIC_Processing.ItemTag.enumprocessState.NotPerformed
    Private analysisSC As IFIC_Processing.ItemTag.enumprocessState = IFIC_Processing.ItemTag.enumprocessState.NotPerformed
    ''' <summary>
    ''' The notice-level data for Provision from the SC and ITU notices; Nothing when
    ''' FindDataByProvision returns none, in which case DisplayData treats that side as having no
    ''' items.
    ''' </summary>
    Private dataSC As IFIC_Processing.NoticeLevelData = Nothing
    Private dataITU As IFIC_Processing.NoticeLevelData = Nothing

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        ap5.Include9_12 = False
        ' Only the 9.7B check stays enabled on the Appendix5 object, so its No9_7B event is the
        ' one that fills in results here.
        ap5.Include9_12A = False
        ap5.Include9_13 = False
        ap5.Include9_21A = False
        ap5.Include9_21B = False
        ap5.Include9_7 = False
        ap5.Include9_7Causing = False
        ap5.Include9_7Receiving = False
        ap5.UsePriority = False

        ap5.Include9_7_Optional = False
        ap5.Include9_7A = False
        ap5.Include9_7B = True

        ' Gives the two export menu items the shared text and CSV icons.
        toolExportText.Image = FileOperations.FileOperations.ImageTXT
        toolExportCSV.Image = FileOperations.FileOperations.ImageCSV

    End Sub

    ''' <summary>
    ''' Initializes the user control.
    ''' </summary>
    ''' <param name="_Admin">The admin of the filing.</param>
    ''' <param name="_NetworkOrganisation">The satellite operational state.</param>
    ''' <param name="_provision">The provision being analysed.</param>
    ''' <param name="_data">The home notice data</param>
    Public Sub Initialize(ByVal _Admin As String, ByVal _NetworkOrganisation As String, ByVal _provision As Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision, ByVal _data As IFIC_Processing.ItemTag)

        Admin = _Admin
        NetworkOrganisation = _NetworkOrganisation
        ' data must not be Nothing, because its processing states and notices are read next.
        data = _data
        Provision = New Coordination.Space_Coordination_Provision(_provision)

        analysisITU = data.processStateITU
        analysisSC = data.processStateSC
        ' The analysis states and both data sets must be set before DisplayData, because
        ' DisplayData and the colouring functions read these fields.
        dataITU = IFIC_Processing.NoticeLevelData.FindDataByProvision(Provision, data.noticeITU)
        dataSC = IFIC_Processing.NoticeLevelData.FindDataByProvision(Provision, data.noticeSC)

        ' The columns must exist before DisplayData, which fills each row by looping over
        ' lvData.Columns and selecting on their names.
        InitializeColumns()
        ctrlResult.ShowNoItem()
        DisplayData()
        UpdateButtons()

    End Sub

    ''' <summary>
    ''' Cancels an Appendix 5 analysis that is still running. PerformNetworkAnalysis sees the
    ''' cancellation through OperationCanceledException and then does its own cleanup.
    ''' </summary>
    Public Sub CancelRunningProcesses()

        If csCalculate IsNot Nothing Then
            csCalculate.Cancel()
        End If

    End Sub

    ''' <summary>
    ''' Event raised to order browse to Index tab and open HomeData Form based on operation specified.
    ''' </summary>
    Protected Overridable Sub OnBrowseToHomeData(ByVal e As IFIC_Processing.HomeDataEventArgs)
        RaiseEvent BrowseToHomeData(Me, e)
    End Sub

    ''' <summary>
    ''' Event raised to order browse to Index tab and open InterfererData Form based on operation specified.
    ''' </summary>
    Protected Overridable Sub OnBrowseToInterfererData(ByVal e As IFIC_Processing.InterfererDataEventArgs)
        RaiseEvent BrowseToInterfererData(Me, e)
    End Sub

    ''' <summary>
    ''' Event raised to request retrieval of all suitable home notice data items.
    ''' </summary>
    Protected Overridable Sub OnRequestAllHomeData(ByVal e As IFIC_Processing.RequestAllHomeDataEventArgs)
        RaiseEvent RequestAllHomeData(Me, e)
    End Sub

    ''' <summary>
    ''' Event raised to request retrieval of home notice data at specified index or ref id.
    ''' </summary>
    Protected Overridable Sub OnRequestHomeData(ByVal e As IFIC_Processing.RequestHomeDataEventArgs)
        RaiseEvent RequestHomeData(Me, e)
    End Sub

    ''' <summary>
    ''' Event raised to request retrieval of index arcs from relevant provisions.
    ''' </summary>
    Protected Overridable Sub OnRequestIndexData(ByVal e As IFIC_Processing.RequestIndexDataEventArgs)
        RaiseEvent RequestIndexData(Me, e)
    End Sub

    ''' <summary>
    ''' Event raised to request showing of particular form.
    ''' </summary>
    ''' <param name="e">Object specifiying the form to show.</param>
    Protected Overridable Sub OnShowForm(ByVal e As IFIC_Processing.ShowFormEventArgs)
        RaiseEvent ShowForm(Me, e)
    End Sub

    ''' <summary>
    ''' Raised through the State setter, so every place where ColourRow lowers State notifies the
    ''' host.
    ''' </summary>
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

    ''' <summary>
    ''' Initializes the data table.
    ''' </summary>
    Private Sub InitializeColumns()

        ' A ColumnHeaderCollection needs an owning ListView, so a temporary one holds the template
        ' headers, and clones of them are what go into lvData.
        Dim columns As New ListView.ColumnHeaderCollection(New ListView)
        ' This column order fixes the SubItems positions: netName is index 2 and ntcID is index 8,
        ' and tool_Click and PerformNetworkAnalysis read those positions.
        columns.Add("adm", "Admin", 60)
        columns.Add("netOrg", "Sat. Org.", 60)
        columns.Add("netName", "Sat. Network.", 130)
        columns.Add("esName", "ES. Name.", 130)
        columns.Add("orbPos", "Orb. Long.", 65)
        columns.Add("orbSep", "Orb. Sep.", 65)
        columns.Add("ntfRsn", "Ntf. Rsn.", 60)
        columns.Add("status", "A/T", 40)
        columns.Add("ntcID", "Id. No.", 75)
        columns.Add("C", "C", 60)
        columns.Add("R", "R", 60)

        lvData.Columns.Clear()
        For Each column As ColumnHeader In columns
            Dim col As ColumnHeader = DirectCast(column.Clone, ColumnHeader)
            ' The name is set on the clone directly, because DisplayData and ColourCell choose the
            ' cell content and colour by column Name.
            col.Name = column.Name
            col.TextAlign = HorizontalAlignment.Center
            lvData.Columns.Add(col)
        Next

    End Sub

    ''' <summary>
    ''' Displays data entries.
    ''' </summary>
    Private Sub DisplayData()

        Dim lstItems As New List(Of ListViewItem)

        Dim lstItems_ITU As New List(Of Integer)
        ' If a side has no notice-level data, it adds an empty list, so the union holds only the
        ' other side's IDs.
        If dataITU IsNot Nothing Then
            lstItems_ITU = dataITU.RetrieveNoticeList
        End If
        Dim lstItems_SC As New List(Of Integer)
        If dataSC IsNot Nothing Then
            lstItems_SC = dataSC.RetrieveNoticeList
        End If

        ' Union drops duplicate IDs and Sort puts them in ascending order. For example, ITU {5, 3}
        ' and SC {3, 9} give 3, 5, 9.
        Dim lstItems_Unioned As List(Of Integer) = lstItems_ITU.Union(lstItems_SC).ToList
        lstItems_Unioned.Sort()
        Dim hs_lstItems_Unioned As New HashSet(Of Integer)
        If lstItems_Unioned IsNot Nothing Then
            For Each item As Integer In lstItems_Unioned
                hs_lstItems_Unioned.Add(item)
            Next
        End If

        For Each itemID As Integer In hs_lstItems_Unioned

            ''get corresponding foreign items for each envelope
            Dim argsRequestIndex As New IFIC_Processing.RequestIndexDataEventArgs(itemID, New List(Of Integer))
            OnRequestIndexData(argsRequestIndex)
            Dim foreignIds As List(Of Integer) = argsRequestIndex.lstIndex

            Dim itemITU As IFIC_Processing.NoticeLevelData.Item = Nothing
            If dataITU IsNot Nothing Then
                ' The ITU item is looked up by the envelope ID alone, while the SC item below is
                ' looked up by both the foreign ID and the envelope ID.
                itemITU = dataITU.FindItem(itemID)
            End If
            For Each foreignID As Integer In foreignIds

                Dim itemSC As IFIC_Processing.NoticeLevelData.Item = Nothing
                If dataSC IsNot Nothing Then
                    itemSC = dataSC.FindItem(foreignID, itemID)
                End If

                ' A row is only built when at least one of the two provision results holds the
                ' pair.
                If itemITU IsNot Nothing OrElse itemSC IsNot Nothing Then

                    Dim argsRequest As New IFIC_Processing.RequestHomeDataEventArgs(foreignID, itemID, Nothing)
                    ' The host puts the foreign notice into argsRequest.Notice. When it stays
                    ' Nothing, no row is added for this foreign ID.
                    OnRequestHomeData(argsRequest)
                    Dim foreignNotice As FilingData.NoticeData = argsRequest.Notice

                    If foreignNotice IsNot Nothing Then

                        Dim itemList As New List(Of ctrlListViewExtended.SubItem)

                        ' Called once per candidate row, and it can also lower State. When it
                        ' returns a colour, that colour covers the whole row and ColourCell is
                        ' skipped.
                        Dim rowBackcolour As Color? = ColourRow(itemITU, itemSC)

                        '' --- assign backcolour to four boolean values --- ''
                        Dim boolIsCausing As Boolean = (itemITU IsNot Nothing AndAlso itemITU.code.HasFlag(IFIC_Processing.NoticeLevelData.Item.flagsCode.Causing)) _
                            OrElse (itemSC IsNot Nothing AndAlso itemSC.code.HasFlag(IFIC_Processing.NoticeLevelData.Item.flagsCode.Causing))
                        ' Each flag counts as set when either the ITU item or the SC item carries
                        ' it. The C and R columns use these values.
                        Dim boolIsReceiving As Boolean = (itemITU IsNot Nothing AndAlso itemITU.code.HasFlag(IFIC_Processing.NoticeLevelData.Item.flagsCode.Receiving)) _
                            OrElse (itemSC IsNot Nothing AndAlso itemSC.code.HasFlag(IFIC_Processing.NoticeLevelData.Item.flagsCode.Receiving))
                        Dim boolIsArc As Boolean = (itemITU IsNot Nothing AndAlso itemITU.code.HasFlag(IFIC_Processing.NoticeLevelData.Item.flagsCode.Arc)) _
                            OrElse (itemSC IsNot Nothing AndAlso itemSC.code.HasFlag(IFIC_Processing.NoticeLevelData.Item.flagsCode.Arc))
                        Dim boolIsOpt As Boolean = (itemITU IsNot Nothing AndAlso itemITU.code.HasFlag(IFIC_Processing.NoticeLevelData.Item.flagsCode.Opt)) _
                            OrElse (itemSC IsNot Nothing AndAlso itemSC.code.HasFlag(IFIC_Processing.NoticeLevelData.Item.flagsCode.Opt))
                        '' --- end of assigning backcolour to four boolean values --- ''

                        For Each col As ColumnHeader In lvData.Columns
                            Dim item As ctrlListViewExtended.SubItem = Nothing
                            Select Case col.Name
                                Case "adm"
                                    item = New ctrlListViewExtended.SubItem(foreignNotice.Admin, foreignNotice.Admin)
                                Case "netOrg"
                                    item = New ctrlListViewExtended.SubItem(foreignNotice.NetworkOrganisation, foreignNotice.NetworkOrganisation)
                                Case "netName"
                                    item = New ctrlListViewExtended.SubItem(foreignNotice.SatelliteNetworkName, foreignNotice.SatelliteNetworkName)
                                Case "esName"
                                    item = New ctrlListViewExtended.SubItem(foreignNotice.EarthStationName, foreignNotice.EarthStationName)
                                Case "orbPos"
                                    item = New ctrlListViewExtended.SubItem(OrbitalPosition(foreignNotice.OrbitalPosition), foreignNotice.OrbitalPosition)
                                Case "orbSep"
                                    ' The separation is only computed when both notices have an
                                    ' orbital position; otherwise the cell shows "-".
                                    If foreignNotice.OrbitalPosition.HasValue AndAlso data.iNotice.OrbitalPosition.HasValue Then
                                        Dim value As Single = FilingData.GeoData.OrbitalSeparation(foreignNotice.OrbitalPosition.Value, data.iNotice.OrbitalPosition.Value)
                                        item = New ctrlListViewExtended.SubItem(value.ToString, value)
                                    Else
                                        item = New ctrlListViewExtended.SubItem("-", "-")
                                    End If
                                Case "ntfRsn"
                                    Dim value As FilingData.NoticeData.typNotificationReason = foreignNotice.NotificationReason
                                    item = New ctrlListViewExtended.SubItem(value.ToString, foreignNotice.NotificationReason)
                                Case "status"
                                    Dim strTag As String = "T"
                                    Dim status As Integer
                                    ' The tag is "A" only when ProcessingStatus parses as the
                                    ' integer 50. Any other value, including text that cannot be
                                    ' parsed, gives "T".
                                    If Integer.TryParse(foreignNotice.ProcessingStatus, status) AndAlso status = 50 Then
                                        strTag = "A"
                                    End If
                                    item = New ctrlListViewExtended.SubItem(strTag, strTag)
                                Case "ntcID"
                                    item = New ctrlListViewExtended.SubItem(foreignNotice.NoticeID.ToString, foreignNotice.NoticeID)
                                Case "C"
                                    If boolIsCausing Then
                                        item = New ctrlListViewExtended.SubItem("C", "C")
                                    Else
                                        item = New ctrlListViewExtended.SubItem("", "")
                                    End If
                                Case "R"
                                    If boolIsReceiving Then
                                        item = New ctrlListViewExtended.SubItem("R", "R")
                                    Else
                                        item = New ctrlListViewExtended.SubItem("", "")
                                    End If
                            End Select

                            Dim itemBackcolour As Color? = Nothing
                            ' Cell colours are only worked out for rows that got no row colour.
                            ' This also means ColourCell is never given an ITU-only row after both
                            ' analyses have completed, because ColourRow colours such rows yellow.
                            If rowBackcolour Is Nothing Then
                                itemBackcolour = ColourCell(itemITU, itemSC, col.Name)
                            End If

                            ' A row colour takes precedence over a cell colour. When neither
                            ' exists, the cell keeps its default background.
                            If rowBackcolour IsNot Nothing Then
                                item.backColor = rowBackcolour
                            ElseIf itemBackcolour IsNot Nothing Then
                                item.backColor = itemBackcolour
                            End If

                            If item IsNot Nothing Then
                                itemList.Add(item)
                            End If
                        Next

                        ' The subitems are in the same order as the columns, so their indexes
                        ' match the column positions.
                        Dim row As ListViewItem = New ctrlListViewExtended.Item(Nothing, itemList).ToItem(lvData.Font)
                        ' The tag keeps the foreign ID as Index. PerformNetworkAnalysis later
                        ' passes it back to the host to get the foreign notice again.
                        row.Tag = New ItemCache(foreignID)

                        lstItems.Add(row)

                    End If
                End If
            Next
        Next

        ' Existing rows are always cleared. The new rows are added in one batch between
        ' BeginUpdate and EndUpdate.
        lvData.Items.Clear()
        If lstItems.Count > 0 Then

            lvData.BeginUpdate()
            lvData.Items.AddRange(lstItems.ToArray)
            lvData.EndUpdate()
            ' With rows present, the list panel is shown and the message panel is hidden.
            splitCompatibility.Panel2Collapsed = False
            splitCompatibility.Panel1Collapsed = True

        Else

            ' With no rows, the message panel is shown instead, and its refresh button is hidden.
            lblCompatibility.Text = "No affected network data found."
            btnCompatibilityRefresh.Visible = False
            splitCompatibility.Panel1Collapsed = False
            splitCompatibility.Panel2Collapsed = True

        End If

    End Sub

    ''' <summary>
    ''' Formats a longitude as its absolute value followed by a hemisphere letter. For example,
    ''' -12.5 gives "12.5 W" and 0 gives "0 E". A position without a value means a non-geostationary
    ''' notice and gives "NGSO".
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
    ''' Updates the buttons.
    ''' </summary>
    Private Sub UpdateButtons()

        ' Browsing is only enabled when exactly one row is selected, because tool_Click reads the
        ' fields of a single row.
        toolBrowseData.Enabled = False

        If lvData.SelectedItems.Count = 1 Then
            toolBrowseData.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Returns the backcolour to apply to a row based on the combination of the two or the single provision item.
    ''' </summary>
    Private Function ColourRow(ByVal itemITU As IFIC_Processing.NoticeLevelData.Item, ByVal itemSC As IFIC_Processing.NoticeLevelData.Item) As Color?

        ' The table is only read when both analyses have completed. Both present: State is lowered
        ' to B and no colour is returned. ITU only: State lowered to D and yellow. SC only with
        ' RequireComment: State lowered to A and red. SC only with OptionalComment: State lowered
        ' to C and blue. SC only with neither: no colour.
        If analysisITU = IFIC_Processing.ItemTag.enumprocessState.Completed AndAlso _
            analysisSC = IFIC_Processing.ItemTag.enumprocessState.Completed Then ''completed analysis of both

            If itemITU IsNot Nothing AndAlso itemSC IsNot Nothing Then ''present in both
                ' State is only ever lowered, never raised. Across all rows, the tab ends at the
                ' smallest state any row reaches.
                If State > IFIC_Processing.tabState.B_SC_ITU Then
                    State = IFIC_Processing.tabState.B_SC_ITU
                End If
            ElseIf itemITU IsNot Nothing Then ''present in ITU only
                If State > IFIC_Processing.tabState.D_notSC_ITU Then
                    State = IFIC_Processing.tabState.D_notSC_ITU
                End If
                Return frmIFICProcessing.COLOUR_YELLOW
            ElseIf itemSC IsNot Nothing Then ''present in SC only
                If itemSC.RequireComment Then
                    If State > IFIC_Processing.tabState.A_SC_notITU Then
                        State = IFIC_Processing.tabState.A_SC_notITU
                    End If
                    Return frmIFICProcessing.COLOUR_RED
                ElseIf itemSC.OptionalComment Then
                    If State > IFIC_Processing.tabState.C_SCoptional_notITU Then
                        State = IFIC_Processing.tabState.C_SCoptional_notITU
                    End If
                    Return frmIFICProcessing.COLOUR_BLUE
                End If
            End If

        Else
            ' If either analysis is not complete, every row lowers State to at least B_SC_ITU and
            ' no colour is returned.
            If State > IFIC_Processing.tabState.B_SC_ITU Then
                State = IFIC_Processing.tabState.B_SC_ITU
            End If
        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' Returns the backcolour to apply to a cell based on the combination of the two or the single provision item.
    ''' </summary>
    Private Function ColourCell(ByVal itemITU As IFIC_Processing.NoticeLevelData.Item, ByVal itemSC As IFIC_Processing.NoticeLevelData.Item, ByVal columnName As String) As Color?

        ' Reached only when ColourRow gave no colour. When both analyses are complete, that means
        ' the SC item is present: either both items exist, or it is an SC-only row that has
        ' neither comment flag.
        If analysisITU = IFIC_Processing.ItemTag.enumprocessState.Completed AndAlso _
            analysisSC = IFIC_Processing.ItemTag.enumprocessState.Completed Then ''completed analysis of both

            Select Case columnName

                Case "C" 'causing
                    Dim itemITU_Causing As Boolean = itemITU IsNot Nothing AndAlso itemITU.code.HasFlag(IFIC_Processing.NoticeLevelData.Item.flagsCode.Causing)
                    Dim itemSC_Causing As Boolean = itemSC.code.HasFlag(IFIC_Processing.NoticeLevelData.Item.flagsCode.Causing)

                    ' When both sides agree, no colour is returned. For example, in "C", ITU
                    ' causing alone gives yellow, SC causing alone gives red, and both causing
                    ' gives Nothing.
                    If itemITU_Causing AndAlso itemSC_Causing Then
                    ElseIf itemITU_Causing Then
                        Return frmIFICProcessing.COLOUR_YELLOW
                    ElseIf itemSC_Causing Then
                        Return frmIFICProcessing.COLOUR_RED
                    End If

                Case "R" 'receiving
                    Dim itemITU_Receiving As Boolean = itemITU IsNot Nothing AndAlso itemITU.code.HasFlag(IFIC_Processing.NoticeLevelData.Item.flagsCode.Receiving)
                    Dim itemSC_Receiving As Boolean = itemSC.code.HasFlag(IFIC_Processing.NoticeLevelData.Item.flagsCode.Receiving)

                    If itemITU_Receiving AndAlso itemSC_Receiving Then
                    ElseIf itemITU_Receiving Then
                        Return frmIFICProcessing.COLOUR_YELLOW
                    ElseIf itemSC_Receiving Then
                        Return frmIFICProcessing.COLOUR_RED
                    End If

                Case "Arc" 'arc provision
                    Dim itemITU_Arc As Boolean = itemITU.code.HasFlag(IFIC_Processing.NoticeLevelData.Item.flagsCode.Arc)
                    Dim itemSC_Arc As Boolean = itemSC.code.HasFlag(IFIC_Processing.NoticeLevelData.Item.flagsCode.Arc)

                    If itemITU_Arc AndAlso itemSC_Arc Then
                    ElseIf itemITU_Arc Then
                        Return frmIFICProcessing.COLOUR_YELLOW
                    ElseIf itemSC_Arc Then
                        Return frmIFICProcessing.COLOUR_RED
                    End If

                Case "Opt" 'optional provision
                    Dim itemITU_Opt As Boolean = itemITU.code.HasFlag(IFIC_Processing.NoticeLevelData.Item.flagsCode.Opt)
                    Dim itemSC_Opt As Boolean = itemSC.code.HasFlag(IFIC_Processing.NoticeLevelData.Item.flagsCode.Opt)

                    If itemITU_Opt AndAlso itemSC_Opt Then
                    Else
                        If itemITU_Opt Then
                            Return frmIFICProcessing.COLOUR_YELLOW
                        ElseIf itemSC_Opt Then
                            Return frmIFICProcessing.COLOUR_BLUE
                        End If
                    End If

            End Select

        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' Double-clicking of ListView item.
    ''' </summary>
    Private Sub lvData_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lvData.DoubleClick

        ' A double-click starts an analysis only when exactly one row is selected and that row
        ' carries an ItemCache.
        If lvData.SelectedItems.Count = 1 Then
            Dim item As ListViewItem = lvData.SelectedItems(0)
            If TypeOf (item.Tag) Is ItemCache Then
                Dim data As ItemCache = item.Tag
                ' A new cache with the same Index is put in place of the old one, so a repeated
                ' analysis starts from empty frequency results and an unprocessed flag.
                data = New ItemCache(data.Index)
                item.Tag = data
                ctrlResult.ShowLoading()
                ' Lets the loading display paint before PerformNetworkAnalysis reaches its first
                ' Await.
                Application.DoEvents()
                PerformNetworkAnalysis(item)
            Else
                ctrlResult.ShowNoData()
            End If
        Else
            ctrlResult.ShowNoItem()
        End If

    End Sub

    Private Sub lvData_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lvData.SelectedIndexChanged

        ' Changing the selection always cancels a running analysis. If the analysis was for
        ' another row, that row's result stays unprocessed.
        CancelRunningProcesses()

        If lvData.SelectedItems.Count = 1 Then
            Dim item As ListViewItem = lvData.SelectedItems(0)
            If TypeOf (item.Tag) Is ItemCache Then
                Dim data As ItemCache = item.Tag
                ' Only a cache marked processed by PerformNetworkAnalysis has a result to show.
                ' Otherwise the panel shows no data.
                If data.blnProcessed Then
                    ctrlResult.UpdateData(data.Data)
                    lvData.Focus()
                Else
                    ctrlResult.ShowNoData()
                End If
            Else
                ctrlResult.ShowNoData()
            End If
        Else
            ''No selected item
            ctrlResult.ShowNoItem()
        End If

        ' Keeps the Browse button in step with the new selection.
        UpdateButtons()

    End Sub

    Private Sub tool_Click(ByVal sender As Object, ByVal e As EventArgs) Handles toolBrowseData.Click, toolExport.ButtonClick, toolExportText.Click, toolExportCSV.Click

        If TypeOf (sender) Is ToolStripButton Then
            Select Case DirectCast(sender, ToolStripButton).Name
                Case toolBrowseData.Name
                    If lvData.SelectedItems.Count = 1 Then
                        Dim item As ListViewItem = lvData.SelectedItems(0)
                        If TypeOf (item.Tag) Is ItemCache Then
                            Dim data As ItemCache = item.Tag
                            ' Positions 8 and 2 are the ntcID and netName columns as ordered in
                            ' InitializeColumns.
                            Dim ntcID As String = item.SubItems(8).Text
                            Dim strNetworkName As String = item.SubItems(2).Text
                            OnBrowseToHomeData(New IFIC_Processing.HomeDataEventArgs(strNetworkName, ntcID, data.Index))
                        End If
                    End If
            End Select

        ElseIf TypeOf (sender) Is ToolStripSplitButton Then
            Select Case DirectCast(sender, ToolStripSplitButton).Name
                Case toolExport.Name
                    ' Clicking the main part of the export split button does the same as choosing
                    ' text export.
                    tool_Click(toolExportText, Nothing)
            End Select

        ElseIf TypeOf (sender) Is ToolStripMenuItem Then
            Select Case DirectCast(sender, ToolStripMenuItem).Name
                Case toolExportText.Name
                    ' The file name is built from the provision name. The tab-separated export is
                    ' opened afterwards only when the control is hosted in a frmDock.
                    Dim file As IO.FileInfo = FileOperations.FileOperations.ConstructOutputFileName(Provision.ToString & " Affected Networks", "txt", True, Nothing)
                    Using stream As New IO.StreamWriter(file.FullName)
                        stream.Write(lvData.ExportData(True, False, vbTab, True))
                    End Using
                    If TypeOf (ParentForm) Is frmDock Then
                        Main.OpenLink(DirectCast(ParentForm, frmDock), file.FullName)
                    End If
                Case toolExportCSV.Name
                    Dim file As IO.FileInfo = FileOperations.FileOperations.ConstructOutputFileName(Provision.ToString & " Affected Networks", "csv", True, Nothing)
                    Using stream As New IO.StreamWriter(file.FullName)
                        ' The CSV delimiter follows the current culture's list separator, so it
                        ' can be ";" instead of "," in some cultures.
                        stream.Write(lvData.ExportData(True, False, Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator, True))
                    End Using
                    If TypeOf (ParentForm) Is frmDock Then
                        Main.OpenLink(DirectCast(ParentForm, frmDock), file.FullName)
                    End If
            End Select

        End If

    End Sub

    ''' <summary>
    ''' Passes a ShowForm request on to this control's own ShowForm event so the host can show the
    ''' form.
    ''' </summary>
    Private Sub ctrlResults_ShowForm(ByVal sender As Object, ByVal e As IFIC_Processing.ShowFormEventArgs)

        OnShowForm(e)

    End Sub

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below bind to its error, warning, message and
    ''' No9_7B events.
    ''' </summary>
    Private WithEvents ap5 As New Coordination.Appendix5

    Private Sub ProgressChanged(ByVal sender As Object, ByVal e As Coordination.ProgressEventArgs)
        ' Once cancellation is requested, late progress reports are dropped so they do not
        ' overwrite the result panel.
        If Not csCalculate.IsCancellationRequested Then
            ctrlResult.ShowProgress(e.intPercent, e.strMessage)
        End If
    End Sub

    Private Sub ap5_ErrorOccurred(ByVal sender As Object, ByVal e As Coordination.InterfaceDataEventArgs) Handles ap5.ErrorOccurred

        OnErrorOccurred(e)

    End Sub

    Private Sub ap5_MessageOccurred(ByVal sender As Object, ByVal e As Coordination.InterfaceDataEventArgs) Handles ap5.MessageOccurred

        OnMessageOccurred(e)

    End Sub

    Private Sub ap5_WarningOccurred(ByVal sender As Object, ByVal e As Coordination.InterfaceDataEventArgs) Handles ap5.WarningOccurred

        OnWarningOccurred(e)

    End Sub

    Private Sub ap5_No9_7B(ByVal sender As Object, ByVal e As Coordination.Appendix5.Group2ResultEventArgs) Handles ap5.No9_7B

        ' curItemCache is set by PerformNetworkAnalysis before ap5.Run starts, and the Run raises
        ' this event while it works.
        Dim itemData As ItemCache = curItemCache

        If Provision.Data = Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_7B Then
            ' The result holder is created on the first event, with empty uplink and downlink
            ' frequency sets.
            If itemData.Data Is Nothing Then
                itemData.Data = New ctrlFreqResult.FreqResultData(New Frequencies, New Frequencies)
            End If

            ' Each reported frequency set is merged into the set for its group's emission
            ' direction. Other direction values are ignored.
            Select Case e.vGroup.Parent.Direction
                Case FilingData.BeamData.typEmissionDirection.Uplink
                    itemData.Data.freqUp = itemData.Data.freqUp.Union(e.freq)
                Case FilingData.BeamData.typEmissionDirection.Downlink
                    itemData.Data.freqDn = itemData.Data.freqDn.Union(e.freq)
            End Select
        End If

        itemData = Nothing
    End Sub

    <Serializable> _
    Private Class ItemCache
        Public Data As ctrlFreqResult.FreqResultData = Nothing
        ''' <summary>
        ''' -1 until the constructor is given the foreign ID of the row.
        ''' </summary>
        Public Index As Integer = -1
        Public blnProcessed As Boolean = False

        Public Sub New()
            'empty
        End Sub

        Public Sub New(ByVal _index As Integer)
            Index = _index
        End Sub
        ''' <summary>
        ''' Used to store a finished result in the row tag, so that later changes to curItemCache
        ''' cannot alter that stored result.
        ''' </summary>
        Public Function Clone() As ItemCache
            Dim _clone As New ItemCache
            With _clone
                If Data IsNot Nothing Then
                    .Data = Data.Clone
                End If
                .Index = Index
                .blnProcessed = blnProcessed
            End With
            Return _clone
        End Function
    End Class


    ''' <summary>
    ''' Shared between PerformNetworkAnalysis and the ap5_No9_7B handler. It is only set while an
    ''' analysis runs.
    ''' </summary>
    Private curItemCache As ItemCache
    ''' <summary>
    ''' Not Nothing exactly while an analysis is running. PerformNetworkAnalysis uses this to decide
    ''' whether to queue a request.
    ''' </summary>
    Private csCalculate As System.Threading.CancellationTokenSource = Nothing
    ''' <summary>
    ''' The row waiting to be analysed once the current run ends. objPerformNetworkAnalysis is the
    ''' row most recently started.
    ''' </summary>
    Private objQueuePerformNetworkAnalysis As ListViewItem = Nothing
    Private objPerformNetworkAnalysis As ListViewItem = Nothing

    Private Async Sub PerformNetworkAnalysis(ByVal objItem As ListViewItem)

        ' While a run is active, the new row is queued. The run is cancelled only for a different
        ' row. For example, if A is running and B is double-clicked, A is cancelled and B starts
        ' from the Finally block. If A is double-clicked again, A finishes and then runs again.
        If csCalculate IsNot Nothing Then
            objQueuePerformNetworkAnalysis = objItem
            If objItem IsNot objPerformNetworkAnalysis Then
                csCalculate.Cancel()
            End If
            Exit Sub
        End If

        objQueuePerformNetworkAnalysis = Nothing
        objPerformNetworkAnalysis = objItem

        ' Created on the UI thread, so ProgressChanged is posted back to it and can update
        ' ctrlResult.
        Dim prog As New Progress(Of Coordination.ProgressEventArgs)
        AddHandler prog.ProgressChanged, AddressOf ProgressChanged
        csCalculate = New Threading.CancellationTokenSource
        ctrlResult.ShowLoading(csCalculate)

        Try

            Dim intNtcID As Integer

            ' The notice ID comes from the ntcID column. If it is not an integer, nothing is
            ' analysed, but the Finally block still releases the token and starts any queued row.
            If Integer.TryParse(objItem.SubItems(8).Text, intNtcID) Then

                If TypeOf (objItem.Tag) Is ItemCache Then
                    curItemCache = objItem.Tag
                    ' The home notice being processed; despite its name, it is the second notice
                    ' given to the analysis.
                    Dim foreignItem As FilingData.NoticeData = data.iNotice

                    Dim argsRequest As New IFIC_Processing.RequestHomeDataEventArgs(curItemCache.Index, intNtcID, Nothing)
                    OnRequestHomeData(argsRequest)
                    Dim foreignNotice As FilingData.NoticeData = argsRequest.Notice

                    If foreignNotice IsNot Nothing AndAlso foreignItem IsNot Nothing Then

                        'retrieve data
                        ctrlResult.ShowProgress(0, "Retrieving data for " & foreignNotice.ToString)
                        ' The Appendix 5 data for both notices is loaded on worker threads with
                        ' the run's token, so a cancellation ends up in the
                        ' OperationCanceledException handler below.
                        Await Task.Run(Function() foreignNotice.PopulateAppendix5Data(Nothing, csCalculate.Token))
                        ctrlResult.ShowProgress(0, "Retrieving data for " & foreignItem.ToString)
                        Await Task.Run(Function() foreignItem.PopulateAppendix5Data(Nothing, csCalculate.Token))

                        'perform coordination
                        ctrlResult.ShowProgress(0, "Performing Appendix 5 Analysis (" & foreignItem.ToString & " vs. " & foreignNotice.ToString & ")")
                        ' The No9_7B events raised during this run write their frequencies into
                        ' curItemCache.Data.
                        Await Task.Run(Function() ap5.Run(New Coordination.Data.cNoticeData(foreignNotice), New Coordination.Data.cNoticeData(foreignItem), prog, csCalculate.Token))
                        curItemCache.blnProcessed = True
                        ' A copy of the finished cache becomes the row tag, and the shared
                        ' reference is then released.
                        objItem.Tag = curItemCache.Clone

                        curItemCache = Nothing

                        ' Refreshes the result panel through the selection handler, so the new
                        ' result is shown if this row is still selected.
                        lvData_SelectedIndexChanged(Nothing, Nothing)

                    End If

                End If

            End If

        Catch ex As OperationCanceledException
            ' The panel is only cleared when the cancelled row is still the single selection, so a
            ' result already showing for another row is left alone.
            If lvData.SelectedItems.Count = 1 AndAlso lvData.SelectedItems(0) Is objItem Then
                ctrlResult.ShowNoData()
            End If
        Finally
            RemoveHandler prog.ProgressChanged, AddressOf ProgressChanged
            ' The token source is disposed and cleared before the queued row is started. Otherwise
            ' the recursive call would queue that row again instead of running it.
            If csCalculate IsNot Nothing Then
                csCalculate.Dispose()
                csCalculate = Nothing
            End If
            If objQueuePerformNetworkAnalysis IsNot Nothing Then
                PerformNetworkAnalysis(objQueuePerformNetworkAnalysis)
            End If
        End Try

    End Sub

End Class
