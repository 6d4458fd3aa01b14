<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSort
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSort))
        Me.pnlBottom = New System.Windows.Forms.Panel()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.splitMain = New System.Windows.Forms.SplitContainer()
        Me.groupSave = New System.Windows.Forms.GroupBox()
        Me.treeSaved = New System.Windows.Forms.TreeView()
        Me.toolSaved = New System.Windows.Forms.ToolStrip()
        Me.toolSavedRename = New System.Windows.Forms.ToolStripButton()
        Me.toolSavedRemove = New System.Windows.Forms.ToolStripButton()
        Me.groupSort = New System.Windows.Forms.GroupBox()
        Me.lv = New System.Windows.Forms.ListView()
        Me.colName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colOrder = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.tool = New System.Windows.Forms.ToolStrip()
        Me.toolAddLevel = New System.Windows.Forms.ToolStripDropDownButton()
        Me.mnuAddDummy = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolRemoveLevel = New System.Windows.Forms.ToolStripButton()
        Me.toolSep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolMoveUp = New System.Windows.Forms.ToolStripButton()
        Me.toolMoveDown = New System.Windows.Forms.ToolStripButton()
        Me.toolSep2 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolOrder = New System.Windows.Forms.ToolStripButton()
        Me.toolSep3 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolSave = New System.Windows.Forms.ToolStripButton()
        Me.pnlBottom.SuspendLayout()
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitMain.Panel1.SuspendLayout()
        Me.splitMain.Panel2.SuspendLayout()
        Me.splitMain.SuspendLayout()
        Me.groupSave.SuspendLayout()
        Me.toolSaved.SuspendLayout()
        Me.groupSort.SuspendLayout()
        Me.tool.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlBottom
        '
        Me.pnlBottom.BackColor = System.Drawing.SystemColors.Control
        Me.pnlBottom.Controls.Add(Me.btnCancel)
        Me.pnlBottom.Controls.Add(Me.btnOK)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 204)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(684, 57)
        Me.pnlBottom.TabIndex = 3
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(416, 19)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(125, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(548, 19)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(125, 23)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'splitMain
        '
        Me.splitMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitMain.Location = New System.Drawing.Point(0, 0)
        Me.splitMain.Name = "splitMain"
        '
        'splitMain.Panel1
        '
        Me.splitMain.Panel1.Controls.Add(Me.groupSave)
        '
        'splitMain.Panel2
        '
        Me.splitMain.Panel2.Controls.Add(Me.groupSort)
        Me.splitMain.Size = New System.Drawing.Size(684, 204)
        Me.splitMain.SplitterDistance = 189
        Me.splitMain.TabIndex = 4
        '
        'groupSave
        '
        Me.groupSave.Controls.Add(Me.treeSaved)
        Me.groupSave.Controls.Add(Me.toolSaved)
        Me.groupSave.Dock = System.Windows.Forms.DockStyle.Fill
        Me.groupSave.Location = New System.Drawing.Point(0, 0)
        Me.groupSave.Name = "groupSave"
        Me.groupSave.Size = New System.Drawing.Size(189, 204)
        Me.groupSave.TabIndex = 0
        Me.groupSave.TabStop = False
        Me.groupSave.Text = "Saved Sorts"
        '
        'treeSaved
        '
        Me.treeSaved.Dock = System.Windows.Forms.DockStyle.Fill
        Me.treeSaved.LabelEdit = True
        Me.treeSaved.Location = New System.Drawing.Point(3, 42)
        Me.treeSaved.Name = "treeSaved"
        Me.treeSaved.Size = New System.Drawing.Size(183, 159)
        Me.treeSaved.TabIndex = 1
        '
        'toolSaved
        '
        Me.toolSaved.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.toolSaved.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolSavedRename, Me.toolSavedRemove})
        Me.toolSaved.Location = New System.Drawing.Point(3, 17)
        Me.toolSaved.Name = "toolSaved"
        Me.toolSaved.Size = New System.Drawing.Size(183, 25)
        Me.toolSaved.TabIndex = 0
        Me.toolSaved.Text = "ToolStrip1"
        '
        'toolSavedRename
        '
        Me.toolSavedRename.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolSavedRename.Image = My.Resources.Resources.rename
        Me.toolSavedRename.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolSavedRename.Name = "toolSavedRename"
        Me.toolSavedRename.Size = New System.Drawing.Size(23, 22)
        Me.toolSavedRename.Text = "Rename"
        '
        'toolSavedRemove
        '
        Me.toolSavedRemove.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolSavedRemove.Image = My.Resources.Resources.delete5
        Me.toolSavedRemove.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolSavedRemove.Name = "toolSavedRemove"
        Me.toolSavedRemove.Size = New System.Drawing.Size(23, 22)
        Me.toolSavedRemove.Text = "Remove"
        '
        'groupSort
        '
        Me.groupSort.Controls.Add(Me.lv)
        Me.groupSort.Controls.Add(Me.tool)
        Me.groupSort.Dock = System.Windows.Forms.DockStyle.Fill
        Me.groupSort.Location = New System.Drawing.Point(0, 0)
        Me.groupSort.Name = "groupSort"
        Me.groupSort.Size = New System.Drawing.Size(491, 204)
        Me.groupSort.TabIndex = 0
        Me.groupSort.TabStop = False
        Me.groupSort.Text = "Sort Data"
        '
        'lv
        '
        Me.lv.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colName, Me.colOrder})
        Me.lv.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lv.FullRowSelect = True
        Me.lv.HideSelection = False
        Me.lv.Location = New System.Drawing.Point(3, 42)
        Me.lv.MultiSelect = False
        Me.lv.Name = "lv"
        Me.lv.Size = New System.Drawing.Size(485, 159)
        Me.lv.TabIndex = 9
        Me.lv.UseCompatibleStateImageBehavior = False
        Me.lv.View = System.Windows.Forms.View.Details
        '
        'colName
        '
        Me.colName.Text = "Data"
        Me.colName.Width = 300
        '
        'colOrder
        '
        Me.colOrder.Text = "Order"
        Me.colOrder.Width = 150
        '
        'tool
        '
        Me.tool.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tool.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolAddLevel, Me.toolRemoveLevel, Me.toolSep1, Me.toolMoveUp, Me.toolMoveDown, Me.toolSep2, Me.toolOrder, Me.toolSep3, Me.toolSave})
        Me.tool.Location = New System.Drawing.Point(3, 17)
        Me.tool.Name = "tool"
        Me.tool.Size = New System.Drawing.Size(485, 25)
        Me.tool.TabIndex = 8
        Me.tool.Text = "ToolStrip1"
        '
        'toolAddLevel
        '
        Me.toolAddLevel.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAddDummy})
        Me.toolAddLevel.Image = My.Resources.Resources.add2
        Me.toolAddLevel.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolAddLevel.Name = "toolAddLevel"
        Me.toolAddLevel.Size = New System.Drawing.Size(88, 22)
        Me.toolAddLevel.Text = "Add Level"
        '
        'mnuAddDummy
        '
        Me.mnuAddDummy.Name = "mnuAddDummy"
        Me.mnuAddDummy.Size = New System.Drawing.Size(132, 22)
        Me.mnuAddDummy.Text = "<dummy>"
        '
        'toolRemoveLevel
        '
        Me.toolRemoveLevel.Image = My.Resources.Resources.delete5
        Me.toolRemoveLevel.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolRemoveLevel.Name = "toolRemoveLevel"
        Me.toolRemoveLevel.Size = New System.Drawing.Size(100, 22)
        Me.toolRemoveLevel.Text = "Remove Level"
        '
        'toolSep1
        '
        Me.toolSep1.Name = "toolSep1"
        Me.toolSep1.Size = New System.Drawing.Size(6, 25)
        '
        'toolMoveUp
        '
        Me.toolMoveUp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolMoveUp.Image = My.Resources.Resources.move_up
        Me.toolMoveUp.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolMoveUp.Name = "toolMoveUp"
        Me.toolMoveUp.Size = New System.Drawing.Size(23, 22)
        Me.toolMoveUp.Text = "Up"
        '
        'toolMoveDown
        '
        Me.toolMoveDown.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolMoveDown.Image = CType(resources.GetObject("toolMoveDown.Image"), System.Drawing.Image)
        Me.toolMoveDown.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolMoveDown.Name = "toolMoveDown"
        Me.toolMoveDown.Size = New System.Drawing.Size(23, 22)
        Me.toolMoveDown.Text = "Down"
        '
        'toolSep2
        '
        Me.toolSep2.Name = "toolSep2"
        Me.toolSep2.Size = New System.Drawing.Size(6, 25)
        '
        'toolOrder
        '
        Me.toolOrder.Image = My.Resources.Resources.sort_asc
        Me.toolOrder.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolOrder.Name = "toolOrder"
        Me.toolOrder.Size = New System.Drawing.Size(57, 22)
        Me.toolOrder.Text = "Order"
        '
        'toolSep3
        '
        Me.toolSep3.Name = "toolSep3"
        Me.toolSep3.Size = New System.Drawing.Size(6, 25)
        '
        'toolSave
        '
        Me.toolSave.Image = My.Resources.Resources.tab_save
        Me.toolSave.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolSave.Name = "toolSave"
        Me.toolSave.Size = New System.Drawing.Size(51, 22)
        Me.toolSave.Text = "Save"
        '
        'frmSort
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(684, 261)
        Me.Controls.Add(Me.splitMain)
        Me.Controls.Add(Me.pnlBottom)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSort"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Sort"
        Me.pnlBottom.ResumeLayout(False)
        Me.splitMain.Panel1.ResumeLayout(False)
        Me.splitMain.Panel2.ResumeLayout(False)
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitMain.ResumeLayout(False)
        Me.groupSave.ResumeLayout(False)
        Me.groupSave.PerformLayout()
        Me.toolSaved.ResumeLayout(False)
        Me.toolSaved.PerformLayout()
        Me.groupSort.ResumeLayout(False)
        Me.groupSort.PerformLayout()
        Me.tool.ResumeLayout(False)
        Me.tool.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents splitMain As System.Windows.Forms.SplitContainer
    Friend WithEvents groupSort As System.Windows.Forms.GroupBox
    Friend WithEvents lv As System.Windows.Forms.ListView
    Friend WithEvents colName As System.Windows.Forms.ColumnHeader
    Friend WithEvents colOrder As System.Windows.Forms.ColumnHeader
    Friend WithEvents tool As System.Windows.Forms.ToolStrip
    Friend WithEvents toolAddLevel As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents mnuAddDummy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolRemoveLevel As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolOrder As System.Windows.Forms.ToolStripButton
    Friend WithEvents groupSave As System.Windows.Forms.GroupBox
    Friend WithEvents toolSaved As System.Windows.Forms.ToolStrip
    Friend WithEvents toolSavedRename As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolSavedRemove As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolSave As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents treeSaved As System.Windows.Forms.TreeView
    Friend WithEvents toolSep2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolMoveUp As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolMoveDown As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolSep3 As System.Windows.Forms.ToolStripSeparator
End Class
