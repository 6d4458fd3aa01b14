' Contract for a cloneable space station antenna whose nullable gain depends on a maximum gain, a
' location and a typGain mode, singly or in batches, with repositioning, cloning and conversion
' into an AGGSO gain model.
Imports ZendaDor.Coordination

Namespace Antenna_SpaceStation
Public Interface interfaceSpaceStationAntenna
    Inherits ICloneable

    Property blnCoPolar As Boolean
    Function Gain(gainMax As Single?,
              location As PointF, typ As typGain) As Single?

    Function lstGain(gainMax As Single?,
              points As List(Of PointF), typ As typGain, objProgress As IProgress(Of ProgressEventArgs), ct As Threading.CancellationToken) As List(Of Single?)

    ''' <summary>
    ''' This overload has no progress reporter or cancellation token, so a caller cannot stop it or
    ''' track it.
    ''' </summary>
    Function lstGain(gainMax As Single?,
              points As List(Of PointF), typ As typGain) As List(Of Single?)

    Function ToString() As String

    Function Clone() As interfaceSpaceStationAntenna
    Function Test() As String
    Function OrbitalPosition() As Single
    Function MoveOrbitalPosition(sngPos As Single) As interfaceSpaceStationAntenna

    Function ToAGGSO(maxGain As Single) As AGGSO_SpaceStation.interfaceSpaceStationAGGSO
End Interface

''' <summary>
''' Each gain evaluation names one of these modes, so every caller must choose one.
''' </summary>
Public Enum typGain As Byte
    Wanted
    Interferer
    IgnorePointingAndRotationalError
End Enum
End Namespace
