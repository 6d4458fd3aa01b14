Partial Class frmOptions
    Inherits frmDock
    Implements frmDockInterface

    '''<summary>
    '''Required method for Designer support - do not modify
    '''the contents of this method with the code editor.
    '''</summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart4()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOptions))
        Me.lblBrowseText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.lblBrowseText.Location = New System.Drawing.Point(104, 46)
        Me.lblBrowseText.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblBrowseText.Name = "lblBrowseText"
        Me.lblBrowseText.Size = New System.Drawing.Size(1198, 69)
        Me.lblBrowseText.TabIndex = 2
        Me.lblBrowseText.Text = "Here you can set the options associated with browsing SNS, SNL and UCS databases." & _
            ""
        '
        'lblBrowseTitle
        '
        Me.lblBrowseTitle.AutoSize = True
        Me.lblBrowseTitle.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBrowseTitle.Location = New System.Drawing.Point(75, 18)
        Me.lblBrowseTitle.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblBrowseTitle.Name = "lblBrowseTitle"
        Me.lblBrowseTitle.Size = New System.Drawing.Size(231, 21)
        Me.lblBrowseTitle.TabIndex = 1
        Me.lblBrowseTitle.Text = "Browse Database Options"
        '
        'picBrowse
        '
        Me.picBrowse.Image = My.Resources.Resources.database_browse_large
        Me.picBrowse.Location = New System.Drawing.Point(18, 18)
        Me.picBrowse.Margin = New System.Windows.Forms.Padding(4)
        Me.picBrowse.Name = "picBrowse"
        Me.picBrowse.Size = New System.Drawing.Size(48, 48)
        Me.picBrowse.TabIndex = 0
        Me.picBrowse.TabStop = False
        '
        'pnlGrid
        '
        Me.pnlGrid.BackColor = System.Drawing.SystemColors.Window
        Me.pnlGrid.Controls.Add(Me.ctrlGridBeam)
        Me.pnlGrid.Controls.Add(Me.groupGrid)
        Me.pnlGrid.Controls.Add(Me.pnlGridTop)
        Me.pnlGrid.Location = New System.Drawing.Point(-15000, -15000)
        Me.pnlGrid.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlGrid.Name = "pnlGrid"
        Me.pnlGrid.Size = New System.Drawing.Size(1320, 926)
        Me.pnlGrid.TabIndex = 55
        '
        'ctrlGridBeam
        '
        Me.ctrlGridBeam.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctrlGridBeam.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctrlGridBeam.Location = New System.Drawing.Point(0, 243)
        Me.ctrlGridBeam.Margin = New System.Windows.Forms.Padding(4)
        Me.ctrlGridBeam.MasterViewPosition = CType(resources.GetObject("ctrlGridBeam.MasterViewPosition"), System.Drawing.PointF)
        Me.ctrlGridBeam.Name = "ctrlGridBeam"
        Me.ctrlGridBeam.Size = New System.Drawing.Size(1320, 683)
        Me.ctrlGridBeam.TabIndex = 61
        Me.ctrlGridBeam.VisibleEarthColour = System.Drawing.Color.Blue
        '
        'groupGrid
        '
        Me.groupGrid.Controls.Add(Me.radioGridXR2)
        Me.groupGrid.Controls.Add(Me.radioGridSmall)
        Me.groupGrid.Controls.Add(Me.radioGridGlobal)
        Me.groupGrid.Controls.Add(Me.lblGridResolution)
        Me.groupGrid.Controls.Add(Me.cmbGridResolution)
        Me.groupGrid.Dock = System.Windows.Forms.DockStyle.Top
        Me.groupGrid.Location = New System.Drawing.Point(0, 129)
        Me.groupGrid.Margin = New System.Windows.Forms.Padding(4)
        Me.groupGrid.Name = "groupGrid"
        Me.groupGrid.Padding = New System.Windows.Forms.Padding(4)
        Me.groupGrid.Size = New System.Drawing.Size(1320, 114)
        Me.groupGrid.TabIndex = 56
        Me.groupGrid.TabStop = False
        Me.groupGrid.Text = "Grid Resolution"
        '
        'radioGridXR2
        '
        Me.radioGridXR2.AutoSize = True
        Me.radioGridXR2.Location = New System.Drawing.Point(243, 70)
        Me.radioGridXR2.Margin = New System.Windows.Forms.Padding(4)
        Me.radioGridXR2.Name = "radioGridXR2"
        Me.radioGridXR2.Size = New System.Drawing.Size(243, 25)
        Me.radioGridXR2.TabIndex = 59
        Me.radioGridXR2.Text = "Show Region 2 Service Area"
        Me.radioGridXR2.UseVisualStyleBackColor = True
        '
        'radioGridSmall
        '
        Me.radioGridSmall.AutoSize = True
        Me.radioGridSmall.Location = New System.Drawing.Point(492, 70)
        Me.radioGridSmall.Margin = New System.Windows.Forms.Padding(4)
        Me.radioGridSmall.Name = "radioGridSmall"
        Me.radioGridSmall.Size = New System.Drawing.Size(218, 25)
        Me.radioGridSmall.TabIndex = 60
        Me.radioGridSmall.Text = "Show Small Service Area"
        Me.radioGridSmall.UseVisualStyleBackColor = True
        '
        'radioGridGlobal
        '
        Me.radioGridGlobal.AutoSize = True
        Me.radioGridGlobal.Location = New System.Drawing.Point(14, 70)
        Me.radioGridGlobal.Margin = New System.Windows.Forms.Padding(4)
        Me.radioGridGlobal.Name = "radioGridGlobal"
        Me.radioGridGlobal.Size = New System.Drawing.Size(224, 25)
        Me.radioGridGlobal.TabIndex = 58
        Me.radioGridGlobal.TabStop = True
        Me.radioGridGlobal.Text = "Show Global Service Area"
        Me.radioGridGlobal.UseVisualStyleBackColor = True
        '
        'lblGridResolution
        '
        Me.lblGridResolution.AutoSize = True
        Me.lblGridResolution.Location = New System.Drawing.Point(9, 34)
        Me.lblGridResolution.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblGridResolution.Name = "lblGridResolution"
        Me.lblGridResolution.Size = New System.Drawing.Size(129, 21)
        Me.lblGridResolution.TabIndex = 1
        Me.lblGridResolution.Text = "Grid Resolution:"
        '
        'cmbGridResolution
        '
        Me.cmbGridResolution.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbGridResolution.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbGridResolution.FormattingEnabled = True
        Me.cmbGridResolution.Location = New System.Drawing.Point(146, 30)
        Me.cmbGridResolution.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbGridResolution.Name = "cmbGridResolution"
        Me.cmbGridResolution.Size = New System.Drawing.Size(1154, 29)
        Me.cmbGridResolution.TabIndex = 57
        '
        'pnlGridTop
        '
        Me.pnlGridTop.BackColor = System.Drawing.SystemColors.Window
        Me.pnlGridTop.Controls.Add(Me.lblGridText)
        Me.pnlGridTop.Controls.Add(Me.lblGridTitle)
        Me.pnlGridTop.Controls.Add(Me.picGrid)
        Me.pnlGridTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlGridTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlGridTop.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlGridTop.Name = "pnlGridTop"
        Me.pnlGridTop.Size = New System.Drawing.Size(1320, 129)
        Me.pnlGridTop.TabIndex = 2
        '
        'lblGridText
        '
        Me.lblGridText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.lblGridText.Location = New System.Drawing.Point(104, 46)
        Me.lblGridText.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblGridText.Name = "lblGridText"
        Me.lblGridText.Size = New System.Drawing.Size(1198, 69)
        Me.lblGridText.TabIndex = 2
        Me.lblGridText.Text = resources.GetString("lblGridText.Text")
        '
        'lblGridTitle
        '
        Me.lblGridTitle.AutoSize = True
        Me.lblGridTitle.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGridTitle.Location = New System.Drawing.Point(75, 18)
        Me.lblGridTitle.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblGridTitle.Name = "lblGridTitle"
        Me.lblGridTitle.Size = New System.Drawing.Size(195, 21)
        Me.lblGridTitle.TabIndex = 1
        Me.lblGridTitle.Text = "Service Area Gridding"
        '
        'picGrid
        '
        Me.picGrid.Image = My.Resources.Resources.grid_large
        Me.picGrid.Location = New System.Drawing.Point(18, 18)
        Me.picGrid.Margin = New System.Windows.Forms.Padding(4)
        Me.picGrid.Name = "picGrid"
        Me.picGrid.Size = New System.Drawing.Size(48, 48)
        Me.picGrid.TabIndex = 0
        Me.picGrid.TabStop = False
        '
        'pnlGeneral
        '
        Me.pnlGeneral.BackColor = System.Drawing.SystemColors.Window
        Me.pnlGeneral.Controls.Add(Me.groupHelp)
        Me.pnlGeneral.Controls.Add(Me.groupGeneralITU)
        Me.pnlGeneral.Controls.Add(Me.groupGeneral)
        Me.pnlGeneral.Controls.Add(Me.pnlGeneralTop)
        Me.pnlGeneral.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlGeneral.Location = New System.Drawing.Point(0, 0)
        Me.pnlGeneral.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlGeneral.Name = "pnlGeneral"
        Me.pnlGeneral.Size = New System.Drawing.Size(1320, 1029)
        Me.pnlGeneral.TabIndex = 7
        Me.pnlGeneral.Visible = False
        '
        'groupHelp
        '
        Me.groupHelp.BackColor = System.Drawing.SystemColors.Window
        Me.groupHelp.Controls.Add(Me.lblGeneralHelpLocation)
        Me.groupHelp.Controls.Add(Me.btnGeneralHelpBrowse)
        Me.groupHelp.Controls.Add(Me.txtGeneralHelpDir)
        Me.groupHelp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.groupHelp.Location = New System.Drawing.Point(0, 579)
        Me.groupHelp.Margin = New System.Windows.Forms.Padding(4)
        Me.groupHelp.Name = "groupHelp"
        Me.groupHelp.Padding = New System.Windows.Forms.Padding(4)
        Me.groupHelp.Size = New System.Drawing.Size(1320, 450)
        Me.groupHelp.TabIndex = 11
        Me.groupHelp.TabStop = False
        Me.groupHelp.Text = "Help Options"
        '
        'lblGeneralHelpLocation
        '
        Me.lblGeneralHelpLocation.AutoSize = True
        Me.lblGeneralHelpLocation.Location = New System.Drawing.Point(10, 34)
        Me.lblGeneralHelpLocation.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblGeneralHelpLocation.Name = "lblGeneralHelpLocation"
        Me.lblGeneralHelpLocation.Size = New System.Drawing.Size(159, 21)
        Me.lblGeneralHelpLocation.TabIndex = 84
        Me.lblGeneralHelpLocation.Text = "Local Help Location:"
        '
        'btnGeneralHelpBrowse
        '
        Me.btnGeneralHelpBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnGeneralHelpBrowse.Image = My.Resources.Resources.browse
        Me.btnGeneralHelpBrowse.Location = New System.Drawing.Point(1230, 30)
        Me.btnGeneralHelpBrowse.Margin = New System.Windows.Forms.Padding(4)
        Me.btnGeneralHelpBrowse.Name = "btnGeneralHelpBrowse"
        Me.btnGeneralHelpBrowse.Size = New System.Drawing.Size(32, 32)
        Me.btnGeneralHelpBrowse.TabIndex = 13
        Me.btnGeneralHelpBrowse.UseVisualStyleBackColor = True
        '
        'txtGeneralHelpDir
        '
        Me.txtGeneralHelpDir.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtGeneralHelpDir.Location = New System.Drawing.Point(230, 30)
        Me.txtGeneralHelpDir.Margin = New System.Windows.Forms.Padding(4)
        Me.txtGeneralHelpDir.Name = "txtGeneralHelpDir"
        Me.txtGeneralHelpDir.ReadOnly = True
        Me.txtGeneralHelpDir.Size = New System.Drawing.Size(962, 27)
        Me.txtGeneralHelpDir.TabIndex = 79
        Me.txtGeneralHelpDir.TabStop = False
        '
        'groupGeneralITU
        '
        Me.groupGeneralITU.Controls.Add(Me.lblITUSBErr)
        Me.groupGeneralITU.Controls.Add(Me.lblITUGIMSErr)
        Me.groupGeneralITU.Controls.Add(Me.lblITUIDWMErr)
        Me.groupGeneralITU.Controls.Add(Me.lblITUAPLErr)
        Me.groupGeneralITU.Controls.Add(Me.picITUSB)
        Me.groupGeneralITU.Controls.Add(Me.picITUGIMS)
        Me.groupGeneralITU.Controls.Add(Me.picITUIDWM)
        Me.groupGeneralITU.Controls.Add(Me.picITUAPL)
        Me.groupGeneralITU.Controls.Add(Me.lblITUSB)
        Me.groupGeneralITU.Controls.Add(Me.lblITUGIMS)
        Me.groupGeneralITU.Controls.Add(Me.lblITUIDWM)
        Me.groupGeneralITU.Controls.Add(Me.lblITUAPL)
        Me.groupGeneralITU.Controls.Add(Me.btnGeneralITUGIMSDB)
        Me.groupGeneralITU.Controls.Add(Me.txtGeneralITUGIMSDB)
        Me.groupGeneralITU.Controls.Add(Me.lblGeneralITUGIMSDBHeader)
        Me.groupGeneralITU.Dock = System.Windows.Forms.DockStyle.Top
        Me.groupGeneralITU.Location = New System.Drawing.Point(0, 369)
        Me.groupGeneralITU.Margin = New System.Windows.Forms.Padding(4)
        Me.groupGeneralITU.Name = "groupGeneralITU"
        Me.groupGeneralITU.Padding = New System.Windows.Forms.Padding(4)
        Me.groupGeneralITU.Size = New System.Drawing.Size(1320, 210)
        Me.groupGeneralITU.TabIndex = 6
        Me.groupGeneralITU.TabStop = False
        Me.groupGeneralITU.Text = "ITU Link Up"
        '
        'lblITUSBErr
        '
        Me.lblITUSBErr.AutoSize = True
        Me.lblITUSBErr.Location = New System.Drawing.Point(492, 170)
        Me.lblITUSBErr.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblITUSBErr.Name = "lblITUSBErr"
        Me.lblITUSBErr.Size = New System.Drawing.Size(70, 21)
        Me.lblITUSBErr.TabIndex = 111
        Me.lblITUSBErr.Text = "<error>"
        '
        'lblITUGIMSErr
        '
        Me.lblITUGIMSErr.AutoSize = True
        Me.lblITUGIMSErr.Location = New System.Drawing.Point(492, 136)
        Me.lblITUGIMSErr.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblITUGIMSErr.Name = "lblITUGIMSErr"
        Me.lblITUGIMSErr.Size = New System.Drawing.Size(70, 21)
        Me.lblITUGIMSErr.TabIndex = 110
        Me.lblITUGIMSErr.Text = "<error>"
        '
        'lblITUIDWMErr
        '
        Me.lblITUIDWMErr.AutoSize = True
        Me.lblITUIDWMErr.Location = New System.Drawing.Point(492, 104)
        Me.lblITUIDWMErr.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblITUIDWMErr.Name = "lblITUIDWMErr"
        Me.lblITUIDWMErr.Size = New System.Drawing.Size(70, 21)
        Me.lblITUIDWMErr.TabIndex = 109
        Me.lblITUIDWMErr.Text = "<error>"
        '
        'lblITUAPLErr
        '
        Me.lblITUAPLErr.AutoSize = True
        Me.lblITUAPLErr.Location = New System.Drawing.Point(492, 70)
        Me.lblITUAPLErr.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblITUAPLErr.Name = "lblITUAPLErr"
        Me.lblITUAPLErr.Size = New System.Drawing.Size(70, 21)
        Me.lblITUAPLErr.TabIndex = 108
        Me.lblITUAPLErr.Text = "<error>"
        '
        'picITUSB
        '
        Me.picITUSB.Image = My.Resources.Resources.validate
        Me.picITUSB.Location = New System.Drawing.Point(236, 168)
        Me.picITUSB.Margin = New System.Windows.Forms.Padding(4)
        Me.picITUSB.Name = "picITUSB"
        Me.picITUSB.Size = New System.Drawing.Size(24, 20)
        Me.picITUSB.TabIndex = 107
        Me.picITUSB.TabStop = False
        '
        'picITUGIMS
        '
        Me.picITUGIMS.Image = My.Resources.Resources.validate
        Me.picITUGIMS.Location = New System.Drawing.Point(236, 135)
        Me.picITUGIMS.Margin = New System.Windows.Forms.Padding(4)
        Me.picITUGIMS.Name = "picITUGIMS"
        Me.picITUGIMS.Size = New System.Drawing.Size(24, 20)
        Me.picITUGIMS.TabIndex = 106
        Me.picITUGIMS.TabStop = False
        '
        'picITUIDWM
        '
        Me.picITUIDWM.Image = My.Resources.Resources.validate
        Me.picITUIDWM.Location = New System.Drawing.Point(236, 102)
        Me.picITUIDWM.Margin = New System.Windows.Forms.Padding(4)
        Me.picITUIDWM.Name = "picITUIDWM"
        Me.picITUIDWM.Size = New System.Drawing.Size(24, 20)
        Me.picITUIDWM.TabIndex = 105
        Me.picITUIDWM.TabStop = False
        '
        'picITUAPL
        '
        Me.picITUAPL.Image = My.Resources.Resources.validate
        Me.picITUAPL.Location = New System.Drawing.Point(236, 69)
        Me.picITUAPL.Margin = New System.Windows.Forms.Padding(4)
        Me.picITUAPL.Name = "picITUAPL"
        Me.picITUAPL.Size = New System.Drawing.Size(24, 20)
        Me.picITUAPL.TabIndex = 104
        Me.picITUAPL.TabStop = False
        '
        'lblITUSB
        '
        Me.lblITUSB.AutoSize = True
        Me.lblITUSB.Location = New System.Drawing.Point(268, 170)
        Me.lblITUSB.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblITUSB.Name = "lblITUSB"
        Me.lblITUSB.Size = New System.Drawing.Size(198, 21)
        Me.lblITUSB.TabIndex = 97
        Me.lblITUSB.Text = "ITU Shaped Beam Library"
        '
        'lblITUGIMS
        '
        Me.lblITUGIMS.AutoSize = True
        Me.lblITUGIMS.Location = New System.Drawing.Point(268, 136)
        Me.lblITUGIMS.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblITUGIMS.Name = "lblITUGIMS"
        Me.lblITUGIMS.Size = New System.Drawing.Size(136, 21)
        Me.lblITUGIMS.TabIndex = 95
        Me.lblITUGIMS.Text = "ITU GIMS Library"
        '
        'lblITUIDWM
        '
        Me.lblITUIDWM.AutoSize = True
        Me.lblITUIDWM.Location = New System.Drawing.Point(268, 104)
        Me.lblITUIDWM.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblITUIDWM.Name = "lblITUIDWM"
        Me.lblITUIDWM.Size = New System.Drawing.Size(176, 21)
        Me.lblITUIDWM.TabIndex = 93
        Me.lblITUIDWM.Text = "ITU World Map Library"
        '
        'lblITUAPL
        '
        Me.lblITUAPL.AutoSize = True
        Me.lblITUAPL.Location = New System.Drawing.Point(268, 70)
        Me.lblITUAPL.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblITUAPL.Name = "lblITUAPL"
        Me.lblITUAPL.Size = New System.Drawing.Size(218, 21)
        Me.lblITUAPL.TabIndex = 91
        Me.lblITUAPL.Text = "ITU Antenna Pattern Library"
        '
        'btnGeneralITUGIMSDB
        '
        Me.btnGeneralITUGIMSDB.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnGeneralITUGIMSDB.Image = My.Resources.Resources.browse
        Me.btnGeneralITUGIMSDB.Location = New System.Drawing.Point(1236, 27)
        Me.btnGeneralITUGIMSDB.Margin = New System.Windows.Forms.Padding(4)
        Me.btnGeneralITUGIMSDB.Name = "btnGeneralITUGIMSDB"
        Me.btnGeneralITUGIMSDB.Size = New System.Drawing.Size(32, 27)
        Me.btnGeneralITUGIMSDB.TabIndex = 10
        Me.btnGeneralITUGIMSDB.UseVisualStyleBackColor = True
        '
        'txtGeneralITUGIMSDB
        '
        Me.txtGeneralITUGIMSDB.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtGeneralITUGIMSDB.Location = New System.Drawing.Point(236, 28)
        Me.txtGeneralITUGIMSDB.Margin = New System.Windows.Forms.Padding(4)
        Me.txtGeneralITUGIMSDB.Name = "txtGeneralITUGIMSDB"
        Me.txtGeneralITUGIMSDB.ReadOnly = True
        Me.txtGeneralITUGIMSDB.Size = New System.Drawing.Size(962, 27)
        Me.txtGeneralITUGIMSDB.TabIndex = 89
        Me.txtGeneralITUGIMSDB.TabStop = False
        '
        'lblGeneralITUGIMSDBHeader
        '
        Me.lblGeneralITUGIMSDBHeader.AutoSize = True
        Me.lblGeneralITUGIMSDBHeader.Location = New System.Drawing.Point(10, 34)
        Me.lblGeneralITUGIMSDBHeader.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblGeneralITUGIMSDBHeader.Name = "lblGeneralITUGIMSDBHeader"
        Me.lblGeneralITUGIMSDBHeader.Size = New System.Drawing.Size(163, 21)
        Me.lblGeneralITUGIMSDBHeader.TabIndex = 88
        Me.lblGeneralITUGIMSDBHeader.Text = "ITU GIMS Database:"
        '
        'groupGeneral
        '
        Me.groupGeneral.BackColor = System.Drawing.SystemColors.Window
        Me.groupGeneral.Controls.Add(Me.btnGeneralUserPath)
        Me.groupGeneral.Controls.Add(Me.txtGeneralUserPath)
        Me.groupGeneral.Controls.Add(Me.lblGeneralUserPathHeader)
        Me.groupGeneral.Controls.Add(Me.btnGeneralOutputPath)
        Me.groupGeneral.Controls.Add(Me.txtGeneralOutputPath)
        Me.groupGeneral.Controls.Add(Me.lblGeneralOutputPathHeader)
        Me.groupGeneral.Controls.Add(Me.chkGeneralLinkPDF)
        Me.groupGeneral.Controls.Add(Me.chkGeneralLinkHTTP)
        Me.groupGeneral.Dock = System.Windows.Forms.DockStyle.Top
        Me.groupGeneral.Location = New System.Drawing.Point(0, 129)
        Me.groupGeneral.Margin = New System.Windows.Forms.Padding(4)
        Me.groupGeneral.Name = "groupGeneral"
        Me.groupGeneral.Padding = New System.Windows.Forms.Padding(4)
        Me.groupGeneral.Size = New System.Drawing.Size(1320, 240)
        Me.groupGeneral.TabIndex = 1
        Me.groupGeneral.TabStop = False
        Me.groupGeneral.Text = "General Options"
        '
        'btnGeneralUserPath
        '
        Me.btnGeneralUserPath.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnGeneralUserPath.Image = My.Resources.Resources.browse
        Me.btnGeneralUserPath.Location = New System.Drawing.Point(1236, 30)
        Me.btnGeneralUserPath.Margin = New System.Windows.Forms.Padding(4)
        Me.btnGeneralUserPath.Name = "btnGeneralUserPath"
        Me.btnGeneralUserPath.Size = New System.Drawing.Size(32, 32)
        Me.btnGeneralUserPath.TabIndex = 2
        Me.btnGeneralUserPath.UseVisualStyleBackColor = True
        '
        'txtGeneralUserPath
        '
        Me.txtGeneralUserPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtGeneralUserPath.Location = New System.Drawing.Point(236, 30)
        Me.txtGeneralUserPath.Margin = New System.Windows.Forms.Padding(4)
        Me.txtGeneralUserPath.Name = "txtGeneralUserPath"
        Me.txtGeneralUserPath.ReadOnly = True
        Me.txtGeneralUserPath.Size = New System.Drawing.Size(956, 27)
        Me.txtGeneralUserPath.TabIndex = 85
        Me.txtGeneralUserPath.TabStop = False
        '
        'lblGeneralUserPathHeader
        '
        Me.lblGeneralUserPathHeader.AutoSize = True
        Me.lblGeneralUserPathHeader.Location = New System.Drawing.Point(14, 36)
        Me.lblGeneralUserPathHeader.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblGeneralUserPathHeader.Name = "lblGeneralUserPathHeader"
        Me.lblGeneralUserPathHeader.Size = New System.Drawing.Size(201, 21)
        Me.lblGeneralUserPathHeader.TabIndex = 84
        Me.lblGeneralUserPathHeader.Text = "ZendaDor User Directory:"
        '
        'btnGeneralOutputPath
        '
        Me.btnGeneralOutputPath.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnGeneralOutputPath.Image = My.Resources.Resources.browse
        Me.btnGeneralOutputPath.Location = New System.Drawing.Point(1236, 70)
        Me.btnGeneralOutputPath.Margin = New System.Windows.Forms.Padding(4)
        Me.btnGeneralOutputPath.Name = "btnGeneralOutputPath"
        Me.btnGeneralOutputPath.Size = New System.Drawing.Size(32, 32)
        Me.btnGeneralOutputPath.TabIndex = 3
        Me.btnGeneralOutputPath.UseVisualStyleBackColor = True
        '
        'txtGeneralOutputPath
        '
        Me.txtGeneralOutputPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtGeneralOutputPath.Location = New System.Drawing.Point(236, 70)
        Me.txtGeneralOutputPath.Margin = New System.Windows.Forms.Padding(4)
        Me.txtGeneralOutputPath.Name = "txtGeneralOutputPath"
        Me.txtGeneralOutputPath.ReadOnly = True
        Me.txtGeneralOutputPath.Size = New System.Drawing.Size(956, 27)
        Me.txtGeneralOutputPath.TabIndex = 77
        Me.txtGeneralOutputPath.TabStop = False
        '
        'lblGeneralOutputPathHeader
        '
        Me.lblGeneralOutputPathHeader.AutoSize = True
        Me.lblGeneralOutputPathHeader.Location = New System.Drawing.Point(14, 76)
        Me.lblGeneralOutputPathHeader.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblGeneralOutputPathHeader.Name = "lblGeneralOutputPathHeader"
        Me.lblGeneralOutputPathHeader.Size = New System.Drawing.Size(218, 21)
        Me.lblGeneralOutputPathHeader.TabIndex = 76
        Me.lblGeneralOutputPathHeader.Text = "ZendaDor Output Directory:"
        '
        'chkGeneralLinkPDF
        '
        Me.chkGeneralLinkPDF.AutoSize = True
        Me.chkGeneralLinkPDF.Location = New System.Drawing.Point(15, 164)
        Me.chkGeneralLinkPDF.Margin = New System.Windows.Forms.Padding(4)
        Me.chkGeneralLinkPDF.Name = "chkGeneralLinkPDF"
        Me.chkGeneralLinkPDF.Size = New System.Drawing.Size(297, 25)
        Me.chkGeneralLinkPDF.TabIndex = 5
        Me.chkGeneralLinkPDF.Text = "Open PDF content inside ZendaDor"
        Me.chkGeneralLinkPDF.UseVisualStyleBackColor = True
        '
        'chkGeneralLinkHTTP
        '
        Me.chkGeneralLinkHTTP.AutoSize = True
        Me.chkGeneralLinkHTTP.Location = New System.Drawing.Point(15, 129)
        Me.chkGeneralLinkHTTP.Margin = New System.Windows.Forms.Padding(4)
        Me.chkGeneralLinkHTTP.Name = "chkGeneralLinkHTTP"
        Me.chkGeneralLinkHTTP.Size = New System.Drawing.Size(307, 25)
        Me.chkGeneralLinkHTTP.TabIndex = 4
        Me.chkGeneralLinkHTTP.Text = "Open HTTP content inside ZendaDor"
        Me.chkGeneralLinkHTTP.UseVisualStyleBackColor = True
        '
        'pnlGeneralTop
        '
        Me.pnlGeneralTop.BackColor = System.Drawing.SystemColors.Window
        Me.pnlGeneralTop.Controls.Add(Me.lblGeneralText)
        Me.pnlGeneralTop.Controls.Add(Me.lblGeneralTitle)
        Me.pnlGeneralTop.Controls.Add(Me.picGeneral)
        Me.pnlGeneralTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlGeneralTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlGeneralTop.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlGeneralTop.Name = "pnlGeneralTop"
        Me.pnlGeneralTop.Size = New System.Drawing.Size(1320, 129)
        Me.pnlGeneralTop.TabIndex = 8
        '
        'lblGeneralText
        '
        Me.lblGeneralText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.lblGeneralText.Location = New System.Drawing.Point(104, 46)
        Me.lblGeneralText.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblGeneralText.Name = "lblGeneralText"
        Me.lblGeneralText.Size = New System.Drawing.Size(1198, 69)
        Me.lblGeneralText.TabIndex = 2
        Me.lblGeneralText.Text = "Here you can set the general options associated with ZendaDor"
        '
        'lblGeneralTitle
        '
        Me.lblGeneralTitle.AutoSize = True
        Me.lblGeneralTitle.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGeneralTitle.Location = New System.Drawing.Point(75, 18)
        Me.lblGeneralTitle.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblGeneralTitle.Name = "lblGeneralTitle"
        Me.lblGeneralTitle.Size = New System.Drawing.Size(148, 21)
        Me.lblGeneralTitle.TabIndex = 1
        Me.lblGeneralTitle.Text = "General Options"
        '
        'picGeneral
        '
        Me.picGeneral.Image = CType(resources.GetObject("picGeneral.Image"), System.Drawing.Image)
        Me.picGeneral.Location = New System.Drawing.Point(18, 18)
        Me.picGeneral.Margin = New System.Windows.Forms.Padding(4)
        Me.picGeneral.Name = "picGeneral"
        Me.picGeneral.Size = New System.Drawing.Size(48, 48)
        Me.picGeneral.TabIndex = 0
        Me.picGeneral.TabStop = False
        '
        'il
        '
        Me.il.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.il.ImageSize = New System.Drawing.Size(16, 16)
        Me.il.TransparentColor = System.Drawing.Color.Transparent
        '
        'err
        '
        Me.err.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink
        Me.err.ContainerControl = Me
        '
        'frmOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(144.0!, 144.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(1666, 1029)
        Me.Controls.Add(Me.splitMain)
        Me.DockAreas = WeifenLuo.WinFormsUI.Docking.DockAreas.Document
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(6)
        Me.Name = "frmOptions"
        Me.objMetaData = CType(resources.GetObject("$this.objMetaData"), frmDock.MetaData)
        Me.Text = "Options"
        Me.splitMain.Panel1.ResumeLayout(False)
        Me.splitMain.Panel2.ResumeLayout(False)
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitMain.ResumeLayout(False)
        Me.pnlAnalysis.ResumeLayout(False)
        Me.groupAnalysisCI.ResumeLayout(False)
        Me.groupAnalysisCI.PerformLayout()
        CType(Me.picAnalysisCI, System.ComponentModel.ISupportInitialize).EndInit()
        Me.groupAnalysisAP30B_A4.ResumeLayout(False)
        Me.groupAnalysisAP30B_A4.PerformLayout()
        CType(Me.picAnalysisAP30B_A4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.groupAnalysisAP8.ResumeLayout(False)
        Me.groupAnalysisAP8.PerformLayout()
        CType(Me.picAnalysisAP8, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlAnalysisTop.ResumeLayout(False)
        Me.pnlAnalysisTop.PerformLayout()
        CType(Me.picAnalysis, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlFrequency.ResumeLayout(False)
        Me.groupFreqMerged.ResumeLayout(False)
        Me.groupFreqMerged.PerformLayout()
        CType(Me.numFreqMerged, System.ComponentModel.ISupportInitialize).EndInit()
        Me.groupFreqBand.ResumeLayout(False)
        Me.splitFreqData.Panel1.ResumeLayout(False)
        Me.splitFreqData.Panel1.PerformLayout()
        Me.splitFreqData.Panel2.ResumeLayout(False)
        CType(Me.splitFreqData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitFreqData.ResumeLayout(False)
        Me.toolFrequency.ResumeLayout(False)
        Me.toolFrequency.PerformLayout()
        Me.pnlFrequencyTop.ResumeLayout(False)
        Me.pnlFrequencyTop.PerformLayout()
        CType(Me.picFrequency, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlLicence.ResumeLayout(False)
        Me.groupLicence.ResumeLayout(False)
        Me.groupLicence.PerformLayout()
        CType(Me.picLicenceImageIFIC, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLicenceImageCI, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLicenceImageAP30B_A4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLicenceImageAP8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLicenceImagePFD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLicenceImageAntenna, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLicenceImageFreq, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLicenceImageBeamE, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLicenceImageBeamV, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLicenceImageUCS, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLicenceImageSNL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLicenceImageSNS, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLicenceIFIC, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLicenceCI, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLicenceAP30B_A4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLicenceAP8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLicencePFD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLicenceAntenna, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLicenceFreq, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLicenceBeamE, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLicenceBeamV, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLicenceUCS, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLicenceSNL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLicenceSNS, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlLicenceTop.ResumeLayout(False)
        Me.pnlLicenceTop.PerformLayout()
        CType(Me.picLicence, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlReport.ResumeLayout(False)
        Me.groupReport.ResumeLayout(False)
        Me.pnlReportingListView.ResumeLayout(False)
        Me.pnlReportingListView.PerformLayout()
        Me.toolReport.ResumeLayout(False)
        Me.toolReport.PerformLayout()
        Me.pnlReportTop.ResumeLayout(False)
        Me.pnlReportTop.PerformLayout()
        CType(Me.picReport, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlIFICProc.ResumeLayout(False)
        Me.groupIFIC.ResumeLayout(False)
        Me.pnlIFICProcTop2.ResumeLayout(False)
        Me.pnlIFICProcTop2.PerformLayout()
        Me.pnlIFICProcTop.ResumeLayout(False)
        Me.pnlIFICProcTop.PerformLayout()
        CType(Me.picIFICProc, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlBrowse.ResumeLayout(False)
        Me.groupBrowseSatellite.ResumeLayout(False)
        Me.groupBrowseSatellite.PerformLayout()
        Me.groupBrowseSNL.ResumeLayout(False)
        Me.groupBrowseSNL.PerformLayout()
        Me.groupBrowseDBLocation.ResumeLayout(False)
        Me.groupBrowseDBLocation.PerformLayout()
        Me.pnlBrowseTop.ResumeLayout(False)
        Me.pnlBrowseTop.PerformLayout()
        CType(Me.picBrowse, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlGrid.ResumeLayout(False)
        Me.groupGrid.ResumeLayout(False)
        Me.groupGrid.PerformLayout()
        Me.pnlGridTop.ResumeLayout(False)
        Me.pnlGridTop.PerformLayout()
        CType(Me.picGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlGeneral.ResumeLayout(False)
        Me.groupHelp.ResumeLayout(False)
        Me.groupHelp.PerformLayout()
        Me.groupGeneralITU.ResumeLayout(False)
        Me.groupGeneralITU.PerformLayout()
        CType(Me.picITUSB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picITUGIMS, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picITUIDWM, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picITUAPL, System.ComponentModel.ISupportInitialize).EndInit()
        Me.groupGeneral.ResumeLayout(False)
        Me.groupGeneral.PerformLayout()
        Me.pnlGeneralTop.ResumeLayout(False)
        Me.pnlGeneralTop.PerformLayout()
        CType(Me.picGeneral, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.err, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
