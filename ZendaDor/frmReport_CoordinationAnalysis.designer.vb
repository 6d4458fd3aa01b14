<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReport_CoordinationAnalysis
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmReport_CoordinationAnalysis))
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
        Me.groupFrequencies = New System.Windows.Forms.GroupBox()
        Me.btnImportFreq = New System.Windows.Forms.Button()
        Me.btnFreqEdit = New System.Windows.Forms.Button()
        Me.cmbFreq = New System.Windows.Forms.ComboBox()
        Me.groupSatelliteName = New System.Windows.Forms.GroupBox()
        Me.btnSearchName = New System.Windows.Forms.Button()
        Me.cmbNetworkName = New System.Windows.Forms.ComboBox()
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
        Me.groupFrequencies.SuspendLayout()
        Me.groupSatelliteName.SuspendLayout()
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
        Me.pnlTop.Size = New System.Drawing.Size(464, 86)
        Me.pnlTop.TabIndex = 36
        '
        'lblTitleText
        '
        Me.lblTitleText.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTitleText.Location = New System.Drawing.Point(69, 31)
        Me.lblTitleText.Name = "lblTitleText"
        Me.lblTitleText.Size = New System.Drawing.Size(383, 46)
        Me.lblTitleText.TabIndex = 2
        Me.lblTitleText.Text = resources.GetString("lblTitleText.Text")
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitle.Location = New System.Drawing.Point(50, 12)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(171, 13)
        Me.lblTitle.TabIndex = 1
        Me.lblTitle.Text = "Coordination Analysis Report"
        '
        'pic
        '
        Me.pic.Image = My.Resources.Resources.report_large
        Me.pic.Location = New System.Drawing.Point(12, 12)
        Me.pic.Name = "pic"
        Me.pic.Size = New System.Drawing.Size(32, 32)
        Me.pic.TabIndex = 0
        Me.pic.TabStop = False
        '
        'splitCompatibility
        '
        Me.splitCompatibility.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitCompatibility.Location = New System.Drawing.Point(0, 86)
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
        Me.splitCompatibility.Panel2.Controls.Add(Me.groupFrequencies)
        Me.splitCompatibility.Panel2.Controls.Add(Me.groupSatelliteName)
        Me.splitCompatibility.Panel2.Controls.Add(Me.pnlBottom)
        Me.splitCompatibility.Panel2.Controls.Add(Me.groupDatabase)
        Me.splitCompatibility.Size = New System.Drawing.Size(464, 244)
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
        'groupFrequencies
        '
        Me.groupFrequencies.BackColor = System.Drawing.SystemColors.Window
        Me.groupFrequencies.Controls.Add(Me.btnImportFreq)
        Me.groupFrequencies.Controls.Add(Me.btnFreqEdit)
        Me.groupFrequencies.Controls.Add(Me.cmbFreq)
        Me.groupFrequencies.Dock = System.Windows.Forms.DockStyle.Fill
        Me.groupFrequencies.Location = New System.Drawing.Point(0, 125)
        Me.groupFrequencies.Name = "groupFrequencies"
        Me.groupFrequencies.Size = New System.Drawing.Size(464, 62)
        Me.groupFrequencies.TabIndex = 40
        Me.groupFrequencies.TabStop = False
        Me.groupFrequencies.Text = "Frequency Template"
        '
        'btnImportFreq
        '
        Me.btnImportFreq.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnImportFreq.Image = My.Resources.Resources.freq_transponderset_import
        Me.btnImportFreq.Location = New System.Drawing.Point(410, 20)
        Me.btnImportFreq.Name = "btnImportFreq"
        Me.btnImportFreq.Size = New System.Drawing.Size(21, 21)
        Me.btnImportFreq.TabIndex = 5
        Me.btnImportFreq.UseVisualStyleBackColor = True
        '
        'btnFreqEdit
        '
        Me.btnFreqEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFreqEdit.Image = My.Resources.Resources.edit2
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
        Me.cmbFreq.Size = New System.Drawing.Size(372, 21)
        Me.cmbFreq.TabIndex = 2
        '
        'groupSatelliteName
        '
        Me.groupSatelliteName.BackColor = System.Drawing.SystemColors.Window
        Me.groupSatelliteName.Controls.Add(Me.btnSearchName)
        Me.groupSatelliteName.Controls.Add(Me.cmbNetworkName)
        Me.groupSatelliteName.Dock = System.Windows.Forms.DockStyle.Top
        Me.groupSatelliteName.Location = New System.Drawing.Point(0, 59)
        Me.groupSatelliteName.Name = "groupSatelliteName"
        Me.groupSatelliteName.Size = New System.Drawing.Size(464, 66)
        Me.groupSatelliteName.TabIndex = 39
        Me.groupSatelliteName.TabStop = False
        Me.groupSatelliteName.Text = "Satellite Network Name"
        '
        'btnSearchName
        '
        Me.btnSearchName.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSearchName.Image = My.Resources.Resources.search_small
        Me.btnSearchName.Location = New System.Drawing.Point(437, 20)
        Me.btnSearchName.Name = "btnSearchName"
        Me.btnSearchName.Size = New System.Drawing.Size(21, 21)
        Me.btnSearchName.TabIndex = 4
        Me.btnSearchName.UseVisualStyleBackColor = True
        '
        'cmbNetworkName
        '
        Me.cmbNetworkName.FormattingEnabled = True
        Me.cmbNetworkName.Location = New System.Drawing.Point(9, 20)
        Me.cmbNetworkName.Name = "cmbNetworkName"
        Me.cmbNetworkName.Size = New System.Drawing.Size(399, 21)
        Me.cmbNetworkName.TabIndex = 0
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.btnCancel)
        Me.pnlBottom.Controls.Add(Me.btnOK)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 187)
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
        Me.btnCancel.TabIndex = 8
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
        Me.btnOK.TabIndex = 9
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
        Me.btnDB.Image = My.Resources.Resources.edit2
        Me.btnDB.Location = New System.Drawing.Point(437, 19)
        Me.btnDB.Name = "btnDB"
        Me.btnDB.Size = New System.Drawing.Size(21, 21)
        Me.btnDB.TabIndex = 1
        Me.btnDB.UseVisualStyleBackColor = True
        '
        'cmbDB
        '
        Me.cmbDB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDB.FormattingEnabled = True
        Me.cmbDB.Location = New System.Drawing.Point(9, 19)
        Me.cmbDB.Name = "cmbDB"
        Me.cmbDB.Size = New System.Drawing.Size(399, 21)
        Me.cmbDB.TabIndex = 0
        '
        'err
        '
        Me.err.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink
        Me.err.ContainerControl = Me
        '
        'frmReport_CoordinationAnalysis
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(464, 330)
        Me.Controls.Add(Me.splitCompatibility)
        Me.Controls.Add(Me.pnlTop)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmReport_CoordinationAnalysis"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Coordination Analysis Report"
        Me.pnlTop.ResumeLayout(False)
        Me.pnlTop.PerformLayout()
        CType(Me.pic, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitCompatibility.Panel1.ResumeLayout(False)
        Me.splitCompatibility.Panel2.ResumeLayout(False)
        CType(Me.splitCompatibility, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitCompatibility.ResumeLayout(False)
        Me.tableCompatibility.ResumeLayout(False)
        Me.pnlCompatibilityTop.ResumeLayout(False)
        Me.groupFrequencies.ResumeLayout(False)
        Me.groupSatelliteName.ResumeLayout(False)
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
    Friend WithEvents ctrlProgress As ZendaDor.ctrlProgressCircular
    Friend WithEvents err As System.Windows.Forms.ErrorProvider
    Friend WithEvents btnDB As System.Windows.Forms.Button
    Friend WithEvents cmbDB As System.Windows.Forms.ComboBox
    Friend WithEvents groupSatelliteName As System.Windows.Forms.GroupBox
    Friend WithEvents groupFrequencies As System.Windows.Forms.GroupBox
    Friend WithEvents btnFreqEdit As System.Windows.Forms.Button
    Friend WithEvents cmbFreq As System.Windows.Forms.ComboBox
    Friend WithEvents cmbNetworkName As System.Windows.Forms.ComboBox
    Friend WithEvents btnSearchName As System.Windows.Forms.Button
    Friend WithEvents btnImportFreq As System.Windows.Forms.Button
End Class
