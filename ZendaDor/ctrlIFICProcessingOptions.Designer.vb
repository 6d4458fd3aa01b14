<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrlIFICProcessingOptions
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
        Dim TreeNode1 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Ignore Cases from your Administration")
        Dim TreeNode2 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("ITU Review of Publication")
        Dim TreeNode3 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Ignore cases where incumbent assignment is 4.4 and new assignment is not")
        Dim TreeNode4 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Ignore cases where new assignment is 4.4 and incumbent assignment is not")
        Dim TreeNode5 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Analyse RR No. 9.1/IA (not subject to coordination) under RR No. 9.3", New System.Windows.Forms.TreeNode() {TreeNode3, TreeNode4})
        Dim TreeNode6 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Analyse RR No. 9.1/IB (subject to coordination) under RR No. 9.5B")
        Dim TreeNode7 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("API/A", New System.Windows.Forms.TreeNode() {TreeNode2, TreeNode5, TreeNode6})
        Dim TreeNode8 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("ITU identified list of commenting administrations under RR No. 9.3")
        Dim TreeNode9 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Analyse RR No. 9.1/IA (not subject to coordination) under RR No. 9.3")
        Dim TreeNode10 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("API/B", New System.Windows.Forms.TreeNode() {TreeNode8, TreeNode9})
        Dim TreeNode11 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("ITU identified coordination cases")
        Dim TreeNode12 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Analyse under RR No. 9.41")
        Dim TreeNode13 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Analyse under Appendix 5", New System.Windows.Forms.TreeNode() {TreeNode12})
        Dim TreeNode14 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Analyse under Appendix 30/Appendix 30A Annex 4")
        Dim TreeNode15 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Check for inclusion of territory in service area under RR No. 23.13B")
        Dim TreeNode16 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Analyse 9.52.1 (not subject to coordination)")
        Dim TreeNode17 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("CR/C", New System.Windows.Forms.TreeNode() {TreeNode11, TreeNode13, TreeNode14, TreeNode15, TreeNode16})
        Dim TreeNode18 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("ITU identified list of commenting administrations under RR No. 9.11 - 9.14, 9.21 and RS33#2.1")
        Dim TreeNode19 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Analyse under Appendix 5")
        Dim TreeNode20 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("CR/D", New System.Windows.Forms.TreeNode() {TreeNode18, TreeNode19})
        Dim TreeNode21 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("ITU identified list of commenting adminisatrions under RR No. 9.41")
        Dim TreeNode22 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Analyse under RR No. 9.41")
        Dim TreeNode23 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("CR/E", New System.Windows.Forms.TreeNode() {TreeNode21, TreeNode22})
        Dim TreeNode24 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("ITU identified coordination cases")
        Dim TreeNode25 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Analyse under Appendix 5")
        Dim TreeNode26 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Check for inclusion of territory in service area under RR No. 23.13B")
        Dim TreeNode27 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("CR/F", New System.Windows.Forms.TreeNode() {TreeNode24, TreeNode25, TreeNode26})
        Dim TreeNode28 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("ITU identified coordination cases")
        Dim TreeNode29 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Analyse under RR No. 9.41")
        Dim TreeNode30 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Analyse under Appendix 5", New System.Windows.Forms.TreeNode() {TreeNode29})
        Dim TreeNode31 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Analyse under Appendix 30/Appendix 30A Annex 4")
        Dim TreeNode32 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("AP30-30A/F/C", New System.Windows.Forms.TreeNode() {TreeNode28, TreeNode30, TreeNode31})
        Dim TreeNode33 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("ITU identified list of commenting administrations")
        Dim TreeNode34 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("AP30-30A/F/D", New System.Windows.Forms.TreeNode() {TreeNode33})
        Dim TreeNode35 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("ITU identified coordination cases")
        Dim TreeNode36 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Analyse under Appendix 30 Annex 1")
        Dim TreeNode37 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Check for inclusion of territory in service area under RR No. 23.13B")
        Dim TreeNode38 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("AP30/E", New System.Windows.Forms.TreeNode() {TreeNode35, TreeNode36, TreeNode37})
        Dim TreeNode39 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("ITU identified coordination cases")
        Dim TreeNode40 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Analyse under Appendix 30A Annex 1")
        Dim TreeNode41 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("AP30A/E", New System.Windows.Forms.TreeNode() {TreeNode39, TreeNode40})
        Dim TreeNode42 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("ITU identified list of commenting administrations")
        Dim TreeNode43 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Analyse under Appendix 30 / Appendix 30A Annex 1")
        Dim TreeNode44 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("AP30-30A/E", New System.Windows.Forms.TreeNode() {TreeNode42, TreeNode43})
        Dim TreeNode45 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("ITU identified coordination cases")
        Dim TreeNode46 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Analyse under Appendix 30B Annex 4")
        Dim TreeNode47 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Analyse under Appendix 30B No. 6.6")
        Dim TreeNode48 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("AP30B/A6A", New System.Windows.Forms.TreeNode() {TreeNode45, TreeNode46, TreeNode47})
        Dim TreeNode49 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Claims of completed coordination")
        Dim TreeNode50 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Analyse 11.28.1 (not subject to coordination)")
        Dim TreeNode51 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Part I-S", New System.Windows.Forms.TreeNode() {TreeNode49, TreeNode50})
        Dim TreeNode52 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Claims of completed coordination")
        Dim TreeNode53 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Part II-S", New System.Windows.Forms.TreeNode() {TreeNode52})
        Dim TreeNode54 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Claims of completed coordination")
        Dim TreeNode55 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Part III-S", New System.Windows.Forms.TreeNode() {TreeNode54})
        Me.tool = New System.Windows.Forms.ToolStrip
        Me.toolExpand = New System.Windows.Forms.ToolStripButton
        Me.toolCollapse = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.toolCheckAll = New System.Windows.Forms.ToolStripButton
        Me.tree = New ZendaDor.ctrlTreeViewExtended
        Me.tool.SuspendLayout()
        Me.SuspendLayout()
        '
        'tool
        '
        Me.tool.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tool.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.tool.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolExpand, Me.toolCollapse, Me.ToolStripSeparator1, Me.toolCheckAll})
        Me.tool.Location = New System.Drawing.Point(0, 0)
        Me.tool.Name = "tool"
        Me.tool.Size = New System.Drawing.Size(400, 31)
        Me.tool.TabIndex = 0
        Me.tool.Text = "ToolStrip1"
        '
        'toolExpand
        '
        Me.toolExpand.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolExpand.Image = My.Resources.Resources.select_all
        Me.toolExpand.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolExpand.Name = "toolExpand"
        Me.toolExpand.Size = New System.Drawing.Size(28, 28)
        Me.toolExpand.Text = "Expand All"
        '
        'toolCollapse
        '
        Me.toolCollapse.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolCollapse.Image = My.Resources.Resources.select_none
        Me.toolCollapse.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolCollapse.Name = "toolCollapse"
        Me.toolCollapse.Size = New System.Drawing.Size(28, 28)
        Me.toolCollapse.Text = "Collapse All"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 31)
        '
        'toolCheckAll
        '
        Me.toolCheckAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolCheckAll.Image = My.Resources.Resources.tick_black
        Me.toolCheckAll.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolCheckAll.Name = "toolCheckAll"
        Me.toolCheckAll.Size = New System.Drawing.Size(28, 28)
        Me.toolCheckAll.Text = "Check All"
        '
        'tree
        '
        Me.tree.CheckBoxes = True
        Me.tree.ClosedFolderImage = "CFOLDER"
        Me.tree.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tree.DragAcrossTreeview = False
        Me.tree.HideSelection = False
        Me.tree.Location = New System.Drawing.Point(0, 31)
        Me.tree.Name = "tree"
        TreeNode1.Name = "Node1"
        TreeNode1.Tag = "ignoreadm"
        TreeNode1.Text = "Ignore Cases from your Administration"
        TreeNode2.Name = "Node1"
        TreeNode2.Tag = "itu"
        TreeNode2.Text = "ITU Review of Publication"
        TreeNode3.Name = "Node0"
        TreeNode3.Tag = "44v"
        TreeNode3.Text = "Ignore cases where incumbent assignment is 4.4 and new assignment is not"
        TreeNode4.Name = "Node1"
        TreeNode4.Tag = "44i"
        TreeNode4.Text = "Ignore cases where new assignment is 4.4 and incumbent assignment is not"
        TreeNode5.Name = "Node2"
        TreeNode5.Tag = "nstc"
        TreeNode5.Text = "Analyse RR No. 9.1/IA (not subject to coordination) under RR No. 9.3"
        TreeNode6.Name = "Node3"
        TreeNode6.Tag = "stc"
        TreeNode6.Text = "Analyse RR No. 9.1/IB (subject to coordination) under RR No. 9.5B"
        TreeNode7.Name = "Node0"
        TreeNode7.Tag = "apia"
        TreeNode7.Text = "API/A"
        TreeNode8.Name = "Node5"
        TreeNode8.Tag = "itu"
        TreeNode8.Text = "ITU identified list of commenting administrations under RR No. 9.3"
        TreeNode9.Name = "Node6"
        TreeNode9.Tag = "nstc"
        TreeNode9.Text = "Analyse RR No. 9.1/IA (not subject to coordination) under RR No. 9.3"
        TreeNode10.Name = "Node4"
        TreeNode10.Tag = "apib"
        TreeNode10.Text = "API/B"
        TreeNode11.Name = "Node8"
        TreeNode11.Tag = "itu"
        TreeNode11.Text = "ITU identified coordination cases"
        TreeNode12.Name = "Node11"
        TreeNode12.Tag = "941"
        TreeNode12.Text = "Analyse under RR No. 9.41"
        TreeNode13.Name = "Node9"
        TreeNode13.Tag = "ap5"
        TreeNode13.Text = "Analyse under Appendix 5"
        TreeNode14.Name = "Node10"
        TreeNode14.Tag = "ap3030aa4"
        TreeNode14.Text = "Analyse under Appendix 30/Appendix 30A Annex 4"
        TreeNode15.Name = "Node13"
        TreeNode15.Tag = "sa2313b"
        TreeNode15.Text = "Check for inclusion of territory in service area under RR No. 23.13B"
        TreeNode16.Name = "Node1"
        TreeNode16.Tag = "952_1"
        TreeNode16.Text = "Analyse 9.52.1 (not subject to coordination)"
        TreeNode17.Name = "Node7"
        TreeNode17.Tag = "crc"
        TreeNode17.Text = "CR/C"
        TreeNode18.Name = "Node14"
        TreeNode18.Tag = "itu"
        TreeNode18.Text = "ITU identified list of commenting administrations under RR No. 9.11 - 9.14, 9.2" & _
            "1 and RS33#2.1"
        TreeNode19.Name = "Node15"
        TreeNode19.Tag = "ap5"
        TreeNode19.Text = "Analyse under Appendix 5"
        TreeNode20.Name = "Node12"
        TreeNode20.Tag = "crd"
        TreeNode20.Text = "CR/D"
        TreeNode21.Name = "Node17"
        TreeNode21.Tag = "itu"
        TreeNode21.Text = "ITU identified list of commenting adminisatrions under RR No. 9.41"
        TreeNode22.Name = "Node18"
        TreeNode22.Tag = "941"
        TreeNode22.Text = "Analyse under RR No. 9.41"
        TreeNode23.Name = "Node16"
        TreeNode23.Tag = "cre"
        TreeNode23.Text = "CR/E"
        TreeNode24.Name = "Node20"
        TreeNode24.Tag = "itu"
        TreeNode24.Text = "ITU identified coordination cases"
        TreeNode25.Name = "Node21"
        TreeNode25.Tag = "ap5"
        TreeNode25.Text = "Analyse under Appendix 5"
        TreeNode26.Name = "Node23"
        TreeNode26.Tag = "sa2313b"
        TreeNode26.Text = "Check for inclusion of territory in service area under RR No. 23.13B"
        TreeNode27.Name = "Node19"
        TreeNode27.Tag = "crf"
        TreeNode27.Text = "CR/F"
        TreeNode28.Name = "Node49"
        TreeNode28.Tag = "itu"
        TreeNode28.Text = "ITU identified coordination cases"
        TreeNode29.Name = "Node53"
        TreeNode29.Tag = "941"
        TreeNode29.Text = "Analyse under RR No. 9.41"
        TreeNode30.Name = "Node50"
        TreeNode30.Tag = "ap5"
        TreeNode30.Text = "Analyse under Appendix 5"
        TreeNode31.Name = "Node51"
        TreeNode31.Tag = "ap3030aa4"
        TreeNode31.Text = "Analyse under Appendix 30/Appendix 30A Annex 4"
        TreeNode32.Name = "Node48"
        TreeNode32.Tag = "ap3030afc"
        TreeNode32.Text = "AP30-30A/F/C"
        TreeNode33.Name = "Node25"
        TreeNode33.Tag = "itu"
        TreeNode33.Text = "ITU identified list of commenting administrations"
        TreeNode34.Name = "Node24"
        TreeNode34.Tag = "ap3030afd"
        TreeNode34.Text = "AP30-30A/F/D"
        TreeNode35.Name = "Node30"
        TreeNode35.Tag = "itu"
        TreeNode35.Text = "ITU identified coordination cases"
        TreeNode36.Name = "Node31"
        TreeNode36.Tag = "ap30a1"
        TreeNode36.Text = "Analyse under Appendix 30 Annex 1"
        TreeNode37.Name = "Node0"
        TreeNode37.Tag = "sa2313b"
        TreeNode37.Text = "Check for inclusion of territory in service area under RR No. 23.13B"
        TreeNode38.Name = "Node29"
        TreeNode38.Tag = "ap30e"
        TreeNode38.Text = "AP30/E"
        TreeNode39.Name = "Node34"
        TreeNode39.Tag = "itu"
        TreeNode39.Text = "ITU identified coordination cases"
        TreeNode40.Name = "Node35"
        TreeNode40.Tag = "ap30aa1"
        TreeNode40.Text = "Analyse under Appendix 30A Annex 1"
        TreeNode41.Name = "Node33"
        TreeNode41.Tag = "ap30ae"
        TreeNode41.Text = "AP30A/E"
        TreeNode42.Name = "Node27"
        TreeNode42.Tag = "itu"
        TreeNode42.Text = "ITU identified list of commenting administrations"
        TreeNode43.Name = "Node28"
        TreeNode43.Tag = "ap3030aa1"
        TreeNode43.Text = "Analyse under Appendix 30 / Appendix 30A Annex 1"
        TreeNode44.Name = "Node26"
        TreeNode44.Tag = "ap3030ae"
        TreeNode44.Text = "AP30-30A/E"
        TreeNode45.Name = "Node38"
        TreeNode45.Tag = "itu"
        TreeNode45.Text = "ITU identified coordination cases"
        TreeNode46.Name = "Node39"
        TreeNode46.Tag = "ap30ba4"
        TreeNode46.Text = "Analyse under Appendix 30B Annex 4"
        TreeNode47.Name = "Node40"
        TreeNode47.Tag = "ap30b66"
        TreeNode47.Text = "Analyse under Appendix 30B No. 6.6"
        TreeNode48.Name = "Node37"
        TreeNode48.Tag = "ap30ba6a"
        TreeNode48.Text = "AP30B/A6A"
        TreeNode49.Name = "Node43"
        TreeNode49.Tag = "itu"
        TreeNode49.Text = "Claims of completed coordination"
        TreeNode50.Name = "Node0"
        TreeNode50.Tag = "nstc"
        TreeNode50.Text = "Analyse 11.28.1 (not subject to coordination)"
        TreeNode51.Name = "Node42"
        TreeNode51.Tag = "partIS"
        TreeNode51.Text = "Part I-S"
        TreeNode52.Name = "Node45"
        TreeNode52.Tag = "itu"
        TreeNode52.Text = "Claims of completed coordination"
        TreeNode53.Name = "Node44"
        TreeNode53.Tag = "partIIS"
        TreeNode53.Text = "Part II-S"
        TreeNode54.Name = "Node47"
        TreeNode54.Tag = "itu"
        TreeNode54.Text = "Claims of completed coordination"
        TreeNode55.Name = "Node46"
        TreeNode55.Tag = "partIIIS"
        TreeNode55.Text = "Part III-S"
        Me.tree.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode1, TreeNode7, TreeNode10, TreeNode17, TreeNode20, TreeNode23, TreeNode27, TreeNode32, TreeNode34, TreeNode38, TreeNode41, TreeNode44, TreeNode48, TreeNode51, TreeNode53, TreeNode55})
        Me.tree.OpenFolderImage = "OFOLDER"
        Me.tree.ShowTransparentCursorImage = True
        Me.tree.Size = New System.Drawing.Size(400, 432)
        Me.tree.TabIndex = 1
        '
        'ctrlIFICProcessingOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 21.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.tree)
        Me.Controls.Add(Me.tool)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctrlIFICProcessingOptions"
        Me.Size = New System.Drawing.Size(400, 463)
        Me.tool.ResumeLayout(False)
        Me.tool.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tool As System.Windows.Forms.ToolStrip
    Friend WithEvents tree As ZendaDor.ctrlTreeViewExtended
    Friend WithEvents toolExpand As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolCollapse As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolCheckAll As System.Windows.Forms.ToolStripButton

End Class
