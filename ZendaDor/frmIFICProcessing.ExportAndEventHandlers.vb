' Turns the IFIC publication rows of the form's list view into delimited export text, answers the
' list view's and the summary panel's events, and builds the list view items from a database
' query. ConstructListViewItems runs the publication query and hands the table to
' CreateListViewItemsFromDT, which gives each row an empty ItemTag. ExportDetailedData and the
' selection handler later read those tags. The summary control asks for home data by raising
' events, and each handler answers by filling the event arguments from the shared homeData list,
' addressed by index. Several handlers share the form's lv, homeData, summary, objInit and
' IsInitialized state.
Imports System.Threading
Imports ZendaDor.Coordination
Imports ZendaDor.TableLayout
Imports ZendaDor.SQL
Imports ZendaDor.Database
Imports ZendaDor.SpectrumRequirements
Imports System.IO

Partial Public Class frmIFICProcessing
    Inherits frmDock
    Implements frmDockInterface

#Region "Variables"

#End Region

#Region "Exporting"

    ''' <summary>
    ''' Builds one header line, then one line per provision and notice pair for each exported row.
    ''' Each line repeats the row's visible column texts, then appends the provision, the notice
    ''' details and two source marks. Rows whose Tag is not an ItemTag are skipped. The lines are
    ''' joined with vbNewLine. When no row qualifies, the result is the header line alone.
    ''' </summary>
    Private Function ExportDetailedData(ByVal strDelimiter As String) As String
        Dim lstText As New List(Of String)
        Dim lstItem As New List(Of String)

        ' Only the first 17 columns are considered, and only those whose header text is non-empty.
        ' The same test is used again for each row, so the data cells stay aligned with these
        ' headers. The list view needs at least 17 columns.
        For i = 0 To 16
            If lv.Columns(i).Text <> "" Then
                lstItem.Add(lv.Columns(i).Text)
            End If
        Next
        lstItem.Add("Provision")
        lstItem.Add("Affected Notice ID")
        lstItem.Add("Affected Admin")
        lstItem.Add("Affected Satellite Name")
        lstItem.Add("Affected Earth Station Name")
        lstItem.Add("Affected Orbital Location")
        lstItem.Add("Identified by ITU")
        lstItem.Add("Identified by ZendaDor")
        ' These eight extra headers match the eight values appended after the row prefix on every
        ' data line.
        lstText.Add(Join(lstItem.ToArray, strDelimiter))

        For Each lvItem As ListViewItem In lv.Items
            If TypeOf (lvItem.Tag) Is IFIC_Processing.ItemTag Then
                ' lstItem is reused as the per-row prefix, so it is cleared here and the header
                ' entries are dropped.
                lstItem.Clear()
                Dim tag As IFIC_Processing.ItemTag = CType(lvItem.Tag, IFIC_Processing.ItemTag)

                '====================
                'First, all columns of the ListView
                Dim blnExport As Boolean = False
                Dim conversionTable = ListViewItemToDictionary(lvItem)
                Dim strSSN_Ref As String = ""
                ' A Nothing value leaves strSSN_Ref empty, which matches no Case below, so that
                ' row is not exported.
                If Not conversionTable("ssn_ref") Is Nothing Then strSSN_Ref = conversionTable("ssn_ref").ToString

                ' Which comment flag decides export depends on the ssn_ref group. Most groups need
                ' RequireComment, while CR/C also accepts OptionalComment.
                Select Case strSSN_Ref
                    Case "API/A", "AP30-30A/F/C", "CR/F"
                        'Filed
                        blnExport = tag.RequireComment
                    Case "CR/C"
                        '9A
                        blnExport = tag.RequireComment OrElse tag.OptionalComment
                    Case "AP30/E", "AP30A/E", "AP30-30A/E"
                        'SpaceCom
                        Dim strPlanPart As String = ""
                        If Not conversionTable("plan_part") Is Nothing Then
                            strPlanPart = conversionTable("plan_part").ToString
                        End If
                        ' For this group, RequireComment alone is not enough: plan_part must also
                        ' be "A" or empty. For example, RequireComment True with plan_part "B"
                        ' leaves the row out.
                        Dim blnTest As Boolean = tag.RequireComment
                        If blnTest AndAlso (strPlanPart = "A" OrElse strPlanPart = "") Then
                            blnExport = blnTest
                        End If
                    Case "AP30B/A6A"
                        'Other concerned administrations
                        blnExport = tag.RequireComment
                    Case Else
                        'Skip
                End Select

                ' An exported row with no provisions in either notice list writes no line at all,
                ' because lines are only produced inside the provision loop.
                If blnExport Then
                    For i = 0 To 16
                        If lv.Columns(i).Text <> "" Then
                            lstItem.Add(lvItem.SubItems(i).Text)
                        End If
                    Next

                    '====================
                    'All affected Space Networks
                    Dim setSpaceProvision As New HashSet(Of ZendaDor.Coordination.Space_Coordination_Provision)
                    ' The HashSet merges the provisions of both sources so each one appears once.
                    ' The Sort that follows uses the provision type's own ordering.
                    If Not tag.noticeITU Is Nothing Then
                        For Each data In tag.noticeITU
                            setSpaceProvision.Add(data.Provision)
                        Next
                    End If
                    If Not tag.noticeSC Is Nothing Then
                        For Each data In tag.noticeSC
                            setSpaceProvision.Add(data.Provision)
                        Next
                    End If
                    Dim lstSpaceProvision As List(Of ZendaDor.Coordination.Space_Coordination_Provision) = setSpaceProvision.ToList
                    lstSpaceProvision.Sort()

                    '====================
                    'Concerned Space Networks
                    For Each provision In lstSpaceProvision
                        ' FindDataByProvision gives Nothing when a source has no data for this
                        ' provision. In that case the matching notice list stays empty, so every
                        ' ID from the other source gets a blank mark for this one.
                        Dim dataITU = IFIC_Processing.NoticeLevelData.FindDataByProvision(provision, tag.noticeITU)
                        Dim dataSC = IFIC_Processing.NoticeLevelData.FindDataByProvision(provision, tag.noticeSC)
                        Dim noticeITU As New List(Of Integer)
                        If Not dataITU Is Nothing Then noticeITU = dataITU.RetrieveNoticeList
                        Dim noticeSC As New List(Of Integer)
                        If Not dataSC Is Nothing Then noticeSC = dataSC.RetrieveNoticeList

                        ' Union drops duplicates, so an ID found by both sources gives one line
                        ' with both marks. Example: ITU {5, 9} and ZendaDor {9, 12} give lines
                        ' for 5 (x, blank), 9 (x, x) and 12 (blank, x).
                        Dim lstNoticeIDs As List(Of Integer) = noticeITU.Union(noticeSC).ToList
                        lstNoticeIDs.Sort()
                        Dim setNoticeIDs As New HashSet(Of Integer)

                        If Not lstNoticeIDs Is Nothing Then
                            For Each id In lstNoticeIDs
                                ' Each ID is looked up in homeData in index order. The first entry
                                ' that contains it supplies the notice details, and Exit For stops
                                ' the search, so each ID gives at most one line. An ID found in no
                                ' homeData entry writes nothing.
                                For j = 0 To homeData.Count - 1
                                    Dim noticeFound = homeData(j).FindNotice(id)
                                    If Not noticeFound Is Nothing Then
                                        ' The prefix is copied rather than appended to, so lstItem
                                        ' stays unchanged for the next notice and the next
                                        ' provision.
                                        Dim lstString As New List(Of String)
                                        For Each item In lstItem
                                            lstString.Add(item)
                                        Next
                                        lstString.Add(provision.ToString)
                                        lstString.Add(noticeFound.NoticeID.ToString)
                                        lstString.Add(noticeFound.Admin)
                                        lstString.Add(noticeFound.SatelliteNetworkName)
                                        lstString.Add(noticeFound.EarthStationName)
                                        lstString.Add(noticeFound.OrbitalPosition.ToString)
                                        ' The first mark is set when the ID came from noticeITU,
                                        ' the second when it came from noticeSC.
                                        If noticeITU.Contains(id) Then
                                            lstString.Add("x")
                                        Else
                                            lstString.Add("")
                                        End If
                                        If noticeSC.Contains(id) Then
                                            lstString.Add("x")
                                        Else
                                            lstString.Add("")
                                        End If
                                        lstText.Add(Join(lstString.ToArray, strDelimiter))
                                        Exit For
                                    End If
                                Next
                            Next
                        End If
                    Next
                End If
            End If
        Next

        Return Join(lstText.ToArray, vbNewLine)
    End Function

