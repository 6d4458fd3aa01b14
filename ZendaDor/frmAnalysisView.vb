''' <summary>
''' Lets the user manage a list of cView objects kept in one serialized file. Initialize loads the
''' list into the top-level tree, with each node holding its view in Tag. Selecting a node fills
''' treeV and treeI with that view's vItems and iItems. The toolbar adds, copies, edits, renames,
''' removes, imports and exports views by changing tree nodes only. The tree stays the working copy
''' until btnOK rebuilds Data from the nodes and writes it to objFileInfo, so Initialize has to run
''' before OK is clicked.
''' </summary>
Public Class frmAnalysisView
    ' Begin Form Data
    Public Data As New List(Of ZendaDor.Coordination.Data.cView)
    Public objFileInfo As System.IO.FileInfo
    ''' <summary>
    ''' Passed to frmAnalysisViewEdit on Add and Edit, and stays All unless Initialize supplies
    ''' another value.
    ''' </summary>
    Public typData As ZendaDor.Coordination.Data.cDataType = ZendaDor.Coordination.Data.cDataType.All

    ' End Form Data
    Public Sub Initialize(ByVal _objFileInfo As System.IO.FileInfo, ByVal selView As ZendaDor.Coordination.Data.cView, ByVal _typData As ZendaDor.Coordination.Data.cDataType)
        Me.objFileInfo = _objFileInfo
        Me.typData = _typData

        ' A missing file leaves the tree empty and Data unchanged, yet the same path is still
        ' written on OK.
        If objFileInfo.Exists Then
            Dim obj As Object = ZendaDor.Main.LoadFromSerialization(objFileInfo.FullName, Nothing)
            ' Content of any other type, or Nothing, is ignored, and Data keeps its current list,
            ' which is then shown.
            If TypeOf obj Is List(Of ZendaDor.Coordination.Data.cView) Then
                Me.Data = obj
            End If

            For Each v As ZendaDor.Coordination.Data.cView In Data
                Dim nod As TreeNode = Me.tree.Nodes.Add(v.ToString)
                nod.Tag = v

                ' Setting SelectedNode raises AfterSelect, which fills the detail trees for the
                ' preselected view.
                If v.Equals(selView) Then tree.SelectedNode = nod
            Next

        End If
    End Sub

    Private Sub DisplaySelectedItem(ByVal obj As ZendaDor.Coordination.Data.cView)
        ' Buttons are refreshed before the early exit so that a null selection still disables
        ' them.
        Me.UpdateButtons()
        Me.treeV.Nodes.Clear()
        Me.treeI.Nodes.Clear()
        If obj Is Nothing Then Exit Sub
        For Each f As ZendaDor.Coordination.Data.cDataFieldItem In obj.vItems
            Me.treeV.Nodes.Add(f.ToString).Tag = f
        Next

        For Each f As ZendaDor.Coordination.Data.cDataFieldItem In obj.iItems
            Me.treeI.Nodes.Add(f.ToString).Tag = f
        Next

    End Sub

    Private Sub UpdateButtons()
        ' Add and Import are never touched here, while the other buttons need a selected node
        ' carrying a cView.
        Me.toolCopy.Enabled = False
        Me.toolRemove.Enabled = False
        Me.toolRename.Enabled = False
        Me.toolEdit.Enabled = False
        Me.toolExport.Enabled = False

        If Not Me.tree.SelectedNode Is Nothing AndAlso _
            TypeOf Me.tree.SelectedNode.Tag Is ZendaDor.Coordination.Data.cView Then
            Me.toolCopy.Enabled = True
            Me.toolRemove.Enabled = True
            Me.toolRename.Enabled = True
            Me.toolEdit.Enabled = True
            Me.toolExport.Enabled = True
        End If
    End Sub

    Private Sub tree_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles tree.AfterLabelEdit
        ' Label is Nothing when the edit is cancelled or leaves the text unchanged, so Name only
        ' follows a real new label.
        If TypeOf e.Node.Tag Is ZendaDor.Coordination.Data.cView AndAlso Not e.Label Is Nothing Then
            DirectCast(e.Node.Tag, ZendaDor.Coordination.Data.cView).Name = e.Label
        End If
    End Sub

    Private Sub tree_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tree.AfterSelect
        If Me.tree.SelectedNode Is Nothing OrElse _
            Not TypeOf Me.tree.SelectedNode.Tag Is ZendaDor.Coordination.Data.cView Then
            Me.DisplaySelectedItem(Nothing)
            Return
        End If

        Me.DisplaySelectedItem(DirectCast(Me.tree.SelectedNode.Tag, ZendaDor.Coordination.Data.cView))
    End Sub

    Private Sub tool_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles toolCopy.Click, toolExport.Click, toolEdit.Click, toolImport.Click, toolRemove.Click, toolRename.Click, toolAdd.Click
        ' Each handled control is dispatched by its Name, so every button wired here must be a
        ' ToolStripButton with a distinct name.
        Select Case DirectCast(sender, ToolStripButton).Name
            Case Me.toolAdd.Name
                Using frm As New ZendaDor.frmAnalysisViewEdit
                    frm.Initialize(Me.typData, Nothing)
                    If frm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                        Dim v As ZendaDor.Coordination.Data.cView = frm.Data
                        Dim nod As TreeNode = Me.tree.Nodes.Add(v.ToString)

                        ' Selecting here raises AfterSelect before Tag is set, which clears the
                        ' details and disables buttons. The explicit DisplaySelectedItem below
                        ' redraws them once the Tag holds the new view.
                        Me.tree.SelectedNode = nod
                        nod.Tag = v
                        nod.EnsureVisible()
                        Me.DisplaySelectedItem(v)
                        ' Starting a label edit lets the user name the view at once, and
                        ' AfterLabelEdit copies the result into Name.
                        nod.BeginEdit()
                    End If

                End Using


            Case Me.toolCopy.Name
                If (Not Me.tree.SelectedNode Is Nothing) AndAlso _
                    TypeOf Me.tree.SelectedNode.Tag Is ZendaDor.Coordination.Data.cView Then
                    ' A view named "Sales" becomes a clone named "Copy of Sales" in its own node,
                    ' so edits to it leave the original untouched.
                    Dim v As ZendaDor.Coordination.Data.cView = DirectCast(Me.tree.SelectedNode.Tag, ZendaDor.Coordination.Data.cView).Clone
                    v.Name = "Copy of " & v.Name
                    Dim nod As TreeNode = Me.tree.Nodes.Add(v.ToString)
                    nod.Tag = v
                    nod.EnsureVisible()
                    Me.tree.SelectedNode = nod
                    Me.DisplaySelectedItem(v)
                    nod.BeginEdit()
                End If

            Case Me.toolEdit.Name
                If (Not Me.tree.SelectedNode Is Nothing) AndAlso _
                        TypeOf Me.tree.SelectedNode.Tag Is ZendaDor.Coordination.Data.cView Then

                    Using frm As New ZendaDor.frmAnalysisViewEdit
                        frm.Initialize(Me.typData, Me.tree.SelectedNode.Tag)
                        If frm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                            Dim v As ZendaDor.Coordination.Data.cView = frm.Data

                            ' The dialog's result replaces the Tag, and the node text is refreshed
                            ' from it.
                            Me.tree.SelectedNode.Tag = v
                            Me.tree.SelectedNode.Text = v.ToString
                            Me.DisplaySelectedItem(v)
                        End If
                    End Using

                End If

            Case Me.toolRemove.Name
                If Me.tree.SelectedNode Is Nothing Then Exit Select
                ' Any selected node is removed, whatever its Tag, and the detail trees are only
                ' cleared here once the tree is empty.
                Me.tree.SelectedNode.Remove()

                If Me.tree.Nodes.Count = 0 Then
                    Me.DisplaySelectedItem(Nothing)
                End If


            Case Me.toolRename.Name
                If Not Me.tree.SelectedNode Is Nothing Then Me.tree.SelectedNode.BeginEdit()

            Case Me.toolExport.Name
                If Not Me.tree.SelectedNode Is Nothing AndAlso _
                    TypeOf Me.tree.SelectedNode.Tag Is ZendaDor.Coordination.Data.cView Then
                    Dim strFile As String = ""
                    If ZendaDor.Main.SaveFileDialog(strFile, Nothing, "Export Analysis View..", "ZendaDor Analysis View File (*.scaview)|*.scaview") = True Then
                        ' Only the selected view is written, as a single cView, which is the shape
                        ' Import accepts.
                        ZendaDor.Main.SaveToSerialization(strFile, Me.tree.SelectedNode.Tag)
                    End If
                End If

            Case Me.toolImport.Name
                Dim strFile As String = ""
                If ZendaDor.Main.OpenFileDialog(strFile, Nothing, "Import Analysis View...", "ZendaDor Analysis View File (*.scaview)|*.scaview") = True Then
                    Dim obj As Object = ZendaDor.Main.LoadFromSerialization(strFile, Nothing)
                    ' A file holding anything other than a single cView, such as a whole saved
                    ' list, is ignored without a message.
                    If TypeOf obj Is ZendaDor.Coordination.Data.cView Then
                        Dim v As ZendaDor.Coordination.Data.cView = obj
                        Dim nod As TreeNode = Me.tree.Nodes.Add(v.ToString)
                        nod.Tag = v
                        nod.EnsureVisible()
                        Me.tree.SelectedNode = nod
                        Me.DisplaySelectedItem(v)
                    End If
                End If

        End Select

    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Data is rebuilt from the nodes in tree order, so renames, removals, imports and edits
        ' made in the tree reach the file only here, overwriting it.
        Me.Data.Clear()
        For Each nod As TreeNode In Me.tree.Nodes
            If TypeOf nod.Tag Is ZendaDor.Coordination.Data.cView Then
                Me.Data.Add(nod.Tag)
            End If
        Next

        ZendaDor.Main.SaveToSerialization(Me.objFileInfo.FullName, Me.Data)

    End Sub

    Private Sub frm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Settings are keyed by the form's Name, so the layout saved on closing is restored the
        ' next time the form is shown.
        Main.APP_SETTINGS.LoadFormSettings(Me, Me.Name, False)
    End Sub

    Private Sub frm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Main.APP_SETTINGS.SaveFormSettings(Me, Me.Name, False, False)

    End Sub

End Class
