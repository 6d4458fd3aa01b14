<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrlAnalysisNGMADataEditor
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
        Me.groupNGMA = New System.Windows.Forms.GroupBox()
        Me.txtESName = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtStrapID_To = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtStrapID_From = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtGainHigh = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtGainLow = New System.Windows.Forms.TextBox()
        Me.lblFreqUp = New System.Windows.Forms.Label()
        Me.txtNoiseHigh = New System.Windows.Forms.TextBox()
        Me.lblBeamDown = New System.Windows.Forms.Label()
        Me.txtNoiseLow = New System.Windows.Forms.TextBox()
        Me.lblBeamUp = New System.Windows.Forms.Label()
        Me.tree = New System.Windows.Forms.TreeView()
        Me.lblStrap = New System.Windows.Forms.Label()
        Me.btnRemove = New System.Windows.Forms.Button()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.err = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.group.SuspendLayout()
        Me.groupNGMA.SuspendLayout()
        CType(Me.err, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'group
        '
        Me.group.Controls.Add(Me.groupNGMA)
        Me.group.Controls.Add(Me.tree)
        Me.group.Controls.Add(Me.btnRemove)
        Me.group.Controls.Add(Me.lblStrap)
        Me.group.Controls.Add(Me.btnAdd)
        Me.group.Dock = System.Windows.Forms.DockStyle.Fill
        Me.group.Location = New System.Drawing.Point(0, 0)
        Me.group.Name = "group"
        Me.group.Size = New System.Drawing.Size(502, 399)
        Me.group.TabIndex = 0
        Me.group.TabStop = False
        Me.group.Text = "<title>"
        '
        'groupNGMA
        '
        Me.groupNGMA.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.groupNGMA.Controls.Add(Me.txtESName)
        Me.groupNGMA.Controls.Add(Me.Label4)
        Me.groupNGMA.Controls.Add(Me.txtStrapID_To)
        Me.groupNGMA.Controls.Add(Me.Label3)
        Me.groupNGMA.Controls.Add(Me.txtStrapID_From)
        Me.groupNGMA.Controls.Add(Me.Label2)
        Me.groupNGMA.Controls.Add(Me.txtGainHigh)
        Me.groupNGMA.Controls.Add(Me.Label1)
        Me.groupNGMA.Controls.Add(Me.txtGainLow)
        Me.groupNGMA.Controls.Add(Me.lblFreqUp)
        Me.groupNGMA.Controls.Add(Me.txtNoiseHigh)
        Me.groupNGMA.Controls.Add(Me.lblBeamDown)
        Me.groupNGMA.Controls.Add(Me.txtNoiseLow)
        Me.groupNGMA.Controls.Add(Me.lblBeamUp)
        Me.groupNGMA.Location = New System.Drawing.Point(162, 20)
        Me.groupNGMA.Name = "groupNGMA"
        Me.groupNGMA.Size = New System.Drawing.Size(334, 373)
        Me.groupNGMA.TabIndex = 4
        Me.groupNGMA.TabStop = False
        Me.groupNGMA.Text = "Noise Gamma Data"
        Me.groupNGMA.Visible = False
        '
        'txtESName
        '
        Me.txtESName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtESName.Location = New System.Drawing.Point(150, 182)
        Me.txtESName.Name = "txtESName"
        Me.txtESName.Size = New System.Drawing.Size(178, 21)
        Me.txtESName.TabIndex = 11
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 185)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(112, 13)
        Me.Label4.TabIndex = 47
        Me.Label4.Text = "Associated E/S Name:"
        '
        'txtStrapID_To
        '
        Me.txtStrapID_To.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtStrapID_To.Location = New System.Drawing.Point(150, 47)
        Me.txtStrapID_To.Name = "txtStrapID_To"
        Me.txtStrapID_To.Size = New System.Drawing.Size(157, 21)
        Me.txtStrapID_To.TabIndex = 6
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 50)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(63, 13)
        Me.Label3.TabIndex = 45
        Me.Label3.Text = "StrapID To:"
        '
        'txtStrapID_From
        '
        Me.txtStrapID_From.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtStrapID_From.Location = New System.Drawing.Point(150, 20)
        Me.txtStrapID_From.Name = "txtStrapID_From"
        Me.txtStrapID_From.Size = New System.Drawing.Size(157, 21)
        Me.txtStrapID_From.TabIndex = 5
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 23)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(75, 13)
        Me.Label2.TabIndex = 43
        Me.Label2.Text = "StrapID From:"
        '
        'txtGainHigh
        '
        Me.txtGainHigh.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtGainHigh.Location = New System.Drawing.Point(150, 155)
        Me.txtGainHigh.Name = "txtGainHigh"
        Me.txtGainHigh.Size = New System.Drawing.Size(157, 21)
        Me.txtGainHigh.TabIndex = 10
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 158)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(119, 13)
        Me.Label1.TabIndex = 41
        Me.Label1.Text = "Transmission Gain (dB):"
        '
        'txtGainLow
        '
        Me.txtGainLow.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtGainLow.Location = New System.Drawing.Point(150, 101)
        Me.txtGainLow.Name = "txtGainLow"
        Me.txtGainLow.Size = New System.Drawing.Size(157, 21)
        Me.txtGainLow.TabIndex = 8
        '
        'lblFreqUp
        '
        Me.lblFreqUp.AutoSize = True
        Me.lblFreqUp.Location = New System.Drawing.Point(6, 104)
        Me.lblFreqUp.Name = "lblFreqUp"
        Me.lblFreqUp.Size = New System.Drawing.Size(119, 13)
        Me.lblFreqUp.TabIndex = 39
        Me.lblFreqUp.Text = "Transmission Gain (dB):"
        '
        'txtNoiseHigh
        '
        Me.txtNoiseHigh.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtNoiseHigh.Location = New System.Drawing.Point(150, 128)
        Me.txtNoiseHigh.Name = "txtNoiseHigh"
        Me.txtNoiseHigh.Size = New System.Drawing.Size(157, 21)
        Me.txtNoiseHigh.TabIndex = 9
        '
        'lblBeamDown
        '
        Me.lblBeamDown.AutoSize = True
        Me.lblBeamDown.Location = New System.Drawing.Point(6, 131)
        Me.lblBeamDown.Name = "lblBeamDown"
        Me.lblBeamDown.Size = New System.Drawing.Size(78, 13)
        Me.lblBeamDown.TabIndex = 37
        Me.lblBeamDown.Text = "High Noise (K):"
        '
        'txtNoiseLow
        '
        Me.txtNoiseLow.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtNoiseLow.Location = New System.Drawing.Point(150, 74)
        Me.txtNoiseLow.Name = "txtNoiseLow"
        Me.txtNoiseLow.Size = New System.Drawing.Size(157, 21)
        Me.txtNoiseLow.TabIndex = 7
        '
        'lblBeamUp
        '
        Me.lblBeamUp.AutoSize = True
        Me.lblBeamUp.Location = New System.Drawing.Point(6, 77)
        Me.lblBeamUp.Name = "lblBeamUp"
        Me.lblBeamUp.Size = New System.Drawing.Size(76, 13)
        Me.lblBeamUp.TabIndex = 35
        Me.lblBeamUp.Text = "Low Noise (K):"
        '
        'tree
        '
        Me.tree.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.tree.HideSelection = False
        Me.tree.Location = New System.Drawing.Point(54, 20)
        Me.tree.Name = "tree"
        Me.tree.Size = New System.Drawing.Size(102, 373)
        Me.tree.TabIndex = 1
        '
        'lblStrap
        '
        Me.lblStrap.AutoSize = True
        Me.lblStrap.Location = New System.Drawing.Point(6, 24)
        Me.lblStrap.Name = "lblStrap"
        Me.lblStrap.Size = New System.Drawing.Size(40, 13)
        Me.lblStrap.TabIndex = 39
        Me.lblStrap.Text = "NGMA:"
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
        'err
        '
        Me.err.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink
        Me.err.ContainerControl = Me
        '
        'ctrlAnalysisNGMADataEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.Controls.Add(Me.group)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctrlAnalysisNGMADataEditor"
        Me.Size = New System.Drawing.Size(502, 399)
        Me.group.ResumeLayout(False)
        Me.group.PerformLayout()
        Me.groupNGMA.ResumeLayout(False)
        Me.groupNGMA.PerformLayout()
        CType(Me.err, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents group As System.Windows.Forms.GroupBox
    Friend WithEvents groupNGMA As System.Windows.Forms.GroupBox
    Friend WithEvents txtGainHigh As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtGainLow As System.Windows.Forms.TextBox
    Friend WithEvents lblFreqUp As System.Windows.Forms.Label
    Friend WithEvents txtNoiseHigh As System.Windows.Forms.TextBox
    Friend WithEvents lblBeamDown As System.Windows.Forms.Label
    Friend WithEvents txtNoiseLow As System.Windows.Forms.TextBox
    Friend WithEvents lblBeamUp As System.Windows.Forms.Label
    Friend WithEvents btnRemove As System.Windows.Forms.Button
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents tree As System.Windows.Forms.TreeView
    Friend WithEvents lblStrap As System.Windows.Forms.Label
    Friend WithEvents txtESName As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtStrapID_To As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtStrapID_From As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents err As System.Windows.Forms.ErrorProvider

End Class
