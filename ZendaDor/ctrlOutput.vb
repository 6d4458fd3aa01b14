' A user control that keeps an ordered list of SQLExpression output fields as nodes of treeOutput,
' with each node's Tag holding its expression. Initialize takes the list and a cloned schema and
' builds the nodes. From then on the tree holds the current state, and Data rebuilds the list from
' the nodes on each read. Toolbar buttons add clones of the output of the search item set in
' nodeSearch, edit or create expressions through frmSQLExpression, or remove the selected node,
' and most branches raise DataChanged. Button states are recalculated after a selection, after a
' change of nodeSearch and after each click.
Imports ZendaDor.SQL.Search

Public Class ctrlOutput

#Region "Property Declarations"
    Public Event DataChanged As System.EventHandler
    ''' <summary>
    ''' Only current right after Initialize or a read of Data, since adds, edits, removals and
    ''' renames change only the tree.
    ''' </summary>
    Private _Data As List(Of SQLExpression)
    Private _nodeSearch As TreeNode
    Private Schema As SQL.Schema
#End Region

#Region "Properties"
    ''' <summary>
    ''' Each read replaces _Data with a new list, but the expressions in it are the same objects
    ''' held in the nodes' Tags.
    ''' </summary>
    Public ReadOnly Property Data() As List(Of SQLExpression)
        Get
            RetrieveData()
            Return _Data
        End Get
    End Property

    Public Property nodeSearch() As TreeNode
        Get
            Return _nodeSearch
        End Get
        Set(ByVal Value As TreeNode)
            ' Add is enabled only while this node's Tag is a SearchItem, so the buttons must be
            ' re-evaluated whenever it changes.
            _nodeSearch = Value
            UpdateButtons()
        End Set
    End Property
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Must run before the Edit or New dialogs are used, since they receive Schema. A second call
    ''' appends nodes to the existing tree without clearing it.
    ''' </summary>
    Public Sub Initialize(ByVal obj As List(Of SQLExpression), ByVal objschema As SQL.Schema)
        'Save local copy of data
        Schema = objschema.Clone

        ' A Nothing list becomes empty, so DisplayData adds no nodes.
        If (obj Is Nothing) Then
            _Data = New List(Of SQLExpression)()
        Else
            _Data = obj
        End If

        'Copies data into user interface
        DisplayData()
    End Sub

    Public Function ValidateData() As String
        ' Reads through Data so the check reflects the tree. For example, after every node is
        ' removed the count is 0 and the message is returned, while an empty string means valid.
        Dim objData As List(Of SQLExpression) = Data
        If objData Is Nothing OrElse objData.Count = 0 Then Return "At least one output field must be specified."
        Return ""
    End Function

#End Region

#Region "Constructors"
    Public Sub New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' New and Edit are hidden here, although UpdateButtons still sets Edit's enabled state.
        toolOutputNew.Visible = False
        toolOutputEdit.Visible = False
        'Add any initialization after the InitializeComponent() call.
    End Sub
#End Region

#Region "Event Handlers"
    Protected Overridable Sub OnDataChanged()
        RaiseEvent DataChanged(Me, EventArgs.Empty)
    End Sub
#End Region

#Region "Helper Methods"
    Private Sub DisplayData()
        Dim objItem As SQLExpression

        For Each objItem In _Data
            treeOutput.Nodes.Add(CreateOutputNode(objItem))
        Next objItem
    End Sub

    Private Sub RetrieveData()
        Dim objNode As TreeNode

        _Data = New List(Of SQLExpression)()

        ' Collects only top-level nodes, in display order, and skips any node whose Tag is not an
        ' SQLExpression.
        For Each objNode In treeOutput.Nodes
            If TypeOf (objNode.Tag) Is SQLExpression Then _Data.Add(CType(objNode.Tag, SQLExpression))
        Next objNode
    End Sub

    Private Sub AddOutput(ByVal obj As SQLExpression)
        Dim node As TreeNode

        node = CreateOutputNode(obj)
        treeOutput.Nodes.Add(node)
        treeOutput.SelectedNode = node
    End Sub

    Private Function CreateOutputNode(ByVal obj As SQLExpression) As TreeNode
        ' The label is taken from ToString once, at creation, and later changes only through label
        ' editing.
        Dim node As New TreeNode(obj.ToString())
        node.Tag = obj
        Return node
    End Function

    Private Function EditOutput(ByVal node As TreeNode, ByVal obj As SQLExpression) As TreeNode
        Dim nodeNew As TreeNode
        Dim intIndex As Integer

        ' Replaces the node instead of changing it, which keeps its position. For example, editing
        ' index 2 of 4 inserts the new node at 2, pushing the old one to 3, and removing the old
        ' one leaves 4 nodes with the new one at 2. It returns Nothing if either argument is
        ' unusable.
        If (IsSQLExpression(node) AndAlso Not node Is Nothing AndAlso Not obj Is Nothing) Then
            intIndex = node.Index
            nodeNew = CreateOutputNode(obj)
            If node.Parent Is Nothing Then
                treeOutput.Nodes.Insert(intIndex, nodeNew)
            Else
                node.Parent.Nodes.Insert(intIndex, nodeNew)
            End If
            node.Remove()
            Return nodeNew
        Else
            Return Nothing
        End If
    End Function

    Private Sub RemoveOutput()
        If IsSQLExpression(treeOutput.SelectedNode) Then
            treeOutput.SelectedNode.Remove()
        End If
    End Sub

    Private Function IsSQLExpression(ByVal node As TreeNode) As Boolean
        If Not node Is Nothing AndAlso TypeOf (node.Tag) Is SQLExpression Then
            Return True
        End If
        Return False
    End Function

    Private Function IsSearch(ByVal node As TreeNode) As Boolean
        If Not node Is Nothing AndAlso TypeOf (node.Tag) Is SearchTreeObjects.SearchItem Then
            Return True
        End If
        Return False
    End Function

    Private Sub UpdateButtons()
        toolOutputAdd.Enabled = IsSearch(nodeSearch)
        toolOutputEdit.Enabled = IsSQLExpression(treeOutput.SelectedNode)
        toolOutputRemove.Enabled = IsSQLExpression(treeOutput.SelectedNode)
    End Sub
