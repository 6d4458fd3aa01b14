''' <summary>
''' A ListView that sorts by one or more columns and turns sub-items tagged with a SubItem into
''' clickable links. SubItem and Item describe rows. ToSubItem stores the SubItem in the cell's Tag,
''' which is where the mouse handlers, the sorter and ExportData look for it.
''' ListViewMultipleColumnSorter holds a column-to-order map that SortColumn, column clicks and
''' OnCreateControl update before calling Sort. ListItemData, ListSubItemData and ListColumnData are
''' serializable snapshots that copy live items and columns and can rebuild them.
''' </summary>
Public Class ctrlListViewExtended
    Inherits ListView

    ''' <summary>
    ''' Created lazily by EnsureSorter and installed as ListViewItemSorter, so it is Nothing until
    ''' OnCreateControl or the first SortColumn call.
    ''' </summary>
    Private lvwColumnSorter As ListViewMultipleColumnSorter

#Region "Mouse Tracking"

    Public Class ItemEventArgs
        Inherits EventArgs

        ''' <summary>
        ''' The SubItem under the pointer or click, taken from the hit cell's Tag.
        ''' </summary>
        Public Property obj() As SubItem

        Public Sub New(ByVal _obj As SubItem)
            obj = _obj
        End Sub

    End Class

    Public Event LinkClicked As EventHandler(Of ItemEventArgs)
    Public Event LinkMouseEnter As EventHandler(Of ItemEventArgs)
    Public Event LinkMouseLeave As EventHandler
    ''' <summary>
    ''' The item and sub-item from the previous hit test, so link enter and leave events fire only
    ''' when the pointer moves to a different cell.
    ''' </summary>
    Private curitem As ListViewItem = Nothing
    Private curSubItem As ListViewItem.ListViewSubItem = Nothing

#End Region

    Public Sub New()
        MyBase.New()

        ' Drawing goes through an off-screen buffer, which limits flicker on repaints such as
        ' those after a sort.
        SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
    End Sub

#Region "Sorting"

    ''' <summary>
    ''' With SortOrder.None the column toggles through Update(col): a repeat on the sole sorted
    ''' column flips its order, and otherwise the sort resets to that column ascending. Any other
    ''' order replaces the whole sort with this single column.
    ''' </summary>
    Public Sub SortColumn(ByVal col As Integer, Optional ByVal sortOrder As SortOrder = SortOrder.None)
        EnsureSorter()

        If sortOrder = SortOrder.None Then
            lvwColumnSorter.Update(col)
        Else
            lvwColumnSorter.Update(col, sortOrder)
        End If

        Sort()
    End Sub

    ''' <summary>
    ''' Replaces every sort key with a copy of dictData. Its entries are compared in enumeration
    ''' order, so the first key has the highest priority and later keys only break ties.
    ''' </summary>
    Public Sub SortColumn(ByVal dictData As Dictionary(Of Integer, SortOrder))
        EnsureSorter()
        lvwColumnSorter.Update(dictData)

        Sort()
    End Sub

    ''' <summary>
    ''' Returns the sorter's own dictionary, not a copy, so changes to it affect later sorts.
    ''' Passing it back to SortColumn hits the same-instance guard in Update.
    ''' </summary>
    Public Function RetrieveSort() As Dictionary(Of Integer, SortOrder)
        If lvwColumnSorter Is Nothing Then
            Return Nothing
        End If

        Return lvwColumnSorter.dictData
    End Function

    ''' <summary>
    ''' Builds one delimited line per row, joined with CRLF. Header cells and row cells both skip
    ''' columns whose header text is empty, so the two stay aligned. Cells past the end of a row's
    ''' sub-items export as empty strings.
    ''' </summary>
    Public Function ExportData(ByVal blnShowHeading As Boolean, ByVal blnSelectedOnly As Boolean, ByVal Delimiter As String, Optional OutputLinks As Boolean = True) As String
        Dim lines As New List(Of String)
        Dim currentLine As New List(Of String)

        If blnShowHeading Then
            For Each col As ColumnHeader In Columns
                If col.Text <> "" Then
                    currentLine.Add(EscapeText(col.Text, Delimiter))
                End If
            Next

            ' Written even when every header text is empty, in which case the heading line is
            ' blank.
            lines.Add(Join(currentLine.ToArray, Delimiter))
        End If

        For Each itm As ListViewItem In Items
            If Not blnSelectedOnly OrElse itm.Selected Then
                currentLine.Clear()

                For i = 0 To Columns.Count - 1
                    If Columns(i).Text <> "" Then

                        If i >= itm.SubItems.Count Then
                            currentLine.Add("")
                        ElseIf OutputLinks = False Then
                            currentLine.Add(EscapeText(itm.SubItems(i).Text, Delimiter))
                        ElseIf itm.SubItems(i).Tag IsNot Nothing AndAlso TypeOf itm.SubItems(i).Tag Is SubItem Then
                            Dim sub1 As SubItem = itm.SubItems(i).Tag

                            If sub1.isLink Then
                                ' A link cell exports as text plus the target in parentheses, e.g.
                                ' Text "Report" with Link "r1" gives Report (r1), escaped
                                ' afterwards as a whole.
                                currentLine.Add(EscapeText(itm.SubItems(i).Text & " (" & sub1.Link & ")", Delimiter))
                            Else
                                currentLine.Add(EscapeText(itm.SubItems(i).Text, Delimiter))
                            End If
                        Else
                            currentLine.Add(EscapeText(itm.SubItems(i).Text, Delimiter))
                        End If
                    End If
                Next

                lines.Add(Join(currentLine.ToArray, Delimiter))
            End If
        Next

        Return Join(lines.ToArray, vbCrLf)
    End Function

    ''' <summary>
    ''' Quotes a cell only when it contains the delimiter. With "," the text a,b becomes "a,b",
    ''' while a;b is left as it is.
    ''' </summary>
    Private Function EscapeText(ByVal strText As String, ByVal strDelimiter As String) As String
        If strText.Contains(strDelimiter) Then
            Return """" & strText & """"
        End If

        Return strText
    End Function

#End Region

    Protected Overrides Sub OnCreateControl()
        MyBase.OnCreateControl()

        ' The sorter is created here or on the first SortColumn, not in the constructor, so
        ' RetrieveSort returns Nothing until one of those has run. A sort set earlier is kept.
        EnsureSorter()
        Sort()

    End Sub

    Private Sub EnsureSorter()
        If lvwColumnSorter Is Nothing Then
            lvwColumnSorter = New ListViewMultipleColumnSorter()
            ListViewItemSorter = lvwColumnSorter
        End If
    End Sub

    ''' <summary>
    ''' A header click toggles that column. Clicking column 2 gives {2: Ascending}, clicking it
    ''' again gives {2: Descending}, and clicking column 0 then gives {0: Ascending}.
    ''' </summary>
    Protected Overrides Sub OnColumnClick(e As ColumnClickEventArgs)
        MyBase.OnColumnClick(e)

        lvwColumnSorter.Update(e.Column)

        Sort()
    End Sub


#Region "Mouse Tracking"

    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        MyBase.OnMouseMove(e)

        ' Runs on every move, but the body runs only when the cell under the pointer differs from
        ' the last one.
        Dim info As ListViewHitTestInfo = Me.HitTest(e.X, e.Y)

        If info.Item IsNot curitem OrElse info.SubItem IsNot curSubItem Then
            curitem = info.Item
            curSubItem = info.SubItem

            ' The cursor is reset and LinkMouseLeave is raised on every cell change, even when the
            ' previous cell was not a link. Enter is raised afterwards, so handlers always see
            ' leave before enter.
            Me.Cursor = Cursors.Arrow
            Me.OnLinkMouseLeave()

            If info.SubItem IsNot Nothing Then
                If info.SubItem.Tag IsNot Nothing AndAlso TypeOf info.SubItem.Tag Is SubItem Then
                    Dim sub1 As SubItem = info.SubItem.Tag

                    If sub1.isLink Then
                        Me.OnLinkMouseEnter(New ItemEventArgs(sub1))
                        Me.Cursor = Cursors.Hand
                    End If
                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Only left clicks on a cell whose Tag is a SubItem with isLink set raise LinkClicked. TryCast
    ''' yields Nothing for any other Tag, and the click is ignored.
    ''' </summary>
    Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
        MyBase.OnMouseClick(e)

        If e.Button = MouseButtons.Left Then

            Dim info As ListViewHitTestInfo = Me.HitTest(e.X, e.Y)

            If info.SubItem IsNot Nothing Then
                Dim sub1 As SubItem = TryCast(info.SubItem.Tag, SubItem)

                If sub1 IsNot Nothing Then
                    If sub1.isLink Then

                        Me.OnLinkClicked(New ItemEventArgs(sub1))
                    End If
                End If

            End If

        End If

    End Sub

    Protected Overridable Sub OnLinkClicked(e As ItemEventArgs)
        RaiseEvent LinkClicked(Me, e)
    End Sub

    Protected Overridable Sub OnLinkMouseEnter(e As ItemEventArgs)
        RaiseEvent LinkMouseEnter(Me, e)
    End Sub

    Protected Overridable Sub OnLinkMouseLeave()
        RaiseEvent LinkMouseLeave(Me, EventArgs.Empty)
    End Sub
#End Region

#Region "Data Structures"

    ''' <summary>
    ''' Serializable row description. lstSubItems holds one entry per cell, with index 0 as the
    ''' item's own text.
    ''' </summary>
    <Serializable()> Public Class Item

        Public imageKey As String
        Public checked As Boolean = False
        Public lstSubItems As New List(Of SubItem)

        Public Sub New()
        End Sub

        Public Sub New(strImageKey As String, subItems As List(Of SubItem))
            imageKey = strImageKey
            lstSubItems = subItems
        End Sub

        ''' <summary>
        ''' A new ListViewItem already has one sub-item, so index 0 is replaced and the remaining
        ''' entries are appended. UseItemStyleForSubItems is turned off so each cell keeps its own
        ''' font and colors.
        ''' </summary>
        Public Function ToItem(ByVal objFont As Font) As ListViewItem
            Dim newitm As New ListViewItem
            newitm.UseItemStyleForSubItems = False
            newitm.ImageKey = Me.imageKey
            newitm.Checked = Me.checked

            For i = 0 To Me.lstSubItems.Count - 1
                If i > newitm.SubItems.Count - 1 Then
                    newitm.SubItems.Add(Me.lstSubItems(i).ToSubItem(newitm, objFont))
                Else
                    newitm.SubItems(i) = Me.lstSubItems(i).ToSubItem(newitm, objFont)
                End If
            Next

            Return newitm
        End Function

    End Class
    ''' <summary>
    ''' Cell description stored in the ListViewSubItem Tag. Sorting compares Data, while the control
    ''' shows Text, so the display and the sort key can differ.
    ''' </summary>
    <Serializable()> Public Class SubItem
        Implements IComparable

        Public Text As String
        Public Data As Object
        Public Link As String
        Public isLink As Boolean = False
        Public isUnderlined As Boolean = False
        ''' <summary>
        ''' Defaults to the system window colors, so cells that are never styled match the theme.
        ''' </summary>
        Public foreColor As Color = Color.FromKnownColor(KnownColor.WindowText)
        Public backColor As Color = Color.FromKnownColor(KnownColor.Window)

        Public Sub New()

        End Sub

        Public Sub New(strText As String, Optional obj As Object = Nothing)
            Me.Text = strText
            Me.Data = obj
        End Sub

        ''' <summary>
        ''' Any cell built this way has isLink set, even when isHyperLink is False. isHyperLink only
        ''' adds the underline and blue text.
        ''' </summary>
        Public Sub New(strText As String, objData As Object, strLink As String, Optional isHyperLink As Boolean = False)
            Me.Text = strText
            Me.Data = objData
            Me.isLink = True
            Me.Link = strLink

            If isHyperLink Then
                Me.SetToHyperLink(strLink)
            End If
        End Sub

        Public Sub SetToHyperLink(strLink As String)
            Me.Link = strLink
            Me.isLink = True
            Me.isUnderlined = True
            Me.foreColor = Color.Blue
        End Sub


        ''' <summary>
        ''' Tag is set to this object so the mouse handlers and the sorter can recover it from the
        ''' cell. An underlined cell gets a new Font derived from objFont, and every other cell
        ''' shares objFont.
        ''' </summary>
        Public Function ToSubItem(ByVal owner As ListViewItem, ByVal objFont As Font) As ListViewItem.ListViewSubItem
            Dim newsub As New ListViewItem.ListViewSubItem(owner, Me.Text)
            newsub.Tag = Me

            If Me.isUnderlined Then
                newsub.Font = New Font(objFont, FontStyle.Underline)
            Else
                newsub.Font = objFont
            End If

            newsub.ForeColor = Me.foreColor
            newsub.BackColor = Me.backColor

            Return newsub
        End Function

        ''' <summary>
        ''' Compares Data case-insensitively, so strings order regardless of case and other values
        ''' use their IComparable. Against anything that is not a SubItem it reports equality.
        ''' </summary>
        Public Function CompareTo(obj As Object) As Integer Implements IComparable.CompareTo
            If TypeOf obj Is SubItem Then
                Return New CaseInsensitiveComparer().Compare(Me.Data, DirectCast(obj, SubItem).Data)
            End If

            Return 0
        End Function

    End Class

