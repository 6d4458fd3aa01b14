<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrlAnalysisPlanStrapDataEditor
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
        Me.groupStrap = New System.Windows.Forms.GroupBox()
        Me.txtFreqDown = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtFreqUp = New System.Windows.Forms.TextBox()
        Me.lblFreqUp = New System.Windows.Forms.Label()
        Me.txtGroupDown = New System.Windows.Forms.TextBox()
        Me.lblBeamDown = New System.Windows.Forms.Label()
        Me.txtGroupUp = New System.Windows.Forms.TextBox()
        Me.lblBeamUp = New System.Windows.Forms.Label()
        Me.btnRemove = New System.Windows.Forms.Button()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.tree = New System.Windows.Forms.TreeView()
        Me.lblStrap = New System.Windows.Forms.Label()
        Me.err = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.group.SuspendLayout()
        Me.groupStrap.SuspendLayout()
        CType(Me.err, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'group
        '
        Me.group.Controls.Add(Me.groupStrap)
        Me.group.Controls.Add(Me.btnRemove)
        Me.group.Controls.Add(Me.btnAdd)
        Me.group.Controls.Add(Me.tree)
        Me.group.Controls.Add(Me.lblStrap)
        Me.group.Dock = System.Windows.Forms.DockStyle.Fill
        Me.group.Location = New System.Drawing.Point(0, 0)
        Me.group.Name = "group"
        Me.group.Size = New System.Drawing.Size(471, 399)
        Me.group.TabIndex = 0
        Me.group.TabStop = False
        Me.group.Text = "<title>"
        '
        'groupStrap
        '
        Me.groupStrap.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.groupStrap.Controls.Add(Me.txtFreqDown)
        Me.groupStrap.Controls.Add(Me.Label1)
        Me.groupStrap.Controls.Add(Me.txtFreqUp)
        Me.groupStrap.Controls.Add(Me.lblFreqUp)
        Me.groupStrap.Controls.Add(Me.txtGroupDown)
        Me.groupStrap.Controls.Add(Me.lblBeamDown)
        Me.groupStrap.Controls.Add(Me.txtGroupUp)
        Me.groupStrap.Controls.Add(Me.lblBeamUp)
        Me.groupStrap.Location = New System.Drawing.Point(220, 20)
        Me.groupStrap.Name = "groupStrap"
        Me.groupStrap.Size = New System.Drawing.Size(245, 373)
        Me.groupStrap.TabIndex = 4
        Me.groupStrap.TabStop = False
        Me.groupStrap.Text = "Strap Data"
        Me.groupStrap.Visible = False
        '
        'txtFreqDown
        '
        Me.txtFreqDown.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFreqDown.Location = New System.Drawing.Point(150, 101)
        Me.txtFreqDown.Name = "txtFreqDown"
        Me.txtFreqDown.Size = New System.Drawing.Size(68, 21)
        Me.txtFreqDown.TabIndex = 8
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 104)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(138, 13)
        Me.Label1.TabIndex = 41
        Me.Label1.Text = "Downlink Frequency (MHz):"
        '
        'txtFreqUp
        '
        Me.txtFreqUp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFreqUp.Location = New System.Drawing.Point(150, 47)
        Me.txtFreqUp.Name = "txtFreqUp"
        Me.txtFreqUp.Size = New System.Drawing.Size(68, 21)
        Me.txtFreqUp.TabIndex = 6
        '
        'lblFreqUp
        '
        Me.lblFreqUp.AutoSize = True
        Me.lblFreqUp.Location = New System.Drawing.Point(6, 50)
        Me.lblFreqUp.Name = "lblFreqUp"
        Me.lblFreqUp.Size = New System.Drawing.Size(124, 13)
        Me.lblFreqUp.TabIndex = 39
        Me.lblFreqUp.Text = "Uplink Frequency (MHz):"
        '
        'txtGroupDown
        '
        Me.txtGroupDown.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtGroupDown.Location = New System.Drawing.Point(150, 74)
        Me.txtGroupDown.Name = "txtGroupDown"
        Me.txtGroupDown.Size = New System.Drawing.Size(68, 21)
        Me.txtGroupDown.TabIndex = 7
        '
        'lblBeamDown
        '
        Me.lblBeamDown.AutoSize = True
        Me.lblBeamDown.Location = New System.Drawing.Point(6, 77)
        Me.lblBeamDown.Name = "lblBeamDown"
        Me.lblBeamDown.Size = New System.Drawing.Size(85, 13)
        Me.lblBeamDown.TabIndex = 37
        Me.lblBeamDown.Text = "Downlink Group:"
        '
        'txtGroupUp
        '
        Me.txtGroupUp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtGroupUp.Location = New System.Drawing.Point(150, 20)
        Me.txtGroupUp.Name = "txtGroupUp"
        Me.txtGroupUp.Size = New System.Drawing.Size(68, 21)
        Me.txtGroupUp.TabIndex = 5
        '
        'lblBeamUp
        '
        Me.lblBeamUp.AutoSize = True
        Me.lblBeamUp.Location = New System.Drawing.Point(6, 23)
        Me.lblBeamUp.Name = "lblBeamUp"
        Me.lblBeamUp.Size = New System.Drawing.Size(71, 13)
        Me.lblBeamUp.TabIndex = 35
        Me.lblBeamUp.Text = "Uplink Group:"
        '
        'btnRemove
        '
        Me.btnRemove.Enabled = False
        Me.btnRemove.Image = My.Resources.Resources.delete5
        Me.btnRemove.Location = New System.Drawing.Point(25, 79)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(23, 23)
        Me.btnRemove.TabIndex = 3
        Me.btnRemove.UseVisualStyleBackColor = True
        '
        'btnAdd
        '
        Me.btnAdd.Image = My.Resources.Resources.add1
        Me.btnAdd.Location = New System.Drawing.Point(25, 50)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(23, 23)
        Me.btnAdd.TabIndex = 2
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'tree
        '
        Me.tree.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.tree.HideSelection = False
        Me.tree.Location = New System.Drawing.Point(54, 20)
        Me.tree.Name = "tree"
        Me.tree.Size = New System.Drawing.Size(160, 373)
        Me.tree.TabIndex = 1
        '
        'lblStrap
        '
        Me.lblStrap.AutoSize = True
        Me.lblStrap.Location = New System.Drawing.Point(6, 24)
        Me.lblStrap.Name = "lblStrap"
        Me.lblStrap.Size = New System.Drawing.Size(42, 13)
        Me.lblStrap.TabIndex = 34
        Me.lblStrap.Text = "Straps:"
        '
        'err
        '
        Me.err.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink
        Me.err.ContainerControl = Me
        '
        'ctrlAnalysisPlanStrapDataEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.Controls.Add(Me.group)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctrlAnalysisPlanStrapDataEditor"
        Me.Size = New System.Drawing.Size(471, 399)
        Me.group.ResumeLayout(False)
        Me.group.PerformLayout()
        Me.groupStrap.ResumeLayout(False)
        Me.groupStrap.PerformLayout()
        CType(Me.err, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents group As System.Windows.Forms.GroupBox
    Friend WithEvents groupStrap As System.Windows.Forms.GroupBox
    Friend WithEvents txtFreqDown As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtFreqUp As System.Windows.Forms.TextBox
    Friend WithEvents lblFreqUp As System.Windows.Forms.Label
    Friend WithEvents txtGroupDown As System.Windows.Forms.TextBox
    Friend WithEvents lblBeamDown As System.Windows.Forms.Label
    Friend WithEvents txtGroupUp As System.Windows.Forms.TextBox
    Friend WithEvents lblBeamUp As System.Windows.Forms.Label
    Friend WithEvents btnRemove As System.Windows.Forms.Button
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents tree As System.Windows.Forms.TreeView
    Friend WithEvents lblStrap As System.Windows.Forms.Label
    Friend WithEvents err As System.Windows.Forms.ErrorProvider

End Class
