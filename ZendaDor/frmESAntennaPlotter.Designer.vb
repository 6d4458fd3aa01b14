<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmESAntennaPlotter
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
        Me.plot = New ZendaDor.ctrlAntennaPlotViewer()
        Me.SuspendLayout()
        '
        'lblCompatibility
        '
        Me.lblCompatibility.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblCompatibility.Name = "lblCompatibility"
        Me.lblCompatibility.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblCompatibility.Visible = False
        '
        'plot
        '
        Me.plot.Dock = System.Windows.Forms.DockStyle.Fill
        Me.plot.Name = "plot"
        '
        'frmESAntennaPlotter
        '
        Me.ClientSize = New System.Drawing.Size(800, 600)
        Me.Controls.Add(Me.plot)
        Me.Controls.Add(Me.lblCompatibility)
        Me.Name = "frmESAntennaPlotter"
        Me.Text = "Antenna Plotter"
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents lblCompatibility As System.Windows.Forms.Label
    Friend WithEvents plot As ZendaDor.ctrlAntennaPlotViewer
End Class
