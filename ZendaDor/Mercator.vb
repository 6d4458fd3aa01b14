''' <summary>
''' Converts radians to Mercator coordinates, with x the longitude offset from the central meridian
''' and y = ln tan(π/4 + φ/2), both times SCALE_FACTOR. DeProject inverts y with 2(atan eʸ − π/4).
''' ConstructLines projects a polyline, keeps points inside an enlarged viewport and breaks the line
''' where consecutive x values jump across the antimeridian. IsVisible accepts every point, so
''' Project always sets its flag.
''' </summary>
Public Class Mercator
    Implements CoordinateSystem

    Private Const factor As Double = 2 * Math.PI

    Public Overloads Property Origin As PointF Implements CoordinateSystem.Origin
        Get
            Return New PointF(origLng, origLat)
        End Get
        Set(ByVal value As PointF)
            ' Latitude is always stored as 0, so only the central longitude moves the map.
            origLat = 0
            origLng = value.X
        End Set
    End Property
    Private origLat As Double
    Private origLng As Double
    Private SCALE_FACTOR As Integer = 10


    Public Sub New(Optional ByVal originLongitude As Single = 0)
        MyBase.New
        Origin = New PointF(originLongitude, 0)
    End Sub

    Public Function DeProject(pt As PointF) As PointF Implements CoordinateSystem.DeProject
        pt = New PointF(pt.X / SCALE_FACTOR, pt.Y / SCALE_FACTOR)
        Dim λ0 As Double = Origin.X
        ' A screen y of 8.814 gives e^0.8814 ≈ 2.4142 and atan ≈ 3π/8, so φ = 2(3π/8 − π/4) = π/4.
        Dim φ1 As Double = 2 * (Math.Atan(Math.Exp(pt.Y)) - (Math.PI / 4))

        Dim λ As Double = λ0 + pt.X
        If λ < -Math.PI Then λ += factor
        If λ > Math.PI Then λ -= factor

        Return New PointF(λ, φ1)
    End Function

    Public Function Project(pt As PointF, Optional ByRef blnIsVisible As Boolean = True) As PointF Implements CoordinateSystem.Project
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


            Dim x As Double = deltaLng
            ' At φ = π/4, tan(3π/8) ≈ 2.4142 and its log is about 0.8814, so y is 8.814 after
            ' scaling. y grows without bound toward the poles.
            Dim y As Double = Math.Log(Math.Tan(Math.PI / 4 + φ1 / 2))


            ' Center the x coordinate
            If x < -Math.PI Then
                x += factor
            End If
            If x > Math.PI Then
                x -= factor
            End If

            blnIsVisible = True
            Return New PointF(x * SCALE_FACTOR, y * SCALE_FACTOR)
        Else
            blnIsVisible = False
            Return Nothing
        End If
    End Function

    Public Function ConstructLines(lst As List(Of PointF), viewPort As RectangleF) As List(Of LineSegment) Implements CoordinateSystem.ConstructLines
        Dim tempView As RectangleF = viewPort
        ' Y is the top edge. After the two Inflate calls, a 20×20 viewport is tested as a 180×180
        ' box around the same centre.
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
                            ' x values more than 10π apart, half the 20π map width, mark a
                            ' crossing. A one-point run is replaced by the new point, and a longer
                            ' run is stored first.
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
                    ' Runs of fewer than two points are never stored, here or after the loop.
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


    Public Function IsVisible(pt As PointF) As Boolean Implements CoordinateSystem.IsVisible
        Return True
    End Function

    Public ReadOnly Property MaxViewPort As RectangleF Implements CoordinateSystem.MaxViewPort
        Get
            Dim size As Single = Math.PI * SCALE_FACTOR
            ' Y is the top edge, giving y in ±10π. Since ln tan(π/4 + φ/2) = π at φ ≈ 1.4843
            ' radians (85.05°), higher latitudes lie outside the full view.
            Return New RectangleF(-size, size, size * 2, size * 2)
        End Get
    End Property


    Public Overrides Function ToString() As String
        Return "Mercator"
    End Function

End Class
