''' <summary>
''' A user control that shows a list of Filter objects in a ListView, with each item's Tag holding
''' the Filter it displays. Initialize fills the list, toolbar buttons add, edit, copy, rename and
''' remove entries, and label edits and check boxes write straight back to the tagged Filter. Data
''' builds a new Filters collection of clones in the list's current order. UpdateButtons runs after
''' selection changes and after each toolbar action.
''' </summary>
Public Class ctrlFilters

    Public ReadOnly Property Data As Filters
        Get
            ' Items whose Tag is not a Filter are skipped, so only filter items reach the result.
            Dim ret As New Filters
            If lv.Items.Count > 0 Then
                For Each lvi As ListViewItem In lv.Items
                    If TypeOf lvi.Tag Is Filter Then
                        ret.Add(DirectCast(lvi.Tag, Filter).Clone)
                    End If
                Next
            End If
            Return ret
        End Get
    End Property

    ''' <summary>
    ''' Appends items for obj to whatever the list already holds; passing Nothing only refreshes the
    ''' buttons.
    ''' </summary>
    Public Sub Initialize(ByVal obj As Filters)
        DisplayData(obj)
    End Sub

    Private Sub UpdateButtons()
        ' Edit, rename, copy and remove all act on SelectedItems(0), so they are enabled only when
        ' exactly one Filter item is selected; Add is never disabled here.
        Dim blnEnable As Boolean = lv.SelectedItems.Count = 1 _
                                    AndAlso lv.SelectedItems(0).Tag IsNot Nothing _
                                     AndAlso TypeOf lv.SelectedItems(0).Tag Is Filter

        toolCopy.Enabled = blnEnable
        toolRemove.Enabled = blnEnable
        toolRename.Enabled = blnEnable
        toolEdit.Enabled = blnEnable
    End Sub

    Private Sub DisplayData(ByVal obj As Filters)
        If obj IsNot Nothing Then
            Dim lst As New List(Of ListViewItem)
            For Each ins As Filter In obj
                lst.Add(ins.ToListItem(lv))
            Next
            ' All items are built first and added in one AddRange inside BeginUpdate/EndUpdate, so
            ' the list redraws once rather than once per item.
            lv.BeginUpdate()
            lv.Items.AddRange(lst.ToArray)
            lv.EndUpdate()
        End If
        UpdateButtons()

    End Sub

    Private Sub lv_AfterLabelEdit(sender As Object, e As System.Windows.Forms.LabelEditEventArgs) Handles lv.AfterLabelEdit
        ' e.Label is Nothing when the edit is cancelled, so the name then stays unchanged.
        If e.Label IsNot Nothing AndAlso lv.SelectedItems.Count = 1 _
                                        AndAlso lv.SelectedItems(0).Tag IsNot Nothing _
                                         AndAlso TypeOf lv.SelectedItems(0).Tag Is Filter Then
            DirectCast(lv.SelectedItems(0).Tag, Filter).Name = e.Label
        End If
    End Sub

    Private Sub lv_ItemChecked(sender As Object, e As System.Windows.Forms.ItemCheckedEventArgs) Handles lv.ItemChecked
        If e.Item IsNot Nothing AndAlso TypeOf e.Item.Tag Is Filter Then
            ' The check box is the Filter's enabled flag.
            DirectCast(e.Item.Tag, Filter).blnEnabled = e.Item.Checked
        End If
    End Sub

    Private Sub lv_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles lv.SelectedIndexChanged
        UpdateButtons()
    End Sub

    Private Sub tool_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles toolCopy.Click, _
                                                                                        toolRemove.Click, _
                                                                                        toolEdit.Click,
                                                                                        toolAdd.Click, _
                                                                                        toolRename.Click
        ' All five buttons share this handler and are told apart by Name.
        Select Case DirectCast(sender, ToolStripButton).Name
            Case toolAdd.Name
                Using frm As New frmFilter
                    ' Nothing opens the dialog for a new filter; on OK the new item is selected
                    ' and put into label editing so it can be named at once.
                    frm.Initialize(Nothing)
                    If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
                        Dim lvi As ListViewItem = frm.Data.ToListItem(lv)
                        lv.Items.Add(lvi)
                        lvi.Selected = True
                        lvi.EnsureVisible()
                        lvi.BeginEdit()
                    End If
                End Using
            Case toolEdit.Name
                Dim fil As Filter = DirectCast(lv.SelectedItems(0).Tag, Filter)
                Using frm As New frmFilter
                    frm.Initialize(fil)
                    If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
                        frm.Data.UpdateListItem(lv.SelectedItems(0))
                    End If
                End Using
            Case toolRename.Name
                lv.SelectedItems(0).BeginEdit()

            Case toolCopy.Name
                Dim fil As Filter = DirectCast(lv.SelectedItems(0).Tag, Filter).Clone
                ' For example, "Default" becomes "Copy of Default".
                fil.Name = "Copy of " & fil.Name
                Dim lvi As ListViewItem = fil.ToListItem(lv)
                lv.Items.Add(lvi)
                lvi.Selected = True
                lvi.EnsureVisible()
                lvi.BeginEdit()
            Case toolRemove.Name
                ' Selection moves to the item that takes the removed index: removing index 2 of 5
                ' selects the new index 2, removing index 2 of 3 selects index 1, and an emptied
                ' list selects nothing.
                Dim idx As Integer = lv.SelectedItems(0).Index
                lv.SelectedItems(0).Remove()
                If lv.Items.Count > idx Then
                    lv.Items(idx).Selected = True
                Else
                    If lv.Items.Count > 0 Then
                        lv.Items(lv.Items.Count - 1).Selected = True
                    End If
                End If
        End Select
        UpdateButtons()
    End Sub

End Class
