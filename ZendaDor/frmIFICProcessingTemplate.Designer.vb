<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmIFICProcessingTemplate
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
        Me.components = New System.ComponentModel.Container
        Me.pnlBottom = New System.Windows.Forms.Panel
        Me.btnExamine = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.splitCompatibility = New System.Windows.Forms.SplitContainer
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.lblCompatibility = New System.Windows.Forms.Label
        Me.btnCompatibilityRefresh = New System.Windows.Forms.Button
        Me.tab = New System.Windows.Forms.TabControl
        Me.tabAdmin = New System.Windows.Forms.TabPage
        Me.groupTerritory = New System.Windows.Forms.GroupBox
        Me.treeCountry = New ZendaDor.ctrlTreeViewExtended
        Me.groupAdmin = New System.Windows.Forms.GroupBox
        Me.lblSatOrg = New System.Windows.Forms.Label
        Me.cmbSatOrg = New System.Windows.Forms.ComboBox
        Me.lblAdmin = New System.Windows.Forms.Label
        Me.cmbOperator = New System.Windows.Forms.ComboBox
        Me.lblOperator = New System.Windows.Forms.Label
        Me.cmbAdmin = New System.Windows.Forms.ComboBox
        Me.tabDatabase = New System.Windows.Forms.TabPage
        Me.groupTemplate = New System.Windows.Forms.GroupBox
        Me.lv = New ZendaDor.ctrlListViewExtended
        Me.colIcon = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.colPath = New System.Windows.Forms.ColumnHeader
        Me.colFilter = New System.Windows.Forms.ColumnHeader
        Me.il = New System.Windows.Forms.ImageList(Me.components)
        Me.toolData = New System.Windows.Forms.ToolStrip
        Me.toolAdd = New System.Windows.Forms.ToolStripButton
        Me.toolEdit = New System.Windows.Forms.ToolStripButton
        Me.toolSep1 = New System.Windows.Forms.ToolStripSeparator
        Me.toolCriteria = New System.Windows.Forms.ToolStripButton
        Me.toolSep2 = New System.Windows.Forms.ToolStripSeparator
        Me.toolRemove = New System.Windows.Forms.ToolStripButton
        Me.tabOptions = New System.Windows.Forms.TabPage
        Me.groupOptions = New System.Windows.Forms.GroupBox
        Me.cOptions = New ZendaDor.ctrlIFICProcessingOptions
        Me.pnlBottom.SuspendLayout()
        CType(Me.splitCompatibility, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitCompatibility.Panel1.SuspendLayout()
        Me.splitCompatibility.Panel2.SuspendLayout()
        Me.splitCompatibility.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.tab.SuspendLayout()
        Me.tabAdmin.SuspendLayout()
        Me.groupTerritory.SuspendLayout()
        Me.groupAdmin.SuspendLayout()
        Me.tabDatabase.SuspendLayout()
        Me.groupTemplate.SuspendLayout()
        Me.toolData.SuspendLayout()
        Me.tabOptions.SuspendLayout()
        Me.groupOptions.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.btnExamine)
        Me.pnlBottom.Controls.Add(Me.btnCancel)
        Me.pnlBottom.Controls.Add(Me.btnOK)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 471)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(732, 57)
        Me.pnlBottom.TabIndex = 13
        '
        'btnExamine
        '
        Me.btnExamine.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnExamine.Enabled = False
        Me.btnExamine.Image = My.Resources.Resources.database_examine
        Me.btnExamine.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnExamine.Location = New System.Drawing.Point(12, 19)
        Me.btnExamine.Name = "btnExamine"
        Me.btnExamine.Size = New System.Drawing.Size(125, 23)
        Me.btnExamine.TabIndex = 14
        Me.btnExamine.Text = "  Browse Networks"
        Me.btnExamine.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(464, 19)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(125, 23)
        Me.btnCancel.TabIndex = 15
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Enabled = False
        Me.btnOK.Location = New System.Drawing.Point(596, 19)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(125, 23)
        Me.btnOK.TabIndex = 16
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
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
        Me.splitCompatibility.Panel1.Controls.Add(Me.TableLayoutPanel1)
        '
        'splitCompatibility.Panel2
        '
        Me.splitCompatibility.Panel2.Controls.Add(Me.tab)
        Me.splitCompatibility.Size = New System.Drawing.Size(732, 471)
        Me.splitCompatibility.SplitterDistance = 122
        Me.splitCompatibility.TabIndex = 53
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
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(732, 122)
        Me.TableLayoutPanel1.TabIndex = 8
        '
        'lblCompatibility
        '
        Me.lblCompatibility.AutoSize = True
        Me.lblCompatibility.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblCompatibility.Location = New System.Drawing.Point(3, 0)
        Me.lblCompatibility.Name = "lblCompatibility"
        Me.lblCompatibility.Size = New System.Drawing.Size(726, 61)
        Me.lblCompatibility.TabIndex = 0
        Me.lblCompatibility.Text = "<compatibility message>"
        Me.lblCompatibility.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'btnCompatibilityRefresh
        '
        Me.btnCompatibilityRefresh.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnCompatibilityRefresh.Location = New System.Drawing.Point(326, 64)
        Me.btnCompatibilityRefresh.Name = "btnCompatibilityRefresh"
        Me.btnCompatibilityRefresh.Size = New System.Drawing.Size(79, 23)
        Me.btnCompatibilityRefresh.TabIndex = 1
        Me.btnCompatibilityRefresh.Text = "Refresh"
        Me.btnCompatibilityRefresh.UseVisualStyleBackColor = True
        '
        'tab
        '
        Me.tab.Controls.Add(Me.tabAdmin)
        Me.tab.Controls.Add(Me.tabDatabase)
        Me.tab.Controls.Add(Me.tabOptions)
        Me.tab.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tab.Location = New System.Drawing.Point(0, 0)
        Me.tab.Name = "tab"
        Me.tab.SelectedIndex = 0
        Me.tab.Size = New System.Drawing.Size(732, 345)
        Me.tab.TabIndex = 0
        '
        'tabAdmin
        '
        Me.tabAdmin.Controls.Add(Me.groupTerritory)
        Me.tabAdmin.Controls.Add(Me.groupAdmin)
        Me.tabAdmin.Location = New System.Drawing.Point(4, 22)
        Me.tabAdmin.Name = "tabAdmin"
        Me.tabAdmin.Padding = New System.Windows.Forms.Padding(3)
        Me.tabAdmin.Size = New System.Drawing.Size(724, 319)
        Me.tabAdmin.TabIndex = 0
        Me.tabAdmin.Text = "Admin Data"
        Me.tabAdmin.UseVisualStyleBackColor = True
        '
        'groupTerritory
        '
        Me.groupTerritory.Controls.Add(Me.treeCountry)
        Me.groupTerritory.Dock = System.Windows.Forms.DockStyle.Fill
        Me.groupTerritory.Location = New System.Drawing.Point(3, 113)
        Me.groupTerritory.Name = "groupTerritory"
        Me.groupTerritory.Size = New System.Drawing.Size(718, 203)
        Me.groupTerritory.TabIndex = 5
        Me.groupTerritory.TabStop = False
        Me.groupTerritory.Text = "Territories"
        '
        'treeCountry
        '
        Me.treeCountry.CheckBoxes = True
        Me.treeCountry.ClosedFolderImage = "CFOLDER"
        Me.treeCountry.Dock = System.Windows.Forms.DockStyle.Fill
        Me.treeCountry.DragAcrossTreeview = False
        Me.treeCountry.HideSelection = False
        Me.treeCountry.Location = New System.Drawing.Point(3, 17)
        Me.treeCountry.Name = "treeCountry"
        Me.treeCountry.OpenFolderImage = "OFOLDER"
        Me.treeCountry.ShowTransparentCursorImage = True
        Me.treeCountry.Size = New System.Drawing.Size(712, 183)
        Me.treeCountry.TabIndex = 7
        '
        'groupAdmin
        '
        Me.groupAdmin.BackColor = System.Drawing.SystemColors.Window
        Me.groupAdmin.Controls.Add(Me.lblSatOrg)
        Me.groupAdmin.Controls.Add(Me.cmbSatOrg)
        Me.groupAdmin.Controls.Add(Me.lblAdmin)
        Me.groupAdmin.Controls.Add(Me.cmbOperator)
        Me.groupAdmin.Controls.Add(Me.lblOperator)
        Me.groupAdmin.Controls.Add(Me.cmbAdmin)
        Me.groupAdmin.Dock = System.Windows.Forms.DockStyle.Top
        Me.groupAdmin.Location = New System.Drawing.Point(3, 3)
        Me.groupAdmin.Name = "groupAdmin"
        Me.groupAdmin.Size = New System.Drawing.Size(718, 110)
        Me.groupAdmin.TabIndex = 1
        Me.groupAdmin.TabStop = False
        Me.groupAdmin.Text = "Admin Data"
        '
        'lblSatOrg
        '
        Me.lblSatOrg.AutoSize = True
        Me.lblSatOrg.Location = New System.Drawing.Point(12, 50)
        Me.lblSatOrg.Name = "lblSatOrg"
        Me.lblSatOrg.Size = New System.Drawing.Size(72, 13)
        Me.lblSatOrg.TabIndex = 12
        Me.lblSatOrg.Text = "Organisation:"
        '
        'cmbSatOrg
        '
        Me.cmbSatOrg.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbSatOrg.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSatOrg.FormattingEnabled = True
        Me.cmbSatOrg.Location = New System.Drawing.Point(97, 47)
        Me.cmbSatOrg.Name = "cmbSatOrg"
        Me.cmbSatOrg.Size = New System.Drawing.Size(615, 21)
        Me.cmbSatOrg.TabIndex = 3
        '
        'lblAdmin
        '
        Me.lblAdmin.AutoSize = True
        Me.lblAdmin.Location = New System.Drawing.Point(12, 23)
        Me.lblAdmin.Name = "lblAdmin"
        Me.lblAdmin.Size = New System.Drawing.Size(79, 13)
        Me.lblAdmin.TabIndex = 10
        Me.lblAdmin.Text = "Administration:"
        '
        'cmbOperator
        '
        Me.cmbOperator.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbOperator.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbOperator.FormattingEnabled = True
        Me.cmbOperator.Location = New System.Drawing.Point(97, 74)
        Me.cmbOperator.Name = "cmbOperator"
        Me.cmbOperator.Size = New System.Drawing.Size(615, 21)
        Me.cmbOperator.TabIndex = 4
        '
        'lblOperator
        '
        Me.lblOperator.AutoSize = True
        Me.lblOperator.Location = New System.Drawing.Point(12, 77)
        Me.lblOperator.Name = "lblOperator"
        Me.lblOperator.Size = New System.Drawing.Size(55, 13)
        Me.lblOperator.TabIndex = 8
        Me.lblOperator.Text = "Operator:"
        '
        'cmbAdmin
        '
        Me.cmbAdmin.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbAdmin.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAdmin.FormattingEnabled = True
        Me.cmbAdmin.Location = New System.Drawing.Point(97, 20)
        Me.cmbAdmin.Name = "cmbAdmin"
        Me.cmbAdmin.Size = New System.Drawing.Size(615, 21)
        Me.cmbAdmin.TabIndex = 2
        '
        'tabDatabase
        '
        Me.tabDatabase.Controls.Add(Me.groupTemplate)
        Me.tabDatabase.Location = New System.Drawing.Point(4, 22)
        Me.tabDatabase.Name = "tabDatabase"
        Me.tabDatabase.Padding = New System.Windows.Forms.Padding(3)
        Me.tabDatabase.Size = New System.Drawing.Size(724, 319)
        Me.tabDatabase.TabIndex = 1
        Me.tabDatabase.Text = "Data Location"
        Me.tabDatabase.UseVisualStyleBackColor = True
        '
        'groupTemplate
        '
        Me.groupTemplate.BackColor = System.Drawing.SystemColors.Window
        Me.groupTemplate.Controls.Add(Me.lv)
        Me.groupTemplate.Controls.Add(Me.toolData)
        Me.groupTemplate.Dock = System.Windows.Forms.DockStyle.Fill
        Me.groupTemplate.Location = New System.Drawing.Point(3, 3)
        Me.groupTemplate.Name = "groupTemplate"
        Me.groupTemplate.Size = New System.Drawing.Size(718, 313)
        Me.groupTemplate.TabIndex = 8
        Me.groupTemplate.TabStop = False
        Me.groupTemplate.Text = "Data Location"
        '
        'lv
        '
        Me.lv.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colIcon, Me.colPath, Me.colFilter})
        Me.lv.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lv.FullRowSelect = True
        Me.lv.GridLines = True
        Me.lv.HideSelection = False
        Me.lv.Location = New System.Drawing.Point(3, 42)
        Me.lv.MultiSelect = False
        Me.lv.Name = "lv"
        Me.lv.Size = New System.Drawing.Size(712, 268)
        Me.lv.SmallImageList = Me.il
        Me.lv.TabIndex = 10
        Me.lv.UseCompatibleStateImageBehavior = False
        Me.lv.View = System.Windows.Forms.View.Details
        '
        'colIcon
        '
        Me.colIcon.Text = ""
        Me.colIcon.Width = 20
        '
        'colPath
        '
        Me.colPath.Text = "Database Path"
        Me.colPath.Width = 400
        '
        'colFilter
        '
        Me.colFilter.Text = "Criteria"
        Me.colFilter.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.colFilter.Width = 100
        '
        'il
        '
        Me.il.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.il.ImageSize = New System.Drawing.Size(16, 16)
        Me.il.TransparentColor = System.Drawing.Color.Transparent
        '
        'toolData
        '
        Me.toolData.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.toolData.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolAdd, Me.toolEdit, Me.toolSep1, Me.toolCriteria, Me.toolSep2, Me.toolRemove})
        Me.toolData.Location = New System.Drawing.Point(3, 17)
        Me.toolData.Name = "toolData"
        Me.toolData.Size = New System.Drawing.Size(712, 25)
        Me.toolData.TabIndex = 9
        Me.toolData.Text = "ToolStrip1"
        '
        'toolAdd
        '
        Me.toolAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolAdd.Image = My.Resources.Resources.add1
        Me.toolAdd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolAdd.Name = "toolAdd"
        Me.toolAdd.Size = New System.Drawing.Size(23, 22)
        Me.toolAdd.Text = "Add"
        '
        'toolEdit
        '
        Me.toolEdit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolEdit.Image = My.Resources.Resources.edit2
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
        'toolCriteria
        '
        Me.toolCriteria.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolCriteria.Image = My.Resources.Resources.search_criteria
        Me.toolCriteria.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolCriteria.Name = "toolCriteria"
        Me.toolCriteria.Size = New System.Drawing.Size(23, 22)
        Me.toolCriteria.Text = "Edit Criteria"
        '
        'toolSep2
        '
        Me.toolSep2.Name = "toolSep2"
        Me.toolSep2.Size = New System.Drawing.Size(6, 25)
        '
        'toolRemove
        '
        Me.toolRemove.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolRemove.Image = My.Resources.Resources.delete5
        Me.toolRemove.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolRemove.Name = "toolRemove"
        Me.toolRemove.Size = New System.Drawing.Size(23, 22)
        Me.toolRemove.Text = "Remove"
        '
        'tabOptions
        '
        Me.tabOptions.Controls.Add(Me.groupOptions)
        Me.tabOptions.Location = New System.Drawing.Point(4, 22)
        Me.tabOptions.Name = "tabOptions"
        Me.tabOptions.Size = New System.Drawing.Size(724, 319)
        Me.tabOptions.TabIndex = 2
        Me.tabOptions.Text = "Processing Options"
        Me.tabOptions.UseVisualStyleBackColor = True
        '
        'groupOptions
        '
        Me.groupOptions.BackColor = System.Drawing.SystemColors.Window
        Me.groupOptions.Controls.Add(Me.cOptions)
        Me.groupOptions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.groupOptions.Location = New System.Drawing.Point(0, 0)
        Me.groupOptions.Name = "groupOptions"
        Me.groupOptions.Size = New System.Drawing.Size(724, 319)
        Me.groupOptions.TabIndex = 11
        Me.groupOptions.TabStop = False
        Me.groupOptions.Text = "Processing Options"
        '
        'cOptions
        '
        Me.cOptions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cOptions.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cOptions.Location = New System.Drawing.Point(3, 17)
        Me.cOptions.Name = "cOptions"
        Me.cOptions.Size = New System.Drawing.Size(718, 299)
        Me.cOptions.TabIndex = 12
        '
        'frmIFICProcessingTemplate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(732, 528)
        Me.Controls.Add(Me.splitCompatibility)
        Me.Controls.Add(Me.pnlBottom)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmIFICProcessingTemplate"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "IFIC Processing Template"
        Me.pnlBottom.ResumeLayout(False)
        Me.splitCompatibility.Panel1.ResumeLayout(False)
        Me.splitCompatibility.Panel2.ResumeLayout(False)
        CType(Me.splitCompatibility, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitCompatibility.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.tab.ResumeLayout(False)
        Me.tabAdmin.ResumeLayout(False)
        Me.groupTerritory.ResumeLayout(False)
        Me.groupAdmin.ResumeLayout(False)
        Me.groupAdmin.PerformLayout()
        Me.tabDatabase.ResumeLayout(False)
        Me.groupTemplate.ResumeLayout(False)
        Me.groupTemplate.PerformLayout()
        Me.toolData.ResumeLayout(False)
        Me.toolData.PerformLayout()
        Me.tabOptions.ResumeLayout(False)
        Me.groupOptions.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents splitCompatibility As System.Windows.Forms.SplitContainer
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblCompatibility As System.Windows.Forms.Label
    Friend WithEvents btnCompatibilityRefresh As System.Windows.Forms.Button
    Friend WithEvents tab As System.Windows.Forms.TabControl
    Friend WithEvents tabAdmin As System.Windows.Forms.TabPage
    Friend WithEvents groupTerritory As System.Windows.Forms.GroupBox
    Friend WithEvents treeCountry As ZendaDor.ctrlTreeViewExtended
    Friend WithEvents groupAdmin As System.Windows.Forms.GroupBox
    Friend WithEvents lblSatOrg As System.Windows.Forms.Label
    Friend WithEvents cmbSatOrg As System.Windows.Forms.ComboBox
    Friend WithEvents lblAdmin As System.Windows.Forms.Label
    Friend WithEvents cmbOperator As System.Windows.Forms.ComboBox
    Friend WithEvents lblOperator As System.Windows.Forms.Label
    Friend WithEvents cmbAdmin As System.Windows.Forms.ComboBox
    Friend WithEvents tabDatabase As System.Windows.Forms.TabPage
    Friend WithEvents groupTemplate As System.Windows.Forms.GroupBox
    Friend WithEvents lv As ZendaDor.ctrlListViewExtended
    Friend WithEvents colPath As System.Windows.Forms.ColumnHeader
    Friend WithEvents colFilter As System.Windows.Forms.ColumnHeader
    Friend WithEvents toolData As System.Windows.Forms.ToolStrip
    Friend WithEvents toolAdd As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolEdit As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolCriteria As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolSep2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolRemove As System.Windows.Forms.ToolStripButton
    Friend WithEvents tabOptions As System.Windows.Forms.TabPage
    Friend WithEvents groupOptions As System.Windows.Forms.GroupBox
    Friend WithEvents cOptions As ZendaDor.ctrlIFICProcessingOptions
    Friend WithEvents colIcon As System.Windows.Forms.ColumnHeader
    Friend WithEvents il As System.Windows.Forms.ImageList
    Friend WithEvents btnExamine As System.Windows.Forms.Button
End Class
