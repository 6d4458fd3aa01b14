<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmCalculationBase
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
        Me.splitMain = New System.Windows.Forms.SplitContainer()
        Me.groupInput = New System.Windows.Forms.GroupBox()
        Me.groupResult = New System.Windows.Forms.GroupBox()
        Me.pgInput = New System.Windows.Forms.PropertyGrid()
        Me.pgResult = New System.Windows.Forms.PropertyGrid()
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitMain.Panel1.SuspendLayout()
        Me.splitMain.Panel2.SuspendLayout()
        Me.splitMain.SuspendLayout()
        Me.groupInput.SuspendLayout()
        Me.groupResult.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblCompatibility
        '
        Me.lblCompatibility.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblCompatibility.Name = "lblCompatibility"
        Me.lblCompatibility.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblCompatibility.Visible = False
        '
        'splitMain
        '
        Me.splitMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitMain.Name = "splitMain"
        Me.splitMain.Panel1.Controls.Add(Me.groupInput)
        Me.splitMain.Panel2.Controls.Add(Me.groupResult)
        Me.splitMain.SplitterDistance = 350
        '
        'groupInput
        '
        Me.groupInput.Controls.Add(Me.pgInput)
        Me.groupInput.Dock = System.Windows.Forms.DockStyle.Fill
        Me.groupInput.Name = "groupInput"
        Me.groupInput.Text = "Input"
        '
        'groupResult
        '
        Me.groupResult.Controls.Add(Me.pgResult)
        Me.groupResult.Dock = System.Windows.Forms.DockStyle.Fill
        Me.groupResult.Name = "groupResult"
        Me.groupResult.Text = "Result"
        '
        'pgInput
        '
        Me.pgInput.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pgInput.Name = "pgInput"
        Me.pgInput.ToolbarVisible = False
        '
        'pgResult
        '
        Me.pgResult.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pgResult.Name = "pgResult"
        Me.pgResult.ToolbarVisible = False
        '
        'frmCalculationBase
        '
        Me.ClientSize = New System.Drawing.Size(700, 400)
        Me.Controls.Add(Me.splitMain)
        Me.Controls.Add(Me.lblCompatibility)
        Me.Name = "frmCalculationBase"
        Me.groupInput.ResumeLayout(False)
        Me.groupResult.ResumeLayout(False)
        Me.splitMain.Panel1.ResumeLayout(False)
        Me.splitMain.Panel2.ResumeLayout(False)
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitMain.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents lblCompatibility As System.Windows.Forms.Label
    Friend WithEvents splitMain As System.Windows.Forms.SplitContainer
    Friend WithEvents groupInput As System.Windows.Forms.GroupBox
    Friend WithEvents groupResult As System.Windows.Forms.GroupBox
    Friend WithEvents pgInput As System.Windows.Forms.PropertyGrid
    Friend WithEvents pgResult As System.Windows.Forms.PropertyGrid
End Class
