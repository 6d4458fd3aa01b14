''' <summary>Asks for a point's longitude and latitude (degrees).</summary>
Public Class frmGridPoint
    Inherits frmValueDialog

    Private numLong As NumericUpDown
    Private numLat As NumericUpDown

    Public ReadOnly Property Longitude As Single
        Get
            Return CSng(numLong.Value)
        End Get
    End Property

    Public ReadOnly Property Latitude As Single
        Get
            Return CSng(numLat.Value)
        End Get
    End Property

    ''' <summary>
    ''' Must run before Longitude or Latitude is read; it creates their fields.
    ''' </summary>
    Public Sub Initialize(ByVal pt As PointF, ByVal strTitle As String)
        Text = strTitle
        ' AddNumber clamps the start value, so 200 shows as 180; four decimals give steps of
        ' 0.0001.
        numLong = AddNumber("Longitude (°E):", -180, 180, 4, pt.X)
        numLat = AddNumber("Latitude (°N):", -90, 90, 4, pt.Y)
    End Sub
End Class
