' Defines two simple tree items that carry no search. NullOutputItem always shows the fixed "no
' results" text. LabelItem holds a list of strings joined with ", ", typically the text of each
' output expression of a search. CustomNodeSorter sorts LabelItem nodes above result nodes.
Namespace OutputTreeObjects
<Serializable()> Public Class NullOutputItem
    Inherits TreeItem
    Private Const NULLOUTPUTSTRING As String = "no results"

    Public Overrides Function ToString() As String
        Return NULLOUTPUTSTRING
    End Function

    Public Overrides Function Clone() As TreeItem
        Return MyBase.Clone(New NullOutputItem)
    End Function

End Class

''' <summary>
''' Clone passes a new array of the strings to the ParamArray constructor, so the clone gets its own
''' list.
''' </summary>
<Serializable()> Public Class LabelItem
    Inherits TreeItem
    Public Data As New List(Of String)
    Const DELIMITER As String = ", "

    Public Overrides Function Clone() As TreeItem
        Return MyBase.Clone(New LabelItem(Data.ToArray))
    End Function

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Takes the text of each of the search's output expressions, in order, giving one label per
    ''' result column.
    ''' </summary>
    Public Sub New(obj As SQL.Search)
        For Each objSQL In obj.Output
            Data.Add(objSQL.ToString)
        Next
    End Sub

    Public Sub New(ParamArray str As String())
        Data.AddRange(str)
    End Sub

    Public Overrides Function ToString() As String
        Return ToOutput(DELIMITER)
    End Function

    Public Function ToOutput(delimiter As String) As String
        Return Join(Data.ToArray, delimiter)
    End Function
End Class

End Namespace