#End Region

    ''' <summary>
    ''' Tasks are cancelled first. Only if a thread is still running is blnClose set, and it is set
    ''' before CancelThreads is called. The closing itself is never cancelled here.
    ''' </summary>
    Private Sub frm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        CancelTasks()

        If ThreadIsActive() Then
            blnClose = True
            CancelThreads()
        End If
    End Sub

    Private Sub btnCompatibilityRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCompatibilityRefresh.Click
        ' The refresh reruns Initialize with the same objInit the form already holds.
        Initialize(objInit)
    End Sub

#Region "Summary"

    Private Sub lv_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lv.SelectedIndexChanged
        ' Nothing in the summary changes until the form is initialized, but UpdateButtons at the
        ' end still runs on every selection change.
        If IsInitialized Then
            ' The summary only follows a single selection. Zero or several selected rows show
            ' ShowNoItem.
            If lv.SelectedItems.Count = 1 Then
                Dim lvItem As ListViewItem = lv.SelectedItems.Item(0)
                If TypeOf (lvItem.Tag) Is IFIC_Processing.ItemTag Then
                    Dim tag As IFIC_Processing.ItemTag = CType(lvItem.Tag, IFIC_Processing.ItemTag)

                    If tag.strError = "" Then
                        Dim strIdentifier As String = ""
                        ConstructInterfererNoticeData(lvItem, tag, strIdentifier)

                        ' If strIdentifier comes back non-empty after
                        ' ConstructInterfererNoticeData, that text is shown as a message in place
                        ' of the summary data.
                        If strIdentifier = "" Then
                            summary.UpdateData(Admin, SatelliteOrganisation, lstCountries, tag, ListViewItemToDictionary(lvItem))
                        Else
                            summary.ShowMessage(strIdentifier)
                        End If

                        lv.Focus()
                    Else
                        summary.ShowMessage(tag.strError)
                    End If
                Else
                    'SNL Item without associated tags
                    summary.ShowNoData()
                End If
            Else
                summary.ShowNoItem()
            End If
        End If

        UpdateButtons()
    End Sub

    Private Sub lv_LinkClicked(ByVal sender As Object, ByVal e As ctrlListViewExtended.ItemEventArgs) Handles lv.LinkClicked
        ' When Data holds a String, it is the relative PDF path stored by
        ' CreateListViewItemsFromDT and is resolved with ConstructSNLPDFPath. Any other Data falls
        ' back to the raw Link.
        If e.obj.Link <> "" Then
            If e.obj.Data Is Nothing Then
                OpenLink(Me, e.obj.Link)
            ElseIf TypeOf e.obj.Data Is String Then
                OpenLink(Me, ConstructSNLPDFPath(e.obj.Data.ToString))
            Else
                OpenLink(Me, e.obj.Link)
            End If
        End If
    End Sub

    Private Sub lv_DrawColumnHeader(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawListViewColumnHeaderEventArgs) Handles lv.DrawColumnHeader
        ' These draw events are only raised while the list view owner-draws, so headers and items
        ' fall back to standard drawing.
        e.DrawDefault = True
    End Sub

    Private Sub lv_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawListViewItemEventArgs) Handles lv.DrawItem
        e.DrawDefault = True
    End Sub

    Private Sub lv_DrawSubItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawListViewSubItemEventArgs) Handles lv.DrawSubItem
        ' Subitems after column 14 paint only their background and text rather than taking full
        ' default drawing.
        If e.ColumnIndex > 14 Then
            'Validation columns will be drawn directly
            e.DrawBackground()
            e.DrawText()
        Else
            e.DrawDefault = True
        End If
    End Sub

    Private Sub lv_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles lv.KeyPress
        ' Pressing Escape while the list has focus cancels the running threads.
        If e.KeyChar = Chr(Keys.Escape) Then
            CancelThreads()
        End If
    End Sub

    Private Sub lv_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lv.MouseDown
        ' A press on a link subitem whose isUnderlined is False starts a copy drag. The subitem's
        ' Link is offered as a one-file drop list, so the target receives that path.
        Dim hitTest As ListViewHitTestInfo = lv.HitTest(e.X, e.Y)

        If Not hitTest.SubItem Is Nothing Then
            If TypeOf hitTest.SubItem.Tag Is ctrlListViewExtended.SubItem Then
                Dim subitem As ctrlListViewExtended.SubItem = CType(hitTest.SubItem.Tag, ctrlListViewExtended.SubItem)

                If subitem.isLink AndAlso Not subitem.isUnderlined Then
                    Dim strPath As String = subitem.Link

                    Dim dataObj As New DataObject
                    Dim fileList As New Collections.Specialized.StringCollection
                    fileList.Add(strPath)
                    dataObj.SetFileDropList(fileList)

                    DoDragDrop(dataObj, DragDropEffects.Copy)
                End If
            End If
        End If
    End Sub

