<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrlAnalysisDataFields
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
        Me.tree = New ctrlTreeViewExtended()
        Me.il = New System.Windows.Forms.ImageList(Me.components)
        Me.SuspendLayout()
        '
        'tree
        '
        Me.tree.ClosedFolderImage = "CFOLDER"
        Me.tree.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tree.DragAcrossTreeview = False
        Me.tree.Location = New System.Drawing.Point(0, 0)
        Me.tree.Name = "tree"
        Me.tree.OpenFolderImage = "OFOLDER"
        Me.tree.ShowTransparentCursorImage = True
        Me.tree.Size = New System.Drawing.Size(485, 460)
        Me.tree.TabIndex = 0
        '
        'il
        '
        Me.il.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.il.ImageSize = New System.Drawing.Size(16, 16)
        Me.il.TransparentColor = System.Drawing.Color.Transparent
        '
        'cDataFields
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.tree)
        Me.Name = "cDataFields"
        Me.Size = New System.Drawing.Size(485, 460)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tree As ctrlTreeViewExtended
    Friend WithEvents il As System.Windows.Forms.ImageList

End Class
