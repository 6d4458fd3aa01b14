<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmAnalysisBase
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
        Me.tool = New System.Windows.Forms.ToolStrip()
        Me.toolRun = New System.Windows.Forms.ToolStripButton()
        Me.toolSettings = New System.Windows.Forms.ToolStripButton()
        Me.toolClear = New System.Windows.Forms.ToolStripButton()
        Me.lblCompatibility = New System.Windows.Forms.Label()
        Me.splitMain = New System.Windows.Forms.SplitContainer()
        Me.splitData = New System.Windows.Forms.SplitContainer()
        Me.groupVictim = New System.Windows.Forms.GroupBox()
        Me.groupInterferer = New System.Windows.Forms.GroupBox()
        Me.ctrlVictim = New ZendaDor.ctrlAnalysisData()
        Me.ctrlInterferer = New ZendaDor.ctrlAnalysisData()
        Me.tool.SuspendLayout()
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitMain.Panel1.SuspendLayout()
        Me.splitMain.SuspendLayout()
        CType(Me.splitData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitData.Panel1.SuspendLayout()
        Me.splitData.Panel2.SuspendLayout()
        Me.splitData.SuspendLayout()
        Me.groupVictim.SuspendLayout()
        Me.groupInterferer.SuspendLayout()
        Me.SuspendLayout()
        '
        'tool
        '
        Me.tool.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolRun, Me.toolSettings, Me.toolClear})
        Me.tool.Name = "tool"
        Me.tool.Text = "tool"
        '
        'toolRun
        '
        Me.toolRun.Name = "toolRun"
        Me.toolRun.Text = "Run Analysis"
        '
        'toolSettings
        '
        Me.toolSettings.Name = "toolSettings"
        Me.toolSettings.Text = "Settings..."
        Me.toolSettings.Visible = False
        '
        'toolClear
        '
        Me.toolClear.Name = "toolClear"
        Me.toolClear.Text = "Clear Results"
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
        Me.splitMain.Panel1.Controls.Add(Me.splitData)
        Me.splitMain.SplitterDistance = 300
        '
        'splitData
        '
        Me.splitData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitData.Name = "splitData"
        Me.splitData.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.splitData.Panel1.Controls.Add(Me.groupVictim)
        Me.splitData.Panel2.Controls.Add(Me.groupInterferer)
        '
        'groupVictim
        '
        Me.groupVictim.Controls.Add(Me.ctrlVictim)
        Me.groupVictim.Dock = System.Windows.Forms.DockStyle.Fill
        Me.groupVictim.Name = "groupVictim"
        Me.groupVictim.Text = "Victim Networks"
        '
        'groupInterferer
        '
        Me.groupInterferer.Controls.Add(Me.ctrlInterferer)
        Me.groupInterferer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.groupInterferer.Name = "groupInterferer"
        Me.groupInterferer.Text = "Interferer Networks"
        '
        'ctrlVictim
        '
        Me.ctrlVictim.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctrlVictim.Name = "ctrlVictim"
        '
        'ctrlInterferer
        '
        Me.ctrlInterferer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctrlInterferer.Name = "ctrlInterferer"
        '
        'frmAnalysisBase
        '
        Me.ClientSize = New System.Drawing.Size(900, 600)
        Me.Controls.Add(Me.splitMain)
        Me.Controls.Add(Me.lblCompatibility)
        Me.Controls.Add(Me.tool)
        Me.Name = "frmAnalysisBase"
        Me.tool.ResumeLayout(False)
        Me.tool.PerformLayout()
        Me.groupVictim.ResumeLayout(False)
        Me.groupInterferer.ResumeLayout(False)
        Me.splitData.Panel1.ResumeLayout(False)
        Me.splitData.Panel2.ResumeLayout(False)
        CType(Me.splitData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitData.ResumeLayout(False)
        Me.splitMain.Panel1.ResumeLayout(False)
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitMain.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents tool As System.Windows.Forms.ToolStrip
    Friend WithEvents toolRun As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolSettings As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolClear As System.Windows.Forms.ToolStripButton
    Friend WithEvents lblCompatibility As System.Windows.Forms.Label
    Friend WithEvents splitMain As System.Windows.Forms.SplitContainer
    Friend WithEvents splitData As System.Windows.Forms.SplitContainer
    Friend WithEvents groupVictim As System.Windows.Forms.GroupBox
    Friend WithEvents groupInterferer As System.Windows.Forms.GroupBox
    Friend WithEvents ctrlVictim As ZendaDor.ctrlAnalysisData
    Friend WithEvents ctrlInterferer As ZendaDor.ctrlAnalysisData
End Class
