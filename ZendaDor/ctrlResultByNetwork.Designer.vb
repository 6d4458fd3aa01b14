<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrlResultByNetwork
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.splitCompatibility = New System.Windows.Forms.SplitContainer()
        Me.splitBottom = New System.Windows.Forms.SplitContainer()
        Me.lvData = New ZendaDor.ctrlListViewExtended()
        Me.toolMain = New System.Windows.Forms.ToolStrip()
        Me.toolAnalysis = New System.Windows.Forms.ToolStripDropDownButton()
        Me.mnuAnalysisPFD = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAnalysisAP8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAnalysisCI = New System.Windows.Forms.ToolStripMenuItem()
        Me.splitSideBar = New System.Windows.Forms.SplitContainer()
        Me.tableSideBar = New System.Windows.Forms.TableLayoutPanel()
        Me.btnSideBar = New System.Windows.Forms.Button()
        Me.pnlSideBar = New System.Windows.Forms.Panel()
        Me.lblSideBar = New System.Windows.Forms.Label()
        Me.ctrlProgressSideBar = New ZendaDor.ctrlProgressCircular()
        Me.tableCompatibility = New System.Windows.Forms.TableLayoutPanel()
        Me.btnCompatibilityRefresh = New System.Windows.Forms.Button()
        Me.pnlCompatibilityTop = New System.Windows.Forms.Panel()
        Me.lblCompatibility = New System.Windows.Forms.Label()
        Me.ctrlProgress = New ZendaDor.ctrlProgressCircular()
        CType(Me.splitCompatibility, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitCompatibility.Panel1.SuspendLayout()
        Me.splitCompatibility.Panel2.SuspendLayout()
        Me.splitCompatibility.SuspendLayout()
        CType(Me.splitBottom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitBottom.Panel1.SuspendLayout()
        Me.splitBottom.Panel2.SuspendLayout()
        Me.splitBottom.SuspendLayout()
        Me.toolMain.SuspendLayout()
        CType(Me.splitSideBar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitCompatibility.Panel1.SuspendLayout()
        Me.splitSideBar.SuspendLayout()
        Me.tableSideBar.SuspendLayout()
        Me.pnlSideBar.SuspendLayout()
        Me.tableCompatibility.SuspendLayout()
        Me.pnlCompatibilityTop.SuspendLayout()
        Me.SuspendLayout()
        '
        'splitCompatibility
        '
        Me.splitCompatibility.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitCompatibility.Location = New System.Drawing.Point(0, 0)
        Me.splitCompatibility.Name = "splitCompatibility"
        Me.splitCompatibility.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splitCompatibility.Panel1
        '
        Me.splitCompatibility.Panel1.Controls.Add(Me.tableCompatibility)
        '
        'splitCompatibility.Panel2
        '
        Me.splitCompatibility.Panel2.Controls.Add(Me.splitBottom)
        Me.splitCompatibility.Size = New System.Drawing.Size(649, 583)
        Me.splitCompatibility.SplitterDistance = 269
        Me.splitCompatibility.TabIndex = 2
        '
        'splitBottom
        '
        Me.splitBottom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitBottom.Location = New System.Drawing.Point(0, 0)
        Me.splitBottom.Name = "splitBottom"
        '
        'splitBottom.Panel1
        '
        Me.splitBottom.Panel1.Controls.Add(Me.lvData)
        Me.splitBottom.Panel1.Controls.Add(Me.toolMain)
        '
        'splitBottom.Panel2
        '
        Me.splitBottom.Panel2.Controls.Add(Me.splitSideBar)
        Me.splitBottom.Size = New System.Drawing.Size(649, 310)
        Me.splitBottom.SplitterDistance = 337
        Me.splitBottom.TabIndex = 0
        '
        'lvData
        '
        Me.lvData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvData.FullRowSelect = True
        Me.lvData.GridLines = True
        Me.lvData.HideSelection = False
        Me.lvData.Location = New System.Drawing.Point(0, 25)
        Me.lvData.MultiSelect = False
        Me.lvData.Name = "lvData"
        Me.lvData.Size = New System.Drawing.Size(337, 285)
        Me.lvData.TabIndex = 2
        Me.lvData.UseCompatibleStateImageBehavior = False
        Me.lvData.View = System.Windows.Forms.View.Details
        '
        'toolMain
        '
        Me.toolMain.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.toolMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolAnalysis})
        Me.toolMain.Location = New System.Drawing.Point(0, 0)
        Me.toolMain.Name = "toolMain"
        Me.toolMain.Size = New System.Drawing.Size(337, 25)
        Me.toolMain.TabIndex = 1
        Me.toolMain.Text = "ToolStrip1"
        '
        'toolAnalysis
        '
        Me.toolAnalysis.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAnalysisPFD, Me.mnuAnalysisAP8, Me.mnuAnalysisCI})
        Me.toolAnalysis.Image = My.Resources.Resources.analysis
        Me.toolAnalysis.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolAnalysis.Name = "toolAnalysis"
        Me.toolAnalysis.Size = New System.Drawing.Size(122, 22)
        Me.toolAnalysis.Text = "Send to Analysis"
        '
        'mnuAnalysisPFD
        '
        Me.mnuAnalysisPFD.Image = My.Resources.Resources.analysis_pfd_downlink
        Me.mnuAnalysisPFD.Name = "mnuAnalysisPFD"
        Me.mnuAnalysisPFD.Size = New System.Drawing.Size(148, 22)
        Me.mnuAnalysisPFD.Text = "Downlink PFD"
        '
        'mnuAnalysisAP8
        '
        Me.mnuAnalysisAP8.Image = My.Resources.Resources.analysis_ap8
        Me.mnuAnalysisAP8.Name = "mnuAnalysisAP8"
        Me.mnuAnalysisAP8.Size = New System.Drawing.Size(148, 22)
        Me.mnuAnalysisAP8.Text = "Appendix 8"
        '
        'mnuAnalysisCI
        '
        Me.mnuAnalysisCI.Image = My.Resources.Resources.analysis_ci
        Me.mnuAnalysisCI.Name = "mnuAnalysisCI"
        Me.mnuAnalysisCI.Size = New System.Drawing.Size(148, 22)
        Me.mnuAnalysisCI.Text = "C/I"
        '
        'splitSideBar
        '
        Me.splitSideBar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitSideBar.Location = New System.Drawing.Point(0, 0)
        Me.splitSideBar.Name = "splitSideBar"
        Me.splitSideBar.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splitSideBar.Panel1
        '
        Me.splitSideBar.Panel1.Controls.Add(Me.tableSideBar)
        Me.splitSideBar.Size = New System.Drawing.Size(308, 310)
        Me.splitSideBar.SplitterDistance = 159
        Me.splitSideBar.TabIndex = 4
        '
        'tableSideBar
        '
        Me.tableSideBar.ColumnCount = 1
        Me.tableSideBar.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tableSideBar.Controls.Add(Me.btnSideBar, 0, 1)
        Me.tableSideBar.Controls.Add(Me.pnlSideBar, 0, 0)
        Me.tableSideBar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tableSideBar.Location = New System.Drawing.Point(0, 0)
        Me.tableSideBar.Name = "tableSideBar"
        Me.tableSideBar.RowCount = 2
        Me.tableSideBar.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tableSideBar.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tableSideBar.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tableSideBar.Size = New System.Drawing.Size(308, 159)
        Me.tableSideBar.TabIndex = 6
        '
        'btnSideBar
        '
        Me.btnSideBar.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnSideBar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSideBar.Location = New System.Drawing.Point(104, 82)
        Me.btnSideBar.Name = "btnSideBar"
        Me.btnSideBar.Size = New System.Drawing.Size(100, 23)
        Me.btnSideBar.TabIndex = 0
        Me.btnSideBar.Text = "Refresh"
        Me.btnSideBar.UseVisualStyleBackColor = True
        '
        'pnlSideBar
        '
        Me.pnlSideBar.Controls.Add(Me.lblSideBar)
        Me.pnlSideBar.Controls.Add(Me.ctrlProgressSideBar)
        Me.pnlSideBar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlSideBar.Location = New System.Drawing.Point(3, 3)
        Me.pnlSideBar.Name = "pnlSideBar"
        Me.pnlSideBar.Size = New System.Drawing.Size(302, 73)
        Me.pnlSideBar.TabIndex = 1
        '
        'lblSideBar
        '
        Me.lblSideBar.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblSideBar.Location = New System.Drawing.Point(0, 52)
        Me.lblSideBar.Name = "lblSideBar"
        Me.lblSideBar.Size = New System.Drawing.Size(302, 21)
        Me.lblSideBar.TabIndex = 4
        Me.lblSideBar.Text = "<compatibility message>"
        Me.lblSideBar.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'ctrlProgressSideBar
        '
        Me.ctrlProgressSideBar.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.ctrlProgressSideBar.Location = New System.Drawing.Point(101, -51)
        Me.ctrlProgressSideBar.Maximum = CType(100, Long)
        Me.ctrlProgressSideBar.Name = "ctrlProgressSideBar"
        Me.ctrlProgressSideBar.Size = New System.Drawing.Size(100, 100)
        Me.ctrlProgressSideBar.TabIndex = 0
        Me.ctrlProgressSideBar.Text = "0%"
        Me.ctrlProgressSideBar.Thickness = 10
        Me.ctrlProgressSideBar.Value = CType(0, Long)
        '
        'tableCompatibility
        '
        Me.tableCompatibility.ColumnCount = 1
        Me.tableCompatibility.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tableCompatibility.Controls.Add(Me.btnCompatibilityRefresh, 0, 1)
        Me.tableCompatibility.Controls.Add(Me.pnlCompatibilityTop, 0, 0)
        Me.tableCompatibility.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tableCompatibility.Location = New System.Drawing.Point(0, 0)
        Me.tableCompatibility.Name = "tableCompatibility"
        Me.tableCompatibility.RowCount = 2
        Me.tableCompatibility.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tableCompatibility.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tableCompatibility.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tableCompatibility.Size = New System.Drawing.Size(649, 269)
        Me.tableCompatibility.TabIndex = 6
        '
        'btnCompatibilityRefresh
        '
        Me.btnCompatibilityRefresh.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnCompatibilityRefresh.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCompatibilityRefresh.Location = New System.Drawing.Point(274, 137)
        Me.btnCompatibilityRefresh.Name = "btnCompatibilityRefresh"
        Me.btnCompatibilityRefresh.Size = New System.Drawing.Size(100, 23)
        Me.btnCompatibilityRefresh.TabIndex = 0
        Me.btnCompatibilityRefresh.Text = "Refresh"
        Me.btnCompatibilityRefresh.UseVisualStyleBackColor = True
        '
        'pnlCompatibilityTop
        '
        Me.pnlCompatibilityTop.Controls.Add(Me.lblCompatibility)
        Me.pnlCompatibilityTop.Controls.Add(Me.ctrlProgress)
        Me.pnlCompatibilityTop.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlCompatibilityTop.Location = New System.Drawing.Point(3, 3)
        Me.pnlCompatibilityTop.Name = "pnlCompatibilityTop"
        Me.pnlCompatibilityTop.Size = New System.Drawing.Size(643, 128)
        Me.pnlCompatibilityTop.TabIndex = 1
        '
        'lblCompatibility
        '
        Me.lblCompatibility.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblCompatibility.Location = New System.Drawing.Point(0, 107)
        Me.lblCompatibility.Name = "lblCompatibility"
        Me.lblCompatibility.Size = New System.Drawing.Size(643, 21)
        Me.lblCompatibility.TabIndex = 4
        Me.lblCompatibility.Text = "<compatibility message>"
        Me.lblCompatibility.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'ctrlProgress
        '
        Me.ctrlProgress.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.ctrlProgress.Location = New System.Drawing.Point(271, 4)
        Me.ctrlProgress.Maximum = CType(100, Long)
        Me.ctrlProgress.Name = "ctrlProgress"
        Me.ctrlProgress.Size = New System.Drawing.Size(100, 100)
        Me.ctrlProgress.TabIndex = 0
        Me.ctrlProgress.Text = "0%"
        Me.ctrlProgress.Thickness = 10
        Me.ctrlProgress.Value = CType(0, Long)
        '
        'ctrlResultByNetwork
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.splitCompatibility)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctrlResultByNetwork"
        Me.Size = New System.Drawing.Size(649, 583)
        Me.splitCompatibility.Panel1.ResumeLayout(False)
        Me.splitCompatibility.Panel2.ResumeLayout(False)
        CType(Me.splitCompatibility, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitCompatibility.ResumeLayout(False)
        Me.splitBottom.Panel1.ResumeLayout(False)
        Me.splitBottom.Panel1.PerformLayout()
        Me.splitBottom.Panel2.ResumeLayout(False)
        CType(Me.splitBottom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitBottom.ResumeLayout(False)
        Me.toolMain.ResumeLayout(False)
        Me.toolMain.PerformLayout()
        Me.splitCompatibility.Panel1.ResumeLayout(False)
        CType(Me.splitSideBar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitSideBar.ResumeLayout(False)
        Me.tableSideBar.ResumeLayout(False)
        Me.pnlSideBar.ResumeLayout(False)
        Me.tableCompatibility.ResumeLayout(False)
        Me.pnlCompatibilityTop.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents splitCompatibility As SplitContainer
    Friend WithEvents splitBottom As SplitContainer
    Friend WithEvents lvData As ctrlListViewExtended
    Friend WithEvents toolMain As ToolStrip
    Friend WithEvents splitSideBar As SplitContainer
    Friend WithEvents toolAnalysis As ToolStripDropDownButton
    Friend WithEvents mnuAnalysisPFD As ToolStripMenuItem
    Friend WithEvents mnuAnalysisAP8 As ToolStripMenuItem
    Friend WithEvents mnuAnalysisCI As ToolStripMenuItem
    Friend WithEvents tableSideBar As TableLayoutPanel
    Friend WithEvents btnSideBar As Button
    Friend WithEvents pnlSideBar As Panel
    Friend WithEvents lblSideBar As Label
    Friend WithEvents ctrlProgressSideBar As ctrlProgressCircular
    Friend WithEvents tableCompatibility As TableLayoutPanel
    Friend WithEvents btnCompatibilityRefresh As Button
    Friend WithEvents pnlCompatibilityTop As Panel
    Friend WithEvents lblCompatibility As Label
    Friend WithEvents ctrlProgress As ctrlProgressCircular
End Class
