' Keeps the IFIC processing form's list view, toolbar and database searches in step with the
' loaded template and the running background work. UpdateCache copies values from objInit.objData
' into form fields, and ConstructInterfererCriteria later reads the cached IFICNumber, so the
' cache must be refreshed before criteria are built. UpdateListViewItem turns each row's ItemTag
' into status marks and a row colour in columns 15 to 20. Interferer lookups go from the row's
' column values to a dictionary, then to the database that holds the notice, and then to a
' FilingData filtered by the built criteria. The three cancellation-source fields double as the
' "is running" flags for the toolbar and for ThreadIsActive.
Imports System.Threading
Imports System.Threading.Tasks
Imports System.Web.UI

Partial Public Class frmIFICProcessing
    Inherits frmDock
    Implements frmDockInterface

    'Colours used in the report

    'Cancelation token source for running task that we want to have the possibility to cancel

    Private Sub UpdateCache()
        ' Each field falls back to a default when the template part is absent: an empty string for
        ' the organisation, Nothing for the agency and an empty list for countries.
        Me.IFICNumber = objInit.objData.IFICData.Number
        Me.Admin = objInit.objData.Template.Admin.Name
        Me.SatelliteOrganisation = ""
        If objInit.objData.Template.SatelliteOrganisation IsNot Nothing Then
            Me.SatelliteOrganisation = objInit.objData.Template.SatelliteOrganisation.Name
        End If
        Me.OperatingAgency = Nothing
        If objInit.objData.Template.OperatingAgency IsNot Nothing Then
            Me.OperatingAgency = objInit.objData.Template.OperatingAgency.ToInteger
        End If
        Me.lstCountries = New List(Of String)
        ' The presence check is on lstCountry, but the list itself is taken from CountryList.
        If objInit.objData.Template.lstCountry IsNot Nothing Then
            Me.lstCountries = objInit.objData.Template.CountryList
        End If
    End Sub


    ''' <summary>
    ''' Everything is disabled first and then re-enabled only by the conditions below, so no button
    ''' keeps a stale state from an earlier selection.
    ''' </summary>
    Private Sub UpdateButtons()
        toolOpen.Enabled = False
        toolPerformAnalysis.Enabled = False
        toolStart.Enabled = False
        toolStop.Enabled = False
        toolBrowseData.Enabled = False

        ' Browsing needs exactly one selected row; Open also needs that row's first cell to carry
        ' an extended SubItem with a Link.
        If lv.SelectedItems.Count = 1 Then
            toolBrowseData.Enabled = True

            If lv.SelectedItems(0).SubItems.Count > 0 AndAlso TypeOf lv.SelectedItems(0).SubItems(0).Tag Is ctrlListViewExtended.SubItem AndAlso DirectCast(lv.SelectedItems(0).SubItems(0).Tag, ctrlListViewExtended.SubItem).Link IsNot Nothing Then
                toolOpen.Enabled = True
            End If
        End If
        ' Refresh, Start and Stop depend only on the form's state, not on the selection.
        toolRefresh.Enabled = blnPopulatedListView
        ' Analysis is blocked while either the item process or the IFIC processing is running,
        ' because a non-Nothing cancellation source marks work in progress.
        toolPerformAnalysis.Enabled = csPerformItemProcess Is Nothing AndAlso csPerformIFICProcessing Is Nothing

        toolStart.Enabled = (csPerformIFICProcessing Is Nothing)
        toolStop.Enabled = Not (csPerformIFICProcessing Is Nothing)
    End Sub

    ''' <summary>
    ''' Fills the status columns 15 to 20 from the row's ItemTag, then paints all six cells with one
    ''' colour. Rows without an ItemTag are left unchanged, and the dictionary must contain an
    ''' "ssn_ref" key or the lookup below throws.
    ''' </summary>
    Private Sub UpdateListViewItem(ByVal objItem As ListViewItem)
        Dim dict As Dictionary(Of String, Object) = ListViewItemToDictionary(objItem)
        Dim blnRequireCommentSS_REF As Boolean = False
        Dim blnRequireComment As Boolean = False
        If objItem.Tag IsNot Nothing AndAlso TypeOf objItem.Tag Is IFIC_Processing.ItemTag Then
            Dim objTag As IFIC_Processing.ItemTag = DirectCast(objItem.Tag, IFIC_Processing.ItemTag)
            ' Column 15 shows the ITU processing state: "x" completed, "e" error, "-" not
            ' processed, "i" ignored, blank not performed.
            Select Case objTag.processStateITU
                Case IFIC_Processing.ItemTag.enumprocessState.Completed
                    Dim objSubItem As New ctrlListViewExtended.SubItem("x", "x")
                    objItem.SubItems(15) = objSubItem.ToSubItem(objItem, lv.Font)
                Case IFIC_Processing.ItemTag.enumprocessState.HadError
                    Dim objSubItem As New ctrlListViewExtended.SubItem("e", "e")
                    objItem.SubItems(15) = objSubItem.ToSubItem(objItem, lv.Font)
                Case IFIC_Processing.ItemTag.enumprocessState.NotProcessed
                    Dim objSubItem As New ctrlListViewExtended.SubItem("-", "-")
                    objItem.SubItems(15) = objSubItem.ToSubItem(objItem, lv.Font)
                Case IFIC_Processing.ItemTag.enumprocessState.Ignored
                    Dim objSubItem As New ctrlListViewExtended.SubItem("i", "i")
                    objItem.SubItems(15) = objSubItem.ToSubItem(objItem, lv.Font)
                Case IFIC_Processing.ItemTag.enumprocessState.NotPerformed
                    Dim objSubItem As New ctrlListViewExtended.SubItem("", "")
                    objItem.SubItems(15) = objSubItem.ToSubItem(objItem, lv.Font)
            End Select
            ' Column 16 uses the same marks for the SC processing state.
            Select Case objTag.processStateSC
                Case IFIC_Processing.ItemTag.enumprocessState.Completed
                    Dim objSubItem As New ctrlListViewExtended.SubItem("x", "x")
                    objItem.SubItems(16) = objSubItem.ToSubItem(objItem, lv.Font)
                Case IFIC_Processing.ItemTag.enumprocessState.HadError
                    Dim objSubItem As New ctrlListViewExtended.SubItem("e", "e")
                    objItem.SubItems(16) = objSubItem.ToSubItem(objItem, lv.Font)
                Case IFIC_Processing.ItemTag.enumprocessState.NotProcessed
                    Dim objSubItem As New ctrlListViewExtended.SubItem("-", "-")
                    objItem.SubItems(16) = objSubItem.ToSubItem(objItem, lv.Font)
                Case IFIC_Processing.ItemTag.enumprocessState.Ignored
                    Dim objSubItem As New ctrlListViewExtended.SubItem("i", "i")
                    objItem.SubItems(16) = objSubItem.ToSubItem(objItem, lv.Font)
                Case IFIC_Processing.ItemTag.enumprocessState.NotPerformed
                    Dim objSubItem As New ctrlListViewExtended.SubItem("", "")
                    objItem.SubItems(16) = objSubItem.ToSubItem(objItem, lv.Font)
            End Select

            ' The ssn_ref value decides which flags RequireComment feeds. blnRequireCommentSS_REF
            ' (column 17, red) marks the stronger condition, and blnRequireComment (column 18,
            ' light red) the general one. Any ssn_ref not listed leaves both False.
            Dim strSSN_Ref As String = ""
            If dict("ssn_ref") IsNot Nothing Then strSSN_Ref = dict("ssn_ref").ToString
            Select Case strSSN_Ref
                Case "API/A", "CR/C", "AP30-30A/F/C"
                    blnRequireCommentSS_REF = objTag.RequireComment
                    blnRequireComment = blnRequireCommentSS_REF
                Case "CR/F"
                    blnRequireCommentSS_REF = objTag.RequireComment
                    blnRequireComment = blnRequireCommentSS_REF

                ' For these references RequireComment raises only the general flag, never the red
                ' one.
                Case "CR/E"
                    blnRequireComment = objTag.RequireComment
                Case "API/B", "CR/D", "AP30-30A/F/D"
                    blnRequireComment = objTag.RequireComment

                Case "PART I-S", "PART II-S", "PART III-S"
                    ' For the PART references, RequireComment is ignored. A comment is required as
                    ' soon as either summary list has at least one entry.
                    blnRequireComment = ((objTag.summaryITU IsNot Nothing AndAlso objTag.summaryITU.Count > 0) OrElse (objTag.summarySC IsNot Nothing AndAlso objTag.summarySC.Count > 0))

                Case "AP30/E", "AP30A/E", "AP30-30A/E"
                    ' plan_part is read only in this branch. Example: RequireComment True with
                    ' plan_part "B" gives only light red, while plan_part "A" or blank also sets
                    ' the red flag.
                    Dim strPlan_Part As String = ""
                    If dict("plan_part") IsNot Nothing Then strPlan_Part = dict("plan_part").ToString
                    blnRequireComment = objTag.RequireComment
                    If blnRequireComment AndAlso {"A", ""}.Contains(strPlan_Part) Then blnRequireCommentSS_REF = blnRequireComment

                Case "AP30B/A6A"
                    ' When RequireComment is False, a non-empty ITU summary still sets the general
                    ' flag. Example: three ITU summary entries give light red, not red.
                    Dim blnRequireCommentAP30B = objTag.RequireComment
                    If blnRequireCommentAP30B Then
                        blnRequireComment = blnRequireCommentAP30B
                        blnRequireCommentSS_REF = blnRequireCommentAP30B
                    Else
                        If objTag.summaryITU IsNot Nothing AndAlso objTag.summaryITU.Count > 0 Then
                            blnRequireComment = True
                        End If
                    End If
            End Select


            If blnRequireCommentSS_REF Then
                Dim objSubItem As New ctrlListViewExtended.SubItem("x", "x")
                objItem.SubItems(17) = objSubItem.ToSubItem(objItem, lv.Font)
            Else
                Dim objSubItem As New ctrlListViewExtended.SubItem("", "")
                objItem.SubItems(17) = objSubItem.ToSubItem(objItem, lv.Font)
            End If

            If blnRequireComment Then
                Dim objSubItem As New ctrlListViewExtended.SubItem("x", "x")
                objItem.SubItems(18) = objSubItem.ToSubItem(objItem, lv.Font)
            Else
                Dim objSubItem As New ctrlListViewExtended.SubItem("", "")
                objItem.SubItems(18) = objSubItem.ToSubItem(objItem, lv.Font)
            End If

            If objTag.RequireSpaceCom Then
                Dim objSubItem As New ctrlListViewExtended.SubItem("x", "x")
                objItem.SubItems(19) = objSubItem.ToSubItem(objItem, lv.Font)
            Else
                Dim objSubItem As New ctrlListViewExtended.SubItem("", "")
                objItem.SubItems(19) = objSubItem.ToSubItem(objItem, lv.Font)
            End If
            If objTag.OptionalComment Then
                Dim objSubItem As New ctrlListViewExtended.SubItem("x", "x")
                objItem.SubItems(20) = objSubItem.ToSubItem(objItem, lv.Font)
            Else
                Dim objSubItem As New ctrlListViewExtended.SubItem("", "")
                objItem.SubItems(20) = objSubItem.ToSubItem(objItem, lv.Font)
            End If

            ' Colour priority, highest first: red, light red, blue for an optional comment, yellow
            ' for no data, gray for no compatible data, and green otherwise. Every path assigns a
            ' value.
            Dim resultBackColor As Color? = New Color?
            If blnRequireCommentSS_REF Then
                resultBackColor = COLOUR_RED 'Red: We have a definite condition of interference that needs to be commented
            ElseIf blnRequireComment Then
                resultBackColor = COLOUR_LIGHTRED
            ElseIf objTag.OptionalComment Then
                resultBackColor = COLOUR_BLUE
            ElseIf objTag.FoundNoData Then
                resultBackColor = COLOUR_YELLOW
            ElseIf objTag.FoundNoCompatibleData Then
                resultBackColor = COLOUR_GRAY
            Else
                resultBackColor = COLOUR_GREEN
            End If
            If resultBackColor.HasValue Then
                ' Each cell is rebuilt through ToSubItem after its backColor changes, because
                ' changing the extended SubItem alone does not redraw the displayed cell.
                For i = 15 To 20
                    If objItem.SubItems(i).Tag IsNot Nothing AndAlso TypeOf objItem.SubItems(i).Tag Is ctrlListViewExtended.SubItem Then
                        Dim subItem As ctrlListViewExtended.SubItem = DirectCast(objItem.SubItems(i).Tag, ctrlListViewExtended.SubItem)
                        subItem.backColor = resultBackColor.Value
                        objItem.SubItems(i) = subItem.ToSubItem(objItem, lv.Font)
                    End If
                Next
            End If
        End If

    End Sub

    'Convert the listviewitem db information to a dictionairy
    Private Function ListViewItemToDictionary(ByVal objItem As ListViewItem) As Dictionary(Of String, Object)
        ' Keys are the list view column Names, matched to cells by position. The counter advances
        ' even for cells without an extended SubItem tag, so later cells stay aligned with their
        ' columns. Two columns with the same Name would make Add throw.
        Dim dict As New Dictionary(Of String, Object)
        Dim intCol As Integer = 0
        For Each objLVItem As ListViewItem.ListViewSubItem In objItem.SubItems
            If TypeOf objLVItem.Tag Is ctrlListViewExtended.SubItem Then
                dict.Add(objItem.ListView.Columns(intCol).Name, DirectCast(objLVItem.Tag, ctrlListViewExtended.SubItem).Data)
            End If
            intCol += 1
        Next
        Return dict
    End Function

    ''' <summary>
    ''' Returns the interfering notice for a row and stores it in objTag.iNotice, so a second call
    ''' with the same tag returns the stored notice without querying. A Nothing tag is replaced by a
    ''' new one, which the caller receives through ByRef.
    ''' </summary>
    Private Function ConstructInterfererNoticeData(ByVal objItem As ListViewItem, ByRef objTag As IFIC_Processing.ItemTag, ByRef strError As String) As FilingData.NoticeData
        If (objTag Is Nothing OrElse objTag.iNotice Is Nothing) Then
            If objTag Is Nothing Then objTag = New IFIC_Processing.ItemTag
            Dim dict As Dictionary(Of String, Object) = ListViewItemToDictionary(objItem)

            'search interferer
            Dim intNoticeID As Integer? = CInt(dict("ntc_id"))
            ' blnData records whether any configured database holds this notice ID, separately
            ' from whether the filtered search below returns a notice.
            If intNoticeID IsNot Nothing Then
                Dim objItemData As IFIC_Processing.DatabaseData = RetrieveInterfererDatabaseFromNoticeID(intNoticeID.Value, strError)
                If objItemData Is Nothing Then
                    objTag.blnData = False
                Else
                    objTag.blnData = True
                    ' The criteria add the row's ssn_ref group filters on top of the notice ID, so
                    ' the database can contain the notice and the search can still find nothing.
                    Dim objSubCriteria As SQL.Search.interfaceCriteria = ConstructInterfererCriteria(dict)
                    Dim objAdminData As New FilingData(objSubCriteria, New ZendaDor.Database.AccessDatabase(objItemData.Path), objItemData.SchemaKey)
                    If objAdminData IsNot Nothing Then
                        ' Only an unambiguous result is stored. With zero matches strError is
                        ' cleared and iNotice stays Nothing, and with several matches the message
                        ' is set.
                        If objAdminData.Notices.Count = 1 Then
                            objTag.iNotice = objAdminData.Notices(0)
                        ElseIf objAdminData.Notices.Count = 0 Then
                            strError = ""
                        Else
                            strError = "More than one maching notice found."
                        End If
                    End If
                End If
            End If
        End If
        Return objTag.iNotice
    End Function

    ''' <summary>
    ''' Builds an AND group that always holds any group filters implied by ssn_ref. The notice ID is
    ''' added only when "ntc_id" parses as an integer, and the group ID only when given. "ssn_ref"
    ''' must be present and non-Nothing here, because ToString is called on it directly.
    ''' </summary>
    Private Function ConstructInterfererCriteria(ByVal dict As Dictionary(Of String, Object), Optional ByVal groupID As Integer? = Nothing) As ZendaDor.SQL.Search.interfaceCriteria
        Dim objCriteria As New ZendaDor.SQL.Search.SQLLogical("AND")
        Dim intNoticeID As Integer
        If Integer.TryParse(dict("ntc_id").ToString, intNoticeID) Then
            objCriteria.Children.Add(New ZendaDor.SQL.Search.SQLCriteria(
                                        New ZendaDor.SQL.Search.SQLExpression("Notice ID", "[notice].[ntc_id]", ZendaDor.SQL.Search.typExpression.typInteger),
                                        ZendaDor.SQL.Search.SQLCriteria.typCompOperator.equals,
                                        New ZendaDor.SQL.Search.SQLValue(intNoticeID, ZendaDor.SQL.Search.typExpression.typInteger)))
        End If
        Dim strSSN_Ref As String = dict("ssn_ref").ToString
        Select Case strSSN_Ref
            ' These references restrict the group to the currently loaded IFIC number. References
            ' such as the AP30 ones get no group filter.
            Case "API/A", "API/B", "CR/D", "CR/E", "CR/F", "PART I-S", "PART II-S", "PART III-S"
                objCriteria.Children.Add(New ZendaDor.SQL.Search.SQLCriteria(
                        New ZendaDor.SQL.Search.SQLExpression("Group IFIC Number", "[grp].[wic_no]", ZendaDor.SQL.Search.typExpression.typInteger),
                        ZendaDor.SQL.Search.SQLCriteria.typCompOperator.equals,
                        New ZendaDor.SQL.Search.SQLValue(objInit.objData.IFICData.Number, ZendaDor.SQL.Search.typExpression.typInteger)))
            Case "CR/C"
                objCriteria.Children.Add(New ZendaDor.SQL.Search.SQLCriteria(
                    New ZendaDor.SQL.Search.SQLExpression("Group IFIC Number", "[grp].[wic_no]", ZendaDor.SQL.Search.typExpression.typInteger),
                    ZendaDor.SQL.Search.SQLCriteria.typCompOperator.equals,
                    New ZendaDor.SQL.Search.SQLValue(objInit.objData.IFICData.Number, ZendaDor.SQL.Search.typExpression.typInteger)))

                ' This compares the cached IFICNumber, not the live value used just above, so
                ' UpdateCache must have run. Example: 2836 adds the f_no_comment check, while 2835
                ' does not.
                If IFICNumber > 2835 Then
                    objCriteria.Children.Add(New ZendaDor.SQL.Search.SQLCriteria(
                        New ZendaDor.SQL.Search.SQLExpression("Group Comment Period", "[grp].[f_no_comment]", ZendaDor.SQL.Search.typExpression.typString),
                        ZendaDor.SQL.Search.SQLCriteria.typCompOperator.equals,
                        New ZendaDor.SQL.Search.SQLValue(Nothing, ZendaDor.SQL.Search.typExpression.typString)))
                End If

        End Select
        ' The optional group ID narrows the result to a single group when the caller knows it.
        If groupID IsNot Nothing Then
            objCriteria.Children.Add(New ZendaDor.SQL.Search.SQLCriteria(
                 New ZendaDor.SQL.Search.SQLExpression("Group ID", "[grp].[grp_id]", ZendaDor.SQL.Search.typExpression.typInteger),
                 ZendaDor.SQL.Search.SQLCriteria.typCompOperator.equals,
                 New ZendaDor.SQL.Search.SQLValue(groupID.Value, ZendaDor.SQL.Search.typExpression.typInteger)))
        End If

        Return objCriteria
    End Function

    ''' <summary>
    ''' With no notice ID the AND group is returned with no children.
    ''' </summary>
    Private Function ConstructHomeCriteria(ByVal intNoticeID As Integer?) As ZendaDor.SQL.Search.interfaceCriteria
        Dim objCriteria As New ZendaDor.SQL.Search.SQLLogical("AND")
        If intNoticeID IsNot Nothing Then
            objCriteria.Children.Add(New ZendaDor.SQL.Search.SQLCriteria(
                                        New ZendaDor.SQL.Search.SQLExpression("Notice ID", "[notice].[ntc_id]", ZendaDor.SQL.Search.typExpression.typInteger),
                                        ZendaDor.SQL.Search.SQLCriteria.typCompOperator.equals,
                                        New ZendaDor.SQL.Search.SQLValue(intNoticeID.Value, ZendaDor.SQL.Search.typExpression.typInteger)))
        End If
        Return objCriteria
    End Function

    ''' <summary>
    ''' Searches the IFIC, SPS and AP30B databases in that order, skipping any that are not
    ''' configured. Returns the first one whose file exists and holds exactly one row for the notice
    ''' ID, and Nothing when none does.
    ''' </summary>
    Private Function RetrieveInterfererDatabaseFromNoticeID(ByVal intNoticeID As Integer, Optional ByRef strError As String = "") As IFIC_Processing.DatabaseData
        Dim objDatas As New List(Of IFIC_Processing.DatabaseData)
        If objInit.objData.IFICDatabase IsNot Nothing Then
            objDatas.Add(objInit.objData.IFICDatabase)
        End If
        If objInit.objData.SPSDatabase IsNot Nothing Then
            objDatas.Add(objInit.objData.SPSDatabase)
        End If
        If objInit.objData.AP30BDatabase IsNot Nothing Then
            objDatas.Add(objInit.objData.AP30BDatabase)
        End If
        If objDatas.Count > 0 Then
            Dim search As New ZendaDor.SQL.Search
            search.Output.Add(New SQL.Search.SQLExpression("Notice ID", "[notice].[ntc_id]", SQL.Search.typExpression.typInteger))
            search.Criteria = New ZendaDor.SQL.Search.SQLCriteria(
                New ZendaDor.SQL.Search.SQLExpression("Notice ID", "[notice].[ntc_id]", ZendaDor.SQL.Search.typExpression.typInteger),
                ZendaDor.SQL.Search.SQLCriteria.typCompOperator.equals,
                New ZendaDor.SQL.Search.SQLValue(intNoticeID, ZendaDor.SQL.Search.typExpression.typInteger))
            For Each objData As IFIC_Processing.DatabaseData In objDatas
                Try
                    If IO.File.Exists(objData.Path) Then
                        ' The SQL text is produced per database because each one can use a
                        ' different schema from Main.SCHEMAS.
                        Dim strSQL As String = search.ToSQL(Main.SCHEMAS(objData.SchemaKey))
                        Dim objAccessDB As New ZendaDor.Database.AccessDatabase(objData.Path)
                        Dim dt As DataTable = objAccessDB.PerformQuery(strSQL)
                        If dt.Rows.Count = 1 Then
                            Return objData
                        ElseIf dt.Rows.Count > 1 Then
                            strError = "More than one matching notice found."
                        End If
                    End If
                Catch ex As Exception
                    strError = ex.Message
                End Try
            Next
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens a database browser docked in this form's panel. The output shows only the satellite
    ''' network name and the filter comes from the caller's criteria. A Nothing database or a
    ''' missing file shows a message instead.
    ''' </summary>
    Private Sub BrowseToDatabase(ByVal objDB As ZendaDor.Database.AccessDatabase, ByVal strSchemaKey As String, ByVal objCriteria As ZendaDor.SQL.Search.interfaceCriteria, ByVal strName As String)
        If objDB IsNot Nothing Then
            If IO.File.Exists(objDB.Path) Then
                Dim objSearch As New ZendaDor.SQL.Search
                objSearch.Output.Add(New ZendaDor.SQL.Search.SQLExpression("Satellite Network Name", "[com_el].[sat_name]", ZendaDor.SQL.Search.typExpression.typString))
                objSearch.Criteria = objCriteria
                Dim strTitle As String = "Browse to " & strName
                Dim frm As New frmDatabaseBrowser
                frm.Text = strTitle
                OpenFormInDockPanel(Me.DockPanel, frm, New frmDatabaseBrowser.InitObject(New OutputTreeObjects.DataSourceItem(strTitle, objDB, strSchemaKey), objSearch, Nothing))
            Else
                MessageBox(Me, "frmIFICProcessing.BrowseToDatabase.PathNotFound", "Database Path Does Not Exist", frmMessage.enumMessage.typExclamation, "The following path: '" & objDB.Path & "' was not found.", frmMessage.enumButton.Button1, "OK")
            End If

        Else
            MessageBox(Me, "frmIFICProcessing.BrowseToDatabase.NoDataFound", "No Data Found", frmMessage.enumMessage.typInformation, "No data was found associated with this network.", frmMessage.enumButton.Button1, "OK")
        End If
    End Sub

    ''' <summary>
    ''' A cancellation source is set while its work runs, so any non-Nothing field means background
    ''' work is active.
    ''' </summary>
    Private Function ThreadIsActive() As Boolean
        'Any of the running process?
        Return (Not csPerformIFICProcessing Is Nothing OrElse
                Not csPerformItemProcess Is Nothing OrElse
                Not Me.csPerformPopulateListView Is Nothing)
    End Function

    ''' <summary>
    ''' Only requests cancellation. It neither waits for the work nor clears the fields, so
    ''' ThreadIsActive stays True until they are reset.
    ''' </summary>
    Private Sub CancelThreads()
        If Not csPerformIFICProcessing Is Nothing Then
            csPerformIFICProcessing.Cancel()
        End If
        If Not csPerformItemProcess Is Nothing Then
            csPerformItemProcess.Cancel()
        End If
        If Not csPerformPopulateListView Is Nothing Then
            csPerformPopulateListView.Cancel()
        End If

    End Sub

    ''' <summary>
    ''' Cancellation of the summary's own processes is left to the summary object and is separate
    ''' from the three sources above.
    ''' </summary>
    Private Sub CancelTasks()
        summary.CancelRunningProcesses()
    End Sub

    ''' <summary>
    ''' Rebuilds the Sort menu on each call from the saved sorts stored under LVKEY plus
    ''' ".savedsorts". Each menu item carries the sort data in its Tag for toolSortItem_Click.
    ''' </summary>
    Private Sub PopulateSortDropDown()
        Dim dropDownItems As New List(Of ToolStripMenuItem)

        'Add Save Sort Query Options
        'Retrieve saved sort queries matching the current schema
        Dim lstSavedSorts As List(Of frmSort.SavedSort) = Main.APP_SETTINGS.LoadSetting(Of List(Of frmSort.SavedSort))(LVKEY & ".savedsorts", Nothing)
        ' A disabled placeholder item keeps the drop-down from opening empty when nothing is saved
        ' or the setting is missing.
        If lstSavedSorts Is Nothing OrElse lstSavedSorts.Count = 0 Then
            Dim item As New ToolStripMenuItem("no saved sorts")
            item.Enabled = False
            dropDownItems.Add(item)
        Else
            For Each objSort As frmSort.SavedSort In lstSavedSorts
                Dim item As New ToolStripMenuItem(objSort.strName)
                item.Tag = objSort.Data
                dropDownItems.Add(item)
                AddHandler item.Click, AddressOf toolSortItem_Click
            Next
        End If

        ' The old items are cleared before the new ones are added, so repeated calls do not pile
        ' up entries. Click handlers are attached only to the new items.
        Me.toolSort.DropDownItems.Clear()
        Me.toolSort.DropDownItems.AddRange(dropDownItems.ToArray)
    End Sub

End Class
