<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAnalysisViewEdit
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
        Me.cFields = New ZendaDor.ctrlAnalysisDataFields()
        Me.splitRight = New System.Windows.Forms.SplitContainer()
        Me.groupVictim = New System.Windows.Forms.GroupBox()
        Me.treeV = New ZendaDor.ctrlTreeViewExtended()
        Me.toolV = New System.Windows.Forms.ToolStrip()
        Me.toolVAdd = New System.Windows.Forms.ToolStripButton()
        Me.toolVRemove = New System.Windows.Forms.ToolStripButton()
        Me.groupI = New System.Windows.Forms.GroupBox()
        Me.treeI = New ZendaDor.ctrlTreeViewExtended()
        Me.toolI = New System.Windows.Forms.ToolStrip()
        Me.toolIAdd = New System.Windows.Forms.ToolStripButton()
        Me.toolIRemove = New System.Windows.Forms.ToolStripButton()
        Me.pnlBottom.SuspendLayout()
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitMain.Panel1.SuspendLayout()
        Me.splitMain.Panel2.SuspendLayout()
        Me.splitMain.SuspendLayout()
        CType(Me.splitRight, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitRight.Panel1.SuspendLayout()
        Me.splitRight.Panel2.SuspendLayout()
        Me.splitRight.SuspendLayout()
        Me.groupVictim.SuspendLayout()
        Me.toolV.SuspendLayout()
        Me.groupI.SuspendLayout()
        Me.toolI.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.btnCancel)
        Me.pnlBottom.Controls.Add(Me.btnOK)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 512)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(656, 57)
        Me.pnlBottom.TabIndex = 7
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(388, 19)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(125, 23)
        Me.btnCancel.TabIndex = 8
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(520, 19)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(125, 23)
        Me.btnOK.TabIndex = 9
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
        Me.splitMain.Panel1.Controls.Add(Me.cFields)
        '
        'splitMain.Panel2
        '
        Me.splitMain.Panel2.Controls.Add(Me.splitRight)
        Me.splitMain.Size = New System.Drawing.Size(656, 512)
        Me.splitMain.SplitterDistance = 317
        Me.splitMain.TabIndex = 6
        '
        'cFields
        '
        Me.cFields.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cFields.Location = New System.Drawing.Point(0, 0)
        Me.cFields.Name = "cFields"
        Me.cFields.Size = New System.Drawing.Size(317, 512)
        Me.cFields.TabIndex = 0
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
        Me.splitRight.Panel1.Controls.Add(Me.groupVictim)
        '
        'splitRight.Panel2
        '
        Me.splitRight.Panel2.Controls.Add(Me.groupI)
        Me.splitRight.Size = New System.Drawing.Size(335, 512)
        Me.splitRight.SplitterDistance = 273
        Me.splitRight.TabIndex = 0
        '
        'groupVictim
        '
        Me.groupVictim.Controls.Add(Me.treeV)
        Me.groupVictim.Controls.Add(Me.toolV)
        Me.groupVictim.Dock = System.Windows.Forms.DockStyle.Fill
        Me.groupVictim.Location = New System.Drawing.Point(0, 0)
        Me.groupVictim.Name = "groupVictim"
        Me.groupVictim.Size = New System.Drawing.Size(335, 273)
        Me.groupVictim.TabIndex = 1
        Me.groupVictim.TabStop = False
        Me.groupVictim.Text = "Victim Fields"
        '
        'treeV
        '
        Me.treeV.AllowDrop = True
        Me.treeV.ClosedFolderImage = "CFOLDER"
        Me.treeV.Dock = System.Windows.Forms.DockStyle.Fill
        Me.treeV.DragAcrossTreeview = False
        Me.treeV.HideSelection = False
        Me.treeV.Location = New System.Drawing.Point(3, 42)
        Me.treeV.Name = "treeV"
        Me.treeV.OpenFolderImage = "OFOLDER"
        Me.treeV.ShowTransparentCursorImage = True
        Me.treeV.Size = New System.Drawing.Size(329, 228)
        Me.treeV.TabIndex = 3
        '
        'toolV
        '
        Me.toolV.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.toolV.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolVAdd, Me.toolVRemove})
        Me.toolV.Location = New System.Drawing.Point(3, 17)
        Me.toolV.Name = "toolV"
        Me.toolV.Size = New System.Drawing.Size(329, 25)
        Me.toolV.TabIndex = 2
        Me.toolV.Text = "ToolStrip1"
        '
        'toolVAdd
        '
        Me.toolVAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolVAdd.Enabled = False
        Me.toolVAdd.Image = Global.ZendaDor.My.Resources.Resources.add1
        Me.toolVAdd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolVAdd.Name = "toolVAdd"
        Me.toolVAdd.Size = New System.Drawing.Size(23, 22)
        Me.toolVAdd.Text = "Add"
        '
        'toolVRemove
        '
        Me.toolVRemove.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolVRemove.Enabled = False
        Me.toolVRemove.Image = Global.ZendaDor.My.Resources.Resources.delete5
        Me.toolVRemove.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolVRemove.Name = "toolVRemove"
        Me.toolVRemove.Size = New System.Drawing.Size(23, 22)
        Me.toolVRemove.Text = "Remove"
        '
        'groupI
        '
        Me.groupI.Controls.Add(Me.treeI)
        Me.groupI.Controls.Add(Me.toolI)
        Me.groupI.Dock = System.Windows.Forms.DockStyle.Fill
        Me.groupI.Location = New System.Drawing.Point(0, 0)
        Me.groupI.Name = "groupI"
        Me.groupI.Size = New System.Drawing.Size(335, 235)
        Me.groupI.TabIndex = 4
        Me.groupI.TabStop = False
        Me.groupI.Text = "Interferer Fields"
        '
        'treeI
        '
        Me.treeI.AllowDrop = True
        Me.treeI.ClosedFolderImage = "CFOLDER"
        Me.treeI.Dock = System.Windows.Forms.DockStyle.Fill
        Me.treeI.DragAcrossTreeview = False
        Me.treeI.HideSelection = False
        Me.treeI.Location = New System.Drawing.Point(3, 42)
        Me.treeI.Name = "treeI"
        Me.treeI.OpenFolderImage = "OFOLDER"
        Me.treeI.ShowTransparentCursorImage = True
        Me.treeI.Size = New System.Drawing.Size(329, 190)
        Me.treeI.TabIndex = 6
        '
        'toolI
        '
        Me.toolI.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.toolI.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolIAdd, Me.toolIRemove})
        Me.toolI.Location = New System.Drawing.Point(3, 17)
        Me.toolI.Name = "toolI"
        Me.toolI.Size = New System.Drawing.Size(329, 25)
        Me.toolI.TabIndex = 5
        Me.toolI.Text = "ToolStrip1"
        '
        'toolIAdd
        '
        Me.toolIAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolIAdd.Enabled = False
        Me.toolIAdd.Image = Global.ZendaDor.My.Resources.Resources.add1
        Me.toolIAdd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolIAdd.Name = "toolIAdd"
        Me.toolIAdd.Size = New System.Drawing.Size(23, 22)
        Me.toolIAdd.Text = "Add"
        '
        'toolIRemove
        '
        Me.toolIRemove.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolIRemove.Enabled = False
        Me.toolIRemove.Image = Global.ZendaDor.My.Resources.Resources.delete5
        Me.toolIRemove.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolIRemove.Name = "toolIRemove"
        Me.toolIRemove.Size = New System.Drawing.Size(23, 22)
        Me.toolIRemove.Text = "Remove"
        '
        'frmAnalysisViewEdit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(656, 569)
        Me.Controls.Add(Me.splitMain)
        Me.Controls.Add(Me.pnlBottom)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAnalysisViewEdit"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Edit Analysis View"
        Me.pnlBottom.ResumeLayout(False)
        Me.splitMain.Panel1.ResumeLayout(False)
        Me.splitMain.Panel2.ResumeLayout(False)
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitMain.ResumeLayout(False)
        Me.splitRight.Panel1.ResumeLayout(False)
        Me.splitRight.Panel2.ResumeLayout(False)
        CType(Me.splitRight, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitRight.ResumeLayout(False)
        Me.groupVictim.ResumeLayout(False)
        Me.groupVictim.PerformLayout()
        Me.toolV.ResumeLayout(False)
        Me.toolV.PerformLayout()
        Me.groupI.ResumeLayout(False)
        Me.groupI.PerformLayout()
        Me.toolI.ResumeLayout(False)
        Me.toolI.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents splitMain As System.Windows.Forms.SplitContainer
    Friend WithEvents cFields As ctrlAnalysisDataFields
    Friend WithEvents splitRight As System.Windows.Forms.SplitContainer
    Friend WithEvents groupVictim As System.Windows.Forms.GroupBox
    Friend WithEvents treeV As ctrlTreeViewExtended
    Friend WithEvents toolV As System.Windows.Forms.ToolStrip
    Friend WithEvents toolVAdd As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolVRemove As System.Windows.Forms.ToolStripButton
    Friend WithEvents groupI As System.Windows.Forms.GroupBox
    Friend WithEvents treeI As ctrlTreeViewExtended
    Friend WithEvents toolI As System.Windows.Forms.ToolStrip
    Friend WithEvents toolIAdd As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolIRemove As System.Windows.Forms.ToolStripButton
End Class
