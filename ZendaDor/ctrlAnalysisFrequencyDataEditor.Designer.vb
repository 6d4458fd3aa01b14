<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrlAnalysisFrequencyDataEditor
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
        Me.btnRemove = New System.Windows.Forms.Button()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.tree = New System.Windows.Forms.TreeView()
        Me.lblAssigned = New System.Windows.Forms.Label()
        Me.freqPlot = New ZendaDor.ctrlFreqPlot()
        Me.txtBandwidth = New System.Windows.Forms.TextBox()
        Me.lblBandwidth = New System.Windows.Forms.Label()
        Me.err = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.group.SuspendLayout()
        CType(Me.err, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'group
        '
        Me.group.Controls.Add(Me.btnRemove)
        Me.group.Controls.Add(Me.btnAdd)
        Me.group.Controls.Add(Me.tree)
        Me.group.Controls.Add(Me.lblAssigned)
        Me.group.Controls.Add(Me.freqPlot)
        Me.group.Controls.Add(Me.txtBandwidth)
        Me.group.Controls.Add(Me.lblBandwidth)
        Me.group.Dock = System.Windows.Forms.DockStyle.Fill
        Me.group.Location = New System.Drawing.Point(0, 0)
        Me.group.Name = "group"
        Me.group.Size = New System.Drawing.Size(415, 324)
        Me.group.TabIndex = 0
        Me.group.TabStop = False
        Me.group.Text = "<title>"
        '
        'btnRemove
        '
        Me.btnRemove.Enabled = False
        Me.btnRemove.Image = My.Resources.Resources.delete5
        Me.btnRemove.Location = New System.Drawing.Point(91, 106)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(23, 23)
        Me.btnRemove.TabIndex = 4
        Me.btnRemove.UseVisualStyleBackColor = True
        '
        'btnAdd
        '
        Me.btnAdd.Image = My.Resources.Resources.add1
        Me.btnAdd.Location = New System.Drawing.Point(91, 77)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(23, 23)
        Me.btnAdd.TabIndex = 3
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'tree
        '
        Me.tree.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tree.HideSelection = False
        Me.tree.LabelEdit = True
        Me.tree.Location = New System.Drawing.Point(120, 47)
        Me.tree.Name = "tree"
        Me.tree.Size = New System.Drawing.Size(272, 122)
        Me.tree.TabIndex = 2
        '
        'lblAssigned
        '
        Me.lblAssigned.AutoSize = True
        Me.lblAssigned.Location = New System.Drawing.Point(6, 51)
        Me.lblAssigned.Name = "lblAssigned"
        Me.lblAssigned.Size = New System.Drawing.Size(108, 13)
        Me.lblAssigned.TabIndex = 30
        Me.lblAssigned.Text = "Assigned Frequency:"
        '
        'freqPlot
        '
        Me.freqPlot.AllowPan = True
        Me.freqPlot.AllowZoom = True
        Me.freqPlot.AntiAlias = True
        Me.freqPlot.diagtitleFont = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Bold)
        Me.freqPlot.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.freqPlot.Location = New System.Drawing.Point(3, 175)
        Me.freqPlot.Name = "freqPlot"
        Me.freqPlot.oFont = New System.Drawing.Font("Microsoft Sans Serif", 7.0!)
        Me.freqPlot.sFont = New System.Drawing.Font("Microsoft Sans Serif", 7.0!)
        Me.freqPlot.ShowScale = True
        Me.freqPlot.ShowTitle = False
        Me.freqPlot.Size = New System.Drawing.Size(409, 146)
        Me.freqPlot.TabIndex = 5
        Me.freqPlot.tFont = New System.Drawing.Font("Microsoft Sans Serif", 7.0!)
        Me.freqPlot.Title = "Frequency Overlap Analysis"
        Me.freqPlot.titleFont = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        '
        'txtBandwidth
        '
        Me.txtBandwidth.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBandwidth.Location = New System.Drawing.Point(119, 20)
        Me.txtBandwidth.Name = "txtBandwidth"
        Me.txtBandwidth.Size = New System.Drawing.Size(272, 21)
        Me.txtBandwidth.TabIndex = 1
        '
        'lblBandwidth
        '
        Me.lblBandwidth.AutoSize = True
        Me.lblBandwidth.Location = New System.Drawing.Point(6, 23)
        Me.lblBandwidth.Name = "lblBandwidth"
        Me.lblBandwidth.Size = New System.Drawing.Size(89, 13)
        Me.lblBandwidth.TabIndex = 27
        Me.lblBandwidth.Text = "Bandwidth (kHz):"
        '
        'err
        '
        Me.err.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink
        Me.err.ContainerControl = Me
        '
        'ctrlAnalysisFrequencyDataEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.Controls.Add(Me.group)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctrlAnalysisFrequencyDataEditor"
        Me.Size = New System.Drawing.Size(415, 324)
        Me.group.ResumeLayout(False)
        Me.group.PerformLayout()
        CType(Me.err, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents err As System.Windows.Forms.ErrorProvider
    Friend WithEvents group As System.Windows.Forms.GroupBox
    Friend WithEvents txtBandwidth As System.Windows.Forms.TextBox
    Friend WithEvents lblBandwidth As System.Windows.Forms.Label
    Friend WithEvents freqPlot As ZendaDor.ctrlFreqPlot
    Friend WithEvents btnRemove As System.Windows.Forms.Button
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents tree As System.Windows.Forms.TreeView
    Friend WithEvents lblAssigned As System.Windows.Forms.Label

End Class
