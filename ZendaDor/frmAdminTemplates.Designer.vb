<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAdminTemplates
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
        pnlBottom = New Panel()
        btnCancel = New Button()
        btnOK = New Button()
        groupTemplate = New GroupBox()
        lv = New ctrlListViewExtended()
        colName = New ColumnHeader()
        colPath = New ColumnHeader()
        toolData = New ToolStrip()
        toolAdd = New ToolStripButton()
        toolEdit = New ToolStripButton()
        toolRename = New ToolStripButton()
        toolSep1 = New ToolStripSeparator()
        toolRemove = New ToolStripButton()
        pnlBottom.SuspendLayout()
        groupTemplate.SuspendLayout()
        toolData.SuspendLayout()
        SuspendLayout()
        ' 
        ' pnlBottom
        ' 
        pnlBottom.Controls.Add(btnCancel)
        pnlBottom.Controls.Add(btnOK)
        pnlBottom.Dock = DockStyle.Bottom
        pnlBottom.Location = New Point(0, 286)
        pnlBottom.Name = "pnlBottom"
        pnlBottom.Size = New Size(741, 57)
        pnlBottom.TabIndex = 39
        ' 
        ' btnCancel
        ' 
        btnCancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnCancel.DialogResult = DialogResult.Cancel
        btnCancel.Location = New Point(473, 19)
        btnCancel.Name = "btnCancel"
        btnCancel.Size = New Size(125, 23)
        btnCancel.TabIndex = 10
        btnCancel.Text = "Cancel"
        btnCancel.UseVisualStyleBackColor = True
        ' 
        ' btnOK
        ' 
        btnOK.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnOK.DialogResult = DialogResult.OK
        btnOK.Location = New Point(605, 19)
        btnOK.Name = "btnOK"
        btnOK.Size = New Size(125, 23)
        btnOK.TabIndex = 11
        btnOK.Text = "OK"
        btnOK.UseVisualStyleBackColor = True
        ' 
        ' groupTemplate
        ' 
        groupTemplate.BackColor = SystemColors.Window
        groupTemplate.Controls.Add(lv)
        groupTemplate.Controls.Add(toolData)
        groupTemplate.Dock = DockStyle.Fill
        groupTemplate.Location = New Point(0, 0)
        groupTemplate.Name = "groupTemplate"
        groupTemplate.Size = New Size(741, 286)
        groupTemplate.TabIndex = 40
        groupTemplate.TabStop = False
        groupTemplate.Text = "Admin Templates"
        ' 
        ' lv
        ' 
        lv.Columns.AddRange(New ColumnHeader() {colName, colPath})
        lv.Dock = DockStyle.Fill
        lv.FullRowSelect = True
        lv.GridLines = True
        lv.HideSelection = False
        lv.LabelEdit = True
        lv.Location = New Point(3, 42)
        lv.MultiSelect = False
        lv.Name = "lv"
        lv.Size = New Size(735, 241)
        lv.TabIndex = 11
        lv.UseCompatibleStateImageBehavior = False
        lv.View = View.Details
        ' 
        ' colName
        ' 
        colName.Text = "Name"
        colName.Width = 200
        ' 
        ' colPath
        ' 
        colPath.Text = "Admin Data"
        colPath.Width = 400
        ' 
        ' toolData
        ' 
        toolData.GripStyle = ToolStripGripStyle.Hidden
        toolData.Items.AddRange(New ToolStripItem() {toolAdd, toolEdit, toolRename, toolSep1, toolRemove})
        toolData.Location = New Point(3, 17)
        toolData.Name = "toolData"
        toolData.Size = New Size(735, 25)
        toolData.TabIndex = 9
        toolData.Text = "ToolStrip1"
        ' 
        ' toolAdd
        ' 
        toolAdd.DisplayStyle = ToolStripItemDisplayStyle.Image
        toolAdd.Image = My.Resources.Resources.add1
        toolAdd.ImageTransparentColor = Color.Magenta
        toolAdd.Name = "toolAdd"
        toolAdd.Size = New Size(23, 22)
        toolAdd.Text = "Add"
        ' 
        ' toolEdit
        ' 
        toolEdit.DisplayStyle = ToolStripItemDisplayStyle.Image
        toolEdit.Image = My.Resources.Resources.edit2
        toolEdit.ImageTransparentColor = Color.Magenta
        toolEdit.Name = "toolEdit"
        toolEdit.Size = New Size(23, 22)
        toolEdit.Text = "Edit"
        ' 
        ' toolRename
        ' 
        toolRename.DisplayStyle = ToolStripItemDisplayStyle.Image
        toolRename.Image = My.Resources.Resources.rename
        toolRename.ImageTransparentColor = Color.Magenta
        toolRename.Name = "toolRename"
        toolRename.Size = New Size(23, 22)
        toolRename.Text = "Rename"
        ' 
        ' toolSep1
        ' 
        toolSep1.Name = "toolSep1"
        toolSep1.Size = New Size(6, 25)
        ' 
        ' toolRemove
        ' 
        toolRemove.DisplayStyle = ToolStripItemDisplayStyle.Image
        toolRemove.Image = My.Resources.Resources.delete5
        toolRemove.ImageTransparentColor = Color.Magenta
        toolRemove.Name = "toolRemove"
        toolRemove.Size = New Size(23, 22)
        toolRemove.Text = "Remove"
        ' 
        ' frmAdminTemplates
        ' 
        AutoScaleDimensions = New SizeF(96F, 96F)
        AutoScaleMode = AutoScaleMode.Dpi
        ClientSize = New Size(741, 343)
        Controls.Add(groupTemplate)
        Controls.Add(pnlBottom)
        Font = New Font("Tahoma", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        KeyPreview = True
        MaximizeBox = False
        MinimizeBox = False
        Name = "frmAdminTemplates"
        StartPosition = FormStartPosition.CenterParent
        Text = "Admin Templates"
        pnlBottom.ResumeLayout(False)
        groupTemplate.ResumeLayout(False)
        groupTemplate.PerformLayout()
        toolData.ResumeLayout(False)
        toolData.PerformLayout()
        ResumeLayout(False)
    End Sub

    Friend WithEvents pnlBottom As Panel
    Friend WithEvents btnCancel As Button
    Friend WithEvents btnOK As Button
    Friend WithEvents groupTemplate As GroupBox
    Friend WithEvents toolData As ToolStrip
    Friend WithEvents toolAdd As ToolStripButton
    Friend WithEvents toolRename As ToolStripButton
    Friend WithEvents toolEdit As ToolStripButton
    Friend WithEvents toolSep1 As ToolStripSeparator
    Friend WithEvents toolRemove As ToolStripButton
    Friend WithEvents lv As ctrlListViewExtended
    Friend WithEvents colName As ColumnHeader
    Friend WithEvents colPath As ColumnHeader
End Class
