Imports System.Collections.Generic
Imports System.Collections

Namespace SourceGridExtended
    ''' <summary>
    ''' Serializable so SourceGridItemColHeader can keep it as a column's SortComparer when a grid
    ''' is snapshotted.
    ''' </summary>
    <Serializable()> Public Class CustomGridItemComparer
        Implements IComparer

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Two Double values compare numerically; a Double cell sorts before a non-Double one; two
        ''' non-Double cells are equal. Any pair that is not two Cells returns -1.
        ''' </summary>
        Public Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare
            If TypeOf x Is SourceGrid.Cells.Cell AndAlso TypeOf y Is SourceGrid.Cells.Cell Then
                Dim a As SourceGrid.Cells.Cell = CType(x, SourceGrid.Cells.Cell)
                Dim b As SourceGrid.Cells.Cell = CType(y, SourceGrid.Cells.Cell)

                If TypeOf a.Value Is Double AndAlso TypeOf b.Value Is Double Then
                    Return CType(a.Value, Double).CompareTo(CType(b.Value, Double))
                ElseIf TypeOf a.Value Is Double Then 'only a is double the greater is a
                    Return -1
                ElseIf TypeOf b.Value Is Double Then 'only b is double the greater is a
                    Return 1
                Else
                    Return 0
                End If
            Else
                Return -1
            End If
        End Function
    End Class
End Namespace
