<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmIFICProcessingSetup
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
        Me.pnlTop = New System.Windows.Forms.Panel()
        Me.lblTitleText = New System.Windows.Forms.Label()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.pic = New System.Windows.Forms.PictureBox()
        Me.pnlBottom = New System.Windows.Forms.Panel()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.splitCompatibility = New System.Windows.Forms.SplitContainer()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.lblCompatibility = New System.Windows.Forms.Label()
        Me.btnCompatibilityRefresh = New System.Windows.Forms.Button()
        Me.groupTemplate = New System.Windows.Forms.GroupBox()
        Me.tree = New ctrlTreeViewExtended()
        Me.il = New System.Windows.Forms.ImageList(Me.components)
        Me.tool = New System.Windows.Forms.ToolStrip()
        Me.toolAdd = New System.Windows.Forms.ToolStripButton()
        Me.toolEdit = New System.Windows.Forms.ToolStripButton()
        Me.toolSep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolExamine = New System.Windows.Forms.ToolStripButton()
        Me.toolSep3 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolCopy = New System.Windows.Forms.ToolStripButton()
        Me.toolRename = New System.Windows.Forms.ToolStripButton()
        Me.toolSep2 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolExport = New System.Windows.Forms.ToolStripButton()
        Me.toolImport = New System.Windows.Forms.ToolStripButton()
        Me.toolSep4 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolRemove = New System.Windows.Forms.ToolStripButton()
        Me.groupDB = New System.Windows.Forms.GroupBox()
        Me.btnDBAP30B = New System.Windows.Forms.Button()
        Me.btnDBSPS = New System.Windows.Forms.Button()
        Me.txtDBAP30B = New System.Windows.Forms.TextBox()
        Me.lblDBAP30B = New System.Windows.Forms.Label()
        Me.txtDBSPS = New System.Windows.Forms.TextBox()
        Me.lblDBSPS = New System.Windows.Forms.Label()
        Me.btnDBIFIC = New System.Windows.Forms.Button()
        Me.txtDBIFIC = New System.Windows.Forms.TextBox()
        Me.lblDBIFIC = New System.Windows.Forms.Label()
        Me.groupIFIC = New System.Windows.Forms.GroupBox()
        Me.lblExpiryDate = New System.Windows.Forms.Label()
        Me.lblExpiryDateTitle = New System.Windows.Forms.Label()
        Me.lblIFICDate = New System.Windows.Forms.Label()
        Me.lblIFICDateTitle = New System.Windows.Forms.Label()
        Me.cmbIFIC = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.pnlTop.SuspendLayout()
        CType(Me.pic, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlBottom.SuspendLayout()
        CType(Me.splitCompatibility, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitCompatibility.Panel1.SuspendLayout()
        Me.splitCompatibility.Panel2.SuspendLayout()
        Me.splitCompatibility.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.groupTemplate.SuspendLayout()
        Me.tool.SuspendLayout()
        Me.groupDB.SuspendLayout()
        Me.groupIFIC.SuspendLayout()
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
        Me.pnlTop.Size = New System.Drawing.Size(518, 86)
        Me.pnlTop.TabIndex = 35
        '
        'lblTitleText
        '
        Me.lblTitleText.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTitleText.Location = New System.Drawing.Point(69, 31)
        Me.lblTitleText.Name = "lblTitleText"
        Me.lblTitleText.Size = New System.Drawing.Size(437, 46)
        Me.lblTitleText.TabIndex = 2
        Me.lblTitleText.Text = "The IFIC processing module allows you to process a bi-weekly IFIC against your ne" & _
            "tworks and administration. Please fill in the required details below to start th" & _
            "e processing."
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitle.Location = New System.Drawing.Point(50, 12)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(130, 13)
        Me.lblTitle.TabIndex = 1
        Me.lblTitle.Text = "IFIC Processing Setup"
        '
        'pic
        '
        Me.pic.Image = My.Resources.ific_large
        Me.pic.Location = New System.Drawing.Point(12, 12)
        Me.pic.Name = "pic"
        Me.pic.Size = New System.Drawing.Size(32, 32)
        Me.pic.TabIndex = 0
        Me.pic.TabStop = False
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.btnCancel)
        Me.pnlBottom.Controls.Add(Me.btnOK)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 518)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(518, 57)
        Me.pnlBottom.TabIndex = 9
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(250, 19)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(125, 23)
        Me.btnCancel.TabIndex = 10
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Enabled = False
        Me.btnOK.Location = New System.Drawing.Point(382, 19)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(125, 23)
        Me.btnOK.TabIndex = 11
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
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
        Me.splitCompatibility.Panel1.Controls.Add(Me.TableLayoutPanel1)
        '
        'splitCompatibility.Panel2
        '
        Me.splitCompatibility.Panel2.Controls.Add(Me.groupTemplate)
        Me.splitCompatibility.Panel2.Controls.Add(Me.groupDB)
        Me.splitCompatibility.Panel2.Controls.Add(Me.groupIFIC)
        Me.splitCompatibility.Size = New System.Drawing.Size(518, 432)
        Me.splitCompatibility.SplitterDistance = 69
        Me.splitCompatibility.TabIndex = 38
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.lblCompatibility, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnCompatibilityRefresh, 0, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(518, 69)
        Me.TableLayoutPanel1.TabIndex = 8
        '
        'lblCompatibility
        '
        Me.lblCompatibility.AutoSize = True
        Me.lblCompatibility.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblCompatibility.Location = New System.Drawing.Point(3, 0)
        Me.lblCompatibility.Name = "lblCompatibility"
        Me.lblCompatibility.Size = New System.Drawing.Size(512, 34)
        Me.lblCompatibility.TabIndex = 0
        Me.lblCompatibility.Text = "<compatibility message>"
        Me.lblCompatibility.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'btnCompatibilityRefresh
        '
        Me.btnCompatibilityRefresh.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnCompatibilityRefresh.Location = New System.Drawing.Point(219, 37)
        Me.btnCompatibilityRefresh.Name = "btnCompatibilityRefresh"
        Me.btnCompatibilityRefresh.Size = New System.Drawing.Size(79, 23)
        Me.btnCompatibilityRefresh.TabIndex = 1
        Me.btnCompatibilityRefresh.Text = "Refresh"
        Me.btnCompatibilityRefresh.UseVisualStyleBackColor = True
        '
        'groupTemplate
        '
        Me.groupTemplate.BackColor = System.Drawing.SystemColors.Window
        Me.groupTemplate.Controls.Add(Me.tree)
        Me.groupTemplate.Controls.Add(Me.tool)
        Me.groupTemplate.Dock = System.Windows.Forms.DockStyle.Fill
        Me.groupTemplate.Location = New System.Drawing.Point(0, 179)
        Me.groupTemplate.Name = "groupTemplate"
        Me.groupTemplate.Size = New System.Drawing.Size(518, 180)
        Me.groupTemplate.TabIndex = 6
        Me.groupTemplate.TabStop = False
        Me.groupTemplate.Text = "Template"
        '
        'tree
        '
        Me.tree.AllowDrop = True
        Me.tree.ClosedFolderImage = "CFOLDER"
        Me.tree.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tree.DragAcrossTreeview = False
        Me.tree.HideSelection = False
        Me.tree.ImageIndex = 0
        Me.tree.ImageList = Me.il
        Me.tree.LabelEdit = True
        Me.tree.Location = New System.Drawing.Point(3, 42)
        Me.tree.Name = "tree"
        Me.tree.OpenFolderImage = "OFOLDER"
        Me.tree.SelectedImageIndex = 0
        Me.tree.ShowTransparentCursorImage = True
        Me.tree.Size = New System.Drawing.Size(512, 135)
        Me.tree.TabIndex = 8
        '
        'il
        '
        Me.il.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.il.ImageSize = New System.Drawing.Size(16, 16)
        Me.il.TransparentColor = System.Drawing.Color.Transparent
        '
        'tool
        '
        Me.tool.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tool.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolAdd, Me.toolEdit, Me.toolSep1, Me.toolExamine, Me.toolSep3, Me.toolCopy, Me.toolRename, Me.toolSep2, Me.toolExport, Me.toolImport, Me.toolSep4, Me.toolRemove})
        Me.tool.Location = New System.Drawing.Point(3, 17)
        Me.tool.Name = "tool"
        Me.tool.Size = New System.Drawing.Size(512, 25)
        Me.tool.TabIndex = 7
        Me.tool.Text = "ToolStrip1"
        '
        'toolAdd
        '
        Me.toolAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolAdd.Image = My.Resources.add1
        Me.toolAdd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolAdd.Name = "toolAdd"
        Me.toolAdd.Size = New System.Drawing.Size(23, 22)
        Me.toolAdd.Text = "Add"
        '
        'toolEdit
        '
        Me.toolEdit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolEdit.Image = My.Resources.edit2
        Me.toolEdit.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolEdit.Name = "toolEdit"
        Me.toolEdit.Size = New System.Drawing.Size(23, 22)
        Me.toolEdit.Text = "Edit"
        '
        'toolSep1
        '
        Me.toolSep1.Name = "toolSep1"
        Me.toolSep1.Size = New System.Drawing.Size(6, 25)
        '
        'toolExamine
        '
        Me.toolExamine.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolExamine.Image = My.Resources.database_examine
        Me.toolExamine.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolExamine.Name = "toolExamine"
        Me.toolExamine.Size = New System.Drawing.Size(23, 22)
        Me.toolExamine.Text = "Browse Networks"
        '
        'toolSep3
        '
        Me.toolSep3.Name = "toolSep3"
        Me.toolSep3.Size = New System.Drawing.Size(6, 25)
        '
        'toolCopy
        '
        Me.toolCopy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolCopy.Image = My.Resources.copy
        Me.toolCopy.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolCopy.Name = "toolCopy"
        Me.toolCopy.Size = New System.Drawing.Size(23, 22)
        Me.toolCopy.Text = "Copy"
        '
        'toolRename
        '
        Me.toolRename.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolRename.Image = My.Resources.rename
        Me.toolRename.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolRename.Name = "toolRename"
        Me.toolRename.Size = New System.Drawing.Size(23, 22)
        Me.toolRename.Text = "Rename"
        '
        'toolSep2
        '
        Me.toolSep2.Name = "toolSep2"
        Me.toolSep2.Size = New System.Drawing.Size(6, 25)
        '
        'toolExport
        '
        Me.toolExport.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolExport.Image = My.Resources.output_export
        Me.toolExport.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolExport.Name = "toolExport"
        Me.toolExport.Size = New System.Drawing.Size(23, 22)
        Me.toolExport.Text = "Export"
        '
        'toolImport
        '
        Me.toolImport.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolImport.Image = My.Resources.document_import
        Me.toolImport.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolImport.Name = "toolImport"
        Me.toolImport.Size = New System.Drawing.Size(23, 22)
        Me.toolImport.Text = "Import"
        '
        'toolSep4
        '
        Me.toolSep4.Name = "toolSep4"
        Me.toolSep4.Size = New System.Drawing.Size(6, 25)
        '
        'toolRemove
        '
        Me.toolRemove.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolRemove.Image = My.Resources.delete5
        Me.toolRemove.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolRemove.Name = "toolRemove"
        Me.toolRemove.Size = New System.Drawing.Size(23, 22)
        Me.toolRemove.Text = "Remove"
        '
        'groupDB
        '
        Me.groupDB.BackColor = System.Drawing.SystemColors.Window
        Me.groupDB.Controls.Add(Me.btnDBAP30B)
        Me.groupDB.Controls.Add(Me.btnDBSPS)
        Me.groupDB.Controls.Add(Me.txtDBAP30B)
        Me.groupDB.Controls.Add(Me.lblDBAP30B)
        Me.groupDB.Controls.Add(Me.txtDBSPS)
        Me.groupDB.Controls.Add(Me.lblDBSPS)
        Me.groupDB.Controls.Add(Me.btnDBIFIC)
        Me.groupDB.Controls.Add(Me.txtDBIFIC)
        Me.groupDB.Controls.Add(Me.lblDBIFIC)
        Me.groupDB.Dock = System.Windows.Forms.DockStyle.Top
        Me.groupDB.Location = New System.Drawing.Point(0, 72)
        Me.groupDB.Name = "groupDB"
        Me.groupDB.Size = New System.Drawing.Size(518, 107)
        Me.groupDB.TabIndex = 2
        Me.groupDB.TabStop = False
        Me.groupDB.Text = "Database Files"
        '
        'btnDBAP30B
        '
        Me.btnDBAP30B.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDBAP30B.Image = My.Resources.browse
        Me.btnDBAP30B.Location = New System.Drawing.Point(491, 77)
        Me.btnDBAP30B.Name = "btnDBAP30B"
        Me.btnDBAP30B.Size = New System.Drawing.Size(21, 21)
        Me.btnDBAP30B.TabIndex = 5
        Me.btnDBAP30B.UseVisualStyleBackColor = True
        '
        'btnDBSPS
        '
        Me.btnDBSPS.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDBSPS.Image = My.Resources.browse
        Me.btnDBSPS.Location = New System.Drawing.Point(491, 49)
        Me.btnDBSPS.Name = "btnDBSPS"
        Me.btnDBSPS.Size = New System.Drawing.Size(21, 21)
        Me.btnDBSPS.TabIndex = 4
        Me.btnDBSPS.UseVisualStyleBackColor = True
        '
        'txtDBAP30B
        '
        Me.txtDBAP30B.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDBAP30B.Location = New System.Drawing.Point(54, 77)
        Me.txtDBAP30B.Name = "txtDBAP30B"
        Me.txtDBAP30B.ReadOnly = True
        Me.txtDBAP30B.Size = New System.Drawing.Size(431, 21)
        Me.txtDBAP30B.TabIndex = 41
        Me.txtDBAP30B.TabStop = False
        '
        'lblDBAP30B
        '
        Me.lblDBAP30B.AutoSize = True
        Me.lblDBAP30B.Location = New System.Drawing.Point(6, 80)
        Me.lblDBAP30B.Name = "lblDBAP30B"
        Me.lblDBAP30B.Size = New System.Drawing.Size(42, 13)
        Me.lblDBAP30B.TabIndex = 40
        Me.lblDBAP30B.Text = "AP30B:"
        '
        'txtDBSPS
        '
        Me.txtDBSPS.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDBSPS.Location = New System.Drawing.Point(54, 48)
        Me.txtDBSPS.Name = "txtDBSPS"
        Me.txtDBSPS.ReadOnly = True
        Me.txtDBSPS.Size = New System.Drawing.Size(431, 21)
        Me.txtDBSPS.TabIndex = 38
        Me.txtDBSPS.TabStop = False
        '
        'lblDBSPS
        '
        Me.lblDBSPS.AutoSize = True
        Me.lblDBSPS.Location = New System.Drawing.Point(6, 52)
        Me.lblDBSPS.Name = "lblDBSPS"
        Me.lblDBSPS.Size = New System.Drawing.Size(29, 13)
        Me.lblDBSPS.TabIndex = 37
        Me.lblDBSPS.Text = "SPS:"
        '
        'btnDBIFIC
        '
        Me.btnDBIFIC.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDBIFIC.Image = My.Resources.browse
        Me.btnDBIFIC.Location = New System.Drawing.Point(491, 21)
        Me.btnDBIFIC.Name = "btnDBIFIC"
        Me.btnDBIFIC.Size = New System.Drawing.Size(21, 21)
        Me.btnDBIFIC.TabIndex = 3
        Me.btnDBIFIC.UseVisualStyleBackColor = True
        '
        'txtDBIFIC
        '
        Me.txtDBIFIC.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDBIFIC.Location = New System.Drawing.Point(54, 21)
        Me.txtDBIFIC.Name = "txtDBIFIC"
        Me.txtDBIFIC.ReadOnly = True
        Me.txtDBIFIC.Size = New System.Drawing.Size(431, 21)
        Me.txtDBIFIC.TabIndex = 35
        Me.txtDBIFIC.TabStop = False
        '
        'lblDBIFIC
        '
        Me.lblDBIFIC.AutoSize = True
        Me.lblDBIFIC.Location = New System.Drawing.Point(6, 24)
        Me.lblDBIFIC.Name = "lblDBIFIC"
        Me.lblDBIFIC.Size = New System.Drawing.Size(32, 13)
        Me.lblDBIFIC.TabIndex = 34
        Me.lblDBIFIC.Text = "IFIC:"
        '
        'groupIFIC
        '
        Me.groupIFIC.BackColor = System.Drawing.SystemColors.Window
        Me.groupIFIC.Controls.Add(Me.lblExpiryDate)
        Me.groupIFIC.Controls.Add(Me.lblExpiryDateTitle)
        Me.groupIFIC.Controls.Add(Me.lblIFICDate)
        Me.groupIFIC.Controls.Add(Me.lblIFICDateTitle)
        Me.groupIFIC.Controls.Add(Me.cmbIFIC)
        Me.groupIFIC.Controls.Add(Me.Label4)
        Me.groupIFIC.Dock = System.Windows.Forms.DockStyle.Top
        Me.groupIFIC.Location = New System.Drawing.Point(0, 0)
        Me.groupIFIC.Name = "groupIFIC"
        Me.groupIFIC.Size = New System.Drawing.Size(518, 72)
        Me.groupIFIC.TabIndex = 0
        Me.groupIFIC.TabStop = False
        Me.groupIFIC.Text = "IFIC Number"
        '
        'lblExpiryDate
        '
        Me.lblExpiryDate.AutoSize = True
        Me.lblExpiryDate.Location = New System.Drawing.Point(272, 48)
        Me.lblExpiryDate.Name = "lblExpiryDate"
        Me.lblExpiryDate.Size = New System.Drawing.Size(101, 13)
        Me.lblExpiryDate.TabIndex = 39
        Me.lblExpiryDate.Text = "22 September 2011"
        Me.lblExpiryDate.Visible = False
        '
        'lblExpiryDateTitle
        '
        Me.lblExpiryDateTitle.AutoSize = True
        Me.lblExpiryDateTitle.Location = New System.Drawing.Point(199, 48)
        Me.lblExpiryDateTitle.Name = "lblExpiryDateTitle"
        Me.lblExpiryDateTitle.Size = New System.Drawing.Size(67, 13)
        Me.lblExpiryDateTitle.TabIndex = 38
        Me.lblExpiryDateTitle.Text = "Expiry Date:"
        Me.lblExpiryDateTitle.Visible = False
        '
        'lblIFICDate
        '
        Me.lblIFICDate.AutoSize = True
        Me.lblIFICDate.Location = New System.Drawing.Point(272, 24)
        Me.lblIFICDate.Name = "lblIFICDate"
        Me.lblIFICDate.Size = New System.Drawing.Size(101, 13)
        Me.lblIFICDate.TabIndex = 37
        Me.lblIFICDate.Text = "22 September 2011"
        Me.lblIFICDate.Visible = False
        '
        'lblIFICDateTitle
        '
        Me.lblIFICDateTitle.AutoSize = True
        Me.lblIFICDateTitle.Location = New System.Drawing.Point(199, 24)
        Me.lblIFICDateTitle.Name = "lblIFICDateTitle"
        Me.lblIFICDateTitle.Size = New System.Drawing.Size(58, 13)
        Me.lblIFICDateTitle.TabIndex = 36
        Me.lblIFICDateTitle.Text = "IFIC Date:"
        Me.lblIFICDateTitle.Visible = False
        '
        'cmbIFIC
        '
        Me.cmbIFIC.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbIFIC.FormattingEnabled = True
        Me.cmbIFIC.Location = New System.Drawing.Point(54, 20)
        Me.cmbIFIC.Name = "cmbIFIC"
        Me.cmbIFIC.Size = New System.Drawing.Size(130, 21)
        Me.cmbIFIC.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 24)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(32, 13)
        Me.Label4.TabIndex = 34
        Me.Label4.Text = "IFIC:"
        '
        'frmIFICProcessingSetup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(518, 575)
        Me.Controls.Add(Me.splitCompatibility)
        Me.Controls.Add(Me.pnlBottom)
        Me.Controls.Add(Me.pnlTop)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmIFICProcessingSetup"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "IFIC Processing Setup"
        Me.pnlTop.ResumeLayout(False)
        Me.pnlTop.PerformLayout()
        CType(Me.pic, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlBottom.ResumeLayout(False)
        Me.splitCompatibility.Panel1.ResumeLayout(False)
        Me.splitCompatibility.Panel2.ResumeLayout(False)
        CType(Me.splitCompatibility, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitCompatibility.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.groupTemplate.ResumeLayout(False)
        Me.groupTemplate.PerformLayout()
        Me.tool.ResumeLayout(False)
        Me.tool.PerformLayout()
        Me.groupDB.ResumeLayout(False)
        Me.groupDB.PerformLayout()
        Me.groupIFIC.ResumeLayout(False)
        Me.groupIFIC.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents lblTitleText As System.Windows.Forms.Label
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents pic As System.Windows.Forms.PictureBox
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents splitCompatibility As System.Windows.Forms.SplitContainer
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblCompatibility As System.Windows.Forms.Label
    Friend WithEvents btnCompatibilityRefresh As System.Windows.Forms.Button
    Friend WithEvents groupIFIC As System.Windows.Forms.GroupBox
    Friend WithEvents lblExpiryDate As System.Windows.Forms.Label
    Friend WithEvents lblExpiryDateTitle As System.Windows.Forms.Label
    Friend WithEvents lblIFICDate As System.Windows.Forms.Label
    Friend WithEvents lblIFICDateTitle As System.Windows.Forms.Label
    Friend WithEvents cmbIFIC As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents groupTemplate As System.Windows.Forms.GroupBox
    Friend WithEvents tree As ctrlTreeViewExtended
    Friend WithEvents tool As System.Windows.Forms.ToolStrip
    Friend WithEvents toolAdd As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolEdit As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolCopy As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolRename As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolSep2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolRemove As System.Windows.Forms.ToolStripButton
    Friend WithEvents groupDB As System.Windows.Forms.GroupBox
    Friend WithEvents btnDBAP30B As System.Windows.Forms.Button
    Friend WithEvents btnDBSPS As System.Windows.Forms.Button
    Friend WithEvents txtDBAP30B As System.Windows.Forms.TextBox
    Friend WithEvents lblDBAP30B As System.Windows.Forms.Label
    Friend WithEvents txtDBSPS As System.Windows.Forms.TextBox
    Friend WithEvents lblDBSPS As System.Windows.Forms.Label
    Friend WithEvents btnDBIFIC As System.Windows.Forms.Button
    Friend WithEvents txtDBIFIC As System.Windows.Forms.TextBox
    Friend WithEvents lblDBIFIC As System.Windows.Forms.Label
    Friend WithEvents il As System.Windows.Forms.ImageList
    Friend WithEvents toolExamine As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolSep3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolExport As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolImport As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolSep4 As System.Windows.Forms.ToolStripSeparator
End Class
