''' <summary>
''' The list dialog that frmDatabaseTemplates and frmFrequencyTemplates share, laid out like
''' frmAdminTemplates: the items' Tags hold the templates of type T. Each form sets its own name,
''' captions and second column, and adds and edits its templates itself.
''' </summary>
Public Class frmTemplatesBase(Of T As Class)

    Public ReadOnly Property Data As List(Of T)
        Get
            Dim objData As New List(Of T)
            For Each lvItem As ListViewItem In lv.Items
                If TypeOf lvItem.Tag Is T Then objData.Add(CType(lvItem.Tag, T))
            Next
            Return objData
        End Get
    End Property

    Public ReadOnly Property SelectedItem As T
        Get
            If lv.SelectedItems.Count = 1 AndAlso TypeOf lv.SelectedItems(0).Tag Is T Then Return CType(lv.SelectedItems(0).Tag, T)
            Return Nothing
        End Get
    End Property

    Protected Sub UpdateButtons()
        toolRemove.Enabled = (lv.SelectedItems.Count = 1)
        toolEdit.Enabled = (lv.SelectedItems.Count = 1)
        toolRename.Enabled = (lv.SelectedItems.Count = 1)
    End Sub

    Private Sub frm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        APP_SETTINGS.LoadFormSettings(Me, Me.Name, False)
    End Sub

    Private Sub frm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        APP_SETTINGS.SaveFormSettings(Me, Me.Name, False, False)
    End Sub

    Private Sub lv_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lv.SelectedIndexChanged
        UpdateButtons()
    End Sub

    Private Sub toolRenameRemove_Click(sender As Object, e As EventArgs) Handles toolRemove.Click, toolRename.Click
        Dim lvItem As ListViewItem = If(lv.SelectedItems.Count = 1, lv.SelectedItems(0), Nothing)
        If sender Is toolRename AndAlso lvItem IsNot Nothing Then
            lvItem.BeginEdit()
        ElseIf sender Is toolRemove AndAlso lvItem IsNot Nothing Then
            lvItem.Remove()
        End If
    End Sub
End Class
