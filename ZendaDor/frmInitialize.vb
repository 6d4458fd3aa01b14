Public Class frmInitialize

    Public Delegate Sub ProgressCallBack(ByVal strMessage As String)
    Public Sub Progress(ByVal strMessage As String)
        ' Off the UI thread, Invoke re-runs this method on the UI thread, which then takes the
        ' Else branch.
        If Me.InvokeRequired Then
            Me.Invoke(New ProgressCallBack(AddressOf Progress), New Object() {strMessage})
        Else
            Me.lblprog.Text = strMessage
        End If
    End Sub

    Private Sub frmInitialize_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.lblprog.Text = ""
        Me.lblVersion.Text = "Version " & VersionToString()
        Me.lblCopyright.Text = My.Application.Info.Copyright
        Me.prog.Style = ctrlSmoothProgressBar.enumProgressStyle.Marquee
    End Sub

End Class
