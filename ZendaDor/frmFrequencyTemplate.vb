''' <summary>
''' Lets the user edit a frequency template as plain text, one entry per line, and converts between
''' text and template through frmFrequencyTemplates.TemplateToText and TemplateFromText. Initialize
''' must run first, because blnInitializing stops TextChanged from validating until it finishes.
''' After that, every edit re-parses the whole text. OK is enabled only when no line is skipped and
''' at least one entry results.
''' </summary>
Public Class frmFrequencyTemplate
    ''' <summary>
    ''' Stays True until Initialize ends, so the TextChanged raised when DisplayData sets
    ''' txtData.Text does not validate a second time; DisplayData validates explicitly instead.
    ''' </summary>
    Private blnInitializing As Boolean = True

    'Builds the template from the text entered by the user.
    Public ReadOnly Property Data() As Reports.FrequencyTemplate
        Get
            ' The skipped-line count is ignored here, so Data parses whatever text is present
            ' without checking it.
            Dim strLines = Split(txtData.Text, vbCrLf).ToList()
            Dim intSkippedLines As Integer = 0
            Return frmFrequencyTemplates.TemplateFromText(strLines, intSkippedLines)
        End Get
    End Property

    'Loads form with the provided data.
    Public Sub Initialize(data As Reports.FrequencyTemplate)
        lblData.Text = "Each line should specify a frequency and direction in the format: 'direction,start frequency,stop frequency'. " +
                       "The first line can specify the name of the template."

        DisplayData(data)

        blnInitializing = False
    End Sub

    Private Sub DisplayData(template As Reports.FrequencyTemplate)
        Dim strLines = frmFrequencyTemplates.TemplateToText(template)

        If strLines Is Nothing OrElse strLines.Count = 0 Then
            ' With no template lines, a sample entry in direction,start,stop form is shown using
            ' the current culture's list separator, for example "E,3400,4200" where the separator
            ' is a comma.
            txtData.Text = "E" + Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator +
                           "3400" + Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator + "4200"
        Else
            txtData.Text = Join(strLines.ToArray(), vbCrLf)
        End If

        btnOK.Enabled = ValidateData()
    End Sub

    Private Function ValidateData() As Boolean
        err.SetError(txtData, "")

        Dim strLines = Split(txtData.Text, vbCrLf).ToList()

        Dim intSkipped As Integer = 0
        Dim template = frmFrequencyTemplates.TemplateFromText(strLines, intSkipped)

        ' Skipped lines are checked first, so a single bad line disables OK even when other lines
        ' parsed.
        If intSkipped > 0 Then
            err.SetError(txtData, intSkipped.ToString() + " line(s) were skipped due to errors. " +
                         "Possible errors include: not including all required data items on a line, or incorrectly " +
                         "specifying the direction, or incorrectly specifying the start/stop frequency.")

            Return False
        ElseIf template Is Nothing OrElse template.Data Is Nothing OrElse template.Data.Count = 0 Then
            err.SetError(txtData, "No data specified")

            Return False
        End If

        Return True
    End Function

    ' /////////////
    ' /// DATA INPUT
    Private Sub frmMain_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Windows.Forms.Keys.F1  'user pressed the F1 key (Help)
                OpenHelp(Me, "Frequency Templates")
        End Select
    End Sub

    Private Sub txtData_TextChanged(sender As Object, e As EventArgs) Handles txtData.TextChanged
        If blnInitializing Then Return

        btnOK.Enabled = ValidateData()
    End Sub

    Private Sub frmFrequencyTemplate_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        txtData.Focus()
    End Sub
End Class
