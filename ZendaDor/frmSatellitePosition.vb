Public Class frmSatellitePosition

    ''' <summary>
    ''' The satellite's position (in degrees E). 
    ''' Positive numbers in the East - West Direction imply satellites are located east of the specified
    ''' longitude. Negative numbers in the East - West Direction imply satellites are located west of the
    ''' specified longitude.
    ''' </summary>
    Public ReadOnly Property Position() As Single
        Get
            ' CSng throws InvalidCastException on text that is not numeric, including an empty
            ' box. ValidateData relies on that exception.
            Return Correct(CSng(txtPos.Text))
        End Get
    End Property

    ''' <summary>
    ''' Initialize the Form
    ''' </summary>
    ''' <param name="obj">The satellite position (in degrees E)</param>
    Public Sub Initialize(ByVal obj As Single)
        txtPos.Text = obj.ToString()
    End Sub

    ''' <summary>
    ''' Folds any angle into -180 to 180. VB Mod keeps the sign of the dividend, so after it x lies
    ''' between -360 and 360 and one shift of 360 is enough. For example, 350 gives -10, -200 gives
    ''' 160 and 540 gives 180.
    ''' </summary>
    Private Function Correct(ByVal x As Single) As Single
        x = x Mod 360
        If x < -180 Then
            x = x + 360
        End If
        If x > 180 Then
            x = x - 360
        End If
        Return x
    End Function

    Private Sub ValidateData()
        '  Check Common Data
        err.SetError(txtPos, "")
        Try
            ' Position is read only to test the conversion; the value is discarded.
            Dim f As Single = Me.Position
        Catch ex As System.Exception When TypeOf ex Is System.InvalidCastException OrElse TypeOf ex Is System.OverflowException
            Me.err.SetError(txtPos, "Unable to convert '" & _
                                     txtPos.Text & "' to numeric data.")

        End Try

        btnOK.Enabled = Not IsError()
    End Sub

    ''' <summary>
    ''' Check if there is an Error In the Dialog
    ''' </summary>
    ''' <returns>TRUE if there is an Error
    ''' FALSE otherwise</returns>
    Private Function IsError() As Boolean
        If err.GetError(txtPos) <> "" Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub frm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles MyBase.Shown
        Main.APP_SETTINGS.LoadFormSettings(Me, Me.Name, False)
        txtPos.Focus()
        txtPos.SelectAll()
    End Sub

    Private Sub frm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If DialogResult = Windows.Forms.DialogResult.OK Then
            ' A close with OK is refused while an error is set. The layout is saved only on an
            ' accepted OK, never on Cancel.
            e.Cancel = IsError()
            If Not e.Cancel Then
                Main.APP_SETTINGS.SaveFormSettings(Me, Me.Name, False, False)
            End If
        End If
    End Sub

    Private Sub txtPos_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPos.TextChanged
        ValidateData()
    End Sub

End Class
