''' <summary>Asks for one line of text. ValidateData handlers may reject it by setting strError.</summary>
Public Class frmInputText

    Public Class ValidateEventArgs
        Inherits EventArgs
        ''' <summary>
        ''' Starts empty, so with no handler attached the OK button always accepts the text.
        ''' </summary>
        Public strError As String = ""
    End Class

    ''' <summary>
    ''' All handlers share one args object, so a later handler can overwrite or clear an earlier
    ''' handler's strError.
    ''' </summary>
    Public Event ValidateData(ByVal sender As Object, ByVal e As ValidateEventArgs)

    Public ReadOnly Property Data As String
        Get
            Return txt.Text
        End Get
    End Property

    ''' <summary>strKey names the request (unused here).</summary>
    Public Sub Initialize(ByVal strTitle As String, ByVal strLabel As String, ByVal strValue As String, ByVal strKey As String)
        Me.Text = strTitle
        lbl.Text = strLabel
        txt.Text = strValue
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Dim args As New ValidateEventArgs
        RaiseEvent ValidateData(Me, args)
        ' On rejection DialogResult stays unset, so the dialog remains open; the success branch
        ' clears any earlier error icon.
        If args.strError <> "" Then
            err.SetError(txt, args.strError)
        Else
            err.SetError(txt, "")
            Me.DialogResult = DialogResult.OK
        End If
    End Sub
End Class
