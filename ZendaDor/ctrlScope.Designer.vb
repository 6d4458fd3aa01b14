<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrlScope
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
        Me.il = New System.Windows.Forms.ImageList(Me.components)
        Me.group = New System.Windows.Forms.GroupBox()
        Me.splitMain = New System.Windows.Forms.SplitContainer()
        Me.treeInput = New ZendaDor.ctrlTreeViewExtended()
        Me.treeOutput = New ZendaDor.ctrlTreeViewExtended()
        Me.tool = New System.Windows.Forms.ToolStrip()
        Me.toolAdd = New System.Windows.Forms.ToolStripButton()
        Me.toolEdit = New System.Windows.Forms.ToolStripButton()
        Me.toolRemove = New System.Windows.Forms.ToolStripButton()
        Me.group.SuspendLayout()
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitMain.Panel1.SuspendLayout()
        Me.splitMain.Panel2.SuspendLayout()
        Me.splitMain.SuspendLayout()
        Me.tool.SuspendLayout()
        Me.SuspendLayout()
        '
        'il
        '
        Me.il.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.il.ImageSize = New System.Drawing.Size(16, 16)
        Me.il.TransparentColor = System.Drawing.Color.Transparent
        '
        'group
        '
        Me.group.Controls.Add(Me.splitMain)
        Me.group.Dock = System.Windows.Forms.DockStyle.Fill
        Me.group.Location = New System.Drawing.Point(0, 0)
        Me.group.Name = "group"
        Me.group.Size = New System.Drawing.Size(466, 427)
        Me.group.TabIndex = 0
        Me.group.TabStop = False
        Me.group.Text = "Scope"
        '
        'splitMain
        '
        Me.splitMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitMain.Location = New System.Drawing.Point(3, 17)
        Me.splitMain.Name = "splitMain"
        '
        'splitMain.Panel1
        '
        Me.splitMain.Panel1.Controls.Add(Me.treeInput)
        '
        'splitMain.Panel2
        '
        Me.splitMain.Panel2.Controls.Add(Me.treeOutput)
        Me.splitMain.Panel2.Controls.Add(Me.tool)
        Me.splitMain.Size = New System.Drawing.Size(460, 407)
        Me.splitMain.SplitterDistance = 235
        Me.splitMain.TabIndex = 1
        '
        'treeInput
        '
        Me.treeInput.ClosedFolderImage = "CFOLDER"
        Me.treeInput.Dock = System.Windows.Forms.DockStyle.Fill
        Me.treeInput.DragAcrossTreeview = False
        Me.treeInput.HideSelection = False
        Me.treeInput.Location = New System.Drawing.Point(0, 0)
        Me.treeInput.Name = "treeInput"
        Me.treeInput.OpenFolderImage = "OFOLDER"
        Me.treeInput.ShowTransparentCursorImage = True
        Me.treeInput.Size = New System.Drawing.Size(235, 407)
        Me.treeInput.TabIndex = 0
        '
        'treeOutput
        '
        Me.treeOutput.AllowDrop = True
        Me.treeOutput.ClosedFolderImage = "CFOLDER"
        Me.treeOutput.Dock = System.Windows.Forms.DockStyle.Fill
        Me.treeOutput.DragAcrossTreeview = False
        Me.treeOutput.HideSelection = False
        Me.treeOutput.LabelEdit = True
        Me.treeOutput.Location = New System.Drawing.Point(0, 25)
        Me.treeOutput.Name = "treeOutput"
        Me.treeOutput.OpenFolderImage = "OFOLDER"
        Me.treeOutput.ShowTransparentCursorImage = True
        Me.treeOutput.Size = New System.Drawing.Size(221, 382)
        Me.treeOutput.TabIndex = 3
        '
        'tool
        '
        Me.tool.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tool.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolAdd, Me.toolEdit, Me.toolRemove})
        Me.tool.Location = New System.Drawing.Point(0, 0)
        Me.tool.Name = "tool"
        Me.tool.Size = New System.Drawing.Size(221, 25)
        Me.tool.TabIndex = 2
        Me.tool.Text = "ToolStrip1"
        '
        'toolAdd
        '
        Me.toolAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolAdd.Enabled = False
        Me.toolAdd.Image = My.Resources.Resources.add1
        Me.toolAdd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolAdd.Name = "toolAdd"
        Me.toolAdd.Size = New System.Drawing.Size(23, 22)
        Me.toolAdd.Text = "Add"
        '
        'toolEdit
        '
        Me.toolEdit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolEdit.Enabled = False
        Me.toolEdit.Image = My.Resources.Resources.edit2
        Me.toolEdit.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolEdit.Name = "toolEdit"
        Me.toolEdit.Size = New System.Drawing.Size(23, 22)
        Me.toolEdit.Text = "Edit"
        '
        'toolRemove
        '
        Me.toolRemove.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolRemove.Enabled = False
        Me.toolRemove.Image = My.Resources.Resources.delete5
        Me.toolRemove.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolRemove.Name = "toolRemove"
        Me.toolRemove.Size = New System.Drawing.Size(23, 22)
        Me.toolRemove.Text = "Remove"
        '
        'ctrlScope
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.group)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctrlScope"
        Me.Size = New System.Drawing.Size(466, 427)
        Me.group.ResumeLayout(False)
        Me.splitMain.Panel1.ResumeLayout(False)
        Me.splitMain.Panel2.ResumeLayout(False)
        Me.splitMain.Panel2.PerformLayout()
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitMain.ResumeLayout(False)
        Me.tool.ResumeLayout(False)
        Me.tool.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents il As System.Windows.Forms.ImageList
    Friend WithEvents group As System.Windows.Forms.GroupBox
    Friend WithEvents splitMain As System.Windows.Forms.SplitContainer
    Friend WithEvents treeInput As ZendaDor.ctrlTreeViewExtended
    Friend WithEvents treeOutput As ZendaDor.ctrlTreeViewExtended
    Friend WithEvents tool As System.Windows.Forms.ToolStrip
    Friend WithEvents toolAdd As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolEdit As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolRemove As System.Windows.Forms.ToolStripButton

End Class
