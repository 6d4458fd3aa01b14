''' <summary>
''' Contract for a map projection: forward projection reporting visibility by reference, inverse
''' projection, and viewport line building.
''' </summary>
Public Interface CoordinateSystem
    Property Origin As PointF

    Function Project(pt As PointF, Optional ByRef blnIsVisible As Boolean = True) As PointF

    Function ConstructLines(lst As List(Of PointF), viewPort As RectangleF) As List(Of LineSegment)

    Function DeProject(pt As PointF) As PointF

    Function IsVisible(pt As PointF) As Boolean

    ReadOnly Property MaxViewPort As RectangleF
End Interface
