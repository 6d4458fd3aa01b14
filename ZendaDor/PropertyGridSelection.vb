''' <summary>
''' Mono's PropertyGrid.Refresh rebuilds every row, collapsed, and quietly selects the default row
''' again, where .NET keeps the rows as they were. RefreshKeepSelection refreshes the grid, expands
''' the rows that were expanded and selects the row of the selected item (obj) again; on .NET the
''' rows are still so and nothing more is done. Without obj (the grid was left) no row is selected,
''' as selecting raises SelectedGridItemChanged, whose handler would select the item's data again.
''' </summary>
Public Module PropertyGridSelection
    ' Selecting the row raises SelectedGridItemChanged, whose handler calls back in here.
    Private blnReselecting As Boolean

    <System.Runtime.CompilerServices.Extension()>
    Public Sub RefreshKeepSelection(pg As PropertyGrid, obj As GridItem)
        If blnReselecting Then Return
        Dim strSelected As String = If(obj Is Nothing, Nothing, PathOf(obj))
        Dim lstExpanded As New List(Of String)
        ForEachItem(RootOf(pg), Sub(x) If x.Expanded Then lstExpanded.Add(PathOf(x)))
        pg.Refresh()
        Dim itemSelected As GridItem = Nothing
        ForEachItem(RootOf(pg), Sub(x)
                                    If Not x.Expanded AndAlso lstExpanded.Contains(PathOf(x)) Then x.Expanded = True
                                    If strSelected IsNot Nothing AndAlso PathOf(x) = strSelected Then itemSelected = x
                                End Sub)
        If itemSelected Is Nothing OrElse itemSelected Is pg.SelectedGridItem Then Return
        blnReselecting = True
        Try
            pg.SelectedGridItem = itemSelected
        Finally
            blnReselecting = False
        End Try
    End Sub

    ' The labels from the root down to the item.
    Private Function PathOf(item As GridItem) As String
        Dim strPath As String = ""
        Do While item IsNot Nothing AndAlso item.Parent IsNot Nothing
            strPath = item.Label & vbLf & strPath
            item = item.Parent
        Loop
        Return strPath
    End Function

    Private Function RootOf(pg As PropertyGrid) As GridItem
        Dim item As GridItem = pg.SelectedGridItem
        Do While item IsNot Nothing AndAlso item.Parent IsNot Nothing
            item = item.Parent
        Loop
        Return item
    End Function

    Private Sub ForEachItem(item As GridItem, act As Action(Of GridItem))
        If item Is Nothing Then Return
        For Each x As GridItem In item.GridItems
            act(x)
            ForEachItem(x, act)
        Next
    End Sub
End Module
