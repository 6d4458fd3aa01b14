<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrlPFDDownlinkLimit_Fixed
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
        Me.lblName = New System.Windows.Forms.Label()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.lblRefBW = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblPFDLimit = New System.Windows.Forms.Label()
        Me.txtRefBW = New System.Windows.Forms.TextBox()
        Me.txtPFD = New System.Windows.Forms.TextBox()
        Me.err = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.txtDescription = New System.Windows.Forms.TextBox()
        Me.group.SuspendLayout()
        CType(Me.err, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'group
        '
        Me.group.Controls.Add(Me.lblDescription)
        Me.group.Controls.Add(Me.txtDescription)
        Me.group.Controls.Add(Me.lblName)
        Me.group.Controls.Add(Me.txtName)
        Me.group.Controls.Add(Me.lblRefBW)
        Me.group.Controls.Add(Me.Label2)
        Me.group.Controls.Add(Me.lblPFDLimit)
        Me.group.Controls.Add(Me.txtRefBW)
        Me.group.Controls.Add(Me.txtPFD)
        Me.group.Dock = System.Windows.Forms.DockStyle.Fill
        Me.group.Location = New System.Drawing.Point(0, 0)
        Me.group.Name = "group"
        Me.group.Size = New System.Drawing.Size(560, 133)
        Me.group.TabIndex = 0
        Me.group.TabStop = False
        Me.group.Text = "Fixed PFD Limit"
        '
        'lblName
        '
        Me.lblName.AutoSize = True
        Me.lblName.Location = New System.Drawing.Point(6, 23)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(38, 13)
        Me.lblName.TabIndex = 8
        Me.lblName.Text = "Name:"
        '
        'txtName
        '
        Me.txtName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtName.Location = New System.Drawing.Point(167, 20)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(387, 21)
        Me.txtName.TabIndex = 1
        '
        'lblRefBW
        '
        Me.lblRefBW.AutoSize = True
        Me.lblRefBW.Location = New System.Drawing.Point(6, 104)
        Me.lblRefBW.Name = "lblRefBW"
        Me.lblRefBW.Size = New System.Drawing.Size(142, 13)
        Me.lblRefBW.TabIndex = 6
        Me.lblRefBW.Text = "Reference Bandwidth (kHz):"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(456, 23)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(0, 13)
        Me.Label2.TabIndex = 5
        '
        'lblPFDLimit
        '
        Me.lblPFDLimit.AutoSize = True
        Me.lblPFDLimit.Location = New System.Drawing.Point(6, 77)
        Me.lblPFDLimit.Name = "lblPFDLimit"
        Me.lblPFDLimit.Size = New System.Drawing.Size(149, 13)
        Me.lblPFDLimit.TabIndex = 4
        Me.lblPFDLimit.Text = "PFD Limit (dB(W/m².RefBW)):"
        '
        'txtRefBW
        '
        Me.txtRefBW.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtRefBW.Location = New System.Drawing.Point(167, 101)
        Me.txtRefBW.Name = "txtRefBW"
        Me.txtRefBW.Size = New System.Drawing.Size(367, 21)
        Me.txtRefBW.TabIndex = 4
        '
        'txtPFD
        '
        Me.txtPFD.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPFD.Location = New System.Drawing.Point(167, 74)
        Me.txtPFD.Name = "txtPFD"
        Me.txtPFD.Size = New System.Drawing.Size(367, 21)
        Me.txtPFD.TabIndex = 3
        '
        'err
        '
        Me.err.ContainerControl = Me
        '
        'lblDescription
        '
        Me.lblDescription.AutoSize = True
        Me.lblDescription.Location = New System.Drawing.Point(6, 50)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(64, 13)
        Me.lblDescription.TabIndex = 10
        Me.lblDescription.Text = "Description:"
        '
        'txtDescription
        '
        Me.txtDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDescription.Location = New System.Drawing.Point(167, 47)
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(387, 21)
        Me.txtDescription.TabIndex = 2
        '
        'ctrlPFDDownlinkLimit_Fixed
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.group)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctrlPFDDownlinkLimit_Fixed"
        Me.Size = New System.Drawing.Size(560, 133)
        Me.group.ResumeLayout(False)
        Me.group.PerformLayout()
        CType(Me.err, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents err As System.Windows.Forms.ErrorProvider
    Friend WithEvents group As System.Windows.Forms.GroupBox
    Friend WithEvents lblRefBW As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblPFDLimit As System.Windows.Forms.Label
    Friend WithEvents txtRefBW As System.Windows.Forms.TextBox
    Friend WithEvents txtPFD As System.Windows.Forms.TextBox
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox

End Class
