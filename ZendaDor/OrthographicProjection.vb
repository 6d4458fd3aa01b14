''' <summary>
''' Projects radians orthographically onto a unit disc centred on the origin, as the sphere looks
''' from infinitely far away, and DeProject recovers latitude and longitude from disc points. Points
''' on the far hemisphere, where cos c is below 0, are hidden: Project returns Nothing with the flag
''' cleared, and IsVisible applies the same test. The Origin setter caches the sine and cosine of
''' the origin latitude for Project, so the origin should change only through the property.
''' ConstructLines cuts a polyline only where a point is hidden or well outside the viewport.
''' </summary>
Public Class OrthographicProjection
    Implements CoordinateSystem

    Public Overloads Property Origin As PointF Implements CoordinateSystem.Origin
        Get
            Return New PointF(origLng, origLat)
        End Get
        Set(ByVal value As PointF)
            origLat = value.Y
            origLng = value.X
            sinOrigLat = Math.Sin(origLat)
            cosOrigLat = Math.Cos(origLat)
        End Set
    End Property
    Private origLat As Double
    Private origLng As Double

    Private sinOrigLat As Double
    Private cosOrigLat As Double
    ''' <summary>
    ''' Disc coordinates reach ±10, and DeProject divides this value out before taking Asin.
    ''' </summary>
    Private SCALE_FACTOR As Integer = 10

    Public Sub New(Optional ByVal originLng As Single = 0, Optional ByVal originLat As Single = 0)
        MyBase.New

        ' Make the origin at the prime meridian and prime parallel with the equator
        Origin = New PointF(originLng, originLat)
    End Sub

    Public Function DeProject(pt As PointF) As PointF Implements CoordinateSystem.DeProject
        pt = New PointF(pt.X / SCALE_FACTOR, pt.Y / SCALE_FACTOR)
        Dim r As Double = Math.Sqrt(Math.Pow(pt.X, 2) + Math.Pow(pt.Y, 2))
        ' r above 1 lies outside the disc, and Asin gives NaN. At the exact centre r is 0, and that
        ' point is the origin itself.
        If r = 0 Then
            Return Origin
        End If
        ' On the unit disc r = sin c, so c is the angular distance from the origin; r = 0.5 gives
        ' c = π/6.
        Dim c As Double = Math.Asin(r)
        Dim φ1 As Double = Origin.Y
        Dim λ0 As Double = Origin.X

        Dim φ As Double = Math.Asin(Math.Cos(c) * Math.Sin(φ1) + pt.Y * Math.Sin(c) * Math.Cos(φ1) / r)
        Dim λ As Double = λ0 + Math.Atan2(pt.X * Math.Sin(c), r * Math.Cos(φ1) * Math.Cos(c) - pt.Y * Math.Sin(φ1) * Math.Sin(c))

        If λ < -Math.PI Then
            λ += 2 * Math.PI
        End If
        If λ > Math.PI Then
            λ -= 2 * Math.PI
        End If

        Return New PointF(λ, φ)
    End Function

    Public Function ConstructLines(lst As List(Of PointF), viewPort As RectangleF) As List(Of LineSegment) Implements CoordinateSystem.ConstructLines
        Dim tempView As RectangleF = viewPort
        ' The top edge minus Height gives the bottom. The two Inflate calls make the box nine
        ' times the viewport's width and height.
        tempView.Y = viewPort.Y - viewPort.Height
        tempView.Inflate(tempView.Size)
        tempView.Inflate(tempView.Size)

        Dim resList As New List(Of LineSegment)
        Dim seg As New LineSegment
        ' An empty list throws here, unlike the perspective view, which returns an empty result.
        If lst.Count > 0 Then
            For i As Integer = 0 To lst.Count - 1
                Dim blnIsVisible As Boolean
                Dim ptProject As PointF = Project(lst(i), blnIsVisible)


                If blnIsVisible AndAlso tempView.Contains(ptProject) Then
                    seg.Add(ptProject)
                ElseIf seg.Count > 0 Then
                    resList.Add(seg)
                    seg = New LineSegment
                End If
            Next
            ' The final run is appended even when it is empty or has one point.
            resList.Add(seg)
            Return resList
        Else
            Throw New Exception("Empty array of points specified")
        End If
    End Function


    Public Function Project(pt As PointF, Optional ByRef isVisible As Boolean = True) As PointF Implements CoordinateSystem.Project
        Dim φ As Double = pt.Y 'latitudinal
        Dim λ As Double = pt.X  'longitudinal
        Dim sinP As Double = Math.Sin(φ)
        Dim cosP As Double = Math.Cos(φ)
        Dim cosA As Double = Math.Cos(λ - origLng)
        Dim cosB As Double = cosP * cosA
        ' A point exactly on the rim, where cos c = 0, still counts as visible.
        If sinOrigLat * sinP + cosOrigLat * cosB < 0 Then
            isVisible = False
            Return Nothing
        Else
            ' With origin (0, 0), an equator point at longitude π/6 gives k = 0.5 and l = 0, so it
            ' projects to (5, 0).
            Dim k As Double = cosP * Math.Sin(λ - origLng)
            Dim l As Double = cosOrigLat * sinP - sinOrigLat * cosB
            isVisible = True
            Return New PointF(k * SCALE_FACTOR, l * SCALE_FACTOR)
        End If
    End Function

    Public Function IsVisible(pt As PointF) As Boolean Implements CoordinateSystem.IsVisible
        Dim φ As Double = pt.Y 'latitudinal
        Dim λ As Double = pt.X  'longitudinal
        Dim φ1 As Double = Origin.Y
        Dim λ0 As Double = Origin.X
        Dim cosC As Double = Math.Sin(φ1) * Math.Sin(φ) + Math.Cos(φ1) * Math.Cos(φ) * Math.Cos(λ - λ0)

        Return cosC >= 0
    End Function

    Public ReadOnly Property MaxViewPort As RectangleF Implements CoordinateSystem.MaxViewPort
        Get
            ' The visible hemisphere fills the unit disc, so the square spans ±10 with Y as its
            ' top edge.
            Dim size As Single = 1 * SCALE_FACTOR
            Return New RectangleF(-size, size, size * 2, size * 2)
        End Get
    End Property

End Class
