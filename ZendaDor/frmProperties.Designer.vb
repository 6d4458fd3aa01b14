<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProperties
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
        Me.pnlBottom = New System.Windows.Forms.Panel()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnRegister = New System.Windows.Forms.Button()
        Me.tab = New System.Windows.Forms.TabControl()
        Me.tab1 = New System.Windows.Forms.TabPage()
        Me.pnlTab = New System.Windows.Forms.Panel()
        Me.txtTabDescription = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblTabVersion = New System.Windows.Forms.Label()
        Me.lblTabVersionHeader = New System.Windows.Forms.Label()
        Me.picTab = New System.Windows.Forms.PictureBox()
        Me.lblTabType = New System.Windows.Forms.Label()
        Me.lblTabTypeHeader = New System.Windows.Forms.Label()
        Me.txtTabName = New System.Windows.Forms.TextBox()
        Me.pnlOutput = New System.Windows.Forms.Panel()
        Me.lblOutputLocation = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.picOutput = New System.Windows.Forms.PictureBox()
        Me.lblOutputNumChildren = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.lblOutputType = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.txtOutputName = New System.Windows.Forms.TextBox()
        Me.pnlSearchComplex = New System.Windows.Forms.Panel()
        Me.treeSearchDataComplex = New System.Windows.Forms.TreeView()
        Me.btnSearchDescriptionComplex = New System.Windows.Forms.Button()
        Me.picSearchNameComplex = New System.Windows.Forms.PictureBox()
        Me.lblSearchLastRunComplex = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lblSearchRunCountComplex = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.lblSearchLocationComplex = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.lblSearchTypeComplex = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txtSearchNameComplex = New System.Windows.Forms.TextBox()
        Me.pnlSearchSimple = New System.Windows.Forms.Panel()
        Me.lblFieldSimple = New System.Windows.Forms.Label()
        Me.lblFieldHeader = New System.Windows.Forms.Label()
        Me.btnSearchDescriptionSimple = New System.Windows.Forms.Button()
        Me.lblTableSimple = New System.Windows.Forms.Label()
        Me.picSearchNameSimple = New System.Windows.Forms.PictureBox()
        Me.lblSearchLastRunSimple = New System.Windows.Forms.Label()
        Me.lblSearchLastRunHeader = New System.Windows.Forms.Label()
        Me.lblTableHeader = New System.Windows.Forms.Label()
        Me.lblSearchRunCountSimple = New System.Windows.Forms.Label()
        Me.lblSearchRunCountHeader = New System.Windows.Forms.Label()
        Me.lblSearchDefaultNameSimple = New System.Windows.Forms.Label()
        Me.lblSearchDefaultNameHeader = New System.Windows.Forms.Label()
        Me.lblSearchLocationSimple = New System.Windows.Forms.Label()
        Me.lblSearchLocationHeader = New System.Windows.Forms.Label()
        Me.lblSearchTypeSimple = New System.Windows.Forms.Label()
        Me.lblSearchTypeHeader = New System.Windows.Forms.Label()
        Me.txtSearchNameSimple = New System.Windows.Forms.TextBox()
        Me.pnlDB = New System.Windows.Forms.Panel()
        Me.picDBName = New System.Windows.Forms.PictureBox()
        Me.lblDBFileAccessed = New System.Windows.Forms.Label()
        Me.lblDBFileAccessedHeader = New System.Windows.Forms.Label()
        Me.btnDBOpen = New System.Windows.Forms.Button()
        Me.btnDBFilePath = New System.Windows.Forms.Button()
        Me.txtDBFilePath = New System.Windows.Forms.TextBox()
        Me.lblDBFilePath = New System.Windows.Forms.Label()
        Me.lblDBFileModified = New System.Windows.Forms.Label()
        Me.lblDBFileModifiedHeader = New System.Windows.Forms.Label()
        Me.lblDBFileCreated = New System.Windows.Forms.Label()
        Me.lblDBFileCreatedHeader = New System.Windows.Forms.Label()
        Me.lblDBFileSize = New System.Windows.Forms.Label()
        Me.lblDBSizeHeader = New System.Windows.Forms.Label()
        Me.lblDBChildren = New System.Windows.Forms.Label()
        Me.lblDbChildrenHeader = New System.Windows.Forms.Label()
        Me.lblDBType = New System.Windows.Forms.Label()
        Me.lblDBTypeHeader = New System.Windows.Forms.Label()
        Me.txtDBName = New System.Windows.Forms.TextBox()
        Me.tab2 = New System.Windows.Forms.TabPage()
        Me.pnlSearchData = New System.Windows.Forms.Panel()
        Me.treeSearchData = New System.Windows.Forms.TreeView()
        Me.btnSearchDataDescription = New System.Windows.Forms.Button()
        Me.lblSearchDataTimeTaken = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.lblSearchDataEndTime = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.lblTabCreated = New System.Windows.Forms.Label()
        Me.lblTabCreatedHeader = New System.Windows.Forms.Label()
        Me.pnlBottom.SuspendLayout()
        Me.tab.SuspendLayout()
        Me.tab1.SuspendLayout()
        Me.pnlTab.SuspendLayout()
        CType(Me.picTab, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlOutput.SuspendLayout()
        CType(Me.picOutput, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlSearchComplex.SuspendLayout()
        CType(Me.picSearchNameComplex, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlSearchSimple.SuspendLayout()
        CType(Me.picSearchNameSimple, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlDB.SuspendLayout()
        CType(Me.picDBName, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tab2.SuspendLayout()
        Me.pnlSearchData.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlBottom
        '
        Me.pnlBottom.BackColor = System.Drawing.SystemColors.Control
        Me.pnlBottom.Controls.Add(Me.btnCancel)
        Me.pnlBottom.Controls.Add(Me.btnRegister)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 371)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(348, 57)
        Me.pnlBottom.TabIndex = 100
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(12, 19)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(125, 23)
        Me.btnCancel.TabIndex = 101
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnRegister
        '
        Me.btnRegister.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRegister.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnRegister.Location = New System.Drawing.Point(211, 19)
        Me.btnRegister.Name = "btnRegister"
        Me.btnRegister.Size = New System.Drawing.Size(125, 23)
        Me.btnRegister.TabIndex = 102
        Me.btnRegister.Text = "OK"
        Me.btnRegister.UseVisualStyleBackColor = True
        '
        'tab
        '
        Me.tab.Controls.Add(Me.tab1)
        Me.tab.Controls.Add(Me.tab2)
        Me.tab.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tab.Location = New System.Drawing.Point(0, 0)
        Me.tab.Name = "tab"
        Me.tab.SelectedIndex = 0
        Me.tab.Size = New System.Drawing.Size(348, 371)
        Me.tab.TabIndex = 0
        '
        'tab1
        '
        Me.tab1.Controls.Add(Me.pnlTab)
        Me.tab1.Controls.Add(Me.pnlOutput)
        Me.tab1.Controls.Add(Me.pnlSearchComplex)
        Me.tab1.Controls.Add(Me.pnlSearchSimple)
        Me.tab1.Controls.Add(Me.pnlDB)
        Me.tab1.Location = New System.Drawing.Point(4, 22)
        Me.tab1.Name = "tab1"
        Me.tab1.Padding = New System.Windows.Forms.Padding(3)
        Me.tab1.Size = New System.Drawing.Size(340, 345)
        Me.tab1.TabIndex = 0
        Me.tab1.Text = "<Name1>"
        Me.tab1.UseVisualStyleBackColor = True
        '
        'pnlTab
        '
        Me.pnlTab.Controls.Add(Me.lblTabCreated)
        Me.pnlTab.Controls.Add(Me.lblTabCreatedHeader)
        Me.pnlTab.Controls.Add(Me.txtTabDescription)
        Me.pnlTab.Controls.Add(Me.Label1)
        Me.pnlTab.Controls.Add(Me.lblTabVersion)
        Me.pnlTab.Controls.Add(Me.lblTabVersionHeader)
        Me.pnlTab.Controls.Add(Me.picTab)
        Me.pnlTab.Controls.Add(Me.lblTabType)
        Me.pnlTab.Controls.Add(Me.lblTabTypeHeader)
        Me.pnlTab.Controls.Add(Me.txtTabName)
        Me.pnlTab.Location = New System.Drawing.Point(3, 3)
        Me.pnlTab.Name = "pnlTab"
        Me.pnlTab.Size = New System.Drawing.Size(334, 339)
        Me.pnlTab.TabIndex = 4
        Me.pnlTab.Visible = False
        '
        'txtTabDescription
        '
        Me.txtTabDescription.AcceptsReturn = True
        Me.txtTabDescription.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTabDescription.Location = New System.Drawing.Point(92, 143)
        Me.txtTabDescription.Multiline = True
        Me.txtTabDescription.Name = "txtTabDescription"
        Me.txtTabDescription.Size = New System.Drawing.Size(235, 184)
        Me.txtTabDescription.TabIndex = 23
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 146)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(64, 13)
        Me.Label1.TabIndex = 22
        Me.Label1.Text = "Description:"
        '
        'lblTabVersion
        '
        Me.lblTabVersion.AutoSize = True
        Me.lblTabVersion.Location = New System.Drawing.Point(92, 94)
        Me.lblTabVersion.Name = "lblTabVersion"
        Me.lblTabVersion.Size = New System.Drawing.Size(58, 13)
        Me.lblTabVersion.TabIndex = 21
        Me.lblTabVersion.Text = "<version>"
        '
        'lblTabVersionHeader
        '
        Me.lblTabVersionHeader.AutoSize = True
        Me.lblTabVersionHeader.Location = New System.Drawing.Point(9, 94)
        Me.lblTabVersionHeader.Name = "lblTabVersionHeader"
        Me.lblTabVersionHeader.Size = New System.Drawing.Size(46, 13)
        Me.lblTabVersionHeader.TabIndex = 20
        Me.lblTabVersionHeader.Text = "Version:"
        '
        'picTab
        '
        Me.picTab.Location = New System.Drawing.Point(9, 14)
        Me.picTab.Name = "picTab"
        Me.picTab.Size = New System.Drawing.Size(25, 25)
        Me.picTab.TabIndex = 19
        Me.picTab.TabStop = False
        '
        'lblTabType
        '
        Me.lblTabType.AutoSize = True
        Me.lblTabType.Location = New System.Drawing.Point(92, 68)
        Me.lblTabType.Name = "lblTabType"
        Me.lblTabType.Size = New System.Drawing.Size(64, 13)
        Me.lblTabType.TabIndex = 4
        Me.lblTabType.Text = "<tab type>"
        '
        'lblTabTypeHeader
        '
        Me.lblTabTypeHeader.AutoSize = True
        Me.lblTabTypeHeader.Location = New System.Drawing.Point(9, 68)
        Me.lblTabTypeHeader.Name = "lblTabTypeHeader"
        Me.lblTabTypeHeader.Size = New System.Drawing.Size(35, 13)
        Me.lblTabTypeHeader.TabIndex = 3
        Me.lblTabTypeHeader.Text = "Type:"
        '
        'txtTabName
        '
        Me.txtTabName.Location = New System.Drawing.Point(92, 14)
        Me.txtTabName.Name = "txtTabName"
        Me.txtTabName.Size = New System.Drawing.Size(235, 21)
        Me.txtTabName.TabIndex = 1
        Me.txtTabName.TabStop = False
        '
        'pnlOutput
        '
        Me.pnlOutput.Controls.Add(Me.lblOutputLocation)
        Me.pnlOutput.Controls.Add(Me.Label2)
        Me.pnlOutput.Controls.Add(Me.picOutput)
        Me.pnlOutput.Controls.Add(Me.lblOutputNumChildren)
        Me.pnlOutput.Controls.Add(Me.Label16)
        Me.pnlOutput.Controls.Add(Me.lblOutputType)
        Me.pnlOutput.Controls.Add(Me.Label19)
        Me.pnlOutput.Controls.Add(Me.txtOutputName)
        Me.pnlOutput.Location = New System.Drawing.Point(10000, 10000)
        Me.pnlOutput.Name = "pnlOutput"
        Me.pnlOutput.Size = New System.Drawing.Size(334, 339)
        Me.pnlOutput.TabIndex = 3
        Me.pnlOutput.Visible = False
        '
        'lblOutputLocation
        '
        Me.lblOutputLocation.Location = New System.Drawing.Point(91, 147)
        Me.lblOutputLocation.Name = "lblOutputLocation"
        Me.lblOutputLocation.Size = New System.Drawing.Size(237, 45)
        Me.lblOutputLocation.TabIndex = 21
        Me.lblOutputLocation.Text = "<location>"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(7, 147)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(51, 13)
        Me.Label2.TabIndex = 20
        Me.Label2.Text = "Location:"
        '
        'picOutput
        '
        Me.picOutput.Location = New System.Drawing.Point(9, 14)
        Me.picOutput.Name = "picOutput"
        Me.picOutput.Size = New System.Drawing.Size(25, 25)
        Me.picOutput.TabIndex = 19
        Me.picOutput.TabStop = False
        '
        'lblOutputNumChildren
        '
        Me.lblOutputNumChildren.AutoSize = True
        Me.lblOutputNumChildren.Location = New System.Drawing.Point(92, 94)
        Me.lblOutputNumChildren.Name = "lblOutputNumChildren"
        Me.lblOutputNumChildren.Size = New System.Drawing.Size(112, 13)
        Me.lblOutputNumChildren.TabIndex = 6
        Me.lblOutputNumChildren.Text = "<number of children>"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(8, 94)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(50, 13)
        Me.Label16.TabIndex = 5
        Me.Label16.Text = "Children:"
        '
        'lblOutputType
        '
        Me.lblOutputType.AutoSize = True
        Me.lblOutputType.Location = New System.Drawing.Point(92, 68)
        Me.lblOutputType.Name = "lblOutputType"
        Me.lblOutputType.Size = New System.Drawing.Size(80, 13)
        Me.lblOutputType.TabIndex = 4
        Me.lblOutputType.Text = "<output type>"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(9, 68)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(35, 13)
        Me.Label19.TabIndex = 3
        Me.Label19.Text = "Type:"
        '
        'txtOutputName
        '
        Me.txtOutputName.Location = New System.Drawing.Point(92, 14)
        Me.txtOutputName.Name = "txtOutputName"
        Me.txtOutputName.ReadOnly = True
        Me.txtOutputName.Size = New System.Drawing.Size(235, 21)
        Me.txtOutputName.TabIndex = 1
        Me.txtOutputName.TabStop = False
        '
        'pnlSearchComplex
        '
        Me.pnlSearchComplex.Controls.Add(Me.treeSearchDataComplex)
        Me.pnlSearchComplex.Controls.Add(Me.btnSearchDescriptionComplex)
        Me.pnlSearchComplex.Controls.Add(Me.picSearchNameComplex)
        Me.pnlSearchComplex.Controls.Add(Me.lblSearchLastRunComplex)
        Me.pnlSearchComplex.Controls.Add(Me.Label5)
        Me.pnlSearchComplex.Controls.Add(Me.lblSearchRunCountComplex)
        Me.pnlSearchComplex.Controls.Add(Me.Label8)
        Me.pnlSearchComplex.Controls.Add(Me.lblSearchLocationComplex)
        Me.pnlSearchComplex.Controls.Add(Me.Label12)
        Me.pnlSearchComplex.Controls.Add(Me.lblSearchTypeComplex)
        Me.pnlSearchComplex.Controls.Add(Me.Label14)
        Me.pnlSearchComplex.Controls.Add(Me.txtSearchNameComplex)
        Me.pnlSearchComplex.Location = New System.Drawing.Point(1000, 1000)
        Me.pnlSearchComplex.Name = "pnlSearchComplex"
        Me.pnlSearchComplex.Size = New System.Drawing.Size(334, 339)
        Me.pnlSearchComplex.TabIndex = 2
        Me.pnlSearchComplex.Visible = False
        '
        'treeSearchDataComplex
        '
        Me.treeSearchDataComplex.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.treeSearchDataComplex.Location = New System.Drawing.Point(8, 226)
        Me.treeSearchDataComplex.Name = "treeSearchDataComplex"
        Me.treeSearchDataComplex.Size = New System.Drawing.Size(291, 110)
        Me.treeSearchDataComplex.TabIndex = 2
        '
        'btnSearchDescriptionComplex
        '
        Me.btnSearchDescriptionComplex.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSearchDescriptionComplex.Enabled = False
        Me.btnSearchDescriptionComplex.Image = My.Resources.Resources.help
        Me.btnSearchDescriptionComplex.Location = New System.Drawing.Point(305, 226)
        Me.btnSearchDescriptionComplex.Name = "btnSearchDescriptionComplex"
        Me.btnSearchDescriptionComplex.Size = New System.Drawing.Size(22, 22)
        Me.btnSearchDescriptionComplex.TabIndex = 3
        Me.btnSearchDescriptionComplex.UseVisualStyleBackColor = True
        '
        'picSearchNameComplex
        '
        Me.picSearchNameComplex.Location = New System.Drawing.Point(8, 14)
        Me.picSearchNameComplex.Name = "picSearchNameComplex"
        Me.picSearchNameComplex.Size = New System.Drawing.Size(25, 25)
        Me.picSearchNameComplex.TabIndex = 19
        Me.picSearchNameComplex.TabStop = False
        '
        'lblSearchLastRunComplex
        '
        Me.lblSearchLastRunComplex.AutoSize = True
        Me.lblSearchLastRunComplex.Location = New System.Drawing.Point(92, 179)
        Me.lblSearchLastRunComplex.Name = "lblSearchLastRunComplex"
        Me.lblSearchLastRunComplex.Size = New System.Drawing.Size(56, 13)
        Me.lblSearchLastRunComplex.TabIndex = 18
        Me.lblSearchLastRunComplex.Text = "<lastrun>"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(7, 179)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(53, 13)
        Me.Label5.TabIndex = 17
        Me.Label5.Text = "Last Run:"
        '
        'lblSearchRunCountComplex
        '
        Me.lblSearchRunCountComplex.AutoSize = True
        Me.lblSearchRunCountComplex.Location = New System.Drawing.Point(92, 153)
        Me.lblSearchRunCountComplex.Name = "lblSearchRunCountComplex"
        Me.lblSearchRunCountComplex.Size = New System.Drawing.Size(69, 13)
        Me.lblSearchRunCountComplex.TabIndex = 12
        Me.lblSearchRunCountComplex.Text = "<run count>"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(7, 153)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(62, 13)
        Me.Label8.TabIndex = 11
        Me.Label8.Text = "Run Count:"
        '
        'lblSearchLocationComplex
        '
        Me.lblSearchLocationComplex.Location = New System.Drawing.Point(92, 94)
        Me.lblSearchLocationComplex.Name = "lblSearchLocationComplex"
        Me.lblSearchLocationComplex.Size = New System.Drawing.Size(237, 45)
        Me.lblSearchLocationComplex.TabIndex = 6
        Me.lblSearchLocationComplex.Text = "<location>"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(8, 94)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(51, 13)
        Me.Label12.TabIndex = 5
        Me.Label12.Text = "Location:"
        '
        'lblSearchTypeComplex
        '
        Me.lblSearchTypeComplex.AutoSize = True
        Me.lblSearchTypeComplex.Location = New System.Drawing.Point(92, 68)
        Me.lblSearchTypeComplex.Name = "lblSearchTypeComplex"
        Me.lblSearchTypeComplex.Size = New System.Drawing.Size(60, 13)
        Me.lblSearchTypeComplex.TabIndex = 4
        Me.lblSearchTypeComplex.Text = "<db type>"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(9, 68)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(35, 13)
        Me.Label14.TabIndex = 3
        Me.Label14.Text = "Type:"
        '
        'txtSearchNameComplex
        '
        Me.txtSearchNameComplex.Location = New System.Drawing.Point(92, 14)
        Me.txtSearchNameComplex.Name = "txtSearchNameComplex"
        Me.txtSearchNameComplex.Size = New System.Drawing.Size(235, 21)
        Me.txtSearchNameComplex.TabIndex = 1
        '
        'pnlSearchSimple
        '
        Me.pnlSearchSimple.Controls.Add(Me.lblFieldSimple)
        Me.pnlSearchSimple.Controls.Add(Me.lblFieldHeader)
        Me.pnlSearchSimple.Controls.Add(Me.btnSearchDescriptionSimple)
        Me.pnlSearchSimple.Controls.Add(Me.lblTableSimple)
        Me.pnlSearchSimple.Controls.Add(Me.picSearchNameSimple)
        Me.pnlSearchSimple.Controls.Add(Me.lblSearchLastRunSimple)
        Me.pnlSearchSimple.Controls.Add(Me.lblSearchLastRunHeader)
        Me.pnlSearchSimple.Controls.Add(Me.lblTableHeader)
        Me.pnlSearchSimple.Controls.Add(Me.lblSearchRunCountSimple)
        Me.pnlSearchSimple.Controls.Add(Me.lblSearchRunCountHeader)
        Me.pnlSearchSimple.Controls.Add(Me.lblSearchDefaultNameSimple)
        Me.pnlSearchSimple.Controls.Add(Me.lblSearchDefaultNameHeader)
        Me.pnlSearchSimple.Controls.Add(Me.lblSearchLocationSimple)
        Me.pnlSearchSimple.Controls.Add(Me.lblSearchLocationHeader)
        Me.pnlSearchSimple.Controls.Add(Me.lblSearchTypeSimple)
        Me.pnlSearchSimple.Controls.Add(Me.lblSearchTypeHeader)
        Me.pnlSearchSimple.Controls.Add(Me.txtSearchNameSimple)
        Me.pnlSearchSimple.Location = New System.Drawing.Point(1000, 1000)
        Me.pnlSearchSimple.Name = "pnlSearchSimple"
        Me.pnlSearchSimple.Size = New System.Drawing.Size(334, 339)
        Me.pnlSearchSimple.TabIndex = 1
        Me.pnlSearchSimple.Visible = False
        '
        'lblFieldSimple
        '
        Me.lblFieldSimple.AutoSize = True
        Me.lblFieldSimple.Location = New System.Drawing.Point(92, 300)
        Me.lblFieldSimple.Name = "lblFieldSimple"
        Me.lblFieldSimple.Size = New System.Drawing.Size(43, 13)
        Me.lblFieldSimple.TabIndex = 34
        Me.lblFieldSimple.Text = "<field>"
        '
        'lblFieldHeader
        '
        Me.lblFieldHeader.AutoSize = True
        Me.lblFieldHeader.Location = New System.Drawing.Point(9, 300)
        Me.lblFieldHeader.Name = "lblFieldHeader"
        Me.lblFieldHeader.Size = New System.Drawing.Size(63, 13)
        Me.lblFieldHeader.TabIndex = 33
        Me.lblFieldHeader.Text = "Field Name:"
        '
        'btnSearchDescriptionSimple
        '
        Me.btnSearchDescriptionSimple.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSearchDescriptionSimple.Image = My.Resources.Resources.help
        Me.btnSearchDescriptionSimple.Location = New System.Drawing.Point(305, 269)
        Me.btnSearchDescriptionSimple.Name = "btnSearchDescriptionSimple"
        Me.btnSearchDescriptionSimple.Size = New System.Drawing.Size(22, 22)
        Me.btnSearchDescriptionSimple.TabIndex = 5
        Me.btnSearchDescriptionSimple.UseVisualStyleBackColor = True
        '
        'lblTableSimple
        '
        Me.lblTableSimple.AutoSize = True
        Me.lblTableSimple.Location = New System.Drawing.Point(92, 274)
        Me.lblTableSimple.Name = "lblTableSimple"
        Me.lblTableSimple.Size = New System.Drawing.Size(47, 13)
        Me.lblTableSimple.TabIndex = 20
        Me.lblTableSimple.Text = "<table>"
        '
        'picSearchNameSimple
        '
        Me.picSearchNameSimple.Location = New System.Drawing.Point(8, 14)
        Me.picSearchNameSimple.Name = "picSearchNameSimple"
        Me.picSearchNameSimple.Size = New System.Drawing.Size(25, 25)
        Me.picSearchNameSimple.TabIndex = 19
        Me.picSearchNameSimple.TabStop = False
        '
        'lblSearchLastRunSimple
        '
        Me.lblSearchLastRunSimple.AutoSize = True
        Me.lblSearchLastRunSimple.Location = New System.Drawing.Point(92, 179)
        Me.lblSearchLastRunSimple.Name = "lblSearchLastRunSimple"
        Me.lblSearchLastRunSimple.Size = New System.Drawing.Size(56, 13)
        Me.lblSearchLastRunSimple.TabIndex = 18
        Me.lblSearchLastRunSimple.Text = "<lastrun>"
        '
        'lblSearchLastRunHeader
        '
        Me.lblSearchLastRunHeader.AutoSize = True
        Me.lblSearchLastRunHeader.Location = New System.Drawing.Point(7, 179)
        Me.lblSearchLastRunHeader.Name = "lblSearchLastRunHeader"
        Me.lblSearchLastRunHeader.Size = New System.Drawing.Size(53, 13)
        Me.lblSearchLastRunHeader.TabIndex = 17
        Me.lblSearchLastRunHeader.Text = "Last Run:"
        '
        'lblTableHeader
        '
        Me.lblTableHeader.AutoSize = True
        Me.lblTableHeader.Location = New System.Drawing.Point(9, 274)
        Me.lblTableHeader.Name = "lblTableHeader"
        Me.lblTableHeader.Size = New System.Drawing.Size(67, 13)
        Me.lblTableHeader.TabIndex = 13
        Me.lblTableHeader.Text = "Table Name:"
        '
        'lblSearchRunCountSimple
        '
        Me.lblSearchRunCountSimple.AutoSize = True
        Me.lblSearchRunCountSimple.Location = New System.Drawing.Point(92, 153)
        Me.lblSearchRunCountSimple.Name = "lblSearchRunCountSimple"
        Me.lblSearchRunCountSimple.Size = New System.Drawing.Size(69, 13)
        Me.lblSearchRunCountSimple.TabIndex = 12
        Me.lblSearchRunCountSimple.Text = "<run count>"
        '
        'lblSearchRunCountHeader
        '
        Me.lblSearchRunCountHeader.AutoSize = True
        Me.lblSearchRunCountHeader.Location = New System.Drawing.Point(7, 153)
        Me.lblSearchRunCountHeader.Name = "lblSearchRunCountHeader"
        Me.lblSearchRunCountHeader.Size = New System.Drawing.Size(62, 13)
        Me.lblSearchRunCountHeader.TabIndex = 11
        Me.lblSearchRunCountHeader.Text = "Run Count:"
        '
        'lblSearchDefaultNameSimple
        '
        Me.lblSearchDefaultNameSimple.AutoSize = True
        Me.lblSearchDefaultNameSimple.Location = New System.Drawing.Point(92, 226)
        Me.lblSearchDefaultNameSimple.Name = "lblSearchDefaultNameSimple"
        Me.lblSearchDefaultNameSimple.Size = New System.Drawing.Size(86, 13)
        Me.lblSearchDefaultNameSimple.TabIndex = 8
        Me.lblSearchDefaultNameSimple.Text = "<default name>"
        '
        'lblSearchDefaultNameHeader
        '
        Me.lblSearchDefaultNameHeader.AutoSize = True
        Me.lblSearchDefaultNameHeader.Location = New System.Drawing.Point(9, 226)
        Me.lblSearchDefaultNameHeader.Name = "lblSearchDefaultNameHeader"
        Me.lblSearchDefaultNameHeader.Size = New System.Drawing.Size(76, 13)
        Me.lblSearchDefaultNameHeader.TabIndex = 7
        Me.lblSearchDefaultNameHeader.Text = "Default Name:"
        '
        'lblSearchLocationSimple
        '
        Me.lblSearchLocationSimple.Location = New System.Drawing.Point(92, 94)
        Me.lblSearchLocationSimple.Name = "lblSearchLocationSimple"
        Me.lblSearchLocationSimple.Size = New System.Drawing.Size(237, 45)
        Me.lblSearchLocationSimple.TabIndex = 6
        Me.lblSearchLocationSimple.Text = "<location>"
        '
        'lblSearchLocationHeader
        '
        Me.lblSearchLocationHeader.AutoSize = True
        Me.lblSearchLocationHeader.Location = New System.Drawing.Point(8, 94)
        Me.lblSearchLocationHeader.Name = "lblSearchLocationHeader"
        Me.lblSearchLocationHeader.Size = New System.Drawing.Size(51, 13)
        Me.lblSearchLocationHeader.TabIndex = 5
        Me.lblSearchLocationHeader.Text = "Location:"
        '
        'lblSearchTypeSimple
        '
        Me.lblSearchTypeSimple.AutoSize = True
        Me.lblSearchTypeSimple.Location = New System.Drawing.Point(92, 68)
        Me.lblSearchTypeSimple.Name = "lblSearchTypeSimple"
        Me.lblSearchTypeSimple.Size = New System.Drawing.Size(60, 13)
        Me.lblSearchTypeSimple.TabIndex = 4
        Me.lblSearchTypeSimple.Text = "<db type>"
        '
        'lblSearchTypeHeader
        '
        Me.lblSearchTypeHeader.AutoSize = True
        Me.lblSearchTypeHeader.Location = New System.Drawing.Point(9, 68)
        Me.lblSearchTypeHeader.Name = "lblSearchTypeHeader"
        Me.lblSearchTypeHeader.Size = New System.Drawing.Size(35, 13)
        Me.lblSearchTypeHeader.TabIndex = 3
        Me.lblSearchTypeHeader.Text = "Type:"
        '
        'txtSearchNameSimple
        '
        Me.txtSearchNameSimple.Location = New System.Drawing.Point(92, 14)
        Me.txtSearchNameSimple.Name = "txtSearchNameSimple"
        Me.txtSearchNameSimple.Size = New System.Drawing.Size(235, 21)
        Me.txtSearchNameSimple.TabIndex = 4
        '
        'pnlDB
        '
        Me.pnlDB.Controls.Add(Me.picDBName)
        Me.pnlDB.Controls.Add(Me.lblDBFileAccessed)
        Me.pnlDB.Controls.Add(Me.lblDBFileAccessedHeader)
        Me.pnlDB.Controls.Add(Me.btnDBOpen)
        Me.pnlDB.Controls.Add(Me.btnDBFilePath)
        Me.pnlDB.Controls.Add(Me.txtDBFilePath)
        Me.pnlDB.Controls.Add(Me.lblDBFilePath)
        Me.pnlDB.Controls.Add(Me.lblDBFileModified)
        Me.pnlDB.Controls.Add(Me.lblDBFileModifiedHeader)
        Me.pnlDB.Controls.Add(Me.lblDBFileCreated)
        Me.pnlDB.Controls.Add(Me.lblDBFileCreatedHeader)
        Me.pnlDB.Controls.Add(Me.lblDBFileSize)
        Me.pnlDB.Controls.Add(Me.lblDBSizeHeader)
        Me.pnlDB.Controls.Add(Me.lblDBChildren)
        Me.pnlDB.Controls.Add(Me.lblDbChildrenHeader)
        Me.pnlDB.Controls.Add(Me.lblDBType)
        Me.pnlDB.Controls.Add(Me.lblDBTypeHeader)
        Me.pnlDB.Controls.Add(Me.txtDBName)
        Me.pnlDB.Location = New System.Drawing.Point(1000, 1000)
        Me.pnlDB.Name = "pnlDB"
        Me.pnlDB.Size = New System.Drawing.Size(334, 339)
        Me.pnlDB.TabIndex = 0
        Me.pnlDB.Visible = False
        '
        'picDBName
        '
        Me.picDBName.Location = New System.Drawing.Point(9, 14)
        Me.picDBName.Name = "picDBName"
        Me.picDBName.Size = New System.Drawing.Size(25, 25)
        Me.picDBName.TabIndex = 19
        Me.picDBName.TabStop = False
        '
        'lblDBFileAccessed
        '
        Me.lblDBFileAccessed.AutoSize = True
        Me.lblDBFileAccessed.Location = New System.Drawing.Point(92, 217)
        Me.lblDBFileAccessed.Name = "lblDBFileAccessed"
        Me.lblDBFileAccessed.Size = New System.Drawing.Size(67, 13)
        Me.lblDBFileAccessed.TabIndex = 18
        Me.lblDBFileAccessed.Text = "<accessed>"
        '
        'lblDBFileAccessedHeader
        '
        Me.lblDBFileAccessedHeader.AutoSize = True
        Me.lblDBFileAccessedHeader.Location = New System.Drawing.Point(9, 217)
        Me.lblDBFileAccessedHeader.Name = "lblDBFileAccessedHeader"
        Me.lblDBFileAccessedHeader.Size = New System.Drawing.Size(56, 13)
        Me.lblDBFileAccessedHeader.TabIndex = 17
        Me.lblDBFileAccessedHeader.Text = "Accessed:"
        '
        'btnDBOpen
        '
        Me.btnDBOpen.Location = New System.Drawing.Point(303, 279)
        Me.btnDBOpen.Name = "btnDBOpen"
        Me.btnDBOpen.Size = New System.Drawing.Size(25, 25)
        Me.btnDBOpen.TabIndex = 16
        Me.btnDBOpen.UseVisualStyleBackColor = True
        '
        'btnDBFilePath
        '
        Me.btnDBFilePath.Image = My.Resources.Resources.browse
        Me.btnDBFilePath.Location = New System.Drawing.Point(303, 248)
        Me.btnDBFilePath.Name = "btnDBFilePath"
        Me.btnDBFilePath.Size = New System.Drawing.Size(25, 25)
        Me.btnDBFilePath.TabIndex = 15
        Me.btnDBFilePath.UseVisualStyleBackColor = True
        '
        'txtDBFilePath
        '
        Me.txtDBFilePath.Location = New System.Drawing.Point(92, 248)
        Me.txtDBFilePath.Multiline = True
        Me.txtDBFilePath.Name = "txtDBFilePath"
        Me.txtDBFilePath.ReadOnly = True
        Me.txtDBFilePath.Size = New System.Drawing.Size(205, 56)
        Me.txtDBFilePath.TabIndex = 14
        Me.txtDBFilePath.Text = "<file path>"
        '
        'lblDBFilePath
        '
        Me.lblDBFilePath.AutoSize = True
        Me.lblDBFilePath.Location = New System.Drawing.Point(9, 251)
        Me.lblDBFilePath.Name = "lblDBFilePath"
        Me.lblDBFilePath.Size = New System.Drawing.Size(51, 13)
        Me.lblDBFilePath.TabIndex = 13
        Me.lblDBFilePath.Text = "Location:"
        '
        'lblDBFileModified
        '
        Me.lblDBFileModified.AutoSize = True
        Me.lblDBFileModified.Location = New System.Drawing.Point(92, 191)
        Me.lblDBFileModified.Name = "lblDBFileModified"
        Me.lblDBFileModified.Size = New System.Drawing.Size(63, 13)
        Me.lblDBFileModified.TabIndex = 12
        Me.lblDBFileModified.Text = "<modified>"
        '
        'lblDBFileModifiedHeader
        '
        Me.lblDBFileModifiedHeader.AutoSize = True
        Me.lblDBFileModifiedHeader.Location = New System.Drawing.Point(9, 191)
        Me.lblDBFileModifiedHeader.Name = "lblDBFileModifiedHeader"
        Me.lblDBFileModifiedHeader.Size = New System.Drawing.Size(51, 13)
        Me.lblDBFileModifiedHeader.TabIndex = 11
        Me.lblDBFileModifiedHeader.Text = "Modified:"
        '
        'lblDBFileCreated
        '
        Me.lblDBFileCreated.AutoSize = True
        Me.lblDBFileCreated.Location = New System.Drawing.Point(92, 163)
        Me.lblDBFileCreated.Name = "lblDBFileCreated"
        Me.lblDBFileCreated.Size = New System.Drawing.Size(60, 13)
        Me.lblDBFileCreated.TabIndex = 10
        Me.lblDBFileCreated.Text = "<created>"
        '
        'lblDBFileCreatedHeader
        '
        Me.lblDBFileCreatedHeader.AutoSize = True
        Me.lblDBFileCreatedHeader.Location = New System.Drawing.Point(9, 163)
        Me.lblDBFileCreatedHeader.Name = "lblDBFileCreatedHeader"
        Me.lblDBFileCreatedHeader.Size = New System.Drawing.Size(50, 13)
        Me.lblDBFileCreatedHeader.TabIndex = 9
        Me.lblDBFileCreatedHeader.Text = "Created:"
        '
        'lblDBFileSize
        '
        Me.lblDBFileSize.AutoSize = True
        Me.lblDBFileSize.Location = New System.Drawing.Point(92, 137)
        Me.lblDBFileSize.Name = "lblDBFileSize"
        Me.lblDBFileSize.Size = New System.Drawing.Size(58, 13)
        Me.lblDBFileSize.TabIndex = 8
        Me.lblDBFileSize.Text = "<file size>"
        '
        'lblDBSizeHeader
        '
        Me.lblDBSizeHeader.AutoSize = True
        Me.lblDBSizeHeader.Location = New System.Drawing.Point(9, 137)
        Me.lblDBSizeHeader.Name = "lblDBSizeHeader"
        Me.lblDBSizeHeader.Size = New System.Drawing.Size(49, 13)
        Me.lblDBSizeHeader.TabIndex = 7
        Me.lblDBSizeHeader.Text = "File Size:"
        '
        'lblDBChildren
        '
        Me.lblDBChildren.AutoSize = True
        Me.lblDBChildren.Location = New System.Drawing.Point(92, 94)
        Me.lblDBChildren.Name = "lblDBChildren"
        Me.lblDBChildren.Size = New System.Drawing.Size(112, 13)
        Me.lblDBChildren.TabIndex = 6
        Me.lblDBChildren.Text = "<number of children>"
        '
        'lblDbChildrenHeader
        '
        Me.lblDbChildrenHeader.AutoSize = True
        Me.lblDbChildrenHeader.Location = New System.Drawing.Point(8, 94)
        Me.lblDbChildrenHeader.Name = "lblDbChildrenHeader"
        Me.lblDbChildrenHeader.Size = New System.Drawing.Size(50, 13)
        Me.lblDbChildrenHeader.TabIndex = 5
        Me.lblDbChildrenHeader.Text = "Children:"
        '
        'lblDBType
        '
        Me.lblDBType.AutoSize = True
        Me.lblDBType.Location = New System.Drawing.Point(92, 68)
        Me.lblDBType.Name = "lblDBType"
        Me.lblDBType.Size = New System.Drawing.Size(60, 13)
        Me.lblDBType.TabIndex = 4
        Me.lblDBType.Text = "<db type>"
        '
        'lblDBTypeHeader
        '
        Me.lblDBTypeHeader.AutoSize = True
        Me.lblDBTypeHeader.Location = New System.Drawing.Point(9, 68)
        Me.lblDBTypeHeader.Name = "lblDBTypeHeader"
        Me.lblDBTypeHeader.Size = New System.Drawing.Size(35, 13)
        Me.lblDBTypeHeader.TabIndex = 3
        Me.lblDBTypeHeader.Text = "Type:"
        '
        'txtDBName
        '
        Me.txtDBName.Location = New System.Drawing.Point(92, 14)
        Me.txtDBName.Name = "txtDBName"
        Me.txtDBName.Size = New System.Drawing.Size(235, 21)
        Me.txtDBName.TabIndex = 1
        '
        'tab2
        '
        Me.tab2.Controls.Add(Me.pnlSearchData)
        Me.tab2.Location = New System.Drawing.Point(4, 22)
        Me.tab2.Name = "tab2"
        Me.tab2.Size = New System.Drawing.Size(340, 345)
        Me.tab2.TabIndex = 1
        Me.tab2.Text = "<Name2>"
        Me.tab2.UseVisualStyleBackColor = True
        '
        'pnlSearchData
        '
        Me.pnlSearchData.Controls.Add(Me.treeSearchData)
        Me.pnlSearchData.Controls.Add(Me.btnSearchDataDescription)
        Me.pnlSearchData.Controls.Add(Me.lblSearchDataTimeTaken)
        Me.pnlSearchData.Controls.Add(Me.Label15)
        Me.pnlSearchData.Controls.Add(Me.lblSearchDataEndTime)
        Me.pnlSearchData.Controls.Add(Me.Label17)
        Me.pnlSearchData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlSearchData.Location = New System.Drawing.Point(0, 0)
        Me.pnlSearchData.Name = "pnlSearchData"
        Me.pnlSearchData.Size = New System.Drawing.Size(340, 345)
        Me.pnlSearchData.TabIndex = 1
        Me.pnlSearchData.Visible = False
        '
        'treeSearchData
        '
        Me.treeSearchData.Location = New System.Drawing.Point(11, 97)
        Me.treeSearchData.Name = "treeSearchData"
        Me.treeSearchData.Size = New System.Drawing.Size(291, 245)
        Me.treeSearchData.TabIndex = 6
        '
        'btnSearchDataDescription
        '
        Me.btnSearchDataDescription.Enabled = False
        Me.btnSearchDataDescription.Image = My.Resources.Resources.help
        Me.btnSearchDataDescription.Location = New System.Drawing.Point(308, 97)
        Me.btnSearchDataDescription.Name = "btnSearchDataDescription"
        Me.btnSearchDataDescription.Size = New System.Drawing.Size(22, 22)
        Me.btnSearchDataDescription.TabIndex = 7
        Me.btnSearchDataDescription.UseVisualStyleBackColor = True
        '
        'lblSearchDataTimeTaken
        '
        Me.lblSearchDataTimeTaken.AutoSize = True
        Me.lblSearchDataTimeTaken.Location = New System.Drawing.Point(92, 46)
        Me.lblSearchDataTimeTaken.Name = "lblSearchDataTimeTaken"
        Me.lblSearchDataTimeTaken.Size = New System.Drawing.Size(108, 13)
        Me.lblSearchDataTimeTaken.TabIndex = 6
        Me.lblSearchDataTimeTaken.Text = "<search time taken>"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(10, 46)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(65, 13)
        Me.Label15.TabIndex = 5
        Me.Label15.Text = "Time Taken:"
        '
        'lblSearchDataEndTime
        '
        Me.lblSearchDataEndTime.AutoSize = True
        Me.lblSearchDataEndTime.Location = New System.Drawing.Point(92, 19)
        Me.lblSearchDataEndTime.Name = "lblSearchDataEndTime"
        Me.lblSearchDataEndTime.Size = New System.Drawing.Size(99, 13)
        Me.lblSearchDataEndTime.TabIndex = 4
        Me.lblSearchDataEndTime.Text = "<end search time>"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(9, 19)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(69, 13)
        Me.Label17.TabIndex = 3
        Me.Label17.Text = "Search Time:"
        '
        'lblTabCreated
        '
        Me.lblTabCreated.AutoSize = True
        Me.lblTabCreated.Location = New System.Drawing.Point(92, 120)
        Me.lblTabCreated.Name = "lblTabCreated"
        Me.lblTabCreated.Size = New System.Drawing.Size(85, 13)
        Me.lblTabCreated.TabIndex = 25
        Me.lblTabCreated.Text = "<date created>"
        '
        'lblTabCreatedHeader
        '
        Me.lblTabCreatedHeader.AutoSize = True
        Me.lblTabCreatedHeader.Location = New System.Drawing.Point(9, 120)
        Me.lblTabCreatedHeader.Name = "lblTabCreatedHeader"
        Me.lblTabCreatedHeader.Size = New System.Drawing.Size(76, 13)
        Me.lblTabCreatedHeader.TabIndex = 24
        Me.lblTabCreatedHeader.Text = "Date Created:"
        '
        'frmProperties
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(348, 428)
        Me.Controls.Add(Me.tab)
        Me.Controls.Add(Me.pnlBottom)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmProperties"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "<Title>"
        Me.pnlBottom.ResumeLayout(False)
        Me.tab.ResumeLayout(False)
        Me.tab1.ResumeLayout(False)
        Me.pnlTab.ResumeLayout(False)
        Me.pnlTab.PerformLayout()
        CType(Me.picTab, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlOutput.ResumeLayout(False)
        Me.pnlOutput.PerformLayout()
        CType(Me.picOutput, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlSearchComplex.ResumeLayout(False)
        Me.pnlSearchComplex.PerformLayout()
        CType(Me.picSearchNameComplex, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlSearchSimple.ResumeLayout(False)
        Me.pnlSearchSimple.PerformLayout()
        CType(Me.picSearchNameSimple, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlDB.ResumeLayout(False)
        Me.pnlDB.PerformLayout()
        CType(Me.picDBName, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tab2.ResumeLayout(False)
        Me.pnlSearchData.ResumeLayout(False)
        Me.pnlSearchData.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnRegister As System.Windows.Forms.Button
    Friend WithEvents tab As System.Windows.Forms.TabControl
    Friend WithEvents tab1 As System.Windows.Forms.TabPage
    Friend WithEvents pnlDB As System.Windows.Forms.Panel
    Friend WithEvents txtDBName As System.Windows.Forms.TextBox
    Friend WithEvents btnDBFilePath As System.Windows.Forms.Button
    Friend WithEvents txtDBFilePath As System.Windows.Forms.TextBox
    Friend WithEvents lblDBFilePath As System.Windows.Forms.Label
    Friend WithEvents lblDBFileModified As System.Windows.Forms.Label
    Friend WithEvents lblDBFileModifiedHeader As System.Windows.Forms.Label
    Friend WithEvents lblDBFileCreated As System.Windows.Forms.Label
    Friend WithEvents lblDBFileCreatedHeader As System.Windows.Forms.Label
    Friend WithEvents lblDBFileSize As System.Windows.Forms.Label
    Friend WithEvents lblDBSizeHeader As System.Windows.Forms.Label
    Friend WithEvents lblDBChildren As System.Windows.Forms.Label
    Friend WithEvents lblDbChildrenHeader As System.Windows.Forms.Label
    Friend WithEvents lblDBType As System.Windows.Forms.Label
    Friend WithEvents lblDBTypeHeader As System.Windows.Forms.Label
    Friend WithEvents btnDBOpen As System.Windows.Forms.Button
    Friend WithEvents lblDBFileAccessed As System.Windows.Forms.Label
    Friend WithEvents lblDBFileAccessedHeader As System.Windows.Forms.Label
    Friend WithEvents picDBName As System.Windows.Forms.PictureBox
    Friend WithEvents pnlSearchSimple As System.Windows.Forms.Panel
    Friend WithEvents lblTableSimple As System.Windows.Forms.Label
    Friend WithEvents picSearchNameSimple As System.Windows.Forms.PictureBox
    Friend WithEvents lblSearchLastRunSimple As System.Windows.Forms.Label
    Friend WithEvents lblSearchLastRunHeader As System.Windows.Forms.Label
    Friend WithEvents lblTableHeader As System.Windows.Forms.Label
    Friend WithEvents lblSearchRunCountSimple As System.Windows.Forms.Label
    Friend WithEvents lblSearchRunCountHeader As System.Windows.Forms.Label
    Friend WithEvents lblSearchDefaultNameSimple As System.Windows.Forms.Label
    Friend WithEvents lblSearchDefaultNameHeader As System.Windows.Forms.Label
    Friend WithEvents lblSearchLocationSimple As System.Windows.Forms.Label
    Friend WithEvents lblSearchLocationHeader As System.Windows.Forms.Label
    Friend WithEvents lblSearchTypeSimple As System.Windows.Forms.Label
    Friend WithEvents lblSearchTypeHeader As System.Windows.Forms.Label
    Friend WithEvents txtSearchNameSimple As System.Windows.Forms.TextBox
    Friend WithEvents btnSearchDescriptionSimple As System.Windows.Forms.Button
    Friend WithEvents lblFieldSimple As System.Windows.Forms.Label
    Friend WithEvents lblFieldHeader As System.Windows.Forms.Label
    Friend WithEvents pnlSearchComplex As System.Windows.Forms.Panel
    Friend WithEvents btnSearchDescriptionComplex As System.Windows.Forms.Button
    Friend WithEvents picSearchNameComplex As System.Windows.Forms.PictureBox
    Friend WithEvents lblSearchLastRunComplex As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lblSearchRunCountComplex As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents lblSearchLocationComplex As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents lblSearchTypeComplex As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents txtSearchNameComplex As System.Windows.Forms.TextBox
    Friend WithEvents treeSearchDataComplex As System.Windows.Forms.TreeView
    Friend WithEvents tab2 As System.Windows.Forms.TabPage
    Friend WithEvents pnlSearchData As System.Windows.Forms.Panel
    Friend WithEvents lblSearchDataTimeTaken As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents lblSearchDataEndTime As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents treeSearchData As System.Windows.Forms.TreeView
    Friend WithEvents btnSearchDataDescription As System.Windows.Forms.Button
    Friend WithEvents pnlOutput As System.Windows.Forms.Panel
    Friend WithEvents picOutput As System.Windows.Forms.PictureBox
    Friend WithEvents lblOutputNumChildren As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents lblOutputType As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents txtOutputName As System.Windows.Forms.TextBox
    Friend WithEvents lblOutputLocation As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents pnlTab As System.Windows.Forms.Panel
    Friend WithEvents lblTabVersion As System.Windows.Forms.Label
    Friend WithEvents lblTabVersionHeader As System.Windows.Forms.Label
    Friend WithEvents picTab As System.Windows.Forms.PictureBox
    Friend WithEvents lblTabType As System.Windows.Forms.Label
    Friend WithEvents lblTabTypeHeader As System.Windows.Forms.Label
    Friend WithEvents txtTabName As System.Windows.Forms.TextBox
    Friend WithEvents txtTabDescription As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblTabCreated As System.Windows.Forms.Label
    Friend WithEvents lblTabCreatedHeader As System.Windows.Forms.Label

End Class
