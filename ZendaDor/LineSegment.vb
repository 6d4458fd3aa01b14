''' <summary>
''' An ordinary list of projected points holding one unbroken run of a drawn line.
''' </summary>
Public Class LineSegment
    Inherits List(Of PointF)

    Public Sub New()
        MyBase.New
    End Sub
End Class
