''' <summary>
''' Collects a name and value for a user variable and keeps OK disabled until both pass validation.
''' Initialize sets the caption and copies the dictionary's keys, so it should run before the user
''' types, because the uniqueness check reads that key list. Each text change reruns ValidateData,
''' which sets or clears the error messages and enables OK only when neither box has one. Closing
''' with OK validates again, cancels the close on error, and saves form settings only on success.
''' </summary>
Public Class frmInputUserVariable
    ''' <summary>
    ''' Holds only the keys passed to Initialize; the values are dropped, and Contains compares
    ''' names case-sensitively.
    ''' </summary>
    Private lstKeys As New List(Of String)

    Public Property VarName() As String
        Get
            Return txtName.Text
        End Get
        Set(ByVal value As String)
            txtName.Text = value
        End Set
    End Property
    Public Property Value() As String
        Get
            Return txtValue.Text
        End Get
        Set(ByVal value As String)
            txtValue.Text = value
        End Set
    End Property

    'Title & dictionary contains data to validate against.
    Public Sub Initialize(ByVal strTitle As String, ByVal dict As Dictionary(Of String, String))
        Me.Text = strTitle

        'Append values.
        lstKeys.Clear()
        For Each kvp As KeyValuePair(Of String, String) In dict
            lstKeys.Add(kvp.Key)
        Next
    End Sub

    Private Sub ValidateData()
        ' Clearing first keeps an old message from surviving valid text, and only the first
        ' failing rule shows; an empty name reports length, never uniqueness.
        err.SetError(txtName, "")
        If txtName.Text.Length > 20 Then
            err.SetError(txtName, "Name must be twenty characters or less.")
        ElseIf txtName.Text.Length = 0 Then
            err.SetError(txtName, "Name must be at least one character long.")
        ElseIf txtName.Text.Contains("%%") Then
            err.SetError(txtName, "Name cannot contain '%%' as this is used to identify values in custom reports.")
        ElseIf lstKeys.Contains(txtName.Text) Then
            err.SetError(txtName, "Name must be unique. This name has already been used.")
        End If

        err.SetError(txtValue, "")
        If txtValue.Text.Contains("%%") Then
            err.SetError(txtValue, "Value cannot contain '%%' as this is used to identify values in custom reports.")
        End If

        btnOK.Enabled = Not IsError()
    End Sub
    Private Function IsError() As Boolean
        If err.GetError(Me.txtName) <> "" Then Return True
        If err.GetError(Me.txtValue) <> "" Then Return True
        Return False
    End Function

    Private Sub frm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        'Settings.
        APP_SETTINGS.LoadFormSettings(Me, Me.Name, False)

        'Focus on name.
        txtName.Focus()
        txtName.SelectAll()
    End Sub
    Private Sub frm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'Save settings.
        If Me.DialogResult = DialogResult.OK Then
            ValidateData()
            ' A cancelled close keeps the dialog open; closes without OK skip validation and
            ' saving entirely.
            e.Cancel = IsError()
            If e.Cancel = False Then APP_SETTINGS.SaveFormSettings(Me, Me.Name, False, False)
        End If
    End Sub
    Private Sub txt_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtName.TextChanged, txtValue.TextChanged
        ValidateData()
    End Sub
End Class
