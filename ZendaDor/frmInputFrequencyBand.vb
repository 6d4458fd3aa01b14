Public Class frmInputFrequencyBand
    Public Data As FrequencyBands.Band

    ''' <summary>
    ''' Saves object information for frequency band data
    ''' </summary>
    ''' <param name="strTitle">Title of dialog box</param>
    ''' <param name="obj">FrequencyBands.Band object</param>
    Public Sub Initialize(ByVal strTitle As String, ByVal obj As FrequencyBands.Band)
        Text = strTitle
        ' Data must be assigned before the text boxes are filled, because each assignment below
        ' raises TextChanged, which runs ValidateData and writes into Data.
        Data = obj.Clone
        txtName.Text = obj.Name
        ' Stored values are in Hz and shown in MHz, e.g. 1575420000 is shown as 1575.42.
        txtStartFreq.Text = (obj.startFreq / 1000000).ToString
        txtStopFreq.Text = (obj.stopFreq / 1000000).ToString
    End Sub

    ''' <summary>
    ''' Validates data on the screen. Anytime data is incorrect, show in the error provider.
    ''' This will disable the OK button.
    ''' </summary>
    Private Sub ValidateData()

        ' Set data name if valid
        err.SetError(txtName, "")
        If txtName.Text.Length > 20 Then
            err.SetError(txtName, "Name must be twenty characters or less.")
        ElseIf txtName.Text.Length = 0 Then
            err.SetError(txtName, "Name must be at least one character long.")
        Else
            ' Data changes only for valid input, so while an error is shown Data keeps the last
            ' valid value.
            Data.Name = txtName.Text
        End If

        Dim D As Double

        ' VALIDATE START FREQUENCY
        err.SetError(txtStartFreq, "")
        If txtStartFreq.Text = "" Then
            err.SetError(txtStartFreq, "Start Frequency must be a value greater than or equal to zero.")
        Else
            If Double.TryParse(txtStartFreq.Text, D) Then ' It's numeric
                If D < 0 Then ' It's negative
                    err.SetError(txtStartFreq, "Start Frequency must be a value greater than or equal to zero.")
                ElseIf Not (D * 1000000 < Long.MaxValue) Then
                    err.SetError(txtStartFreq, "Start Frequency is too large.")
                Else
                    ' Converts MHz to Hz, e.g. 2.4 becomes 2400000. CLng rounds to the nearest
                    ' whole number and throws an OverflowException if the product exceeds the Long
                    ' range.
                    Data.startFreq = CLng(D * 1000000)
                End If
            Else
                err.SetError(txtStartFreq, "Start Frequency must be a numeric value greater than or equal to zero.")
            End If
        End If

        ' VALIDATE STOP FREQUENCY
        err.SetError(txtStopFreq, "")
        If txtStopFreq.Text = "" Then
            err.SetError(txtStopFreq, "Stop Frequency must be a value greater than or equal to zero.")
        Else
            If Double.TryParse(txtStopFreq.Text, D) Then ' It's numeric
                If D < 0 Then ' It's negative
                    err.SetError(txtStopFreq, "Stop Frequency must be a value greater than or equal to zero.")
                ElseIf Not (D * 1000000 < Long.MaxValue) Then
                    err.SetError(txtStopFreq, "Stop Frequency is too large.")
                Else
                    Data.stopFreq = CLng(D * 1000000)
                    ' VALIDATE STOP FREQ > START FREQ
                    If Data.stopFreq <= Data.startFreq Then
                        err.SetError(txtStopFreq, "Stop Frequency must be greater than start frequency.")
                    End If
                End If
            Else
                err.SetError(txtStopFreq, "Stop Frequency must be a numeric value greater than or equal to zero.")
            End If
        End If

        ' Enable or Disable OK button
        btnOK.Enabled = Not IsError()

    End Sub

    ''' <summary>
    ''' Validates data on screen before closing
    ''' </summary>
    ''' <returns>TRUE if any values are outside range or set incorrectly</returns>
    ''' <remarks>Errors detected if error provider populated</remarks>
    Private Function IsError() As Boolean
        ' VALIDATE NAME
        If err.GetError(txtName) <> "" Then
            ' An empty error string means the field passed ValidateData.
            Return True
        ElseIf err.GetError(txtStartFreq) <> "" Then ' START FREQ
            Return True
        ElseIf err.GetError(txtStopFreq) <> "" Then ' STOP FREQUENCY
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Shows form and reloads settings
    ''' </summary>
    Private Sub frm_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown

        ' Load settings
        APP_SETTINGS.LoadFormSettings(Me, Name, False)

        txtName.Focus()
        txtName.SelectAll()

    End Sub

    ''' <summary>
    ''' Closes form if OK button, otherwise cancels
    ''' </summary>
    Private Sub frm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Close the form if OK was pressed
        If DialogResult = Windows.Forms.DialogResult.OK Then
            ' Blocks closing with OK while any error is set; settings are saved only when an OK
            ' close goes through.
            e.Cancel = IsError()

            ' Save settings
            If e.Cancel = False Then
                APP_SETTINGS.SaveFormSettings(Me, Name, False, False)
            End If
        End If
    End Sub

    ' GUI UPDATE
    Private Sub txt_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtName.TextChanged, txtStartFreq.TextChanged, txtStopFreq.TextChanged
        ValidateData()
    End Sub

End Class