#End Region

#Region "Tool"

    ''' <summary>
    ''' One handler serves all three toggles. With nothing checked, splitMessage is hidden. With
    ''' only Messages checked, both splitMain panels and splitMessage Panel1 collapse, leaving
    ''' splitMessage Panel2.
    ''' </summary>
    Private Sub toolShow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolShowContents.Click, toolShowResults.Click, toolShowMessages.Click
        If IsInitialized Then
            splitMessage.Visible = toolShowContents.Checked OrElse toolShowMessages.Checked OrElse toolShowResults.Checked
            splitMain.Panel1Collapsed = Not toolShowContents.Checked
            splitMain.Panel2Collapsed = Not toolShowResults.Checked
            splitMessage.Panel1Collapsed = (Not toolShowContents.Checked AndAlso Not toolShowResults.Checked)
            splitMessage.Panel2Collapsed = Not toolShowMessages.Checked
        End If
    End Sub

    ''' <summary>
    ''' This handler has no Handles clause, so it only runs for menu items it is attached to at run
    ''' time. Unless the item's Tag is a column-to-SortOrder dictionary, it does nothing.
    ''' </summary>
    Private Sub toolSortItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If TypeOf sender Is ToolStripMenuItem AndAlso TypeOf CType(sender, ToolStripMenuItem).Tag Is Dictionary(Of Integer, System.Windows.Forms.SortOrder) Then
            lv.SortColumn(CType(CType(sender, ToolStripMenuItem).Tag, Dictionary(Of Integer, System.Windows.Forms.SortOrder)))
        End If
    End Sub

#End Region

    Private Sub summary_BrowseToHomeData(ByVal sender As Object, ByVal e As IFIC_Processing.HomeDataEventArgs) Handles summary.BrowseToHomeData
        ' Browsing needs a NoticeID and an Index inside homeData, and the notice must exist in
        ' that entry. Otherwise nothing opens.
        If e.NoticeID.HasValue AndAlso homeData.Count > e.Index Then
            Dim objHomeData As FilingData = homeData(e.Index)

            Dim objHomeCriteria As Search.interfaceCriteria = ConstructHomeCriteria(e.NoticeID.Value)
            If Not objHomeData.FindNotice(e.NoticeID.Value) Is Nothing Then
                If Not objHomeData.objCriteria Is Nothing Then
                    ' When the entry has its own criteria, the notice criteria and the entry's
                    ' criteria are wrapped together in one SQLLogical, so the browse is limited by
                    ' both.
                    objHomeCriteria = New Search.SQLLogical(New Search.interfaceCriteria() {objHomeCriteria, objHomeData.objCriteria})
                End If

                BrowseToDatabase(objHomeData.objDB, objHomeData.strSchemaKey, objHomeCriteria, e.strName)
            End If

            objHomeData = Nothing
        End If
    End Sub

    Private Sub summary_RequestHomeData(ByVal sender As Object, ByVal e As IFIC_Processing.RequestHomeDataEventArgs) Handles summary.RequestHomeData
        ' e.Notice is only assigned when the index is in range and a NoticeID is given. Otherwise
        ' the caller gets back whatever the event arguments already held.
        If homeData.Count > e.Index Then
            If e.NoticeID.HasValue Then e.Notice = homeData(e.Index).FindNotice(e.NoticeID.Value)
        End If
    End Sub

    ''' <summary>
    ''' Lists every homeData index that contains the notice. For example, a notice found in entries
    ''' 0 and 2 gives {0, 2}. Without a NoticeID, lstIndex is left unassigned.
    ''' </summary>
    Private Sub summary_RequestIndexData(ByVal sender As Object, ByVal e As IFIC_Processing.RequestIndexDataEventArgs) Handles summary.RequestIndexData
        If e.NoticeID.HasValue Then
            e.lstIndex = New List(Of Integer)

            For i = 0 To homeData.Count - 1
                Dim noticeFound = homeData(i).FindNotice(e.NoticeID.Value)
                If Not noticeFound Is Nothing Then
                    e.lstIndex.Add(i)
                End If
            Next
        End If
    End Sub

    Private Sub summary_BrowseToInterfererData(ByVal sender As Object, ByVal e As IFIC_Processing.InterfererDataEventArgs) Handles summary.BrowseToInterfererData
        If lv.SelectedItems.Count = 1 Then
            Dim lvItem As ListViewItem = lv.SelectedItems(0)
            ' Subitem 1 holds the notice ID text and subitem 4 the administration. The ID text is
            ' converted with CInt.
            Dim strNoticeID As String = lvItem.SubItems(1).Text
            Dim strAdmin As String = lvItem.SubItems(4).Text

            Dim intNoticeID As Integer = CInt(strNoticeID)
            Dim strError As String = ""
            Dim dataBROData As IFIC_Processing.DatabaseData = RetrieveInterfererDatabaseFromNoticeID(intNoticeID, strError)

            If Not dataBROData Is Nothing Then
                Dim criteriaPublication As Search.interfaceCriteria = (ConstructInterfererCriteria(ListViewItemToDictionary(lvItem), e.GroupID))

                Dim strText As String = strAdmin
                ' The browse title is the admin, plus the group in brackets when one is given,
                ' such as "ABC (3)".
                If e.GroupID.HasValue Then strText &= " (" & e.GroupID.Value & ")"

                If Not criteriaPublication Is Nothing Then
                    BrowseToDatabase(New AccessDatabase(dataBROData.Path), dataBROData.SchemaKey, criteriaPublication, strText)
                End If
            End If
        End If
    End Sub

    Private Sub summary_RequestAllHomeData(ByVal sender As Object, ByVal e As IFIC_Processing.RequestAllHomeDataEventArgs) Handles summary.RequestAllHomeData
        ' The handler hands over the homeData list itself, not a copy, so the summary sees the
        ' same instance the form uses.
        e.lstNetworks = homeData
    End Sub


    Private Sub summary_ShowForm(ByVal sender As Object, ByVal e As IFIC_Processing.ShowFormEventArgs) Handles summary.ShowForm
        OpenFormInDockPanel(DockPanel, e.frm, e.objInit)
    End Sub

    Private Sub summary_ErrorOccurred(ByVal sender As Object, ByVal e As Coordination.InterfaceDataEventArgs) Handles summary.ErrorOccurred
        ' The summary's errors, messages and warnings all go to the message list the same way,
        ' differing only in the item type.
        messages.AddItem(ctrlMessageList.ItemType.typError, e.strMessage, e.Data, e.Data.ToStringWithChildren)
    End Sub

    Private Sub summary_MessageOccurred(ByVal sender As Object, ByVal e As Coordination.InterfaceDataEventArgs) Handles summary.MessageOccurred
        messages.AddItem(ctrlMessageList.ItemType.typMessage, e.strMessage, e.Data, e.Data.ToStringWithChildren)
    End Sub

    Private Sub summary_WarningOccurred(ByVal sender As Object, ByVal e As Coordination.InterfaceDataEventArgs) Handles summary.WarningOccurred
        messages.AddItem(ctrlMessageList.ItemType.typWarning, e.strMessage, e.Data, e.Data.ToStringWithChildren)
    End Sub

#Region "Delegates"

    ''' <summary>
    ''' Reports 0 percent for both phases: the SNL query first, then item construction. The token is
    ''' passed on so building can stop between rows.
    ''' </summary>
    Private Function ConstructListViewItems(ByVal objReport As IProgress(Of Coordination.ProgressEventArgs), ByVal ct As CancellationToken) As List(Of ListViewItem)
        objReport.Report(New Coordination.ProgressEventArgs(0, "Retrieving data..."))

        Dim objSourceItem = Main.DB_SNLB.ToDataSourceItem

        ' The SQL text is generated against the schema registered for the SNL source item, and the
        ' query runs with that item's data.
        Dim dt As DataTable = AccessDatabase.PerformQuery(ConstructSNLSearch.ToSQL(Main.SCHEMAS(objSourceItem.SCHEMAKEY)), objSourceItem.Data.ToArray)

        objReport.Report(New Coordination.ProgressEventArgs(0, "Constructing IFIC contents list..."))

        Return CreateListViewItemsFromDT(lv, dt, objReport, ct)
    End Function

    ''' <summary>
    ''' Selects every publication column for the rows whose wic_no equals the IFIC number held in
    ''' objInit.
    ''' </summary>
    Private Function ConstructSNLSearch() As Search
        Dim objSNLSearch As New Search
        objSNLSearch.Output.Add(New Search.SQLExpression("ALL", "[publication].*", Search.typExpression.typString))
        objSNLSearch.Criteria = New Search.SQLCriteria(New Search.SQLExpression("", "[publication].[wic_no]", OleDb.OleDbType.Integer), _
                                                                Search.SQLCriteria.typCompOperator.equals, _
                                                                New Search.SQLValue(objInit.objData.IFICData.Number, Search.typExpression.typInteger))
        Return objSNLSearch
    End Function

    ''' <summary>
    ''' Builds one subitem per list view column, in column order, for each row. The icon column also
    ''' decides the item type: "HTML", "PDF" or empty. An empty table gives an empty list and no
    ''' progress reports.
    ''' </summary>
    Private Function CreateListViewItemsFromDT(ByVal lv As ListView, ByVal dt As DataTable, ByVal objProgress As IProgress(Of Coordination.ProgressEventArgs), ByVal ct As CancellationToken) As List(Of ListViewItem)
        Dim lstItems As New List(Of ListViewItem)

        Dim index As Integer = 0
        For Each row As DataRow In dt.Rows
            ' Progress is reported before the counter moves on. For example, the 51st of 200 rows
            ' reports 50 / 200 * 100 = 25.
            objProgress.Report(New Coordination.ProgressEventArgs(CInt(index / dt.Rows.Count * 100), "Creating Item " & index & " out of " & dt.Rows.Count))

            Dim lstSubItems As New List(Of ctrlListViewExtended.SubItem)
            Dim strType As String = ""

            For Each columnHead As ColumnHeader In lv.Columns
                If columnHead.Name = "icon" Then
                    '====================
                    'PDF
                    Dim strPDFPath As String = row.Field(Of String)("pdf_path")
                    If Not strPDFPath Is Nothing Then
                        ' An http or https path is treated as a web link and makes the item type
                        ' "HTML".
                        If strPDFPath.StartsWith("http://") OrElse strPDFPath.StartsWith("https://") Then
                            'Hyperlink
                            strType = "HTML"
                            lstSubItems.Add(New ctrlListViewExtended.SubItem("", Nothing, strPDFPath))
                        Else
                            Dim strSplit() As String = Split(strPDFPath, ".")
                            ' The extension is the text after the last dot, upper-cased. For
                            ' example, "x/y.pdf" gives "PDF". A path with no dot yields the whole
                            ' string, which fails the test.
                            Dim strExtension As String = strSplit(strSplit.Count - 1).ToUpper
                            If strExtension = "PDF" Then
                                Dim strPDFFullPath As String = ConstructSNLPDFPath(strPDFPath)

                                ' Only a PDF that exists on disk gets type "PDF" and the resolved
                                ' full path as the third argument. A missing file keeps just the
                                ' relative path.
                                If File.Exists(strPDFFullPath) Then
                                    strType = "PDF"
                                    lstSubItems.Add(New ctrlListViewExtended.SubItem("", strPDFPath, strPDFFullPath))
                                Else
                                    lstSubItems.Add(New ctrlListViewExtended.SubItem("", strPDFPath))
                                End If
                            Else
                                lstSubItems.Add(New ctrlListViewExtended.SubItem(""))
                            End If
                        End If
                    Else
                        lstSubItems.Add(New ctrlListViewExtended.SubItem(""))
                    End If
                Else
                    Dim subitem As New ctrlListViewExtended.SubItem
                    If dt.Columns.Contains(columnHead.Name) Then
                        Dim objSpecificData = row.Field(Of Object)(columnHead.Name)
                        If objSpecificData Is Nothing Then
                            subitem.Text = "" : subitem.Data = Nothing
                        Else
                            subitem.Text = objSpecificData.ToString : subitem.Data = objSpecificData
                        End If

                        Select Case columnHead.Name
                            Case "ntc_id"
                                ' The notice cell shows tgt_ntc_id instead when that column has a
                                ' value, and becomes a hyperlink when sns_link is present.
                                Dim tgt_ntc_id As Integer? = row.Field(Of Integer?)("tgt_ntc_id")
                                Dim strIFICLink As String = row.Field(Of String)("sns_link")

                                If tgt_ntc_id.HasValue Then
                                    subitem.Text = tgt_ntc_id.ToString : subitem.Data = tgt_ntc_id
                                End If
                                If Not strIFICLink Is Nothing Then subitem.SetToHyperLink(strIFICLink.ToString)
                            Case "long_nom"
                                subitem.Text = OrbitalPosition(row)
                            Case "wic_no"
                                ' The IFIC number cell becomes a hyperlink to an external search
                                ' page, with the number appended as a query value.
                                subitem.SetToHyperLink("http://www.itu.int/net/ITU-R/space/snl/bresult/radvance.asp?sel_ific=" & objSpecificData.ToString)
                            Case "d_wic", "d_rcv"
                                ' Date columns are shown in the current culture's short date
                                ' format ("d").
                                If Not subitem.Data Is Nothing Then subitem.Text = DirectCast(subitem.Data, Date).ToString("d")
                        End Select
                    Else
                        Select Case columnHead.Name
                            ' These columns are not read from the query. They get an empty-string
                            ' Data, while any other missing column gets Nothing.
                            Case "itu", "sc", "comment", "spacecom", "optional"
                                subitem.Text = "" : subitem.Data = ""
                            Case Else
                                subitem.Text = "" : subitem.Data = Nothing
                        End Select
                    End If

                    lstSubItems.Add(subitem)
                End If
            Next

            index += 1
            Dim lvItem As ListViewItem = (New ctrlListViewExtended.Item(strType, lstSubItems)).ToItem(lv.Font)
            ' Every item starts with a fresh empty ItemTag. The export and selection code check
            ' for this type, so rows built here always pass that check.
            lvItem.Tag = New IFIC_Processing.ItemTag
            lstItems.Add(lvItem)

            ' Cancellation is checked after each row is added. A cancel throws and discards the
            ' partial list.
            ct.ThrowIfCancellationRequested()
        Next

        Return lstItems
    End Function

    ''' <summary>
    ''' Formats the longitude by sign. For example, -12.5 gives "12.5 W", and both 30 and 0 give an
    ''' "E" suffix. A null longitude gives "NGSO" when stn_name is empty or missing, and an empty
    ''' string otherwise.
    ''' </summary>
    Private Function OrbitalPosition(ByVal row As DataRow) As String
        Dim Lon_Nom As Double? = row.Field(Of Double?)("long_nom")
        If Not Lon_Nom Is Nothing Then
            If Lon_Nom < 0 Then
                Return Math.Abs(CDbl(Lon_Nom)).ToString & " W"
            Else
                Return Math.Abs(CDbl(Lon_Nom)).ToString & " E"
            End If
        Else
            Dim Satellite_Name As String = row.Field(Of String)("stn_name")
            If Satellite_Name Is Nothing OrElse Satellite_Name = "" Then
                Return "NGSO"
            Else
                Return ""
            End If
        End If
    End Function

#End Region

End Class
