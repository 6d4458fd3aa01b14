Imports SourceGrid.Cells.Views
Namespace SourceGridExtended
    ''' <summary>
    ''' Permette di serializzare e di copiare griglie sourcegrid
    ''' </summary>
    <Serializable()> Public Class SourceGridData
        ''' <summary>
        ''' Indexed as (row, column). It stays Nothing when the source grid had no rows or no
        ''' columns, and PopulateGrid then does nothing.
        ''' </summary>
        Public Data As SourceGridItemData(,)
        Public colWidth As New List(Of Integer)
        Public rowHeight As New List(Of Integer)

        ''' <summary>
        ''' Takes a serializable snapshot of every cell, plus each row height and column width. A
        ''' position covered by a span is Nothing in the grid and becomes an empty item with span 0.
        ''' </summary>
        Public Sub New(ByVal grid As SourceGrid.Grid)
            Dim colCount As Integer = grid.ColumnsCount
            Dim rowCount As Integer = grid.RowsCount
            If colCount > 0 AndAlso rowCount > 0 Then
                ReDim Data(rowCount - 1, colCount - 1)
                For i As Integer = 0 To grid.RowsCount - 1
                    For j As Integer = 0 To grid.ColumnsCount - 1
                        Data(i, j) = New SourceGridItemData(grid(i, j))
                    Next
                Next
                For i As Integer = 0 To grid.RowsCount - 1
                    rowHeight.Add(grid.Rows(i).Height)
                Next
                For i As Integer = 0 To grid.ColumnsCount - 1
                    colWidth.Add(grid.Columns(i).Width)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Rebuilds the grid to the snapshot's shape, places each cell, then applies spans in two
        ''' separate passes, and finally restores the sizes.
        ''' </summary>
        Sub PopulateGrid(ByVal grid As SourceGrid.Grid)
            If Data IsNot Nothing Then
                grid.Columns.Clear()
                grid.ClearValues(New SourceGrid.RangeRegion(grid.CompleteRange))

                grid.Redim(Data.GetUpperBound(0) + 1, Data.GetUpperBound(1) + 1)

                For r As Integer = 0 To Data.GetUpperBound(0)
                    For c As Integer = 0 To Data.GetUpperBound(1)
                        Dim cell As SourceGrid.Cells.ICell = Data(r, c).ToCell
                        grid(r, c) = cell
                    Next
                Next

                For r As Integer = 0 To Data.GetUpperBound(0)
                    For c As Integer = 0 To Data.GetUpperBound(1)
                        ' Cells covered by a column span are cleared and skipped. Example:
                        ' ColumnSpan 3 at (0,0) empties (0,1) and (0,2), and c advances by 2 so
                        ' the next cell read is (0,3).
                        If Data(r, c).ColumnSpan > 1 Then
                            For i As Integer = 1 To Data(r, c).ColumnSpan - 1
                                grid(r, c + i) = Nothing
                            Next
                            grid(r, c).ColumnSpan = Data(r, c).ColumnSpan
                            c += Data(r, c).ColumnSpan - 1
                        End If
                    Next
                Next

                For c As Integer = 0 To Data.GetUpperBound(1)
                    For r As Integer = 0 To Data.GetUpperBound(0)
                        ' Row spans are walked column by column so that r can jump past the rows a
                        ' span covers, in the same way as the column pass.
                        If Data(r, c).RowSpan > 1 Then
                            For i As Integer = 1 To Data(r, c).RowSpan - 1
                                grid(r + i, c) = Nothing
                            Next
                            grid(r, c).RowSpan = Data(r, c).RowSpan
                            r += Data(r, c).RowSpan - 1
                        End If
                    Next
                Next

                ' Math.Min bounds both loops, so size lists shorter or longer than the grid do not
                ' index past either one.
                For i As Integer = 0 To Math.Min(rowHeight.Count - 1, grid.Rows.Count - 1)
                    grid.Rows(i).Height = rowHeight(i)
                Next

                For i As Integer = 0 To Math.Min(colWidth.Count - 1, grid.Columns.Count - 1)
                    grid.Columns(i).Width = colWidth(i)
                Next
            End If
        End Sub
    End Class

    <Serializable()> Public Class SourceGridItemData
        Public ColumnSpan As Integer
        Public RowSpan As Integer
        ''' <summary>
        ''' Holds one of the header or cell wrappers; stays Nothing for an empty grid position.
        ''' </summary>
        Private Value As interfaceSourceGridItem

        Public Sub New(ByVal obj As SourceGrid.Cells.ICell)
            If obj Is Nothing Then Return
            ' Matches the exact runtime type, so subclasses of these cell types raise the
            ' unsupported-type exception.
            Select Case obj.GetType
                Case GetType(SourceGrid.Cells.ColumnHeader)
                    Value = New SourceGridItemColHeader(CType(obj, SourceGrid.Cells.ColumnHeader))
                Case GetType(SourceGrid.Cells.RowHeader)
                    Value = New SourceGridItemRowHeader(CType(obj, SourceGrid.Cells.RowHeader))
                Case GetType(SourceGrid.Cells.Header)
                    Value = New SourceGridItemHeader(CType(obj, SourceGrid.Cells.Header))
                Case GetType(SourceGrid.Cells.Cell)
                    Value = New SourceGridItemCell(CType(obj, SourceGrid.Cells.Cell))
                Case Else
                    Throw New Exception("Cell type not supported")
            End Select
            ColumnSpan = obj.ColumnSpan
            RowSpan = obj.RowSpan
        End Sub

        ''' <summary>
        ''' Empty positions give Nothing back, which leaves that grid position empty.
        ''' </summary>
        Public Function ToCell() As SourceGrid.Cells.ICell
            If Value Is Nothing Then Return Nothing
            Return Value.ToCell
        End Function
    End Class

    <Serializable()> Public Class SourceGridItemColHeader
        Implements interfaceSourceGridItem
        Private Value As Object
        Private Tag As Object
        Private View As Object
        Private SortComparer As Object

        Sub New(ByVal obj As SourceGrid.Cells.ColumnHeader)
            ' Value and Tag are kept only when their own type is serializable; otherwise they are
            ' dropped to Nothing.
            If obj.Value IsNot Nothing AndAlso obj.Value.GetType.IsSerializable Then
                Me.Value = obj.Value
            Else : Value = Nothing
            End If
            If obj.Tag IsNot Nothing AndAlso obj.Tag.GetType.IsSerializable Then
                Me.Tag = obj.Tag
            Else : Me.Tag = Nothing
            End If
            ' Only a GDITextView is kept, and only as its FormatFlags stored as an Integer, so
            ' other views and other view properties are not carried.
            If obj.View IsNot Nothing AndAlso TypeOf obj.View Is GDITextView Then
                View = CInt(CType(obj.View, GDITextView).FormatFlags)
            Else : View = Nothing
            End If
            If obj.SortComparer IsNot Nothing AndAlso obj.SortComparer.GetType.IsSerializable Then
                SortComparer = obj.SortComparer
            Else : SortComparer = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Recreates the header from the stored value. A cloneable Tag is cloned so that repeated
        ''' ToCell calls do not share one Tag object.
        ''' </summary>
        Public Function ToCell() As SourceGrid.Cells.ICell Implements interfaceSourceGridItem.ToCell
            Dim obj As New SourceGrid.Cells.ColumnHeader(Value)
            If Tag IsNot Nothing AndAlso Tag.GetType.IsSerializable Then
                If TypeOf Tag Is ICloneable Then
                    obj.Tag = CType(Tag, ICloneable).Clone
                Else : obj.Tag = Tag
                End If
            End If
            Dim cellView As SourceGrid.Cells.Views.IView = ConstructView(View)
            If cellView IsNot Nothing Then obj.View = cellView
            ' The comparer is restored only if it is still serializable and implements IComparer.
            If SortComparer IsNot Nothing AndAlso SortComparer.GetType.IsSerializable Then
                If TypeOf SortComparer Is IComparer Then
                    obj.SortComparer = CType(SortComparer, IComparer)
                End If
            End If
            Return obj
        End Function

        ''' <summary>
        ''' An Int32 becomes a new GDITextView with those format flags; anything else gives Nothing,
        ''' and the header then keeps its default view.
        ''' </summary>
        Private Function ConstructView(ByVal obj As Object) As SourceGrid.Cells.Views.IView
            If obj Is Nothing Then Return Nothing
            Select Case obj.GetType
                Case GetType(System.Int32)
                    Return New GDITextView With {.FormatFlags = CType(CInt(obj), StringFormatFlags)}
                Case Else
                    Return Nothing
            End Select
        End Function
    End Class

    <Serializable()> Public Class SourceGridItemRowHeader
        Implements interfaceSourceGridItem
        Private Value As Object
        Private Tag As Object
        Private View As Object

        ''' <summary>
        ''' Same capture as SourceGridItemColHeader, without a sort comparer.
        ''' </summary>
        Sub New(ByVal obj As SourceGrid.Cells.RowHeader)
            If obj.Value IsNot Nothing AndAlso obj.Value.GetType.IsSerializable Then
                Me.Value = obj.Value
            Else : Value = Nothing
            End If
            If obj.Tag IsNot Nothing AndAlso obj.Tag.GetType.IsSerializable Then
                Me.Tag = obj.Tag
            Else : Me.Tag = Nothing
            End If
            If obj.View IsNot Nothing AndAlso TypeOf obj.View Is GDITextView Then
                View = CInt(CType(obj.View, GDITextView).FormatFlags)
            Else : View = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Rebuilds the row header in the same way as SourceGridItemColHeader.ToCell, cloning a
        ''' cloneable Tag and restoring the text view flags.
        ''' </summary>
        Public Function ToCell() As SourceGrid.Cells.ICell Implements interfaceSourceGridItem.ToCell
            Dim obj As New SourceGrid.Cells.RowHeader(Value)
            If Tag IsNot Nothing AndAlso Tag.GetType.IsSerializable Then
                If TypeOf Tag Is ICloneable Then
                    obj.Tag = CType(Tag, ICloneable).Clone
                Else : obj.Tag = Tag
                End If
            End If
            Dim cellView As SourceGrid.Cells.Views.IView = ConstructView(View)
            If cellView IsNot Nothing Then obj.View = cellView
            Return obj
        End Function

        Private Function ConstructView(ByVal obj As Object) As SourceGrid.Cells.Views.IView
            If obj Is Nothing Then Return Nothing
            Select Case obj.GetType
                Case GetType(System.Int32)
                    Return New GDITextView With {.FormatFlags = CType(CInt(obj), StringFormatFlags)}
                Case Else
                    Return Nothing
            End Select
        End Function
    End Class
End Namespace
