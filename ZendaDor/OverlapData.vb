''' <summary>
''' A pair of diagrams of the frequency plotter whose overlaps are shown. Two pairs are equal when
''' they hold the same two diagrams in either order, so a menu click finds a stored pair again.
''' </summary>
<Serializable()> Public Class OverlapData
    Public A As ctrlFreqPlot.Diagram
    Public B As ctrlFreqPlot.Diagram

    Public Sub New(ByVal objA As ctrlFreqPlot.Diagram, ByVal objB As ctrlFreqPlot.Diagram)
        A = objA
        B = objB
    End Sub

    ''' <summary>Swaps A and B.</summary>
    Public Sub Switch()
        Dim tmp = A
        A = B
        B = tmp
    End Sub

    Public Overrides Function Equals(obj As Object) As Boolean
        Dim o = TryCast(obj, OverlapData)
        If o Is Nothing Then Return False
        Return (o.A Is A AndAlso o.B Is B) OrElse (o.A Is B AndAlso o.B Is A)
    End Function

    Public Overrides Function GetHashCode() As Integer
        Return If(A Is Nothing, 0, A.GetHashCode) Xor If(B Is Nothing, 0, B.GetHashCode)
    End Function
End Class
