<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrl9_7_Res554_AffectedNetworks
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
        Me.tableLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.lblCompatibility = New System.Windows.Forms.Label()
        Me.btnCompatibilityRefresh = New System.Windows.Forms.Button()
        Me.splitMain = New System.Windows.Forms.SplitContainer()
        Me.lvData = New ctrlListViewExtended()
        Me.toolMain = New System.Windows.Forms.ToolStrip()
        Me.toolExport = New System.Windows.Forms.ToolStripSplitButton()
        Me.toolExportText = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolExportCSV = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolSep = New System.Windows.Forms.ToolStripSeparator()
        Me.toolBrowseData = New System.Windows.Forms.ToolStripButton()
        Me.ctrlResult = New ctrl9_7_Res554_Results()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolAnalysis = New System.Windows.Forms.ToolStripDropDownButton()
        Me.mnuAnalysisPFD = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAnalysisAP8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAnalysisCI = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.splitCompatibility, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitCompatibility.Panel1.SuspendLayout()
        Me.splitCompatibility.Panel2.SuspendLayout()
        Me.splitCompatibility.SuspendLayout()
        Me.tableLayout.SuspendLayout()
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitMain.Panel1.SuspendLayout()
        Me.splitMain.Panel2.SuspendLayout()
        Me.splitMain.SuspendLayout()
        Me.toolMain.SuspendLayout()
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
        Me.splitCompatibility.Size = New System.Drawing.Size(975, 486)
        Me.splitCompatibility.SplitterDistance = 147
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
        Me.tableLayout.Size = New System.Drawing.Size(975, 147)
        Me.tableLayout.TabIndex = 1
        '
        'lblCompatibility
        '
        Me.lblCompatibility.AutoSize = True
        Me.lblCompatibility.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblCompatibility.Location = New System.Drawing.Point(3, 0)
        Me.lblCompatibility.Name = "lblCompatibility"
        Me.lblCompatibility.Size = New System.Drawing.Size(969, 73)
        Me.lblCompatibility.TabIndex = 0
        Me.lblCompatibility.Text = "<compatibility message>"
        Me.lblCompatibility.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'btnCompatibilityRefresh
        '
        Me.btnCompatibilityRefresh.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnCompatibilityRefresh.Location = New System.Drawing.Point(448, 76)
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
        Me.splitMain.Panel1.Controls.Add(Me.lvData)
        Me.splitMain.Panel1.Controls.Add(Me.toolMain)
        '
        'splitMain.Panel2
        '
        Me.splitMain.Panel2.Controls.Add(Me.ctrlResult)
        Me.splitMain.Size = New System.Drawing.Size(975, 335)
        Me.splitMain.SplitterDistance = 500
        Me.splitMain.TabIndex = 0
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
        Me.lvData.Size = New System.Drawing.Size(500, 310)
        Me.lvData.TabIndex = 2
        Me.lvData.UseCompatibleStateImageBehavior = False
        Me.lvData.View = System.Windows.Forms.View.Details
        '
        'toolMain
        '
        Me.toolMain.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.toolMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolExport, Me.toolSep, Me.toolBrowseData, Me.ToolStripSeparator1, Me.toolAnalysis})
        Me.toolMain.Location = New System.Drawing.Point(0, 0)
        Me.toolMain.Name = "toolMain"
        Me.toolMain.Size = New System.Drawing.Size(500, 25)
        Me.toolMain.TabIndex = 1
        Me.toolMain.Text = "ToolStrip1"
        '
        'toolExport
        '
        Me.toolExport.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolExportText, Me.toolExportCSV})
        Me.toolExport.Image = My.Resources.Resources.output_export
        Me.toolExport.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolExport.Name = "toolExport"
        Me.toolExport.Size = New System.Drawing.Size(72, 22)
        Me.toolExport.Text = "Export"
        '
        'toolExportText
        '
        Me.toolExportText.Name = "toolExportText"
        Me.toolExportText.Size = New System.Drawing.Size(134, 22)
        Me.toolExportText.Text = "To Text File"
        '
        'toolExportCSV
        '
        Me.toolExportCSV.Name = "toolExportCSV"
        Me.toolExportCSV.Size = New System.Drawing.Size(134, 22)
        Me.toolExportCSV.Text = "To CSV File"
        '
        'toolSep
        '
        Me.toolSep.Name = "toolSep"
        Me.toolSep.Size = New System.Drawing.Size(6, 25)
        '
        'toolBrowseData
        '
        Me.toolBrowseData.Image = My.Resources.Resources.database_browse
        Me.toolBrowseData.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolBrowseData.Name = "toolBrowseData"
        Me.toolBrowseData.Size = New System.Drawing.Size(109, 22)
        Me.toolBrowseData.Text = "Browse To Data"
        '
        'ctrlResult
        '
        Me.ctrlResult.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctrlResult.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctrlResult.Location = New System.Drawing.Point(0, 0)
        Me.ctrlResult.Name = "ctrlResult"
        Me.ctrlResult.Size = New System.Drawing.Size(471, 335)
        Me.ctrlResult.TabIndex = 3
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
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
        'ctrl9_7_Res554_AffectedNetworks
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.splitCompatibility)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctrl9_7_Res554_AffectedNetworks"
        Me.Size = New System.Drawing.Size(975, 486)
        Me.splitCompatibility.Panel1.ResumeLayout(False)
        Me.splitCompatibility.Panel2.ResumeLayout(False)
        CType(Me.splitCompatibility, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitCompatibility.ResumeLayout(False)
        Me.tableLayout.ResumeLayout(False)
        Me.tableLayout.PerformLayout()
        Me.splitMain.Panel1.ResumeLayout(False)
        Me.splitMain.Panel1.PerformLayout()
        Me.splitMain.Panel2.ResumeLayout(False)
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitMain.ResumeLayout(False)
        Me.toolMain.ResumeLayout(False)
        Me.toolMain.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents splitCompatibility As System.Windows.Forms.SplitContainer
    Friend WithEvents splitMain As System.Windows.Forms.SplitContainer
    Friend WithEvents lvData As ctrlListViewExtended
    Friend WithEvents toolMain As System.Windows.Forms.ToolStrip
    Friend WithEvents toolBrowseData As System.Windows.Forms.ToolStripButton
    Friend WithEvents ctrlResult As ctrl9_7_Res554_Results
    Friend WithEvents toolExport As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents toolExportText As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolExportCSV As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolSep As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents toolAnalysis As ToolStripDropDownButton
    Friend WithEvents mnuAnalysisPFD As ToolStripMenuItem
    Friend WithEvents mnuAnalysisAP8 As ToolStripMenuItem
    Friend WithEvents mnuAnalysisCI As ToolStripMenuItem
    Friend WithEvents tableLayout As TableLayoutPanel
    Friend WithEvents lblCompatibility As Label
    Friend WithEvents btnCompatibilityRefresh As Button
End Class
