''' <summary>
''' Dialog that lists the database templates of the reports, like frmAdminTemplates. A template
''' names an SRS database file; Add and Edit choose the file, whose schema is read by
''' ValidateSRSDatabase.
''' </summary>
Public Class frmDatabaseTemplates

    Public ReadOnly Property Data As List(Of Reports.DatabaseTemplate)
        Get
            Dim objData As New List(Of Reports.DatabaseTemplate)
            For Each lvItem As ListViewItem In lv.Items
                If TypeOf lvItem.Tag Is Reports.DatabaseTemplate Then objData.Add(CType(lvItem.Tag, Reports.DatabaseTemplate))
            Next
            Return objData
        End Get
    End Property

    Public ReadOnly Property SelectedItem As Reports.DatabaseTemplate
        Get
            If lv.SelectedItems.Count = 1 AndAlso TypeOf lv.SelectedItems(0).Tag Is Reports.DatabaseTemplate Then Return CType(lv.SelectedItems(0).Tag, Reports.DatabaseTemplate)
            Return Nothing
        End Get
    End Property

    Public Sub Initialize(objTemplates As List(Of Reports.DatabaseTemplate), selectedTemplateKey As String)
        Me.Icon = My.Resources.report_icon
        For Each template As Reports.DatabaseTemplate In objTemplates
            Dim lvItem As ListViewItem = lv.Items.Add(New ListViewItem({"", ""}))
            UpdateItem(lvItem, template.Clone)
            If template.Key = selectedTemplateKey Then lvItem.Selected = True
        Next
        UpdateButtons()
    End Sub

    Private Sub UpdateItem(lvItem As ListViewItem, obj As Reports.DatabaseTemplate)
        lvItem.Text = obj.Name
        lvItem.SubItems(1).Text = obj.Path
        lvItem.Tag = obj
    End Sub

    Private Sub UpdateButtons()
        toolRemove.Enabled = (lv.SelectedItems.Count = 1)
        toolEdit.Enabled = (lv.SelectedItems.Count = 1)
        toolRename.Enabled = (lv.SelectedItems.Count = 1)
    End Sub

    ''' <summary>Asks for the database file; Nothing when cancelled or not an SRS database.</summary>
    Private Function ChooseDatabase(ByVal strPath As String) As Reports.DatabaseTemplate
        If Not OpenFileDialog(strPath, Nothing, "Database Template", "Access Database File (*.mdb)|*.mdb") Then Return Nothing
        Dim strSchemaKey As String = ""
        If Not ValidateSRSDatabase(Me, strPath, strSchemaKey, False) Then Return Nothing
        Return New Reports.DatabaseTemplate(IO.Path.GetFileNameWithoutExtension(strPath), strSchemaKey, strPath, Nothing)
    End Function

    Private Sub frm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        APP_SETTINGS.LoadFormSettings(Me, Me.Name, False)
    End Sub

    Private Sub frm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        APP_SETTINGS.SaveFormSettings(Me, Me.Name, False, False)
    End Sub

    Private Sub lv_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lv.SelectedIndexChanged
        UpdateButtons()
    End Sub

    Private Sub toolData_Click(sender As Object, e As EventArgs) Handles toolRemove.Click, toolRename.Click, toolEdit.Click, toolAdd.Click
        Dim lvItem As ListViewItem = If(lv.SelectedItems.Count = 1, lv.SelectedItems(0), Nothing)
        If sender Is toolAdd Then
            Dim obj As Reports.DatabaseTemplate = ChooseDatabase("")
            If obj IsNot Nothing Then
                lvItem = lv.Items.Add(New ListViewItem({"", ""}))
                UpdateItem(lvItem, obj)
                lvItem.Selected = True
            End If
        ElseIf sender Is toolEdit AndAlso lvItem IsNot Nothing Then
            Dim oldObj As Reports.DatabaseTemplate = CType(lvItem.Tag, Reports.DatabaseTemplate)
            Dim obj As Reports.DatabaseTemplate = ChooseDatabase(oldObj.Path)
            If obj IsNot Nothing Then
                obj.Name = oldObj.Name
                obj.Key = oldObj.Key
                obj.objCriteria = oldObj.objCriteria
                UpdateItem(lvItem, obj)
            End If
        ElseIf sender Is toolRename AndAlso lvItem IsNot Nothing Then
            lvItem.BeginEdit()
        ElseIf sender Is toolRemove AndAlso lvItem IsNot Nothing Then
            lvItem.Remove()
        End If
    End Sub

    Private Sub lv_AfterLabelEdit(sender As Object, e As LabelEditEventArgs) Handles lv.AfterLabelEdit
        If e.Label IsNot Nothing AndAlso TypeOf lv.Items(e.Item).Tag Is Reports.DatabaseTemplate Then CType(lv.Items(e.Item).Tag, Reports.DatabaseTemplate).Name = e.Label
    End Sub
End Class
