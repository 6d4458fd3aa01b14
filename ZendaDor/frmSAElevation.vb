' Dialog that collects a service region name and an elevation angle. Initialize supplies the names
' already in use and seeds the fields; after that, every edit reruns ValidateData, which sets or
' clears the error-provider messages and enables OK only when none remain. Closing with OK is
' cancelled while errors exist, and callers read SAName and Elevation afterwards.
Imports ITUAPI.GIMS.Elements

Public Class frmSAElevation

    Dim lstNames As New List(Of String)

    Public ReadOnly Property SAName() As String
        Get
            Return txtName.Text
        End Get
    End Property

    Public ReadOnly Property Elevation() As Single
        Get
            ' CSng throws InvalidCastException for non-numeric text, which ValidateData catches
            ' and reports.
            Return CSng(txtElevation.Text)
        End Get
    End Property

    Public Sub Initialize(ByVal lstSANames As List(Of String), ByVal obj As ServiceArea_Region, ByVal strTitle As String)
        ' Any name in this list is rejected as a duplicate by ValidateData.
        lstNames = lstSANames
        Me.Text = strTitle
        txtName.Text = obj.Name
        ' Changing these boxes raises TextChanged, so validation runs here whenever the new text
        ' differs from the old.
        txtElevation.Text = 0.ToString()
    End Sub

    Private Sub ValidateData()
        ' Check we have a valid name
        err.SetError(txtName, "")
        ' List.Contains uses exact, case-sensitive string equality, and a duplicate name takes
        ' precedence over the length check.
        If (lstNames.Contains(Me.SAName)) Then
            err.SetError(txtName, "The Service Region specified is already included in this beam. Please choose a Service Region Name that does not already exist.")
        ElseIf (txtName.Text.Length > 20) Then
            err.SetError(txtName, "The Service Region Name must be eight characters or less.")
        End If

        ' Check we have a valid elevation
        err.SetError(txtElevation, "")
        Try
            Dim f As Single = Me.Elevation
            ' Both bounds are allowed: 0 and 90 pass, while 90.5 or -1 fail.
            If ((f < 0) OrElse (f > 90)) Then
                err.SetError(txtElevation, "The specified elevation angle must be between 0 and 90")
            End If
        Catch ex As System.InvalidCastException
            Me.err.SetError(txtElevation, "Unable to convert '" & _
                                     txtElevation.Text & "' to numeric data.")

        End Try

        ' Disable OK button if there is one or more errors
        btnOK.Enabled = Not IsError()
    End Sub

    ''' <summary>
    ''' Check if there is an Error In the Dialog
    ''' </summary>
    ''' <returns>TRUE if there is an Error
    ''' FALSE otherwise</returns>
    Private Function IsError() As Boolean
        ' Any non-empty message counts as an error.
        If err.GetError(txtName) <> "" Then
            Return True
        ElseIf err.GetError(txtElevation) <> "" Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub frm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles MyBase.Shown
        Main.APP_SETTINGS.LoadFormSettings(Me, Me.Name, False)
        txtName.Focus()
        txtName.SelectAll()
    End Sub

    Private Sub frm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If DialogResult = Windows.Forms.DialogResult.OK Then
            ' Cancelling keeps the dialog open, so settings are saved only when OK is accepted.
            e.Cancel = IsError()
            If Not e.Cancel Then
                Main.APP_SETTINGS.SaveFormSettings(Me, Me.Name, False, False)
            End If
        End If
    End Sub

    Private Sub txt_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtName.TextChanged, txtElevation.TextChanged
        ValidateData()
    End Sub

End Class
