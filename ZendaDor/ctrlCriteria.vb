' A WinForms user control that shows a search criteria object as an editable TreeView and rebuilds
' the object from the tree on demand. Initialize stores an interfaceCriteria and DisplayData turns
' it into nodes through CreateCriteriaNode; reading Data walks the nodes back through CriteriaRec,
' so the tree, not _Data, holds the live state. SQLLogical groups become nodes whose children are
' their members, and each SQLCriteria comparison is built with three children: expression (index
' 0), operator (1) and value (2), a layout that validation, updating and the button checks index
' into directly. Toolbar clicks, label edits and drag and drop change the tree and then raise
' DataChanged, while UpdateButtons sets each button from the selected node, the external
' nodeSearch and the blnInEdit flag.
Imports ZendaDor.SQL.Search

Public Class ctrlCriteria
    ''' <summary>
    ''' Raised through OnDataChanged after every change made from the toolbar, a finished label edit
    ''' or a drag and drop.
    ''' </summary>
    Public Event DataChanged As System.EventHandler
    ''' <summary>
    ''' Setting Data only stores the value and does not redraw the tree, and the next read of Data
    ''' overwrites it with an object rebuilt from the nodes, so loading criteria goes through
    ''' Initialize.
    ''' </summary>
    Private _Data As interfaceCriteria
    ''' <summary>
    ''' A node from a separate search tree; when its tag is a SearchItem the Add button uses its
    ''' data, and Insert uses its single output expression.
    ''' </summary>
    Private _nodeSearch As TreeNode
    ''' <summary>
    ''' Passed to the SQLCriteria constructor whenever typed value text is parsed.
    ''' </summary>
    Private _AllowPrompt As Boolean = True

    ''' <summary>
    ''' True from an accepted BeforeLabelEdit until AfterLabelEdit runs; while set, UpdateButtons
    ''' disables every toolbar button.
    ''' </summary>
    Private blnInEdit As Boolean = False

    Public Property Data As interfaceCriteria
        Get
            ' The value comes from the first root node at the time of the read, or Nothing when
            ' the tree is empty.
            RetrieveData()
            Return _Data
        End Get
        Set(value As interfaceCriteria)
            _Data = value
        End Set
    End Property

    Public Property nodeSearch As TreeNode
        Get
            Return _nodeSearch
        End Get
        Set(value As TreeNode)
            _nodeSearch = value
            ' Several buttons depend on nodeSearch, so their state is recomputed as soon as it
            ' changes.
            UpdateButtons()
        End Set
    End Property
    Public Property ShowToolBar() As Boolean
        Get
            Return toolCriteria.Visible
        End Get
        Set(ByVal value As Boolean)
            toolCriteria.Visible = value
        End Set
    End Property
    Public Property AllowPrompt() As Boolean
        Get
            Return Me._AllowPrompt
        End Get
        Set(ByVal value As Boolean)
            Me._AllowPrompt = value
        End Set
    End Property

    Public Sub Initialize(ByVal obj As interfaceCriteria, Optional ByVal blnAllowPrompt As Boolean = True)


        ' DisplayData adds nodes without clearing the tree, so the new criteria are placed after
        ' any roots already shown.
        _Data = obj
        Me.AllowPrompt = blnAllowPrompt

        DisplayData()


    End Sub

    'Validates the data in the tree and returns the first error
    Public Function ValidateData() As String

        ' Roots are checked in order and the first non-empty message wins; an empty tree or one
        ' with no errors gives an empty string.
        For Each node In treeCriteria.Nodes
            Dim strResult As String = Me.ValidateDataRec(node)
            If strResult <> "" Then
                Return strResult
            End If
        Next

        Return ""
    End Function

    Protected Overridable Sub OnDataChanged()
        RaiseEvent DataChanged(Me, EventArgs.Empty)
    End Sub

    'Validates the data in a node and its children recusively, returning
    'a string with the first error (or an empty string if no error is present)
    Private Function ValidateDataRec(ByVal node As TreeNode) As String

        'Get search criteria from node tag
        If TypeOf (node.Tag) Is SQLCriteria Then
            ' The comparison is rebuilt only to collect the constructor's error text; the new
            ' object itself is discarded and the tree is not changed. The operator comes from the
            ' stored tag, not from the operator node's text.
            Dim objCriteria As SQLCriteria = node.Tag
            Dim strError As String = ""

            'Create a new SQLCriteria object using the values in the node,
            'with the strError argument capturing any errors generated
            If TypeOf (node.Nodes(2).Tag) Is SQLExpression Then
                ' A value node tagged with an SQLExpression (placed there by Insert) is passed as
                ' an expression; any other value is parsed from the node's text, which may prompt
                ' when AllowPrompt is set.
                Dim objNewCriteria As New SQLCriteria(objCriteria.ExpressionA,
                          objCriteria.typOperator,
                          CType(node.Nodes(2).Tag, SQLExpression),
                          strError)
            Else
                Dim objNewCriteria As New SQLCriteria(objCriteria.ExpressionA,
                          objCriteria.typOperator,
                          node.Nodes(2).Text,
                          strError, AllowPrompt)
            End If

            'No errors were generated
            If strError = "" Then
                Return ""
            Else
                'Return the error message
                Return strError
            End If

            'Recursively examine child nodes
        Else
            ' Group nodes are searched depth first, children in order, stopping at the first
            ' comparison that reports an error.
            For Each child In node.Nodes
                Dim strResult As String = ValidateDataRec(child)
                If strResult <> "" Then
                    Return strResult
                End If
            Next
        End If

        'Success
        Return ""
    End Function

    Private Sub DisplayData()
        ' With no data the tree is left as it is.
        If _Data IsNot Nothing Then
            Me.treeCriteria.Nodes.Add(CreateCriteriaNode(_Data))
            'expand only the main branches
            For Each child As TreeNode In treeCriteria.Nodes
                ExpandRec(child)
            Next
        End If

    End Sub
    Private Sub ExpandRec(node As TreeNode)
        ' Group nodes open and comparison nodes stay closed, so each comparison shows as its
        ' one-line summary text.
        If Not TypeOf (node.Tag) Is SQLCriteria Then node.Expand()

        For Each child As TreeNode In node.Nodes
            ExpandRec(child)
        Next
    End Sub

    Private Sub RetrieveData()
        ' Cleared first so that an empty tree yields Nothing rather than the previous value.
        _Data = Nothing

        If treeCriteria.Nodes.Count > 0 Then
            ' Only the first root is read; any further roots, which AddCriteria can create, are
            ' left out of Data.
            _Data = Me.CriteriaRec(treeCriteria.Nodes(0))
        End If
    End Sub

    Private Function CreateCriteriaNode(obj As interfaceCriteria) As TreeNode
        If TypeOf (obj) Is SQLCriteria Then
            Dim newNode As TreeNode
            newNode = New TreeNode(obj.ToString)
            newNode.Tag = obj
            Dim objCriteria As SQLCriteria = obj
            ' Nodes.Add returns the new node, so its tag is set in the same statement; this
            ' expression node at index 0 is what later updates take ExpressionA from.
            newNode.Nodes.Add(objCriteria.ExpressionA.ToString).Tag = objCriteria.ExpressionA
            ' The operator node's items are the display strings of the operators ExpressionA
            ' accepts; later updates read the chosen text back with OperatorFromString.
            Dim newNode2 As New TreeNodeCombo(SQLCriteria.OperatorToString(objCriteria.typOperator))
            newNode2.Tag = objCriteria.typOperator
            newNode2.ComboBox.DropDownStyle = ComboBoxStyle.DropDownList
            For Each item In objCriteria.ExpressionA.CompatibleOperators
                newNode2.ComboBox.Items.Add(SQLCriteria.OperatorToString(item))
            Next
            newNode.Nodes.Add(newNode2)


            ' Without a list of acceptable values the value is a plain text node edited as free
            ' text; with one, a drop-down list combo limits the value to those entries.
            Dim AcceptableValues = objCriteria.ExpressionA.AcceptableValues()
            If AcceptableValues Is Nothing Then
                Dim nodeB As New TreeNode(objCriteria.ExpressionB.ToString)
                nodeB.Tag = objCriteria.ExpressionB
                newNode.Nodes.Add(nodeB)
            Else
                Dim newNode3 As New TreeNodeCombo(objCriteria.ExpressionB.ToString)
                newNode3.Tag = objCriteria.ExpressionB

                ' Populate combobox
                newNode3.ComboBox.DropDownStyle = ComboBoxStyle.DropDownList
                newNode3.ComboBox.Items.AddRange(AcceptableValues.ToArray())
                newNode.Nodes.Add(newNode3)

            End If


            CreateCriteriaNode = newNode
        ElseIf TypeOf (obj) Is SQLLogical Then
            Dim newNode As New TreeNodeCombo(obj.ToString)
            newNode.ComboBox.DropDownStyle = ComboBoxStyle.DropDownList

            'Populate drop down lists at start up
            For Each strType In SQLLogical.List()
                newNode.ComboBox.Items.Add(strType)
            Next

            ' Members are built recursively before the tag is set, so nested groups become nested
            ' nodes.
            For Each item In CType(obj, SQLLogical).Children
                newNode.Nodes.Add(CreateCriteriaNode(item))
            Next

            'Copy the logical and blank out the children
            Dim objLogical As SQLLogical = obj.Clone
            ' The group's members live only as child nodes; CriteriaRec rebuilds the member list
            ' from them, so a tag keeping its own list would fall out of step after moves and
            ' edits.
            objLogical.Children.Clear()
            newNode.Tag = objLogical

            CreateCriteriaNode = newNode
        Else
            ' Only comparisons and groups can be shown; any other criteria type stops the build
            ' with an exception.
            Throw New Exception("Unknown interface criteria")
        End If
    End Function

    ''' <summary>
    ''' Rebuilds criteria from a node: a comparison tag is returned as the stored object, and a
    ''' group is returned as a copy of its tag refilled with its children's results. For a group
    ''' holding comparisons c1 and c2, the result is a copy of the group whose Children are c1 then
    ''' c2.
    ''' </summary>
    Private Function CriteriaRec(node As TreeNode) As interfaceCriteria
        If TypeOf (node.Tag) Is SQLCriteria Then
            'Return SQLCriteria at leaf nodes
            CriteriaRec = node.Tag
        ElseIf TypeOf (node.Tag) Is SQLLogical Then
            ' Working on a copy keeps the tag childless, so repeated reads of Data do not add
            ' members to it.
            Dim objParent As SQLLogical = CType(node.Tag, SQLLogical).Clone
            objParent.Children.Clear()

            For Each child As TreeNode In node.Nodes
                ' The group object is a copy of the tag with no children, and each child is
                ' appended to it.
                objParent.Children.Add(CriteriaRec(child))
            Next

            CriteriaRec = objParent
        Else
            Throw New Exception("Unknown interfaceCriteria")
        End If
    End Function

    Private Function IsSearch(node As TreeNode) As Boolean
        If node IsNot Nothing AndAlso TypeOf (node.Tag) Is SearchTreeObjects.SearchItem Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' True only for a search item with exactly one output column and no criteria of its own, the
    ''' case whose output Insert can place as a comparison's value.
    ''' </summary>
    Private Function IsSearchExpression(node As TreeNode) As Boolean
        If node IsNot Nothing AndAlso TypeOf (node.Tag) Is SearchTreeObjects.SearchItem Then
            Dim obj As SearchTreeObjects.SearchItem = node.Tag
            If obj.Data.Output.Count = 1 AndAlso obj.Data.Criteria Is Nothing Then
                Return True
            End If
        End If
        Return False
    End Function

    Private Function IsSQLExpression(node As TreeNode) As Boolean
        If node IsNot Nothing AndAlso TypeOf (node.Tag) Is SQLExpression Then
            Return True
        Else
            Return False
        End If
    End Function
    Private Function IsSQLValue(node As TreeNode) As Boolean
        If node IsNot Nothing AndAlso TypeOf (node.Tag) Is SQLValue Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Remove and Out use this to decide whether the selected node holds a whole criteria object.
    ''' </summary>
    Private Function IsInterfaceCriteria(node As TreeNode) As Boolean
        If node IsNot Nothing AndAlso TypeOf (node.Tag) Is interfaceCriteria Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Removes group nodes that have no children anywhere below the given node and reports whether
    ''' any were removed. A group only emptied by this call is not removed until the next call: for
    ''' group A holding only empty group B, the first call removes B, the second removes A, and the
    ''' third returns False.
    ''' </summary>
    Private Function DeleteEmptyLogicNode(node As TreeNode) As Boolean
        Dim blnReturn As Boolean = False
        ' A group with no children is removed, but a comparison is kept. For a node with children,
        ' the result is True when a node was removed under any of its children.
        If node.Nodes.Count = 0 Then
            If TypeOf (node.Tag) Is SQLLogical Then
                blnReturn = True
                node.Remove()
            End If
        Else
            ' Walked from the end because removing a child shifts the indexes of the children
            ' after it.
            For n = node.Nodes.Count - 1 To 0 Step -1
                If DeleteEmptyLogicNode(node.Nodes(n)) Then blnReturn = True
            Next
        End If
        Return blnReturn
    End Function

    Private Sub CriteriaOut()
        ' The Out button is only enabled when the selection holds a group or comparison, so a
        ' selection is present here.
        Dim objNode As TreeNode = treeCriteria.SelectedNode
        If TypeOf (objNode.Tag) Is SQLLogical Then
            'Wrap the logic in an "and" node
            Dim NewNode = CreateCriteriaNode(New SQLLogical())

            'Insert Node
            If objNode.Parent Is Nothing Then
                ' The new group is inserted at the selected node's index before that node is
                ' removed, so the group takes its place.
                treeCriteria.Nodes.Insert(objNode.Index, NewNode)
            Else
                objNode.Parent.Nodes.Insert(objNode.Index, NewNode)
            End If

            'Remove node from original position
            objNode.Remove()

            'Add node on new position
            NewNode.Nodes.Add(objNode)

            'Expand
            NewNode.Expand()

            'Update selection
            Me.treeCriteria.SelectedNode = NewNode.Nodes(0)

        ElseIf TypeOf (objNode.Tag) Is SQLCriteria Then
            'Wrap the criteria in an "and" statement
            'and move it, and all the criteria after it, to the children
            Dim NewNode = CreateCriteriaNode(New SQLLogical())

            'Copy non-selected criteria
            If objNode.Parent Is Nothing Then
                ' The selected comparison and every later sibling are copied into the new group
                ' through TreeNodeData, then the originals are removed. With siblings c0, c1, c2,
                ' c3 and c1 selected, the parent ends with c0 followed by a group holding copies
                ' of c1, c2 and c3.
                For n As Integer = objNode.Index To treeCriteria.Nodes.Count - 1
                    NewNode.Nodes.Add(New TreeNodeData(treeCriteria.Nodes(n)).ToNode())
                Next

                'Remove non-selected criteria
                For n As Integer = treeCriteria.Nodes.Count - 1 To objNode.Index Step -1
                    treeCriteria.Nodes(n).Remove()
                Next

                'Add new node
                treeCriteria.Nodes.Add(NewNode)

                'Expand
                NewNode.Expand()

                'Update selection
                treeCriteria.SelectedNode = NewNode
            Else
                ' Same steps as for a root comparison, applied to the siblings under the parent
                ' node.
                Dim objParent As TreeNode = objNode.Parent

                'Copy non-selected criteria
                For n As Integer = objNode.Index To objNode.Parent.Nodes.Count - 1
                    NewNode.Nodes.Add(New TreeNodeData(objParent.Nodes(n)).ToNode())
                Next

                'Remove non-selected criteria
                For n As Integer = objParent.Nodes.Count - 1 To objNode.Index Step -1
                    objParent.Nodes(n).Remove()
                Next

                'Add new node
                objParent.Nodes.Add(NewNode)

                'Expand
                NewNode.Expand()

                'Update selection
                treeCriteria.SelectedNode = NewNode
            End If

        End If
    End Sub

    ''' <summary>
    ''' Editable labels are group nodes, operator nodes and value nodes; expression nodes and the
    ''' comparison nodes themselves are not.
    ''' </summary>
    Private Function CanEdit(node As TreeNode) As Boolean
        If node IsNot Nothing Then
            If TypeOf (node.Tag) Is SQLLogical OrElse
                    TypeOf (node.Tag) Is SQLCriteria.typCompOperator OrElse
                    TypeOf (node.Tag) Is SQLValue OrElse
                    TypeOf (node.Tag) Is SQLList OrElse
                    TypeOf (node.Tag) Is SQLRange Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Insert needs a selected value slot and a search item with a single output column whose type
    ''' ExpressionA of that comparison accepts.
    ''' </summary>
    Private Function CanInsert(node As TreeNode) As Boolean
        If CanClear(node) Then
            If IsSearchExpression(Me.nodeSearch) Then
                Dim objExpression As SQLExpression = CType(Me.nodeSearch.Tag, SearchTreeObjects.SearchItem).Data.Output(0)
                ' CanClear has already established that the parent's tag is an SQLCriteria.
                If CType(node.Parent.Tag, SQLCriteria).ExpressionA.OutputTypeCompatible(objExpression.Type) Then
                    Return True
                End If
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' True for the node at index 2 under a comparison, the value slot in the three-child layout.
    ''' </summary>
    Private Function CanClear(node As TreeNode) As Boolean
        If node IsNot Nothing AndAlso
                node.Parent IsNot Nothing AndAlso
                TypeOf (node.Parent.Tag) Is SQLCriteria AndAlso
                node.Index = 2 Then
            Return True
        Else
            Return False
        End If
    End Function
    'insert object at the current node position
    Private Function AddCriteria(obj As interfaceCriteria) As TreeNode
        ' Returns the node built for obj wherever it ends up. When the tree holds only one
        ' comparison, that comparison is replaced by a new group holding it and obj, and the
        ' group's second child is returned.
        Dim newnode = CreateCriteriaNode(obj)
        If treeCriteria.SelectedNode Is Nothing Then
            ' With no selection an empty tree gets obj as its root and a single root group gets
            ' obj as its last member.
            If treeCriteria.Nodes.Count = 0 Then
                treeCriteria.Nodes.Add(newnode)
            ElseIf treeCriteria.Nodes.Count = 1 Then
                If TypeOf (treeCriteria.Nodes(0).Tag) Is SQLLogical Then
                    treeCriteria.Nodes(0).Nodes.Add(newnode)
                Else
                    ' EditCriteria swaps the lone root comparison for a group of the old
                    ' comparison and obj; Nodes(1) is the node built for obj.
                    Return EditCriteria(treeCriteria.Nodes(0),
                                        New SQLLogical({CType(treeCriteria.Nodes(0).Tag, interfaceCriteria), obj})
                                       ).Nodes(1)
                End If
            Else
                ' With several roots and no selection, obj becomes another root, which Data does
                ' not read.
                treeCriteria.Nodes.Add(newnode)
            End If
        Else
            If TypeOf (treeCriteria.SelectedNode.Tag) Is SQLLogical Then
                'selected a logical node, append the new criteria as the last child
                treeCriteria.SelectedNode.Nodes.Add(newnode)
            ElseIf TypeOf (treeCriteria.SelectedNode.Tag) Is SQLCriteria Then
                'selected a criteria, replace the criteria with a logical node containing
                'the criteria and the current obj
                If treeCriteria.Nodes.Count = 1 AndAlso TypeOf (treeCriteria.Nodes(0).Tag) Is SQLCriteria Then
                    Return EditCriteria(treeCriteria.SelectedNode,
                                        New SQLLogical({CType(treeCriteria.SelectedNode.Tag, interfaceCriteria), obj})
                                       ).Nodes(1)
                Else
                    treeCriteria.SelectedNode.Parent.Nodes.Add(newnode)
                End If

            ElseIf TypeOf (treeCriteria.SelectedNode.Tag) Is SQLExpression OrElse
                    TypeOf (treeCriteria.SelectedNode.Tag) Is SQLCriteria.typCompOperator OrElse
                    TypeOf (treeCriteria.SelectedNode.Tag) Is interfaceCriteriaValue Then
                'selected an expression, the operator or the value
                'replace the comparison with a logical node containing the comparison and the current obj
                If treeCriteria.Nodes.Count = 1 AndAlso TypeOf (treeCriteria.Nodes(0).Tag) Is SQLCriteria Then
                    ' Parent is the comparison that owns the selected expression, operator or
                    ' value node.
                    Return EditCriteria(treeCriteria.SelectedNode.Parent,
                                        New SQLLogical({CType(treeCriteria.SelectedNode.Parent.Tag, interfaceCriteria), obj})
                                       ).Nodes(1)
                Else
                    ' Parent.Parent is the group holding that comparison, so obj becomes its
                    ' sibling.
                    treeCriteria.SelectedNode.Parent.Parent.Nodes.Add(newnode)
                End If
            Else
                Throw New Exception("Unknown interfaceCriteria")
            End If
        End If
        Return newnode
    End Function

    Private Function EditCriteria(node As TreeNode, obj As interfaceCriteria) As TreeNode
        ' Replaces the node with one built from obj at the same index, or does nothing and returns
        ' Nothing when the node holds no criteria or obj is Nothing.
        If IsInterfaceCriteria(node) AndAlso node IsNot Nothing AndAlso obj IsNot Nothing Then
            Dim intIndex As Integer = node.Index
            Dim newnode = CreateCriteriaNode(obj)
            'Insert Node
            If node.Parent Is Nothing Then
                treeCriteria.Nodes.Insert(intIndex, newnode)
            Else
                node.Parent.Nodes.Insert(intIndex, newnode)
            End If

            'Remove node from original position
            node.Remove()

            newnode.Expand()
            Return newnode
        Else
            Return Nothing
        End If
    End Function

    Private Sub UpdateSQLCriteriaValue(node As TreeNode, newText As String)
        ' Rebuilds the comparison from ExpressionA, the operator node's text and the given value
        ' text, then stores it even when parsing reported an error.
        Dim objCriteria As SQLCriteria = node.Tag

        Dim strError As String = ""
        Dim objNewCriteria As New SQLCriteria(objCriteria.ExpressionA,
                                              SQLCriteria.OperatorFromString(node.Nodes(1).Text),
                                              newText,
                                              strError,
                                              AllowPrompt)

        'Update the criteria objects
        node.Nodes(2).Tag = objNewCriteria.ExpressionB

        ' ExpressionB of the rebuilt comparison is the parsed value, so the value node and the
        ' comparison tag stay consistent.
        node.Tag = objNewCriteria

        'Change the text of the node to reflect the built criteria
        If strError = "" Then
            node.Text = objNewCriteria.ToString
        Else
            ' An error is shown by appending it to the comparison's text, for example the criteria
            ' text followed by "(error: " and the message.
            node.Text = objNewCriteria.ToString & " (error: " & strError & ")"
        End If
    End Sub
    Private Sub UpdateSQLCriteria(node As TreeNode)
        ' Like UpdateSQLCriteriaValue, but takes the value from the value node: its tag when it is
        ' an SQLExpression (after Insert), otherwise its text. Used after operator edits, Insert
        ' and Clear.
        Dim objCriteria As SQLCriteria = node.Tag

        Dim strError As String = ""
        Dim objNewCriteria As SQLCriteria

        If TypeOf (node.Nodes(2).Tag) Is SQLExpression Then
            objNewCriteria = New SQLCriteria(objCriteria.ExpressionA,
                                                      SQLCriteria.OperatorFromString(node.Nodes(1).Text),
                                                      CType(node.Nodes(2).Tag, SQLExpression),
                                                      strError)
        Else
            objNewCriteria = New SQLCriteria(objCriteria.ExpressionA,
                                                     SQLCriteria.OperatorFromString(node.Nodes(1).Text),
                                                     node.Nodes(2).Text,
                                                     strError, AllowPrompt)
        End If

        'Update the criteria objects
        node.Nodes(2).Tag = objNewCriteria.ExpressionB
        node.Tag = objNewCriteria

        'Change the text of the node to reflect the built criteria
        If strError = "" Then
            node.Text = objNewCriteria.ToString
        Else
            node.Text = objNewCriteria.ToString & " (error: " & strError & ")"
        End If
    End Sub

    Private Sub UpdateButtons()
        If Me.blnInEdit Then
            toolCriteriaAdd.Enabled = False
            toolCriteriaEdit.Enabled = False
            toolCriteriaRemove.Enabled = False
            toolCriteriaOut.Enabled = False
            toolCriteriaInsert.Enabled = False
            toolCriteriaClear.Enabled = False
        Else
            ' Add needs a search item, Remove and Out need a selected group or comparison, and
            ' Insert and Clear need a selected value slot.
            toolCriteriaAdd.Enabled = IsSearch(Me.nodeSearch)
            toolCriteriaEdit.Enabled = CanEdit(treeCriteria.SelectedNode)
            toolCriteriaRemove.Enabled = IsInterfaceCriteria(treeCriteria.SelectedNode)
            toolCriteriaOut.Enabled = IsInterfaceCriteria(treeCriteria.SelectedNode)
            toolCriteriaInsert.Enabled = CanInsert(treeCriteria.SelectedNode)
            toolCriteriaClear.Enabled = CanClear(treeCriteria.SelectedNode)
        End If
    End Sub

    Private Sub toolCriteria_Click(sender As Object, e As EventArgs) Handles toolCriteriaAdd.Click, toolCriteriaEdit.Click, toolCriteriaRemove.Click, toolCriteriaOut.Click, toolCriteriaInsert.Click, toolCriteriaClear.Click
        ' Every toolbar button shares this handler, and the action is chosen by comparing the
        ' sender's name with each button's name.
        Dim ctrl As String = CType(sender, ToolStripButton).Name
        If ctrl = Me.toolCriteriaAdd.Name Then
            If IsSearch(Me.nodeSearch) Then
                Dim objSearch = CType(Me.nodeSearch.Tag, SearchTreeObjects.SearchItem).Data
                If objSearch.Criteria Is Nothing Then
                    'The search doesn't have criteria on itself, use the output if there's only one
                    If objSearch.Output.Count = 1 Then
                        ' Starts a comparison of the single output column equal to its default
                        ' value, then selects the value node and opens it for editing so the user
                        ' can type the value at once.
                        Dim nodeNew = AddCriteria(New SQLCriteria(objSearch.Output(0),
                                        SQLCriteria.typCompOperator.equals,
                                        objSearch.Output(0).DefaultValue))
                        nodeNew.ExpandAll()
                        treeCriteria.SelectedNode = nodeNew.Nodes(2)
                        Me.OnDataChanged()
                        treeCriteria.SelectedNode.BeginEdit()
                    End If
                Else
                    'Insert prepopulated criteria
                    'This is stored in "AddCriteria", so populating the criteria
                    'here does not change the original objCriteria
                    'This allows us to run the process several times on the same objSearch
                    'without modifying the original object
                    Dim nodeNew = AddCriteria(objSearch.Criteria)
                    treeCriteria.SelectedNode = nodeNew
                    nodeNew.ExpandAll()
                    Me.OnDataChanged()
                End If
            End If
        ElseIf ctrl = Me.toolCriteriaEdit.Name Then
            ' Reached only when CanEdit enabled the button for the current selection.
            treeCriteria.SelectedNode.BeginEdit()
        ElseIf ctrl = Me.toolCriteriaRemove.Name Then
            If IsInterfaceCriteria(treeCriteria.SelectedNode) Then
                ' Removes the node together with all nodes under it.
                treeCriteria.SelectedNode.Remove()
                Me.OnDataChanged()
            End If
        ElseIf ctrl = Me.toolCriteriaOut.Name Then
            CriteriaOut()
            Me.OnDataChanged()
        ElseIf ctrl = Me.toolCriteriaInsert.Name Then
            ' The value slot takes the search's single output expression; because its tag is now
            ' an SQLExpression, UpdateSQLCriteria passes it as an expression rather than parsing
            ' text.
            Dim objExpression As SQLExpression = CType(Me.nodeSearch.Tag, SearchTreeObjects.SearchItem).Data.Output(0)
            treeCriteria.SelectedNode.Text = objExpression.ToString
            treeCriteria.SelectedNode.Tag = objExpression
            UpdateSQLCriteria(treeCriteria.SelectedNode.Parent)
            Me.OnDataChanged()
        ElseIf ctrl = Me.toolCriteriaClear.Name Then
            ' Resets the value slot to the default value of the comparison's expression, read from
            ' node 0.
            Dim objExpression As SQLExpression = CType(treeCriteria.SelectedNode.Parent.Nodes(0).Tag, SQLExpression)
            treeCriteria.SelectedNode.Text = objExpression.DefaultValue.ToString
            treeCriteria.SelectedNode.Tag = objExpression.DefaultValue
            UpdateSQLCriteria(treeCriteria.SelectedNode.Parent)
            Me.OnDataChanged()
        End If
        ' The selection or tree structure may have changed, so every button is recomputed after
        ' any action.
        UpdateButtons()
    End Sub

    Private Sub treeCriteria_AfterLabelEdit(sender As Object, e As NodeLabelEditEventArgs) Handles treeCriteria.AfterLabelEdit
        If treeCriteria.SelectedNode Is Nothing Then Return
        ' A Nothing label means the edit was cancelled or the text left unchanged, so only the
        ' event, the edit flag and the buttons are handled.
        If e.Label Is Nothing Then Me.OnDataChanged() : Me.blnInEdit = False : UpdateButtons() : Exit Sub

        If TypeOf (treeCriteria.SelectedNode.Tag) Is SQLLogical Then
            ' A group's new label is turned into a fresh SQLLogical; its members stay as child
            ' nodes, so the tag stays childless.
            treeCriteria.SelectedNode.Tag = New SQLLogical(e.Label)
        ElseIf treeCriteria.SelectedNode.Parent IsNot Nothing AndAlso
                TypeOf (treeCriteria.SelectedNode.Parent.Tag) Is SQLCriteria Then
            If (TypeOf (treeCriteria.SelectedNode.Tag) Is SQLValue OrElse
                TypeOf (treeCriteria.SelectedNode.Tag) Is SQLList OrElse
                TypeOf (treeCriteria.SelectedNode.Tag) Is SQLRange) Then
                ' The typed text is passed explicitly because the tree applies the new label to
                ' the node only after this handler returns. It is put on the node now as well, since
                ' ValidateData, run by the DataChanged listener below, reads the value node's text.
                treeCriteria.SelectedNode.Text = e.Label
                UpdateSQLCriteriaValue(treeCriteria.SelectedNode.Parent, e.Label)
            Else
                ' For the operator node the text is set first, since UpdateSQLCriteria reads the
                ' operator from it with OperatorFromString.
                treeCriteria.SelectedNode.Text = e.Label
                UpdateSQLCriteria(treeCriteria.SelectedNode.Parent)
            End If
        End If
        Me.OnDataChanged()
        Me.blnInEdit = False
        UpdateButtons()
    End Sub

    ''' <summary>
    ''' No parameters are declared, which VB accepts for an event handler; it only refreshes the
    ''' buttons for the new selection.
    ''' </summary>
    Private Sub tree_AfterSelect() Handles treeCriteria.AfterSelect
        UpdateButtons()
    End Sub

    Private Sub treeCriteria_BeforeLabelEdit(sender As Object, e As NodeLabelEditEventArgs) Handles treeCriteria.BeforeLabelEdit
        ' Cancelling here stops the edit for nodes CanEdit rejects; accepted edits lock the
        ' toolbar until AfterLabelEdit.
        If CanEdit(e.Node) Then
            Me.blnInEdit = True
            UpdateButtons()
        Else
            e.CancelEdit = True
        End If
    End Sub

    Private Sub treeCriteria_NodeMouseDoubleClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles treeCriteria.NodeMouseDoubleClick
        ' Only nodes without children are opened for editing, and BeforeLabelEdit can still cancel
        ' the edit.
        If treeCriteria.SelectedNode IsNot Nothing AndAlso treeCriteria.SelectedNode.Nodes.Count = 0 Then
            treeCriteria.SelectedNode.BeginEdit()
        End If
    End Sub

    'After drag and drop, clear empty "and"/"or" nodes
    Private Sub treeCriteria_PerformedDragDrop(sender As Object, e As ctrlTreeViewExtended.PerformedEventArgs) Handles treeCriteria.PerformedDragDrop
        ' Each root, from the last, is cleaned repeatedly until no empty group is removed beneath
        ' it. The index check is needed because an empty root group removes itself and shortens
        ' the root list.
        For n = treeCriteria.Nodes.Count - 1 To 0 Step -1
            While n < treeCriteria.Nodes.Count AndAlso DeleteEmptyLogicNode(treeCriteria.Nodes(n))
                'do nothing
            End While
        Next
        Me.OnDataChanged()
    End Sub


    'Validate Drag and Drop
    Private Sub treeCriteria_ValidateDragDrop(sender As Object, e As ctrlTreeViewExtended.ValidateEventArgs) Handles treeCriteria.ValidateDragDrop
        ' Nodes can be dropped into a group but not beside it, and beside a comparison but not
        ' into it, so comparisons keep their three-part layout; other targets leave the settings
        ' unchanged.
        If e.nodeTo IsNot Nothing AndAlso TypeOf (e.nodeTo.Tag) Is SQLLogical Then
            e.blnAllowAboveBelow = False
            e.blnAllowInto = True
        ElseIf e.nodeTo IsNot Nothing AndAlso TypeOf (e.nodeTo.Tag) Is SQLCriteria Then
            e.blnAllowAboveBelow = True
            e.blnAllowInto = False
        End If
    End Sub

End Class
