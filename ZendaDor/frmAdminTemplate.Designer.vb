<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAdminTemplate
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
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.err = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.splitMain = New System.Windows.Forms.SplitContainer
        Me.groupViews = New System.Windows.Forms.GroupBox
        Me.tree = New ZendaDor.ctrlTreeViewExtended
        Me.tool = New System.Windows.Forms.ToolStrip
        Me.toolAdd = New System.Windows.Forms.ToolStripButton
        Me.toolSep3 = New System.Windows.Forms.ToolStripSeparator
        Me.toolRemove = New System.Windows.Forms.ToolStripButton
        Me.groupAdmin = New System.Windows.Forms.GroupBox
        Me.lblSatOrg = New System.Windows.Forms.Label
        Me.cmbSatOrg = New System.Windows.Forms.ComboBox
        Me.lblAdmin = New System.Windows.Forms.Label
        Me.cmbOperator = New System.Windows.Forms.ComboBox
        Me.lblOperator = New System.Windows.Forms.Label
        Me.cmbAdmin = New System.Windows.Forms.ComboBox
        Me.pnlBottom.SuspendLayout()
        CType(Me.err, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitMain.Panel1.SuspendLayout()
        Me.splitMain.Panel2.SuspendLayout()
        Me.splitMain.SuspendLayout()
        Me.groupViews.SuspendLayout()
        Me.tool.SuspendLayout()
        Me.groupAdmin.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.btnCancel)
        Me.pnlBottom.Controls.Add(Me.btnOK)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 181)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(600, 57)
        Me.pnlBottom.TabIndex = 41
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(332, 19)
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
        Me.btnOK.Location = New System.Drawing.Point(464, 19)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(125, 23)
        Me.btnOK.TabIndex = 11
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'err
        '
        Me.err.ContainerControl = Me
        '
        'splitMain
        '
        Me.splitMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitMain.Location = New System.Drawing.Point(0, 0)
        Me.splitMain.Name = "splitMain"
        '
        'splitMain.Panel1
        '
        Me.splitMain.Panel1.Controls.Add(Me.groupViews)
        '
        'splitMain.Panel2
        '
        Me.splitMain.Panel2.Controls.Add(Me.groupAdmin)
        Me.splitMain.Size = New System.Drawing.Size(600, 181)
        Me.splitMain.SplitterDistance = 253
        Me.splitMain.TabIndex = 44
        '
        'groupViews
        '
        Me.groupViews.Controls.Add(Me.tree)
        Me.groupViews.Controls.Add(Me.tool)
        Me.groupViews.Dock = System.Windows.Forms.DockStyle.Fill
        Me.groupViews.Location = New System.Drawing.Point(0, 0)
        Me.groupViews.Name = "groupViews"
        Me.groupViews.Size = New System.Drawing.Size(253, 181)
        Me.groupViews.TabIndex = 44
        Me.groupViews.TabStop = False
        Me.groupViews.Text = "Admin Data"
        '
        'tree
        '
        Me.tree.AllowDrop = True
        Me.tree.ClosedFolderImage = "CFOLDER"
        Me.tree.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tree.DragAcrossTreeview = False
        Me.tree.HideSelection = False
        Me.tree.Location = New System.Drawing.Point(3, 42)
        Me.tree.Name = "tree"
        Me.tree.OpenFolderImage = "OFOLDER"
        Me.tree.ShowTransparentCursorImage = True
        Me.tree.Size = New System.Drawing.Size(247, 136)
        Me.tree.TabIndex = 5
        '
        'tool
        '
        Me.tool.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tool.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolAdd, Me.toolSep3, Me.toolRemove})
        Me.tool.Location = New System.Drawing.Point(3, 17)
        Me.tool.Name = "tool"
        Me.tool.Size = New System.Drawing.Size(247, 25)
        Me.tool.TabIndex = 1
        Me.tool.Text = "ToolStrip1"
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
        'toolSep3
        '
        Me.toolSep3.Name = "toolSep3"
        Me.toolSep3.Size = New System.Drawing.Size(6, 25)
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
        'groupAdmin
        '
        Me.groupAdmin.BackColor = System.Drawing.SystemColors.Window
        Me.groupAdmin.Controls.Add(Me.lblSatOrg)
        Me.groupAdmin.Controls.Add(Me.cmbSatOrg)
        Me.groupAdmin.Controls.Add(Me.lblAdmin)
        Me.groupAdmin.Controls.Add(Me.cmbOperator)
        Me.groupAdmin.Controls.Add(Me.lblOperator)
        Me.groupAdmin.Controls.Add(Me.cmbAdmin)
        Me.groupAdmin.Dock = System.Windows.Forms.DockStyle.Fill
        Me.groupAdmin.Location = New System.Drawing.Point(0, 0)
        Me.groupAdmin.Name = "groupAdmin"
        Me.groupAdmin.Size = New System.Drawing.Size(343, 181)
        Me.groupAdmin.TabIndex = 43
        Me.groupAdmin.TabStop = False
        Me.groupAdmin.Text = "Data"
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
        Me.cmbSatOrg.Size = New System.Drawing.Size(240, 21)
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
        Me.cmbOperator.Size = New System.Drawing.Size(240, 21)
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
        Me.cmbAdmin.Size = New System.Drawing.Size(240, 21)
        Me.cmbAdmin.TabIndex = 2
        '
        'frmAdminTemplate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(600, 238)
        Me.Controls.Add(Me.splitMain)
        Me.Controls.Add(Me.pnlBottom)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAdminTemplate"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Admin Template"
        Me.pnlBottom.ResumeLayout(False)
        CType(Me.err, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitMain.Panel1.ResumeLayout(False)
        Me.splitMain.Panel2.ResumeLayout(False)
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitMain.ResumeLayout(False)
        Me.groupViews.ResumeLayout(False)
        Me.groupViews.PerformLayout()
        Me.tool.ResumeLayout(False)
        Me.tool.PerformLayout()
        Me.groupAdmin.ResumeLayout(False)
        Me.groupAdmin.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents err As System.Windows.Forms.ErrorProvider
    Friend WithEvents splitMain As System.Windows.Forms.SplitContainer
    Friend WithEvents groupViews As System.Windows.Forms.GroupBox
    Friend WithEvents tree As ZendaDor.ctrlTreeViewExtended
    Friend WithEvents tool As System.Windows.Forms.ToolStrip
    Friend WithEvents toolAdd As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolSep3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolRemove As System.Windows.Forms.ToolStripButton
    Friend WithEvents groupAdmin As System.Windows.Forms.GroupBox
    Friend WithEvents lblSatOrg As System.Windows.Forms.Label
    Friend WithEvents cmbSatOrg As System.Windows.Forms.ComboBox
    Friend WithEvents lblAdmin As System.Windows.Forms.Label
    Friend WithEvents cmbOperator As System.Windows.Forms.ComboBox
    Friend WithEvents lblOperator As System.Windows.Forms.Label
    Friend WithEvents cmbAdmin As System.Windows.Forms.ComboBox
End Class
