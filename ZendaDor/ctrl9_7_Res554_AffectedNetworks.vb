' Lists the networks that a notice affects, taken from ITU and SC notice-level data, and runs an
' Appendix 5 analysis for the row the user double-clicks. Initialize takes the host's ItemTag and
' builds the table. The table is filled through events the host must answer: RequestIndexData
' supplies index numbers and RequestHomeData supplies notices. A double-click starts
' PerformNetworkAnalysis on a background task, while ap5_No9_7_Res554 gathers results into the
' shared curItemCache. The finished cache is stored on the row and shown in ctrlResult when that
' row is selected. Only one analysis runs at a time, guarded by csCalculate, and a later request
' waits in a one-slot queue.
Option Strict Off
Option Explicit On
Imports System.Web.HttpUtility
Imports System.Linq
Imports System.Threading
Imports WeifenLuo.WinFormsUI.Docking

''' <summary>
''' Acts as a coordination-requirements tab. Its State goes down as DisplayData colours rows, and it
''' forwards Appendix 5 errors, warnings and messages through its own events.
''' </summary>
Public Class ctrl9_7_Res554_AffectedNetworks
    Inherits System.Windows.Forms.UserControl
    Implements IFIC_Processing.CoordinationRequirements

    ''' <summary>
    ''' Selects which provision's notice-level data is read from the ItemTag, and is also used as
    ''' the prefix of export file names.
    ''' </summary>
    Public Provision As Coordination.Space_Coordination_Provision = New Coordination.Space_Coordination_Provision(Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.Administration)
    ''' <summary>
    ''' Supplies iNotice (the interfering notice used in every analysis and orbital separation),
    ''' both notice lists and both process states. It must be set through Initialize before any
    ''' display or analysis.
    ''' </summary>
    Public Data As IFIC_Processing.ItemTag

    ''' <summary>
    ''' Per-row state kept in ListViewItem.Tag. It holds the home-data index needed to ask for the
    ''' row's notice again, and any Res554 results gathered for that row.
    ''' </summary>
    <Serializable>
    Private Class ItemCache
        ''' <summary>
        ''' Stays Nothing until the first Res554 result arrives during an analysis.
        ''' </summary>
        Public data As ctrl9_7_Res554_Results.Res554ResultData = Nothing
        ''' <summary>
        ''' Defaults to -1 when built with the parameterless constructor, which only Clone uses, so
        ''' Clone always overwrites it.
        ''' </summary>
        Public Index As Integer = -1
        ''' <summary>
        ''' Set only after ap5.Run returns without cancellation; lvData_SelectedIndexChanged shows
        ''' data only when this is True.
        ''' </summary>
        Public blnProcessed As Boolean = False
        Public Sub New()
        End Sub
        Public Sub New(intIndex As Integer)
            Me.Index = intIndex
        End Sub
        ''' <summary>
        ''' Used to store a finished result on the row as a separate ItemCache instead of the
        ''' curItemCache object the analysis wrote into.
        ''' </summary>
        Public Function Clone() As ItemCache
            Dim oNew As New ItemCache
            With oNew
                ' A missing result stays Nothing in the copy rather than failing on the clone
                ' call.
                If Me.data IsNot Nothing Then .data = Me.data.clone
                .Index = Me.Index
                .blnProcessed = Me.blnProcessed
            End With
            Return oNew
        End Function
    End Class


    Private _Admin As String
    Public Property Admin As String Implements IFIC_Processing.CoordinationRequirements.Admin
        Get
            Return Me._Admin
        End Get
        Set(value As String)
            Me._Admin = value
        End Set
    End Property

    Private _NetworkOrganisation As String
    Public Property NetworkOrganisation As String Implements IFIC_Processing.CoordinationRequirements.NetworkOrganisation
        Get
            Return Me._NetworkOrganisation
        End Get
        Set(value As String)
            Me._NetworkOrganisation = value
        End Set
    End Property

    ''' <summary>
    ''' Starts at E_NoData and is only lowered by ColourRow while the table is built.
    ''' </summary>
    Private _state As IFIC_Processing.tabState = IFIC_Processing.tabState.E_NoData
    Public Property State As IFIC_Processing.tabState Implements IFIC_Processing.CoordinationRequirements.State
        Get
            ' Assigning to the property name inside its own getter sets the return value; it does
            ' not call the setter.
            State = _state
        End Get
        Set(value As IFIC_Processing.tabState)
            _state = value
            ' Raises StateChanged on every assignment, even when the value is unchanged.
            OnStateChanged(New IFIC_Processing.StateChangedEventArgs(value))
        End Set
    End Property

    ''' <summary>
    ''' Each event is raised only through its matching On* method below, with this control as
    ''' sender.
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

    ''' <summary>
    ''' Process states copied from Data in Initialize. ColourRow colours rows only when both are
    ''' Completed.
    ''' </summary>
    Private analysisITU As IFIC_Processing.ItemTag.enumprocessState = IFIC_Processing.ItemTag.enumprocessState.NotPerformed
    Private analysisSC As IFIC_Processing.ItemTag.enumprocessState = IFIC_Processing.ItemTag.enumprocessState.NotPerformed
    ''' <summary>
    ''' Either may be Nothing when the ItemTag has no data for this provision; DisplayData checks
    ''' each use.
    ''' </summary>
    Private dataSC As IFIC_Processing.NoticeLevelData = Nothing
    Private dataITU As IFIC_Processing.NoticeLevelData = Nothing

    ''' <summary>
    ''' ap5 is a field initializer, so it already exists here. The calls switch off the 9.12, 9.12A,
    ''' 9.13, 9.21A and 9.21B inclusions and switch on the 9.7 ones, so each Run only reports the
    ''' checks this tab handles.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ap5.Include9_12 = False
        ap5.Include9_12A = False
        ap5.Include9_13 = False
        ap5.Include9_21A = False
        ap5.Include9_21B = False
        ap5.Include9_7 = True
        ap5.Include9_7Causing = True
        ap5.Include9_7Receiving = True
        ap5.UsePriority = True
        ap5.Include9_7_Optional = True

        ' Add any initialization after the InitializeComponent() call.
        toolExportText.Image = FileOperations.FileOperations.ImageTXT
        toolExportCSV.Image = FileOperations.FileOperations.ImageCSV

    End Sub
    ''' <summary>
    ''' The order matters. Data must be set before the process states and notice-level data are read
    ''' from it, columns must exist before DisplayData walks lvData.Columns, and UpdateButtons runs
    ''' last so the toolbar matches the new, unselected table.
    ''' </summary>
    Public Sub Initialize(_Admin As String, _NetworkOrganisation As String, _data As IFIC_Processing.ItemTag)
        Me.Admin = _Admin
        Me.NetworkOrganisation = _NetworkOrganisation
        Me.Data = _data
        Me.analysisITU = Me.Data.processStateITU
        Me.analysisSC = Me.Data.processStateSC
        Me.dataITU = IFIC_Processing.NoticeLevelData.FindDataByProvision(Me.Provision, Me.Data.noticeITU)
        Me.dataSC = IFIC_Processing.NoticeLevelData.FindDataByProvision(Me.Provision, Me.Data.noticeSC)

        Me.InitializeColumns()
        Me.ctrlResult.ShowNoItem()
        Me.DisplayData()
        Me.UpdateButtons()
    End Sub
    ''' <summary>
    ''' Only signals the token. Disposing csCalculate and starting any queued item happen in
    ''' PerformNetworkAnalysis's Finally block.
    ''' </summary>
    Public Sub CancelRunningProcesses()
        If Not csCalculate Is Nothing Then
            csCalculate.Cancel()
        End If
    End Sub
    ''' <summary>
    ''' Overriding one of these in a derived class intercepts the event before listeners receive it.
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
    ''' The column order is relied on elsewhere. SubItems(2) is read as the network name and
    ''' SubItems(7) as the notice ID in tool_Click, RetrieveVictimInterfererData and
    ''' PerformNetworkAnalysis.
    ''' </summary>
    Private Sub InitializeColumns()
        ' The headers are first built in a collection tied to a throwaway ListView, then cloned
        ' into lvData so each copy can be given its name and centre alignment.
        Dim columns As New ListView.ColumnHeaderCollection(New ListView)
        columns.Add("adm", "Admin", 60)
        columns.Add("netOrg", "Sat. Org.", 60)
        columns.Add("netName", "Sat. Network.", 130)
        columns.Add("orbPos", "Orb. Long.", 65)
        columns.Add("orbSep", "Orb. Sep.", 65)
        columns.Add("ntfRsn", "Ntf. Rsn.", 60)
        columns.Add("status", "A/T", 40)
        columns.Add("ntcID", "Id. No.", 75)

        ' Clearing first lets Initialize be called again without duplicating columns.
        lvData.Columns.Clear()
        For Each oHeader As ColumnHeader In columns
            Dim oColumnHeader As ColumnHeader = DirectCast(oHeader.Clone, ColumnHeader)
            oColumnHeader.Name = oHeader.Name
            oColumnHeader.TextAlign = HorizontalAlignment.Center
            lvData.Columns.Add(oColumnHeader)
        Next
    End Sub
    ''' <summary>
    ''' Rebuilds every row. For each notice ID, the host supplies the related indexes. A row appears
    ''' for each index where ITU or SC data matches and the host returns a notice, and row colours
    ''' also lower State.
    ''' </summary>
    Private Sub DisplayData()
        Dim lstItems As New List(Of ListViewItem)

        ' An empty list stands in for missing data, so a tab with only ITU or only SC data still
        ' lists that side's notices.
        Dim lstNTF_ITU As New List(Of Integer)
        If Not dataITU Is Nothing Then lstNTF_ITU = dataITU.RetrieveNoticeList
        Dim lstNTF_SC As New List(Of Integer)
        If Not dataSC Is Nothing Then lstNTF_SC = dataSC.RetrieveNoticeList

        ' Union already removes duplicates. For example, ITU {12, 7} and SC {7, 30} give {12, 7,
        ' 30}, which Sort turns into 7, 12, 30.
        Dim lstNTF As List(Of Integer) = lstNTF_ITU.Union(lstNTF_SC).ToList
        lstNTF.Sort()
        Dim setNTF As New HashSet(Of Integer)
        If Not lstNTF Is Nothing Then
            For Each intNTF In lstNTF
                setNTF.Add(intNTF)
            Next
        End If

        ' Each ID is sent to the host in RequestIndexData with an empty list. The host fills
        ' args.lstIndex, and an ID with no indexes produces no rows.
        For Each i As Integer In setNTF
            Dim args As New IFIC_Processing.RequestIndexDataEventArgs(i, New List(Of Integer))
            OnRequestIndexData(args)
            Dim lstIndex As List(Of Integer) = args.lstIndex

            ' Examine data and highlight accordingly
            Dim itemITU As IFIC_Processing.NoticeLevelData.Item = Nothing
            ' ITU data is matched by notice ID alone, so the same ITU item applies to every index
            ' of that ID. SC data is matched by index and ID together.
            If Not dataITU Is Nothing Then itemITU = dataITU.FindItem(i)

            For Each j As Integer In lstIndex
                Dim itemSC As IFIC_Processing.NoticeLevelData.Item = Nothing
                If Not dataSC Is Nothing Then itemSC = dataSC.FindItem(j, i)

                ' A pair with neither ITU nor SC data is skipped without asking the host for its
                ' notice.
                If Not itemITU Is Nothing OrElse Not itemSC Is Nothing Then
                    ' Asks the host for the notice at index j with ID i; rows are only added when
                    ' the host fills in Notice.
                    Dim hmcArgs As New IFIC_Processing.RequestHomeDataEventArgs(j, i, Nothing)
                    OnRequestHomeData(hmcArgs)
                    Dim notice As FilingData.NoticeData = hmcArgs.Notice
                    If Not notice Is Nothing Then
                        Dim lstSubItems As New List(Of ctrlListViewExtended.SubItem)

                        ' Determine a colour for the item
                        Dim _backColor As Color? = ColourRow(itemITU, itemSC)

                        ' Cells are built in header order, matching them to columns by name. Each
                        ' SubItem carries display text plus a separate value.
                        For Each colItem As ColumnHeader In lvData.Columns
                            Dim objSubItem As ctrlListViewExtended.SubItem = Nothing

                            Select Case colItem.Name
                                Case "adm"
                                    objSubItem = New ctrlListViewExtended.SubItem(notice.Admin, notice.Admin)
                                Case "netOrg"
                                    objSubItem = New ctrlListViewExtended.SubItem(notice.NetworkOrganisation, notice.NetworkOrganisation)
                                Case "netName"
                                    objSubItem = New ctrlListViewExtended.SubItem(notice.SatelliteNetworkName, notice.SatelliteNetworkName)
                                Case "orbPos"
                                    ' A GEO notice shows a signed longitude as text (see
                                    ' OrbitalPosition) and keeps the raw Single as its value. A
                                    ' notice with no position shows NGSO.
                                    objSubItem = New ctrlListViewExtended.SubItem(OrbitalPosition(notice.OrbitalPosition()), notice.OrbitalPosition())
                                Case "orbSep"
                                    Dim _orbSep As Single
                                    ' Separation needs a position for both this row's notice and
                                    ' Data.iNotice; if either is missing, the cell shows "-".
                                    If notice.OrbitalPosition.HasValue AndAlso Data.iNotice.OrbitalPosition.HasValue Then
                                        _orbSep = FilingData.GeoData.OrbitalSeparation(notice.OrbitalPosition.Value, Data.iNotice.OrbitalPosition.Value)
                                        objSubItem = New ctrlListViewExtended.SubItem(_orbSep.ToString, _orbSep)
                                    Else
                                        objSubItem = New ctrlListViewExtended.SubItem("-", "-")
                                    End If
                                Case "ntfRsn"
                                    Dim _ntfRsn As FilingData.NoticeData.typNotificationReason = notice.NotificationReason
                                    objSubItem = New ctrlListViewExtended.SubItem(_ntfRsn.ToString, notice.NotificationReason)
                                Case "status"
                                    Dim _status As String = "T"
                                    Dim _ps As Integer
                                    ' Only a ProcessingStatus that parses as the integer 50 shows
                                    ' "A". For example, "50" gives A, while "12", an empty string
                                    ' or non-numeric text all give T.
                                    If Integer.TryParse(notice.ProcessingStatus, _ps) AndAlso _ps = 50 Then
                                        _status = "A"
                                    End If
                                    objSubItem = New ctrlListViewExtended.SubItem(_status, _status)
                                Case "ntcID"
                                    objSubItem = New ctrlListViewExtended.SubItem(notice.NoticeID().ToString, notice.NoticeID)
                            End Select

                            ' ColourCell is only asked when ColourRow gave no row colour. A row
                            ' colour always overrides any cell colour.
                            Dim _cellBackColor As Color? = Nothing
                            If Not _backColor.HasValue Then
                                _cellBackColor = ColourCell(itemITU, itemSC, colItem.Name)
                            End If
                            If _backColor.HasValue Then
                                objSubItem.backColor = _backColor.Value
                            ElseIf _cellBackColor.HasValue Then
                                objSubItem.backColor = _cellBackColor.Value
                            End If
                            If Not objSubItem Is Nothing Then lstSubItems.Add(objSubItem)
                        Next
                        ' The first argument is passed as Nothing and all cells come from
                        ' lstSubItems. The font is passed in so the item matches the list's font.
                        Dim objItem As ListViewItem = New ctrlListViewExtended.Item(Nothing, lstSubItems).ToItem(lvData.Font)
                        ' A fresh cache holding only the index; no analysis result is stored yet.
                        objItem.Tag = New ItemCache(j)
                        lstItems.Add(objItem)
                    End If
                End If
            Next
        Next

        lvData.Items.Clear()
        ' One of the two split panels is shown: the table when rows exist, or the label alone when
        ' none do.
        If lstItems.Count > 0 Then
            lvData.BeginUpdate()
            lvData.Items.AddRange(lstItems.ToArray)
            lvData.EndUpdate()

            splitCompatibility.Panel2Collapsed = False
            splitCompatibility.Panel1Collapsed = True
        Else
            lblCompatibility.Text = "No affected network data found."
            ' Hides the refresh button along with the "no data" message.
            btnCompatibilityRefresh.Visible = False

            splitCompatibility.Panel1Collapsed = False
            splitCompatibility.Panel2Collapsed = True
        End If

    End Sub
    ''' <summary>
    ''' Turns a signed longitude into text: -12.5 gives "12.5 W", 30 gives "30 E", and 0 gives "0
    ''' E". A missing value gives "NGSO". Numbers follow the current culture's format.
    ''' </summary>
    Private Function OrbitalPosition(orbPos As Single?) As String
        Dim _orbPos As String
        If orbPos.HasValue Then
            If orbPos < 0 Then
                _orbPos = Math.Abs(orbPos.Value).ToString & " W"
            Else
                _orbPos = Math.Abs(orbPos.Value).ToString & " E"
            End If
        Else
            _orbPos = "NGSO"
        End If

        Return _orbPos
    End Function
    ''' <summary>
    ''' Both tools are disabled unless exactly one row is selected. The analysis menu entries are
    ''' only re-evaluated for a single selection and otherwise keep their last state under the
    ''' disabled parent.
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
    ''' Picks a whole-row colour and lowers State toward the most serious case found. Each branch
    ''' only assigns a State lower than the current one, so the lowest enum value met across all
    ''' rows is what remains, whatever the row order.
    ''' </summary>
    Private Function ColourRow(itemITU As IFIC_Processing.NoticeLevelData.Item, itemSC As IFIC_Processing.NoticeLevelData.Item) As Color?
        ' Colours are only chosen when both ITU and SC processing completed. Otherwise every row
        ' is uncoloured and State is capped at B_SC_ITU.
        If analysisITU = IFIC_Processing.ItemTag.enumprocessState.Completed AndAlso analysisSC = IFIC_Processing.ItemTag.enumprocessState.Completed Then
            If Not itemITU Is Nothing AndAlso Not itemSC Is Nothing Then
                ' ITU and SC Data Found

                ' Ensure tab state ID is updated
                If Me.State > IFIC_Processing.tabState.B_SC_ITU Then Me.State = IFIC_Processing.tabState.B_SC_ITU

                ' Cell is green by default
                Return Nothing
            ElseIf Not itemITU Is Nothing Then
                ' Only ITU Data found

                ' Ensure tab state ID is updated
                If Me.State > IFIC_Processing.tabState.D_notSC_ITU Then Me.State = IFIC_Processing.tabState.D_notSC_ITU

                ' ITU data with no SC data gives yellow.
                Return My.Forms.frmIFICProcessing.COLOUR_YELLOW
            ElseIf Not itemSC Is Nothing Then
                ' Only SC Data found

                If itemSC.RequireComment Then
                    ' Ensure tab state ID is updated
                    If Me.State > IFIC_Processing.tabState.A_SC_notITU Then Me.State = IFIC_Processing.tabState.A_SC_notITU

                    ' SC data with no ITU data gives red when the SC item requires a comment, and
                    ' blue below when a comment is only optional. With neither flag set, the row
                    ' falls through uncoloured and State is unchanged.
                    Return My.Forms.frmIFICProcessing.COLOUR_RED
                ElseIf itemSC.OptionalComment Then
                    ' Ensure tab state ID is updated
                    If Me.State > IFIC_Processing.tabState.C_SCoptional_notITU Then Me.State = IFIC_Processing.tabState.C_SCoptional_notITU

                    Return My.Forms.frmIFICProcessing.COLOUR_BLUE
                End If
            End If
        Else
            ' Analysis not complete.
            ' Most likely no SC data could only do ITU analysis

            ' Ensure tab state ID is updated
            If Me.State > IFIC_Processing.tabState.B_SC_ITU Then Me.State = IFIC_Processing.tabState.B_SC_ITU

            Return Nothing
        End If
        ' Reached by an SC-only item that has neither RequireComment nor OptionalComment set.
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns Nothing for every column, so cells never receive their own colour.
    ''' </summary>
    Private Function ColourCell(itemITU As IFIC_Processing.NoticeLevelData.Item, itemSC As IFIC_Processing.NoticeLevelData.Item, columnName As String) As Color?
        Return Nothing
    End Function
    ''' <summary>
    ''' Fills vNotice and iNotice for the single selected row. Returns False when there is not
    ''' exactly one selection or the ID cell is not numeric. It leaves curItemCache alone.
    ''' </summary>
    Private Function RetrieveVictimInterfererData(ByRef vNotice As FilingData.NoticeData, ByRef iNotice As FilingData.NoticeData) As Boolean
        ' The victim notice comes from the host via RequestHomeData using the row's cached index
        ' and the parsed ID cell. The interferer is always Data.iNotice. A True result does not
        ' guarantee vNotice is filled if the host returns no notice.
        If lvData.SelectedItems.Count = 1 Then
            Dim lvItem As ListViewItem = lvData.SelectedItems(0)
            If TypeOf lvItem.Tag Is ItemCache Then
                Dim intUID As Integer
                If Integer.TryParse(lvItem.SubItems(7).Text, intUID) AndAlso TypeOf lvItem.Tag Is ItemCache Then
                    Dim selCache As ItemCache = lvItem.Tag
                    iNotice = Me.Data.iNotice

                    ' Determine notice to be viewed
                    Dim args As New IFIC_Processing.RequestHomeDataEventArgs(selCache.Index, intUID, Nothing)
                    OnRequestHomeData(args)
                    vNotice = args.Notice
                    Return True
                End If
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' A double-click always restarts analysis for the row, even when it already has results.
    ''' </summary>
    Private Sub lvData_DoubleClick(sender As Object, e As EventArgs) Handles lvData.DoubleClick
        If Me.lvData.SelectedItems.Count = 1 Then
            Dim lvItem As ListViewItem = Me.lvData.SelectedItems(0)
            If TypeOf lvItem.Tag Is ItemCache Then
                Dim itag As ItemCache = lvItem.Tag
                ' Replacing the tag with a fresh cache with the same index throws away earlier
                ' results, so the new run starts with Nothing data and blnProcessed False.
                itag = New ItemCache(itag.Index)
                lvItem.Tag = itag

                Me.ctrlResult.ShowLoading()
                ' Lets the loading indicator paint before PerformNetworkAnalysis starts its work.
                Application.DoEvents()
                Me.PerformNetworkAnalysis(lvItem)
            Else
                Me.ctrlResult.ShowNoData()
            End If
        Else
            Me.ctrlResult.ShowNoItem()
        End If
    End Sub
    ''' <summary>
    ''' Any selection change cancels a running analysis, so moving away from a row stops its work.
    ''' </summary>
    Private Sub lvData_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvData.SelectedIndexChanged
        Me.CancelRunningProcesses()

        If Me.lvData.SelectedItems.Count = 1 Then
            Dim lvItem As ListViewItem = Me.lvData.SelectedItems(0)
            If TypeOf lvItem.Tag Is ItemCache Then
                Dim itag As ItemCache = lvItem.Tag
                ' Rows never analysed, or whose analysis was cancelled, show the "no data" panel
                ' instead of stale results.
                If itag.blnProcessed Then
                    Me.ctrlResult.UpdateData(itag.data)
                    ' Focus goes back to the list so keyboard navigation keeps working after the
                    ' result panel updates.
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

        UpdateButtons()
    End Sub
    ''' <summary>
    ''' One handler serves the toolbar and menu. It tells sources apart first by control type, then
    ''' by name.
    ''' </summary>
    Private Sub tool_Click(sender As Object, e As EventArgs) Handles toolExport.ButtonClick, toolBrowseData.Click, toolExportCSV.Click, toolExportText.Click, mnuAnalysisAP8.Click, mnuAnalysisCI.Click, mnuAnalysisPFD.Click
        If TypeOf sender Is ToolStripButton Then
            If DirectCast(sender, ToolStripButton).Name = toolBrowseData.Name Then
                If lvData.SelectedItems.Count = 1 Then
                    Dim lvItem As ListViewItem = lvData.SelectedItems(0)
                    If TypeOf lvItem.Tag Is ItemCache Then
                        Dim itag As ItemCache = lvItem.Tag
                        ' The notice ID and network name are read from the fixed cells 7 and 2,
                        ' and the cached index is sent along to the host.
                        Dim strNoticeID As String = lvItem.SubItems(7).Text
                        Dim strNetworkName As String = lvItem.SubItems(2).Text
                        OnBrowseToHomeData(New IFIC_Processing.HomeDataEventArgs(strNetworkName, strNoticeID, itag.Index))
                    End If
                End If
            End If
        ElseIf TypeOf sender Is ToolStripSplitButton Then
            If DirectCast(sender, ToolStripSplitButton).Name = toolExport.Name Then
                ' The split button's main click acts as text export. Passing toolExportText as
                ' sender sends it to the ToolStripMenuItem branch below.
                tool_Click(toolExportText, Nothing)
            End If
        ElseIf TypeOf sender Is ToolStripMenuItem Then
            Select Case DirectCast(sender, ToolStripMenuItem).Name
                Case toolExportText.Name
                    ' The file name is built from the provision text plus "Affected Networks".
                    ' Text export separates cells with tabs.
                    Dim fiTemp As IO.FileInfo = FileOperations.FileOperations.ConstructOutputFileName(Provision.ToString & " Affected Networks", "txt", True, Nothing)
                    Using oSW As New IO.StreamWriter(fiTemp.FullName)
                        oSW.Write(lvData.ExportData(True, False, vbTab, True))
                    End Using
                    ' The written file is only opened when the control is hosted in a frmDock.
                    If Me.ParentForm IsNot Nothing AndAlso TypeOf Me.ParentForm Is frmDock Then
                        Main.OpenLink(Me.ParentForm, fiTemp.FullName)
                    End If
                Case toolExportCSV.Name
                    Dim fiTemp As IO.FileInfo = FileOperations.FileOperations.ConstructOutputFileName(Provision.ToString & " Affected Networks", "csv", True, Nothing)
                    Using oSW As New IO.StreamWriter(fiTemp.FullName)
                        ' CSV uses the current culture's list separator, such as "," in en-US or
                        ' ";" in many European cultures, so the file opens correctly in local
                        ' spreadsheet tools.
                        oSW.Write(lvData.ExportData(True, False, Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator, True))
                    End Using
                    If Me.ParentForm IsNot Nothing AndAlso TypeOf Me.ParentForm Is frmDock Then
                        Main.OpenLink(Me.ParentForm, fiTemp.FullName)
                    End If
                Case mnuAnalysisCI.Name
                    Dim vNotice As FilingData.NoticeData = Nothing
                    Dim iNotice As FilingData.NoticeData = Nothing
                    ' The analysis form is only built when a single row yields a notice pair. A
                    ' form is only shown when GenerateAnalysisForm returns one, and the form plus
                    ' its extra data go to the host through ShowForm.
                    If RetrieveVictimInterfererData(vNotice, iNotice) Then
                        Dim objData As Object = Nothing
                        Dim frm As frmDock = ctrlCoordinationRequirements.GenerateAnalysisForm(vNotice, iNotice, ctrlCoordinationRequirements.enumAnalysis.CI, objData)
                        If Not frm Is Nothing Then OnShowForm(New IFIC_Processing.ShowFormEventArgs(frm, objData))
                    End If
                Case mnuAnalysisPFD.Name
                    Dim vNotice As FilingData.NoticeData = Nothing
                    Dim iNotice As FilingData.NoticeData = Nothing
                    If RetrieveVictimInterfererData(vNotice, iNotice) Then
                        Dim objData As Object = Nothing
                        Dim frm As frmDock = ctrlCoordinationRequirements.GenerateAnalysisForm(vNotice, iNotice, ctrlCoordinationRequirements.enumAnalysis.PFD, objData)
                        If Not frm Is Nothing Then OnShowForm(New IFIC_Processing.ShowFormEventArgs(frm, objData))
                    End If
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Passes forms opened by the result panel up to the host unchanged.
    ''' </summary>
    Private Sub ctrlResults_ShowForm(sender As Object, e As IFIC_Processing.ShowFormEventArgs) Handles ctrlResult.ShowForm
        OnShowForm(e)
    End Sub

    ''' <summary>
    ''' Shared Appendix 5 engine whose No9_7_Res554 event fills curItemCache during Run. It is
    ''' configured once in New.
    ''' </summary>
    Private WithEvents ap5 As New Coordination.Appendix5
    ''' <summary>
    ''' Cache of the row under analysis, set before ap5.Run and cleared after its result is stored
    ''' on the row. The Res554 handler writes into it.
    ''' </summary>
    Private curItemCache As ItemCache
    ''' <summary>
    ''' Not Nothing only while an analysis is running. PerformNetworkAnalysis uses this to decide
    ''' whether to start or queue a request.
    ''' </summary>
    Private csCalculate As CancellationTokenSource = Nothing
    ''' <summary>
    ''' Progress(Of T) is created on the UI thread, so this runs there. Updates are dropped once
    ''' cancellation has been requested.
    ''' </summary>
    Private Sub ProgressChanged(sender As Object, e As Coordination.ProgressEventArgs)
        If Not Me.csCalculate.IsCancellationRequested Then
            ctrlResult.ShowProgress(e.intPercent, e.strMessage)
        End If
    End Sub
    ''' <summary>
    ''' Merges each result Appendix 5 reports into the current row's cache. It keeps the result with
    ''' the smaller Delta value and widens the uplink or downlink frequency range with each reported
    ''' range.
    ''' </summary>
    Private Sub ap5_No9_7_Res554(sender As Object, e As Coordination.Appendix5.Res554ResultEventArgs) Handles ap5.No9_7_Res554
        With curItemCache
            ' Prepare data to be passed
            If .data Is Nothing Then .data = New ctrl9_7_Res554_Results.Res554ResultData(New Frequencies, New Frequencies, e.DataRes554)

            ' Compare DeltaT/T
            Dim dblDtT As Double = .data.result.Limit.Delta(.data.result.vGroup, .data.result.iEmiss.Parent, .data.result.Result)
            ' The stored result's Delta uses its own victim group and its interfering emission's
            ' parent, while the new one uses the event's groups. Both use each result's own Limit.
            Dim dblDtTnew As Double = e.DataRes554.Limit.Delta(e.vGroup, e.iGroup, e.DataRes554.Result)

            ' Lower wins. For example, stored 0.08 against new 0.05 replaces the result, while a
            ' new 0.10 keeps the stored one. Equal values keep the stored result.
            If dblDtT > dblDtTnew Then
                ' New value is better
                .data.result = e.DataRes554
            End If

            ' Update boundaries
            Select Case e.vGroup.Parent.Direction
                ' Ranges are sorted by the victim group's direction. Directions other than uplink
                ' and downlink change no range.
                Case FilingData.BeamData.typEmissionDirection.Uplink
                    .data.freqUp = .data.freqUp.Union(e.Data.freq)
                Case FilingData.BeamData.typEmissionDirection.Downlink
                    .data.freqDn = .data.freqDn.Union(e.Data.freq)
            End Select
        End With
    End Sub
    ''' <summary>
    ''' Appendix 5 errors, messages and warnings go to the host through this control's own events.
    ''' </summary>
    Private Sub ap5_ErrorOccurred(sender As Object, e As Coordination.InterfaceDataEventArgs) Handles ap5.ErrorOccurred
        OnErrorOccurred(e)
    End Sub
    Private Sub ap5_MessageOccurred(sender As Object, e As Coordination.InterfaceDataEventArgs) Handles ap5.MessageOccurred
        OnMessageOccurred(e)
    End Sub
    Private Sub ap5_WarningOccurred(sender As Object, e As Coordination.InterfaceDataEventArgs) Handles ap5.WarningOccurred
        OnWarningOccurred(e)
    End Sub

    ''' <summary>
    ''' One-slot queue: a newer request replaces any item already waiting. It is started from the
    ''' running analysis's Finally block.
    ''' </summary>
    Private objQueuePerformNetworkAnalysis As ListViewItem = Nothing
    Private objPerformNetworkAnalysis As ListViewItem = Nothing
    ''' <summary>
    ''' Async Sub, so callers return at the first Await while the work continues. For example, if
    ''' row A is running and B is double-clicked, B is queued and A cancelled, and A's Finally then
    ''' starts B. If A itself is double-clicked again, it is queued without cancelling and runs once
    ''' more afterwards.
    ''' </summary>
    Private Async Sub PerformNetworkAnalysis(objItem As ListViewItem)

        ' Determine if another is request is running
        If csCalculate IsNot Nothing Then
            ' A process is already running. Queue new item and cancel currently running one
            objQueuePerformNetworkAnalysis = objItem
            ' A repeat request for the row already running is queued but does not cancel it.
            If objItem IsNot objPerformNetworkAnalysis Then csCalculate.Cancel()
        Else
            objQueuePerformNetworkAnalysis = Nothing
            objPerformNetworkAnalysis = objItem

            ' Each run registers its own progress handler; Finally removes it so callbacks from a
            ' finished run no longer reach ProgressChanged.
            Dim progress As New Progress(Of Coordination.ProgressEventArgs)
            AddHandler progress.ProgressChanged, AddressOf ProgressChanged
            Me.csCalculate = New CancellationTokenSource
            Me.ctrlResult.ShowLoading(Me.csCalculate)

            Try
                Dim intUID As Integer
                Dim args As IFIC_Processing.RequestHomeDataEventArgs
                ' Rows without a numeric ID cell or an ItemCache tag do nothing, and the Finally
                ' block still resets state.
                If Integer.TryParse(objItem.SubItems(7).Text, intUID) AndAlso TypeOf objItem.Tag Is ItemCache Then
                    curItemCache = objItem.Tag

                    ' Determine notice to be viewed
                    Dim vNotice As FilingData.NoticeData
                    ' The interferer is always the ItemTag's notice; the victim is the selected
                    ' row's home notice.
                    Dim iNotice As FilingData.NoticeData = Data.iNotice
                    args = New IFIC_Processing.RequestHomeDataEventArgs(curItemCache.Index, intUID, Nothing)
                    OnRequestHomeData(args)
                    vNotice = args.Notice
                    ' If either notice is missing, nothing is analysed and the row stays
                    ' unprocessed.
                    If vNotice IsNot Nothing AndAlso iNotice IsNot Nothing Then
                        ' Load appendix 5 data for both notices
                        Me.ctrlResult.ShowProgress(0, "Retrieving data for " & vNotice.ToString)
                        ' Loading runs on the thread pool, and each Await resumes on the UI
                        ' thread, so the ctrlResult calls between steps run there. Cancelling the
                        ' token can end any of the three steps with OperationCanceledException.
                        Await Task.Run(Function() vNotice.PopulateAppendix5Data(Nothing, Me.csCalculate.Token))

                        Me.ctrlResult.ShowProgress(0, "Retrieving data for " & iNotice.ToString)
                        Await Task.Run(Function() iNotice.PopulateAppendix5Data(Nothing, Me.csCalculate.Token))
                        Me.ctrlResult.ShowProgress(0, "Performing Appendix 5 Analysis (" & iNotice.ToString() & " vs. " & vNotice.ToString() & ")")
                        Await Task.Run(Function() Me.ap5.Run(New Coordination.Data.cNoticeData(vNotice), New Coordination.Data.cNoticeData(iNotice), progress, Me.csCalculate.Token))

                        ' Update Cache
                        curItemCache.blnProcessed = True
                        ' The row gets a clone, so nulling curItemCache afterwards does not clear
                        ' the stored result.
                        objItem.Tag = curItemCache.Clone

                        ' Close and display
                        curItemCache = Nothing
                        ' Refreshes the panel from the stored cache. csCalculate is still set
                        ' here, so the cancel it issues only reaches this run's token after all
                        ' awaited work has finished.
                        Me.lvData_SelectedIndexChanged(Nothing, Nothing)
                    End If
                End If
            Catch ex As OperationCanceledException
                ' After cancellation, the panel is only cleared if this row is still the single
                ' selection, so it does not overwrite what another selection is showing.
                If lvData.SelectedItems.Count = 1 AndAlso lvData.SelectedItems(0) Is objItem Then
                    Me.ctrlResult.ShowNoData()
                End If
            Finally
                RemoveHandler progress.ProgressChanged, AddressOf ProgressChanged
                If Not Me.csCalculate Is Nothing Then
                    Me.csCalculate.Dispose()
                    Me.csCalculate = Nothing
                End If

                ' csCalculate is already Nothing here, so the recursive call takes the start
                ' branch, and that branch clears the queue slot.
                If objQueuePerformNetworkAnalysis IsNot Nothing Then
                    Me.PerformNetworkAnalysis(objQueuePerformNetworkAnalysis)
                End If
            End Try
        End If
    End Sub
End Class
