''' <summary>
''' A Windows Forms control that shows one schema's tree of folders and saved searches. It saves
''' that tree to a serialized file in the user folder and lets the user add, edit, rename, copy,
''' remove, drag, import, export, filter and run searches. Initialize sets the schema key that both
''' file paths and every schema lookup use, then loads the user tree, falling back to a backup, a
''' copy of the master tree or a CSV beside it. Add, rename, edit, remove, copy, import and drag
''' first push a cloned snapshot onto the undo stack, then change both the data model and the
''' visible nodes, then go through OnSearchTreeUpdated, which saves before notifying the host.
''' Running a search hands a validated clone to the host through ApplySearch, and the host lends its
''' output tree through RequestOutputTree so the apply buttons can be enabled. The toolbar click
''' handler holds the command logic, and the context menu forwards to it.
''' </summary>
Public Class ctrlSearchTree

#Region "Classes"

    ''' <summary>
    ''' One entry on the undo or redo stack: the action label shown on the Undo and Redo buttons,
    ''' and the tree data to put back. AddUndoOperation stores a clone taken before the change,
    ''' while the undo and redo swap stores the live data it is replacing.
    ''' </summary>
    Private Class UNDO_ITEM
        Public action As String
        Public data As TreeData

        Public Sub New(ByVal strAction As String, ByVal objData As TreeData)
            action = strAction
            data = objData
        End Sub

    End Class

    ''' <summary>
    ''' The object serialized to and from the user's search tree file. It holds the tree data, the
    ''' filter text, the favourites toggle, the recent filter list and a version number. UpdateTree
    ''' compares that version with the master file's version to decide whether the update panel
    ''' appears.
    ''' </summary>
    <Serializable()> Class SearchTreeData
        Public blnFavourites As Boolean
        Public strSearch As String
        Public storedSearches As List(Of String)
        Public Data As TreeData
        Public Version As Integer
        Public Sub New(ByVal objData As TreeData, ByVal search As String, ByVal _storedSearches As List(Of String), ByVal favourites As Boolean, intVersion As Integer)
            Data = objData
            strSearch = search
            storedSearches = _storedSearches
            blnFavourites = favourites
            Version = intVersion
        End Sub

        ''' <summary>
        ''' Builds a single folder that holds only the user-generated searches of this tree, for
        ''' carrying over when the master tree replaces it. It works on clones of the top-level
        ''' children. It first drops every search not marked UserGenerated, at every depth, and then
        ''' drops folders left empty. It returns Nothing when nothing survives.
        ''' </summary>
        Public Function UserGeneratedSearches() As TreeItem
            Dim lst As New List(Of TreeItem)
            For Each item As TreeItem In Data.Children
                lst.Add(item.Clone)
            Next

            ' Walks backwards so that removing an item does not shift the indexes still to be
            ' visited.
            For i As Integer = lst.Count - 1 To 0 Step -1
                Dim item As TreeItem = lst.Item(i)
                If TypeOf item Is ZendaDor.SearchTreeObjects.SearchItem Then
                    If Not CType(item, ZendaDor.SearchTreeObjects.SearchItem).UserGenerated Then
                        lst.Remove(item)
                    End If
                ElseIf TypeOf item Is ZendaDor.SearchTreeObjects.FolderItem Then
                    RemoveNonUserGeneratedChildren(CType(item, ZendaDor.SearchTreeObjects.FolderItem))
                End If
            Next

            ' Removing an empty folder can empty its parent, so passes repeat until one removes
            ' nothing. Example: folder A holds only folder B, which held only a system search.
            ' Pass one removes B, pass two removes A, and pass three finds nothing and ends the
            ' loop.
            Dim blnFound As Boolean = True
            While blnFound
                blnFound = False
                For i As Integer = lst.Count - 1 To 0 Step -1
                    Dim item As TreeItem = lst.Item(i)
                    If TypeOf item Is ZendaDor.SearchTreeObjects.FolderItem Then
                        If CType(item, ZendaDor.SearchTreeObjects.FolderItem).Children.Count = 0 Then
                            lst.Remove(item)
                            blnFound = True
                        Else
                            RemoveEmptyFolders(CType(item, ZendaDor.SearchTreeObjects.FolderItem), blnFound)
                        End If
                    End If
                Next
            End While

            ' Nothing tells btnUpdate_Click there is nothing to carry over, so no empty retrieved
            ' folder is added to the new tree.
            If lst.Count = 0 Then
                Return Nothing
            End If

            Dim objFolder As New ZendaDor.SearchTreeObjects.FolderItem("User Searches (Retrieved)")
            objFolder.Children.AddRange(lst.ToArray)
            Return objFolder
        End Function

        ''' <summary>
        ''' Recursive form of the first filter step: inside this folder and its subfolders, removes
        ''' searches whose UserGenerated flag is off, iterating backwards for safe removal.
        ''' </summary>
        Private Sub RemoveNonUserGeneratedChildren(ByRef item As ZendaDor.SearchTreeObjects.FolderItem)
            For i As Integer = item.Children.Count - 1 To 0 Step -1
                Dim obj As TreeItem = item.Children.Item(i)
                If TypeOf obj Is ZendaDor.SearchTreeObjects.SearchItem Then
                    If Not CType(obj, ZendaDor.SearchTreeObjects.SearchItem).UserGenerated Then
                        item.Children.Remove(obj)
                    End If
                ElseIf TypeOf obj Is ZendaDor.SearchTreeObjects.FolderItem Then
                    RemoveNonUserGeneratedChildren(CType(obj, ZendaDor.SearchTreeObjects.FolderItem))
                End If
            Next
        End Sub

        ''' <summary>
        ''' Removes childless subfolders at any depth below this folder and sets the caller's flag
        ''' whenever it removes one, so that UserGeneratedSearches runs another pass.
        ''' </summary>
        Private Sub RemoveEmptyFolders(ByRef item As ZendaDor.SearchTreeObjects.FolderItem, ByRef blnFoundItem As Boolean)
            For i As Integer = item.Children.Count - 1 To 0 Step -1
                Dim obj As TreeItem = item.Children.Item(i)
                If TypeOf obj Is ZendaDor.SearchTreeObjects.FolderItem Then
                    If CType(obj, ZendaDor.SearchTreeObjects.FolderItem).Children.Count = 0 Then
                        item.Children.Remove(obj)
                        blnFoundItem = True
                    Else
                        RemoveEmptyFolders(CType(obj, ZendaDor.SearchTreeObjects.FolderItem), blnFoundItem)
                    End If
                End If
            Next
        End Sub

        Private Sub CustomSearchRec(ByVal item As TreeItem, ByRef lst As List(Of ZendaDor.SearchTreeObjects.SearchItem))
            If TypeOf item Is ZendaDor.SearchTreeObjects.SearchItem Then
                Dim search As ZendaDor.SearchTreeObjects.SearchItem = CType(item, ZendaDor.SearchTreeObjects.SearchItem)
                If search.UserGenerated Then
                    lst.Add(search.Clone)
                End If
            ElseIf TypeOf item Is ZendaDor.SearchTreeObjects.FolderItem Then
                For Each child As TreeItem In item.Children
                    CustomSearchRec(child, lst)
                Next
            End If
        End Sub

    End Class
#End Region

#Region "Member Variables and Constructor"

    ''' <summary>
    ''' Undo and redo snapshots. A new action clears the redo stack, and undo and redo move entries
    ''' between the two stacks.
    ''' </summary>
    Private UNDO_COLLECTION As New Stack(Of UNDO_ITEM)
    Private REDO_COLLECTION As New Stack(Of UNDO_ITEM)
    ''' <summary>
    ''' Set only by Initialize. Both file paths, the import compatibility check, the long-text check
    ''' and help lookups read it, so nothing that touches them may run before Initialize.
    ''' </summary>
    Private SCHEMAKEY As String
    ''' <summary>
    ''' When False, SaveTree writes nothing, so edits live only in memory for this session.
    ''' </summary>
    Private _allowSave As Boolean = True
    ''' <summary>
    ''' Recent filter strings, newest first, capped at MAX_STORED_ITEMS by toolFilter_LostFocus. The
    ''' list is saved inside SearchTreeData and fills the filter drop-down.
    ''' </summary>
    Private storedSearches As New List(Of String)
    Private MAX_STORED_ITEMS As Integer = 10
    ''' <summary>
    ''' Version stamped into the saved tree. UpdateTree shows the update panel when the master file
    ''' carries a higher number. It can be edited through the version button.
    ''' </summary>
    Private intVersion As Integer = 0

    Public Sub New()
        InitializeComponent()
    End Sub

#End Region

