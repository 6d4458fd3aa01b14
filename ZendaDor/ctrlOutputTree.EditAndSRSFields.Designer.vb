Partial Class ctrlOutputTree
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents toolEdit As System.Windows.Forms.ToolStrip
    Friend WithEvents toolEditCopy As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolEditClear As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolEditSearchData As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolEditShowLabels As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolSRS As System.Windows.Forms.ToolStrip
    Friend WithEvents toolSRSSNLB As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolSNLB As System.Windows.Forms.ToolStrip
    Friend WithEvents toolSNLBNetwork As System.Windows.Forms.ToolStripButton
    Friend WithEvents tree As System.Windows.Forms.TreeView
    Friend WithEvents toolEditUndo As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolEditRedo As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolSNLC As System.Windows.Forms.ToolStrip
    Friend WithEvents toolSNLCNetwork As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolSRSSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolSRSRemove As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolSRSExport As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents toolSRSExportNew As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolSRSExportExisting As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolSRSFreq As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents toolSRSFreqDummy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolSRSBeam As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents toolSRSBeamDummy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolSRSAnalysisCI As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents toolSRSAnalysisCIDummy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents context As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuUndo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRedo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuClear As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSep2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuExport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSep3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuEditSearchData As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSendDataTo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSep4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuShowLabels As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents contextSRS As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuExportText As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExportCSV As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolEditExport As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents toolEditExportText As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolEditExportCSV As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents contextSNLB As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuSNLBDataSummary As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents contextSNLC As System.Windows.Forms.ContextMenuStrip

End Class
