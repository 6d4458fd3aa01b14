''' <summary>
''' A properties window that shows and edits one item: a data source node, a search node or an
''' output node from a tree, or an open dock tab. The public Initialize hides every content panel,
''' stores the schema key and dock panel, then picks a private Initialize overload from the runtime
''' type of the node's Tag or of the object itself. Each overload fills one panel, shows it docked
''' to fill, and stores a clone of the item in Result. Text-box handlers write edits into that
''' clone. The paint handlers draw separator lines at the Y positions the chosen overload leaves in
''' lines or lines2.
''' </summary>
Public Class frmProperties
    ''' <summary>
    ''' Holds the clone being edited: a DataSourceItem, OutputItem, SearchItem or frmDock.MetaData.
    ''' Change handlers check its type before writing, so edits made before it is assigned are not
    ''' stored.
    ''' </summary>
    Public Result As Object
    ''' <summary>
    ''' Used only when a database of a different type is opened in a new browser tab.
    ''' </summary>
    Public dockPanel As WeifenLuo.WinFormsUI.Docking.DockPanel

    ''' <summary>
    ''' Y positions of separator lines drawn across whichever of pnlSearchSimple, pnlSearchComplex,
    ''' pnlDB or pnlOutput is visible. It is empty until an Initialize overload sets it.
    ''' </summary>
    Private lines As New List(Of Integer)

    ''' <summary>
    ''' Y positions of separator lines for pnlSearchData, set only when a search result carries
    ''' search data.
    ''' </summary>
    Private lines2 As New List(Of Integer)

    ''' <summary>
    ''' Passed to SchemaKeyToString for the database type label and to Main.OpenHelp for
    ''' descriptions.
    ''' </summary>
    Private strSchemaKey As String = ""

    ''' <summary>
    ''' Returns True only when a panel was filled. Select Case compares exact runtime types, so a
    ''' Tag whose type is a subclass of the three listed types, or any other object, falls through
    ''' to Return False. Each panel is hidden first so only the one chosen below becomes visible.
    ''' </summary>
    Public Function Initialize(obj As Object, _strSchemaKey As String, _dockPanel As WeifenLuo.WinFormsUI.Docking.DockPanel) As Boolean
        strSchemaKey = _strSchemaKey
        Me.pnlDB.Visible = False
        Me.pnlSearchSimple.Visible = False
        Me.pnlSearchComplex.Visible = False
        Me.pnlOutput.Visible = False
        Me.pnlTab.Visible = False
        Me.pnlSearchData.Visible = False
        dockPanel = _dockPanel
        If TypeOf (obj) Is TreeNode Then
            Dim objNode As TreeNode = CType(obj, TreeNode)
            Select Case objNode.Tag.GetType
                Case GetType(OutputTreeObjects.DataSourceItem)
                    Initialize(CType(objNode.Tag, OutputTreeObjects.DataSourceItem), objNode)
                    Return True
                Case GetType(SearchTreeObjects.SearchItem)
                    Initialize(CType(objNode.Tag, SearchTreeObjects.SearchItem), objNode)
                    Return True
                Case GetType(OutputTreeObjects.OutputItem)
                    Initialize(CType(objNode.Tag, OutputTreeObjects.OutputItem), objNode)
                    Return True
            End Select
        ElseIf TypeOf (obj) Is frmDock Then
            Initialize(CType(obj, frmDock))
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Window settings are loaded on Shown, so they apply after the form has been created. They are
    ''' keyed by the form name and saved again on every close.
    ''' </summary>
    Private Sub frm_Shown(ByVal sender As Object, e As System.EventArgs) Handles Me.Shown
        APP_SETTINGS.LoadFormSettings(Me, Me.Name, False)
    End Sub

    Private Sub frm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        APP_SETTINGS.SaveFormSettings(Me, Me.Name, False, False)
    End Sub

    ''' <summary>
    ''' A data source node first gets the shared search-data tab from the SearchResult overload. It
    ''' then gets its icon, its count of child outputs and the file details shown by DisplayData.
    ''' </summary>
    Private Sub Initialize(obj As OutputTreeObjects.DataSourceItem, objNode As TreeNode)
        Me.Text = "Properties"
        Me.tab1.Text = "General"

        Initialize(CType(obj, OutputTreeObjects.SearchResult), objNode)

        ' Uses the same image the node shows in its tree, looked up by ImageKey in the tree's
        ' ImageList.
        picDBName.Image = objNode.TreeView.ImageList.Images(objNode.ImageKey)

        ' Counts only direct children whose Tag is an OutputItem or a subclass of it. For example,
        ' a node with two output children and one other child shows 2.
        Dim childCount As Integer = 0
        For Each child As TreeNode In objNode.Nodes
            If child IsNot Nothing AndAlso child.Tag IsNot Nothing AndAlso TypeOf (child.Tag) Is OutputTreeObjects.OutputItem Then
                childCount += 1
            End If
        Next
        Me.lblDBChildren.Text = childCount.ToString

        ' Result is assigned before DisplayData. Setting txtDBName and txtDBFilePath there fires
        ' their change handlers, which write the shown name and the full path back into this
        ' clone.
        Me.Result = obj.Clone

        DisplayData(CType(Me.Result, OutputTreeObjects.DataSourceItem))

        Me.pnlDB.Dock = DockStyle.Fill
        Me.pnlDB.Visible = True
    End Sub

    ''' <summary>
    ''' Aggregates every file in obj.Data that exists on disk. Missing files add nothing. For
    ''' example, files of 1,000 and 2,500 bytes give 3,500, shown as the FileLengthToString text
    ''' plus "(3,500 bytes)" with the culture's separator.
    ''' </summary>
    Private Sub DisplayData(obj As OutputTreeObjects.DataSourceItem)
        Me.txtDBName.Text = obj.Name

        Me.lblDBType.Text = SQL.Schema.SchemaKeyToString(strSchemaKey)

        Dim totalSize As Int64 = 0
        Dim fileCreated As Date? = Nothing
        Dim fileModified As Date? = Nothing
        Dim fileAccessed As Date? = Nothing
        ' Keeps the earliest creation time and the latest write and access times across all files.
        ' The HasValue test comes first with OrElse, so the first existing file always seeds each
        ' value.
        For Each db As Database.AccessDatabase In obj.Data
            Dim fi As New System.IO.FileInfo(db.Path)
            If fi.Exists Then
                totalSize += fi.Length
                If Not fileCreated.HasValue OrElse fi.CreationTime < fileCreated Then
                    fileCreated = fi.CreationTime
                End If
                If Not fileModified.HasValue OrElse fi.LastWriteTime > fileModified Then
                    fileModified = fi.LastWriteTime
                End If
                If Not fileAccessed.HasValue OrElse fi.LastAccessTime > fileAccessed Then
                    fileAccessed = fi.LastAccessTime
                End If
            End If
        Next
        ' A total of zero, from no existing files or only empty ones, shows "-" rather than a
        ' size.
        If totalSize > 0 Then
            Me.lblDBFileSize.Text = FileLengthToString(totalSize) & " (" & totalSize.ToString("#,#") & " bytes)"
        Else
            Me.lblDBFileSize.Text = "-"
        End If
        If fileCreated.HasValue Then
            Me.lblDBFileCreated.Text = fileCreated.Value.ToString("dd MMMM yyyy, HH:mm:ss")
        Else
            Me.lblDBFileCreated.Text = "-"
        End If
        If fileModified.HasValue Then
            Me.lblDBFileModified.Text = fileModified.Value.ToString("dd MMMM yyyy, HH:mm:ss")
        Else
            Me.lblDBFileModified.Text = "-"
        End If
        If fileAccessed.HasValue Then
            Me.lblDBFileAccessed.Text = fileAccessed.Value.ToString("dd MMMM yyyy, HH:mm:ss")
        Else
            Me.lblDBFileAccessed.Text = "-"
        End If
        ' The path row and its buttons stay hidden unless the schema key is in this list and the
        ' source has exactly one file.
        Me.lblDBFilePath.Visible = False
        Me.txtDBFilePath.Visible = False
        Me.btnDBOpen.Visible = False
        Me.btnDBFilePath.Visible = False
        Select Case obj.SCHEMAKEY
            Case "SNS5_2", "SNS6_0", "SNS6_1", "SNS7_0", "SNS8_0", "SNS9_0", "SNS9_1", "SNS10_0"
                If obj.Data.Count = 1 Then
                    ' FileInfo turns the stored path into FullName, so the text box shows the
                    ' absolute path. The change handler then stores that absolute path back into
                    ' Result.
                    Dim fi As New System.IO.FileInfo(obj.Data(0).Path)
                    Me.txtDBFilePath.Text = fi.FullName
                    ' The open button shows the icon the shell associates with this file type.
                    Me.btnDBOpen.Image = IconExtraction.Routines.GetDefaultIcon(fi.FullName, IconExtraction.IconSize.SmallIcon, False, "").ToBitmap
                    Me.lblDBFilePath.Visible = True
                    Me.txtDBFilePath.Visible = True
                    Me.btnDBOpen.Visible = True
                    Me.btnDBFilePath.Visible = True
                End If
        End Select

        ' Separator heights for pnlDB, drawn by pnl_Paint.
        lines = New List(Of Integer)({54, 122})
    End Sub

    Private Sub txtDBName_TextChanged(sender As Object, e As System.EventArgs) Handles txtDBName.TextChanged
        If Me.Result IsNot Nothing AndAlso TypeOf (Me.Result) Is OutputTreeObjects.DataSourceItem Then
            Dim dataSource As OutputTreeObjects.DataSourceItem = CType(Me.Result, OutputTreeObjects.DataSourceItem)
            dataSource.Name = Me.txtDBName.Text
        End If
    End Sub

    ''' <summary>
    ''' A path can be edited only for a single-file source; with zero or several files the typed
    ''' text is not stored.
    ''' </summary>
    Private Sub txtDBFilePath_TextChanged(sender As Object, e As EventArgs) Handles txtDBFilePath.TextChanged
        If Me.Result IsNot Nothing AndAlso TypeOf (Me.Result) Is OutputTreeObjects.DataSourceItem Then
            Dim dataSource As OutputTreeObjects.DataSourceItem = CType(Me.Result, OutputTreeObjects.DataSourceItem)
            If dataSource.Data.Count = 1 Then
                dataSource.Data(0).Path = txtDBFilePath.Text
            End If
        End If
    End Sub

    ''' <summary>
    ''' The chosen file replaces the data source's file list only if it validates and has the same
    ''' schema key. Then DisplayData refreshes every label from the new file.
    ''' </summary>
    Private Sub btnDBFilePath_Click(sender As System.Object, e As System.EventArgs) Handles btnDBFilePath.Click
        If Me.Result IsNot Nothing AndAlso TypeOf (Me.Result) Is OutputTreeObjects.DataSourceItem Then
            Dim dataSource As OutputTreeObjects.DataSourceItem = CType(Me.Result, OutputTreeObjects.DataSourceItem)

            Dim path As String = ""
            If OpenFileDialog(path, Nothing, "Open Database", "Access Database File (*.mdb)|*.mdb") Then
                Dim schemaKey As String = ""
                If ValidateSRSDatabase(Me, path, schemaKey, False) Then
                    If schemaKey = dataSource.SCHEMAKEY Then
                        dataSource.Data.Clear()
                        dataSource.Data.Add(New Database.AccessDatabase(path))
                        DisplayData(dataSource)
                    Else
                        ' A file of a different type cannot replace this one. Choosing Button2
                        ' opens it in a new database browser tab instead, named after the file
                        ' without its extension. For example, Site.mdb becomes a tab titled
                        ' "Site".
                        If MessageBox(Me, "frmProperties.btnDBFilePath.InvalidSchema", "Invalid Database Type", frmMessage.enumMessage.typExclamation, "The chosen database must be of the same type as the current database." & vbCrLf & vbCrLf & "Current Database Type: " & SQL.Schema.SchemaKeyToString(dataSource.SCHEMAKEY) & vbCrLf & "Chosen Database Type: " & SQL.Schema.SchemaKeyToString(schemaKey), frmMessage.enumButton.Button2, "OK", "Open in New Tab", "", "", False) = frmMessage.enumButton.Button2 Then
                            Dim strName As String = System.IO.Path.GetFileNameWithoutExtension(path)
                            Dim frmBrowser As New frmDatabaseBrowser
                            frmBrowser.Text = strName
                            OpenFormInDockPanel(dockPanel, frmBrowser, New frmDatabaseBrowser.InitObject(New OutputTreeObjects.DataSourceItem(strName, New Database.AccessDatabase(path), schemaKey), Nothing))
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub btnDBOpen_Click(sender As System.Object, e As System.EventArgs) Handles btnDBOpen.Click
        ' Opens whatever path the text box currently holds, even if edited, provided the file
        ' exists.
        If IO.File.Exists(txtDBFilePath.Text) Then
            'try to open the file
            OpenFile(txtDBFilePath.Text)
        Else
            'show friendly error message
            MessageBox(Me, "frmProperties.btnDBOpen.FileDoesNotExist", "Unable to open database", frmMessage.enumMessage.typError, "The path to the database could not be found.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
        End If
    End Sub

    ''' <summary>
    ''' Shared by data source and output nodes. With no Search attached, the second tab is removed.
    ''' Otherwise the tab shows when the search finished, how long it took and its output and
    ''' criteria tree.
    ''' </summary>
    Private Sub Initialize(obj As OutputTreeObjects.SearchResult, objNode As TreeNode)
        If obj.Search Is Nothing Then
            Me.tab.TabPages.Remove(Me.tab2)
        Else
            Me.tab2.Text = "Search Data"

            Me.pnlSearchData.Dock = DockStyle.Fill
            Me.pnlSearchData.Visible = True

            Me.lblSearchDataEndTime.Text = obj.endTime.ToString("dd MMMM yyyy, HH:mm:ss")
            ' The duration is the tick difference between end and start. For example, a start of
            ' 10:00:00 and an end of 10:01:30 give a 90-second TimeSpan.
            Me.lblSearchDataTimeTaken.Text = TimeSpanToString(New TimeSpan(obj.endTime.Ticks - obj.startTime.Ticks))

            SearchToTree(Me.treeSearchData, obj.Search)

            lines2 = New List(Of Integer)({80})
        End If
    End Sub

    ''' <summary>
    ''' For a criteria node, help is opened for its ExpressionA. The AfterSelect handler enables
    ''' this button only when the selected node's Tag is an expression or a criteria.
    ''' </summary>
    Private Sub btnSearchDataDescription_Click(sender As Object, e As EventArgs) Handles btnSearchDataDescription.Click
        If Me.treeSearchData.SelectedNode IsNot Nothing Then
            Select Case Me.treeSearchData.SelectedNode.Tag.GetType
                Case GetType(SQL.Search.SQLExpression)
                    Main.OpenHelp(Me.ParentForm, Me.strSchemaKey, CType(Me.treeSearchData.SelectedNode.Tag, SQL.Search.SQLExpression))
                Case GetType(SQL.Search.SQLCriteria)
                    Main.OpenHelp(Me.ParentForm, Me.strSchemaKey, CType(Me.treeSearchData.SelectedNode.Tag, SQL.Search.SQLCriteria).ExpressionA)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Logical group nodes and the OUTPUT/CRITERIA headers carry no such Tag, so selecting them
    ''' disables the description button.
    ''' </summary>
    Private Sub treeSearchData_AfterSelect(sender As Object, e As System.Windows.Forms.TreeViewEventArgs) Handles treeSearchData.AfterSelect
        If Me.treeSearchData.SelectedNode IsNot Nothing AndAlso Me.treeSearchData.SelectedNode.Tag IsNot Nothing Then
            Select Case Me.treeSearchData.SelectedNode.Tag.GetType
                Case GetType(SQL.Search.SQLExpression)
                    Me.btnSearchDataDescription.Enabled = True
                Case GetType(SQL.Search.SQLCriteria)
                    Me.btnSearchDataDescription.Enabled = True
                Case Else
                    Me.btnSearchDataDescription.Enabled = False
            End Select
        Else
            Me.btnSearchDataDescription.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' An output node shows its text, its type, its count of child outputs and its location in the
    ''' tree, plus the shared search-data tab.
    ''' </summary>
    Private Sub Initialize(obj As OutputTreeObjects.OutputItem, objNode As TreeNode)
        Me.Text = "Properties"
        Me.tab1.Text = "General"

        Initialize(CType(obj, OutputTreeObjects.SearchResult), objNode)

        picOutput.Image = objNode.TreeView.ImageList.Images(objNode.ImageKey)

        Me.txtOutputName.Text = obj.ToString

        Me.lblOutputType.Text = "Output"

        Dim childCount As Integer = 0
        For Each child As TreeNode In objNode.Nodes
            If child IsNot Nothing AndAlso child.Tag IsNot Nothing AndAlso TypeOf (child.Tag) Is OutputTreeObjects.OutputItem Then
                childCount += 1
            End If
        Next
        Me.lblOutputNumChildren.Text = childCount.ToString

        ' Walks from the parent up to the root and then reverses the list. For example, parents
        ' Root then Folder give "Root / Folder"; a top-level node shows "-".
        Dim locationList As New List(Of String)
        Dim currentNode As TreeNode = objNode.Parent
        If currentNode Is Nothing Then
            Me.lblOutputLocation.Text = "-"
        Else
            While currentNode IsNot Nothing
                locationList.Add(currentNode.Text)
                currentNode = currentNode.Parent
            End While
            locationList.Reverse()
            Me.lblOutputLocation.Text = Join(locationList.ToArray, " / ")
        End If

        ' pnlOutput uses the same separator heights as pnlDB.
        lines = New List(Of Integer)({54, 122})

        Me.Result = obj.Clone

        Me.pnlOutput.Dock = DockStyle.Fill
        Me.pnlOutput.Visible = True
    End Sub

    ''' <summary>
    ''' Search nodes never show the search-data tab. A search with exactly one output and no
    ''' criteria uses the simple panel. Every other search, including one whose Output is Nothing,
    ''' uses the complex panel.
    ''' </summary>
    Private Sub Initialize(obj As SearchTreeObjects.SearchItem, objNode As TreeNode)
        Me.Text = "Properties"
        Me.tab1.Text = "General"

        Me.tab.TabPages.Remove(tab2)
        If obj.Data.Output IsNot Nothing AndAlso obj.Data.Output.Count = 1 AndAlso obj.Data.Criteria Is Nothing Then
            DisplayDataSimple(obj, objNode)
        Else
            DisplayDataComplex(obj, objNode)
        End If

        ' Assigned after the panel is filled, so filling it does not write into the clone.
        Me.Result = obj.Clone

    End Sub

    Private Sub DisplayDataSimple(obj As SearchTreeObjects.SearchItem, objNode As TreeNode)
        picSearchNameSimple.Image = objNode.TreeView.ImageList.Images(objNode.ImageKey)

        Dim locationList As New List(Of String)
        Dim currentNode As TreeNode = objNode.Parent
        If currentNode Is Nothing Then
            Me.lblSearchLocationSimple.Text = "-"
        Else
            While currentNode IsNot Nothing
                locationList.Add(currentNode.Text)
                currentNode = currentNode.Parent
            End While
            locationList.Reverse()
            Me.lblSearchLocationSimple.Text = Join(locationList.ToArray, " / ")
        End If

        If obj.UserGenerated Then
            Me.lblSearchTypeSimple.Text = "User Generated Single Output Search"
        Else
            Me.lblSearchTypeSimple.Text = "ZendaDor Generated Single Output Search"
        End If

        Me.txtSearchNameSimple.Text = obj.Name

        ' A counter of zero means the search has not run, so both last-run and run-count show "-".
        ' Counts use N0 grouping, for example 1234 shows "1,234 times", and exactly 1 shows "1
        ' time".
        If obj.counter > 0 Then
            Me.lblSearchLastRunSimple.Text = obj.lastRun.ToString("dd MMMM yyyy, HH:mm:ss")
            If obj.counter = 1 Then
                Me.lblSearchRunCountSimple.Text = obj.counter.ToString("N0") & " time"
            Else
                Me.lblSearchRunCountSimple.Text = obj.counter.ToString("N0") & " times"
            End If
        Else
            Me.lblSearchLastRunSimple.Text = "-"
            Me.lblSearchRunCountSimple.Text = "-"
        End If

        Me.lblSearchDefaultNameSimple.Text = obj.DefaultName

        ' The three custom frequency types have fixed table and field labels. Any other type is
        ' split from its single "Table.Field" entry; for example, "Licence.Freq" gives "Licence"
        ' and "Freq". If there are zero or several entries, the labels are left as they are.
        Select Case obj.Data.Output(0).Type
            Case SQL.Search.typExpression.typCUSTOMFREQBAND
                Me.lblTableSimple.Text = "Custom"
                Me.lblFieldSimple.Text = "Frequency Band"
            Case SQL.Search.typExpression.typCUSTOMFREQRANGE
                Me.lblTableSimple.Text = "Custom"
                Me.lblFieldSimple.Text = "Frequency Range"
            Case SQL.Search.typExpression.typCUSTOMFREQRANGEMERGE
                Me.lblTableSimple.Text = "Custom"
                Me.lblFieldSimple.Text = "Frequency Range Merged"
            Case Else
                Dim tableFields As HashSet(Of String) = obj.Data.Output(0).RetrieveTableFields
                If tableFields.Count = 1 Then
                    Me.lblTableSimple.Text = Split(tableFields(0), ".")(0)
                    Me.lblFieldSimple.Text = Split(tableFields(0), ".")(1)
                End If
        End Select

        ' The simple panel has four separators; the complex panel below has three.
        lines = New List(Of Integer)({54, 141, 209, 256})

        Me.pnlSearchSimple.Dock = DockStyle.Fill
        Me.pnlSearchSimple.Visible = True
    End Sub

    ''' <summary>
    ''' Shows everything the simple panel shows except default name, table and field. The type label
    ''' combines who generated the search with whether it has criteria. The whole search is listed
    ''' in a tree instead.
    ''' </summary>
    Private Sub DisplayDataComplex(obj As SearchTreeObjects.SearchItem, objNode As TreeNode)
        picSearchNameComplex.Image = objNode.TreeView.ImageList.Images(objNode.ImageKey)

        Dim locationList As New List(Of String)
        Dim currentNode As TreeNode = objNode.Parent
        If currentNode Is Nothing Then
            Me.lblSearchLocationComplex.Text = "-"
        Else
            While currentNode IsNot Nothing
                locationList.Add(currentNode.Text)
                currentNode = currentNode.Parent
            End While
            locationList.Reverse()
            Me.lblSearchLocationComplex.Text = Join(locationList.ToArray, " / ")
        End If

        If obj.UserGenerated Then
            If obj.Data.Criteria Is Nothing Then
                Me.lblSearchTypeComplex.Text = "User Generated Multiple Output Search"
            Else
                Me.lblSearchTypeComplex.Text = "User Generated Search with Criteria"
            End If
        Else
            If obj.Data.Criteria Is Nothing Then
                Me.lblSearchTypeComplex.Text = "ZendaDor Generated Multiple Output Search"
            Else
                Me.lblSearchTypeComplex.Text = "ZendaDor Generated Search with Criteria"
            End If
        End If

        Me.txtSearchNameComplex.Text = obj.Name

        If obj.counter > 0 Then
            Me.lblSearchLastRunComplex.Text = obj.lastRun.ToString("dd MMMM yyyy, HH:mm:ss")
            If obj.counter = 1 Then
                Me.lblSearchRunCountComplex.Text = obj.counter.ToString("N0") & " time"
            Else
                Me.lblSearchRunCountComplex.Text = obj.counter.ToString("N0") & " times"
            End If
        Else
            Me.lblSearchLastRunComplex.Text = "-"
            Me.lblSearchRunCountComplex.Text = "-"
        End If

        SearchToTree(Me.treeSearchDataComplex, obj.Data)

        lines = New List(Of Integer)({54, 141, 209})

        Me.pnlSearchComplex.Dock = DockStyle.Fill
        Me.pnlSearchComplex.Visible = True
    End Sub

    ''' <summary>
    ''' The simple panel has no tree, so help is opened for the one output expression of the edited
    ''' clone.
    ''' </summary>
    Private Sub btnSearchDescriptionSimple_Click(sender As Object, e As EventArgs) Handles btnSearchDescriptionSimple.Click
        If Me.Result IsNot Nothing AndAlso TypeOf (Me.Result) Is SearchTreeObjects.SearchItem Then
            Dim searchItem As SearchTreeObjects.SearchItem = CType(Me.Result, SearchTreeObjects.SearchItem)
            If searchItem.Data.Output IsNot Nothing AndAlso searchItem.Data.Output.Count = 1 Then
                Main.OpenHelp(Me.ParentForm, Me.strSchemaKey, searchItem.Data.Output(0))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same lookup as the search-data tab, with criteria nodes resolved to their ExpressionA.
    ''' </summary>
    Private Sub btnSearchDescriptionComplex_Click(sender As Object, e As EventArgs) Handles btnSearchDescriptionComplex.Click
        If Me.treeSearchDataComplex.SelectedNode IsNot Nothing AndAlso Me.treeSearchDataComplex.SelectedNode.Tag IsNot Nothing Then
            Select Case Me.treeSearchDataComplex.SelectedNode.Tag.GetType
                Case GetType(SQL.Search.SQLExpression)
                    Main.OpenHelp(Me.ParentForm, Me.strSchemaKey, CType(Me.treeSearchDataComplex.SelectedNode.Tag, SQL.Search.SQLExpression))
                Case GetType(SQL.Search.SQLCriteria)
                    Main.OpenHelp(Me.ParentForm, Me.strSchemaKey, CType(Me.treeSearchDataComplex.SelectedNode.Tag, SQL.Search.SQLCriteria).ExpressionA)
            End Select
        End If
    End Sub

    Private Sub treeSearchDataComplex_AfterSelect(sender As Object, e As System.Windows.Forms.TreeViewEventArgs) Handles treeSearchDataComplex.AfterSelect
        If Me.treeSearchDataComplex.SelectedNode IsNot Nothing AndAlso Me.treeSearchDataComplex.SelectedNode.Tag IsNot Nothing Then
            Select Case Me.treeSearchDataComplex.SelectedNode.Tag.GetType
                Case GetType(SQL.Search.SQLExpression)
                    Me.btnSearchDescriptionComplex.Enabled = True
                Case GetType(SQL.Search.SQLCriteria)
                    Me.btnSearchDescriptionComplex.Enabled = True
                Case Else
                    Me.btnSearchDescriptionComplex.Enabled = False
            End Select
        Else
            Me.btnSearchDescriptionComplex.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' A dock tab shows its icon, title and metadata. Missing creation dates and empty version
    ''' strings show "(unknown)". The clone stored is of the tab's metadata, not of the form itself.
    ''' </summary>
    Private Sub Initialize(obj As frmDock)
        Me.Text = "Properties"

        Me.tab1.Text = "General"

        Me.tab.TabPages.Remove(tab2)

        Me.picTab.Image = obj.Icon.ToBitmap

        Me.txtTabName.Text = obj.Text

        If obj.objMetaData.dCreated.HasValue Then
            Me.lblTabCreated.Text = obj.objMetaData.dCreated.Value.ToString("dd MMMM yyyy, HH:mm:ss")
        Else
            Me.lblTabCreated.Text = "(unknown)"
        End If

        Me.lblTabType.Text = obj.objMetaData.DockTypeToString

        If obj.objMetaData.strVersion = "" Then
            Me.lblTabVersion.Text = "(unknown)"
        Else
            Me.lblTabVersion.Text = obj.objMetaData.strVersion
        End If

        Me.txtTabDescription.Text = obj.objMetaData.strDescription

        ' On first use Result is still Nothing while the name and description boxes are filled
        ' above, so those change handlers store nothing yet.
        Me.Result = obj.objMetaData.Clone

        Me.pnlTab.Dock = DockStyle.Fill
        Me.pnlTab.Visible = True
    End Sub

    ''' <summary>
    ''' Strips every "|" from the typed name and stores the result in the metadata clone. For
    ''' example, "A|B" is written back to the box and stored as "AB".
    ''' </summary>
    Private Sub txtTabName_TextChanged(sender As Object, e As System.EventArgs) Handles txtTabName.TextChanged
        Dim val As String = Me.txtTabName.Text
        val = val.Replace("|", "")
        Me.txtTabName.Text = val
        If TypeOf (Me.Result) Is frmDock.MetaData Then
            CType(Me.Result, frmDock.MetaData).strText = val
        End If
    End Sub

    ''' <summary>
    ''' Applies the same "|" removal to the description before storing it in the metadata clone.
    ''' </summary>
    Private Sub txtTabDescription_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtTabDescription.TextChanged
        Dim desc As String = Me.txtTabDescription.Text
        desc = desc.Replace("|", "")
        Me.txtTabDescription.Text = desc
        If TypeOf (Me.Result) Is frmDock.MetaData Then
            CType(Me.Result, frmDock.MetaData).strDescription = desc
        End If
    End Sub


    ''' <summary>
    ''' Rebuilds the tree from scratch. It holds an OUTPUT node with one child per expression,
    ''' tagged with that expression. A CRITERIA node is added only when criteria exist. Only these
    ''' top-level nodes are bold, because the bold font is applied just to tree.Nodes after they are
    ''' added.
    ''' </summary>
    Private Sub SearchToTree(tree As TreeView, obj As SQL.Search)
        tree.Nodes.Clear()

        Dim boldFont As New Font(tree.Font, FontStyle.Bold)

        Dim nodeOutput As New TreeNode("OUTPUT ")
        For Each expression As SQL.Search.SQLExpression In obj.Output
            Dim nodeExpression As New TreeNode(expression.ToString)
            nodeExpression.Tag = expression
            nodeOutput.Nodes.Add(nodeExpression)
        Next
        nodeOutput.ExpandAll()
        tree.Nodes.Add(nodeOutput)

        If obj.Criteria IsNot Nothing Then
            Dim nodeCriteria As New TreeNode("CRITERIA ")
            nodeCriteria.Nodes.Add(CreateCriteriaNode(obj.Criteria))
            nodeCriteria.ExpandAll()
            tree.Nodes.Add(nodeCriteria)
        End If

        For Each node As TreeNode In tree.Nodes
            node.NodeFont = boldFont
        Next
    End Sub
    ''' <summary>
    ''' Recursive: an SQLCriteria becomes a leaf tagged with itself, and an SQLLogical becomes an
    ''' untagged node holding one child per entry in Children. Any other implementation of
    ''' interfaceCriteria throws, which aborts building the whole tree.
    ''' </summary>
    Private Function CreateCriteriaNode(obj As SQL.Search.interfaceCriteria) As TreeNode
        If TypeOf (obj) Is SQL.Search.SQLCriteria Then
            Dim itemNode As New TreeNode(obj.ToString)
            itemNode.Tag = obj
            Return itemNode
        ElseIf TypeOf (obj) Is SQL.Search.SQLLogical Then
            Dim logical As SQL.Search.SQLLogical = CType(obj, SQL.Search.SQLLogical)
            Dim itemNode As New TreeNode(obj.ToString)
            For Each child As SQL.Search.interfaceCriteria In logical.Children
                itemNode.Nodes.Add(CreateCriteriaNode(child))
            Next
            Return itemNode
        Else
            Throw New Exception("Unknown interface criteria")
        End If
    End Function

    ''' <summary>
    ''' All four panels share one list. Only one of them is visible after Initialize, so each draws
    ''' the lines its overload set, as horizontal rules from x 9 to x 328.
    ''' </summary>
    Private Sub pnl_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlSearchSimple.Paint, pnlSearchComplex.Paint, pnlDB.Paint, pnlOutput.Paint
        If lines.Count > 0 Then
            Using pen As New System.Drawing.Pen(System.Drawing.SystemColors.ControlDark)
                For Each Y As Integer In lines
                    e.Graphics.DrawLine(pen, New System.Drawing.PointF(9, Y), New System.Drawing.PointF(328, Y))
                Next
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Draws the search-data tab's separators from lines2 with the same pen and span as pnl_Paint.
    ''' </summary>
    Private Sub pnl2_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlSearchData.Paint
        If lines2.Count > 0 Then
            Using pen As New System.Drawing.Pen(System.Drawing.SystemColors.ControlDark)
                For Each Y As Integer In lines2
                    e.Graphics.DrawLine(pen, New System.Drawing.PointF(9, Y), New System.Drawing.PointF(328, Y))
                Next
            End Using
        End If
    End Sub

End Class
