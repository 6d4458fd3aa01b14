<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ctrlAnalysisResults
    Inherits System.Windows.Forms.UserControl

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then components.Dispose()
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.tab = New System.Windows.Forms.TabControl()
        Me.tabNetwork = New System.Windows.Forms.TabPage()
        Me.tabGroup = New System.Windows.Forms.TabPage()
        Me.lvNetwork = New System.Windows.Forms.ListView()
        Me.lvGroup = New System.Windows.Forms.ListView()
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.tab.SuspendLayout()
        Me.tabNetwork.SuspendLayout()
        Me.tabGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'tab
        '
        Me.tab.Controls.Add(Me.tabNetwork)
        Me.tab.Controls.Add(Me.tabGroup)
        Me.tab.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tab.Name = "tab"
        Me.tab.SelectedIndex = 0
        '
        'tabNetwork
        '
        Me.tabNetwork.Controls.Add(Me.lvNetwork)
        Me.tabNetwork.Name = "tabNetwork"
        Me.tabNetwork.Text = "By Network"
        Me.tabNetwork.UseVisualStyleBackColor = True
        '
        'tabGroup
        '
        Me.tabGroup.Controls.Add(Me.lvGroup)
        Me.tabGroup.Name = "tabGroup"
        Me.tabGroup.Text = "Group Level"
        Me.tabGroup.UseVisualStyleBackColor = True
        '
        'lvNetwork
        '
        Me.lvNetwork.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvNetwork.FullRowSelect = True
        Me.lvNetwork.HideSelection = False
        Me.lvNetwork.Name = "lvNetwork"
        Me.lvNetwork.View = System.Windows.Forms.View.Details
        '
        'lvGroup
        '
        Me.lvGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvGroup.FullRowSelect = True
        Me.lvGroup.HideSelection = False
        Me.lvGroup.Name = "lvGroup"
        Me.lvGroup.View = System.Windows.Forms.View.Details
        '
        'lblMessage
        '
        Me.lblMessage.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Padding = New System.Windows.Forms.Padding(3)
        Me.lblMessage.Height = 22
        '
        'ctrlAnalysisResults
        '
        Me.Controls.Add(Me.tab)
        Me.Controls.Add(Me.lblMessage)
        Me.Name = "ctrlAnalysisResults"
        Me.Size = New System.Drawing.Size(500, 300)
        Me.tab.ResumeLayout(False)
        Me.tabNetwork.ResumeLayout(False)
        Me.tabGroup.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents tab As System.Windows.Forms.TabControl
    Friend WithEvents tabNetwork As System.Windows.Forms.TabPage
    Friend WithEvents tabGroup As System.Windows.Forms.TabPage
    Friend WithEvents lvNetwork As System.Windows.Forms.ListView
    Friend WithEvents lvGroup As System.Windows.Forms.ListView
    Friend WithEvents lblMessage As System.Windows.Forms.Label
End Class
