Partial Class frmAnalysis_TLE
    Inherits frmDock
    Implements frmDockInterface

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAnalysis_TLE))
        Me.splitCompatibility = New System.Windows.Forms.SplitContainer()
        Me.tableLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.lblCompatibility = New System.Windows.Forms.Label()
        Me.btnCompatibilityRefresh = New System.Windows.Forms.Button()
        Me.splitMain = New System.Windows.Forms.SplitContainer()
        Me.splitLeft = New System.Windows.Forms.SplitContainer()
        Me.lv = New ZendaDor.ctrlListViewExtended()
        Me.tool = New System.Windows.Forms.ToolStrip()
        Me.toolAdd = New System.Windows.Forms.ToolStripSplitButton()
        Me.mnuAddTXT = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAddClipboard = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolExport = New System.Windows.Forms.ToolStripSplitButton()
        Me.toolExportText = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolExportCSV = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolSep5 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolImportTLE = New System.Windows.Forms.ToolStripSplitButton()
        Me.mnuImportTLELatest = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuImportTLEDateRange = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolSep4 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolRemove = New System.Windows.Forms.ToolStripButton()
        Me.toolRemoveAll = New System.Windows.Forms.ToolStripButton()
        Me.toolSep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolSetTime = New System.Windows.Forms.ToolStripSplitButton()
        Me.mnuSetTimeNow = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSetTimeEpoch = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolSep3 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolReport = New System.Windows.Forms.ToolStripSplitButton()
        Me.mnuReportDefault = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuReportCustom = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolOrbPosAnalysis = New System.Windows.Forms.ToolStripButton()
        Me.groupData = New System.Windows.Forms.GroupBox()
        Me.splitResult = New System.Windows.Forms.SplitContainer()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.lblCompatibilityResult = New System.Windows.Forms.Label()
        Me.tabData = New System.Windows.Forms.TabControl()
        Me.tabInput = New System.Windows.Forms.TabPage()
        Me.pgInput = New System.Windows.Forms.PropertyGrid()
        Me.tabResultsEpoch = New System.Windows.Forms.TabPage()
        Me.splitResultEpoch = New System.Windows.Forms.SplitContainer()
        Me.tableResultLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.lblResultEpochCompatibility = New System.Windows.Forms.Label()
        Me.pgResultEpoch = New System.Windows.Forms.PropertyGrid()
        Me.tabResultsCustom = New System.Windows.Forms.TabPage()
        Me.splitResultCustom = New System.Windows.Forms.SplitContainer()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.lblResultCustomCompatibility = New System.Windows.Forms.Label()
        Me.pgResultCustom = New System.Windows.Forms.PropertyGrid()
        Me.tabRight = New System.Windows.Forms.TabControl()
        Me.tabBeam = New System.Windows.Forms.TabPage()
        Me.splitRight = New System.Windows.Forms.SplitContainer()
        Me.ctrlBeamPlot = New ZendaDor.ctrlBeamViewer()
        Me.groupAnimation = New System.Windows.Forms.GroupBox()
        Me.btnPause = New System.Windows.Forms.Button()
        Me.lblStepSize = New System.Windows.Forms.Label()
        Me.trackStepSize = New System.Windows.Forms.TrackBar()
        Me.lblRefreshRate = New System.Windows.Forms.Label()
        Me.trackRefreshRate = New System.Windows.Forms.TrackBar()
        Me.btnStop = New System.Windows.Forms.Button()
        Me.btnStart = New System.Windows.Forms.Button()
        Me.groupDisplay = New System.Windows.Forms.GroupBox()
        Me.chkRecentre = New System.Windows.Forms.CheckBox()
        Me.picDateTime = New System.Windows.Forms.PictureBox()
        Me.lblOrbitsFuture = New System.Windows.Forms.Label()
        Me.numOrbitsFuture = New System.Windows.Forms.NumericUpDown()
        Me.lblOrbits = New System.Windows.Forms.Label()
        Me.numOrbitsPast = New System.Windows.Forms.NumericUpDown()
        Me.chkPlotLine = New System.Windows.Forms.CheckBox()
        Me.dtTime = New System.Windows.Forms.DateTimePicker()
        Me.dtDate = New System.Windows.Forms.DateTimePicker()
        Me.tabHistoric = New System.Windows.Forms.TabPage()
        Me.splitHistoric = New System.Windows.Forms.SplitContainer()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.lblCompatibilityHistoric = New System.Windows.Forms.Label()
        Me.statusChart = New System.Windows.Forms.StatusStrip()
        Me.statusChartText = New System.Windows.Forms.ToolStripStatusLabel()
        Me.statusChartLocation = New System.Windows.Forms.ToolStripStatusLabel()
        Me.toolChart = New System.Windows.Forms.ToolStrip()
        Me.toolChartCopy = New System.Windows.Forms.ToolStripButton()
        Me.toolResetView = New System.Windows.Forms.ToolStripButton()
        Me.toolChartSep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolChartLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.toolChartType = New System.Windows.Forms.ToolStripComboBox()
        Me.toolChartSep2 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolChartLegendLabel = New System.Windows.Forms.ToolStripLabel()
        Me.toolChartLegend = New System.Windows.Forms.ToolStripComboBox()
        Me.il = New System.Windows.Forms.ImageList(Me.components)
        Me.status = New System.Windows.Forms.StatusStrip()
        Me.statusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.timer = New System.Windows.Forms.Timer(Me.components)
        Me.miniToolStrip = New System.Windows.Forms.ToolStrip()
        CType(Me.splitCompatibility, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitCompatibility.Panel1.SuspendLayout()
        Me.splitCompatibility.Panel2.SuspendLayout()
        Me.splitCompatibility.SuspendLayout()
        Me.tableLayout.SuspendLayout()
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitMain.Panel1.SuspendLayout()
        Me.splitMain.Panel2.SuspendLayout()
        Me.splitMain.SuspendLayout()
        CType(Me.splitLeft, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitLeft.Panel1.SuspendLayout()
        Me.splitLeft.Panel2.SuspendLayout()
        Me.splitLeft.SuspendLayout()
        Me.tool.SuspendLayout()
        Me.groupData.SuspendLayout()
        CType(Me.splitResult, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitResult.Panel1.SuspendLayout()
        Me.splitResult.Panel2.SuspendLayout()
        Me.splitResult.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.tabData.SuspendLayout()
        Me.tabInput.SuspendLayout()
        Me.tabResultsEpoch.SuspendLayout()
        CType(Me.splitResultEpoch, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitResultEpoch.Panel1.SuspendLayout()
        Me.splitResultEpoch.Panel2.SuspendLayout()
        Me.splitResultEpoch.SuspendLayout()
        Me.tableResultLayout.SuspendLayout()
        Me.tabResultsCustom.SuspendLayout()
        CType(Me.splitResultCustom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitResultCustom.Panel1.SuspendLayout()
        Me.splitResultCustom.Panel2.SuspendLayout()
        Me.splitResultCustom.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.tabRight.SuspendLayout()
        Me.tabBeam.SuspendLayout()
        CType(Me.splitRight, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitRight.Panel1.SuspendLayout()
        Me.splitRight.Panel2.SuspendLayout()
        Me.splitRight.SuspendLayout()
        Me.groupAnimation.SuspendLayout()
        CType(Me.trackStepSize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trackRefreshRate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.groupDisplay.SuspendLayout()
        CType(Me.picDateTime, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numOrbitsFuture, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numOrbitsPast, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabHistoric.SuspendLayout()
        CType(Me.splitHistoric, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitHistoric.Panel1.SuspendLayout()
        Me.splitHistoric.Panel2.SuspendLayout()
        Me.splitHistoric.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.statusChart.SuspendLayout()
        Me.toolChart.SuspendLayout()
        Me.status.SuspendLayout()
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
        Me.splitCompatibility.Panel1.Controls.Add(Me.tableLayout)
        Me.splitCompatibility.Panel1Collapsed = True
        '
        'splitCompatibility.Panel2
        '
        Me.splitCompatibility.Panel2.Controls.Add(Me.splitMain)
        Me.splitCompatibility.Panel2.Controls.Add(Me.status)
        Me.splitCompatibility.Size = New System.Drawing.Size(1192, 557)
        Me.splitCompatibility.SplitterDistance = 160
        Me.splitCompatibility.TabIndex = 1
        '
        'tableLayout
        '
        Me.tableLayout.ColumnCount = 1
        Me.tableLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tableLayout.Controls.Add(Me.lblCompatibility, 0, 0)
        Me.tableLayout.Controls.Add(Me.btnCompatibilityRefresh, 0, 1)
        Me.tableLayout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tableLayout.Location = New System.Drawing.Point(0, 0)
        Me.tableLayout.Name = "tableLayout"
        Me.tableLayout.RowCount = 2
        Me.tableLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tableLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tableLayout.Size = New System.Drawing.Size(150, 160)
        Me.tableLayout.TabIndex = 6
        '
        'lblCompatibility
        '
        Me.lblCompatibility.AutoSize = True
        Me.lblCompatibility.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblCompatibility.Location = New System.Drawing.Point(3, 0)
        Me.lblCompatibility.Name = "lblCompatibility"
        Me.lblCompatibility.Size = New System.Drawing.Size(144, 80)
        Me.lblCompatibility.TabIndex = 0
        Me.lblCompatibility.Text = "<compatibility message>"
        Me.lblCompatibility.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'btnCompatibilityRefresh
        '
        Me.btnCompatibilityRefresh.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnCompatibilityRefresh.Location = New System.Drawing.Point(35, 83)
        Me.btnCompatibilityRefresh.Name = "btnCompatibilityRefresh"
        Me.btnCompatibilityRefresh.Size = New System.Drawing.Size(79, 23)
        Me.btnCompatibilityRefresh.TabIndex = 0
        Me.btnCompatibilityRefresh.Text = "Refresh"
        Me.btnCompatibilityRefresh.UseVisualStyleBackColor = True
        '
        'splitMain
        '
        Me.splitMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitMain.Location = New System.Drawing.Point(0, 0)
        Me.splitMain.Name = "splitMain"
        '
        'splitMain.Panel1
        '
        Me.splitMain.Panel1.Controls.Add(Me.splitLeft)
        '
        'splitMain.Panel2
        '
        Me.splitMain.Panel2.Controls.Add(Me.tabRight)
        Me.splitMain.Size = New System.Drawing.Size(1192, 535)
        Me.splitMain.SplitterDistance = 594
        Me.splitMain.TabIndex = 4
        '
        'splitLeft
        '
        Me.splitLeft.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitLeft.Location = New System.Drawing.Point(0, 0)
        Me.splitLeft.Name = "splitLeft"
        Me.splitLeft.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splitLeft.Panel1
        '
        Me.splitLeft.Panel1.Controls.Add(Me.lv)
        Me.splitLeft.Panel1.Controls.Add(Me.tool)
        '
        'splitLeft.Panel2
        '
        Me.splitLeft.Panel2.Controls.Add(Me.groupData)
        Me.splitLeft.Size = New System.Drawing.Size(594, 535)
        Me.splitLeft.SplitterDistance = 256
        Me.splitLeft.TabIndex = 0
        '
        'lv
        '
        Me.lv.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lv.FullRowSelect = True
        Me.lv.GridLines = True
        Me.lv.HideSelection = False
        Me.lv.Location = New System.Drawing.Point(0, 34)
        Me.lv.Name = "lv"
        Me.lv.Size = New System.Drawing.Size(594, 222)
        Me.lv.TabIndex = 4
        Me.lv.UseCompatibleStateImageBehavior = False
        Me.lv.View = System.Windows.Forms.View.Details
        '
        'tool
        '
        Me.tool.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tool.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolAdd, Me.toolExport, Me.toolSep5, Me.toolImportTLE, Me.toolSep4, Me.toolRemove, Me.toolRemoveAll, Me.toolSep1, Me.toolSetTime, Me.toolSep3, Me.toolReport, Me.toolOrbPosAnalysis})
        Me.tool.Location = New System.Drawing.Point(0, 0)
        Me.tool.Name = "tool"
        Me.tool.Size = New System.Drawing.Size(594, 34)
        Me.tool.TabIndex = 3
        Me.tool.Text = "ToolStrip1"
        '
        'toolAdd
        '
        Me.toolAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolAdd.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAddTXT, Me.mnuAddClipboard})
        Me.toolAdd.Image = My.Resources.Resources.output_add
        Me.toolAdd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolAdd.Name = "toolAdd"
        Me.toolAdd.Size = New System.Drawing.Size(45, 29)
        Me.toolAdd.Text = "Add TLE"
        '
        'mnuAddTXT
        '
        Me.mnuAddTXT.Name = "mnuAddTXT"
        Me.mnuAddTXT.Size = New System.Drawing.Size(239, 34)
        Me.mnuAddTXT.Text = "From Text File"
        '
        'mnuAddClipboard
        '
        Me.mnuAddClipboard.Name = "mnuAddClipboard"
        Me.mnuAddClipboard.Size = New System.Drawing.Size(239, 34)
        Me.mnuAddClipboard.Text = "From Clipboard"
        '
        'toolExport
        '
        Me.toolExport.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolExport.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolExportText, Me.toolExportCSV})
        Me.toolExport.Image = My.Resources.Resources.output_export
        Me.toolExport.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolExport.Name = "toolExport"
        Me.toolExport.Size = New System.Drawing.Size(45, 29)
        Me.toolExport.Text = "Export Results"
        '
        'toolExportText
        '
        Me.toolExportText.Name = "toolExportText"
        Me.toolExportText.Size = New System.Drawing.Size(200, 34)
        Me.toolExportText.Text = "To Text File"
        '
        'toolExportCSV
        '
        Me.toolExportCSV.Name = "toolExportCSV"
        Me.toolExportCSV.Size = New System.Drawing.Size(200, 34)
        Me.toolExportCSV.Text = "To CSV File"
        '
        'toolSep5
        '
        Me.toolSep5.Name = "toolSep5"
        Me.toolSep5.Size = New System.Drawing.Size(6, 34)
        '
        'toolImportTLE
        '
        Me.toolImportTLE.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolImportTLE.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuImportTLELatest, Me.mnuImportTLEDateRange})
        Me.toolImportTLE.Image = My.Resources.Resources.document_tle_import
        Me.toolImportTLE.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolImportTLE.Name = "toolImportTLE"
        Me.toolImportTLE.Size = New System.Drawing.Size(45, 29)
        Me.toolImportTLE.Text = "Import TLE Data from Space-Track"
        '
        'mnuImportTLELatest
        '
        Me.mnuImportTLELatest.Name = "mnuImportTLELatest"
        Me.mnuImportTLELatest.Size = New System.Drawing.Size(268, 34)
        Me.mnuImportTLELatest.Text = "Latest TLE"
        '
        'mnuImportTLEDateRange
        '
        Me.mnuImportTLEDateRange.Name = "mnuImportTLEDateRange"
        Me.mnuImportTLEDateRange.Size = New System.Drawing.Size(268, 34)
        Me.mnuImportTLEDateRange.Text = "Specify Date Range"
        '
        'toolSep4
        '
        Me.toolSep4.Name = "toolSep4"
        Me.toolSep4.Size = New System.Drawing.Size(6, 34)
        '
        'toolRemove
        '
        Me.toolRemove.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolRemove.Image = My.Resources.Resources.delete5
        Me.toolRemove.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolRemove.Name = "toolRemove"
        Me.toolRemove.Size = New System.Drawing.Size(34, 29)
        Me.toolRemove.Text = "Remove"
        '
        'toolRemoveAll
        '
        Me.toolRemoveAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolRemoveAll.Image = My.Resources.Resources.delete4
        Me.toolRemoveAll.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolRemoveAll.Name = "toolRemoveAll"
        Me.toolRemoveAll.Size = New System.Drawing.Size(34, 29)
        Me.toolRemoveAll.Text = "Remove All"
        '
        'toolSep1
        '
        Me.toolSep1.Name = "toolSep1"
        Me.toolSep1.Size = New System.Drawing.Size(6, 34)
        '
        'toolSetTime
        '
        Me.toolSetTime.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSetTimeNow, Me.mnuSetTimeEpoch})
        Me.toolSetTime.Image = My.Resources.Resources.clock
        Me.toolSetTime.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolSetTime.Name = "toolSetTime"
        Me.toolSetTime.Size = New System.Drawing.Size(236, 29)
        Me.toolSetTime.Text = "Set Custom Date/Time"
        '
        'mnuSetTimeNow
        '
        Me.mnuSetTimeNow.Name = "mnuSetTimeNow"
        Me.mnuSetTimeNow.Size = New System.Drawing.Size(273, 34)
        Me.mnuSetTimeNow.Text = "To Now"
        '
        'mnuSetTimeEpoch
        '
        Me.mnuSetTimeEpoch.Name = "mnuSetTimeEpoch"
        Me.mnuSetTimeEpoch.Size = New System.Drawing.Size(273, 34)
        Me.mnuSetTimeEpoch.Text = "To Epoch Date/Time"
        '
        'toolSep3
        '
        Me.toolSep3.Name = "toolSep3"
        Me.toolSep3.Size = New System.Drawing.Size(6, 34)
        '
        'toolReport
        '
        Me.toolReport.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuReportDefault, Me.mnuReportCustom})
        Me.toolReport.Image = My.Resources.Resources.report
        Me.toolReport.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolReport.Name = "toolReport"
        Me.toolReport.Size = New System.Drawing.Size(110, 29)
        Me.toolReport.Text = "Report"
        '
        'mnuReportDefault
        '
        Me.mnuReportDefault.Name = "mnuReportDefault"
        Me.mnuReportDefault.Size = New System.Drawing.Size(257, 34)
        Me.mnuReportDefault.Text = "To Default Report"
        '
        'mnuReportCustom
        '
        Me.mnuReportCustom.Name = "mnuReportCustom"
        Me.mnuReportCustom.Size = New System.Drawing.Size(257, 34)
        Me.mnuReportCustom.Text = "To Custom Report"
        '
        'toolOrbPosAnalysis
        '
        Me.toolOrbPosAnalysis.Image = CType(resources.GetObject("toolOrbPosAnalysis.Image"), System.Drawing.Image)
        Me.toolOrbPosAnalysis.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolOrbPosAnalysis.Name = "toolOrbPosAnalysis"
        Me.toolOrbPosAnalysis.Size = New System.Drawing.Size(181, 29)
        Me.toolOrbPosAnalysis.Text = "Orb. Pos. Analysis"
        Me.toolOrbPosAnalysis.Visible = False
        '
        'groupData
        '
        Me.groupData.Controls.Add(Me.splitResult)
        Me.groupData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.groupData.Location = New System.Drawing.Point(0, 0)
        Me.groupData.Name = "groupData"
        Me.groupData.Size = New System.Drawing.Size(594, 275)
        Me.groupData.TabIndex = 0
        Me.groupData.TabStop = False
        Me.groupData.Text = "Input / Result Data"
        '
        'splitResult
        '
        Me.splitResult.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitResult.Location = New System.Drawing.Point(3, 23)
        Me.splitResult.Name = "splitResult"
        Me.splitResult.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splitResult.Panel1
        '
        Me.splitResult.Panel1.Controls.Add(Me.TableLayoutPanel3)
        '
        'splitResult.Panel2
        '
        Me.splitResult.Panel2.Controls.Add(Me.tabData)
        Me.splitResult.Size = New System.Drawing.Size(588, 249)
        Me.splitResult.SplitterDistance = 80
        Me.splitResult.TabIndex = 6
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.ColumnCount = 1
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.lblCompatibilityResult, 0, 0)
        Me.TableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 2
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(588, 80)
        Me.TableLayoutPanel3.TabIndex = 1
        '
        'lblCompatibilityResult
        '
        Me.lblCompatibilityResult.AutoSize = True
        Me.lblCompatibilityResult.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblCompatibilityResult.Location = New System.Drawing.Point(3, 0)
        Me.lblCompatibilityResult.Name = "lblCompatibilityResult"
        Me.lblCompatibilityResult.Size = New System.Drawing.Size(582, 40)
        Me.lblCompatibilityResult.TabIndex = 0
        Me.lblCompatibilityResult.Text = "<compatibility message>"
        Me.lblCompatibilityResult.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'tabData
        '
        Me.tabData.Controls.Add(Me.tabInput)
        Me.tabData.Controls.Add(Me.tabResultsEpoch)
        Me.tabData.Controls.Add(Me.tabResultsCustom)
        Me.tabData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabData.Location = New System.Drawing.Point(0, 0)
        Me.tabData.Name = "tabData"
        Me.tabData.SelectedIndex = 1
        Me.tabData.Size = New System.Drawing.Size(588, 165)
        Me.tabData.TabIndex = 6
        '
        'tabInput
        '
        Me.tabInput.Controls.Add(Me.pgInput)
        Me.tabInput.Location = New System.Drawing.Point(4, 30)
        Me.tabInput.Name = "tabInput"
        Me.tabInput.Padding = New System.Windows.Forms.Padding(3)
        Me.tabInput.Size = New System.Drawing.Size(580, 131)
        Me.tabInput.TabIndex = 0
        Me.tabInput.Text = "Input Data"
        Me.tabInput.UseVisualStyleBackColor = True
        '
        'pgInput
        '
        Me.pgInput.CategoryForeColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.pgInput.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pgInput.LineColor = System.Drawing.SystemColors.ControlDark
        Me.pgInput.Location = New System.Drawing.Point(3, 3)
        Me.pgInput.Name = "pgInput"
        Me.pgInput.PropertySort = System.Windows.Forms.PropertySort.NoSort
        Me.pgInput.Size = New System.Drawing.Size(574, 125)
        Me.pgInput.TabIndex = 10
        Me.pgInput.ToolbarVisible = False
        '
        'tabResultsEpoch
        '
        Me.tabResultsEpoch.Controls.Add(Me.splitResultEpoch)
        Me.tabResultsEpoch.Location = New System.Drawing.Point(4, 29)
        Me.tabResultsEpoch.Name = "tabResultsEpoch"
        Me.tabResultsEpoch.Padding = New System.Windows.Forms.Padding(3)
        Me.tabResultsEpoch.Size = New System.Drawing.Size(580, 133)
        Me.tabResultsEpoch.TabIndex = 2
        Me.tabResultsEpoch.Text = "Results (Epoch)"
        Me.tabResultsEpoch.UseVisualStyleBackColor = True
        '
        'splitResultEpoch
        '
        Me.splitResultEpoch.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitResultEpoch.Location = New System.Drawing.Point(3, 3)
        Me.splitResultEpoch.Name = "splitResultEpoch"
        Me.splitResultEpoch.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splitResultEpoch.Panel1
        '
        Me.splitResultEpoch.Panel1.Controls.Add(Me.tableResultLayout)
        '
        'splitResultEpoch.Panel2
        '
        Me.splitResultEpoch.Panel2.Controls.Add(Me.pgResultEpoch)
        Me.splitResultEpoch.Size = New System.Drawing.Size(574, 127)
        Me.splitResultEpoch.SplitterDistance = 38
        Me.splitResultEpoch.TabIndex = 1
        '
        'tableResultLayout
        '
        Me.tableResultLayout.ColumnCount = 1
        Me.tableResultLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tableResultLayout.Controls.Add(Me.lblResultEpochCompatibility, 0, 0)
        Me.tableResultLayout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tableResultLayout.Location = New System.Drawing.Point(0, 0)
        Me.tableResultLayout.Name = "tableResultLayout"
        Me.tableResultLayout.RowCount = 2
        Me.tableResultLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tableResultLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tableResultLayout.Size = New System.Drawing.Size(574, 38)
        Me.tableResultLayout.TabIndex = 1
        '
        'lblResultEpochCompatibility
        '
        Me.lblResultEpochCompatibility.AutoSize = True
        Me.lblResultEpochCompatibility.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblResultEpochCompatibility.Location = New System.Drawing.Point(3, 0)
        Me.lblResultEpochCompatibility.Name = "lblResultEpochCompatibility"
        Me.lblResultEpochCompatibility.Size = New System.Drawing.Size(568, 19)
        Me.lblResultEpochCompatibility.TabIndex = 0
        Me.lblResultEpochCompatibility.Text = "<compatibility message>"
        Me.lblResultEpochCompatibility.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'pgResultEpoch
        '
        Me.pgResultEpoch.CategoryForeColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.pgResultEpoch.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pgResultEpoch.LineColor = System.Drawing.SystemColors.ControlDark
        Me.pgResultEpoch.Location = New System.Drawing.Point(0, 0)
        Me.pgResultEpoch.Name = "pgResultEpoch"
        Me.pgResultEpoch.PropertySort = System.Windows.Forms.PropertySort.NoSort
        Me.pgResultEpoch.Size = New System.Drawing.Size(574, 85)
        Me.pgResultEpoch.TabIndex = 8
        Me.pgResultEpoch.ToolbarVisible = False
        '
        'tabResultsCustom
        '
        Me.tabResultsCustom.Controls.Add(Me.splitResultCustom)
        Me.tabResultsCustom.Location = New System.Drawing.Point(4, 29)
        Me.tabResultsCustom.Name = "tabResultsCustom"
        Me.tabResultsCustom.Padding = New System.Windows.Forms.Padding(3)
        Me.tabResultsCustom.Size = New System.Drawing.Size(580, 133)
        Me.tabResultsCustom.TabIndex = 3
        Me.tabResultsCustom.Text = "Results (Custom)"
        Me.tabResultsCustom.UseVisualStyleBackColor = True
        '
        'splitResultCustom
        '
        Me.splitResultCustom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitResultCustom.Location = New System.Drawing.Point(3, 3)
        Me.splitResultCustom.Name = "splitResultCustom"
        Me.splitResultCustom.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splitResultCustom.Panel1
        '
        Me.splitResultCustom.Panel1.Controls.Add(Me.TableLayoutPanel2)
        '
        'splitResultCustom.Panel2
        '
        Me.splitResultCustom.Panel2.Controls.Add(Me.pgResultCustom)
        Me.splitResultCustom.Size = New System.Drawing.Size(574, 127)
        Me.splitResultCustom.SplitterDistance = 38
        Me.splitResultCustom.TabIndex = 1
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 1
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.lblResultCustomCompatibility, 0, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 2
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(574, 38)
        Me.TableLayoutPanel2.TabIndex = 1
        '
        'lblResultCustomCompatibility
        '
        Me.lblResultCustomCompatibility.AutoSize = True
        Me.lblResultCustomCompatibility.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblResultCustomCompatibility.Location = New System.Drawing.Point(3, 0)
        Me.lblResultCustomCompatibility.Name = "lblResultCustomCompatibility"
        Me.lblResultCustomCompatibility.Size = New System.Drawing.Size(568, 19)
        Me.lblResultCustomCompatibility.TabIndex = 0
        Me.lblResultCustomCompatibility.Text = "<compatibility message>"
        Me.lblResultCustomCompatibility.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'pgResultCustom
        '
        Me.pgResultCustom.CategoryForeColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.pgResultCustom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pgResultCustom.LineColor = System.Drawing.SystemColors.ControlDark
        Me.pgResultCustom.Location = New System.Drawing.Point(0, 0)
        Me.pgResultCustom.Name = "pgResultCustom"
        Me.pgResultCustom.PropertySort = System.Windows.Forms.PropertySort.NoSort
        Me.pgResultCustom.Size = New System.Drawing.Size(574, 85)
        Me.pgResultCustom.TabIndex = 8
        Me.pgResultCustom.ToolbarVisible = False
        '
        'tabRight
        '
        Me.tabRight.Controls.Add(Me.tabBeam)
        Me.tabRight.Controls.Add(Me.tabHistoric)
        Me.tabRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabRight.ImageList = Me.il
        Me.tabRight.Location = New System.Drawing.Point(0, 0)
        Me.tabRight.Name = "tabRight"
        Me.tabRight.SelectedIndex = 0
        Me.tabRight.Size = New System.Drawing.Size(594, 535)
        Me.tabRight.TabIndex = 0
        '
        'tabBeam
        '
        Me.tabBeam.Controls.Add(Me.splitRight)
        Me.tabBeam.Location = New System.Drawing.Point(4, 30)
        Me.tabBeam.Name = "tabBeam"
        Me.tabBeam.Padding = New System.Windows.Forms.Padding(3)
        Me.tabBeam.Size = New System.Drawing.Size(586, 501)
        Me.tabBeam.TabIndex = 0
        Me.tabBeam.Text = "Beam Plot"
        Me.tabBeam.UseVisualStyleBackColor = True
        '
        'splitRight
        '
        Me.splitRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitRight.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.splitRight.IsSplitterFixed = True
        Me.splitRight.Location = New System.Drawing.Point(3, 3)
        Me.splitRight.Name = "splitRight"
        Me.splitRight.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splitRight.Panel1
        '
        Me.splitRight.Panel1.Controls.Add(Me.ctrlBeamPlot)
        '
        'splitRight.Panel2
        '
        Me.splitRight.Panel2.Controls.Add(Me.groupAnimation)
        Me.splitRight.Panel2.Controls.Add(Me.groupDisplay)
        Me.splitRight.Size = New System.Drawing.Size(580, 495)
        Me.splitRight.SplitterDistance = 303
        Me.splitRight.TabIndex = 1
        '
        'ctrlBeamPlot
        '
        Me.ctrlBeamPlot.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctrlBeamPlot.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctrlBeamPlot.Location = New System.Drawing.Point(0, 0)
        Me.ctrlBeamPlot.MasterViewPosition = CType(resources.GetObject("ctrlBeamPlot.MasterViewPosition"), System.Drawing.PointF)
        Me.ctrlBeamPlot.Name = "ctrlBeamPlot"
        Me.ctrlBeamPlot.Size = New System.Drawing.Size(580, 303)
        Me.ctrlBeamPlot.TabIndex = 0
        Me.ctrlBeamPlot.VisibleEarthColour = System.Drawing.Color.Blue
        '
        'groupAnimation
        '
        Me.groupAnimation.Controls.Add(Me.btnPause)
        Me.groupAnimation.Controls.Add(Me.lblStepSize)
        Me.groupAnimation.Controls.Add(Me.trackStepSize)
        Me.groupAnimation.Controls.Add(Me.lblRefreshRate)
        Me.groupAnimation.Controls.Add(Me.trackRefreshRate)
        Me.groupAnimation.Controls.Add(Me.btnStop)
        Me.groupAnimation.Controls.Add(Me.btnStart)
        Me.groupAnimation.Dock = System.Windows.Forms.DockStyle.Fill
        Me.groupAnimation.Location = New System.Drawing.Point(0, 109)
        Me.groupAnimation.Name = "groupAnimation"
        Me.groupAnimation.Size = New System.Drawing.Size(580, 79)
        Me.groupAnimation.TabIndex = 14
        Me.groupAnimation.TabStop = False
        Me.groupAnimation.Text = "Animation"
        '
        'btnPause
        '
        Me.btnPause.Enabled = False
        Me.btnPause.Image = My.Resources.Resources.pause
        Me.btnPause.Location = New System.Drawing.Point(38, 20)
        Me.btnPause.Name = "btnPause"
        Me.btnPause.Size = New System.Drawing.Size(23, 23)
        Me.btnPause.TabIndex = 16
        Me.btnPause.UseVisualStyleBackColor = True
        '
        'lblStepSize
        '
        Me.lblStepSize.AutoSize = True
        Me.lblStepSize.Location = New System.Drawing.Point(275, 56)
        Me.lblStepSize.Name = "lblStepSize"
        Me.lblStepSize.Size = New System.Drawing.Size(78, 21)
        Me.lblStepSize.TabIndex = 14
        Me.lblStepSize.Text = "Step Size"
        '
        'trackStepSize
        '
        Me.trackStepSize.BackColor = System.Drawing.SystemColors.Window
        Me.trackStepSize.LargeChange = 10
        Me.trackStepSize.Location = New System.Drawing.Point(275, 20)
        Me.trackStepSize.Maximum = 3600
        Me.trackStepSize.Minimum = 5
        Me.trackStepSize.Name = "trackStepSize"
        Me.trackStepSize.Size = New System.Drawing.Size(170, 69)
        Me.trackStepSize.SmallChange = 5
        Me.trackStepSize.TabIndex = 13
        Me.trackStepSize.TickFrequency = 250
        Me.trackStepSize.Value = 60
        '
        'lblRefreshRate
        '
        Me.lblRefreshRate.AutoSize = True
        Me.lblRefreshRate.Location = New System.Drawing.Point(96, 52)
        Me.lblRefreshRate.Name = "lblRefreshRate"
        Me.lblRefreshRate.Size = New System.Drawing.Size(107, 21)
        Me.lblRefreshRate.TabIndex = 12
        Me.lblRefreshRate.Text = "Refresh Rate"
        '
        'trackRefreshRate
        '
        Me.trackRefreshRate.BackColor = System.Drawing.SystemColors.Window
        Me.trackRefreshRate.LargeChange = 100
        Me.trackRefreshRate.Location = New System.Drawing.Point(96, 20)
        Me.trackRefreshRate.Maximum = 1000
        Me.trackRefreshRate.Minimum = 10
        Me.trackRefreshRate.Name = "trackRefreshRate"
        Me.trackRefreshRate.Size = New System.Drawing.Size(170, 69)
        Me.trackRefreshRate.SmallChange = 5
        Me.trackRefreshRate.TabIndex = 11
        Me.trackRefreshRate.TickFrequency = 100
        Me.trackRefreshRate.Value = 100
        '
        'btnStop
        '
        Me.btnStop.Enabled = False
        Me.btnStop.Image = My.Resources.Resources.stopProcess
        Me.btnStop.Location = New System.Drawing.Point(67, 20)
        Me.btnStop.Name = "btnStop"
        Me.btnStop.Size = New System.Drawing.Size(23, 23)
        Me.btnStop.TabIndex = 10
        Me.btnStop.UseVisualStyleBackColor = True
        '
        'btnStart
        '
        Me.btnStart.Image = My.Resources.Resources.startProcess
        Me.btnStart.Location = New System.Drawing.Point(9, 20)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(23, 23)
        Me.btnStart.TabIndex = 9
        Me.btnStart.UseVisualStyleBackColor = True
        '
        'groupDisplay
        '
        Me.groupDisplay.Controls.Add(Me.chkRecentre)
        Me.groupDisplay.Controls.Add(Me.picDateTime)
        Me.groupDisplay.Controls.Add(Me.lblOrbitsFuture)
        Me.groupDisplay.Controls.Add(Me.numOrbitsFuture)
        Me.groupDisplay.Controls.Add(Me.lblOrbits)
        Me.groupDisplay.Controls.Add(Me.numOrbitsPast)
        Me.groupDisplay.Controls.Add(Me.chkPlotLine)
        Me.groupDisplay.Controls.Add(Me.dtTime)
        Me.groupDisplay.Controls.Add(Me.dtDate)
        Me.groupDisplay.Dock = System.Windows.Forms.DockStyle.Top
        Me.groupDisplay.Location = New System.Drawing.Point(0, 0)
        Me.groupDisplay.Name = "groupDisplay"
        Me.groupDisplay.Size = New System.Drawing.Size(580, 109)
        Me.groupDisplay.TabIndex = 13
        Me.groupDisplay.TabStop = False
        Me.groupDisplay.Text = "Display Options (in UTC)"
        '
        'chkRecentre
        '
        Me.chkRecentre.AutoSize = True
        Me.chkRecentre.Checked = True
        Me.chkRecentre.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkRecentre.Location = New System.Drawing.Point(9, 75)
        Me.chkRecentre.Name = "chkRecentre"
        Me.chkRecentre.Size = New System.Drawing.Size(308, 25)
        Me.chkRecentre.TabIndex = 28
        Me.chkRecentre.Text = "Re-Centre View on Selected Satellite"
        Me.chkRecentre.UseVisualStyleBackColor = True
        '
        'picDateTime
        '
        Me.picDateTime.Image = My.Resources.Resources.clock
        Me.picDateTime.Location = New System.Drawing.Point(9, 23)
        Me.picDateTime.Name = "picDateTime"
        Me.picDateTime.Size = New System.Drawing.Size(16, 16)
        Me.picDateTime.TabIndex = 27
        Me.picDateTime.TabStop = False
        '
        'lblOrbitsFuture
        '
        Me.lblOrbitsFuture.AutoSize = True
        Me.lblOrbitsFuture.Location = New System.Drawing.Point(387, 51)
        Me.lblOrbitsFuture.Name = "lblOrbitsFuture"
        Me.lblOrbitsFuture.Size = New System.Drawing.Size(71, 21)
        Me.lblOrbitsFuture.TabIndex = 26
        Me.lblOrbitsFuture.Text = "orbit(s)."
        '
        'numOrbitsFuture
        '
        Me.numOrbitsFuture.Location = New System.Drawing.Point(319, 48)
        Me.numOrbitsFuture.Maximum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.numOrbitsFuture.Name = "numOrbitsFuture"
        Me.numOrbitsFuture.Size = New System.Drawing.Size(62, 27)
        Me.numOrbitsFuture.TabIndex = 25
        Me.numOrbitsFuture.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lblOrbits
        '
        Me.lblOrbits.AutoSize = True
        Me.lblOrbits.Location = New System.Drawing.Point(213, 50)
        Me.lblOrbits.Name = "lblOrbits"
        Me.lblOrbits.Size = New System.Drawing.Size(153, 21)
        Me.lblOrbits.TabIndex = 24
        Me.lblOrbits.Text = "orbit(s) and future:"
        '
        'numOrbitsPast
        '
        Me.numOrbitsPast.Location = New System.Drawing.Point(145, 48)
        Me.numOrbitsPast.Maximum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.numOrbitsPast.Name = "numOrbitsPast"
        Me.numOrbitsPast.Size = New System.Drawing.Size(62, 27)
        Me.numOrbitsPast.TabIndex = 23
        Me.numOrbitsPast.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'chkPlotLine
        '
        Me.chkPlotLine.AutoSize = True
        Me.chkPlotLine.Checked = True
        Me.chkPlotLine.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkPlotLine.Location = New System.Drawing.Point(9, 50)
        Me.chkPlotLine.Name = "chkPlotLine"
        Me.chkPlotLine.Size = New System.Drawing.Size(207, 25)
        Me.chkPlotLine.TabIndex = 22
        Me.chkPlotLine.Text = "Plot position over past:"
        Me.chkPlotLine.UseVisualStyleBackColor = True
        '
        'dtTime
        '
        Me.dtTime.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dtTime.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.dtTime.Location = New System.Drawing.Point(480, 21)
        Me.dtTime.Name = "dtTime"
        Me.dtTime.ShowUpDown = True
        Me.dtTime.Size = New System.Drawing.Size(94, 27)
        Me.dtTime.TabIndex = 21
        '
        'dtDate
        '
        Me.dtDate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dtDate.Location = New System.Drawing.Point(31, 21)
        Me.dtDate.Name = "dtDate"
        Me.dtDate.Size = New System.Drawing.Size(443, 27)
        Me.dtDate.TabIndex = 20
        '
        'tabHistoric
        '
        Me.tabHistoric.Controls.Add(Me.splitHistoric)
        Me.tabHistoric.Location = New System.Drawing.Point(4, 30)
        Me.tabHistoric.Name = "tabHistoric"
        Me.tabHistoric.Padding = New System.Windows.Forms.Padding(3)
        Me.tabHistoric.Size = New System.Drawing.Size(586, 501)
        Me.tabHistoric.TabIndex = 1
        Me.tabHistoric.Text = "Historical Analysis"
        Me.tabHistoric.UseVisualStyleBackColor = True
        '
        'splitHistoric
        '
        Me.splitHistoric.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitHistoric.Location = New System.Drawing.Point(3, 3)
        Me.splitHistoric.Name = "splitHistoric"
        Me.splitHistoric.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splitHistoric.Panel1
        '
        Me.splitHistoric.Panel1.Controls.Add(Me.TableLayoutPanel1)
        '
        'splitHistoric.Panel2
        '
        Me.splitHistoric.Panel2.Controls.Add(Me.statusChart)
        Me.splitHistoric.Panel2.Controls.Add(Me.toolChart)
        Me.splitHistoric.Size = New System.Drawing.Size(580, 495)
        Me.splitHistoric.SplitterDistance = 161
        Me.splitHistoric.TabIndex = 3
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.lblCompatibilityHistoric, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(580, 161)
        Me.TableLayoutPanel1.TabIndex = 1
        '
        'lblCompatibilityHistoric
        '
        Me.lblCompatibilityHistoric.AutoSize = True
        Me.lblCompatibilityHistoric.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblCompatibilityHistoric.Location = New System.Drawing.Point(3, 0)
        Me.lblCompatibilityHistoric.Name = "lblCompatibilityHistoric"
        Me.lblCompatibilityHistoric.Size = New System.Drawing.Size(574, 80)
        Me.lblCompatibilityHistoric.TabIndex = 0
        Me.lblCompatibilityHistoric.Text = "<compatibility message>"
        Me.lblCompatibilityHistoric.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'statusChart
        '
        Me.statusChart.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.statusChart.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.statusChartText, Me.statusChartLocation})
        Me.statusChart.Location = New System.Drawing.Point(0, 302)
        Me.statusChart.Name = "statusChart"
        Me.statusChart.Size = New System.Drawing.Size(580, 28)
        Me.statusChart.TabIndex = 5
        Me.statusChart.Text = "StatusStrip1"
        '
        'statusChartText
        '
        Me.statusChartText.Name = "statusChartText"
        Me.statusChartText.Size = New System.Drawing.Size(345, 21)
        Me.statusChartText.Spring = True
        Me.statusChartText.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'statusChartLocation
        '
        Me.statusChartLocation.AutoSize = False
        Me.statusChartLocation.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.statusChartLocation.Name = "statusChartLocation"
        Me.statusChartLocation.Size = New System.Drawing.Size(220, 21)
        Me.statusChartLocation.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'toolChart
        '
        Me.toolChart.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.toolChart.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.toolChart.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolChartCopy, Me.toolResetView, Me.toolChartSep1, Me.toolChartLabel1, Me.toolChartType, Me.toolChartSep2, Me.toolChartLegendLabel, Me.toolChartLegend})
        Me.toolChart.Location = New System.Drawing.Point(0, 0)
        Me.toolChart.Name = "toolChart"
        Me.toolChart.Size = New System.Drawing.Size(580, 33)
        Me.toolChart.TabIndex = 4
        Me.toolChart.Text = "ToolStrip1"
        '
        'toolChartCopy
        '
        Me.toolChartCopy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolChartCopy.Image = My.Resources.Resources.copy
        Me.toolChartCopy.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolChartCopy.Name = "toolChartCopy"
        Me.toolChartCopy.Size = New System.Drawing.Size(34, 28)
        Me.toolChartCopy.Text = "Copy to Clipboard"
        '
        'toolResetView
        '
        Me.toolResetView.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolResetView.Image = My.Resources.Resources.zoom_reset
        Me.toolResetView.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolResetView.Name = "toolResetView"
        Me.toolResetView.Size = New System.Drawing.Size(34, 28)
        Me.toolResetView.Text = "Reset View"
        '
        'toolChartSep1
        '
        Me.toolChartSep1.Name = "toolChartSep1"
        Me.toolChartSep1.Size = New System.Drawing.Size(6, 33)
        '
        'toolChartLabel1
        '
        Me.toolChartLabel1.Name = "toolChartLabel1"
        Me.toolChartLabel1.Size = New System.Drawing.Size(100, 28)
        Me.toolChartLabel1.Text = "Chart Type:"
        '
        'toolChartType
        '
        Me.toolChartType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.toolChartType.Items.AddRange(New Object() {"Orb. Pos. (deg. E)", "Longitude (deg. E)", "Latitude (deg. N)", "Altitude (km)", "X", "Y", "Z", "XDOT", "YDOT", "ZDOT", "Apogee (km)", "Perigee (km)"})
        Me.toolChartType.Name = "toolChartType"
        Me.toolChartType.Size = New System.Drawing.Size(121, 33)
        '
        'toolChartSep2
        '
        Me.toolChartSep2.Name = "toolChartSep2"
        Me.toolChartSep2.Size = New System.Drawing.Size(6, 33)
        '
        'toolChartLegendLabel
        '
        Me.toolChartLegendLabel.Name = "toolChartLegendLabel"
        Me.toolChartLegendLabel.Size = New System.Drawing.Size(74, 28)
        Me.toolChartLegendLabel.Text = "Legend:"
        '
        'toolChartLegend
        '
        Me.toolChartLegend.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.toolChartLegend.Items.AddRange(New Object() {"None", "Top", "Top-Right", "Right", "Bottom-Right", "Bottom", "Bottom-Left", "Left", "Top-Left"})
        Me.toolChartLegend.Name = "toolChartLegend"
        Me.toolChartLegend.Size = New System.Drawing.Size(121, 33)
        '
        'il
        '
        Me.il.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.il.ImageSize = New System.Drawing.Size(16, 16)
        Me.il.TransparentColor = System.Drawing.Color.Transparent
        '
        'status
        '
        Me.status.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.status.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.statusLabel})
        Me.status.Location = New System.Drawing.Point(0, 535)
        Me.status.Name = "status"
        Me.status.Size = New System.Drawing.Size(1192, 22)
        Me.status.TabIndex = 3
        '
        'statusLabel
        '
        Me.statusLabel.Name = "statusLabel"
        Me.statusLabel.Size = New System.Drawing.Size(1177, 15)
        Me.statusLabel.Spring = True
        Me.statusLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'miniToolStrip
        '
        Me.miniToolStrip.AutoSize = False
        Me.miniToolStrip.CanOverflow = False
        Me.miniToolStrip.Dock = System.Windows.Forms.DockStyle.None
        Me.miniToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.miniToolStrip.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.miniToolStrip.Location = New System.Drawing.Point(220, 3)
        Me.miniToolStrip.Name = "miniToolStrip"
        Me.miniToolStrip.Size = New System.Drawing.Size(453, 25)
        Me.miniToolStrip.TabIndex = 2
        '
        'frmAnalysis_TLE
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 21.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1192, 557)
        Me.Controls.Add(Me.splitCompatibility)
        Me.DockAreas = WeifenLuo.WinFormsUI.Docking.DockAreas.Document
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Name = "frmAnalysis_TLE"
        Me.objMetaData = CType(resources.GetObject("$this.objMetaData"), ZendaDor.frmDock.MetaData)
        Me.Text = "TLE Analysis"
        Me.splitCompatibility.Panel1.ResumeLayout(False)
        Me.splitCompatibility.Panel2.ResumeLayout(False)
        Me.splitCompatibility.Panel2.PerformLayout()
        CType(Me.splitCompatibility, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitCompatibility.ResumeLayout(False)
        Me.tableLayout.ResumeLayout(False)
        Me.tableLayout.PerformLayout()
        Me.splitMain.Panel1.ResumeLayout(False)
        Me.splitMain.Panel2.ResumeLayout(False)
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitMain.ResumeLayout(False)
        Me.splitLeft.Panel1.ResumeLayout(False)
        Me.splitLeft.Panel1.PerformLayout()
        Me.splitLeft.Panel2.ResumeLayout(False)
        CType(Me.splitLeft, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitLeft.ResumeLayout(False)
        Me.tool.ResumeLayout(False)
        Me.tool.PerformLayout()
        Me.groupData.ResumeLayout(False)
        Me.splitResult.Panel1.ResumeLayout(False)
        Me.splitResult.Panel2.ResumeLayout(False)
        CType(Me.splitResult, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitResult.ResumeLayout(False)
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.TableLayoutPanel3.PerformLayout()
        Me.tabData.ResumeLayout(False)
        Me.tabInput.ResumeLayout(False)
        Me.tabResultsEpoch.ResumeLayout(False)
        Me.splitResultEpoch.Panel1.ResumeLayout(False)
        Me.splitResultEpoch.Panel2.ResumeLayout(False)
        CType(Me.splitResultEpoch, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitResultEpoch.ResumeLayout(False)
        Me.tableResultLayout.ResumeLayout(False)
        Me.tableResultLayout.PerformLayout()
        Me.tabResultsCustom.ResumeLayout(False)
        Me.splitResultCustom.Panel1.ResumeLayout(False)
        Me.splitResultCustom.Panel2.ResumeLayout(False)
        CType(Me.splitResultCustom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitResultCustom.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.tabRight.ResumeLayout(False)
        Me.tabBeam.ResumeLayout(False)
        Me.splitRight.Panel1.ResumeLayout(False)
        Me.splitRight.Panel2.ResumeLayout(False)
        CType(Me.splitRight, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitRight.ResumeLayout(False)
        Me.groupAnimation.ResumeLayout(False)
        Me.groupAnimation.PerformLayout()
        CType(Me.trackStepSize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trackRefreshRate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.groupDisplay.ResumeLayout(False)
        Me.groupDisplay.PerformLayout()
        CType(Me.picDateTime, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numOrbitsFuture, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numOrbitsPast, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabHistoric.ResumeLayout(False)
        Me.splitHistoric.Panel1.ResumeLayout(False)
        Me.splitHistoric.Panel2.ResumeLayout(False)
        Me.splitHistoric.Panel2.PerformLayout()
        CType(Me.splitHistoric, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitHistoric.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.statusChart.ResumeLayout(False)
        Me.statusChart.PerformLayout()
        Me.toolChart.ResumeLayout(False)
        Me.toolChart.PerformLayout()
        Me.status.ResumeLayout(False)
        Me.status.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
