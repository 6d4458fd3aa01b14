Partial Class ctrlOutputTree
    Inherits System.Windows.Forms.UserControl

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctrlOutputTree))
        Me.tree = New System.Windows.Forms.TreeView
        Me.toolEdit = New System.Windows.Forms.ToolStrip
        Me.toolEditUndo = New System.Windows.Forms.ToolStripButton
        Me.toolEditRedo = New System.Windows.Forms.ToolStripButton
        Me.toolEditCopy = New System.Windows.Forms.ToolStripButton
        Me.toolEditClear = New System.Windows.Forms.ToolStripButton
        Me.toolEditSort = New System.Windows.Forms.ToolStripButton
        Me.toolSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.toolEditExport = New System.Windows.Forms.ToolStripSplitButton
        Me.toolEditExportText = New System.Windows.Forms.ToolStripMenuItem
        Me.toolEditExportCSV = New System.Windows.Forms.ToolStripMenuItem
        Me.toolSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.toolEditSearchData = New System.Windows.Forms.ToolStripButton
        Me.toolSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.toolEditShowLabels = New System.Windows.Forms.ToolStripButton
        Me.toolEditShowLongForm = New System.Windows.Forms.ToolStripButton
        Me.toolSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.toolEditProperties = New System.Windows.Forms.ToolStripButton
        Me.toolSNLB = New System.Windows.Forms.ToolStrip
        Me.toolSNLBNetwork = New System.Windows.Forms.ToolStripButton
        Me.toolSNLC = New System.Windows.Forms.ToolStrip
        Me.toolSNLCNetwork = New System.Windows.Forms.ToolStripButton
        Me.toolSRS = New System.Windows.Forms.ToolStrip
        Me.toolSRSAnalysisPFDDown = New System.Windows.Forms.ToolStripDropDownButton
        Me.toolSRSAnalysisPFDDownDummy = New System.Windows.Forms.ToolStripMenuItem
        Me.toolSRSAnalysisAP8 = New System.Windows.Forms.ToolStripDropDownButton
        Me.toolSRSAnalysisAP8Dummy = New System.Windows.Forms.ToolStripMenuItem
        Me.toolSRSAnalysisAP30B_A4 = New System.Windows.Forms.ToolStripDropDownButton
        Me.toolSRSAnalysisAP30B_A4Dummy = New System.Windows.Forms.ToolStripMenuItem
        Me.toolSRSAnalysisCI = New System.Windows.Forms.ToolStripDropDownButton
        Me.toolSRSAnalysisCIDummy = New System.Windows.Forms.ToolStripMenuItem
        Me.toolSRSBeam = New System.Windows.Forms.ToolStripSplitButton
        Me.toolSRSBeamDummy = New System.Windows.Forms.ToolStripMenuItem
        Me.toolSRSFreq = New System.Windows.Forms.ToolStripSplitButton
        Me.toolSRSFreqDummy = New System.Windows.Forms.ToolStripMenuItem
        Me.toolSRSAntenna = New System.Windows.Forms.ToolStripSplitButton
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.toolSRSSep1 = New System.Windows.Forms.ToolStripSeparator
        Me.toolSRSSNLB = New System.Windows.Forms.ToolStripButton
        Me.toolSRSArt5 = New System.Windows.Forms.ToolStripButton
        Me.toolSRSSep2 = New System.Windows.Forms.ToolStripSeparator
        Me.toolSRSExport = New System.Windows.Forms.ToolStripSplitButton
        Me.toolSRSExportNew = New System.Windows.Forms.ToolStripMenuItem
        Me.toolSRSExportExisting = New System.Windows.Forms.ToolStripMenuItem
        Me.toolSRSSep3 = New System.Windows.Forms.ToolStripSeparator
        Me.toolSRSDBEdit = New System.Windows.Forms.ToolStripButton
        Me.toolSRSRemove = New System.Windows.Forms.ToolStripButton
        Me.context = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuUndo = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRedo = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSep1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuCopy = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuClear = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSort = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSep2 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuEditSearchData = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSep3 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuExport = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuExportText = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuExportCSV = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSep4 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuSendDataTo = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSep5 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuShowLabels = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSep6 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuEditProperties = New System.Windows.Forms.ToolStripMenuItem
        Me.contextSRS = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuSRSAnalysisPFDDown = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSRSAnalysisPFDDownDummy = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSRSAnalysisAP8 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSRSAnalysisAP8Dummy = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSRSAnalysisAP30B_A4 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSRSAnalysisAP30B_A4Dummy = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSRSAnalysisCI = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSRSAnalysisCIDummy = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSRSBeam = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSRSBeamDummy = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSRSFreq = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSRSFreqDummy = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSRSAntenna = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSRSAntennaDummy = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSRSSep1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuSRSSNLB = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSRSArt5 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSRSSep2 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuSRSExport = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSRSExportNew = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSRSExportExisting = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSRSSep3 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuSRSDBEdit = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSRSRemove = New System.Windows.Forms.ToolStripMenuItem
        Me.contextSNLB = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuSNLBDataSummary = New System.Windows.Forms.ToolStripMenuItem
        Me.contextSNLC = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuSNLCDataSummary = New System.Windows.Forms.ToolStripMenuItem
        Me.flowLayoutTop = New System.Windows.Forms.FlowLayoutPanel
        Me.toolSNLRes40 = New System.Windows.Forms.ToolStrip
        Me.toolSNLRes40Network = New System.Windows.Forms.ToolStripButton
        Me.toolSNLSUS = New System.Windows.Forms.ToolStrip
        Me.toolSNLSUSNetwork = New System.Windows.Forms.ToolStripButton
        Me.toolSpaceTrack = New System.Windows.Forms.ToolStrip
        Me.toolSpaceTrackUCS = New System.Windows.Forms.ToolStripButton
        Me.toolSpaceTrackTLE = New System.Windows.Forms.ToolStripSplitButton
        Me.toolSpaceTrackTLEDummy = New System.Windows.Forms.ToolStripMenuItem
        Me.toolSNLBIU = New System.Windows.Forms.ToolStrip
        Me.toolSNLBIUNetwork = New System.Windows.Forms.ToolStripButton
        Me.toolUCS = New System.Windows.Forms.ToolStrip
        Me.toolUCSNetwork = New System.Windows.Forms.ToolStripButton
        Me.toolUCSTLE = New System.Windows.Forms.ToolStripSplitButton
        Me.toolUCSTLEDummy = New System.Windows.Forms.ToolStripMenuItem
        Me.toolArt5 = New System.Windows.Forms.ToolStrip
        Me.toolArt5SummaryFiltered = New System.Windows.Forms.ToolStripButton
        Me.toolArt5Summary = New System.Windows.Forms.ToolStripButton
        Me.il = New System.Windows.Forms.ImageList(Me.components)
        Me.contextUCS = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuUCSDataSummary = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuUCSTLE = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuUCSTLEDummy = New System.Windows.Forms.ToolStripMenuItem
        Me.contextSpaceTrack = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuSpaceTrackUCS = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSpaceTrackTLE = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSpaceTrackTLEDummy = New System.Windows.Forms.ToolStripMenuItem
        Me.contextArt5 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuArt5SummaryFiltered = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuArt5Summary = New System.Windows.Forms.ToolStripMenuItem
        Me.contextSNLBIU = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuSNLBIUDataSummary = New System.Windows.Forms.ToolStripMenuItem
        Me.contextSNLSUS = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuSNLSUSDataSummary = New System.Windows.Forms.ToolStripMenuItem
        Me.contextSNLRes40 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuSNLRes40DataSummary = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuShowLongFormSearchOutput = New System.Windows.Forms.ToolStripMenuItem
        Me.toolEdit.SuspendLayout()
        Me.toolSNLB.SuspendLayout()
        Me.toolSNLC.SuspendLayout()
        Me.toolSRS.SuspendLayout()
        Me.context.SuspendLayout()
        Me.contextSRS.SuspendLayout()
        Me.contextSNLB.SuspendLayout()
        Me.contextSNLC.SuspendLayout()
        Me.flowLayoutTop.SuspendLayout()
        Me.toolSNLRes40.SuspendLayout()
        Me.toolSNLSUS.SuspendLayout()
        Me.toolSpaceTrack.SuspendLayout()
        Me.toolSNLBIU.SuspendLayout()
        Me.toolUCS.SuspendLayout()
        Me.toolArt5.SuspendLayout()
        Me.contextUCS.SuspendLayout()
        Me.contextSpaceTrack.SuspendLayout()
        Me.contextArt5.SuspendLayout()
        Me.contextSNLBIU.SuspendLayout()
        Me.contextSNLSUS.SuspendLayout()
        Me.contextSNLRes40.SuspendLayout()
        Me.SuspendLayout()
        '
        'tree
        '
        Me.tree.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tree.HideSelection = False
        Me.tree.Location = New System.Drawing.Point(0, 25)
        Me.tree.Name = "tree"
        Me.tree.Size = New System.Drawing.Size(793, 491)
        Me.tree.TabIndex = 1
        '
        'toolEdit
        '
        Me.toolEdit.Dock = System.Windows.Forms.DockStyle.None
        Me.toolEdit.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.toolEdit.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolEditUndo, Me.toolEditRedo, Me.toolEditCopy, Me.toolEditClear, Me.toolEditSort, Me.toolSeparator1, Me.toolEditExport, Me.toolSeparator2, Me.toolEditSearchData, Me.toolSeparator3, Me.toolEditShowLabels, Me.toolEditShowLongForm, Me.toolSeparator4, Me.toolEditProperties})
        Me.toolEdit.Location = New System.Drawing.Point(0, 0)
        Me.toolEdit.Name = "toolEdit"
        Me.toolEdit.Size = New System.Drawing.Size(266, 25)
        Me.toolEdit.TabIndex = 0
        '
        'toolEditUndo
        '
        Me.toolEditUndo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolEditUndo.Enabled = False
        Me.toolEditUndo.Image = My.Resources.Resources.undo1
        Me.toolEditUndo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolEditUndo.Name = "toolEditUndo"
        Me.toolEditUndo.Size = New System.Drawing.Size(23, 22)
        Me.toolEditUndo.Tag = "undo1"
        Me.toolEditUndo.Text = "Undo"
        '
        'toolEditRedo
        '
        Me.toolEditRedo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolEditRedo.Enabled = False
        Me.toolEditRedo.Image = My.Resources.Resources.redo1
        Me.toolEditRedo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolEditRedo.Name = "toolEditRedo"
        Me.toolEditRedo.Size = New System.Drawing.Size(23, 22)
        Me.toolEditRedo.Tag = "redo1"
        Me.toolEditRedo.Text = "Redo"
        '
        'toolEditCopy
        '
        Me.toolEditCopy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolEditCopy.Image = My.Resources.Resources.copy
        Me.toolEditCopy.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolEditCopy.Name = "toolEditCopy"
        Me.toolEditCopy.Size = New System.Drawing.Size(23, 22)
        Me.toolEditCopy.Tag = "copy"
        Me.toolEditCopy.Text = "Copy"
        '
        'toolEditClear
        '
        Me.toolEditClear.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolEditClear.Image = My.Resources.Resources.clear
        Me.toolEditClear.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolEditClear.Name = "toolEditClear"
        Me.toolEditClear.Size = New System.Drawing.Size(23, 22)
        Me.toolEditClear.Tag = "clear"
        Me.toolEditClear.Text = "Clear"
        '
        'toolEditSort
        '
        Me.toolEditSort.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolEditSort.Image = My.Resources.Resources.sort_asc
        Me.toolEditSort.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolEditSort.Name = "toolEditSort"
        Me.toolEditSort.Size = New System.Drawing.Size(23, 22)
        Me.toolEditSort.Text = "Sort"
        '
        'toolSeparator1
        '
        Me.toolSeparator1.Name = "toolSeparator1"
        Me.toolSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'toolEditExport
        '
        Me.toolEditExport.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolEditExport.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolEditExportText, Me.toolEditExportCSV})
        Me.toolEditExport.Image = My.Resources.Resources.output_export
        Me.toolEditExport.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolEditExport.Name = "toolEditExport"
        Me.toolEditExport.Size = New System.Drawing.Size(32, 22)
        Me.toolEditExport.Text = "Export Results"
        '
        'toolEditExportText
        '
        Me.toolEditExportText.Name = "toolEditExportText"
        Me.toolEditExportText.Size = New System.Drawing.Size(132, 22)
        Me.toolEditExportText.Text = "To Text File"
        '
        'toolEditExportCSV
        '
        Me.toolEditExportCSV.Name = "toolEditExportCSV"
        Me.toolEditExportCSV.Size = New System.Drawing.Size(132, 22)
        Me.toolEditExportCSV.Text = "To CSV File"
        '
        'toolSeparator2
        '
        Me.toolSeparator2.Name = "toolSeparator2"
        Me.toolSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'toolEditSearchData
        '
        Me.toolEditSearchData.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolEditSearchData.Image = CType(resources.GetObject("toolEditSearchData.Image"), System.Drawing.Image)
        Me.toolEditSearchData.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolEditSearchData.Name = "toolEditSearchData"
        Me.toolEditSearchData.Size = New System.Drawing.Size(23, 22)
        Me.toolEditSearchData.Tag = ""
        Me.toolEditSearchData.Text = "Edit Search Data"
        '
        'toolSeparator3
        '
        Me.toolSeparator3.Name = "toolSeparator3"
        Me.toolSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'toolEditShowLabels
        '
        Me.toolEditShowLabels.Checked = True
        Me.toolEditShowLabels.CheckOnClick = True
        Me.toolEditShowLabels.CheckState = System.Windows.Forms.CheckState.Checked
        Me.toolEditShowLabels.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolEditShowLabels.Image = My.Resources.Resources.label
        Me.toolEditShowLabels.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolEditShowLabels.Name = "toolEditShowLabels"
        Me.toolEditShowLabels.Size = New System.Drawing.Size(23, 22)
        Me.toolEditShowLabels.Tag = ""
        Me.toolEditShowLabels.Text = "Show Labels"
        '
        'toolEditShowLongForm
        '
        Me.toolEditShowLongForm.CheckOnClick = True
        Me.toolEditShowLongForm.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolEditShowLongForm.Image = My.Resources.Resources.search_longform
        Me.toolEditShowLongForm.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolEditShowLongForm.Name = "toolEditShowLongForm"
        Me.toolEditShowLongForm.Size = New System.Drawing.Size(23, 22)
        Me.toolEditShowLongForm.Text = "Show Long Form Search Output"
        '
        'toolSeparator4
        '
        Me.toolSeparator4.Name = "toolSeparator4"
        Me.toolSeparator4.Size = New System.Drawing.Size(6, 25)
        '
        'toolEditProperties
        '
        Me.toolEditProperties.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolEditProperties.Image = My.Resources.Resources.properties
        Me.toolEditProperties.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolEditProperties.Name = "toolEditProperties"
        Me.toolEditProperties.Size = New System.Drawing.Size(23, 22)
        Me.toolEditProperties.Text = "Properties"
        '
        'toolSNLB
        '
        Me.toolSNLB.Dock = System.Windows.Forms.DockStyle.None
        Me.toolSNLB.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.toolSNLB.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolSNLBNetwork})
        Me.toolSNLB.Location = New System.Drawing.Point(243, 0)
        Me.toolSNLB.Name = "toolSNLB"
        Me.toolSNLB.Size = New System.Drawing.Size(57, 25)
        Me.toolSNLB.TabIndex = 2
        Me.toolSNLB.Visible = False
        '
        'toolSNLBNetwork
        '
        Me.toolSNLBNetwork.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolSNLBNetwork.Image = CType(resources.GetObject("toolSNLBNetwork.Image"), System.Drawing.Image)
        Me.toolSNLBNetwork.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolSNLBNetwork.Name = "toolSNLBNetwork"
        Me.toolSNLBNetwork.Size = New System.Drawing.Size(23, 22)
        Me.toolSNLBNetwork.Text = "Data Summary"
        '
        'toolSNLC
        '
        Me.toolSNLC.Dock = System.Windows.Forms.DockStyle.None
        Me.toolSNLC.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.toolSNLC.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolSNLCNetwork})
        Me.toolSNLC.Location = New System.Drawing.Point(243, 0)
        Me.toolSNLC.Name = "toolSNLC"
        Me.toolSNLC.Size = New System.Drawing.Size(57, 25)
        Me.toolSNLC.TabIndex = 3
        Me.toolSNLC.Visible = False
        '
        'toolSNLCNetwork
        '
        Me.toolSNLCNetwork.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolSNLCNetwork.Image = CType(resources.GetObject("toolSNLCNetwork.Image"), System.Drawing.Image)
        Me.toolSNLCNetwork.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolSNLCNetwork.Name = "toolSNLCNetwork"
        Me.toolSNLCNetwork.Size = New System.Drawing.Size(23, 22)
        Me.toolSNLCNetwork.Text = "Data Summary"
        '
        'toolSRS
        '
        Me.toolSRS.Dock = System.Windows.Forms.DockStyle.None
        Me.toolSRS.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.toolSRS.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolSRSAnalysisPFDDown, Me.toolSRSAnalysisAP8, Me.toolSRSAnalysisAP30B_A4, Me.toolSRSAnalysisCI, Me.toolSRSBeam, Me.toolSRSFreq, Me.toolSRSAntenna, Me.toolSRSSep1, Me.toolSRSSNLB, Me.toolSRSArt5, Me.toolSRSSep2, Me.toolSRSExport, Me.toolSRSSep3, Me.toolSRSDBEdit, Me.toolSRSRemove})
        Me.toolSRS.Location = New System.Drawing.Point(243, 0)
        Me.toolSRS.Name = "toolSRS"
        Me.toolSRS.Size = New System.Drawing.Size(388, 25)
        Me.toolSRS.TabIndex = 1
        Me.toolSRS.Visible = False
        '
        'toolSRSAnalysisPFDDown
        '
        Me.toolSRSAnalysisPFDDown.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolSRSAnalysisPFDDown.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolSRSAnalysisPFDDownDummy})
        Me.toolSRSAnalysisPFDDown.Image = My.Resources.Resources.analysis_pfd_downlink
        Me.toolSRSAnalysisPFDDown.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolSRSAnalysisPFDDown.Name = "toolSRSAnalysisPFDDown"
        Me.toolSRSAnalysisPFDDown.Size = New System.Drawing.Size(29, 22)
        Me.toolSRSAnalysisPFDDown.Text = "PFD Downlink Analysis"
        '
        'toolSRSAnalysisPFDDownDummy
        '
        Me.toolSRSAnalysisPFDDownDummy.Name = "toolSRSAnalysisPFDDownDummy"
        Me.toolSRSAnalysisPFDDownDummy.Size = New System.Drawing.Size(132, 22)
        Me.toolSRSAnalysisPFDDownDummy.Text = "<dummy>"
        '
        'toolSRSAnalysisAP8
        '
        Me.toolSRSAnalysisAP8.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolSRSAnalysisAP8.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolSRSAnalysisAP8Dummy})
        Me.toolSRSAnalysisAP8.Image = My.Resources.Resources.analysis_ap8
        Me.toolSRSAnalysisAP8.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolSRSAnalysisAP8.Name = "toolSRSAnalysisAP8"
        Me.toolSRSAnalysisAP8.Size = New System.Drawing.Size(29, 22)
        Me.toolSRSAnalysisAP8.Text = "Appendix 8 Analysis"
        '
        'toolSRSAnalysisAP8Dummy
        '
        Me.toolSRSAnalysisAP8Dummy.Name = "toolSRSAnalysisAP8Dummy"
        Me.toolSRSAnalysisAP8Dummy.Size = New System.Drawing.Size(132, 22)
        Me.toolSRSAnalysisAP8Dummy.Text = "<dummy>"
        '
        'toolSRSAnalysisAP30B_A4
        '
        Me.toolSRSAnalysisAP30B_A4.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolSRSAnalysisAP30B_A4.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolSRSAnalysisAP30B_A4Dummy})
        Me.toolSRSAnalysisAP30B_A4.Image = My.Resources.Resources.analysis_ap30b
        Me.toolSRSAnalysisAP30B_A4.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolSRSAnalysisAP30B_A4.Name = "toolSRSAnalysisAP30B_A4"
        Me.toolSRSAnalysisAP30B_A4.Size = New System.Drawing.Size(29, 22)
        Me.toolSRSAnalysisAP30B_A4.Text = "Appendix 30B Annex 4 Analysis"
        '
        'toolSRSAnalysisAP30B_A4Dummy
        '
        Me.toolSRSAnalysisAP30B_A4Dummy.Name = "toolSRSAnalysisAP30B_A4Dummy"
        Me.toolSRSAnalysisAP30B_A4Dummy.Size = New System.Drawing.Size(132, 22)
        Me.toolSRSAnalysisAP30B_A4Dummy.Text = "<dummy>"
        '
        'toolSRSAnalysisCI
        '
        Me.toolSRSAnalysisCI.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolSRSAnalysisCI.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolSRSAnalysisCIDummy})
        Me.toolSRSAnalysisCI.Image = My.Resources.Resources.analysis_ci
        Me.toolSRSAnalysisCI.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolSRSAnalysisCI.Name = "toolSRSAnalysisCI"
        Me.toolSRSAnalysisCI.Size = New System.Drawing.Size(29, 22)
        Me.toolSRSAnalysisCI.Text = "C/I Analysis"
        '
        'toolSRSAnalysisCIDummy
        '
        Me.toolSRSAnalysisCIDummy.Name = "toolSRSAnalysisCIDummy"
        Me.toolSRSAnalysisCIDummy.Size = New System.Drawing.Size(132, 22)
        Me.toolSRSAnalysisCIDummy.Text = "<dummy>"
        '
        'toolSRSBeam
        '
        Me.toolSRSBeam.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolSRSBeam.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolSRSBeamDummy})
        Me.toolSRSBeam.Enabled = False
        Me.toolSRSBeam.Image = My.Resources.Resources.globe
        Me.toolSRSBeam.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolSRSBeam.Name = "toolSRSBeam"
        Me.toolSRSBeam.Size = New System.Drawing.Size(32, 22)
        Me.toolSRSBeam.Text = "Beam Plot"
        '
        'toolSRSBeamDummy
        '
        Me.toolSRSBeamDummy.Name = "toolSRSBeamDummy"
        Me.toolSRSBeamDummy.Size = New System.Drawing.Size(132, 22)
        Me.toolSRSBeamDummy.Text = "<dummy>"
        '
        'toolSRSFreq
        '
        Me.toolSRSFreq.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolSRSFreq.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolSRSFreqDummy})
        Me.toolSRSFreq.Enabled = False
        Me.toolSRSFreq.Image = My.Resources.Resources.freq_transponders
        Me.toolSRSFreq.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolSRSFreq.Name = "toolSRSFreq"
        Me.toolSRSFreq.Size = New System.Drawing.Size(32, 22)
        Me.toolSRSFreq.Text = "Freq Plot"
        '
        'toolSRSFreqDummy
        '
        Me.toolSRSFreqDummy.Name = "toolSRSFreqDummy"
        Me.toolSRSFreqDummy.Size = New System.Drawing.Size(132, 22)
        Me.toolSRSFreqDummy.Text = "<dummy>"
        '
        'toolSRSAntenna
        '
        Me.toolSRSAntenna.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolSRSAntenna.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1})
        Me.toolSRSAntenna.Enabled = False
        Me.toolSRSAntenna.Image = My.Resources.Resources.es_antenna
        Me.toolSRSAntenna.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolSRSAntenna.Name = "toolSRSAntenna"
        Me.toolSRSAntenna.Size = New System.Drawing.Size(32, 22)
        Me.toolSRSAntenna.Text = "Antenna Plot"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(132, 22)
        Me.ToolStripMenuItem1.Text = "<dummy>"
        '
        'toolSRSSep1
        '
        Me.toolSRSSep1.Name = "toolSRSSep1"
        Me.toolSRSSep1.Size = New System.Drawing.Size(6, 25)
        '
        'toolSRSSNLB
        '
        Me.toolSRSSNLB.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolSRSSNLB.Image = CType(resources.GetObject("toolSRSSNLB.Image"), System.Drawing.Image)
        Me.toolSRSSNLB.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolSRSSNLB.Name = "toolSRSSNLB"
        Me.toolSRSSNLB.Size = New System.Drawing.Size(23, 22)
        Me.toolSRSSNLB.Text = "SNL Part-B Data Summary"
        '
        'toolSRSArt5
        '
        Me.toolSRSArt5.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolSRSArt5.Image = My.Resources.Resources.summary_art5
        Me.toolSRSArt5.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolSRSArt5.Name = "toolSRSArt5"
        Me.toolSRSArt5.Size = New System.Drawing.Size(23, 22)
        Me.toolSRSArt5.Text = "Article 5 Summary"
        '
        'toolSRSSep2
        '
        Me.toolSRSSep2.Name = "toolSRSSep2"
        Me.toolSRSSep2.Size = New System.Drawing.Size(6, 25)
        '
        'toolSRSExport
        '
        Me.toolSRSExport.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolSRSExport.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolSRSExportNew, Me.toolSRSExportExisting})
        Me.toolSRSExport.Image = My.Resources.Resources.database_export
        Me.toolSRSExport.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolSRSExport.Name = "toolSRSExport"
        Me.toolSRSExport.Size = New System.Drawing.Size(32, 22)
        Me.toolSRSExport.Text = "Export Data"
        '
        'toolSRSExportNew
        '
        Me.toolSRSExportNew.Name = "toolSRSExportNew"
        Me.toolSRSExportNew.Size = New System.Drawing.Size(181, 22)
        Me.toolSRSExportNew.Text = "To New Database"
        '
        'toolSRSExportExisting
        '
        Me.toolSRSExportExisting.Name = "toolSRSExportExisting"
        Me.toolSRSExportExisting.Size = New System.Drawing.Size(181, 22)
        Me.toolSRSExportExisting.Text = "To Existing Database"
        '
        'toolSRSSep3
        '
        Me.toolSRSSep3.Name = "toolSRSSep3"
        Me.toolSRSSep3.Size = New System.Drawing.Size(6, 25)
        '
        'toolSRSDBEdit
        '
        Me.toolSRSDBEdit.CheckOnClick = True
        Me.toolSRSDBEdit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolSRSDBEdit.Image = My.Resources.Resources.database_edit
        Me.toolSRSDBEdit.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolSRSDBEdit.Name = "toolSRSDBEdit"
        Me.toolSRSDBEdit.Size = New System.Drawing.Size(23, 22)
        Me.toolSRSDBEdit.Text = "Allow Database Edit"
        '
        'toolSRSRemove
        '
        Me.toolSRSRemove.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolSRSRemove.Image = My.Resources.Resources.delete4
        Me.toolSRSRemove.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolSRSRemove.Name = "toolSRSRemove"
        Me.toolSRSRemove.Size = New System.Drawing.Size(23, 22)
        Me.toolSRSRemove.Text = "Remove Notice(s)"
        '
        'context
        '
        Me.context.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuUndo, Me.mnuRedo, Me.mnuSep1, Me.mnuCopy, Me.mnuClear, Me.mnuSort, Me.mnuSep2, Me.mnuEditSearchData, Me.mnuSep3, Me.mnuExport, Me.mnuSep4, Me.mnuSendDataTo, Me.mnuSep5, Me.mnuShowLabels, Me.mnuShowLongFormSearchOutput, Me.mnuSep6, Me.mnuEditProperties})
        Me.context.Name = "context"
        Me.context.Size = New System.Drawing.Size(244, 304)
        '
        'mnuUndo
        '
        Me.mnuUndo.Image = My.Resources.Resources.undo1
        Me.mnuUndo.Name = "mnuUndo"
        Me.mnuUndo.Size = New System.Drawing.Size(243, 22)
        Me.mnuUndo.Text = "Undo"
        '
        'mnuRedo
        '
        Me.mnuRedo.Image = My.Resources.Resources.redo1
        Me.mnuRedo.Name = "mnuRedo"
        Me.mnuRedo.Size = New System.Drawing.Size(243, 22)
        Me.mnuRedo.Text = "Redo"
        '
        'mnuSep1
        '
        Me.mnuSep1.Name = "mnuSep1"
        Me.mnuSep1.Size = New System.Drawing.Size(240, 6)
        '
        'mnuCopy
        '
        Me.mnuCopy.Image = My.Resources.Resources.copy
        Me.mnuCopy.Name = "mnuCopy"
        Me.mnuCopy.Size = New System.Drawing.Size(243, 22)
        Me.mnuCopy.Text = "Copy"
        '
        'mnuClear
        '
        Me.mnuClear.Image = My.Resources.Resources.clear
        Me.mnuClear.Name = "mnuClear"
        Me.mnuClear.Size = New System.Drawing.Size(243, 22)
        Me.mnuClear.Text = "Clear"
        '
        'mnuSort
        '
        Me.mnuSort.Image = My.Resources.Resources.sort_asc
        Me.mnuSort.Name = "mnuSort"
        Me.mnuSort.Size = New System.Drawing.Size(243, 22)
        Me.mnuSort.Text = "Sort"
        '
        'mnuSep2
        '
        Me.mnuSep2.Name = "mnuSep2"
        Me.mnuSep2.Size = New System.Drawing.Size(240, 6)
        '
        'mnuEditSearchData
        '
        Me.mnuEditSearchData.Image = CType(resources.GetObject("mnuEditSearchData.Image"), System.Drawing.Image)
        Me.mnuEditSearchData.Name = "mnuEditSearchData"
        Me.mnuEditSearchData.Size = New System.Drawing.Size(243, 22)
        Me.mnuEditSearchData.Text = "Edit Search Data"
        '
        'mnuSep3
        '
        Me.mnuSep3.Name = "mnuSep3"
        Me.mnuSep3.Size = New System.Drawing.Size(240, 6)
        '
        'mnuExport
        '
        Me.mnuExport.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuExportText, Me.mnuExportCSV})
        Me.mnuExport.Image = My.Resources.Resources.output_export
        Me.mnuExport.Name = "mnuExport"
        Me.mnuExport.Size = New System.Drawing.Size(243, 22)
        Me.mnuExport.Text = "Export Results"
        '
        'mnuExportText
        '
        Me.mnuExportText.Name = "mnuExportText"
        Me.mnuExportText.Size = New System.Drawing.Size(132, 22)
        Me.mnuExportText.Text = "To Text File"
        '
        'mnuExportCSV
        '
        Me.mnuExportCSV.Name = "mnuExportCSV"
        Me.mnuExportCSV.Size = New System.Drawing.Size(132, 22)
        Me.mnuExportCSV.Text = "To CSV File"
        '
        'mnuSep4
        '
        Me.mnuSep4.Name = "mnuSep4"
        Me.mnuSep4.Size = New System.Drawing.Size(240, 6)
        '
        'mnuSendDataTo
        '
        Me.mnuSendDataTo.Image = My.Resources.Resources.send_to
        Me.mnuSendDataTo.Name = "mnuSendDataTo"
        Me.mnuSendDataTo.Size = New System.Drawing.Size(243, 22)
        Me.mnuSendDataTo.Text = "Send Data To..."
        '
        'mnuSep5
        '
        Me.mnuSep5.Name = "mnuSep5"
        Me.mnuSep5.Size = New System.Drawing.Size(240, 6)
        '
        'mnuShowLabels
        '
        Me.mnuShowLabels.Image = My.Resources.Resources.label
        Me.mnuShowLabels.Name = "mnuShowLabels"
        Me.mnuShowLabels.Size = New System.Drawing.Size(243, 22)
        Me.mnuShowLabels.Text = "Show Labels"
        '
        'mnuSep6
        '
        Me.mnuSep6.Name = "mnuSep6"
        Me.mnuSep6.Size = New System.Drawing.Size(240, 6)
        '
        'mnuEditProperties
        '
        Me.mnuEditProperties.Image = My.Resources.Resources.properties
        Me.mnuEditProperties.Name = "mnuEditProperties"
        Me.mnuEditProperties.Size = New System.Drawing.Size(243, 22)
        Me.mnuEditProperties.Text = "Properties"
        '
        'contextSRS
        '
        Me.contextSRS.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSRSAnalysisPFDDown, Me.mnuSRSAnalysisAP8, Me.mnuSRSAnalysisAP30B_A4, Me.mnuSRSAnalysisCI, Me.mnuSRSBeam, Me.mnuSRSFreq, Me.mnuSRSAntenna, Me.mnuSRSSep1, Me.mnuSRSSNLB, Me.mnuSRSArt5, Me.mnuSRSSep2, Me.mnuSRSExport, Me.mnuSRSSep3, Me.mnuSRSDBEdit, Me.mnuSRSRemove})
        Me.contextSRS.Name = "contextSRS"
        Me.contextSRS.Size = New System.Drawing.Size(238, 286)
        '
        'mnuSRSAnalysisPFDDown
        '
        Me.mnuSRSAnalysisPFDDown.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSRSAnalysisPFDDownDummy})
        Me.mnuSRSAnalysisPFDDown.Image = My.Resources.Resources.analysis_pfd_downlink
        Me.mnuSRSAnalysisPFDDown.Name = "mnuSRSAnalysisPFDDown"
        Me.mnuSRSAnalysisPFDDown.Size = New System.Drawing.Size(237, 22)
        Me.mnuSRSAnalysisPFDDown.Text = "PFD Downlink Analysis"
        '
        'mnuSRSAnalysisPFDDownDummy
        '
        Me.mnuSRSAnalysisPFDDownDummy.Name = "mnuSRSAnalysisPFDDownDummy"
        Me.mnuSRSAnalysisPFDDownDummy.Size = New System.Drawing.Size(132, 22)
        Me.mnuSRSAnalysisPFDDownDummy.Text = "<dummy>"
        '
        'mnuSRSAnalysisAP8
        '
        Me.mnuSRSAnalysisAP8.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSRSAnalysisAP8Dummy})
        Me.mnuSRSAnalysisAP8.Image = My.Resources.Resources.analysis_ap8
        Me.mnuSRSAnalysisAP8.Name = "mnuSRSAnalysisAP8"
        Me.mnuSRSAnalysisAP8.Size = New System.Drawing.Size(237, 22)
        Me.mnuSRSAnalysisAP8.Text = "Appendix 8 Analysis"
        '
        'mnuSRSAnalysisAP8Dummy
        '
        Me.mnuSRSAnalysisAP8Dummy.Name = "mnuSRSAnalysisAP8Dummy"
        Me.mnuSRSAnalysisAP8Dummy.Size = New System.Drawing.Size(132, 22)
        Me.mnuSRSAnalysisAP8Dummy.Text = "<dummy>"
        '
        'mnuSRSAnalysisAP30B_A4
        '
        Me.mnuSRSAnalysisAP30B_A4.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSRSAnalysisAP30B_A4Dummy})
        Me.mnuSRSAnalysisAP30B_A4.Image = My.Resources.Resources.analysis_ap30b
        Me.mnuSRSAnalysisAP30B_A4.Name = "mnuSRSAnalysisAP30B_A4"
        Me.mnuSRSAnalysisAP30B_A4.Size = New System.Drawing.Size(237, 22)
        Me.mnuSRSAnalysisAP30B_A4.Text = "Appendix 30B Annex 4 Analysis"
        '
        'mnuSRSAnalysisAP30B_A4Dummy
        '
        Me.mnuSRSAnalysisAP30B_A4Dummy.Name = "mnuSRSAnalysisAP30B_A4Dummy"
        Me.mnuSRSAnalysisAP30B_A4Dummy.Size = New System.Drawing.Size(132, 22)
        Me.mnuSRSAnalysisAP30B_A4Dummy.Text = "<dummy>"
        '
        'mnuSRSAnalysisCI
        '
        Me.mnuSRSAnalysisCI.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSRSAnalysisCIDummy})
        Me.mnuSRSAnalysisCI.Image = My.Resources.Resources.analysis_ci
        Me.mnuSRSAnalysisCI.Name = "mnuSRSAnalysisCI"
        Me.mnuSRSAnalysisCI.Size = New System.Drawing.Size(237, 22)
        Me.mnuSRSAnalysisCI.Text = "C/I Analysis"
        '
        'mnuSRSAnalysisCIDummy
        '
        Me.mnuSRSAnalysisCIDummy.Name = "mnuSRSAnalysisCIDummy"
        Me.mnuSRSAnalysisCIDummy.Size = New System.Drawing.Size(132, 22)
        Me.mnuSRSAnalysisCIDummy.Text = "<dummy>"
        '
        'mnuSRSBeam
        '
        Me.mnuSRSBeam.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSRSBeamDummy})
        Me.mnuSRSBeam.Image = My.Resources.Resources.beam
        Me.mnuSRSBeam.Name = "mnuSRSBeam"
        Me.mnuSRSBeam.Size = New System.Drawing.Size(237, 22)
        Me.mnuSRSBeam.Text = "Beam Plot"
        '
        'mnuSRSBeamDummy
        '
        Me.mnuSRSBeamDummy.Name = "mnuSRSBeamDummy"
        Me.mnuSRSBeamDummy.Size = New System.Drawing.Size(132, 22)
        Me.mnuSRSBeamDummy.Text = "<dummy>"
        '
        'mnuSRSFreq
        '
        Me.mnuSRSFreq.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSRSFreqDummy})
        Me.mnuSRSFreq.Image = My.Resources.Resources.freq_transponders
        Me.mnuSRSFreq.Name = "mnuSRSFreq"
        Me.mnuSRSFreq.Size = New System.Drawing.Size(237, 22)
        Me.mnuSRSFreq.Text = "Frequency Plot"
        '
        'mnuSRSFreqDummy
        '
        Me.mnuSRSFreqDummy.Name = "mnuSRSFreqDummy"
        Me.mnuSRSFreqDummy.Size = New System.Drawing.Size(132, 22)
        Me.mnuSRSFreqDummy.Text = "<dummy>"
        '
        'mnuSRSAntenna
        '
        Me.mnuSRSAntenna.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSRSAntennaDummy})
        Me.mnuSRSAntenna.Image = My.Resources.Resources.es_antenna
        Me.mnuSRSAntenna.Name = "mnuSRSAntenna"
        Me.mnuSRSAntenna.Size = New System.Drawing.Size(237, 22)
        Me.mnuSRSAntenna.Text = "Antenna Plot"
        '
        'mnuSRSAntennaDummy
        '
        Me.mnuSRSAntennaDummy.Name = "mnuSRSAntennaDummy"
        Me.mnuSRSAntennaDummy.Size = New System.Drawing.Size(132, 22)
        Me.mnuSRSAntennaDummy.Text = "<dummy>"
        '
        'mnuSRSSep1
        '
        Me.mnuSRSSep1.Name = "mnuSRSSep1"
        Me.mnuSRSSep1.Size = New System.Drawing.Size(234, 6)
        '
        'mnuSRSSNLB
        '
        Me.mnuSRSSNLB.Image = CType(resources.GetObject("mnuSRSSNLB.Image"), System.Drawing.Image)
        Me.mnuSRSSNLB.Name = "mnuSRSSNLB"
        Me.mnuSRSSNLB.Size = New System.Drawing.Size(237, 22)
        Me.mnuSRSSNLB.Text = "SNL Part-B Data Summary"
        '
        'mnuSRSArt5
        '
        Me.mnuSRSArt5.Image = My.Resources.Resources.summary_art5
        Me.mnuSRSArt5.Name = "mnuSRSArt5"
        Me.mnuSRSArt5.Size = New System.Drawing.Size(237, 22)
        Me.mnuSRSArt5.Text = "Article 5 Summary"
        '
        'mnuSRSSep2
        '
        Me.mnuSRSSep2.Name = "mnuSRSSep2"
        Me.mnuSRSSep2.Size = New System.Drawing.Size(234, 6)
        '
        'mnuSRSExport
        '
        Me.mnuSRSExport.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSRSExportNew, Me.mnuSRSExportExisting})
        Me.mnuSRSExport.Image = My.Resources.Resources.database_export
        Me.mnuSRSExport.Name = "mnuSRSExport"
        Me.mnuSRSExport.Size = New System.Drawing.Size(237, 22)
        Me.mnuSRSExport.Text = "Export Data"
        '
        'mnuSRSExportNew
        '
        Me.mnuSRSExportNew.Name = "mnuSRSExportNew"
        Me.mnuSRSExportNew.Size = New System.Drawing.Size(165, 22)
        Me.mnuSRSExportNew.Text = "New Database"
        '
        'mnuSRSExportExisting
        '
        Me.mnuSRSExportExisting.Name = "mnuSRSExportExisting"
        Me.mnuSRSExportExisting.Size = New System.Drawing.Size(165, 22)
        Me.mnuSRSExportExisting.Text = "Existing Database"
        '
        'mnuSRSSep3
        '
        Me.mnuSRSSep3.Name = "mnuSRSSep3"
        Me.mnuSRSSep3.Size = New System.Drawing.Size(234, 6)
        '
        'mnuSRSDBEdit
        '
        Me.mnuSRSDBEdit.Image = My.Resources.Resources.database_edit
        Me.mnuSRSDBEdit.Name = "mnuSRSDBEdit"
        Me.mnuSRSDBEdit.Size = New System.Drawing.Size(237, 22)
        Me.mnuSRSDBEdit.Text = "Allow Database Edit"
        '
        'mnuSRSRemove
        '
        Me.mnuSRSRemove.Image = My.Resources.Resources.delete4
        Me.mnuSRSRemove.Name = "mnuSRSRemove"
        Me.mnuSRSRemove.Size = New System.Drawing.Size(237, 22)
        Me.mnuSRSRemove.Text = "Remove Notice(s)"
        '
        'contextSNLB
        '
        Me.contextSNLB.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSNLBDataSummary})
        Me.contextSNLB.Name = "contextSNLB"
        Me.contextSNLB.Size = New System.Drawing.Size(153, 26)
        '
        'mnuSNLBDataSummary
        '
        Me.mnuSNLBDataSummary.Image = CType(resources.GetObject("mnuSNLBDataSummary.Image"), System.Drawing.Image)
        Me.mnuSNLBDataSummary.Name = "mnuSNLBDataSummary"
        Me.mnuSNLBDataSummary.Size = New System.Drawing.Size(152, 22)
        Me.mnuSNLBDataSummary.Text = "Data Summary"
        '
        'contextSNLC
        '
        Me.contextSNLC.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSNLCDataSummary})
        Me.contextSNLC.Name = "contextSNLB"
        Me.contextSNLC.Size = New System.Drawing.Size(153, 26)
        '
        'mnuSNLCDataSummary
        '
        Me.mnuSNLCDataSummary.Image = CType(resources.GetObject("mnuSNLCDataSummary.Image"), System.Drawing.Image)
        Me.mnuSNLCDataSummary.Name = "mnuSNLCDataSummary"
        Me.mnuSNLCDataSummary.Size = New System.Drawing.Size(152, 22)
        Me.mnuSNLCDataSummary.Text = "Data Summary"
        '
        'flowLayoutTop
        '
        Me.flowLayoutTop.AutoSize = True
        Me.flowLayoutTop.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.flowLayoutTop.Controls.Add(Me.toolEdit)
        Me.flowLayoutTop.Controls.Add(Me.toolSRS)
        Me.flowLayoutTop.Controls.Add(Me.toolSNLRes40)
        Me.flowLayoutTop.Controls.Add(Me.toolSNLSUS)
        Me.flowLayoutTop.Controls.Add(Me.toolSpaceTrack)
        Me.flowLayoutTop.Controls.Add(Me.toolSNLBIU)
        Me.flowLayoutTop.Controls.Add(Me.toolSNLB)
        Me.flowLayoutTop.Controls.Add(Me.toolSNLC)
        Me.flowLayoutTop.Controls.Add(Me.toolUCS)
        Me.flowLayoutTop.Controls.Add(Me.toolArt5)
        Me.flowLayoutTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.flowLayoutTop.Location = New System.Drawing.Point(0, 0)
        Me.flowLayoutTop.Name = "flowLayoutTop"
        Me.flowLayoutTop.Size = New System.Drawing.Size(793, 25)
        Me.flowLayoutTop.TabIndex = 0
        '
        'toolSNLRes40
        '
        Me.toolSNLRes40.Dock = System.Windows.Forms.DockStyle.None
        Me.toolSNLRes40.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.toolSNLRes40.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolSNLRes40Network})
        Me.toolSNLRes40.Location = New System.Drawing.Point(243, 0)
        Me.toolSNLRes40.Name = "toolSNLRes40"
        Me.toolSNLRes40.Size = New System.Drawing.Size(57, 25)
        Me.toolSNLRes40.TabIndex = 10
        Me.toolSNLRes40.Visible = False
        '
        'toolSNLRes40Network
        '
        Me.toolSNLRes40Network.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolSNLRes40Network.Image = My.Resources.Resources.summary_snlres40
        Me.toolSNLRes40Network.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolSNLRes40Network.Name = "toolSNLRes40Network"
        Me.toolSNLRes40Network.Size = New System.Drawing.Size(23, 22)
        Me.toolSNLRes40Network.Text = "Data Summary"
        '
        'toolSNLSUS
        '
        Me.toolSNLSUS.Dock = System.Windows.Forms.DockStyle.None
        Me.toolSNLSUS.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.toolSNLSUS.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolSNLSUSNetwork})
        Me.toolSNLSUS.Location = New System.Drawing.Point(243, 0)
        Me.toolSNLSUS.Name = "toolSNLSUS"
        Me.toolSNLSUS.Size = New System.Drawing.Size(57, 25)
        Me.toolSNLSUS.TabIndex = 9
        Me.toolSNLSUS.Visible = False
        '
        'toolSNLSUSNetwork
        '
        Me.toolSNLSUSNetwork.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolSNLSUSNetwork.Image = My.Resources.Resources.summary_snlsus
        Me.toolSNLSUSNetwork.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolSNLSUSNetwork.Name = "toolSNLSUSNetwork"
        Me.toolSNLSUSNetwork.Size = New System.Drawing.Size(23, 22)
        Me.toolSNLSUSNetwork.Text = "Data Summary"
        '
        'toolSpaceTrack
        '
        Me.toolSpaceTrack.Dock = System.Windows.Forms.DockStyle.None
        Me.toolSpaceTrack.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.toolSpaceTrack.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolSpaceTrackUCS, Me.toolSpaceTrackTLE})
        Me.toolSpaceTrack.Location = New System.Drawing.Point(243, 0)
        Me.toolSpaceTrack.Name = "toolSpaceTrack"
        Me.toolSpaceTrack.Size = New System.Drawing.Size(89, 25)
        Me.toolSpaceTrack.TabIndex = 7
        Me.toolSpaceTrack.Visible = False
        '
        'toolSpaceTrackUCS
        '
        Me.toolSpaceTrackUCS.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolSpaceTrackUCS.Image = My.Resources.Resources.summary_ucs
        Me.toolSpaceTrackUCS.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolSpaceTrackUCS.Name = "toolSpaceTrackUCS"
        Me.toolSpaceTrackUCS.Size = New System.Drawing.Size(23, 22)
        Me.toolSpaceTrackUCS.Text = "UCS Data Summary"
        '
        'toolSpaceTrackTLE
        '
        Me.toolSpaceTrackTLE.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolSpaceTrackTLE.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolSpaceTrackTLEDummy})
        Me.toolSpaceTrackTLE.Image = My.Resources.Resources.analysis_tle
        Me.toolSpaceTrackTLE.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolSpaceTrackTLE.Name = "toolSpaceTrackTLE"
        Me.toolSpaceTrackTLE.Size = New System.Drawing.Size(32, 22)
        Me.toolSpaceTrackTLE.Text = "TLE Analysis"
        '
        'toolSpaceTrackTLEDummy
        '
        Me.toolSpaceTrackTLEDummy.Name = "toolSpaceTrackTLEDummy"
        Me.toolSpaceTrackTLEDummy.Size = New System.Drawing.Size(116, 22)
        Me.toolSpaceTrackTLEDummy.Text = "dummy"
        '
        'toolSNLBIU
        '
        Me.toolSNLBIU.Dock = System.Windows.Forms.DockStyle.None
        Me.toolSNLBIU.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.toolSNLBIU.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolSNLBIUNetwork})
        Me.toolSNLBIU.Location = New System.Drawing.Point(243, 0)
        Me.toolSNLBIU.Name = "toolSNLBIU"
        Me.toolSNLBIU.Size = New System.Drawing.Size(57, 25)
        Me.toolSNLBIU.TabIndex = 8
        Me.toolSNLBIU.Visible = False
        '
        'toolSNLBIUNetwork
        '
        Me.toolSNLBIUNetwork.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolSNLBIUNetwork.Image = CType(resources.GetObject("toolSNLBIUNetwork.Image"), System.Drawing.Image)
        Me.toolSNLBIUNetwork.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolSNLBIUNetwork.Name = "toolSNLBIUNetwork"
        Me.toolSNLBIUNetwork.Size = New System.Drawing.Size(23, 22)
        Me.toolSNLBIUNetwork.Text = "Data Summary"
        '
        'toolUCS
        '
        Me.toolUCS.Dock = System.Windows.Forms.DockStyle.None
        Me.toolUCS.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.toolUCS.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolUCSNetwork, Me.toolUCSTLE})
        Me.toolUCS.Location = New System.Drawing.Point(243, 0)
        Me.toolUCS.Name = "toolUCS"
        Me.toolUCS.Size = New System.Drawing.Size(89, 25)
        Me.toolUCS.TabIndex = 4
        Me.toolUCS.Visible = False
        '
        'toolUCSNetwork
        '
        Me.toolUCSNetwork.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolUCSNetwork.Image = My.Resources.Resources.summary_ucs
        Me.toolUCSNetwork.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolUCSNetwork.Name = "toolUCSNetwork"
        Me.toolUCSNetwork.Size = New System.Drawing.Size(23, 22)
        Me.toolUCSNetwork.Text = "Data Summary"
        '
        'toolUCSTLE
        '
        Me.toolUCSTLE.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolUCSTLE.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolUCSTLEDummy})
        Me.toolUCSTLE.Image = My.Resources.Resources.analysis_tle
        Me.toolUCSTLE.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolUCSTLE.Name = "toolUCSTLE"
        Me.toolUCSTLE.Size = New System.Drawing.Size(32, 22)
        Me.toolUCSTLE.Text = "TLE Analysis"
        '
        'toolUCSTLEDummy
        '
        Me.toolUCSTLEDummy.Name = "toolUCSTLEDummy"
        Me.toolUCSTLEDummy.Size = New System.Drawing.Size(116, 22)
        Me.toolUCSTLEDummy.Text = "dummy"
        '
        'toolArt5
        '
        Me.toolArt5.Dock = System.Windows.Forms.DockStyle.None
        Me.toolArt5.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.toolArt5.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolArt5SummaryFiltered, Me.toolArt5Summary})
        Me.toolArt5.Location = New System.Drawing.Point(243, 0)
        Me.toolArt5.Name = "toolArt5"
        Me.toolArt5.Size = New System.Drawing.Size(80, 25)
        Me.toolArt5.TabIndex = 9
        Me.toolArt5.Visible = False
        '
        'toolArt5SummaryFiltered
        '
        Me.toolArt5SummaryFiltered.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolArt5SummaryFiltered.Image = My.Resources.Resources.summary_art5_criteria
        Me.toolArt5SummaryFiltered.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolArt5SummaryFiltered.Name = "toolArt5SummaryFiltered"
        Me.toolArt5SummaryFiltered.Size = New System.Drawing.Size(23, 22)
        Me.toolArt5SummaryFiltered.Text = "Summary (Filtered)"
        '
        'toolArt5Summary
        '
        Me.toolArt5Summary.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolArt5Summary.Image = My.Resources.Resources.summary_art5
        Me.toolArt5Summary.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolArt5Summary.Name = "toolArt5Summary"
        Me.toolArt5Summary.Size = New System.Drawing.Size(23, 22)
        Me.toolArt5Summary.Text = "Summary"
        '
        'il
        '
        Me.il.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.il.ImageSize = New System.Drawing.Size(16, 16)
        Me.il.TransparentColor = System.Drawing.Color.Transparent
        '
        'contextUCS
        '
        Me.contextUCS.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuUCSDataSummary, Me.mnuUCSTLE})
        Me.contextUCS.Name = "contextSNLB"
        Me.contextUCS.Size = New System.Drawing.Size(153, 48)
        '
        'mnuUCSDataSummary
        '
        Me.mnuUCSDataSummary.Image = My.Resources.Resources.summary_ucs
        Me.mnuUCSDataSummary.Name = "mnuUCSDataSummary"
        Me.mnuUCSDataSummary.Size = New System.Drawing.Size(152, 22)
        Me.mnuUCSDataSummary.Text = "Data Summary"
        '
        'mnuUCSTLE
        '
        Me.mnuUCSTLE.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuUCSTLEDummy})
        Me.mnuUCSTLE.Image = My.Resources.Resources.analysis_tle
        Me.mnuUCSTLE.Name = "mnuUCSTLE"
        Me.mnuUCSTLE.Size = New System.Drawing.Size(152, 22)
        Me.mnuUCSTLE.Text = "TLE Analysis"
        '
        'mnuUCSTLEDummy
        '
        Me.mnuUCSTLEDummy.Name = "mnuUCSTLEDummy"
        Me.mnuUCSTLEDummy.Size = New System.Drawing.Size(116, 22)
        Me.mnuUCSTLEDummy.Text = "dummy"
        '
        'contextSpaceTrack
        '
        Me.contextSpaceTrack.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSpaceTrackUCS, Me.mnuSpaceTrackTLE})
        Me.contextSpaceTrack.Name = "contextSNLB"
        Me.contextSpaceTrack.Size = New System.Drawing.Size(178, 48)
        '
        'mnuSpaceTrackUCS
        '
        Me.mnuSpaceTrackUCS.Image = My.Resources.Resources.summary_ucs
        Me.mnuSpaceTrackUCS.Name = "mnuSpaceTrackUCS"
        Me.mnuSpaceTrackUCS.Size = New System.Drawing.Size(177, 22)
        Me.mnuSpaceTrackUCS.Text = "UCS Data Summary"
        '
        'mnuSpaceTrackTLE
        '
        Me.mnuSpaceTrackTLE.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSpaceTrackTLEDummy})
        Me.mnuSpaceTrackTLE.Image = My.Resources.Resources.analysis_tle
        Me.mnuSpaceTrackTLE.Name = "mnuSpaceTrackTLE"
        Me.mnuSpaceTrackTLE.Size = New System.Drawing.Size(177, 22)
        Me.mnuSpaceTrackTLE.Text = "TLE Analysis"
        '
        'mnuSpaceTrackTLEDummy
        '
        Me.mnuSpaceTrackTLEDummy.Name = "mnuSpaceTrackTLEDummy"
        Me.mnuSpaceTrackTLEDummy.Size = New System.Drawing.Size(116, 22)
        Me.mnuSpaceTrackTLEDummy.Text = "dummy"
        '
        'contextArt5
        '
        Me.contextArt5.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuArt5SummaryFiltered, Me.mnuArt5Summary})
        Me.contextArt5.Name = "contextSNLB"
        Me.contextArt5.Size = New System.Drawing.Size(176, 48)
        '
        'mnuArt5SummaryFiltered
        '
        Me.mnuArt5SummaryFiltered.Image = My.Resources.Resources.summary_art5_criteria
        Me.mnuArt5SummaryFiltered.Name = "mnuArt5SummaryFiltered"
        Me.mnuArt5SummaryFiltered.Size = New System.Drawing.Size(175, 22)
        Me.mnuArt5SummaryFiltered.Text = "Summary (Filtered)"
        '
        'mnuArt5Summary
        '
        Me.mnuArt5Summary.Image = My.Resources.Resources.summary_art5
        Me.mnuArt5Summary.Name = "mnuArt5Summary"
        Me.mnuArt5Summary.Size = New System.Drawing.Size(175, 22)
        Me.mnuArt5Summary.Text = "Summary"
        '
        'contextSNLBIU
        '
        Me.contextSNLBIU.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSNLBIUDataSummary})
        Me.contextSNLBIU.Name = "contextSNLB"
        Me.contextSNLBIU.Size = New System.Drawing.Size(153, 26)
        '
        'mnuSNLBIUDataSummary
        '
        Me.mnuSNLBIUDataSummary.Image = CType(resources.GetObject("mnuSNLBIUDataSummary.Image"), System.Drawing.Image)
        Me.mnuSNLBIUDataSummary.Name = "mnuSNLBIUDataSummary"
        Me.mnuSNLBIUDataSummary.Size = New System.Drawing.Size(152, 22)
        Me.mnuSNLBIUDataSummary.Text = "Data Summary"
        '
        'contextSNLSUS
        '
        Me.contextSNLSUS.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSNLSUSDataSummary})
        Me.contextSNLSUS.Name = "contextSNLB"
        Me.contextSNLSUS.Size = New System.Drawing.Size(153, 26)
        '
        'mnuSNLSUSDataSummary
        '
        Me.mnuSNLSUSDataSummary.Image = My.Resources.Resources.summary_snlsus
        Me.mnuSNLSUSDataSummary.Name = "mnuSNLSUSDataSummary"
        Me.mnuSNLSUSDataSummary.Size = New System.Drawing.Size(152, 22)
        Me.mnuSNLSUSDataSummary.Text = "Data Summary"
        '
        'contextSNLRes40
        '
        Me.contextSNLRes40.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSNLRes40DataSummary})
        Me.contextSNLRes40.Name = "contextSNLB"
        Me.contextSNLRes40.Size = New System.Drawing.Size(153, 26)
        '
        'mnuSNLRes40DataSummary
        '
        Me.mnuSNLRes40DataSummary.Image = My.Resources.Resources.summary_snlres40
        Me.mnuSNLRes40DataSummary.Name = "mnuSNLRes40DataSummary"
        Me.mnuSNLRes40DataSummary.Size = New System.Drawing.Size(152, 22)
        Me.mnuSNLRes40DataSummary.Text = "Data Summary"
        '
        'mnuShowLongFormSearchOutput
        '
        Me.mnuShowLongFormSearchOutput.Image = My.Resources.Resources.search_longform
        Me.mnuShowLongFormSearchOutput.Name = "mnuShowLongFormSearchOutput"
        Me.mnuShowLongFormSearchOutput.Size = New System.Drawing.Size(243, 22)
        Me.mnuShowLongFormSearchOutput.Text = "Show Long Form Search Output"
        '
        'ctrlOutputTree
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.tree)
        Me.Controls.Add(Me.flowLayoutTop)
        Me.Name = "ctrlOutputTree"
        Me.Size = New System.Drawing.Size(793, 516)
        Me.toolEdit.ResumeLayout(False)
        Me.toolEdit.PerformLayout()
        Me.toolSNLB.ResumeLayout(False)
        Me.toolSNLB.PerformLayout()
        Me.toolSNLC.ResumeLayout(False)
        Me.toolSNLC.PerformLayout()
        Me.toolSRS.ResumeLayout(False)
        Me.toolSRS.PerformLayout()
        Me.context.ResumeLayout(False)
        Me.contextSRS.ResumeLayout(False)
        Me.contextSNLB.ResumeLayout(False)
        Me.contextSNLC.ResumeLayout(False)
        Me.flowLayoutTop.ResumeLayout(False)
        Me.flowLayoutTop.PerformLayout()
        Me.toolSNLRes40.ResumeLayout(False)
        Me.toolSNLRes40.PerformLayout()
        Me.toolSNLSUS.ResumeLayout(False)
        Me.toolSNLSUS.PerformLayout()
        Me.toolSpaceTrack.ResumeLayout(False)
        Me.toolSpaceTrack.PerformLayout()
        Me.toolSNLBIU.ResumeLayout(False)
        Me.toolSNLBIU.PerformLayout()
        Me.toolUCS.ResumeLayout(False)
        Me.toolUCS.PerformLayout()
        Me.toolArt5.ResumeLayout(False)
        Me.toolArt5.PerformLayout()
        Me.contextUCS.ResumeLayout(False)
        Me.contextSpaceTrack.ResumeLayout(False)
        Me.contextArt5.ResumeLayout(False)
        Me.contextSNLBIU.ResumeLayout(False)
        Me.contextSNLSUS.ResumeLayout(False)
        Me.contextSNLRes40.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
