''' <summary>
''' A list used as a bounded stack: Push appends at the end, and Pop and Peek work on the last item,
''' returning Nothing (the default of T) when the list is empty.
''' </summary>
<Serializable()> _
Public Class LimitedStack(Of T)
    Inherits List(Of T)
    Private _MaxCapacity As Int32
    Public Sub New()
        MaxCapacity = 10
    End Sub
    Public Property MaxCapacity() As Integer
        Get
            Return Me._MaxCapacity
        End Get
        Set(value As Integer)
            Me._MaxCapacity = value
        End Set
    End Property
    Public Sub Push(ByVal obj As T)
        Me.AddItem(obj)
    End Sub
    Public Function Pop() As T
        If Me.Count = 0 Then Return Nothing
        Dim obj As T = Me.Last()
        Me.RemoveAt(Me.Count - 1)
        Return obj
    End Function
    Public Function Peek() As T
        If Me.Count = 0 Then Return Nothing
        Return Me.Last()
    End Function
    Private Sub AddItem(ByVal obj As T)
        MyBase.Add(obj)
        ' Drops the oldest items from the front; for example, capacity 10 with 11 items removes
        ' index 0. Only Push reaches this trim, not the inherited Add.
        If Me.Count > Me.MaxCapacity Then Me.RemoveRange(0, Me.Count - Me.MaxCapacity)
    End Sub
End Class
