''' <summary>
''' Form for allowing the user to specify a sorting order to follow.
''' </summary>
''' <remarks></remarks>
Public Class frmSort
    ''' <summary>
    ''' Data object stored.
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Public Class SavedSort
        Implements IEquatable(Of frmSort.SavedSort)

        ''' <summary>
        ''' Name of the saved sorted data.
        ''' </summary>
        ''' <remarks></remarks>
        Public strName As String
        ''' <summary>
        ''' Saved data.
        ''' </summary>
        ''' <remarks></remarks>
        Public Data As Dictionary(Of Integer, SortOrder)

        ''' <summary>
        ''' Construct a new object.
        ''' </summary>
        ''' <param name="_strName">Name for this sort.</param>
        ''' <param name="_data">Saved data.</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal _strName As String, ByVal _data As Dictionary(Of Integer, SortOrder))
            strName = _strName
            Data = _data
        End Sub

        ''' <summary>
        ''' Two saved sorts are equal when their names match, whatever their data. The List.Contains
        ''' and IndexOf calls in the save handler depend on this to find an existing sort by name.
        ''' </summary>
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            If TypeOf obj Is frmSort.SavedSort Then
                Return IEquatable_Equals(CType(obj, frmSort.SavedSort))
            Else
                Return MyBase.Equals(obj)
            End If
        End Function

        Public Function IEquatable_Equals(other As SavedSort) As Boolean Implements IEquatable(Of SavedSort).Equals
            ' VB string equality treats Nothing and "" as the same name.
            Return (strName = other.strName)
        End Function
    End Class

    Private Enum typEnum
        typString
        typDate
        typValue
    End Enum

    ''' <summary>
    ''' Get the data.
    ''' </summary>
    ''' <value>Dictionary of column IDs plus sort order, or nothing if no data.</value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Data() As Dictionary(Of Integer, SortOrder)
        Get
            If lv.Items.Count = 0 Then Return Nothing
            ' The level order is carried only by the order entries are added here, because
            ' LoadSort rebuilds the list by enumerating this dictionary. Add throws on a repeated
            ' column, so each column must appear in one level at most.
            Dim dictData As New Dictionary(Of Integer, SortOrder)
            For Each itmX As ListViewItem In lv.Items
                If TypeOf itmX.Tag Is KeyValuePair(Of Integer, SortOrder) Then
                    Dim kvItm As KeyValuePair(Of Integer, SortOrder) = itmX.Tag
                    dictData.Add(kvItm.Key, kvItm.Value)
                End If
            Next
            Return dictData
        End Get
    End Property


    Private dictNames As New Dictionary(Of Integer, String)
    Private dictTypes As New Dictionary(Of Integer, typEnum)
    Private Key As String = ""
    ''' <summary>
    ''' Initialize this form with data from the given objects.
    ''' </summary>
    ''' <param name="strKey">String to key the saved settings for the form.</param>
    ''' <param name="objLV">Listview to base this form on.</param>
    ''' <remarks></remarks>
    Public Sub Initialize(ByVal strKey As String, ByVal objLV As ctrlListViewExtended)
        ' An empty key means saved sorts are never written on close.
        Key = strKey

        'Load the saved sorts
        LoadSavedTree(APP_SETTINGS.LoadSetting(Of List(Of SavedSort))(Key & ".savedsorts", Nothing))

        'Add in all valid columns from the listview.
        Dim lstMnuItems As New List(Of ToolStripMenuItem)
        For Each colX As ColumnHeader In objLV.Columns
            ' Columns with empty header text are left out of the add menu and get no name.
            If colX.Text <> "" Then
                ' dictNames and dictTypes are never cleared, so calling Initialize twice on one
                ' form throws on Add.
                dictNames.Add(colX.Index, colX.Text)
                If TypeOf colX.Tag Is Type Then
                    Dim typeX As Type = colX.Tag
                    If typeX Is GetType(System.String) Then
                        dictTypes.Add(colX.Index, typEnum.typString)
                    ElseIf typeX Is GetType(System.Int32) OrElse typeX Is GetType(System.Single) OrElse typeX Is GetType(System.Double) OrElse typeX Is GetType(System.Boolean) Then
                        dictTypes.Add(colX.Index, typEnum.typValue)
                    ElseIf typeX Is GetType(System.DateTime) Then
                        dictTypes.Add(colX.Index, typEnum.typDate)
                    End If
                End If
                Dim mnuItem As New ToolStripMenuItem(colX.Text)
                ' The column index stored here is read back by the click and drop-down handlers.
                mnuItem.Tag = colX.Index
                AddHandler mnuItem.Click, AddressOf mnuAddLevelItem_Click
                lstMnuItems.Add(mnuItem)
            End If
        Next

        ' Clears the designer's placeholder item before the real columns are added.
        toolAddLevel.DropDownItems.Clear()
        If lstMnuItems.Count > 0 Then toolAddLevel.DropDownItems.AddRange(lstMnuItems.ToArray)

        'Current sort.
        Dim dictData As Dictionary(Of Integer, SortOrder) = objLV.RetrieveSort
        LoadSort(dictData)

        UpdateToolButtons()
    End Sub
    ''' <summary>
    ''' Initialize this form with the data from the given search object.
    ''' </summary>
    ''' <param name="objOutput">Object containing search to base this form on.</param>
    ''' <remarks></remarks>
    Public Sub Initialize(ByVal objOutput As ZendaDor.OutputTreeObjects.SearchResult)
        ' This mode hides saved sorts and adding or removing levels, so only order and position
        ' can change. Key stays "", so nothing is persisted on close.
        splitMain.Panel1Collapsed = True
        toolAddLevel.Visible = False
        toolRemoveLevel.Visible = False
        toolSep1.Visible = False
        toolSep3.Visible = False
        toolSave.Visible = False

        Dim dictData As Dictionary(Of Integer, SortOrder) = objOutput.dictSort
        ' With no stored sort, every output column is used ascending, in output order.
        Dim blnFirst As Boolean = False
        If dictData Is Nothing Then
            blnFirst = True
            dictData = New Dictionary(Of Integer, SortOrder)
        End If

        ' Without a search or output list, no levels are loaded.
        If objOutput.Search IsNot Nothing AndAlso objOutput.Search.Output IsNot Nothing Then
            For i As Integer = 0 To objOutput.Search.Output.Count - 1
                dictNames.Add(i, objOutput.Search.Output(i).Name)
                Select Case objOutput.Search.Output(i).Type
                    ' Boolean results are shown with the text wording.
                    Case SQL.Search.typExpression.typString, SQL.Search.typExpression.typBoolean
                        dictTypes.Add(i, typEnum.typString)
                    Case SQL.Search.typExpression.typInteger, SQL.Search.typExpression.typNumeric, SQL.Search.typExpression.typCUSTOMFREQBAND, SQL.Search.typExpression.typCUSTOMFREQRANGE, SQL.Search.typExpression.typCUSTOMFREQRANGEMERGE
                        dictTypes.Add(i, typEnum.typValue)
                    Case SQL.Search.typExpression.typDate
                        dictTypes.Add(i, typEnum.typDate)
                End Select
                If blnFirst Then
                    dictData.Add(i, SortOrder.Ascending)
                End If
            Next

            LoadSort(dictData)
        End If

        UpdateToolButtons()
    End Sub

