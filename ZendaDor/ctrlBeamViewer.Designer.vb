<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrlBeamViewer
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctrlBeamViewer))
        Me.status = New System.Windows.Forms.StatusStrip()
        Me.statusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.statusLabelLocation = New System.Windows.Forms.ToolStripStatusLabel()
        Me.statusGeographical = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tool = New System.Windows.Forms.ToolStrip()
        Me.toolZoomIn = New System.Windows.Forms.ToolStripButton()
        Me.toolZoomOut = New System.Windows.Forms.ToolStripButton()
        Me.toolResetView = New System.Windows.Forms.ToolStripButton()
        Me.toolSep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolClipboard = New System.Windows.Forms.ToolStripButton()
        Me.toolSep2 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolAA = New System.Windows.Forms.ToolStripButton()
        Me.toolHQ = New System.Windows.Forms.ToolStripButton()
        Me.toolSep4 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolLegend = New System.Windows.Forms.ToolStripButton()
        Me.toolSep3 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolPan = New System.Windows.Forms.ToolStripButton()
        Me.toolMovePosition = New System.Windows.Forms.ToolStripButton()
        Me.toolSep5 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolAddPoint = New System.Windows.Forms.ToolStripButton()
        Me.toolEndEditing = New System.Windows.Forms.ToolStripButton()
        Me.toolRemove = New System.Windows.Forms.ToolStripButton()
        Me.toolView = New System.Windows.Forms.ToolStripComboBox()
        Me.timer = New System.Windows.Forms.Timer(Me.components)
        Me.plot = New ZendaDor.ctrlBeamPlot()
        Me.status.SuspendLayout()
        Me.tool.SuspendLayout()
        Me.SuspendLayout()
        '
        'status
        '
        Me.status.GripMargin = New System.Windows.Forms.Padding(5)
        Me.status.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.statusLabel, Me.statusLabelLocation, Me.statusGeographical})
        Me.status.Location = New System.Drawing.Point(0, 557)
        Me.status.Name = "status"
        Me.status.Size = New System.Drawing.Size(682, 22)
        Me.status.SizingGrip = False
        Me.status.TabIndex = 2
        '
        'statusLabel
        '
        Me.statusLabel.AutoSize = False
        Me.statusLabel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.statusLabel.Name = "statusLabel"
        Me.statusLabel.Size = New System.Drawing.Size(200, 17)
        Me.statusLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'statusLabelLocation
        '
        Me.statusLabelLocation.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.statusLabelLocation.Name = "statusLabelLocation"
        Me.statusLabelLocation.Size = New System.Drawing.Size(267, 17)
        Me.statusLabelLocation.Spring = True
        Me.statusLabelLocation.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'statusGeographical
        '
        Me.statusGeographical.AutoSize = False
        Me.statusGeographical.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.statusGeographical.Name = "statusGeographical"
        Me.statusGeographical.Size = New System.Drawing.Size(200, 17)
        Me.statusGeographical.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tool
        '
        Me.tool.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tool.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolZoomIn, Me.toolZoomOut, Me.toolResetView, Me.toolSep1, Me.toolClipboard, Me.toolSep2, Me.toolAA, Me.toolHQ, Me.toolSep4, Me.toolLegend, Me.toolSep3, Me.toolPan, Me.toolMovePosition, Me.toolSep5, Me.toolAddPoint, Me.toolEndEditing, Me.toolRemove, Me.toolView})
        Me.tool.Location = New System.Drawing.Point(0, 0)
        Me.tool.Name = "tool"
        Me.tool.Size = New System.Drawing.Size(682, 25)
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
        'toolAA
        '
        Me.toolAA.CheckOnClick = True
        Me.toolAA.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.toolAA.Image = CType(resources.GetObject("toolAA.Image"), System.Drawing.Image)
        Me.toolAA.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolAA.Name = "toolAA"
        Me.toolAA.Size = New System.Drawing.Size(27, 22)
        Me.toolAA.Text = "AA"
        Me.toolAA.ToolTipText = "AntiAliasing"
        '
        'toolHQ
        '
        Me.toolHQ.CheckOnClick = True
        Me.toolHQ.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.toolHQ.Image = CType(resources.GetObject("toolHQ.Image"), System.Drawing.Image)
        Me.toolHQ.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolHQ.Name = "toolHQ"
        Me.toolHQ.Size = New System.Drawing.Size(29, 22)
        Me.toolHQ.Text = "HQ"
        Me.toolHQ.ToolTipText = "High Quality"
        '
        'toolSep4
        '
        Me.toolSep4.Name = "toolSep4"
        Me.toolSep4.Size = New System.Drawing.Size(6, 25)
        '
        'toolLegend
        '
        Me.toolLegend.Checked = True
        Me.toolLegend.CheckOnClick = True
        Me.toolLegend.CheckState = System.Windows.Forms.CheckState.Checked
        Me.toolLegend.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolLegend.Image = My.Resources.Resources.legend
        Me.toolLegend.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolLegend.Name = "toolLegend"
        Me.toolLegend.Size = New System.Drawing.Size(23, 22)
        Me.toolLegend.Text = "Show Legend"
        '
        'toolSep3
        '
        Me.toolSep3.Name = "toolSep3"
        Me.toolSep3.Size = New System.Drawing.Size(6, 25)
        '
        'toolPan
        '
        Me.toolPan.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolPan.Image = My.Resources.Resources.pan
        Me.toolPan.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolPan.Name = "toolPan"
        Me.toolPan.Size = New System.Drawing.Size(23, 22)
        Me.toolPan.Text = "Pan"
        '
        'toolMovePosition
        '
        Me.toolMovePosition.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolMovePosition.Image = My.Resources.Resources.moveposition
        Me.toolMovePosition.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolMovePosition.Name = "toolMovePosition"
        Me.toolMovePosition.Size = New System.Drawing.Size(23, 22)
        Me.toolMovePosition.Text = "Move View Position"
        '
        'toolSep5
        '
        Me.toolSep5.Name = "toolSep5"
        Me.toolSep5.Size = New System.Drawing.Size(6, 25)
        '
        'toolAddPoint
        '
        Me.toolAddPoint.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolAddPoint.Enabled = False
        Me.toolAddPoint.Image = My.Resources.Resources.add_point
        Me.toolAddPoint.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolAddPoint.Name = "toolAddPoint"
        Me.toolAddPoint.Size = New System.Drawing.Size(23, 22)
        Me.toolAddPoint.Text = "Add Point"
        '
        'toolEndEditing
        '
        Me.toolEndEditing.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolEndEditing.Enabled = False
        Me.toolEndEditing.Image = My.Resources.Resources.edit_complete
        Me.toolEndEditing.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolEndEditing.Name = "toolEndEditing"
        Me.toolEndEditing.Size = New System.Drawing.Size(23, 22)
        Me.toolEndEditing.Text = "Finish Adding Points"
        '
        'toolRemove
        '
        Me.toolRemove.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolRemove.Enabled = False
        Me.toolRemove.Image = My.Resources.Resources.delete5
        Me.toolRemove.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolRemove.Name = "toolRemove"
        Me.toolRemove.Size = New System.Drawing.Size(23, 22)
        Me.toolRemove.Text = "Remove"
        '
        'toolView
        '
        Me.toolView.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.toolView.Items.AddRange(New Object() {"Satellite View", "Plate Carree", "Mercator", "Lambert"})
        Me.toolView.Name = "toolView"
        Me.toolView.Size = New System.Drawing.Size(121, 25)
        '
        'timer
        '
        '
        'plot
        '
        Me.plot.AllowMoveViewPosition = True
        Me.plot.AllowPan = True
        Me.plot.AllowSelect = True
        Me.plot.AllowZoom = True
        Me.plot.AntiAlias = True
        Me.plot.Dock = System.Windows.Forms.DockStyle.Fill
        Me.plot.HighQuality = True
        Me.plot.LAT_SPACING = CType(0.3490658503988659R, Double)
        Me.plot.legendFont = New System.Drawing.Font("Tahoma", 7.0!)
        Me.plot.Location = New System.Drawing.Point(0, 25)
        Me.plot.LONG_SPACING = CType(0.3490658503988659R, Double)
        Me.plot.Name = "plot"
        Me.plot.PlotBackColor = System.Drawing.Color.White
        Me.plot.ProjectionType = ZendaDor.ctrlBeamPlot.enumProjectionType.typGeneralPerspective
        Me.plot.scaleFont = New System.Drawing.Font("Tahoma", 7.0!)
        Me.plot.SelectedLineSegment = New System.Nullable(Of System.Drawing.RectangleF)()
        Me.plot.SelectedObject = Nothing
        Me.plot.SelectedPoint = New System.Nullable(Of System.Drawing.PointF)()
        Me.plot.SHOW_DATA = True
        Me.plot.SHOW_LAT_LONG = True
        Me.plot.SHOW_LEGEND = True
        Me.plot.SHOW_SCALE = True
        Me.plot.SHOW_WORLD_MAP = True
        Me.plot.Size = New System.Drawing.Size(682, 532)
        Me.plot.TabIndex = 1
        Me.plot.ViewPosition = CType(resources.GetObject("plot.ViewPosition"), System.Drawing.PointF)
        '
        'ctrlBeamViewer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.plot)
        Me.Controls.Add(Me.status)
        Me.Controls.Add(Me.tool)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctrlBeamViewer"
        Me.Size = New System.Drawing.Size(682, 579)
        Me.status.ResumeLayout(False)
        Me.status.PerformLayout()
        Me.tool.ResumeLayout(False)
        Me.tool.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents plot As ctrlBeamPlot
    Friend WithEvents status As System.Windows.Forms.StatusStrip
    Friend WithEvents statusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents statusLabelLocation As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents statusGeographical As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tool As System.Windows.Forms.ToolStrip
    Friend WithEvents toolZoomIn As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolZoomOut As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolResetView As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolClipboard As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolSep2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolAA As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolHQ As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolSep4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolLegend As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolSep3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolAddPoint As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolRemove As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolView As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents toolEndEditing As System.Windows.Forms.ToolStripButton
    Friend WithEvents timer As System.Windows.Forms.Timer
    Friend WithEvents toolPan As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolMovePosition As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolSep5 As System.Windows.Forms.ToolStripSeparator
End Class
