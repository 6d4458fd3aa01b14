Partial Class frmCI_Uplink
    Inherits frmDock
    Implements frmDockInterface

    Friend WithEvents splitCompatibility As System.Windows.Forms.SplitContainer
    Friend WithEvents splitMain As System.Windows.Forms.SplitContainer
    Friend WithEvents splitLeft As System.Windows.Forms.SplitContainer
    Friend WithEvents splitInput As System.Windows.Forms.SplitContainer
    Friend WithEvents groupVictim As System.Windows.Forms.GroupBox
    Friend WithEvents pgInputVictim As System.Windows.Forms.PropertyGrid
    Friend WithEvents groupInterferer As System.Windows.Forms.GroupBox
    Friend WithEvents pgInputInterferer As System.Windows.Forms.PropertyGrid
    Friend WithEvents groupResult As System.Windows.Forms.GroupBox
    Friend WithEvents splitResult As System.Windows.Forms.SplitContainer
    Friend WithEvents tableResultLayout As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblResultCompatibility As System.Windows.Forms.Label
    Friend WithEvents btnResultCompatibilityRefresh As System.Windows.Forms.Button
    Friend WithEvents pgResult As System.Windows.Forms.PropertyGrid
    Friend WithEvents splitRight As System.Windows.Forms.SplitContainer
    Friend WithEvents cBeamDataViewer As ctrlBeamDataViewer
    Friend WithEvents freqPlot As ctrlFreqPlotViewer
    Friend WithEvents tool As System.Windows.Forms.ToolStrip
    Friend WithEvents toolReset As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolUndo As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolRedo As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolSep2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolSep3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolFindESLocation As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents mnuVictimES As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWorstCaseESLocationV As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWorstCaseESLocationMarginV As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWorstCaseESLocationCIV As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWorstCaseESLocationC0I0V As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWorstCaseESLocationCNIV As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWorstCaseESLocationC0N0I0V As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWorstCaseESLocationINV As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWorstCaseESLocationI0N0V As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBestCaseESLocationV As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBestCaseESLocationMarginV As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBestCaseESLocationCIV As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBestCaseESLocationC0I0V As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBestCaseESLocationCNIV As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBestCaseESLocationC0N0I0V As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBestCaseESLocationINV As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBestCaseESLocationI0N0V As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuInterfererES As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWorstCaseESLocationI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWorstCaseESLocationMarginI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWorstCaseESLocationCII As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWorstCaseESLocationC0I0I As System.Windows.Forms.ToolStripMenuItem
End Class
