' A user control that maps a tree of checkable nodes to a dictionary of boolean options, keyed by
' each node's tag path joined with dots. Initialize pushes stored values onto the tree and falls
' back to DefaultValue for missing keys. Data reads the current check states back using the same
' keys. Check changes made by the user spread to ancestors and descendants, and both user checks
' and the check-all button raise DataChanged.
Option Strict On
Option Explicit On

Imports System.ComponentModel
Public Class ctrlIFICProcessingOptions

    ''' <summary>
    ''' A new dictionary is built on every read, so callers get a snapshot rather than a live view
    ''' of the tree.
    ''' </summary>
    Public ReadOnly Property Data As Dictionary(Of String, Boolean)
        Get
            Dim dict As New Dictionary(Of String, Boolean)
            RetrieveDataFromTree(dict, tree.Nodes)
            Return dict
        End Get
    End Property

    ''' <summary>
    ''' The tag compared here is the full dotted key from SetDataToTree, so "apia.nstc.44i" names a
    ''' third-level node while "ignoreadm" names a root node. Every other key defaults to checked.
    ''' </summary>
    Public Shared Function DefaultValue(ByVal tag As String) As Boolean
        Select Case tag

            Case "ignoreadm"
                Return False

            Case "apia.nstc.44i"
                Return False

            Case Else
                Return True

        End Select
    End Function

    Public Sub Initialize(ByVal obj As Dictionary(Of String, Boolean))
        SetDataToTree(obj, tree.Nodes)
    End Sub

    Public Event DataChanged As EventHandler

    Protected Overridable Sub OnDataChanged()
        RaiseEvent DataChanged(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' For a root tagged "apia" with a child tagged "nstc", the child's key is "apia.nstc". When
    ''' two nodes produce the same key, the first one reached in depth-first order keeps its value.
    ''' </summary>
    Private Sub RetrieveDataFromTree(ByRef dict As Dictionary(Of String, Boolean), ByVal nodes As TreeNodeCollection)
        For Each node As TreeNode In nodes
            Dim lst As New List(Of String)
            lst.Add(node.Tag.ToString)
            Dim par As TreeNode = node.Parent
            While Not par Is Nothing
                lst.Add(par.Tag.ToString)
                par = par.Parent
            End While
            ' Tags are gathered from the node up to the root, so reversing them puts the root's
            ' tag first.
            lst.Reverse()
            Dim key As String = Join(lst.ToArray, ".")
            If Not dict.ContainsKey(key) Then dict.Add(key, node.Checked)
            If node.Nodes.Count > 0 Then
                RetrieveDataFromTree(dict, node.Nodes)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Setting Checked here raises AfterCheck with Action Unknown. The handler ignores that action,
    ''' so initializing causes neither propagation nor DataChanged.
    ''' </summary>
    Private Sub SetDataToTree(ByVal dict As Dictionary(Of String, Boolean), ByVal nodes As TreeNodeCollection)
        For Each node As TreeNode In nodes
            Dim lst As New List(Of String)
            lst.Add(node.Tag.ToString)
            Dim par As TreeNode = node.Parent
            While Not par Is Nothing
                lst.Add(par.Tag.ToString)
                par = par.Parent
            End While
            lst.Reverse()
            Dim key As String = Join(lst.ToArray, ".")
            If dict.ContainsKey(key) Then
                node.Checked = dict.Item(key)
            Else
                node.Checked = DefaultValue(key)
            End If
            If node.Nodes.Count > 0 Then
                SetDataToTree(dict, node.Nodes)
            End If
        Next
    End Sub
    ''' <summary>
    ''' The changes here are programmatic and AfterCheck skips them, so this method walks every
    ''' descendant itself.
    ''' </summary>
    Private Sub RecNodeCheck(ByVal nodes As TreeNodeCollection, ByVal blnCheck As Boolean)
        For Each tmpNode As TreeNode In nodes
            tmpNode.Checked = blnCheck
            If tmpNode.Nodes.Count > 0 Then
                RecNodeCheck(tmpNode.Nodes, blnCheck)
            End If
        Next tmpNode
    End Sub

    Private Sub tool_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles toolExpand.Click, toolCollapse.Click, toolCheckAll.Click
        Select Case DirectCast(sender, ToolStripButton).Name
            Case toolExpand.Name
                tree.ExpandAll()
                If Not tree.SelectedNode Is Nothing Then tree.SelectedNode.EnsureVisible()
            Case toolCollapse.Name
                tree.CollapseAll()
                If Not tree.SelectedNode Is Nothing Then tree.SelectedNode.EnsureVisible()
            Case toolCheckAll.Name
                RecNodeCheck(tree.Nodes, True)
                OnDataChanged()
        End Select
    End Sub

    Private Sub tree_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tree.AfterCheck
        ' Changes made from code report Unknown. Exiting here keeps the handler from re-entering
        ' itself when it sets parents and children below.
        If e.Action = TreeViewAction.Unknown Then Exit Sub
        If e.Node.Checked Then
            Dim par As TreeNode = e.Node.Parent
            While Not par Is Nothing
                par.Checked = True
                par = par.Parent
            End While
        Else
            RecNodeCheck(e.Node.Nodes, False)
        End If
        ' For a root node, a single child copies the root's state. Otherwise every descendant
        ' does.
        If e.Node.Parent Is Nothing Then
            If e.Node.Nodes.Count = 1 Then
                e.Node.Nodes.Item(0).Checked = e.Node.Checked
            Else
                RecNodeCheck(e.Node.Nodes, e.Node.Checked)
            End If
        Else
            ' For a second-level node, the root stays checked only while at least one of its
            ' children is checked. A root with a single child simply mirrors that child.
            If e.Node.Parent.Parent Is Nothing Then
                If e.Node.Parent.Nodes.Count = 1 Then
                    e.Node.Parent.Checked = e.Node.Checked
                Else
                    Dim chk As Boolean = False
                    For Each nd As TreeNode In e.Node.Parent.Nodes
                        If nd.Checked Then
                            chk = True
                            Exit For
                        End If
                    Next
                    e.Node.Parent.Checked = chk
                End If
            End If
        End If
        OnDataChanged()
    End Sub

End Class
