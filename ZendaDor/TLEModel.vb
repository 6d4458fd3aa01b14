Imports System.Globalization
Imports System.Math
Imports ZendaDor.CoordSystem
Imports ZendaDor.ObserverPosition

''' <summary>
''' Two-line element sets: the element set read from its name line and two element lines, and
''' the satellite data that propagates it with the SGP4/SDP4 model (TLEModel.Sgp4.vb).
''' </summary>
Public Class TLEModel

    ''' <summary>
    ''' One element set in the two-line format (columns as the format defines them). A line of the
    ''' wrong number, length, catalogue number or checksum is refused with a FormatException whose
    ''' message says which.
    ''' </summary>
    <Serializable> Public Class TLE
        ''' <summary>
        ''' The raw lines are kept as trimmed, so a caller can re-emit or compare the element set
        ''' without re-reading its source.
        ''' </summary>
        Public ReadOnly Line0 As String, Line1 As String, Line2 As String
        Public ReadOnly Name As String, NoradNumber As String, Classification As String, InternationalDesignator As String
        Public ReadOnly Epoch As Date, JulianEpoch As Double
        Public ReadOnly MeanMotionDot As Double, MeanMotionDDot As Double, BStar As Double
        Public ReadOnly EphemerisType As Integer, ElementSetNumber As Integer
        Public ReadOnly Inclination As Double, RightAscension As Double, Eccentricity As Double
        Public ReadOnly ArgumentOfPerigee As Double, MeanAnomaly As Double, MeanMotion As Double
        Public ReadOnly RevolutionNumber As Integer

        ''' <summary>
        ''' Every field is parsed from fixed column offsets in the two element lines. CheckLine runs
        ''' first so that each later Substring reaches at most column 69 of a line already known to
        ''' be at least 69 characters long.
        ''' </summary>
        Public Sub New(ByVal strLine0 As String, ByVal strLine1 As String, ByVal strLine2 As String)
            Line0 = If(strLine0, "").Trim
            Line1 = If(strLine1, "").TrimEnd
            Line2 = If(strLine2, "").TrimEnd
            CheckLine(Line1, "1")
            CheckLine(Line2, "2")
            NoradNumber = Line1.Substring(2, 5).Trim
            If Line2.Substring(2, 5).Trim <> NoradNumber Then Throw New FormatException("The two element lines are for different catalogue numbers (" & NoradNumber & " and " & Line2.Substring(2, 5).Trim & ").")
            ' A name line in the three-line style starts with "0 ", which is dropped. A blank name
            ' line falls back to the catalogue number.
            Name = If(Line0.StartsWith("0 "), Line0.Substring(2).Trim, Line0)
            If Name = "" Then Name = NoradNumber

            Classification = Line1.Substring(7, 1)
            Dim strDesignator As String = Line1.Substring(9, 8).Trim
            ' Designators of five or more characters get a four-digit launch year. Two-digit years
            ' below 57 count as 2000s, so "98067A" becomes "1998-067A".
            If strDesignator.Length >= 5 Then
                Dim intYear As Integer = CInt(strDesignator.Substring(0, 2))
                InternationalDesignator = If(intYear < 57, 2000, 1900) + intYear & "-" & strDesignator.Substring(2)
            Else
                InternationalDesignator = strDesignator
            End If
            Dim intEpochYear As Integer = CInt(Field(Line1, 18, 2, "epoch year"))
            ' The same 57 pivot applies to the epoch year: 07 is read as 2007 and 98 as 1998.
            intEpochYear += If(intEpochYear < 57, 2000, 1900)
            Dim dblDay As Double = Field(Line1, 20, 12, "epoch day")
            ' The day of year counts from 1, so day 1.5 is noon UTC on the first of January.
            Epoch = New Date(intEpochYear, 1, 1, 0, 0, 0, DateTimeKind.Utc).AddTicks(CLng((dblDay - 1) * TimeSpan.TicksPerDay))
            ' This is the calendar-to-Julian formula with the month fixed at January, giving the
            ' Julian date at the epoch. For year 2000 and day 1.5: 734000 - 3500 + 30 + 1721013.5
            ' + 1.5 = 2451545.0.
            JulianEpoch = 367.0 * intEpochYear - Floor(7.0 * intEpochYear / 4.0) + 30.0 + 1721013.5 + dblDay
            ' The first derivative is written with an explicit decimal point, such as
            ' "-.00002182". It needs no assumed-decimal handling.
            MeanMotionDot = Field(Line1, 33, 10, "first derivative of mean motion")
            MeanMotionDDot = Exponent(Line1, 44, "second derivative of mean motion")
            BStar = Exponent(Line1, 53, "BSTAR drag term")
            ' A blank ephemeris type, element set number or revolution number is read as 0 instead
            ' of being refused.
            EphemerisType = CInt(Field(Line1, 62, 1, "ephemeris type", True))
            ElementSetNumber = CInt(Field(Line1, 64, 4, "element set number", True))

            Inclination = Field(Line2, 8, 8, "inclination")
            RightAscension = Field(Line2, 17, 8, "right ascension of the ascending node")
            ' Eccentricity has an assumed leading decimal point. Prefixing "." turns the seven
            ' digits "0006703" into 0.0006703, and the field read is then 8 characters from column
            ' 0.
            Eccentricity = Field("." & Line2.Substring(26, 7), 0, 8, "eccentricity")
            ArgumentOfPerigee = Field(Line2, 34, 8, "argument of perigee")
            MeanAnomaly = Field(Line2, 43, 8, "mean anomaly")
            MeanMotion = Field(Line2, 52, 11, "mean motion")
            RevolutionNumber = CInt(Field(Line2, 63, 5, "revolution number", True))
            ' The mean motion is in revolutions per day. It must be positive because Data.Period
            ' divides by it and the model needs a real orbit.
            If MeanMotion <= 0 Then Throw New FormatException("The mean motion of " & Name & " must be above zero.")
        End Sub

        ''' <summary>
        ''' Refuses a line that is shorter than 69 characters, lacks its line number and a space at
        ''' the start, or fails its modulo-10 checksum.
        ''' </summary>
        Private Shared Sub CheckLine(strLine As String, strNumber As String)
            If strLine.Length < 69 OrElse Not strLine.StartsWith(strNumber & " ") Then
                Throw New FormatException("Line " & strNumber & " of the element set is not a two-line element line of 69 characters: '" & strLine & "'.")
            End If
            Dim intSum As Integer = 0
            ' Only the first 68 characters are summed. Digits add their value, each minus sign
            ' adds 1, and every other character adds 0. For example, digits summing to 123 plus
            ' two minus signs give 125, so column 69 must hold 5.
            For Each c As Char In strLine.Substring(0, 68)
                If Char.IsDigit(c) Then intSum += AscW(c) - AscW("0"c) Else If c = "-"c Then intSum += 1
            Next
            If Not Char.IsDigit(strLine(68)) OrElse intSum Mod 10 <> AscW(strLine(68)) - AscW("0"c) Then
                Throw New FormatException("Line " & strNumber & " of the element set has a checksum error: its checksum is '" & strLine(68) & "' but its characters sum to " & (intSum Mod 10) & ".")
            End If
        End Sub

        ''' <summary>
        ''' Reads a fixed-width column as a number with the invariant culture, so a decimal point
        ''' parses the same way under any regional setting. NumberStyles.Float accepts a leading
        ''' sign and an exponent.
        ''' </summary>
        Private Shared Function Field(strLine As String, intStart As Integer, intLength As Integer, strName As String, Optional blnBlankIsZero As Boolean = False) As Double
            Dim str As String = strLine.Substring(intStart, intLength).Trim
            Dim dbl As Double
            If str = "" AndAlso blnBlankIsZero Then Return 0
            If Not Double.TryParse(str, NumberStyles.Float, CultureInfo.InvariantCulture, dbl) Then
                Throw New FormatException("The " & strName & " '" & str & "' of the element set is not a number.")
            End If
            Return dbl
        End Function

        ''' <summary>Reads the format's assumed-decimal exponent fields, e.g. " 12345-3" = 0.12345E-3.</summary>
        Private Shared Function Exponent(strLine As String, intStart As Integer, strName As String) As Double
            ' Spaces are removed, so " 12345-3" becomes "12345-3". A field made only of zeros and
            ' signs, such as "00000-0" or "00000+0", means zero.
            Dim str As String = strLine.Substring(intStart, 8).Replace(" ", "")
            If str = "" OrElse str.Trim("0"c, "-"c, "+"c) = "" Then Return 0
            ' The exponent starts at the last sign. A sign found only at position 0, or none at
            ' all, leaves no exponent and is refused.
            Dim intSplit As Integer = System.Math.Max(str.LastIndexOf("-"c), str.LastIndexOf("+"c))
            If intSplit <= 0 Then Throw New FormatException("The " & strName & " '" & str & "' of the element set is not a number.")
            Dim strMantissa As String = str.Substring(0, intSplit)
            ' The decimal point goes after any leading sign, so "-11606" becomes "-.11606" and the
            ' result is "-.11606E-4", or -1.1606E-5.
            strMantissa = If(strMantissa.StartsWith("-") OrElse strMantissa.StartsWith("+"), strMantissa.Substring(0, 1) & "." & strMantissa.Substring(1), "." & strMantissa)
            ' The length passed is the whole rebuilt string: mantissa, plus the "E", plus the
            ' signed exponent. Field therefore parses all of it from column 0.
            Return Field(strMantissa & "E" & str.Substring(intSplit), 0, strMantissa.Length + str.Length - intSplit + 1, strName)
        End Function
    End Class

    ''' <summary>A satellite's element set with its propagation model.</summary>
    <Serializable> Public Class Data
        Public ReadOnly TLE As TLE
        Private ReadOnly objModel As Sgp4

        Public Sub New(ByVal objTLE As TLE)
            TLE = objTLE
            Const DEG As Double = PI / 180.0
            ' The model takes angles in radians and mean motion in radians per minute. For
            ' example, 15.5 revolutions per day × 2π / 1440 ≈ 0.0676 rad/min.
            objModel = New Sgp4(objTLE.JulianEpoch, objTLE.Eccentricity, objTLE.Inclination * DEG, objTLE.RightAscension * DEG,
                                objTLE.ArgumentOfPerigee * DEG, objTLE.MeanAnomaly * DEG, objTLE.MeanMotion * 2.0 * PI / 1440.0, objTLE.BStar)
        End Sub

        Public ReadOnly Property Epoch As Date
            Get
                Return TLE.Epoch
            End Get
        End Property

        Public ReadOnly Property SatelliteName As String
            Get
                Return TLE.Name
            End Get
        End Property

        Public ReadOnly Property NoradNumber As String
            Get
                Return TLE.NoradNumber
            End Get
        End Property

        ''' <summary>Period in minutes.</summary>
        Public ReadOnly Property Period As Double
            Get
                ' For example, 15.5 revolutions per day gives 1440 / 15.5 ≈ 92.9 minutes.
                Return 1440.0 / TLE.MeanMotion
            End Get
        End Property

        ''' <summary>A geosynchronous orbit: about one revolution a sidereal day, nearly circular.</summary>
        Public ReadOnly Property IsGeoStationary As Boolean
            Get
                ' The band of 0.99 to 1.01 revolutions per day includes one revolution per
                ' sidereal day (about 1.0027). The eccentricity limit keeps out strongly
                ' elliptical orbits with a similar period.
                Return TLE.MeanMotion >= 0.99 AndAlso TLE.MeanMotion <= 1.01 AndAlso TLE.Eccentricity < 0.01
            End Get
        End Property

        ''' <summary>Position and velocity (TEME) and the sub-satellite point at a UTC date.</summary>
        Public Function Propagate(ByVal dDate As Date) As SatellitePosition
            Dim r(2), v(2) As Double, am, em As Double
            ' A nonzero result from the model means failure and becomes an error position carrying
            ' readable text. On success, the same date's Julian date is used to turn the TEME
            ' position into a sub-satellite point.
            Dim intError As Integer = objModel.Propagate(MinutesFromEpoch(dDate), r, v, am, em)
            If intError <> 0 Then Return New SatellitePosition(ErrorText(intError))
            Return New SatellitePosition(New Vector(r(0), r(1), r(2)), New Vector(v(0), v(1), v(2)), Frames.JulianDate(dDate))
        End Function

        ''' <summary>
        ''' The nominal (mean) longitude of a geosynchronous satellite in degrees East: its
        ''' sub-satellite longitude averaged over one orbit centred on the date.
        ''' </summary>
        Public Function GetNominalPosition(ByVal dDate As Date) As Double
            Const N As Integer = 24
            Dim dblSum As Double = 0, dblFirst As Double = 0
            For i As Integer = 0 To N - 1
                ' The 24 samples sit at offsets of Period × ((i + 0.5) / 24 - 0.5). These run from
                ' about -0.479 to +0.479 of a period and are symmetric about the date. If any
                ' sample fails, the result is NaN.
                Dim objPos As SatellitePosition = Propagate(dDate.AddMinutes(Period * ((i + 0.5) / N - 0.5)))
                If objPos.IsError Then Return Double.NaN
                Dim dbl As Double = objPos.Longitude(Conversion.Output.type.deg)
                If i = 0 Then dblFirst = dbl
                ' Each longitude is unwrapped relative to the first sample so samples either side
                ' of ±180 average correctly. For example, a first value of 179.9 and a later
                ' -179.9 give a difference of 0.2, so the later value is taken as 180.1.
                dbl = dblFirst + Frames.Normalise(dbl - dblFirst, 180)
                dblSum += dbl
            Next
            ' The average may lie outside ±180 after unwrapping, so it is normalised back.
            Return Frames.Normalise(dblSum / N, 180)
        End Function

        ''' <summary>Apogee and perigee altitudes (km) of the mean orbit at the date.</summary>
        Public Function GetApogeePerigee(ByVal dDate As Date) As Tuple(Of Double, Double)
            Dim r(2), v(2) As Double, am, em As Double
            ' NaN is returned only when the model both reports an error and leaves am at 0. An
            ' error with am set still yields altitudes.
            If objModel.Propagate(MinutesFromEpoch(dDate), r, v, am, em) <> 0 AndAlso am = 0 Then Return New Tuple(Of Double, Double)(Double.NaN, Double.NaN)
            ' Here am is used as a semi-major axis in units of Sgp4.RE, and subtracting 1 removes
            ' that radius. With am = 1.1 and em = 0.01, the apogee is 0.111 RE and the perigee is
            ' 0.089 RE.
            Return New Tuple(Of Double, Double)((am * (1.0 + em) - 1.0) * Sgp4.RE, (am * (1.0 - em) - 1.0) * Sgp4.RE)
        End Function

        Private Function MinutesFromEpoch(dDate As Date) As Double
            ' Local dates are converted to UTC, and Unspecified dates are taken as already UTC by
            ' relabelling their ticks. Dates before the epoch give negative minutes.
            If dDate.Kind = DateTimeKind.Local Then dDate = dDate.ToUniversalTime
            Return (New Date(dDate.Ticks, DateTimeKind.Utc) - TLE.Epoch).TotalMinutes
        End Function

        Private Shared Function ErrorText(intError As Integer) As String
            ' Codes 1 to 4 each have their own message. Any other nonzero code is reported as
            ' decay.
            Select Case intError
                Case 1 : Return "The mean eccentricity is out of range (the orbit model is not valid at this date)."
                Case 2 : Return "The mean motion has fallen below zero (the orbit model is not valid at this date)."
                Case 3 : Return "The perturbed eccentricity is out of range (the orbit model is not valid at this date)."
                Case 4 : Return "The semi-latus rectum has fallen below zero (the orbit model is not valid at this date)."
                Case Else : Return "The satellite has decayed by this date."
            End Select
        End Function
    End Class

End Class

Namespace Conversion
    ''' <summary>The unit in which an angle is returned.</summary>
    Public NotInheritable Class Output
        Public Enum type
            rad
            deg
        End Enum

        Public Shared Function FromRadians(dblRadians As Double, typ As type) As Double
            ' Any value other than deg returns the radians unchanged.
            Return If(typ = type.deg, dblRadians * 180.0 / PI, dblRadians)
        End Function
    End Class
