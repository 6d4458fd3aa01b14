''' <summary>
''' A dialog that collects an orbital arc in degrees, a date range and a period in days, and
''' re-checks all three on every edit. Callers run Initialize before showing it: Initialize loads
''' the last values saved under the form's name, with defaults for values never saved, and sets the
''' OK button's state. Each change to an input re-runs ValidateData, which marks bad fields in the
''' error provider and enables OK only when every check passes. Closing with OK saves the inputs for
''' next time. Callers then read the parsed values through the read-only properties.
''' </summary>
Public Class frmTLEOrbPosAnalysis

    ''' <summary>
    ''' Only checks that both boxes parse, not range or order, and returns Nothing if either fails.
    ''' ValidateData keeps OK disabled in those cases.
    ''' </summary>
    Public ReadOnly Property OrbArc As Tuple(Of Single, Single)
        Get
            Dim val1, val2 As Single
            If Single.TryParse(txtOrbArcStart.Text, val1) AndAlso Single.TryParse(txtOrbArcStop.Text, val2) Then
                Return New Tuple(Of Single, Single)(val1, val2)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property DateRange As Tuple(Of Date, Date)
        Get
            Return New Tuple(Of Date, Date)(dateRangeStart.Value, dateRangeStop.Value)
        End Get
    End Property

    ''' <summary>
    ''' Returns 0 when the text is not a number, so 0 cannot be told apart from a failed parse here.
    ''' </summary>
    Public ReadOnly Property Period As Single
        Get
            Dim val As Single
            If Single.TryParse(txtPeriod.Text, val) Then
                Return val
            Else
                Return 0
            End If
        End Get
    End Property

    Public Sub Initialize()

        'set the form icon
        Icon = My.Resources.report_icon

        'load previous settings 
        txtOrbArcStart.Text = APP_SETTINGS.LoadSetting(Of String)(Me.Name & ":ARCSTART", "-0.5")
        txtOrbArcStop.Text = APP_SETTINGS.LoadSetting(Of String)(Me.Name & ":ARCSTOP", "0.5")
        dateRangeStart.Value = APP_SETTINGS.LoadSetting(Of Date)(Me.Name & ":DATESTART", Now.AddYears(-1))
        dateRangeStop.Value = APP_SETTINGS.LoadSetting(Of Date)(Me.Name & ":DATESTOP", Now)
        txtPeriod.Text = APP_SETTINGS.LoadSetting(Of String)(Me.Name & ":PERIOD", "5")
        ' Setting the controls above can already raise the change handlers, but this call sets
        ' OK's state even when none of the loaded values differ from the current ones.
        btnOK.Enabled = ValidateData()
    End Sub

    ''' <summary>
    ''' Runs every check rather than stopping at the first failure, so each bad control shows its
    ''' own message. Each control's error is cleared before its checks, so a fixed field loses its
    ''' marker.
    ''' </summary>
    Private Function ValidateData() As Boolean

        ValidateData = True

        err.SetError(txtOrbArcStart, "")
        Dim val1, val2 As Single
        If Not Single.TryParse(txtOrbArcStart.Text, val1) Then
            err.SetError(txtOrbArcStart, "Please specify a numeric value")
            ValidateData = False
        ElseIf val1 < -180 OrElse val1 > 180 Then
            err.SetError(txtOrbArcStart, "Please specify a value between -180 and 180")
            ValidateData = False
        End If

        err.SetError(txtOrbArcStop, "")
        If Not Single.TryParse(txtOrbArcStop.Text, val2) Then
            err.SetError(txtOrbArcStop, "Please specify a numeric value")
            ValidateData = False
        ElseIf val2 < -180 OrElse val2 > 180 Then
            err.SetError(txtOrbArcStop, "Please specify a value between -180 and 180")
            ValidateData = False
        End If

        ' Both boxes are parsed again here, so the order check runs only when both are numbers.
        ' Its message replaces any earlier one on the stop box. For example, start 10 and stop 5
        ' fails here.
        If Single.TryParse(txtOrbArcStart.Text, val1) AndAlso Single.TryParse(txtOrbArcStop.Text, val2) AndAlso val1 > val2 Then
            err.SetError(txtOrbArcStop, "Please specify a value greater than or equal to the start of the orbital arc")
            ValidateData = False
        End If

        err.SetError(dateRangeStop, "")
        ' Equal dates fail as well, since a result of zero counts.
        If Date.Compare(dateRangeStart.Value, dateRangeStop.Value) >= 0 Then
            err.SetError(dateRangeStop, "Please specify a stop date later than the start date")
            ValidateData = False
        End If

        err.SetError(txtPeriod, "")
        Dim val As Single
        If Not Single.TryParse(txtPeriod.Text, val) Then
            err.SetError(txtPeriod, "Please specify a numeric value")
            ValidateData = False
        ElseIf val < 0 Then
            err.SetError(txtPeriod, "Please specify a value between -180 and 180")
            ValidateData = False
        ElseIf val > DateDiff(DateInterval.Day, dateRangeStart.Value, dateRangeStop.Value) Then
            err.SetError(txtPeriod, "Please specify a value less than the specified date range")
            ValidateData = False
        End If
    End Function

    Private Sub frm_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        'load form settings
        APP_SETTINGS.LoadFormSettings(Me, Me.Name, False)
    End Sub

    Private Sub frm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        ' Inputs are saved only on OK, so cancelling keeps the previous values. The window layout
        ' is saved either way.
        If DialogResult = DialogResult.OK Then
            'save all the dialog settings
            APP_SETTINGS.SaveSetting(Me.Name & ":ARCSTART", txtOrbArcStart.Text, False)
            APP_SETTINGS.SaveSetting(Me.Name & ":ARCSTOP", txtOrbArcStop.Text, False)
            APP_SETTINGS.SaveSetting(Me.Name & ":DATESTART", dateRangeStart.Value, False)
            APP_SETTINGS.SaveSetting(Me.Name & ":DATESTOP", dateRangeStop.Value, False)
            APP_SETTINGS.SaveSetting(Me.Name & ":PERIOD", txtPeriod.Text, False)
        End If

        'save form settings and size
        APP_SETTINGS.SaveFormSettings(Me, Me.Name, False, False)
    End Sub

    Private Sub txt_TextChanged(sender As Object, e As EventArgs) Handles txtOrbArcStart.TextChanged, txtOrbArcStop.TextChanged, dateRangeStop.ValueChanged, dateRangeStart.ValueChanged, txtPeriod.TextChanged
        btnOK.Enabled = ValidateData()
    End Sub

End Class
