''' <summary>
''' Plane geometry on projected points (any unit), used by the contour interpolation and the
''' service area grids, and the great-circle distance between two points in radians.
''' </summary>
Public Class Geometry

    Public Function DistanceBetweenPoints(ByVal a As PointF, ByVal b As PointF) As Double
        Return Math.Sqrt(CDbl(a.X - b.X) ^ 2 + CDbl(a.Y - b.Y) ^ 2)
    End Function

    ''' <summary>Distance from pt to the nearest of pts; ptMin returns that point (Nothing for an empty list).</summary>
    Public Function MinDistanceFromPointToPoints(ByVal pt As PointF, ByVal pts As List(Of PointF), ByRef ptMin As PointF?) As Double
        Dim dblMin As Double = Double.MaxValue
        ptMin = Nothing
        For Each p In pts
            Dim d As Double = DistanceBetweenPoints(pt, p)
            If d < dblMin Then
                dblMin = d
                ptMin = p
            End If
        Next
        Return dblMin
    End Function

    ''' <summary>
    ''' Intersection of line a1-a2 with line b1-b2. blnSegmentA/B limit that line to its segment
    ''' (ends included). Parallel lines never intersect.
    ''' </summary>
    Public Function LinesIntersect(ByVal a1 As PointF, ByVal a2 As PointF, ByVal blnSegmentA As Boolean,
                                   ByVal b1 As PointF, ByVal b2 As PointF, ByVal blnSegmentB As Boolean,
                                   ByRef ptIntersect As PointF) As Boolean
        Dim dax As Double = a2.X - a1.X, day As Double = a2.Y - a1.Y
        Dim dbx As Double = b2.X - b1.X, dby As Double = b2.Y - b1.Y
        Dim den As Double = dax * dby - day * dbx
        If den = 0 Then Return False
        Dim ta As Double = ((b1.X - a1.X) * dby - (b1.Y - a1.Y) * dbx) / den
        Dim tb As Double = ((b1.X - a1.X) * day - (b1.Y - a1.Y) * dax) / den
        If blnSegmentA AndAlso (ta < 0 OrElse ta > 1) Then Return False
        If blnSegmentB AndAlso (tb < 0 OrElse tb > 1) Then Return False
        ptIntersect = New PointF(CSng(a1.X + ta * dax), CSng(a1.Y + ta * day))
        Return True
    End Function

    ''' <summary>
    ''' A point inside the polygon: the middle of the first inside run of the horizontal line
    ''' through the middle of its bounds. Nothing when the polygon has no area there.
    ''' </summary>
    Public Function PointInPolygon(ByVal pts As List(Of PointF)) As PointF?
        If pts Is Nothing OrElse pts.Count < 3 Then Return Nothing
        Dim y As Single = (pts.Min(Function(p) p.Y) + pts.Max(Function(p) p.Y)) / 2
        Dim xs As New List(Of Single)
        For i As Integer = 0 To pts.Count - 1
            Dim a As PointF = pts(i), b As PointF = pts((i + 1) Mod pts.Count)
            If (a.Y <= y AndAlso b.Y > y) OrElse (b.Y <= y AndAlso a.Y > y) Then
                xs.Add(a.X + (y - a.Y) / (b.Y - a.Y) * (b.X - a.X))
            End If
        Next
        If xs.Count < 2 Then Return Nothing
        xs.Sort()
        Return New PointF((xs(0) + xs(1)) / 2, y)
    End Function

    ''' <summary>Great-circle distance in km between two points (longitude, latitude) in radians.</summary>
    Public Function DistanceBetweenPointsOnEarth(ByVal a As PointF, ByVal b As PointF) As Double
        Dim s As Double = Math.Sin((b.Y - a.Y) / 2) ^ 2 + Math.Cos(a.Y) * Math.Cos(b.Y) * Math.Sin((b.X - a.X) / 2) ^ 2
        Return 2 * 6371 * Math.Asin(Math.Min(1, Math.Sqrt(s)))
    End Function

End Class
