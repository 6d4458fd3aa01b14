<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmDataSummaryBase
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
        Me.grid = New System.Windows.Forms.DataGridView()
        CType(Me.grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblCompatibility
        '
        Me.lblCompatibility.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblCompatibility.Name = "lblCompatibility"
        Me.lblCompatibility.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblCompatibility.Visible = False
        '
        'grid
        '
        Me.grid.AllowUserToAddRows = False
        Me.grid.AllowUserToDeleteRows = False
        Me.grid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grid.Name = "grid"
        Me.grid.ReadOnly = True
        '
        'frmDataSummaryBase
        '
        Me.ClientSize = New System.Drawing.Size(800, 500)
        Me.Controls.Add(Me.grid)
        Me.Controls.Add(Me.lblCompatibility)
        Me.Name = "frmDataSummaryBase"
        CType(Me.grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents lblCompatibility As System.Windows.Forms.Label
    Friend WithEvents grid As System.Windows.Forms.DataGridView
End Class
