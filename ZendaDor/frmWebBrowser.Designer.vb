<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmWebBrowser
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
        Me.tool = New System.Windows.Forms.ToolStrip()
        Me.toolBack = New System.Windows.Forms.ToolStripButton()
        Me.toolForward = New System.Windows.Forms.ToolStripButton()
        Me.toolNavigate = New System.Windows.Forms.ToolStripButton()
        Me.toolRefresh = New System.Windows.Forms.ToolStripButton()
        Me.toolSep = New System.Windows.Forms.ToolStripSeparator()
        Me.toolHome = New System.Windows.Forms.ToolStripButton()
        Me.toolOpen = New System.Windows.Forms.ToolStripButton()
        Me.browser = New System.Windows.Forms.WebBrowser()
        Me.tool.SuspendLayout()
        Me.SuspendLayout()
        '
        'tool
        '
        Me.tool.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tool.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolBack, Me.toolForward, Me.toolNavigate, Me.toolRefresh, Me.toolSep, Me.toolHome, Me.toolOpen})
        Me.tool.Location = New System.Drawing.Point(0, 0)
        Me.tool.Name = "tool"
        Me.tool.Size = New System.Drawing.Size(641, 25)
        Me.tool.Stretch = True
        Me.tool.TabIndex = 0
        Me.tool.Text = "ToolStrip1"
        '
        'toolBack
        '
        Me.toolBack.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolBack.Image = My.Resources.Resources.back
        Me.toolBack.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolBack.Name = "toolBack"
        Me.toolBack.Size = New System.Drawing.Size(23, 22)
        Me.toolBack.Text = "Back"
        '
        'toolForward
        '
        Me.toolForward.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolForward.Image = My.Resources.Resources.forward
        Me.toolForward.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolForward.Name = "toolForward"
        Me.toolForward.Size = New System.Drawing.Size(23, 22)
        Me.toolForward.Text = "Forward"
        '
        'toolNavigate
        '
        Me.toolNavigate.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolNavigate.Image = My.Resources.Resources.go
        Me.toolNavigate.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolNavigate.Name = "toolNavigate"
        Me.toolNavigate.Size = New System.Drawing.Size(23, 22)
        Me.toolNavigate.Text = "Nagivate"
        '
        'toolRefresh
        '
        Me.toolRefresh.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolRefresh.Image = My.Resources.Resources.refresh3
        Me.toolRefresh.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolRefresh.Name = "toolRefresh"
        Me.toolRefresh.Size = New System.Drawing.Size(23, 22)
        Me.toolRefresh.Text = "Refresh"
        '
        'toolSep
        '
        Me.toolSep.Name = "toolSep"
        Me.toolSep.Size = New System.Drawing.Size(6, 25)
        '
        'toolHome
        '
        Me.toolHome.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolHome.Image = My.Resources.Resources.home
        Me.toolHome.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolHome.Name = "toolHome"
        Me.toolHome.Size = New System.Drawing.Size(23, 22)
        Me.toolHome.Text = "Home"
        '
        'toolOpen
        '
        Me.toolOpen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolOpen.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolOpen.Name = "toolOpen"
        Me.toolOpen.Size = New System.Drawing.Size(23, 22)
        Me.toolOpen.Text = "Open in Browser"
        '
        'browser
        '
        Me.browser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.browser.Location = New System.Drawing.Point(0, 25)
        Me.browser.MinimumSize = New System.Drawing.Size(20, 20)
        Me.browser.Name = "browser"
        Me.browser.Size = New System.Drawing.Size(641, 524)
        Me.browser.TabIndex = 1
        '
        'frmWebBrowser
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(641, 549)
        Me.Controls.Add(Me.browser)
        Me.Controls.Add(Me.tool)
        Me.DockAreas = WeifenLuo.WinFormsUI.Docking.DockAreas.Document
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "frmWebBrowser"
        Me.Text = "Web Browser"
        Me.tool.ResumeLayout(False)
        Me.tool.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tool As System.Windows.Forms.ToolStrip
    Friend WithEvents toolOpen As System.Windows.Forms.ToolStripButton
    Friend WithEvents browser As System.Windows.Forms.WebBrowser
    Friend WithEvents toolSep As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolNavigate As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolBack As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolForward As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolHome As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolRefresh As System.Windows.Forms.ToolStripButton
End Class
