''' <summary>
''' Edits a set of frequency ranges as text, one 'start,stop' range in MHz a line. Opened by the
''' property grid's FrequencyEditor.
''' </summary>
Public Class frmFrequencies
    Private blnInitializing As Boolean = True

    ''' <summary>
    ''' The ranges of the valid lines, merged.
    ''' </summary>
    Public ReadOnly Property Data() As Frequencies
        Get
            Return TextToFrequencies(txtData.Text, Nothing)
        End Get
    End Property

    Public Sub Initialize(ByVal strTitle As String, ByVal obj As Frequencies)
        Me.Text = strTitle
        Dim sep As String = Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator
        Dim lstLines As New List(Of String)
        If obj IsNot Nothing Then
            For Each f In obj.Data
                lstLines.Add(f.Minimum(Frequency.enumType.MHz).ToString(Globalization.CultureInfo.InvariantCulture) & sep & f.Maximum(Frequency.enumType.MHz).ToString(Globalization.CultureInfo.InvariantCulture))
            Next
        End If
        txtData.Text = Join(lstLines.ToArray, vbCrLf)
        btnOK.Enabled = ValidateData()
        blnInitializing = False
    End Sub

    ''' <summary>
    ''' Blank lines are ignored. A line without two numbers, or with a stop below its start, is
    ''' counted in intSkipped.
    ''' </summary>
    Public Shared Function TextToFrequencies(ByVal strText As String, ByRef intSkipped As Integer) As Frequencies
        Dim lst As New List(Of Frequency)
        intSkipped = 0
        For Each strLine In Split(strText, vbCrLf)
            If strLine.Trim = "" Then Continue For
            Dim parts = Split(strLine, Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator)
            Try
                If parts.Length <> 2 Then Throw New FormatException
                Dim f As New Frequency(parts(0).Trim, parts(1).Trim, Frequency.enumType.MHz)
                If f.Max < f.Min Then Throw New FormatException
                lst.Add(f)
            Catch ex As Exception
                intSkipped += 1
            End Try
        Next
        Return New Frequencies(lst, True, 0)
    End Function

    Private Function ValidateData() As Boolean
        err.SetError(txtData, "")
        Dim intSkipped As Integer = 0
        Dim freqs As Frequencies = TextToFrequencies(txtData.Text, intSkipped)
        If intSkipped > 0 Then
            err.SetError(txtData, intSkipped.ToString() & " line(s) could not be read. Each line needs a start and a stop frequency in MHz, the stop not below the start.")
            Return False
        ElseIf freqs.IsEmpty Then
            err.SetError(txtData, "No data specified")
            Return False
        End If
        Return True
    End Function

    Private Sub txtData_TextChanged(sender As Object, e As EventArgs) Handles txtData.TextChanged
        If blnInitializing Then Return
        btnOK.Enabled = ValidateData()
    End Sub
End Class
