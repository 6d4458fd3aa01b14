' Contract for an earth station antenna pattern giving peak and off-axis gains as nullable values,
' a sampled gain list with progress and cancellation, and cloning, self-test and conversion to
' Custom.
Imports ZendaDor.Coordination

Namespace Antenna_EarthStation
Public Interface interfaceEarthStationAntenna
    Function GainMax() As Single?
    Function Gain(offaxisAngle As Single) As Single?
    Function lstGain(objProgress As IProgress(Of ProgressEventArgs), ct As Threading.CancellationToken,
                     Optional min As Single = 0.01,
                     Optional max As Single = 180,
                     Optional resolution As Integer = 100) As List(Of OffAxisGain)

    Function ToString() As String

    Function ToCustom() As Custom

    Function Clone() As interfaceEarthStationAntenna

    Function Test() As String

End Interface
End Namespace
