Partial Class frmAppendix30B_A4_Downlink
    Inherits frmDock
    Implements frmDockInterface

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
    Friend WithEvents toolShowInput As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolShowResult As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolShowBeam As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolShowFreq As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolSep3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolUseCR355ROP As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolSep6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolFindESLocation As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents mnuWorstCaseESLocation As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWorstCaseESLocationTP As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBestCaseESLocation As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBestCaseESLocationTP As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolSep4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolShowMap As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolMapAutoUpdate As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolSep5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolReport As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents mnuReportDefault As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuReportCustom As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tableLayout As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblCompatibility As System.Windows.Forms.Label
    Friend WithEvents btnCompatibilityRefresh As System.Windows.Forms.Button
    Friend WithEvents contextVictim As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuVictimReset As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents contextInterferer As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuInterfererReset As System.Windows.Forms.ToolStripMenuItem
End Class
