<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrlCriteria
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
        Me.groupCriteria = New System.Windows.Forms.GroupBox()
        Me.treeCriteria = New ZendaDor.ctrlTreeViewExtended()
        Me.toolCriteria = New System.Windows.Forms.ToolStrip()
        Me.toolCriteriaAdd = New System.Windows.Forms.ToolStripButton()
        Me.toolCriteriaEdit = New System.Windows.Forms.ToolStripButton()
        Me.toolCriteriaRemove = New System.Windows.Forms.ToolStripButton()
        Me.toolSep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolCriteriaOut = New System.Windows.Forms.ToolStripButton()
        Me.toolSep2 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolCriteriaInsert = New System.Windows.Forms.ToolStripButton()
        Me.toolCriteriaClear = New System.Windows.Forms.ToolStripButton()
        Me.groupCriteria.SuspendLayout()
        Me.toolCriteria.SuspendLayout()
        Me.SuspendLayout()
        '
        'groupCriteria
        '
        Me.groupCriteria.Controls.Add(Me.treeCriteria)
        Me.groupCriteria.Controls.Add(Me.toolCriteria)
        Me.groupCriteria.Dock = System.Windows.Forms.DockStyle.Fill
        Me.groupCriteria.Location = New System.Drawing.Point(0, 0)
        Me.groupCriteria.Name = "groupCriteria"
        Me.groupCriteria.Size = New System.Drawing.Size(433, 400)
        Me.groupCriteria.TabIndex = 0
        Me.groupCriteria.TabStop = False
        Me.groupCriteria.Text = "Criteria"
        '
        'treeCriteria
        '
        Me.treeCriteria.AllowDrop = True
        Me.treeCriteria.ClosedFolderImage = "CFOLDER"
        Me.treeCriteria.Dock = System.Windows.Forms.DockStyle.Fill
        Me.treeCriteria.DragAcrossTreeview = False
        Me.treeCriteria.HideSelection = False
        Me.treeCriteria.LabelEdit = True
        Me.treeCriteria.Location = New System.Drawing.Point(3, 43)
        Me.treeCriteria.Name = "treeCriteria"
        Me.treeCriteria.OpenFolderImage = "OFOLDER"
        Me.treeCriteria.ShowTransparentCursorImage = True
        Me.treeCriteria.Size = New System.Drawing.Size(427, 354)
        Me.treeCriteria.TabIndex = 2
        '
        'toolCriteria
        '
        Me.toolCriteria.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.toolCriteria.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolCriteriaAdd, Me.toolCriteriaEdit, Me.toolCriteriaRemove, Me.toolSep1, Me.toolCriteriaOut, Me.toolSep2, Me.toolCriteriaInsert, Me.toolCriteriaClear})
        Me.toolCriteria.Location = New System.Drawing.Point(3, 18)
        Me.toolCriteria.Name = "toolCriteria"
        Me.toolCriteria.Size = New System.Drawing.Size(427, 25)
        Me.toolCriteria.TabIndex = 1
        Me.toolCriteria.Text = "ToolStrip1"
        '
        'toolCriteriaAdd
        '
        Me.toolCriteriaAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolCriteriaAdd.Enabled = False
        Me.toolCriteriaAdd.Image = My.Resources.Resources.add1
        Me.toolCriteriaAdd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolCriteriaAdd.Name = "toolCriteriaAdd"
        Me.toolCriteriaAdd.Size = New System.Drawing.Size(23, 22)
        Me.toolCriteriaAdd.Text = "Add"
        '
        'toolCriteriaEdit
        '
        Me.toolCriteriaEdit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolCriteriaEdit.Enabled = False
        Me.toolCriteriaEdit.Image = My.Resources.Resources.edit2
        Me.toolCriteriaEdit.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolCriteriaEdit.Name = "toolCriteriaEdit"
        Me.toolCriteriaEdit.Size = New System.Drawing.Size(23, 22)
        Me.toolCriteriaEdit.Text = "Edit"
        '
        'toolCriteriaRemove
        '
        Me.toolCriteriaRemove.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolCriteriaRemove.Enabled = False
        Me.toolCriteriaRemove.Image = My.Resources.Resources.delete5
        Me.toolCriteriaRemove.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolCriteriaRemove.Name = "toolCriteriaRemove"
        Me.toolCriteriaRemove.Size = New System.Drawing.Size(23, 22)
        Me.toolCriteriaRemove.Text = "Remove"
        '
        'toolSep1
        '
        Me.toolSep1.Name = "toolSep1"
        Me.toolSep1.Size = New System.Drawing.Size(6, 25)
        '
        'toolCriteriaOut
        '
        Me.toolCriteriaOut.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolCriteriaOut.Enabled = False
        Me.toolCriteriaOut.Image = My.Resources.Resources.criteria_out
        Me.toolCriteriaOut.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolCriteriaOut.Name = "toolCriteriaOut"
        Me.toolCriteriaOut.Size = New System.Drawing.Size(23, 22)
        Me.toolCriteriaOut.Text = ">>"
        '
        'toolSep2
        '
        Me.toolSep2.Name = "toolSep2"
        Me.toolSep2.Size = New System.Drawing.Size(6, 25)
        '
        'toolCriteriaInsert
        '
        Me.toolCriteriaInsert.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolCriteriaInsert.Enabled = False
        Me.toolCriteriaInsert.Image = My.Resources.Resources.criteria_insert
        Me.toolCriteriaInsert.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolCriteriaInsert.Name = "toolCriteriaInsert"
        Me.toolCriteriaInsert.Size = New System.Drawing.Size(23, 22)
        Me.toolCriteriaInsert.Text = "Insert"
        '
        'toolCriteriaClear
        '
        Me.toolCriteriaClear.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolCriteriaClear.Enabled = False
        Me.toolCriteriaClear.Image = My.Resources.Resources.clear
        Me.toolCriteriaClear.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolCriteriaClear.Name = "toolCriteriaClear"
        Me.toolCriteriaClear.Size = New System.Drawing.Size(23, 22)
        Me.toolCriteriaClear.Text = "Clear"
        '
        'ctrlCriteria
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.groupCriteria)
        Me.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctrlCriteria"
        Me.Size = New System.Drawing.Size(433, 400)
        Me.groupCriteria.ResumeLayout(False)
        Me.groupCriteria.PerformLayout()
        Me.toolCriteria.ResumeLayout(False)
        Me.toolCriteria.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents groupCriteria As GroupBox
    Friend WithEvents treeCriteria As ctrlTreeViewExtended
    Friend WithEvents toolCriteria As ToolStrip
    Friend WithEvents toolCriteriaAdd As ToolStripButton
    Friend WithEvents toolCriteriaEdit As ToolStripButton
    Friend WithEvents toolCriteriaRemove As ToolStripButton
    Friend WithEvents toolSep1 As ToolStripSeparator
    Friend WithEvents toolCriteriaOut As ToolStripButton
    Friend WithEvents toolSep2 As ToolStripSeparator
    Friend WithEvents toolCriteriaInsert As ToolStripButton
    Friend WithEvents toolCriteriaClear As ToolStripButton
End Class
