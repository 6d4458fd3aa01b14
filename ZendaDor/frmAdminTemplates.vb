''' <summary>
''' Shows a list of admin templates, lets the user add, edit, rename and remove them, and exposes
''' the result through Data. The caller runs Initialize with the templates and a key to preselect.
''' Each list item keeps its template in Tag, so Data and SelectedItem are read back from the Tags.
''' Add and Edit open a frmAdminTemplate dialog, Rename uses in-place label editing that writes the
''' new name into the Tag, and Remove deletes the item. blnIsInitializing keeps the buttons from
''' updating until Initialize has finished.
''' </summary>
Public Class frmAdminTemplates

#Region "Private Properties"
#End Region

#Region "Public Members"

    ''' <summary>
    ''' Gathers the Tags in the list's current display order and skips items whose Tag is not an
    ''' AdminTemplate. An empty list gives an empty list, never Nothing.
    ''' </summary>
    Public ReadOnly Property Data As List(Of Reports.AdminTemplate)
        Get
            Dim objData As New List(Of Reports.AdminTemplate)
            For Each lvItem As ListViewItem In lv.Items
                If lvItem.Tag IsNot Nothing AndAlso TypeOf lvItem.Tag Is Reports.AdminTemplate Then
                    objData.Add(CType(lvItem.Tag, Reports.AdminTemplate))
                End If
            Next

            Return objData
        End Get
    End Property


    Public ReadOnly Property SelectedItem As Reports.AdminTemplate
        Get
            ' Returns a template only when exactly one item is selected. With no selection or
            ' several selected items it returns Nothing.
            If lv.SelectedItems.Count = 1 AndAlso TypeOf lv.SelectedItems(0).Tag Is Reports.AdminTemplate Then
                Return CType(lv.SelectedItems(0).Tag, Reports.AdminTemplate)
            End If

            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' objTemplates must not be Nothing, because the loop would throw. Every item whose Key equals
    ''' selectedTemplateKey gets selected, so duplicate keys select several items.
    ''' </summary>
    Public Sub Initialize(objTemplates As List(Of Reports.AdminTemplate), selectedTemplateKey As String)
        Me.Icon = My.Resources.report_icon
        Dim listLvItems = New List(Of ListViewItem)
        For Each template As Reports.AdminTemplate In objTemplates
            listLvItems.Add(Me.AdminTemplateToListViewItem(template))
        Next

        If listLvItems.Count > 0 Then
            lv.Items.AddRange(listLvItems.ToArray())
        End If

        'Select Current Template
        For Each lvItem As ListViewItem In lv.Items
            If lvItem.Tag IsNot Nothing AndAlso TypeOf lvItem.Tag Is Reports.AdminTemplate AndAlso CType(lvItem.Tag, Reports.AdminTemplate).Key = selectedTemplateKey Then
                lvItem.Selected = True
            End If
        Next

        ' Cleared only after the preselection, so the SelectedIndexChanged events raised by
        ' selecting items do not run UpdateButtons.
        blnIsInitializing = False
    End Sub


    ''' <summary>
    ''' Remove, Edit and Rename need exactly one selected item, so they are disabled for none or
    ''' several. Add is left alone.
    ''' </summary>
    Private Sub UpdateButtons()
        Me.toolRemove.Enabled = False
        Me.toolEdit.Enabled = False
        Me.toolRename.Enabled = False

        If (lv.SelectedItems.Count = 1) Then
            Me.toolRemove.Enabled = True
            Me.toolEdit.Enabled = True
            Me.toolRename.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Builds two columns: the name, and the ToString of each AdminData entry joined by commas. For
    ''' example, entries rendering as "A" and "B" give "A, B", and an empty Data gives empty text.
    ''' </summary>
    Private Function AdminTemplateToListViewItem(obj As Reports.AdminTemplate) As ListViewItem
        Dim lvList = New List(Of ctrlListViewExtended.SubItem)
        lvList.Add(New ctrlListViewExtended.SubItem(obj.Name, obj.Name))
        Dim datList = New List(Of String)
        For Each dat As Reports.AdminTemplate.AdminData In obj.Data
            datList.Add(dat.ToString)
        Next

        Dim strDatText As String = String.Join(", ", datList.ToArray)
        lvList.Add(New ctrlListViewExtended.SubItem(strDatText, strDatText))

        Dim lvItem As ListViewItem = New ctrlListViewExtended.Item("", lvList).ToItem(lv.Font)
        ' Stores a clone, so the list item does not hold the object the caller passed in.
        lvItem.Tag = obj.Clone()
        Return lvItem
    End Function


    ''' <summary>
    ''' Rewrites both columns in place, so the item keeps its position and selection. Unlike the add
    ''' path, this stores obj itself rather than a clone.
    ''' </summary>
    Private Sub UpdateListViewItemWithAdminTemplate(lvItem As ListViewItem, obj As Reports.AdminTemplate)
        Dim strImageKey = "VALID"

        lvItem.SubItems(0) = (New ctrlListViewExtended.SubItem(obj.Name, obj.Name)).ToSubItem(lvItem, lv.Font)
        Dim datList = New List(Of String)
        For Each dat As Reports.AdminTemplate.AdminData In obj.Data
            datList.Add(dat.ToString)
        Next

        Dim strDatText As String = String.Join(", ", datList.ToArray)
        lvItem.SubItems(1) = (New ctrlListViewExtended.SubItem(strDatText, strDatText)).ToSubItem(lvItem, lv.Font)

        lvItem.ImageKey = strImageKey
        lvItem.Tag = obj
    End Sub

