' Base class for tree items produced by a search. It holds the search, start and end times, a
' column sort map and a thread key. Clear resets all of these and drops child items. Clone copies
' everything except threadKey.
Namespace OutputTreeObjects
<Serializable()>
Public Class SearchResult
    Inherits TreeItem
    Public Search As SQL.Search
    ''' <summary>
    ''' Not serialized, so after deserialization threadKey is Nothing rather than the value it had.
    ''' </summary>
    <NonSerialized()> Public threadKey As String
    Public startTime As Date
    Public endTime As Date
    Public dictSort As Dictionary(Of Integer, SortOrder)


    Sub Clear()
        Search = Nothing
        ' Assigning Nothing to a Date sets it to the default value (Date.MinValue), not to a null.
        startTime = Nothing
        threadKey = ""
        endTime = Nothing
        dictSort = Nothing
        Children.Clear()
    End Sub

    ''' <summary>
    ''' The sort map is copied into a new dictionary so the clone's sort can change independently.
    ''' </summary>
    Public Overrides Function Clone() As TreeItem
        Dim objClone As New SearchResult
        If Not Search Is Nothing Then objClone.Search = Search.Clone
        objClone.startTime = startTime
        objClone.endTime = endTime
        If Not dictSort Is Nothing Then
            objClone.dictSort = New Dictionary(Of Integer, SortOrder)
            For Each objSort In dictSort
                objClone.dictSort.Add(objSort.Key, objSort.Value)
            Next
        End If

        Return MyBase.Clone(objClone)
    End Function

End Class
End Namespace
