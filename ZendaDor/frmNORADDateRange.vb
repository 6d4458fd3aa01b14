''' <summary>
''' Dialog that collects a NORAD value and a date range, leaving the actual checks to whoever
''' handles ValidateData. Each edit of the text box or either date picker raises that event with
''' blank messages, shows the returned text through the error provider and enables OK only while no
''' error is set. Call Initialize before showing; an OK close is cancelled while errors remain, and
''' only a successful OK close saves form settings.
''' </summary>
Public Class frmNORADDateRange

#Region "Events"
    Public Event ValidateData As EventHandler(Of ValidateEventArgs)
#End Region

#Region "Properties"
    Public ReadOnly Property Norad() As String
        Get
            Return txtNorad.Text
        End Get
    End Property

    Public ReadOnly Property DateFrom() As DateTime
        Get
            Return Me.dtFrom.Value
        End Get
    End Property

    Public ReadOnly Property DateTo() As DateTime
        Get
            Return Me.dtTo.Value
        End Get
    End Property
#End Region

#Region "Methods and functions"
    Public Sub Initialize(ByVal strTitle As String, ByVal strNorad As String, ByVal dateFrom As DateTime, ByVal dateTo As Nullable(Of DateTime))
        Me.Text = strTitle
        Me.txtNorad.Text = strNorad
        Me.dtFrom.Value = dateFrom
        ' A missing end date falls back to the current time.
        If dateTo.HasValue = True Then
            Me.dtTo.Value = dateTo.Value
        Else
            Me.dtTo.Value = Now
        End If
    End Sub

    Protected Overridable Sub OnValidateData(e As ValidateEventArgs)
        RaiseEvent ValidateData(Me, e)
    End Sub

    Private Function IsError() As Boolean
        ' Only the text box and dtTo can carry errors, because date errors from either picker are
        ' attached to dtTo.
        If Me.err.GetError(Me.txtNorad) <> "" OrElse Me.err.GetError(Me.dtTo) <> "" Then
            Return True
        End If
        Return False
    End Function
#End Region

#Region "Form Handlers"
    Private Sub frm_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        APP_SETTINGS.LoadFormSettings(Me, Me.Name, False)
        Me.txtNorad.Focus()
    End Sub

    Private Sub frm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Other results, such as Cancel, close without validating and without saving settings.
        If Me.DialogResult = DialogResult.OK Then
            e.Cancel = IsError()
            If e.Cancel = False Then
                APP_SETTINGS.SaveFormSettings(Me, Me.Name, False, False)
            End If
        End If
    End Sub
#End Region

#Region "Controls Handlers"
    Public Class ValidateEventArgs
        Inherits EventArgs

        Public Property strErrorNorad As String
        Public Property strErrorDate As String

        Public Sub New(_strErrorNorad As String, _strErrorDate As String)
            strErrorNorad = _strErrorNorad
            strErrorDate = _strErrorDate
        End Sub
    End Class

    Private Sub dt_valueChanged(sender As Object, e As System.EventArgs) Handles dtFrom.ValueChanged, dtTo.ValueChanged
        ' Both messages start empty, so if no handler sets strErrorDate, the existing error on
        ' dtTo is cleared.
        Dim args As New ValidateEventArgs("", "")
        OnValidateData(args)
        Me.err.SetError(Me.dtTo, args.strErrorDate)

        Me.btnOK.Enabled = Not IsError()
    End Sub

    Private Sub txtNorad_TextChanged(sender As Object, e As System.EventArgs) Handles txtNorad.TextChanged
        Dim args As New ValidateEventArgs("", "")
        OnValidateData(args)
        ' strErrorDate is ignored here, so a date error returned by this call only appears after
        ' the next date change.
        Me.err.SetError(Me.txtNorad, args.strErrorNorad)

        Me.btnOK.Enabled = Not IsError()
    End Sub
#End Region

End Class
