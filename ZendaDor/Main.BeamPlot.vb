Partial Public Module Main

    ''' <summary>
    ''' The world map the beam plots draw: border lines (longitude, latitude in radians) of every
    ''' country the IDWM holds, thinned to Options.WorldMapDensity points per degree. Empty while
    ''' the IDWM is not available.
    ''' </summary>
    Public WORLD_MAP As New List(Of List(Of PointF))

    ''' <summary>
    ''' Builds WORLD_MAP from ITU_IDWM. The countries are those visible from four GSO positions 90
    ''' degrees apart, which together see the whole earth.
    ''' </summary>
    Public Sub LoadWorldMap()
        Dim map As New List(Of List(Of PointF))
        If ITU_IDWM IsNot Nothing Then
            Dim density As Byte = Options.Options.WorldMapDensity
            Dim minStep As Double = If(density > 0, Math.PI / 180 / density, 0)
            Try
                ITU_IDWM.Lock()
                Dim codes As New SortedSet(Of String)
                For lng As Integer = -90 To 180 Step 90
                    codes.UnionWith(ITU_IDWM.SpaceCountriesVisible(CSng(lng * Math.PI / 180), 0))
                Next
                For Each code In codes
                    For Each seg In ITU_IDWM.RetrieveCountrySegments(code)
                        Dim line As New List(Of PointF)
                        For Each pt In seg.Points
                            ' A point closer than minStep to the last kept one is dropped, except the last.
                            If line.Count = 0 OrElse pt = seg.Points.Last OrElse
                               Math.Abs(pt.X - line.Last.X) + Math.Abs(pt.Y - line.Last.Y) >= minStep Then line.Add(pt)
                        Next
                        If line.Count > 1 Then map.Add(line)
                    Next
                Next
            Finally
                ITU_IDWM.UnLock()
            End Try
        End If
        WORLD_MAP = map
    End Sub

End Module
