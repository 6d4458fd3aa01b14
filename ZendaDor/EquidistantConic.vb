''' <summary>
''' Projects radians onto an equidistant conic with standard parallels p1 and p2, all scaled by
''' SCALE_FACTOR. Each parallel becomes a circle of radius ρ = G − φ about the cone's apex, and
''' longitude becomes the angle θ = n·Δλ around it. Project and DeProject rebuild n and G from p1
''' and p2 on every call, so changing those public fields takes effect at once. ConstructLines keeps
''' points inside an enlarged viewport and finds antimeridian crossings with IsWrap, which compares
''' the unprojected longitudes. IsVisible accepts every point.
''' </summary>
Public Class EquidistantConic
    Implements CoordinateSystem

    Private Const factor As Double = 2 * Math.PI
    Public Overloads Property Origin As PointF Implements CoordinateSystem.Origin
        Get
            Return New PointF(origLng, origLat)
        End Get
        Set(ByVal value As PointF)
            ' Only X is kept and latitude is stored as 0, so φ0 is always 0 and the latitude
            ' passed to the constructor is discarded.
            origLat = 0
            origLng = value.X
        End Set
    End Property
    ''' <summary>
    ''' The defaults are 20° and 60° in radians, about 0.349 and 1.047, held as Single.
    ''' </summary>
    Public p1 As Single = 2 * Math.PI / 360 * 20 '20°
    Public p2 As Single = 2 * Math.PI / 360 * 60 '60°
    Private origLat As Double
    Private origLng As Double
    Private SCALE_FACTOR As Integer = 10


#Region "Methods"
    Public Sub New(Optional ByVal originLongitude As Single = 0, Optional ByVal originLatitude As Single = 0, Optional ByVal parellelLat1 As Single = 2 * Math.PI / 360 * 20, Optional ByVal parellelLat2 As Single = 2 * Math.PI / 360 * 60)
        MyBase.New

        ' Make the origin at the prime meridian and prime parallel with the equator
        Origin = New PointF(originLongitude, originLatitude)
        p1 = parellelLat1
        p2 = parellelLat2
    End Sub
    Public Function DeProject(pt As System.Drawing.PointF) As System.Drawing.PointF Implements CoordinateSystem.DeProject
        pt = New PointF(pt.X / SCALE_FACTOR, pt.Y / SCALE_FACTOR)
        Dim p_1 As Double = p1 'This chunk 
        Dim p_2 As Double = p2 'of code aint been tested
        Dim φ0 As Double = Origin.Y
        Dim λ0 As Double = Origin.X
        Dim n As Double = (Math.Cos(p_1) - Math.Cos(p_2)) / (p_2 - p_1)
        Dim G As Double = (Math.Cos(p_1) / n) + p_1
        Dim ρ0 As Double = G - φ0
        ' ρ is the distance from the apex, which sits at (0, ρ0) in unscaled coordinates. Its sign
        ' follows n, so that φ = G − ρ reverses ρ = G − φ.
        Dim ρ As Double = Math.Pow(Math.Pow(pt.X, 2) + Math.Pow(ρ0 - pt.Y, 2), 0.5)
        If n < 0 Then ρ *= -1
        Dim θ As Double = Math.Atan(pt.X / (ρ0 - pt.Y))
        Dim φ As Double = G - ρ
        Dim λ As Double = λ0 + (θ / n)
        If λ < -Math.PI Then λ += factor
        If λ > Math.PI Then λ -= factor
        Return New PointF(λ, φ)
    End Function

    Public Function IsVisible(pt As PointF) As Boolean Implements CoordinateSystem.IsVisible
        Return True
    End Function
    Public Function Project(pt As System.Drawing.PointF, Optional ByRef blnIsVisible As Boolean = True) As PointF Implements CoordinateSystem.Project
        If IsVisible(pt) Then
            Dim φ1 As Double = pt.Y
            Dim λ1 As Double = pt.X
            Dim p_1 As Double = p1
            Dim p_2 As Double = p2
            Dim φ0 As Double = origLat
            Dim λ0 As Double = origLng
            Dim deltaLng As Double = λ1 - λ0
            If deltaLng < -Math.PI Then
                deltaLng += factor
            End If
            If deltaLng > Math.PI Then
                deltaLng -= factor
            End If
            ' With 20° and 60°, n = (0.9397 − 0.5) / 0.6981 ≈ 0.6298 and G = 0.9397 / 0.6298 +
            ' 0.3491 ≈ 1.8411. Equal p1 and p2 give a zero denominator.
            Dim n As Double = (Math.Cos(p_1) - Math.Cos(p_2)) / (p_2 - p_1)
            Dim G As Double = (Math.Cos(p_1) / n) + p_1
            ' With φ0 = 0, ρ0 = G ≈ 1.8411, so the origin maps to (0, 0): θ = 0 and ρ = ρ0 give x
            ' = 0 and y = ρ0 − ρ = 0. A point 1 radian east of the origin sits at θ ≈ 0.63.
            Dim ρ0 As Double = G - φ0
            Dim θ As Double = n * deltaLng
            Dim ρ As Double = G - φ1
            Dim x As Double = ρ * Math.Sin(θ)
            Dim y As Double = ρ0 - ρ * Math.Cos(θ)
            blnIsVisible = True
            Return New PointF(x * SCALE_FACTOR, y * SCALE_FACTOR)
        End If
        blnIsVisible = False
        Return Nothing
    End Function


    Public Function ConstructLines(lst As List(Of PointF), viewPort As RectangleF) As System.Collections.Generic.List(Of ZendaDor.LineSegment) Implements CoordinateSystem.ConstructLines
        Dim tempView As RectangleF = viewPort
        tempView.Y = viewPort.Y - viewPort.Height
        tempView.Inflate(tempView.Size)
        tempView.Inflate(tempView.Size)

        Dim resList As New List(Of LineSegment)
        Dim seg As New LineSegment
        If lst.Count > 0 Then
            For i As Integer = 0 To lst.Count - 1
                Dim isVisible As Boolean
                Dim ptProject As PointF = Project(lst(i), isVisible)


                If isVisible AndAlso tempView.Contains(ptProject) Then
                    ' seg holds points only when the previous iteration added one, so here i is at
                    ' least 1 and lst(i − 1) is always the last point already in the run.
                    If seg.Count > 0 Then
                        ' Check if its crossing and edge
                        If IsWrap(lst(i - 1), lst(i)) Then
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
            ' Y is the top edge, so x spans about ±40.84 and y runs from 11π ≈ 34.56 down to −5π ≈
            ' −15.71.
            Return New RectangleF(-size * 1.3, 1.1 * size, 2 * size * 1.3, 1.6 * size)
        End Get
    End Property

    ''' <summary>
    ''' Returns True when two raw longitudes, each taken relative to the central meridian and folded
    ''' into [−π, π], are more than π apart. With origin 0, 3.0 and −3.0 differ by 6 and count as a
    ''' wrap, while 0.5 and −0.5 differ by 1 and do not.
    ''' </summary>
    Private Function IsWrap(pt1 As PointF, pt2 As PointF) As Boolean

        ' Mod on doubles keeps the dividend's sign, so the remainder lies in (−2π, 2π), and a
        ' single add or subtract of 2π centres it.
        Dim x1 As Single = (pt1.X - origLng) Mod factor
        ' Center the x coordinate
        If x1 < -Math.PI Then
            x1 += CSng(factor)
        ElseIf x1 > Math.PI Then
            x1 -= CSng(factor)
        End If

        Dim x2 As Single = (pt2.X - origLng) Mod factor
        ' Center the x coordinate
        If x2 < -Math.PI Then
            x2 += CSng(factor)
        ElseIf x2 > Math.PI Then
            x2 -= CSng(factor)
        End If

        ' Now check
        If Math.Abs(x1 - x2) > Math.PI Then
            Return True
        Else
            Return False
        End If
    End Function
#End Region
End Class
