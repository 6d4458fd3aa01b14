<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrlPFDDownlinkLimit_ByArrivalAngle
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
        Me.components = New System.ComponentModel.Container()
        Me.group = New System.Windows.Forms.GroupBox()
        Me.pnlChart = New System.Windows.Forms.Panel()
        Me.pnlTop = New System.Windows.Forms.Panel()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtAngle2 = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtPFD2 = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtAngle1 = New System.Windows.Forms.TextBox()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.txtDescription = New System.Windows.Forms.TextBox()
        Me.lblRefBW = New System.Windows.Forms.Label()
        Me.lblPFDLimit = New System.Windows.Forms.Label()
        Me.txtRefBW = New System.Windows.Forms.TextBox()
        Me.txtPFD1 = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.err = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.group.SuspendLayout()
        Me.pnlTop.SuspendLayout()
        CType(Me.err, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'group
        '
        Me.group.Controls.Add(Me.pnlChart)
        Me.group.Controls.Add(Me.pnlTop)
        Me.group.Controls.Add(Me.Label2)
        Me.group.Dock = System.Windows.Forms.DockStyle.Fill
        Me.group.Location = New System.Drawing.Point(0, 0)
        Me.group.Name = "group"
        Me.group.Size = New System.Drawing.Size(579, 435)
        Me.group.TabIndex = 0
        Me.group.TabStop = False
        Me.group.Text = "Variable PFD Limit by Arrival Angle on Earth"
        '
        'pnlChart
        '
        Me.pnlChart.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlChart.Location = New System.Drawing.Point(3, 167)
        Me.pnlChart.Name = "pnlChart"
        Me.pnlChart.Size = New System.Drawing.Size(573, 265)
        Me.pnlChart.TabIndex = 25
        '
        'pnlTop
        '
        Me.pnlTop.Controls.Add(Me.Label5)
        Me.pnlTop.Controls.Add(Me.txtAngle2)
        Me.pnlTop.Controls.Add(Me.Label3)
        Me.pnlTop.Controls.Add(Me.txtPFD2)
        Me.pnlTop.Controls.Add(Me.Label1)
        Me.pnlTop.Controls.Add(Me.txtAngle1)
        Me.pnlTop.Controls.Add(Me.lblDescription)
        Me.pnlTop.Controls.Add(Me.txtDescription)
        Me.pnlTop.Controls.Add(Me.lblRefBW)
        Me.pnlTop.Controls.Add(Me.lblPFDLimit)
        Me.pnlTop.Controls.Add(Me.txtRefBW)
        Me.pnlTop.Controls.Add(Me.txtPFD1)
        Me.pnlTop.Controls.Add(Me.Label4)
        Me.pnlTop.Controls.Add(Me.txtName)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(3, 17)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(573, 150)
        Me.pnlTop.TabIndex = 24
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(358, 93)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(47, 13)
        Me.Label5.TabIndex = 36
        Me.Label5.Text = "Angle 2:"
        '
        'txtAngle2
        '
        Me.txtAngle2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtAngle2.Location = New System.Drawing.Point(411, 90)
        Me.txtAngle2.Name = "txtAngle2"
        Me.txtAngle2.Size = New System.Drawing.Size(120, 21)
        Me.txtAngle2.TabIndex = 35
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(3, 93)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(158, 13)
        Me.Label3.TabIndex = 34
        Me.Label3.Text = "PFD Limit 2 (dB(W/m².RefBW)):"
        '
        'txtPFD2
        '
        Me.txtPFD2.Location = New System.Drawing.Point(167, 90)
        Me.txtPFD2.Name = "txtPFD2"
        Me.txtPFD2.Size = New System.Drawing.Size(150, 21)
        Me.txtPFD2.TabIndex = 33
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(358, 66)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(47, 13)
        Me.Label1.TabIndex = 32
        Me.Label1.Text = "Angle 1:"
        '
        'txtAngle1
        '
        Me.txtAngle1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtAngle1.Location = New System.Drawing.Point(411, 60)
        Me.txtAngle1.Name = "txtAngle1"
        Me.txtAngle1.Size = New System.Drawing.Size(120, 21)
        Me.txtAngle1.TabIndex = 31
        '
        'lblDescription
        '
        Me.lblDescription.AutoSize = True
        Me.lblDescription.Location = New System.Drawing.Point(3, 36)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(64, 13)
        Me.lblDescription.TabIndex = 30
        Me.lblDescription.Text = "Description:"
        '
        'txtDescription
        '
        Me.txtDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDescription.Location = New System.Drawing.Point(167, 33)
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(387, 21)
        Me.txtDescription.TabIndex = 25
        '
        'lblRefBW
        '
        Me.lblRefBW.AutoSize = True
        Me.lblRefBW.Location = New System.Drawing.Point(3, 120)
        Me.lblRefBW.Name = "lblRefBW"
        Me.lblRefBW.Size = New System.Drawing.Size(142, 13)
        Me.lblRefBW.TabIndex = 29
        Me.lblRefBW.Text = "Reference Bandwidth (kHz):"
        '
        'lblPFDLimit
        '
        Me.lblPFDLimit.AutoSize = True
        Me.lblPFDLimit.Location = New System.Drawing.Point(3, 63)
        Me.lblPFDLimit.Name = "lblPFDLimit"
        Me.lblPFDLimit.Size = New System.Drawing.Size(158, 13)
        Me.lblPFDLimit.TabIndex = 27
        Me.lblPFDLimit.Text = "PFD Limit 1 (dB(W/m².RefBW)):"
        '
        'txtRefBW
        '
        Me.txtRefBW.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtRefBW.Location = New System.Drawing.Point(167, 117)
        Me.txtRefBW.Name = "txtRefBW"
        Me.txtRefBW.Size = New System.Drawing.Size(364, 21)
        Me.txtRefBW.TabIndex = 28
        '
        'txtPFD1
        '
        Me.txtPFD1.Location = New System.Drawing.Point(167, 60)
        Me.txtPFD1.Name = "txtPFD1"
        Me.txtPFD1.Size = New System.Drawing.Size(150, 21)
        Me.txtPFD1.TabIndex = 26
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(3, 9)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(38, 13)
        Me.Label4.TabIndex = 24
        Me.Label4.Text = "Name:"
        '
        'txtName
        '
        Me.txtName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtName.Location = New System.Drawing.Point(167, 6)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(387, 21)
        Me.txtName.TabIndex = 23
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(456, 23)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(0, 13)
        Me.Label2.TabIndex = 5
        '
        'err
        '
        Me.err.ContainerControl = Me
        '
        'ctrlPFDDownlinkLimit_ByArrivalAngle
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.group)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctrlPFDDownlinkLimit_ByArrivalAngle"
        Me.Size = New System.Drawing.Size(579, 435)
        Me.group.ResumeLayout(False)
        Me.group.PerformLayout()
        Me.pnlTop.ResumeLayout(False)
        Me.pnlTop.PerformLayout()
        CType(Me.err, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents group As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents pnlChart As System.Windows.Forms.Panel
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtAngle2 As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtPFD2 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtAngle1 As System.Windows.Forms.TextBox
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents lblRefBW As System.Windows.Forms.Label
    Friend WithEvents lblPFDLimit As System.Windows.Forms.Label
    Friend WithEvents txtRefBW As System.Windows.Forms.TextBox
    Friend WithEvents txtPFD1 As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents err As System.Windows.Forms.ErrorProvider

End Class
