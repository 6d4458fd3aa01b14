<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrlMessageList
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctrlMessageList))
        Me.group = New System.Windows.Forms.GroupBox()
        Me.lv = New ZendaDor.ctrlListViewExtended()
        Me.colCategory = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colDescription = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colItem = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.tool = New System.Windows.Forms.ToolStrip()
        Me.toolErrors = New System.Windows.Forms.ToolStripButton()
        Me.toolSep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolWarnings = New System.Windows.Forms.ToolStripButton()
        Me.toolSep2 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolMessages = New System.Windows.Forms.ToolStripButton()
        Me.toolSep3 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolClear = New System.Windows.Forms.ToolStripButton()
        Me.toolSep4 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolExport = New System.Windows.Forms.ToolStripSplitButton()
        Me.toolExportText = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolExportCSV = New System.Windows.Forms.ToolStripMenuItem()
        Me.il = New System.Windows.Forms.ImageList(Me.components)
        Me.group.SuspendLayout()
        Me.tool.SuspendLayout()
        Me.SuspendLayout()
        '
        'group
        '
        Me.group.Controls.Add(Me.lv)
        Me.group.Controls.Add(Me.tool)
        Me.group.Dock = System.Windows.Forms.DockStyle.Fill
        Me.group.Location = New System.Drawing.Point(0, 0)
        Me.group.Name = "group"
        Me.group.Size = New System.Drawing.Size(1024, 424)
        Me.group.TabIndex = 0
        Me.group.TabStop = False
        Me.group.Text = "Message List"
        '
        'lv
        '
        Me.lv.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.lv.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colCategory, Me.colDescription, Me.colItem})
        Me.lv.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lv.FullRowSelect = True
        Me.lv.GridLines = True
        Me.lv.Location = New System.Drawing.Point(3, 42)
        Me.lv.MultiSelect = False
        Me.lv.Name = "lv"
        Me.lv.Size = New System.Drawing.Size(1018, 379)
        Me.lv.TabIndex = 2
        Me.lv.UseCompatibleStateImageBehavior = False
        Me.lv.View = System.Windows.Forms.View.Details
        '
        'colCategory
        '
        Me.colCategory.Text = ""
        Me.colCategory.Width = 20
        '
        'colDescription
        '
        Me.colDescription.Text = "Description"
        Me.colDescription.Width = 500
        '
        'colItem
        '
        Me.colItem.Text = "Item"
        Me.colItem.Width = 400
        '
        'tool
        '
        Me.tool.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tool.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolErrors, Me.toolSep1, Me.toolWarnings, Me.toolSep2, Me.toolMessages, Me.toolSep3, Me.toolClear, Me.toolSep4, Me.toolExport})
        Me.tool.Location = New System.Drawing.Point(3, 17)
        Me.tool.Name = "tool"
        Me.tool.Size = New System.Drawing.Size(1018, 25)
        Me.tool.TabIndex = 1
        Me.tool.Text = "ToolStrip1"
        '
        'toolErrors
        '
        Me.toolErrors.Checked = True
        Me.toolErrors.CheckOnClick = True
        Me.toolErrors.CheckState = System.Windows.Forms.CheckState.Checked
        Me.toolErrors.Image = CType(resources.GetObject("toolErrors.Image"), System.Drawing.Image)
        Me.toolErrors.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolErrors.Name = "toolErrors"
        Me.toolErrors.Size = New System.Drawing.Size(57, 22)
        Me.toolErrors.Text = "Errors"
        '
        'toolSep1
        '
        Me.toolSep1.Name = "toolSep1"
        Me.toolSep1.Size = New System.Drawing.Size(6, 25)
        '
        'toolWarnings
        '
        Me.toolWarnings.Checked = True
        Me.toolWarnings.CheckOnClick = True
        Me.toolWarnings.CheckState = System.Windows.Forms.CheckState.Checked
        Me.toolWarnings.Image = CType(resources.GetObject("toolWarnings.Image"), System.Drawing.Image)
        Me.toolWarnings.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolWarnings.Name = "toolWarnings"
        Me.toolWarnings.Size = New System.Drawing.Size(77, 22)
        Me.toolWarnings.Text = "Warnings"
        '
        'toolSep2
        '
        Me.toolSep2.Name = "toolSep2"
        Me.toolSep2.Size = New System.Drawing.Size(6, 25)
        '
        'toolMessages
        '
        Me.toolMessages.CheckOnClick = True
        Me.toolMessages.Image = CType(resources.GetObject("toolMessages.Image"), System.Drawing.Image)
        Me.toolMessages.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolMessages.Name = "toolMessages"
        Me.toolMessages.Size = New System.Drawing.Size(78, 22)
        Me.toolMessages.Text = "Messages"
        '
        'toolSep3
        '
        Me.toolSep3.Name = "toolSep3"
        Me.toolSep3.Size = New System.Drawing.Size(6, 25)
        '
        'toolClear
        '
        Me.toolClear.CheckOnClick = True
        Me.toolClear.Enabled = False
        Me.toolClear.Image = My.Resources.Resources.clear
        Me.toolClear.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolClear.Name = "toolClear"
        Me.toolClear.Size = New System.Drawing.Size(54, 22)
        Me.toolClear.Text = "Clear"
        '
        'toolSep4
        '
        Me.toolSep4.Name = "toolSep4"
        Me.toolSep4.Size = New System.Drawing.Size(6, 25)
        '
        'toolExport
        '
        Me.toolExport.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolExportText, Me.toolExportCSV})
        Me.toolExport.Image = My.Resources.Resources.output_export
        Me.toolExport.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolExport.Name = "toolExport"
        Me.toolExport.Size = New System.Drawing.Size(72, 22)
        Me.toolExport.Text = "Export"
        '
        'toolExportText
        '
        Me.toolExportText.Name = "toolExportText"
        Me.toolExportText.Size = New System.Drawing.Size(134, 22)
        Me.toolExportText.Text = "To Text File"
        '
        'toolExportCSV
        '
        Me.toolExportCSV.Name = "toolExportCSV"
        Me.toolExportCSV.Size = New System.Drawing.Size(134, 22)
        Me.toolExportCSV.Text = "To CSV File"
        '
        'il
        '
        Me.il.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.il.ImageSize = New System.Drawing.Size(16, 16)
        Me.il.TransparentColor = System.Drawing.Color.Transparent
        '
        'ctrlMessageList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.group)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctrlMessageList"
        Me.Size = New System.Drawing.Size(1024, 424)
        Me.group.ResumeLayout(False)
        Me.group.PerformLayout()
        Me.tool.ResumeLayout(False)
        Me.tool.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents group As System.Windows.Forms.GroupBox
    Friend WithEvents tool As System.Windows.Forms.ToolStrip
    Friend WithEvents toolErrors As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolWarnings As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolMessages As System.Windows.Forms.ToolStripButton
    Friend WithEvents lv As ZendaDor.ctrlListViewExtended
    Friend WithEvents colCategory As System.Windows.Forms.ColumnHeader
    Friend WithEvents colDescription As System.Windows.Forms.ColumnHeader
    Friend WithEvents colItem As System.Windows.Forms.ColumnHeader
    Friend WithEvents toolSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolSep2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolSep3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolClear As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolSep4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolExport As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents toolExportText As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolExportCSV As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents il As System.Windows.Forms.ImageList
End Class
