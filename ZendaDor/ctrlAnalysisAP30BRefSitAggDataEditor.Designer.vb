<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrlAnalysisAP30BRefSitAggDataEditor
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
		Me.groupRefSit = New System.Windows.Forms.GroupBox()
		Me.txtRefSit = New System.Windows.Forms.TextBox()
		Me.lblRefSit = New System.Windows.Forms.Label()
		Me.txtSeqPt = New System.Windows.Forms.TextBox()
		Me.lblSeqPt = New System.Windows.Forms.Label()
		Me.txtFreqBand = New System.Windows.Forms.TextBox()
		Me.lblFreqBand = New System.Windows.Forms.Label()
		Me.txtGroupDown = New System.Windows.Forms.TextBox()
		Me.lblGroupDown = New System.Windows.Forms.Label()
		Me.txtGroupUp = New System.Windows.Forms.TextBox()
		Me.lblGroupUp = New System.Windows.Forms.Label()
		Me.btnRemove = New System.Windows.Forms.Button()
		Me.btnAdd = New System.Windows.Forms.Button()
		Me.tree = New System.Windows.Forms.TreeView()
		Me.lblStrap = New System.Windows.Forms.Label()
		Me.err = New System.Windows.Forms.ErrorProvider(Me.components)
		Me.group.SuspendLayout()
		Me.groupRefSit.SuspendLayout()
		CType(Me.err, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'group
		'
		Me.group.Controls.Add(Me.groupRefSit)
		Me.group.Controls.Add(Me.btnRemove)
		Me.group.Controls.Add(Me.btnAdd)
		Me.group.Controls.Add(Me.tree)
		Me.group.Controls.Add(Me.lblStrap)
		Me.group.Dock = System.Windows.Forms.DockStyle.Fill
		Me.group.Location = New System.Drawing.Point(0, 0)
		Me.group.Name = "group"
		Me.group.Size = New System.Drawing.Size(544, 398)
		Me.group.TabIndex = 0
		Me.group.TabStop = False
		Me.group.Text = "<title>"
		'
		'groupRefSit
		'
		Me.groupRefSit.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
		Me.groupRefSit.Controls.Add(Me.txtRefSit)
		Me.groupRefSit.Controls.Add(Me.lblRefSit)
		Me.groupRefSit.Controls.Add(Me.txtSeqPt)
		Me.groupRefSit.Controls.Add(Me.lblSeqPt)
		Me.groupRefSit.Controls.Add(Me.txtFreqBand)
		Me.groupRefSit.Controls.Add(Me.lblFreqBand)
		Me.groupRefSit.Controls.Add(Me.txtGroupDown)
		Me.groupRefSit.Controls.Add(Me.lblGroupDown)
		Me.groupRefSit.Controls.Add(Me.txtGroupUp)
		Me.groupRefSit.Controls.Add(Me.lblGroupUp)
		Me.groupRefSit.Location = New System.Drawing.Point(273, 20)
		Me.groupRefSit.Name = "groupRefSit"
		Me.groupRefSit.Size = New System.Drawing.Size(265, 372)
		Me.groupRefSit.TabIndex = 4
		Me.groupRefSit.TabStop = False
		Me.groupRefSit.Text = "Aggregate Reference Situation Data"
		Me.groupRefSit.Visible = False
		'
		'txtRefSit
		'
		Me.txtRefSit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
		Me.txtRefSit.Location = New System.Drawing.Point(150, 128)
		Me.txtRefSit.Name = "txtRefSit"
		Me.txtRefSit.Size = New System.Drawing.Size(88, 21)
		Me.txtRefSit.TabIndex = 9
		'
		'lblRefSit
		'
		Me.lblRefSit.AutoSize = True
		Me.lblRefSit.Location = New System.Drawing.Point(6, 131)
		Me.lblRefSit.Name = "lblRefSit"
		Me.lblRefSit.Size = New System.Drawing.Size(127, 13)
		Me.lblRefSit.TabIndex = 43
		Me.lblRefSit.Text = "Aggregate Ref Situation:"
		'
		'txtSeqPt
		'
		Me.txtSeqPt.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
		Me.txtSeqPt.Location = New System.Drawing.Point(150, 74)
		Me.txtSeqPt.Name = "txtSeqPt"
		Me.txtSeqPt.Size = New System.Drawing.Size(88, 21)
		Me.txtSeqPt.TabIndex = 7
		'
		'lblSeqPt
		'
		Me.lblSeqPt.AutoSize = True
		Me.lblSeqPt.Location = New System.Drawing.Point(6, 77)
		Me.lblSeqPt.Name = "lblSeqPt"
		Me.lblSeqPt.Size = New System.Drawing.Size(85, 13)
		Me.lblSeqPt.TabIndex = 41
		Me.lblSeqPt.Text = "Sequence Point:"
		'
		'txtFreqBand
		'
		Me.txtFreqBand.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
		Me.txtFreqBand.Location = New System.Drawing.Point(150, 101)
		Me.txtFreqBand.Name = "txtFreqBand"
		Me.txtFreqBand.Size = New System.Drawing.Size(88, 21)
		Me.txtFreqBand.TabIndex = 8
		'
		'lblFreqBand
		'
		Me.lblFreqBand.AutoSize = True
		Me.lblFreqBand.Location = New System.Drawing.Point(6, 104)
		Me.lblFreqBand.Name = "lblFreqBand"
		Me.lblFreqBand.Size = New System.Drawing.Size(89, 13)
		Me.lblFreqBand.TabIndex = 39
		Me.lblFreqBand.Text = "Frequency Band:"
		'
		'txtGroupDown
		'
		Me.txtGroupDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
		Me.txtGroupDown.Location = New System.Drawing.Point(150, 47)
		Me.txtGroupDown.Name = "txtGroupDown"
		Me.txtGroupDown.Size = New System.Drawing.Size(88, 21)
		Me.txtGroupDown.TabIndex = 6
		'
		'lblGroupDown
		'
		Me.lblGroupDown.AutoSize = True
		Me.lblGroupDown.Location = New System.Drawing.Point(6, 50)
		Me.lblGroupDown.Name = "lblGroupDown"
		Me.lblGroupDown.Size = New System.Drawing.Size(85, 13)
		Me.lblGroupDown.TabIndex = 37
		Me.lblGroupDown.Text = "Downlink Group:"
		'
		'txtGroupUp
		'
		Me.txtGroupUp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
		Me.txtGroupUp.Location = New System.Drawing.Point(150, 20)
		Me.txtGroupUp.Name = "txtGroupUp"
		Me.txtGroupUp.Size = New System.Drawing.Size(88, 21)
		Me.txtGroupUp.TabIndex = 5
		'
		'lblGroupUp
		'
		Me.lblGroupUp.AutoSize = True
		Me.lblGroupUp.Location = New System.Drawing.Point(6, 23)
		Me.lblGroupUp.Name = "lblGroupUp"
		Me.lblGroupUp.Size = New System.Drawing.Size(71, 13)
		Me.lblGroupUp.TabIndex = 35
		Me.lblGroupUp.Text = "Uplink Group:"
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
		Me.tree.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left, System.Windows.Forms.AnchorStyles)
		Me.tree.HideSelection = False
		Me.tree.Location = New System.Drawing.Point(54, 20)
		Me.tree.Name = "tree"
		Me.tree.Size = New System.Drawing.Size(213, 372)
		Me.tree.TabIndex = 1
		'
		'lblStrap
		'
		Me.lblStrap.AutoSize = True
		Me.lblStrap.Location = New System.Drawing.Point(6, 24)
		Me.lblStrap.Name = "lblStrap"
		Me.lblStrap.Size = New System.Drawing.Size(44, 13)
		Me.lblStrap.TabIndex = 34
		Me.lblStrap.Text = "Entries:"
		'
		'err
		'
		Me.err.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink
		Me.err.ContainerControl = Me
		'
		'ctrlAnalysisAP30BRefSitAggDataEditor
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Window
		Me.Controls.Add(Me.group)
		Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Name = "ctrlAnalysisAP30BRefSitAggDataEditor"
		Me.Size = New System.Drawing.Size(544, 398)
		Me.group.ResumeLayout(False)
		Me.group.PerformLayout()
		Me.groupRefSit.ResumeLayout(False)
		Me.groupRefSit.PerformLayout()
		CType(Me.err, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents group As System.Windows.Forms.GroupBox
	Friend WithEvents groupRefSit As System.Windows.Forms.GroupBox
	Friend WithEvents txtSeqPt As System.Windows.Forms.TextBox
	Friend WithEvents lblSeqPt As System.Windows.Forms.Label
	Friend WithEvents txtFreqBand As System.Windows.Forms.TextBox
	Friend WithEvents lblFreqBand As System.Windows.Forms.Label
	Friend WithEvents txtGroupDown As System.Windows.Forms.TextBox
	Friend WithEvents lblGroupDown As System.Windows.Forms.Label
	Friend WithEvents txtGroupUp As System.Windows.Forms.TextBox
	Friend WithEvents lblGroupUp As System.Windows.Forms.Label
	Friend WithEvents btnRemove As System.Windows.Forms.Button
	Friend WithEvents btnAdd As System.Windows.Forms.Button
	Friend WithEvents tree As System.Windows.Forms.TreeView
	Friend WithEvents lblStrap As System.Windows.Forms.Label
	Friend WithEvents err As System.Windows.Forms.ErrorProvider
	Friend WithEvents txtRefSit As System.Windows.Forms.TextBox
	Friend WithEvents lblRefSit As System.Windows.Forms.Label
End Class
