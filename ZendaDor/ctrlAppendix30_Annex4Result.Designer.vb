<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrlAppendix30_Annex4Result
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctrlAppendix30_Annex4Result))
        Me.splitCompatibility = New System.Windows.Forms.SplitContainer
        Me.splitMain = New System.Windows.Forms.SplitContainer
        Me.groupResult = New System.Windows.Forms.GroupBox
        Me.pg = New System.Windows.Forms.PropertyGrid
        Me.groupFreq = New System.Windows.Forms.GroupBox
        Me.freqPlot = New ZendaDor.ctrlFreqPlotViewer
        Me.toolMain = New System.Windows.Forms.ToolStrip
        Me.toolShowFreq = New System.Windows.Forms.ToolStripButton
        Me.toolSep1 = New System.Windows.Forms.ToolStripSeparator
        Me.toolOpenResult = New System.Windows.Forms.ToolStripButton
        Me.toolSep2 = New System.Windows.Forms.ToolStripSeparator
        Me.toolReport = New System.Windows.Forms.ToolStripSplitButton
        Me.mnuReportDefault = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuReportCustom = New System.Windows.Forms.ToolStripMenuItem
        Me.tableCompatibility = New System.Windows.Forms.TableLayoutPanel
        Me.btnCompatibilityRefresh = New System.Windows.Forms.Button
        Me.pnlCompatibilityTop = New System.Windows.Forms.Panel
        Me.lblCompatibility = New System.Windows.Forms.Label
        Me.ctrlProgress = New ZendaDor.ctrlProgressCircular
        CType(Me.splitCompatibility, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitCompatibility.Panel1.SuspendLayout()
        Me.splitCompatibility.Panel2.SuspendLayout()
        Me.splitCompatibility.SuspendLayout()
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitMain.Panel1.SuspendLayout()
        Me.splitMain.Panel2.SuspendLayout()
        Me.splitMain.SuspendLayout()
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
        Me.splitCompatibility.Size = New System.Drawing.Size(532, 551)
        Me.splitCompatibility.SplitterDistance = 166
        Me.splitCompatibility.TabIndex = 4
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
        Me.splitMain.Panel1.Controls.Add(Me.groupResult)
        '
        'splitMain.Panel2
        '
        Me.splitMain.Panel2.Controls.Add(Me.groupFreq)
        Me.splitMain.Size = New System.Drawing.Size(532, 356)
        Me.splitMain.SplitterDistance = 187
        Me.splitMain.TabIndex = 4
        '
        'groupResult
        '
        Me.groupResult.Controls.Add(Me.pg)
        Me.groupResult.Dock = System.Windows.Forms.DockStyle.Fill
        Me.groupResult.Location = New System.Drawing.Point(0, 0)
        Me.groupResult.Name = "groupResult"
        Me.groupResult.Size = New System.Drawing.Size(532, 187)
        Me.groupResult.TabIndex = 2
        Me.groupResult.TabStop = False
        Me.groupResult.Text = "PFD on Earth Limit Result"
        '
        'pg
        '
        Me.pg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pg.Location = New System.Drawing.Point(3, 17)
        Me.pg.Name = "pg"
        Me.pg.PropertySort = System.Windows.Forms.PropertySort.NoSort
        Me.pg.Size = New System.Drawing.Size(526, 167)
        Me.pg.TabIndex = 3
        Me.pg.ToolbarVisible = False
        '
        'groupFreq
        '
        Me.groupFreq.Controls.Add(Me.freqPlot)
        Me.groupFreq.Dock = System.Windows.Forms.DockStyle.Fill
        Me.groupFreq.Location = New System.Drawing.Point(0, 0)
        Me.groupFreq.Name = "groupFreq"
        Me.groupFreq.Size = New System.Drawing.Size(532, 165)
        Me.groupFreq.TabIndex = 4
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
        Me.freqPlot.Size = New System.Drawing.Size(526, 145)
        Me.freqPlot.TabIndex = 5
        '
        'toolMain
        '
        Me.toolMain.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.toolMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolShowFreq, Me.toolSep1, Me.toolOpenResult, Me.toolSep2, Me.toolReport})
        Me.toolMain.Location = New System.Drawing.Point(0, 0)
        Me.toolMain.Name = "toolMain"
        Me.toolMain.Size = New System.Drawing.Size(532, 25)
        Me.toolMain.TabIndex = 1
        Me.toolMain.Text = "ToolStrip1"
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
        Me.tableCompatibility.Size = New System.Drawing.Size(532, 166)
        Me.tableCompatibility.TabIndex = 6
        '
        'btnCompatibilityRefresh
        '
        Me.btnCompatibilityRefresh.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnCompatibilityRefresh.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCompatibilityRefresh.Location = New System.Drawing.Point(216, 86)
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
        Me.pnlCompatibilityTop.Size = New System.Drawing.Size(526, 77)
        Me.pnlCompatibilityTop.TabIndex = 1
        '
        'lblCompatibility
        '
        Me.lblCompatibility.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblCompatibility.Location = New System.Drawing.Point(0, 56)
        Me.lblCompatibility.Name = "lblCompatibility"
        Me.lblCompatibility.Size = New System.Drawing.Size(526, 21)
        Me.lblCompatibility.TabIndex = 4
        Me.lblCompatibility.Text = "<compatibility message>"
        Me.lblCompatibility.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'ctrlProgress
        '
        Me.ctrlProgress.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.ctrlProgress.Location = New System.Drawing.Point(213, -47)
        Me.ctrlProgress.Maximum = CType(100, Long)
        Me.ctrlProgress.Name = "ctrlProgress"
        Me.ctrlProgress.Size = New System.Drawing.Size(100, 100)
        Me.ctrlProgress.TabIndex = 0
        Me.ctrlProgress.Text = "0%"
        Me.ctrlProgress.Thickness = 10
        Me.ctrlProgress.Value = CType(0, Long)
        '
        'ctrlAppendix30_Annex4Result
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.splitCompatibility)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctrlAppendix30_Annex4Result"
        Me.Size = New System.Drawing.Size(532, 551)
        Me.splitCompatibility.Panel1.ResumeLayout(False)
        Me.splitCompatibility.Panel2.ResumeLayout(False)
        Me.splitCompatibility.Panel2.PerformLayout()
        CType(Me.splitCompatibility, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitCompatibility.ResumeLayout(False)
        Me.splitMain.Panel1.ResumeLayout(False)
        Me.splitMain.Panel2.ResumeLayout(False)
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitMain.ResumeLayout(False)
        Me.groupResult.ResumeLayout(False)
        Me.groupFreq.ResumeLayout(False)
        Me.toolMain.ResumeLayout(False)
        Me.toolMain.PerformLayout()
        Me.tableCompatibility.ResumeLayout(False)
        Me.pnlCompatibilityTop.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents splitCompatibility As System.Windows.Forms.SplitContainer
    Friend WithEvents splitMain As System.Windows.Forms.SplitContainer
    Friend WithEvents groupResult As System.Windows.Forms.GroupBox
    Friend WithEvents pg As System.Windows.Forms.PropertyGrid
    Friend WithEvents groupFreq As System.Windows.Forms.GroupBox
    Friend WithEvents freqPlot As ZendaDor.ctrlFreqPlotViewer
    Friend WithEvents toolMain As System.Windows.Forms.ToolStrip
    Friend WithEvents toolShowFreq As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolOpenResult As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolSep2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolReport As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents mnuReportDefault As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuReportCustom As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tableCompatibility As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnCompatibilityRefresh As System.Windows.Forms.Button
    Friend WithEvents pnlCompatibilityTop As System.Windows.Forms.Panel
    Friend WithEvents lblCompatibility As System.Windows.Forms.Label
    Friend WithEvents ctrlProgress As ZendaDor.ctrlProgressCircular
End Class
