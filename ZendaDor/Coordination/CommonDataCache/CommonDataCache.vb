' Memoises co-polar antenna gain lookups for each associated earth station. Each list holds one
' helper per station object and finds it by reference identity. ESLookupGain caches gains keyed on
' the rounded off-axis angle. ESInterpolateGain converts a non-custom antenna to a custom pattern
' once and then reuses it. Both reject NaN angles and stations without a co-polar antenna.
Option Strict On

Namespace Coordination.CommonDataCache

    <Serializable> Public Class ESLookupGainList
        Inherits List(Of ESLookupGain)

        ''' <summary>
        ''' Returns the first entry whose station is the very same object (Is), not an equal copy,
        ''' and returns Nothing when no entry matches.
        ''' </summary>
        Public Overloads Function Find(ByVal es As Data.cAssociatedEarthStationData) As ESLookupGain
            For Each item As ESLookupGain In Me
                If item.es Is es Then Return item
            Next
            Return Nothing
        End Function
    End Class
    <Serializable> Public Class ESLookupGain
        Public es As Data.cAssociatedEarthStationData
        Public dict As New Dictionary(Of Double, Single?)
        Public useDefaultPattern As Boolean = False
        Public Property DecimalPlaces As Integer = 2
        Public Property CacheSize As Integer = 1000
        Public Sub New(ByVal _es As Data.cAssociatedEarthStationData)
            es = _es
        End Sub
        Public Function Gain(ByVal offaxisAngle As Single) As Single?
            If Double.IsNaN(offaxisAngle) Then Throw New CoordinationException("Off axis angle is not a valid number")
            If es.CoAntenna Is Nothing Then Throw New CoordinationException("No co-polar antenna found")

            ' Angles that round to the same value share one entry. With DecimalPlaces 2, both
            ' 1.234 and 1.226 become key 1.23, and the gain is taken at 1.23 rather than at the
            ' exact angle.
            Dim rounded As Double = Math.Round(offaxisAngle, DecimalPlaces)

            Dim res, val As Single?
            If dict.TryGetValue(rounded, val) Then
                res = val
            Else
                val = es.CoAntenna.Gain(CSng(rounded))
                ' Once CacheSize keys exist, new angles are still computed and returned but are
                ' not stored. A Nothing gain is cached like any other value.
                If dict.Count < CacheSize Then dict.Add(rounded, val)
                res = val
            End If
            Return res
        End Function
    End Class


    <Serializable> Public Class ESInterpolateGainList
        Inherits List(Of ESInterpolateGain)

        Public Overloads Function Find(ByVal es As Data.cAssociatedEarthStationData) As ESInterpolateGain
            For Each item As ESInterpolateGain In Me
                If item.es Is es Then Return item
            Next
            Return Nothing
        End Function
    End Class
    <Serializable> Public Class ESInterpolateGain
        Public es As Data.cAssociatedEarthStationData
        Public custom As Antenna_EarthStation.Custom = Nothing
        Public useDefaultPattern As Boolean = False
        Public Sub New(ByVal _es As Data.cAssociatedEarthStationData)
            es = _es
        End Sub
        Public Function Gain(ByVal offaxisAngle As Single) As Single?
            If Double.IsNaN(offaxisAngle) Then Throw New CoordinationException("Off axis angle is not a valid number")
            If es.CoAntenna Is Nothing Then Throw New CoordinationException("No co-polar antenna found")

            If TypeOf es.CoAntenna Is Antenna_EarthStation.Custom Then
                Return es.CoAntenna.Gain(offaxisAngle)
            Else
                ' The conversion is built on first use and kept, so later calls reuse it even if
                ' CoAntenna is replaced afterwards.
                If custom Is Nothing Then custom = es.CoAntenna.ToCustom
                Return custom.Gain(offaxisAngle)
            End If
        End Function
    End Class

End Namespace
