<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrlCoordinationRequirements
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
        Me.splitCompatibility = New System.Windows.Forms.SplitContainer()
        Me.tableLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.btnCompatibilityRefresh = New System.Windows.Forms.Button()
        Me.lblCompatibility = New System.Windows.Forms.Label()
        Me.group = New System.Windows.Forms.GroupBox()
        Me.tabData = New System.Windows.Forms.TabControl()
        CType(Me.splitCompatibility, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitCompatibility.Panel1.SuspendLayout()
        Me.splitCompatibility.Panel2.SuspendLayout()
        Me.splitCompatibility.SuspendLayout()
        Me.tableLayout.SuspendLayout()
        Me.group.SuspendLayout()
        Me.SuspendLayout()
        '
        'splitCompatibility
        '
        Me.splitCompatibility.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitCompatibility.Location = New System.Drawing.Point(0, 0)
        Me.splitCompatibility.Name = "splitCompatibility"
        Me.splitCompatibility.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splitCompatibility.Panel1
        '
        Me.splitCompatibility.Panel1.Controls.Add(Me.tableLayout)
        Me.splitCompatibility.Panel1Collapsed = True
        '
        'splitCompatibility.Panel2
        '
        Me.splitCompatibility.Panel2.Controls.Add(Me.group)
        Me.splitCompatibility.Size = New System.Drawing.Size(666, 532)
        Me.splitCompatibility.SplitterDistance = 244
        Me.splitCompatibility.TabIndex = 1
        '
        'tableLayout
        '
        Me.tableLayout.ColumnCount = 1
        Me.tableLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tableLayout.Controls.Add(Me.btnCompatibilityRefresh, 0, 1)
        Me.tableLayout.Controls.Add(Me.lblCompatibility, 0, 0)
        Me.tableLayout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tableLayout.Location = New System.Drawing.Point(0, 0)
        Me.tableLayout.Name = "tableLayout"
        Me.tableLayout.RowCount = 2
        Me.tableLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tableLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tableLayout.Size = New System.Drawing.Size(150, 244)
        Me.tableLayout.TabIndex = 2
        '
        'btnCompatibilityRefresh
        '
        Me.btnCompatibilityRefresh.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnCompatibilityRefresh.Location = New System.Drawing.Point(35, 125)
        Me.btnCompatibilityRefresh.Name = "btnCompatibilityRefresh"
        Me.btnCompatibilityRefresh.Size = New System.Drawing.Size(79, 23)
        Me.btnCompatibilityRefresh.TabIndex = 2
        Me.btnCompatibilityRefresh.Text = "Refresh"
        Me.btnCompatibilityRefresh.UseVisualStyleBackColor = True
        '
        'lblCompatibility
        '
        Me.lblCompatibility.AutoSize = True
        Me.lblCompatibility.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblCompatibility.Location = New System.Drawing.Point(3, 0)
        Me.lblCompatibility.Name = "lblCompatibility"
        Me.lblCompatibility.Size = New System.Drawing.Size(144, 122)
        Me.lblCompatibility.TabIndex = 0
        Me.lblCompatibility.Text = "<compatibility message>"
        Me.lblCompatibility.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'group
        '
        Me.group.Controls.Add(Me.tabData)
        Me.group.Dock = System.Windows.Forms.DockStyle.Fill
        Me.group.Location = New System.Drawing.Point(0, 0)
        Me.group.Name = "group"
        Me.group.Size = New System.Drawing.Size(666, 532)
        Me.group.TabIndex = 0
        Me.group.TabStop = False
        Me.group.Text = "<net name>"
        '
        'tabData
        '
        Me.tabData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabData.DrawMode = System.Windows.Forms.TabDrawMode.OwnerDrawFixed
        Me.tabData.Location = New System.Drawing.Point(3, 17)
        Me.tabData.Name = "tabData"
        Me.tabData.SelectedIndex = 0
        Me.tabData.Size = New System.Drawing.Size(660, 512)
        Me.tabData.TabIndex = 1
        Me.tabData.Tag = ""
        '
        'ctrlCoordinationRequirements
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.splitCompatibility)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctrlCoordinationRequirements"
        Me.Size = New System.Drawing.Size(666, 532)
        Me.splitCompatibility.Panel1.ResumeLayout(False)
        Me.splitCompatibility.Panel2.ResumeLayout(False)
        CType(Me.splitCompatibility, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitCompatibility.ResumeLayout(False)
        Me.tableLayout.ResumeLayout(False)
        Me.tableLayout.PerformLayout()
        Me.group.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents splitCompatibility As System.Windows.Forms.SplitContainer
    Friend WithEvents tableLayout As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblCompatibility As System.Windows.Forms.Label
    Friend WithEvents group As System.Windows.Forms.GroupBox
    Friend WithEvents tabData As System.Windows.Forms.TabControl
    Friend WithEvents btnCompatibilityRefresh As System.Windows.Forms.Button
End Class
