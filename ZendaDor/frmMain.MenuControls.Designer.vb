Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents mnuCalculationAP8Down As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCalculationAP8Up As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCalculationAP8Bi As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCalculationAP8Overall1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCalculationAP8Overall2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCalculationAP30B_A4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCalculationAP30B_A4Down As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCalculationAP30B_A4Up As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCalculationAP30B_A4Agg As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCalculationCI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCalculationCIDown As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCalculationCIUp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCalculationCIBi As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDebug As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDebugSchema As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDebugTest As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAnalysisDownPFD As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpLookupClassofStation As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpLookupCountryCodes As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpLookupNatureOfService As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpLookupPolarisation As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpLookupSatOrg As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpLookupFreqBands As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpLookupEmissDes As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpLookupRRProv As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBrowseSatellite As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBrowseUCS As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBrowseSpaceTrack As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAnalysisSep As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuAnalysisTLE As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBrowseSep3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuBrowseArt5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpContactSupport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpSep2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuReportItems As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuReportGSOSlotAnalysis As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuReportPriorityAnalysis As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuToolsItems As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuAntennaPlotter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBeamPlotter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFrequencyPlotter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuReports As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuIFICProcessing As System.Windows.Forms.ToolStripMenuItem

End Class
