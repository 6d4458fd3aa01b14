' Turns search result tables into sorted lists of OutputItem rows and keeps the output TreeView in
' step with them. ConstructOutputItemsFromDataTable builds one item per row. When custom frequency
' columns are present, it hands the list to TransformCustomOutputItems. That method splits ranges
' into bands and merges ranges, working only on the first band column and the first merge column,
' then copies the result into the other such columns. The rest of the code walks the tree
' recursively by node Tag type (SearchResult, OutputItem, LabelItem) to toggle label nodes,
' refresh text, copy branches as text, build criteria and resort children. Long loops check the
' CancellationToken so a caller can abort between rows or columns.
Imports System.Threading
Imports System.Xml.Serialization
Imports ZendaDor.OutputTreeObjects
Imports ZendaDor.SQL
Partial Public Class ctrlOutputTree
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Each overridable raiser passes Me as sender, so a derived control can intercept or extend
    ''' the event before handlers see it.
    ''' </summary>
    Protected Overridable Sub OnSRSAnalysisCIOutputInterferer(e As FormEventArgs)
        RaiseEvent SRSAnalysisCIOutputInterferer(Me, e)
    End Sub

    Protected Overridable Sub OnSpaceTrackTLEDropDown(e As FormListEventArgs)
        RaiseEvent SpaceTrackTLEDropDown(Me, e)
    End Sub

    Protected Overridable Sub OnSpaceTrackTLESummary(e As FormEventArgs)
        RaiseEvent SpaceTrackTLESummary(Me, e)
    End Sub

    Protected Overridable Sub OnSpaceTrackUCSOutput(e As CriteriaEventArgs)
        RaiseEvent SpaceTrackUCSOutput(Me, e)
    End Sub

    Protected Overridable Sub OnArt5SummaryFiltered(e As CriteriaEventArgs)
        RaiseEvent Art5SummaryFiltered(Me, e)
    End Sub

    Protected Overridable Sub OnArt5Summary(e As CriteriaEventArgs)
        RaiseEvent Art5Summary(Me, e)
    End Sub

    ''' <summary>
    ''' tree_AfterSelect relies on a handler filling args.obj; with no handler, obj stays Nothing
    ''' and nothing further happens.
    ''' </summary>
    Protected Overridable Sub OnRequestSearchTree(e As SearchTreeEventArgs)
        RaiseEvent RequestSearchTree(Me, e)
    End Sub

    ''' <summary>
    ''' Builds one criteria value per cell, taking each cell's type from the Output entry at the
    ''' same column index, so column order in the table must match the search's Output order.
    ''' </summary>
    Private Function ConstructOutputItemsFromDataTable(dt As DataTable, objSearch As SQL.Search, ct As CancellationToken) As List(Of OutputItem)
        Dim lstRes As New List(Of OutputItem)
        Dim blnUpdateCustomOutput As Boolean = False
        ' A column count that differs from Output.Count would misalign types with cells, so an
        ' empty list is returned instead of partial data.
        If dt Is Nothing OrElse dt.Rows.Count = 0 OrElse objSearch.Output.Count <> dt.Columns.Count Then
            Return lstRes
        End If
        For Each row As DataRow In dt.Rows
            Dim newCriteriaList As New List(Of Search.interfaceCriteriaValue)
            For intCol = 0 To dt.Columns.Count - 1
                ' Custom frequency cells hold text of the form "min|max", e.g. "100|200" becomes a
                ' numeric SQLRange from 100 to 200; a null cell throws rather than producing an
                ' empty range.
                Select Case objSearch.Output(intCol).Type
                    Case Search.typExpression.typCUSTOMFREQRANGE
                        If IsDBNull(row(intCol)) Then Throw New Exception("Empty frequency range")
                        Dim freq As String() = Split(row(intCol).ToString(), "|")
                        Dim toAdd As New Search.SQLRange(CDbl(freq(0)), CDbl(freq(1)), Search.typExpression.typNumeric)
                        If toAdd IsNot Nothing Then
                            newCriteriaList.Add(toAdd)
                        End If
                        Continue For
                    Case Search.typExpression.typCUSTOMFREQRANGEMERGE, Search.typExpression.typCUSTOMFREQBAND
                        ' Only merge and band columns need the later transform; plain custom
                        ' ranges are kept as they are.
                        blnUpdateCustomOutput = True
                        If IsDBNull(row(intCol)) Then Throw New Exception("Empty frequency range")
                        Dim freq As String() = Split(row(intCol).ToString(), "|")
                        Dim toAdd As New Search.SQLRange(CDbl(freq(0)), CDbl(freq(1)), Search.typExpression.typNumeric)
                        If toAdd IsNot Nothing Then
                            newCriteriaList.Add(toAdd)
                        End If
                        Continue For

                End Select
                Dim newCriteria As Search.SQLValue
                ' A null cell still adds an SQLValue holding Nothing, so every item keeps exactly
                ' one entry per column and indexes stay aligned with Output.
                If IsDBNull(row(intCol)) Then newCriteria = New Search.SQLValue(Nothing, objSearch.Output(intCol).Type) Else newCriteria = New Search.SQLValue(row(intCol), objSearch.Output(intCol).Type)

                If newCriteria IsNot Nothing Then newCriteriaList.Add(newCriteria)
            Next
            Dim toAddRes As New OutputItem
            toAddRes.Data = newCriteriaList
            lstRes.Add(toAddRes)
            ' Cancellation is checked once per row, after the row's item has been added.
            ct.ThrowIfCancellationRequested()
        Next
        If blnUpdateCustomOutput Then
            lstRes = TransformCustomOutputItems(objSearch, lstRes, ct)
        End If

        ' List.Sort with no comparer uses OutputItem's own default comparison to order the rows.
        lstRes.Sort()
        Return lstRes
    End Function

    ''' <summary>
    ''' Only the first band column and the first merge column are really transformed. Extra columns
    ''' of either kind are removed first, then refilled with clones of the first column's
    ''' transformed value, so all band (or merge) columns in a row end up equal.
    ''' </summary>
    Private Function TransformCustomOutputItems(objSearch As SQL.Search, lstINPUT As List(Of OutputItem), ct As CancellationToken) As List(Of OutputItem)
        Dim lstRes As List(Of OutputItem)
        ' Works on clones so the caller's items are not changed by the removals and insertions
        ' below.
        Dim lstPrimary As List(Of OutputItem) = CloneOutputItemList(lstINPUT)
        Dim blnShowAllFreqBands As Boolean = False
        Dim lstFreqBandCols As New List(Of Integer)
        Dim lstFreqMerged As New List(Of Integer)
        ' Column indexes are collected in ascending order, so element 0 of each list is the
        ' leftmost band or merge column.
        For intCol = 0 To objSearch.Output.Count - 1
            Select Case objSearch.Output(intCol).Type
                Case Search.typExpression.typCUSTOMFREQBAND
                    lstFreqBandCols.Add(intCol)
                    blnShowAllFreqBands = True
                Case Search.typExpression.typCUSTOMFREQRANGEMERGE
                    lstFreqMerged.Add(intCol)
            End Select
            ct.ThrowIfCancellationRequested()
        Next

        Dim lstPreProcess As List(Of OutputItem) = CloneOutputItemList(lstPrimary)
        ' Removing from the last column backwards keeps the indexes of columns not yet visited
        ' valid. For example, with bands at 2 and 5 and merges at 3 and 6, column 6 goes, then 5,
        ' while 3 and 2 stay.
        For intCol = objSearch.Output.Count - 1 To 0 Step -1
            If lstFreqBandCols.Count > 1 AndAlso lstFreqBandCols.Contains(intCol) AndAlso lstFreqBandCols(0) <> intCol Then
                'Remove all other custom freq columns
                For Each item As OutputItem In lstPreProcess
                    item.Data.Remove(item.Data(intCol))
                Next
            End If
            If lstFreqMerged.Count > 1 AndAlso lstFreqMerged.Contains(intCol) AndAlso lstFreqMerged(0) <> intCol Then
                'Remove all the custom merged columns
                For Each item As OutputItem In lstPreProcess
                    item.Data.Remove(item.Data(intCol))
                Next
            End If
            ct.ThrowIfCancellationRequested()
        Next

        ' ShiftedColumnIndex maps the first band column's original index onto the reduced rows
        ' that lstPreProcess now holds.
        If lstFreqBandCols.Count > 0 Then
            lstPrimary.Clear()
            lstPrimary.AddRange(TransformOutputFreqBand(ShiftedColumnIndex(lstFreqBandCols(0), lstFreqBandCols, lstFreqMerged), lstPreProcess))
        End If

        If lstFreqMerged.Count > 0 Then
            ' When both kinds exist, merging runs on the band-expanded rows; otherwise it runs on
            ' the reduced rows directly.
            If lstFreqBandCols.Count > 0 Then lstPreProcess = CloneOutputItemList(lstPrimary)
            lstPrimary.Clear()
            lstPrimary.AddRange(TransformOutputFreqMerged(ShiftedColumnIndex(lstFreqMerged(0), lstFreqBandCols, lstFreqMerged), lstPreProcess))
        End If

        'Add back in the merged and bands again if more than one
        For intCol = 0 To objSearch.Output.Count - 1
            ' Ascending order matters: by the time intCol is reached, every removed column to its
            ' left is back in place. So lstFreqBandCols(0) and lstFreqMerged(0) again point at the
            ' transformed columns, and each insert lands at its original index.
            If lstFreqBandCols.Count > 1 AndAlso lstFreqBandCols.Contains(intCol) AndAlso lstFreqBandCols(0) <> intCol Then

                For Each item As OutputItem In lstPrimary
                    Dim freqVal As Search.interfaceCriteriaValue = item.Data(lstFreqBandCols(0)).Clone
                    item.Data.Insert(intCol, freqVal)
                Next
            End If
            If lstFreqMerged.Count > 1 AndAlso lstFreqMerged.Contains(intCol) AndAlso lstFreqMerged(0) <> intCol Then
                For Each item As OutputItem In lstPrimary
                    Dim freqVal As Search.interfaceCriteriaValue = item.Data(lstFreqMerged(0)).Clone
                    item.Data.Insert(intCol, freqVal)
                Next
            End If
            ct.ThrowIfCancellationRequested()
        Next

        ' Separate source ranges that fall into the same band yield identical rows after
        ' expansion, so duplicates are dropped only when band columns exist.
        If blnShowAllFreqBands Then
            lstRes = RemoveDuplicates(lstPrimary)
        Else
            lstRes = lstPrimary
        End If

        Return lstRes
    End Function

    ''' <summary>
    ''' Keeps the first occurrence of each value in its original order, judging equality through T's
    ''' Equals via List.Contains. The cost grows with the square of the list length.
    ''' </summary>
    Private Function RemoveDuplicates(Of T)(lst As List(Of T)) As List(Of T)
        Dim lstRes As New List(Of T)
        For Each item As T In lst
            If Not lstRes.Contains(item) Then lstRes.Add(item)
        Next
        Return lstRes
    End Function

    ''' <summary>
    ''' Replaces each item's range with one cloned item per matching band. A range overlapping two
    ''' bands gives two items. Items with no matching band, or whose cell is not an SQLRange, are
    ''' left out of the result.
    ''' </summary>
    Private Function TransformOutputFreqBand(colIndex As Integer, lst As List(Of OutputItem)) As List(Of OutputItem)
        Dim lstRes As New List(Of OutputItem)
        For Each item As OutputItem In lst
            If TypeOf (item.Data(colIndex)) Is Search.SQLRange Then
                Dim freq As Search.SQLRange = item.Data(colIndex)
                ' The Frequency is built from the string forms of the range's minimum and maximum.
                Dim freqBand = Options.FreqBands.RetrieveBands(New Frequency(freq.ValueMin.ToString, freq.ValueMax.ToString))
                If freqBand.Count = 0 Then
                    'No matching freq bands
                Else
                    For freqIndex As Integer = 0 To freqBand.Count - 1
                        Dim newItem As OutputItem = CType(item.Clone, OutputItem)
                        newItem.Data(colIndex) = New Search.SQLValue(freqBand(freqIndex), Search.typExpression.typCUSTOMFREQBAND)
                        lstRes.Add(newItem)
                    Next
                End If
            End If
        Next
        Return lstRes
    End Function

    ''' <summary>
    ''' Groups items that are equal on every column except colIndex, collects each group's ranges,
    ''' and lets Frequencies combine them using Options.FreqIgnoreGap. It then emits one item per
    ''' resulting range, so the number of rows per group can shrink.
    ''' </summary>
    Private Function TransformOutputFreqMerged(colIndex As Integer, lst As List(Of OutputItem)) As List(Of OutputItem)
        Dim lstRes As New List(Of OutputItem)
        Dim lstSecondary As List(Of OutputItem) = CloneOutputItemList(lst)
        For Each item As OutputItem In lstSecondary
            item.Data.Remove(item.Data(colIndex))
        Next
        ' After the range column is removed and duplicates are dropped, each remaining item is the
        ' key of one group.
        lstSecondary = RemoveDuplicates(lstSecondary)

        For Each item As OutputItem In lstSecondary
            Dim lstFreqs As New List(Of Frequency)
            ' Every input item is checked against each group key by cloning it without the range
            ' column and comparing with Equals; non-range cells in the group are ignored.
            For Each itemInner As OutputItem In lst
                Dim clone As OutputItem = itemInner.Clone
                clone.Data.Remove(clone.Data(colIndex))
                If clone.Equals(item) Then
                    If TypeOf itemInner.Data(colIndex) Is Search.SQLRange Then
                        Dim freq As Search.SQLRange = itemInner.Data(colIndex)
                        lstFreqs.Add(New Frequency(freq.ValueMin.ToString, freq.ValueMax.ToString))
                    End If
                End If
            Next
            Dim freqs As New Frequencies(lstFreqs, True, Options.FreqIgnoreGap)
            For Each freq As Frequency In freqs.Data
                Dim newItem As OutputItem = item.Clone
                ' Each combined range is read back in MHz and reinserted at colIndex, so the
                ' column keeps its position within the row.
                Dim rng As New Search.SQLRange(Convert.ToDouble(freq.Minimum(Frequency.enumType.MHz)), Convert.ToDouble(freq.Maximum(Frequency.enumType.MHz)), Search.typExpression.typNumeric)
                newItem.Data.Insert(colIndex, rng)
                lstRes.Add(newItem)
            Next

        Next
        Return lstRes
    End Function

    Private Function CloneOutputItemList(lst As List(Of OutputItem)) As List(Of OutputItem)
        Dim lstRes As New List(Of OutputItem)
        For Each item As OutputItem In lst
            lstRes.Add(item.Clone)
        Next
        Return lstRes
    End Function

    ' Index of a column once the extra band and merge columns before it have been removed.
    Private Function ShiftedColumnIndex(intCol As Integer, lstFreqBandCols As List(Of Integer), lstFreqMerged As List(Of Integer)) As Integer
        ' Only entries after the first of each list are counted, because only those were removed.
        ' For example, with bands at 1 and 3 and the first merge at 5, the merge column shifts to
        ' 4.
        Dim intRes As Integer = intCol
        For intInx = 1 To lstFreqBandCols.Count - 1
            If lstFreqBandCols(intInx) < intCol Then intRes -= 1
        Next
        For intInx = 1 To lstFreqMerged.Count - 1
            If lstFreqMerged(intInx) < intCol Then intRes -= 1
        Next
        Return intRes
    End Function

    ''' <summary>
    ''' Shows or hides a LabelItem node as the first child of each SearchResult node that has
    ''' children and a Search. A label is recognised only in position 0, so inserting it anywhere
    ''' else would make a later show call add a second one.
    ''' </summary>
    Private Sub RecLabels(node As TreeNode, blnShow As Boolean)
        If TypeOf node.Tag Is SearchResult Then
            Dim result As SearchResult = node.Tag
            If node.Nodes.Count > 0 AndAlso result.Search IsNot Nothing Then
                If TypeOf node.Nodes(0).Tag Is LabelItem Then
                    'Existing Label
                    If Not blnShow Then
                        node.Nodes(0).Remove()
                    End If
                Else
                    If blnShow Then
                        Dim objLabel As New LabelItem(result.Search)
                        Dim nodeDummy As TreeNode = Nothing
                        ' ToNode is given a Nothing node here; the new node is then placed
                        ' explicitly at index 0.
                        Dim objNode As TreeNode = objLabel.ToNode(nodeDummy)
                        node.Nodes.Insert(0, objNode)
                    End If
                End If
            End If
        End If
        For Each childNode As TreeNode In node.Nodes
            RecLabels(childNode, blnShow)
        Next
    End Sub

    ''' <summary>
    ''' Re-renders the text of every OutputItem node. When the parent is a SearchResult, its Search
    ''' drives the formatting and blnShow chooses the long form; otherwise the item's plain ToString
    ''' is used.
    ''' </summary>
    Private Sub RecLongForm(node As TreeNode, blnShow As Boolean)
        If TypeOf node.Tag Is OutputItem Then
            Dim item As OutputItem = node.Tag
            Dim strText As String = ""
            If node.Parent IsNot Nothing AndAlso TypeOf node.Parent.Tag Is SearchResult Then
                Dim objSearch As Search = CType(node.Parent.Tag, SearchResult).Search
                strText = item.ToString(objSearch, blnShow)
            Else : strText = item.ToString()
            End If
            ' Assigning only on change avoids needless node text updates across large trees.
            If node.Text <> strText Then
                node.Text = strText
            End If
        End If

        For Each childnode As TreeNode In node.Nodes
            RecLongForm(childnode, blnShow)
        Next
    End Sub


    ''' <summary>
    ''' Snapshots the current tree unless a snapshot is supplied. A new undoable action clears the
    ''' redo stack, since those states no longer follow from the current one.
    ''' </summary>
    Private Sub AddUndoOperation(strType As String, Optional treeViewData As TreeViewData = Nothing)
        If treeViewData Is Nothing Then treeViewData = New TreeViewData(tree)
        UNDO_COLLECTION.Push(New UNDO_ITEM(strType, treeViewData))
        REDO_COLLECTION.Clear()
        UpdateUndoRedoButtons()
    End Sub

    ''' <summary>
    ''' Appends one line per node in depth-first order, prefixed by one delimiter per depth. For
    ''' example, indent 2 with a tab delimiter gives two tabs before the text. Label text is taken
    ''' from the parent SearchResult and written just before its first child, rather than from the
    ''' LabelItem node itself.
    ''' </summary>
    Private Sub RecCopyBranch(node As TreeNode, ByRef output As List(Of String), Optional blnShowLabels As Boolean = True, Optional delimiter As String = vbTab, Optional indent As Integer = 0, Optional isFirstNode As Boolean = True)

        If blnShowLabels Then
            If isFirstNode AndAlso node.Parent IsNot Nothing AndAlso TypeOf node.Parent.Tag Is SearchResult AndAlso CType(node.Parent.Tag, SearchResult).Search IsNot Nothing Then
                Dim result As SearchResult = node.Parent.Tag
                Dim objLabel As New LabelItem(result.Search)
                Dim strLabel As String = ""
                For inx = 1 To indent
                    strLabel += delimiter
                Next
                strLabel &= objLabel.ToString
                output.Add(strLabel)
            End If
        End If

        ' LabelItem nodes are skipped so the label is not written twice.
        If TypeOf node.Tag IsNot LabelItem Then
            Dim str As String = ""
            For inx = 1 To indent
                str += delimiter
            Next
            str &= node.Text
            output.Add(str)
        End If
        For Each childNode As TreeNode In node.Nodes
            ' Only the first child gets isFirstNode True, which limits the label line to once per
            ' sibling group.
            If childNode Is node.Nodes(0) Then
                'First Node
                RecCopyBranch(childNode, output, blnShowLabels, delimiter, indent + 1, True)
            Else
                RecCopyBranch(childNode, output, blnShowLabels, delimiter, indent + 1, False)
            End If

        Next

    End Sub

    ''' <summary>
    ''' Writes one delimited row per leaf, with one cell per depth, plus header rows built from each
    ''' depth's label. lstTitle holds the current title for each depth, and the ByRef titleLocation
    ''' is the index of the header row being extended; both are shared across the whole recursion.
    ''' </summary>
    Private Sub RecCopyBranchTabular(node As TreeNode, ByRef output As List(Of String), Optional blnShowLabels As Boolean = True, Optional delimiter As String = vbTab, Optional lstTitle As List(Of String) = Nothing, Optional ByRef titleLocation As Integer = 0, Optional indent As Integer = 0)
        If lstTitle Is Nothing Then lstTitle = New List(Of String)
        If blnShowLabels Then
            Dim strTitle As String = ""
            If node.Parent IsNot Nothing AndAlso TypeOf node.Parent.Tag Is SearchResult AndAlso CType(node.Parent.Tag, SearchResult).Search IsNot Nothing Then
                Dim result As SearchResult = node.Parent.Tag
                Dim objLabel As New LabelItem(result.Search)
                strTitle = objLabel.ToOutput(delimiter)
            End If

            ' The first time a depth is reached its title is appended, and the current header row
            ' is rewritten in place; an empty output gets a blank line to hold that header.
            If lstTitle.Count < indent Then 'Only add subtree title once
                lstTitle.Add(strTitle)

                If output Is Nothing OrElse output.Count = 0 Then output.Add("")

                output(titleLocation) = Join(lstTitle.ToArray, delimiter)
            End If

            If indent > 0 Then
                If lstTitle.Count < indent Then Throw New Exception("Error occurred outputting string.")
                ' A sibling group whose label differs at this depth replaces the title, discards
                ' the deeper titles and starts a new header row. Deeper levels then extend that
                ' new row through titleLocation.
                If lstTitle(indent - 1) <> strTitle Then
                    'Different label
                    lstTitle(indent - 1) = strTitle
                    If lstTitle.Count > indent Then lstTitle.RemoveRange(indent, lstTitle.Count - indent)
                    output.Add(Join(lstTitle.ToArray, delimiter))
                    titleLocation = output.Count - 1
                End If
            End If
        End If

            ' Only leaves produce data rows.
            If TypeOf node.Tag IsNot LabelItem AndAlso node.Nodes.Count = 0 Then
                Dim nodeAddStr = node
                Dim objStrs As New List(Of String)
                ' Walks up indent levels from the leaf, collecting each ancestor's text; levels
                ' that are not OutputItems give empty cells. A leaf at indent 3 thus yields three
                ' cells, reversed so the shallowest level comes first.
                For inx = 1 To indent
                    If TypeOf nodeAddStr.Tag Is OutputItem Then
                        Dim item As OutputItem = nodeAddStr.Tag
                        If nodeAddStr.Parent IsNot Nothing AndAlso TypeOf nodeAddStr.Parent.Tag Is SearchResult Then
                            objStrs.Add(item.ToString(CType(nodeAddStr.Parent.Tag, SearchResult).Search, ShowSearchOutputLongForm, delimiter))
                        Else : objStrs.Add(item.ToString(delimiter))
                        End If
                    Else : objStrs.Add("")
                    End If
                    nodeAddStr = nodeAddStr.Parent
                Next

                objStrs.Reverse()
                output.Add(Join(objStrs.ToArray, delimiter))

            End If

        For Each childNode As TreeNode In node.Nodes
            RecCopyBranchTabular(childNode, output, blnShowLabels, delimiter, lstTitle, titleLocation, indent + 1)
        Next
    End Sub

    ''' <summary>
    ''' Walks from the node towards the root, excluding the root itself, which the loop never
    ''' visits. For each OutputItem under a SearchResult, it adds one equals criterion per column
    ''' plus that search's own criteria, all as children of a single SQLLogical. It returns Nothing
    ''' when no criteria were collected.
    ''' </summary>
    Private Function CriteriaFromTreeNode(objNode As TreeNode) As Search.interfaceCriteria
        Dim objCriteriaSecondary As New Search.SQLLogical()
        Dim node As TreeNode = objNode
        While node IsNot Nothing AndAlso node.Parent IsNot Nothing
            If TypeOf node.Tag Is OutputItem Then
                Dim item As OutputItem = node.Tag

                If TypeOf node.Parent.Tag Is SearchResult Then
                    Dim result As SearchResult = node.Parent.Tag
                    ' Equality criteria are added only when the item has exactly one value per
                    ' Output column, so values and columns pair up by index.
                    If result.Search IsNot Nothing AndAlso result.Search.Output.Count = item.Data.Count Then

                        For col = 0 To item.Data.Count - 1
                            Dim criteria As New Search.SQLCriteria(result.Search.Output(col), Search.SQLCriteria.typCompOperator.equals, item.Data(col))
                            objCriteriaSecondary.Children.Add(criteria)
                        Next
                        If result.Search.Criteria IsNot Nothing Then objCriteriaSecondary.Children.Add(result.Search.Criteria)
                    End If

                End If
            End If
            node = node.Parent
        End While

        If objCriteriaSecondary.Children.Count = 0 Then
            Return Nothing
        Else : Return objCriteriaSecondary
        End If
    End Function

    ''' <summary>
    ''' Stores the sort on a SearchResult node and reorders that node's direct children only; deeper
    ''' levels are not resorted.
    ''' </summary>
    Private Sub ReSortOutput(node As TreeNode, sort As Dictionary(Of Integer, SortOrder))
        If TypeOf node.Tag Is SearchResult Then
            CType(node.Tag, SearchResult).dictSort = sort
        End If

        Dim lst As New List(Of TreeNode)
        For Each n As TreeNode In node.Nodes
            lst.Add(n)
        Next

        Dim comp As New OutputItem.CustomNodeSorter
        comp.Update(sort)
        lst.Sort(comp)

        node.TreeView.BeginUpdate()

        ' TreeNodeCollection has no in-place sort, so the children are cleared and re-added in
        ' sorted order inside Begin/EndUpdate to avoid flicker.
        node.Nodes.Clear()
        node.Nodes.AddRange(lst.ToArray)

        node.TreeView.EndUpdate()
        node.TreeView.SelectedNode.EnsureVisible()
    End Sub

    Private Sub tree_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles tree.AfterSelect
        UpdateButtons()
        Dim args As New SearchTreeEventArgs(Nothing)
        OnRequestSearchTree(args)
        If args.obj IsNot Nothing Then
            args.obj.UpdateMenuButtons()
        End If
    End Sub

    Private Sub tree_AfterLabelEdit(sender As Object, e As NodeLabelEditEventArgs)
        PerformLabelEdit(e)
    End Sub

    ''' <summary>
    ''' A Nothing label means the edit ended without change, so the node's current text is kept.
    ''' Only DataSourceItem tags can be renamed, matched by type name; other TreeItem tags throw.
    ''' </summary>
    Private Sub PerformLabelEdit(e As NodeLabelEditEventArgs)
        If e.Node IsNot Nothing Then
            If TypeOf (e.Node.Tag) Is TreeItem Then
                Dim TI As TreeItem = e.Node.Tag
                Dim newName As String
                If e.Label Is Nothing Then
                    newName = e.Node.Text
                Else : newName = e.Label
                End If
                If TI.GetType.Name = GetType(OutputTreeObjects.DataSourceItem).Name Then
                    Dim treeItm As OutputTreeObjects.DataSourceItem = TI
                    treeItm.Name = newName
                Else
                    Throw New Exception("Unknown node type in search tree, cannot rename")
                End If
            End If

        End If
    End Sub

    Private Sub tree_BeforeLabelEdit(sender As Object, e As NodeLabelEditEventArgs)
        ' Editing is cancelled unless the selected node is a DataSourceItem, which keeps
        ' PerformLabelEdit from reaching its throwing branch through the user interface.
        e.CancelEdit = (tree.SelectedNode Is Nothing OrElse TypeOf (tree.SelectedNode.Tag) IsNot OutputTreeObjects.DataSourceItem)
    End Sub

    Private Sub tree_MouseUp(sender As Object, e As MouseEventArgs) Handles tree.MouseUp
        If e.Button = MouseButtons.Right Then
            ' A right click first selects the node under the pointer, or none over empty space, so
            ' the context menu acts on what was clicked rather than on the earlier selection.
            tree.SelectedNode = tree.HitTest(e.Location).Node
            context.Show(tree.PointToScreen(e.Location))
        End If

    End Sub
End Class