#Region "Properties"

    Public Property ShowEditToolBar() As Boolean
        Get
            Return toolA.Visible
        End Get
        Set(ByVal value As Boolean)
            toolA.Visible = value
        End Set
    End Property

    Public Property SelectedNode() As TreeNode
        Get
            Return tree.SelectedNode
        End Get
        Set(ByVal value As TreeNode)
            tree.SelectedNode = value
        End Set
    End Property
#End Region

#Region "Public Functions"

    ''' <summary>
    ''' Loads the tree for a schema, trying sources in order. First the user file, copied from the
    ''' master if absent. Then a restored backup of the user file. Then a fresh copy of the master
    ''' file. Then a CSV beside the master file. If all of these fail, the user is told and offered
    ''' support contact.
    ''' </summary>
    Public Sub Initialize(ByVal strSchemaKey As String, Optional ByVal allowSave As Boolean = True)
        _allowSave = allowSave

        SCHEMAKEY = strSchemaKey

        ' The keys added here are the names the tree looks images up by. ClosedFolderImage and
        ' OpenFolderImage point at two of them, so a key changed on one side must change on the
        ' other.
        Dim imgList As New ImageList
        imgList.ColorDepth = ColorDepth.Depth32Bit

        tree.ClosedFolderImage = GetType(ZendaDor.SearchTreeObjects.FolderItem).FullName
        tree.OpenFolderImage = "OFOLDER"
        imgList.Images.Add(GetType(ZendaDor.SearchTreeObjects.FolderItem).FullName, My.Resources.folder_closed2)
        imgList.Images.Add("OFOLDER", My.Resources.folder_open2)
        imgList.Images.Add(GetType(ZendaDor.SearchTreeObjects.SearchItem).FullName, My.Resources.search)
        imgList.Images.Add("FAVOURITE", My.Resources.search_favourite)
        tree.ImageList = imgList

        Dim objF As IO.FileInfo = Path_SearchTree()
        Dim objFM As IO.FileInfo = Path_MasterSearchTree()
        ' On first use the user gets a copy of the master tree, because LoadTree below only ever
        ' reads the user path.
        If Not objF.Exists AndAlso objFM.Exists Then
            objF = objFM.CopyTo(objF.FullName, True)
            ' A copied file may keep the master's read-only attribute. Clearing it lets SaveTree
            ' overwrite the user file later.
            objF.IsReadOnly = False
        End If
        ' A backup is taken only after a successful typed load, so the backup never captures an
        ' unreadable file.
        Dim objTreeData As SearchTreeData = LoadTree(objF, True)
        If objTreeData Is Nothing Then
            'One last attempt to recover the search tree
            If FileOperations.FileOperations.RestoreBackup(objF) Then
                ' The reload only happens when the restore reports success. Otherwise the code
                ' falls through to the master copy.
                objTreeData = LoadTree(objF, True)
            End If
            If objTreeData Is Nothing Then
                If objFM.Exists Then
                    'There are no user searches, but there are system searches
                    objF = objFM.CopyTo(objF.FullName, True)
                    objF.IsReadOnly = False
                    ' Overwrites the unreadable user file with the master, which loses the user's
                    ' own searches but gives a working tree.
                    objTreeData = LoadTree(objF, True)
                End If
                ' The master search tree is shipped as text (Data\<key>.searchtree.csv, the Load from file format).
                If objTreeData Is Nothing AndAlso IO.File.Exists(objFM.FullName & ".csv") Then
                    Dim objCsvData As TreeData = SearchTreeDataFromFile(objFM.FullName & ".csv")
                    ' A tree built from the CSV starts with an empty filter, no recent filters,
                    ' favourites off and version zero.
                    If objCsvData IsNot Nothing Then objTreeData = New SearchTreeData(objCsvData, "", New List(Of String), False, 0)
                End If
                If objTreeData Is Nothing Then
                    ' The second button is Contact Support. Any other answer just leaves the
                    ' control without a tree.
                    If Main.MessageBox(Me.ParentForm, "ctrlSearchTree.noSearchTree", "No Search Tree File", frmMessage.enumMessage.typExclamation, "No search data exists for this database type. Please contact ZendaDor Support to help you fix this problem.", frmMessage.enumButton.Button1, "Cancel", "Contact Support", "", "", False) = frmMessage.enumButton.Button2 Then
                        Dim strSubject As String = "ZendaDor Support Request"
                        Dim strBody As String = "Error Message: ctrlSearchTree.noSearchTree. Missing Search Tree: " & SCHEMAKEY
                        Main.ContactSupport(strSubject, strBody)
                    End If
                End If
            End If
        End If

        ' When every source fails, UpdateTree is skipped and the tree view keeps whatever data it
        ' already had.
        If objTreeData IsNot Nothing Then
            UpdateTree(objTreeData)
        End If
    End Sub

    ''' <summary>
    ''' Pushes a loaded SearchTreeData into the view and the control's state, redraws, and then
    ''' decides whether to show the update panel. The recent-filter list is replaced only when the
    ''' loaded one is present; otherwise the current list stays.
    ''' </summary>
    Public Sub UpdateTree(objData As SearchTreeData)
        tree.Data = objData.Data
        toolFilter.Text = objData.strSearch
        toolFavourites.Checked = objData.blnFavourites
        If objData.storedSearches IsNot Nothing Then storedSearches = objData.storedSearches
        intVersion = objData.Version
        DrawTree()

        ' The master is read without a backup. Example: master version 3 and loaded version 2
        ' shows the panel, while an equal version or a missing master hides it.
        Dim objFMsys As SearchTreeData = LoadTree(Path_MasterSearchTree(), False)
        If objData IsNot Nothing Then
            If objFMsys IsNot Nothing Then
                pnlUpdate.Visible = objFMsys.Version > objData.Version
            Else
                pnlUpdate.Visible = False
            End If
        Else
            pnlUpdate.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Public hook for the host to flush the tree to disk when the control is closing. It respects
    ''' _allowSave like every other save.
    ''' </summary>
    Public Sub Close()
        SaveTree()
    End Sub

    ''' <summary>
    ''' Parses the CSV tree format into a new TreeData. The line types are FOLDER,id,name for a
    ''' top-level folder; FOLDERSUB,parentId,id,name for a nested folder; and
    ''' SEARCH,folderId,table,field,typeCode,name, followed by optional favourite and user-generated
    ''' flags. Any exception shows a message and returns Nothing, so callers keep their current
    ''' tree.
    ''' </summary>
    Public Function SearchTreeDataFromFile(ByVal strPath As String) As TreeData
        Dim data As New TreeData
        Try

            Using reader As New System.IO.StreamReader(strPath)
                ' Lines are split on CrLf only. A file with bare LF line endings arrives as a
                ' single line.
                Dim lines As String() = Split(reader.ReadToEnd, ControlChars.CrLf)
                Dim objFolder As New Dictionary(Of String, TreeItem)
                Dim objSubFolder As New Dictionary(Of String, TreeItem)
                For Each line As String In lines
                    ' Blank lines and lines starting with a semicolon are skipped as comments.
                    If line.Length > 0 AndAlso line.Substring(0, 1) <> ";" Then
                        ' Fields are split on every comma with no quoting, so a folder or search
                        ' name cannot contain a comma.
                        Dim fields As String() = Split(line, ",")
                        If fields.Count > 0 Then
                            Select Case fields(0)
                                Case "FOLDER"
                                    '"Folder,<id>,<descrip>"
                                    If fields.Count > 2 AndAlso Not objFolder.ContainsKey(fields(1)) Then
                                        Dim objF As New ZendaDor.SearchTreeObjects.FolderItem(fields(2))
                                        objFolder.Add(fields(1), objF)
                                        'Add to root node
                                        data.Children.Add(objF)
                                    End If
                                Case "FOLDERSUB"
                                    '"Folder,<Parentid>,<id>,<descrip>"
                                    If fields.Count > 3 AndAlso Not objSubFolder.ContainsKey(fields(2)) Then
                                        Dim objF As New ZendaDor.SearchTreeObjects.FolderItem(fields(3))
                                        objSubFolder.Add(fields(2), objF)
                                        If objFolder.ContainsKey(fields(1)) Then
                                            objFolder.Item(fields(1)).Children.Add(objF)
                                        ElseIf objSubFolder.ContainsKey(fields(1)) Then
                                            objSubFolder.Item(fields(1)).Children.Add(objF)
                                        End If
                                    End If
                                Case "SEARCH"
                                    ' Lines with fewer than six fields are skipped silently. The
                                    ' expression value becomes the bracketed table and field
                                    ' reference.
                                    If fields.Count > 5 Then
                                        Dim strTable As String = fields(2)
                                        Dim strField As String = fields(3)
                                        Dim expr As New SQL.Search.SQLExpression
                                        expr.Name = fields(5)
                                        expr.Value = "[" & strTable & "].[" & strField & "]"
                                        ' Negative codes select the three custom frequency types.
                                        ' Any other number is read as an OleDbType value. A
                                        ' non-numeric code throws in CInt, which rejects the whole
                                        ' file.
                                        Select Case CInt(fields(4))
                                            Case -1
                                                expr.Type = SQL.Search.typExpression.typCUSTOMFREQRANGE
                                            Case -2
                                                expr.Type = SQL.Search.typExpression.typCUSTOMFREQRANGEMERGE
                                            Case -3
                                                expr.Type = SQL.Search.typExpression.typCUSTOMFREQBAND
                                            Case Else
                                                ' Example: the line SEARCH,F1,Orders,Total,5,Order
                                                ' Total,1 gives code 5, which is OleDbType.Double,
                                                ' so the type is numeric and the value is
                                                ' [Orders].[Total]. Field seven is 1, so the search
                                                ' is a favourite. With no eighth field,
                                                ' UserGenerated stays False.
                                                Select Case CType(CInt(fields(4)), OleDb.OleDbType)
                                                    Case OleDb.OleDbType.WChar
                                                        expr.Type = SQL.Search.typExpression.typString
                                                    Case OleDb.OleDbType.Boolean
                                                        expr.Type = SQL.Search.typExpression.typBoolean
                                                    Case OleDb.OleDbType.Currency
                                                        expr.Type = SQL.Search.typExpression.typNumeric
                                                    Case OleDb.OleDbType.Date
                                                        expr.Type = SQL.Search.typExpression.typDate
                                                    Case OleDb.OleDbType.UnsignedTinyInt
                                                        expr.Type = SQL.Search.typExpression.typInteger
                                                    Case OleDb.OleDbType.SmallInt
                                                        expr.Type = SQL.Search.typExpression.typInteger
                                                    Case OleDb.OleDbType.Integer
                                                        expr.Type = SQL.Search.typExpression.typInteger
                                                    Case OleDb.OleDbType.Single
                                                        expr.Type = SQL.Search.typExpression.typNumeric
                                                    Case OleDb.OleDbType.Double
                                                        expr.Type = SQL.Search.typExpression.typNumeric
                                                    Case OleDb.OleDbType.Numeric
                                                        expr.Type = SQL.Search.typExpression.typNumeric
                                                    Case Else
                                                        ' This throw lands in the Catch below, so one
                                                        ' unsupported type code discards every line already
                                                        ' parsed.
                                                        Throw New Exception("Data type is not supported")
                                                End Select
                                        End Select
                                        Dim objS As New ZendaDor.SearchTreeObjects.SearchItem(fields(5), fields(5), expr)
                                        objS.Favourite = False
                                        ' The flags count only when the field is exactly 1. Any
                                        ' other text, or a missing field, leaves them False.
                                        If fields.Count > 6 AndAlso fields(6) = "1" Then
                                            objS.Favourite = True
                                        End If
                                        objS.UserGenerated = False
                                        If fields.Count > 7 AndAlso fields(7) = "1" Then
                                            objS.UserGenerated = True
                                        End If
                                        ' A search whose folder id matches no folder is built but
                                        ' never added, so it is dropped.
                                        If objFolder.ContainsKey(fields(1)) Then
                                            objFolder.Item(fields(1)).Children.Add(objS)
                                        ElseIf objSubFolder.ContainsKey(fields(1)) Then
                                            objSubFolder.Item(fields(1)).Children.Add(objS)
                                        End If
                                    End If
                            End Select
                        End If
                    End If
                Next
            End Using
        Catch ex As Exception
            Main.MessageBox(Nothing, "ctrlSearchTree.SearchTreeDataFromFile.Error", "Error Occurred", frmMessage.enumMessage.typError, "The following error occurred importing search tree data from file: " & ex.Message, frmMessage.enumButton.Button1, "OK", "", "", "", False)
            Return Nothing
        End Try

        Return data
    End Function

    ''' <summary>
    ''' Public entry for the host to add a search it built. It pushes an undo snapshot before
    ''' AddItemIntoTree changes the data, so the insertion can be undone.
    ''' </summary>
    Public Sub AddSearch(ByVal obj As ZendaDor.SQL.Search)
        AddUndoOperation("Add Search")
        AddItemIntoTree(tree.Data, tree, New ZendaDor.SearchTreeObjects.SearchItem(obj, True, True))
    End Sub

    ''' <summary>
    ''' Public wrapper so the host can refresh button states, for example after its output tree
    ''' selection changes, since Apply depends on it.
    ''' </summary>
    Public Sub UpdateMenuButtons()
        UpdateButtons()
    End Sub