End Namespace

Namespace CoordSystem
    <Serializable> Public Class Vector
        Public X As Double, Y As Double, Z As Double

        Public Sub New(dblX As Double, dblY As Double, dblZ As Double)
            X = dblX : Y = dblY : Z = dblZ
        End Sub

        Public ReadOnly Property Magnitude As Double
            Get
                Return Sqrt(X * X + Y * Y + Z * Z)
            End Get
        End Property
    End Class

    ''' <summary>Earth rotation and the WGS-84 ellipsoid: TEME to Earth-fixed to geodetic.</summary>
    Public NotInheritable Class Frames
        ''' <summary>
        ''' These are the WGS-84 equatorial radius in kilometres and the flattening.
        ''' </summary>
        Private Const A As Double = 6378.137, F As Double = 1.0 / 298.257223563

        Public Shared Function JulianDate(dDate As Date) As Double
            If dDate.Kind = DateTimeKind.Local Then dDate = dDate.ToUniversalTime
            ' The ticks are measured from noon at the J2000 reference instant, which is Julian
            ' date 2451545.0. Noon one day later gives 2451546.0. A date with Unspecified kind is
            ' treated as UTC.
            Return 2451545.0 + (dDate.Ticks - New Date(2000, 1, 1, 12, 0, 0).Ticks) / CDbl(TimeSpan.TicksPerDay)
        End Function

        ''' <summary>Greenwich mean sidereal time (IAU 1982) in radians for a UT1 Julian date.</summary>
        Public Shared Function Gmst(dblJulian As Double) As Double
            ' tut1 is the number of Julian centuries since J2000, and temp is GMST in seconds of
            ' time.
            Dim tut1 As Double = (dblJulian - 2451545.0) / 36525.0
            Dim temp As Double = -0.0000062 * tut1 * tut1 * tut1 + 0.093104 * tut1 * tut1 +
                (876600.0 * 3600.0 + 8640184.812866) * tut1 + 67310.54841
            ' There are 240 seconds of time per degree, so dividing by 240 after the
            ' degree-to-radian factor gives radians. VB's Mod keeps the dividend's sign, so a
            ' negative remainder is raised into 0 to 2π.
            temp = (temp * PI / 180.0 / 240.0) Mod (2.0 * PI)
            If temp < 0 Then temp += 2.0 * PI
            Return temp
        End Function

        ''' <summary>Rotates a TEME vector into the Earth-fixed frame.</summary>
        Public Shared Function TemeToEcef(r As Vector, dblJulian As Double) As Vector
            Dim g As Double = Gmst(dblJulian)
            ' The vector is rotated about Z by minus the sidereal angle, so Z is unchanged. Only
            ' positions are passed here, and velocities are never rotated.
            Return New Vector(Cos(g) * r.X + Sin(g) * r.Y, -Sin(g) * r.X + Cos(g) * r.Y, r.Z)
        End Function

        ''' <summary>Geodetic longitude and latitude (radians) and altitude (km) of an Earth-fixed position.</summary>
        Public Shared Sub EcefToGeodetic(r As Vector, ByRef dblLongitude As Double, ByRef dblLatitude As Double, ByRef dblAltitude As Double)
            ' e2 is the ellipsoid's first eccentricity squared. The starting latitude corrects the
            ' geocentric angle by (1 - e2). Ten fixed-point passes then refine the latitude
            ' against the prime-vertical radius n.
            Dim e2 As Double = F * (2.0 - F)
            Dim p As Double = Sqrt(r.X * r.X + r.Y * r.Y)
            dblLongitude = Atan2(r.Y, r.X)
            dblLatitude = Atan2(r.Z, p * (1.0 - e2))
            Dim n As Double = A
            For i As Integer = 1 To 10
                n = A / Sqrt(1.0 - e2 * Sin(dblLatitude) ^ 2)
                dblLatitude = Atan2(r.Z + n * e2 * Sin(dblLatitude), p)
            Next
            n = A / Sqrt(1.0 - e2 * Sin(dblLatitude) ^ 2)
            ' Near the poles, cos(latitude) approaches 0, so the altitude is taken from |Z| and
            ' the polar radius n(1 - e2) instead of dividing by cos(latitude).
            If Abs(Cos(dblLatitude)) > 0.000001 Then
                dblAltitude = p / Cos(dblLatitude) - n
            Else
                dblAltitude = Abs(r.Z) - n * (1.0 - e2)
            End If
        End Sub

        ''' <summary>Brings an angle into -limit..limit (limit = 180 for degrees).</summary>
        Public Shared Function Normalise(dbl As Double, dblLimit As Double) As Double
            ' The result lies in (-limit, limit]. With a limit of 180: 370 gives 10, -190 gives
            ' 170, and 540 gives 180.
            dbl = dbl Mod (2.0 * dblLimit)
            If dbl > dblLimit Then dbl -= 2.0 * dblLimit
            If dbl <= -dblLimit Then dbl += 2.0 * dblLimit
            Return dbl
        End Function
    End Class
