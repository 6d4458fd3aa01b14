''' <summary>
''' Dialog that edits a service area's name and number, rejecting names over twenty characters,
''' numbers that fail integer conversion, and numbers already in the caller's list. Each text change
''' runs ValidateData, which records problems on the error provider. IsError reads those messages
''' back, so the provider's messages decide both whether OK is enabled and whether closing with OK
''' is allowed.
''' </summary>
Public Class frmSA

    ' List of Service Area Numbers used to prevent duplication
    Private lstNumbers As New List(Of String)

    Public ReadOnly Property SAName() As String
        Get
            Return txtName.Text
        End Get
    End Property

    Public ReadOnly Property Number() As String
        Get
            ' CInt normalizes the text, so "007" becomes "7". Non-numeric text raises
            ' InvalidCastException and values beyond the Int32 range raise OverflowException;
            ' ValidateData catches both.
            Return CInt(txtNumber.Text).ToString
        End Get
    End Property

    Public Sub Initialize(ByVal lstNum As List(Of String), ByVal obj As ITUAPI.GIMS.ServiceArea_Data, ByVal strTitle As String)
        ' The list is assigned before the text boxes are filled, because setting their text fires
        ' TextChanged, which validates against this list.
        lstNumbers = lstNum
        Me.Text = strTitle
        txtName.Text = obj.Name
        txtNumber.Text = obj.Number
    End Sub

    Private Sub ValidateData()
        ' Clear error
        err.SetError(txtName, "")

        ' Check length
        If txtName.Text.Length > 20 Then err.SetError(txtName, "Service Area Name must be twenty characters or less.")

        ' Clear error
        err.SetError(txtNumber, "")

        ' Only the two conversion exceptions are caught; any other exception propagates to the
        ' caller.
        Try
            ' Check if number exists in list
            If lstNumbers.Contains(Number) Then err.SetError(txtNumber, "The Service Area Number specified is already included in this database. Please choose a Service Area Number that does not already exist.")

            ' Catch any conversion error
        Catch ex As System.Exception When TypeOf ex Is System.InvalidCastException OrElse TypeOf ex Is System.OverflowException
            ' Conversion error
            err.SetError(txtNumber, "Unable to convert '" & txtNumber.Text & "' to a Service Area Number.")
        End Try

        ' Result
        btnOK.Enabled = Not IsError()
    End Sub

    Private Function IsError() As Boolean
        ' Check name field
        If err.GetError(txtName) <> "" Then Return True
        If err.GetError(txtNumber) <> "" Then Return True

        ' No issues
        Return False
    End Function

    Private Sub frm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Load from settings
        APP_SETTINGS.LoadFormSettings(Me, Me.Name, False)

        txtName.Focus()
        txtName.SelectAll()
    End Sub

    Private Sub frm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only an OK result is checked: an invalid form stays open, and settings are saved only
        ' when it closes without errors.
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            ' Set cancel
            e.Cancel = IsError()

            ' Save settings
            If Not e.Cancel Then APP_SETTINGS.SaveFormSettings(Me, Me.Name, False, False)
        End If
    End Sub

    Private Sub txt_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtName.TextChanged, txtNumber.TextChanged
        ' Validate data
        ValidateData()
    End Sub

End Class
