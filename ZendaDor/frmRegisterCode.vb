''' <summary>Takes the registration code sent back for an e-mail registration request.</summary>
Public Class frmRegisterCode

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Dim strOld As String = Options.Options.LicenceData
        Options.Options.LicenceData = txtCode.Text.Trim
        ' The code is stored first so that ReadLicence checks it, and ModuleAvailable then tells
        ' whether it is accepted.
        Locking.ReadLicence()
        If Locking.ModuleAvailable Then
            Me.DialogResult = DialogResult.OK
        Else
            ' A rejected code is undone and the licence is read again, so the earlier licence
            ' stays in force.
            Options.Options.LicenceData = strOld
            Locking.ReadLicence()
            MessageBox(Me, "frmRegisterCode.Invalid", "Invalid Registration Code", frmMessage.enumMessage.typExclamation, "The registration code entered is not valid.")
        End If
    End Sub
End Class
