''' <summary>
''' Maps radians to an equirectangular plane in which y is the latitude offset and x is the
''' longitude offset times the cosine of the standard parallel p, both scaled by SCALE_FACTOR.
''' DeProject divides the scale out and reverses the two steps. The origin latitude is always 0,
''' because the Origin setter keeps only X. ConstructLines turns a polyline into segments, dropping
''' points outside an enlarged viewport and splitting where projected x jumps across the map edge.
''' IsVisible accepts every point.
''' </summary>
Public Class EquidistanstCylindrical
    Implements CoordinateSystem

    Private Const factor As Double = 2 * Math.PI ' 2*pi
    Public Overloads Property Origin As PointF Implements CoordinateSystem.Origin
        Get
            Return New PointF(origLng, origLat)
        End Get
        Set(ByVal value As PointF)
            origLat = 0
            origLng = value.X
        End Set
    End Property
    Public p As Single = 0
    ''' <summary>
    ''' Field initializers run before the constructor body, so this first holds Cos(0) = 1, and the
    ''' constructor recomputes it after setting p. Project uses only this cached value while
    ''' DeProject calls Math.Cos(p), so any later change to p needs cosP updated to keep the two
    ''' methods inverse.
    ''' </summary>
    Private cosP As Double = Math.Cos(p)
    Private origLat As Double
    Private origLng As Double
    Private SCALE_FACTOR As Integer = 10

    Public Sub New(Optional ByVal originLongitude As Single = 0, Optional ByVal parallelLatitude As Single = 0)
        MyBase.New

        p = parallelLatitude
        cosP = Math.Cos(p)

        ' Make the origin at the prime meridian and prime parallel with the equator
        Origin = New PointF(originLongitude, 0)
    End Sub

    Public Function DeProject(pt As PointF) As PointF Implements CoordinateSystem.DeProject
        pt = New PointF(pt.X / SCALE_FACTOR, pt.Y / SCALE_FACTOR)
        Dim φ1 As Double = p
        Dim λ0 As Double = Origin.X
        ' Origin.Y is always 0, so φ is the unscaled screen y: a screen y of 7.854 gives π/4.
        Dim φ As Double = CDbl(Origin.Y) + pt.Y
        Dim λ As Double = λ0 + pt.X / Math.Cos(φ1)
        If λ < -Math.PI Then λ += factor
        If λ > Math.PI Then λ -= factor
        If φ < -Math.PI Then φ += factor
        If φ > Math.PI Then φ -= factor
        Return New PointF(λ, φ)
    End Function


    Public Function Project(pt As PointF, Optional ByRef blnIsVisible As Boolean = True) As PointF Implements CoordinateSystem.Project
        If IsVisible(pt) Then
            Dim φ2 As Double = pt.Y ' latitudinal
            Dim λ2 As Double = pt.X  ' longitudinal
            blnIsVisible = True


            Dim deltaLng As Double = λ2 - origLng
            If deltaLng < -Math.PI Then
                deltaLng += factor
            End If
            If deltaLng > Math.PI Then
                deltaLng -= factor
            End If

            Dim deltaLat As Double = φ2 - origLat
            If deltaLat < -Math.PI Then
                deltaLat += factor
            End If
            If deltaLat > Math.PI Then
                deltaLat -= factor
            End If

            ' With p = 0, cosP is 1, so longitude π/2 and latitude π/4 with origin 0 project to
            ' (15.708, 7.854).
            Dim x As Double = deltaLng * cosP
            Dim y As Double = deltaLat

            ' Center the x coordinate
            If x < -Math.PI Then
                x += factor
            End If
            If x > Math.PI Then
                x -= factor
            End If


            Return New PointF(x * SCALE_FACTOR, y * SCALE_FACTOR)
        Else
            blnIsVisible = False
            Return Nothing
        End If
    End Function

    Public Function ConstructLines(lst As List(Of PointF), viewPort As RectangleF) As List(Of LineSegment) Implements CoordinateSystem.ConstructLines
        Dim tempView As RectangleF = viewPort
        ' The top edge minus Height gives the bottom. The two Inflate calls then make the test box
        ' nine times the viewport's width and height around its centre.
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
                            ' Projected x values more than 10π apart straddle the antimeridian, so
                            ' the two points are not joined. A one-point run is replaced by the
                            ' new point, and a longer one is stored before a fresh run starts.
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
                    ' A hidden or out-of-view point closes the run, and runs of one point are
                    ' discarded.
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
            ' Y is the top edge, so the box covers x in ±10π and y in ±5π, the projected range of
            ' latitudes ±π/2.
            Return New RectangleF(-size, size / 2, size * 2, size)
        End Get
    End Property
    Public Overrides Function ToString() As String
        Return "Plate Carree"
    End Function


End Class
