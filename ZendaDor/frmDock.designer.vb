<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmDock
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.context = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuClose = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCloseOther = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuReOpen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSep2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuRename = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSep3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuNewHorizontal = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuNewVertical = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSep4 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuSave = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuLoad = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSep5 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuClone = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSep6 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuSaveLayout = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSep7 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuProperties = New System.Windows.Forms.ToolStripMenuItem()
        Me.context.SuspendLayout()
        Me.SuspendLayout()
        '
        'context
        '
        Me.context.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuClose, Me.mnuCloseOther, Me.mnuSep1, Me.mnuReOpen, Me.mnuSep2, Me.mnuRename, Me.mnuSep3, Me.mnuNewHorizontal, Me.mnuNewVertical, Me.mnuSep4, Me.mnuSave, Me.mnuLoad, Me.mnuSep5, Me.mnuClone, Me.mnuSep6, Me.mnuSaveLayout, Me.mnuSep7, Me.mnuProperties})
        Me.context.Name = "context"
        Me.context.Size = New System.Drawing.Size(215, 310)
        '
        'mnuClose
        '
        Me.mnuClose.Image = My.Resources.delete5
        Me.mnuClose.Name = "mnuClose"
        Me.mnuClose.Size = New System.Drawing.Size(214, 22)
        Me.mnuClose.Text = "Close"
        '
        'mnuCloseOther
        '
        Me.mnuCloseOther.Name = "mnuCloseOther"
        Me.mnuCloseOther.Size = New System.Drawing.Size(214, 22)
        Me.mnuCloseOther.Text = "Close Other Tabs"
        '
        'mnuSep1
        '
        Me.mnuSep1.Name = "mnuSep1"
        Me.mnuSep1.Size = New System.Drawing.Size(211, 6)
        '
        'mnuReOpen
        '
        Me.mnuReOpen.Name = "mnuReOpen"
        Me.mnuReOpen.Size = New System.Drawing.Size(214, 22)
        Me.mnuReOpen.Text = "Reopen Closed Tab"
        '
        'mnuSep2
        '
        Me.mnuSep2.Name = "mnuSep2"
        Me.mnuSep2.Size = New System.Drawing.Size(211, 6)
        '
        'mnuRename
        '
        Me.mnuRename.Image = My.Resources.rename
        Me.mnuRename.Name = "mnuRename"
        Me.mnuRename.Size = New System.Drawing.Size(214, 22)
        Me.mnuRename.Text = "Rename"
        '
        'mnuSep3
        '
        Me.mnuSep3.Name = "mnuSep3"
        Me.mnuSep3.Size = New System.Drawing.Size(211, 6)
        '
        'mnuNewHorizontal
        '
        Me.mnuNewHorizontal.Name = "mnuNewHorizontal"
        Me.mnuNewHorizontal.Size = New System.Drawing.Size(214, 22)
        Me.mnuNewHorizontal.Text = "New Horizontal Tab Group"
        '
        'mnuNewVertical
        '
        Me.mnuNewVertical.Name = "mnuNewVertical"
        Me.mnuNewVertical.Size = New System.Drawing.Size(214, 22)
        Me.mnuNewVertical.Text = "New Vertical Tab Group"
        '
        'mnuSep4
        '
        Me.mnuSep4.Name = "mnuSep4"
        Me.mnuSep4.Size = New System.Drawing.Size(211, 6)
        '
        'mnuSave
        '
        Me.mnuSave.Image = My.Resources.tab_save
        Me.mnuSave.Name = "mnuSave"
        Me.mnuSave.Size = New System.Drawing.Size(214, 22)
        Me.mnuSave.Text = "Save"
        '
        'mnuLoad
        '
        Me.mnuLoad.Image = My.Resources.tab_open
        Me.mnuLoad.Name = "mnuLoad"
        Me.mnuLoad.Size = New System.Drawing.Size(214, 22)
        Me.mnuLoad.Text = "Load"
        '
        'mnuSep5
        '
        Me.mnuSep5.Name = "mnuSep5"
        Me.mnuSep5.Size = New System.Drawing.Size(211, 6)
        '
        'mnuClone
        '
        Me.mnuClone.Image = My.Resources.copy
        Me.mnuClone.Name = "mnuClone"
        Me.mnuClone.Size = New System.Drawing.Size(214, 22)
        Me.mnuClone.Text = "Clone"
        '
        'mnuSep6
        '
        Me.mnuSep6.Name = "mnuSep6"
        Me.mnuSep6.Size = New System.Drawing.Size(211, 6)
        '
        'mnuSaveLayout
        '
        Me.mnuSaveLayout.Image = My.Resources.tab_savelayout
        Me.mnuSaveLayout.Name = "mnuSaveLayout"
        Me.mnuSaveLayout.Size = New System.Drawing.Size(214, 22)
        Me.mnuSaveLayout.Text = "Save Layout"
        '
        'mnuSep7
        '
        Me.mnuSep7.Name = "mnuSep7"
        Me.mnuSep7.Size = New System.Drawing.Size(211, 6)
        '
        'mnuProperties
        '
        Me.mnuProperties.Name = "mnuProperties"
        Me.mnuProperties.Size = New System.Drawing.Size(214, 22)
        Me.mnuProperties.Text = "Properties"
        '
        'frmDock
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(284, 282)
        Me.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "frmDock"
        Me.TabPageContextMenuStrip = Me.context
        Me.Text = "frmTab"
        Me.context.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents context As ContextMenuStrip
    Friend WithEvents mnuSave As ToolStripMenuItem
    Friend WithEvents mnuClose As ToolStripMenuItem
    Friend WithEvents mnuCloseOther As ToolStripMenuItem
    Friend WithEvents mnuNewHorizontal As ToolStripMenuItem
    Friend WithEvents mnuNewVertical As ToolStripMenuItem
    Friend WithEvents mnuSep4 As ToolStripSeparator
    Friend WithEvents mnuSaveLayout As ToolStripMenuItem
    Friend WithEvents mnuRename As ToolStripMenuItem
    Friend WithEvents mnuSep3 As ToolStripSeparator
    Friend WithEvents mnuLoad As ToolStripMenuItem
    Friend WithEvents mnuSep5 As ToolStripSeparator
    Friend WithEvents mnuSep1 As ToolStripSeparator
    Friend WithEvents mnuClone As ToolStripMenuItem
    Friend WithEvents mnuSep6 As ToolStripSeparator
    Friend WithEvents mnuSep2 As ToolStripSeparator
    Friend WithEvents mnuReOpen As ToolStripMenuItem
    Friend WithEvents mnuSep7 As ToolStripSeparator
    Friend WithEvents mnuProperties As ToolStripMenuItem
End Class
