''' <summary>
''' Dialog that collects a contour gain and an elevation angle. Initialize fills the boxes, each
''' edit re-runs validation through the error provider, and OK is enabled only while neither box has
''' an error. The Gain and Elevation properties parse the box text on every read, and closing with
''' OK is refused while an error remains.
''' </summary>
Public Class frmContourElevation


    Public ReadOnly Property Gain() As Single
        Get
            ' Text that cannot be parsed throws here; ValidateData catches both exception types
            ' that CSng raises.
            Return CSng(txtGain.Text)
        End Get
    End Property

    Public ReadOnly Property Elevation() As Single
        Get
            Return CSng(txtElevation.Text)
        End Get
    End Property


    Public Sub Initialize(ByVal obj As ITUAPI.GIMS.Elements.Contour, ByVal strTitle As String)
        Me.Text = strTitle

        txtGain.Text = obj.gain.ToString
        ' The elevation always starts at 0 and is not taken from the contour.
        txtElevation.Text = 0.ToString
    End Sub

    Private Sub ValidateData()

        'Gain
        err.SetError(txtGain, "")
        Try
            Dim fVal As Single = Me.Gain
            ' The range is inclusive from -999 to 0, so -3 passes while 1 or -1000 sets an error.
            If fVal < -999 OrElse fVal > 0 Then
                err.SetError(txtGain, "The specified gain value must be between 0 and -999")
            End If
        Catch ex As System.Exception When TypeOf ex Is System.InvalidCastException OrElse TypeOf ex Is System.OverflowException
            err.SetError(txtGain, "Unable to convert '" + txtGain.Text + "' to numeric data.")
        End Try

        'Elevation
        err.SetError(txtElevation, "")
        Try
            Dim fVal As Single = Me.Elevation
            If fVal < 0 OrElse fVal > 90 Then
                err.SetError(txtElevation, "The specified elevation angle value must be between 0 and 90")
            End If
        Catch ex As System.Exception When TypeOf ex Is System.InvalidCastException OrElse TypeOf ex Is System.OverflowException

            err.SetError(txtElevation, "Unable to convert '" + txtElevation.Text + "' to numeric data.")
        End Try

        btnOK.Enabled = (Not Me.IsError)

    End Sub

    Private Function IsError() As Boolean

        If err.GetError(txtGain) <> "" Then Return True
        If err.GetError(txtElevation) <> "" Then Return True

        Return False

    End Function



    Private Sub frm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        APP_SETTINGS.LoadFormSettings(Me, Me.Name, False)

        txtGain.Focus()
        txtGain.SelectAll()

    End Sub

    Private Sub frm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            ' This guards an OK close even if OK was somehow enabled, and form settings are saved
            ' only when the close is allowed.
            e.Cancel = Me.IsError
            If Not e.Cancel Then APP_SETTINGS.SaveFormSettings(Me, Me.Name, False, False)
        End If
    End Sub

    Private Sub txt_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtGain.TextChanged, txtElevation.TextChanged
        ValidateData()
    End Sub

End Class
