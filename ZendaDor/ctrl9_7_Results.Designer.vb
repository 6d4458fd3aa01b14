<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrl9_7_Results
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
        Me.tableCompatibility = New System.Windows.Forms.TableLayoutPanel()
        Me.btnCompatibilityRefresh = New System.Windows.Forms.Button()
        Me.pnlCompatibilityTop = New System.Windows.Forms.Panel()
        Me.ctrlProgressMarquee = New ZendaDor.ctrlProgressCircularMarquee()
        Me.lblCompatibility = New System.Windows.Forms.Label()
        Me.ctrlProgress = New ZendaDor.ctrlProgressCircular()
        Me.tabMain = New System.Windows.Forms.TabControl()
        Me.tabCausing = New System.Windows.Forms.TabPage()
        Me.ctrlAP8C = New ZendaDor.ctrlAppendix8ResultByCategory()
        Me.tabReceivingRes554 = New System.Windows.Forms.TabPage()
        Me.ctrlRes554C = New ZendaDor.ctrlRes554ResultByCategory()
        Me.tabReceiving = New System.Windows.Forms.TabPage()
        Me.ctrlAP8R = New ZendaDor.ctrlAppendix8ResultByCategory()
        Me.tabArc = New System.Windows.Forms.TabPage()
        Me.ctrlArc = New ZendaDor.ctrlFreqResultByCategory()
        Me.tabOptional = New System.Windows.Forms.TabPage()
        Me.ctrlAP8Opt = New ZendaDor.ctrlAppendix8ResultByCategory()
        Me.tabFO = New System.Windows.Forms.TabPage()
        Me.ctrlFO = New ZendaDor.ctrlFreqResultByCategory()
        CType(Me.splitCompatibility, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitCompatibility.Panel1.SuspendLayout()
        Me.splitCompatibility.Panel2.SuspendLayout()
        Me.splitCompatibility.SuspendLayout()
        Me.tableCompatibility.SuspendLayout()
        Me.pnlCompatibilityTop.SuspendLayout()
        Me.tabMain.SuspendLayout()
        Me.tabCausing.SuspendLayout()
        Me.tabReceivingRes554.SuspendLayout()
        Me.tabReceiving.SuspendLayout()
        Me.tabArc.SuspendLayout()
        Me.tabOptional.SuspendLayout()
        Me.tabFO.SuspendLayout()
        Me.SuspendLayout()
        '
        'splitCompatibility
        '
        Me.splitCompatibility.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitCompatibility.Location = New System.Drawing.Point(0, 0)
        Me.splitCompatibility.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.splitCompatibility.Name = "splitCompatibility"
        Me.splitCompatibility.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splitCompatibility.Panel1
        '
        Me.splitCompatibility.Panel1.Controls.Add(Me.tableCompatibility)
        '
        'splitCompatibility.Panel2
        '
        Me.splitCompatibility.Panel2.Controls.Add(Me.tabMain)
        Me.splitCompatibility.Size = New System.Drawing.Size(748, 983)
        Me.splitCompatibility.SplitterDistance = 301
        Me.splitCompatibility.SplitterWidth = 6
        Me.splitCompatibility.TabIndex = 1
        '
        'tableCompatibility
        '
        Me.tableCompatibility.ColumnCount = 1
        Me.tableCompatibility.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tableCompatibility.Controls.Add(Me.btnCompatibilityRefresh, 0, 1)
        Me.tableCompatibility.Controls.Add(Me.pnlCompatibilityTop, 0, 0)
        Me.tableCompatibility.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tableCompatibility.Location = New System.Drawing.Point(0, 0)
        Me.tableCompatibility.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.tableCompatibility.Name = "tableCompatibility"
        Me.tableCompatibility.RowCount = 2
        Me.tableCompatibility.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tableCompatibility.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tableCompatibility.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 31.0!))
        Me.tableCompatibility.Size = New System.Drawing.Size(748, 301)
        Me.tableCompatibility.TabIndex = 6
        '
        'btnCompatibilityRefresh
        '
        Me.btnCompatibilityRefresh.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnCompatibilityRefresh.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCompatibilityRefresh.Location = New System.Drawing.Point(299, 155)
        Me.btnCompatibilityRefresh.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnCompatibilityRefresh.Name = "btnCompatibilityRefresh"
        Me.btnCompatibilityRefresh.Size = New System.Drawing.Size(150, 35)
        Me.btnCompatibilityRefresh.TabIndex = 0
        Me.btnCompatibilityRefresh.Text = "Refresh"
        Me.btnCompatibilityRefresh.UseVisualStyleBackColor = True
        '
        'pnlCompatibilityTop
        '
        Me.pnlCompatibilityTop.Controls.Add(Me.ctrlProgressMarquee)
        Me.pnlCompatibilityTop.Controls.Add(Me.lblCompatibility)
        Me.pnlCompatibilityTop.Controls.Add(Me.ctrlProgress)
        Me.pnlCompatibilityTop.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlCompatibilityTop.Location = New System.Drawing.Point(4, 5)
        Me.pnlCompatibilityTop.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.pnlCompatibilityTop.Name = "pnlCompatibilityTop"
        Me.pnlCompatibilityTop.Size = New System.Drawing.Size(740, 140)
        Me.pnlCompatibilityTop.TabIndex = 1
        '
        'ctrlProgressMarquee
        '
        Me.ctrlProgressMarquee.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.ctrlProgressMarquee.AngleStart = 270.0R
        Me.ctrlProgressMarquee.BackColor = System.Drawing.Color.Transparent
        Me.ctrlProgressMarquee.Interval = 60
        Me.ctrlProgressMarquee.Location = New System.Drawing.Point(294, -51)
        Me.ctrlProgressMarquee.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.ctrlProgressMarquee.MinimumSize = New System.Drawing.Size(30, 31)
        Me.ctrlProgressMarquee.Name = "ctrlProgressMarquee"
        Me.ctrlProgressMarquee.Rotation = ZendaDor.ctrlProgressCircularMarquee.Direction.Clockwise
        Me.ctrlProgressMarquee.Size = New System.Drawing.Size(150, 154)
        Me.ctrlProgressMarquee.TabIndex = 5
        Me.ctrlProgressMarquee.TickColor = System.Drawing.Color.FromArgb(CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(58, Byte), Integer))
        Me.ctrlProgressMarquee.Visible = False
        '
        'lblCompatibility
        '
        Me.lblCompatibility.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblCompatibility.Location = New System.Drawing.Point(0, 108)
        Me.lblCompatibility.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblCompatibility.Name = "lblCompatibility"
        Me.lblCompatibility.Size = New System.Drawing.Size(740, 32)
        Me.lblCompatibility.TabIndex = 4
        Me.lblCompatibility.Text = "<compatibility message>"
        Me.lblCompatibility.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'ctrlProgress
        '
        Me.ctrlProgress.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.ctrlProgress.Location = New System.Drawing.Point(294, -51)
        Me.ctrlProgress.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.ctrlProgress.Maximum = CType(100, Long)
        Me.ctrlProgress.Name = "ctrlProgress"
        Me.ctrlProgress.Size = New System.Drawing.Size(150, 154)
        Me.ctrlProgress.TabIndex = 0
        Me.ctrlProgress.Text = "0%"
        Me.ctrlProgress.Thickness = 10
        Me.ctrlProgress.Value = CType(0, Long)
        '
        'tabMain
        '
        Me.tabMain.Controls.Add(Me.tabCausing)
        Me.tabMain.Controls.Add(Me.tabReceivingRes554)
        Me.tabMain.Controls.Add(Me.tabReceiving)
        Me.tabMain.Controls.Add(Me.tabArc)
        Me.tabMain.Controls.Add(Me.tabOptional)
        Me.tabMain.Controls.Add(Me.tabFO)
        Me.tabMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabMain.Location = New System.Drawing.Point(0, 0)
        Me.tabMain.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.tabMain.Name = "tabMain"
        Me.tabMain.SelectedIndex = 0
        Me.tabMain.Size = New System.Drawing.Size(748, 676)
        Me.tabMain.TabIndex = 1
        '
        'tabCausing
        '
        Me.tabCausing.Controls.Add(Me.ctrlAP8C)
        Me.tabCausing.Location = New System.Drawing.Point(4, 29)
        Me.tabCausing.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.tabCausing.Name = "tabCausing"
        Me.tabCausing.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.tabCausing.Size = New System.Drawing.Size(740, 643)
        Me.tabCausing.TabIndex = 0
        Me.tabCausing.Text = "Causing Interference"
        Me.tabCausing.UseVisualStyleBackColor = True
        '
        'ctrlAP8C
        '
        Me.ctrlAP8C.Category = "<category>"
        Me.ctrlAP8C.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctrlAP8C.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctrlAP8C.Location = New System.Drawing.Point(4, 5)
        Me.ctrlAP8C.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.ctrlAP8C.Name = "ctrlAP8C"
        Me.ctrlAP8C.Size = New System.Drawing.Size(732, 633)
        Me.ctrlAP8C.TabIndex = 2
        '
        'tabReceivingRes554
        '
        Me.tabReceivingRes554.Controls.Add(Me.ctrlRes554C)
        Me.tabReceivingRes554.Location = New System.Drawing.Point(4, 29)
        Me.tabReceivingRes554.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.tabReceivingRes554.Name = "tabReceivingRes554"
        Me.tabReceivingRes554.Size = New System.Drawing.Size(740, 643)
        Me.tabReceivingRes554.TabIndex = 4
        Me.tabReceivingRes554.Text = "Receiving Interference (Res554)"
        Me.tabReceivingRes554.UseVisualStyleBackColor = True
        '
        'ctrlRes554C
        '
        Me.ctrlRes554C.Category = "<category>"
        Me.ctrlRes554C.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctrlRes554C.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctrlRes554C.Location = New System.Drawing.Point(0, 0)
        Me.ctrlRes554C.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.ctrlRes554C.Name = "ctrlRes554C"
        Me.ctrlRes554C.Size = New System.Drawing.Size(740, 643)
        Me.ctrlRes554C.TabIndex = 0
        '
        'tabReceiving
        '
        Me.tabReceiving.Controls.Add(Me.ctrlAP8R)
        Me.tabReceiving.Location = New System.Drawing.Point(4, 29)
        Me.tabReceiving.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.tabReceiving.Name = "tabReceiving"
        Me.tabReceiving.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.tabReceiving.Size = New System.Drawing.Size(740, 643)
        Me.tabReceiving.TabIndex = 1
        Me.tabReceiving.Text = "Receiving Interference"
        Me.tabReceiving.UseVisualStyleBackColor = True
        '
        'ctrlAP8R
        '
        Me.ctrlAP8R.Category = "<category>"
        Me.ctrlAP8R.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctrlAP8R.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctrlAP8R.Location = New System.Drawing.Point(4, 5)
        Me.ctrlAP8R.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.ctrlAP8R.Name = "ctrlAP8R"
        Me.ctrlAP8R.Size = New System.Drawing.Size(732, 633)
        Me.ctrlAP8R.TabIndex = 0
        '
        'tabArc
        '
        Me.tabArc.Controls.Add(Me.ctrlArc)
        Me.tabArc.Location = New System.Drawing.Point(4, 29)
        Me.tabArc.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.tabArc.Name = "tabArc"
        Me.tabArc.Size = New System.Drawing.Size(740, 643)
        Me.tabArc.TabIndex = 2
        Me.tabArc.Text = "Coordination Arc"
        Me.tabArc.UseVisualStyleBackColor = True
        '
        'ctrlArc
        '
        Me.ctrlArc.Category = "<category>"
        Me.ctrlArc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctrlArc.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctrlArc.Location = New System.Drawing.Point(0, 0)
        Me.ctrlArc.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.ctrlArc.Name = "ctrlArc"
        Me.ctrlArc.Size = New System.Drawing.Size(740, 643)
        Me.ctrlArc.TabIndex = 0
        '
        'tabOptional
        '
        Me.tabOptional.Controls.Add(Me.ctrlAP8Opt)
        Me.tabOptional.Location = New System.Drawing.Point(4, 29)
        Me.tabOptional.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.tabOptional.Name = "tabOptional"
        Me.tabOptional.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.tabOptional.Size = New System.Drawing.Size(740, 643)
        Me.tabOptional.TabIndex = 3
        Me.tabOptional.Text = "Optional"
        Me.tabOptional.UseVisualStyleBackColor = True
        '
        'ctrlAP8Opt
        '
        Me.ctrlAP8Opt.Category = "<category>"
        Me.ctrlAP8Opt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctrlAP8Opt.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctrlAP8Opt.Location = New System.Drawing.Point(4, 5)
        Me.ctrlAP8Opt.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.ctrlAP8Opt.Name = "ctrlAP8Opt"
        Me.ctrlAP8Opt.Size = New System.Drawing.Size(732, 633)
        Me.ctrlAP8Opt.TabIndex = 0
        '
        'tabFO
        '
        Me.tabFO.Controls.Add(Me.ctrlFO)
        Me.tabFO.Location = New System.Drawing.Point(4, 29)
        Me.tabFO.Name = "tabFO"
        Me.tabFO.Padding = New System.Windows.Forms.Padding(3)
        Me.tabFO.Size = New System.Drawing.Size(740, 643)
        Me.tabFO.TabIndex = 5
        Me.tabFO.Text = "Frequency Overlap"
        Me.tabFO.UseVisualStyleBackColor = True
        '
        'ctrlFO
        '
        Me.ctrlFO.Category = "<category>"
        Me.ctrlFO.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctrlFO.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctrlFO.Location = New System.Drawing.Point(3, 3)
        Me.ctrlFO.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.ctrlFO.Name = "ctrlFO"
        Me.ctrlFO.Size = New System.Drawing.Size(734, 637)
        Me.ctrlFO.TabIndex = 1
        '
        'ctrl9_7_Results
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.splitCompatibility)
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "ctrl9_7_Results"
        Me.Size = New System.Drawing.Size(748, 983)
        Me.splitCompatibility.Panel1.ResumeLayout(False)
        Me.splitCompatibility.Panel2.ResumeLayout(False)
        CType(Me.splitCompatibility, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitCompatibility.ResumeLayout(False)
        Me.tableCompatibility.ResumeLayout(False)
        Me.pnlCompatibilityTop.ResumeLayout(False)
        Me.tabMain.ResumeLayout(False)
        Me.tabCausing.ResumeLayout(False)
        Me.tabReceivingRes554.ResumeLayout(False)
        Me.tabReceiving.ResumeLayout(False)
        Me.tabArc.ResumeLayout(False)
        Me.tabOptional.ResumeLayout(False)
        Me.tabFO.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents splitCompatibility As System.Windows.Forms.SplitContainer
    Friend WithEvents tabMain As System.Windows.Forms.TabControl
    Friend WithEvents tabCausing As System.Windows.Forms.TabPage
    Friend WithEvents tabReceiving As System.Windows.Forms.TabPage
    Friend WithEvents tabArc As System.Windows.Forms.TabPage
    Friend WithEvents ctrlArc As ZendaDor.ctrlFreqResultByCategory
    Friend WithEvents tabOptional As System.Windows.Forms.TabPage
    Friend WithEvents ctrlAP8C As ZendaDor.ctrlAppendix8ResultByCategory
    Friend WithEvents ctrlAP8R As ZendaDor.ctrlAppendix8ResultByCategory
    Friend WithEvents ctrlAP8Opt As ZendaDor.ctrlAppendix8ResultByCategory
    Friend WithEvents tableCompatibility As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnCompatibilityRefresh As System.Windows.Forms.Button
    Friend WithEvents pnlCompatibilityTop As System.Windows.Forms.Panel
    Friend WithEvents lblCompatibility As System.Windows.Forms.Label
    Friend WithEvents ctrlProgress As ZendaDor.ctrlProgressCircular
    Friend WithEvents ctrlProgressMarquee As ZendaDor.ctrlProgressCircularMarquee
    Friend WithEvents tabReceivingRes554 As System.Windows.Forms.TabPage
    Friend WithEvents ctrlRes554C As ZendaDor.ctrlRes554ResultByCategory
    Friend WithEvents tabFO As System.Windows.Forms.TabPage
    Friend WithEvents ctrlFO As ZendaDor.ctrlFreqResultByCategory

End Class