#End Region

#Region "Button Handlers"
    Private Sub toolOutput_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolOutputRemove.Click, toolOutputNew.Click, toolOutputEdit.Click, toolOutputAdd.Click
        Dim name As String
        name = CType(sender, ToolStripButton).Name
        If name = toolOutputAdd.Name Then
            ' Add from Search Result
            If IsSearch(nodeSearch) Then
                ' Each output expression is cloned into its own node and raises DataChanged
                ' separately, so a search item with three outputs raises the event three times.
                For Each obj As SQLExpression In CType(nodeSearch.Tag, SearchTreeObjects.SearchItem).Data.Output
                    AddOutput(CType(obj.Clone, SQLExpression))
                    OnDataChanged()
                Next
            End If
        ElseIf name = toolOutputEdit.Name Then
            ' Edit
            If IsSQLExpression(treeOutput.SelectedNode) Then
                Using frm As New frmSQLExpression()
                    frm.Initialize(CType(treeOutput.SelectedNode.Tag, SQLExpression), Schema)
                    If (frm.ShowDialog() = DialogResult.OK) Then
                        ' The dialog's result is cloned before it becomes the Tag, and the
                        ' replacement node is selected so Edit and Remove stay enabled.
                        treeOutput.SelectedNode = EditOutput(treeOutput.SelectedNode, CType(frm.Data.Clone, SQLExpression))
                        OnDataChanged()
                    End If
                End Using
            End If
        ElseIf name = toolOutputRemove.Name Then
            'Remove
            If IsSQLExpression(treeOutput.SelectedNode) Then
                RemoveOutput()
                OnDataChanged()
            End If
        ElseIf name = toolOutputNew.Name Then
            'New Output
            Using frm As New frmSQLExpression()
                frm.Initialize(Nothing, Schema)
                If (frm.ShowDialog() = DialogResult.OK) Then
                    ' The result is cloned before it becomes a node's Tag, and AddOutput selects
                    ' the new node.
                    AddOutput(CType(frm.Data.Clone, SQLExpression))
                End If
            End Using
        End If
        ' Runs after every branch because removals and inserts change the selection.
        UpdateButtons()
    End Sub

    Private Sub treeOutput_ValidateDragDrop(ByVal sender As Object, ByVal e As ZendaDor.ctrlTreeViewExtended.ValidateEventArgs) Handles treeOutput.ValidateDragDrop
        e.blnAllowAboveBelow = True
        e.blnAllowInto = False
    End Sub

    Private Sub tree_ButtonValidation() Handles treeOutput.AfterSelect
        UpdateButtons()
    End Sub

    Private Sub treeOutput_AfterLabelEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles treeOutput.AfterLabelEdit
        If Not e.Label Is Nothing AndAlso Not treeOutput.SelectedNode Is Nothing AndAlso IsSQLExpression(treeOutput.SelectedNode) Then
            ' Renames the stored expression itself; e.Label is Nothing when the user cancels the
            ' edit.
            CType(treeOutput.SelectedNode.Tag, SQLExpression).Name = e.Label
            OnDataChanged()
        End If
    End Sub

    Private Sub treeOutput_BeforeLabelEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles treeOutput.BeforeLabelEdit
        ' Only expression nodes may be renamed, and every other node cancels the edit.
        If Not treeOutput.SelectedNode Is Nothing AndAlso IsSQLExpression(treeOutput.SelectedNode) Then
            e.CancelEdit = False
        Else
            e.CancelEdit = True
        End If
    End Sub
#End Region

End Class
