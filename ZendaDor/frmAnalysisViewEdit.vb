''' <summary>
''' Edits a coordination view as two flat lists of data field items, one per tree. Initialize loads
''' the field picker and fills both trees from the Clone of the view passed in. Items are added from
''' the picker's selection and removed from the trees, with toolbar buttons enabled only when the
''' selection is a field item. The OK handler rebuilds Data's two lists from the tree nodes. Closing
''' with OK is refused unless both lists have at least one item.
''' </summary>
Public Class frmAnalysisViewEdit
    Public Data As New Coordination.Data.cView

    ''' <summary>
    ''' Call before the form is shown. Passing Nothing leaves both trees empty and keeps Data as a
    ''' new empty view.
    ''' </summary>
    Public Sub Initialize(ByVal typData As Coordination.Data.cDataType, ByVal _data As Coordination.Data.cView)
        Call Me.cFields.Initialize(typData)

        If Not _data Is Nothing Then
            Me.Data = _data.Clone
            For Each itmV As Coordination.Data.cDataFieldItem In Me.Data.vItems
                ' Each node's Tag holds the item itself, and the add and OK handlers read the Tag
                ' back.
                Me.treeV.Nodes.Add(itmV.ToString).Tag = itmV
            Next
            For Each itmI As Coordination.Data.cDataFieldItem In Me.Data.iItems
                Me.treeI.Nodes.Add(itmI.ToString).Tag = itmI
            Next
        End If
    End Sub

    Private Sub UpdateVToolBar()
        Me.toolVRemove.Enabled = Me.treeV.SelectedNode IsNot Nothing AndAlso TypeOf (Me.treeV.SelectedNode.Tag) Is Coordination.Data.cDataFieldItem
    End Sub
    Private Sub UpdateIToolBar()
        Me.toolIRemove.Enabled = Me.treeI.SelectedNode IsNot Nothing AndAlso TypeOf (Me.treeI.SelectedNode.Tag) Is Coordination.Data.cDataFieldItem
    End Sub
    Private Sub cFields_SelectedObjectChanged(ByVal sender As Object, ByVal e As ctrlAnalysisDataFields.ObjectEventArgs) Handles cFields.SelectedObjectChanged
        Me.toolVAdd.Enabled = False
        Me.toolIAdd.Enabled = False
        ' Any selected object that is not a field item leaves both add buttons disabled.
        If Not e.obj Is Nothing AndAlso TypeOf (e.obj) Is Coordination.Data.cDataFieldItem Then
            Me.toolVAdd.Enabled = True
            Me.toolIAdd.Enabled = True
        End If
    End Sub
    Private Sub treeV_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles treeV.AfterSelect
        Call UpdateVToolBar()
    End Sub
    Private Sub treeI_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles treeI.AfterSelect
        Call UpdateIToolBar()
    End Sub
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' The lists are rebuilt in tree order, so reordering nodes in a tree changes the saved
        ' order. Nodes whose Tag is not a field item are dropped.
        Me.Data.vItems.Clear()
        Me.Data.iItems.Clear()
        For Each node As TreeNode In Me.treeV.Nodes
            If TypeOf (node.Tag) Is Coordination.Data.cDataFieldItem Then
                Me.Data.vItems.Add(node.Tag)
            End If
        Next
        For Each node As TreeNode In Me.treeI.Nodes
            If TypeOf (node.Tag) Is Coordination.Data.cDataFieldItem Then
                Me.Data.iItems.Add(node.Tag)
            End If
        Next
    End Sub
    Private Sub toolVAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolVAdd.Click
        ' Items are compared by reference. If the item is already in the tree, its node is
        ' selected instead of adding a duplicate.
        For Each node As TreeNode In Me.treeV.Nodes
            If node.Tag Is Me.cFields.SelectedObject Then
                Me.treeV.SelectedNode = node
                Exit Sub
            End If
        Next
        Me.treeV.Nodes.Add(Me.cFields.SelectedObject.ToString).Tag = Me.cFields.SelectedObject
    End Sub
    Private Sub toolIAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolIAdd.Click
        For Each node As TreeNode In Me.treeI.Nodes
            If node.Tag Is Me.cFields.SelectedObject Then
                Me.treeI.SelectedNode = node
                Exit Sub
            End If
        Next
        Me.treeI.Nodes.Add(Me.cFields.SelectedObject.ToString).Tag = Me.cFields.SelectedObject
    End Sub
    Private Sub toolVRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles toolVRemove.Click
        ' This has no Nothing check and relies on the button being enabled only while a node is
        ' selected.
        Me.treeV.SelectedNode.Remove()
        Call UpdateVToolBar()
    End Sub
    Private Sub toolIRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles toolIRemove.Click
        Me.treeI.SelectedNode.Remove()
        Call UpdateIToolBar()
    End Sub
    Private Sub tree_ValidateDragDrop(ByVal sender As Object, ByVal e As ctrlTreeViewExtended.ValidateEventArgs) Handles treeV.ValidateDragDrop, treeI.ValidateDragDrop
        ' Dropping a node into another node is refused, which keeps the trees flat. The OK handler
        ' reads only top-level nodes, so nested ones would be lost.
        e.blnAllowInto = False
    End Sub
    Private Sub frm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Call APP_SETTINGS.LoadFormSettings(Me, Me.Name, False)
    End Sub
    Private Sub frm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Any close without OK skips both the validation and the settings save.
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            If Me.Data.vItems.Count > 0 AndAlso Me.Data.iItems.Count > 0 Then
                Call APP_SETTINGS.SaveFormSettings(Me, Me.Name, False, False)
            Else
                Call frmMessage.ShowDialog(Me, "View Error", frmMessage.enumMessage.typError, "A coordination view must contain victim information and interferer information.", "OK", "", "", "", False, frmMessage.enumButton.Button1)
                ' Cancelling keeps the dialog open so the missing items can be added.
                e.Cancel = True
            End If
        End If
    End Sub

End Class
