''' <summary>
''' Maps longitude and latitude in radians to the cylindrical equal-area plane, x = Δλ·cos p and y =
''' sin φ / cos p, scaled by SCALE_FACTOR, and DeProject reverses both steps. The standard parallel
''' p is read on every call, so assigning it takes effect at once. ConstructLines projects a
''' polyline point by point and keeps only points inside an enlarged viewport. It breaks the line
''' where consecutive projected x values jump across the antimeridian. IsVisible accepts every
''' point, so Project always reports the point as visible.
''' </summary>
Public Class CylindicalEqualArea
    Implements CoordinateSystem

    Private Const factor As Double = 2 * Math.PI
    Public Overloads Property Origin As PointF Implements CoordinateSystem.Origin
        Get
            Return New PointF(origLng, origLat)
        End Get
        Set(ByVal value As PointF)
            ' Latitude is stored as 0 whatever value.Y holds, so only the central longitude shifts
            ' the map.
            origLat = 0
            origLng = value.X
        End Set
    End Property
    ''' <summary>
    ''' Standard parallel in radians. With p = 0 both factors are 1, so an equator point 1 radian
    ''' east of the origin projects to (10, 0).
    ''' </summary>
    Public p As Single = 0
    Private origLat As Double
    Private origLng As Double
    Private SCALE_FACTOR As Integer = 10

    Public Sub New(Optional ByVal originLongitude As Single = 0, Optional ByVal parallelLatitude As Single = 0)
        MyBase.New

        ' Make the origin at the prime meridian and prime parallel with the equator
        Origin = New PointF(originLongitude, 0)
        p = parallelLatitude
    End Sub

    Public Function DeProject(pt As PointF) As PointF Implements CoordinateSystem.DeProject
        pt = New PointF(pt.X / SCALE_FACTOR, pt.Y / SCALE_FACTOR)
        Dim λ0 As Double = Origin.X
        Dim λ As Double = (pt.X / Math.Cos(p)) + λ0
        If λ < -Math.PI Then λ += factor
        If λ > Math.PI Then λ -= factor

        ' This inverts y = sin φ / cos p: with p = 0 a screen y of 5 gives Asin(0.5) = π/6. A
        ' screen y beyond ±10/cos p puts the Asin argument outside [−1, 1] and yields NaN.
        Dim φ As Double = Math.Asin(pt.Y * Math.Cos(p))

        Return New PointF(λ, φ)
    End Function

    Public Function IsVisible(pt As PointF) As Boolean Implements CoordinateSystem.IsVisible
        Return True
    End Function

    Public Function Project(pt As PointF, Optional ByRef isBlnVisible As Boolean = True) As PointF Implements CoordinateSystem.Project
        If IsVisible(pt) Then
            Dim λ1 As Double = pt.X
            Dim φ1 As Double = pt.Y
            Dim deltaLng As Double = (λ1 - origLng)
            If deltaLng < -Math.PI Then
                deltaLng += factor
            End If
            If deltaLng > Math.PI Then
                deltaLng -= factor
            End If
            Dim x As Double = deltaLng * Math.Cos(p)
            Dim y As Double = Math.Sin(φ1) / Math.Cos(p)

            ' Center the x coordinate
            If x < -Math.PI Then
                x += factor
            End If
            If x > Math.PI Then
                x -= factor
            End If

            isBlnVisible = True
            Return New PointF(x * SCALE_FACTOR, y * SCALE_FACTOR)
        Else
            isBlnVisible = False
            Return Nothing
        End If
    End Function
    Public Function ConstructLines(lst As List(Of PointF), viewPort As RectangleF) As System.Collections.Generic.List(Of LineSegment) Implements CoordinateSystem.ConstructLines
        Dim tempView As RectangleF = viewPort
        ' Y is the top edge, so Y minus Height is the bottom. Each Inflate then adds the current
        ' size to every side, so a 10×10 view becomes 30×30 and then 90×90 around the same centre.
        tempView.Y = viewPort.Y - viewPort.Height
        tempView.Inflate(tempView.Size)
        tempView.Inflate(tempView.Size)

        Dim resList As New List(Of LineSegment)
        Dim seg As New LineSegment
        If lst.Count > 0 Then
            For i As Integer = 0 To lst.Count - 1
                Dim blnIsVisible As Boolean
                Dim ptProject As PointF = Project(lst(i), blnIsVisible)


                If blnIsVisible AndAlso tempView.Contains(ptProject) Then
                    If seg.Count > 0 Then
                        ' Check if its crossing and edge
                        If Math.Abs(seg(seg.Count - 1).X - ptProject.X) > Math.PI * SCALE_FACTOR Then
                            ' A jump above 10π, half the 20π map width, means the step crosses the
                            ' antimeridian. A run holding only the previous point is dropped and
                            ' restarted from the new point, while a longer run is stored first.
                            If seg.Count = 1 Then
                                seg.Clear()
                                seg.Add(ptProject)
                            Else
                                resList.Add(seg)
                                seg = New LineSegment
                                seg.Add(ptProject)
                            End If
                        Else
                            seg.Add(ptProject)
                        End If
                    Else
                        seg.Add(ptProject)

                    End If
                ElseIf seg.Count > 0 Then
                    If seg.Count > 1 Then
                        resList.Add(seg)
                    End If
                    seg = New LineSegment
                End If
            Next
            If seg.Count > 1 Then
                resList.Add(seg)
            End If
            Return resList
        Else
            Throw New Exception("Empty array of points specified")
        End If


    End Function

    Public ReadOnly Property MaxViewPort As RectangleF Implements CoordinateSystem.MaxViewPort
        Get
            Dim size As Single = Math.PI * SCALE_FACTOR
            ' Y is the top edge, so the box spans x in ±10π and y from 10 down to −10, the full
            ' range of sin φ / cos p when p is 0.
            Return New RectangleF(-size, 1 * SCALE_FACTOR, size * 2, 2 * SCALE_FACTOR)
        End Get
    End Property
    Public Overrides Function ToString() As String
        Return "Lambert"
    End Function

End Class
