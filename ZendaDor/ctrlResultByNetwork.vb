' A user control that lists networks related to a reference notice and hosts detail and analysis
' actions for the selected row. UpdateData builds one list view row per NoticeIndex, raising
' RequestHomeData so the host supplies each notice's data, then shows the list. Selecting or
' double-clicking a row raises a click event whose handler may supply a control, which is docked
' into the side bar. The analysis menu items fetch the selected row's notice the same way, build
' an analysis form and pass it up through ShowForm. The fields iNotice and blnESData, set by
' UpdateData, are read by the handlers, so UpdateData must run before rows can be used.
Imports ZendaDor.Coordination.Data
Imports ZendaDor.FilingData

Public Class ctrlResultByNetwork

    ''' <summary>
    ''' The args are raised with a Nothing notice, and the handler is expected to fill in e.Notice;
    ''' UpdateData skips any row whose notice is still Nothing.
    ''' </summary>
    Public Event RequestHomeData As EventHandler(Of IFIC_Processing.RequestHomeDataEventArgs)
    Public Event ListViewItemSingleClick As EventHandler(Of ctrlResultByNetwork.ClickEventArgs)
    Public Event ListViewItemDoubleClick As EventHandler(Of ctrlResultByNetwork.ClickEventArgs)
    Public Event ShowForm As EventHandler(Of IFIC_Processing.ShowFormEventArgs)

    ''' <summary>
    ''' Only controls whether the analysis drop-down is visible; it is applied in UpdateButtons.
    ''' </summary>
    Public Property ShowSendToAnalysis As Boolean = True

    ''' <summary>
    ''' The reference notice set by UpdateData: each row's orbital separation is measured from it,
    ''' and it is passed in click args and as the second notice to analysis forms.
    ''' </summary>
    Private iNotice As cNoticeData
    ''' <summary>
    ''' ShowNoItem, ShowNoData and ShowLoading differ only in label text; each hides the progress
    ''' bar and button and shows the message side (Panel1), collapsing the list side (Panel2).
    ''' </summary>
    Public Sub ShowNoItem()
        Me.ctrlProgress.Visible = False
        Me.lblCompatibility.Text = "No item selected."
        Me.btnCompatibilityRefresh.Visible = False
        Me.splitCompatibility.Panel1Collapsed = False
        Me.splitCompatibility.Panel2Collapsed = True
    End Sub
    Public Sub ShowNoData()
        Me.ctrlProgress.Visible = False
        Me.lblCompatibility.Text = "Double click on an item to show the details for that item."
        Me.btnCompatibilityRefresh.Visible = False
        Me.splitCompatibility.Panel1Collapsed = False
        Me.splitCompatibility.Panel2Collapsed = True
    End Sub
    Public Sub ShowLoading()
        Me.ctrlProgress.Visible = False
        Me.lblCompatibility.Text = "Updating data please wait..."
        Me.btnCompatibilityRefresh.Visible = False
        Me.splitCompatibility.Panel1Collapsed = False
        Me.splitCompatibility.Panel2Collapsed = True
    End Sub

    ''' <summary>
    ''' Stored only by the ShowLoading overload below, which is also the only place that makes the
    ''' refresh button visible; that button's click cancels this source.
    ''' </summary>
    Private cs As Threading.CancellationTokenSource
    Public Sub ShowLoading(ByVal _cs As Threading.CancellationTokenSource)
        cs = _cs
        Me.ctrlProgress.Visible = True
        Me.lblCompatibility.Text = "Updating data please wait..."
        Me.btnCompatibilityRefresh.Text = "Cancel"
        Me.btnCompatibilityRefresh.Visible = True
        Me.splitCompatibility.Panel1Collapsed = False
        Me.splitCompatibility.Panel2Collapsed = True
    End Sub
    Public Sub ShowProgress(ByVal intProgress As Integer, ByVal strProgressText As String)
        ' An empty text leaves the current label as it is, so progress can be updated without
        ' changing the message.
        If strProgressText <> "" Then
            Me.lblCompatibility.Text = strProgressText
        End If
        Me.ctrlProgress.Value = intProgress
    End Sub

    ''' <summary>
    ''' The side bar counterparts of the methods above, working on splitSideBar, where Panel1 holds
    ''' the message and Panel2 the hosted detail control.
    ''' </summary>
    Public Sub ShowNoItem_SidePanel()
        Me.ctrlProgressSideBar.Visible = False
        Me.lblSideBar.Text = "No item selected."
        Me.btnSideBar.Visible = False
        Me.splitSideBar.Panel1Collapsed = False
        Me.splitSideBar.Panel2Collapsed = True
    End Sub
    Public Sub ShowNoData_SidePanel()
        Me.ctrlProgressSideBar.Visible = False
        Me.lblSideBar.Text = "Double click on an item to show the details for that item."
        Me.btnSideBar.Visible = False
        Me.splitSideBar.Panel1Collapsed = False
        Me.splitSideBar.Panel2Collapsed = True

    End Sub
    ''' <summary>
    ''' Unlike the other side bar messages, this one and ShowMessage_SidePanel also clear Panel2,
    ''' which re-enables the double click handler, since that handler only acts while Panel2 is
    ''' empty.
    ''' </summary>
    Public Sub ShowLoading_SidePanel()
        Me.ctrlProgressSideBar.Visible = False
        Me.lblSideBar.Text = "Updating data please wait..."
        Me.btnSideBar.Visible = False
        Me.splitSideBar.Panel1Collapsed = False
        Me.splitSideBar.Panel2Collapsed = True
        Me.splitSideBar.Panel2.Controls.Clear()
    End Sub
    Public Sub ShowMessage_SidePanel(ByVal strMessage As String)
        Me.ctrlProgressSideBar.Visible = False
        Me.lblSideBar.Text = strMessage
        Me.btnSideBar.Visible = False
        Me.splitSideBar.Panel1Collapsed = False
        Me.splitSideBar.Panel2Collapsed = True
        Me.splitSideBar.Panel2.Controls.Clear()
    End Sub

    ''' <summary>
    ''' True adds the ES name column, which moves the notice ID column from position 7 to 8; the
    ''' click handlers read this field to find it.
    ''' </summary>
    Private blnESData As Boolean = False
    Public Sub UpdateData(ByVal _iNotice As cNoticeData, ByVal lstNoticeIndex As List(Of NoticeIndex), Optional ByVal _blnESData As Boolean = False)
        blnESData = _blnESData
        iNotice = _iNotice

        ' Columns must be rebuilt first, because the row loop walks lvData.Columns and adds
        ' sub-items in that column order.
        InitializeColumns()

        Dim lstItems As New List(Of ListViewItem)

        ' Each notice is fetched synchronously through the event, one raise per index, on the
        ' calling thread.
        For Each ntc In lstNoticeIndex
            Dim e As New IFIC_Processing.RequestHomeDataEventArgs(ntc.Index, ntc.NoticeID, Nothing)
            OnRequestHomeData(e)

            Dim iNtc As NoticeData = e.Notice
            If iNtc IsNot Nothing Then
                Dim subItems As New List(Of ctrlListViewExtended.SubItem)

                For Each column As ColumnHeader In Me.lvData.Columns
                    Select Case column.Name
                        Case "adm"
                            subItems.Add(New ctrlListViewExtended.SubItem(iNtc.Admin(), iNtc.Admin()))
                        Case "netOrg"
                            subItems.Add(New ctrlListViewExtended.SubItem(iNtc.NetworkOrganisation(), iNtc.NetworkOrganisation()))
                        Case "netName"
                            subItems.Add(New ctrlListViewExtended.SubItem(iNtc.SatelliteNetworkName(), iNtc.SatelliteNetworkName()))
                        Case "esName"
                            subItems.Add(New ctrlListViewExtended.SubItem(iNtc.EarthStationName(), iNtc.EarthStationName()))
                        Case "orbPos"
                            ' The display text is formatted by OrbitalPosition, while the raw
                            ' nullable value is kept as the second argument.
                            subItems.Add(New ctrlListViewExtended.SubItem(OrbitalPosition(iNtc.OrbitalPosition()), iNtc.OrbitalPosition()))
                        Case "orbSep"
                            ' Separation needs both positions; if either is missing (shown as
                            ' NGSO), the cell becomes "-".
                            If iNtc.OrbitalPosition().HasValue AndAlso Me.iNotice.OrbitalPosition.HasValue Then
                                Dim sep As Single = GeoData.OrbitalSeparation(iNtc.OrbitalPosition().Value, Me.iNotice.OrbitalPosition.Value)
                                subItems.Add(New ctrlListViewExtended.SubItem(sep.ToString(), sep))
                            Else
                                subItems.Add(New ctrlListViewExtended.SubItem("-", "-"))
                            End If
                        Case "ntfRsn"
                            subItems.Add(New ctrlListViewExtended.SubItem(iNtc.NotificationReason().ToString(), iNtc.NotificationReason()))
                        Case "status"
                            ' Defaults to "T"; it becomes "A" only when ProcessingStatus parses as
                            ' the integer 50, so "50" gives A while "40" or a non-numeric status
                            ' gives T.
                            Dim status As String = "T"
                            Dim intStatus As Integer
                            If Integer.TryParse(iNtc.ProcessingStatus(), intStatus) AndAlso intStatus = 50 Then
                                status = "A"
                            End If
                            subItems.Add(New ctrlListViewExtended.SubItem(status, status))
                        Case "ntcID"
                            subItems.Add(New ctrlListViewExtended.SubItem(iNtc.NoticeID().ToString(), iNtc.NoticeID()))
                    End Select
                Next
                ' The NoticeIndex is kept in Tag so RetrieveVictimData can fetch the notice again
                ' later instead of reading it back from cell text.
                Dim item = New ctrlListViewExtended.Item(Nothing, subItems).ToItem(Me.lvData.Font)
                item.Tag = ntc
                lstItems.Add(item)
            End If
        Next

        ' Old rows are cleared even when no new rows were built, so an empty result never leaves
        ' stale rows behind.
        Me.lvData.Items.Clear()
        If lstItems.Count > 0 Then
            Me.lvData.BeginUpdate()
            Me.lvData.Items.AddRange(lstItems.ToArray)
            Me.lvData.EndUpdate()

            ' The selection is gone after the refill, so the side bar is reset to its no-item
            ' message.
            ShowNoItem_SidePanel()

            ' Panel2 holds the list and Panel1 the message, so this pair shows the list.
            Me.splitCompatibility.Panel2Collapsed = False
            Me.splitCompatibility.Panel1Collapsed = True
        Else
            Me.ctrlProgress.Visible = False
            Me.splitCompatibility.Panel1Collapsed = False
            Me.splitCompatibility.Panel2Collapsed = True
            Me.lblCompatibility.Text = "No networks found."
        End If
        ' Runs on both paths so the analysis button reflects the cleared selection.
        Me.UpdateButtons()
    End Sub

    Protected Overridable Sub OnRequestHomeData(ByVal e As IFIC_Processing.RequestHomeDataEventArgs)
        RaiseEvent RequestHomeData(Me, e)
    End Sub
    Protected Overridable Sub OnListViewItemSingleClick(ByVal e As ctrlResultByNetwork.ClickEventArgs)
        RaiseEvent ListViewItemSingleClick(Me, e)
    End Sub
    Protected Overridable Sub OnListViewItemDoubleClick(ByVal e As ctrlResultByNetwork.ClickEventArgs)
        RaiseEvent ListViewItemDoubleClick(Me, e)
    End Sub
    Protected Overridable Sub OnShowForm(ByVal e As IFIC_Processing.ShowFormEventArgs)
        RaiseEvent ShowForm(Me, e)
    End Sub

    Private Sub InitializeColumns()
        ' A throwaway ListView owns a collection used to build the headers, so clones are added to
        ' lvData instead of the original headers.
        Dim columns As New ListView.ColumnHeaderCollection(New ListView())
        columns.Add("adm", "Admin", 50)
        columns.Add("netOrg", "Sat. Org.", 50)
        columns.Add("netName", "Sat. Network.", 130)
        If blnESData Then
            columns.Add("esName", "ES. Name.", 130)
        End If
        columns.Add("orbPos", "Orb. Long.", 60)
        columns.Add("orbSep", "Orb. Sep.", 60)
        columns.Add("ntfRsn", "Ntf. Rsn.", 50)
        columns.Add("status", "A/T", 40)
        ' The notice ID column is always last: position 7, or 8 with the ES column; both click
        ' handlers depend on these positions.
        columns.Add("ntcID", "Id. No.", 75)

        Me.lvData.Columns.Clear()
        For Each column As ColumnHeader In columns
            Dim colH As ColumnHeader = CType(column.Clone, ColumnHeader)
            ' Name is set explicitly because UpdateData matches columns by Name in its Select
            ' Case.
            colH.Name = column.Name
            colH.TextAlign = HorizontalAlignment.Center
            lvData.Columns.Add(colH)
        Next

    End Sub

    ''' <summary>
    ''' The analysis button is enabled only with exactly one row selected; each menu entry then
    ''' follows its module's Available check, and otherwise the entries keep their last state under
    ''' a disabled parent.
    ''' </summary>
    Private Sub UpdateButtons()
        Me.toolAnalysis.Visible = Me.ShowSendToAnalysis

        Me.toolAnalysis.Enabled = False

        If lvData.SelectedItems.Count = 1 Then
            Me.toolAnalysis.Enabled = True
            Me.mnuAnalysisAP8.Enabled = MODULE_AP8.Available()
            Me.mnuAnalysisCI.Enabled = MODULE_CI.Available()
            Me.mnuAnalysisPFD.Enabled = MODULE_PFD.Available()
        End If
    End Sub

    ''' <summary>
    ''' Negative longitudes are west and others east, for example -12.5 gives "12.5 W", 30 gives "30
    ''' E" and 0 gives "0 E"; a missing value means "NGSO".
    ''' </summary>
    Private Function OrbitalPosition(ByVal orbPos As Single?) As String
        If orbPos.HasValue Then
            If orbPos < 0 Then
                Return Math.Abs(orbPos.Value).ToString() + " " + "W"
            Else
                Return Math.Abs(orbPos.Value).ToString() + " " + "E"
            End If
        Else
            Return "NGSO"
        End If
    End Function

    ''' <summary>
    ''' A Nothing control shows "No results found."; otherwise any previous panel content is
    ''' replaced by the control, docked to fill, and Panel2 is shown.
    ''' </summary>
    Private Sub UpdateData_SidePanel(ByVal ctrl As Control)
        If ctrl Is Nothing Then
            Me.ctrlProgressSideBar.Visible = False
            Me.lblSideBar.Text = "No results found."
            Me.btnSideBar.Visible = False
            Me.splitSideBar.Panel1Collapsed = False
            Me.splitSideBar.Panel2Collapsed = True
        Else
            Me.splitSideBar.Panel2.Controls.Clear()
            ctrl.Dock = DockStyle.Fill
            Me.splitSideBar.Panel2.Controls.Add(ctrl)
            Me.splitSideBar.Panel1Collapsed = True
            Me.splitSideBar.Panel2Collapsed = False
        End If
    End Sub

    ''' <summary>
    ''' Returns True whenever the single selected row carries a NoticeIndex, whatever the handler
    ''' put in e.Notice, so vNotice can still be Nothing after a True result.
    ''' </summary>
    Private Function RetrieveVictimData(ByRef vNotice As NoticeData) As Boolean
        If lvData.SelectedItems.Count = 1 Then
            Dim itm As ListViewItem = lvData.SelectedItems(0)
            If TypeOf (itm.Tag) Is NoticeIndex Then
                Dim ntc As NoticeIndex = CType(itm.Tag, NoticeIndex)
                Dim e As New IFIC_Processing.RequestHomeDataEventArgs(ntc.Index, ntc.NoticeID, Nothing)
                OnRequestHomeData(e)

                vNotice = e.Notice
                Return True
            End If
        End If
        Return False
    End Function

    Private Sub lvData_DoubleClick(sender As Object, e As EventArgs) Handles lvData.DoubleClick
        ' Acts only while the side bar holds no control, so after a single click has docked a
        ' detail control, a double click does nothing.
        If lvData.SelectedItems.Count = 1 AndAlso splitSideBar.Panel2.Controls.Count = 0 Then
            Dim itm As ListViewItem = lvData.SelectedItems(0)

            Dim strNtcId As String = ""
            If Me.blnESData Then
                strNtcId = itm.SubItems(8).Text
            Else
                strNtcId = itm.SubItems(7).Text
            End If
            Dim intNtcId As Integer
            ' The row only proceeds when its notice ID cell parses as an integer.
            If Integer.TryParse(strNtcId, intNtcId) Then
                ShowLoading_SidePanel()
                ' Lets the loading message paint before the handler does its synchronous work.
                Application.DoEvents()
                Dim ctrl As Control = Nothing
                ' ctrl starts as Nothing; the handler sets evt.ctrl, and a Nothing result shows
                ' "No results found.".
                Dim evt = New ctrlResultByNetwork.ClickEventArgs(itm, Me.iNotice, ctrl)
                OnListViewItemDoubleClick(evt)
                UpdateData_SidePanel(evt.ctrl)

            End If
        End If
    End Sub
    ''' <summary>
    ''' Same lookup as the double click, but a Nothing control shows the double-click hint instead,
    ''' and buttons are refreshed on every selection change, including a deselect.
    ''' </summary>
    Private Sub lvData_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvData.SelectedIndexChanged
        If lvData.SelectedItems.Count = 1 Then
            Dim itm As ListViewItem = lvData.SelectedItems(0)

            Dim strNtcId As String = ""
            If Me.blnESData Then
                strNtcId = itm.SubItems(8).Text
            Else
                strNtcId = itm.SubItems(7).Text
            End If
            Dim intNtcId As Integer
            If Integer.TryParse(strNtcId, intNtcId) Then
                ShowLoading_SidePanel()
                Application.DoEvents()
                Dim evt = New ctrlResultByNetwork.ClickEventArgs(itm, Me.iNotice, Nothing)
                OnListViewItemSingleClick(evt)

                If evt.ctrl Is Nothing Then
                    ShowNoData_SidePanel()
                Else
                    UpdateData_SidePanel(evt.ctrl)
                End If
            End If
        End If
        UpdateButtons()

    End Sub
    ''' <summary>
    ''' One handler serves all three menu items, dispatched by item Name; the branches differ only
    ''' in the enumAnalysis value, and a form is raised through ShowForm only when one was built,
    ''' together with extraParams.
    ''' </summary>
    Private Sub tool_Click(sender As Object, e As EventArgs) Handles mnuAnalysisPFD.Click, mnuAnalysisAP8.Click, mnuAnalysisCI.Click
        If TypeOf (sender) Is ToolStripMenuItem Then
            Dim itmName As String = CType(sender, ToolStripMenuItem).Name
            If itmName = mnuAnalysisAP8.Name Then
                Dim vNotice As NoticeData = Nothing
                If RetrieveVictimData(vNotice) Then
                    Dim extraParams As Object = Nothing
                    Dim frm As frmDock = ctrlCoordinationRequirements.GenerateAnalysisForm(vNotice, Me.iNotice, ctrlCoordinationRequirements.enumAnalysis.AP8, extraParams)
                    If frm IsNot Nothing Then
                        OnShowForm(New IFIC_Processing.ShowFormEventArgs(frm, extraParams))
                    End If
                End If
            ElseIf itmName = mnuAnalysisCI.Name Then
                Dim vNotice As NoticeData = Nothing
                If RetrieveVictimData(vNotice) Then
                    Dim extraParams As Object = Nothing
                    Dim frm As frmDock = ctrlCoordinationRequirements.GenerateAnalysisForm(vNotice, Me.iNotice, ctrlCoordinationRequirements.enumAnalysis.CI, extraParams)
                    If frm IsNot Nothing Then
                        OnShowForm(New IFIC_Processing.ShowFormEventArgs(frm, extraParams))
                    End If
                End If

            ElseIf itmName = mnuAnalysisPFD.Name Then
                Dim vNotice As NoticeData = Nothing
                If RetrieveVictimData(vNotice) Then
                    Dim extraParams As Object = Nothing
                    Dim frm As frmDock = ctrlCoordinationRequirements.GenerateAnalysisForm(vNotice, Me.iNotice, ctrlCoordinationRequirements.enumAnalysis.PFD, extraParams)
                    If frm IsNot Nothing Then
                        OnShowForm(New IFIC_Processing.ShowFormEventArgs(frm, extraParams))
                    End If
                End If
            End If


        End If
    End Sub


    Private Sub btnCompatibilityRefresh_Click(sender As Object, e As EventArgs) Handles btnCompatibilityRefresh.Click
        ' Cancels the source handed to ShowLoading; the loading work is expected to observe its
        ' token.
        Me.cs.Cancel()
    End Sub

    ''' <summary>
    ''' Carries the clicked row, the reference notice and a ctrl slot that the handler fills; the
    ''' raising code reads ctrl back after the event returns.
    ''' </summary>
    <Serializable>
    Public Class ClickEventArgs
        Inherits EventArgs

        Public Property objItem As ListViewItem
        Public Property iNotice As cNoticeData
        Public Property ctrl As Control

        Public Sub New(ByVal _objItem As ListViewItem, _iNotice As cNoticeData, ByVal _ctrl As Control)
            objItem = _objItem
            iNotice = _iNotice
            ctrl = _ctrl
        End Sub
    End Class
    ''' <summary>
    ''' The pair stored in each row's Tag: the notice ID together with the Index passed back in
    ''' RequestHomeData.
    ''' </summary>
    <Serializable>
    Public Class NoticeIndex
        Public NoticeID As Integer
        Public Index As Integer
        Public Sub New(ByVal intNoticeID As Integer, ByVal intIndex As Integer)
            NoticeID = intNoticeID
            Index = intIndex
        End Sub
        Public Function Clone() As NoticeIndex
            Return New NoticeIndex(NoticeID, Index)
        End Function
        ''' <summary>
        ''' Two NoticeIndex values are equal when both NoticeID and Index match; any other object
        ''' falls back to Object.Equals.
        ''' </summary>
        Public Overrides Function Equals(obj As Object) As Boolean
            If TypeOf (obj) Is NoticeIndex Then
                Dim other As NoticeIndex = CType(obj, NoticeIndex)
                Return other.NoticeID = NoticeID AndAlso other.Index = Index
            Else
                Return MyBase.Equals(obj)
            End If
        End Function
    End Class

End Class
