Partial Class frmAppendix8_Downlink
    Inherits frmDock
    Implements frmDockInterface

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAppendix8_Downlink))
        Me.splitCompatibility = New System.Windows.Forms.SplitContainer()
        Me.tableLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.lblCompatibility = New System.Windows.Forms.Label()
        Me.btnCompatibilityRefresh = New System.Windows.Forms.Button()
        Me.splitMain = New System.Windows.Forms.SplitContainer()
        Me.splitLeft = New System.Windows.Forms.SplitContainer()
        Me.splitInput = New System.Windows.Forms.SplitContainer()
        Me.groupVictim = New System.Windows.Forms.GroupBox()
        Me.pgInputVictim = New System.Windows.Forms.PropertyGrid()
        Me.groupInterferer = New System.Windows.Forms.GroupBox()
        Me.pgInputInterferer = New System.Windows.Forms.PropertyGrid()
        Me.groupResult = New System.Windows.Forms.GroupBox()
        Me.splitResult = New System.Windows.Forms.SplitContainer()
        Me.tableResultLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.lblResultCompatibility = New System.Windows.Forms.Label()
        Me.btnResultCompatibilityRefresh = New System.Windows.Forms.Button()
        Me.pgResult = New System.Windows.Forms.PropertyGrid()
        Me.splitRight = New System.Windows.Forms.SplitContainer()
        Me.cBeamDataViewer = New ZendaDor.ctrlBeamDataViewer()
        Me.freqPlot = New ZendaDor.ctrlFreqPlotViewer()
        Me.tool = New System.Windows.Forms.ToolStrip()
        Me.toolReset = New System.Windows.Forms.ToolStripButton()
        Me.toolSep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolUndo = New System.Windows.Forms.ToolStripButton()
        Me.toolRedo = New System.Windows.Forms.ToolStripButton()
        Me.toolSep2 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolShowInput = New System.Windows.Forms.ToolStripButton()
        Me.toolShowResult = New System.Windows.Forms.ToolStripButton()
        Me.toolShowBeam = New System.Windows.Forms.ToolStripButton()
        Me.toolShowFreq = New System.Windows.Forms.ToolStripButton()
        Me.toolSep3 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolUsePolarisation = New System.Windows.Forms.ToolStripButton()
        Me.toolSep6 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolFindESLocation = New System.Windows.Forms.ToolStripDropDownButton()
        Me.mnuWorstCaseESLocation = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuWorstCaseESLocationTP = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBestCaseESLocation = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBestCaseESLocationTP = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolSep4 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolShowMap = New System.Windows.Forms.ToolStripButton()
        Me.toolMapAutoUpdate = New System.Windows.Forms.ToolStripButton()
        Me.toolSep5 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolReport = New System.Windows.Forms.ToolStripSplitButton()
        Me.mnuReportDefault = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuReportCustom = New System.Windows.Forms.ToolStripMenuItem()
        Me.contextVictim = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuVictimReset = New System.Windows.Forms.ToolStripMenuItem()
        Me.contextInterferer = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuInterfererReset = New System.Windows.Forms.ToolStripMenuItem()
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
        CType(Me.splitInput, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitInput.Panel1.SuspendLayout()
        Me.splitInput.Panel2.SuspendLayout()
        Me.splitInput.SuspendLayout()
        Me.groupVictim.SuspendLayout()
        Me.groupInterferer.SuspendLayout()
        Me.groupResult.SuspendLayout()
        CType(Me.splitResult, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitResult.Panel1.SuspendLayout()
        Me.splitResult.Panel2.SuspendLayout()
        Me.splitResult.SuspendLayout()
        Me.tableResultLayout.SuspendLayout()
        CType(Me.splitRight, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitRight.Panel1.SuspendLayout()
        Me.splitRight.Panel2.SuspendLayout()
        Me.splitRight.SuspendLayout()
        Me.tool.SuspendLayout()
        Me.contextVictim.SuspendLayout()
        Me.contextInterferer.SuspendLayout()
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
        '
        'splitCompatibility.Panel2
        '
        Me.splitCompatibility.Panel2.Controls.Add(Me.splitMain)
        Me.splitCompatibility.Panel2.Controls.Add(Me.tool)
        Me.splitCompatibility.Size = New System.Drawing.Size(1142, 538)
        Me.splitCompatibility.SplitterDistance = 199
        Me.splitCompatibility.TabIndex = 0
        '
        'tableLayout
        '
        Me.tableLayout.ColumnCount = 1
        Me.tableLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tableLayout.Controls.Add(Me.lblCompatibility, 0, 0)
        Me.tableLayout.Controls.Add(Me.btnCompatibilityRefresh, 0, 1)
        Me.tableLayout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tableLayout.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tableLayout.Location = New System.Drawing.Point(0, 0)
        Me.tableLayout.Name = "tableLayout"
        Me.tableLayout.RowCount = 2
        Me.tableLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tableLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tableLayout.Size = New System.Drawing.Size(1142, 199)
        Me.tableLayout.TabIndex = 10
        '
        'lblCompatibility
        '
        Me.lblCompatibility.AutoSize = True
        Me.lblCompatibility.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblCompatibility.Location = New System.Drawing.Point(3, 0)
        Me.lblCompatibility.Name = "lblCompatibility"
        Me.lblCompatibility.Size = New System.Drawing.Size(1136, 99)
        Me.lblCompatibility.TabIndex = 0
        Me.lblCompatibility.Text = "<compatibility message>"
        Me.lblCompatibility.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'btnCompatibilityRefresh
        '
        Me.btnCompatibilityRefresh.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnCompatibilityRefresh.Location = New System.Drawing.Point(531, 102)
        Me.btnCompatibilityRefresh.Name = "btnCompatibilityRefresh"
        Me.btnCompatibilityRefresh.Size = New System.Drawing.Size(79, 23)
        Me.btnCompatibilityRefresh.TabIndex = 0
        Me.btnCompatibilityRefresh.Text = "Refresh"
        Me.btnCompatibilityRefresh.UseVisualStyleBackColor = True
        '
        'splitMain
        '
        Me.splitMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitMain.Location = New System.Drawing.Point(0, 25)
        Me.splitMain.Name = "splitMain"
        '
        'splitMain.Panel1
        '
        Me.splitMain.Panel1.Controls.Add(Me.splitLeft)
        '
        'splitMain.Panel2
        '
        Me.splitMain.Panel2.Controls.Add(Me.splitRight)
        Me.splitMain.Size = New System.Drawing.Size(1142, 310)
        Me.splitMain.SplitterDistance = 340
        Me.splitMain.TabIndex = 7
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
        Me.splitLeft.Panel1.Controls.Add(Me.splitInput)
        '
        'splitLeft.Panel2
        '
        Me.splitLeft.Panel2.Controls.Add(Me.groupResult)
        Me.splitLeft.Size = New System.Drawing.Size(340, 310)
        Me.splitLeft.SplitterDistance = 191
        Me.splitLeft.TabIndex = 0
        '
        'splitInput
        '
        Me.splitInput.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitInput.Location = New System.Drawing.Point(0, 0)
        Me.splitInput.Name = "splitInput"
        Me.splitInput.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splitInput.Panel1
        '
        Me.splitInput.Panel1.Controls.Add(Me.groupVictim)
        '
        'splitInput.Panel2
        '
        Me.splitInput.Panel2.Controls.Add(Me.groupInterferer)
        Me.splitInput.Size = New System.Drawing.Size(340, 191)
        Me.splitInput.SplitterDistance = 89
        Me.splitInput.TabIndex = 1
        '
        'groupVictim
        '
        Me.groupVictim.Controls.Add(Me.pgInputVictim)
        Me.groupVictim.Dock = System.Windows.Forms.DockStyle.Fill
        Me.groupVictim.Location = New System.Drawing.Point(0, 0)
        Me.groupVictim.Name = "groupVictim"
        Me.groupVictim.Size = New System.Drawing.Size(340, 89)
        Me.groupVictim.TabIndex = 2
        Me.groupVictim.TabStop = False
        Me.groupVictim.Text = "Victim Data"
        '
        'pgInputVictim
        '
        Me.pgInputVictim.ContextMenuStrip = Me.contextVictim
        Me.pgInputVictim.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pgInputVictim.HelpVisible = False
        Me.pgInputVictim.Location = New System.Drawing.Point(3, 17)
        Me.pgInputVictim.Name = "pgInputVictim"
        Me.pgInputVictim.PropertySort = System.Windows.Forms.PropertySort.Categorized
        Me.pgInputVictim.Size = New System.Drawing.Size(334, 69)
        Me.pgInputVictim.TabIndex = 3
        Me.pgInputVictim.ToolbarVisible = False
        '
        'groupInterferer
        '
        Me.groupInterferer.Controls.Add(Me.pgInputInterferer)
        Me.groupInterferer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.groupInterferer.Location = New System.Drawing.Point(0, 0)
        Me.groupInterferer.Name = "groupInterferer"
        Me.groupInterferer.Size = New System.Drawing.Size(340, 98)
        Me.groupInterferer.TabIndex = 4
        Me.groupInterferer.TabStop = False
        Me.groupInterferer.Text = "Interferer Data"
        '
        'pgInputInterferer
        '
        Me.pgInputInterferer.ContextMenuStrip = Me.contextInterferer
        Me.pgInputInterferer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pgInputInterferer.HelpVisible = False
        Me.pgInputInterferer.Location = New System.Drawing.Point(3, 17)
        Me.pgInputInterferer.Name = "pgInputInterferer"
        Me.pgInputInterferer.PropertySort = System.Windows.Forms.PropertySort.Categorized
        Me.pgInputInterferer.Size = New System.Drawing.Size(334, 78)
        Me.pgInputInterferer.TabIndex = 5
        Me.pgInputInterferer.ToolbarVisible = False
        '
        'groupResult
        '
        Me.groupResult.Controls.Add(Me.splitResult)
        Me.groupResult.Dock = System.Windows.Forms.DockStyle.Fill
        Me.groupResult.Location = New System.Drawing.Point(0, 0)
        Me.groupResult.Name = "groupResult"
        Me.groupResult.Size = New System.Drawing.Size(340, 115)
        Me.groupResult.TabIndex = 6
        Me.groupResult.TabStop = False
        Me.groupResult.Text = "Result"
        '
        'splitResult
        '
        Me.splitResult.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitResult.Location = New System.Drawing.Point(3, 17)
        Me.splitResult.Name = "splitResult"
        Me.splitResult.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splitResult.Panel1
        '
        Me.splitResult.Panel1.Controls.Add(Me.tableResultLayout)
        '
        'splitResult.Panel2
        '
        Me.splitResult.Panel2.Controls.Add(Me.pgResult)
        Me.splitResult.Size = New System.Drawing.Size(334, 95)
        Me.splitResult.SplitterDistance = 33
        Me.splitResult.TabIndex = 0
        '
        'tableResultLayout
        '
        Me.tableResultLayout.ColumnCount = 1
        Me.tableResultLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tableResultLayout.Controls.Add(Me.lblResultCompatibility, 0, 0)
        Me.tableResultLayout.Controls.Add(Me.btnResultCompatibilityRefresh, 0, 1)
        Me.tableResultLayout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tableResultLayout.Location = New System.Drawing.Point(0, 0)
        Me.tableResultLayout.Name = "tableResultLayout"
        Me.tableResultLayout.RowCount = 2
        Me.tableResultLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tableResultLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tableResultLayout.Size = New System.Drawing.Size(334, 33)
        Me.tableResultLayout.TabIndex = 1
        '
        'lblResultCompatibility
        '
        Me.lblResultCompatibility.AutoSize = True
        Me.lblResultCompatibility.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblResultCompatibility.Location = New System.Drawing.Point(3, 0)
        Me.lblResultCompatibility.Name = "lblResultCompatibility"
        Me.lblResultCompatibility.Size = New System.Drawing.Size(328, 16)
        Me.lblResultCompatibility.TabIndex = 0
        Me.lblResultCompatibility.Text = "<compatibility message>"
        Me.lblResultCompatibility.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'btnResultCompatibilityRefresh
        '
        Me.btnResultCompatibilityRefresh.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnResultCompatibilityRefresh.Location = New System.Drawing.Point(127, 19)
        Me.btnResultCompatibilityRefresh.Name = "btnResultCompatibilityRefresh"
        Me.btnResultCompatibilityRefresh.Size = New System.Drawing.Size(79, 11)
        Me.btnResultCompatibilityRefresh.TabIndex = 7
        Me.btnResultCompatibilityRefresh.Text = "Refresh"
        Me.btnResultCompatibilityRefresh.UseVisualStyleBackColor = True
        Me.btnResultCompatibilityRefresh.Visible = False
        '
        'pgResult
        '
        Me.pgResult.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pgResult.Location = New System.Drawing.Point(0, 0)
        Me.pgResult.Name = "pgResult"
        Me.pgResult.PropertySort = System.Windows.Forms.PropertySort.NoSort
        Me.pgResult.Size = New System.Drawing.Size(334, 58)
        Me.pgResult.TabIndex = 8
        Me.pgResult.ToolbarVisible = False
        '
        'splitRight
        '
        Me.splitRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitRight.Location = New System.Drawing.Point(0, 0)
        Me.splitRight.Name = "splitRight"
        Me.splitRight.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splitRight.Panel1
        '
        Me.splitRight.Panel1.Controls.Add(Me.cBeamDataViewer)
        '
        'splitRight.Panel2
        '
        Me.splitRight.Panel2.Controls.Add(Me.freqPlot)
        Me.splitRight.Size = New System.Drawing.Size(798, 310)
        Me.splitRight.SplitterDistance = 215
        Me.splitRight.TabIndex = 0
        '
        'cBeamDataViewer
        '
        Me.cBeamDataViewer.AllowAddDataSet = False
        Me.cBeamDataViewer.AllowImportGIMSDB = False
        Me.cBeamDataViewer.AllowOverlapping = True
        Me.cBeamDataViewer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cBeamDataViewer.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cBeamDataViewer.Location = New System.Drawing.Point(0, 0)
        Me.cBeamDataViewer.MasterViewPosition = CType(resources.GetObject("cBeamDataViewer.MasterViewPosition"), System.Drawing.PointF)
        Me.cBeamDataViewer.Name = "cBeamDataViewer"
        Me.cBeamDataViewer.ShowToolBar = True
        Me.cBeamDataViewer.Size = New System.Drawing.Size(798, 215)
        Me.cBeamDataViewer.TabIndex = 9
        '
        'freqPlot
        '
        Me.freqPlot.AllowSelect = True
        Me.freqPlot.Dock = System.Windows.Forms.DockStyle.Fill
        Me.freqPlot.Location = New System.Drawing.Point(0, 0)
        Me.freqPlot.Name = "freqPlot"
        Me.freqPlot.ShowStatusBar = True
        Me.freqPlot.ShowTitle = False
        Me.freqPlot.ShowToolBar = True
        Me.freqPlot.Size = New System.Drawing.Size(798, 91)
        Me.freqPlot.TabIndex = 10
        '
        'tool
        '
        Me.tool.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tool.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolReset, Me.toolSep1, Me.toolUndo, Me.toolRedo, Me.toolSep2, Me.toolShowInput, Me.toolShowResult, Me.toolShowBeam, Me.toolShowFreq, Me.toolSep3, Me.toolUsePolarisation, Me.toolSep6, Me.toolFindESLocation, Me.toolSep4, Me.toolShowMap, Me.toolMapAutoUpdate, Me.toolSep5, Me.toolReport})
        Me.tool.Location = New System.Drawing.Point(0, 0)
        Me.tool.Name = "tool"
        Me.tool.Size = New System.Drawing.Size(1142, 25)
        Me.tool.TabIndex = 1
        Me.tool.Text = "ToolStrip1"
        '
        'toolReset
        '
        Me.toolReset.Image = Global.ZendaDor.My.Resources.Resources.reset
        Me.toolReset.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolReset.Name = "toolReset"
        Me.toolReset.Size = New System.Drawing.Size(135, 22)
        Me.toolReset.Text = "Reset to Source Data"
        '
        'toolSep1
        '
        Me.toolSep1.Name = "toolSep1"
        Me.toolSep1.Size = New System.Drawing.Size(6, 25)
        '
        'toolUndo
        '
        Me.toolUndo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolUndo.Image = Global.ZendaDor.My.Resources.Resources.undo1
        Me.toolUndo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolUndo.Name = "toolUndo"
        Me.toolUndo.Size = New System.Drawing.Size(23, 22)
        Me.toolUndo.Text = "Undo"
        '
        'toolRedo
        '
        Me.toolRedo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolRedo.Image = Global.ZendaDor.My.Resources.Resources.redo1
        Me.toolRedo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolRedo.Name = "toolRedo"
        Me.toolRedo.Size = New System.Drawing.Size(23, 22)
        Me.toolRedo.Text = "Redo"
        '
        'toolSep2
        '
        Me.toolSep2.Name = "toolSep2"
        Me.toolSep2.Size = New System.Drawing.Size(6, 25)
        '
        'toolShowInput
        '
        Me.toolShowInput.Checked = True
        Me.toolShowInput.CheckOnClick = True
        Me.toolShowInput.CheckState = System.Windows.Forms.CheckState.Checked
        Me.toolShowInput.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.toolShowInput.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolShowInput.Name = "toolShowInput"
        Me.toolShowInput.Size = New System.Drawing.Size(98, 22)
        Me.toolShowInput.Text = "Show Input Data"
        '
        'toolShowResult
        '
        Me.toolShowResult.Checked = True
        Me.toolShowResult.CheckOnClick = True
        Me.toolShowResult.CheckState = System.Windows.Forms.CheckState.Checked
        Me.toolShowResult.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.toolShowResult.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolShowResult.Name = "toolShowResult"
        Me.toolShowResult.Size = New System.Drawing.Size(102, 22)
        Me.toolShowResult.Text = "Show Result Data"
        '
        'toolShowBeam
        '
        Me.toolShowBeam.Checked = True
        Me.toolShowBeam.CheckOnClick = True
        Me.toolShowBeam.CheckState = System.Windows.Forms.CheckState.Checked
        Me.toolShowBeam.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.toolShowBeam.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolShowBeam.Name = "toolShowBeam"
        Me.toolShowBeam.Size = New System.Drawing.Size(100, 22)
        Me.toolShowBeam.Text = "Show Beam Data"
        '
        'toolShowFreq
        '
        Me.toolShowFreq.Checked = True
        Me.toolShowFreq.CheckOnClick = True
        Me.toolShowFreq.CheckState = System.Windows.Forms.CheckState.Checked
        Me.toolShowFreq.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.toolShowFreq.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolShowFreq.Name = "toolShowFreq"
        Me.toolShowFreq.Size = New System.Drawing.Size(93, 22)
        Me.toolShowFreq.Text = "Show Freq Data"
        '
        'toolSep3
        '
        Me.toolSep3.Name = "toolSep3"
        Me.toolSep3.Size = New System.Drawing.Size(6, 25)
        '
        'toolUsePolarisation
        '
        Me.toolUsePolarisation.CheckOnClick = True
        Me.toolUsePolarisation.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.toolUsePolarisation.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolUsePolarisation.Name = "toolUsePolarisation"
        Me.toolUsePolarisation.Size = New System.Drawing.Size(95, 22)
        Me.toolUsePolarisation.Text = "Use Polarisation"
        '
        'toolSep6
        '
        Me.toolSep6.Name = "toolSep6"
        Me.toolSep6.Size = New System.Drawing.Size(6, 25)
        '
        'toolFindESLocation
        '
        Me.toolFindESLocation.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuWorstCaseESLocation, Me.mnuWorstCaseESLocationTP, Me.mnuBestCaseESLocation, Me.mnuBestCaseESLocationTP})
        Me.toolFindESLocation.Image = Global.ZendaDor.My.Resources.Resources.lookup_sa
        Me.toolFindESLocation.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolFindESLocation.Name = "toolFindESLocation"
        Me.toolFindESLocation.Size = New System.Drawing.Size(123, 22)
        Me.toolFindESLocation.Text = "Find ES Location"
        '
        'mnuWorstCaseESLocation
        '
        Me.mnuWorstCaseESLocation.Name = "mnuWorstCaseESLocation"
        Me.mnuWorstCaseESLocation.Size = New System.Drawing.Size(274, 22)
        Me.mnuWorstCaseESLocation.Text = "Find Worst Case ES Location"
        '
        'mnuWorstCaseESLocationTP
        '
        Me.mnuWorstCaseESLocationTP.Name = "mnuWorstCaseESLocationTP"
        Me.mnuWorstCaseESLocationTP.Size = New System.Drawing.Size(274, 22)
        Me.mnuWorstCaseESLocationTP.Text = "Find Worst Case ES Location (TP only)"
        '
        'mnuBestCaseESLocation
        '
        Me.mnuBestCaseESLocation.Name = "mnuBestCaseESLocation"
        Me.mnuBestCaseESLocation.Size = New System.Drawing.Size(274, 22)
        Me.mnuBestCaseESLocation.Text = "Find Best Case ES Location"
        '
        'mnuBestCaseESLocationTP
        '
        Me.mnuBestCaseESLocationTP.Name = "mnuBestCaseESLocationTP"
        Me.mnuBestCaseESLocationTP.Size = New System.Drawing.Size(274, 22)
        Me.mnuBestCaseESLocationTP.Text = "Find Best Case ES Location (TP only)"
        '
        'toolSep4
        '
        Me.toolSep4.Name = "toolSep4"
        Me.toolSep4.Size = New System.Drawing.Size(6, 25)
        '
        'toolShowMap
        '
        Me.toolShowMap.CheckOnClick = True
        Me.toolShowMap.Image = Global.ZendaDor.My.Resources.Resources.map
        Me.toolShowMap.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolShowMap.Name = "toolShowMap"
        Me.toolShowMap.Size = New System.Drawing.Size(80, 22)
        Me.toolShowMap.Text = "Show Plot"
        '
        'toolMapAutoUpdate
        '
        Me.toolMapAutoUpdate.CheckOnClick = True
        Me.toolMapAutoUpdate.Image = Global.ZendaDor.My.Resources.Resources.refresh3
        Me.toolMapAutoUpdate.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolMapAutoUpdate.Name = "toolMapAutoUpdate"
        Me.toolMapAutoUpdate.Size = New System.Drawing.Size(94, 22)
        Me.toolMapAutoUpdate.Text = "Auto Update"
        '
        'toolSep5
        '
        Me.toolSep5.Name = "toolSep5"
        Me.toolSep5.Size = New System.Drawing.Size(6, 25)
        '
        'toolReport
        '
        Me.toolReport.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuReportDefault, Me.mnuReportCustom})
        Me.toolReport.Image = Global.ZendaDor.My.Resources.Resources.report
        Me.toolReport.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolReport.Name = "toolReport"
        Me.toolReport.Size = New System.Drawing.Size(74, 22)
        Me.toolReport.Text = "Report"
        '
        'mnuReportDefault
        '
        Me.mnuReportDefault.Name = "mnuReportDefault"
        Me.mnuReportDefault.Size = New System.Drawing.Size(171, 22)
        Me.mnuReportDefault.Text = "To Default Report"
        '
        'mnuReportCustom
        '
        Me.mnuReportCustom.Name = "mnuReportCustom"
        Me.mnuReportCustom.Size = New System.Drawing.Size(171, 22)
        Me.mnuReportCustom.Text = "To Custom Report"
        '
        'contextVictim
        '
        Me.contextVictim.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuVictimReset})
        Me.contextVictim.Name = "contextVictim"
        Me.contextVictim.Size = New System.Drawing.Size(103, 26)
        '
        'mnuVictimReset
        '
        Me.mnuVictimReset.Name = "mnuVictimReset"
        Me.mnuVictimReset.Size = New System.Drawing.Size(102, 22)
        Me.mnuVictimReset.Text = "Reset"
        '
        'contextInterferer
        '
        Me.contextInterferer.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuInterfererReset})
        Me.contextInterferer.Name = "contextVictim"
        Me.contextInterferer.Size = New System.Drawing.Size(103, 26)
        '
        'mnuInterfererReset
        '
        Me.mnuInterfererReset.Name = "mnuInterfererReset"
        Me.mnuInterfererReset.Size = New System.Drawing.Size(102, 22)
        Me.mnuInterfererReset.Text = "Reset"
        '
        'frmAppendix8_Downlink
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(1142, 538)
        Me.Controls.Add(Me.splitCompatibility)
        Me.DockAreas = WeifenLuo.WinFormsUI.Docking.DockAreas.Document
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "frmAppendix8_Downlink"
        Me.Text = "AP8 Calculation (Downlink)"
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
        Me.splitLeft.Panel2.ResumeLayout(False)
        CType(Me.splitLeft, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitLeft.ResumeLayout(False)
        Me.splitInput.Panel1.ResumeLayout(False)
        Me.splitInput.Panel2.ResumeLayout(False)
        CType(Me.splitInput, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitInput.ResumeLayout(False)
        Me.groupVictim.ResumeLayout(False)
        Me.groupInterferer.ResumeLayout(False)
        Me.groupResult.ResumeLayout(False)
        Me.splitResult.Panel1.ResumeLayout(False)
        Me.splitResult.Panel2.ResumeLayout(False)
        CType(Me.splitResult, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitResult.ResumeLayout(False)
        Me.tableResultLayout.ResumeLayout(False)
        Me.tableResultLayout.PerformLayout()
        Me.splitRight.Panel1.ResumeLayout(False)
        Me.splitRight.Panel2.ResumeLayout(False)
        CType(Me.splitRight, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitRight.ResumeLayout(False)
        Me.tool.ResumeLayout(False)
        Me.tool.PerformLayout()
        Me.contextVictim.ResumeLayout(False)
        Me.contextInterferer.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub


End Class
