<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrlConstraintUplinkInterfererMaxOffAxisEIRP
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctrlConstraintUplinkInterfererMaxOffAxisEIRP))
        Me.group = New System.Windows.Forms.GroupBox()
        Me.chkDensity = New System.Windows.Forms.CheckBox()
        Me.lblValueUnit = New System.Windows.Forms.Label()
        Me.txtValue = New System.Windows.Forms.TextBox()
        Me.lblValue = New System.Windows.Forms.Label()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.err = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.group.SuspendLayout()
        CType(Me.err, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'group
        '
        Me.group.Controls.Add(Me.chkDensity)
        Me.group.Controls.Add(Me.lblValueUnit)
        Me.group.Controls.Add(Me.txtValue)
        Me.group.Controls.Add(Me.lblValue)
        Me.group.Controls.Add(Me.lblDescription)
        Me.group.Dock = System.Windows.Forms.DockStyle.Fill
        Me.group.Location = New System.Drawing.Point(0, 0)
        Me.group.Name = "group"
        Me.group.Size = New System.Drawing.Size(329, 247)
        Me.group.TabIndex = 1
        Me.group.TabStop = False
        Me.group.Text = "Uplink Interferer Max Off-Axis EIRP Limit"
        '
        'chkDensity
        '
        Me.chkDensity.AutoSize = True
        Me.chkDensity.Checked = True
        Me.chkDensity.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDensity.Location = New System.Drawing.Point(6, 29)
        Me.chkDensity.Name = "chkDensity"
        Me.chkDensity.Size = New System.Drawing.Size(241, 17)
        Me.chkDensity.TabIndex = 4
        Me.chkDensity.Text = "Provide limit as an off-axis EIRP Density Limit"
        Me.chkDensity.UseVisualStyleBackColor = True
        '
        'lblValueUnit
        '
        Me.lblValueUnit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblValueUnit.AutoSize = True
        Me.lblValueUnit.Location = New System.Drawing.Point(277, 55)
        Me.lblValueUnit.Name = "lblValueUnit"
        Me.lblValueUnit.Size = New System.Drawing.Size(45, 13)
        Me.lblValueUnit.TabIndex = 3
        Me.lblValueUnit.Text = "dBW/Hz"
        '
        'txtValue
        '
        Me.txtValue.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtValue.Location = New System.Drawing.Point(205, 52)
        Me.txtValue.Name = "txtValue"
        Me.txtValue.Size = New System.Drawing.Size(50, 21)
        Me.txtValue.TabIndex = 2
        '
        'lblValue
        '
        Me.lblValue.AutoSize = True
        Me.lblValue.Location = New System.Drawing.Point(5, 55)
        Me.lblValue.Name = "lblValue"
        Me.lblValue.Size = New System.Drawing.Size(194, 13)
        Me.lblValue.TabIndex = 1
        Me.lblValue.Text = "Uplink Max Off-Axis EIRP Density Limit:"
        '
        'lblDescription
        '
        Me.lblDescription.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDescription.Location = New System.Drawing.Point(9, 87)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(317, 157)
        Me.lblDescription.TabIndex = 0
        Me.lblDescription.Text = resources.GetString("lblDescription.Text")
        '
        'err
        '
        Me.err.ContainerControl = Me
        '
        'ctrlConstraintUplinkInterfererMaxOffAxisEIRP
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.group)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctrlConstraintUplinkInterfererMaxOffAxisEIRP"
        Me.Size = New System.Drawing.Size(329, 247)
        Me.group.ResumeLayout(False)
        Me.group.PerformLayout()
        CType(Me.err, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents group As System.Windows.Forms.GroupBox
    Friend WithEvents chkDensity As System.Windows.Forms.CheckBox
    Friend WithEvents lblValueUnit As System.Windows.Forms.Label
    Friend WithEvents txtValue As System.Windows.Forms.TextBox
    Friend WithEvents lblValue As System.Windows.Forms.Label
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents err As System.Windows.Forms.ErrorProvider

End Class
