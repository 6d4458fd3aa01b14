<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrlAppendix8ResultByCategory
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
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctrlAppendix8ResultByCategory))
    Me.splitCompatibility = New System.Windows.Forms.SplitContainer()
    Me.splitMain = New System.Windows.Forms.SplitContainer()
    Me.splitDetails = New System.Windows.Forms.SplitContainer()
    Me.groupTree = New System.Windows.Forms.GroupBox()
    Me.tree = New System.Windows.Forms.TreeView()
    Me.groupResult = New System.Windows.Forms.GroupBox()
    Me.pg = New System.Windows.Forms.PropertyGrid()
    Me.groupFreq = New System.Windows.Forms.GroupBox()
    Me.freqPlot = New ZendaDor.ctrlFreqPlotViewer()
    Me.toolMain = New System.Windows.Forms.ToolStrip()
    Me.toolShowServices = New System.Windows.Forms.ToolStripButton()
    Me.toolShowFreq = New System.Windows.Forms.ToolStripButton()
    Me.toolSep1 = New System.Windows.Forms.ToolStripSeparator()
    Me.toolOpenResult = New System.Windows.Forms.ToolStripButton()
    Me.toolSep2 = New System.Windows.Forms.ToolStripSeparator()
    Me.toolReport = New System.Windows.Forms.ToolStripSplitButton()
    Me.mnuReportDefault = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuReportCustom = New System.Windows.Forms.ToolStripMenuItem()
    Me.tableCompatibility = New System.Windows.Forms.TableLayoutPanel()
    Me.btnCompatibilityRefresh = New System.Windows.Forms.Button()
    Me.pnlCompatibilityTop = New System.Windows.Forms.Panel()
    Me.lblCompatibility = New System.Windows.Forms.Label()
    Me.ctrlProgress = New ZendaDor.ctrlProgressCircular()
    CType(Me.splitCompatibility, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.splitCompatibility.Panel1.SuspendLayout()
    Me.splitCompatibility.Panel2.SuspendLayout()
    Me.splitCompatibility.SuspendLayout()
    CType(Me.splitMain, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.splitMain.Panel1.SuspendLayout()
    Me.splitMain.Panel2.SuspendLayout()
    Me.splitMain.SuspendLayout()
    CType(Me.splitDetails, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.splitDetails.Panel1.SuspendLayout()
    Me.splitDetails.Panel2.SuspendLayout()
    Me.splitDetails.SuspendLayout()
    Me.groupTree.SuspendLayout()
    Me.groupResult.SuspendLayout()
    Me.groupFreq.SuspendLayout()
    Me.toolMain.SuspendLayout()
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
    Me.splitCompatibility.Panel2.Controls.Add(Me.splitMain)
    Me.splitCompatibility.Panel2.Controls.Add(Me.toolMain)
    Me.splitCompatibility.Size = New System.Drawing.Size(674, 583)
    Me.splitCompatibility.SplitterDistance = 176
    Me.splitCompatibility.TabIndex = 2
    '
    'splitMain
    '
    Me.splitMain.Dock = System.Windows.Forms.DockStyle.Fill
    Me.splitMain.Location = New System.Drawing.Point(0, 25)
    Me.splitMain.Name = "splitMain"
    Me.splitMain.Orientation = System.Windows.Forms.Orientation.Horizontal
    '
    'splitMain.Panel1
    '
    Me.splitMain.Panel1.Controls.Add(Me.splitDetails)
    '
    'splitMain.Panel2
    '
    Me.splitMain.Panel2.Controls.Add(Me.groupFreq)
    Me.splitMain.Size = New System.Drawing.Size(674, 378)
    Me.splitMain.SplitterDistance = 199
    Me.splitMain.TabIndex = 4
    '
    'splitDetails
    '
    Me.splitDetails.Dock = System.Windows.Forms.DockStyle.Fill
    Me.splitDetails.Location = New System.Drawing.Point(0, 0)
    Me.splitDetails.Name = "splitDetails"
    '
    'splitDetails.Panel1
    '
    Me.splitDetails.Panel1.Controls.Add(Me.groupTree)
    '
    'splitDetails.Panel2
    '
    Me.splitDetails.Panel2.Controls.Add(Me.groupResult)
    Me.splitDetails.Size = New System.Drawing.Size(674, 199)
    Me.splitDetails.SplitterDistance = 203
    Me.splitDetails.TabIndex = 0
    '
    'groupTree
    '
    Me.groupTree.Controls.Add(Me.tree)
    Me.groupTree.Dock = System.Windows.Forms.DockStyle.Fill
    Me.groupTree.Location = New System.Drawing.Point(0, 0)
    Me.groupTree.Name = "groupTree"
    Me.groupTree.Size = New System.Drawing.Size(203, 199)
    Me.groupTree.TabIndex = 2
    Me.groupTree.TabStop = False
    Me.groupTree.Text = "<category>"
    '
    'tree
    '
    Me.tree.Dock = System.Windows.Forms.DockStyle.Fill
    Me.tree.HideSelection = False
    Me.tree.Location = New System.Drawing.Point(3, 17)
    Me.tree.Name = "tree"
    Me.tree.Size = New System.Drawing.Size(197, 179)
    Me.tree.TabIndex = 3
    '
    'groupResult
    '
    Me.groupResult.Controls.Add(Me.pg)
    Me.groupResult.Dock = System.Windows.Forms.DockStyle.Fill
    Me.groupResult.Location = New System.Drawing.Point(0, 0)
    Me.groupResult.Name = "groupResult"
    Me.groupResult.Size = New System.Drawing.Size(467, 199)
    Me.groupResult.TabIndex = 4
    Me.groupResult.TabStop = False
    Me.groupResult.Text = "Appendix8 Result"
    '
    'pg
    '
    Me.pg.Dock = System.Windows.Forms.DockStyle.Fill
    Me.pg.Location = New System.Drawing.Point(3, 17)
    Me.pg.Name = "pg"
    Me.pg.PropertySort = System.Windows.Forms.PropertySort.NoSort
    Me.pg.Size = New System.Drawing.Size(461, 179)
    Me.pg.TabIndex = 5
    Me.pg.ToolbarVisible = False
    '
    'groupFreq
    '
    Me.groupFreq.Controls.Add(Me.freqPlot)
    Me.groupFreq.Dock = System.Windows.Forms.DockStyle.Fill
    Me.groupFreq.Location = New System.Drawing.Point(0, 0)
    Me.groupFreq.Name = "groupFreq"
    Me.groupFreq.Size = New System.Drawing.Size(674, 175)
    Me.groupFreq.TabIndex = 6
    Me.groupFreq.TabStop = False
    Me.groupFreq.Text = "Applicable Frequency Range"
    '
    'freqPlot
    '
    Me.freqPlot.AllowSelect = True
    Me.freqPlot.Dock = System.Windows.Forms.DockStyle.Fill
    Me.freqPlot.Location = New System.Drawing.Point(3, 17)
    Me.freqPlot.Name = "freqPlot"
    Me.freqPlot.ShowStatusBar = True
    Me.freqPlot.ShowTitle = False
    Me.freqPlot.ShowToolBar = True
    Me.freqPlot.Size = New System.Drawing.Size(668, 155)
    Me.freqPlot.TabIndex = 7
    '
    'toolMain
    '
    Me.toolMain.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
    Me.toolMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolShowServices, Me.toolShowFreq, Me.toolSep1, Me.toolOpenResult, Me.toolSep2, Me.toolReport})
    Me.toolMain.Location = New System.Drawing.Point(0, 0)
    Me.toolMain.Name = "toolMain"
    Me.toolMain.Size = New System.Drawing.Size(674, 25)
    Me.toolMain.TabIndex = 1
    Me.toolMain.Text = "ToolStrip1"
    '
    'toolShowServices
    '
    Me.toolShowServices.Checked = True
    Me.toolShowServices.CheckOnClick = True
    Me.toolShowServices.CheckState = System.Windows.Forms.CheckState.Checked
    Me.toolShowServices.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
    Me.toolShowServices.Image = CType(resources.GetObject("toolShowServices.Image"), System.Drawing.Image)
    Me.toolShowServices.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.toolShowServices.Name = "toolShowServices"
    Me.toolShowServices.Size = New System.Drawing.Size(85, 22)
    Me.toolShowServices.Text = "Show Services"
    '
    'toolShowFreq
    '
    Me.toolShowFreq.Checked = True
    Me.toolShowFreq.CheckOnClick = True
    Me.toolShowFreq.CheckState = System.Windows.Forms.CheckState.Checked
    Me.toolShowFreq.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
    Me.toolShowFreq.Image = CType(resources.GetObject("toolShowFreq.Image"), System.Drawing.Image)
    Me.toolShowFreq.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.toolShowFreq.Name = "toolShowFreq"
    Me.toolShowFreq.Size = New System.Drawing.Size(98, 22)
    Me.toolShowFreq.Text = "Show Frequency"
    '
    'toolSep1
    '
    Me.toolSep1.Name = "toolSep1"
    Me.toolSep1.Size = New System.Drawing.Size(6, 25)
    '
    'toolOpenResult
    '
    Me.toolOpenResult.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
    Me.toolOpenResult.Image = CType(resources.GetObject("toolOpenResult.Image"), System.Drawing.Image)
    Me.toolOpenResult.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.toolOpenResult.Name = "toolOpenResult"
    Me.toolOpenResult.Size = New System.Drawing.Size(75, 22)
    Me.toolOpenResult.Text = "Open Result"
    '
    'toolSep2
    '
    Me.toolSep2.Name = "toolSep2"
    Me.toolSep2.Size = New System.Drawing.Size(6, 25)
    '
    'toolReport
    '
    Me.toolReport.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuReportDefault, Me.mnuReportCustom})
    Me.toolReport.Image = My.Resources.Resources.report
    Me.toolReport.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.toolReport.Name = "toolReport"
    Me.toolReport.Size = New System.Drawing.Size(74, 22)
    Me.toolReport.Text = "Report"
    '
    'mnuReportDefault
    '
    Me.mnuReportDefault.Name = "mnuReportDefault"
    Me.mnuReportDefault.Size = New System.Drawing.Size(170, 22)
    Me.mnuReportDefault.Text = "To Default Report"
    '
    'mnuReportCustom
    '
    Me.mnuReportCustom.Name = "mnuReportCustom"
    Me.mnuReportCustom.Size = New System.Drawing.Size(170, 22)
    Me.mnuReportCustom.Text = "To Custom Report"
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
    Me.tableCompatibility.Size = New System.Drawing.Size(674, 176)
    Me.tableCompatibility.TabIndex = 5
    '
    'btnCompatibilityRefresh
    '
    Me.btnCompatibilityRefresh.Anchor = System.Windows.Forms.AnchorStyles.Top
    Me.btnCompatibilityRefresh.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
    Me.btnCompatibilityRefresh.Location = New System.Drawing.Point(287, 91)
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
    Me.pnlCompatibilityTop.Size = New System.Drawing.Size(668, 82)
    Me.pnlCompatibilityTop.TabIndex = 1
    '
    'lblCompatibility
    '
    Me.lblCompatibility.Dock = System.Windows.Forms.DockStyle.Bottom
    Me.lblCompatibility.Location = New System.Drawing.Point(0, 61)
    Me.lblCompatibility.Name = "lblCompatibility"
    Me.lblCompatibility.Size = New System.Drawing.Size(668, 21)
    Me.lblCompatibility.TabIndex = 4
    Me.lblCompatibility.Text = "<compatibility message>"
    Me.lblCompatibility.TextAlign = System.Drawing.ContentAlignment.BottomCenter
    '
    'ctrlProgress
    '
    Me.ctrlProgress.Anchor = System.Windows.Forms.AnchorStyles.Bottom
    Me.ctrlProgress.Location = New System.Drawing.Point(284, -42)
    Me.ctrlProgress.Maximum = CType(100, Long)
    Me.ctrlProgress.Name = "ctrlProgress"
    Me.ctrlProgress.Size = New System.Drawing.Size(100, 100)
    Me.ctrlProgress.TabIndex = 0
    Me.ctrlProgress.Text = "0%"
    Me.ctrlProgress.Thickness = 10
    Me.ctrlProgress.Value = CType(0, Long)
    '
    'ctrlAppendix8ResultByCategory
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.Controls.Add(Me.splitCompatibility)
    Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Name = "ctrlAppendix8ResultByCategory"
    Me.Size = New System.Drawing.Size(674, 583)
    Me.splitCompatibility.Panel1.ResumeLayout(False)
    Me.splitCompatibility.Panel2.ResumeLayout(False)
    Me.splitCompatibility.Panel2.PerformLayout()
    CType(Me.splitCompatibility, System.ComponentModel.ISupportInitialize).EndInit()
    Me.splitCompatibility.ResumeLayout(False)
    Me.splitMain.Panel1.ResumeLayout(False)
    Me.splitMain.Panel2.ResumeLayout(False)
    CType(Me.splitMain, System.ComponentModel.ISupportInitialize).EndInit()
    Me.splitMain.ResumeLayout(False)
    Me.splitDetails.Panel1.ResumeLayout(False)
    Me.splitDetails.Panel2.ResumeLayout(False)
    CType(Me.splitDetails, System.ComponentModel.ISupportInitialize).EndInit()
    Me.splitDetails.ResumeLayout(False)
    Me.groupTree.ResumeLayout(False)
    Me.groupResult.ResumeLayout(False)
    Me.groupFreq.ResumeLayout(False)
    Me.toolMain.ResumeLayout(False)
    Me.toolMain.PerformLayout()
    Me.tableCompatibility.ResumeLayout(False)
    Me.pnlCompatibilityTop.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub

  Friend WithEvents splitCompatibility As SplitContainer
  Friend WithEvents splitMain As SplitContainer
  Friend WithEvents splitDetails As SplitContainer
  Friend WithEvents groupTree As GroupBox
  Friend WithEvents tree As TreeView
  Friend WithEvents groupResult As GroupBox
  Friend WithEvents pg As PropertyGrid
  Friend WithEvents groupFreq As GroupBox
  Friend WithEvents freqPlot As ctrlFreqPlotViewer
  Friend WithEvents toolMain As ToolStrip
  Friend WithEvents toolShowServices As ToolStripButton
  Friend WithEvents toolShowFreq As ToolStripButton
  Friend WithEvents toolSep1 As ToolStripSeparator
  Friend WithEvents toolOpenResult As ToolStripButton
  Friend WithEvents toolSep2 As ToolStripSeparator
  Friend WithEvents toolReport As ToolStripSplitButton
  Friend WithEvents mnuReportDefault As ToolStripMenuItem
  Friend WithEvents mnuReportCustom As ToolStripMenuItem
  Friend WithEvents tableCompatibility As TableLayoutPanel
  Friend WithEvents btnCompatibilityRefresh As Button
  Friend WithEvents pnlCompatibilityTop As Panel
  Friend WithEvents lblCompatibility As Label
  Friend WithEvents ctrlProgress As ctrlProgressCircular
End Class
