<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrlOutput
    Inherits System.Windows.Forms.UserControl

    'UserControl 覆寫 Dispose 以清除元件清單。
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
    Friend WithEvents groupOutput As System.Windows.Forms.GroupBox

    Friend WithEvents treeOutput As ctrlTreeViewExtended
    Friend WithEvents toolOutput As System.Windows.Forms.ToolStrip
    Friend WithEvents toolOutputAdd As System.Windows.Forms.ToolStripButton

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.groupOutput = New System.Windows.Forms.GroupBox()
        Me.treeOutput = New ZendaDor.ctrlTreeViewExtended()
        Me.toolOutput = New System.Windows.Forms.ToolStrip()
        Me.toolOutputAdd = New System.Windows.Forms.ToolStripButton()
        Me.toolOutputRemove = New System.Windows.Forms.ToolStripButton()
        Me.toolSep = New System.Windows.Forms.ToolStripSeparator()
        Me.toolOutputNew = New System.Windows.Forms.ToolStripButton()
        Me.toolOutputEdit = New System.Windows.Forms.ToolStripButton()
        Me.groupOutput.SuspendLayout()
        Me.toolOutput.SuspendLayout()
        Me.SuspendLayout()
        '
        'groupOutput
        '
        Me.groupOutput.Controls.Add(Me.treeOutput)
        Me.groupOutput.Controls.Add(Me.toolOutput)
        Me.groupOutput.Dock = System.Windows.Forms.DockStyle.Fill
        Me.groupOutput.Location = New System.Drawing.Point(0, 0)
        Me.groupOutput.Name = "groupOutput"
        Me.groupOutput.Size = New System.Drawing.Size(325, 334)
        Me.groupOutput.TabIndex = 0
        Me.groupOutput.TabStop = False
        Me.groupOutput.Text = "Output"
        '
        'treeOutput
        '
        Me.treeOutput.AllowDrop = True
        Me.treeOutput.ClosedFolderImage = "CFOLDER"
        Me.treeOutput.Dock = System.Windows.Forms.DockStyle.Fill
        Me.treeOutput.DragAcrossTreeview = False
        Me.treeOutput.HideSelection = False
        Me.treeOutput.LabelEdit = True
        Me.treeOutput.Location = New System.Drawing.Point(3, 43)
        Me.treeOutput.Name = "treeOutput"
        Me.treeOutput.OpenFolderImage = "OFOLDER"
        Me.treeOutput.ShowTransparentCursorImage = True
        Me.treeOutput.Size = New System.Drawing.Size(319, 288)
        Me.treeOutput.TabIndex = 2
        '
        'toolOutput
        '
        Me.toolOutput.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.toolOutput.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolOutputAdd, Me.toolOutputRemove, Me.toolSep, Me.toolOutputNew, Me.toolOutputEdit})
        Me.toolOutput.Location = New System.Drawing.Point(3, 18)
        Me.toolOutput.Name = "toolOutput"
        Me.toolOutput.Size = New System.Drawing.Size(319, 25)
        Me.toolOutput.TabIndex = 1
        Me.toolOutput.Text = "ToolStrip1"
        '
        'toolOutputAdd
        '
        Me.toolOutputAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolOutputAdd.Enabled = False
        Me.toolOutputAdd.Image = My.Resources.Resources.output_add
        Me.toolOutputAdd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolOutputAdd.Name = "toolOutputAdd"
        Me.toolOutputAdd.Size = New System.Drawing.Size(23, 22)
        Me.toolOutputAdd.Text = "Add"
        '
        'toolOutputRemove
        '
        Me.toolOutputRemove.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolOutputRemove.Enabled = False
        Me.toolOutputRemove.Image = My.Resources.Resources.delete5
        Me.toolOutputRemove.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolOutputRemove.Name = "toolOutputRemove"
        Me.toolOutputRemove.Size = New System.Drawing.Size(23, 22)
        Me.toolOutputRemove.Text = "Remove"
        '
        'toolSep
        '
        Me.toolSep.Name = "toolSep"
        Me.toolSep.Size = New System.Drawing.Size(6, 25)
        '
        'toolOutputNew
        '
        Me.toolOutputNew.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolOutputNew.Image = My.Resources.Resources.output_new
        Me.toolOutputNew.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolOutputNew.Name = "toolOutputNew"
        Me.toolOutputNew.Size = New System.Drawing.Size(23, 22)
        Me.toolOutputNew.Text = "New"
        '
        'toolOutputEdit
        '
        Me.toolOutputEdit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolOutputEdit.Enabled = False
        Me.toolOutputEdit.Image = My.Resources.Resources.output_edit
        Me.toolOutputEdit.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolOutputEdit.Name = "toolOutputEdit"
        Me.toolOutputEdit.Size = New System.Drawing.Size(23, 22)
        Me.toolOutputEdit.Text = "Edit"
        '
        'ctrlOutput
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.groupOutput)
        Me.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctrlOutput"
        Me.Size = New System.Drawing.Size(325, 334)
        Me.groupOutput.ResumeLayout(False)
        Me.groupOutput.PerformLayout()
        Me.toolOutput.ResumeLayout(False)
        Me.toolOutput.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents toolOutputEdit As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolOutputRemove As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolSep As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolOutputNew As System.Windows.Forms.ToolStripButton
End Class
