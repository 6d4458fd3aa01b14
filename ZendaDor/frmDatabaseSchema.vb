''' <summary>
''' Shows and edits a database schema in three tree views: tables with their fields, named links
''' made of table-field entries, and linking-table rules, each with a table to add, two table lists
''' and an optional ignore table. DisplayData builds the trees from the schema held in objInit, the
''' toolbar handlers edit the trees directly, and ConstructData reads the trees back into a new
''' schema, so the trees rather than objInit hold the edited state. Node Tag values carry the data:
''' string tags mark table and link names, and TableField tags mark fields. The table-link entries
''' depend on fixed child positions. Schemas arrive through Initialize, a .schema file, an Access
''' import or a linking text import, and leave through SaveData, a .schema save or a text export.
''' </summary>
Public Class frmDatabaseSchema
    Implements frmDockInterface
    ''' <summary>
    ''' Payload passed to Initialize and returned by SaveData; it wraps the schema so the docking
    ''' host can store and restore the form's content.
    ''' </summary>
    <Serializable()>
    Public Structure InitObject
        Public objSchema As SQL.Schema

        Public Sub New(_objSchema As SQL.Schema)
            objSchema = _objSchema
        End Sub
    End Structure
    ''' <summary>
    ''' Last schema handed in by Initialize or Load; DisplayData reads it, while ConstructData
    ''' ignores it and reads the trees instead.
    ''' </summary>
    Private objInit As InitObject
    ''' <summary>
    ''' Any object other than an InitObject throws before IsInitialized is set, so a failed call
    ''' leaves the form marked uninitialized.
    ''' </summary>
    Public Sub Initialize(obj As Object) Implements frmDockInterface.Initialize
        If TypeOf obj Is InitObject Then
            ' Form settings are loaded before the trees are filled, and again on every later
            ' Initialize call made by the import handlers.
            If settingsForm IsNot Nothing Then settingsForm.LoadFormSettings(Me, "", False)

            objInit = CType(obj, InitObject)
            DisplayData()
        Else
            Throw New Exception("Invalid initialization object")
        End If
        Me.IsInitialized = True
    End Sub
    ''' <summary>
    ''' Builds from the current trees, not from objInit, so unsaved edits to links and table links
    ''' are included.
    ''' </summary>
    Public Function SaveData() As Object Implements frmDockInterface.SaveData
        Return New InitObject(ConstructData)
    End Function
    Public Sub UpdateLicence() Implements frmDockInterface.UpdateLicence
    End Sub
    ''' <summary>
    ''' Rebuilds all three trees from objInit.objSchema; a Nothing schema leaves them empty but
    ''' still cleared.
    ''' </summary>
    Private Sub DisplayData()
        treeFields.Nodes.Clear()
        ' Each tree is cleared, then held in BeginUpdate until the matching EndUpdate at the end,
        ' so redrawing waits until every node is added.
        treeFields.BeginUpdate()
        treeLinks.Nodes.Clear()
        treeLinks.BeginUpdate()
        treeTableLinks.Nodes.Clear()
        treeTableLinks.BeginUpdate()

        If objInit.objSchema Is Nothing = False Then
            Dim hash As HashSet(Of String) = objInit.objSchema.Tables

            For Each table As String In hash
                ' Table nodes get a String tag and field nodes a TableField tag; tree_AfterSelect
                ' and the toolbar handlers use this tag type to tell a selected table from a
                ' selected field.
                Dim tn As TreeNode = treeFields.Nodes.Add(table)
                tn.Tag = table
                For Each objTableField As SQL.Schema.TableField In objInit.objSchema.Fields(table)
                    Dim childNode As New TreeNode(objTableField.Field)
                    childNode.Tag = objTableField
                    tn.Nodes.Add(childNode)
                Next
            Next
            For Each link As SQL.Schema.Link In objInit.objSchema.Links
                Dim tn As TreeNode = treeLinks.Nodes.Add(link.Name)
                ' Loaded link entries are tagged with plain strings, whereas entries added by
                ' toolLinksAdd carry TableField objects; ConstructData accepts both.
                tn.Tag = link.Name
                For Each tableField As String In link.TableFields
                    Dim childNode As New TreeNode(tableField)
                    childNode.Tag = tableField
                    tn.Nodes.Add(childNode)
                Next
            Next
            For Each link As SQL.Schema.LinkTable In objInit.objSchema.LinkingTables
                Dim tn As TreeNode = treeTableLinks.Nodes.Add(link.Name)
                tn.Tag = link.Name
                ' The four children are added in a fixed order: linking table, list A, list B,
                ' ignore table. ConstructData and the table-link buttons locate them by index 0 to
                ' 3, so this order must not change.
                Dim nodeLinkingTable As TreeNode = tn.Nodes.Add("Linking Table: " & link.strTableToAdd)
                nodeLinkingTable.Tag = link.strTableToAdd
                Dim ln As TreeNode = tn.Nodes.Add("Table List A")
                For Each table As String In link.lstTableA
                    ln.Nodes.Add(table).Tag = table
                Next
                Dim ln2 As TreeNode = tn.Nodes.Add("Table List B")
                For Each table As String In link.lstTableB
                    ln2.Nodes.Add(table).Tag = table
                Next
                Dim nodeIgnore As TreeNode = tn.Nodes.Add("Ignore If Included: " & link.strTableIgnoreIfIncluded)
                nodeIgnore.Tag = link.strTableIgnoreIfIncluded
            Next
        End If

        treeFields.EndUpdate()
        treeLinks.EndUpdate()
        treeTableLinks.EndUpdate()
    End Sub
    ''' <summary>
    ''' Creates a fresh schema from the tree contents; only the field nodes feed TableFields, and
    ''' table nodes add nothing on their own.
    ''' </summary>
    Private Function ConstructData() As SQL.Schema
        Dim objSchema As New SQL.Schema
        For Each tn As TreeNode In treeFields.Nodes
            For Each child As TreeNode In tn.Nodes
                If TypeOf child.Tag Is SQL.Schema.TableField Then
                    objSchema.TableFields.Add(CType(child.Tag, SQL.Schema.TableField))
                End If
            Next
        Next
        For Each tn As TreeNode In treeLinks.Nodes
            Dim link As New SQL.Schema.Link
            ' A link created with New whose label edit was cancelled keeps a Nothing tag, so its
            ' name becomes an empty string.
            If TypeOf tn.Tag Is String Then
                link.Name = CType(tn.Tag, String)
            Else
                link.Name = ""
            End If
            For Each child As TreeNode In tn.Nodes
                If TypeOf child.Tag Is String Then
                    link.TableFields.Add(child.Tag.ToString)
                ElseIf TypeOf child.Tag Is SQL.Schema.TableField Then
                    link.TableFields.Add(CType(child.Tag, SQL.Schema.TableField).ToString)
                End If
            Next
            objSchema.Links.Add(link)
        Next
        For Each tn As TreeNode In treeTableLinks.Nodes
            Dim link As New SQL.Schema.LinkTable
            If TypeOf tn.Tag Is String Then
                link.Name = CType(tn.Tag, String)
            Else
                link.Name = ""
            End If
            ' Each Count check guards against a table-link node with fewer than four children. A
            ' missing child leaves that part of the LinkTable at its default, and child tags that
            ' are not strings are skipped.
            If tn.Nodes.Count > 0 AndAlso TypeOf tn.Nodes(0).Tag Is String Then
                link.strTableToAdd = CType(tn.Nodes(0).Tag, String)
            End If
            If tn.Nodes.Count > 1 Then
                For Each child As TreeNode In tn.Nodes(1).Nodes
                    If TypeOf child.Tag Is String Then
                        link.lstTableA.Add(CType(child.Tag, String))
                    End If
                Next
            End If
            If tn.Nodes.Count > 2 Then
                For Each child As TreeNode In tn.Nodes(2).Nodes
                    If TypeOf child.Tag Is String Then
                        link.lstTableB.Add(CType(child.Tag, String))
                    End If
                Next
            End If
            If tn.Nodes.Count > 3 AndAlso TypeOf tn.Nodes(3).Tag Is String Then
                link.strTableIgnoreIfIncluded = CType(tn.Nodes(3).Tag, String)
            End If

            objSchema.LinkingTables.Add(link)
        Next
        Return objSchema
    End Function

    ''' <summary>
    ''' Replaces objInit and redraws without calling Initialize, so form settings are not reloaded.
    ''' A file that does not deserialize to a Schema leaves the form unchanged.
    ''' </summary>
    Private Sub toolLoad_Click(sender As Object, e As EventArgs) Handles toolLoad.Click
        Dim filename As String = ""
        If Main.OpenFileDialog(filename, Nothing, "Open Schema", "Schema File (*.schema)|*.schema") = True Then
            Dim objResult As Object = LoadFromSerialization(filename, Nothing)
            If TypeOf objResult Is SQL.Schema Then
                objInit = New InitObject(CType(objResult, SQL.Schema))
                DisplayData()
            End If
        End If
    End Sub

    Private Sub toolSave_Click(sender As Object, e As EventArgs) Handles toolSave.Click
        Dim filename As String = ""
        If Main.SaveFileDialog(filename, Nothing, "Save Schema", "Schema File (*.schema)|*.schema") = True Then
            ' Saves the edited trees, not objInit.
            Dim objData As SQL.Schema = ConstructData()
            Main.SaveToSerialization(filename, objData)
        End If
    End Sub

    Private Sub toolImport_Click(sender As Object, e As EventArgs) Handles toolImport.Click
        Dim filename As String = ""
        If Main.OpenFileDialog(filename, Nothing, "Import Database", "Access Database File (*.mdb)|*.mdb") = True Then
            Me.Cursor = Cursors.WaitCursor
            ' Every field of every table becomes a TableField; links and linking tables start
            ' empty because a new schema is built.
            Dim objDatabase As New Database.AccessDatabase(filename)
            Dim lstTables As List(Of Database.AccessDatabase.Table) = objDatabase.RetrieveTableFieldsFromDB
            Dim objSchema As New SQL.Schema
            For Each table As Database.AccessDatabase.Table In lstTables
                For Each fld As Database.AccessDatabase.Field In table.Fields
                    Dim tblField As New SQL.Schema.TableField(table.Name, fld.Name, fld.DataType, fld.Nullable, fld.fieldSize)
                    objSchema.TableFields.Add(tblField)
                Next
            Next
            ' Initialize displays the schema and sets it as objInit, replacing everything shown
            ' before.
            Initialize(New InitObject(objSchema))
            ' The cursor is reset only after a normal finish; an exception in the import leaves
            ' the wait cursor on.
            Me.Cursor = Cursors.Arrow
        End If
    End Sub

    Private Sub toolImportLinking_Click(sender As Object, e As EventArgs) Handles toolImportLinking.Click
        Dim filename As String = ""
        If Main.OpenFileDialog(filename, Nothing, "Import Linking Data", "Text File (*.txt)|*.txt") = True Then
            Me.Cursor = Cursors.WaitCursor
            ' Keeps the imported tables and fields but replaces all links and linking tables with
            ' the file's contents. Without a loaded schema it starts from an empty one.
            Dim objNewSchema As SQL.Schema = If(objInit.objSchema, New SQL.Schema).Clone
            objNewSchema.Links.Clear()
            objNewSchema.LinkingTables.Clear()

            ' Expected format is one record per line with "|" between parts. "LINK|name|T.F1,T.F2"
            ' gives a link whose entries are split on commas.
            ' "LINKING_TABLE|name|add|A1,A2|B1,B2|ignore" gives a linking table, with the sixth
            ' part optional. Lines starting with ";" and unknown keywords are skipped.
            Using reader As New System.IO.StreamReader(filename)
                ' Lines are split only on CRLF, so a file using bare line feeds is read as a
                ' single line.
                Dim lines As String() = Split(reader.ReadToEnd, vbCrLf)
                For Each line As String In lines
                    If line.Length > 0 AndAlso line.Substring(0, 1) <> ";" Then
                        Dim arrLine As String() = Split(line, "|")
                        If arrLine.Count > 0 Then
                            Select Case arrLine(0)
                                Case "LINK"
                                    ' A LINK record needs exactly three parts; one with more or
                                    ' fewer is ignored entirely.
                                    If arrLine.Count = 3 Then
                                        Dim link As New SQL.Schema.Link
                                        link.Name = arrLine(1)
                                        For Each tablefield As String In Split(arrLine(2), ",")
                                            link.TableFields.Add(tablefield)
                                        Next
                                        objNewSchema.Links.Add(link)
                                    End If

                                Case "LINKING_TABLE"
                                    ' A LINKING_TABLE record needs at least five parts. An empty
                                    ' list part such as "||" still adds one empty table name,
                                    ' since Split of an empty string yields one empty element.
                                    If arrLine.Count > 4 Then
                                        Dim link As New SQL.Schema.LinkTable
                                        link.Name = arrLine(1)
                                        link.strTableToAdd = arrLine(2)
                                        For Each table As String In Split(arrLine(3), ",")
                                            link.lstTableA.Add(table)
                                        Next
                                        For Each table As String In Split(arrLine(4), ",")
                                            link.lstTableB.Add(table)
                                        Next
                                        If arrLine.Count > 5 Then
                                            link.strTableIgnoreIfIncluded = arrLine(5)
                                        End If
                                        objNewSchema.LinkingTables.Add(link)
                                    End If
                            End Select
                        End If
                    End If
                Next
            End Using
            Initialize(New InitObject(objNewSchema))
            Me.Cursor = Cursors.Arrow
        End If
    End Sub

    Private Sub toolExport_Click(sender As Object, e As EventArgs) Handles toolExport.Click
        Dim filename As String = ""
        If Main.SaveFileDialog(filename, Nothing, "Export Table/Field Data", "Text File (*.txt)|*.txt") = True Then
            ' Exports from objInit rather than the trees; with no schema loaded, an empty schema
            ' is written.
            Call If(objInit.objSchema, New SQL.Schema).OutputTableFieldToFile(filename)
        End If
    End Sub

    Private Sub toolLinks_Click(sender As Object, e As EventArgs) Handles toolLinksNew.Click, toolLinksRemove.Click,
        toolLinksAdd.Click, toolLinksRename.Click
        ' Handlers are told apart by the sender's Name, so the sender must be a ToolStripButton or
        ' the cast fails.
        Dim tool As String = CType(sender, ToolStripButton).Name
        Select Case tool
            Case toolLinksNew.Name
                Dim tn As TreeNode = treeLinks.Nodes.Add("New Link")
                ' The new node is selected before BeginEdit so tree_AfterSelect enables Rename
                ' first; otherwise treeLinks_BeforeLabelEdit would cancel the edit.
                treeLinks.SelectedNode = tn
                tn.BeginEdit()
            Case toolLinksRename.Name
                If Me.treeLinks.SelectedNode Is Nothing = False Then
                    Me.treeLinks.SelectedNode.BeginEdit()
                End If
            Case toolLinksAdd.Name
                ' Needs a field node (TableField tag) selected in treeFields and any node selected
                ' in treeLinks.
                If Me.treeFields.SelectedNode Is Nothing = False AndAlso TypeOf Me.treeFields.SelectedNode.Tag Is SQL.Schema.TableField AndAlso
                    Me.treeLinks.SelectedNode IsNot Nothing Then
                    Dim nParent As TreeNode
                    ' A selected entry under a link resolves to that link, so the field is always
                    ' added to a top-level link node.
                    If Me.treeLinks.SelectedNode.Parent Is Nothing Then
                        nParent = Me.treeLinks.SelectedNode
                    Else
                        nParent = Me.treeLinks.SelectedNode.Parent
                    End If

                    Dim objTableField As SQL.Schema.TableField = CType(Me.treeFields.SelectedNode.Tag, SQL.Schema.TableField)
                    Dim bExists As Boolean = False
                    For Each t As TreeNode In nParent.Nodes
                        ' Only TableField-tagged entries are compared. If the field is already
                        ' present, that entry is selected instead of adding a duplicate;
                        ' string-tagged entries from a loaded schema are not matched.
                        If TypeOf t.Tag Is SQL.Schema.TableField AndAlso CType(t.Tag, SQL.Schema.TableField).Equals(objTableField) Then
                            Me.treeLinks.SelectedNode = t
                            bExists = True
                            Exit For
                        End If
                    Next
                    If bExists = False Then
                        Dim nNew As New TreeNode(objTableField.ToString)
                        nNew.Tag = objTableField
                        nParent.Nodes.Add(nNew)
                        Me.treeLinks.SelectedNode = nNew
                    End If
                End If
            Case toolLinksRemove.Name
                If Me.treeLinks.SelectedNode Is Nothing = False Then
                    Me.treeLinks.SelectedNode.Remove()
                End If
        End Select
    End Sub

    Private Sub toolTableLinks_Click(sender As Object, e As EventArgs) Handles toolTableLinksNew.Click, toolTableLinksRemove.Click,
        toolTableLinksLinkingTable.Click, toolTableLinksRename.Click, toolTableLinksTableA.Click, toolTableLinksTableB.Click, toolTableLinksIgnore.Click
        Dim tool As String = CType(sender, ToolStripButton).Name
        Select Case tool
            Case toolTableLinksNew.Name
                Dim tn As TreeNode = treeTableLinks.Nodes.Add("New Table Link")
                ' Creates the four positional children that ConstructData and the other table-link
                ' buttons expect. They have no tags yet, so ConstructData leaves those parts empty
                ' until a table is assigned.
                tn.Nodes.Add("Linking Table: ")
                tn.Nodes.Add("Table List A: ")
                tn.Nodes.Add("Table List B: ")
                tn.Nodes.Add("Ignore If Included: ")
                treeTableLinks.SelectedNode = tn
                tn.BeginEdit()
            Case toolTableLinksRename.Name
                If Me.treeTableLinks.SelectedNode Is Nothing = False Then
                    Me.treeTableLinks.SelectedNode.BeginEdit()
                End If
            Case toolTableLinksLinkingTable.Name
                ' Each assignment below needs a table node (String tag) selected in treeFields and
                ' any node selected in treeTableLinks.
                If Me.treeFields.SelectedNode Is Nothing = False AndAlso TypeOf Me.treeFields.SelectedNode.Tag Is String AndAlso
                    Me.treeTableLinks.SelectedNode IsNot Nothing Then
                    Dim nParent As TreeNode
                    ' Walks up from a selected node at depth 0, 1 or 2 to the top-level table-link
                    ' node. Selecting a table under "Table List A" gives Parent.Parent, which is
                    ' the table-link root.
                    If Me.treeTableLinks.SelectedNode.Parent Is Nothing Then
                        nParent = Me.treeTableLinks.SelectedNode
                    ElseIf Me.treeTableLinks.SelectedNode.Parent.Parent Is Nothing Then
                        nParent = Me.treeTableLinks.SelectedNode.Parent
                    Else
                        nParent = Me.treeTableLinks.SelectedNode.Parent.Parent
                    End If

                    Dim strTable As String = CType(Me.treeFields.SelectedNode.Tag, String)
                    ' Index 0 is the linking-table child by the fixed order; the table name goes
                    ' in the text for display and in the tag for ConstructData.
                    nParent.Nodes(0).Text = "Linking Table: " & strTable
                    nParent.Nodes(0).Tag = strTable
                    Me.treeTableLinks.SelectedNode = nParent.Nodes(0)
                End If
            Case toolTableLinksTableA.Name
                If Me.treeFields.SelectedNode Is Nothing = False AndAlso TypeOf Me.treeFields.SelectedNode.Tag Is String AndAlso
                    Me.treeTableLinks.SelectedNode IsNot Nothing Then
                    Dim nParent As TreeNode
                    If Me.treeTableLinks.SelectedNode.Parent Is Nothing Then
                        nParent = Me.treeTableLinks.SelectedNode
                    ElseIf Me.treeTableLinks.SelectedNode.Parent.Parent Is Nothing Then
                        nParent = Me.treeTableLinks.SelectedNode.Parent
                    Else
                        nParent = Me.treeTableLinks.SelectedNode.Parent.Parent
                    End If

                    Dim strTable As String = CType(Me.treeFields.SelectedNode.Tag, String)
                    Dim newNode As New TreeNode(strTable)
                    newNode.Tag = strTable
                    ' Index 1 is list A; the same table can be added more than once, since there
                    ' is no duplicate check here.
                    nParent.Nodes(1).Nodes.Add(newNode)
                    Me.treeTableLinks.SelectedNode = newNode
                End If
            Case toolTableLinksTableB.Name
                If Me.treeFields.SelectedNode Is Nothing = False AndAlso TypeOf Me.treeFields.SelectedNode.Tag Is String AndAlso
                    Me.treeTableLinks.SelectedNode IsNot Nothing Then
                    Dim nParent As TreeNode
                    If Me.treeTableLinks.SelectedNode.Parent Is Nothing Then
                        nParent = Me.treeTableLinks.SelectedNode
                    ElseIf Me.treeTableLinks.SelectedNode.Parent.Parent Is Nothing Then
                        nParent = Me.treeTableLinks.SelectedNode.Parent
                    Else
                        nParent = Me.treeTableLinks.SelectedNode.Parent.Parent
                    End If

                    Dim strTable As String = CType(Me.treeFields.SelectedNode.Tag, String)
                    Dim newNode As New TreeNode(strTable)
                    newNode.Tag = strTable
                    nParent.Nodes(2).Nodes.Add(newNode)
                    Me.treeTableLinks.SelectedNode = newNode
                End If
            Case toolTableLinksIgnore.Name
                If Me.treeFields.SelectedNode Is Nothing = False AndAlso TypeOf Me.treeFields.SelectedNode.Tag Is String AndAlso
                    Me.treeTableLinks.SelectedNode IsNot Nothing Then
                    Dim nParent As TreeNode
                    If Me.treeTableLinks.SelectedNode.Parent Is Nothing Then
                        nParent = Me.treeTableLinks.SelectedNode
                    ElseIf Me.treeTableLinks.SelectedNode.Parent.Parent Is Nothing Then
                        nParent = Me.treeTableLinks.SelectedNode.Parent
                    Else
                        nParent = Me.treeTableLinks.SelectedNode.Parent.Parent
                    End If

                    Dim strTable As String = CType(Me.treeFields.SelectedNode.Tag, String)
                    ' Overwrites the fourth child when present, otherwise appends it, so a node
                    ' with fewer children still gains an ignore entry.
                    If nParent.Nodes.Count > 3 Then
                        nParent.Nodes(3).Text = "Ignore If Included: " & strTable
                        nParent.Nodes(3).Tag = strTable
                        Me.treeTableLinks.SelectedNode = nParent.Nodes(3)
                    Else
                        Dim newNode As New TreeNode("Ignore If Included: " & strTable)
                        newNode.Tag = strTable
                        nParent.Nodes.Add(newNode)
                        Me.treeTableLinks.SelectedNode = newNode
                    End If
                End If
            Case toolTableLinksRemove.Name
                If Me.treeTableLinks.SelectedNode Is Nothing = False Then
                    ' Removes whatever node is selected, including one of the four positional
                    ' children if Remove is triggered on it, which would shift later indexes.
                    Me.treeTableLinks.SelectedNode.Remove()
                End If
        End Select
    End Sub

    Private Sub tree_AfterLabelEdit(sender As Object, e As NodeLabelEditEventArgs) Handles treeLinks.AfterLabelEdit, treeTableLinks.AfterLabelEdit
        ' e.Label is Nothing when the edit is cancelled or unchanged; copying it into Tag is what
        ' lets ConstructData read renamed links.
        If e.Label IsNot Nothing Then e.Node.Tag = e.Label
    End Sub

    ''' <summary>
    ''' Recomputes every button from scratch each time any of the three trees changes selection, so
    ''' the state depends on all three selections together.
    ''' </summary>
    Private Sub tree_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles treeLinks.AfterSelect, treeFields.AfterSelect, treeTableLinks.AfterSelect
        toolLinksRename.Enabled = False
        toolLinksAdd.Enabled = False
        toolLinksRemove.Enabled = False
        toolTableLinksRename.Enabled = False
        toolTableLinksLinkingTable.Enabled = False
        toolTableLinksTableA.Enabled = False
        toolTableLinksTableB.Enabled = False
        toolTableLinksIgnore.Enabled = False
        toolTableLinksRemove.Enabled = False

        ' Rename is allowed only on top-level link nodes, while Remove works on links and on their
        ' entries.
        If treeLinks.SelectedNode Is Nothing = False AndAlso treeLinks.SelectedNode.Parent Is Nothing Then
            toolLinksRename.Enabled = True
        End If
        If treeLinks.SelectedNode Is Nothing = False Then
            toolLinksRemove.Enabled = True
        End If
        If treeTableLinks.SelectedNode Is Nothing = False AndAlso treeTableLinks.SelectedNode.Parent Is Nothing Then
            toolTableLinksRename.Enabled = True
            toolTableLinksRemove.Enabled = True
        End If
        If treeFields.SelectedNode Is Nothing = False Then
            If TypeOf treeFields.SelectedNode.Tag Is SQL.Schema.TableField Then
                If treeLinks.SelectedNode Is Nothing = False Then
                    toolLinksAdd.Enabled = True
                End If
            ElseIf TypeOf treeFields.SelectedNode.Tag Is String Then
                If treeTableLinks.SelectedNode Is Nothing = False Then
                    toolTableLinksLinkingTable.Enabled = True
                    toolTableLinksIgnore.Enabled = True
                    toolTableLinksTableA.Enabled = True
                    toolTableLinksTableB.Enabled = True
                    ' Remove on a depth-2 entry, such as a table inside list A, is enabled only
                    ' while a table is selected in treeFields; for top-level nodes it is set above
                    ' regardless.
                    If treeTableLinks.SelectedNode.Parent Is Nothing = False AndAlso treeTableLinks.SelectedNode.Parent.Parent Is Nothing = False Then
                        toolTableLinksRemove.Enabled = True
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub treeLinks_BeforeLabelEdit(sender As Object, e As NodeLabelEditEventArgs) Handles treeLinks.BeforeLabelEdit
        ' Ties label editing to the Rename button, so only top-level nodes can be renamed, whether
        ' from the button or by clicking the label.
        e.CancelEdit = Not toolLinksRename.Enabled
    End Sub

    Private Sub treeTableLinks_BeforeLabelEdit(sender As Object, e As NodeLabelEditEventArgs) Handles treeTableLinks.BeforeLabelEdit
        e.CancelEdit = Not toolTableLinksRename.Enabled
    End Sub
End Class
