Option Explicit On
Option Infer Off
Option Strict On

Imports ZendaDor.Antenna

Namespace Antenna_SpaceStation
''' <summary>
''' Default steerable-beam pattern. Beamwidth is derived from max gain when not given, and off-axis
''' angles are in degrees.
''' </summary>
<Serializable> Public Class Article21SteerableDefault
    Implements interfaceSpaceStationAntenna

    ''' <summary>
    ''' Empty constructor
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

    End Sub

    Public OrbitalLocation As Single = 0
    Public boresight As New PointF(0, 0)

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="_orbitalLocation">Constant Parameters</param>
    ''' <remarks></remarks>
    Public Sub New(_orbitalLocation As Single, _boreSight As PointF)
        OrbitalLocation = _orbitalLocation
        boresight = _boreSight
    End Sub


    ''' <summary>
    ''' Access to gain of the antenna parameter, from the Custom Database
    ''' </summary>
    ''' <param name="offAxisAngle">Angle off main beam, in degrees</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Gain(gainMax As Single, offAxisAngle As Single, Optional sngBeamWidth As Single? = Nothing) As Single

        'Beamwidth is required
        If sngBeamWidth Is Nothing Then sngBeamWidth = BeamWidthFromGain(gainMax)

        ' Negative angles throw. An angle of 0 returns gainMax.
        If offAxisAngle >= 0 Then
            ' Inside 1.58 beamwidths the loss is 12(angle/bw)^2 dB. At exactly 1.58 beamwidths
            ' this gives 29.96 dB, so the step to the flat 30 dB floor is 0.04 dB.
            If offAxisAngle <= 1.58 * sngBeamWidth.Value Then
                Return gainMax + CSng(-12 * (offAxisAngle / sngBeamWidth.Value) ^ 2)
            Else
                Return gainMax - 30
            End If
        Else
            Throw New Antenna_SpaceStationException("Off Axis Angle out of applicable range")
        End If
    End Function

    ''' <summary>
    ''' Beamwidth from gain, set up by default strictly satisfying the requirements.
    ''' </summary>
    ''' <param name="gainMax">Max Gain</param>
    ''' <returns>Beamwidth</returns>
    ''' <remarks></remarks>
    Private Function BeamWidthFromGain(gainMax As Single) As Single
        ' Example: gainMax = 40 dB gives 27843/10000 = 2.7843, and its square root is about 1.669
        ' degrees.
        Return CSng((27843 / 10 ^ (gainMax / 10)) ^ 0.5)
    End Function

    ''' <summary>
    ''' If several pols, whether we have to consider the copolar, or listed pol value
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property blnCoPolar As Boolean Implements interfaceSpaceStationAntenna.blnCoPolar


    ''' <summary>
    ''' Cloning operation of the object
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Clone() As interfaceSpaceStationAntenna Implements interfaceSpaceStationAntenna.Clone
        ' Rebuilt from orbital position, boresight and co-polar flag.
        Return New Article21SteerableDefault(OrbitalPosition(), boresight) With {.blnCoPolar = blnCoPolar}
    End Function

    ''' <summary>
    ''' Gain at a given location, as a function of the default coverage and gain contours.
    ''' </summary>
    ''' <param name="gainMax"></param>
    ''' <param name="location"></param>
    ''' <param name="typ"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Gain(gainMax As Single?, location As PointF, typ As typGain) As Single? Implements interfaceSpaceStationAntenna.Gain
        'If the gain is unspecified, we do not give a value back
        If gainMax IsNot Nothing Then
            ' Without gainMax no beamwidth can be derived, so Nothing is returned.
            Dim hod As New Hodocentric(DegToRad(OrbitalLocation))

            'Check if the distance is acceptable = OffAngle disk, then figure out using contours
            Dim lc As PointF = PtDegToRad(location)
            Dim bs As PointF = PtDegToRad(boresight)
            Dim blnLcVisible, blnBsVisible As Boolean
            Dim lcProj As PointF = hod.Project(lc, blnLcVisible)
            Dim bsProj As PointF = hod.Project(bs, blnBsVisible)

            ' Returns Nothing when either the location or the boresight is not visible from the
            ' orbital position. Unlike APL, this does not throw.
            If blnLcVisible = True AndAlso blnBsVisible <> False Then
                Dim sngOffAngle As Single = RadToDeg(CSng(hod.OffAxisAngle(bsProj, lcProj)))
                Return Gain(gainMax.Value, sngOffAngle)
            Else
                Return Nothing
            End If
        Else
            Return Nothing
        End If
    End Function


    ''' <summary>
    ''' List of gain points as a function of the location of the points
    ''' </summary>
    ''' <param name="gainMax">Maximum gain</param>
    ''' <param name="points">List of points to be calculated</param>
    ''' <param name="typ">Not presently used.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function lstGain(gainMax As Single?, points As List(Of PointF), typ As typGain) As List(Of Single?) Implements interfaceSpaceStationAntenna.lstGain
        Return lstGain(gainMax, points, typ, Nothing, Nothing)
    End Function

    ''' <summary>
    ''' List of gain points as a function of the location of the points
    ''' </summary>
    ''' <param name="gainMax">Maximum gain</param>
    ''' <param name="points">List of points to be calculated</param>
    ''' <param name="typ">Not presently used.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function lstGain(gainMax As Single?, points As List(Of PointF), typ As typGain, objProgress As IProgress(Of Coordination.ProgressEventArgs), ct As System.Threading.CancellationToken) As List(Of Single?) Implements interfaceSpaceStationAntenna.lstGain
        ' Returns Nothing, not an empty list, when gainMax is missing or the boresight is not
        ' visible. Otherwise there is one entry per point, in order, with Nothing for points that
        ' cannot be seen.
        Dim lstGains As New List(Of Single?)

        If gainMax IsNot Nothing Then
            Dim bw As Single = BeamWidthFromGain(gainMax.Value)
            Dim hod As New Hodocentric(DegToRad(OrbitalLocation))
            Dim bs As PointF = PtDegToRad(boresight)
            Dim bsProj As PointF
            Dim blnBsVisible As Boolean
            bsProj = hod.Project(bs, blnBsVisible)

            If blnBsVisible = True Then
                Dim tot As Integer = points.Count
                ' Progress is reported before each point, and cancellation is checked after it. An
                ' empty points list returns an empty list.
                For i As Integer = 0 To points.Count - 1
                    'Report progress
                    If Not objProgress Is Nothing Then objProgress.Report(New Coordination.ProgressEventArgs(CInt(100 * i / tot), ""))

                    'Physical information
                    Dim lc As PointF = PtDegToRad(points(i))
                    Dim blnLcVisible As Boolean
                    Dim lcProj As PointF = hod.Project(lc, blnLcVisible)

                    If blnLcVisible = True Then
                        Dim sngOffAngle As Single = RadToDeg(CSng(hod.OffAxisAngle(bsProj, lcProj)))
                        lstGains.Add(Gain(gainMax.Value, sngOffAngle))
                    Else
                        lstGains.Add(Nothing)
                    End If

                    ct.ThrowIfCancellationRequested()
                Next
            Else
                Return Nothing
            End If
        Else
            Return Nothing
        End If

        Return lstGains
    End Function


    ''' <summary>
    ''' Changes the orbital position and takes care of moving internal variables
    ''' </summary>
    ''' <param name="sngPos">Orbital position, in degrees</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function MoveOrbitalPosition(sngPos As Single) As interfaceSpaceStationAntenna Implements interfaceSpaceStationAntenna.MoveOrbitalPosition
        ' Always returns a new object, even when the position is unchanged.
        If sngPos = OrbitalLocation Then Return Clone()

        'Otherwise create a new object
        Dim gsoCopy As Article21SteerableDefault = DirectCast(Clone(), Article21SteerableDefault)
        gsoCopy.OrbitalLocation = sngPos

        'And store it
        Return gsoCopy
    End Function

    ''' <summary>
    ''' Returns the orbital position in degrees
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function OrbitalPosition() As Single Implements interfaceSpaceStationAntenna.OrbitalPosition
        Return OrbitalLocation
    End Function

    ''' <summary>
    ''' Generates a testing sentence that should evaluate to (I) Ready for use OR (II) the needs of the files
    ''' </summary>
    ''' <returns>Testing sentence</returns>
    Public Function Test() As String Implements interfaceSpaceStationAntenna.Test
        ' Needs no external data, so it always reports ready.
        Return ""
    End Function

    ''' <summary>
    ''' Convert to AGGSO format (none applicable here)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ToAGGSO(maxGain As Single) As AGGSO_SpaceStation.interfaceSpaceStationAGGSO Implements interfaceSpaceStationAntenna.ToAGGSO
        ' Callers must handle Nothing, since this pattern has no ellipse form.
        Return Nothing
    End Function

    Public Overrides Function ToString() As String Implements interfaceSpaceStationAntenna.ToString
        Return "Article 21 Steerable Beam Default"
    End Function

    Public Function ICloneable_Clone() As Object Implements ICloneable.Clone
        Return Clone()
    End Function


End Class


End Namespace