End Namespace

Namespace ObserverPosition
    ''' <summary>
    ''' A satellite's position at a date: TEME position r (km) and velocity v (km/s), and the
    ''' sub-satellite point on the WGS-84 ellipsoid. When the model fails, IsError is set and
    ''' ErrorString says why.
    ''' </summary>
    <Serializable> Public Class SatellitePosition
        Public ReadOnly IsError As Boolean
        Public ReadOnly ErrorString As String = ""
        Public ReadOnly r As Vector, v As Vector
        Public ReadOnly Altitude As Double
        Private ReadOnly dblLongitude As Double, dblLatitude As Double

        ''' <summary>
        ''' An error position keeps zero vectors, and its longitude, latitude and altitude stay 0,
        ''' so callers must check IsError first.
        ''' </summary>
        Public Sub New(strError As String)
            IsError = True
            ErrorString = strError
            r = New Vector(0, 0, 0) : v = New Vector(0, 0, 0)
        End Sub

        ''' <summary>
        ''' The sub-satellite point is computed once here. Longitude and Latitude only convert the
        ''' stored radians on request.
        ''' </summary>
        Public Sub New(rTEME As Vector, vTEME As Vector, dblJulian As Double)
            r = rTEME : v = vTEME
            Frames.EcefToGeodetic(Frames.TemeToEcef(r, dblJulian), dblLongitude, dblLatitude, Altitude)
        End Sub

        Public Function Longitude(typ As Conversion.Output.type) As Double
            Return Conversion.Output.FromRadians(dblLongitude, typ)
        End Function

        Public Function Latitude(typ As Conversion.Output.type) As Double
            Return Conversion.Output.FromRadians(dblLatitude, typ)
        End Function
    End Class
End Namespace