#End Region

#Region "Raise Events"

    Public Event AfterSelect As EventHandler(Of NodeEventArgs)
    Public Event SearchTreeUpdated As EventHandler(Of SearchTreeUpdatedEventArgs)
    Public Event ApplySearch As EventHandler(Of SearchEventArgs)
    Public Event ApplySearchToAllChildren As EventHandler(Of SearchEventArgs)
    Public Event RequestOutputTree As EventHandler(Of OutputTreeEventArgs)

    Public Class NodeEventArgs
        Inherits EventArgs

        Private _node As TreeNode
        Public Property node() As TreeNode
            Get
                Return _node
            End Get
            Set(ByVal Value As TreeNode)
                _node = Value
            End Set
        End Property

        Public Sub New(ByVal _node As TreeNode)
            node = _node
        End Sub
    End Class

    Public Class SearchTreeUpdatedEventArgs
        Inherits EventArgs

        Private _obj As SearchTreeData
        Public Property obj() As SearchTreeData
            Get
                Return _obj
            End Get
            Set(ByVal Value As SearchTreeData)
                _obj = Value
            End Set
        End Property

        Public Sub New(ByVal _obj As SearchTreeData)
            obj = _obj
        End Sub
    End Class

    Public Class SearchEventArgs
        Inherits EventArgs

        Private _obj As ZendaDor.SearchTreeObjects.SearchItem
        Public Property obj() As ZendaDor.SearchTreeObjects.SearchItem
            Get
                Return _obj
            End Get
            Set(ByVal Value As ZendaDor.SearchTreeObjects.SearchItem)
                _obj = Value
            End Set
        End Property

        Private _orig As ZendaDor.SearchTreeObjects.SearchItem
        Public Property orig() As ZendaDor.SearchTreeObjects.SearchItem
            Get
                Return _orig
            End Get
            Set(ByVal Value As ZendaDor.SearchTreeObjects.SearchItem)
                _orig = Value
            End Set
        End Property

        Public Sub New(ByVal _orig As ZendaDor.SearchTreeObjects.SearchItem, ByVal _obj As ZendaDor.SearchTreeObjects.SearchItem)
            orig = _orig
            obj = _obj
        End Sub
    End Class

    Public Class OutputTreeEventArgs
        Inherits EventArgs

        Private _obj As ctrlOutputTree
        Public Property obj() As ctrlOutputTree
            Get
                Return _obj
            End Get
            Set(ByVal Value As ctrlOutputTree)
                _obj = Value
            End Set
        End Property

        Public Sub New(ByVal _obj As ctrlOutputTree)
            obj = _obj
        End Sub
    End Class

    Protected Overridable Sub OnAfterSelect(ByVal e As NodeEventArgs)
        RaiseEvent AfterSelect(Me, e)
    End Sub

    ''' <summary>
    ''' Saves before raising, so handlers always see a tree already on disk.
    ''' </summary>
    Protected Overridable Sub OnSearchTreeUpdated(ByVal e As SearchTreeUpdatedEventArgs)
        SaveTree()
        RaiseEvent SearchTreeUpdated(Me, e)
    End Sub

    ''' <summary>
    ''' Raises first and saves after, so anything the handlers change on the tree is persisted too.
    ''' </summary>
    Protected Overridable Sub OnApplySearch(ByVal e As SearchEventArgs)
        RaiseEvent ApplySearch(Me, e)
        SaveTree()
    End Sub

    Protected Overridable Sub OnApplySearchToAllChildren(ByVal e As SearchEventArgs)
        RaiseEvent ApplySearchToAllChildren(Me, e)
        SaveTree()
    End Sub

    ''' <summary>
    ''' Handlers are expected to fill e.obj with their output tree. If no handler fills it,
    ''' UpdateButtons leaves Apply disabled.
    ''' </summary>
    Protected Overridable Sub OnRequestOutputTree(ByVal e As OutputTreeEventArgs)
        RaiseEvent RequestOutputTree(Me, e)
    End Sub

