''' <summary>
''' A dialog that collects a minimum and maximum frequency in a single unit and validates them on
''' every keystroke. It exposes the parsed values and a Frequency built from them. Initialize must
''' run before the form is shown, because it sets the title, the unit and the default values. Each
''' edit re-runs PerformValidation, which sets or clears error-provider marks and then lets
''' ValidateData subscribers report a custom error. OK is enabled only while no mark remains.
''' </summary>
Public Class frmInputFrequency

    Public KEY As String
    Dim typ As Frequency.enumType

    Public ReadOnly Property Minimum As Single
        Get
            ' CType from non-numeric text throws InvalidCastException, and PerformValidation
            ' relies on that to detect bad input.
            Return CType(txtMin.Text, Single)
        End Get
    End Property
    Public ReadOnly Property Maximum As Single
        Get
            Return CType(txtMax.Text, Single)
        End Get
    End Property
    Public ReadOnly Property Frequency As Frequency
        Get
            ' The raw text is passed on, so the Frequency constructor does its own conversion and
            ' may also throw InvalidCastException.
            Return New Frequency(txtMin.Text, txtMax.Text, typ)
        End Get
    End Property

    Public Event ValidateData As EventHandler(Of ValidateEventArgs)
    Public Sub Initialize(strTitle As String, strLabelTitle As String, freqDefault As Frequency, Optional typFreq As Frequency.enumType = Frequency.enumType.MHz, Optional strKey As String = "")
        KEY = strKey
        Me.Text = strTitle
        lbl.Text = strLabelTitle
        typ = typFreq
        lblUnit.Text = Frequency.FreqTypeToString(typ)
        txtMin.Text = freqDefault(typ).ToString()
        txtMax.Text = freqDefault.Maximum(typ).ToString()

    End Sub
    Protected Overridable Sub OnValidateData(e As ValidateEventArgs)
        RaiseEvent ValidateData(Me, e)
    End Sub
    Private Sub PerformValidation()
        err.SetError(txtMin, "")
        Try
            Dim temp As Single = Minimum
        Catch ex As InvalidCastException
            err.SetError(txtMin, "Unable to convert '" & txtMin.Text & "' to numeric data.")
        End Try

        err.SetError(txtMax, "")
        Try
            Dim temp As Single = Maximum
        Catch ex As InvalidCastException
            err.SetError(txtMax, "Unable to convert '" & txtMax.Text & "' to numeric data.")
        End Try

        err.SetError(lblUnit, "")
        Try
            ' The Frequency is built only when both numbers parsed, so a failure already marked on
            ' a box is not reported again against the unit label.
            If err.GetError(txtMin) = "" AndAlso err.GetError(txtMax) = "" Then
                Dim temp = Frequency
            End If
        Catch ex As InvalidCastException
            err.SetError(lblUnit, ex.Message)
        End Try

        If Not IsError() Then
            Dim args As New ValidateEventArgs("")
            OnValidateData(args)
            ' The subscriber's message, where an empty string clears the mark, is shown on txtMin
            ' so that it still counts in IsError.
            err.SetError(txtMin, args.strError)
        End If

        ' Once the custom check has run, OK follows the combined state of all three marks.
        btnOK.Enabled = Not IsError()


    End Sub
    Private Function IsError() As Boolean
        If err.GetError(txtMin) <> "" Then
            Return True
        ElseIf err.GetError(txtMax) <> "" Then
            Return True
        ElseIf err.GetError(lblUnit) <> "" Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub frm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        APP_SETTINGS.LoadFormSettings(Me, Me.Name, False)
        txtMin.Focus() : txtMin.SelectAll()
    End Sub
    Private Sub frm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            ' When the dialog is closed with OK while any mark is set, the close is cancelled and
            ' the dialog stays open. Settings are saved only on a successful OK close.
            e.Cancel = IsError()
            If Not e.Cancel Then
                APP_SETTINGS.SaveFormSettings(Me, Me.Name, False, False)
            End If
        End If
    End Sub

    Private Sub txt_TextChanged(sender As Object, e As EventArgs) Handles txtMax.TextChanged, txtMin.TextChanged
        PerformValidation()
    End Sub

    Public Class ValidateEventArgs
        Inherits EventArgs
        Public Property strError As String

        Public Sub New(_strError As String)
            strError = _strError
        End Sub

    End Class
End Class
