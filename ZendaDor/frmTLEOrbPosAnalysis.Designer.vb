<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTLEOrbPosAnalysis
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
        Me.components = New System.ComponentModel.Container()
        Me.pnlBottom = New System.Windows.Forms.Panel()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.pnlTop = New System.Windows.Forms.Panel()
        Me.lblTitleText = New System.Windows.Forms.Label()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.pic = New System.Windows.Forms.PictureBox()
        Me.groupPriority = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtOrbArcStop = New System.Windows.Forms.TextBox()
        Me.txtOrbArcStart = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.dateRangeStop = New System.Windows.Forms.DateTimePicker()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.dateRangeStart = New System.Windows.Forms.DateTimePicker()
        Me.groupOrbitalArc = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtPeriod = New System.Windows.Forms.TextBox()
        Me.err = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.pnlBottom.SuspendLayout()
        Me.pnlTop.SuspendLayout()
        CType(Me.pic, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.groupPriority.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.groupOrbitalArc.SuspendLayout()
        CType(Me.err, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.btnCancel)
        Me.pnlBottom.Controls.Add(Me.btnOK)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 272)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(488, 57)
        Me.pnlBottom.TabIndex = 39
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(220, 19)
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
        Me.btnOK.Enabled = False
        Me.btnOK.Location = New System.Drawing.Point(352, 19)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(125, 23)
        Me.btnOK.TabIndex = 9
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'pnlTop
        '
        Me.pnlTop.BackColor = System.Drawing.SystemColors.Window
        Me.pnlTop.Controls.Add(Me.lblTitleText)
        Me.pnlTop.Controls.Add(Me.lblTitle)
        Me.pnlTop.Controls.Add(Me.pic)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(488, 86)
        Me.pnlTop.TabIndex = 40
        '
        'lblTitleText
        '
        Me.lblTitleText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lblTitleText.Location = New System.Drawing.Point(69, 31)
        Me.lblTitleText.Name = "lblTitleText"
        Me.lblTitleText.Size = New System.Drawing.Size(407, 46)
        Me.lblTitleText.TabIndex = 2
        Me.lblTitleText.Text = "The Orbital Position Analysis allows you to find any GSO network which was in a p" &
    "articular orbital arc range over a particular period of time"
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitle.Location = New System.Drawing.Point(50, 12)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(143, 13)
        Me.lblTitle.TabIndex = 1
        Me.lblTitle.Text = "Orbital Position Analysis"
        '
        'pic
        '
        Me.pic.Image = My.Resources.Resources.report_large
        Me.pic.Location = New System.Drawing.Point(12, 12)
        Me.pic.Name = "pic"
        Me.pic.Size = New System.Drawing.Size(32, 32)
        Me.pic.TabIndex = 0
        Me.pic.TabStop = False
        '
        'groupPriority
        '
        Me.groupPriority.BackColor = System.Drawing.SystemColors.Window
        Me.groupPriority.Controls.Add(Me.Label1)
        Me.groupPriority.Controls.Add(Me.txtOrbArcStop)
        Me.groupPriority.Controls.Add(Me.txtOrbArcStart)
        Me.groupPriority.Dock = System.Windows.Forms.DockStyle.Top
        Me.groupPriority.Location = New System.Drawing.Point(0, 86)
        Me.groupPriority.Name = "groupPriority"
        Me.groupPriority.Size = New System.Drawing.Size(488, 60)
        Me.groupPriority.TabIndex = 41
        Me.groupPriority.TabStop = False
        Me.groupPriority.Text = "Orbital Arc"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(88, 23)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(11, 13)
        Me.Label1.TabIndex = 41
        Me.Label1.Text = "-"
        '
        'txtOrbArcStop
        '
        Me.txtOrbArcStop.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtOrbArcStop.Location = New System.Drawing.Point(125, 20)
        Me.txtOrbArcStop.Name = "txtOrbArcStop"
        Me.txtOrbArcStop.Size = New System.Drawing.Size(74, 21)
        Me.txtOrbArcStop.TabIndex = 40
        Me.txtOrbArcStop.Text = "5"
        '
        'txtOrbArcStart
        '
        Me.txtOrbArcStart.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtOrbArcStart.Location = New System.Drawing.Point(12, 20)
        Me.txtOrbArcStart.Name = "txtOrbArcStart"
        Me.txtOrbArcStart.Size = New System.Drawing.Size(74, 21)
        Me.txtOrbArcStart.TabIndex = 39
        Me.txtOrbArcStart.Text = "-5"
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.SystemColors.Window
        Me.GroupBox1.Controls.Add(Me.dateRangeStop)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.dateRangeStart)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox1.Location = New System.Drawing.Point(0, 146)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(488, 66)
        Me.GroupBox1.TabIndex = 42
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Date Range"
        '
        'dateRangeStop
        '
        Me.dateRangeStop.CustomFormat = "dd MMMM yyyy"
        Me.dateRangeStop.Location = New System.Drawing.Point(206, 29)
        Me.dateRangeStop.Name = "dateRangeStop"
        Me.dateRangeStop.Size = New System.Drawing.Size(162, 21)
        Me.dateRangeStop.TabIndex = 43
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(180, 35)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(11, 13)
        Me.Label2.TabIndex = 42
        Me.Label2.Text = "-"
        '
        'dateRangeStart
        '
        Me.dateRangeStart.CustomFormat = "dd MMMM yyyy"
        Me.dateRangeStart.Location = New System.Drawing.Point(12, 29)
        Me.dateRangeStart.Name = "dateRangeStart"
        Me.dateRangeStart.Size = New System.Drawing.Size(162, 21)
        Me.dateRangeStart.TabIndex = 5
        '
        'groupOrbitalArc
        '
        Me.groupOrbitalArc.BackColor = System.Drawing.SystemColors.Window
        Me.groupOrbitalArc.Controls.Add(Me.Label3)
        Me.groupOrbitalArc.Controls.Add(Me.txtPeriod)
        Me.groupOrbitalArc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.groupOrbitalArc.Location = New System.Drawing.Point(0, 212)
        Me.groupOrbitalArc.Name = "groupOrbitalArc"
        Me.groupOrbitalArc.Size = New System.Drawing.Size(488, 60)
        Me.groupOrbitalArc.TabIndex = 43
        Me.groupOrbitalArc.TabStop = False
        Me.groupOrbitalArc.Text = "Options"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(92, 23)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(92, 13)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "days in orbital arc"
        '
        'txtPeriod
        '
        Me.txtPeriod.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPeriod.Location = New System.Drawing.Point(12, 20)
        Me.txtPeriod.Name = "txtPeriod"
        Me.txtPeriod.Size = New System.Drawing.Size(74, 21)
        Me.txtPeriod.TabIndex = 6
        Me.txtPeriod.Text = "5"
        '
        'err
        '
        Me.err.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink
        Me.err.ContainerControl = Me
        '
        'frmTLEOrbPosAnalysis
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(488, 329)
        Me.Controls.Add(Me.groupOrbitalArc)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.groupPriority)
        Me.Controls.Add(Me.pnlTop)
        Me.Controls.Add(Me.pnlBottom)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTLEOrbPosAnalysis"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "frmTLEOrbPosAnalysis"
        Me.pnlBottom.ResumeLayout(False)
        Me.pnlTop.ResumeLayout(False)
        Me.pnlTop.PerformLayout()
        CType(Me.pic, System.ComponentModel.ISupportInitialize).EndInit()
        Me.groupPriority.ResumeLayout(False)
        Me.groupPriority.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.groupOrbitalArc.ResumeLayout(False)
        Me.groupOrbitalArc.PerformLayout()
        CType(Me.err, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlBottom As Panel
    Friend WithEvents btnCancel As Button
    Friend WithEvents btnOK As Button
    Friend WithEvents pnlTop As Panel
    Friend WithEvents lblTitleText As Label
    Friend WithEvents lblTitle As Label
    Friend WithEvents pic As PictureBox
    Friend WithEvents groupPriority As GroupBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents dateRangeStart As DateTimePicker
    Friend WithEvents Label1 As Label
    Friend WithEvents txtOrbArcStop As TextBox
    Friend WithEvents txtOrbArcStart As TextBox
    Friend WithEvents dateRangeStop As DateTimePicker
    Friend WithEvents Label2 As Label
    Friend WithEvents groupOrbitalArc As GroupBox
    Friend WithEvents txtPeriod As TextBox
    Friend WithEvents err As ErrorProvider
    Friend WithEvents Label3 As Label
End Class
