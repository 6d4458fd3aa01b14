Imports System.ComponentModel
Imports WeifenLuo.WinFormsUI.Docking

Partial Public Class frmCI_Uplink
    Inherits frmDock

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCI_Uplink))
        Me.splitCompatibility = New System.Windows.Forms.SplitContainer()
        Me.tableLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.lblCompatibility = New System.Windows.Forms.Label()
        Me.btnCompatibilityRefresh = New System.Windows.Forms.Button()
        Me.splitMain = New System.Windows.Forms.SplitContainer()
        Me.splitLeft = New System.Windows.Forms.SplitContainer()
        Me.splitInput = New System.Windows.Forms.SplitContainer()
        Me.groupVictim = New System.Windows.Forms.GroupBox()
        Me.pgInputVictim = New System.Windows.Forms.PropertyGrid()
        Me.contextVictim = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuVictimReset = New System.Windows.Forms.ToolStripMenuItem()
        Me.groupInterferer = New System.Windows.Forms.GroupBox()
        Me.pgInputInterferer = New System.Windows.Forms.PropertyGrid()
        Me.contextInterferer = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuInterfererReset = New System.Windows.Forms.ToolStripMenuItem()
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
        Me.toolSep6 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolLockPowerPSD = New System.Windows.Forms.ToolStripButton()
        Me.toolSep3 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolFindESLocation = New System.Windows.Forms.ToolStripDropDownButton()
        Me.mnuVictimES = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuWorstCaseESLocationV = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuWorstCaseESLocationMarginV = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuWorstCaseESLocationCIV = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuWorstCaseESLocationC0I0V = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuWorstCaseESLocationCNIV = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuWorstCaseESLocationC0N0I0V = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuWorstCaseESLocationINV = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuWorstCaseESLocationI0N0V = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuWorstCaseESLocationTPV = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuWorstCaseESLocationTPMarginV = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuWorstCaseESLocationTPCIV = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuWorstCaseESLocationTPC0I0V = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuWorstCaseESLocationTPCNIV = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuWorstCaseESLocationTPC0N0I0V = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuWorstCaseESLocationTPINV = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuWorstCaseESLocationTPI0N0V = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBestCaseESLocationV = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBestCaseESLocationMarginV = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBestCaseESLocationCIV = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBestCaseESLocationC0I0V = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBestCaseESLocationCNIV = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBestCaseESLocationC0N0I0V = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBestCaseESLocationINV = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBestCaseESLocationI0N0V = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBestCaseESLocationTPV = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBestCaseESLocationTPMarginV = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBestCaseESLocationTPCIV = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBestCaseESLocationTPC0I0V = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBestCaseESLocationTPCNIV = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBestCaseESLocationTPC0N0I0V = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBestCaseESLocationTPINV = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBestCaseESLocationTPI0N0V = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuInterfererES = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuWorstCaseESLocationI = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuWorstCaseESLocationMarginI = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuWorstCaseESLocationCII = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuWorstCaseESLocationC0I0I = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuWorstCaseESLocationCNII = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuWorstCaseESLocationC0N0I0I = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuWorstCaseESLocationINI = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuWorstCaseESLocationI0N0I = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuWorstCaseESLocationTPI = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuWorstCaseESLocationTPMarginI = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuWorstCaseESLocationTPCII = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuWorstCaseESLocationTPC0I0I = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuWorstCaseESLocationTPCNII = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuWorstCaseESLocationTPC0N0I0I = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuWorstCaseESLocationTPINI = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuWorstCaseESLocationTPI0N0I = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBestCaseESLocationI = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBestCaseESLocationMarginI = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBestCaseESLocationCII = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBestCaseESLocationC0I0I = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBestCaseESLocationCNII = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBestCaseESLocationC0N0I0I = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBestCaseESLocationINI = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBestCaseESLocationI0N0I = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBestCaseESLocationTPI = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBestCaseESLocationTPMarginI = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBestCaseESLocationTPCII = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBestCaseESLocationTPC0I0I = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBestCaseESLocationTPCNII = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBestCaseESLocationTPC0N0I0I = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBestCaseESLocationTPINI = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBestCaseESLocationTPI0N0I = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolSep4 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolShowMap = New System.Windows.Forms.ToolStripDropDownButton()
        Me.toolShowMapV = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolShowMapI = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolMapAutoUpdate = New System.Windows.Forms.ToolStripButton()
        Me.toolSep5 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolReport = New System.Windows.Forms.ToolStripSplitButton()
        Me.mnuReportDefault = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuReportCustom = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolShow = New System.Windows.Forms.ToolStripDropDownButton()
        Me.mnuShowInput = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuShowResult = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuShowBeam = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuShowFreq = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolConstraints = New System.Windows.Forms.ToolStripButton()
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
        Me.contextVictim.SuspendLayout()
        Me.groupInterferer.SuspendLayout()
        Me.contextInterferer.SuspendLayout()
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
        Me.splitCompatibility.Size = New System.Drawing.Size(968, 538)
        Me.splitCompatibility.SplitterDistance = 177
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
        Me.tableLayout.Size = New System.Drawing.Size(968, 177)
        Me.tableLayout.TabIndex = 15
        '
        'lblCompatibility
        '
        Me.lblCompatibility.AutoSize = True
        Me.lblCompatibility.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblCompatibility.Location = New System.Drawing.Point(3, 0)
        Me.lblCompatibility.Name = "lblCompatibility"
        Me.lblCompatibility.Size = New System.Drawing.Size(962, 88)
        Me.lblCompatibility.TabIndex = 0
        Me.lblCompatibility.Text = "<compatibility message>"
        Me.lblCompatibility.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'btnCompatibilityRefresh
        '
        Me.btnCompatibilityRefresh.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnCompatibilityRefresh.Location = New System.Drawing.Point(444, 91)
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
        Me.splitMain.Size = New System.Drawing.Size(968, 332)
        Me.splitMain.SplitterDistance = 288
        Me.splitMain.TabIndex = 12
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
        Me.splitLeft.Size = New System.Drawing.Size(288, 332)
        Me.splitLeft.SplitterDistance = 205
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
        Me.splitInput.Size = New System.Drawing.Size(288, 205)
        Me.splitInput.SplitterDistance = 96
        Me.splitInput.TabIndex = 1
        '
        'groupVictim
        '
        Me.groupVictim.Controls.Add(Me.pgInputVictim)
        Me.groupVictim.Dock = System.Windows.Forms.DockStyle.Fill
        Me.groupVictim.Location = New System.Drawing.Point(0, 0)
        Me.groupVictim.Name = "groupVictim"
        Me.groupVictim.Size = New System.Drawing.Size(288, 96)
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
        Me.pgInputVictim.Size = New System.Drawing.Size(282, 76)
        Me.pgInputVictim.TabIndex = 3
        Me.pgInputVictim.ToolbarVisible = False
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
        'groupInterferer
        '
        Me.groupInterferer.Controls.Add(Me.pgInputInterferer)
        Me.groupInterferer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.groupInterferer.Location = New System.Drawing.Point(0, 0)
        Me.groupInterferer.Name = "groupInterferer"
        Me.groupInterferer.Size = New System.Drawing.Size(288, 105)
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
        Me.pgInputInterferer.Size = New System.Drawing.Size(282, 85)
        Me.pgInputInterferer.TabIndex = 5
        Me.pgInputInterferer.ToolbarVisible = False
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
        'groupResult
        '
        Me.groupResult.Controls.Add(Me.splitResult)
        Me.groupResult.Dock = System.Windows.Forms.DockStyle.Fill
        Me.groupResult.Location = New System.Drawing.Point(0, 0)
        Me.groupResult.Name = "groupResult"
        Me.groupResult.Size = New System.Drawing.Size(288, 123)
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
        Me.splitResult.Size = New System.Drawing.Size(282, 103)
        Me.splitResult.SplitterDistance = 36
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
        Me.tableResultLayout.Size = New System.Drawing.Size(282, 36)
        Me.tableResultLayout.TabIndex = 1
        '
        'lblResultCompatibility
        '
        Me.lblResultCompatibility.AutoSize = True
        Me.lblResultCompatibility.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblResultCompatibility.Location = New System.Drawing.Point(3, 0)
        Me.lblResultCompatibility.Name = "lblResultCompatibility"
        Me.lblResultCompatibility.Size = New System.Drawing.Size(276, 18)
        Me.lblResultCompatibility.TabIndex = 0
        Me.lblResultCompatibility.Text = "<compatibility message>"
        Me.lblResultCompatibility.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'btnResultCompatibilityRefresh
        '
        Me.btnResultCompatibilityRefresh.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnResultCompatibilityRefresh.Location = New System.Drawing.Point(101, 21)
        Me.btnResultCompatibilityRefresh.Name = "btnResultCompatibilityRefresh"
        Me.btnResultCompatibilityRefresh.Size = New System.Drawing.Size(79, 12)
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
        Me.pgResult.Size = New System.Drawing.Size(282, 63)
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
        Me.splitRight.Size = New System.Drawing.Size(676, 332)
        Me.splitRight.SplitterDistance = 231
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
        Me.cBeamDataViewer.Size = New System.Drawing.Size(676, 231)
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
        Me.freqPlot.Size = New System.Drawing.Size(676, 97)
        Me.freqPlot.TabIndex = 10
        '
        'tool
        '
        Me.tool.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tool.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolReset, Me.toolSep1, Me.toolUndo, Me.toolRedo, Me.toolSep2, Me.toolShow, Me.toolSep6, Me.toolLockPowerPSD, Me.ToolStripSeparator1, Me.toolConstraints, Me.toolSep3, Me.toolFindESLocation, Me.toolSep4, Me.toolShowMap, Me.toolMapAutoUpdate, Me.toolSep5, Me.toolReport})
        Me.tool.Location = New System.Drawing.Point(0, 0)
        Me.tool.Name = "tool"
        Me.tool.Size = New System.Drawing.Size(968, 25)
        Me.tool.TabIndex = 1
        Me.tool.Text = "ToolStrip1"
        '
        'toolReset
        '
        Me.toolReset.Image = My.Resources.Resources.reset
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
        Me.toolUndo.Image = My.Resources.Resources.undo1
        Me.toolUndo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolUndo.Name = "toolUndo"
        Me.toolUndo.Size = New System.Drawing.Size(23, 22)
        Me.toolUndo.Text = "Undo"
        '
        'toolRedo
        '
        Me.toolRedo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolRedo.Image = My.Resources.Resources.redo1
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
        'toolSep6
        '
        Me.toolSep6.Name = "toolSep6"
        Me.toolSep6.Size = New System.Drawing.Size(6, 25)
        '
        'toolLockPowerPSD
        '
        Me.toolLockPowerPSD.Checked = True
        Me.toolLockPowerPSD.CheckOnClick = True
        Me.toolLockPowerPSD.CheckState = System.Windows.Forms.CheckState.Checked
        Me.toolLockPowerPSD.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.toolLockPowerPSD.Image = CType(resources.GetObject("toolLockPowerPSD.Image"), System.Drawing.Image)
        Me.toolLockPowerPSD.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolLockPowerPSD.Name = "toolLockPowerPSD"
        Me.toolLockPowerPSD.Size = New System.Drawing.Size(128, 22)
        Me.toolLockPowerPSD.Text = "Lock Power/PSD Ratio"
        '
        'toolSep3
        '
        Me.toolSep3.Name = "toolSep3"
        Me.toolSep3.Size = New System.Drawing.Size(6, 25)
        '
        'toolFindESLocation
        '
        Me.toolFindESLocation.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuVictimES, Me.mnuInterfererES})
        Me.toolFindESLocation.Image = My.Resources.Resources.lookup_sa
        Me.toolFindESLocation.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolFindESLocation.Name = "toolFindESLocation"
        Me.toolFindESLocation.Size = New System.Drawing.Size(123, 22)
        Me.toolFindESLocation.Text = "Find ES Location"
        '
        'mnuVictimES
        '
        Me.mnuVictimES.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuWorstCaseESLocationV, Me.mnuWorstCaseESLocationTPV, Me.mnuBestCaseESLocationV, Me.mnuBestCaseESLocationTPV})
        Me.mnuVictimES.Name = "mnuVictimES"
        Me.mnuVictimES.Size = New System.Drawing.Size(122, 22)
        Me.mnuVictimES.Text = "Victim"
        '
        'mnuWorstCaseESLocationV
        '
        Me.mnuWorstCaseESLocationV.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuWorstCaseESLocationMarginV, Me.mnuWorstCaseESLocationCIV, Me.mnuWorstCaseESLocationC0I0V, Me.mnuWorstCaseESLocationCNIV, Me.mnuWorstCaseESLocationC0N0I0V, Me.mnuWorstCaseESLocationINV, Me.mnuWorstCaseESLocationI0N0V})
        Me.mnuWorstCaseESLocationV.Name = "mnuWorstCaseESLocationV"
        Me.mnuWorstCaseESLocationV.Size = New System.Drawing.Size(274, 22)
        Me.mnuWorstCaseESLocationV.Text = "Find Worst Case ES Location"
        '
        'mnuWorstCaseESLocationMarginV
        '
        Me.mnuWorstCaseESLocationMarginV.Name = "mnuWorstCaseESLocationMarginV"
        Me.mnuWorstCaseESLocationMarginV.Size = New System.Drawing.Size(136, 22)
        Me.mnuWorstCaseESLocationMarginV.Text = "Margin"
        '
        'mnuWorstCaseESLocationCIV
        '
        Me.mnuWorstCaseESLocationCIV.Name = "mnuWorstCaseESLocationCIV"
        Me.mnuWorstCaseESLocationCIV.Size = New System.Drawing.Size(136, 22)
        Me.mnuWorstCaseESLocationCIV.Text = "C/I"
        '
        'mnuWorstCaseESLocationC0I0V
        '
        Me.mnuWorstCaseESLocationC0I0V.Name = "mnuWorstCaseESLocationC0I0V"
        Me.mnuWorstCaseESLocationC0I0V.Size = New System.Drawing.Size(136, 22)
        Me.mnuWorstCaseESLocationC0I0V.Text = "Co/Io"
        '
        'mnuWorstCaseESLocationCNIV
        '
        Me.mnuWorstCaseESLocationCNIV.Name = "mnuWorstCaseESLocationCNIV"
        Me.mnuWorstCaseESLocationCNIV.Size = New System.Drawing.Size(136, 22)
        Me.mnuWorstCaseESLocationCNIV.Text = "C/(N+I)"
        '
        'mnuWorstCaseESLocationC0N0I0V
        '
        Me.mnuWorstCaseESLocationC0N0I0V.Name = "mnuWorstCaseESLocationC0N0I0V"
        Me.mnuWorstCaseESLocationC0N0I0V.Size = New System.Drawing.Size(136, 22)
        Me.mnuWorstCaseESLocationC0N0I0V.Text = "Co/(No+Io)"
        '
        'mnuWorstCaseESLocationINV
        '
        Me.mnuWorstCaseESLocationINV.Name = "mnuWorstCaseESLocationINV"
        Me.mnuWorstCaseESLocationINV.Size = New System.Drawing.Size(136, 22)
        Me.mnuWorstCaseESLocationINV.Text = "I/N"
        '
        'mnuWorstCaseESLocationI0N0V
        '
        Me.mnuWorstCaseESLocationI0N0V.Name = "mnuWorstCaseESLocationI0N0V"
        Me.mnuWorstCaseESLocationI0N0V.Size = New System.Drawing.Size(136, 22)
        Me.mnuWorstCaseESLocationI0N0V.Text = "Io/No"
        '
        'mnuWorstCaseESLocationTPV
        '
        Me.mnuWorstCaseESLocationTPV.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuWorstCaseESLocationTPMarginV, Me.mnuWorstCaseESLocationTPCIV, Me.mnuWorstCaseESLocationTPC0I0V, Me.mnuWorstCaseESLocationTPCNIV, Me.mnuWorstCaseESLocationTPC0N0I0V, Me.mnuWorstCaseESLocationTPINV, Me.mnuWorstCaseESLocationTPI0N0V})
        Me.mnuWorstCaseESLocationTPV.Name = "mnuWorstCaseESLocationTPV"
        Me.mnuWorstCaseESLocationTPV.Size = New System.Drawing.Size(274, 22)
        Me.mnuWorstCaseESLocationTPV.Text = "Find Worst Case ES Location (TP only)"
        '
        'mnuWorstCaseESLocationTPMarginV
        '
        Me.mnuWorstCaseESLocationTPMarginV.Name = "mnuWorstCaseESLocationTPMarginV"
        Me.mnuWorstCaseESLocationTPMarginV.Size = New System.Drawing.Size(136, 22)
        Me.mnuWorstCaseESLocationTPMarginV.Text = "Margin"
        '
        'mnuWorstCaseESLocationTPCIV
        '
        Me.mnuWorstCaseESLocationTPCIV.Name = "mnuWorstCaseESLocationTPCIV"
        Me.mnuWorstCaseESLocationTPCIV.Size = New System.Drawing.Size(136, 22)
        Me.mnuWorstCaseESLocationTPCIV.Text = "C/I"
        '
        'mnuWorstCaseESLocationTPC0I0V
        '
        Me.mnuWorstCaseESLocationTPC0I0V.Name = "mnuWorstCaseESLocationTPC0I0V"
        Me.mnuWorstCaseESLocationTPC0I0V.Size = New System.Drawing.Size(136, 22)
        Me.mnuWorstCaseESLocationTPC0I0V.Text = "Co/Io"
        '
        'mnuWorstCaseESLocationTPCNIV
        '
        Me.mnuWorstCaseESLocationTPCNIV.Name = "mnuWorstCaseESLocationTPCNIV"
        Me.mnuWorstCaseESLocationTPCNIV.Size = New System.Drawing.Size(136, 22)
        Me.mnuWorstCaseESLocationTPCNIV.Text = "C/(N+I)"
        '
        'mnuWorstCaseESLocationTPC0N0I0V
        '
        Me.mnuWorstCaseESLocationTPC0N0I0V.Name = "mnuWorstCaseESLocationTPC0N0I0V"
        Me.mnuWorstCaseESLocationTPC0N0I0V.Size = New System.Drawing.Size(136, 22)
        Me.mnuWorstCaseESLocationTPC0N0I0V.Text = "Co/(No+Io)"
        '
        'mnuWorstCaseESLocationTPINV
        '
        Me.mnuWorstCaseESLocationTPINV.Name = "mnuWorstCaseESLocationTPINV"
        Me.mnuWorstCaseESLocationTPINV.Size = New System.Drawing.Size(136, 22)
        Me.mnuWorstCaseESLocationTPINV.Text = "I/N"
        '
        'mnuWorstCaseESLocationTPI0N0V
        '
        Me.mnuWorstCaseESLocationTPI0N0V.Name = "mnuWorstCaseESLocationTPI0N0V"
        Me.mnuWorstCaseESLocationTPI0N0V.Size = New System.Drawing.Size(136, 22)
        Me.mnuWorstCaseESLocationTPI0N0V.Text = "Io/No"
        '
        'mnuBestCaseESLocationV
        '
        Me.mnuBestCaseESLocationV.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuBestCaseESLocationMarginV, Me.mnuBestCaseESLocationCIV, Me.mnuBestCaseESLocationC0I0V, Me.mnuBestCaseESLocationCNIV, Me.mnuBestCaseESLocationC0N0I0V, Me.mnuBestCaseESLocationINV, Me.mnuBestCaseESLocationI0N0V})
        Me.mnuBestCaseESLocationV.Name = "mnuBestCaseESLocationV"
        Me.mnuBestCaseESLocationV.Size = New System.Drawing.Size(274, 22)
        Me.mnuBestCaseESLocationV.Text = "Find Best Case ES Location"
        '
        'mnuBestCaseESLocationMarginV
        '
        Me.mnuBestCaseESLocationMarginV.Name = "mnuBestCaseESLocationMarginV"
        Me.mnuBestCaseESLocationMarginV.Size = New System.Drawing.Size(136, 22)
        Me.mnuBestCaseESLocationMarginV.Text = "Margin"
        '
        'mnuBestCaseESLocationCIV
        '
        Me.mnuBestCaseESLocationCIV.Name = "mnuBestCaseESLocationCIV"
        Me.mnuBestCaseESLocationCIV.Size = New System.Drawing.Size(136, 22)
        Me.mnuBestCaseESLocationCIV.Text = "C/I"
        '
        'mnuBestCaseESLocationC0I0V
        '
        Me.mnuBestCaseESLocationC0I0V.Name = "mnuBestCaseESLocationC0I0V"
        Me.mnuBestCaseESLocationC0I0V.Size = New System.Drawing.Size(136, 22)
        Me.mnuBestCaseESLocationC0I0V.Text = "Co/Io"
        '
        'mnuBestCaseESLocationCNIV
        '
        Me.mnuBestCaseESLocationCNIV.Name = "mnuBestCaseESLocationCNIV"
        Me.mnuBestCaseESLocationCNIV.Size = New System.Drawing.Size(136, 22)
        Me.mnuBestCaseESLocationCNIV.Text = "C/(N+I)"
        '
        'mnuBestCaseESLocationC0N0I0V
        '
        Me.mnuBestCaseESLocationC0N0I0V.Name = "mnuBestCaseESLocationC0N0I0V"
        Me.mnuBestCaseESLocationC0N0I0V.Size = New System.Drawing.Size(136, 22)
        Me.mnuBestCaseESLocationC0N0I0V.Text = "Co/(No+Io)"
        '
        'mnuBestCaseESLocationINV
        '
        Me.mnuBestCaseESLocationINV.Name = "mnuBestCaseESLocationINV"
        Me.mnuBestCaseESLocationINV.Size = New System.Drawing.Size(136, 22)
        Me.mnuBestCaseESLocationINV.Text = "I/N"
        '
        'mnuBestCaseESLocationI0N0V
        '
        Me.mnuBestCaseESLocationI0N0V.Name = "mnuBestCaseESLocationI0N0V"
        Me.mnuBestCaseESLocationI0N0V.Size = New System.Drawing.Size(136, 22)
        Me.mnuBestCaseESLocationI0N0V.Text = "Io/No"
        '
        'mnuBestCaseESLocationTPV
        '
        Me.mnuBestCaseESLocationTPV.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuBestCaseESLocationTPMarginV, Me.mnuBestCaseESLocationTPCIV, Me.mnuBestCaseESLocationTPC0I0V, Me.mnuBestCaseESLocationTPCNIV, Me.mnuBestCaseESLocationTPC0N0I0V, Me.mnuBestCaseESLocationTPINV, Me.mnuBestCaseESLocationTPI0N0V})
        Me.mnuBestCaseESLocationTPV.Name = "mnuBestCaseESLocationTPV"
        Me.mnuBestCaseESLocationTPV.Size = New System.Drawing.Size(274, 22)
        Me.mnuBestCaseESLocationTPV.Text = "Find Best Case ES Location (TP only)"
        '
        'mnuBestCaseESLocationTPMarginV
        '
        Me.mnuBestCaseESLocationTPMarginV.Name = "mnuBestCaseESLocationTPMarginV"
        Me.mnuBestCaseESLocationTPMarginV.Size = New System.Drawing.Size(136, 22)
        Me.mnuBestCaseESLocationTPMarginV.Text = "Margin"
        '
        'mnuBestCaseESLocationTPCIV
        '
        Me.mnuBestCaseESLocationTPCIV.Name = "mnuBestCaseESLocationTPCIV"
        Me.mnuBestCaseESLocationTPCIV.Size = New System.Drawing.Size(136, 22)
        Me.mnuBestCaseESLocationTPCIV.Text = "C/I"
        '
        'mnuBestCaseESLocationTPC0I0V
        '
        Me.mnuBestCaseESLocationTPC0I0V.Name = "mnuBestCaseESLocationTPC0I0V"
        Me.mnuBestCaseESLocationTPC0I0V.Size = New System.Drawing.Size(136, 22)
        Me.mnuBestCaseESLocationTPC0I0V.Text = "Co/Io"
        '
        'mnuBestCaseESLocationTPCNIV
        '
        Me.mnuBestCaseESLocationTPCNIV.Name = "mnuBestCaseESLocationTPCNIV"
        Me.mnuBestCaseESLocationTPCNIV.Size = New System.Drawing.Size(136, 22)
        Me.mnuBestCaseESLocationTPCNIV.Text = "C/(N+I)"
        '
        'mnuBestCaseESLocationTPC0N0I0V
        '
        Me.mnuBestCaseESLocationTPC0N0I0V.Name = "mnuBestCaseESLocationTPC0N0I0V"
        Me.mnuBestCaseESLocationTPC0N0I0V.Size = New System.Drawing.Size(136, 22)
        Me.mnuBestCaseESLocationTPC0N0I0V.Text = "Co/(No+Io)"
        '
        'mnuBestCaseESLocationTPINV
        '
        Me.mnuBestCaseESLocationTPINV.Name = "mnuBestCaseESLocationTPINV"
        Me.mnuBestCaseESLocationTPINV.Size = New System.Drawing.Size(136, 22)
        Me.mnuBestCaseESLocationTPINV.Text = "I/N"
        '
        'mnuBestCaseESLocationTPI0N0V
        '
        Me.mnuBestCaseESLocationTPI0N0V.Name = "mnuBestCaseESLocationTPI0N0V"
        Me.mnuBestCaseESLocationTPI0N0V.Size = New System.Drawing.Size(136, 22)
        Me.mnuBestCaseESLocationTPI0N0V.Text = "Io/No"
        '
        'mnuInterfererES
        '
        Me.mnuInterfererES.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuWorstCaseESLocationI, Me.mnuWorstCaseESLocationTPI, Me.mnuBestCaseESLocationI, Me.mnuBestCaseESLocationTPI})
        Me.mnuInterfererES.Name = "mnuInterfererES"
        Me.mnuInterfererES.Size = New System.Drawing.Size(122, 22)
        Me.mnuInterfererES.Text = "Interferer"
        '
        'mnuWorstCaseESLocationI
        '
        Me.mnuWorstCaseESLocationI.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuWorstCaseESLocationMarginI, Me.mnuWorstCaseESLocationCII, Me.mnuWorstCaseESLocationC0I0I, Me.mnuWorstCaseESLocationCNII, Me.mnuWorstCaseESLocationC0N0I0I, Me.mnuWorstCaseESLocationINI, Me.mnuWorstCaseESLocationI0N0I})
        Me.mnuWorstCaseESLocationI.Name = "mnuWorstCaseESLocationI"
        Me.mnuWorstCaseESLocationI.Size = New System.Drawing.Size(274, 22)
        Me.mnuWorstCaseESLocationI.Text = "Find Worst Case ES Location"
        '
        'mnuWorstCaseESLocationMarginI
        '
        Me.mnuWorstCaseESLocationMarginI.Name = "mnuWorstCaseESLocationMarginI"
        Me.mnuWorstCaseESLocationMarginI.Size = New System.Drawing.Size(136, 22)
        Me.mnuWorstCaseESLocationMarginI.Text = "Margin"
        '
        'mnuWorstCaseESLocationCII
        '
        Me.mnuWorstCaseESLocationCII.Name = "mnuWorstCaseESLocationCII"
        Me.mnuWorstCaseESLocationCII.Size = New System.Drawing.Size(136, 22)
        Me.mnuWorstCaseESLocationCII.Text = "C/I"
        '
        'mnuWorstCaseESLocationC0I0I
        '
        Me.mnuWorstCaseESLocationC0I0I.Name = "mnuWorstCaseESLocationC0I0I"
        Me.mnuWorstCaseESLocationC0I0I.Size = New System.Drawing.Size(136, 22)
        Me.mnuWorstCaseESLocationC0I0I.Text = "Co/Io"
        '
        'mnuWorstCaseESLocationCNII
        '
        Me.mnuWorstCaseESLocationCNII.Name = "mnuWorstCaseESLocationCNII"
        Me.mnuWorstCaseESLocationCNII.Size = New System.Drawing.Size(136, 22)
        Me.mnuWorstCaseESLocationCNII.Text = "C/(N+I)"
        '
        'mnuWorstCaseESLocationC0N0I0I
        '
        Me.mnuWorstCaseESLocationC0N0I0I.Name = "mnuWorstCaseESLocationC0N0I0I"
        Me.mnuWorstCaseESLocationC0N0I0I.Size = New System.Drawing.Size(136, 22)
        Me.mnuWorstCaseESLocationC0N0I0I.Text = "Co/(No+Io)"
        '
        'mnuWorstCaseESLocationINI
        '
        Me.mnuWorstCaseESLocationINI.Name = "mnuWorstCaseESLocationINI"
        Me.mnuWorstCaseESLocationINI.Size = New System.Drawing.Size(136, 22)
        Me.mnuWorstCaseESLocationINI.Text = "I/N"
        '
        'mnuWorstCaseESLocationI0N0I
        '
        Me.mnuWorstCaseESLocationI0N0I.Name = "mnuWorstCaseESLocationI0N0I"
        Me.mnuWorstCaseESLocationI0N0I.Size = New System.Drawing.Size(136, 22)
        Me.mnuWorstCaseESLocationI0N0I.Text = "Io/No"
        '
        'mnuWorstCaseESLocationTPI
        '
        Me.mnuWorstCaseESLocationTPI.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuWorstCaseESLocationTPMarginI, Me.mnuWorstCaseESLocationTPCII, Me.mnuWorstCaseESLocationTPC0I0I, Me.mnuWorstCaseESLocationTPCNII, Me.mnuWorstCaseESLocationTPC0N0I0I, Me.mnuWorstCaseESLocationTPINI, Me.mnuWorstCaseESLocationTPI0N0I})
        Me.mnuWorstCaseESLocationTPI.Name = "mnuWorstCaseESLocationTPI"
        Me.mnuWorstCaseESLocationTPI.Size = New System.Drawing.Size(274, 22)
        Me.mnuWorstCaseESLocationTPI.Text = "Find Worst Case ES Location (TP only)"
        '
        'mnuWorstCaseESLocationTPMarginI
        '
        Me.mnuWorstCaseESLocationTPMarginI.Name = "mnuWorstCaseESLocationTPMarginI"
        Me.mnuWorstCaseESLocationTPMarginI.Size = New System.Drawing.Size(136, 22)
        Me.mnuWorstCaseESLocationTPMarginI.Text = "Margin"
        '
        'mnuWorstCaseESLocationTPCII
        '
        Me.mnuWorstCaseESLocationTPCII.Name = "mnuWorstCaseESLocationTPCII"
        Me.mnuWorstCaseESLocationTPCII.Size = New System.Drawing.Size(136, 22)
        Me.mnuWorstCaseESLocationTPCII.Text = "C/I"
        '
        'mnuWorstCaseESLocationTPC0I0I
        '
        Me.mnuWorstCaseESLocationTPC0I0I.Name = "mnuWorstCaseESLocationTPC0I0I"
        Me.mnuWorstCaseESLocationTPC0I0I.Size = New System.Drawing.Size(136, 22)
        Me.mnuWorstCaseESLocationTPC0I0I.Text = "Co/Io"
        '
        'mnuWorstCaseESLocationTPCNII
        '
        Me.mnuWorstCaseESLocationTPCNII.Name = "mnuWorstCaseESLocationTPCNII"
        Me.mnuWorstCaseESLocationTPCNII.Size = New System.Drawing.Size(136, 22)
        Me.mnuWorstCaseESLocationTPCNII.Text = "C/(N+I)"
        '
        'mnuWorstCaseESLocationTPC0N0I0I
        '
        Me.mnuWorstCaseESLocationTPC0N0I0I.Name = "mnuWorstCaseESLocationTPC0N0I0I"
        Me.mnuWorstCaseESLocationTPC0N0I0I.Size = New System.Drawing.Size(136, 22)
        Me.mnuWorstCaseESLocationTPC0N0I0I.Text = "Co/(No+Io)"
        '
        'mnuWorstCaseESLocationTPINI
        '
        Me.mnuWorstCaseESLocationTPINI.Name = "mnuWorstCaseESLocationTPINI"
        Me.mnuWorstCaseESLocationTPINI.Size = New System.Drawing.Size(136, 22)
        Me.mnuWorstCaseESLocationTPINI.Text = "I/N"
        '
        'mnuWorstCaseESLocationTPI0N0I
        '
        Me.mnuWorstCaseESLocationTPI0N0I.Name = "mnuWorstCaseESLocationTPI0N0I"
        Me.mnuWorstCaseESLocationTPI0N0I.Size = New System.Drawing.Size(136, 22)
        Me.mnuWorstCaseESLocationTPI0N0I.Text = "Io/No"
        '
        'mnuBestCaseESLocationI
        '
        Me.mnuBestCaseESLocationI.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuBestCaseESLocationMarginI, Me.mnuBestCaseESLocationCII, Me.mnuBestCaseESLocationC0I0I, Me.mnuBestCaseESLocationCNII, Me.mnuBestCaseESLocationC0N0I0I, Me.mnuBestCaseESLocationINI, Me.mnuBestCaseESLocationI0N0I})
        Me.mnuBestCaseESLocationI.Name = "mnuBestCaseESLocationI"
        Me.mnuBestCaseESLocationI.Size = New System.Drawing.Size(274, 22)
        Me.mnuBestCaseESLocationI.Text = "Find Best Case ES Location"
        '
        'mnuBestCaseESLocationMarginI
        '
        Me.mnuBestCaseESLocationMarginI.Name = "mnuBestCaseESLocationMarginI"
        Me.mnuBestCaseESLocationMarginI.Size = New System.Drawing.Size(136, 22)
        Me.mnuBestCaseESLocationMarginI.Text = "Margin"
        '
        'mnuBestCaseESLocationCII
        '
        Me.mnuBestCaseESLocationCII.Name = "mnuBestCaseESLocationCII"
        Me.mnuBestCaseESLocationCII.Size = New System.Drawing.Size(136, 22)
        Me.mnuBestCaseESLocationCII.Text = "C/I"
        '
        'mnuBestCaseESLocationC0I0I
        '
        Me.mnuBestCaseESLocationC0I0I.Name = "mnuBestCaseESLocationC0I0I"
        Me.mnuBestCaseESLocationC0I0I.Size = New System.Drawing.Size(136, 22)
        Me.mnuBestCaseESLocationC0I0I.Text = "Co/Io"
        '
        'mnuBestCaseESLocationCNII
        '
        Me.mnuBestCaseESLocationCNII.Name = "mnuBestCaseESLocationCNII"
        Me.mnuBestCaseESLocationCNII.Size = New System.Drawing.Size(136, 22)
        Me.mnuBestCaseESLocationCNII.Text = "C/(N+I)"
        '
        'mnuBestCaseESLocationC0N0I0I
        '
        Me.mnuBestCaseESLocationC0N0I0I.Name = "mnuBestCaseESLocationC0N0I0I"
        Me.mnuBestCaseESLocationC0N0I0I.Size = New System.Drawing.Size(136, 22)
        Me.mnuBestCaseESLocationC0N0I0I.Text = "Co/(No+Io)"
        '
        'mnuBestCaseESLocationINI
        '
        Me.mnuBestCaseESLocationINI.Name = "mnuBestCaseESLocationINI"
        Me.mnuBestCaseESLocationINI.Size = New System.Drawing.Size(136, 22)
        Me.mnuBestCaseESLocationINI.Text = "I/N"
        '
        'mnuBestCaseESLocationI0N0I
        '
        Me.mnuBestCaseESLocationI0N0I.Name = "mnuBestCaseESLocationI0N0I"
        Me.mnuBestCaseESLocationI0N0I.Size = New System.Drawing.Size(136, 22)
        Me.mnuBestCaseESLocationI0N0I.Text = "Io/No"
        '
        'mnuBestCaseESLocationTPI
        '
        Me.mnuBestCaseESLocationTPI.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuBestCaseESLocationTPMarginI, Me.mnuBestCaseESLocationTPCII, Me.mnuBestCaseESLocationTPC0I0I, Me.mnuBestCaseESLocationTPCNII, Me.mnuBestCaseESLocationTPC0N0I0I, Me.mnuBestCaseESLocationTPINI, Me.mnuBestCaseESLocationTPI0N0I})
        Me.mnuBestCaseESLocationTPI.Name = "mnuBestCaseESLocationTPI"
        Me.mnuBestCaseESLocationTPI.Size = New System.Drawing.Size(274, 22)
        Me.mnuBestCaseESLocationTPI.Text = "Find Best Case ES Location (TP only)"
        '
        'mnuBestCaseESLocationTPMarginI
        '
        Me.mnuBestCaseESLocationTPMarginI.Name = "mnuBestCaseESLocationTPMarginI"
        Me.mnuBestCaseESLocationTPMarginI.Size = New System.Drawing.Size(136, 22)
        Me.mnuBestCaseESLocationTPMarginI.Text = "Margin"
        '
        'mnuBestCaseESLocationTPCII
        '
        Me.mnuBestCaseESLocationTPCII.Name = "mnuBestCaseESLocationTPCII"
        Me.mnuBestCaseESLocationTPCII.Size = New System.Drawing.Size(136, 22)
        Me.mnuBestCaseESLocationTPCII.Text = "C/I"
        '
        'mnuBestCaseESLocationTPC0I0I
        '
        Me.mnuBestCaseESLocationTPC0I0I.Name = "mnuBestCaseESLocationTPC0I0I"
        Me.mnuBestCaseESLocationTPC0I0I.Size = New System.Drawing.Size(136, 22)
        Me.mnuBestCaseESLocationTPC0I0I.Text = "Co/Io"
        '
        'mnuBestCaseESLocationTPCNII
        '
        Me.mnuBestCaseESLocationTPCNII.Name = "mnuBestCaseESLocationTPCNII"
        Me.mnuBestCaseESLocationTPCNII.Size = New System.Drawing.Size(136, 22)
        Me.mnuBestCaseESLocationTPCNII.Text = "C/(N+I)"
        '
        'mnuBestCaseESLocationTPC0N0I0I
        '
        Me.mnuBestCaseESLocationTPC0N0I0I.Name = "mnuBestCaseESLocationTPC0N0I0I"
        Me.mnuBestCaseESLocationTPC0N0I0I.Size = New System.Drawing.Size(136, 22)
        Me.mnuBestCaseESLocationTPC0N0I0I.Text = "Co/(No+Io)"
        '
        'mnuBestCaseESLocationTPINI
        '
        Me.mnuBestCaseESLocationTPINI.Name = "mnuBestCaseESLocationTPINI"
        Me.mnuBestCaseESLocationTPINI.Size = New System.Drawing.Size(136, 22)
        Me.mnuBestCaseESLocationTPINI.Text = "I/N"
        '
        'mnuBestCaseESLocationTPI0N0I
        '
        Me.mnuBestCaseESLocationTPI0N0I.Name = "mnuBestCaseESLocationTPI0N0I"
        Me.mnuBestCaseESLocationTPI0N0I.Size = New System.Drawing.Size(136, 22)
        Me.mnuBestCaseESLocationTPI0N0I.Text = "Io/No"
        '
        'toolSep4
        '
        Me.toolSep4.Name = "toolSep4"
        Me.toolSep4.Size = New System.Drawing.Size(6, 25)
        '
        'toolShowMap
        '
        Me.toolShowMap.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolShowMapV, Me.toolShowMapI})
        Me.toolShowMap.Image = My.Resources.Resources.map
        Me.toolShowMap.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolShowMap.Name = "toolShowMap"
        Me.toolShowMap.Size = New System.Drawing.Size(89, 22)
        Me.toolShowMap.Text = "Show Plot"
        '
        'toolShowMapV
        '
        Me.toolShowMapV.CheckOnClick = True
        Me.toolShowMapV.Name = "toolShowMapV"
        Me.toolShowMapV.Size = New System.Drawing.Size(208, 22)
        Me.toolShowMapV.Text = "By Victim Earth Station"
        '
        'toolShowMapI
        '
        Me.toolShowMapI.CheckOnClick = True
        Me.toolShowMapI.Name = "toolShowMapI"
        Me.toolShowMapI.Size = New System.Drawing.Size(208, 22)
        Me.toolShowMapI.Text = "By Interferer Earth Station"
        '
        'toolMapAutoUpdate
        '
        Me.toolMapAutoUpdate.CheckOnClick = True
        Me.toolMapAutoUpdate.Image = My.Resources.Resources.refresh3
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
        Me.toolReport.Image = My.Resources.Resources.report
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
        'toolShow
        '
        Me.toolShow.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.toolShow.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuShowInput, Me.mnuShowResult, Me.mnuShowBeam, Me.mnuShowFreq})
        Me.toolShow.Image = CType(resources.GetObject("toolShow.Image"), System.Drawing.Image)
        Me.toolShow.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolShow.Name = "toolShow"
        Me.toolShow.Size = New System.Drawing.Size(76, 22)
        Me.toolShow.Text = "Show Data"
        '
        'mnuShowInput
        '
        Me.mnuShowInput.CheckOnClick = True
        Me.mnuShowInput.Name = "mnuShowInput"
        Me.mnuShowInput.Size = New System.Drawing.Size(165, 22)
        Me.mnuShowInput.Text = "Show Input Data"
        '
        'mnuShowResult
        '
        Me.mnuShowResult.CheckOnClick = True
        Me.mnuShowResult.Name = "mnuShowResult"
        Me.mnuShowResult.Size = New System.Drawing.Size(165, 22)
        Me.mnuShowResult.Text = "Show Result Data"
        '
        'mnuShowBeam
        '
        Me.mnuShowBeam.CheckOnClick = True
        Me.mnuShowBeam.Name = "mnuShowBeam"
        Me.mnuShowBeam.Size = New System.Drawing.Size(165, 22)
        Me.mnuShowBeam.Text = "Show Beam Data"
        '
        'mnuShowFreq
        '
        Me.mnuShowFreq.CheckOnClick = True
        Me.mnuShowFreq.Name = "mnuShowFreq"
        Me.mnuShowFreq.Size = New System.Drawing.Size(165, 22)
        Me.mnuShowFreq.Text = "Show Freq Data"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'toolConstraints
        '
        Me.toolConstraints.Image = My.Resources.Resources.constraint
        Me.toolConstraints.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolConstraints.Name = "toolConstraints"
        Me.toolConstraints.Size = New System.Drawing.Size(87, 22)
        Me.toolConstraints.Text = "Constraints"
        '
        'frmCI_Uplink
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(968, 538)
        Me.Controls.Add(Me.splitCompatibility)
        Me.DockAreas = WeifenLuo.WinFormsUI.Docking.DockAreas.Document
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "frmCI_Uplink"
        Me.Text = "C/I Calculation (Uplink)"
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
        Me.contextVictim.ResumeLayout(False)
        Me.groupInterferer.ResumeLayout(False)
        Me.contextInterferer.ResumeLayout(False)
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
        Me.ResumeLayout(False)

    End Sub

End Class
