Partial Class frmOptions
    Inherits frmDock
    Implements frmDockInterface

#Region " Windows Form Designer generated code "

    Friend WithEvents txtIFICLocation As TextBox
    Friend WithEvents lblBrowseIFICLocation As Label
    Friend WithEvents btnSRSBrowse As Button
    Friend WithEvents txtSRSLocation As TextBox
    Friend WithEvents lblBrowseSRSLocation As Label
    Friend WithEvents pnlBrowseTop As Panel
    Friend WithEvents lblBrowseText As Label
    Friend WithEvents lblBrowseTitle As Label
    Friend WithEvents picBrowse As PictureBox
    Friend WithEvents groupReport As GroupBox
    Friend WithEvents pnlReportingListView As Panel
    Friend WithEvents lvReport As ctrlListViewExtended
    Friend WithEvents colName As ColumnHeader
    Friend WithEvents colValue As ColumnHeader
    Friend WithEvents toolReport As ToolStrip
    Friend WithEvents toolReportAdd As ToolStripButton
    Friend WithEvents toolReportEdit As ToolStripButton
    Friend WithEvents toolReportSep As ToolStripSeparator
    Friend WithEvents toolReportRemove As ToolStripButton
    Friend WithEvents pnlReportTop As Panel
    Friend WithEvents lblReportText As Label
    Friend WithEvents lblReportTitle As Label
    Friend WithEvents picReport As PictureBox
    Friend WithEvents pnlFrequency As Panel
    Friend WithEvents pnlFrequencyTop As Panel
    Friend WithEvents lblFrequencyText As Label
    Friend WithEvents lblFrequencyTitle As Label
    Friend WithEvents picFrequency As PictureBox
    Friend WithEvents groupFreqMerged As GroupBox
    Friend WithEvents lblFreqMergeUnit As Label
    Friend WithEvents numFreqMerged As NumericUpDown
    Friend WithEvents lblFreqMergedHeader As Label
    Friend WithEvents groupFreqBand As GroupBox
    Friend WithEvents splitFreqData As SplitContainer
    Friend WithEvents lvFreq As ListView
    Friend WithEvents colFreqName As ColumnHeader
    Friend WithEvents colFreqStart As ColumnHeader
    Friend WithEvents colStopFreq As ColumnHeader
    Friend WithEvents toolFrequency As ToolStrip
    Friend WithEvents toolFreqAdd As ToolStripButton
    Friend WithEvents toolFreqEdit As ToolStripButton
    Friend WithEvents toolFreqSep1 As ToolStripSeparator
    Friend WithEvents toolFreqRemove As ToolStripButton
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents toolFreqImport As ToolStripDropDownButton
    Friend WithEvents mnuFreqImportDefault As ToolStripMenuItem
    Friend WithEvents mnuFreqImportText As ToolStripMenuItem
    Friend WithEvents freqPlot As ctrlFreqPlotViewer
    Friend WithEvents toolReportSep2 As ToolStripSeparator
    Friend WithEvents toolReportImport As ToolStripDropDownButton
    Friend WithEvents mnuReportImportDefault As ToolStripMenuItem
    Friend WithEvents mnuReportImportText As ToolStripMenuItem
    Friend WithEvents lblLicenceNote As Label
    Friend WithEvents lblLicenceIFICFullExpiry As Label
    Friend WithEvents lblLicenceIFICFullExpiryHeader As Label
    Friend WithEvents lblLicenceIFICExpiry As Label
    Friend WithEvents lblLicenceIFICExpiryHeader As Label
    Friend WithEvents lblLicenceCIFullExpiry As Label
    Friend WithEvents lblLicenceCIFullExpiryHeader As Label
    Friend WithEvents lblLicenceCIExpiry As Label
    Friend WithEvents lblLicenceCIExpiryHeader As Label

#End Region

End Class