#End Region 'Public Members

#Region "Private Functions"


    Private Sub frm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Settings are keyed by the form's Name. They are loaded once the form is shown and saved
        ' again while it closes.
        APP_SETTINGS.LoadFormSettings(Me, Me.Name, False)
    End Sub

    Private Sub frm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        APP_SETTINGS.SaveFormSettings(Me, Me.Name, False, False)
    End Sub

    Private Sub frmMain_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                OpenHelp(Me, "Administration Template")
        End Select
    End Sub

    Private Sub lv_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lv.SelectedIndexChanged
        If Not blnIsInitializing Then
            UpdateButtons()
        End If
    End Sub

    Private Sub toolData_Click(sender As Object, e As EventArgs) Handles toolRemove.Click, toolRename.Click, toolEdit.Click, toolAdd.Click
        ' One handler serves all four buttons and dispatches on the Name of the clicked button.
        Select Case CType(sender, ToolStripButton).Name
            Case toolAdd.Name
                Using frm = New frmAdminTemplate()
                    frm.Initialize(Nothing)
                    If frm.ShowDialog(Me) = DialogResult.OK Then
                        Dim newObj = frm.Data
                        ' If the dialog returns OK but Data is Nothing, nothing is added.
                        If newObj IsNot Nothing Then
                            Dim newItem = AdminTemplateToListViewItem(newObj)
                            lv.Items.Add(newItem)
                            newItem.Selected = True
                        End If
                    End If
                End Using
            Case toolRename.Name
                If lv.SelectedItems.Count = 1 Then
                    lv.SelectedItems(0).BeginEdit()
                End If
            Case toolEdit.Name
                If lv.SelectedItems.Count = 1 Then
                    Dim lvItem = lv.SelectedItems(0)

                    If lvItem.Tag IsNot Nothing AndAlso TypeOf lvItem.Tag Is Reports.AdminTemplate Then
                        Dim oldObj = CType(lvItem.Tag, Reports.AdminTemplate)
                        Using frm = New frmAdminTemplate()
                            frm.Initialize(oldObj)
                            If frm.ShowDialog(Me) = DialogResult.OK Then
                                Dim obj = frm.Data
                                ' Copies the old name onto the edited template, so this dialog
                                ' never changes the name. Renaming happens only through label
                                ' editing.
                                obj.Name = oldObj.Name
                                UpdateListViewItemWithAdminTemplate(lvItem, obj)
                            End If
                        End Using
                    End If
                End If
            Case toolRemove.Name
                If lv.SelectedItems.Count = 1 Then
                    lv.SelectedItems(0).Remove()
                End If
        End Select
    End Sub


#End Region 'Private Functions

#Region "Lv Properties"

#Region "Private Properties"
    ''' <summary>
    ''' Starts True so that events raised while Initialize fills and selects items are ignored.
    ''' </summary>
    Private blnIsInitializing As Boolean = True
#End Region 'Private Properties

    Private Sub lv_AfterLabelEdit(sender As Object, e As LabelEditEventArgs) Handles lv.AfterLabelEdit
        ' e.Label is Nothing when the edit is cancelled, and then the Tag keeps its name. The
        ' index checks guard against an item that is no longer in range. An empty label is still
        ' accepted and written into Name.
        If e.Label IsNot Nothing AndAlso e.Item >= 0 AndAlso lv.Items.Count > e.Item AndAlso lv.Items(e.Item).Tag IsNot Nothing AndAlso TypeOf lv.Items(e.Item).Tag Is Reports.AdminTemplate Then
            CType(lv.Items(e.Item).Tag, Reports.AdminTemplate).Name = e.Label
            lv.Refresh()
        End If
    End Sub
#End Region 'Lv Properties

End Class
