''' <summary>
''' Dialog that lists the database templates of the reports, like frmAdminTemplates. A template
''' names an SRS database file; Add and Edit choose the file, whose schema is read by
''' ValidateSRSDatabase.
''' </summary>
Public Class frmDatabaseTemplates
    Inherits frmTemplatesBase(Of Reports.DatabaseTemplate)

    Public Sub New()
        Name = "frmDatabaseTemplates"
        Text = "Database Templates"
        groupTemplate.Text = "Database Templates"
        colPath.Text = "Path"
    End Sub

    ''' <summary>
    ''' Each template is listed as a clone, so renames and edits in this dialog change the copies
    ''' held in Tag and not the objects in objTemplates. Every template whose Key equals
    ''' selectedTemplateKey is selected before UpdateButtons sets the buttons for that selection.
    ''' </summary>
    Public Sub Initialize(objTemplates As List(Of Reports.DatabaseTemplate), selectedTemplateKey As String)
        Me.Icon = My.Resources.report_icon
        For Each template As Reports.DatabaseTemplate In objTemplates
            Dim lvItem As ListViewItem = lv.Items.Add(New ListViewItem({"", ""}))
            UpdateItem(lvItem, template.Clone)
            If template.Key = selectedTemplateKey Then lvItem.Selected = True
        Next
        UpdateButtons()
    End Sub

    ''' <summary>
    ''' Tag holds the template itself, and the Edit button and label editing read it back from
    ''' there.
    ''' </summary>
    Private Sub UpdateItem(lvItem As ListViewItem, obj As Reports.DatabaseTemplate)
        lvItem.Text = obj.Name
        lvItem.SubItems(1).Text = obj.Path
        lvItem.Tag = obj
    End Sub

    ''' <summary>Asks for the database file; Nothing when cancelled or not an SRS database.</summary>
    Private Function ChooseDatabase(ByVal strPath As String) As Reports.DatabaseTemplate
        If Not OpenFileDialog(strPath, Nothing, "Database Template", "Access Database File (*.mdb)|*.mdb") Then Return Nothing
        Dim strSchemaKey As String = ""
        ' ValidateSRSDatabase fills strSchemaKey, which becomes the new template's schema key. The
        ' name is the file name without its extension, so a file Plans.mdb gives the name Plans.
        If Not ValidateSRSDatabase(Me, strPath, strSchemaKey, False) Then Return Nothing
        Return New Reports.DatabaseTemplate(IO.Path.GetFileNameWithoutExtension(strPath), strSchemaKey, strPath, Nothing)
    End Function

    Private Sub toolData_Click(sender As Object, e As EventArgs) Handles toolEdit.Click, toolAdd.Click
        ' Add and Edit share this handler. Add appends a row and selects it. Edit needs exactly
        ' one selected row and does nothing with none or several.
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
                ' The new template keeps the old name, key and criteria, so only the path and
                ' schema key change, and matching by Key, as Initialize does, still finds it.
                obj.Name = oldObj.Name
                obj.Key = oldObj.Key
                obj.objCriteria = oldObj.objCriteria
                UpdateItem(lvItem, obj)
            End If
        End If
    End Sub

    Private Sub lv_AfterLabelEdit(sender As Object, e As LabelEditEventArgs) Handles lv.AfterLabelEdit
        ' e.Label is Nothing when the edit is cancelled, and the name is then kept.
        If e.Label IsNot Nothing AndAlso TypeOf lv.Items(e.Item).Tag Is Reports.DatabaseTemplate Then CType(lv.Items(e.Item).Tag, Reports.DatabaseTemplate).Name = e.Label
    End Sub
End Class
