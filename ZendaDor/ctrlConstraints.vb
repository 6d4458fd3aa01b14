''' <summary>
''' A Windows Forms control for viewing and editing a list of constraints, where each list view item
''' keeps its Constraint object in its Tag. Initialize must be called first: it stores the allowed
''' condition types and the scope flag, builds the Add menu grouped by category, then fills the
''' list. Label edits, checkboxes and the copy, edit, rename and remove buttons all change the
''' Constraint objects in the item tags directly. Data hands back clones of those objects.
''' </summary>
Public Class ctrlConstraints

    Private ShowScope As Boolean = True
    Private objConditionType As Constraint.enumConditionType

    Public Sub New()
        'InicializarComponentes Windows Forms.
        InitializeComponent()
    End Sub

    Public ReadOnly Property Data() As Constraints
        Get
            ' Builds a new collection of clones on every read, so a caller changing the result
            ' leaves the list items untouched; items whose tag is not a Constraint are skipped.
            Dim ct As New Constraints
            If lv.Items.Count > 0 Then
                For Each item As ListViewItem In lv.Items
                    If TypeOf item.Tag Is Constraint Then
                        ct.Add(DirectCast(item.Tag, Constraint).Clone)
                    End If
                Next
            End If
            Return ct
        End Get
    End Property

    Public Sub Initialize(ByVal obj As Constraints,
                Optional ByVal _objConditionType As Constraint.enumConditionType = Constraint.enumConditionType.BiDirectional Or Constraint.enumConditionType.Uplink Or Constraint.enumConditionType.Downlink,
                Optional ByVal blnShowScope As Boolean = True)
        ' Both fields must be set before the two display calls: DisplayConstraints reads
        ' objConditionType to enable menus, and DisplayData reads ShowScope to drop a column.
        ShowScope = blnShowScope
        objConditionType = _objConditionType
        DisplayConstraints()
        DisplayData(obj)
    End Sub

    Private Sub UpdateButtons()
        ' The tool handlers read SelectedItems(0) without checking, so they are only enabled when
        ' exactly one item with a Constraint tag is selected.
        Dim ok As Boolean = lv.SelectedItems.Count = 1 AndAlso lv.SelectedItems(0).Tag IsNot Nothing AndAlso TypeOf lv.SelectedItems(0).Tag Is Constraint
        toolCopy.Enabled = ok
        toolRemove.Enabled = ok
        toolRename.Enabled = ok
        toolEdit.Enabled = ok
    End Sub

    Private Sub DisplayConstraints()

        'Create list of menues.
        Dim mnu As New List(Of ToolStripMenuItem)

        'Load constraints.
        Dim constraints As List(Of Constraint.iCondition) = Constraint.AvailableConstraints()

        'Create list of groups and populate.
        Dim CDefList As New List(Of String)
        ' Categories are kept once each, in the order first seen, so an index in CDefList is also
        ' the index of that group's menu in mnu.
        For Each cons As Constraint.iCondition In constraints
            If CDefList.Contains(cons.Category) = False Then
                CDefList.Add(cons.Category)
            End If
        Next

        'Display groups.
        For Each s As String In CDefList
            mnu.Add(New ToolStripMenuItem(s))
        Next s

        'Insert editors in groups.
        For Each item As Constraint.iCondition In constraints
            Dim menu As New ToolStripMenuItem(item.Name)
            menu.Tag = item
            ' This is a bitwise test of flags: a condition sharing no flag with the allowed set is
            ' still listed, but greyed out.
            menu.Enabled = (objConditionType And item.ConditionType) <> 0

            Dim num As Integer = CDefList.IndexOf(item.Category)
            If num >= 0 Then
                If mnu.Count > num Then
                    mnu(num).DropDownItems.Add(menu)
                    AddHandler menu.Click, AddressOf mnuAdd_Click
                End If
            End If
        Next

        'Add group.
        If mnu.Count > 0 Then
            toolAdd.DropDownItems.AddRange(mnu.ToArray)
        End If
    End Sub

    Private Sub DisplayData(ByVal obj As Constraints)

        'Borrar la columna name si esta deshabilitado.
        If ShowScope = False Then
            ' Index 2 is the scope column, removed from the list view itself when scope is hidden.
            lv.Columns.RemoveAt(2)
        End If

        If obj IsNot Nothing Then
            Dim lst As New List(Of ListViewItem)
            For Each cons As Constraint In obj
                Dim li As ListViewItem = cons.ToListItem(lv)
                lst.Add(li)
            Next
            ' Adding the whole batch between BeginUpdate and EndUpdate avoids a redraw for each
            ' item.
            lv.BeginUpdate()
            lv.Items.AddRange(lst.ToArray)
            lv.EndUpdate()
        End If
        UpdateButtons()
    End Sub

    Private Sub lv_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.LabelEditEventArgs) Handles lv.AfterLabelEdit
        ' Label is Nothing when the edit is cancelled, so the name is kept.
        If e.Label IsNot Nothing Then
            If lv.SelectedItems.Count = 1 AndAlso lv.SelectedItems(0).Tag IsNot Nothing AndAlso TypeOf lv.SelectedItems(0).Tag Is Constraint Then
                DirectCast(lv.SelectedItems(0).Tag, Constraint).Name = e.Label
            End If
        End If
    End Sub

    Private Sub lv_ItemChecked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles lv.ItemChecked
        If e.Item IsNot Nothing AndAlso TypeOf e.Item.Tag Is Constraint Then
            ' The checkbox state is written straight into the constraint's blnEnabled.
            DirectCast(e.Item.Tag, Constraint).blnEnabled = e.Item.Checked
        End If
    End Sub

    Private Sub lv_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lv.SelectedIndexChanged
        UpdateButtons()
    End Sub

    Private Sub mnuAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If TypeOf sender Is ToolStripMenuItem Then
            Dim menu As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
            If TypeOf menu.Tag Is Constraint.iCondition Then
                Dim c As New Constraint
                ' The menu tag is a shared template, so it is cloned to give each new constraint
                ' its own condition object.
                c.objCondition = DirectCast(menu.Tag, Constraint.iCondition).Clone
                Using frm As New frmConstraint
                    frm.Initialize(c, ShowScope)
                    If frm.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                        Dim li As ListViewItem = frm.Data.ToListItem(lv)
                        lv.Items.Add(li)
                        li.Selected = True
                        li.EnsureVisible()
                        ' Starts a label edit at once so the user can name the new constraint.
                        li.BeginEdit()
                    End If
                End Using
            End If
        End If
    End Sub

    Private Sub tool_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles toolRemove.Click, toolRename.Click, toolEdit.Click, toolCopy.Click
        ' All four buttons share this handler and are told apart by control name.
        Dim tool As String = DirectCast(sender, ToolStripButton).Name

        'Check for specific tool.
        If tool = toolEdit.Name Then
            Dim cons As Constraint = DirectCast(lv.SelectedItems(0).Tag, Constraint)
            Using frm As New frmConstraint
                frm.Initialize(cons, ShowScope)
                If frm.ShowDialog = DialogResult.OK Then
                    ' The existing item is refreshed in place, so its position and selection stay.
                    frm.Data.UpdateListItem(lv.SelectedItems(0))
                End If
            End Using
        ElseIf tool = toolRename.Name Then
            lv.SelectedItems(0).BeginEdit()

        ElseIf tool = toolCopy.Name Then
            Dim cons As Constraint = DirectCast(lv.SelectedItems(0).Tag, Constraint).Clone
            ' Works on a clone, so the copy and the original never share one Constraint.
            cons.Name = "Copy of " & cons.Name
            Dim li As ListViewItem = cons.ToListItem(lv)
            lv.Items.Add(li)
            li.Selected = True
            li.EnsureVisible()
            li.BeginEdit()
        ElseIf tool = toolRemove.Name Then
            ' For example, removing index 2 of three items leaves two, so pos fails the first test
            ' and the new last item, index 1, is selected instead.
            Dim pos As Integer = lv.SelectedItems(0).Index
            lv.SelectedItems(0).Remove()
            If lv.Items.Count > pos Then
                lv.Items(pos).Selected = True
            ElseIf lv.Items.Count > 0 Then
                lv.Items(lv.Items.Count - 1).Selected = True
            End If

        End If
        UpdateButtons()
    End Sub

End Class
