<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ctrlAntenna_EarthStation_BuiltIn
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.groupData = New System.Windows.Forms.GroupBox()
        Me.lblEfficiencyUnit = New System.Windows.Forms.Label()
        Me.lblDiameterUnit = New System.Windows.Forms.Label()
        Me.txtDiameter = New System.Windows.Forms.TextBox()
        Me.lblDiameter = New System.Windows.Forms.Label()
        Me.lblBeamwidthUnit = New System.Windows.Forms.Label()
        Me.txtBeamwidth = New System.Windows.Forms.TextBox()
        Me.lblBeamWidth = New System.Windows.Forms.Label()
        Me.lblGainUnit = New System.Windows.Forms.Label()
        Me.txtGain = New System.Windows.Forms.TextBox()
        Me.lblGain = New System.Windows.Forms.Label()
        Me.txtEfficiency = New System.Windows.Forms.TextBox()
        Me.lblEfficiency = New System.Windows.Forms.Label()
        Me.lblType = New System.Windows.Forms.Label()
        Me.cmbType = New System.Windows.Forms.ComboBox()
        Me.err = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.groupData.SuspendLayout()
        CType(Me.err, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'groupData
        '
        Me.groupData.Controls.Add(Me.lblEfficiencyUnit)
        Me.groupData.Controls.Add(Me.lblDiameterUnit)
        Me.groupData.Controls.Add(Me.txtDiameter)
        Me.groupData.Controls.Add(Me.lblDiameter)
        Me.groupData.Controls.Add(Me.lblBeamwidthUnit)
        Me.groupData.Controls.Add(Me.txtBeamwidth)
        Me.groupData.Controls.Add(Me.lblBeamWidth)
        Me.groupData.Controls.Add(Me.lblGainUnit)
        Me.groupData.Controls.Add(Me.txtGain)
        Me.groupData.Controls.Add(Me.lblGain)
        Me.groupData.Controls.Add(Me.txtEfficiency)
        Me.groupData.Controls.Add(Me.lblEfficiency)
        Me.groupData.Controls.Add(Me.lblType)
        Me.groupData.Controls.Add(Me.cmbType)
        Me.groupData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.groupData.Location = New System.Drawing.Point(0, 0)
        Me.groupData.Name = "groupData"
        Me.groupData.Size = New System.Drawing.Size(496, 466)
        Me.groupData.TabIndex = 0
        Me.groupData.TabStop = False
        Me.groupData.Text = "Data"
        '
        'lblEfficiencyUnit
        '
        Me.lblEfficiencyUnit.AutoSize = True
        Me.lblEfficiencyUnit.Location = New System.Drawing.Point(186, 128)
        Me.lblEfficiencyUnit.Name = "lblEfficiencyUnit"
        Me.lblEfficiencyUnit.Size = New System.Drawing.Size(18, 13)
        Me.lblEfficiencyUnit.TabIndex = 42
        Me.lblEfficiencyUnit.Text = "%"
        '
        'lblDiameterUnit
        '
        Me.lblDiameterUnit.AutoSize = True
        Me.lblDiameterUnit.Location = New System.Drawing.Point(186, 102)
        Me.lblDiameterUnit.Name = "lblDiameterUnit"
        Me.lblDiameterUnit.Size = New System.Drawing.Size(40, 13)
        Me.lblDiameterUnit.TabIndex = 41
        Me.lblDiameterUnit.Text = "metres"
        '
        'txtDiameter
        '
        Me.txtDiameter.Location = New System.Drawing.Point(91, 99)
        Me.txtDiameter.Name = "txtDiameter"
        Me.txtDiameter.Size = New System.Drawing.Size(69, 21)
        Me.txtDiameter.TabIndex = 5
        '
        'lblDiameter
        '
        Me.lblDiameter.AutoSize = True
        Me.lblDiameter.Location = New System.Drawing.Point(6, 102)
        Me.lblDiameter.Name = "lblDiameter"
        Me.lblDiameter.Size = New System.Drawing.Size(50, 13)
        Me.lblDiameter.TabIndex = 39
        Me.lblDiameter.Text = "Diameter"
        '
        'lblBeamwidthUnit
        '
        Me.lblBeamwidthUnit.AutoSize = True
        Me.lblBeamwidthUnit.Location = New System.Drawing.Point(186, 75)
        Me.lblBeamwidthUnit.Name = "lblBeamwidthUnit"
        Me.lblBeamwidthUnit.Size = New System.Drawing.Size(46, 13)
        Me.lblBeamwidthUnit.TabIndex = 35
        Me.lblBeamwidthUnit.Text = "degrees"
        '
        'txtBeamwidth
        '
        Me.txtBeamwidth.Location = New System.Drawing.Point(91, 72)
        Me.txtBeamwidth.Name = "txtBeamwidth"
        Me.txtBeamwidth.Size = New System.Drawing.Size(69, 21)
        Me.txtBeamwidth.TabIndex = 3
        '
        'lblBeamWidth
        '
        Me.lblBeamWidth.AutoSize = True
        Me.lblBeamWidth.Location = New System.Drawing.Point(6, 75)
        Me.lblBeamWidth.Name = "lblBeamWidth"
        Me.lblBeamWidth.Size = New System.Drawing.Size(63, 13)
        Me.lblBeamWidth.TabIndex = 33
        Me.lblBeamWidth.Text = "Beamwidth:"
        '
        'lblGainUnit
        '
        Me.lblGainUnit.AutoSize = True
        Me.lblGainUnit.Location = New System.Drawing.Point(186, 21)
        Me.lblGainUnit.Name = "lblGainUnit"
        Me.lblGainUnit.Size = New System.Drawing.Size(21, 13)
        Me.lblGainUnit.TabIndex = 32
        Me.lblGainUnit.Text = "dBi"
        '
        'txtGain
        '
        Me.txtGain.Location = New System.Drawing.Point(91, 18)
        Me.txtGain.Name = "txtGain"
        Me.txtGain.Size = New System.Drawing.Size(69, 21)
        Me.txtGain.TabIndex = 1
        '
        'lblGain
        '
        Me.lblGain.AutoSize = True
        Me.lblGain.Location = New System.Drawing.Point(6, 21)
        Me.lblGain.Name = "lblGain"
        Me.lblGain.Size = New System.Drawing.Size(79, 13)
        Me.lblGain.TabIndex = 30
        Me.lblGain.Text = "Maximum Gain:"
        '
        'txtEfficiency
        '
        Me.txtEfficiency.Location = New System.Drawing.Point(91, 125)
        Me.txtEfficiency.Name = "txtEfficiency"
        Me.txtEfficiency.Size = New System.Drawing.Size(69, 21)
        Me.txtEfficiency.TabIndex = 6
        '
        'lblEfficiency
        '
        Me.lblEfficiency.AutoSize = True
        Me.lblEfficiency.Location = New System.Drawing.Point(6, 128)
        Me.lblEfficiency.Name = "lblEfficiency"
        Me.lblEfficiency.Size = New System.Drawing.Size(57, 13)
        Me.lblEfficiency.TabIndex = 28
        Me.lblEfficiency.Text = "Efficiency:"
        '
        'lblType
        '
        Me.lblType.AutoSize = True
        Me.lblType.Location = New System.Drawing.Point(6, 48)
        Me.lblType.Name = "lblType"
        Me.lblType.Size = New System.Drawing.Size(79, 13)
        Me.lblType.TabIndex = 1
        Me.lblType.Text = "Antenna Type:"
        '
        'cmbType
        '
        Me.cmbType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbType.FormattingEnabled = True
        Me.cmbType.Location = New System.Drawing.Point(91, 45)
        Me.cmbType.Name = "cmbType"
        Me.cmbType.Size = New System.Drawing.Size(399, 21)
        Me.cmbType.TabIndex = 2
        '
        'err
        '
        Me.err.ContainerControl = Me
        '
        'ctrlAntenna_EarthStation_BuiltIn
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.groupData)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctrlAntenna_EarthStation_BuiltIn"
        Me.Size = New System.Drawing.Size(496, 466)
        Me.groupData.ResumeLayout(False)
        Me.groupData.PerformLayout()
        CType(Me.err, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents groupData As GroupBox
    Friend WithEvents lblType As Label
    Friend WithEvents cmbType As ComboBox
    Friend WithEvents err As ErrorProvider
    Friend WithEvents lblEfficiencyUnit As Label
    Friend WithEvents lblDiameterUnit As Label
    Friend WithEvents txtDiameter As TextBox
    Friend WithEvents lblDiameter As Label
    Friend WithEvents lblBeamwidthUnit As Label
    Friend WithEvents txtBeamwidth As TextBox
    Friend WithEvents lblBeamWidth As Label
    Friend WithEvents lblGainUnit As Label
    Friend WithEvents txtGain As TextBox
    Friend WithEvents lblGain As Label
    Friend WithEvents txtEfficiency As TextBox
    Friend WithEvents lblEfficiency As Label
End Class
