' Projects radians onto a vertical perspective of the sphere, seen from P sphere radii from its
' centre above the origin, and DeProject inverts that view. A point at angular distance c from the
' origin is behind the horizon when cos c is below 1/P. Project and IsVisible apply the same test,
' and for such points Project returns Nothing with the flag cleared. The Origin setter caches the
' sine and cosine of the origin latitude for the other methods, so the origin must change only
' through the property. ConstructLines cuts a polyline wherever a point is hidden or far outside
' the viewport, with no antimeridian check.
Imports System.Drawing.Drawing2D

Public Class GeneralPerspective
    Implements CoordinateSystem

    Private Const Re As Single = 6370
    Private Const Height As Single = 42167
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
    ''' 6.6196 is close to Height / Re (42167 / 6370). It puts the horizon where cos c = 1/P ≈
    ''' 0.151, about 81.3° from the origin.
    ''' </summary>
    Private P As Double = 6.619623184204102 'Tangental Point Satellite Perspective
    ''' <summary>
    ''' Unit-sphere coordinates are multiplied by 100, and DeProject divides by the same value
    ''' first.
    ''' </summary>
    Private SCALE_FACTOR As Single = 100

    Public Sub New(Optional ByVal originLng As Single = 0, Optional ByVal originLat As Single = 0)
        MyBase.New

        ' Make the origin at the prime meridian and prime parallel with the equator
        Origin = New PointF(originLng, originLat)
    End Sub

    Public Function DeProject(pt As PointF) As PointF Implements CoordinateSystem.DeProject
        pt = New PointF(pt.X / SCALE_FACTOR, pt.Y / SCALE_FACTOR)
        Dim r As Double = Math.Sqrt(Math.Pow(pt.X, 2) + Math.Pow(pt.Y, 2))
        If r = 0 Then
            Return Origin
        End If
        ' The inner square root turns negative past the horizon radius sqrt((P−1)/(P+1)), so
        ' points outside the disc give NaN. r = 0 is the centre and maps to the origin.
        Dim c As Double = Math.Asin((P - Math.Pow(1 - (((Math.Pow(r, 2) * (P + 1)) / (P - 1))), 0.5)) / (((P - 1) / r) + (r / (P - 1))))
        Dim φ As Double = Math.Asin(Math.Cos(c) * Math.Sin(origLat) + pt.Y * Math.Sin(c) * Math.Cos(origLat) / r)
        Dim λ As Double = origLng + Math.Atan2(pt.X * Math.Sin(c), r * cosOrigLat * Math.Cos(c) - pt.Y * sinOrigLat * Math.Sin(c))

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
        ' Y is the top edge, so subtracting Height gives the bottom. The two Inflate calls make
        ' the box nine times as wide and tall.
        tempView.Y = viewPort.Y - viewPort.Height
        tempView.Inflate(tempView.Size)
        tempView.Inflate(tempView.Size)

        Dim resList As New List(Of LineSegment)
        Dim seg As New LineSegment
        ' A null or empty list gives an empty result instead of an exception.
        If lst IsNot Nothing AndAlso lst.Count > 0 Then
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
            ' The run still open at the end is appended whatever its length, so the result can end
            ' with an empty or one-point segment.
            resList.Add(seg)
        End If

        Return resList


    End Function


    Public Function Project(pt As PointF, Optional ByRef isVisible As Boolean = True) As PointF Implements CoordinateSystem.Project
        Dim φ As Double = pt.Y 'latitudinal
        Dim λ As Double = pt.X  'longitudinal
        Dim sinP As Double = Math.Sin(φ)
        Dim cosP As Double = Math.Cos(φ)
        Dim cosA As Double = Math.Cos(λ - origLng)
        Dim cosB As Double = cosP * cosA
        Dim cosc As Double = sinOrigLat * sinP + cosOrigLat * cosB
        If cosc < (1 / P) Then
            isVisible = False
            Return Nothing
        Else
            ' At the origin cos c = 1 and k = 1, so the origin maps to (0, 0). At the horizon k =
            ' P/(P + 1) ≈ 0.869.
            Dim k As Double = (P - 1) / (P - cosc)
            Dim x As Double = k * cosP * Math.Sin(λ - origLng)
            Dim y As Double = k * (cosOrigLat * sinP - sinOrigLat * cosB)
            isVisible = True
            Return New PointF(x * SCALE_FACTOR, y * SCALE_FACTOR)
        End If
    End Function

    Public Function IsVisible(pt As PointF) As Boolean Implements CoordinateSystem.IsVisible
        Dim φ As Double = pt.Y 'latitudinal
        Dim λ As Double = pt.X  'longitudinal
        Dim sinP As Double = Math.Sin(φ)
        Dim cosP As Double = Math.Cos(φ)
        Dim cosA As Double = Math.Cos(λ - origLng)
        Return (sinOrigLat * sinP + cosOrigLat * cosP * cosA >= (1 / P))
    End Function

    Public ReadOnly Property MaxViewPort As RectangleF Implements CoordinateSystem.MaxViewPort
        Get
            ' The horizon radius is √(5.6196 / 7.6196) ≈ 0.8588, so the square spans ±85.88 with Y
            ' as its top edge.
            Dim size As Single = CSng(Math.Pow((P - 1) / (P + 1), 0.5)) * SCALE_FACTOR
            Return New RectangleF(-size, size, size * 2, size * 2)
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return "Satellite View"
    End Function
End Class
