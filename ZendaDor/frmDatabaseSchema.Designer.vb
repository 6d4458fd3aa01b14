<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDatabaseSchema
    Inherits ZendaDor.frmDock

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDatabaseSchema))
        Me.splitMain = New System.Windows.Forms.SplitContainer()
        Me.treeFields = New System.Windows.Forms.TreeView()
        Me.splitRight = New System.Windows.Forms.SplitContainer()
        Me.treeLinks = New System.Windows.Forms.TreeView()
        Me.toolLinks = New System.Windows.Forms.ToolStrip()
        Me.toolLinksNew = New System.Windows.Forms.ToolStripButton()
        Me.toolLinksRename = New System.Windows.Forms.ToolStripButton()
        Me.toolLinksSep = New System.Windows.Forms.ToolStripSeparator()
        Me.toolLinksAdd = New System.Windows.Forms.ToolStripButton()
        Me.toolLinksRemove = New System.Windows.Forms.ToolStripButton()
        Me.treeTableLinks = New System.Windows.Forms.TreeView()
        Me.toolTableLinks = New System.Windows.Forms.ToolStrip()
        Me.toolTableLinksNew = New System.Windows.Forms.ToolStripButton()
        Me.toolTableLinksRename = New System.Windows.Forms.ToolStripButton()
        Me.toolTableLinksSep = New System.Windows.Forms.ToolStripSeparator()
        Me.toolTableLinksLinkingTable = New System.Windows.Forms.ToolStripButton()
        Me.toolTableLinksTableA = New System.Windows.Forms.ToolStripButton()
        Me.toolTableLinksTableB = New System.Windows.Forms.ToolStripButton()
        Me.toolTableLinksIgnore = New System.Windows.Forms.ToolStripButton()
        Me.toolTableLinksSep2 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolTableLinksRemove = New System.Windows.Forms.ToolStripButton()
        Me.tool = New System.Windows.Forms.ToolStrip()
        Me.toolLoad = New System.Windows.Forms.ToolStripButton()
        Me.toolSave = New System.Windows.Forms.ToolStripButton()
        Me.toolSep = New System.Windows.Forms.ToolStripSeparator()
        Me.toolImport = New System.Windows.Forms.ToolStripButton()
        Me.toolExport = New System.Windows.Forms.ToolStripButton()
        Me.toolImportLinking = New System.Windows.Forms.ToolStripButton()
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitMain.Panel1.SuspendLayout()
        Me.splitMain.Panel2.SuspendLayout()
        Me.splitMain.SuspendLayout()
        CType(Me.splitRight, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitRight.Panel1.SuspendLayout()
        Me.splitRight.Panel2.SuspendLayout()
        Me.splitRight.SuspendLayout()
        Me.toolLinks.SuspendLayout()
        Me.toolTableLinks.SuspendLayout()
        Me.tool.SuspendLayout()
        Me.SuspendLayout()
        '
        'splitMain
        '
        Me.splitMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitMain.Location = New System.Drawing.Point(0, 25)
        Me.splitMain.Name = "splitMain"
        '
        'splitMain.Panel1
        '
        Me.splitMain.Panel1.Controls.Add(Me.treeFields)
        '
        'splitMain.Panel2
        '
        Me.splitMain.Panel2.Controls.Add(Me.splitRight)
        Me.splitMain.Size = New System.Drawing.Size(785, 472)
        Me.splitMain.SplitterDistance = 322
        Me.splitMain.TabIndex = 3
        '
        'treeFields
        '
        Me.treeFields.Dock = System.Windows.Forms.DockStyle.Fill
        Me.treeFields.HideSelection = False
        Me.treeFields.Location = New System.Drawing.Point(0, 0)
        Me.treeFields.Name = "treeFields"
        Me.treeFields.Size = New System.Drawing.Size(322, 472)
        Me.treeFields.TabIndex = 1
        '
        'splitRight
        '
        Me.splitRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitRight.Location = New System.Drawing.Point(0, 0)
        Me.splitRight.Name = "splitRight"
        Me.splitRight.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splitRight.Panel1
        '
        Me.splitRight.Panel1.Controls.Add(Me.treeLinks)
        Me.splitRight.Panel1.Controls.Add(Me.toolLinks)
        '
        'splitRight.Panel2
        '
        Me.splitRight.Panel2.Controls.Add(Me.treeTableLinks)
        Me.splitRight.Panel2.Controls.Add(Me.toolTableLinks)
        Me.splitRight.Size = New System.Drawing.Size(459, 472)
        Me.splitRight.SplitterDistance = 232
        Me.splitRight.TabIndex = 0
        '
        'treeLinks
        '
        Me.treeLinks.Dock = System.Windows.Forms.DockStyle.Fill
        Me.treeLinks.HideSelection = False
        Me.treeLinks.LabelEdit = True
        Me.treeLinks.Location = New System.Drawing.Point(0, 25)
        Me.treeLinks.Name = "treeLinks"
        Me.treeLinks.Size = New System.Drawing.Size(459, 207)
        Me.treeLinks.TabIndex = 3
        '
        'toolLinks
        '
        Me.toolLinks.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.toolLinks.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolLinksNew, Me.toolLinksRename, Me.toolLinksSep, Me.toolLinksAdd, Me.toolLinksRemove})
        Me.toolLinks.Location = New System.Drawing.Point(0, 0)
        Me.toolLinks.Name = "toolLinks"
        Me.toolLinks.Size = New System.Drawing.Size(459, 25)
        Me.toolLinks.TabIndex = 2
        Me.toolLinks.Text = "ToolStrip1"
        '
        'toolLinksNew
        '
        Me.toolLinksNew.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.toolLinksNew.Image = CType(resources.GetObject("toolLinksNew.Image"), System.Drawing.Image)
        Me.toolLinksNew.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolLinksNew.Name = "toolLinksNew"
        Me.toolLinksNew.Size = New System.Drawing.Size(35, 22)
        Me.toolLinksNew.Text = "New"
        '
        'toolLinksRename
        '
        Me.toolLinksRename.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.toolLinksRename.Enabled = False
        Me.toolLinksRename.Image = CType(resources.GetObject("toolLinksRename.Image"), System.Drawing.Image)
        Me.toolLinksRename.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolLinksRename.Name = "toolLinksRename"
        Me.toolLinksRename.Size = New System.Drawing.Size(54, 22)
        Me.toolLinksRename.Text = "Rename"
        '
        'toolLinksSep
        '
        Me.toolLinksSep.Name = "toolLinksSep"
        Me.toolLinksSep.Size = New System.Drawing.Size(6, 25)
        '
        'toolLinksAdd
        '
        Me.toolLinksAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.toolLinksAdd.Enabled = False
        Me.toolLinksAdd.Image = CType(resources.GetObject("toolLinksAdd.Image"), System.Drawing.Image)
        Me.toolLinksAdd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolLinksAdd.Name = "toolLinksAdd"
        Me.toolLinksAdd.Size = New System.Drawing.Size(33, 22)
        Me.toolLinksAdd.Text = "Add"
        '
        'toolLinksRemove
        '
        Me.toolLinksRemove.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.toolLinksRemove.Enabled = False
        Me.toolLinksRemove.Image = CType(resources.GetObject("toolLinksRemove.Image"), System.Drawing.Image)
        Me.toolLinksRemove.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolLinksRemove.Name = "toolLinksRemove"
        Me.toolLinksRemove.Size = New System.Drawing.Size(54, 22)
        Me.toolLinksRemove.Text = "Remove"
        '
        'treeTableLinks
        '
        Me.treeTableLinks.Dock = System.Windows.Forms.DockStyle.Fill
        Me.treeTableLinks.HideSelection = False
        Me.treeTableLinks.LabelEdit = True
        Me.treeTableLinks.Location = New System.Drawing.Point(0, 25)
        Me.treeTableLinks.Name = "treeTableLinks"
        Me.treeTableLinks.Size = New System.Drawing.Size(459, 211)
        Me.treeTableLinks.TabIndex = 5
        '
        'toolTableLinks
        '
        Me.toolTableLinks.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.toolTableLinks.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolTableLinksNew, Me.toolTableLinksRename, Me.toolTableLinksSep, Me.toolTableLinksLinkingTable, Me.toolTableLinksTableA, Me.toolTableLinksTableB, Me.toolTableLinksIgnore, Me.toolTableLinksSep2, Me.toolTableLinksRemove})
        Me.toolTableLinks.Location = New System.Drawing.Point(0, 0)
        Me.toolTableLinks.Name = "toolTableLinks"
        Me.toolTableLinks.Size = New System.Drawing.Size(459, 25)
        Me.toolTableLinks.TabIndex = 4
        Me.toolTableLinks.Text = "ToolStrip1"
        '
        'toolTableLinksNew
        '
        Me.toolTableLinksNew.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.toolTableLinksNew.Image = CType(resources.GetObject("toolTableLinksNew.Image"), System.Drawing.Image)
        Me.toolTableLinksNew.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolTableLinksNew.Name = "toolTableLinksNew"
        Me.toolTableLinksNew.Size = New System.Drawing.Size(35, 22)
        Me.toolTableLinksNew.Text = "New"
        '
        'toolTableLinksRename
        '
        Me.toolTableLinksRename.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.toolTableLinksRename.Enabled = False
        Me.toolTableLinksRename.Image = CType(resources.GetObject("toolTableLinksRename.Image"), System.Drawing.Image)
        Me.toolTableLinksRename.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolTableLinksRename.Name = "toolTableLinksRename"
        Me.toolTableLinksRename.Size = New System.Drawing.Size(54, 22)
        Me.toolTableLinksRename.Text = "Rename"
        '
        'toolTableLinksSep
        '
        Me.toolTableLinksSep.Name = "toolTableLinksSep"
        Me.toolTableLinksSep.Size = New System.Drawing.Size(6, 25)
        '
        'toolTableLinksLinkingTable
        '
        Me.toolTableLinksLinkingTable.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.toolTableLinksLinkingTable.Enabled = False
        Me.toolTableLinksLinkingTable.Image = CType(resources.GetObject("toolTableLinksLinkingTable.Image"), System.Drawing.Image)
        Me.toolTableLinksLinkingTable.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolTableLinksLinkingTable.Name = "toolTableLinksLinkingTable"
        Me.toolTableLinksLinkingTable.Size = New System.Drawing.Size(82, 22)
        Me.toolTableLinksLinkingTable.Text = "Linking Table"
        '
        'toolTableLinksTableA
        '
        Me.toolTableLinksTableA.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.toolTableLinksTableA.Enabled = False
        Me.toolTableLinksTableA.Image = CType(resources.GetObject("toolTableLinksTableA.Image"), System.Drawing.Image)
        Me.toolTableLinksTableA.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolTableLinksTableA.Name = "toolTableLinksTableA"
        Me.toolTableLinksTableA.Size = New System.Drawing.Size(82, 22)
        Me.toolTableLinksTableA.Text = "Add To List A"
        '
        'toolTableLinksTableB
        '
        Me.toolTableLinksTableB.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.toolTableLinksTableB.Enabled = False
        Me.toolTableLinksTableB.Image = CType(resources.GetObject("toolTableLinksTableB.Image"), System.Drawing.Image)
        Me.toolTableLinksTableB.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolTableLinksTableB.Name = "toolTableLinksTableB"
        Me.toolTableLinksTableB.Size = New System.Drawing.Size(81, 22)
        Me.toolTableLinksTableB.Text = "Add To List B"
        '
        'toolTableLinksIgnore
        '
        Me.toolTableLinksIgnore.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.toolTableLinksIgnore.Enabled = False
        Me.toolTableLinksIgnore.Image = CType(resources.GetObject("toolTableLinksIgnore.Image"), System.Drawing.Image)
        Me.toolTableLinksIgnore.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolTableLinksIgnore.Name = "toolTableLinksIgnore"
        Me.toolTableLinksIgnore.Size = New System.Drawing.Size(97, 22)
        Me.toolTableLinksIgnore.Text = "Ignore If Present"
        '
        'toolTableLinksSep2
        '
        Me.toolTableLinksSep2.Name = "toolTableLinksSep2"
        Me.toolTableLinksSep2.Size = New System.Drawing.Size(6, 25)
        '
        'toolTableLinksRemove
        '
        Me.toolTableLinksRemove.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.toolTableLinksRemove.Enabled = False
        Me.toolTableLinksRemove.Image = CType(resources.GetObject("toolTableLinksRemove.Image"), System.Drawing.Image)
        Me.toolTableLinksRemove.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolTableLinksRemove.Name = "toolTableLinksRemove"
        Me.toolTableLinksRemove.Size = New System.Drawing.Size(54, 19)
        Me.toolTableLinksRemove.Text = "Remove"
        '
        'tool
        '
        Me.tool.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tool.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolLoad, Me.toolSave, Me.toolSep, Me.toolImport, Me.toolExport, Me.toolImportLinking})
        Me.tool.Location = New System.Drawing.Point(0, 0)
        Me.tool.Name = "tool"
        Me.tool.Size = New System.Drawing.Size(785, 25)
        Me.tool.TabIndex = 0
        Me.tool.Text = "ToolStrip1"
        '
        'toolLoad
        '
        Me.toolLoad.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.toolLoad.Image = CType(resources.GetObject("toolLoad.Image"), System.Drawing.Image)
        Me.toolLoad.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolLoad.Name = "toolLoad"
        Me.toolLoad.Size = New System.Drawing.Size(37, 22)
        Me.toolLoad.Text = "Load"
        '
        'toolSave
        '
        Me.toolSave.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.toolSave.Image = CType(resources.GetObject("toolSave.Image"), System.Drawing.Image)
        Me.toolSave.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolSave.Name = "toolSave"
        Me.toolSave.Size = New System.Drawing.Size(35, 22)
        Me.toolSave.Text = "Save"
        '
        'toolSep
        '
        Me.toolSep.Name = "toolSep"
        Me.toolSep.Size = New System.Drawing.Size(6, 25)
        '
        'toolImport
        '
        Me.toolImport.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.toolImport.Image = CType(resources.GetObject("toolImport.Image"), System.Drawing.Image)
        Me.toolImport.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolImport.Name = "toolImport"
        Me.toolImport.Size = New System.Drawing.Size(80, 22)
        Me.toolImport.Text = "Import Fields"
        '
        'toolExport
        '
        Me.toolExport.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.toolExport.Image = CType(resources.GetObject("toolExport.Image"), System.Drawing.Image)
        Me.toolExport.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolExport.Name = "toolExport"
        Me.toolExport.Size = New System.Drawing.Size(77, 22)
        Me.toolExport.Text = "Export Fields"
        '
        'toolImportLinking
        '
        Me.toolImportLinking.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.toolImportLinking.Image = CType(resources.GetObject("toolImportLinking.Image"), System.Drawing.Image)
        Me.toolImportLinking.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolImportLinking.Name = "toolImportLinking"
        Me.toolImportLinking.Size = New System.Drawing.Size(89, 22)
        Me.toolImportLinking.Text = "Import Linking"
        '
        'frmDatabaseSchema
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(785, 497)
        Me.Controls.Add(Me.splitMain)
        Me.Controls.Add(Me.tool)
        Me.DockAreas = WeifenLuo.WinFormsUI.Docking.DockAreas.Document
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "frmDatabaseSchema"
        Me.Text = "Database Schema"
        Me.splitMain.Panel1.ResumeLayout(False)
        Me.splitMain.Panel2.ResumeLayout(False)
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitMain.ResumeLayout(False)
        Me.splitRight.Panel1.ResumeLayout(False)
        Me.splitRight.Panel1.PerformLayout()
        Me.splitRight.Panel2.ResumeLayout(False)
        Me.splitRight.Panel2.PerformLayout()
        CType(Me.splitRight, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitRight.ResumeLayout(False)
        Me.toolLinks.ResumeLayout(False)
        Me.toolLinks.PerformLayout()
        Me.toolTableLinks.ResumeLayout(False)
        Me.toolTableLinks.PerformLayout()
        Me.tool.ResumeLayout(False)
        Me.tool.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents splitMain As System.Windows.Forms.SplitContainer
    Friend WithEvents treeFields As System.Windows.Forms.TreeView
    Friend WithEvents splitRight As System.Windows.Forms.SplitContainer
    Friend WithEvents treeLinks As System.Windows.Forms.TreeView
    Friend WithEvents toolLinks As System.Windows.Forms.ToolStrip
    Friend WithEvents toolLinksNew As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolLinksRename As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolLinksSep As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolLinksAdd As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolLinksRemove As System.Windows.Forms.ToolStripButton
    Friend WithEvents treeTableLinks As System.Windows.Forms.TreeView
    Friend WithEvents toolTableLinks As System.Windows.Forms.ToolStrip
    Friend WithEvents toolTableLinksNew As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolTableLinksRename As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolTableLinksSep As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolTableLinksLinkingTable As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolTableLinksTableA As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolTableLinksTableB As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolTableLinksIgnore As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolTableLinksSep2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolTableLinksRemove As System.Windows.Forms.ToolStripButton
    Friend WithEvents tool As System.Windows.Forms.ToolStrip
    Friend WithEvents toolLoad As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolSave As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolSep As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolImport As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolImportLinking As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolExport As System.Windows.Forms.ToolStripButton
End Class
