Partial Class frmFreqPlotter
    Inherits ZendaDor.frmDock
    Implements frmDockInterface

    Friend WithEvents mnuTransponderFreqLabelMaxMin As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTransponderFreqLabelAssBW As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTransponderSep2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuTransponderHide As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTransponderRemove As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents contextOverlap As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuOverlapFill As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOverlapBorder As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOverlapSummary As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOverlapSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuOverlapHide As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOverlapSep2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuOverlapRemove As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents il As System.Windows.Forms.ImageList
    Friend WithEvents toolDiagramTransponderData As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents splitCompatibility As System.Windows.Forms.SplitContainer
    Friend WithEvents splitMain As System.Windows.Forms.SplitContainer
    Friend WithEvents tree As ZendaDor.ctrlTreeViewExtended
    Friend WithEvents plot As ZendaDor.ctrlFreqPlotViewer
    Friend WithEvents flowLayoutTop As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents tool As System.Windows.Forms.ToolStrip
    Friend WithEvents toolAdd As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolShowData As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolOverlapsList As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents DummyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolTransponder As System.Windows.Forms.ToolStrip
    Friend WithEvents toolTransponderEdit As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolTransponderDirection As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents toolTransponderUplink As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolTransponderDownlink As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolTransponderSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolTransponderShowName As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolTransponderPos As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents toolTransponderPosAuto As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolTransponderPosUp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolTransponderPosDown As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolTransponderLabel As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents toolTransponderLabelNone As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolTransponderLabelMaxMin As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolTransponderLabelAssBW As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolTransponderSep2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolTransponderHide As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolTransponderRemove As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolDiagram As System.Windows.Forms.ToolStrip
    Friend WithEvents toolDiagramUp As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolDiagramDown As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolDiagramSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolDiagramRename As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolDiagramShowTitle As System.Windows.Forms.ToolStripButton
End Class
