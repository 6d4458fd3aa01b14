<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrlFindingData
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
        Me.group = New System.Windows.Forms.GroupBox()
        Me.groupList = New System.Windows.Forms.GroupBox()
        Me.tree = New System.Windows.Forms.TreeView()
        Me.btnRemove = New System.Windows.Forms.Button()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.groupData = New System.Windows.Forms.GroupBox()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.cmbType = New System.Windows.Forms.ComboBox()
        Me.dt = New System.Windows.Forms.DateTimePicker()
        Me.chkDate = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtProvision = New System.Windows.Forms.TextBox()
        Me.lblBeamUp = New System.Windows.Forms.Label()
        Me.err = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.group.SuspendLayout()
        Me.groupList.SuspendLayout()
        Me.groupData.SuspendLayout()
        CType(Me.err, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'group
        '
        Me.group.Controls.Add(Me.groupList)
        Me.group.Controls.Add(Me.groupData)
        Me.group.Dock = System.Windows.Forms.DockStyle.Fill
        Me.group.Location = New System.Drawing.Point(0, 0)
        Me.group.Name = "group"
        Me.group.Size = New System.Drawing.Size(611, 325)
        Me.group.TabIndex = 0
        Me.group.TabStop = False
        Me.group.Text = "Edit Finding Data"
        '
        'groupList
        '
        Me.groupList.Controls.Add(Me.tree)
        Me.groupList.Controls.Add(Me.btnRemove)
        Me.groupList.Controls.Add(Me.btnAdd)
        Me.groupList.Location = New System.Drawing.Point(6, 22)
        Me.groupList.Name = "groupList"
        Me.groupList.Size = New System.Drawing.Size(245, 297)
        Me.groupList.TabIndex = 44
        Me.groupList.TabStop = False
        Me.groupList.Text = "Finding Reference Information"
        '
        'tree
        '
        Me.tree.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.tree.HideSelection = False
        Me.tree.Location = New System.Drawing.Point(35, 20)
        Me.tree.Name = "tree"
        Me.tree.Size = New System.Drawing.Size(204, 271)
        Me.tree.TabIndex = 43
        '
        'btnRemove
        '
        Me.btnRemove.Enabled = False
        Me.btnRemove.Image = My.Resources.Resources.delete5
        Me.btnRemove.Location = New System.Drawing.Point(6, 49)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(23, 23)
        Me.btnRemove.TabIndex = 45
        Me.btnRemove.UseVisualStyleBackColor = True
        '
        'btnAdd
        '
        Me.btnAdd.Image = My.Resources.Resources.add1
        Me.btnAdd.Location = New System.Drawing.Point(6, 20)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(23, 23)
        Me.btnAdd.TabIndex = 44
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'groupData
        '
        Me.groupData.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.groupData.Controls.Add(Me.lblDescription)
        Me.groupData.Controls.Add(Me.cmbType)
        Me.groupData.Controls.Add(Me.dt)
        Me.groupData.Controls.Add(Me.chkDate)
        Me.groupData.Controls.Add(Me.Label2)
        Me.groupData.Controls.Add(Me.txtProvision)
        Me.groupData.Controls.Add(Me.lblBeamUp)
        Me.groupData.Location = New System.Drawing.Point(257, 22)
        Me.groupData.Name = "groupData"
        Me.groupData.Size = New System.Drawing.Size(348, 297)
        Me.groupData.TabIndex = 43
        Me.groupData.TabStop = False
        Me.groupData.Text = "Finding Data"
        Me.groupData.Visible = False
        '
        'lblDescription
        '
        Me.lblDescription.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDescription.Location = New System.Drawing.Point(9, 49)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(310, 191)
        Me.lblDescription.TabIndex = 47
        Me.lblDescription.Text = "<description>"
        '
        'cmbType
        '
        Me.cmbType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbType.FormattingEnabled = True
        Me.cmbType.Items.AddRange(New Object() {"(none)", "A", "C", "D", "E", "F", "G", "H", "I", "J", "K", "L", "M", "N", "O", "P", "Q", "R", "S", "U", "V"})
        Me.cmbType.Location = New System.Drawing.Point(150, 20)
        Me.cmbType.Name = "cmbType"
        Me.cmbType.Size = New System.Drawing.Size(171, 21)
        Me.cmbType.TabIndex = 46
        '
        'dt
        '
        Me.dt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dt.Location = New System.Drawing.Point(150, 243)
        Me.dt.Name = "dt"
        Me.dt.Size = New System.Drawing.Size(171, 21)
        Me.dt.TabIndex = 45
        '
        'chkDate
        '
        Me.chkDate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkDate.AutoSize = True
        Me.chkDate.Location = New System.Drawing.Point(6, 248)
        Me.chkDate.Name = "chkDate"
        Me.chkDate.Size = New System.Drawing.Size(86, 17)
        Me.chkDate.TabIndex = 44
        Me.chkDate.Text = "Finding Date"
        Me.chkDate.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 23)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 13)
        Me.Label2.TabIndex = 43
        Me.Label2.Text = "Finding Type:"
        '
        'txtProvision
        '
        Me.txtProvision.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtProvision.Location = New System.Drawing.Point(150, 270)
        Me.txtProvision.Name = "txtProvision"
        Me.txtProvision.Size = New System.Drawing.Size(171, 21)
        Me.txtProvision.TabIndex = 7
        '
        'lblBeamUp
        '
        Me.lblBeamUp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblBeamUp.AutoSize = True
        Me.lblBeamUp.Location = New System.Drawing.Point(6, 273)
        Me.lblBeamUp.Name = "lblBeamUp"
        Me.lblBeamUp.Size = New System.Drawing.Size(91, 13)
        Me.lblBeamUp.TabIndex = 35
        Me.lblBeamUp.Text = "Finding Provision:"
        '
        'err
        '
        Me.err.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink
        Me.err.ContainerControl = Me
        '
        'ctrlFindingData
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.group)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctrlFindingData"
        Me.Size = New System.Drawing.Size(611, 325)
        Me.group.ResumeLayout(False)
        Me.groupList.ResumeLayout(False)
        Me.groupData.ResumeLayout(False)
        Me.groupData.PerformLayout()
        CType(Me.err, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents group As System.Windows.Forms.GroupBox
    Friend WithEvents groupData As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtProvision As System.Windows.Forms.TextBox
    Friend WithEvents lblBeamUp As System.Windows.Forms.Label
    Friend WithEvents groupList As System.Windows.Forms.GroupBox
    Friend WithEvents tree As System.Windows.Forms.TreeView
    Friend WithEvents btnRemove As System.Windows.Forms.Button
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents cmbType As System.Windows.Forms.ComboBox
    Friend WithEvents dt As System.Windows.Forms.DateTimePicker
    Friend WithEvents chkDate As System.Windows.Forms.CheckBox
    Friend WithEvents err As System.Windows.Forms.ErrorProvider

End Class