#Region " Data Management "
    ''' <summary>
    ''' Create a new listviewitem for the given column key.
    ''' </summary>
    ''' <param name="column">Column to include.</param>
    ''' <param name="sort">Sort order to include.</param>
    ''' <param name="blnFirst">True if this is the first item, false if otherwise.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateLVItem(ByVal column As Integer, ByVal sort As SortOrder, ByVal blnFirst As Boolean) As ListViewItem
        Dim lviX As New ListViewItem
        ' The label depends on the item's position, so any reorder or removal has to rebuild every
        ' item through LoadSort.
        If blnFirst Then
            lviX.Text = "Sort by "
        Else
            lviX.Text = "Then by "
        End If

        Dim strName As String = ""
        If dictNames.ContainsKey(column) Then strName = dictNames(column)
        ' A column index with no known name, for example from a saved sort made against a
        ' different column set, shows as "(none)".
        If strName = "" Then
            lviX.Text &= "(none)"
        Else
            lviX.Text &= "'" & strName & "'"
        End If

        Dim typeX As typEnum = typEnum.typString
        ' Columns whose type was not recognised fall back to the text wording "A to Z".
        If dictTypes.ContainsKey(column) Then typeX = dictTypes(column)

        lviX.SubItems.Add(TypeToString(typeX, sort))
        ' The Tag is the only source the Data property reads, so it must stay in step with the
        ' displayed order text.
        lviX.Tag = New KeyValuePair(Of Integer, SortOrder)(column, sort)


        Return lviX
    End Function
    ''' <summary>
    ''' Convert a type and order to a string.
    ''' </summary>
    ''' <param name="typ">Type of sort.</param>
    ''' <param name="order">Order of sort.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function TypeToString(ByVal typ As typEnum, ByVal order As SortOrder) As String
        Select Case typ
            Case Is = typEnum.typDate
                Select Case order
                    Case Is = SortOrder.Ascending
                        Return "Oldest to Newest"
                    Case Is = SortOrder.Descending
                        Return "Newest to Oldest"
                End Select
            Case Is = typEnum.typString
                Select Case order
                    Case Is = SortOrder.Ascending
                        Return "A to Z"
                    Case Is = SortOrder.Descending
                        Return "Z to A"
                End Select
            Case Is = typEnum.typValue
                Select Case order
                    Case Is = SortOrder.Ascending
                        Return "Smallest to Largest"
                    Case Is = SortOrder.Descending
                        Return "Largest to Smallest"
                End Select
        End Select
        ' Any order other than Ascending or Descending, such as SortOrder.None, gives an empty
        ' string.
        Return ""
    End Function
    ''' <summary>
    ''' Update the enabled status of all tool buttons depending on the current state.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateToolButtons()
        toolSavedRename.Enabled = (treeSaved.SelectedNode IsNot Nothing)
        toolSavedRemove.Enabled = (treeSaved.SelectedNode IsNot Nothing)

        Dim blnSel As Boolean = lv.SelectedItems.Count > 0
        toolRemoveLevel.Enabled = blnSel
        toolOrder.Enabled = blnSel
        If blnSel AndAlso TypeOf lv.SelectedItems(0).Tag Is KeyValuePair(Of Integer, SortOrder) Then
            Dim kvX As KeyValuePair(Of Integer, SortOrder) = lv.SelectedItems(0).Tag
            Select Case kvX.Value
                Case Is = SortOrder.Ascending
                    toolOrder.Image = My.Resources.sort_asc
                Case Is = SortOrder.Descending
                    toolOrder.Image = My.Resources.sort_desc
            End Select
        End If
        ' These bounds are what keep the move handlers' Insert calls in range.
        toolMoveUp.Enabled = (blnSel AndAlso lv.SelectedItems(0).Index > 0)
        toolMoveDown.Enabled = (blnSel AndAlso lv.SelectedItems(0).Index < lv.Items.Count - 1)
        ' Data builds a new dictionary on every call, and returns Nothing when there are no
        ' levels.
        toolSave.Enabled = (Data IsNot Nothing)
    End Sub
    ''' <summary>
    ''' Load the saved sorting nodes into the tree.
    ''' </summary>
    ''' <param name="objSaved">Saved sort data to load.</param>
    ''' <remarks></remarks>
    Private Sub LoadSavedTree(ByVal objSaved As List(Of SavedSort))
        treeSaved.Nodes.Clear()

        If objSaved IsNot Nothing AndAlso objSaved.Count > 0 Then
            Dim lstNodes As New List(Of TreeNode)
            For Each objX As SavedSort In objSaved
                Dim n As New TreeNode(objX.strName)
                ' The node shares this dictionary with the SavedSort, and RetrieveSavedSorts reads
                ' it back from the Tag.
                n.Tag = objX.Data
                lstNodes.Add(n)
            Next
            If lstNodes.Count > 0 Then treeSaved.Nodes.AddRange(lstNodes.ToArray)
        End If
    End Sub
    ''' <summary>
    ''' Load the given data into  the listview.
    ''' </summary>
    ''' <param name="dictData">Sort data to load.</param>
    ''' <remarks></remarks>
    Private Sub LoadSort(ByVal dictData As Dictionary(Of Integer, SortOrder))
        ' A Nothing or empty dictionary leaves the current levels untouched rather than clearing
        ' them.
        If dictData IsNot Nothing AndAlso dictData.Count > 0 Then
            Dim lstItms As New List(Of ListViewItem)

            Dim blnFirst As Boolean = True
            For Each kvItm As KeyValuePair(Of Integer, SortOrder) In dictData
                Dim lvi As ListViewItem = CreateLVItem(kvItm.Key, kvItm.Value, blnFirst)
                If lvi IsNot Nothing Then
                    lstItms.Add(lvi)
                    blnFirst = False
                End If
            Next

            ' Rebuilding always selects the first item. Callers that want another selection set it
            ' afterwards; with MultiSelect off, that replaces this one.
            If lstItms.Count > 0 Then
                lv.Items.Clear()
                lv.Items.AddRange(lstItms.ToArray)
                lv.Items(0).Selected = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Retrieve all saved sort data from the tree.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function RetrieveSavedSorts() As List(Of SavedSort)
        Dim lstData As New List(Of SavedSort)

        For Each n As TreeNode In treeSaved.Nodes
            ' Nodes whose Tag is not a sort dictionary are dropped when the sorts are collected.
            If n.Tag IsNot Nothing AndAlso TypeOf n.Tag Is Dictionary(Of Integer, SortOrder) Then
                lstData.Add(New SavedSort(n.Text, CType(n.Tag, Dictionary(Of Integer, SortOrder))))
            End If
        Next

        Return lstData
    End Function
#End Region

#Region " Events "
    ''' <summary>
    ''' Handle the drop-down handler.
    ''' </summary>
    ''' <param name="sender">Control calling this function.</param>
    ''' <param name="e">Standard EventArgs parameter.</param>
    ''' <remarks></remarks>
    Private Sub mnuAddLevelItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        If TypeOf sender Is ToolStripMenuItem Then
            Dim mnuX As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
            If mnuX.Tag IsNot Nothing AndAlso TypeOf mnuX.Tag Is Integer Then
                Dim intCol As Integer = mnuX.Tag
                ' The first level added to an empty list reads "Sort by".
                Dim lviX As ListViewItem = CreateLVItem(intCol, SortOrder.Ascending, (lv.Items.Count = 0))
                If lviX IsNot Nothing Then
                    lv.Items.Add(lviX)
                End If
            End If
        End If
        UpdateToolButtons()
    End Sub
    ''' <summary>
    ''' Update all menu items.
    ''' </summary>
    ''' <param name="sender">Control calling this handler.</param>
    ''' <param name="e">Standard EventArgs parameter.</param>
    ''' <remarks></remarks>
    Private Sub toolAddLevel_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles toolAddLevel.DropDownOpening
        Dim lstColumns As New List(Of Integer)

        For Each itmX As ListViewItem In lv.Items
            If TypeOf itmX.Tag Is KeyValuePair(Of Integer, SortOrder) Then
                Dim kvX As KeyValuePair(Of Integer, SortOrder) = itmX.Tag
                lstColumns.Add(kvX.Key)
            End If
        Next

        For Each itmX As ToolStripMenuItem In toolAddLevel.DropDownItems
            If TypeOf itmX.Tag Is Integer Then
                Dim intCol As Integer = itmX.Tag
                ' Columns already used by a level are disabled, which keeps the keys unique for
                ' the Data property.
                itmX.Enabled = Not lstColumns.Contains(intCol)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Handle click events on the remove level / order / move / save buttons.
    ''' </summary>
    ''' <param name="sender">Control calling this handler.</param>
    ''' <param name="e">Standard EventArgs parameter.</param>
    ''' <remarks></remarks>
    Private Sub tool_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles toolRemoveLevel.Click, toolOrder.Click, toolSave.Click, toolMoveUp.Click, toolMoveDown.Click
        ' Buttons are told apart by control name.
        Select Case CType(sender, ToolStripButton).Name
            Case Is = toolRemoveLevel.Name
                'Remove the selected sorting level.
                If lv.SelectedItems.Count > 0 Then
                    ' The index is clamped to the new last item, then the list is rebuilt so
                    ' whichever level is now first reads "Sort by". For example, removing index 2
                    ' of 3 leaves 2 items and selects index 1. Removing the only level gives -1,
                    ' Data is Nothing, LoadSort does nothing and no item is selected.
                    Dim intIdx As Integer = lv.SelectedItems(0).Index
                    lv.SelectedItems(0).Remove()
                    If lv.Items.Count <= intIdx Then intIdx = lv.Items.Count - 1
                    LoadSort(Data)
                    If intIdx >= 0 Then lv.Items(intIdx).Selected = True
                End If
            Case Is = toolOrder.Name
                'Swap order of the selected level.
                If lv.SelectedItems.Count > 0 AndAlso TypeOf lv.SelectedItems(0).Tag Is KeyValuePair(Of Integer, SortOrder) Then
                    Dim kvItm As KeyValuePair(Of Integer, SortOrder) = lv.SelectedItems(0).Tag

                    Dim order As SortOrder = kvItm.Value
                    ' Anything other than Ascending, including None, becomes Ascending.
                    If order = SortOrder.Ascending Then order = SortOrder.Descending Else order = SortOrder.Ascending

                    Dim typeX As typEnum = typEnum.typString
                    If dictTypes.ContainsKey(kvItm.Key) Then typeX = dictTypes(kvItm.Key)

                    ' Sub-item 1 is the Order column. The item is edited in place because its
                    ' position, and so its label, is unchanged.
                    lv.SelectedItems(0).SubItems(1).Text = TypeToString(typeX, order)
                    lv.SelectedItems(0).Tag = New KeyValuePair(Of Integer, SortOrder)(kvItm.Key, order)

                    UpdateToolButtons()
                End If
            Case Is = toolMoveDown.Name
                If lv.SelectedItems.Count = 1 Then
                    Dim intIdx As Integer = lv.SelectedItems(0).Index
                    Dim lvi As ListViewItem = lv.Items(intIdx)
                    ' After the removal, inserting at intIdx + 1 puts the item one slot lower. For
                    ' example, moving A in A,B,C gives B,A,C. This relies on the button being
                    ' disabled on the last item, since Insert would otherwise be out of range.
                    lv.Items.Remove(lvi)
                    lv.Items.Insert(intIdx + 1, lvi)
                    ' The rebuild is needed so the "Sort by" / "Then by" labels follow the new
                    ' positions.
                    LoadSort(Data)
                    lv.Items(intIdx + 1).Selected = True
                End If
            Case Is = toolMoveUp.Name
                If lv.SelectedItems.Count = 1 Then
                    Dim intIdx As Integer = lv.SelectedItems(0).Index
                    Dim lvi As ListViewItem = lv.Items(intIdx)
                    lv.Items.Remove(lvi)
                    ' Index 0 would give -1 here; the button is disabled for the first item.
                    lv.Items.Insert(intIdx - 1, lvi)
                    LoadSort(Data)
                    lv.Items(intIdx - 1).Selected = True
                End If
            Case Is = toolSave.Name
                Using frm As New frmInputText
                    ' Names containing any of the characters in frmInputText_ValidateData are
                    ' rejected before OK.
                    AddHandler frm.ValidateData, AddressOf frmInputText_ValidateData
                    frm.Initialize("Sort Name", "Sort Name", "New Sort", "")
                    If frm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        'Save a new data object.
                        If Data IsNot Nothing Then
                            Dim lstData As List(Of SavedSort) = RetrieveSavedSorts()
                            Dim newSort As New SavedSort(frm.Data, Data)

                            If lstData Is Nothing Then
                                lstData = New List(Of SavedSort)
                                lstData.Add(newSort)
                            ElseIf lstData.Contains(newSort) Then
                                ' Button2 is "Yes". Answering "No" keeps the existing data.
                                If MessageBox(Me, "frmListViewSort.SaveSort.Overwrite", "Overwrite Sort", frmMessage.enumMessage.typInformation, "The saved sort '" & frm.Data & "' already exists. Do you want to overwrite it?", frmMessage.enumButton.Button1, "No", "Yes", "", "", False) = frmMessage.enumButton.Button2 Then
                                    ' The existing entry keeps its place in the list; only its
                                    ' data is replaced.
                                    lstData(lstData.IndexOf(newSort)).Data = newSort.Data
                                End If
                            Else
                                lstData.Add(newSort)
                            End If
                            ' The tree is rebuilt from the list, so the tree selection is lost.
                            LoadSavedTree(lstData)
                            UpdateToolButtons()
                        End If
                    End If
                    ' The handler is detached before the input form is disposed.
                    RemoveHandler frm.ValidateData, AddressOf frmInputText_ValidateData
                End Using
        End Select
    End Sub
    ''' <summary>
    ''' Handle changes to the selected item in the list view.
    ''' </summary>
    ''' <param name="sender">Control calling this handler.</param>
    ''' <param name="e">Standard EventArgs parameter.</param>
    ''' <remarks></remarks>
    Private Sub lv_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lv.SelectedIndexChanged
        UpdateToolButtons()
    End Sub
    ''' <summary>
    ''' Handle changes in the selected item in the saved sort tree.
    ''' </summary>
    ''' <param name="sender">Control calling this handler.</param>
    ''' <param name="e">Standard EventArgs parameter.</param>
    ''' <remarks></remarks>
    Private Sub treeSaved_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles treeSaved.AfterSelect
        ' Picking a saved sort replaces the current levels, unless its data is empty.
        If treeSaved.SelectedNode IsNot Nothing AndAlso TypeOf treeSaved.SelectedNode.Tag Is Dictionary(Of Integer, SortOrder) Then
            Dim dictData As Dictionary(Of Integer, SortOrder) = treeSaved.SelectedNode.Tag
            If dictData IsNot Nothing Then
                LoadSort(dictData)
            End If
        End If

        UpdateToolButtons()
    End Sub
    ''' <summary>
    ''' Load form settings, but only once.
    ''' </summary>
    ''' <param name="sender">Control calling this handler.</param>
    ''' <param name="e">Standard EventArgs parameter.</param>
    ''' <remarks></remarks>
    Private Sub frm_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        APP_SETTINGS.LoadFormSettings(Me, Me.Name, False)
        lv.Focus()
    End Sub
    ''' <summary>
    ''' Save the form settings before leaving.
    ''' </summary>
    ''' <param name="sender">Control calling this handler.</param>
    ''' <param name="e">Standard FormClosingEventArgs parameter.</param>
    ''' <remarks></remarks>
    Private Sub frm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' Saved sorts and form settings are written only when the dialog closes with OK, so any
        ' sorts saved, renamed or removed here are lost on Cancel.
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            APP_SETTINGS.SaveFormSettings(Me, Me.Name, False, False)
            ' An empty Key, as in the search overload, writes nothing.
            If Key <> "" Then APP_SETTINGS.SaveSetting(Key & ".savedsorts", RetrieveSavedSorts(), True)
        End If
    End Sub
    ''' <summary>
    ''' Validate any new name entered.
    ''' </summary>
    ''' <param name="sender">Control calling this event.</param>
    ''' <param name="e">ValidateEventArgs parameter.</param>
    ''' <remarks></remarks>
    Private Sub frmInputText_ValidateData(ByVal sender As Object, ByVal e As frmInputText.ValidateEventArgs)
        Dim strInvalid As String = "\/:*?""<>|"
        If TypeOf sender Is frmInputText Then
            Dim frm As frmInputText = CType(sender, frmInputText)
            For i As Integer = 0 To strInvalid.Length - 1
                Dim strX As String = strInvalid.Substring(i, 1)
                ' The first forbidden character found sets the error and stops the check.
                If frm.Data.Contains(strX) Then
                    e.strError = "Cannot specify the following characters: '" & strInvalid & "'"
                    Exit Sub
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Handle click events on the save rename / delete buttons.
    ''' </summary>
    ''' <param name="sender">Control calling this handler.</param>
    ''' <param name="e">Standard EventArgs parameter</param>
    ''' <remarks></remarks>
    Private Sub toolSaved_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles toolSavedRename.Click, toolSavedRemove.Click
        Select Case CType(sender, ToolStripButton).Name
            Case Is = toolSavedRename.Name
                ' The button is enabled only while a node is selected. The edited node text is the
                ' name RetrieveSavedSorts saves.
                treeSaved.SelectedNode.BeginEdit()
            Case Is = toolSavedRemove.Name
                treeSaved.SelectedNode.Remove()
        End Select
        UpdateToolButtons()
    End Sub
#End Region

End Class
