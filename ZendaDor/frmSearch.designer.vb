<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSearch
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
        Me.splitMain = New System.Windows.Forms.SplitContainer()
        Me.groupSearch = New System.Windows.Forms.GroupBox()
        Me.treeSearch = New ZendaDor.ctrlSearchTree()
        Me.splitRight = New System.Windows.Forms.SplitContainer()
        Me.ctrlOutput = New ZendaDor.ctrlOutput()
        Me.ctrlCriteria = New ZendaDor.ctrlCriteria()
        Me.pnlBottom = New System.Windows.Forms.Panel()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitMain.Panel1.SuspendLayout()
        Me.splitMain.Panel2.SuspendLayout()
        Me.splitMain.SuspendLayout()
        Me.groupSearch.SuspendLayout()
        CType(Me.splitRight, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitRight.Panel1.SuspendLayout()
        Me.splitRight.Panel2.SuspendLayout()
        Me.splitRight.SuspendLayout()
        Me.pnlBottom.SuspendLayout()
        Me.SuspendLayout()
        '
        'splitMain
        '
        Me.splitMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitMain.Location = New System.Drawing.Point(0, 0)
        Me.splitMain.Name = "splitMain"
        '
        'splitMain.Panel1
        '
        Me.splitMain.Panel1.Controls.Add(Me.groupSearch)
        '
        'splitMain.Panel2
        '
        Me.splitMain.Panel2.Controls.Add(Me.splitRight)
        Me.splitMain.Size = New System.Drawing.Size(775, 417)
        Me.splitMain.SplitterDistance = 339
        Me.splitMain.SplitterWidth = 3
        Me.splitMain.TabIndex = 5
        '
        'groupSearch
        '
        Me.groupSearch.Controls.Add(Me.treeSearch)
        Me.groupSearch.Dock = System.Windows.Forms.DockStyle.Fill
        Me.groupSearch.Location = New System.Drawing.Point(0, 0)
        Me.groupSearch.Name = "groupSearch"
        Me.groupSearch.Size = New System.Drawing.Size(339, 417)
        Me.groupSearch.TabIndex = 0
        Me.groupSearch.TabStop = False
        Me.groupSearch.Text = "Search Data"
        '
        'treeSearch
        '
        Me.treeSearch.Dock = System.Windows.Forms.DockStyle.Fill
        Me.treeSearch.Location = New System.Drawing.Point(3, 17)
        Me.treeSearch.Name = "treeSearch"
        Me.treeSearch.SelectedNode = Nothing
        Me.treeSearch.ShowEditToolBar = False
        Me.treeSearch.Size = New System.Drawing.Size(333, 397)
        Me.treeSearch.TabIndex = 1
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
        Me.splitRight.Panel1.Controls.Add(Me.ctrlOutput)
        '
        'splitRight.Panel2
        '
        Me.splitRight.Panel2.Controls.Add(Me.ctrlCriteria)
        Me.splitRight.Size = New System.Drawing.Size(433, 417)
        Me.splitRight.SplitterDistance = 196
        Me.splitRight.TabIndex = 0
        '
        'ctrlOutput
        '
        Me.ctrlOutput.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctrlOutput.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctrlOutput.Location = New System.Drawing.Point(0, 0)
        Me.ctrlOutput.Name = "ctrlOutput"
        Me.ctrlOutput.nodeSearch = Nothing
        Me.ctrlOutput.Size = New System.Drawing.Size(433, 196)
        Me.ctrlOutput.TabIndex = 2
        '
        'ctrlCriteria
        '
        Me.ctrlCriteria.AllowPrompt = True
        Me.ctrlCriteria.Data = Nothing
        Me.ctrlCriteria.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctrlCriteria.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctrlCriteria.Location = New System.Drawing.Point(0, 0)
        Me.ctrlCriteria.Name = "ctrlCriteria"
        Me.ctrlCriteria.nodeSearch = Nothing
        Me.ctrlCriteria.ShowToolBar = True
        Me.ctrlCriteria.Size = New System.Drawing.Size(433, 217)
        Me.ctrlCriteria.TabIndex = 3
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.btnSave)
        Me.pnlBottom.Controls.Add(Me.btnCancel)
        Me.pnlBottom.Controls.Add(Me.btnOK)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 417)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(775, 57)
        Me.pnlBottom.TabIndex = 4
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSave.DialogResult = System.Windows.Forms.DialogResult.Yes
        Me.btnSave.Location = New System.Drawing.Point(12, 19)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(125, 23)
        Me.btnSave.TabIndex = 5
        Me.btnSave.Text = "Save"
        Me.btnSave.UseVisualStyleBackColor = True
        Me.btnSave.Visible = False
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(507, 19)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(125, 23)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(639, 19)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(125, 23)
        Me.btnOK.TabIndex = 7
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'frmSearch
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(775, 474)
        Me.Controls.Add(Me.splitMain)
        Me.Controls.Add(Me.pnlBottom)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSearch"
        Me.ShowIcon = False
        Me.Text = "Search"
        Me.splitMain.Panel1.ResumeLayout(False)
        Me.splitMain.Panel2.ResumeLayout(False)
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitMain.ResumeLayout(False)
        Me.groupSearch.ResumeLayout(False)
        Me.splitRight.Panel1.ResumeLayout(False)
        Me.splitRight.Panel2.ResumeLayout(False)
        CType(Me.splitRight, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitRight.ResumeLayout(False)
        Me.pnlBottom.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents splitMain As System.Windows.Forms.SplitContainer
    Friend WithEvents treeSearch As ZendaDor.ctrlSearchTree
    Friend WithEvents splitRight As System.Windows.Forms.SplitContainer
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents ctrlOutput As ZendaDor.ctrlOutput
    Friend WithEvents ctrlCriteria As ZendaDor.ctrlCriteria
    Friend WithEvents groupSearch As System.Windows.Forms.GroupBox
    Friend WithEvents btnSave As System.Windows.Forms.Button
End Class