#End Region

#Region "Sorting"

    <Serializable()> Public Class ListViewMultipleColumnSorter
        Implements IComparer

        ''' <summary>
        ''' Column index to SortOrder. Each method that writes it clears it first, so it holds only
        ''' the latest sort.
        ''' </summary>
        Public dictData As New Dictionary(Of Integer, SortOrder)
        Private objComparer As CaseInsensitiveComparer

        Public Sub New()
            objComparer = New CaseInsensitiveComparer()
        End Sub

        ''' <summary>
        ''' Toggling applies only when the map has exactly one key and that key is this column.
        ''' Ascending becomes Descending, and Descending or None becomes Ascending. Any other state
        ''' collapses to this column ascending.
        ''' </summary>
        Public Sub Update(ByVal _column As Integer)
            If dictData.Count = 1 Then
                If dictData.First.Key = _column Then
                    If dictData.First.Value = SortOrder.Ascending Then
                        Update(_column, SortOrder.Descending)
                    Else
                        Update(_column, SortOrder.Ascending)
                    End If

                    Exit Sub
                End If
            End If

            Update(_column, SortOrder.Ascending)

        End Sub

        Public Sub Update(ByVal _column As Integer, ByVal _sortOrder As SortOrder)
            dictData.Clear()

            dictData.Add(_column, _sortOrder)
        End Sub

        Public Sub Update(ByVal _dictData As Dictionary(Of Integer, SortOrder))
            ' With the same instance, Clear would empty the source before the copy loop, so the
            ' call returns early and keeps the existing keys.
            If _dictData Is dictData Then
                Exit Sub
            End If

            dictData.Clear()

            ' Nothing leaves the map empty, and an empty map makes Compare treat all rows as
            ' equal.
            If _dictData IsNot Nothing Then
                For Each key As KeyValuePair(Of Integer, SortOrder) In _dictData
                    dictData.Add(key.Key, key.Value)
                Next
            End If

        End Sub

        ''' <summary>
        ''' Returns 0 unless both arguments are ListViewItems and at least one sort key exists.
        ''' Otherwise it uses the first key that separates the rows.
        ''' </summary>
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            If TypeOf x Is ListViewItem AndAlso TypeOf y Is ListViewItem Then

                Dim lX As ListViewItem = CType(x, ListViewItem)
                Dim lY As ListViewItem = CType(y, ListViewItem)

                ' Compare the two items
                If dictData IsNot Nothing AndAlso dictData.Count > 0 Then

                    For Each key As KeyValuePair(Of Integer, SortOrder) In dictData
                        Dim colInt As Integer = key.Key
                        Dim intResult As Integer

                        ' A column missing from either row counts as a tie for that key, so the
                        ' next key decides.
                        If lX.SubItems.Count > colInt AndAlso lY.SubItems.Count > colInt Then

                            ' Compares the cells' Tags rather than their text. For SubItem tags
                            ' this reaches SubItem.CompareTo, which compares Data.
                            intResult = objComparer.Compare(lX.SubItems(colInt).Tag, lY.SubItems(colInt).Tag)

                            ' Calculate correct return value based on object comparison
                            If intResult <> 0 AndAlso key.Value = SortOrder.Descending Then
                                'reverse order
                                intResult = -intResult
                            End If
                        Else
                            intResult = 0
                        End If

                        If intResult <> 0 Then
                            Return intResult
                        End If
                    Next

                    Return 0

                Else
                    Return 0
                End If
            Else
                Return 0
            End If


        End Function
    End Class
#End Region
End Class


''' <summary>
''' Serializable snapshot of a ListViewItem. It is built from a live item and turned back into one
''' through ToItem.
''' </summary>
<Serializable()> Public Class ListItemData

    Public Text As String
    Public ImageKey As String
    Public Tag As Object
    Public isSelected As Boolean
    Public isFocussed As Boolean
    Public SubItems As New List(Of ListSubItemData)

    Public Sub New()

    End Sub

    Public Sub New(ByVal item As ListViewItem)
        With item
            Me.Text = .Text
            Me.ImageKey = .ImageKey

            ' A Tag is kept only if its type is marked serializable, and is cloned when it
            ' supports ICloneable. Any other Tag is dropped and stays Nothing.
            If .Tag IsNot Nothing AndAlso .Tag.GetType.IsSerializable Then
                If TypeOf .Tag Is ICloneable Then
                    Me.Tag = CType(.Tag, ICloneable).Clone()
                Else
                    Me.Tag = .Tag
                End If
            End If

            ' item.SubItems includes index 0, the item's own text, so the snapshot's first entry
            ' carries that text.
            For Each sub1 As ListViewItem.ListViewSubItem In item.SubItems
                Me.SubItems.Add(New ListSubItemData(sub1))
            Next

            Me.isSelected = .Selected
            Me.isFocussed = .Focused
        End With
    End Sub

    ''' <summary>
    ''' Selection is not set on the new item. Instead, a selected snapshot adds the item to
    ''' lstSelected for the caller.
    ''' </summary>
    Public Function ToItem(ByRef lstSelected As List(Of ListViewItem), ByVal objFont As Font) As ListViewItem
        Dim newitm As New ListViewItem
        newitm.UseItemStyleForSubItems = False
        newitm.Text = Me.Text
        newitm.ImageKey = Me.ImageKey
        newitm.Tag = Me.Tag
        ' The new item's sub-item list is emptied and rebuilt from the snapshot, so the first
        ' snapshot entry supplies the item's displayed text.
        newitm.SubItems.Clear()

        If Me.SubItems.Count > 0 Then
            For i = 0 To Me.SubItems.Count - 1
                If i > newitm.SubItems.Count - 1 Then
                    newitm.SubItems.Add(Me.SubItems(i).ToSubItem(newitm, objFont))
                Else
                    newitm.SubItems(i) = Me.SubItems(i).ToSubItem(newitm, objFont)
                End If
            Next
        End If

        If Me.isSelected Then
            lstSelected.Add(newitm)
        End If

        Return newitm
    End Function

End Class

''' <summary>
''' Serializable snapshot of one cell, keeping its text, name, background and a serializable Tag.
''' </summary>
<Serializable()> Public Class ListSubItemData

    Public Text As String
    Public Tag As Object
    Public Name As String
    Public backColor As Color

    Public Sub New(ByVal obj As ListViewItem.ListViewSubItem)

        With obj
            Me.Text = .Text

            If .Tag IsNot Nothing AndAlso .Tag.GetType.IsSerializable Then
                If TypeOf .Tag Is ICloneable Then
                    Me.Tag = CType(.Tag, ICloneable).Clone()
                Else
                    Me.Tag = .Tag
                End If
            End If

            Me.Name = .Name
            Me.backColor = .BackColor
        End With

    End Sub

    ''' <summary>
    ''' A cell whose Tag is a SubItem is rebuilt from that SubItem, so its styling and text come
    ''' from the SubItem and the stored Text, Name and backColor are not used. Other cells get the
    ''' stored values but no font or foreground color.
    ''' </summary>
    Public Function ToSubItem(ByVal owner As ListViewItem, ByVal objFont As Font) As ListViewItem.ListViewSubItem
        If TypeOf Me.Tag Is ctrlListViewExtended.SubItem Then
            Return DirectCast(Me.Tag, ctrlListViewExtended.SubItem).ToSubItem(owner, objFont)

        Else

            Dim newsub As New ListViewItem.ListViewSubItem(owner, Me.Text) With {.Text = Me.Text, _
                                                                                 .Tag = Me.Tag, _
                                                                                 .Name = Me.Name, _
                                                                                 .BackColor = Me.backColor}

            Return newsub
        End If

    End Function

End Class

''' <summary>
''' Serializable snapshot of a ColumnHeader. Its Tag follows the same keep-or-clone rule as
''' ListItemData.
''' </summary>
<Serializable()> Public Class ListColumnData

    Public Text As String
    Public Name As String
    Public ImageKey As String
    Public Tag As Object
    Public TextAlign As HorizontalAlignment
    Public Width As Integer

    Public Sub New(ByVal obj As ColumnHeader)
        With obj
            Me.Text = .Text
            Me.ImageKey = .ImageKey
            Me.Name = .Name
            Me.Width = .Width
            Me.TextAlign = .TextAlign

            If .Tag IsNot Nothing AndAlso .Tag.GetType.IsSerializable Then
                If TypeOf .Tag Is ICloneable Then
                    Me.Tag = CType(.Tag, ICloneable).Clone()
                Else
                    Me.Tag = .Tag
                End If
            End If

        End With

    End Sub

    ''' <summary>
    ''' Builds a fresh header that has not been added to any ListView.
    ''' </summary>
    Public Function ToColumn() As ColumnHeader
        Return New ColumnHeader With {.Name = Me.Name, _
                                      .Text = Me.Text, _
                                      .ImageKey = Me.ImageKey, _
                                      .Tag = Me.Tag, _
                                      .TextAlign = Me.TextAlign, _
                                      .Width = Me.Width}
    End Function

End Class
