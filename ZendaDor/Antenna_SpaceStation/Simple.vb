' Models an idealised antenna with one flat relative gain over every point visible from a
' satellite at OrbitalLocation, given in degrees. Gains are computed locally through Hodocentric
' visibility tests, with no external API, so typ is ignored and Test always returns an empty
' string. ToCustom turns the same model into a Custom with one boresight and one contour taken
' from Hodocentric.ElevationContour.
Imports System.Drawing

Namespace Antenna_SpaceStation
<Serializable()> Public Class Simple
    Implements interfaceSpaceStationAntenna

    Public Property blnCoPolar As Boolean = True Implements interfaceSpaceStationAntenna.blnCoPolar
    ''' <summary>
    ''' Relative gain, added to gainMax when gainMax is given.
    ''' </summary>
    Public relGain As Single = 0
    ''' <summary>
    ''' Orbital position in degrees, converted to radians before it is passed to Hodocentric.
    ''' </summary>
    Public OrbitalLocation As Single

    'cached for faster operation
    <NonSerialized>
    Private cachedCustom As Custom = Nothing

    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal sngOrbitalLocation As Single, Optional ByVal _relGain As Single = 0, Optional ByVal _blnCoPolar As Boolean = True)
        MyBase.New()
        Me.OrbitalLocation = sngOrbitalLocation
        Me.relGain = _relGain
        Me.blnCoPolar = _blnCoPolar
    End Sub

    ''' <summary>
    ''' Builds the Custom on the first call and returns that same instance afterwards, not a copy,
    ''' so all callers share it. The contour points come from ElevationContour(0, 300) in radians
    ''' and are converted one by one to degrees. The boresight sits at (OrbitalLocation, 0) with
    ''' relGain. strError is never set.
    ''' </summary>
    Public Function ToCustom(Optional ByRef strError As String = "") As Custom
        If Me.cachedCustom Is Nothing Then
            Dim objCustom As New Custom
            Dim boresite As ITUAPI.GIMS.Elements.BoreSite
            Dim objContour As ITUAPI.GIMS.Elements.Contour
            objCustom.blnCoPolar = blnCoPolar
            objCustom.Data = New ITUAPI.GIMS.Contour_Data
            objCustom.Data.sat_pos = OrbitalLocation
            boresite = New ITUAPI.GIMS.Elements.BoreSite(relGain, New PointF(OrbitalLocation, 0))
            objCustom.Data.bore = New ITUAPI.GIMS.Elements.BoreSite() {boresite}
            objContour = New ITUAPI.GIMS.Elements.Contour
            objContour.gain = relGain
            Dim _hodo As New Hodocentric(ZendaDor.Antenna.GlobalRoutines.DegToRad(OrbitalLocation))
            Dim _lsthodo As List(Of PointF) = _hodo.ElevationContour(0, 300)
            Dim _lst As New List(Of PointF)
            For Each pt As PointF In _lsthodo
                _lst.Add(ZendaDor.Antenna.GlobalRoutines.PtRadToDeg(pt))
            Next
            objContour.pos = _lst.ToArray()
            objCustom.Data.cont = New ITUAPI.GIMS.Elements.Contour() {objContour}
            Me.cachedCustom = objCustom
        End If

        Return Me.cachedCustom
    End Function

    ''' <summary>
    ''' Compares polarisation, relGain and orbital position. Other types fall back to the base
    ''' comparison.
    ''' </summary>
    Public Overrides Function Equals(obj As Object) As Boolean
        If TypeOf obj Is Simple Then
            Dim t As Simple = CType(obj, Simple)

            If Me.blnCoPolar <> t.blnCoPolar Then Return False
            If Me.relGain <> t.relGain Then Return False
            If Me.OrbitalPosition <> t.OrbitalPosition Then Return False

            Return True
        Else
            Return MyBase.Equals(obj)
        End If
    End Function

    ''' <summary>
    ''' Converts both the orbital position and the point from degrees to radians, then asks
    ''' Hodocentric whether the point is visible.
    ''' </summary>
    Private Function PointIsVisible(ByVal pt As PointF) As Boolean
        Dim hodo As New Hodocentric(OrbitalLocation * System.Math.PI / 180)
        Return hodo.IsVisible(New PointF(pt.X * System.Math.PI / 180, pt.Y * System.Math.PI / 180))
    End Function

    ''' <summary>
    ''' Returns relGain, plus gainMax if given, for a visible point and Nothing otherwise; typ has
    ''' no effect.
    ''' </summary>
    Public Function Gain(ByVal gainMax As Single?, ByVal location As PointF, ByVal typ As typGain) As Single? Implements interfaceSpaceStationAntenna.Gain
        'ignoring typ
        If PointIsVisible(location) Then
            If gainMax.HasValue Then
                Return gainMax + Me.relGain
            Else
                Return Me.relGain
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Delegates with no progress reporter and a token that is never cancelled.
    ''' </summary>
    Public Function lstGain(ByVal gainMax As Single?, ByVal points As System.Collections.Generic.List(Of PointF), ByVal typ As typGain) As System.Collections.Generic.List(Of Single?) Implements interfaceSpaceStationAntenna.lstGain
        Return lstGain(gainMax, points, typ, Nothing, New System.Threading.CancellationToken)
    End Function
    ''' <summary>
    ''' Runs a per-point visibility test and gives every visible point the same gain. A Nothing list
    ''' gives an empty result.
    ''' </summary>
    Public Function lstGain(ByVal gainMax As Single?, ByVal points As System.Collections.Generic.List(Of PointF), ByVal typ As typGain, objProgress As IProgress(Of Coordination.ProgressEventArgs), ByVal ct As System.Threading.CancellationToken) As System.Collections.Generic.List(Of Single?) Implements interfaceSpaceStationAntenna.lstGain
        Dim lstGains As New List(Of Single?)

        Dim _gain As Single
        If gainMax.HasValue Then
            _gain = gainMax.Value + Me.relGain
        Else
            _gain = Me.relGain
        End If

        If points IsNot Nothing Then
            Dim intTotalPointsCount As Integer = points.Count
            ' Progress is reported every intReportingIntervals points, about 1% of the total. For
            ' example, 1000 points give an interval of 10, with reports of 0, 1, and so on up to
            ' 99 percent. Below 100 points the interval is 1, so every point reports.
            Dim intReportingIntervals As Integer = Math.Max(1, CType(points.Count / 100, Integer)) 'Every 1% of the progress bar, update the progress bar

            For i As Integer = 0 To points.Count - 1
                If objProgress IsNot Nothing AndAlso (i Mod intReportingIntervals) = 0 Then
                    objProgress.Report(New Coordination.ProgressEventArgs(CType(100 * i / intTotalPointsCount, Integer), ""))
                End If

                If PointIsVisible(points(i)) Then
                    lstGains.Add(_gain)
                Else
                    lstGains.Add(Nothing)
                End If

                ' Checked after every point, so cancellation takes effect within one point.
                ct.ThrowIfCancellationRequested()
            Next
        End If

        Return lstGains
    End Function

    Public Function Clone() As interfaceSpaceStationAntenna Implements interfaceSpaceStationAntenna.Clone
        Return New Simple(Me.OrbitalLocation, Me.relGain, Me.blnCoPolar)
    End Function

    Public Overloads Function ToString() As String Implements interfaceSpaceStationAntenna.ToString
        Return "Simple Beam Data"
    End Function

    Public Function Test() As String Implements interfaceSpaceStationAntenna.Test
        Return ""
    End Function

    Public Function OrbitalPosition() As Single Implements interfaceSpaceStationAntenna.OrbitalPosition
        Return Me.OrbitalLocation
    End Function

    Public Function MoveOrbitalPosition(ByVal sngPos As Single) As interfaceSpaceStationAntenna Implements interfaceSpaceStationAntenna.MoveOrbitalPosition
        ' Both branches return a new Simple, which starts without a cached Custom.
        If Me.OrbitalLocation = sngPos Then
            Return Me.Clone()
        Else
            Dim obj As Simple = CType(Me.Clone, Simple)
            obj.OrbitalLocation = sngPos
            Return obj
        End If
    End Function
    Public Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
        Return Clone()
    End Function

    ''' <summary>
    ''' No AGGSO form is produced for this antenna; callers always receive Nothing.
    ''' </summary>
    Public Function ToAGGSO(ByVal maxGain As Single) As AGGSO_SpaceStation.interfaceSpaceStationAGGSO Implements interfaceSpaceStationAntenna.ToAGGSO
        Return Nothing
    End Function
End Class
End Namespace
