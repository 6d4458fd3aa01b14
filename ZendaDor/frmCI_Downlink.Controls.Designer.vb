Partial Class frmCI_Downlink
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
    Friend WithEvents mnuWorstCaseESLocation As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWorstCaseESLocationMargin As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWorstCaseESLocationCI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWorstCaseESLocationC0I0 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWorstCaseESLocationCNI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWorstCaseESLocationC0N0I0 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWorstCaseESLocationIN As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWorstCaseESLocationI0N0 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBestCaseESLocation As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBestCaseESLocationMargin As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBestCaseESLocationCI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBestCaseESLocationC0I0 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBestCaseESLocationCNI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBestCaseESLocationC0N0I0 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBestCaseESLocationIN As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBestCaseESLocationI0N0 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolSep4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolShowMap As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolMapAutoUpdate As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolSep5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolReport As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents mnuReportDefault As System.Windows.Forms.ToolStripMenuItem
End Class
