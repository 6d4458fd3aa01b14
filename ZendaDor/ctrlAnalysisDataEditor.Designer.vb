Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrlAnalysisDataEditor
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
        Me.pg = New System.Windows.Forms.PropertyGrid()
        Me.context = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuReset = New System.Windows.Forms.ToolStripMenuItem()
        Me.group.SuspendLayout()
        Me.context.SuspendLayout()
        Me.SuspendLayout()
        '
        'group
        '
        Me.group.BackColor = System.Drawing.SystemColors.Window
        Me.group.Controls.Add(Me.pg)
        Me.group.Dock = System.Windows.Forms.DockStyle.Fill
        Me.group.Location = New System.Drawing.Point(0, 0)
        Me.group.Name = "group"
        Me.group.Size = New System.Drawing.Size(399, 482)
        Me.group.TabIndex = 0
        Me.group.TabStop = False
        Me.group.Text = "<title>"
        '
        'pg
        '
        Me.pg.ContextMenuStrip = Me.context
        Me.pg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pg.Location = New System.Drawing.Point(3, 17)
        Me.pg.Name = "pg"
        Me.pg.PropertySort = System.Windows.Forms.PropertySort.NoSort
        Me.pg.Size = New System.Drawing.Size(393, 462)
        Me.pg.TabIndex = 1
        Me.pg.ToolbarVisible = False
        '
        'context
        '
        Me.context.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuReset})
        Me.context.Name = "contextVictim"
        Me.context.Size = New System.Drawing.Size(153, 48)
        '
        'mnuReset
        '
        Me.mnuReset.Name = "mnuReset"
        Me.mnuReset.Size = New System.Drawing.Size(152, 22)
        Me.mnuReset.Text = "Reset"
        '
        'ctrlAnalysisDataEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.group)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctrlAnalysisDataEditor"
        Me.Size = New System.Drawing.Size(399, 482)
        Me.group.ResumeLayout(False)
        Me.context.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents group As GroupBox
    Friend WithEvents pg As PropertyGrid
    Friend WithEvents context As ContextMenuStrip
    Friend WithEvents mnuReset As ToolStripMenuItem
End Class
