Partial Public Class frmFreqPlotter
    Inherits frmDock
    Implements frmDockInterface

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFreqPlotter))
        Me.contextDiagram = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuDiagramUp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDiagramDown = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDiagramSep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuDiagramRename = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDiagramCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuDiagramShowTitle = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDiagramShowMerged = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDiagramSep2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuDiagramTransponder = New System.Windows.Forms.ToolStripMenuItem()
        Me.contextTransponders = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuTranspondersAdd = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTranspondersAddSet = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTranspondersClear = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuTranspondersImport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTranspondersExport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTranspondersSep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuTranspondersShowNames = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTranspondersHideNames = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTranspondersSep2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuTranspondersShowAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTranspondersUplink = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTranspondersDownlink = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTranspondersSep3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuTranspondersPosition = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTranspondersPosAuto = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTranspondersPosUp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTranspondersPosDown = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTranspondersFrequencyLabels = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTranspondersFreqLabelsNone = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTranspondersFreqLabelsMaxMin = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTranspondersFreqLabelsAssBW = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolDiagramTransponderData = New System.Windows.Forms.ToolStripDropDownButton()
        Me.mnuDiagramSep3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuDiagramHide = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDiagramRemove = New System.Windows.Forms.ToolStripMenuItem()
        Me.contextTransponder = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuTransponderEditData = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTransponderDirection = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTransponderUplink = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTransponderDownlink = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTransponderSep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuTransponderShowName = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTransponderPosition = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTransponderPosAuto = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTransponderPosUp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTransponderPosDown = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTransponderFreqLabel = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTransponderFreqLabelNone = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTransponderFreqLabelMaxMin = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTransponderFreqLabelAssBW = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTransponderColour = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTransponderSep2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuTransponderHide = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTransponderRemove = New System.Windows.Forms.ToolStripMenuItem()
        Me.contextOverlap = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuOverlapFill = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOverlapBorder = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOverlapSummary = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOverlapSep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuOverlapHide = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOverlapSep2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuOverlapRemove = New System.Windows.Forms.ToolStripMenuItem()
        Me.il = New System.Windows.Forms.ImageList(Me.components)
        Me.splitCompatibility = New System.Windows.Forms.SplitContainer()
        Me.tableLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.lblCompatibility = New System.Windows.Forms.Label()
        Me.btnCompatibilityRefresh = New System.Windows.Forms.Button()
        Me.splitMain = New System.Windows.Forms.SplitContainer()
        Me.tree = New ZendaDor.ctrlTreeViewExtended()
        Me.plot = New ZendaDor.ctrlFreqPlotViewer()
        Me.flowLayoutTop = New System.Windows.Forms.FlowLayoutPanel()
        Me.tool = New System.Windows.Forms.ToolStrip()
        Me.toolAdd = New System.Windows.Forms.ToolStripButton()
        Me.toolShowData = New System.Windows.Forms.ToolStripButton()
        Me.toolShowHide = New System.Windows.Forms.ToolStripDropDownButton()
        Me.mnuShowAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHideAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolSep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolOverlapsList = New System.Windows.Forms.ToolStripDropDownButton()
        Me.DummyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolTransponder = New System.Windows.Forms.ToolStrip()
        Me.toolTransponderEdit = New System.Windows.Forms.ToolStripButton()
        Me.toolTransponderDirection = New System.Windows.Forms.ToolStripDropDownButton()
        Me.toolTransponderUplink = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolTransponderDownlink = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolTransponderSep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolTransponderShowName = New System.Windows.Forms.ToolStripButton()
        Me.toolTransponderPos = New System.Windows.Forms.ToolStripDropDownButton()
        Me.toolTransponderPosAuto = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolTransponderPosUp = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolTransponderPosDown = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolTransponderLabel = New System.Windows.Forms.ToolStripDropDownButton()
        Me.toolTransponderLabelNone = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolTransponderLabelMaxMin = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolTransponderLabelAssBW = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolTransponderColour = New System.Windows.Forms.ToolStripButton()
        Me.toolTransponderSep2 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolTransponderHide = New System.Windows.Forms.ToolStripButton()
        Me.toolTransponderRemove = New System.Windows.Forms.ToolStripButton()
        Me.toolDiagram = New System.Windows.Forms.ToolStrip()
        Me.toolDiagramUp = New System.Windows.Forms.ToolStripButton()
        Me.toolDiagramDown = New System.Windows.Forms.ToolStripButton()
        Me.toolDiagramSep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolDiagramRename = New System.Windows.Forms.ToolStripButton()
        Me.toolDiagramCopy = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolDiagramShowTitle = New System.Windows.Forms.ToolStripButton()
        Me.toolDiagramShowMerged = New System.Windows.Forms.ToolStripButton()
        Me.toolDiagramSep2 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolDiagramSep3 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolDiagramHide = New System.Windows.Forms.ToolStripButton()
        Me.toolDiagramRemove = New System.Windows.Forms.ToolStripButton()
        Me.toolOverlap = New System.Windows.Forms.ToolStrip()
        Me.toolOverlapExport = New System.Windows.Forms.ToolStripSplitButton()
        Me.toolOverlapExportTXT = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolOverlapExportCSV = New System.Windows.Forms.ToolStripMenuItem()
        Me.status = New System.Windows.Forms.StatusStrip()
        Me.statusText = New System.Windows.Forms.ToolStripStatusLabel()
        Me.mnuTranspondersExportText = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTranspondersExportCSV = New System.Windows.Forms.ToolStripMenuItem()
        Me.contextDiagram.SuspendLayout()
        Me.contextTransponders.SuspendLayout()
        Me.contextTransponder.SuspendLayout()
        Me.contextOverlap.SuspendLayout()
        CType(Me.splitCompatibility, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitCompatibility.Panel1.SuspendLayout()
        Me.splitCompatibility.Panel2.SuspendLayout()
        Me.splitCompatibility.SuspendLayout()
        Me.tableLayout.SuspendLayout()
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitMain.Panel1.SuspendLayout()
        Me.splitMain.Panel2.SuspendLayout()
        Me.splitMain.SuspendLayout()
        Me.flowLayoutTop.SuspendLayout()
        Me.tool.SuspendLayout()
        Me.toolTransponder.SuspendLayout()
        Me.toolDiagram.SuspendLayout()
        Me.toolOverlap.SuspendLayout()
        Me.status.SuspendLayout()
        Me.SuspendLayout()
        '
        'contextDiagram
        '
        Me.contextDiagram.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDiagramUp, Me.mnuDiagramDown, Me.mnuDiagramSep1, Me.mnuDiagramRename, Me.mnuDiagramCopy, Me.ToolStripMenuItem1, Me.mnuDiagramShowTitle, Me.mnuDiagramShowMerged, Me.mnuDiagramSep2, Me.mnuDiagramTransponder, Me.mnuDiagramSep3, Me.mnuDiagramHide, Me.mnuDiagramRemove})
        Me.contextDiagram.Name = "contextTransponder"
        Me.contextDiagram.Size = New System.Drawing.Size(168, 226)
        '
        'mnuDiagramUp
        '
        Me.mnuDiagramUp.Image = My.Resources.Resources.up
        Me.mnuDiagramUp.Name = "mnuDiagramUp"
        Me.mnuDiagramUp.Size = New System.Drawing.Size(167, 22)
        Me.mnuDiagramUp.Text = "Move Up"
        '
        'mnuDiagramDown
        '
        Me.mnuDiagramDown.Image = My.Resources.Resources.down
        Me.mnuDiagramDown.Name = "mnuDiagramDown"
        Me.mnuDiagramDown.Size = New System.Drawing.Size(167, 22)
        Me.mnuDiagramDown.Text = "Move Down"
        '
        'mnuDiagramSep1
        '
        Me.mnuDiagramSep1.Name = "mnuDiagramSep1"
        Me.mnuDiagramSep1.Size = New System.Drawing.Size(164, 6)
        '
        'mnuDiagramRename
        '
        Me.mnuDiagramRename.Image = My.Resources.Resources.rename
        Me.mnuDiagramRename.Name = "mnuDiagramRename"
        Me.mnuDiagramRename.Size = New System.Drawing.Size(167, 22)
        Me.mnuDiagramRename.Text = "Rename"
        '
        'mnuDiagramCopy
        '
        Me.mnuDiagramCopy.Image = My.Resources.Resources.copy
        Me.mnuDiagramCopy.Name = "mnuDiagramCopy"
        Me.mnuDiagramCopy.Size = New System.Drawing.Size(167, 22)
        Me.mnuDiagramCopy.Text = "Copy"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(164, 6)
        '
        'mnuDiagramShowTitle
        '
        Me.mnuDiagramShowTitle.Image = My.Resources.Resources.freq_title
        Me.mnuDiagramShowTitle.Name = "mnuDiagramShowTitle"
        Me.mnuDiagramShowTitle.Size = New System.Drawing.Size(167, 22)
        Me.mnuDiagramShowTitle.Text = "Show Title"
        '
        'mnuDiagramShowMerged
        '
        Me.mnuDiagramShowMerged.Image = My.Resources.Resources.freq_merge
        Me.mnuDiagramShowMerged.Name = "mnuDiagramShowMerged"
        Me.mnuDiagramShowMerged.Size = New System.Drawing.Size(167, 22)
        Me.mnuDiagramShowMerged.Text = "Show Merged"
        '
        'mnuDiagramSep2
        '
        Me.mnuDiagramSep2.Name = "mnuDiagramSep2"
        Me.mnuDiagramSep2.Size = New System.Drawing.Size(164, 6)
        '
        'mnuDiagramTransponder
        '
        Me.mnuDiagramTransponder.DropDown = Me.contextTransponders
        Me.mnuDiagramTransponder.Image = My.Resources.Resources.freq_transponders
        Me.mnuDiagramTransponder.Name = "mnuDiagramTransponder"
        Me.mnuDiagramTransponder.Size = New System.Drawing.Size(167, 22)
        Me.mnuDiagramTransponder.Text = "Transponder Data"
        '
        'contextTransponders
        '
        Me.contextTransponders.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTranspondersAdd, Me.mnuTranspondersAddSet, Me.mnuTranspondersClear, Me.ToolStripMenuItem2, Me.mnuTranspondersImport, Me.mnuTranspondersExport, Me.mnuTranspondersSep1, Me.mnuTranspondersShowNames, Me.mnuTranspondersHideNames, Me.mnuTranspondersSep2, Me.mnuTranspondersShowAll, Me.mnuTranspondersUplink, Me.mnuTranspondersDownlink, Me.mnuTranspondersSep3, Me.mnuTranspondersPosition, Me.mnuTranspondersFrequencyLabels})
        Me.contextTransponders.Name = "contextTransponders"
        Me.contextTransponders.Size = New System.Drawing.Size(199, 314)
        '
        'mnuTranspondersAdd
        '
        Me.mnuTranspondersAdd.Image = My.Resources.Resources.freq_transponder_add
        Me.mnuTranspondersAdd.Name = "mnuTranspondersAdd"
        Me.mnuTranspondersAdd.Size = New System.Drawing.Size(198, 22)
        Me.mnuTranspondersAdd.Text = "Add Transponder..."
        '
        'mnuTranspondersAddSet
        '
        Me.mnuTranspondersAddSet.Image = My.Resources.Resources.freq_transponderset_add
        Me.mnuTranspondersAddSet.Name = "mnuTranspondersAddSet"
        Me.mnuTranspondersAddSet.Size = New System.Drawing.Size(198, 22)
        Me.mnuTranspondersAddSet.Text = "Add Transponders Set..."
        '
        'mnuTranspondersClear
        '
        Me.mnuTranspondersClear.Image = My.Resources.Resources.clear
        Me.mnuTranspondersClear.Name = "mnuTranspondersClear"
        Me.mnuTranspondersClear.Size = New System.Drawing.Size(198, 22)
        Me.mnuTranspondersClear.Text = "Clear"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(195, 6)
        '
        'mnuTranspondersImport
        '
        Me.mnuTranspondersImport.Image = My.Resources.Resources.freq_transponderset_import
        Me.mnuTranspondersImport.Name = "mnuTranspondersImport"
        Me.mnuTranspondersImport.Size = New System.Drawing.Size(198, 22)
        Me.mnuTranspondersImport.Text = "Import from File..."
        '
        'mnuTranspondersExport
        '
        Me.mnuTranspondersExport.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTranspondersExportText, Me.mnuTranspondersExportCSV})
        Me.mnuTranspondersExport.Image = My.Resources.Resources.freq_transponderset_export
        Me.mnuTranspondersExport.Name = "mnuTranspondersExport"
        Me.mnuTranspondersExport.Size = New System.Drawing.Size(198, 22)
        Me.mnuTranspondersExport.Text = "Export to File..."
        '
        'mnuTranspondersSep1
        '
        Me.mnuTranspondersSep1.Name = "mnuTranspondersSep1"
        Me.mnuTranspondersSep1.Size = New System.Drawing.Size(195, 6)
        '
        'mnuTranspondersShowNames
        '
        Me.mnuTranspondersShowNames.Image = My.Resources.Resources.freq_transponder_name
        Me.mnuTranspondersShowNames.Name = "mnuTranspondersShowNames"
        Me.mnuTranspondersShowNames.Size = New System.Drawing.Size(198, 22)
        Me.mnuTranspondersShowNames.Text = "Show Names"
        '
        'mnuTranspondersHideNames
        '
        Me.mnuTranspondersHideNames.Image = My.Resources.Resources.freq_transponder_noname
        Me.mnuTranspondersHideNames.Name = "mnuTranspondersHideNames"
        Me.mnuTranspondersHideNames.Size = New System.Drawing.Size(198, 22)
        Me.mnuTranspondersHideNames.Text = "Hide Names"
        '
        'mnuTranspondersSep2
        '
        Me.mnuTranspondersSep2.Name = "mnuTranspondersSep2"
        Me.mnuTranspondersSep2.Size = New System.Drawing.Size(195, 6)
        '
        'mnuTranspondersShowAll
        '
        Me.mnuTranspondersShowAll.Image = My.Resources.Resources.freq_transponders_up_down
        Me.mnuTranspondersShowAll.Name = "mnuTranspondersShowAll"
        Me.mnuTranspondersShowAll.Size = New System.Drawing.Size(198, 22)
        Me.mnuTranspondersShowAll.Text = "Show All"
        '
        'mnuTranspondersUplink
        '
        Me.mnuTranspondersUplink.Image = My.Resources.Resources.freq_transponders_up
        Me.mnuTranspondersUplink.Name = "mnuTranspondersUplink"
        Me.mnuTranspondersUplink.Size = New System.Drawing.Size(198, 22)
        Me.mnuTranspondersUplink.Text = "Show Uplink Only"
        '
        'mnuTranspondersDownlink
        '
        Me.mnuTranspondersDownlink.Image = My.Resources.Resources.freq_transponders_down
        Me.mnuTranspondersDownlink.Name = "mnuTranspondersDownlink"
        Me.mnuTranspondersDownlink.Size = New System.Drawing.Size(198, 22)
        Me.mnuTranspondersDownlink.Text = "Show Downlink Only"
        '
        'mnuTranspondersSep3
        '
        Me.mnuTranspondersSep3.Name = "mnuTranspondersSep3"
        Me.mnuTranspondersSep3.Size = New System.Drawing.Size(195, 6)
        '
        'mnuTranspondersPosition
        '
        Me.mnuTranspondersPosition.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTranspondersPosAuto, Me.mnuTranspondersPosUp, Me.mnuTranspondersPosDown})
        Me.mnuTranspondersPosition.Image = My.Resources.Resources.freq_transponder_pos
        Me.mnuTranspondersPosition.Name = "mnuTranspondersPosition"
        Me.mnuTranspondersPosition.Size = New System.Drawing.Size(198, 22)
        Me.mnuTranspondersPosition.Text = "Position"
        '
        'mnuTranspondersPosAuto
        '
        Me.mnuTranspondersPosAuto.Image = My.Resources.Resources.freq_transponder_auto
        Me.mnuTranspondersPosAuto.Name = "mnuTranspondersPosAuto"
        Me.mnuTranspondersPosAuto.Size = New System.Drawing.Size(105, 22)
        Me.mnuTranspondersPosAuto.Text = "Auto"
        '
        'mnuTranspondersPosUp
        '
        Me.mnuTranspondersPosUp.Image = My.Resources.Resources.freq_transponder_up
        Me.mnuTranspondersPosUp.Name = "mnuTranspondersPosUp"
        Me.mnuTranspondersPosUp.Size = New System.Drawing.Size(105, 22)
        Me.mnuTranspondersPosUp.Text = "Up"
        '
        'mnuTranspondersPosDown
        '
        Me.mnuTranspondersPosDown.Image = My.Resources.Resources.freq_transponder_down
        Me.mnuTranspondersPosDown.Name = "mnuTranspondersPosDown"
        Me.mnuTranspondersPosDown.Size = New System.Drawing.Size(105, 22)
        Me.mnuTranspondersPosDown.Text = "Down"
        '
        'mnuTranspondersFrequencyLabels
        '
        Me.mnuTranspondersFrequencyLabels.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTranspondersFreqLabelsNone, Me.mnuTranspondersFreqLabelsMaxMin, Me.mnuTranspondersFreqLabelsAssBW})
        Me.mnuTranspondersFrequencyLabels.Image = My.Resources.Resources.freq_transponder_freqlabel
        Me.mnuTranspondersFrequencyLabels.Name = "mnuTranspondersFrequencyLabels"
        Me.mnuTranspondersFrequencyLabels.Size = New System.Drawing.Size(198, 22)
        Me.mnuTranspondersFrequencyLabels.Text = "Frequency Labels"
        '
        'mnuTranspondersFreqLabelsNone
        '
        Me.mnuTranspondersFreqLabelsNone.Image = My.Resources.Resources.freq_transponder_nolabel
        Me.mnuTranspondersFreqLabelsNone.Name = "mnuTranspondersFreqLabelsNone"
        Me.mnuTranspondersFreqLabelsNone.Size = New System.Drawing.Size(145, 22)
        Me.mnuTranspondersFreqLabelsNone.Text = "None"
        '
        'mnuTranspondersFreqLabelsMaxMin
        '
        Me.mnuTranspondersFreqLabelsMaxMin.Image = My.Resources.Resources.freq_transponder_maxmin
        Me.mnuTranspondersFreqLabelsMaxMin.Name = "mnuTranspondersFreqLabelsMaxMin"
        Me.mnuTranspondersFreqLabelsMaxMin.Size = New System.Drawing.Size(145, 22)
        Me.mnuTranspondersFreqLabelsMaxMin.Text = "Max/Min"
        '
        'mnuTranspondersFreqLabelsAssBW
        '
        Me.mnuTranspondersFreqLabelsAssBW.Image = My.Resources.Resources.freq_transponder_assbw
        Me.mnuTranspondersFreqLabelsAssBW.Name = "mnuTranspondersFreqLabelsAssBW"
        Me.mnuTranspondersFreqLabelsAssBW.Size = New System.Drawing.Size(145, 22)
        Me.mnuTranspondersFreqLabelsAssBW.Text = "Assigned/BW"
        '
        'toolDiagramTransponderData
        '
        Me.toolDiagramTransponderData.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolDiagramTransponderData.DropDown = Me.contextTransponders
        Me.toolDiagramTransponderData.Image = My.Resources.Resources.freq_transponders
        Me.toolDiagramTransponderData.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolDiagramTransponderData.Name = "toolDiagramTransponderData"
        Me.toolDiagramTransponderData.Size = New System.Drawing.Size(29, 22)
        Me.toolDiagramTransponderData.Text = "Transponder Data"
        '
        'mnuDiagramSep3
        '
        Me.mnuDiagramSep3.Name = "mnuDiagramSep3"
        Me.mnuDiagramSep3.Size = New System.Drawing.Size(164, 6)
        '
        'mnuDiagramHide
        '
        Me.mnuDiagramHide.Image = My.Resources.Resources.eye
        Me.mnuDiagramHide.Name = "mnuDiagramHide"
        Me.mnuDiagramHide.Size = New System.Drawing.Size(167, 22)
        Me.mnuDiagramHide.Text = "Hide"
        '
        'mnuDiagramRemove
        '
        Me.mnuDiagramRemove.Image = My.Resources.Resources.delete5
        Me.mnuDiagramRemove.Name = "mnuDiagramRemove"
        Me.mnuDiagramRemove.Size = New System.Drawing.Size(167, 22)
        Me.mnuDiagramRemove.Text = "Remove"
        '
        'contextTransponder
        '
        Me.contextTransponder.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTransponderEditData, Me.mnuTransponderDirection, Me.mnuTransponderSep1, Me.mnuTransponderShowName, Me.mnuTransponderPosition, Me.mnuTransponderFreqLabel, Me.mnuTransponderColour, Me.mnuTransponderSep2, Me.mnuTransponderHide, Me.mnuTransponderRemove})
        Me.contextTransponder.Name = "contextTransponder"
        Me.contextTransponder.Size = New System.Drawing.Size(161, 192)
        '
        'mnuTransponderEditData
        '
        Me.mnuTransponderEditData.Image = My.Resources.Resources.edit2
        Me.mnuTransponderEditData.Name = "mnuTransponderEditData"
        Me.mnuTransponderEditData.Size = New System.Drawing.Size(160, 22)
        Me.mnuTransponderEditData.Text = "Edit"
        '
        'mnuTransponderDirection
        '
        Me.mnuTransponderDirection.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTransponderUplink, Me.mnuTransponderDownlink})
        Me.mnuTransponderDirection.Image = My.Resources.Resources.beam_updown
        Me.mnuTransponderDirection.Name = "mnuTransponderDirection"
        Me.mnuTransponderDirection.Size = New System.Drawing.Size(160, 22)
        Me.mnuTransponderDirection.Text = "Direction"
        '
        'mnuTransponderUplink
        '
        Me.mnuTransponderUplink.Image = My.Resources.Resources.beam_up
        Me.mnuTransponderUplink.Name = "mnuTransponderUplink"
        Me.mnuTransponderUplink.Size = New System.Drawing.Size(124, 22)
        Me.mnuTransponderUplink.Text = "Uplink"
        '
        'mnuTransponderDownlink
        '
        Me.mnuTransponderDownlink.Image = My.Resources.Resources.beam_down
        Me.mnuTransponderDownlink.Name = "mnuTransponderDownlink"
        Me.mnuTransponderDownlink.Size = New System.Drawing.Size(124, 22)
        Me.mnuTransponderDownlink.Text = "Downlink"
        '
        'mnuTransponderSep1
        '
        Me.mnuTransponderSep1.Name = "mnuTransponderSep1"
        Me.mnuTransponderSep1.Size = New System.Drawing.Size(157, 6)
        '
        'mnuTransponderShowName
        '
        Me.mnuTransponderShowName.Image = My.Resources.Resources.freq_transponder_name
        Me.mnuTransponderShowName.Name = "mnuTransponderShowName"
        Me.mnuTransponderShowName.Size = New System.Drawing.Size(160, 22)
        Me.mnuTransponderShowName.Text = "Show Name"
        '
        'mnuTransponderPosition
        '
        Me.mnuTransponderPosition.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTransponderPosAuto, Me.mnuTransponderPosUp, Me.mnuTransponderPosDown})
        Me.mnuTransponderPosition.Image = My.Resources.Resources.freq_transponder_pos
        Me.mnuTransponderPosition.Name = "mnuTransponderPosition"
        Me.mnuTransponderPosition.Size = New System.Drawing.Size(160, 22)
        Me.mnuTransponderPosition.Text = "Position"
        '
        'mnuTransponderPosAuto
        '
        Me.mnuTransponderPosAuto.Image = My.Resources.Resources.freq_transponder_auto
        Me.mnuTransponderPosAuto.Name = "mnuTransponderPosAuto"
        Me.mnuTransponderPosAuto.Size = New System.Drawing.Size(105, 22)
        Me.mnuTransponderPosAuto.Text = "Auto"
        '
        'mnuTransponderPosUp
        '
        Me.mnuTransponderPosUp.Image = My.Resources.Resources.freq_transponder_up
        Me.mnuTransponderPosUp.Name = "mnuTransponderPosUp"
        Me.mnuTransponderPosUp.Size = New System.Drawing.Size(105, 22)
        Me.mnuTransponderPosUp.Text = "Up"
        '
        'mnuTransponderPosDown
        '
        Me.mnuTransponderPosDown.Image = My.Resources.Resources.freq_transponder_down
        Me.mnuTransponderPosDown.Name = "mnuTransponderPosDown"
        Me.mnuTransponderPosDown.Size = New System.Drawing.Size(105, 22)
        Me.mnuTransponderPosDown.Text = "Down"
        '
        'mnuTransponderFreqLabel
        '
        Me.mnuTransponderFreqLabel.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTransponderFreqLabelNone, Me.mnuTransponderFreqLabelMaxMin, Me.mnuTransponderFreqLabelAssBW})
        Me.mnuTransponderFreqLabel.Image = My.Resources.Resources.freq_transponder_freqlabel
        Me.mnuTransponderFreqLabel.Name = "mnuTransponderFreqLabel"
        Me.mnuTransponderFreqLabel.Size = New System.Drawing.Size(160, 22)
        Me.mnuTransponderFreqLabel.Text = "Frequency Label"
        '
        'mnuTransponderFreqLabelNone
        '
        Me.mnuTransponderFreqLabelNone.Image = My.Resources.Resources.freq_transponder_nolabel
        Me.mnuTransponderFreqLabelNone.Name = "mnuTransponderFreqLabelNone"
        Me.mnuTransponderFreqLabelNone.Size = New System.Drawing.Size(145, 22)
        Me.mnuTransponderFreqLabelNone.Text = "None"
        '
        'mnuTransponderFreqLabelMaxMin
        '
        Me.mnuTransponderFreqLabelMaxMin.Image = My.Resources.Resources.freq_transponder_maxmin
        Me.mnuTransponderFreqLabelMaxMin.Name = "mnuTransponderFreqLabelMaxMin"
        Me.mnuTransponderFreqLabelMaxMin.Size = New System.Drawing.Size(145, 22)
        Me.mnuTransponderFreqLabelMaxMin.Text = "Max/Min"
        '
        'mnuTransponderFreqLabelAssBW
        '
        Me.mnuTransponderFreqLabelAssBW.Image = My.Resources.Resources.freq_transponder_assbw
        Me.mnuTransponderFreqLabelAssBW.Name = "mnuTransponderFreqLabelAssBW"
        Me.mnuTransponderFreqLabelAssBW.Size = New System.Drawing.Size(145, 22)
        Me.mnuTransponderFreqLabelAssBW.Text = "Assigned/BW"
        '
        'mnuTransponderColour
        '
        Me.mnuTransponderColour.Name = "mnuTransponderColour"
        Me.mnuTransponderColour.Size = New System.Drawing.Size(160, 22)
        Me.mnuTransponderColour.Text = "Fill Colour"
        '
        'mnuTransponderSep2
        '
        Me.mnuTransponderSep2.Name = "mnuTransponderSep2"
        Me.mnuTransponderSep2.Size = New System.Drawing.Size(157, 6)
        '
        'mnuTransponderHide
        '
        Me.mnuTransponderHide.Image = My.Resources.Resources.eye
        Me.mnuTransponderHide.Name = "mnuTransponderHide"
        Me.mnuTransponderHide.Size = New System.Drawing.Size(160, 22)
        Me.mnuTransponderHide.Text = "Hide"
        '
        'mnuTransponderRemove
        '
        Me.mnuTransponderRemove.Image = My.Resources.Resources.delete5
        Me.mnuTransponderRemove.Name = "mnuTransponderRemove"
        Me.mnuTransponderRemove.Size = New System.Drawing.Size(160, 22)
        Me.mnuTransponderRemove.Text = "Remove"
        '
        'contextOverlap
        '
        Me.contextOverlap.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuOverlapFill, Me.mnuOverlapBorder, Me.mnuOverlapSummary, Me.mnuOverlapSep1, Me.mnuOverlapHide, Me.mnuOverlapSep2, Me.mnuOverlapRemove})
        Me.contextOverlap.Name = "contextTransponder"
        Me.contextOverlap.Size = New System.Drawing.Size(186, 126)
        '
        'mnuOverlapFill
        '
        Me.mnuOverlapFill.Name = "mnuOverlapFill"
        Me.mnuOverlapFill.Size = New System.Drawing.Size(185, 22)
        Me.mnuOverlapFill.Text = "Overlap Fill Color"
        '
        'mnuOverlapBorder
        '
        Me.mnuOverlapBorder.Name = "mnuOverlapBorder"
        Me.mnuOverlapBorder.Size = New System.Drawing.Size(185, 22)
        Me.mnuOverlapBorder.Text = "Overlap Border Color"
        '
        'mnuOverlapSummary
        '
        Me.mnuOverlapSummary.Name = "mnuOverlapSummary"
        Me.mnuOverlapSummary.Size = New System.Drawing.Size(185, 22)
        Me.mnuOverlapSummary.Text = "Show Summary"
        '
        'mnuOverlapSep1
        '
        Me.mnuOverlapSep1.Name = "mnuOverlapSep1"
        Me.mnuOverlapSep1.Size = New System.Drawing.Size(182, 6)
        '
        'mnuOverlapHide
        '
        Me.mnuOverlapHide.Name = "mnuOverlapHide"
        Me.mnuOverlapHide.Size = New System.Drawing.Size(185, 22)
        Me.mnuOverlapHide.Text = "Hide"
        '
        'mnuOverlapSep2
        '
        Me.mnuOverlapSep2.Name = "mnuOverlapSep2"
        Me.mnuOverlapSep2.Size = New System.Drawing.Size(182, 6)
        '
        'mnuOverlapRemove
        '
        Me.mnuOverlapRemove.Name = "mnuOverlapRemove"
        Me.mnuOverlapRemove.Size = New System.Drawing.Size(185, 22)
        Me.mnuOverlapRemove.Text = "Remove"
        '
        'il
        '
        Me.il.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.il.ImageSize = New System.Drawing.Size(16, 16)
        Me.il.TransparentColor = System.Drawing.Color.Transparent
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
        '
        'splitCompatibility.Panel2
        '
        Me.splitCompatibility.Panel2.Controls.Add(Me.splitMain)
        Me.splitCompatibility.Panel2.Controls.Add(Me.flowLayoutTop)
        Me.splitCompatibility.Panel2.Controls.Add(Me.status)
        Me.splitCompatibility.Size = New System.Drawing.Size(665, 452)
        Me.splitCompatibility.SplitterDistance = 221
        Me.splitCompatibility.TabIndex = 4
        '
        'tableLayout
        '
        Me.tableLayout.ColumnCount = 1
        Me.tableLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tableLayout.Controls.Add(Me.lblCompatibility, 0, 0)
        Me.tableLayout.Controls.Add(Me.btnCompatibilityRefresh, 0, 1)
        Me.tableLayout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tableLayout.Location = New System.Drawing.Point(0, 0)
        Me.tableLayout.Name = "tableLayout"
        Me.tableLayout.RowCount = 2
        Me.tableLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tableLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tableLayout.Size = New System.Drawing.Size(665, 221)
        Me.tableLayout.TabIndex = 7
        '
        'lblCompatibility
        '
        Me.lblCompatibility.AutoSize = True
        Me.lblCompatibility.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblCompatibility.Location = New System.Drawing.Point(3, 0)
        Me.lblCompatibility.Name = "lblCompatibility"
        Me.lblCompatibility.Size = New System.Drawing.Size(659, 110)
        Me.lblCompatibility.TabIndex = 0
        Me.lblCompatibility.Text = "<compatibility message>"
        Me.lblCompatibility.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'btnCompatibilityRefresh
        '
        Me.btnCompatibilityRefresh.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnCompatibilityRefresh.Location = New System.Drawing.Point(293, 113)
        Me.btnCompatibilityRefresh.Name = "btnCompatibilityRefresh"
        Me.btnCompatibilityRefresh.Size = New System.Drawing.Size(79, 23)
        Me.btnCompatibilityRefresh.TabIndex = 0
        Me.btnCompatibilityRefresh.Text = "Refresh"
        Me.btnCompatibilityRefresh.UseVisualStyleBackColor = True
        '
        'splitMain
        '
        Me.splitMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitMain.Location = New System.Drawing.Point(0, 25)
        Me.splitMain.Name = "splitMain"
        '
        'splitMain.Panel1
        '
        Me.splitMain.Panel1.Controls.Add(Me.tree)
        '
        'splitMain.Panel2
        '
        Me.splitMain.Panel2.Controls.Add(Me.plot)
        Me.splitMain.Size = New System.Drawing.Size(665, 180)
        Me.splitMain.SplitterDistance = 302
        Me.splitMain.TabIndex = 25
        '
        'tree
        '
        Me.tree.ClosedFolderImage = "CFOLDER"
        Me.tree.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tree.DragAcrossTreeview = False
        Me.tree.HideSelection = False
        Me.tree.LabelEdit = True
        Me.tree.Location = New System.Drawing.Point(0, 0)
        Me.tree.Name = "tree"
        Me.tree.OpenFolderImage = "OFOLDER"
        Me.tree.ShowTransparentCursorImage = True
        Me.tree.Size = New System.Drawing.Size(302, 180)
        Me.tree.TabIndex = 2
        '
        'plot
        '
        Me.plot.AllowSelect = True
        Me.plot.Dock = System.Windows.Forms.DockStyle.Fill
        Me.plot.Location = New System.Drawing.Point(0, 0)
        Me.plot.Name = "plot"
        Me.plot.ShowStatusBar = True
        Me.plot.ShowTitle = True
        Me.plot.ShowToolBar = True
        Me.plot.Size = New System.Drawing.Size(359, 180)
        Me.plot.TabIndex = 3
        '
        'flowLayoutTop
        '
        Me.flowLayoutTop.AutoSize = True
        Me.flowLayoutTop.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.flowLayoutTop.Controls.Add(Me.tool)
        Me.flowLayoutTop.Controls.Add(Me.toolTransponder)
        Me.flowLayoutTop.Controls.Add(Me.toolDiagram)
        Me.flowLayoutTop.Controls.Add(Me.toolOverlap)
        Me.flowLayoutTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.flowLayoutTop.Location = New System.Drawing.Point(0, 0)
        Me.flowLayoutTop.Name = "flowLayoutTop"
        Me.flowLayoutTop.Size = New System.Drawing.Size(665, 25)
        Me.flowLayoutTop.TabIndex = 1
        '
        'tool
        '
        Me.tool.Dock = System.Windows.Forms.DockStyle.None
        Me.tool.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tool.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolAdd, Me.toolShowData, Me.toolShowHide, Me.toolSep1, Me.toolOverlapsList})
        Me.tool.Location = New System.Drawing.Point(0, 0)
        Me.tool.Name = "tool"
        Me.tool.Size = New System.Drawing.Size(113, 25)
        Me.tool.TabIndex = 20
        Me.tool.Text = "ToolStrip1"
        '
        'toolAdd
        '
        Me.toolAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolAdd.Image = My.Resources.Resources.freq_transponders_add
        Me.toolAdd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolAdd.Name = "toolAdd"
        Me.toolAdd.Size = New System.Drawing.Size(23, 22)
        Me.toolAdd.Text = "Add Diagram"
        '
        'toolShowData
        '
        Me.toolShowData.CheckOnClick = True
        Me.toolShowData.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolShowData.Image = My.Resources.Resources.settings
        Me.toolShowData.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolShowData.Name = "toolShowData"
        Me.toolShowData.Size = New System.Drawing.Size(23, 22)
        Me.toolShowData.Text = "Show Data"
        '
        'toolShowHide
        '
        Me.toolShowHide.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolShowHide.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuShowAll, Me.mnuHideAll})
        Me.toolShowHide.Image = My.Resources.Resources.eye
        Me.toolShowHide.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolShowHide.Name = "toolShowHide"
        Me.toolShowHide.Size = New System.Drawing.Size(29, 22)
        Me.toolShowHide.Text = "ToolStripDropDownButton1"
        '
        'mnuShowAll
        '
        Me.mnuShowAll.Name = "mnuShowAll"
        Me.mnuShowAll.Size = New System.Drawing.Size(120, 22)
        Me.mnuShowAll.Text = "Show All"
        '
        'mnuHideAll
        '
        Me.mnuHideAll.Name = "mnuHideAll"
        Me.mnuHideAll.Size = New System.Drawing.Size(120, 22)
        Me.mnuHideAll.Text = "Hide All"
        '
        'toolSep1
        '
        Me.toolSep1.Name = "toolSep1"
        Me.toolSep1.Size = New System.Drawing.Size(6, 25)
        '
        'toolOverlapsList
        '
        Me.toolOverlapsList.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolOverlapsList.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DummyToolStripMenuItem})
        Me.toolOverlapsList.Image = My.Resources.Resources.freq_overlaps
        Me.toolOverlapsList.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolOverlapsList.Name = "toolOverlapsList"
        Me.toolOverlapsList.Size = New System.Drawing.Size(29, 22)
        '
        'DummyToolStripMenuItem
        '
        Me.DummyToolStripMenuItem.Name = "DummyToolStripMenuItem"
        Me.DummyToolStripMenuItem.Size = New System.Drawing.Size(132, 22)
        Me.DummyToolStripMenuItem.Text = "<dummy>"
        '
        'toolTransponder
        '
        Me.toolTransponder.Dock = System.Windows.Forms.DockStyle.None
        Me.toolTransponder.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.toolTransponder.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolTransponderEdit, Me.toolTransponderDirection, Me.toolTransponderSep1, Me.toolTransponderShowName, Me.toolTransponderPos, Me.toolTransponderLabel, Me.toolTransponderColour, Me.toolTransponderSep2, Me.toolTransponderHide, Me.toolTransponderRemove})
        Me.toolTransponder.Location = New System.Drawing.Point(113, 0)
        Me.toolTransponder.Name = "toolTransponder"
        Me.toolTransponder.Size = New System.Drawing.Size(248, 25)
        Me.toolTransponder.TabIndex = 22
        Me.toolTransponder.Visible = False
        '
        'toolTransponderEdit
        '
        Me.toolTransponderEdit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolTransponderEdit.Image = My.Resources.Resources.edit2
        Me.toolTransponderEdit.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolTransponderEdit.Name = "toolTransponderEdit"
        Me.toolTransponderEdit.Size = New System.Drawing.Size(23, 22)
        Me.toolTransponderEdit.Text = "Edit"
        '
        'toolTransponderDirection
        '
        Me.toolTransponderDirection.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolTransponderDirection.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolTransponderUplink, Me.toolTransponderDownlink})
        Me.toolTransponderDirection.Image = My.Resources.Resources.beam_updown
        Me.toolTransponderDirection.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolTransponderDirection.Name = "toolTransponderDirection"
        Me.toolTransponderDirection.Size = New System.Drawing.Size(29, 22)
        Me.toolTransponderDirection.Text = "Direction"
        '
        'toolTransponderUplink
        '
        Me.toolTransponderUplink.Image = My.Resources.Resources.beam_up
        Me.toolTransponderUplink.Name = "toolTransponderUplink"
        Me.toolTransponderUplink.Size = New System.Drawing.Size(124, 22)
        Me.toolTransponderUplink.Text = "Uplink"
        '
        'toolTransponderDownlink
        '
        Me.toolTransponderDownlink.Image = My.Resources.Resources.beam_down
        Me.toolTransponderDownlink.Name = "toolTransponderDownlink"
        Me.toolTransponderDownlink.Size = New System.Drawing.Size(124, 22)
        Me.toolTransponderDownlink.Text = "Downlink"
        '
        'toolTransponderSep1
        '
        Me.toolTransponderSep1.Name = "toolTransponderSep1"
        Me.toolTransponderSep1.Size = New System.Drawing.Size(6, 25)
        '
        'toolTransponderShowName
        '
        Me.toolTransponderShowName.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolTransponderShowName.Image = My.Resources.Resources.freq_transponder_name
        Me.toolTransponderShowName.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolTransponderShowName.Name = "toolTransponderShowName"
        Me.toolTransponderShowName.Size = New System.Drawing.Size(23, 22)
        Me.toolTransponderShowName.Text = "Show Name"
        '
        'toolTransponderPos
        '
        Me.toolTransponderPos.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolTransponderPos.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolTransponderPosAuto, Me.toolTransponderPosUp, Me.toolTransponderPosDown})
        Me.toolTransponderPos.Image = My.Resources.Resources.freq_transponder_pos
        Me.toolTransponderPos.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolTransponderPos.Name = "toolTransponderPos"
        Me.toolTransponderPos.Size = New System.Drawing.Size(29, 22)
        Me.toolTransponderPos.Text = "Position"
        '
        'toolTransponderPosAuto
        '
        Me.toolTransponderPosAuto.Image = My.Resources.Resources.freq_transponder_auto
        Me.toolTransponderPosAuto.Name = "toolTransponderPosAuto"
        Me.toolTransponderPosAuto.Size = New System.Drawing.Size(105, 22)
        Me.toolTransponderPosAuto.Text = "Auto"
        '
        'toolTransponderPosUp
        '
        Me.toolTransponderPosUp.Image = My.Resources.Resources.freq_transponder_up
        Me.toolTransponderPosUp.Name = "toolTransponderPosUp"
        Me.toolTransponderPosUp.Size = New System.Drawing.Size(105, 22)
        Me.toolTransponderPosUp.Text = "Up"
        '
        'toolTransponderPosDown
        '
        Me.toolTransponderPosDown.Image = My.Resources.Resources.freq_transponder_down
        Me.toolTransponderPosDown.Name = "toolTransponderPosDown"
        Me.toolTransponderPosDown.Size = New System.Drawing.Size(105, 22)
        Me.toolTransponderPosDown.Text = "Down"
        '
        'toolTransponderLabel
        '
        Me.toolTransponderLabel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolTransponderLabel.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolTransponderLabelNone, Me.toolTransponderLabelMaxMin, Me.toolTransponderLabelAssBW})
        Me.toolTransponderLabel.Image = My.Resources.Resources.freq_transponder_freqlabel
        Me.toolTransponderLabel.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolTransponderLabel.Name = "toolTransponderLabel"
        Me.toolTransponderLabel.Size = New System.Drawing.Size(29, 22)
        Me.toolTransponderLabel.Text = "Frequency Label"
        '
        'toolTransponderLabelNone
        '
        Me.toolTransponderLabelNone.Image = My.Resources.Resources.freq_transponder_nolabel
        Me.toolTransponderLabelNone.Name = "toolTransponderLabelNone"
        Me.toolTransponderLabelNone.Size = New System.Drawing.Size(145, 22)
        Me.toolTransponderLabelNone.Text = "None"
        '
        'toolTransponderLabelMaxMin
        '
        Me.toolTransponderLabelMaxMin.Image = My.Resources.Resources.freq_transponder_maxmin
        Me.toolTransponderLabelMaxMin.Name = "toolTransponderLabelMaxMin"
        Me.toolTransponderLabelMaxMin.Size = New System.Drawing.Size(145, 22)
        Me.toolTransponderLabelMaxMin.Text = "Max/Min"
        '
        'toolTransponderLabelAssBW
        '
        Me.toolTransponderLabelAssBW.Image = My.Resources.Resources.freq_transponder_assbw
        Me.toolTransponderLabelAssBW.Name = "toolTransponderLabelAssBW"
        Me.toolTransponderLabelAssBW.Size = New System.Drawing.Size(145, 22)
        Me.toolTransponderLabelAssBW.Text = "Assigned/BW"
        '
        'toolTransponderColour
        '
        Me.toolTransponderColour.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolTransponderColour.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolTransponderColour.Name = "toolTransponderColour"
        Me.toolTransponderColour.Size = New System.Drawing.Size(23, 22)
        Me.toolTransponderColour.Text = "Fill Colour"
        '
        'toolTransponderSep2
        '
        Me.toolTransponderSep2.Name = "toolTransponderSep2"
        Me.toolTransponderSep2.Size = New System.Drawing.Size(6, 25)
        '
        'toolTransponderHide
        '
        Me.toolTransponderHide.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolTransponderHide.Image = My.Resources.Resources.eye
        Me.toolTransponderHide.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolTransponderHide.Name = "toolTransponderHide"
        Me.toolTransponderHide.Size = New System.Drawing.Size(23, 22)
        Me.toolTransponderHide.Text = "Hide"
        '
        'toolTransponderRemove
        '
        Me.toolTransponderRemove.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolTransponderRemove.Image = My.Resources.Resources.delete5
        Me.toolTransponderRemove.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolTransponderRemove.Name = "toolTransponderRemove"
        Me.toolTransponderRemove.Size = New System.Drawing.Size(23, 22)
        Me.toolTransponderRemove.Text = "Remove"
        '
        'toolDiagram
        '
        Me.toolDiagram.Dock = System.Windows.Forms.DockStyle.None
        Me.toolDiagram.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.toolDiagram.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolDiagramUp, Me.toolDiagramDown, Me.toolDiagramSep1, Me.toolDiagramRename, Me.toolDiagramCopy, Me.ToolStripSeparator1, Me.toolDiagramShowTitle, Me.toolDiagramShowMerged, Me.toolDiagramSep2, Me.toolDiagramTransponderData, Me.toolDiagramSep3, Me.toolDiagramHide, Me.toolDiagramRemove})
        Me.toolDiagram.Location = New System.Drawing.Point(113, 0)
        Me.toolDiagram.Name = "toolDiagram"
        Me.toolDiagram.Size = New System.Drawing.Size(271, 25)
        Me.toolDiagram.TabIndex = 21
        Me.toolDiagram.Visible = False
        '
        'toolDiagramUp
        '
        Me.toolDiagramUp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolDiagramUp.Image = My.Resources.Resources.up
        Me.toolDiagramUp.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolDiagramUp.Name = "toolDiagramUp"
        Me.toolDiagramUp.Size = New System.Drawing.Size(23, 22)
        Me.toolDiagramUp.Text = "Move Up"
        '
        'toolDiagramDown
        '
        Me.toolDiagramDown.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolDiagramDown.Image = My.Resources.Resources.down
        Me.toolDiagramDown.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolDiagramDown.Name = "toolDiagramDown"
        Me.toolDiagramDown.Size = New System.Drawing.Size(23, 22)
        Me.toolDiagramDown.Text = "Move Down"
        '
        'toolDiagramSep1
        '
        Me.toolDiagramSep1.Name = "toolDiagramSep1"
        Me.toolDiagramSep1.Size = New System.Drawing.Size(6, 25)
        '
        'toolDiagramRename
        '
        Me.toolDiagramRename.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolDiagramRename.Image = My.Resources.Resources.rename
        Me.toolDiagramRename.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolDiagramRename.Name = "toolDiagramRename"
        Me.toolDiagramRename.Size = New System.Drawing.Size(23, 22)
        Me.toolDiagramRename.Text = "Rename"
        '
        'toolDiagramCopy
        '
        Me.toolDiagramCopy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolDiagramCopy.Image = My.Resources.Resources.copy
        Me.toolDiagramCopy.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolDiagramCopy.Name = "toolDiagramCopy"
        Me.toolDiagramCopy.Size = New System.Drawing.Size(23, 22)
        Me.toolDiagramCopy.Text = "ToolStripButton1"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'toolDiagramShowTitle
        '
        Me.toolDiagramShowTitle.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolDiagramShowTitle.Image = My.Resources.Resources.freq_title
        Me.toolDiagramShowTitle.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolDiagramShowTitle.Name = "toolDiagramShowTitle"
        Me.toolDiagramShowTitle.Size = New System.Drawing.Size(23, 22)
        Me.toolDiagramShowTitle.Text = "Show Title"
        '
        'toolDiagramShowMerged
        '
        Me.toolDiagramShowMerged.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolDiagramShowMerged.Image = My.Resources.Resources.freq_merge
        Me.toolDiagramShowMerged.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolDiagramShowMerged.Name = "toolDiagramShowMerged"
        Me.toolDiagramShowMerged.Size = New System.Drawing.Size(23, 22)
        Me.toolDiagramShowMerged.Text = "Show Merged"
        '
        'toolDiagramSep2
        '
        Me.toolDiagramSep2.Name = "toolDiagramSep2"
        Me.toolDiagramSep2.Size = New System.Drawing.Size(6, 25)
        '
        'toolDiagramSep3
        '
        Me.toolDiagramSep3.Name = "toolDiagramSep3"
        Me.toolDiagramSep3.Size = New System.Drawing.Size(6, 25)
        '
        'toolDiagramHide
        '
        Me.toolDiagramHide.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolDiagramHide.Image = My.Resources.Resources.eye
        Me.toolDiagramHide.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolDiagramHide.Name = "toolDiagramHide"
        Me.toolDiagramHide.Size = New System.Drawing.Size(23, 22)
        Me.toolDiagramHide.Text = "Hide"
        '
        'toolDiagramRemove
        '
        Me.toolDiagramRemove.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolDiagramRemove.Image = My.Resources.Resources.delete5
        Me.toolDiagramRemove.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolDiagramRemove.Name = "toolDiagramRemove"
        Me.toolDiagramRemove.Size = New System.Drawing.Size(23, 22)
        Me.toolDiagramRemove.Text = "Remove"
        '
        'toolOverlap
        '
        Me.toolOverlap.Dock = System.Windows.Forms.DockStyle.None
        Me.toolOverlap.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.toolOverlap.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolOverlapExport})
        Me.toolOverlap.Location = New System.Drawing.Point(84, 0)
        Me.toolOverlap.Name = "toolOverlap"
        Me.toolOverlap.Size = New System.Drawing.Size(66, 25)
        Me.toolOverlap.TabIndex = 23
        Me.toolOverlap.Visible = False
        '
        'toolOverlapExport
        '
        Me.toolOverlapExport.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolOverlapExport.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolOverlapExportTXT, Me.toolOverlapExportCSV})
        Me.toolOverlapExport.Image = My.Resources.Resources.output_export
        Me.toolOverlapExport.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolOverlapExport.Name = "toolOverlapExport"
        Me.toolOverlapExport.Size = New System.Drawing.Size(32, 22)
        Me.toolOverlapExport.Text = "Export Overlaps"
        '
        'toolOverlapExportTXT
        '
        Me.toolOverlapExportTXT.Name = "toolOverlapExportTXT"
        Me.toolOverlapExportTXT.Size = New System.Drawing.Size(132, 22)
        Me.toolOverlapExportTXT.Text = "To Text File"
        '
        'toolOverlapExportCSV
        '
        Me.toolOverlapExportCSV.Name = "toolOverlapExportCSV"
        Me.toolOverlapExportCSV.Size = New System.Drawing.Size(132, 22)
        Me.toolOverlapExportCSV.Text = "To CSV File"
        '
        'status
        '
        Me.status.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.statusText})
        Me.status.Location = New System.Drawing.Point(0, 205)
        Me.status.Name = "status"
        Me.status.Size = New System.Drawing.Size(665, 22)
        Me.status.TabIndex = 4
        Me.status.Text = "StatusStrip1"
        '
        'statusText
        '
        Me.statusText.Name = "statusText"
        Me.statusText.Size = New System.Drawing.Size(650, 17)
        Me.statusText.Spring = True
        Me.statusText.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'mnuTranspondersExportText
        '
        Me.mnuTranspondersExportText.Name = "mnuTranspondersExportText"
        Me.mnuTranspondersExportText.Size = New System.Drawing.Size(180, 22)
        Me.mnuTranspondersExportText.Text = "To Text File"
        '
        'mnuTranspondersExportCSV
        '
        Me.mnuTranspondersExportCSV.Name = "mnuTranspondersExportCSV"
        Me.mnuTranspondersExportCSV.Size = New System.Drawing.Size(180, 22)
        Me.mnuTranspondersExportCSV.Text = "To CSV File"
        '
        'frmFreqPlotter
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(665, 452)
        Me.Controls.Add(Me.splitCompatibility)
        Me.DockAreas = WeifenLuo.WinFormsUI.Docking.DockAreas.Document
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Name = "frmFreqPlotter"
        Me.objMetaData = CType(resources.GetObject("$this.objMetaData"), frmDock.MetaData)
        Me.Text = "Frequency Plotter"
        Me.contextDiagram.ResumeLayout(False)
        Me.contextTransponders.ResumeLayout(False)
        Me.contextTransponder.ResumeLayout(False)
        Me.contextOverlap.ResumeLayout(False)
        Me.splitCompatibility.Panel1.ResumeLayout(False)
        Me.splitCompatibility.Panel2.ResumeLayout(False)
        Me.splitCompatibility.Panel2.PerformLayout()
        CType(Me.splitCompatibility, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitCompatibility.ResumeLayout(False)
        Me.tableLayout.ResumeLayout(False)
        Me.tableLayout.PerformLayout()
        Me.splitMain.Panel1.ResumeLayout(False)
        Me.splitMain.Panel2.ResumeLayout(False)
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitMain.ResumeLayout(False)
        Me.flowLayoutTop.ResumeLayout(False)
        Me.flowLayoutTop.PerformLayout()
        Me.tool.ResumeLayout(False)
        Me.tool.PerformLayout()
        Me.toolTransponder.ResumeLayout(False)
        Me.toolTransponder.PerformLayout()
        Me.toolDiagram.ResumeLayout(False)
        Me.toolDiagram.PerformLayout()
        Me.toolOverlap.ResumeLayout(False)
        Me.toolOverlap.PerformLayout()
        Me.status.ResumeLayout(False)
        Me.status.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
