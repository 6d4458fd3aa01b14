<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrlConstraints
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
        Me.group = New System.Windows.Forms.GroupBox()
        Me.lv = New ZendaDor.ctrlListViewExtended()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.tool = New System.Windows.Forms.ToolStrip()
        Me.toolAdd = New System.Windows.Forms.ToolStripDropDownButton()
        Me.toolEdit = New System.Windows.Forms.ToolStripButton()
        Me.toolSep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolRename = New System.Windows.Forms.ToolStripButton()
        Me.toolCopy = New System.Windows.Forms.ToolStripButton()
        Me.toolSep2 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolRemove = New System.Windows.Forms.ToolStripButton()
        Me.group.SuspendLayout()
        Me.tool.SuspendLayout()
        Me.SuspendLayout()
        '
        'group
        '
        Me.group.Controls.Add(Me.lv)
        Me.group.Controls.Add(Me.tool)
        Me.group.Dock = System.Windows.Forms.DockStyle.Fill
        Me.group.Location = New System.Drawing.Point(0, 0)
        Me.group.Name = "group"
        Me.group.Size = New System.Drawing.Size(811, 328)
        Me.group.TabIndex = 1
        Me.group.TabStop = False
        Me.group.Text = "Constraints"
        '
        'lv
        '
        Me.lv.CheckBoxes = True
        Me.lv.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3})
        Me.lv.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lv.FullRowSelect = True
        Me.lv.GridLines = True
        Me.lv.HideSelection = False
        Me.lv.LabelEdit = True
        Me.lv.Location = New System.Drawing.Point(3, 42)
        Me.lv.MultiSelect = False
        Me.lv.Name = "lv"
        Me.lv.Size = New System.Drawing.Size(805, 283)
        Me.lv.TabIndex = 2
        Me.lv.UseCompatibleStateImageBehavior = False
        Me.lv.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Name"
        Me.ColumnHeader1.Width = 200
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Constraint"
        Me.ColumnHeader2.Width = 400
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Scope"
        Me.ColumnHeader3.Width = 400
        '
        'tool
        '
        Me.tool.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tool.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolAdd, Me.toolEdit, Me.toolSep1, Me.toolRename, Me.toolCopy, Me.toolSep2, Me.toolRemove})
        Me.tool.Location = New System.Drawing.Point(3, 17)
        Me.tool.Name = "tool"
        Me.tool.Size = New System.Drawing.Size(805, 25)
        Me.tool.TabIndex = 0
        Me.tool.Text = "ToolStrip1"
        '
        'toolAdd
        '
        Me.toolAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolAdd.Image = My.Resources.Resources.add1
        Me.toolAdd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolAdd.Name = "toolAdd"
        Me.toolAdd.Size = New System.Drawing.Size(29, 22)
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
        'toolRename
        '
        Me.toolRename.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolRename.Image = My.Resources.Resources.rename
        Me.toolRename.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolRename.Name = "toolRename"
        Me.toolRename.Size = New System.Drawing.Size(23, 22)
        Me.toolRename.Text = "Rename"
        '
        'toolCopy
        '
        Me.toolCopy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolCopy.Image = My.Resources.Resources.copy
        Me.toolCopy.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolCopy.Name = "toolCopy"
        Me.toolCopy.Size = New System.Drawing.Size(23, 22)
        Me.toolCopy.Text = "Copy"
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
        'ctrlConstraints
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.group)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctrlConstraints"
        Me.Size = New System.Drawing.Size(811, 328)
        Me.group.ResumeLayout(False)
        Me.group.PerformLayout()
        Me.tool.ResumeLayout(False)
        Me.tool.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents group As System.Windows.Forms.GroupBox
    Friend WithEvents tool As System.Windows.Forms.ToolStrip
    Friend WithEvents toolEdit As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolRename As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolCopy As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolSep2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolRemove As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolAdd As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents lv As ZendaDor.ctrlListViewExtended
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader

End Class
