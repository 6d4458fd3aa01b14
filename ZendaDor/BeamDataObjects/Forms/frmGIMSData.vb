''' <summary>
''' Chooses a diagram in a GIMS database: the database (empty for the default one), the notice,
''' its network, administration and notification reason, the beam and its direction.
''' </summary>
Public Class frmGIMSData
    Inherits frmValueDialog

    ''' <summary>
    ''' This is the caller's database, or a new default one, and dB returns it when the file box is
    ''' left blank.
    ''' </summary>
    Private objDB As ITUAPI.GIMS.GIMSDB
    Private txtDB As TextBox
    Private numNotice As NumericUpDown
    Private txtNetwork As TextBox, txtAdmin As TextBox, txtNtfRsn As TextBox, txtBeam As TextBox
    Private cmbDirection As ComboBox

    Public Sub Initialize(ByVal typ As ITUAPI.GIMS.DiagramType, ByVal pol As ITUAPI.GIMS.Polarisation, ByVal _db As ITUAPI.GIMS.GIMSDB,
                          Optional ByVal noticeID As Integer = 0, Optional ByVal admin As String = "", Optional ByVal networkName As String = "",
                          Optional ByVal ntfRsn As String = "", Optional ByVal direction As ITUAPI.SHAPEDBEAM.Direction = ITUAPI.SHAPEDBEAM.Direction.Downlink,
                          Optional ByVal beam As String = "", Optional ByVal err As Object = Nothing)
        Text = "GIMS Diagram (" & typ.ToString & ", " & pol.ToString & ")"
        ' When no database is passed in, a new default GIMSDB is created.
        objDB = If(_db, New ITUAPI.GIMS.GIMSDB)
        ' Only a custom database shows its path, so for the default database the box stays empty
        ' and dB returns objDB unchanged.
        txtDB = AddRow("GIMS database file:", New TextBox With {.Text = If(objDB.dataSource = ITUAPI.GIMS.GIMSDB.enumDataSource.CustomGIMSDB, objDB.Path, "")})
        ' Notice IDs are whole numbers from 0 upward, and the default of 0 is allowed.
        numNotice = AddNumber("Notice ID:", 0, Integer.MaxValue, 0, noticeID)
        txtNetwork = AddRow("Network name:", New TextBox With {.Text = networkName})
        txtAdmin = AddRow("Administration:", New TextBox With {.Text = admin})
        txtNtfRsn = AddRow("Notification reason:", New TextBox With {.Text = ntfRsn})
        txtBeam = AddRow("Beam:", New TextBox With {.Text = beam})
        ' DropDownList prevents free text, so the selected item can only be one of the two
        ' directions added below.
        cmbDirection = AddRow("Direction:", New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList})
        cmbDirection.Items.AddRange({ITUAPI.SHAPEDBEAM.Direction.Uplink, ITUAPI.SHAPEDBEAM.Direction.Downlink})
        ' The boxed enum value is matched against the boxed items by value equality.
        cmbDirection.SelectedItem = direction
    End Sub

    Public ReadOnly Property dB As ITUAPI.GIMS.GIMSDB
        Get
            ' A non-blank path, after trimming, creates a new GIMSDB on every read, while a box
            ' holding only spaces counts as empty.
            If txtDB.Text.Trim <> "" Then Return New ITUAPI.GIMS.GIMSDB(txtDB.Text.Trim)
            Return objDB
        End Get
    End Property
    Public ReadOnly Property NoticeID As Integer
        Get
            Return CInt(numNotice.Value)
        End Get
    End Property
    Public ReadOnly Property NetworkName As String
        Get
            Return txtNetwork.Text
        End Get
    End Property
    Public ReadOnly Property Admin As String
        Get
            Return txtAdmin.Text
        End Get
    End Property
    Public ReadOnly Property NotificationReason As String
        Get
            Return txtNtfRsn.Text
        End Get
    End Property
    Public ReadOnly Property BeamName As String
        Get
            Return txtBeam.Text
        End Get
    End Property
    Public ReadOnly Property Direction As ITUAPI.SHAPEDBEAM.Direction
        Get
            ' The selected item is unboxed back to the Direction enum.
            Return CType(cmbDirection.SelectedItem, ITUAPI.SHAPEDBEAM.Direction)
        End Get
    End Property
End Class
