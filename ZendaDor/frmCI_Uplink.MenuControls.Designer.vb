Partial Class frmCI_Uplink
    Inherits frmDock
    Implements frmDockInterface

    Friend WithEvents mnuWorstCaseESLocationCNII As ToolStripMenuItem
    Friend WithEvents mnuWorstCaseESLocationC0N0I0I As ToolStripMenuItem
    Friend WithEvents mnuWorstCaseESLocationINI As ToolStripMenuItem
    Friend WithEvents mnuWorstCaseESLocationI0N0I As ToolStripMenuItem
    Friend WithEvents mnuBestCaseESLocationI As ToolStripMenuItem
    Friend WithEvents mnuBestCaseESLocationMarginI As ToolStripMenuItem
    Friend WithEvents mnuBestCaseESLocationCII As ToolStripMenuItem
    Friend WithEvents mnuBestCaseESLocationC0I0I As ToolStripMenuItem
    Friend WithEvents mnuBestCaseESLocationCNII As ToolStripMenuItem
    Friend WithEvents mnuBestCaseESLocationC0N0I0I As ToolStripMenuItem
    Friend WithEvents mnuBestCaseESLocationINI As ToolStripMenuItem
    Friend WithEvents mnuBestCaseESLocationI0N0I As ToolStripMenuItem
    Friend WithEvents toolSep4 As ToolStripSeparator
    Friend WithEvents toolShowMap As ToolStripDropDownButton
    Friend WithEvents toolShowMapV As ToolStripMenuItem
    Friend WithEvents toolShowMapI As ToolStripMenuItem
    Friend WithEvents toolMapAutoUpdate As ToolStripButton
    Friend WithEvents toolSep5 As ToolStripSeparator
    Friend WithEvents toolReport As ToolStripSplitButton
    Friend WithEvents mnuReportDefault As ToolStripMenuItem
    Friend WithEvents mnuReportCustom As ToolStripMenuItem
    Friend WithEvents tableLayout As Windows.Forms.TableLayoutPanel
    Friend WithEvents lblCompatibility As Windows.Forms.Label
    Friend WithEvents btnCompatibilityRefresh As Windows.Forms.Button
    Friend WithEvents mnuWorstCaseESLocationTPV As Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWorstCaseESLocationTPMarginV As Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWorstCaseESLocationTPCIV As Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWorstCaseESLocationTPC0I0V As Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWorstCaseESLocationTPCNIV As Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWorstCaseESLocationTPC0N0I0V As Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWorstCaseESLocationTPINV As Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWorstCaseESLocationTPI0N0V As Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBestCaseESLocationTPV As Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBestCaseESLocationTPMarginV As Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBestCaseESLocationTPCIV As Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBestCaseESLocationTPC0I0V As Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBestCaseESLocationTPCNIV As Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBestCaseESLocationTPC0N0I0V As Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBestCaseESLocationTPINV As Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBestCaseESLocationTPI0N0V As Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWorstCaseESLocationTPI As Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWorstCaseESLocationTPMarginI As Windows.Forms.ToolStripMenuItem
End Class
