' Converts angles between degrees and radians and wraps them into geographic ranges, keeping
' longitudes within -180..180 and latitudes within -90..90. The PointF routines scale X and Y
' together. The list routines pass each point through the single-point routine into a new list and
' leave the input list untouched.
Imports System.Math
Imports ZendaDor.Antenna_EarthStation
Namespace Antenna
Public Module GlobalRoutines

    Private Const ToRad As Single = PI / 180
    ''' <summary>
    ''' Reciprocal of ToRad, i.e. 180/PI, so RadToDeg is a single multiply just like DegToRad.
    ''' </summary>
    Private Const ToDeg As Single = ToRad ^ -1

    Public Function CorrectLongitude(ByVal x As Single) As Single
        ' Mod keeps the sign of x, giving a value in -360..360 before the shifts; e.g. 540 gives
        ' 180 and stays, while -190 becomes 170.
        x = x Mod 360
        If x < -180 Then x += 360
        If x > 180 Then x -= 360
        Return x
    End Function

    Public Function CorrectLatitude(ByVal y As Single) As Single
        ' Wraps by a full 180 rather than reflecting, so 100 becomes -80.
        y = y Mod 180
        If y < -90 Then y += 180
        If y > 90 Then y -= 180
        Return y
    End Function

    Public Function DegToRad(ByVal val As Single) As Single
        Return val * ToRad
    End Function

    Public Function RadToDeg(ByVal val As Single) As Single
        Return val * ToDeg
    End Function

    Public Function PtDegToRad(ByVal pt As System.Drawing.PointF) As System.Drawing.PointF
        Return New System.Drawing.PointF(pt.X * ToRad, pt.Y * ToRad)
    End Function

    Public Function PtRadToDeg(ByVal pt As System.Drawing.PointF) As System.Drawing.PointF
        Return New System.Drawing.PointF(pt.X * ToDeg, pt.Y * ToDeg)
    End Function

    Public Function PtsRadToDeg(ByVal pts As List(Of System.Drawing.PointF)) As List(Of System.Drawing.PointF)
        Dim lst As New List(Of System.Drawing.PointF)
        For Each pt As System.Drawing.PointF In pts
            lst.Add(PtRadToDeg(pt))
        Next
        Return lst
    End Function

    Public Function PtsDegToRad(ByVal pts As List(Of System.Drawing.PointF)) As List(Of System.Drawing.PointF)
        Dim lst As New List(Of System.Drawing.PointF)
        For Each pt As System.Drawing.PointF In pts
            lst.Add(PtDegToRad(pt))
        Next
        Return lst
    End Function

    Public Function CorrectPoints(ByVal lst As List(Of System.Drawing.PointF)) As List(Of System.Drawing.PointF)
        Dim ret As New List(Of System.Drawing.PointF)
        For Each pnt As System.Drawing.PointF In lst
            ret.Add(CorrectPoint(pnt))
        Next
        Return ret
    End Function

    Public Function CorrectPoint(ByVal pt As System.Drawing.PointF) As System.Drawing.PointF
        ' Only X is wrapped, and only by a single 360 shift with no Mod, so X must lie within
        ' -540..540 to land in range; Y passes through unchanged.
        If pt.X < -180 Then pt.X = pt.X + 360
        If pt.X > 180 Then pt.X = pt.X - 360
        Return pt
    End Function


End Module
End Namespace
