Imports ZendaDor.Coordination
Imports ZendaDor.ServiceArea_SpaceStation

Namespace ServiceArea_SpaceStation
#Disable Warning BC42300 ' XML comment block must immediately precede the language element to which it applies.
''' <summary>
''' Interface for 7.d.3.1.6 Definition of the service area of a space station used in the analysis of the service area to service area criterion ASM
''' 1.1.8 (ver.2.) Satellites for which coordination has been effected or is not required under the provisions of Nos. 9.17 and 9.18 (published under Section V of Article S9) ASM
''' 1.1.11 Satellite Networks for which coordination has been effected or is not required under the provisions of and Nos. 9.27 and 9.36 (published under Section VII of Article S9) ASM
''' </summary>
#Enable Warning BC42300 ' XML comment block must immediately precede the language element to which it applies.
Public Interface interfaceSpaceStationSA
    Inherits System.ICloneable
    Inherits System.IComparable(Of interfaceSpaceStationSA)
    Property blnCoPolar As Boolean

    ''' <summary>
    ''' Nullable, so Nothing is a third outcome besides inside and outside, and callers must handle
    ''' it.
    ''' </summary>
    Function InsideSA(location As PointF) As Boolean?

    Function lstInsideSA(points As List(Of PointF), objProgress As IProgress(Of ProgressEventArgs), ct As Threading.CancellationToken) As List(Of PointF)

    ''' <summary>
    ''' blnIncludeBorder decides whether points on the border join the grid.
    ''' </summary>
    Function Grid(resolution As GridResolution, objProgress As IProgress(Of ProgressEventArgs), blnIncludeBorder As Boolean, ct As Threading.CancellationToken) As List(Of PointF)

    Function CountriesInside() As List(Of String)
    Function ToString() As String

    Function Clone() As interfaceSpaceStationSA

    Function Test() As String

    Function OrbitalPosition() As Single
    Function MoveOrbitalPosition(sngPos As Single) As interfaceSpaceStationSA
    Function SANumber() As String
    Function SAName() As String


End Interface

''' <summary>
''' Spacing runs from VeryHigh at 0.1 degree (value 0) to Low at 1 degree (value 3). Halving the
''' spacing roughly quadruples the number of grid points.
''' </summary>
Public Enum GridResolution As Byte

    ''' <summary>
    ''' 0.1degree resultion
    ''' </summary>
    VeryHigh

    ''' <summary>
    ''' 0.25degree resultion
    ''' </summary>
    High

    ''' <summary>
    ''' 0.5degree resultion
    ''' </summary>
    Medium

    ''' <summary>
    ''' 1degree resultion
    ''' </summary>
    Low

End Enum

End Namespace
