Partial Class frmIFICProcessing
    Inherits ZendaDor.frmDock

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmIFICProcessing))
        Me.miniToolStrip = New System.Windows.Forms.ToolStrip
        Me.toolOpen = New System.Windows.Forms.ToolStripButton
        Me.toolExport = New System.Windows.Forms.ToolStripSplitButton
        Me.toolExportSummary = New System.Windows.Forms.ToolStripMenuItem
        Me.toolExportText = New System.Windows.Forms.ToolStripMenuItem
        Me.toolExportCSV = New System.Windows.Forms.ToolStripMenuItem
        Me.DetailedAffectedNetworkSummaryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.toolExportDetailedText = New System.Windows.Forms.ToolStripMenuItem
        Me.toolExportDetailedCSV = New System.Windows.Forms.ToolStripMenuItem
        Me.toolRefresh = New System.Windows.Forms.ToolStripButton
        Me.toolSep1 = New System.Windows.Forms.ToolStripSeparator
        Me.toolShowContents = New System.Windows.Forms.ToolStripButton
        Me.toolShowResults = New System.Windows.Forms.ToolStripButton
        Me.toolShowMessages = New System.Windows.Forms.ToolStripButton
        Me.toolSep2 = New System.Windows.Forms.ToolStripSeparator
        Me.toolStart = New System.Windows.Forms.ToolStripButton
        Me.toolStop = New System.Windows.Forms.ToolStripButton
        Me.toolSep3 = New System.Windows.Forms.ToolStripSeparator
        Me.toolSep4 = New System.Windows.Forms.ToolStripSeparator
        Me.toolBrowseData = New System.Windows.Forms.ToolStripButton
        Me.status = New System.Windows.Forms.StatusStrip
        Me.statusText = New System.Windows.Forms.ToolStripStatusLabel
        Me.statusProgressLabel = New System.Windows.Forms.ToolStripStatusLabel
        Me.statusProgress = New System.Windows.Forms.ToolStripProgressBar
        Me.splitMessage = New System.Windows.Forms.SplitContainer
        Me.splitMain = New System.Windows.Forms.SplitContainer
        Me.lv = New ZendaDor.ctrlListViewExtended
        Me.il = New System.Windows.Forms.ImageList(Me.components)
        Me.summary = New ZendaDor.ctrlCoordinationRequirements
        Me.messages = New ZendaDor.ctrlMessageList
        Me.splitCompatibility = New System.Windows.Forms.SplitContainer
        Me.tableLayout = New System.Windows.Forms.TableLayoutPanel
        Me.lblCompatibility = New System.Windows.Forms.Label
        Me.btnCompatibilityRefresh = New System.Windows.Forms.Button
        Me.tool = New System.Windows.Forms.ToolStrip
        Me.toolSep0 = New System.Windows.Forms.ToolStripSeparator
        Me.toolData = New System.Windows.Forms.ToolStripButton
        Me.toolPerformAnalysis = New System.Windows.Forms.ToolStripSplitButton
        Me.mnuPerformITU = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuPerformOptions = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuPerformFull = New System.Windows.Forms.ToolStripMenuItem
        Me.toolSort = New System.Windows.Forms.ToolStripSplitButton
        Me.toolSep5 = New System.Windows.Forms.ToolStripSeparator
        Me.status.SuspendLayout()
        CType(Me.splitMessage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitMessage.Panel1.SuspendLayout()
        Me.splitMessage.Panel2.SuspendLayout()
        Me.splitMessage.SuspendLayout()
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitMain.Panel1.SuspendLayout()
        Me.splitMain.Panel2.SuspendLayout()
        Me.splitMain.SuspendLayout()
        CType(Me.splitCompatibility, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitCompatibility.Panel1.SuspendLayout()
        Me.splitCompatibility.Panel2.SuspendLayout()
        Me.splitCompatibility.SuspendLayout()
        Me.tableLayout.SuspendLayout()
        Me.tool.SuspendLayout()
        Me.SuspendLayout()
        '
        'miniToolStrip
        '
        Me.miniToolStrip.AutoSize = False
        Me.miniToolStrip.CanOverflow = False
        Me.miniToolStrip.Dock = System.Windows.Forms.DockStyle.None
        Me.miniToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.miniToolStrip.Location = New System.Drawing.Point(688, 3)
        Me.miniToolStrip.Name = "miniToolStrip"
        Me.miniToolStrip.Size = New System.Drawing.Size(944, 25)
        Me.miniToolStrip.TabIndex = 18
        '
        'toolOpen
        '
        Me.toolOpen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolOpen.Enabled = False
        Me.toolOpen.Image = My.Resources.Resources.tab_open
        Me.toolOpen.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolOpen.Name = "toolOpen"
        Me.toolOpen.Size = New System.Drawing.Size(28, 29)
        Me.toolOpen.Text = "Open"
        '
        'toolExport
        '
        Me.toolExport.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolExportSummary, Me.DetailedAffectedNetworkSummaryToolStripMenuItem})
        Me.toolExport.Image = My.Resources.Resources.output_export
        Me.toolExport.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolExport.Name = "toolExport"
        Me.toolExport.Size = New System.Drawing.Size(108, 29)
        Me.toolExport.Text = "Export"
        '
        'toolExportSummary
        '
        Me.toolExportSummary.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolExportText, Me.toolExportCSV})
        Me.toolExportSummary.Name = "toolExportSummary"
        Me.toolExportSummary.Size = New System.Drawing.Size(386, 30)
        Me.toolExportSummary.Text = "Summary"
        '
        'toolExportText
        '
        Me.toolExportText.Name = "toolExportText"
        Me.toolExportText.Size = New System.Drawing.Size(182, 30)
        Me.toolExportText.Text = "To Text File"
        '
        'toolExportCSV
        '
        Me.toolExportCSV.Name = "toolExportCSV"
        Me.toolExportCSV.Size = New System.Drawing.Size(182, 30)
        Me.toolExportCSV.Text = "To CSV File"
        '
        'DetailedAffectedNetworkSummaryToolStripMenuItem
        '
        Me.DetailedAffectedNetworkSummaryToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolExportDetailedText, Me.toolExportDetailedCSV})
        Me.DetailedAffectedNetworkSummaryToolStripMenuItem.Name = "DetailedAffectedNetworkSummaryToolStripMenuItem"
        Me.DetailedAffectedNetworkSummaryToolStripMenuItem.Size = New System.Drawing.Size(386, 30)
        Me.DetailedAffectedNetworkSummaryToolStripMenuItem.Text = "Detailed Affected Network Summary"
        '
        'toolExportDetailedText
        '
        Me.toolExportDetailedText.Name = "toolExportDetailedText"
        Me.toolExportDetailedText.Size = New System.Drawing.Size(182, 30)
        Me.toolExportDetailedText.Text = "To Text File"
        '
        'toolExportDetailedCSV
        '
        Me.toolExportDetailedCSV.Name = "toolExportDetailedCSV"
        Me.toolExportDetailedCSV.Size = New System.Drawing.Size(182, 30)
        Me.toolExportDetailedCSV.Text = "To CSV File"
        '
        'toolRefresh
        '
        Me.toolRefresh.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolRefresh.Enabled = False
        Me.toolRefresh.Image = My.Resources.Resources.refresh
        Me.toolRefresh.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolRefresh.Name = "toolRefresh"
        Me.toolRefresh.Size = New System.Drawing.Size(28, 29)
        Me.toolRefresh.Text = "Refresh"
        '
        'toolSep1
        '
        Me.toolSep1.Name = "toolSep1"
        Me.toolSep1.Size = New System.Drawing.Size(6, 32)
        '
        'toolShowContents
        '
        Me.toolShowContents.Checked = True
        Me.toolShowContents.CheckOnClick = True
        Me.toolShowContents.CheckState = System.Windows.Forms.CheckState.Checked
        Me.toolShowContents.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.toolShowContents.Image = CType(resources.GetObject("toolShowContents.Image"), System.Drawing.Image)
        Me.toolShowContents.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolShowContents.Name = "toolShowContents"
        Me.toolShowContents.Size = New System.Drawing.Size(122, 29)
        Me.toolShowContents.Text = "IFIC Contents"
        '
        'toolShowResults
        '
        Me.toolShowResults.Checked = True
        Me.toolShowResults.CheckOnClick = True
        Me.toolShowResults.CheckState = System.Windows.Forms.CheckState.Checked
        Me.toolShowResults.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.toolShowResults.Image = CType(resources.GetObject("toolShowResults.Image"), System.Drawing.Image)
        Me.toolShowResults.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolShowResults.Name = "toolShowResults"
        Me.toolShowResults.Size = New System.Drawing.Size(113, 29)
        Me.toolShowResults.Text = "Results Data"
        '
        'toolShowMessages
        '
        Me.toolShowMessages.Checked = True
        Me.toolShowMessages.CheckOnClick = True
        Me.toolShowMessages.CheckState = System.Windows.Forms.CheckState.Checked
        Me.toolShowMessages.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.toolShowMessages.Image = CType(resources.GetObject("toolShowMessages.Image"), System.Drawing.Image)
        Me.toolShowMessages.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolShowMessages.Name = "toolShowMessages"
        Me.toolShowMessages.Size = New System.Drawing.Size(117, 29)
        Me.toolShowMessages.Text = "Message List"
        '
        'toolSep2
        '
        Me.toolSep2.Name = "toolSep2"
        Me.toolSep2.Size = New System.Drawing.Size(6, 32)
        '
        'toolStart
        '
        Me.toolStart.Image = My.Resources.Resources.startProcess
        Me.toolStart.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolStart.Name = "toolStart"
        Me.toolStart.Size = New System.Drawing.Size(76, 29)
        Me.toolStart.Text = "Start"
        '
        'toolStop
        '
        Me.toolStop.Image = My.Resources.Resources.stopProcess
        Me.toolStop.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolStop.Name = "toolStop"
        Me.toolStop.Size = New System.Drawing.Size(77, 29)
        Me.toolStop.Text = "Stop"
        '
        'toolSep3
        '
        Me.toolSep3.Name = "toolSep3"
        Me.toolSep3.Size = New System.Drawing.Size(6, 32)
        '
        'toolSep4
        '
        Me.toolSep4.Name = "toolSep4"
        Me.toolSep4.Size = New System.Drawing.Size(6, 32)
        '
        'toolBrowseData
        '
        Me.toolBrowseData.Image = My.Resources.Resources.database_browse
        Me.toolBrowseData.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolBrowseData.Name = "toolBrowseData"
        Me.toolBrowseData.Size = New System.Drawing.Size(162, 29)
        Me.toolBrowseData.Text = "Browse To Data"
        '
        'status
        '
        Me.status.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.statusText, Me.statusProgressLabel, Me.statusProgress})
        Me.status.Location = New System.Drawing.Point(0, 749)
        Me.status.Name = "status"
        Me.status.Padding = New System.Windows.Forms.Padding(2, 0, 21, 0)
        Me.status.Size = New System.Drawing.Size(1416, 22)
        Me.status.TabIndex = 5
        '
        'statusText
        '
        Me.statusText.Name = "statusText"
        Me.statusText.Size = New System.Drawing.Size(1393, 17)
        Me.statusText.Spring = True
        Me.statusText.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'statusProgressLabel
        '
        Me.statusProgressLabel.Name = "statusProgressLabel"
        Me.statusProgressLabel.Size = New System.Drawing.Size(0, 25)
        Me.statusProgressLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.statusProgressLabel.Visible = False
        '
        'statusProgress
        '
        Me.statusProgress.Name = "statusProgress"
        Me.statusProgress.Size = New System.Drawing.Size(150, 24)
        Me.statusProgress.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.statusProgress.Visible = False
        '
        'splitMessage
        '
        Me.splitMessage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitMessage.Location = New System.Drawing.Point(0, 32)
        Me.splitMessage.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.splitMessage.Name = "splitMessage"
        Me.splitMessage.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splitMessage.Panel1
        '
        Me.splitMessage.Panel1.Controls.Add(Me.splitMain)
        '
        'splitMessage.Panel2
        '
        Me.splitMessage.Panel2.Controls.Add(Me.messages)
        Me.splitMessage.Size = New System.Drawing.Size(1416, 717)
        Me.splitMessage.SplitterDistance = 469
        Me.splitMessage.SplitterWidth = 6
        Me.splitMessage.TabIndex = 21
        '
        'splitMain
        '
        Me.splitMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitMain.Location = New System.Drawing.Point(0, 0)
        Me.splitMain.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.splitMain.Name = "splitMain"
        Me.splitMain.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splitMain.Panel1
        '
        Me.splitMain.Panel1.Controls.Add(Me.lv)
        '
        'splitMain.Panel2
        '
        Me.splitMain.Panel2.Controls.Add(Me.summary)
        Me.splitMain.Size = New System.Drawing.Size(1416, 469)
        Me.splitMain.SplitterDistance = 202
        Me.splitMain.SplitterWidth = 6
        Me.splitMain.TabIndex = 12
        '
        'lv
        '
        Me.lv.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lv.FullRowSelect = True
        Me.lv.GridLines = True
        Me.lv.HideSelection = False
        Me.lv.Location = New System.Drawing.Point(0, 0)
        Me.lv.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.lv.MultiSelect = False
        Me.lv.Name = "lv"
        Me.lv.OwnerDraw = True
        Me.lv.Size = New System.Drawing.Size(1416, 202)
        Me.lv.SmallImageList = Me.il
        Me.lv.TabIndex = 2
        Me.lv.UseCompatibleStateImageBehavior = False
        Me.lv.View = System.Windows.Forms.View.Details
        '
        'il
        '
        Me.il.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.il.ImageSize = New System.Drawing.Size(16, 16)
        Me.il.TransparentColor = System.Drawing.Color.Transparent
        '
        'summary
        '
        Me.summary.Admin = Nothing
        Me.summary.Dock = System.Windows.Forms.DockStyle.Fill
        Me.summary.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.summary.Location = New System.Drawing.Point(0, 0)
        Me.summary.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.summary.Name = "summary"
        Me.summary.NetworkOrganisation = Nothing
        Me.summary.Size = New System.Drawing.Size(1416, 261)
        Me.summary.State = ZendaDor.IFIC_Processing.tabState.E_NoData
        Me.summary.TabIndex = 3
        '
        'messages
        '
        Me.messages.Dock = System.Windows.Forms.DockStyle.Fill
        Me.messages.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.messages.Location = New System.Drawing.Point(0, 0)
        Me.messages.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.messages.MAX_ITEMS = 500
        Me.messages.Name = "messages"
        Me.messages.Size = New System.Drawing.Size(1416, 242)
        Me.messages.TabIndex = 4
        '
        'splitCompatibility
        '
        Me.splitCompatibility.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitCompatibility.Location = New System.Drawing.Point(0, 0)
        Me.splitCompatibility.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.splitCompatibility.Name = "splitCompatibility"
        Me.splitCompatibility.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splitCompatibility.Panel1
        '
        Me.splitCompatibility.Panel1.Controls.Add(Me.tableLayout)
        Me.splitCompatibility.Panel1Collapsed = True
        '
        'splitCompatibility.Panel2
        '
        Me.splitCompatibility.Panel2.Controls.Add(Me.splitMessage)
        Me.splitCompatibility.Panel2.Controls.Add(Me.status)
        Me.splitCompatibility.Panel2.Controls.Add(Me.tool)
        Me.splitCompatibility.Size = New System.Drawing.Size(1416, 771)
        Me.splitCompatibility.SplitterDistance = 122
        Me.splitCompatibility.SplitterWidth = 6
        Me.splitCompatibility.TabIndex = 15
        '
        'tableLayout
        '
        Me.tableLayout.ColumnCount = 1
        Me.tableLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tableLayout.Controls.Add(Me.lblCompatibility, 0, 0)
        Me.tableLayout.Controls.Add(Me.btnCompatibilityRefresh, 0, 1)
        Me.tableLayout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tableLayout.Location = New System.Drawing.Point(0, 0)
        Me.tableLayout.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.tableLayout.Name = "tableLayout"
        Me.tableLayout.RowCount = 2
        Me.tableLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tableLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tableLayout.Size = New System.Drawing.Size(225, 183)
        Me.tableLayout.TabIndex = 0
        '
        'lblCompatibility
        '
        Me.lblCompatibility.AutoSize = True
        Me.lblCompatibility.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblCompatibility.Location = New System.Drawing.Point(4, 0)
        Me.lblCompatibility.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblCompatibility.Name = "lblCompatibility"
        Me.lblCompatibility.Size = New System.Drawing.Size(217, 91)
        Me.lblCompatibility.TabIndex = 0
        Me.lblCompatibility.Text = "<compatibility message>"
        Me.lblCompatibility.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'btnCompatibilityRefresh
        '
        Me.btnCompatibilityRefresh.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnCompatibilityRefresh.Location = New System.Drawing.Point(53, 95)
        Me.btnCompatibilityRefresh.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnCompatibilityRefresh.Name = "btnCompatibilityRefresh"
        Me.btnCompatibilityRefresh.Size = New System.Drawing.Size(118, 34)
        Me.btnCompatibilityRefresh.TabIndex = 0
        Me.btnCompatibilityRefresh.Text = "Refresh"
        Me.btnCompatibilityRefresh.UseVisualStyleBackColor = True
        '
        'tool
        '
        Me.tool.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tool.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolOpen, Me.toolExport, Me.toolSep0, Me.toolData, Me.toolRefresh, Me.toolSep1, Me.toolShowContents, Me.toolShowResults, Me.toolShowMessages, Me.toolSep2, Me.toolStart, Me.toolStop, Me.toolSep3, Me.toolPerformAnalysis, Me.toolSep4, Me.toolSort, Me.toolSep5, Me.toolBrowseData})
        Me.tool.Location = New System.Drawing.Point(0, 0)
        Me.tool.Name = "tool"
        Me.tool.Padding = New System.Windows.Forms.Padding(0, 0, 2, 0)
        Me.tool.Size = New System.Drawing.Size(1416, 32)
        Me.tool.TabIndex = 1
        Me.tool.Text = "ToolStrip1"
        '
        'toolSep0
        '
        Me.toolSep0.Name = "toolSep0"
        Me.toolSep0.Size = New System.Drawing.Size(6, 32)
        '
        'toolData
        '
        Me.toolData.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolData.Image = My.Resources.Resources.ific
        Me.toolData.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolData.Name = "toolData"
        Me.toolData.Size = New System.Drawing.Size(28, 29)
        Me.toolData.Text = "IFIC Data"
        '
        'toolPerformAnalysis
        '
        Me.toolPerformAnalysis.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPerformITU, Me.mnuPerformOptions, Me.mnuPerformFull})
        Me.toolPerformAnalysis.Image = My.Resources.Resources.ific
        Me.toolPerformAnalysis.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolPerformAnalysis.Name = "toolPerformAnalysis"
        Me.toolPerformAnalysis.Size = New System.Drawing.Size(189, 29)
        Me.toolPerformAnalysis.Text = "Perform Analysis"
        '
        'mnuPerformITU
        '
        Me.mnuPerformITU.Name = "mnuPerformITU"
        Me.mnuPerformITU.Size = New System.Drawing.Size(238, 30)
        Me.mnuPerformITU.Text = "ITU Analysis Only"
        '
        'mnuPerformOptions
        '
        Me.mnuPerformOptions.Name = "mnuPerformOptions"
        Me.mnuPerformOptions.Size = New System.Drawing.Size(238, 30)
        Me.mnuPerformOptions.Text = "Based on Options"
        '
        'mnuPerformFull
        '
        Me.mnuPerformFull.Name = "mnuPerformFull"
        Me.mnuPerformFull.Size = New System.Drawing.Size(238, 30)
        Me.mnuPerformFull.Text = "Full Analysis"
        '
        'toolSort
        '
        Me.toolSort.Image = My.Resources.Resources.sort_asc
        Me.toolSort.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolSort.Name = "toolSort"
        Me.toolSort.Size = New System.Drawing.Size(90, 29)
        Me.toolSort.Text = "Sort"
        '
        'toolSep5
        '
        Me.toolSep5.Name = "toolSep5"
        Me.toolSep5.Size = New System.Drawing.Size(6, 32)
        '
        'frmIFICProcessing
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(144.0!, 144.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(1416, 771)
        Me.Controls.Add(Me.splitCompatibility)
        Me.DockAreas = WeifenLuo.WinFormsUI.Docking.DockAreas.Document
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.Name = "frmIFICProcessing"
        Me.Text = "IFIC Processing"
        Me.status.ResumeLayout(False)
        Me.status.PerformLayout()
        Me.splitMessage.Panel1.ResumeLayout(False)
        Me.splitMessage.Panel2.ResumeLayout(False)
        CType(Me.splitMessage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitMessage.ResumeLayout(False)
        Me.splitMain.Panel1.ResumeLayout(False)
        Me.splitMain.Panel2.ResumeLayout(False)
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitMain.ResumeLayout(False)
        Me.splitCompatibility.Panel1.ResumeLayout(False)
        Me.splitCompatibility.Panel2.ResumeLayout(False)
        Me.splitCompatibility.Panel2.PerformLayout()
        CType(Me.splitCompatibility, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitCompatibility.ResumeLayout(False)
        Me.tableLayout.ResumeLayout(False)
        Me.tableLayout.PerformLayout()
        Me.tool.ResumeLayout(False)
        Me.tool.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents miniToolStrip As System.Windows.Forms.ToolStrip

    Friend WithEvents toolOpen As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolExport As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents toolRefresh As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolShowContents As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolShowResults As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolShowMessages As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolSep2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolStart As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolStop As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolSep3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolSep4 As System.Windows.Forms.ToolStripSeparator
End Class
