''' <summary>Asks for an earth station's name and location (degrees).</summary>
Public Class frmEarthStation
    Inherits frmValueDialog

    ''' <summary>
    ''' These controls exist only after Initialize runs, and every property reads from them.
    ''' </summary>
    Private txtName As TextBox
    Private numLong As NumericUpDown
    Private numLat As NumericUpDown

    Public ReadOnly Property ESName As String
        Get
            Return txtName.Text
        End Get
    End Property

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

    Public Sub Initialize(ByVal strName As String, ByVal location As PointF, ByVal strTitle As String)
        Text = strTitle
        txtName = AddRow("Name:", New TextBox With {.Text = strName})
        ' Longitude comes from location.X and latitude from location.Y, each limited to its valid
        ' range and given four decimals.
        numLong = AddNumber("Longitude (°E):", -180, 180, 4, location.X)
        numLat = AddNumber("Latitude (°N):", -90, 90, 4, location.Y)
    End Sub
End Class
