<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrlAntenna_EarthStation_APL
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
        Me.err = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.splitCompatibility = New System.Windows.Forms.SplitContainer()
        Me.tableLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.lblCompatibility = New System.Windows.Forms.Label()
        Me.btnCompatibilityRefresh = New System.Windows.Forms.Button()
        Me.splitMain = New System.Windows.Forms.SplitContainer()
        Me.groupData = New System.Windows.Forms.GroupBox()
        Me.lblEfficiencyUnit = New System.Windows.Forms.Label()
        Me.btnOpenAPL = New System.Windows.Forms.Button()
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
        Me.lblCode = New System.Windows.Forms.Label()
        Me.cmbType = New System.Windows.Forms.ComboBox()
        Me.groupDescription = New System.Windows.Forms.GroupBox()
        Me.lblDirection = New System.Windows.Forms.Label()
        Me.lblPatternDirection = New System.Windows.Forms.Label()
        Me.lblPhi1 = New System.Windows.Forms.Label()
        Me.lblPatternPhi1 = New System.Windows.Forms.Label()
        Me.lblCoefD = New System.Windows.Forms.Label()
        Me.lblPatternCoefD = New System.Windows.Forms.Label()
        Me.lblCoefC = New System.Windows.Forms.Label()
        Me.lblPatternCoefC = New System.Windows.Forms.Label()
        Me.lblCoefB = New System.Windows.Forms.Label()
        Me.lblPatternCoefB = New System.Windows.Forms.Label()
        Me.lblCoefA = New System.Windows.Forms.Label()
        Me.lblPatternCoefA = New System.Windows.Forms.Label()
        Me.lblPatternNonStandard = New System.Windows.Forms.Label()
        Me.lblType = New System.Windows.Forms.Label()
        Me.lblAntennaType = New System.Windows.Forms.Label()
        Me.lblName = New System.Windows.Forms.Label()
        Me.lblPatternName = New System.Windows.Forms.Label()
        Me.lblRevisionDate = New System.Windows.Forms.Label()
        Me.lblPatternRevisionDate = New System.Windows.Forms.Label()
        Me.lblVersion = New System.Windows.Forms.Label()
        Me.lblPatternVersion = New System.Windows.Forms.Label()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.lblPatternDescription = New System.Windows.Forms.Label()
        Me.lblAPLName = New System.Windows.Forms.Label()
        Me.lblAPLPatternName = New System.Windows.Forms.Label()
        CType(Me.err, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.splitCompatibility, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitCompatibility.Panel1.SuspendLayout()
        Me.splitCompatibility.Panel2.SuspendLayout()
        Me.splitCompatibility.SuspendLayout()
        Me.tableLayout.SuspendLayout()
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitMain.Panel1.SuspendLayout()
        Me.splitMain.Panel2.SuspendLayout()
        Me.splitMain.SuspendLayout()
        Me.groupData.SuspendLayout()
        Me.groupDescription.SuspendLayout()
        Me.SuspendLayout()
        '
        'err
        '
        Me.err.ContainerControl = Me
        '
        'splitCompatibility
        '
        Me.splitCompatibility.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitCompatibility.Location = New System.Drawing.Point(0, 0)
        Me.splitCompatibility.Name = "splitCompatibility"
        Me.splitCompatibility.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splitCompatibility.Panel1
        '
        Me.splitCompatibility.Panel1.Controls.Add(Me.tableLayout)
        '
        'splitCompatibility.Panel2
        '
        Me.splitCompatibility.Panel2.Controls.Add(Me.splitMain)
        Me.splitCompatibility.Size = New System.Drawing.Size(1105, 903)
        Me.splitCompatibility.SplitterDistance = 292
        Me.splitCompatibility.TabIndex = 0
        '
        'tableLayout
        '
        Me.tableLayout.ColumnCount = 1
        Me.tableLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tableLayout.Controls.Add(Me.lblCompatibility, 0, 0)
        Me.tableLayout.Controls.Add(Me.btnCompatibilityRefresh, 0, 1)
        Me.tableLayout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tableLayout.Location = New System.Drawing.Point(0, 0)
        Me.tableLayout.Name = "tableLayout"
        Me.tableLayout.RowCount = 2
        Me.tableLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tableLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tableLayout.Size = New System.Drawing.Size(1105, 292)
        Me.tableLayout.TabIndex = 1
        '
        'lblCompatibility
        '
        Me.lblCompatibility.AutoSize = True
        Me.lblCompatibility.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblCompatibility.Location = New System.Drawing.Point(3, 0)
        Me.lblCompatibility.Name = "lblCompatibility"
        Me.lblCompatibility.Size = New System.Drawing.Size(1099, 146)
        Me.lblCompatibility.TabIndex = 0
        Me.lblCompatibility.Text = "<compatibility message>"
        Me.lblCompatibility.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'btnCompatibilityRefresh
        '
        Me.btnCompatibilityRefresh.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnCompatibilityRefresh.Location = New System.Drawing.Point(513, 149)
        Me.btnCompatibilityRefresh.Name = "btnCompatibilityRefresh"
        Me.btnCompatibilityRefresh.Size = New System.Drawing.Size(79, 23)
        Me.btnCompatibilityRefresh.TabIndex = 0
        Me.btnCompatibilityRefresh.Text = "Refresh"
        Me.btnCompatibilityRefresh.UseVisualStyleBackColor = True
        '
        'splitMain
        '
        Me.splitMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitMain.Location = New System.Drawing.Point(0, 0)
        Me.splitMain.Name = "splitMain"
        '
        'splitMain.Panel1
        '
        Me.splitMain.Panel1.Controls.Add(Me.groupData)
        '
        'splitMain.Panel2
        '
        Me.splitMain.Panel2.Controls.Add(Me.groupDescription)
        Me.splitMain.Size = New System.Drawing.Size(1105, 607)
        Me.splitMain.SplitterDistance = 628
        Me.splitMain.TabIndex = 1
        '
        'groupData
        '
        Me.groupData.Controls.Add(Me.lblEfficiencyUnit)
        Me.groupData.Controls.Add(Me.btnOpenAPL)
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
        Me.groupData.Controls.Add(Me.lblCode)
        Me.groupData.Controls.Add(Me.cmbType)
        Me.groupData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.groupData.Location = New System.Drawing.Point(0, 0)
        Me.groupData.Name = "groupData"
        Me.groupData.Size = New System.Drawing.Size(628, 607)
        Me.groupData.TabIndex = 1
        Me.groupData.TabStop = False
        Me.groupData.Text = "Data"
        '
        'lblEfficiencyUnit
        '
        Me.lblEfficiencyUnit.AutoSize = True
        Me.lblEfficiencyUnit.Location = New System.Drawing.Point(190, 128)
        Me.lblEfficiencyUnit.Name = "lblEfficiencyUnit"
        Me.lblEfficiencyUnit.Size = New System.Drawing.Size(27, 21)
        Me.lblEfficiencyUnit.TabIndex = 27
        Me.lblEfficiencyUnit.Text = "%"
        '
        'btnOpenAPL
        '
        Me.btnOpenAPL.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOpenAPL.Location = New System.Drawing.Point(550, 17)
        Me.btnOpenAPL.Name = "btnOpenAPL"
        Me.btnOpenAPL.Size = New System.Drawing.Size(72, 23)
        Me.btnOpenAPL.TabIndex = 3
        Me.btnOpenAPL.Text = "Open APL"
        Me.btnOpenAPL.UseVisualStyleBackColor = True
        '
        'lblDiameterUnit
        '
        Me.lblDiameterUnit.AutoSize = True
        Me.lblDiameterUnit.Location = New System.Drawing.Point(190, 102)
        Me.lblDiameterUnit.Name = "lblDiameterUnit"
        Me.lblDiameterUnit.Size = New System.Drawing.Size(62, 21)
        Me.lblDiameterUnit.TabIndex = 25
        Me.lblDiameterUnit.Text = "metres"
        '
        'txtDiameter
        '
        Me.txtDiameter.Location = New System.Drawing.Point(95, 99)
        Me.txtDiameter.Name = "txtDiameter"
        Me.txtDiameter.Size = New System.Drawing.Size(69, 27)
        Me.txtDiameter.TabIndex = 7
        '
        'lblDiameter
        '
        Me.lblDiameter.AutoSize = True
        Me.lblDiameter.Location = New System.Drawing.Point(10, 102)
        Me.lblDiameter.Name = "lblDiameter"
        Me.lblDiameter.Size = New System.Drawing.Size(79, 21)
        Me.lblDiameter.TabIndex = 23
        Me.lblDiameter.Text = "Diameter"
        '
        'lblBeamwidthUnit
        '
        Me.lblBeamwidthUnit.AutoSize = True
        Me.lblBeamwidthUnit.Location = New System.Drawing.Point(190, 75)
        Me.lblBeamwidthUnit.Name = "lblBeamwidthUnit"
        Me.lblBeamwidthUnit.Size = New System.Drawing.Size(69, 21)
        Me.lblBeamwidthUnit.TabIndex = 19
        Me.lblBeamwidthUnit.Text = "degrees"
        '
        'txtBeamwidth
        '
        Me.txtBeamwidth.Location = New System.Drawing.Point(95, 72)
        Me.txtBeamwidth.Name = "txtBeamwidth"
        Me.txtBeamwidth.Size = New System.Drawing.Size(69, 27)
        Me.txtBeamwidth.TabIndex = 5
        '
        'lblBeamWidth
        '
        Me.lblBeamWidth.AutoSize = True
        Me.lblBeamWidth.Location = New System.Drawing.Point(10, 75)
        Me.lblBeamWidth.Name = "lblBeamWidth"
        Me.lblBeamWidth.Size = New System.Drawing.Size(99, 21)
        Me.lblBeamWidth.TabIndex = 17
        Me.lblBeamWidth.Text = "Beamwidth:"
        '
        'lblGainUnit
        '
        Me.lblGainUnit.AutoSize = True
        Me.lblGainUnit.Location = New System.Drawing.Point(190, 22)
        Me.lblGainUnit.Name = "lblGainUnit"
        Me.lblGainUnit.Size = New System.Drawing.Size(33, 21)
        Me.lblGainUnit.TabIndex = 16
        Me.lblGainUnit.Text = "dBi"
        '
        'txtGain
        '
        Me.txtGain.Location = New System.Drawing.Point(95, 19)
        Me.txtGain.Name = "txtGain"
        Me.txtGain.Size = New System.Drawing.Size(69, 27)
        Me.txtGain.TabIndex = 2
        '
        'lblGain
        '
        Me.lblGain.AutoSize = True
        Me.lblGain.Location = New System.Drawing.Point(10, 22)
        Me.lblGain.Name = "lblGain"
        Me.lblGain.Size = New System.Drawing.Size(125, 21)
        Me.lblGain.TabIndex = 14
        Me.lblGain.Text = "Maximum Gain:"
        '
        'txtEfficiency
        '
        Me.txtEfficiency.Location = New System.Drawing.Point(95, 125)
        Me.txtEfficiency.Name = "txtEfficiency"
        Me.txtEfficiency.Size = New System.Drawing.Size(69, 27)
        Me.txtEfficiency.TabIndex = 8
        '
        'lblEfficiency
        '
        Me.lblEfficiency.AutoSize = True
        Me.lblEfficiency.Location = New System.Drawing.Point(10, 128)
        Me.lblEfficiency.Name = "lblEfficiency"
        Me.lblEfficiency.Size = New System.Drawing.Size(86, 21)
        Me.lblEfficiency.TabIndex = 11
        Me.lblEfficiency.Text = "Efficiency:"
        '
        'lblCode
        '
        Me.lblCode.AutoSize = True
        Me.lblCode.Location = New System.Drawing.Point(10, 48)
        Me.lblCode.Name = "lblCode"
        Me.lblCode.Size = New System.Drawing.Size(120, 21)
        Me.lblCode.TabIndex = 10
        Me.lblCode.Text = "Antenna Code:"
        '
        'cmbType
        '
        Me.cmbType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbType.FormattingEnabled = True
        Me.cmbType.Location = New System.Drawing.Point(95, 45)
        Me.cmbType.Name = "cmbType"
        Me.cmbType.Size = New System.Drawing.Size(69, 29)
        Me.cmbType.TabIndex = 4
        '
        'groupDescription
        '
        Me.groupDescription.Controls.Add(Me.lblDirection)
        Me.groupDescription.Controls.Add(Me.lblPatternDirection)
        Me.groupDescription.Controls.Add(Me.lblPhi1)
        Me.groupDescription.Controls.Add(Me.lblPatternPhi1)
        Me.groupDescription.Controls.Add(Me.lblCoefD)
        Me.groupDescription.Controls.Add(Me.lblPatternCoefD)
        Me.groupDescription.Controls.Add(Me.lblCoefC)
        Me.groupDescription.Controls.Add(Me.lblPatternCoefC)
        Me.groupDescription.Controls.Add(Me.lblCoefB)
        Me.groupDescription.Controls.Add(Me.lblPatternCoefB)
        Me.groupDescription.Controls.Add(Me.lblCoefA)
        Me.groupDescription.Controls.Add(Me.lblPatternCoefA)
        Me.groupDescription.Controls.Add(Me.lblPatternNonStandard)
        Me.groupDescription.Controls.Add(Me.lblType)
        Me.groupDescription.Controls.Add(Me.lblAntennaType)
        Me.groupDescription.Controls.Add(Me.lblName)
        Me.groupDescription.Controls.Add(Me.lblPatternName)
        Me.groupDescription.Controls.Add(Me.lblRevisionDate)
        Me.groupDescription.Controls.Add(Me.lblPatternRevisionDate)
        Me.groupDescription.Controls.Add(Me.lblVersion)
        Me.groupDescription.Controls.Add(Me.lblPatternVersion)
        Me.groupDescription.Controls.Add(Me.lblDescription)
        Me.groupDescription.Controls.Add(Me.lblPatternDescription)
        Me.groupDescription.Controls.Add(Me.lblAPLName)
        Me.groupDescription.Controls.Add(Me.lblAPLPatternName)
        Me.groupDescription.Dock = System.Windows.Forms.DockStyle.Fill
        Me.groupDescription.Location = New System.Drawing.Point(0, 0)
        Me.groupDescription.Name = "groupDescription"
        Me.groupDescription.Size = New System.Drawing.Size(473, 607)
        Me.groupDescription.TabIndex = 0
        Me.groupDescription.TabStop = False
        Me.groupDescription.Text = "Pattern Description"
        '
        'lblDirection
        '
        Me.lblDirection.AutoSize = True
        Me.lblDirection.Location = New System.Drawing.Point(94, 53)
        Me.lblDirection.Name = "lblDirection"
        Me.lblDirection.Size = New System.Drawing.Size(60, 21)
        Me.lblDirection.TabIndex = 46
        Me.lblDirection.Text = "(none)"
        '
        'lblPatternDirection
        '
        Me.lblPatternDirection.AutoSize = True
        Me.lblPatternDirection.Location = New System.Drawing.Point(6, 53)
        Me.lblPatternDirection.Name = "lblPatternDirection"
        Me.lblPatternDirection.Size = New System.Drawing.Size(83, 21)
        Me.lblPatternDirection.TabIndex = 45
        Me.lblPatternDirection.Text = "Direction:"
        '
        'lblPhi1
        '
        Me.lblPhi1.AutoSize = True
        Me.lblPhi1.Location = New System.Drawing.Point(92, 131)
        Me.lblPhi1.Name = "lblPhi1"
        Me.lblPhi1.Size = New System.Drawing.Size(60, 21)
        Me.lblPhi1.TabIndex = 44
        Me.lblPhi1.Text = "(none)"
        '
        'lblPatternPhi1
        '
        Me.lblPatternPhi1.AutoSize = True
        Me.lblPatternPhi1.Location = New System.Drawing.Point(22, 131)
        Me.lblPatternPhi1.Name = "lblPatternPhi1"
        Me.lblPatternPhi1.Size = New System.Drawing.Size(47, 21)
        Me.lblPatternPhi1.TabIndex = 43
        Me.lblPatternPhi1.Text = "Phi1:"
        '
        'lblCoefD
        '
        Me.lblCoefD.AutoSize = True
        Me.lblCoefD.Location = New System.Drawing.Point(92, 118)
        Me.lblCoefD.Name = "lblCoefD"
        Me.lblCoefD.Size = New System.Drawing.Size(60, 21)
        Me.lblCoefD.TabIndex = 42
        Me.lblCoefD.Text = "(none)"
        '
        'lblPatternCoefD
        '
        Me.lblPatternCoefD.AutoSize = True
        Me.lblPatternCoefD.Location = New System.Drawing.Point(22, 118)
        Me.lblPatternCoefD.Name = "lblPatternCoefD"
        Me.lblPatternCoefD.Size = New System.Drawing.Size(61, 21)
        Me.lblPatternCoefD.TabIndex = 41
        Me.lblPatternCoefD.Text = "CoefD:"
        '
        'lblCoefC
        '
        Me.lblCoefC.AutoSize = True
        Me.lblCoefC.Location = New System.Drawing.Point(92, 105)
        Me.lblCoefC.Name = "lblCoefC"
        Me.lblCoefC.Size = New System.Drawing.Size(60, 21)
        Me.lblCoefC.TabIndex = 40
        Me.lblCoefC.Text = "(none)"
        '
        'lblPatternCoefC
        '
        Me.lblPatternCoefC.AutoSize = True
        Me.lblPatternCoefC.Location = New System.Drawing.Point(22, 105)
        Me.lblPatternCoefC.Name = "lblPatternCoefC"
        Me.lblPatternCoefC.Size = New System.Drawing.Size(53, 21)
        Me.lblPatternCoefC.TabIndex = 39
        Me.lblPatternCoefC.Text = "CoefC"
        '
        'lblCoefB
        '
        Me.lblCoefB.AutoSize = True
        Me.lblCoefB.Location = New System.Drawing.Point(92, 92)
        Me.lblCoefB.Name = "lblCoefB"
        Me.lblCoefB.Size = New System.Drawing.Size(60, 21)
        Me.lblCoefB.TabIndex = 38
        Me.lblCoefB.Text = "(none)"
        '
        'lblPatternCoefB
        '
        Me.lblPatternCoefB.AutoSize = True
        Me.lblPatternCoefB.Location = New System.Drawing.Point(22, 92)
        Me.lblPatternCoefB.Name = "lblPatternCoefB"
        Me.lblPatternCoefB.Size = New System.Drawing.Size(59, 21)
        Me.lblPatternCoefB.TabIndex = 37
        Me.lblPatternCoefB.Text = "CoefB:"
        '
        'lblCoefA
        '
        Me.lblCoefA.AutoSize = True
        Me.lblCoefA.Location = New System.Drawing.Point(92, 79)
        Me.lblCoefA.Name = "lblCoefA"
        Me.lblCoefA.Size = New System.Drawing.Size(60, 21)
        Me.lblCoefA.TabIndex = 36
        Me.lblCoefA.Text = "(none)"
        '
        'lblPatternCoefA
        '
        Me.lblPatternCoefA.AutoSize = True
        Me.lblPatternCoefA.Location = New System.Drawing.Point(22, 79)
        Me.lblPatternCoefA.Name = "lblPatternCoefA"
        Me.lblPatternCoefA.Size = New System.Drawing.Size(60, 21)
        Me.lblPatternCoefA.TabIndex = 35
        Me.lblPatternCoefA.Text = "CoefA:"
        '
        'lblPatternNonStandard
        '
        Me.lblPatternNonStandard.AutoSize = True
        Me.lblPatternNonStandard.Location = New System.Drawing.Point(6, 66)
        Me.lblPatternNonStandard.Name = "lblPatternNonStandard"
        Me.lblPatternNonStandard.Size = New System.Drawing.Size(207, 21)
        Me.lblPatternNonStandard.TabIndex = 34
        Me.lblPatternNonStandard.Text = "Non-Standard Parameters:"
        '
        'lblType
        '
        Me.lblType.AutoSize = True
        Me.lblType.Location = New System.Drawing.Point(94, 39)
        Me.lblType.Name = "lblType"
        Me.lblType.Size = New System.Drawing.Size(60, 21)
        Me.lblType.TabIndex = 31
        Me.lblType.Text = "(none)"
        '
        'lblAntennaType
        '
        Me.lblAntennaType.AutoSize = True
        Me.lblAntennaType.Location = New System.Drawing.Point(6, 39)
        Me.lblAntennaType.Name = "lblAntennaType"
        Me.lblAntennaType.Size = New System.Drawing.Size(52, 21)
        Me.lblAntennaType.TabIndex = 30
        Me.lblAntennaType.Text = "Type:"
        '
        'lblName
        '
        Me.lblName.AutoSize = True
        Me.lblName.Location = New System.Drawing.Point(94, 26)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(60, 21)
        Me.lblName.TabIndex = 29
        Me.lblName.Text = "(none)"
        '
        'lblPatternName
        '
        Me.lblPatternName.AutoSize = True
        Me.lblPatternName.Location = New System.Drawing.Point(6, 26)
        Me.lblPatternName.Name = "lblPatternName"
        Me.lblPatternName.Size = New System.Drawing.Size(59, 21)
        Me.lblPatternName.TabIndex = 28
        Me.lblPatternName.Text = "Name:"
        '
        'lblRevisionDate
        '
        Me.lblRevisionDate.AutoSize = True
        Me.lblRevisionDate.Location = New System.Drawing.Point(94, 177)
        Me.lblRevisionDate.Name = "lblRevisionDate"
        Me.lblRevisionDate.Size = New System.Drawing.Size(60, 21)
        Me.lblRevisionDate.TabIndex = 27
        Me.lblRevisionDate.Text = "(none)"
        '
        'lblPatternRevisionDate
        '
        Me.lblPatternRevisionDate.AutoSize = True
        Me.lblPatternRevisionDate.Location = New System.Drawing.Point(6, 176)
        Me.lblPatternRevisionDate.Name = "lblPatternRevisionDate"
        Me.lblPatternRevisionDate.Size = New System.Drawing.Size(119, 21)
        Me.lblPatternRevisionDate.TabIndex = 26
        Me.lblPatternRevisionDate.Text = "Revision Date:"
        '
        'lblVersion
        '
        Me.lblVersion.AutoSize = True
        Me.lblVersion.Location = New System.Drawing.Point(94, 163)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(60, 21)
        Me.lblVersion.TabIndex = 25
        Me.lblVersion.Text = "(none)"
        '
        'lblPatternVersion
        '
        Me.lblPatternVersion.AutoSize = True
        Me.lblPatternVersion.Location = New System.Drawing.Point(6, 163)
        Me.lblPatternVersion.Name = "lblPatternVersion"
        Me.lblPatternVersion.Size = New System.Drawing.Size(130, 21)
        Me.lblPatternVersion.TabIndex = 24
        Me.lblPatternVersion.Text = "Pattern Version:"
        '
        'lblDescription
        '
        Me.lblDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lblDescription.Location = New System.Drawing.Point(94, 190)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(373, 414)
        Me.lblDescription.TabIndex = 23
        Me.lblDescription.Text = "(none)"
        '
        'lblPatternDescription
        '
        Me.lblPatternDescription.AutoSize = True
        Me.lblPatternDescription.Location = New System.Drawing.Point(6, 190)
        Me.lblPatternDescription.Name = "lblPatternDescription"
        Me.lblPatternDescription.Size = New System.Drawing.Size(100, 21)
        Me.lblPatternDescription.TabIndex = 22
        Me.lblPatternDescription.Text = "Description:"
        '
        'lblAPLName
        '
        Me.lblAPLName.AutoSize = True
        Me.lblAPLName.Location = New System.Drawing.Point(94, 150)
        Me.lblAPLName.Name = "lblAPLName"
        Me.lblAPLName.Size = New System.Drawing.Size(60, 21)
        Me.lblAPLName.TabIndex = 16
        Me.lblAPLName.Text = "(none)"
        '
        'lblAPLPatternName
        '
        Me.lblAPLPatternName.AutoSize = True
        Me.lblAPLPatternName.Location = New System.Drawing.Point(6, 150)
        Me.lblAPLPatternName.Name = "lblAPLPatternName"
        Me.lblAPLPatternName.Size = New System.Drawing.Size(92, 21)
        Me.lblAPLPatternName.TabIndex = 15
        Me.lblAPLPatternName.Text = "APL Name:"
        '
        'ctrlAntenna_EarthStation_APL
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 21.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.splitCompatibility)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctrlAntenna_EarthStation_APL"
        Me.Size = New System.Drawing.Size(1105, 903)
        CType(Me.err, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitCompatibility.Panel1.ResumeLayout(False)
        Me.splitCompatibility.Panel2.ResumeLayout(False)
        CType(Me.splitCompatibility, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitCompatibility.ResumeLayout(False)
        Me.tableLayout.ResumeLayout(False)
        Me.tableLayout.PerformLayout()
        Me.splitMain.Panel1.ResumeLayout(False)
        Me.splitMain.Panel2.ResumeLayout(False)
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitMain.ResumeLayout(False)
        Me.groupData.ResumeLayout(False)
        Me.groupData.PerformLayout()
        Me.groupDescription.ResumeLayout(False)
        Me.groupDescription.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents err As System.Windows.Forms.ErrorProvider
    Friend WithEvents splitCompatibility As System.Windows.Forms.SplitContainer
    Friend WithEvents splitMain As System.Windows.Forms.SplitContainer
    Friend WithEvents groupData As System.Windows.Forms.GroupBox
    Friend WithEvents btnOpenAPL As System.Windows.Forms.Button
    Friend WithEvents lblBeamwidthUnit As System.Windows.Forms.Label
    Friend WithEvents txtBeamwidth As System.Windows.Forms.TextBox
    Friend WithEvents lblBeamWidth As System.Windows.Forms.Label
    Friend WithEvents lblGainUnit As System.Windows.Forms.Label
    Friend WithEvents txtGain As System.Windows.Forms.TextBox
    Friend WithEvents lblGain As System.Windows.Forms.Label
    Friend WithEvents lblCode As System.Windows.Forms.Label
    Friend WithEvents cmbType As System.Windows.Forms.ComboBox
    Friend WithEvents groupDescription As System.Windows.Forms.GroupBox
    Friend WithEvents lblDirection As System.Windows.Forms.Label
    Friend WithEvents lblPatternDirection As System.Windows.Forms.Label
    Friend WithEvents lblPhi1 As System.Windows.Forms.Label
    Friend WithEvents lblPatternPhi1 As System.Windows.Forms.Label
    Friend WithEvents lblCoefD As System.Windows.Forms.Label
    Friend WithEvents lblPatternCoefD As System.Windows.Forms.Label
    Friend WithEvents lblCoefC As System.Windows.Forms.Label
    Friend WithEvents lblPatternCoefC As System.Windows.Forms.Label
    Friend WithEvents lblCoefB As System.Windows.Forms.Label
    Friend WithEvents lblPatternCoefB As System.Windows.Forms.Label
    Friend WithEvents lblCoefA As System.Windows.Forms.Label
    Friend WithEvents lblPatternCoefA As System.Windows.Forms.Label
    Friend WithEvents lblPatternNonStandard As System.Windows.Forms.Label
    Friend WithEvents lblType As System.Windows.Forms.Label
    Friend WithEvents lblAntennaType As System.Windows.Forms.Label
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents lblPatternName As System.Windows.Forms.Label
    Friend WithEvents lblRevisionDate As System.Windows.Forms.Label
    Friend WithEvents lblPatternRevisionDate As System.Windows.Forms.Label
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents lblPatternVersion As System.Windows.Forms.Label
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents lblPatternDescription As System.Windows.Forms.Label
    Friend WithEvents lblAPLName As System.Windows.Forms.Label
    Friend WithEvents lblAPLPatternName As System.Windows.Forms.Label
    Friend WithEvents tableLayout As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblCompatibility As System.Windows.Forms.Label
    Friend WithEvents btnCompatibilityRefresh As System.Windows.Forms.Button
    Friend WithEvents lblEfficiencyUnit As System.Windows.Forms.Label
    Friend WithEvents lblDiameterUnit As System.Windows.Forms.Label
    Friend WithEvents txtDiameter As System.Windows.Forms.TextBox
    Friend WithEvents lblDiameter As System.Windows.Forms.Label
    Friend WithEvents txtEfficiency As System.Windows.Forms.TextBox
    Friend WithEvents lblEfficiency As System.Windows.Forms.Label

End Class
