<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAnalysisView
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
        Me.btnOK = New System.Windows.Forms.Button()
        Me.splitMain = New System.Windows.Forms.SplitContainer()
        Me.groupViews = New System.Windows.Forms.GroupBox()
        Me.tree = New ZendaDor.ctrlTreeViewExtended()
        Me.tool = New System.Windows.Forms.ToolStrip()
        Me.toolAdd = New System.Windows.Forms.ToolStripButton()
        Me.toolEdit = New System.Windows.Forms.ToolStripButton()
        Me.toolSep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolCopy = New System.Windows.Forms.ToolStripButton()
        Me.toolRename = New System.Windows.Forms.ToolStripButton()
        Me.toolSep2 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolImport = New System.Windows.Forms.ToolStripButton()
        Me.toolExport = New System.Windows.Forms.ToolStripButton()
        Me.toolSep3 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolRemove = New System.Windows.Forms.ToolStripButton()
        Me.groupView = New System.Windows.Forms.GroupBox()
        Me.splitBottom = New System.Windows.Forms.SplitContainer()
        Me.groupVictim = New System.Windows.Forms.GroupBox()
        Me.treeV = New ZendaDor.ctrlTreeViewExtended()
        Me.groupI = New System.Windows.Forms.GroupBox()
        Me.treeI = New ZendaDor.ctrlTreeViewExtended()
        Me.pnlBottom.SuspendLayout()
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitMain.Panel1.SuspendLayout()
        Me.splitMain.Panel2.SuspendLayout()
        Me.splitMain.SuspendLayout()
        Me.groupViews.SuspendLayout()
        Me.tool.SuspendLayout()
        Me.groupView.SuspendLayout()
        CType(Me.splitBottom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitBottom.Panel1.SuspendLayout()
        Me.splitBottom.Panel2.SuspendLayout()
        Me.splitBottom.SuspendLayout()
        Me.groupVictim.SuspendLayout()
        Me.groupI.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.btnCancel)
        Me.pnlBottom.Controls.Add(Me.btnOK)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 527)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(448, 57)
        Me.pnlBottom.TabIndex = 8
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(180, 19)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(125, 23)
        Me.btnCancel.TabIndex = 9
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(312, 19)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(125, 23)
        Me.btnOK.TabIndex = 10
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'splitMain
        '
        Me.splitMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitMain.Location = New System.Drawing.Point(0, 0)
        Me.splitMain.Name = "splitMain"
        Me.splitMain.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splitMain.Panel1
        '
        Me.splitMain.Panel1.Controls.Add(Me.groupViews)
        '
        'splitMain.Panel2
        '
        Me.splitMain.Panel2.Controls.Add(Me.groupView)
        Me.splitMain.Size = New System.Drawing.Size(448, 527)
        Me.splitMain.SplitterDistance = 284
        Me.splitMain.TabIndex = 7
        '
        'groupViews
        '
        Me.groupViews.Controls.Add(Me.tree)
        Me.groupViews.Controls.Add(Me.tool)
        Me.groupViews.Dock = System.Windows.Forms.DockStyle.Top
        Me.groupViews.Location = New System.Drawing.Point(0, 0)
        Me.groupViews.Name = "groupViews"
        Me.groupViews.Size = New System.Drawing.Size(448, 278)
        Me.groupViews.TabIndex = 0
        Me.groupViews.TabStop = False
        Me.groupViews.Text = "Views"
        '
        'tree
        '
        Me.tree.AllowDrop = True
        Me.tree.ClosedFolderImage = "CFOLDER"
        Me.tree.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tree.DragAcrossTreeview = False
        Me.tree.HideSelection = False
        Me.tree.LabelEdit = True
        Me.tree.Location = New System.Drawing.Point(3, 42)
        Me.tree.Name = "tree"
        Me.tree.OpenFolderImage = "OFOLDER"
        Me.tree.ShowTransparentCursorImage = True
        Me.tree.Size = New System.Drawing.Size(442, 233)
        Me.tree.TabIndex = 2
        '
        'tool
        '
        Me.tool.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tool.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolAdd, Me.toolEdit, Me.toolSep1, Me.toolCopy, Me.toolRename, Me.toolSep2, Me.toolImport, Me.toolExport, Me.toolSep3, Me.toolRemove})
        Me.tool.Location = New System.Drawing.Point(3, 17)
        Me.tool.Name = "tool"
        Me.tool.Size = New System.Drawing.Size(442, 25)
        Me.tool.TabIndex = 1
        Me.tool.Text = "ToolStrip1"
        '
        'toolAdd
        '
        Me.toolAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolAdd.Image = Global.ZendaDor.My.Resources.Resources.add1
        Me.toolAdd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolAdd.Name = "toolAdd"
        Me.toolAdd.Size = New System.Drawing.Size(23, 22)
        Me.toolAdd.Text = "Add"
        '
        'toolEdit
        '
        Me.toolEdit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolEdit.Image = Global.ZendaDor.My.Resources.Resources.edit2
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
        'toolCopy
        '
        Me.toolCopy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolCopy.Image = Global.ZendaDor.My.Resources.Resources.copy
        Me.toolCopy.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolCopy.Name = "toolCopy"
        Me.toolCopy.Size = New System.Drawing.Size(23, 22)
        Me.toolCopy.Text = "Copy"
        '
        'toolRename
        '
        Me.toolRename.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolRename.Image = Global.ZendaDor.My.Resources.Resources.rename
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
        'toolImport
        '
        Me.toolImport.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolImport.Image = Global.ZendaDor.My.Resources.Resources.document_import
        Me.toolImport.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolImport.Name = "toolImport"
        Me.toolImport.Size = New System.Drawing.Size(23, 22)
        Me.toolImport.Text = "Import"
        '
        'toolExport
        '
        Me.toolExport.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolExport.Image = Global.ZendaDor.My.Resources.Resources.output_export
        Me.toolExport.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolExport.Name = "toolExport"
        Me.toolExport.Size = New System.Drawing.Size(23, 22)
        Me.toolExport.Text = "Export"
        '
        'toolSep3
        '
        Me.toolSep3.Name = "toolSep3"
        Me.toolSep3.Size = New System.Drawing.Size(6, 25)
        '
        'toolRemove
        '
        Me.toolRemove.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolRemove.Image = Global.ZendaDor.My.Resources.Resources.delete5
        Me.toolRemove.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolRemove.Name = "toolRemove"
        Me.toolRemove.Size = New System.Drawing.Size(23, 22)
        Me.toolRemove.Text = "Remove"
        '
        'groupView
        '
        Me.groupView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.groupView.Controls.Add(Me.splitBottom)
        Me.groupView.Location = New System.Drawing.Point(3, 3)
        Me.groupView.Name = "groupView"
        Me.groupView.Size = New System.Drawing.Size(442, 230)
        Me.groupView.TabIndex = 3
        Me.groupView.TabStop = False
        Me.groupView.Text = "View"
        '
        'splitBottom
        '
        Me.splitBottom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitBottom.Location = New System.Drawing.Point(3, 17)
        Me.splitBottom.Name = "splitBottom"
        Me.splitBottom.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splitBottom.Panel1
        '
        Me.splitBottom.Panel1.Controls.Add(Me.groupVictim)
        '
        'splitBottom.Panel2
        '
        Me.splitBottom.Panel2.Controls.Add(Me.groupI)
        Me.splitBottom.Size = New System.Drawing.Size(436, 210)
        Me.splitBottom.SplitterDistance = 101
        Me.splitBottom.TabIndex = 1
        '
        'groupVictim
        '
        Me.groupVictim.Controls.Add(Me.treeV)
        Me.groupVictim.Dock = System.Windows.Forms.DockStyle.Fill
        Me.groupVictim.Location = New System.Drawing.Point(0, 0)
        Me.groupVictim.Name = "groupVictim"
        Me.groupVictim.Size = New System.Drawing.Size(436, 101)
        Me.groupVictim.TabIndex = 4
        Me.groupVictim.TabStop = False
        Me.groupVictim.Text = "Victim Fields"
        '
        'treeV
        '
        Me.treeV.ClosedFolderImage = "CFOLDER"
        Me.treeV.Dock = System.Windows.Forms.DockStyle.Fill
        Me.treeV.DragAcrossTreeview = False
        Me.treeV.HideSelection = False
        Me.treeV.Location = New System.Drawing.Point(3, 17)
        Me.treeV.Name = "treeV"
        Me.treeV.OpenFolderImage = "OFOLDER"
        Me.treeV.ShowTransparentCursorImage = True
        Me.treeV.Size = New System.Drawing.Size(430, 81)
        Me.treeV.TabIndex = 5
        '
        'groupI
        '
        Me.groupI.Controls.Add(Me.treeI)
        Me.groupI.Dock = System.Windows.Forms.DockStyle.Fill
        Me.groupI.Location = New System.Drawing.Point(0, 0)
        Me.groupI.Name = "groupI"
        Me.groupI.Size = New System.Drawing.Size(436, 105)
        Me.groupI.TabIndex = 6
        Me.groupI.TabStop = False
        Me.groupI.Text = "Interferer Fields"
        '
        'treeI
        '
        Me.treeI.ClosedFolderImage = "CFOLDER"
        Me.treeI.Dock = System.Windows.Forms.DockStyle.Fill
        Me.treeI.DragAcrossTreeview = False
        Me.treeI.HideSelection = False
        Me.treeI.Location = New System.Drawing.Point(3, 17)
        Me.treeI.Name = "treeI"
        Me.treeI.OpenFolderImage = "OFOLDER"
        Me.treeI.ShowTransparentCursorImage = True
        Me.treeI.Size = New System.Drawing.Size(430, 85)
        Me.treeI.TabIndex = 7
        '
        'frmAnalysisView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(448, 584)
        Me.Controls.Add(Me.splitMain)
        Me.Controls.Add(Me.pnlBottom)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAnalysisView"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Analysis Views"
        Me.pnlBottom.ResumeLayout(False)
        Me.splitMain.Panel1.ResumeLayout(False)
        Me.splitMain.Panel2.ResumeLayout(False)
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitMain.ResumeLayout(False)
        Me.groupViews.ResumeLayout(False)
        Me.groupViews.PerformLayout()
        Me.tool.ResumeLayout(False)
        Me.tool.PerformLayout()
        Me.groupView.ResumeLayout(False)
        Me.splitBottom.Panel1.ResumeLayout(False)
        Me.splitBottom.Panel2.ResumeLayout(False)
        CType(Me.splitBottom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitBottom.ResumeLayout(False)
        Me.groupVictim.ResumeLayout(False)
        Me.groupI.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents splitMain As System.Windows.Forms.SplitContainer
    Friend WithEvents groupViews As System.Windows.Forms.GroupBox
    Friend WithEvents groupView As System.Windows.Forms.GroupBox
    Friend WithEvents splitBottom As System.Windows.Forms.SplitContainer
    Friend WithEvents groupVictim As System.Windows.Forms.GroupBox
    Friend WithEvents treeV As ctrlTreeViewExtended
    Friend WithEvents groupI As System.Windows.Forms.GroupBox
    Friend WithEvents treeI As ctrlTreeViewExtended
    Friend WithEvents tree As ctrlTreeViewExtended
    Friend WithEvents tool As System.Windows.Forms.ToolStrip
    Friend WithEvents toolAdd As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolEdit As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolCopy As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolRename As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolSep2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolRemove As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolImport As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolExport As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolSep3 As System.Windows.Forms.ToolStripSeparator
End Class