#End Region

#Region "Private Functions"

    ''' <summary>
    ''' Snapshot of the current view state for saving or for event arguments. It passes the live
    ''' tree data and the live recent-filter list, not copies.
    ''' </summary>
    Private Function RetrieveSearchTreeData() As SearchTreeData
        Return New SearchTreeData(tree.Data, toolFilter.Text, storedSearches, toolFavourites.Checked, intVersion)
    End Function

    ''' <summary>
    ''' Returns Nothing when the file is missing, fails to deserialize, or holds some other type.
    ''' Exceptions are swallowed, so callers only test for Nothing.
    ''' </summary>
    Private Function LoadTree(ByVal objFile As IO.FileInfo, ByVal blnCreateBackupOnSuccess As Boolean) As SearchTreeData
        If objFile.Exists Then
            Try
                Dim objData = LoadFromSerialization(objFile.FullName, Nothing)
                If TypeOf objData Is SearchTreeData Then
                    If blnCreateBackupOnSuccess Then
                        FileOperations.FileOperations.CreateBackup(objFile)
                    End If
                    Return CType(objData, SearchTreeData)
                End If
            Catch ex As Exception

            End Try
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Always writes to the user path, never to the master file.
    ''' </summary>
    Private Sub SaveTree()
        If _allowSave Then
            Dim strFile As String = Path_SearchTree.FullName
            Dim objData As SearchTreeData = RetrieveSearchTreeData()
            SaveToSerialization(strFile, objData)
        End If
    End Sub

    ''' <summary>
    ''' Places a new item by the current selection. With nothing selected, it goes at the root. With
    ''' a folder selected, it goes inside the folder. With a search selected, it goes directly below
    ''' that search under the same parent. The data model and the visible nodes are updated side by
    ''' side, so no full redraw is needed.
    ''' </summary>
    Private Sub AddItemIntoTree(ByVal data As TreeData, ByVal tree As TreeView, ByVal obj As TreeItem)
        If obj IsNot Nothing Then
            Dim currentNode As TreeNode = tree.SelectedNode
            Dim currentItem As TreeItem = Nothing
            If currentNode IsNot Nothing AndAlso TypeOf currentNode.Tag Is TreeItem Then currentItem = CType(currentNode.Tag, TreeItem)
            Dim parentItem As TreeItem = Nothing
            ' The parent item is needed because InsertItem positions relative to both the parent
            ' and the selected item.
            If currentNode IsNot Nothing AndAlso currentNode.Parent IsNot Nothing AndAlso TypeOf currentNode.Parent.Tag Is TreeItem Then parentItem = CType(currentNode.Parent.Tag, TreeItem)

            Dim nodeNew As TreeNode

            With obj
                ' The new node is built before insertion, so the same node object is both inserted
                ' and then selected below.
                nodeNew = .ToNodes(Nothing)
            End With

            If currentItem Is Nothing Then
                data.InsertItem(obj, Nothing, Nothing, ctrlTreeViewExtended.ArrangeType.Into)
                tree.Nodes.Add(nodeNew)
            Else
                Select Case currentItem.GetType.ToString
                    Case GetType(ZendaDor.SearchTreeObjects.FolderItem).ToString
                        data.InsertItem(obj, parentItem, currentItem, ctrlTreeViewExtended.ArrangeType.Into)
                        currentNode.Nodes.Add(nodeNew)
                    Case GetType(ZendaDor.SearchTreeObjects.SearchItem).ToString
                        data.InsertItem(obj, parentItem, currentItem, ctrlTreeViewExtended.ArrangeType.Below)

                        ' A root-level search has no parent node, so the insertion goes into the
                        ' tree's own node collection at the next index.
                        If currentNode.Parent Is Nothing Then
                            tree.Nodes.Insert(currentNode.Index + 1, nodeNew)
                        Else
                            currentNode.Parent.Nodes.Insert(currentNode.Index + 1, nodeNew)
                        End If

                    Case Else
                        Throw New Exception("Type of selected node not covered.")

                End Select
            End If

            ' Starting a label edit sends the new item through PerformLabelEdit when editing ends,
            ' and that saves the tree even if the user keeps the default name.
            tree.SelectedNode = nodeNew
            nodeNew.BeginEdit()
        End If
    End Sub

    ''' <summary>
    ''' Swaps a node for a new one built from the item. It inserts the new node at the old node's
    ''' index, which pushes the old one down, then removes the old node and selects the new one.
    ''' Inserting first keeps the index valid. The removal raises an update, and a second update
    ''' follows.
    ''' </summary>
    Private Sub ReplaceItemInTree(ByVal data As TreeData, ByVal tree As TreeView, ByVal node As TreeNode, ByVal item As TreeItem)
        Dim nodeNew As TreeNode
        With item
            nodeNew = .ToNodes(Nothing)
        End With

        If node.Parent Is Nothing Then
            data.InsertItem(item, Nothing, Nothing, ctrlTreeViewExtended.ArrangeType.Into)
            tree.Nodes.Insert(node.Index, nodeNew)
        Else
            data.InsertItem(item, node.Parent.Tag, node.Tag, ctrlTreeViewExtended.ArrangeType.Below)
            node.Parent.Nodes.Insert(node.Index, nodeNew)
        End If

        RemoveItemFromTree(data, tree, node)
        tree.SelectedNode = nodeNew
        OnSearchTreeUpdated(New SearchTreeUpdatedEventArgs(RetrieveSearchTreeData))

    End Sub

    Private Sub RemoveItemFromTree(ByVal data As TreeData, ByVal tree As TreeView, ByVal node As TreeNode)
        ' Ignores nodes not shown in this tree, so a stale node cannot strip items from the data.
        If node Is Nothing OrElse node.TreeView IsNot tree Then Exit Sub
        Dim item As TreeItem = node.Tag
        Dim parentItem As TreeItem = Nothing
        If node.Parent IsNot Nothing Then parentItem = node.Parent.Tag

        ' Root items have no parent node, so Nothing is passed as the parent.
        data.RemoveItem(parentItem, item)

        'Remove from the screen
        node.Remove()

        OnSearchTreeUpdated(New SearchTreeUpdatedEventArgs(RetrieveSearchTreeData))
    End Sub

    ''' <summary>
    ''' Must be called before the data changes, because it clones the current tree as the state to
    ''' go back to. Any new action clears redo, so redo only follows a run of undos.
    ''' </summary>
    Private Sub AddUndoOperation(ByVal strType As String, Optional ByVal objTreeData As TreeData = Nothing)
        If objTreeData Is Nothing Then objTreeData = tree.Data.Clone
        UNDO_COLLECTION.Push(New UNDO_ITEM(strType, objTreeData))
        REDO_COLLECTION.Clear()
        UpdateUndoRedoButtons()
    End Sub

    ''' <summary>
    ''' Redraws with painting suspended. While filter text is present, it expands everything so
    ''' matches inside folders are visible, then scrolls the selection, or else the first node, into
    ''' view.
    ''' </summary>
    Private Sub DrawTree()
        tree.BeginUpdate()
        tree.DrawTree()
        If toolFilter.Text <> "" Then
            tree.ExpandAll()
        End If
        If tree.SelectedNode Is Nothing Then
            If tree.Nodes.Count > 0 Then
                tree.Nodes.Item(0).EnsureVisible()
            End If
        Else
            tree.SelectedNode.EnsureVisible()
        End If
        tree.EndUpdate()
    End Sub

    ''' <summary>
    ''' Prepares an imported item for this schema. Searches incompatible with the schema return
    ''' Nothing and are removed from their folder and listed. Compatible searches are marked
    ''' user-generated. A folder left with no children returns Nothing, so it is removed from its
    ''' parent in turn. Example: a folder with compatible search X and incompatible search Y keeps
    ''' X, and Y is listed.
    ''' </summary>
    Private Function RecImportCompatibility(ByRef obj As TreeItem, ByRef lstItemsRemoved As List(Of TreeItem)) As TreeItem
        If TypeOf obj Is ZendaDor.SearchTreeObjects.FolderItem Then
            With CType(obj, ZendaDor.SearchTreeObjects.FolderItem)
                For i As Integer = .Children.Count - 1 To 0 Step -1
                    If RecImportCompatibility(.Children(i), lstItemsRemoved) Is Nothing Then
                        ' The clone is taken before RemoveAt, while the index still points at the
                        ' item.
                        lstItemsRemoved.Add(.Children(i).Clone)
                        .Children.RemoveAt(i)
                    End If
                Next
                ' A folder that was empty before import also returns Nothing here, so importing an
                ' empty folder is refused.
                If .Children.Count = 0 Then
                    Return Nothing
                End If
            End With
        ElseIf TypeOf obj Is ZendaDor.SearchTreeObjects.SearchItem Then
            If CType(obj, ZendaDor.SearchTreeObjects.SearchItem).Data.CompatibleWithSchema(SCHEMAS.Item(SCHEMAKEY)) Then
                ' Imported searches become user-generated, so they can be edited and removed like
                ' the user's own.
                CType(obj, ZendaDor.SearchTreeObjects.SearchItem).UserGenerated = True
                Return obj
            Else
                Return Nothing
            End If
        End If

        ' Items that are neither folders nor searches pass through unchanged.
        Return obj
    End Function

    ''' <summary>
    ''' Runs the search on a node. Folders and empty selections do nothing. The host receives the
    ''' stored search as orig and a validated clone as obj. Prompt answers go into the clone, so the
    ''' stored search keeps its prompts.
    ''' </summary>
    Private Sub PerformSearch(ByVal node As TreeNode, Optional ByVal blnAllChildren As Boolean = False)
        If node Is Nothing Then Exit Sub
        If TypeOf node.Tag Is SearchTreeObjects.SearchItem Then
            Dim obj As SearchTreeObjects.SearchItem = node.Tag
            Dim search As SearchTreeObjects.SearchItem = obj.Clone
            Dim lst As New List(Of String)
            If search.Validate(lst) Then
                If search.ContainsLongText(SCHEMAS.Item(SCHEMAKEY)) Then
                    ' Informational only: the search still runs after this notice.
                    MessageBoxChkShow(Me.ParentForm, "ctrlSearchTree.PerformSearch.ContainsLongText", "Long Text Search", frmMessage.enumMessage.typInformation, "Please note that for searches that contain long text fields as output for cases where there are results greater than 255 characters in length, Microsoft Access can raise an error comparing the results, and ZendaDor is therefore unable to output the results." & vbCrLf & vbCrLf & "ZendaDor will also only output the first 255 characters of any result, and is therefore also unable to perform further searches from any long text result that is greater than 255 characters in length.", frmMessage.enumButton.Button1, "OK", "", "")
                End If
                If search.ContainsPrompt() Then
                    Using frmS As New frmSearchPrompt
                        frmS.Initialize(search.Data)
                        ' Cancelling the prompt dialog drops the run entirely, and no event is
                        ' raised.
                        If frmS.ShowDialog = DialogResult.OK Then
                            search.Data = frmS.Data
                            If blnAllChildren Then
                                OnApplySearchToAllChildren(New SearchEventArgs(obj, search))
                            Else
                                OnApplySearch(New SearchEventArgs(obj, search))
                            End If
                        End If
                    End Using
                Else
                    If blnAllChildren Then
                        OnApplySearchToAllChildren(New SearchEventArgs(obj, search))
                    Else
                        OnApplySearch(New SearchEventArgs(obj, search))
                    End If
                End If
            Else
                Dim strErrors As String = Join(lst.ToArray, vbCrLf)
                ' The only difference between the branches is singular or plural wording.
                If lst.Count > 1 Then
                    Main.MessageBox(Me.ParentForm, "ctrlSearchTree.PerformSearch.SearchFailedValidation", "Invalid Search", frmMessage.enumMessage.typExclamation, "The search was unable to be performed. The following errors were found with the search: " & vbCrLf & vbCrLf & strErrors, frmMessage.enumButton.Button1, "OK", "", "", "", False)
                Else
                    Main.MessageBox(Me.ParentForm, "ctrlSearchTree.PerformSearch.SearchFailedValidation", "Invalid Search", frmMessage.enumMessage.typExclamation, "The search was unable to be performed. The following error was found with the search: " & vbCrLf & vbCrLf & strErrors, frmMessage.enumButton.Button1, "OK", "", "", "", False)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' User copy of the tree. The master copy uses the same file name under the data folder.
    ''' </summary>
    Private Function Path_SearchTree() As IO.FileInfo
        Return New IO.FileInfo(IO.Path.Combine(PATH_USER.FullName, SCHEMAKEY & ".searchtree"))
    End Function

    Private Function Path_MasterSearchTree() As IO.FileInfo
        Return New IO.FileInfo(IO.Path.Combine(PATH_DATA.FullName, SCHEMAKEY & ".searchtree"))
    End Function

    Protected Overrides Sub OnCreateControl()
        MyBase.OnCreateControl()
    End Sub

#End Region

#Region "Private Subs and Control Events"

    Private Sub tree_AfterLabelEdit(sender As System.Object, e As System.Windows.Forms.NodeLabelEditEventArgs) Handles tree.AfterLabelEdit
        PerformLabelEdit(e)
    End Sub

    ''' <summary>
    ''' Commits a label edit to the item and saves. e.Label is Nothing when the edit ends without a
    ''' change. The node text is then kept and no undo entry is pushed, but the save still runs so
    ''' newly added items are stored.
    ''' </summary>
    Private Sub PerformLabelEdit(e As System.Windows.Forms.NodeLabelEditEventArgs)
        If e.Node IsNot Nothing AndAlso TypeOf e.Node.Tag Is TreeItem Then
            Dim item As TreeItem = CType(e.Node.Tag, TreeItem)
            Dim strName As String
            If e.Label Is Nothing Then
                'Allow creation of folder with "" name
                strName = e.Node.Text
            Else
                AddUndoOperation("Rename")
                strName = e.Label
            End If

            Select Case item.GetType.Name
                Case GetType(ZendaDor.SearchTreeObjects.FolderItem).Name
                    Dim obj As ZendaDor.SearchTreeObjects.FolderItem = item
                    obj.Name = strName
                Case GetType(ZendaDor.SearchTreeObjects.SearchItem).Name
                    Dim obj As ZendaDor.SearchTreeObjects.SearchItem = item
                    obj.Name = strName
                    ' A search with exactly one output and no criteria also renames that output,
                    ' so the two names stay in step.
                    If obj.Data.Output.Count = 1 AndAlso obj.Data.Criteria Is Nothing Then
                        obj.Data.Output.Item(0).Name = strName
                    End If
                ' Any other tag type throws rather than leaving the data and the label out of
                ' step.
                Case Else
                    Throw New Exception("Unknown node type in search tree, cannot rename")
            End Select

            OnSearchTreeUpdated(New SearchTreeUpdatedEventArgs(RetrieveSearchTreeData))
        End If
    End Sub

    Private Sub tree_BeforeLabelEdit(sender As System.Object, e As System.Windows.Forms.NodeLabelEditEventArgs) Handles tree.BeforeLabelEdit
        e.CancelEdit = Not ValidateLabelEdit()
    End Sub

    Private Function ValidateLabelEdit() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Decides visibility for one item while the tree draws. With Favourites on, non-favourite
    ''' searches hide. Otherwise, or for a favourite, a non-folder item hides unless its text
    ''' matches the filter. Any item with visible children is shown. A folder with no visible
    ''' children hides whenever either filter is active.
    ''' </summary>
    Private Sub tree_PerformFilter(sender As Object, e As ctrlTreeViewExtendedFilterable.FilterEventArgs) Handles tree.PerformFilter
        If toolFavourites.Checked AndAlso TypeOf e.obj Is SearchTreeObjects.SearchItem AndAlso Not CType(e.obj, SearchTreeObjects.SearchItem).Favourite Then
            e.obj.IsFiltered = True
        ElseIf toolFilter.Text <> "" AndAlso Not TypeOf e.obj Is SearchTreeObjects.FolderItem Then
            ' toolFilter_TextChanged strips the text down to letters, digits, spaces, slashes,
            ' hyphens and dots. Escaping hyphen and dot makes the pattern a plain case-insensitive
            ' substring match.
            Dim strWC As String = toolFilter.Text
            strWC = strWC.Replace("-", "\-")
            strWC = strWC.Replace(".", "\.")
            Dim reg As New Text.RegularExpressions.Regex(strWC, System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            e.obj.IsFiltered = Not reg.IsMatch(e.obj.ToString)
        End If
        ' Applied after the own-match rules, so a folder or search with matching descendants stays
        ' visible.
        If e.blnVisibleChildren Then e.obj.IsFiltered = False

        If (toolFilter.Text <> "" OrElse toolFavourites.Checked) AndAlso TypeOf e.obj Is SearchTreeObjects.FolderItem And Not e.blnVisibleChildren Then
            e.obj.IsFiltered = True
        End If

    End Sub

    Private Sub tree_ValidateDragDrop(sender As System.Object, e As ZendaDor.ctrlTreeViewExtended.ValidateEventArgs) Handles tree.ValidateDragDrop
        ' Any node may be dropped above or below another, but never into a search, so searches
        ' cannot gain children.
        e.blnAllowAboveBelow = True
        If e.nodeTo IsNot Nothing AndAlso TypeOf e.nodeTo.Tag Is SearchTreeObjects.SearchItem Then
            e.blnAllowInto = False
        End If
    End Sub

    Private Sub tree_DoubleClick(sender As Object, e As EventArgs) Handles tree.DoubleClick
        ' Double-click runs the selected search, and then the buttons are refreshed because
        ' running can change what Apply allows.
        PerformSearch(tree.SelectedNode)
        UpdateButtons()
    End Sub

    Private Sub tree_AfterSelect(sender As Object, e As System.Windows.Forms.TreeViewEventArgs) Handles tree.AfterSelect
        UpdateButtons()
        OnAfterSelect(New NodeEventArgs(e.Node))
    End Sub

    ''' <summary>
    ''' The snapshot is taken before the tree moves the node, so undo restores the pre-drag order.
    ''' The save follows in PerformedDragDrop.
    ''' </summary>
    Private Sub tree_BeforePerformDragDrop(sender As Object, e As ZendaDor.ctrlTreeViewExtended.BeforeEventArgs) Handles tree.BeforePerformDragDrop
        AddUndoOperation("Drag Drop")
    End Sub

    Private Sub tree_PerformedDragDrop(sender As Object, e As ctrlTreeViewExtended.PerformedEventArgs) Handles tree.PerformedDragDrop
        OnSearchTreeUpdated(New SearchTreeUpdatedEventArgs(RetrieveSearchTreeData))
    End Sub

    Private Sub tree_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles tree.MouseUp
        ' Selects whatever is under the pointer, including nothing on blank space. When the
        ' selection becomes empty, the buttons are refreshed here directly.
        tree.SelectedNode = tree.HitTest(e.Location).Node
        If tree.SelectedNode Is Nothing Then UpdateButtons()
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            context.Show(tree.PointToScreen(e.Location))
        End If
    End Sub

    Private Sub tree_KeyDown(sender As Object, e As KeyEventArgs) Handles tree.KeyDown
        If e.KeyCode = Keys.F1 Then
            ' F1 opens help only for a search with exactly one output, since help is looked up per
            ' output.
            If tree.SelectedNode IsNot Nothing AndAlso tree.SelectedNode.Tag IsNot Nothing AndAlso TypeOf tree.SelectedNode.Tag Is SearchTreeObjects.SearchItem Then
                Dim search As SearchTreeObjects.SearchItem = CType(tree.SelectedNode.Tag, SearchTreeObjects.SearchItem)
                If search.Data.Output IsNot Nothing AndAlso search.Data.Output.Count = 1 Then
                    OpenHelp(Me.ParentForm, SCHEMAKEY, search.Data.Output.Item(0))
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the drop-down from storedSearches each time it opens, newest first.
    ''' </summary>
    Private Sub toolFilter_DropDown(sender As Object, e As EventArgs) Handles toolFilter.DropDown
        toolFilter.Items.Clear()
        For Each item As String In storedSearches
            toolFilter.Items.Add(item)
        Next
    End Sub

    ''' <summary>
    ''' Keeps storedSearches as a most-recent-first list without duplicates. Example: with ten
    ''' entries and a new text, the text goes to index 0, making eleven, and RemoveRange drops index
    ''' 10, the oldest. A text already present just moves to the front.
    ''' </summary>
    Private Sub toolFilter_LostFocus(sender As Object, e As System.EventArgs) Handles toolFilter.LostFocus
        If toolFilter.Text = "" Then Exit Sub
        Dim found As String = toolFilter.Text
        If storedSearches.Contains(found) Then storedSearches.Remove(found)
        storedSearches.Insert(0, found)
        If storedSearches.Count > MAX_STORED_ITEMS Then storedSearches.RemoveRange(MAX_STORED_ITEMS, storedSearches.Count - MAX_STORED_ITEMS)
    End Sub

    ''' <summary>
    ''' Replaces the user tree with the master tree while keeping the user's own searches.
    ''' UpdateTree adopts the master's version, which hides the update panel, and then the result is
    ''' saved.
    ''' </summary>
    Private Sub btnUpdate_Click(sender As System.Object, e As System.EventArgs) Handles btnUpdate.Click
        Dim userSearch As TreeItem = RetrieveSearchTreeData.UserGeneratedSearches()

        Dim obj As SearchTreeData = LoadTree(Path_MasterSearchTree(), False)
        ' The retrieved folder is appended at the root of the master tree.
        If userSearch IsNot Nothing Then obj.Data.Children.Add(userSearch)
        UpdateTree(obj)

        OnSearchTreeUpdated(New SearchTreeUpdatedEventArgs(RetrieveSearchTreeData))
        If userSearch IsNot Nothing Then
            MessageBoxChkShow(Me.ParentForm, "ctrlSearchTree.btnUpdate.UserGeneratedData", "User Generated Searches", frmMessage.enumMessage.typInformation, "The searches that you have generated have been automatically retrieved from the old search tree and moved into the 'User Searches (Retrieved)' folder.", frmMessage.enumButton.Button1, "OK", "", "")
        End If
    End Sub

#End Region

#Region "Menu Buttons"

    ''' <summary>
    ''' True when the node is a non-user-generated search, or a folder holding one at any depth. An
    ''' empty folder gives False. UpdateButtons uses this to block removing folders that contain
    ''' system searches.
    ''' </summary>
    Private Function RecCheckFolderUG(ByVal node As TreeNode) As Boolean
        Select Case node.Tag.GetType
            Case GetType(ZendaDor.SearchTreeObjects.SearchItem)
                Return Not (CType(node.Tag, ZendaDor.SearchTreeObjects.SearchItem).UserGenerated)
            Case GetType(ZendaDor.SearchTreeObjects.FolderItem)
                For Each n As TreeNode In node.Nodes
                    If RecCheckFolderUG(n) Then Return True
                Next
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Resets run data on every search at or below this node. Folders are only descended through.
    ''' </summary>
    Private Sub RecClearSearchedData(ByVal node As TreeNode)
        If TypeOf node.Tag Is SearchTreeObjects.SearchItem Then
            Dim search As SearchTreeObjects.SearchItem = node.Tag
            search.lastRun = Nothing
            search.counter = Nothing
        End If
        For Each n As TreeNode In node.Nodes
            RecClearSearchedData(n)
        Next
    End Sub

    ''' <summary>
    ''' Disables everything, then enables by selection. Any selection allows export. A search
    ''' enables rename, copy, favourite, properties and the user-generated toggle; edit and remove
    ''' need it to be user-generated. A folder enables rename, and remove when it holds no system
    ''' searches. The maintenance buttons stay hidden.
    ''' </summary>
    Private Sub UpdateButtons()
        toolEdit.Enabled = False
        toolRename.Enabled = False
        toolRemove.Enabled = False
        toolCopy.Enabled = False
        toolExport.Enabled = False
        toolFavourite.Enabled = False
        toolUserGenerated.Enabled = False
        toolFavourite.Checked = False
        toolUserGenerated.Checked = False

        toolProperties.Enabled = False

        mnuEdit.Enabled = False
        mnuRename.Enabled = False
        mnuRemove.Enabled = False
        mnuCopy.Enabled = False
        mnuExport.Enabled = False
        mnuFavourite.Enabled = False
        mnuFavourite.Checked = False
        mnuProperties.Enabled = False

        toolApply.Enabled = False
        toolApplyAll.Enabled = False

        mnuApplySearch.Enabled = False
        mnuApplySearchAll.Enabled = False

        toolUserGenerated.Visible = False
        toolClearSearchedData.Visible = False
        toolLoadFromFile.Visible = False
        toolVersion.Visible = False

        If tree.SelectedNode IsNot Nothing Then
            toolExport.Enabled = True
            mnuExport.Enabled = True

            If TypeOf tree.SelectedNode.Tag Is SearchTreeObjects.SearchItem Then

                Dim objOTEA As New OutputTreeEventArgs(Nothing)
                ' Asks the host for its output tree. Apply follows that tree's CanApplySearch, and
                ' Apply All needs a selected output node that has children.
                OnRequestOutputTree(objOTEA)

                If objOTEA.obj IsNot Nothing Then
                    toolApply.Enabled = objOTEA.obj.CanApplySearch
                    toolApplyAll.Enabled = objOTEA.obj.SelectedNode IsNot Nothing AndAlso objOTEA.obj.SelectedNode.Nodes.Count > 0

                    mnuApplySearch.Enabled = objOTEA.obj.CanApplySearch
                    mnuApplySearchAll.Enabled = objOTEA.obj.SelectedNode IsNot Nothing AndAlso objOTEA.obj.SelectedNode.Nodes.Count > 0
                End If

                Dim search As SearchTreeObjects.SearchItem = tree.SelectedNode.Tag
                toolFavourite.Checked = search.Favourite
                mnuFavourite.Checked = search.Favourite
                toolUserGenerated.Checked = search.UserGenerated

                toolEdit.Enabled = search.UserGenerated
                mnuEdit.Enabled = search.UserGenerated
                toolRemove.Enabled = search.UserGenerated
                mnuRemove.Enabled = search.UserGenerated
                toolRename.Enabled = True
                mnuRename.Enabled = True
                toolCopy.Enabled = True
                mnuCopy.Enabled = True
                toolFavourite.Enabled = True
                mnuFavourite.Enabled = True
                toolUserGenerated.Enabled = True

                toolProperties.Enabled = True
                mnuProperties.Enabled = True
            ElseIf TypeOf tree.SelectedNode.Tag Is SearchTreeObjects.FolderItem Then
                Dim folder As SearchTreeObjects.FolderItem = tree.SelectedNode.Tag
                Dim blnFoundUG As Boolean = RecCheckFolderUG(tree.SelectedNode)
                toolRename.Enabled = True
                toolRemove.Enabled = Not blnFoundUG
                mnuRemove.Enabled = Not blnFoundUG
            End If
        End If

        UpdateUndoRedoButtons()

    End Sub

    ''' <summary>
    ''' Button captions name the action on top of each stack, for example Undo Rename, so they must
    ''' be refreshed after every push or pop.
    ''' </summary>
    Private Sub UpdateUndoRedoButtons()
        If UNDO_COLLECTION.Count > 0 Then
            toolUndo.Text = "Undo " & UNDO_COLLECTION.Peek.action
            mnuUndo.Text = "Undo " & UNDO_COLLECTION.Peek.action
            toolUndo.Enabled = True
            mnuUndo.Enabled = True
        Else
            toolUndo.Text = "Undo"
            mnuUndo.Text = "Undo"
            toolUndo.Enabled = False
            mnuUndo.Enabled = False
        End If

        If REDO_COLLECTION.Count > 0 Then
            toolRedo.Text = "Redo " & REDO_COLLECTION.Peek.action
            mnuRedo.Text = "Redo " & REDO_COLLECTION.Peek.action
            toolRedo.Enabled = True
            mnuRedo.Enabled = True
        Else
            toolRedo.Text = "Redo"
            mnuRedo.Text = "Redo"
            toolRedo.Enabled = False
            mnuRedo.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Shared handler for every toolbar command, and the menu items forward to it. UpdateButtons
    ''' runs at the end of every path, so states always reflect the result.
    ''' </summary>
    Private Sub toolA_Click(sender As System.Object, e As System.EventArgs) Handles toolAdd.ButtonClick, toolUndo.Click, toolRedo.Click, toolApply.Click, toolApplyAll.Click, toolEdit.Click, toolRemove.Click, toolCopy.Click, toolRename.Click, toolImport.Click, toolExport.Click, toolFavourite.Click, toolProperties.Click, toolLoadFromFile.Click, toolUserGenerated.Click, toolVersion.Click, toolClearSearchedData.Click, toolAddSearch.Click, toolAddFolder.Click
        If sender Is toolAdd OrElse sender Is toolAddSearch Then
            ' Captured before the modal dialog. If nothing was selected when the button was
            ' pressed, the selection is cleared again so the new search lands at the root.
            Dim blnNothingSelected As Boolean = (tree.SelectedNode Is Nothing)
            Dim frm As New frmSearch
            frm.Initialize(SCHEMAKEY, Nothing, False, True, True, True)
            If frm.ShowDialog = DialogResult.OK Then
                If blnNothingSelected Then tree.SelectedNode = Nothing
                ' The undo entry is pushed only after OK, so a cancelled dialog leaves no entry.
                AddUndoOperation("Add Search")
                AddItemIntoTree(tree.Data, tree, New ZendaDor.SearchTreeObjects.SearchItem(frm.Data, True, True))
            End If
            frm.Dispose()
        ElseIf sender Is toolAddFolder Then
            AddUndoOperation("Add Folder")
            AddItemIntoTree(tree.Data, tree, New ZendaDor.SearchTreeObjects.FolderItem)
        Else
            ' Add Search and Add Folder are handled above. Every sender reaching here must be a
            ' ToolStripButton, because DirectCast throws otherwise.
            Select Case DirectCast(sender, System.Windows.Forms.ToolStripButton).Name
                Case toolUndo.Name
                    If UNDO_COLLECTION.Count > 0 Then
                        Dim item As UNDO_ITEM = UNDO_COLLECTION.Pop
                        ' The current live data goes onto redo and the popped snapshot becomes the
                        ' tree data, so undo and redo are a swap that never needs a clone.
                        REDO_COLLECTION.Push(New UNDO_ITEM(item.action, tree.Data))
                        UpdateUndoRedoButtons()
                        tree.Data = item.data
                        tree.DrawTree()
                        OnSearchTreeUpdated(New SearchTreeUpdatedEventArgs(RetrieveSearchTreeData))
                        If toolFilter.Text <> "" Then
                            tree.ExpandAll()
                        End If
                    End If
                Case toolRedo.Name
                    If REDO_COLLECTION.Count > 0 Then
                        Dim item As UNDO_ITEM = REDO_COLLECTION.Pop
                        UNDO_COLLECTION.Push(New UNDO_ITEM(item.action, tree.Data))
                        UpdateUndoRedoButtons()
                        tree.Data = item.data
                        tree.DrawTree()
                        OnSearchTreeUpdated(New SearchTreeUpdatedEventArgs(RetrieveSearchTreeData))
                        If toolFilter.Text <> "" Then
                            tree.ExpandAll()
                        End If
                    End If
                Case toolApply.Name
                    PerformSearch(tree.SelectedNode)
                Case toolApplyAll.Name
                    PerformSearch(tree.SelectedNode, True)
                Case toolEdit.Name
                    If tree.SelectedNode.Tag IsNot Nothing AndAlso TypeOf tree.SelectedNode.Tag Is ZendaDor.SearchTreeObjects.SearchItem Then
                        Dim frm As New frmSearch

                        Dim obj As ZendaDor.SearchTreeObjects.SearchItem = tree.SelectedNode.Tag
                        frm.Initialize(SCHEMAKEY, obj.Data, False, True, True, True)

                        If frm.ShowDialog = DialogResult.OK Then
                            ' As with adding, the snapshot comes after OK, so a cancelled edit
                            ' records nothing. ReplaceItemInTree then rebuilds the node so its
                            ' label and children match the new data.
                            AddUndoOperation("Edit Search")
                            obj.Data = frm.Data
                            ReplaceItemInTree(tree.Data, tree, tree.SelectedNode, obj)
                        End If
                        frm.Dispose()
                    End If
                Case toolRename.Name
                    If tree.SelectedNode IsNot Nothing Then
                        tree.SelectedNode.BeginEdit()
                    End If
                Case toolRemove.Name
                    If tree.SelectedNode IsNot Nothing Then
                        AddUndoOperation("Remove")
                        RemoveItemFromTree(tree.Data, tree, tree.SelectedNode)
                    End If
                Case toolCopy.Name
                    If tree.SelectedNode.Tag IsNot Nothing AndAlso TypeOf tree.SelectedNode.Tag Is ZendaDor.SearchTreeObjects.SearchItem Then
                        AddUndoOperation("Copy")
                        Dim search As ZendaDor.SearchTreeObjects.SearchItem = CType(tree.SelectedNode.Tag, ZendaDor.SearchTreeObjects.SearchItem).Clone
                        ' The copy is cleared of persistent data before insertion and then placed
                        ' like any new item, below the original.
                        search.ClearPersistentData()
                        AddItemIntoTree(tree.Data, tree, search)
                    End If
                Case toolImport.Name
                    Dim S As String = ""
                    If Main.OpenFileDialog(S, Nothing, "Import Searches...", "ZendaDor Search File (*.scsearch)|*.scsearch") = True Then
                        Dim obj = LoadFromSerialization(S, Nothing)
                        ' A file that does not deserialize to a TreeItem is ignored without a
                        ' message.
                        If TypeOf obj Is TreeItem Then
                            Dim lstRemoved As New List(Of TreeItem)
                            ' Nothing means no item survived the compatibility check. Otherwise
                            ' the user is told which items were dropped, and the rest goes in as
                            ' one undoable import.
                            If RecImportCompatibility(CType(obj, TreeItem), lstRemoved) Is Nothing Then
                                Main.MessageBox(Me.ParentForm, "ctrlSearchTree.toolImport.NotCompatible", "Cannot Import Searches", frmMessage.enumMessage.typError, "The searches you are trying to import are not compatible with this database version.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                            Else
                                If lstRemoved.Count > 0 Then
                                    Dim strRemoved As New List(Of String)
                                    For Each remo As TreeItem In lstRemoved
                                        strRemoved.Add(remo.ToString)
                                    Next
                                    Main.MessageBox(Me.ParentForm, "ctrlSearchTree.toolImport.SomeSearchesNotCompatible", "Incompatible Searches", frmMessage.enumMessage.typExclamation, "Some of the searches you are trying to import are not compatible with this database version, and so have not been imported. The following searches were not imported: " & vbCrLf & vbCrLf & Join(strRemoved.ToArray, vbCrLf), frmMessage.enumButton.Button1, "OK", "", "", "", False)
                                End If
                                AddUndoOperation("Import Search")
                                AddItemIntoTree(tree.Data, tree, CType(obj, TreeItem))
                            End If
                        End If
                    End If
                Case toolExport.Name
                    If tree.SelectedNode IsNot Nothing AndAlso TypeOf tree.SelectedNode.Tag Is TreeItem Then
                        Dim S As String = ""
                        If Main.SaveFileDialog(S, Nothing, "Export Searches..", "ZendaDor Search File (*.scsearch)|*.scsearch") = True Then
                            ' Exports the selected node's item as is, whether it is a single
                            ' search or a whole folder.
                            SaveToSerialization(S, tree.SelectedNode.Tag)
                        End If
                    End If
                Case toolFavourite.Name
                    If tree.SelectedNode IsNot Nothing AndAlso TypeOf tree.SelectedNode.Tag Is ZendaDor.SearchTreeObjects.SearchItem Then
                        Dim search As ZendaDor.SearchTreeObjects.SearchItem = tree.SelectedNode.Tag
                        ' Takes the button's checked state as the new value. The menu path flips
                        ' that state itself before forwarding. The node's image keys are then
                        ' refreshed from the item so the icon follows the flag.
                        search.Favourite = toolFavourite.Checked
                        tree.SelectedNode.ImageKey = CType(tree.SelectedNode.Tag, SearchTreeObjects.SearchItem).ImageKey
                        tree.SelectedNode.SelectedImageKey = CType(tree.SelectedNode.Tag, SearchTreeObjects.SearchItem).SelectedImageKey
                        OnSearchTreeUpdated(New SearchTreeUpdatedEventArgs(RetrieveSearchTreeData))
                    End If
                Case toolUserGenerated.Name
                    If tree.SelectedNode IsNot Nothing AndAlso TypeOf tree.SelectedNode.Tag Is ZendaDor.SearchTreeObjects.SearchItem Then
                        CType(tree.SelectedNode.Tag, ZendaDor.SearchTreeObjects.SearchItem).UserGenerated = toolUserGenerated.Checked
                        OnSearchTreeUpdated(New SearchTreeUpdatedEventArgs(RetrieveSearchTreeData))
                    End If
                Case toolClearSearchedData.Name
                    ' Clears run data across the whole tree. No update is raised here, so the
                    ' change is saved with the next save.
                    For Each nd As TreeNode In tree.Nodes
                        RecClearSearchedData(nd)
                    Next
                Case toolProperties.Name
                    Using frm As New frmProperties
                        ' Runs only when the control sits on a frmDock and the properties form
                        ' accepts the node. On OK, the node's tag and text are replaced, but no
                        ' undo entry is pushed and no save is raised here.
                        If TypeOf Me.ParentForm Is frmDock AndAlso frm.Initialize(tree.SelectedNode, SCHEMAKEY, CType(Me.ParentForm, frmDock).DockPanel) Then
                            If frm.ShowDialog = DialogResult.OK Then
                                tree.SelectedNode.Tag = frm.Result
                                tree.SelectedNode.Text = frm.Result.ToString
                            End If
                        End If
                    End Using
                Case toolLoadFromFile.Name
                    Dim S As String = ""
                    If Main.OpenFileDialog(S, Nothing, "Search Tree Data File", "Search Tree Data File (*.csv)|*.csv") Then
                        ' Replaces the whole tree with the parsed file and clears the recent
                        ' filters. No undo entry is pushed, and a file that fails to parse leaves
                        ' the tree unchanged.
                        Dim objLoaded As TreeData = SearchTreeDataFromFile(S)
                        If objLoaded IsNot Nothing Then
                            tree.Data = objLoaded
                            storedSearches.Clear()
                            DrawTree()
                            OnSearchTreeUpdated(New SearchTreeUpdatedEventArgs(RetrieveSearchTreeData))
                        End If
                    End If
                Case toolVersion.Name
                    Using frm As New frmInputText
                        frm.Initialize("Version", "Version Number:", intVersion.ToString, "")
                        If frm.ShowDialog(Me.ParentForm) = DialogResult.OK Then
                            Dim i As Integer
                            ' Non-numeric input is rejected and the version stays as it was. An
                            ' accepted number is saved with the tree and compared against the
                            ' master in UpdateTree.
                            If Integer.TryParse(frm.Data, i) Then
                                intVersion = i
                                OnSearchTreeUpdated(New SearchTreeUpdatedEventArgs(RetrieveSearchTreeData))
                            Else
                                MsgBox("Error parsing version number")
                            End If
                        End If
                    End Using
            End Select
        End If

        UpdateButtons()
    End Sub

    ''' <summary>
    ''' Forwards each context menu item to the matching toolbar command, so both paths share one
    ''' implementation.
    ''' </summary>
    Private Sub mnu_Click(sender As Object, e As EventArgs) Handles mnuUndo.Click, mnuRedo.Click, mnuApplySearch.Click, mnuApplySearchAll.Click, mnuAddSearch.Click, mnuAddFolder.Click, mnuEdit.Click, mnuRename.Click, mnuCopy.Click, mnuImport.Click, mnuExport.Click, mnuFavourite.Click, mnuProperties.Click, mnuRemove.Click
        Select Case DirectCast(sender, System.Windows.Forms.ToolStripMenuItem).Name
            Case mnuUndo.Name
                toolA_Click(toolUndo, Nothing)
            Case mnuRedo.Name
                toolA_Click(toolRedo, Nothing)
            Case mnuApplySearch.Name
                toolA_Click(toolApply, Nothing)
            Case mnuApplySearchAll.Name
                toolA_Click(toolApplyAll, Nothing)
            Case mnuAddSearch.Name
                toolA_Click(toolAddSearch, Nothing)
            Case mnuAddFolder.Name
                toolA_Click(toolAddFolder, Nothing)
            Case mnuEdit.Name
                toolA_Click(toolEdit, Nothing)
            Case mnuRename.Name
                toolA_Click(toolRename, Nothing)
            Case mnuCopy.Name
                toolA_Click(toolCopy, Nothing)
            Case mnuRemove.Name
                toolA_Click(toolRemove, Nothing)
            Case mnuImport.Name
                toolA_Click(toolImport, Nothing)
            Case mnuExport.Name
                toolA_Click(toolExport, Nothing)
            Case mnuFavourite.Name
                ' The toolbar button's checked state is flipped here so the forwarded handler
                ' reads the new favourite value from it.
                toolFavourite.Checked = Not toolFavourite.Checked
                toolA_Click(toolFavourite, Nothing)
            Case mnuProperties.Name
                toolA_Click(toolProperties, Nothing)
        End Select
    End Sub

#End Region

#Region "Filter"

    Private Sub toolFilter_TextChanged(sender As Object, e As EventArgs) Handles toolFilter.TextChanged
        ' Keeps only letters, digits, spaces, slashes, hyphens and dots. This makes the text safe
        ' to build a regex from in tree_PerformFilter once hyphen and dot are escaped.
        Dim rgx As New System.Text.RegularExpressions.Regex("[^a-zA-Z0-9 \/ \-\.]")
        Dim start As Integer = toolFilter.SelectionStart
        toolFilter.Text = rgx.Replace(toolFilter.Text, "")
        ' Assigning Text moves the caret, so it is restored and clamped to the new length.
        ' Example: ab*c with the caret at 4 becomes abc, and the caret goes to min(4, 3), which is
        ' 3.
        toolFilter.SelectionStart = Math.Min(start, toolFilter.Text.Length)

        DrawTree()
    End Sub

    Private Sub toolFavourites_CheckedChanged(sender As Object, e As EventArgs) Handles toolFavourites.CheckedChanged
        ' Redraws so tree_PerformFilter reapplies the favourites rule to every item.
        DrawTree()
    End Sub

#End Region

End Class
