' Contract for a space station gain model evaluated by orbital longitude, with nullable gains
' singly or in batches, an optional obscured zone, repositioning, cloning, and conversion to
' Custom that returns an error message by reference.
Imports ZendaDor.Coordination

Namespace AGGSO_SpaceStation
Public Interface interfaceSpaceStationAGGSO
    Property blnCoPolar As Boolean

    Function GainGSO(longitude As Single) As Single?

    Function lstGainGSO(points As List(Of Single), objProgress As IProgress(Of ProgressEventArgs), ct As Threading.CancellationToken) As List(Of Single?)

    ''' <summary>
    ''' The nullable PointF lets an implementation report that it has no obscured zone.
    ''' </summary>
    Function ObscuredZone() As PointF?

    Function InObscuredZone(lng As Single) As Boolean

    Function ToString() As String

    Function Clone() As interfaceSpaceStationAGGSO

    Function Test() As String

    Function OrbitalPosition() As Single
    Function MoveOrbitalPosition(sngPos As Single) As interfaceSpaceStationAGGSO
    Function ToCustom(Optional ByRef strError As String = "") As Custom

End Interface
End Namespace
