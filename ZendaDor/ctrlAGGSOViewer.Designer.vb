<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrlAGGSOViewer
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
        Me.status = New System.Windows.Forms.StatusStrip()
        Me.statusPos = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tool = New System.Windows.Forms.ToolStrip()
        Me.toolZoomIn = New System.Windows.Forms.ToolStripButton()
        Me.toolZoomOut = New System.Windows.Forms.ToolStripButton()
        Me.toolResetView = New System.Windows.Forms.ToolStripButton()
        Me.toolSep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolClipboard = New System.Windows.Forms.ToolStripButton()
        Me.toolSep2 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolTitle = New System.Windows.Forms.ToolStripDropDownButton()
        Me.toolTitleShow = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolTitleEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.plot = New ZendaDor.ctrlAntennaPlot()
        Me.status.SuspendLayout()
        Me.tool.SuspendLayout()
        Me.SuspendLayout()
        '
        'status
        '
        Me.status.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.statusPos})
        Me.status.Location = New System.Drawing.Point(0, 399)
        Me.status.Name = "status"
        Me.status.Size = New System.Drawing.Size(398, 22)
        Me.status.SizingGrip = False
        Me.status.TabIndex = 13
        '
        'statusPos
        '
        Me.statusPos.AutoSize = False
        Me.statusPos.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.statusPos.Name = "statusPos"
        Me.statusPos.Size = New System.Drawing.Size(352, 17)
        Me.statusPos.Spring = True
        Me.statusPos.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tool
        '
        Me.tool.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tool.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolZoomIn, Me.toolZoomOut, Me.toolResetView, Me.toolSep1, Me.toolClipboard, Me.toolSep2, Me.toolTitle})
        Me.tool.Location = New System.Drawing.Point(0, 0)
        Me.tool.Name = "tool"
        Me.tool.Size = New System.Drawing.Size(398, 25)
        Me.tool.TabIndex = 0
        Me.tool.Text = "ToolStrip1"
        '
        'toolZoomIn
        '
        Me.toolZoomIn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolZoomIn.Image = My.Resources.Resources.zoom_in
        Me.toolZoomIn.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolZoomIn.Name = "toolZoomIn"
        Me.toolZoomIn.Size = New System.Drawing.Size(23, 22)
        Me.toolZoomIn.Text = "Zoom In"
        '
        'toolZoomOut
        '
        Me.toolZoomOut.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolZoomOut.Image = My.Resources.Resources.zoom_out
        Me.toolZoomOut.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolZoomOut.Name = "toolZoomOut"
        Me.toolZoomOut.Size = New System.Drawing.Size(23, 22)
        Me.toolZoomOut.Text = "Zoom Out"
        '
        'toolResetView
        '
        Me.toolResetView.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolResetView.Image = My.Resources.Resources.zoom_reset
        Me.toolResetView.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolResetView.Name = "toolResetView"
        Me.toolResetView.Size = New System.Drawing.Size(23, 22)
        Me.toolResetView.Text = "Reset View"
        '
        'toolSep1
        '
        Me.toolSep1.Name = "toolSep1"
        Me.toolSep1.Size = New System.Drawing.Size(6, 25)
        '
        'toolClipboard
        '
        Me.toolClipboard.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolClipboard.Image = My.Resources.Resources.copy
        Me.toolClipboard.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolClipboard.Name = "toolClipboard"
        Me.toolClipboard.Size = New System.Drawing.Size(23, 22)
        Me.toolClipboard.Text = "Copy to Clipboard"
        '
        'toolSep2
        '
        Me.toolSep2.Name = "toolSep2"
        Me.toolSep2.Size = New System.Drawing.Size(6, 25)
        '
        'toolTitle
        '
        Me.toolTitle.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolTitle.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolTitleShow, Me.toolTitleEdit})
        Me.toolTitle.Image = My.Resources.Resources.plot_title
        Me.toolTitle.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolTitle.Name = "toolTitle"
        Me.toolTitle.Size = New System.Drawing.Size(29, 22)
        Me.toolTitle.Text = "Title"
        '
        'toolTitleShow
        '
        Me.toolTitleShow.Name = "toolTitleShow"
        Me.toolTitleShow.Size = New System.Drawing.Size(103, 22)
        Me.toolTitleShow.Text = "Show"
        '
        'toolTitleEdit
        '
        Me.toolTitleEdit.Name = "toolTitleEdit"
        Me.toolTitleEdit.Size = New System.Drawing.Size(103, 22)
        Me.toolTitleEdit.Text = "Edit"
        '
        'plot
        '
        Me.plot.AllowPan = True
        Me.plot.AllowZoom = True
        Me.plot.AntiAlias = True
        Me.plot.Dock = System.Windows.Forms.DockStyle.Fill
        Me.plot.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.plot.legendFont = New System.Drawing.Font("Microsoft Sans Serif", 7.0!)
        Me.plot.Location = New System.Drawing.Point(0, 25)
        Me.plot.Name = "plot"
        Me.plot.PlotBackColor = System.Drawing.Color.White
        Me.plot.ShowLegend = True
        Me.plot.ShowTitle = True
        Me.plot.Size = New System.Drawing.Size(398, 374)
        Me.plot.TabIndex = 1
        Me.plot.Title = "AGGSO Plot"
        Me.plot.titleFont = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        '
        'ctrlAGGSOViewer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.plot)
        Me.Controls.Add(Me.status)
        Me.Controls.Add(Me.tool)
        Me.Name = "ctrlAGGSOViewer"
        Me.Size = New System.Drawing.Size(398, 421)
        Me.status.ResumeLayout(False)
        Me.status.PerformLayout()
        Me.tool.ResumeLayout(False)
        Me.tool.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents plot As ZendaDor.ctrlAntennaPlot
    Friend WithEvents status As System.Windows.Forms.StatusStrip
    Friend WithEvents statusPos As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tool As System.Windows.Forms.ToolStrip
    Friend WithEvents toolZoomIn As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolZoomOut As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolResetView As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolClipboard As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolSep2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolTitle As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents toolTitleShow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolTitleEdit As System.Windows.Forms.ToolStripMenuItem

End Class
