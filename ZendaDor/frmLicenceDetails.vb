''' <summary>Edits the licence holder's details and how the licence is registered.</summary>
Public Class frmLicenceDetails

    Private Sub frmLicenceDetails_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        txtUsername.Text = Options.Options.LicenceUsername
        txtEmail.Text = Options.Options.LicenceEmail
        ' An absent serial number is shown as an empty box.
        txtSN.Text = If(Options.Options.LicenceSN.HasValue, Options.Options.LicenceSN.Value.ToString, "")
        optOnline.Checked = (Options.Options.LicenceMethod = Options.GlobalRoutines.enumLicenceMethod.Online)
        ' Any licence method other than Online loads with Email selected.
        optEmail.Checked = Not optOnline.Checked
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Dim intSN As Integer
        ' All three fields are checked before returning, so every bad field shows its message at
        ' once. The e-mail test only looks for "@", so "a@" passes.
        err.SetError(txtUsername, If(txtUsername.Text.Trim = "", "Please enter your name.", ""))
        err.SetError(txtEmail, If(txtEmail.Text.Contains("@"), "", "Please enter a valid e-mail address."))
        ' A blank serial number is allowed. Otherwise it must parse as Integer, so "12.5" is
        ' refused. TryParse also fills intSN for saving below.
        err.SetError(txtSN, If(txtSN.Text.Trim = "" OrElse Integer.TryParse(txtSN.Text.Trim, intSN), "", "The serial number must be a whole number."))
        ' Nothing is saved unless every field passes.
        If err.GetError(txtUsername) <> "" OrElse err.GetError(txtEmail) <> "" OrElse err.GetError(txtSN) <> "" Then Return

        Options.Options.LicenceUsername = txtUsername.Text.Trim
        Options.Options.LicenceEmail = txtEmail.Text.Trim
        ' A blank box stores Nothing; otherwise the value parsed during validation is stored.
        Options.Options.LicenceSN = If(txtSN.Text.Trim = "", CType(Nothing, Integer?), intSN)
        Options.Options.LicenceMethod = If(optOnline.Checked, Options.GlobalRoutines.enumLicenceMethod.Online, Options.GlobalRoutines.enumLicenceMethod.Email)
        Me.DialogResult = DialogResult.OK
    End Sub
End Class
