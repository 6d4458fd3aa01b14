Partial Class ctrlProgressCircular
    Inherits Control

    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'ctrlProgressCircular
        '
        Me.ResumeLayout(False)

    End Sub
End Class
