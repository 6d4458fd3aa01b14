Partial Class ctrlSmoothProgressBar
    Inherits System.Windows.Forms.Control

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)

        If disposing Then
            If (Not Me.timer Is Nothing) Then Me.timer.Dispose()
            If (Not (Me.components Is Nothing)) Then
                Me.components.Dispose()
            End If
        End If

        MyBase.Dispose(disposing)
    End Sub

    'Required by the Control Designer
    Private components As System.ComponentModel.IContainer

    ' NOTE: The following procedure is required by the Component Designer
    ' It can be modified using the Component Designer. 
    ' Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        '
        'SmoothProgresBar
        '
        Me.Name = "SmoothProgresBar"
        Me.Size = New System.Drawing.Size(150, 20)

    End Sub

End Class
