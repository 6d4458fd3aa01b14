<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAbout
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAbout))
        Me.lblVersion = New System.Windows.Forms.Label()
        Me.lblCopyright = New System.Windows.Forms.Label()
        Me.lblName = New System.Windows.Forms.Label()
        Me.lblLicence = New System.Windows.Forms.Label()
        Me.lblLicenceLink = New System.Windows.Forms.LinkLabel()
        Me.lnkLabelSummary = New System.Windows.Forms.LinkLabel()
        Me.lblLicenceITULink = New System.Windows.Forms.LinkLabel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lblVersion
        '
        Me.lblVersion.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblVersion.BackColor = System.Drawing.Color.Transparent
        Me.lblVersion.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVersion.ForeColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(22, Byte), Integer), CType(CType(86, Byte), Integer))
        Me.lblVersion.Location = New System.Drawing.Point(12, 297)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(241, 14)
        Me.lblVersion.TabIndex = 5
        Me.lblVersion.Text = "Version {0}.{1:00}.{2:00}"
        '
        'lblCopyright
        '
        Me.lblCopyright.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblCopyright.BackColor = System.Drawing.Color.Transparent
        Me.lblCopyright.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCopyright.ForeColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(22, Byte), Integer), CType(CType(86, Byte), Integer))
        Me.lblCopyright.Location = New System.Drawing.Point(12, 283)
        Me.lblCopyright.Name = "lblCopyright"
        Me.lblCopyright.Size = New System.Drawing.Size(365, 14)
        Me.lblCopyright.TabIndex = 6
        Me.lblCopyright.Text = "Copyright"
        '
        'lblName
        '
        Me.lblName.AutoSize = True
        Me.lblName.BackColor = System.Drawing.SystemColors.Window
        Me.lblName.Font = New System.Drawing.Font("Tahoma", 32.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblName.ForeColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(22, Byte), Integer), CType(CType(86, Byte), Integer))
        Me.lblName.Location = New System.Drawing.Point(147, 8)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(212, 52)
        Me.lblName.TabIndex = 7
        Me.lblName.Text = "ZendaDor"
        '
        'lblLicence
        '
        Me.lblLicence.AutoSize = True
        Me.lblLicence.BackColor = System.Drawing.SystemColors.Window
        Me.lblLicence.ForeColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(22, Byte), Integer), CType(CType(86, Byte), Integer))
        Me.lblLicence.Location = New System.Drawing.Point(12, 312)
        Me.lblLicence.Name = "lblLicence"
        Me.lblLicence.Size = New System.Drawing.Size(81, 13)
        Me.lblLicence.TabIndex = 8
        Me.lblLicence.Text = "ZendaDor uses"
        '
        'lblLicenceLink
        '
        Me.lblLicenceLink.AutoSize = True
        Me.lblLicenceLink.BackColor = System.Drawing.SystemColors.Window
        Me.lblLicenceLink.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lblLicenceLink.Location = New System.Drawing.Point(88, 312)
        Me.lblLicenceLink.Name = "lblLicenceLink"
        Me.lblLicenceLink.Size = New System.Drawing.Size(105, 13)
        Me.lblLicenceLink.TabIndex = 9
        Me.lblLicenceLink.TabStop = True
        Me.lblLicenceLink.Text = "third-party software"
        '
        'lnkLabelSummary
        '
        Me.lnkLabelSummary.AutoSize = True
        Me.lnkLabelSummary.BackColor = System.Drawing.SystemColors.Window
        Me.lnkLabelSummary.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnkLabelSummary.Location = New System.Drawing.Point(12, 270)
        Me.lnkLabelSummary.Name = "lnkLabelSummary"
        Me.lnkLabelSummary.Size = New System.Drawing.Size(89, 13)
        Me.lnkLabelSummary.TabIndex = 10
        Me.lnkLabelSummary.TabStop = True
        Me.lnkLabelSummary.Text = "System Summary"
        '
        'lblLicenceITULink
        '
        Me.lblLicenceITULink.AutoSize = True
        Me.lblLicenceITULink.BackColor = System.Drawing.SystemColors.Window
        Me.lblLicenceITULink.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLicenceITULink.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lblLicenceITULink.Location = New System.Drawing.Point(180, 361)
        Me.lblLicenceITULink.Name = "lblLicenceITULink"
        Me.lblLicenceITULink.Size = New System.Drawing.Size(95, 11)
        Me.lblLicenceITULink.TabIndex = 12
        Me.lblLicenceITULink.TabStop = True
        Me.lblLicenceITULink.Text = "ITU Copyright Notice"
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(22, Byte), Integer), CType(CType(86, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(12, 328)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(288, 45)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = resources.GetString("Label1.Text")
        '
        'frmAbout
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackgroundImage = My.Resources.Resources.ZendaDor_Splash
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ClientSize = New System.Drawing.Size(384, 384)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblLicenceITULink)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lnkLabelSummary)
        Me.Controls.Add(Me.lblLicenceLink)
        Me.Controls.Add(Me.lblLicence)
        Me.Controls.Add(Me.lblName)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.lblCopyright)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmAbout"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmAbout"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents lblCopyright As System.Windows.Forms.Label
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents lblLicence As System.Windows.Forms.Label
    Friend WithEvents lblLicenceLink As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkLabelSummary As System.Windows.Forms.LinkLabel
    Friend WithEvents lblLicenceITULink As System.Windows.Forms.LinkLabel
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
