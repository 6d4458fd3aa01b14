<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmBeamPlotter
    Inherits frmDock

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then components.Dispose()
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.lblCompatibility = New System.Windows.Forms.Label()
        Me.cBeamDataViewer = New ZendaDor.ctrlBeamDataViewer()
        Me.SuspendLayout()
        '
        'lblCompatibility
        '
        Me.lblCompatibility.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblCompatibility.Name = "lblCompatibility"
        Me.lblCompatibility.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblCompatibility.Visible = False
        '
        'cBeamDataViewer
        '
        Me.cBeamDataViewer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cBeamDataViewer.Name = "cBeamDataViewer"
        '
        'frmBeamPlotter
        '
        Me.ClientSize = New System.Drawing.Size(800, 600)
        Me.Controls.Add(Me.cBeamDataViewer)
        Me.Controls.Add(Me.lblCompatibility)
        Me.Name = "frmBeamPlotter"
        Me.Text = "Beam Plotter"
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents lblCompatibility As System.Windows.Forms.Label
    Friend WithEvents cBeamDataViewer As ZendaDor.ctrlBeamDataViewer
End Class
