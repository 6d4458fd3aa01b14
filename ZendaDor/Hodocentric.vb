''' <summary>
''' Maps geographic longitude and latitude in radians to and from the view seen by a geostationary
''' satellite at longitude Origin.X, on a sphere of EarthRadius with the satellite GSORadius from
''' the centre. Project turns a point into two view angles scaled by SCALE_FACTOR and reports
''' whether the point lies beyond the horizon. DeProject reverses this by intersecting a view ray
''' with the earth to recover longitude and latitude. ConstructLines and the elevation, off-axis and
''' ellipse functions build on Project, while ElevationContour repeats the DeProject intersection
''' for a circle of view angles. One OffAxisAngle overload temporarily replaces EarthRadius with
''' GSORadius, so the radii are shared state that calls rely on.
''' </summary>
Public Class Hodocentric
    Implements CoordinateSystem

    Public EarthRadius As Single       'km - Radius of the earth
    Public GSORadius As Single         'km
    ''' <summary>
    ''' Projected coordinates are view angles in radians multiplied by this factor (10); DeProject,
    ''' OffAxisAngle and MaxViewPort divide it out or multiply it back in.
    ''' </summary>
    Private SCALE_FACTOR As Single
    Private _Origin As PointF

    Public Property Origin As PointF Implements CoordinateSystem.Origin
        Get
            Return (_Origin)
        End Get
        Set(value As PointF)
            ' Only the longitude is kept, and Y is forced to 0, so the satellite always sits over
            ' the equator and every calculation that reads Origin uses latitude 0.
            _Origin.X = value.X 'horizontal origin is defined by longitude
            _Origin.Y = 0 'not used (vertical origin axis is defined by drawing of X-axis once vertical origin per calculation)
        End Set
    End Property

    Public Sub New(Optional originLng As Single = 0)
        EarthRadius = 6370
        GSORadius = 42166
        SCALE_FACTOR = 10
        Origin = New PointF(originLng, 0)
    End Sub

    Public Function ConstructLines(lst As List(Of PointF), viewPort As RectangleF) As List(Of LineSegment) Implements CoordinateSystem.ConstructLines
        Dim vp As RectangleF = viewPort
        ' The incoming Y is treated as the top edge with Y increasing upward, so subtracting
        ' Height moves it to the lowest edge, which RectangleF.Contains expects; MaxViewPort (-s,
        ' s, 2s, 2s) becomes (-s, -s, 2s, 2s).
        vp.Y = viewPort.Y - viewPort.Height
        ' Each Inflate grows every side by the current width and height, so the two calls make the
        ' box 3 and then 9 times as wide and high around the same centre.
        vp.Inflate(vp.Size) 'extend bounds to reduce erratic line drawing
        vp.Inflate(vp.Size)
        Dim arr As New List(Of LineSegment)
        Dim sequence As New LineSegment
        Dim blnIsVisible As Boolean

        If lst IsNot Nothing AndAlso lst.Count > 0 Then
            For i As Integer = 0 To lst.Count - 1
                ' Consecutive points that are visible and inside the enlarged box form one
                ' LineSegment; any point that fails closes the current run and is not added to any
                ' run.
                Dim pt As PointF = Project(lst(i), blnIsVisible)
                If blnIsVisible AndAlso vp.Contains(pt) Then
                    sequence.Add(pt)
                ElseIf sequence.Count > 0 Then
                    arr.Add(sequence)
                    sequence = New LineSegment
                End If
            Next
            ' The last run is appended even when it holds no points, so the list can end with an
            ' empty segment; a null or empty input gives an empty list.
            arr.Add(sequence)
        End If

        Return arr
    End Function

    Public Function DeProject(pt As PointF) As PointF Implements CoordinateSystem.DeProject

        ' Dividing by SCALE_FACTOR turns projected units back into the horizontal view angle X and
        ' the vertical view angle Y seen from the satellite.
        Dim Pts As PointF = New PointF(pt.X / SCALE_FACTOR, pt.Y / SCALE_FACTOR)
        Dim CosLng As Double = Math.Cos(Pts.X)
        Dim CosLat As Double = Math.Cos(Pts.Y)

        Dim b2 As Double = Math.Pow(GSORadius, 2)
        Dim minA2 As Double = Math.Pow(EarthRadius, 2)
        Dim beta As Double = GSORadius * CosLng * CosLat
        Dim alpha As Double = b2 * Math.Pow(CosLng, 2) * Math.Pow(CosLat, 2)
        Dim Denominator As Double = b2 - minA2
        ' Solves the ray–sphere quadratic for the distance along the view direction; subtracting
        ' the root picks the nearer intersection. If the ray misses the earth, alpha - Denominator
        ' is negative and the result is NaN.
        Dim R_Objet As Double = beta - Math.Sqrt(alpha - Denominator)

        ' Z is the height above the equatorial plane and Rxy the distance from the polar axis, so
        ' Lat follows from their ratio.
        Dim Z As Double = R_Objet * Math.Sin(Pts.Y)
        Dim Rxy As Double = Math.Sqrt(minA2 - Math.Pow(Z, 2))
        Dim Lat As Double = Math.Atan2(Z, Rxy)

        '''''''''Gamma'''''''''''
        Dim Gamma As Double = Math.Asin(R_Objet * CosLat * Math.Sin(Pts.X) / Rxy)

        ' Adding Origin.X turns the longitude relative to the satellite into an absolute one, and
        ' the two checks below wrap it into -π..π; for example, 3.3 becomes about -2.98.
        Gamma += Origin.X

        If Gamma < -Math.PI Then
            Gamma += 2 * Math.PI
        End If
        If Gamma > Math.PI Then
            Gamma -= 2 * Math.PI
        End If

        Return New PointF(CSng(Gamma), CSng(Lat))

    End Function

    Public Function IsVisible(pt As PointF) As Boolean Implements CoordinateSystem.IsVisible
        Dim lngDiff As Double = pt.X - Origin.X
        ' d is the great-circle angle from the point to the sub-satellite point, and e is the
        ' nadir angle at the satellite in the triangle formed by earth centre, satellite and
        ' point.
        Dim d As Double = Math.Acos(Math.Cos(pt.Y) * Math.Cos(lngDiff))
        Dim e As Double = Math.Atan2(Math.Sin(d), (GSORadius / EarthRadius - Math.Cos(d)))
        Dim r As Double

        ' When e is 0 the point lies directly below the satellite and the sine rule would divide
        ' by zero, so the range is the altitude GSORadius - EarthRadius, which is 35796 km.
        If e = 0 Then
            r = GSORadius - EarthRadius
        Else
            r = (EarthRadius * Math.Sin(d) / Math.Sin(e))
        End If

        ' MaxR is the distance from the satellite to the horizon tangent point, so any range at or
        ' beyond it is on the far side; Project applies the same test.
        Dim MaxR As Double = Math.Sqrt(GSORadius ^ 2 - EarthRadius ^ 2)
        Return (r < MaxR)
    End Function

    Public ReadOnly Property MaxViewPort As RectangleF Implements CoordinateSystem.MaxViewPort
        Get
            ' EOEValue is the half-angle of the earth's disc seen from the satellite,
            ' asin(6370/42166) ≈ 0.1517 rad, so s ≈ 1.517 and the box's top-left corner is (-s, s)
            ' in Y-up form.
            Dim s As Single = EOEValue() * SCALE_FACTOR
            Return New RectangleF(New PointF(-s, s), New SizeF(2 * s, 2 * s))
        End Get
    End Property

    Public Function EOEValue() As Single
        Return CSng(Math.Asin(EarthRadius / GSORadius))
    End Function

    ''' <summary>
    ''' For a point beyond the horizon this returns Nothing, which is the default PointF (0, 0), so
    ''' callers must check blnIsVisible rather than the returned point.
    ''' </summary>
    Public Function Project(pt As PointF, Optional ByRef blnIsVisible As Boolean = True) As PointF Implements CoordinateSystem.Project
        Dim lngDiff As Double = pt.X - Origin.X
        Dim d As Double = Math.Acos(Math.Cos(pt.Y) * Math.Cos(lngDiff))
        Dim sinD As Double = Math.Sin(d)
        Dim e As Double = Math.Atan2(sinD, (GSORadius / EarthRadius - Math.Cos(d)))
        Dim sinE As Double = Math.Sin(e)
        Dim r As Double
        If e = 0 Then
            r = GSORadius - EarthRadius
        Else
            r = (EarthRadius * sinD / sinE)
        End If

        Dim MaxR As Double = Math.Sqrt(GSORadius ^ 2 - EarthRadius ^ 2)

        If r >= MaxR Then
            blnIsVisible = False
            Return Nothing
        Else
            ' ALPHA is the azimuth around the nadir direction; splitting e by it gives the
            ' vertical angle y and the horizontal angle x. The sub-satellite point gives ALPHA 0
            ' and e 0, and so projects to (0, 0).
            Dim ALPHA As Double = Math.Atan2(Math.Sin(lngDiff), Math.Tan(pt.Y))
            Dim y As Double = Math.Asin(Math.Cos(ALPHA) * sinE)
            Dim x As Double = Math.Atan((Math.Sin(ALPHA)) * Math.Tan(e))
            blnIsVisible = True
            Return New PointF(CSng(x * SCALE_FACTOR), CSng(y * SCALE_FACTOR))
        End If
    End Function

    ''' <summary>
    ''' Repeats Project's formulas without the horizon test, so coordinates come back even for
    ''' points the satellite cannot see.
    ''' </summary>
    Public Function ProjectIgnoreVisibility(pt As PointF) As PointF
        Dim lngDiff As Double = pt.X - Origin.X
        Dim d As Double = Math.Acos(Math.Cos(pt.Y) * Math.Cos(lngDiff))
        Dim e As Double = Math.Atan2(Math.Sin(d), (GSORadius / EarthRadius - Math.Cos(d)))
        Dim sinE As Double = Math.Sin(e)
        Dim ALPHA As Double = Math.Atan2(Math.Sin(lngDiff), Math.Tan(pt.Y))
        Dim y As Double = Math.Asin(Math.Cos(ALPHA) * sinE)
        Dim x As Double = Math.Atan((Math.Sin(ALPHA)) * Math.Tan(e))

        Return New PointF(CSng(x * SCALE_FACTOR), CSng(y * SCALE_FACTOR))
    End Function

    Public Function ElevationContour(elev As Single, Optional resolution As Integer = 300) As List(Of PointF)
        ' By the sine rule in the triangle formed by centre, satellite and ground point, elevation
        ' elev puts 90°+elev at the ground point, so the nadir angle is asin(cos(elev)·R/GSO); for
        ' elev 0 this is about 0.1517 rad.
        Dim maxOffset As Double = Math.Asin(Math.Sin((Math.PI / 2) + (elev * Math.PI) / 180) * EarthRadius / GSORadius)
        ' Truncating to ten decimals never raises the positive value above the exact one.
        maxOffset = Math.Floor(maxOffset * (10 ^ 10)) / (10 ^ 10)
        Dim contour As New List(Of PointF)
        Dim AngIncrement As Double = Math.PI / resolution

        ' Traces the upper half of a circle of angular radius maxOffset around nadir, where
        ' cos(maxOffset) = cos(e_lng)·cos(d_lat) with d_lat ≥ 0; each point is then deprojected as
        ' in DeProject, without the scale factor.
        For theta As Double = 0 To Math.PI Step AngIncrement
            Dim e_lng As Double = maxOffset * Math.Cos(theta)
            Dim d_lat As Double = Math.Acos(Math.Cos(maxOffset) / Math.Cos(e_lng))

            Dim CosLng As Double = Math.Cos(e_lng)
            Dim CosLat As Double = Math.Cos(d_lat)

            Dim b2 As Double = Math.Pow(GSORadius, 2)
            Dim minA2 As Double = Math.Pow(EarthRadius, 2)
            Dim beta As Double = GSORadius * CosLng * CosLat
            Dim alpha As Double = b2 * Math.Pow(CosLng, 2) * Math.Pow(CosLat, 2)
            Dim Denominator As Double = b2 - minA2
            Dim R_Objet As Double = beta - Math.Sqrt(alpha - Denominator)

            Dim Z As Double = R_Objet * Math.Sin(d_lat)
            Dim Rxy As Double = Math.Sqrt(minA2 - Math.Pow(Z, 2))
            Dim Lat As Double = Math.Atan2(Z, Rxy)

            '''''''''Gamma'''''''''''
            Dim Gamma As Double = Math.Asin(R_Objet * CosLat * Math.Sin(e_lng) / Rxy)

            Gamma += Origin.X

            If Gamma < -Math.PI Then
                Gamma += 2 * Math.PI
            End If
            If Gamma > Math.PI Then
                Gamma -= 2 * Math.PI
            End If

            Dim newPt As PointF = New PointF(CSng(Gamma), CSng(Lat))
            contour.Add(newPt)
        Next

        'translate returned points to bottom of contour
        If contour.Count > 1 Then
            ' Mirrors the points in latitude, walking back from the second-to-last point so the
            ' turning point is not repeated. At theta 0, d_lat is 0, so the final mirrored point
            ' coincides with the first and the contour closes.
            For i As Integer = contour.Count - 2 To 0 Step -1
                Dim pt As PointF = contour(i)
                contour.Add(New PointF(pt.X, -pt.Y))
            Next
        End If

        Return contour
    End Function

    Public Function ElevationAngle(pt1Rad As PointF) As Double?
        Dim isVisible As Boolean
        Dim projPt1 As PointF = Project(pt1Rad, isVisible)

        If isVisible Then
            ' The origin, at longitude Origin.X and latitude 0, always projects to (0, 0), so
            ' offAxisAng is the point's nadir angle.
            Dim projGSO As PointF = Project(_Origin)
            Dim offAxisAng As Double = OffAxisAngle(projPt1, projGSO)
            ' asin returns the acute angle at the ground point from the sine rule, minus π/2; at
            ' the sub-satellite point offAxisAng is 0 and the result is -π/2.
            Return (Math.Asin((GSORadius * Math.Sin(offAxisAng)) / EarthRadius)) - (Math.PI / 2)
        Else
            Return Nothing
        End If
    End Function

    Public Overloads Function OffAxisAngle(pt1Rad As PointF, pt2Rad As PointF,
                                           ByRef blnVisible1 As Boolean, ByRef blnVisible2 As Boolean) As Double?
        ' If the first point is invisible, the method returns before projecting the second, so
        ' blnVisible2 keeps whatever value the caller passed in.
        Dim projPt1 As PointF = Project(pt1Rad, blnVisible1)

        'if not visible, skip calculation
        If Not blnVisible1 Then Return Nothing

        Dim projPt2 As PointF = Project(pt2Rad, blnVisible2)

        'if not visible, skip calculation
        If Not blnVisible2 Then Return Nothing

        'scale is counter-effective since it is divided out of the angle anyway
        Return OffAxisAngle(projPt1, projPt2)
    End Function

    Public Overloads Function OffAxisAngle(projPt1 As PointF, projPt2 As PointF) As Double
        ' Treats the horizontal and vertical angle differences as legs of a right spherical
        ' triangle; Δx = 0.1 rad with Δy = 0 gives 0.1 rad.
        Return Math.Acos(Math.Cos((projPt1.X - projPt2.X) / (SCALE_FACTOR)) * Math.Cos((projPt1.Y - projPt2.Y) / SCALE_FACTOR))
    End Function

    Public Overloads Function OffAxisAngle(projPt As PointF, lngGSORad As Single,
                                           Optional ByRef projGSO As PointF = Nothing) As Double?
        Dim r As Single = EarthRadius
        ' With equal radii the denominator becomes 1 - cos d, so the projection models a point on
        ' the geostationary arc as seen from the origin satellite.
        EarthRadius = GSORadius 'replace earth radius since GSO visibilty function is a tangent projection
        projGSO = ProjectIgnoreVisibility(New PointF(lngGSORad, 0))

        Dim result As Double? = Nothing
        ' At the origin longitude d is 0, and Atan2(0, 0) yields 0 instead of the limiting nadir
        ' angle near π/2. The angle is therefore averaged from two longitudes 0.0001 rad either
        ' side, which project to opposite sides along the arc.
        If lngGSORad = _Origin.X Then
            Dim offset As Single = 0.0001F
            Dim projGSO_L As PointF = ProjectIgnoreVisibility(New PointF(lngGSORad - offset, 0))
            Dim projGSO_R As PointF = ProjectIgnoreVisibility(New PointF(lngGSORad + offset, 0))
            Dim offAxisAng_L As Double = OffAxisAngle(projPt, projGSO_L)
            Dim offAxisAng_R As Double = OffAxisAngle(projPt, projGSO_R)
            result = (offAxisAng_L + offAxisAng_R) / 2
        Else
            result = OffAxisAngle(projPt, projGSO)
        End If

        ' Every projection in this method, including projGSO passed back to the caller, used
        ' GSORadius as the sphere radius.
        EarthRadius = r 'restore earth radius value
        Return result
    End Function

    Public Function EllipseOffAxisHalfPowerBeamwidth(objEllipse As ITUAPI.GIMS.Elements.Ellipse, lngGSORad As Single,
                               ByRef _offAxisAngle As Double?, ByRef halfPowerBeamwidth As Double?, typGain As Antenna_SpaceStation.typGain) As Boolean
        'calculate offaxisangle
        Dim toRad As Double = Math.PI / 180
        ' Ellipse centre and orientation arrive in degrees and are converted to radians here and
        ' in EllipseAxisLength.
        Dim ptRad As New PointF(CSng(objEllipse.centre.X * toRad), CSng(objEllipse.centre.Y * toRad))
        Dim blnIsVisible As Boolean
        Dim projPt As PointF = Project(ptRad, blnIsVisible)
        Dim projGSO As PointF

        If blnIsVisible Then
            _offAxisAngle = OffAxisAngle(projPt, lngGSORad, projGSO)
            ' The beamwidth is the ellipse radius along the direction from the projected centre
            ' toward the projected satellite; when the centre is not visible, the ByRef outputs
            ' are left unchanged.
            halfPowerBeamwidth = EllipseAxisLength(objEllipse, projPt, projGSO, typGain)

            If _offAxisAngle IsNot Nothing AndAlso halfPowerBeamwidth IsNot Nothing Then
                Return True
            End If
        End If

        Return False
    End Function

    Public Function EllipseOffAxisHalfPowerBeamwidth(objEllipse As ITUAPI.GIMS.Elements.Ellipse, ptRad As PointF,
                               ByRef _offAxisAngle As Double?, ByRef halfPowerBeamwidth As Double?, typGain As Antenna_SpaceStation.typGain) As Boolean
        'calculate offaxisangle
        Dim toRad As Double = Math.PI / 180
        Dim ant_ptRad As New PointF(CSng(objEllipse.centre.X * toRad), CSng(objEllipse.centre.Y * toRad))
        Dim projAntPt As PointF
        Dim projPt As PointF
        Dim blnIsVisible As Boolean

        projAntPt = Project(ant_ptRad, blnIsVisible)

        If blnIsVisible Then
            ' blnIsVisible is reused, so after this call it is true only when both the ellipse
            ' centre and ptRad are visible.
            projPt = Project(ptRad, blnIsVisible)
        End If

        If blnIsVisible Then
            _offAxisAngle = OffAxisAngle(projAntPt, projPt)
            halfPowerBeamwidth = EllipseAxisLength(objEllipse, projAntPt, projPt, typGain)

            If _offAxisAngle IsNot Nothing AndAlso halfPowerBeamwidth IsNot Nothing Then
                Return True
            End If
        End If

        Return False
    End Function

    Private Function EllipseAxisLength(objEllipse As ITUAPI.GIMS.Elements.Ellipse, projPt1 As PointF, projPt2 As PointF,
                                       typGain As Antenna_SpaceStation.typGain) As Double?
        Dim toRad As Double = Math.PI / 180
        ' alpha is the direction from projPt1 to projPt2 in the projected plane, and theta is its
        ' angle from the ellipse orientation.
        Dim alpha As Double = Math.Atan2(projPt2.Y - projPt1.Y, projPt2.X - projPt1.X)
        Dim theta As Double = Math.Abs(objEllipse.orientation * toRad - alpha)
        Dim rotErr As Double = Math.Abs(objEllipse.rotation_error) * toRad

        'adjust depending on orientation
        Select Case typGain
            ' Wanted shifts theta by the rotation error toward π/2, the minor-axis direction,
            ' giving a shorter radius. Interferer shifts it toward 0 or π, clamping to 0 within
            ' the error, giving a longer radius.
            Case Antenna_SpaceStation.typGain.Wanted
                If theta > Math.PI / 2 Then
                    theta -= rotErr
                Else
                    theta += rotErr
                End If
            Case Antenna_SpaceStation.typGain.Interferer
                If theta <= rotErr Then
                    theta = 0
                Else
                    If theta > Math.PI / 2 Then
                        theta += rotErr
                    Else
                        theta -= rotErr
                    End If
                End If
        End Select

        'get major and minor axis in terms of radians
        Dim major As Double = objEllipse.major * toRad
        ' The return gives the ellipse radius at angle theta from the major axis, so theta 0
        ' yields major and π/2 yields minor; with major 2°, minor 1° and theta π/4, it is about
        ' 1.26° in radians.
        Dim minor As Double = objEllipse.minor * toRad

        'calculate length along line provided in question
        'http://math.stackexchange.com/questions/432902/how-to-get-the-radius-of-an-ellipse-at-a-specific-angle-by-knowing-its-semi-majo
        'http://sites.gsu.edu/math2200/files/2011/10/12_44-2.pdf
        Return (major * minor) / Math.Sqrt((Math.Pow((minor * Math.Cos(theta)), 2) + Math.Pow((major * Math.Sin(theta)), 2)))
    End Function

End Class
