<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrlBeamDataViewer
    Inherits System.Windows.Forms.UserControl

    'Windows Form overrides dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctrlBeamDataViewer))
        Me.il = New System.Windows.Forms.ImageList(Me.components)
        Me.contextOverlapping = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuOverlapColor = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOverlapRename = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOverlapSep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuOverlapRemove = New System.Windows.Forms.ToolStripMenuItem()
        Me.splitCompatibility = New System.Windows.Forms.SplitContainer()
        Me.splitMain = New System.Windows.Forms.SplitContainer()
        Me.splitData = New System.Windows.Forms.SplitContainer()
        Me.groupData = New System.Windows.Forms.GroupBox()
        Me.treeData = New ZendaDor.ctrlTreeViewExtended()
        Me.flowLayoutTop = New System.Windows.Forms.FlowLayoutPanel()
        Me.toolMain = New System.Windows.Forms.ToolStrip()
        Me.toolAddDataSet = New System.Windows.Forms.ToolStripButton()
        Me.toolImportGIMS = New System.Windows.Forms.ToolStripButton()
        Me.toolSep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolOverlappingMode = New System.Windows.Forms.ToolStripButton()
        Me.groupList = New System.Windows.Forms.GroupBox()
        Me.treeList = New ZendaDor.ctrlTreeViewExtended()
        Me.toolList = New System.Windows.Forms.ToolStrip()
        Me.toolOverlapAdd = New System.Windows.Forms.ToolStripButton()
        Me.toolOverlapColor = New System.Windows.Forms.ToolStripButton()
        Me.toolOverlapSep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolOverlapRename = New System.Windows.Forms.ToolStripButton()
        Me.toolOverlapRemove = New System.Windows.Forms.ToolStripButton()
        Me.groupPlot = New System.Windows.Forms.GroupBox()
        Me.splitPlot = New System.Windows.Forms.SplitContainer()
        Me.tableLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.lblPlotError = New System.Windows.Forms.Label()
        Me.btnPlotErrorRefresh = New System.Windows.Forms.Button()
        Me.aggsoViewer = New ZendaDor.ctrlAGGSOViewer()
        Me.beamViewer = New ZendaDor.ctrlBeamViewer()
        Me.tableCompatibility = New System.Windows.Forms.TableLayoutPanel()
        Me.btnCompatibilityRefresh = New System.Windows.Forms.Button()
        Me.pnlCompatibilityTop = New System.Windows.Forms.Panel()
        Me.lblCompatibility = New System.Windows.Forms.Label()
        Me.ctrlProgress = New ZendaDor.ctrlProgressCircular()
        Me.contextOverlapping.SuspendLayout()
        CType(Me.splitCompatibility, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitCompatibility.Panel1.SuspendLayout()
        Me.splitCompatibility.Panel2.SuspendLayout()
        Me.splitCompatibility.SuspendLayout()
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitMain.Panel1.SuspendLayout()
        Me.splitMain.Panel2.SuspendLayout()
        Me.splitMain.SuspendLayout()
        CType(Me.splitData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitData.Panel1.SuspendLayout()
        Me.splitData.Panel2.SuspendLayout()
        Me.splitData.SuspendLayout()
        Me.groupData.SuspendLayout()
        Me.flowLayoutTop.SuspendLayout()
        Me.toolMain.SuspendLayout()
        Me.groupList.SuspendLayout()
        Me.toolList.SuspendLayout()
        Me.groupPlot.SuspendLayout()
        CType(Me.splitPlot, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitPlot.Panel1.SuspendLayout()
        Me.splitPlot.Panel2.SuspendLayout()
        Me.splitPlot.SuspendLayout()
        Me.tableLayout.SuspendLayout()
        Me.tableCompatibility.SuspendLayout()
        Me.pnlCompatibilityTop.SuspendLayout()
        Me.SuspendLayout()
        '
        'il
        '
        Me.il.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.il.ImageSize = New System.Drawing.Size(16, 16)
        Me.il.TransparentColor = System.Drawing.Color.Transparent
        '
        'contextOverlapping
        '
        Me.contextOverlapping.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuOverlapColor, Me.mnuOverlapRename, Me.mnuOverlapSep1, Me.mnuOverlapRemove})
        Me.contextOverlapping.Name = "contextOverlapping"
        Me.contextOverlapping.Size = New System.Drawing.Size(203, 76)
        '
        'mnuOverlapColor
        '
        Me.mnuOverlapColor.Name = "mnuOverlapColor"
        Me.mnuOverlapColor.Size = New System.Drawing.Size(202, 22)
        Me.mnuOverlapColor.Text = "Change Diagram Colour"
        '
        'mnuOverlapRename
        '
        Me.mnuOverlapRename.Image = Global.ZendaDor.My.Resources.Resources.rename
        Me.mnuOverlapRename.Name = "mnuOverlapRename"
        Me.mnuOverlapRename.Size = New System.Drawing.Size(202, 22)
        Me.mnuOverlapRename.Text = "Rename"
        '
        'mnuOverlapSep1
        '
        Me.mnuOverlapSep1.Name = "mnuOverlapSep1"
        Me.mnuOverlapSep1.Size = New System.Drawing.Size(199, 6)
        '
        'mnuOverlapRemove
        '
        Me.mnuOverlapRemove.Image = Global.ZendaDor.My.Resources.Resources.delete5
        Me.mnuOverlapRemove.Name = "mnuOverlapRemove"
        Me.mnuOverlapRemove.Size = New System.Drawing.Size(202, 22)
        Me.mnuOverlapRemove.Text = "Remove"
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
        Me.splitCompatibility.Size = New System.Drawing.Size(790, 550)
        Me.splitCompatibility.SplitterDistance = 263
        Me.splitCompatibility.TabIndex = 1
        '
        'splitMain
        '
        Me.splitMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitMain.Location = New System.Drawing.Point(0, 0)
        Me.splitMain.Name = "splitMain"
        '
        'splitMain.Panel1
        '
        Me.splitMain.Panel1.Controls.Add(Me.splitData)
        '
        'splitMain.Panel2
        '
        Me.splitMain.Panel2.Controls.Add(Me.groupPlot)
        Me.splitMain.Size = New System.Drawing.Size(790, 283)
        Me.splitMain.SplitterDistance = 271
        Me.splitMain.TabIndex = 18
        '
        'splitData
        '
        Me.splitData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitData.Location = New System.Drawing.Point(0, 0)
        Me.splitData.Name = "splitData"
        Me.splitData.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splitData.Panel1
        '
        Me.splitData.Panel1.Controls.Add(Me.groupData)
        '
        'splitData.Panel2
        '
        Me.splitData.Panel2.Controls.Add(Me.groupList)
        Me.splitData.Size = New System.Drawing.Size(271, 283)
        Me.splitData.SplitterDistance = 118
        Me.splitData.TabIndex = 0
        '
        'groupData
        '
        Me.groupData.Controls.Add(Me.treeData)
        Me.groupData.Controls.Add(Me.flowLayoutTop)
        Me.groupData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.groupData.Location = New System.Drawing.Point(0, 0)
        Me.groupData.Name = "groupData"
        Me.groupData.Size = New System.Drawing.Size(271, 118)
        Me.groupData.TabIndex = 1
        Me.groupData.TabStop = False
        Me.groupData.Text = "Beam Data"
        '
        'treeData
        '
        Me.treeData.ClosedFolderImage = "CFOLDER"
        Me.treeData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.treeData.DragAcrossTreeview = False
        Me.treeData.HideSelection = False
        Me.treeData.ImageIndex = 0
        Me.treeData.ImageList = Me.il
        Me.treeData.LabelEdit = True
        Me.treeData.Location = New System.Drawing.Point(3, 42)
        Me.treeData.Name = "treeData"
        Me.treeData.OpenFolderImage = "OFOLDER"
        Me.treeData.SelectedImageIndex = 0
        Me.treeData.ShowTransparentCursorImage = True
        Me.treeData.Size = New System.Drawing.Size(265, 73)
        Me.treeData.TabIndex = 22
        '
        'flowLayoutTop
        '
        Me.flowLayoutTop.AutoSize = True
        Me.flowLayoutTop.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.flowLayoutTop.Controls.Add(Me.toolMain)
        Me.flowLayoutTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.flowLayoutTop.Location = New System.Drawing.Point(3, 17)
        Me.flowLayoutTop.Name = "flowLayoutTop"
        Me.flowLayoutTop.Size = New System.Drawing.Size(265, 25)
        Me.flowLayoutTop.TabIndex = 2
        '
        'toolMain
        '
        Me.toolMain.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.toolMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolAddDataSet, Me.toolImportGIMS, Me.toolSep1, Me.toolOverlappingMode})
        Me.toolMain.Location = New System.Drawing.Point(0, 0)
        Me.toolMain.Name = "toolMain"
        Me.toolMain.Size = New System.Drawing.Size(78, 25)
        Me.toolMain.TabIndex = 3
        Me.toolMain.Text = "ToolStrip1"
        '
        'toolAddDataSet
        '
        Me.toolAddDataSet.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolAddDataSet.Image = Global.ZendaDor.My.Resources.Resources.database_add
        Me.toolAddDataSet.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolAddDataSet.Name = "toolAddDataSet"
        Me.toolAddDataSet.Size = New System.Drawing.Size(23, 22)
        Me.toolAddDataSet.Text = "Add Data Set"
        '
        'toolImportGIMS
        '
        Me.toolImportGIMS.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolImportGIMS.Image = Global.ZendaDor.My.Resources.Resources.database_import
        Me.toolImportGIMS.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolImportGIMS.Name = "toolImportGIMS"
        Me.toolImportGIMS.Size = New System.Drawing.Size(23, 22)
        Me.toolImportGIMS.Text = "Import from GIMS DB"
        '
        'toolSep1
        '
        Me.toolSep1.Name = "toolSep1"
        Me.toolSep1.Size = New System.Drawing.Size(6, 25)
        '
        'toolOverlappingMode
        '
        Me.toolOverlappingMode.CheckOnClick = True
        Me.toolOverlappingMode.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolOverlappingMode.Image = Global.ZendaDor.My.Resources.Resources.overlapping
        Me.toolOverlappingMode.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolOverlappingMode.Name = "toolOverlappingMode"
        Me.toolOverlappingMode.Size = New System.Drawing.Size(23, 22)
        Me.toolOverlappingMode.Text = "Overlapping Mode"
        '
        'groupList
        '
        Me.groupList.Controls.Add(Me.treeList)
        Me.groupList.Controls.Add(Me.toolList)
        Me.groupList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.groupList.Location = New System.Drawing.Point(0, 0)
        Me.groupList.Name = "groupList"
        Me.groupList.Size = New System.Drawing.Size(271, 161)
        Me.groupList.TabIndex = 4
        Me.groupList.TabStop = False
        Me.groupList.Text = "Diagram List"
        '
        'treeList
        '
        Me.treeList.AllowDrop = True
        Me.treeList.ClosedFolderImage = "CFOLDER"
        Me.treeList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.treeList.DragAcrossTreeview = False
        Me.treeList.HideSelection = False
        Me.treeList.ImageIndex = 0
        Me.treeList.ImageList = Me.il
        Me.treeList.LabelEdit = True
        Me.treeList.Location = New System.Drawing.Point(3, 42)
        Me.treeList.Name = "treeList"
        Me.treeList.OpenFolderImage = "OFOLDER"
        Me.treeList.SelectedImageIndex = 0
        Me.treeList.ShowTransparentCursorImage = True
        Me.treeList.Size = New System.Drawing.Size(265, 116)
        Me.treeList.TabIndex = 6
        '
        'toolList
        '
        Me.toolList.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.toolList.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolOverlapAdd, Me.toolOverlapColor, Me.toolOverlapSep1, Me.toolOverlapRename, Me.toolOverlapRemove})
        Me.toolList.Location = New System.Drawing.Point(3, 17)
        Me.toolList.Name = "toolList"
        Me.toolList.Size = New System.Drawing.Size(265, 25)
        Me.toolList.TabIndex = 5
        Me.toolList.Text = "ToolStrip1"
        '
        'toolOverlapAdd
        '
        Me.toolOverlapAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolOverlapAdd.Enabled = False
        Me.toolOverlapAdd.Image = Global.ZendaDor.My.Resources.Resources.add3
        Me.toolOverlapAdd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolOverlapAdd.Name = "toolOverlapAdd"
        Me.toolOverlapAdd.Size = New System.Drawing.Size(23, 22)
        Me.toolOverlapAdd.Text = "Add Diagram Data"
        '
        'toolOverlapColor
        '
        Me.toolOverlapColor.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolOverlapColor.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolOverlapColor.Name = "toolOverlapColor"
        Me.toolOverlapColor.Size = New System.Drawing.Size(23, 22)
        Me.toolOverlapColor.Text = "-"
        '
        'toolOverlapSep1
        '
        Me.toolOverlapSep1.Name = "toolOverlapSep1"
        Me.toolOverlapSep1.Size = New System.Drawing.Size(6, 25)
        '
        'toolOverlapRename
        '
        Me.toolOverlapRename.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolOverlapRename.Enabled = False
        Me.toolOverlapRename.Image = Global.ZendaDor.My.Resources.Resources.rename
        Me.toolOverlapRename.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolOverlapRename.Name = "toolOverlapRename"
        Me.toolOverlapRename.Size = New System.Drawing.Size(23, 22)
        Me.toolOverlapRename.Text = "Rename"
        '
        'toolOverlapRemove
        '
        Me.toolOverlapRemove.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolOverlapRemove.Enabled = False
        Me.toolOverlapRemove.Image = Global.ZendaDor.My.Resources.Resources.delete5
        Me.toolOverlapRemove.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolOverlapRemove.Name = "toolOverlapRemove"
        Me.toolOverlapRemove.Size = New System.Drawing.Size(23, 22)
        Me.toolOverlapRemove.Text = "Remove"
        '
        'groupPlot
        '
        Me.groupPlot.Controls.Add(Me.splitPlot)
        Me.groupPlot.Dock = System.Windows.Forms.DockStyle.Fill
        Me.groupPlot.Location = New System.Drawing.Point(0, 0)
        Me.groupPlot.Name = "groupPlot"
        Me.groupPlot.Size = New System.Drawing.Size(515, 283)
        Me.groupPlot.TabIndex = 0
        Me.groupPlot.TabStop = False
        Me.groupPlot.Text = "Beam Plot"
        '
        'splitPlot
        '
        Me.splitPlot.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitPlot.Location = New System.Drawing.Point(3, 17)
        Me.splitPlot.Name = "splitPlot"
        Me.splitPlot.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splitPlot.Panel1
        '
        Me.splitPlot.Panel1.Controls.Add(Me.tableLayout)
        '
        'splitPlot.Panel2
        '
        Me.splitPlot.Panel2.Controls.Add(Me.aggsoViewer)
        Me.splitPlot.Panel2.Controls.Add(Me.beamViewer)
        Me.splitPlot.Size = New System.Drawing.Size(509, 263)
        Me.splitPlot.SplitterDistance = 117
        Me.splitPlot.TabIndex = 1
        '
        'tableLayout
        '
        Me.tableLayout.ColumnCount = 1
        Me.tableLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tableLayout.Controls.Add(Me.lblPlotError, 0, 0)
        Me.tableLayout.Controls.Add(Me.btnPlotErrorRefresh, 0, 1)
        Me.tableLayout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tableLayout.Location = New System.Drawing.Point(0, 0)
        Me.tableLayout.Name = "tableLayout"
        Me.tableLayout.RowCount = 2
        Me.tableLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tableLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tableLayout.Size = New System.Drawing.Size(509, 117)
        Me.tableLayout.TabIndex = 2
        '
        'lblPlotError
        '
        Me.lblPlotError.AutoSize = True
        Me.lblPlotError.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblPlotError.Location = New System.Drawing.Point(3, 0)
        Me.lblPlotError.Name = "lblPlotError"
        Me.lblPlotError.Size = New System.Drawing.Size(503, 58)
        Me.lblPlotError.TabIndex = 0
        Me.lblPlotError.Text = "<compatibility message>"
        Me.lblPlotError.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'btnPlotErrorRefresh
        '
        Me.btnPlotErrorRefresh.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnPlotErrorRefresh.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnPlotErrorRefresh.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnPlotErrorRefresh.Location = New System.Drawing.Point(215, 61)
        Me.btnPlotErrorRefresh.Name = "btnPlotErrorRefresh"
        Me.btnPlotErrorRefresh.Size = New System.Drawing.Size(79, 23)
        Me.btnPlotErrorRefresh.TabIndex = 7
        Me.btnPlotErrorRefresh.Text = "Generate"
        Me.btnPlotErrorRefresh.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnPlotErrorRefresh.UseVisualStyleBackColor = True
        '
        'aggsoViewer
        '
        Me.aggsoViewer.Location = New System.Drawing.Point(115, 53)
        Me.aggsoViewer.Name = "aggsoViewer"
        Me.aggsoViewer.Size = New System.Drawing.Size(279, 190)
        Me.aggsoViewer.TabIndex = 8
        Me.aggsoViewer.Visible = False
        '
        'beamViewer
        '
        Me.beamViewer.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.beamViewer.Location = New System.Drawing.Point(18, 19)
        Me.beamViewer.MasterViewPosition = CType(resources.GetObject("beamViewer.MasterViewPosition"), System.Drawing.PointF)
        Me.beamViewer.Name = "beamViewer"
        Me.beamViewer.Size = New System.Drawing.Size(332, 200)
        Me.beamViewer.TabIndex = 7
        Me.beamViewer.Visible = False
        Me.beamViewer.VisibleEarthColour = System.Drawing.Color.Blue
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
        Me.tableCompatibility.Size = New System.Drawing.Size(790, 263)
        Me.tableCompatibility.TabIndex = 4
        '
        'btnCompatibilityRefresh
        '
        Me.btnCompatibilityRefresh.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnCompatibilityRefresh.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCompatibilityRefresh.Location = New System.Drawing.Point(345, 134)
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
        Me.pnlCompatibilityTop.Size = New System.Drawing.Size(784, 125)
        Me.pnlCompatibilityTop.TabIndex = 1
        '
        'lblCompatibility
        '
        Me.lblCompatibility.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblCompatibility.Location = New System.Drawing.Point(0, 104)
        Me.lblCompatibility.Name = "lblCompatibility"
        Me.lblCompatibility.Size = New System.Drawing.Size(784, 21)
        Me.lblCompatibility.TabIndex = 4
        Me.lblCompatibility.Text = "<compatibility message>"
        Me.lblCompatibility.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'ctrlProgress
        '
        Me.ctrlProgress.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.ctrlProgress.Location = New System.Drawing.Point(342, 1)
        Me.ctrlProgress.Maximum = CType(100, Long)
        Me.ctrlProgress.Name = "ctrlProgress"
        Me.ctrlProgress.Size = New System.Drawing.Size(100, 100)
        Me.ctrlProgress.TabIndex = 0
        Me.ctrlProgress.Text = "0%"
        Me.ctrlProgress.Thickness = 10
        Me.ctrlProgress.Value = CType(0, Long)
        '
        'ctrlBeamDataViewer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.splitCompatibility)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctrlBeamDataViewer"
        Me.Size = New System.Drawing.Size(790, 550)
        Me.contextOverlapping.ResumeLayout(False)
        Me.splitCompatibility.Panel1.ResumeLayout(False)
        Me.splitCompatibility.Panel2.ResumeLayout(False)
        CType(Me.splitCompatibility, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitCompatibility.ResumeLayout(False)
        Me.splitMain.Panel1.ResumeLayout(False)
        Me.splitMain.Panel2.ResumeLayout(False)
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitMain.ResumeLayout(False)
        Me.splitData.Panel1.ResumeLayout(False)
        Me.splitData.Panel2.ResumeLayout(False)
        CType(Me.splitData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitData.ResumeLayout(False)
        Me.groupData.ResumeLayout(False)
        Me.groupData.PerformLayout()
        Me.flowLayoutTop.ResumeLayout(False)
        Me.flowLayoutTop.PerformLayout()
        Me.toolMain.ResumeLayout(False)
        Me.toolMain.PerformLayout()
        Me.groupList.ResumeLayout(False)
        Me.groupList.PerformLayout()
        Me.toolList.ResumeLayout(False)
        Me.toolList.PerformLayout()
        Me.groupPlot.ResumeLayout(False)
        Me.splitPlot.Panel1.ResumeLayout(False)
        Me.splitPlot.Panel2.ResumeLayout(False)
        CType(Me.splitPlot, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitPlot.ResumeLayout(False)
        Me.tableLayout.ResumeLayout(False)
        Me.tableLayout.PerformLayout()
        Me.tableCompatibility.ResumeLayout(False)
        Me.pnlCompatibilityTop.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents il As System.Windows.Forms.ImageList
    Friend WithEvents contextOverlapping As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuOverlapColor As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOverlapRename As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOverlapSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuOverlapRemove As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents splitCompatibility As System.Windows.Forms.SplitContainer
    Friend WithEvents splitMain As System.Windows.Forms.SplitContainer
    Friend WithEvents splitData As System.Windows.Forms.SplitContainer
    Friend WithEvents groupData As System.Windows.Forms.GroupBox
    Friend WithEvents treeData As ZendaDor.ctrlTreeViewExtended
    Friend WithEvents flowLayoutTop As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents toolMain As System.Windows.Forms.ToolStrip
    Friend WithEvents toolAddDataSet As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolImportGIMS As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolOverlappingMode As System.Windows.Forms.ToolStripButton
    Friend WithEvents groupList As System.Windows.Forms.GroupBox
    Friend WithEvents treeList As ZendaDor.ctrlTreeViewExtended
    Friend WithEvents toolList As System.Windows.Forms.ToolStrip
    Friend WithEvents toolOverlapAdd As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolOverlapColor As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolOverlapSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolOverlapRename As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolOverlapRemove As System.Windows.Forms.ToolStripButton
    Friend WithEvents groupPlot As System.Windows.Forms.GroupBox
    Friend WithEvents splitPlot As System.Windows.Forms.SplitContainer
    Friend WithEvents tableLayout As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblPlotError As System.Windows.Forms.Label
    Friend WithEvents btnPlotErrorRefresh As System.Windows.Forms.Button
    Friend WithEvents aggsoViewer As ZendaDor.ctrlAGGSOViewer
    Friend WithEvents beamViewer As ZendaDor.ctrlBeamViewer
    Friend WithEvents tableCompatibility As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnCompatibilityRefresh As System.Windows.Forms.Button
    Friend WithEvents pnlCompatibilityTop As System.Windows.Forms.Panel
    Friend WithEvents lblCompatibility As System.Windows.Forms.Label
    Friend WithEvents ctrlProgress As ZendaDor.ctrlProgressCircular

End Class
