<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrlFreqResultByCategory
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
        Me.splitMain = New System.Windows.Forms.SplitContainer()
        Me.groupTree = New System.Windows.Forms.GroupBox()
        Me.tree = New System.Windows.Forms.TreeView()
        Me.groupFreq = New System.Windows.Forms.GroupBox()
        Me.freqPlot = New ZendaDor.ctrlFreqPlotViewer()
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
        Me.groupTree.SuspendLayout()
        Me.groupFreq.SuspendLayout()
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
        Me.splitCompatibility.Size = New System.Drawing.Size(806, 583)
        Me.splitCompatibility.SplitterDistance = 176
        Me.splitCompatibility.TabIndex = 3
        '
        'splitMain
        '
        Me.splitMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitMain.Location = New System.Drawing.Point(0, 0)
        Me.splitMain.Name = "splitMain"
        Me.splitMain.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splitMain.Panel1
        '
        Me.splitMain.Panel1.Controls.Add(Me.groupTree)
        '
        'splitMain.Panel2
        '
        Me.splitMain.Panel2.Controls.Add(Me.groupFreq)
        Me.splitMain.Size = New System.Drawing.Size(806, 403)
        Me.splitMain.SplitterDistance = 180
        Me.splitMain.TabIndex = 4
        '
        'groupTree
        '
        Me.groupTree.Controls.Add(Me.tree)
        Me.groupTree.Dock = System.Windows.Forms.DockStyle.Fill
        Me.groupTree.Location = New System.Drawing.Point(0, 0)
        Me.groupTree.Name = "groupTree"
        Me.groupTree.Size = New System.Drawing.Size(806, 180)
        Me.groupTree.TabIndex = 1
        Me.groupTree.TabStop = False
        Me.groupTree.Text = "<category>"
        '
        'tree
        '
        Me.tree.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tree.HideSelection = False
        Me.tree.Location = New System.Drawing.Point(3, 17)
        Me.tree.Name = "tree"
        Me.tree.Size = New System.Drawing.Size(800, 160)
        Me.tree.TabIndex = 2
        '
        'groupFreq
        '
        Me.groupFreq.Controls.Add(Me.freqPlot)
        Me.groupFreq.Dock = System.Windows.Forms.DockStyle.Fill
        Me.groupFreq.Location = New System.Drawing.Point(0, 0)
        Me.groupFreq.Name = "groupFreq"
        Me.groupFreq.Size = New System.Drawing.Size(806, 219)
        Me.groupFreq.TabIndex = 3
        Me.groupFreq.TabStop = False
        Me.groupFreq.Text = "Applicable Frequency Range"
        '
        'freqPlot
        '
        Me.freqPlot.AllowSelect = True
        Me.freqPlot.Dock = System.Windows.Forms.DockStyle.Fill
        Me.freqPlot.Location = New System.Drawing.Point(3, 17)
        Me.freqPlot.Name = "freqPlot"
        Me.freqPlot.ShowStatusBar = False
        Me.freqPlot.ShowTitle = False
        Me.freqPlot.ShowToolBar = True
        Me.freqPlot.Size = New System.Drawing.Size(800, 199)
        Me.freqPlot.TabIndex = 4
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
        Me.tableCompatibility.Size = New System.Drawing.Size(806, 176)
        Me.tableCompatibility.TabIndex = 4
        '
        'btnCompatibilityRefresh
        '
        Me.btnCompatibilityRefresh.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnCompatibilityRefresh.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCompatibilityRefresh.Location = New System.Drawing.Point(353, 91)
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
        Me.pnlCompatibilityTop.Size = New System.Drawing.Size(800, 82)
        Me.pnlCompatibilityTop.TabIndex = 1
        '
        'lblCompatibility
        '
        Me.lblCompatibility.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblCompatibility.Location = New System.Drawing.Point(0, 61)
        Me.lblCompatibility.Name = "lblCompatibility"
        Me.lblCompatibility.Size = New System.Drawing.Size(800, 21)
        Me.lblCompatibility.TabIndex = 4
        Me.lblCompatibility.Text = "<compatibility message>"
        Me.lblCompatibility.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'ctrlProgress
        '
        Me.ctrlProgress.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.ctrlProgress.Location = New System.Drawing.Point(350, -42)
        Me.ctrlProgress.Maximum = CType(100, Long)
        Me.ctrlProgress.Name = "ctrlProgress"
        Me.ctrlProgress.Size = New System.Drawing.Size(100, 100)
        Me.ctrlProgress.TabIndex = 0
        Me.ctrlProgress.Text = "0%"
        Me.ctrlProgress.Thickness = 10
        Me.ctrlProgress.Value = CType(0, Long)
        '
        'ctrlFreqResultByCategory
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.splitCompatibility)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctrlFreqResultByCategory"
        Me.Size = New System.Drawing.Size(806, 583)
        Me.splitCompatibility.Panel1.ResumeLayout(False)
        Me.splitCompatibility.Panel2.ResumeLayout(False)
        CType(Me.splitCompatibility, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitCompatibility.ResumeLayout(False)
        Me.splitMain.Panel1.ResumeLayout(False)
        Me.splitMain.Panel2.ResumeLayout(False)
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitMain.ResumeLayout(False)
        Me.groupTree.ResumeLayout(False)
        Me.groupFreq.ResumeLayout(False)
        Me.tableCompatibility.ResumeLayout(False)
        Me.pnlCompatibilityTop.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents splitCompatibility As System.Windows.Forms.SplitContainer
    Friend WithEvents splitMain As System.Windows.Forms.SplitContainer
    Friend WithEvents groupTree As System.Windows.Forms.GroupBox
    Friend WithEvents tree As System.Windows.Forms.TreeView
    Friend WithEvents groupFreq As System.Windows.Forms.GroupBox
    Friend WithEvents freqPlot As ZendaDor.ctrlFreqPlotViewer
    Friend WithEvents tableCompatibility As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnCompatibilityRefresh As System.Windows.Forms.Button
    Friend WithEvents pnlCompatibilityTop As System.Windows.Forms.Panel
    Friend WithEvents lblCompatibility As System.Windows.Forms.Label
    Friend WithEvents ctrlProgress As ZendaDor.ctrlProgressCircular
End Class
