<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReport_RegulatoryAnalysis
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Me.pnlTop = New System.Windows.Forms.Panel()
        Me.lblTitleText = New System.Windows.Forms.Label()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.pic = New System.Windows.Forms.PictureBox()
        Me.splitCompatibility = New System.Windows.Forms.SplitContainer()
        Me.tableCompatibility = New System.Windows.Forms.TableLayoutPanel()
        Me.btnCompatibilityRefresh = New System.Windows.Forms.Button()
        Me.pnlCompatibilityTop = New System.Windows.Forms.Panel()
        Me.lblCompatibility = New System.Windows.Forms.Label()
        Me.ctrlProgress = New ZendaDor.ctrlProgressCircular()
        Me.groupOrbitalArc = New System.Windows.Forms.GroupBox()
        Me.chkNGSO = New System.Windows.Forms.CheckBox()
        Me.chkGSO = New System.Windows.Forms.CheckBox()
        Me.chkArc = New System.Windows.Forms.CheckBox()
        Me.lblOrbArcSeparator = New System.Windows.Forms.Label()
        Me.txtOrbArcStop = New System.Windows.Forms.TextBox()
        Me.txtOrbArcStart = New System.Windows.Forms.TextBox()
        Me.groupFrequencies = New System.Windows.Forms.GroupBox()
        Me.btnFreqEdit = New System.Windows.Forms.Button()
        Me.cmbFreq = New System.Windows.Forms.ComboBox()
        Me.pnlBottom = New System.Windows.Forms.Panel()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.groupDatabase = New System.Windows.Forms.GroupBox()
        Me.btnDB = New System.Windows.Forms.Button()
        Me.cmbDB = New System.Windows.Forms.ComboBox()
        Me.err = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.pnlTop.SuspendLayout()
        CType(Me.pic, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.splitCompatibility, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitCompatibility.Panel1.SuspendLayout()
        Me.splitCompatibility.Panel2.SuspendLayout()
        Me.splitCompatibility.SuspendLayout()
        Me.tableCompatibility.SuspendLayout()
        Me.pnlCompatibilityTop.SuspendLayout()
        Me.groupOrbitalArc.SuspendLayout()
        Me.groupFrequencies.SuspendLayout()
        Me.pnlBottom.SuspendLayout()
        Me.groupDatabase.SuspendLayout()
        CType(Me.err, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlTop
        '
        Me.pnlTop.BackColor = System.Drawing.SystemColors.Window
        Me.pnlTop.Controls.Add(Me.lblTitleText)
        Me.pnlTop.Controls.Add(Me.lblTitle)
        Me.pnlTop.Controls.Add(Me.pic)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(464, 93)
        Me.pnlTop.TabIndex = 36
        '
        'lblTitleText
        '
        Me.lblTitleText.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTitleText.Location = New System.Drawing.Point(69, 31)
        Me.lblTitleText.Name = "lblTitleText"
        Me.lblTitleText.Size = New System.Drawing.Size(383, 53)
        Me.lblTitleText.TabIndex = 2
        Me.lblTitleText.Text = "The GSO/NGSO Regulatory Analysis Report provides information on the regulatory de" & _
            "tails of networks with specified frequency ranges. Please fill in the required d" & _
            "etails below to produce the report."
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitle.Location = New System.Drawing.Point(50, 12)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(224, 13)
        Me.lblTitle.TabIndex = 1
        Me.lblTitle.Text = "GSO/NGSO Regulatory Analysis Report"
        '
        'pic
        '
        Me.pic.Image = Global.ZendaDor.My.Resources.Resources.report_large
        Me.pic.Location = New System.Drawing.Point(12, 12)
        Me.pic.Name = "pic"
        Me.pic.Size = New System.Drawing.Size(32, 32)
        Me.pic.TabIndex = 0
        Me.pic.TabStop = False
        '
        'splitCompatibility
        '
        Me.splitCompatibility.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitCompatibility.Location = New System.Drawing.Point(0, 93)
        Me.splitCompatibility.Name = "splitCompatibility"
        Me.splitCompatibility.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splitCompatibility.Panel1
        '
        Me.splitCompatibility.Panel1.Controls.Add(Me.tableCompatibility)
        Me.splitCompatibility.Panel1Collapsed = True
        '
        'splitCompatibility.Panel2
        '
        Me.splitCompatibility.Panel2.Controls.Add(Me.groupOrbitalArc)
        Me.splitCompatibility.Panel2.Controls.Add(Me.groupFrequencies)
        Me.splitCompatibility.Panel2.Controls.Add(Me.pnlBottom)
        Me.splitCompatibility.Panel2.Controls.Add(Me.groupDatabase)
        Me.splitCompatibility.Size = New System.Drawing.Size(464, 272)
        Me.splitCompatibility.SplitterDistance = 60
        Me.splitCompatibility.TabIndex = 39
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
        Me.tableCompatibility.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 67.24891!))
        Me.tableCompatibility.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 32.75109!))
        Me.tableCompatibility.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tableCompatibility.Size = New System.Drawing.Size(150, 60)
        Me.tableCompatibility.TabIndex = 2
        '
        'btnCompatibilityRefresh
        '
        Me.btnCompatibilityRefresh.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnCompatibilityRefresh.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCompatibilityRefresh.Location = New System.Drawing.Point(25, 43)
        Me.btnCompatibilityRefresh.Name = "btnCompatibilityRefresh"
        Me.btnCompatibilityRefresh.Size = New System.Drawing.Size(100, 14)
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
        Me.pnlCompatibilityTop.Size = New System.Drawing.Size(144, 34)
        Me.pnlCompatibilityTop.TabIndex = 1
        '
        'lblCompatibility
        '
        Me.lblCompatibility.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblCompatibility.Location = New System.Drawing.Point(0, 13)
        Me.lblCompatibility.Name = "lblCompatibility"
        Me.lblCompatibility.Size = New System.Drawing.Size(144, 21)
        Me.lblCompatibility.TabIndex = 4
        Me.lblCompatibility.Text = "<compatibility message>"
        Me.lblCompatibility.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'ctrlProgress
        '
        Me.ctrlProgress.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.ctrlProgress.Location = New System.Drawing.Point(22, -90)
        Me.ctrlProgress.Maximum = CType(100, Long)
        Me.ctrlProgress.Name = "ctrlProgress"
        Me.ctrlProgress.Size = New System.Drawing.Size(100, 100)
        Me.ctrlProgress.TabIndex = 0
        Me.ctrlProgress.Text = "0%"
        Me.ctrlProgress.Thickness = 10
        Me.ctrlProgress.Value = CType(0, Long)
        '
        'groupOrbitalArc
        '
        Me.groupOrbitalArc.BackColor = System.Drawing.SystemColors.Window
        Me.groupOrbitalArc.Controls.Add(Me.chkNGSO)
        Me.groupOrbitalArc.Controls.Add(Me.chkGSO)
        Me.groupOrbitalArc.Controls.Add(Me.chkArc)
        Me.groupOrbitalArc.Controls.Add(Me.lblOrbArcSeparator)
        Me.groupOrbitalArc.Controls.Add(Me.txtOrbArcStop)
        Me.groupOrbitalArc.Controls.Add(Me.txtOrbArcStart)
        Me.groupOrbitalArc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.groupOrbitalArc.Location = New System.Drawing.Point(0, 118)
        Me.groupOrbitalArc.Name = "groupOrbitalArc"
        Me.groupOrbitalArc.Size = New System.Drawing.Size(464, 97)
        Me.groupOrbitalArc.TabIndex = 43
        Me.groupOrbitalArc.TabStop = False
        Me.groupOrbitalArc.Text = "GSO/NGSO Data"
        '
        'chkNGSO
        '
        Me.chkNGSO.AutoSize = True
        Me.chkNGSO.Location = New System.Drawing.Point(6, 67)
        Me.chkNGSO.Name = "chkNGSO"
        Me.chkNGSO.Size = New System.Drawing.Size(140, 17)
        Me.chkNGSO.TabIndex = 41
        Me.chkNGSO.Text = "Include NGSO Networks"
        Me.chkNGSO.UseVisualStyleBackColor = True
        '
        'chkGSO
        '
        Me.chkGSO.AutoSize = True
        Me.chkGSO.Location = New System.Drawing.Point(6, 20)
        Me.chkGSO.Name = "chkGSO"
        Me.chkGSO.Size = New System.Drawing.Size(133, 17)
        Me.chkGSO.TabIndex = 40
        Me.chkGSO.Text = "Include GSO Networks"
        Me.chkGSO.UseVisualStyleBackColor = True
        '
        'chkArc
        '
        Me.chkArc.AutoSize = True
        Me.chkArc.Enabled = False
        Me.chkArc.Location = New System.Drawing.Point(20, 44)
        Me.chkArc.Name = "chkArc"
        Me.chkArc.Size = New System.Drawing.Size(219, 17)
        Me.chkArc.TabIndex = 39
        Me.chkArc.Text = "Only identify networks in the orbital arc:"
        Me.chkArc.UseVisualStyleBackColor = True
        '
        'lblOrbArcSeparator
        '
        Me.lblOrbArcSeparator.AutoSize = True
        Me.lblOrbArcSeparator.Enabled = False
        Me.lblOrbArcSeparator.Location = New System.Drawing.Point(321, 44)
        Me.lblOrbArcSeparator.Name = "lblOrbArcSeparator"
        Me.lblOrbArcSeparator.Size = New System.Drawing.Size(11, 13)
        Me.lblOrbArcSeparator.TabIndex = 38
        Me.lblOrbArcSeparator.Text = "-"
        '
        'txtOrbArcStop
        '
        Me.txtOrbArcStop.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtOrbArcStop.Enabled = False
        Me.txtOrbArcStop.Location = New System.Drawing.Point(358, 41)
        Me.txtOrbArcStop.Name = "txtOrbArcStop"
        Me.txtOrbArcStop.Size = New System.Drawing.Size(50, 21)
        Me.txtOrbArcStop.TabIndex = 7
        Me.txtOrbArcStop.Text = "5"
        '
        'txtOrbArcStart
        '
        Me.txtOrbArcStart.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtOrbArcStart.Enabled = False
        Me.txtOrbArcStart.Location = New System.Drawing.Point(245, 41)
        Me.txtOrbArcStart.Name = "txtOrbArcStart"
        Me.txtOrbArcStart.Size = New System.Drawing.Size(50, 21)
        Me.txtOrbArcStart.TabIndex = 6
        Me.txtOrbArcStart.Text = "-5"
        '
        'groupFrequencies
        '
        Me.groupFrequencies.BackColor = System.Drawing.SystemColors.Window
        Me.groupFrequencies.Controls.Add(Me.btnFreqEdit)
        Me.groupFrequencies.Controls.Add(Me.cmbFreq)
        Me.groupFrequencies.Dock = System.Windows.Forms.DockStyle.Top
        Me.groupFrequencies.Location = New System.Drawing.Point(0, 59)
        Me.groupFrequencies.Name = "groupFrequencies"
        Me.groupFrequencies.Size = New System.Drawing.Size(464, 59)
        Me.groupFrequencies.TabIndex = 41
        Me.groupFrequencies.TabStop = False
        Me.groupFrequencies.Text = "Frequency Template"
        '
        'btnFreqEdit
        '
        Me.btnFreqEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFreqEdit.Image = Global.ZendaDor.My.Resources.Resources.edit2
        Me.btnFreqEdit.Location = New System.Drawing.Point(437, 20)
        Me.btnFreqEdit.Name = "btnFreqEdit"
        Me.btnFreqEdit.Size = New System.Drawing.Size(21, 21)
        Me.btnFreqEdit.TabIndex = 3
        Me.btnFreqEdit.UseVisualStyleBackColor = True
        '
        'cmbFreq
        '
        Me.cmbFreq.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFreq.FormattingEnabled = True
        Me.cmbFreq.Location = New System.Drawing.Point(9, 20)
        Me.cmbFreq.Name = "cmbFreq"
        Me.cmbFreq.Size = New System.Drawing.Size(402, 21)
        Me.cmbFreq.TabIndex = 2
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.btnCancel)
        Me.pnlBottom.Controls.Add(Me.btnOK)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 215)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(464, 57)
        Me.pnlBottom.TabIndex = 38
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(196, 19)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(125, 23)
        Me.btnCancel.TabIndex = 10
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Enabled = False
        Me.btnOK.Location = New System.Drawing.Point(328, 19)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(125, 23)
        Me.btnOK.TabIndex = 11
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'groupDatabase
        '
        Me.groupDatabase.BackColor = System.Drawing.SystemColors.Window
        Me.groupDatabase.Controls.Add(Me.btnDB)
        Me.groupDatabase.Controls.Add(Me.cmbDB)
        Me.groupDatabase.Dock = System.Windows.Forms.DockStyle.Top
        Me.groupDatabase.Location = New System.Drawing.Point(0, 0)
        Me.groupDatabase.Name = "groupDatabase"
        Me.groupDatabase.Size = New System.Drawing.Size(464, 59)
        Me.groupDatabase.TabIndex = 1
        Me.groupDatabase.TabStop = False
        Me.groupDatabase.Text = "Database Template"
        '
        'btnDB
        '
        Me.btnDB.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDB.Image = Global.ZendaDor.My.Resources.Resources.edit2
        Me.btnDB.Location = New System.Drawing.Point(437, 19)
        Me.btnDB.Name = "btnDB"
        Me.btnDB.Size = New System.Drawing.Size(21, 21)
        Me.btnDB.TabIndex = 9
        Me.btnDB.UseVisualStyleBackColor = True
        '
        'cmbDB
        '
        Me.cmbDB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDB.FormattingEnabled = True
        Me.cmbDB.Location = New System.Drawing.Point(9, 19)
        Me.cmbDB.Name = "cmbDB"
        Me.cmbDB.Size = New System.Drawing.Size(399, 21)
        Me.cmbDB.TabIndex = 8
        '
        'err
        '
        Me.err.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink
        Me.err.ContainerControl = Me
        '
        'frmReport_RegulatoryAnalysis
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(464, 365)
        Me.Controls.Add(Me.splitCompatibility)
        Me.Controls.Add(Me.pnlTop)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmReport_RegulatoryAnalysis"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "GSO/NGSO Regulatory Analysis Report"
        Me.pnlTop.ResumeLayout(False)
        Me.pnlTop.PerformLayout()
        CType(Me.pic, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitCompatibility.Panel1.ResumeLayout(False)
        Me.splitCompatibility.Panel2.ResumeLayout(False)
        CType(Me.splitCompatibility, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitCompatibility.ResumeLayout(False)
        Me.tableCompatibility.ResumeLayout(False)
        Me.pnlCompatibilityTop.ResumeLayout(False)
        Me.groupOrbitalArc.ResumeLayout(False)
        Me.groupOrbitalArc.PerformLayout()
        Me.groupFrequencies.ResumeLayout(False)
        Me.pnlBottom.ResumeLayout(False)
        Me.groupDatabase.ResumeLayout(False)
        CType(Me.err, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents lblTitleText As System.Windows.Forms.Label
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents pic As System.Windows.Forms.PictureBox
    Friend WithEvents splitCompatibility As System.Windows.Forms.SplitContainer
    Friend WithEvents groupDatabase As System.Windows.Forms.GroupBox
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents tableCompatibility As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnCompatibilityRefresh As System.Windows.Forms.Button
    Friend WithEvents pnlCompatibilityTop As System.Windows.Forms.Panel
    Friend WithEvents lblCompatibility As System.Windows.Forms.Label
    Friend WithEvents ctrlProgress As ctrlProgressCircular
    Friend WithEvents err As System.Windows.Forms.ErrorProvider
    Friend WithEvents btnDB As System.Windows.Forms.Button
    Friend WithEvents cmbDB As System.Windows.Forms.ComboBox
    Friend WithEvents groupOrbitalArc As System.Windows.Forms.GroupBox
    Friend WithEvents lblOrbArcSeparator As System.Windows.Forms.Label
    Friend WithEvents txtOrbArcStop As System.Windows.Forms.TextBox
    Friend WithEvents txtOrbArcStart As System.Windows.Forms.TextBox
    Friend WithEvents groupFrequencies As System.Windows.Forms.GroupBox
    Friend WithEvents btnFreqEdit As System.Windows.Forms.Button
    Friend WithEvents cmbFreq As System.Windows.Forms.ComboBox
    Friend WithEvents chkArc As System.Windows.Forms.CheckBox
    Friend WithEvents chkNGSO As System.Windows.Forms.CheckBox
    Friend WithEvents chkGSO As System.Windows.Forms.CheckBox
End Class
