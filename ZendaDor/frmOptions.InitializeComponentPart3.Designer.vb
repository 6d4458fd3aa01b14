Partial Class frmOptions
    Inherits frmDock
    Implements frmDockInterface

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart3()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOptions))
        Me.toolReportAdd.Size = New System.Drawing.Size(34, 28)
        Me.toolReportAdd.Text = "Add"
        Me.toolReportEdit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolReportEdit.Enabled = False
        Me.toolReportEdit.Image = Global.ZendaDor.My.Resources.Resources.edit2
        Me.toolReportEdit.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolReportEdit.Name = "toolReportEdit"
        Me.toolReportEdit.Size = New System.Drawing.Size(34, 28)
        Me.toolReportEdit.Text = "Edit"
        Me.toolReportSep.Name = "toolReportSep"
        Me.toolReportSep.Size = New System.Drawing.Size(6, 33)
        Me.toolReportRemove.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolReportRemove.Enabled = False
        Me.toolReportRemove.Image = Global.ZendaDor.My.Resources.Resources.delete5
        Me.toolReportRemove.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolReportRemove.Name = "toolReportRemove"
        Me.toolReportRemove.Size = New System.Drawing.Size(34, 28)
        Me.toolReportRemove.Text = "Remove"
        Me.toolReportSep2.Name = "toolReportSep2"
        Me.toolReportSep2.Size = New System.Drawing.Size(6, 33)
        Me.toolReportImport.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolReportImport.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuReportImportDefault, Me.mnuReportImportText})
        Me.toolReportImport.Image = Global.ZendaDor.My.Resources.Resources.report_import
        Me.toolReportImport.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolReportImport.Name = "toolReportImport"
        Me.toolReportImport.Size = New System.Drawing.Size(42, 28)
        Me.toolReportImport.Text = "ToolStripDropDownButton1"
        Me.mnuReportImportDefault.Name = "mnuReportImportDefault"
        Me.mnuReportImportDefault.Size = New System.Drawing.Size(222, 34)
        Me.mnuReportImportDefault.Text = "From Default"
        Me.mnuReportImportText.Name = "mnuReportImportText"
        Me.mnuReportImportText.Size = New System.Drawing.Size(222, 34)
        Me.mnuReportImportText.Text = "From Text File"
        Me.pnlReportTop.BackColor = System.Drawing.SystemColors.Window
        Me.pnlReportTop.Controls.Add(Me.lblReportText)
        Me.pnlReportTop.Controls.Add(Me.lblReportTitle)
        Me.pnlReportTop.Controls.Add(Me.picReport)
        Me.pnlReportTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlReportTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlReportTop.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlReportTop.Name = "pnlReportTop"
        Me.pnlReportTop.Size = New System.Drawing.Size(878, 129)
        Me.pnlReportTop.TabIndex = 5
        '
        'lblReportText
        '
        Me.lblReportText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lblReportText.Location = New System.Drawing.Point(104, 46)
        Me.lblReportText.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblReportText.Name = "lblReportText"
        Me.lblReportText.Size = New System.Drawing.Size(756, 69)
        Me.lblReportText.TabIndex = 2
        Me.lblReportText.Text = "Here you can define custom values to be output in any report generated using Sat-" & _
    "Coord."
        '
        'lblReportTitle
        '
        Me.lblReportTitle.AutoSize = True
        Me.lblReportTitle.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReportTitle.Location = New System.Drawing.Point(75, 18)
        Me.lblReportTitle.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblReportTitle.Name = "lblReportTitle"
        Me.lblReportTitle.Size = New System.Drawing.Size(113, 21)
        Me.lblReportTitle.TabIndex = 1
        Me.lblReportTitle.Text = "Report Data"
        '
        'picReport
        '
        Me.picReport.Image = Global.ZendaDor.My.Resources.Resources.report_large
        Me.picReport.Location = New System.Drawing.Point(18, 18)
        Me.picReport.Margin = New System.Windows.Forms.Padding(4)
        Me.picReport.Name = "picReport"
        Me.picReport.Size = New System.Drawing.Size(48, 48)
        Me.picReport.TabIndex = 0
        Me.picReport.TabStop = False
        '
        'pnlIFICProc
        '
        Me.pnlIFICProc.BackColor = System.Drawing.SystemColors.Window
        Me.pnlIFICProc.Controls.Add(Me.groupIFIC)
        Me.pnlIFICProc.Controls.Add(Me.pnlIFICProcTop2)
        Me.pnlIFICProc.Controls.Add(Me.pnlIFICProcTop)
        Me.pnlIFICProc.Location = New System.Drawing.Point(1500, 1500)
        Me.pnlIFICProc.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlIFICProc.Name = "pnlIFICProc"
        Me.pnlIFICProc.Size = New System.Drawing.Size(1264, 844)
        Me.pnlIFICProc.TabIndex = 62
        '
        'groupIFIC
        '
        Me.groupIFIC.Controls.Add(Me.cIFICOptions)
        Me.groupIFIC.Dock = System.Windows.Forms.DockStyle.Fill
        Me.groupIFIC.Location = New System.Drawing.Point(0, 179)
        Me.groupIFIC.Margin = New System.Windows.Forms.Padding(4)
        Me.groupIFIC.Name = "groupIFIC"
        Me.groupIFIC.Padding = New System.Windows.Forms.Padding(4)
        Me.groupIFIC.Size = New System.Drawing.Size(1264, 665)
        Me.groupIFIC.TabIndex = 65
        Me.groupIFIC.TabStop = False
        Me.groupIFIC.Text = "IFIC Processing Default Options"
        '
        'cIFICOptions
        '
        Me.cIFICOptions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cIFICOptions.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cIFICOptions.Location = New System.Drawing.Point(4, 24)
        Me.cIFICOptions.Margin = New System.Windows.Forms.Padding(4)
        Me.cIFICOptions.Name = "cIFICOptions"
        Me.cIFICOptions.Size = New System.Drawing.Size(1256, 637)
        Me.cIFICOptions.TabIndex = 66
        '
        'pnlIFICProcTop2
        '
        Me.pnlIFICProcTop2.Controls.Add(Me.chkIFICProcAutoStart)
        Me.pnlIFICProcTop2.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlIFICProcTop2.Location = New System.Drawing.Point(0, 129)
        Me.pnlIFICProcTop2.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlIFICProcTop2.Name = "pnlIFICProcTop2"
        Me.pnlIFICProcTop2.Size = New System.Drawing.Size(1264, 50)
        Me.pnlIFICProcTop2.TabIndex = 63
        '
        'chkIFICProcAutoStart
        '
        Me.chkIFICProcAutoStart.AutoSize = True
        Me.chkIFICProcAutoStart.Location = New System.Drawing.Point(18, 9)
        Me.chkIFICProcAutoStart.Margin = New System.Windows.Forms.Padding(4)
        Me.chkIFICProcAutoStart.Name = "chkIFICProcAutoStart"
        Me.chkIFICProcAutoStart.Size = New System.Drawing.Size(373, 25)
        Me.chkIFICProcAutoStart.TabIndex = 64
        Me.chkIFICProcAutoStart.Text = "Automatically start processing IFIC on launch"
        Me.chkIFICProcAutoStart.UseVisualStyleBackColor = True
        '
        'pnlIFICProcTop
        '
        Me.pnlIFICProcTop.BackColor = System.Drawing.SystemColors.Window
        Me.pnlIFICProcTop.Controls.Add(Me.lblIFICProcText)
        Me.pnlIFICProcTop.Controls.Add(Me.lblIFICProcTitle)
        Me.pnlIFICProcTop.Controls.Add(Me.picIFICProc)
        Me.pnlIFICProcTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlIFICProcTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlIFICProcTop.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlIFICProcTop.Name = "pnlIFICProcTop"
        Me.pnlIFICProcTop.Size = New System.Drawing.Size(1264, 129)
        Me.pnlIFICProcTop.TabIndex = 7
        '
        'lblIFICProcText
        '
        Me.lblIFICProcText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lblIFICProcText.Location = New System.Drawing.Point(104, 46)
        Me.lblIFICProcText.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblIFICProcText.Name = "lblIFICProcText"
        Me.lblIFICProcText.Size = New System.Drawing.Size(1143, 69)
        Me.lblIFICProcText.TabIndex = 2
        Me.lblIFICProcText.Text = "Here you can set the default options associated with IFIC Processing"
        '
        'lblIFICProcTitle
        '
        Me.lblIFICProcTitle.AutoSize = True
        Me.lblIFICProcTitle.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIFICProcTitle.Location = New System.Drawing.Point(75, 18)
        Me.lblIFICProcTitle.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblIFICProcTitle.Name = "lblIFICProcTitle"
        Me.lblIFICProcTitle.Size = New System.Drawing.Size(217, 21)
        Me.lblIFICProcTitle.TabIndex = 1
        Me.lblIFICProcTitle.Text = "IFIC Processing Options"
        '
        'picIFICProc
        '
        Me.picIFICProc.Image = Global.ZendaDor.My.Resources.Resources.ific_large
        Me.picIFICProc.Location = New System.Drawing.Point(18, 18)
        Me.picIFICProc.Margin = New System.Windows.Forms.Padding(4)
        Me.picIFICProc.Name = "picIFICProc"
        Me.picIFICProc.Size = New System.Drawing.Size(48, 48)
        Me.picIFICProc.TabIndex = 0
        Me.picIFICProc.TabStop = False
        '
        'pnlBrowse
        '
        Me.pnlBrowse.BackColor = System.Drawing.SystemColors.Window
        Me.pnlBrowse.Controls.Add(Me.groupBrowseSatellite)
        Me.pnlBrowse.Controls.Add(Me.groupBrowseSNL)
        Me.pnlBrowse.Controls.Add(Me.groupBrowseDBLocation)
        Me.pnlBrowse.Controls.Add(Me.pnlBrowseTop)
        Me.pnlBrowse.Location = New System.Drawing.Point(-15000, -15000)
        Me.pnlBrowse.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlBrowse.Name = "pnlBrowse"
        Me.pnlBrowse.Size = New System.Drawing.Size(1320, 1029)
        Me.pnlBrowse.TabIndex = 15
        '
        'groupBrowseSatellite
        '
        Me.groupBrowseSatellite.Controls.Add(Me.progSpaceTrack)
        Me.groupBrowseSatellite.Controls.Add(Me.progUCS)
        Me.groupBrowseSatellite.Controls.Add(Me.btnSpaceTrackSupport)
        Me.groupBrowseSatellite.Controls.Add(Me.lblSpaceTrackFinished)
        Me.groupBrowseSatellite.Controls.Add(Me.btnUCSSupport)
        Me.groupBrowseSatellite.Controls.Add(Me.rtSpaceTrackText)
        Me.groupBrowseSatellite.Controls.Add(Me.lblUCSFinished)
        Me.groupBrowseSatellite.Controls.Add(Me.btnSpaceTrackImport)
        Me.groupBrowseSatellite.Controls.Add(Me.btnUCSImport)
        Me.groupBrowseSatellite.Controls.Add(Me.lblSpaceTrackProgress)
        Me.groupBrowseSatellite.Controls.Add(Me.btnUpdateSpaceTrack)
        Me.groupBrowseSatellite.Controls.Add(Me.txtBrowseSpaceTrackPassword)
        Me.groupBrowseSatellite.Controls.Add(Me.lblBrowseSpaceTrackPassword)
        Me.groupBrowseSatellite.Controls.Add(Me.txtBrowseSpaceTrackUsername)
        Me.groupBrowseSatellite.Controls.Add(Me.lblBrowseSpaceTrackUserName)
        Me.groupBrowseSatellite.Controls.Add(Me.btnSpaceTrack)
        Me.groupBrowseSatellite.Controls.Add(Me.btnUCS)
        Me.groupBrowseSatellite.Controls.Add(Me.lblUCSProgress)
        Me.groupBrowseSatellite.Controls.Add(Me.btnUpdateUCS)
        Me.groupBrowseSatellite.Dock = System.Windows.Forms.DockStyle.Fill
        Me.groupBrowseSatellite.Location = New System.Drawing.Point(0, 683)
        Me.groupBrowseSatellite.Margin = New System.Windows.Forms.Padding(4)
        Me.groupBrowseSatellite.Name = "groupBrowseSatellite"
        Me.groupBrowseSatellite.Padding = New System.Windows.Forms.Padding(4)
        Me.groupBrowseSatellite.Size = New System.Drawing.Size(1320, 346)
        Me.groupBrowseSatellite.TabIndex = 27
        Me.groupBrowseSatellite.TabStop = False
        Me.groupBrowseSatellite.Text = "Real World Satellite Information"
        '
        'progSpaceTrack
        '
        Me.progSpaceTrack.AngleStart = 270.0R
        Me.progSpaceTrack.BackColor = System.Drawing.Color.Transparent
        Me.progSpaceTrack.Interval = 60
        Me.progSpaceTrack.Location = New System.Drawing.Point(344, 120)
        Me.progSpaceTrack.Margin = New System.Windows.Forms.Padding(4)
        Me.progSpaceTrack.MinimumSize = New System.Drawing.Size(42, 42)
        Me.progSpaceTrack.Name = "progSpaceTrack"
        Me.progSpaceTrack.Rotation = ZendaDor.ctrlProgressCircularMarquee.Direction.Clockwise
        Me.progSpaceTrack.Size = New System.Drawing.Size(44, 44)
        Me.progSpaceTrack.TabIndex = 101
        Me.progSpaceTrack.TickColor = System.Drawing.Color.Red
        Me.progSpaceTrack.Visible = False
        '
        'progUCS
        '
        Me.progUCS.AngleStart = 270.0R
        Me.progUCS.BackColor = System.Drawing.Color.Transparent
        Me.progUCS.Interval = 60
        Me.progUCS.Location = New System.Drawing.Point(344, 27)
        Me.progUCS.Margin = New System.Windows.Forms.Padding(4)
        Me.progUCS.MinimumSize = New System.Drawing.Size(42, 42)
        Me.progUCS.Name = "progUCS"
        Me.progUCS.Rotation = ZendaDor.ctrlProgressCircularMarquee.Direction.Clockwise
        Me.progUCS.Size = New System.Drawing.Size(44, 44)
        Me.progUCS.TabIndex = 99
        Me.progUCS.TickColor = System.Drawing.Color.Red
        Me.progUCS.Visible = False
        '
        'btnSpaceTrackSupport
        '
        Me.btnSpaceTrackSupport.Image = Global.ZendaDor.My.Resources.Resources.support
        Me.btnSpaceTrackSupport.Location = New System.Drawing.Point(348, 124)
        Me.btnSpaceTrackSupport.Margin = New System.Windows.Forms.Padding(4)
        Me.btnSpaceTrackSupport.Name = "btnSpaceTrackSupport"
        Me.btnSpaceTrackSupport.Size = New System.Drawing.Size(34, 34)
        Me.btnSpaceTrackSupport.TabIndex = 100
        Me.btnSpaceTrackSupport.UseVisualStyleBackColor = True
        Me.btnSpaceTrackSupport.Visible = False
        '
        'lblSpaceTrackFinished
        '
        Me.lblSpaceTrackFinished.AutoSize = True
        Me.lblSpaceTrackFinished.Location = New System.Drawing.Point(392, 132)
        Me.lblSpaceTrackFinished.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSpaceTrackFinished.Name = "lblSpaceTrackFinished"
        Me.lblSpaceTrackFinished.Size = New System.Drawing.Size(216, 21)
        Me.lblSpaceTrackFinished.TabIndex = 99
        Me.lblSpaceTrackFinished.Text = "<space-track finished text>"
        Me.lblSpaceTrackFinished.Visible = False
        '
        'btnUCSSupport
        '
        Me.btnUCSSupport.Image = Global.ZendaDor.My.Resources.Resources.support
        Me.btnUCSSupport.Location = New System.Drawing.Point(348, 30)
        Me.btnUCSSupport.Margin = New System.Windows.Forms.Padding(4)
        Me.btnUCSSupport.Name = "btnUCSSupport"
        Me.btnUCSSupport.Size = New System.Drawing.Size(34, 34)
        Me.btnUCSSupport.TabIndex = 98
        Me.btnUCSSupport.UseVisualStyleBackColor = True
        Me.btnUCSSupport.Visible = False
        '
        'rtSpaceTrackText
        '
        Me.rtSpaceTrackText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.rtSpaceTrackText.BackColor = System.Drawing.SystemColors.Window
        Me.rtSpaceTrackText.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtSpaceTrackText.Location = New System.Drawing.Point(4, 168)
        Me.rtSpaceTrackText.Margin = New System.Windows.Forms.Padding(4)
        Me.rtSpaceTrackText.Name = "rtSpaceTrackText"
        Me.rtSpaceTrackText.ReadOnly = True
        Me.rtSpaceTrackText.Size = New System.Drawing.Size(1296, 170)
        Me.rtSpaceTrackText.TabIndex = 93
        Me.rtSpaceTrackText.Text = resources.GetString("rtSpaceTrackText.Text")
        '
        'lblUCSFinished
        '
        Me.lblUCSFinished.AutoSize = True
        Me.lblUCSFinished.Location = New System.Drawing.Point(392, 38)
        Me.lblUCSFinished.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblUCSFinished.Name = "lblUCSFinished"
        Me.lblUCSFinished.Size = New System.Drawing.Size(155, 21)
        Me.lblUCSFinished.TabIndex = 97
        Me.lblUCSFinished.Text = "<ucs finished text>"
        Me.lblUCSFinished.Visible = False
        '
        'btnSpaceTrackImport
        '
        Me.btnSpaceTrackImport.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSpaceTrackImport.Image = Global.ZendaDor.My.Resources.Resources.database_import
        Me.btnSpaceTrackImport.Location = New System.Drawing.Point(1236, 124)
        Me.btnSpaceTrackImport.Margin = New System.Windows.Forms.Padding(4)
        Me.btnSpaceTrackImport.Name = "btnSpaceTrackImport"
        Me.btnSpaceTrackImport.Size = New System.Drawing.Size(34, 34)
        Me.btnSpaceTrackImport.TabIndex = 91
        Me.btnSpaceTrackImport.UseVisualStyleBackColor = True
        '
        'btnUCSImport
        '
        Me.btnUCSImport.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnUCSImport.Image = Global.ZendaDor.My.Resources.Resources.database_import
        Me.btnUCSImport.Location = New System.Drawing.Point(1236, 30)
        Me.btnUCSImport.Margin = New System.Windows.Forms.Padding(4)
        Me.btnUCSImport.Name = "btnUCSImport"
        Me.btnUCSImport.Size = New System.Drawing.Size(34, 34)
        Me.btnUCSImport.TabIndex = 90
        Me.btnUCSImport.UseVisualStyleBackColor = True
        '
        'lblSpaceTrackProgress
        '
        Me.lblSpaceTrackProgress.AutoSize = True
        Me.lblSpaceTrackProgress.Location = New System.Drawing.Point(392, 132)
        Me.lblSpaceTrackProgress.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSpaceTrackProgress.Name = "lblSpaceTrackProgress"
        Me.lblSpaceTrackProgress.Size = New System.Drawing.Size(217, 21)
        Me.lblSpaceTrackProgress.TabIndex = 88
        Me.lblSpaceTrackProgress.Text = "<spacetrack progress text>"
        Me.lblSpaceTrackProgress.Visible = False
        '
        'btnUpdateSpaceTrack
        '
        Me.btnUpdateSpaceTrack.Image = Global.ZendaDor.My.Resources.Resources.database_st
        Me.btnUpdateSpaceTrack.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnUpdateSpaceTrack.Location = New System.Drawing.Point(12, 124)
        Me.btnUpdateSpaceTrack.Margin = New System.Windows.Forms.Padding(4)
        Me.btnUpdateSpaceTrack.Name = "btnUpdateSpaceTrack"
        Me.btnUpdateSpaceTrack.Size = New System.Drawing.Size(300, 34)
        Me.btnUpdateSpaceTrack.TabIndex = 86
        Me.btnUpdateSpaceTrack.Text = "Update Space-Track Database"
        Me.btnUpdateSpaceTrack.UseVisualStyleBackColor = True
        '
        'txtBrowseSpaceTrackPassword
        '
        Me.txtBrowseSpaceTrackPassword.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBrowseSpaceTrackPassword.Location = New System.Drawing.Point(717, 84)
        Me.txtBrowseSpaceTrackPassword.Margin = New System.Windows.Forms.Padding(4)
        Me.txtBrowseSpaceTrackPassword.Name = "txtBrowseSpaceTrackPassword"
        Me.txtBrowseSpaceTrackPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtBrowseSpaceTrackPassword.Size = New System.Drawing.Size(475, 27)
        Me.txtBrowseSpaceTrackPassword.TabIndex = 85
        '
        'lblBrowseSpaceTrackPassword
        '
        Me.lblBrowseSpaceTrackPassword.AutoSize = True
        Me.lblBrowseSpaceTrackPassword.Location = New System.Drawing.Point(530, 90)
        Me.lblBrowseSpaceTrackPassword.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblBrowseSpaceTrackPassword.Name = "lblBrowseSpaceTrackPassword"
        Me.lblBrowseSpaceTrackPassword.Size = New System.Drawing.Size(183, 21)
        Me.lblBrowseSpaceTrackPassword.TabIndex = 85
        Me.lblBrowseSpaceTrackPassword.Text = "Space-Track Password:"
        '
        'txtBrowseSpaceTrackUsername
        '
        Me.txtBrowseSpaceTrackUsername.Location = New System.Drawing.Point(220, 84)
        Me.txtBrowseSpaceTrackUsername.Margin = New System.Windows.Forms.Padding(4)
        Me.txtBrowseSpaceTrackUsername.Name = "txtBrowseSpaceTrackUsername"
        Me.txtBrowseSpaceTrackUsername.Size = New System.Drawing.Size(298, 27)
        Me.txtBrowseSpaceTrackUsername.TabIndex = 84
        Me.txtBrowseSpaceTrackUsername.TabStop = False
        '
        'lblBrowseSpaceTrackUserName
        '
        Me.lblBrowseSpaceTrackUserName.AutoSize = True
        Me.lblBrowseSpaceTrackUserName.Location = New System.Drawing.Point(14, 90)
        Me.lblBrowseSpaceTrackUserName.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblBrowseSpaceTrackUserName.Name = "lblBrowseSpaceTrackUserName"
        Me.lblBrowseSpaceTrackUserName.Size = New System.Drawing.Size(187, 21)
        Me.lblBrowseSpaceTrackUserName.TabIndex = 83
        Me.lblBrowseSpaceTrackUserName.Text = "Space-Track Username:"
        '
        'btnSpaceTrack
        '
        Me.btnSpaceTrack.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSpaceTrack.Image = Global.ZendaDor.My.Resources.Resources.info
        Me.btnSpaceTrack.Location = New System.Drawing.Point(1274, 124)
        Me.btnSpaceTrack.Margin = New System.Windows.Forms.Padding(4)
        Me.btnSpaceTrack.Name = "btnSpaceTrack"
        Me.btnSpaceTrack.Size = New System.Drawing.Size(34, 34)
        Me.btnSpaceTrack.TabIndex = 82
        Me.btnSpaceTrack.UseVisualStyleBackColor = True
        '
        'btnUCS
        '
        Me.btnUCS.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnUCS.Image = Global.ZendaDor.My.Resources.Resources.info
        Me.btnUCS.Location = New System.Drawing.Point(1276, 30)
        Me.btnUCS.Margin = New System.Windows.Forms.Padding(4)
        Me.btnUCS.Name = "btnUCS"
        Me.btnUCS.Size = New System.Drawing.Size(34, 34)
        Me.btnUCS.TabIndex = 29
        Me.btnUCS.UseVisualStyleBackColor = True
        '
        'lblUCSProgress
        '
        Me.lblUCSProgress.AutoSize = True
        Me.lblUCSProgress.Location = New System.Drawing.Point(392, 36)
        Me.lblUCSProgress.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblUCSProgress.Name = "lblUCSProgress"
        Me.lblUCSProgress.Size = New System.Drawing.Size(162, 21)
        Me.lblUCSProgress.TabIndex = 72
        Me.lblUCSProgress.Text = "<ucs progress text>"
        Me.lblUCSProgress.Visible = False
        '
        'btnUpdateUCS
        '
        Me.btnUpdateUCS.Image = Global.ZendaDor.My.Resources.Resources.database_ucs
        Me.btnUpdateUCS.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnUpdateUCS.Location = New System.Drawing.Point(12, 30)
        Me.btnUpdateUCS.Margin = New System.Windows.Forms.Padding(4)
        Me.btnUpdateUCS.Name = "btnUpdateUCS"
        Me.btnUpdateUCS.Size = New System.Drawing.Size(300, 34)
        Me.btnUpdateUCS.TabIndex = 28
        Me.btnUpdateUCS.Text = "Update UCS Satellite Database"
        Me.btnUpdateUCS.UseVisualStyleBackColor = True
        '
        'groupBrowseSNL
        '
        Me.groupBrowseSNL.Controls.Add(Me.btnITUSNLRes40)
        Me.groupBrowseSNL.Controls.Add(Me.progSNLRes40)
        Me.groupBrowseSNL.Controls.Add(Me.lblSNLRes40Finished)
        Me.groupBrowseSNL.Controls.Add(Me.btnSNLRes40Support)
        Me.groupBrowseSNL.Controls.Add(Me.lblSNLRes40Progress)
        Me.groupBrowseSNL.Controls.Add(Me.btnSNLRes40Import)
        Me.groupBrowseSNL.Controls.Add(Me.btnUpdateSNLRes40)
        Me.groupBrowseSNL.Controls.Add(Me.btnITUSNLSUS)
        Me.groupBrowseSNL.Controls.Add(Me.btnITUSNLBIU)
        Me.groupBrowseSNL.Controls.Add(Me.btnITUSNLC)
        Me.groupBrowseSNL.Controls.Add(Me.progSNLSUS)
        Me.groupBrowseSNL.Controls.Add(Me.lblSNLSUSFinished)
        Me.groupBrowseSNL.Controls.Add(Me.btnSNLSUSSupport)
        Me.groupBrowseSNL.Controls.Add(Me.lblSNLSUSProgress)
        Me.groupBrowseSNL.Controls.Add(Me.btnSNLSUSImport)
        Me.groupBrowseSNL.Controls.Add(Me.btnUpdateSNLSUS)
        Me.groupBrowseSNL.Controls.Add(Me.progSNLBIU)
        Me.groupBrowseSNL.Controls.Add(Me.lblSNLBIUFinished)
        Me.groupBrowseSNL.Controls.Add(Me.btnSNLBIUSupport)
        Me.groupBrowseSNL.Controls.Add(Me.btnSNLBIUImport)
        Me.groupBrowseSNL.Controls.Add(Me.lblSNLBIUProgress)
        Me.groupBrowseSNL.Controls.Add(Me.btnUpdateSNLBIU)
        Me.groupBrowseSNL.Controls.Add(Me.progSNLC)
        Me.groupBrowseSNL.Controls.Add(Me.progSNLB)
        Me.groupBrowseSNL.Controls.Add(Me.btnSNLBSupport)
        Me.groupBrowseSNL.Controls.Add(Me.lblSNLBFinished)
        Me.groupBrowseSNL.Controls.Add(Me.btnSNLCSupport)
        Me.groupBrowseSNL.Controls.Add(Me.lblSNLCFinished)
        Me.groupBrowseSNL.Controls.Add(Me.btnSNLCImport)
        Me.groupBrowseSNL.Controls.Add(Me.btnSNLBImport)
        Me.groupBrowseSNL.Controls.Add(Me.btnIFICCollection)
        Me.groupBrowseSNL.Controls.Add(Me.lblSNLCProgress)
        Me.groupBrowseSNL.Controls.Add(Me.txtSNLPartBLocation)
        Me.groupBrowseSNL.Controls.Add(Me.lblBrowseSNLPartBLocation)
        Me.groupBrowseSNL.Controls.Add(Me.lblSNLBProgress)
        Me.groupBrowseSNL.Controls.Add(Me.btnPartBBrowse)
        Me.groupBrowseSNL.Controls.Add(Me.lblBrowsePDFLocation)
        Me.groupBrowseSNL.Controls.Add(Me.btnUpdateSNLC)
        Me.groupBrowseSNL.Controls.Add(Me.txtPDFLocation)
        Me.groupBrowseSNL.Controls.Add(Me.btnUpdateSNLB)
        Me.groupBrowseSNL.Controls.Add(Me.btnPDFBrowse)
        Me.groupBrowseSNL.Controls.Add(Me.btnITUSNLB)
        Me.groupBrowseSNL.Dock = System.Windows.Forms.DockStyle.Top
        Me.groupBrowseSNL.Location = New System.Drawing.Point(0, 339)
        Me.groupBrowseSNL.Margin = New System.Windows.Forms.Padding(4)
        Me.groupBrowseSNL.Name = "groupBrowseSNL"
        Me.groupBrowseSNL.Padding = New System.Windows.Forms.Padding(4)
        Me.groupBrowseSNL.Size = New System.Drawing.Size(1320, 344)
        Me.groupBrowseSNL.TabIndex = 21
        Me.groupBrowseSNL.TabStop = False
        Me.groupBrowseSNL.Text = "SNL Databases"
        '
        'btnITUSNLRes40
        '
        Me.btnITUSNLRes40.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnITUSNLRes40.Image = Global.ZendaDor.My.Resources.Resources.info
        Me.btnITUSNLRes40.Location = New System.Drawing.Point(1280, 285)
        Me.btnITUSNLRes40.Margin = New System.Windows.Forms.Padding(4)
        Me.btnITUSNLRes40.Name = "btnITUSNLRes40"
        Me.btnITUSNLRes40.Size = New System.Drawing.Size(34, 34)
        Me.btnITUSNLRes40.TabIndex = 122
        Me.btnITUSNLRes40.UseVisualStyleBackColor = True
        '
        'progSNLRes40
        '
        Me.progSNLRes40.AngleStart = 270.0R
        Me.progSNLRes40.BackColor = System.Drawing.Color.Transparent
        Me.progSNLRes40.Interval = 60
        Me.progSNLRes40.Location = New System.Drawing.Point(346, 280)
        Me.progSNLRes40.Margin = New System.Windows.Forms.Padding(4)
        Me.progSNLRes40.MinimumSize = New System.Drawing.Size(42, 42)
        Me.progSNLRes40.Name = "progSNLRes40"
        Me.progSNLRes40.Rotation = ZendaDor.ctrlProgressCircularMarquee.Direction.Clockwise
        Me.progSNLRes40.Size = New System.Drawing.Size(44, 44)
        Me.progSNLRes40.TabIndex = 121
        Me.progSNLRes40.TickColor = System.Drawing.Color.Black
        Me.progSNLRes40.Visible = False
        '
        'lblSNLRes40Finished
        '
        Me.lblSNLRes40Finished.AutoSize = True
        Me.lblSNLRes40Finished.Location = New System.Drawing.Point(398, 292)
        Me.lblSNLRes40Finished.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSNLRes40Finished.Name = "lblSNLRes40Finished"
        Me.lblSNLRes40Finished.Size = New System.Drawing.Size(181, 21)
        Me.lblSNLRes40Finished.TabIndex = 120
        Me.lblSNLRes40Finished.Text = "<snl sus finished text>"
        Me.lblSNLRes40Finished.Visible = False
        '
        'btnSNLRes40Support
        '
        Me.btnSNLRes40Support.Image = Global.ZendaDor.My.Resources.Resources.support
        Me.btnSNLRes40Support.Location = New System.Drawing.Point(354, 285)
        Me.btnSNLRes40Support.Margin = New System.Windows.Forms.Padding(4)
        Me.btnSNLRes40Support.Name = "btnSNLRes40Support"
        Me.btnSNLRes40Support.Size = New System.Drawing.Size(34, 34)
        Me.btnSNLRes40Support.TabIndex = 119
        Me.btnSNLRes40Support.UseVisualStyleBackColor = True
        Me.btnSNLRes40Support.Visible = False
        '
        'lblSNLRes40Progress
        '
        Me.lblSNLRes40Progress.AutoSize = True
        Me.lblSNLRes40Progress.Location = New System.Drawing.Point(396, 292)
        Me.lblSNLRes40Progress.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSNLRes40Progress.Name = "lblSNLRes40Progress"
        Me.lblSNLRes40Progress.Size = New System.Drawing.Size(188, 21)
        Me.lblSNLRes40Progress.TabIndex = 118
        Me.lblSNLRes40Progress.Text = "<snl sus progress text>"
        Me.lblSNLRes40Progress.Visible = False
        '
        'btnSNLRes40Import
        '
        Me.btnSNLRes40Import.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSNLRes40Import.Image = Global.ZendaDor.My.Resources.Resources.database_import
        Me.btnSNLRes40Import.Location = New System.Drawing.Point(1236, 285)
        Me.btnSNLRes40Import.Margin = New System.Windows.Forms.Padding(4)
        Me.btnSNLRes40Import.Name = "btnSNLRes40Import"
        Me.btnSNLRes40Import.Size = New System.Drawing.Size(34, 34)
        Me.btnSNLRes40Import.TabIndex = 117
        Me.btnSNLRes40Import.UseVisualStyleBackColor = True
        '
        'btnUpdateSNLRes40
        '
        Me.btnUpdateSNLRes40.Image = Global.ZendaDor.My.Resources.Resources.database_snlres40
        Me.btnUpdateSNLRes40.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnUpdateSNLRes40.Location = New System.Drawing.Point(12, 285)
        Me.btnUpdateSNLRes40.Margin = New System.Windows.Forms.Padding(4)
        Me.btnUpdateSNLRes40.Name = "btnUpdateSNLRes40"
        Me.btnUpdateSNLRes40.Size = New System.Drawing.Size(300, 34)
        Me.btnUpdateSNLRes40.TabIndex = 116
        Me.btnUpdateSNLRes40.Text = "Update SNL Res.40 Database"
        Me.btnUpdateSNLRes40.UseVisualStyleBackColor = True
        '
        'btnITUSNLSUS
        '
        Me.btnITUSNLSUS.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnITUSNLSUS.Image = Global.ZendaDor.My.Resources.Resources.info
        Me.btnITUSNLSUS.Location = New System.Drawing.Point(1280, 242)
        Me.btnITUSNLSUS.Margin = New System.Windows.Forms.Padding(4)
        Me.btnITUSNLSUS.Name = "btnITUSNLSUS"
        Me.btnITUSNLSUS.Size = New System.Drawing.Size(34, 34)
        Me.btnITUSNLSUS.TabIndex = 115
        Me.btnITUSNLSUS.UseVisualStyleBackColor = True
        '
        'btnITUSNLBIU
        '
        Me.btnITUSNLBIU.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnITUSNLBIU.Image = Global.ZendaDor.My.Resources.Resources.info
        Me.btnITUSNLBIU.Location = New System.Drawing.Point(1280, 198)
        Me.btnITUSNLBIU.Margin = New System.Windows.Forms.Padding(4)
        Me.btnITUSNLBIU.Name = "btnITUSNLBIU"
        Me.btnITUSNLBIU.Size = New System.Drawing.Size(34, 34)
        Me.btnITUSNLBIU.TabIndex = 114
        Me.btnITUSNLBIU.UseVisualStyleBackColor = True
        '
        'btnITUSNLC
        '
        Me.btnITUSNLC.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnITUSNLC.Image = Global.ZendaDor.My.Resources.Resources.info
        Me.btnITUSNLC.Location = New System.Drawing.Point(1280, 154)
        Me.btnITUSNLC.Margin = New System.Windows.Forms.Padding(4)
        Me.btnITUSNLC.Name = "btnITUSNLC"
        Me.btnITUSNLC.Size = New System.Drawing.Size(34, 34)
        Me.btnITUSNLC.TabIndex = 113
        Me.btnITUSNLC.UseVisualStyleBackColor = True
        '
        'progSNLSUS
        '
        Me.progSNLSUS.AngleStart = 270.0R
        Me.progSNLSUS.BackColor = System.Drawing.Color.Transparent
        Me.progSNLSUS.Interval = 60
        Me.progSNLSUS.Location = New System.Drawing.Point(346, 237)
        Me.progSNLSUS.Margin = New System.Windows.Forms.Padding(4)
        Me.progSNLSUS.MinimumSize = New System.Drawing.Size(42, 42)
        Me.progSNLSUS.Name = "progSNLSUS"
        Me.progSNLSUS.Rotation = ZendaDor.ctrlProgressCircularMarquee.Direction.Clockwise
        Me.progSNLSUS.Size = New System.Drawing.Size(44, 44)
        Me.progSNLSUS.TabIndex = 112
        Me.progSNLSUS.TickColor = System.Drawing.Color.Black
        Me.progSNLSUS.Visible = False
        '
        'lblSNLSUSFinished
        '
        Me.lblSNLSUSFinished.AutoSize = True
        Me.lblSNLSUSFinished.Location = New System.Drawing.Point(398, 249)
        Me.lblSNLSUSFinished.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSNLSUSFinished.Name = "lblSNLSUSFinished"
        Me.lblSNLSUSFinished.Size = New System.Drawing.Size(181, 21)
        Me.lblSNLSUSFinished.TabIndex = 111
        Me.lblSNLSUSFinished.Text = "<snl sus finished text>"
        Me.lblSNLSUSFinished.Visible = False
        '
        'btnSNLSUSSupport
        '
        Me.btnSNLSUSSupport.Image = Global.ZendaDor.My.Resources.Resources.support
        Me.btnSNLSUSSupport.Location = New System.Drawing.Point(354, 242)
        Me.btnSNLSUSSupport.Margin = New System.Windows.Forms.Padding(4)
        Me.btnSNLSUSSupport.Name = "btnSNLSUSSupport"
        Me.btnSNLSUSSupport.Size = New System.Drawing.Size(34, 34)
        Me.btnSNLSUSSupport.TabIndex = 110
        Me.btnSNLSUSSupport.UseVisualStyleBackColor = True
        Me.btnSNLSUSSupport.Visible = False
        '
        'lblSNLSUSProgress
        '
        Me.lblSNLSUSProgress.AutoSize = True
        Me.lblSNLSUSProgress.Location = New System.Drawing.Point(396, 249)
        Me.lblSNLSUSProgress.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSNLSUSProgress.Name = "lblSNLSUSProgress"
        Me.lblSNLSUSProgress.Size = New System.Drawing.Size(188, 21)
        Me.lblSNLSUSProgress.TabIndex = 109
        Me.lblSNLSUSProgress.Text = "<snl sus progress text>"
        Me.lblSNLSUSProgress.Visible = False
        '
        'btnSNLSUSImport
        '
        Me.btnSNLSUSImport.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSNLSUSImport.Image = Global.ZendaDor.My.Resources.Resources.database_import
        Me.btnSNLSUSImport.Location = New System.Drawing.Point(1236, 242)
        Me.btnSNLSUSImport.Margin = New System.Windows.Forms.Padding(4)
        Me.btnSNLSUSImport.Name = "btnSNLSUSImport"
        Me.btnSNLSUSImport.Size = New System.Drawing.Size(34, 34)
        Me.btnSNLSUSImport.TabIndex = 106
        Me.btnSNLSUSImport.UseVisualStyleBackColor = True
        '
        'btnUpdateSNLSUS
        '
        Me.btnUpdateSNLSUS.Image = Global.ZendaDor.My.Resources.Resources.database_snlsus
        Me.btnUpdateSNLSUS.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnUpdateSNLSUS.Location = New System.Drawing.Point(12, 242)
        Me.btnUpdateSNLSUS.Margin = New System.Windows.Forms.Padding(4)
        Me.btnUpdateSNLSUS.Name = "btnUpdateSNLSUS"
        Me.btnUpdateSNLSUS.Size = New System.Drawing.Size(300, 34)
        Me.btnUpdateSNLSUS.TabIndex = 105
        Me.btnUpdateSNLSUS.Text = "Update SNL Sus. Database"
        Me.btnUpdateSNLSUS.UseVisualStyleBackColor = True
        '
        'progSNLBIU
        '
        Me.progSNLBIU.AngleStart = 270.0R
        Me.progSNLBIU.BackColor = System.Drawing.Color.Transparent
        Me.progSNLBIU.Interval = 60
        Me.progSNLBIU.Location = New System.Drawing.Point(346, 194)
        Me.progSNLBIU.Margin = New System.Windows.Forms.Padding(4)
        Me.progSNLBIU.MinimumSize = New System.Drawing.Size(42, 42)
        Me.progSNLBIU.Name = "progSNLBIU"
        Me.progSNLBIU.Rotation = ZendaDor.ctrlProgressCircularMarquee.Direction.Clockwise
        Me.progSNLBIU.Size = New System.Drawing.Size(44, 44)
        Me.progSNLBIU.TabIndex = 104
        Me.progSNLBIU.TickColor = System.Drawing.Color.Black
        Me.progSNLBIU.Visible = False
        '
        'lblSNLBIUFinished
        '
        Me.lblSNLBIUFinished.AutoSize = True
        Me.lblSNLBIUFinished.Location = New System.Drawing.Point(398, 206)
        Me.lblSNLBIUFinished.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSNLBIUFinished.Name = "lblSNLBIUFinished"
        Me.lblSNLBIUFinished.Size = New System.Drawing.Size(178, 21)
        Me.lblSNLBIUFinished.TabIndex = 103
        Me.lblSNLBIUFinished.Text = "<snl biu finished text>"
        Me.lblSNLBIUFinished.Visible = False
        '
        'btnSNLBIUSupport
        '
        Me.btnSNLBIUSupport.Image = Global.ZendaDor.My.Resources.Resources.support
        Me.btnSNLBIUSupport.Location = New System.Drawing.Point(352, 198)
        Me.btnSNLBIUSupport.Margin = New System.Windows.Forms.Padding(4)
        Me.btnSNLBIUSupport.Name = "btnSNLBIUSupport"
        Me.btnSNLBIUSupport.Size = New System.Drawing.Size(34, 34)
        Me.btnSNLBIUSupport.TabIndex = 102
        Me.btnSNLBIUSupport.UseVisualStyleBackColor = True
        Me.btnSNLBIUSupport.Visible = False
        '
        'btnSNLBIUImport
        '
        Me.btnSNLBIUImport.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSNLBIUImport.Image = Global.ZendaDor.My.Resources.Resources.database_import
        Me.btnSNLBIUImport.Location = New System.Drawing.Point(1236, 198)
        Me.btnSNLBIUImport.Margin = New System.Windows.Forms.Padding(4)
        Me.btnSNLBIUImport.Name = "btnSNLBIUImport"
        Me.btnSNLBIUImport.Size = New System.Drawing.Size(34, 34)
        Me.btnSNLBIUImport.TabIndex = 101
        Me.btnSNLBIUImport.UseVisualStyleBackColor = True
        '
        'lblSNLBIUProgress
        '
        Me.lblSNLBIUProgress.AutoSize = True
        Me.lblSNLBIUProgress.Location = New System.Drawing.Point(396, 206)
        Me.lblSNLBIUProgress.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSNLBIUProgress.Name = "lblSNLBIUProgress"
        Me.lblSNLBIUProgress.Size = New System.Drawing.Size(185, 21)
        Me.lblSNLBIUProgress.TabIndex = 100
        Me.lblSNLBIUProgress.Text = "<snl biu progress text>"
        Me.lblSNLBIUProgress.Visible = False
        '
        'btnUpdateSNLBIU
        '
        Me.btnUpdateSNLBIU.Image = CType(resources.GetObject("btnUpdateSNLBIU.Image"), System.Drawing.Image)
        Me.btnUpdateSNLBIU.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnUpdateSNLBIU.Location = New System.Drawing.Point(12, 198)
        Me.btnUpdateSNLBIU.Margin = New System.Windows.Forms.Padding(4)
        Me.btnUpdateSNLBIU.Name = "btnUpdateSNLBIU"
        Me.btnUpdateSNLBIU.Size = New System.Drawing.Size(300, 34)
        Me.btnUpdateSNLBIU.TabIndex = 99
        Me.btnUpdateSNLBIU.Text = "Update SNL BIU Database"
        Me.btnUpdateSNLBIU.UseVisualStyleBackColor = True
        '
        'progSNLC
        '
        Me.progSNLC.AngleStart = 270.0R
        Me.progSNLC.BackColor = System.Drawing.Color.Transparent
        Me.progSNLC.Interval = 60
        Me.progSNLC.Location = New System.Drawing.Point(345, 150)
        Me.progSNLC.Margin = New System.Windows.Forms.Padding(4)
        Me.progSNLC.MinimumSize = New System.Drawing.Size(42, 42)
        Me.progSNLC.Name = "progSNLC"
        Me.progSNLC.Rotation = ZendaDor.ctrlProgressCircularMarquee.Direction.Clockwise
        Me.progSNLC.Size = New System.Drawing.Size(44, 44)
        Me.progSNLC.TabIndex = 98
        Me.progSNLC.TickColor = System.Drawing.Color.Black
        Me.progSNLC.Visible = False
        '
        'progSNLB
        '
        Me.progSNLB.AngleStart = 270.0R
        Me.progSNLB.BackColor = System.Drawing.Color.Transparent
        Me.progSNLB.Interval = 60
        Me.progSNLB.Location = New System.Drawing.Point(345, 105)
        Me.progSNLB.Margin = New System.Windows.Forms.Padding(4)
        Me.progSNLB.MinimumSize = New System.Drawing.Size(42, 42)
        Me.progSNLB.Name = "progSNLB"
        Me.progSNLB.Rotation = ZendaDor.ctrlProgressCircularMarquee.Direction.Clockwise
        Me.progSNLB.Size = New System.Drawing.Size(44, 44)
        Me.progSNLB.TabIndex = 97
        Me.progSNLB.TickColor = System.Drawing.Color.Black
        Me.progSNLB.Visible = False
        '
        'btnSNLBSupport
        '
        Me.btnSNLBSupport.Image = Global.ZendaDor.My.Resources.Resources.support
        Me.btnSNLBSupport.Location = New System.Drawing.Point(348, 111)
        Me.btnSNLBSupport.Margin = New System.Windows.Forms.Padding(4)
        Me.btnSNLBSupport.Name = "btnSNLBSupport"
        Me.btnSNLBSupport.Size = New System.Drawing.Size(34, 34)
        Me.btnSNLBSupport.TabIndex = 96
        Me.btnSNLBSupport.UseVisualStyleBackColor = True
        Me.btnSNLBSupport.Visible = False
        '
        'lblSNLBFinished
        '
        Me.lblSNLBFinished.AutoSize = True
        Me.lblSNLBFinished.Location = New System.Drawing.Point(396, 118)
        Me.lblSNLBFinished.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSNLBFinished.Name = "lblSNLBFinished"
        Me.lblSNLBFinished.Size = New System.Drawing.Size(200, 21)
        Me.lblSNLBFinished.TabIndex = 95
        Me.lblSNLBFinished.Text = "<snl part b finished text>"
        Me.lblSNLBFinished.Visible = False
        '
        'btnSNLCSupport
        '
        Me.btnSNLCSupport.Image = Global.ZendaDor.My.Resources.Resources.support
        Me.btnSNLCSupport.Location = New System.Drawing.Point(352, 154)
        Me.btnSNLCSupport.Margin = New System.Windows.Forms.Padding(4)
        Me.btnSNLCSupport.Name = "btnSNLCSupport"
        Me.btnSNLCSupport.Size = New System.Drawing.Size(34, 34)
        Me.btnSNLCSupport.TabIndex = 94
        Me.btnSNLCSupport.UseVisualStyleBackColor = True
        Me.btnSNLCSupport.Visible = False
        '
        'lblSNLCFinished
        '
        Me.lblSNLCFinished.AutoSize = True
        Me.lblSNLCFinished.Location = New System.Drawing.Point(396, 162)
        Me.lblSNLCFinished.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSNLCFinished.Name = "lblSNLCFinished"
        Me.lblSNLCFinished.Size = New System.Drawing.Size(199, 21)
        Me.lblSNLCFinished.TabIndex = 93
        Me.lblSNLCFinished.Text = "<snl part c finished text>"
        Me.lblSNLCFinished.Visible = False
        '
        'btnSNLCImport
        '
        Me.btnSNLCImport.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSNLCImport.Image = Global.ZendaDor.My.Resources.Resources.database_import
        Me.btnSNLCImport.Location = New System.Drawing.Point(1236, 154)
        Me.btnSNLCImport.Margin = New System.Windows.Forms.Padding(4)
        Me.btnSNLCImport.Name = "btnSNLCImport"
        Me.btnSNLCImport.Size = New System.Drawing.Size(34, 34)
        Me.btnSNLCImport.TabIndex = 92
        Me.btnSNLCImport.UseVisualStyleBackColor = True
        '
        'btnSNLBImport
        '
        Me.btnSNLBImport.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSNLBImport.Image = Global.ZendaDor.My.Resources.Resources.database_import
        Me.btnSNLBImport.Location = New System.Drawing.Point(1236, 111)
        Me.btnSNLBImport.Margin = New System.Windows.Forms.Padding(4)
        Me.btnSNLBImport.Name = "btnSNLBImport"
        Me.btnSNLBImport.Size = New System.Drawing.Size(34, 34)
        Me.btnSNLBImport.TabIndex = 91
        Me.btnSNLBImport.UseVisualStyleBackColor = True
        '
        'btnIFICCollection
        '
        Me.btnIFICCollection.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnIFICCollection.Image = Global.ZendaDor.My.Resources.Resources.info
        Me.btnIFICCollection.Location = New System.Drawing.Point(1280, 70)
        Me.btnIFICCollection.Margin = New System.Windows.Forms.Padding(4)
        Me.btnIFICCollection.Name = "btnIFICCollection"
        Me.btnIFICCollection.Size = New System.Drawing.Size(34, 34)
        Me.btnIFICCollection.TabIndex = 72
        Me.btnIFICCollection.UseVisualStyleBackColor = True
        '
        'lblSNLCProgress
        '
        Me.lblSNLCProgress.AutoSize = True
        Me.lblSNLCProgress.Location = New System.Drawing.Point(396, 162)
        Me.lblSNLCProgress.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSNLCProgress.Name = "lblSNLCProgress"
        Me.lblSNLCProgress.Size = New System.Drawing.Size(206, 21)
        Me.lblSNLCProgress.TabIndex = 69
        Me.lblSNLCProgress.Text = "<snl part c progress text>"
        Me.lblSNLCProgress.Visible = False
        '
        'txtSNLPartBLocation
        '
        Me.txtSNLPartBLocation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSNLPartBLocation.Location = New System.Drawing.Point(220, 30)
        Me.txtSNLPartBLocation.Margin = New System.Windows.Forms.Padding(4)
        Me.txtSNLPartBLocation.Name = "txtSNLPartBLocation"
        Me.txtSNLPartBLocation.ReadOnly = True
        Me.txtSNLPartBLocation.Size = New System.Drawing.Size(972, 27)
        Me.txtSNLPartBLocation.TabIndex = 58
        Me.txtSNLPartBLocation.TabStop = False
        '
        'lblBrowseSNLPartBLocation
        '
        Me.lblBrowseSNLPartBLocation.AutoSize = True
        Me.lblBrowseSNLPartBLocation.Location = New System.Drawing.Point(12, 34)
        Me.lblBrowseSNLPartBLocation.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblBrowseSNLPartBLocation.Name = "lblBrowseSNLPartBLocation"
        Me.lblBrowseSNLPartBLocation.Size = New System.Drawing.Size(165, 21)
        Me.lblBrowseSNLPartBLocation.TabIndex = 57
        Me.lblBrowseSNLPartBLocation.Text = "SNL Part-B Database"
        '
        'lblSNLBProgress
        '
        Me.lblSNLBProgress.AutoSize = True
        Me.lblSNLBProgress.Location = New System.Drawing.Point(396, 118)
        Me.lblSNLBProgress.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSNLBProgress.Name = "lblSNLBProgress"
        Me.lblSNLBProgress.Size = New System.Drawing.Size(207, 21)
        Me.lblSNLBProgress.TabIndex = 67
        Me.lblSNLBProgress.Text = "<snl part b progress text>"
        Me.lblSNLBProgress.Visible = False
        '
        'btnPartBBrowse
        '
        Me.btnPartBBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPartBBrowse.Image = Global.ZendaDor.My.Resources.Resources.browse
        Me.btnPartBBrowse.Location = New System.Drawing.Point(1236, 30)
        Me.btnPartBBrowse.Margin = New System.Windows.Forms.Padding(4)
        Me.btnPartBBrowse.Name = "btnPartBBrowse"
        Me.btnPartBBrowse.Size = New System.Drawing.Size(34, 34)
        Me.btnPartBBrowse.TabIndex = 22
        Me.btnPartBBrowse.UseVisualStyleBackColor = True
        '
        'lblBrowsePDFLocation
        '
        Me.lblBrowsePDFLocation.AutoSize = True
        Me.lblBrowsePDFLocation.Location = New System.Drawing.Point(14, 76)
        Me.lblBrowsePDFLocation.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblBrowsePDFLocation.Name = "lblBrowsePDFLocation"
        Me.lblBrowsePDFLocation.Size = New System.Drawing.Size(146, 21)
        Me.lblBrowsePDFLocation.TabIndex = 60
        Me.lblBrowsePDFLocation.Text = "SNL PDF Location:"
        '
        'btnUpdateSNLC
        '
        Me.btnUpdateSNLC.Image = CType(resources.GetObject("btnUpdateSNLC.Image"), System.Drawing.Image)
        Me.btnUpdateSNLC.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnUpdateSNLC.Location = New System.Drawing.Point(12, 154)
        Me.btnUpdateSNLC.Margin = New System.Windows.Forms.Padding(4)
        Me.btnUpdateSNLC.Name = "btnUpdateSNLC"
        Me.btnUpdateSNLC.Size = New System.Drawing.Size(300, 34)
        Me.btnUpdateSNLC.TabIndex = 26
        Me.btnUpdateSNLC.Text = "Update SNL Part-C Database"
        Me.btnUpdateSNLC.UseVisualStyleBackColor = True
        '
        'txtPDFLocation
        '
        Me.txtPDFLocation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPDFLocation.Location = New System.Drawing.Point(220, 70)
        Me.txtPDFLocation.Margin = New System.Windows.Forms.Padding(4)
        Me.txtPDFLocation.Name = "txtPDFLocation"
        Me.txtPDFLocation.ReadOnly = True
        Me.txtPDFLocation.Size = New System.Drawing.Size(972, 27)
        Me.txtPDFLocation.TabIndex = 61
        Me.txtPDFLocation.TabStop = False
        '
        'btnUpdateSNLB
        '
        Me.btnUpdateSNLB.Image = CType(resources.GetObject("btnUpdateSNLB.Image"), System.Drawing.Image)
        Me.btnUpdateSNLB.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnUpdateSNLB.Location = New System.Drawing.Point(12, 111)
        Me.btnUpdateSNLB.Margin = New System.Windows.Forms.Padding(4)
        Me.btnUpdateSNLB.Name = "btnUpdateSNLB"
        Me.btnUpdateSNLB.Size = New System.Drawing.Size(300, 34)
        Me.btnUpdateSNLB.TabIndex = 25
        Me.btnUpdateSNLB.Text = "Update SNL Part-B Database"
        Me.btnUpdateSNLB.UseVisualStyleBackColor = True
        '
        'btnPDFBrowse
        '
        Me.btnPDFBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPDFBrowse.Image = Global.ZendaDor.My.Resources.Resources.browse
        Me.btnPDFBrowse.Location = New System.Drawing.Point(1236, 70)
        Me.btnPDFBrowse.Margin = New System.Windows.Forms.Padding(4)
        Me.btnPDFBrowse.Name = "btnPDFBrowse"
        Me.btnPDFBrowse.Size = New System.Drawing.Size(34, 34)
        Me.btnPDFBrowse.TabIndex = 24
        Me.btnPDFBrowse.UseVisualStyleBackColor = True
        '
        'btnITUSNLB
        '
        Me.btnITUSNLB.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnITUSNLB.Image = Global.ZendaDor.My.Resources.Resources.info
        Me.btnITUSNLB.Location = New System.Drawing.Point(1280, 30)
        Me.btnITUSNLB.Margin = New System.Windows.Forms.Padding(4)
        Me.btnITUSNLB.Name = "btnITUSNLB"
        Me.btnITUSNLB.Size = New System.Drawing.Size(34, 34)
        Me.btnITUSNLB.TabIndex = 23
        Me.btnITUSNLB.UseVisualStyleBackColor = True
        '
        'groupBrowseDBLocation
        '
        Me.groupBrowseDBLocation.Controls.Add(Me.btnAP30BBrowse)
        Me.groupBrowseDBLocation.Controls.Add(Me.txtAP30BLocation)
        Me.groupBrowseDBLocation.Controls.Add(Me.lblBrowseAP30BLocation)
        Me.groupBrowseDBLocation.Controls.Add(Me.btnSPSBrowse)
        Me.groupBrowseDBLocation.Controls.Add(Me.txtSPSLocation)
        Me.groupBrowseDBLocation.Controls.Add(Me.lblBrowseSPSLocation)
        Me.groupBrowseDBLocation.Controls.Add(Me.btnIFICBrowse)
        Me.groupBrowseDBLocation.Controls.Add(Me.txtIFICLocation)
        Me.groupBrowseDBLocation.Controls.Add(Me.lblBrowseIFICLocation)
        Me.groupBrowseDBLocation.Controls.Add(Me.btnSRSBrowse)
        Me.groupBrowseDBLocation.Controls.Add(Me.txtSRSLocation)
        Me.groupBrowseDBLocation.Controls.Add(Me.lblBrowseSRSLocation)
        Me.groupBrowseDBLocation.Dock = System.Windows.Forms.DockStyle.Top
        Me.groupBrowseDBLocation.Location = New System.Drawing.Point(0, 129)
        Me.groupBrowseDBLocation.Margin = New System.Windows.Forms.Padding(4)
        Me.groupBrowseDBLocation.Name = "groupBrowseDBLocation"
        Me.groupBrowseDBLocation.Padding = New System.Windows.Forms.Padding(4)
        Me.groupBrowseDBLocation.Size = New System.Drawing.Size(1320, 210)
        Me.groupBrowseDBLocation.TabIndex = 16
        Me.groupBrowseDBLocation.TabStop = False
        Me.groupBrowseDBLocation.Text = "SNS Database Locations"
        '
        'btnAP30BBrowse
        '
        Me.btnAP30BBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAP30BBrowse.Image = Global.ZendaDor.My.Resources.Resources.browse
        Me.btnAP30BBrowse.Location = New System.Drawing.Point(1236, 150)
        Me.btnAP30BBrowse.Margin = New System.Windows.Forms.Padding(4)
        Me.btnAP30BBrowse.Name = "btnAP30BBrowse"
        Me.btnAP30BBrowse.Size = New System.Drawing.Size(34, 34)
        Me.btnAP30BBrowse.TabIndex = 20
        Me.btnAP30BBrowse.UseVisualStyleBackColor = True
        '
        'txtAP30BLocation
        '
        Me.txtAP30BLocation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtAP30BLocation.Location = New System.Drawing.Point(220, 152)
        Me.txtAP30BLocation.Margin = New System.Windows.Forms.Padding(4)
        Me.txtAP30BLocation.Name = "txtAP30BLocation"
        Me.txtAP30BLocation.ReadOnly = True
        Me.txtAP30BLocation.Size = New System.Drawing.Size(972, 27)
        Me.txtAP30BLocation.TabIndex = 61
        Me.txtAP30BLocation.TabStop = False
        '
        'lblBrowseAP30BLocation
        '
        Me.lblBrowseAP30BLocation.AutoSize = True
        Me.lblBrowseAP30BLocation.Location = New System.Drawing.Point(14, 158)
        Me.lblBrowseAP30BLocation.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblBrowseAP30BLocation.Name = "lblBrowseAP30BLocation"
        Me.lblBrowseAP30BLocation.Size = New System.Drawing.Size(197, 21)
        Me.lblBrowseAP30BLocation.TabIndex = 60
        Me.lblBrowseAP30BLocation.Text = "AP30B DB Files Location:"
        '
        'btnSPSBrowse
        '
        Me.btnSPSBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSPSBrowse.Image = Global.ZendaDor.My.Resources.Resources.browse
        Me.btnSPSBrowse.Location = New System.Drawing.Point(1236, 110)
        Me.btnSPSBrowse.Margin = New System.Windows.Forms.Padding(4)
        Me.btnSPSBrowse.Name = "btnSPSBrowse"
        Me.btnSPSBrowse.Size = New System.Drawing.Size(34, 34)
        Me.btnSPSBrowse.TabIndex = 19
        Me.btnSPSBrowse.UseVisualStyleBackColor = True
        '
        'txtSPSLocation
        '
        Me.txtSPSLocation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSPSLocation.Location = New System.Drawing.Point(220, 111)
        Me.txtSPSLocation.Margin = New System.Windows.Forms.Padding(4)
        Me.txtSPSLocation.Name = "txtSPSLocation"
        Me.txtSPSLocation.ReadOnly = True
        Me.txtSPSLocation.Size = New System.Drawing.Size(972, 27)
        Me.txtSPSLocation.TabIndex = 58
        Me.txtSPSLocation.TabStop = False
        '
        'lblBrowseSPSLocation
        '
        Me.lblBrowseSPSLocation.AutoSize = True
        Me.lblBrowseSPSLocation.Location = New System.Drawing.Point(14, 117)
        Me.lblBrowseSPSLocation.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblBrowseSPSLocation.Name = "lblBrowseSPSLocation"
        Me.lblBrowseSPSLocation.Size = New System.Drawing.Size(176, 21)
        Me.lblBrowseSPSLocation.TabIndex = 57
        Me.lblBrowseSPSLocation.Text = "SPS DB Files Location:"
        '
        'btnIFICBrowse
        '
        Me.btnIFICBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnIFICBrowse.Image = Global.ZendaDor.My.Resources.Resources.browse
        Me.btnIFICBrowse.Location = New System.Drawing.Point(1236, 70)
        Me.btnIFICBrowse.Margin = New System.Windows.Forms.Padding(4)
        Me.btnIFICBrowse.Name = "btnIFICBrowse"
        Me.btnIFICBrowse.Size = New System.Drawing.Size(34, 34)
        Me.btnIFICBrowse.TabIndex = 18
        Me.btnIFICBrowse.UseVisualStyleBackColor = True
        '
        'txtIFICLocation
        '
        Me.txtIFICLocation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtIFICLocation.Location = New System.Drawing.Point(220, 70)
        Me.txtIFICLocation.Margin = New System.Windows.Forms.Padding(4)
        Me.txtIFICLocation.Name = "txtIFICLocation"
        Me.txtIFICLocation.ReadOnly = True
        Me.txtIFICLocation.Size = New System.Drawing.Size(972, 27)
        Me.txtIFICLocation.TabIndex = 55
        Me.txtIFICLocation.TabStop = False
        '
        'lblBrowseIFICLocation
        '
        Me.lblBrowseIFICLocation.AutoSize = True
        Me.lblBrowseIFICLocation.Location = New System.Drawing.Point(12, 78)
        Me.lblBrowseIFICLocation.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblBrowseIFICLocation.Name = "lblBrowseIFICLocation"
        Me.lblBrowseIFICLocation.Size = New System.Drawing.Size(180, 21)
        Me.lblBrowseIFICLocation.TabIndex = 54
        Me.lblBrowseIFICLocation.Text = "IFIC DB Files Location:"
        '
        'btnSRSBrowse
        '
        Me.btnSRSBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSRSBrowse.Image = Global.ZendaDor.My.Resources.Resources.browse
        Me.btnSRSBrowse.Location = New System.Drawing.Point(1236, 28)
        Me.btnSRSBrowse.Margin = New System.Windows.Forms.Padding(4)
        Me.btnSRSBrowse.Name = "btnSRSBrowse"
        Me.btnSRSBrowse.Size = New System.Drawing.Size(34, 34)
        Me.btnSRSBrowse.TabIndex = 17
        Me.btnSRSBrowse.UseVisualStyleBackColor = True
        '
        'txtSRSLocation
        '
        Me.txtSRSLocation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSRSLocation.Location = New System.Drawing.Point(220, 30)
        Me.txtSRSLocation.Margin = New System.Windows.Forms.Padding(4)
        Me.txtSRSLocation.Name = "txtSRSLocation"
        Me.txtSRSLocation.ReadOnly = True
        Me.txtSRSLocation.Size = New System.Drawing.Size(972, 27)
        Me.txtSRSLocation.TabIndex = 52
        Me.txtSRSLocation.TabStop = False
        '
        'lblBrowseSRSLocation
        '
        Me.lblBrowseSRSLocation.AutoSize = True
        Me.lblBrowseSRSLocation.Location = New System.Drawing.Point(12, 36)
        Me.lblBrowseSRSLocation.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblBrowseSRSLocation.Name = "lblBrowseSRSLocation"
        Me.lblBrowseSRSLocation.Size = New System.Drawing.Size(112, 21)
        Me.lblBrowseSRSLocation.TabIndex = 51
        Me.lblBrowseSRSLocation.Text = "SRS Location:"
        '
        'pnlBrowseTop
        '
        Me.pnlBrowseTop.BackColor = System.Drawing.SystemColors.Window
        Me.pnlBrowseTop.Controls.Add(Me.lblBrowseText)
        Me.pnlBrowseTop.Controls.Add(Me.lblBrowseTitle)
        Me.pnlBrowseTop.Controls.Add(Me.picBrowse)
        Me.pnlBrowseTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlBrowseTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlBrowseTop.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlBrowseTop.Name = "pnlBrowseTop"
        Me.pnlBrowseTop.Size = New System.Drawing.Size(1320, 129)
        Me.pnlBrowseTop.TabIndex = 4
    End Sub

End Class
