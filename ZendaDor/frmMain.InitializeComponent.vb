Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DockPanelSkin1 As WeifenLuo.WinFormsUI.Docking.DockPanelSkin = New WeifenLuo.WinFormsUI.Docking.DockPanelSkin()
        Dim AutoHideStripSkin1 As WeifenLuo.WinFormsUI.Docking.AutoHideStripSkin = New WeifenLuo.WinFormsUI.Docking.AutoHideStripSkin()
        Dim DockPanelGradient1 As WeifenLuo.WinFormsUI.Docking.DockPanelGradient = New WeifenLuo.WinFormsUI.Docking.DockPanelGradient()
        Dim TabGradient1 As WeifenLuo.WinFormsUI.Docking.TabGradient = New WeifenLuo.WinFormsUI.Docking.TabGradient()
        Dim DockPaneStripSkin1 As WeifenLuo.WinFormsUI.Docking.DockPaneStripSkin = New WeifenLuo.WinFormsUI.Docking.DockPaneStripSkin()
        Dim DockPaneStripGradient1 As WeifenLuo.WinFormsUI.Docking.DockPaneStripGradient = New WeifenLuo.WinFormsUI.Docking.DockPaneStripGradient()
        Dim TabGradient2 As WeifenLuo.WinFormsUI.Docking.TabGradient = New WeifenLuo.WinFormsUI.Docking.TabGradient()
        Dim DockPanelGradient2 As WeifenLuo.WinFormsUI.Docking.DockPanelGradient = New WeifenLuo.WinFormsUI.Docking.DockPanelGradient()
        Dim TabGradient3 As WeifenLuo.WinFormsUI.Docking.TabGradient = New WeifenLuo.WinFormsUI.Docking.TabGradient()
        Dim DockPaneStripToolWindowGradient1 As WeifenLuo.WinFormsUI.Docking.DockPaneStripToolWindowGradient = New WeifenLuo.WinFormsUI.Docking.DockPaneStripToolWindowGradient()
        Dim TabGradient4 As WeifenLuo.WinFormsUI.Docking.TabGradient = New WeifenLuo.WinFormsUI.Docking.TabGradient()
        Dim TabGradient5 As WeifenLuo.WinFormsUI.Docking.TabGradient = New WeifenLuo.WinFormsUI.Docking.TabGradient()
        Dim DockPanelGradient3 As WeifenLuo.WinFormsUI.Docking.DockPanelGradient = New WeifenLuo.WinFormsUI.Docking.DockPanelGradient()
        Dim TabGradient6 As WeifenLuo.WinFormsUI.Docking.TabGradient = New WeifenLuo.WinFormsUI.Docking.TabGradient()
        Dim TabGradient7 As WeifenLuo.WinFormsUI.Docking.TabGradient = New WeifenLuo.WinFormsUI.Docking.TabGradient()
        Me.mnu = New System.Windows.Forms.MenuStrip()
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileSave = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileLoad = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileReOpen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileSep = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuFileRename = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuFileSaveLayout = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileSep2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuFileExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBrowse = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBrowseItems = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuBrowseSRS = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBrowseSRSSub1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBrowseIFIC = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBrowseIFICSub1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBrowseSPS = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBrowseSPSSub1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBrowseAP30B = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBrowseAP30BSub1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBrowseDB = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBrowseSep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuBrowseSNL = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBrowseSNLB = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBrowseSNLC = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBrowseSNLSUS = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBrowseSNLBIU = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBrowseSNLRes40 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBrowseSep2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuBrowseArt5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBrowseArt5WRC12 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBrowseArt5WRC15 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBrowseArt5WRC19 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBrowseSep3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuBrowseSatellite = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBrowseSpaceTrack = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBrowseUCS = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolBrowse = New System.Windows.Forms.ToolStripDropDownButton()
        Me.mnuAnalysis = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAnalysisItems = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuAnalysisDownPFD = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAnalysisAP8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAnalysisAP30B_A4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAnalysisCI = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAnalysisSep = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuAnalysisTLE = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCalculation = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCalculationItems = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuCalculationDownPFD = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCalculationAP8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCalculationAP8Down = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCalculationAP8Up = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCalculationAP8Bi = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCalculationAP8Overall1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCalculationAP8Overall2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCalculationAP30B_A4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCalculationAP30B_A4Down = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCalculationAP30B_A4Up = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCalculationAP30B_A4Agg = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCalculationCI = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCalculationCIDown = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCalculationCIUp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCalculationCIBi = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTools = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuToolsItems = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuAntennaPlotter = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBeamPlotter = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFrequencyPlotter = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuReports = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuReportItems = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuReportCoordinationAnalysis = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuReportGSOSlotAnalysis = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuReportPriorityAnalysis = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuReportRegulatoryAnalysis = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolReports = New System.Windows.Forms.ToolStripDropDownButton()
        Me.mnuIFICProcessing = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuToolsSep2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuOptions = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpViewHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpLookup = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpLookupAdminNames = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpLookupClassofStation = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpLookupCountryCodes = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpLookupEmissDes = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpLookupFreqBands = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpLookupNatureOfService = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpLookupPolarisation = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpLookupRRProv = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpLookupSatOrg = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpSep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuHelpContactSupport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpSep2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuHelpAbout = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDebug = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDebugSchema = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDebugTest = New System.Windows.Forms.ToolStripMenuItem()
        Me.tool = New System.Windows.Forms.ToolStrip()
        Me.toolFileSave = New System.Windows.Forms.ToolStripButton()
        Me.toolFileLoad = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolFileRename = New System.Windows.Forms.ToolStripButton()
        Me.toolFileSep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolFileSaveLayout = New System.Windows.Forms.ToolStripButton()
        Me.toolSep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolSep2 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolAntennaPlotter = New System.Windows.Forms.ToolStripButton()
        Me.toolBeamPlotter = New System.Windows.Forms.ToolStripButton()
        Me.toolFrequencyPlotter = New System.Windows.Forms.ToolStripButton()
        Me.toolIFICProcessing = New System.Windows.Forms.ToolStripButton()
        Me.toolSep3 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolOptions = New System.Windows.Forms.ToolStripButton()
        Me.toolSep4 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolHelp = New System.Windows.Forms.ToolStripButton()
        Me.dockPanel = New WeifenLuo.WinFormsUI.Docking.DockPanel()
        Me.mnuBrowseArt5WRC23 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu.SuspendLayout()
        Me.mnuBrowseItems.SuspendLayout()
        Me.mnuAnalysisItems.SuspendLayout()
        Me.mnuCalculationItems.SuspendLayout()
        Me.mnuToolsItems.SuspendLayout()
        Me.mnuReportItems.SuspendLayout()
        Me.tool.SuspendLayout()
        Me.SuspendLayout()
        '
        'mnu
        '
        Me.mnu.GripMargin = New System.Windows.Forms.Padding(2, 2, 0, 2)
        Me.mnu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuBrowse, Me.mnuAnalysis, Me.mnuCalculation, Me.mnuTools, Me.mnuHelp, Me.mnuDebug})
        Me.mnu.Location = New System.Drawing.Point(0, 0)
        Me.mnu.Name = "mnu"
        Me.mnu.Size = New System.Drawing.Size(1083, 35)
        Me.mnu.TabIndex = 0
        Me.mnu.Text = "MenuStrip1"
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFileSave, Me.mnuFileLoad, Me.mnuFileReOpen, Me.mnuFileSep, Me.mnuFileRename, Me.ToolStripMenuItem1, Me.mnuFileSaveLayout, Me.mnuFileSep2, Me.mnuFileExit})
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Size = New System.Drawing.Size(54, 29)
        Me.mnuFile.Text = "File"
        '
        'mnuFileSave
        '
        Me.mnuFileSave.Image = My.Resources.Resources.tab_save
        Me.mnuFileSave.Name = "mnuFileSave"
        Me.mnuFileSave.Size = New System.Drawing.Size(265, 34)
        Me.mnuFileSave.Text = "Save Tab"
        '
        'mnuFileLoad
        '
        Me.mnuFileLoad.Image = My.Resources.Resources.tab_open
        Me.mnuFileLoad.Name = "mnuFileLoad"
        Me.mnuFileLoad.Size = New System.Drawing.Size(265, 34)
        Me.mnuFileLoad.Text = "Load Tab"
        '
        'mnuFileReOpen
        '
        Me.mnuFileReOpen.Name = "mnuFileReOpen"
        Me.mnuFileReOpen.Size = New System.Drawing.Size(265, 34)
        Me.mnuFileReOpen.Text = "Reopen Closed Tab"
        '
        'mnuFileSep
        '
        Me.mnuFileSep.Name = "mnuFileSep"
        Me.mnuFileSep.Size = New System.Drawing.Size(262, 6)
        '
        'mnuFileRename
        '
        Me.mnuFileRename.Image = My.Resources.Resources.rename
        Me.mnuFileRename.Name = "mnuFileRename"
        Me.mnuFileRename.Size = New System.Drawing.Size(265, 34)
        Me.mnuFileRename.Text = "Rename"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(262, 6)
        '
        'mnuFileSaveLayout
        '
        Me.mnuFileSaveLayout.Image = My.Resources.Resources.tab_savelayout
        Me.mnuFileSaveLayout.Name = "mnuFileSaveLayout"
        Me.mnuFileSaveLayout.Size = New System.Drawing.Size(265, 34)
        Me.mnuFileSaveLayout.Text = "Save Layout"
        '
        'mnuFileSep2
        '
        Me.mnuFileSep2.Name = "mnuFileSep2"
        Me.mnuFileSep2.Size = New System.Drawing.Size(262, 6)
        '
        'mnuFileExit
        '
        Me.mnuFileExit.Name = "mnuFileExit"
        Me.mnuFileExit.Size = New System.Drawing.Size(265, 34)
        Me.mnuFileExit.Text = "Exit"
        '
        'mnuBrowse
        '
        Me.mnuBrowse.DropDown = Me.mnuBrowseItems
        Me.mnuBrowse.Image = My.Resources.Resources.database_browse
        Me.mnuBrowse.Name = "mnuBrowse"
        Me.mnuBrowse.Size = New System.Drawing.Size(109, 29)
        Me.mnuBrowse.Text = "Browse"
        '
        'mnuBrowseItems
        '
        Me.mnuBrowseItems.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuBrowseSRS, Me.mnuBrowseIFIC, Me.mnuBrowseSPS, Me.mnuBrowseAP30B, Me.mnuBrowseDB, Me.mnuBrowseSep1, Me.mnuBrowseSNL, Me.mnuBrowseSep2, Me.mnuBrowseArt5, Me.mnuBrowseSep3, Me.mnuBrowseSatellite})
        Me.mnuBrowseItems.Name = "ContextMenuStrip1"
        Me.mnuBrowseItems.OwnerItem = Me.mnuBrowse
        Me.mnuBrowseItems.Size = New System.Drawing.Size(343, 311)
        '
        'mnuBrowseSRS
        '
        Me.mnuBrowseSRS.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuBrowseSRSSub1})
        Me.mnuBrowseSRS.Name = "mnuBrowseSRS"
        Me.mnuBrowseSRS.Size = New System.Drawing.Size(342, 32)
        Me.mnuBrowseSRS.Text = "SRS"
        '
        'mnuBrowseSRSSub1
        '
        Me.mnuBrowseSRSSub1.Name = "mnuBrowseSRSSub1"
        Me.mnuBrowseSRSSub1.Size = New System.Drawing.Size(189, 34)
        Me.mnuBrowseSRSSub1.Text = "<empty>"
        '
        'mnuBrowseIFIC
        '
        Me.mnuBrowseIFIC.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuBrowseIFICSub1})
        Me.mnuBrowseIFIC.Name = "mnuBrowseIFIC"
        Me.mnuBrowseIFIC.Size = New System.Drawing.Size(342, 32)
        Me.mnuBrowseIFIC.Text = "IFIC"
        '
        'mnuBrowseIFICSub1
        '
        Me.mnuBrowseIFICSub1.Name = "mnuBrowseIFICSub1"
        Me.mnuBrowseIFICSub1.Size = New System.Drawing.Size(189, 34)
        Me.mnuBrowseIFICSub1.Text = "<empty>"
        '
        'mnuBrowseSPS
        '
        Me.mnuBrowseSPS.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuBrowseSPSSub1})
        Me.mnuBrowseSPS.Name = "mnuBrowseSPS"
        Me.mnuBrowseSPS.Size = New System.Drawing.Size(342, 32)
        Me.mnuBrowseSPS.Text = "SPS"
        '
        'mnuBrowseSPSSub1
        '
        Me.mnuBrowseSPSSub1.Name = "mnuBrowseSPSSub1"
        Me.mnuBrowseSPSSub1.Size = New System.Drawing.Size(189, 34)
        Me.mnuBrowseSPSSub1.Text = "<empty>"
        '
        'mnuBrowseAP30B
        '
        Me.mnuBrowseAP30B.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuBrowseAP30BSub1})
        Me.mnuBrowseAP30B.Name = "mnuBrowseAP30B"
        Me.mnuBrowseAP30B.Size = New System.Drawing.Size(342, 32)
        Me.mnuBrowseAP30B.Text = "AP30B"
        '
        'mnuBrowseAP30BSub1
        '
        Me.mnuBrowseAP30BSub1.Name = "mnuBrowseAP30BSub1"
        Me.mnuBrowseAP30BSub1.Size = New System.Drawing.Size(189, 34)
        Me.mnuBrowseAP30BSub1.Text = "<empty>"
        '
        'mnuBrowseDB
        '
        Me.mnuBrowseDB.Name = "mnuBrowseDB"
        Me.mnuBrowseDB.Size = New System.Drawing.Size(342, 32)
        Me.mnuBrowseDB.Text = "Other Database"
        '
        'mnuBrowseSep1
        '
        Me.mnuBrowseSep1.Name = "mnuBrowseSep1"
        Me.mnuBrowseSep1.Size = New System.Drawing.Size(339, 6)
        '
        'mnuBrowseSNL
        '
        Me.mnuBrowseSNL.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuBrowseSNLB, Me.mnuBrowseSNLC, Me.mnuBrowseSNLSUS, Me.mnuBrowseSNLBIU, Me.mnuBrowseSNLRes40})
        Me.mnuBrowseSNL.Name = "mnuBrowseSNL"
        Me.mnuBrowseSNL.Size = New System.Drawing.Size(342, 32)
        Me.mnuBrowseSNL.Text = "ITU Space Network List"
        '
        'mnuBrowseSNLB
        '
        Me.mnuBrowseSNLB.Image = My.Resources.Resources.database_snlb
        Me.mnuBrowseSNLB.Name = "mnuBrowseSNLB"
        Me.mnuBrowseSNLB.Size = New System.Drawing.Size(287, 34)
        Me.mnuBrowseSNLB.Text = "SNL Part-B"
        '
        'mnuBrowseSNLC
        '
        Me.mnuBrowseSNLC.Image = My.Resources.Resources.database_snlc
        Me.mnuBrowseSNLC.Name = "mnuBrowseSNLC"
        Me.mnuBrowseSNLC.Size = New System.Drawing.Size(287, 34)
        Me.mnuBrowseSNLC.Text = "SNL Part C"
        Me.mnuBrowseSNLC.Visible = False
        '
        'mnuBrowseSNLSUS
        '
        Me.mnuBrowseSNLSUS.Image = My.Resources.Resources.database_snlsus
        Me.mnuBrowseSNLSUS.Name = "mnuBrowseSNLSUS"
        Me.mnuBrowseSNLSUS.Size = New System.Drawing.Size(287, 34)
        Me.mnuBrowseSNLSUS.Text = "SNL Suspension"
        '
        'mnuBrowseSNLBIU
        '
        Me.mnuBrowseSNLBIU.Image = My.Resources.Resources.database_snlbiu
        Me.mnuBrowseSNLBIU.Name = "mnuBrowseSNLBIU"
        Me.mnuBrowseSNLBIU.Size = New System.Drawing.Size(287, 34)
        Me.mnuBrowseSNLBIU.Text = "SNL Bringing Into Use"
        '
        'mnuBrowseSNLRes40
        '
        Me.mnuBrowseSNLRes40.Image = My.Resources.Resources.database_snlres40
        Me.mnuBrowseSNLRes40.Name = "mnuBrowseSNLRes40"
        Me.mnuBrowseSNLRes40.Size = New System.Drawing.Size(287, 34)
        Me.mnuBrowseSNLRes40.Text = "SNL Resolution 40"
        '
        'mnuBrowseSep2
        '
        Me.mnuBrowseSep2.Name = "mnuBrowseSep2"
        Me.mnuBrowseSep2.Size = New System.Drawing.Size(339, 6)
        '
        'mnuBrowseArt5
        '
        Me.mnuBrowseArt5.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuBrowseArt5WRC12, Me.mnuBrowseArt5WRC15, Me.mnuBrowseArt5WRC19, Me.mnuBrowseArt5WRC23})
        Me.mnuBrowseArt5.Image = My.Resources.Resources.database_art5
        Me.mnuBrowseArt5.Name = "mnuBrowseArt5"
        Me.mnuBrowseArt5.Size = New System.Drawing.Size(342, 32)
        Me.mnuBrowseArt5.Text = "Article 5 Database"
        '
        'mnuBrowseArt5WRC12
        '
        Me.mnuBrowseArt5WRC12.Name = "mnuBrowseArt5WRC12"
        Me.mnuBrowseArt5WRC12.Size = New System.Drawing.Size(270, 34)
        Me.mnuBrowseArt5WRC12.Text = "WRC12"
        '
        'mnuBrowseArt5WRC15
        '
        Me.mnuBrowseArt5WRC15.Name = "mnuBrowseArt5WRC15"
        Me.mnuBrowseArt5WRC15.Size = New System.Drawing.Size(270, 34)
        Me.mnuBrowseArt5WRC15.Text = "WRC15"
        '
        'mnuBrowseArt5WRC19
        '
        Me.mnuBrowseArt5WRC19.Name = "mnuBrowseArt5WRC19"
        Me.mnuBrowseArt5WRC19.Size = New System.Drawing.Size(270, 34)
        Me.mnuBrowseArt5WRC19.Text = "WRC19"
        '
        'mnuBrowseSep3
        '
        Me.mnuBrowseSep3.Name = "mnuBrowseSep3"
        Me.mnuBrowseSep3.Size = New System.Drawing.Size(339, 6)
        '
        'mnuBrowseSatellite
        '
        Me.mnuBrowseSatellite.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuBrowseSpaceTrack, Me.mnuBrowseUCS})
        Me.mnuBrowseSatellite.Image = My.Resources.Resources.database_realworld
        Me.mnuBrowseSatellite.Name = "mnuBrowseSatellite"
        Me.mnuBrowseSatellite.Size = New System.Drawing.Size(342, 32)
        Me.mnuBrowseSatellite.Text = "Real World Satellite Information"
        '
        'mnuBrowseSpaceTrack
        '
        Me.mnuBrowseSpaceTrack.Image = My.Resources.Resources.database_st
        Me.mnuBrowseSpaceTrack.Name = "mnuBrowseSpaceTrack"
        Me.mnuBrowseSpaceTrack.Size = New System.Drawing.Size(292, 34)
        Me.mnuBrowseSpaceTrack.Text = "Space-Track Database"
        '
        'mnuBrowseUCS
        '
        Me.mnuBrowseUCS.Image = My.Resources.Resources.database_ucs
        Me.mnuBrowseUCS.Name = "mnuBrowseUCS"
        Me.mnuBrowseUCS.Size = New System.Drawing.Size(292, 34)
        Me.mnuBrowseUCS.Text = "UCS Satellite Database"
        '
        'toolBrowse
        '
        Me.toolBrowse.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolBrowse.DropDown = Me.mnuBrowseItems
        Me.toolBrowse.Image = My.Resources.Resources.database_browse
        Me.toolBrowse.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolBrowse.Name = "toolBrowse"
        Me.toolBrowse.Size = New System.Drawing.Size(42, 28)
        Me.toolBrowse.Text = "Browse"
        '
        'mnuAnalysis
        '
        Me.mnuAnalysis.DropDown = Me.mnuAnalysisItems
        Me.mnuAnalysis.Image = My.Resources.Resources.analysis
        Me.mnuAnalysis.Name = "mnuAnalysis"
        Me.mnuAnalysis.Size = New System.Drawing.Size(116, 29)
        Me.mnuAnalysis.Text = "Analysis"
        '
        'mnuAnalysisItems
        '
        Me.mnuAnalysisItems.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAnalysisDownPFD, Me.mnuAnalysisAP8, Me.mnuAnalysisAP30B_A4, Me.mnuAnalysisCI, Me.mnuAnalysisSep, Me.mnuAnalysisTLE})
        Me.mnuAnalysisItems.Name = "mnuAnalysisItems"
        Me.mnuAnalysisItems.OwnerItem = Me.mnuAnalysis
        Me.mnuAnalysisItems.Size = New System.Drawing.Size(273, 170)
        '
        'mnuAnalysisDownPFD
        '
        Me.mnuAnalysisDownPFD.Image = My.Resources.Resources.analysis_pfd_downlink
        Me.mnuAnalysisDownPFD.Name = "mnuAnalysisDownPFD"
        Me.mnuAnalysisDownPFD.Size = New System.Drawing.Size(272, 32)
        Me.mnuAnalysisDownPFD.Text = "Downlink PFD"
        '
        'mnuAnalysisAP8
        '
        Me.mnuAnalysisAP8.Image = My.Resources.Resources.analysis_ap8
        Me.mnuAnalysisAP8.Name = "mnuAnalysisAP8"
        Me.mnuAnalysisAP8.Size = New System.Drawing.Size(272, 32)
        Me.mnuAnalysisAP8.Text = "Appendix 8"
        '
        'mnuAnalysisAP30B_A4
        '
        Me.mnuAnalysisAP30B_A4.Image = My.Resources.Resources.analysis_ap30b
        Me.mnuAnalysisAP30B_A4.Name = "mnuAnalysisAP30B_A4"
        Me.mnuAnalysisAP30B_A4.Size = New System.Drawing.Size(272, 32)
        Me.mnuAnalysisAP30B_A4.Text = "Appendix 30B Annex 4"
        '
        'mnuAnalysisCI
        '
        Me.mnuAnalysisCI.Image = My.Resources.Resources.analysis_ci
        Me.mnuAnalysisCI.Name = "mnuAnalysisCI"
        Me.mnuAnalysisCI.Size = New System.Drawing.Size(272, 32)
        Me.mnuAnalysisCI.Text = "C/I"
        '
        'mnuAnalysisSep
        '
        Me.mnuAnalysisSep.Name = "mnuAnalysisSep"
        Me.mnuAnalysisSep.Size = New System.Drawing.Size(269, 6)
        '
        'mnuAnalysisTLE
        '
        Me.mnuAnalysisTLE.Image = My.Resources.Resources.analysis_tle
        Me.mnuAnalysisTLE.Name = "mnuAnalysisTLE"
        Me.mnuAnalysisTLE.Size = New System.Drawing.Size(272, 32)
        Me.mnuAnalysisTLE.Text = "TLE"
        '
        'mnuCalculation
        '
        Me.mnuCalculation.DropDown = Me.mnuCalculationItems
        Me.mnuCalculation.Image = My.Resources.Resources.calculation
        Me.mnuCalculation.Name = "mnuCalculation"
        Me.mnuCalculation.Size = New System.Drawing.Size(138, 29)
        Me.mnuCalculation.Text = "Calculation"
        '
        'mnuCalculationItems
        '
        Me.mnuCalculationItems.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCalculationDownPFD, Me.mnuCalculationAP8, Me.mnuCalculationAP30B_A4, Me.mnuCalculationCI})
        Me.mnuCalculationItems.Name = "mnuCalculationItems"
        Me.mnuCalculationItems.OwnerItem = Me.mnuCalculation
        Me.mnuCalculationItems.Size = New System.Drawing.Size(265, 132)
        '
        'mnuCalculationDownPFD
        '
        Me.mnuCalculationDownPFD.Name = "mnuCalculationDownPFD"
        Me.mnuCalculationDownPFD.Size = New System.Drawing.Size(264, 32)
        Me.mnuCalculationDownPFD.Text = "Downlink PFD"
        '
        'mnuCalculationAP8
        '
        Me.mnuCalculationAP8.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCalculationAP8Down, Me.mnuCalculationAP8Up, Me.mnuCalculationAP8Bi, Me.mnuCalculationAP8Overall1, Me.mnuCalculationAP8Overall2})
        Me.mnuCalculationAP8.Name = "mnuCalculationAP8"
        Me.mnuCalculationAP8.Size = New System.Drawing.Size(264, 32)
        Me.mnuCalculationAP8.Text = "Appendix 8"
        '
        'mnuCalculationAP8Down
        '
        Me.mnuCalculationAP8Down.Name = "mnuCalculationAP8Down"
        Me.mnuCalculationAP8Down.Size = New System.Drawing.Size(236, 34)
        Me.mnuCalculationAP8Down.Text = "Downlink"
        '
        'mnuCalculationAP8Up
        '
        Me.mnuCalculationAP8Up.Name = "mnuCalculationAP8Up"
        Me.mnuCalculationAP8Up.Size = New System.Drawing.Size(236, 34)
        Me.mnuCalculationAP8Up.Text = "Uplink"
        '
        'mnuCalculationAP8Bi
        '
        Me.mnuCalculationAP8Bi.Name = "mnuCalculationAP8Bi"
        Me.mnuCalculationAP8Bi.Size = New System.Drawing.Size(236, 34)
        Me.mnuCalculationAP8Bi.Text = "Bidirectional"
        '
        'mnuCalculationAP8Overall1
        '
        Me.mnuCalculationAP8Overall1.Name = "mnuCalculationAP8Overall1"
        Me.mnuCalculationAP8Overall1.Size = New System.Drawing.Size(236, 34)
        Me.mnuCalculationAP8Overall1.Text = "Overall (Case I)"
        '
        'mnuCalculationAP8Overall2
        '
        Me.mnuCalculationAP8Overall2.Name = "mnuCalculationAP8Overall2"
        Me.mnuCalculationAP8Overall2.Size = New System.Drawing.Size(236, 34)
        Me.mnuCalculationAP8Overall2.Text = "Overall (Case II)"
        '
        'mnuCalculationAP30B_A4
        '
        Me.mnuCalculationAP30B_A4.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCalculationAP30B_A4Down, Me.mnuCalculationAP30B_A4Up, Me.mnuCalculationAP30B_A4Agg})
        Me.mnuCalculationAP30B_A4.Name = "mnuCalculationAP30B_A4"
        Me.mnuCalculationAP30B_A4.Size = New System.Drawing.Size(264, 32)
        Me.mnuCalculationAP30B_A4.Text = "Appendix 30B Annex 4"
        '
        'mnuCalculationAP30B_A4Down
        '
        Me.mnuCalculationAP30B_A4Down.Name = "mnuCalculationAP30B_A4Down"
        Me.mnuCalculationAP30B_A4Down.Size = New System.Drawing.Size(198, 34)
        Me.mnuCalculationAP30B_A4Down.Text = "Downlink"
        '
        'mnuCalculationAP30B_A4Up
        '
        Me.mnuCalculationAP30B_A4Up.Name = "mnuCalculationAP30B_A4Up"
        Me.mnuCalculationAP30B_A4Up.Size = New System.Drawing.Size(198, 34)
        Me.mnuCalculationAP30B_A4Up.Text = "Uplink"
        '
        'mnuCalculationAP30B_A4Agg
        '
        Me.mnuCalculationAP30B_A4Agg.Name = "mnuCalculationAP30B_A4Agg"
        Me.mnuCalculationAP30B_A4Agg.Size = New System.Drawing.Size(198, 34)
        Me.mnuCalculationAP30B_A4Agg.Text = "Aggregate"
        '
        'mnuCalculationCI
        '
        Me.mnuCalculationCI.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCalculationCIDown, Me.mnuCalculationCIUp, Me.mnuCalculationCIBi})
        Me.mnuCalculationCI.Name = "mnuCalculationCI"
        Me.mnuCalculationCI.Size = New System.Drawing.Size(264, 32)
        Me.mnuCalculationCI.Text = "C/I"
        '
        'mnuCalculationCIDown
        '
        Me.mnuCalculationCIDown.Name = "mnuCalculationCIDown"
        Me.mnuCalculationCIDown.Size = New System.Drawing.Size(210, 34)
        Me.mnuCalculationCIDown.Text = "Downlink"
        '
        'mnuCalculationCIUp
        '
        Me.mnuCalculationCIUp.Name = "mnuCalculationCIUp"
        Me.mnuCalculationCIUp.Size = New System.Drawing.Size(210, 34)
        Me.mnuCalculationCIUp.Text = "Uplink"
        '
        'mnuCalculationCIBi
        '
        Me.mnuCalculationCIBi.Name = "mnuCalculationCIBi"
        Me.mnuCalculationCIBi.Size = New System.Drawing.Size(210, 34)
        Me.mnuCalculationCIBi.Text = "Bidirectional"
        '
        'mnuTools
        '
        Me.mnuTools.DropDown = Me.mnuToolsItems
        Me.mnuTools.Image = My.Resources.Resources.gears3
        Me.mnuTools.Name = "mnuTools"
        Me.mnuTools.Size = New System.Drawing.Size(93, 29)
        Me.mnuTools.Text = "Tools"
        '
        'mnuToolsItems
        '
        Me.mnuToolsItems.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAntennaPlotter, Me.mnuBeamPlotter, Me.mnuFrequencyPlotter, Me.mnuReports, Me.mnuIFICProcessing, Me.mnuToolsSep2, Me.mnuOptions})
        Me.mnuToolsItems.Name = "mnuCalculationItems"
        Me.mnuToolsItems.OwnerItem = Me.mnuTools
        Me.mnuToolsItems.Size = New System.Drawing.Size(231, 202)
        '
        'mnuAntennaPlotter
        '
        Me.mnuAntennaPlotter.Image = My.Resources.Resources.es_antenna
        Me.mnuAntennaPlotter.Name = "mnuAntennaPlotter"
        Me.mnuAntennaPlotter.Size = New System.Drawing.Size(230, 32)
        Me.mnuAntennaPlotter.Text = "Antenna Plotter"
        '
        'mnuBeamPlotter
        '
        Me.mnuBeamPlotter.Image = My.Resources.Resources.beam
        Me.mnuBeamPlotter.Name = "mnuBeamPlotter"
        Me.mnuBeamPlotter.Size = New System.Drawing.Size(230, 32)
        Me.mnuBeamPlotter.Text = "Beam Plotter"
        '
        'mnuFrequencyPlotter
        '
        Me.mnuFrequencyPlotter.Image = My.Resources.Resources.freq_transponders
        Me.mnuFrequencyPlotter.Name = "mnuFrequencyPlotter"
        Me.mnuFrequencyPlotter.Size = New System.Drawing.Size(230, 32)
        Me.mnuFrequencyPlotter.Text = "Frequency Plotter"
        '
        'mnuReports
        '
        Me.mnuReports.DropDown = Me.mnuReportItems
        Me.mnuReports.Image = My.Resources.Resources.report
        Me.mnuReports.Name = "mnuReports"
        Me.mnuReports.Size = New System.Drawing.Size(230, 32)
        Me.mnuReports.Text = "Reports"
        '
        'mnuReportItems
        '
        Me.mnuReportItems.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuReportCoordinationAnalysis, Me.mnuReportGSOSlotAnalysis, Me.mnuReportPriorityAnalysis, Me.mnuReportRegulatoryAnalysis})
        Me.mnuReportItems.Name = "mnuCalculationItems"
        Me.mnuReportItems.OwnerItem = Me.mnuReports
        Me.mnuReportItems.Size = New System.Drawing.Size(336, 132)
        '
        'mnuReportCoordinationAnalysis
        '
        Me.mnuReportCoordinationAnalysis.Name = "mnuReportCoordinationAnalysis"
        Me.mnuReportCoordinationAnalysis.Size = New System.Drawing.Size(335, 32)
        Me.mnuReportCoordinationAnalysis.Text = "Coordination Analysis"
        '
        'mnuReportGSOSlotAnalysis
        '
        Me.mnuReportGSOSlotAnalysis.Name = "mnuReportGSOSlotAnalysis"
        Me.mnuReportGSOSlotAnalysis.Size = New System.Drawing.Size(335, 32)
        Me.mnuReportGSOSlotAnalysis.Text = "GSO Slot Analysis"
        '
        'mnuReportPriorityAnalysis
        '
        Me.mnuReportPriorityAnalysis.Name = "mnuReportPriorityAnalysis"
        Me.mnuReportPriorityAnalysis.Size = New System.Drawing.Size(335, 32)
        Me.mnuReportPriorityAnalysis.Text = "Priority Analysis"
        '
        'mnuReportRegulatoryAnalysis
        '
        Me.mnuReportRegulatoryAnalysis.Name = "mnuReportRegulatoryAnalysis"
        Me.mnuReportRegulatoryAnalysis.Size = New System.Drawing.Size(335, 32)
        Me.mnuReportRegulatoryAnalysis.Text = "GSO/NGSO Regulatory Analysis"
        '
        'toolReports
        '
        Me.toolReports.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolReports.DropDown = Me.mnuReportItems
        Me.toolReports.Image = My.Resources.Resources.report
        Me.toolReports.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolReports.Name = "toolReports"
        Me.toolReports.Size = New System.Drawing.Size(42, 28)
        Me.toolReports.Text = "Reports"
        Me.toolReports.ToolTipText = "Reports"
        '
        'mnuIFICProcessing
        '
        Me.mnuIFICProcessing.Image = My.Resources.Resources.ific
        Me.mnuIFICProcessing.Name = "mnuIFICProcessing"
        Me.mnuIFICProcessing.Size = New System.Drawing.Size(230, 32)
        Me.mnuIFICProcessing.Text = "IFIC Processing"
        '
        'mnuToolsSep2
        '
        Me.mnuToolsSep2.Name = "mnuToolsSep2"
        Me.mnuToolsSep2.Size = New System.Drawing.Size(227, 6)
        '
        'mnuOptions
        '
        Me.mnuOptions.Image = My.Resources.Resources.options
        Me.mnuOptions.Name = "mnuOptions"
        Me.mnuOptions.Size = New System.Drawing.Size(230, 32)
        Me.mnuOptions.Text = "Options"
        '
        'mnuHelp
        '
        Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHelpViewHelp, Me.mnuHelpLookup, Me.mnuHelpSep1, Me.mnuHelpContactSupport, Me.mnuHelpSep2, Me.mnuHelpAbout})
        Me.mnuHelp.Image = My.Resources.Resources.help
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Size = New System.Drawing.Size(89, 29)
        Me.mnuHelp.Text = "Help"
        '
        'mnuHelpViewHelp
        '
        Me.mnuHelpViewHelp.Image = My.Resources.Resources.help
        Me.mnuHelpViewHelp.Name = "mnuHelpViewHelp"
        Me.mnuHelpViewHelp.Size = New System.Drawing.Size(257, 34)
        Me.mnuHelpViewHelp.Text = "View Help"
        '
        'mnuHelpLookup
        '
        Me.mnuHelpLookup.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHelpLookupAdminNames, Me.mnuHelpLookupClassofStation, Me.mnuHelpLookupCountryCodes, Me.mnuHelpLookupEmissDes, Me.mnuHelpLookupFreqBands, Me.mnuHelpLookupNatureOfService, Me.mnuHelpLookupPolarisation, Me.mnuHelpLookupRRProv, Me.mnuHelpLookupSatOrg})
        Me.mnuHelpLookup.Image = My.Resources.Resources.lookup
        Me.mnuHelpLookup.Name = "mnuHelpLookup"
        Me.mnuHelpLookup.Size = New System.Drawing.Size(257, 34)
        Me.mnuHelpLookup.Text = "Lookup Tables"
        '
        'mnuHelpLookupAdminNames
        '
        Me.mnuHelpLookupAdminNames.Name = "mnuHelpLookupAdminNames"
        Me.mnuHelpLookupAdminNames.Size = New System.Drawing.Size(331, 34)
        Me.mnuHelpLookupAdminNames.Text = "Administration Names"
        '
        'mnuHelpLookupClassofStation
        '
        Me.mnuHelpLookupClassofStation.Name = "mnuHelpLookupClassofStation"
        Me.mnuHelpLookupClassofStation.Size = New System.Drawing.Size(331, 34)
        Me.mnuHelpLookupClassofStation.Text = "Class of Station Codes"
        '
        'mnuHelpLookupCountryCodes
        '
        Me.mnuHelpLookupCountryCodes.Name = "mnuHelpLookupCountryCodes"
        Me.mnuHelpLookupCountryCodes.Size = New System.Drawing.Size(331, 34)
        Me.mnuHelpLookupCountryCodes.Text = "Country Codes"
        '
        'mnuHelpLookupEmissDes
        '
        Me.mnuHelpLookupEmissDes.Name = "mnuHelpLookupEmissDes"
        Me.mnuHelpLookupEmissDes.Size = New System.Drawing.Size(331, 34)
        Me.mnuHelpLookupEmissDes.Text = "Emission Designation"
        '
        'mnuHelpLookupFreqBands
        '
        Me.mnuHelpLookupFreqBands.Name = "mnuHelpLookupFreqBands"
        Me.mnuHelpLookupFreqBands.Size = New System.Drawing.Size(331, 34)
        Me.mnuHelpLookupFreqBands.Text = "Frequency Bands"
        '
        'mnuHelpLookupNatureOfService
        '
        Me.mnuHelpLookupNatureOfService.Name = "mnuHelpLookupNatureOfService"
        Me.mnuHelpLookupNatureOfService.Size = New System.Drawing.Size(331, 34)
        Me.mnuHelpLookupNatureOfService.Text = "Nature of Service Codes"
        '
        'mnuHelpLookupPolarisation
        '
        Me.mnuHelpLookupPolarisation.Name = "mnuHelpLookupPolarisation"
        Me.mnuHelpLookupPolarisation.Size = New System.Drawing.Size(331, 34)
        Me.mnuHelpLookupPolarisation.Text = "Polarisation Codes"
        '
        'mnuHelpLookupRRProv
        '
        Me.mnuHelpLookupRRProv.Name = "mnuHelpLookupRRProv"
        Me.mnuHelpLookupRRProv.Size = New System.Drawing.Size(331, 34)
        Me.mnuHelpLookupRRProv.Text = "RR Coordination Provisions"
        '
        'mnuHelpLookupSatOrg
        '
        Me.mnuHelpLookupSatOrg.Name = "mnuHelpLookupSatOrg"
        Me.mnuHelpLookupSatOrg.Size = New System.Drawing.Size(331, 34)
        Me.mnuHelpLookupSatOrg.Text = "Satellite Organisations"
        '
        'mnuHelpSep1
        '
        Me.mnuHelpSep1.Name = "mnuHelpSep1"
        Me.mnuHelpSep1.Size = New System.Drawing.Size(254, 6)
        '
        'mnuHelpContactSupport
        '
        Me.mnuHelpContactSupport.Image = My.Resources.Resources.support
        Me.mnuHelpContactSupport.Name = "mnuHelpContactSupport"
        Me.mnuHelpContactSupport.Size = New System.Drawing.Size(257, 34)
        Me.mnuHelpContactSupport.Text = "Contact Support..."
        '
        'mnuHelpSep2
        '
        Me.mnuHelpSep2.Name = "mnuHelpSep2"
        Me.mnuHelpSep2.Size = New System.Drawing.Size(254, 6)
        '
        'mnuHelpAbout
        '
        Me.mnuHelpAbout.Name = "mnuHelpAbout"
        Me.mnuHelpAbout.Size = New System.Drawing.Size(257, 34)
        Me.mnuHelpAbout.Text = "About"
        '
        'mnuDebug
        '
        Me.mnuDebug.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDebugSchema, Me.mnuDebugTest})
        Me.mnuDebug.Name = "mnuDebug"
        Me.mnuDebug.Size = New System.Drawing.Size(82, 29)
        Me.mnuDebug.Text = "Debug"
        Me.mnuDebug.Visible = False
        '
        'mnuDebugSchema
        '
        Me.mnuDebugSchema.Name = "mnuDebugSchema"
        Me.mnuDebugSchema.Size = New System.Drawing.Size(255, 34)
        Me.mnuDebugSchema.Text = "Database Schema"
        '
        'mnuDebugTest
        '
        Me.mnuDebugTest.Name = "mnuDebugTest"
        Me.mnuDebugTest.Size = New System.Drawing.Size(255, 34)
        Me.mnuDebugTest.Text = "Test"
        '
        'tool
        '
        Me.tool.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tool.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolFileSave, Me.toolFileLoad, Me.ToolStripSeparator1, Me.toolFileRename, Me.toolFileSep1, Me.toolFileSaveLayout, Me.toolSep1, Me.toolBrowse, Me.toolSep2, Me.toolAntennaPlotter, Me.toolBeamPlotter, Me.toolFrequencyPlotter, Me.toolReports, Me.toolIFICProcessing, Me.toolSep3, Me.toolOptions, Me.toolSep4, Me.toolHelp})
        Me.tool.Location = New System.Drawing.Point(0, 35)
        Me.tool.Name = "tool"
        Me.tool.Size = New System.Drawing.Size(1083, 33)
        Me.tool.TabIndex = 1
        Me.tool.Text = "ToolStrip1"
        '
        'toolFileSave
        '
        Me.toolFileSave.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolFileSave.Image = My.Resources.Resources.tab_save
        Me.toolFileSave.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolFileSave.Name = "toolFileSave"
        Me.toolFileSave.Size = New System.Drawing.Size(34, 28)
        Me.toolFileSave.Text = "Save Tab"
        '
        'toolFileLoad
        '
        Me.toolFileLoad.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolFileLoad.Image = My.Resources.Resources.tab_open
        Me.toolFileLoad.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolFileLoad.Name = "toolFileLoad"
        Me.toolFileLoad.Size = New System.Drawing.Size(34, 28)
        Me.toolFileLoad.Text = "Open Tab"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 33)
        '
        'toolFileRename
        '
        Me.toolFileRename.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolFileRename.Image = My.Resources.Resources.rename
        Me.toolFileRename.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolFileRename.Name = "toolFileRename"
        Me.toolFileRename.Size = New System.Drawing.Size(34, 28)
        Me.toolFileRename.Text = "Rename"
        '
        'toolFileSep1
        '
        Me.toolFileSep1.Name = "toolFileSep1"
        Me.toolFileSep1.Size = New System.Drawing.Size(6, 33)
        '
        'toolFileSaveLayout
        '
        Me.toolFileSaveLayout.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolFileSaveLayout.Image = My.Resources.Resources.tab_savelayout
        Me.toolFileSaveLayout.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolFileSaveLayout.Name = "toolFileSaveLayout"
        Me.toolFileSaveLayout.Size = New System.Drawing.Size(34, 28)
        Me.toolFileSaveLayout.Text = "Save Tab Layout"
        '
        'toolSep1
        '
        Me.toolSep1.Name = "toolSep1"
        Me.toolSep1.Size = New System.Drawing.Size(6, 33)
        '
        'toolSep2
        '
        Me.toolSep2.Name = "toolSep2"
        Me.toolSep2.Size = New System.Drawing.Size(6, 33)
        '
        'toolAntennaPlotter
        '
        Me.toolAntennaPlotter.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolAntennaPlotter.Image = My.Resources.Resources.es_antenna
        Me.toolAntennaPlotter.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolAntennaPlotter.Name = "toolAntennaPlotter"
        Me.toolAntennaPlotter.Size = New System.Drawing.Size(34, 28)
        Me.toolAntennaPlotter.Text = "Antenna Plotter"
        Me.toolAntennaPlotter.ToolTipText = "Antenna Plotter"
        '
        'toolBeamPlotter
        '
        Me.toolBeamPlotter.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolBeamPlotter.Image = My.Resources.Resources.beam
        Me.toolBeamPlotter.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolBeamPlotter.Name = "toolBeamPlotter"
        Me.toolBeamPlotter.Size = New System.Drawing.Size(34, 28)
        Me.toolBeamPlotter.Text = "Beam Plotter"
        Me.toolBeamPlotter.ToolTipText = "Beam Plotter"
        '
        'toolFrequencyPlotter
        '
        Me.toolFrequencyPlotter.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolFrequencyPlotter.Image = My.Resources.Resources.freq_transponders
        Me.toolFrequencyPlotter.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolFrequencyPlotter.Name = "toolFrequencyPlotter"
        Me.toolFrequencyPlotter.Size = New System.Drawing.Size(34, 28)
        Me.toolFrequencyPlotter.Text = "Frequency Plotter"
        Me.toolFrequencyPlotter.ToolTipText = "Frequency Plotter"
        '
        'toolIFICProcessing
        '
        Me.toolIFICProcessing.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolIFICProcessing.Image = My.Resources.Resources.ific
        Me.toolIFICProcessing.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolIFICProcessing.Name = "toolIFICProcessing"
        Me.toolIFICProcessing.Size = New System.Drawing.Size(34, 28)
        Me.toolIFICProcessing.Text = "IFIC Processing"
        Me.toolIFICProcessing.ToolTipText = "IFIC Processing"
        '
        'toolSep3
        '
        Me.toolSep3.Name = "toolSep3"
        Me.toolSep3.Size = New System.Drawing.Size(6, 33)
        '
        'toolOptions
        '
        Me.toolOptions.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolOptions.Image = My.Resources.Resources.options
        Me.toolOptions.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolOptions.Name = "toolOptions"
        Me.toolOptions.Size = New System.Drawing.Size(34, 28)
        Me.toolOptions.Text = "Options"
        '
        'toolSep4
        '
        Me.toolSep4.Name = "toolSep4"
        Me.toolSep4.Size = New System.Drawing.Size(6, 33)
        '
        'toolHelp
        '
        Me.toolHelp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolHelp.Image = My.Resources.Resources.help
        Me.toolHelp.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolHelp.Name = "toolHelp"
        Me.toolHelp.Size = New System.Drawing.Size(34, 28)
        Me.toolHelp.Text = "ToolStripButton1"
        Me.toolHelp.ToolTipText = "Help"
        '
        'dockPanel
        '
        Me.dockPanel.ActiveAutoHideContent = Nothing
        Me.dockPanel.DefaultFloatWindowSize = New System.Drawing.Size(500, 500)
        Me.dockPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dockPanel.DockBackColor = System.Drawing.SystemColors.Control
        Me.dockPanel.Location = New System.Drawing.Point(0, 68)
        Me.dockPanel.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.dockPanel.Name = "dockPanel"
        Me.dockPanel.ShowDocumentIcon = True
        Me.dockPanel.Size = New System.Drawing.Size(1083, 542)
        DockPanelGradient1.EndColor = System.Drawing.SystemColors.ControlLight
        DockPanelGradient1.StartColor = System.Drawing.SystemColors.ControlLight
        AutoHideStripSkin1.DockStripGradient = DockPanelGradient1
        TabGradient1.EndColor = System.Drawing.SystemColors.Control
        TabGradient1.StartColor = System.Drawing.SystemColors.Control
        TabGradient1.TextColor = System.Drawing.SystemColors.ControlDarkDark
        AutoHideStripSkin1.TabGradient = TabGradient1
        AutoHideStripSkin1.TextFont = New System.Drawing.Font("Segoe UI", 9.0!)
        DockPanelSkin1.AutoHideStripSkin = AutoHideStripSkin1
        TabGradient2.EndColor = System.Drawing.SystemColors.ControlLightLight
        TabGradient2.StartColor = System.Drawing.SystemColors.ControlLightLight
        TabGradient2.TextColor = System.Drawing.SystemColors.ControlText
        DockPaneStripGradient1.ActiveTabGradient = TabGradient2
        DockPanelGradient2.EndColor = System.Drawing.SystemColors.Control
        DockPanelGradient2.StartColor = System.Drawing.SystemColors.Control
        DockPaneStripGradient1.DockStripGradient = DockPanelGradient2
        TabGradient3.EndColor = System.Drawing.SystemColors.ControlLight
        TabGradient3.StartColor = System.Drawing.SystemColors.ControlLight
        TabGradient3.TextColor = System.Drawing.SystemColors.ControlText
        DockPaneStripGradient1.InactiveTabGradient = TabGradient3
        DockPaneStripSkin1.DocumentGradient = DockPaneStripGradient1
        DockPaneStripSkin1.TextFont = New System.Drawing.Font("Segoe UI", 9.0!)
        TabGradient4.EndColor = System.Drawing.SystemColors.ActiveCaption
        TabGradient4.LinearGradientMode = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        TabGradient4.StartColor = System.Drawing.SystemColors.GradientActiveCaption
        TabGradient4.TextColor = System.Drawing.SystemColors.ActiveCaptionText
        DockPaneStripToolWindowGradient1.ActiveCaptionGradient = TabGradient4
        TabGradient5.EndColor = System.Drawing.SystemColors.Control
        TabGradient5.StartColor = System.Drawing.SystemColors.Control
        TabGradient5.TextColor = System.Drawing.SystemColors.ControlText
        DockPaneStripToolWindowGradient1.ActiveTabGradient = TabGradient5
        DockPanelGradient3.EndColor = System.Drawing.SystemColors.ControlLight
        DockPanelGradient3.StartColor = System.Drawing.SystemColors.ControlLight
        DockPaneStripToolWindowGradient1.DockStripGradient = DockPanelGradient3
        TabGradient6.EndColor = System.Drawing.SystemColors.InactiveCaption
        TabGradient6.LinearGradientMode = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        TabGradient6.StartColor = System.Drawing.SystemColors.GradientInactiveCaption
        TabGradient6.TextColor = System.Drawing.SystemColors.InactiveCaptionText
        DockPaneStripToolWindowGradient1.InactiveCaptionGradient = TabGradient6
        TabGradient7.EndColor = System.Drawing.Color.Transparent
        TabGradient7.StartColor = System.Drawing.Color.Transparent
        TabGradient7.TextColor = System.Drawing.SystemColors.ControlDarkDark
        DockPaneStripToolWindowGradient1.InactiveTabGradient = TabGradient7
        DockPaneStripSkin1.ToolWindowGradient = DockPaneStripToolWindowGradient1
        DockPanelSkin1.DockPaneStripSkin = DockPaneStripSkin1
        Me.dockPanel.Theme = New DockTheme.PlainTheme()
        Me.dockPanel.TabIndex = 5
        '
        'mnuBrowseArt5WRC23
        '
        Me.mnuBrowseArt5WRC23.Name = "mnuBrowseArt5WRC23"
        Me.mnuBrowseArt5WRC23.Size = New System.Drawing.Size(270, 34)
        Me.mnuBrowseArt5WRC23.Text = "WRC23"
        '
        'frmMain
        '
        Me.AllowDrop = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(144.0!, 144.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(1083, 610)
        Me.Controls.Add(Me.dockPanel)
        Me.Controls.Add(Me.tool)
        Me.Controls.Add(Me.mnu)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.IsMdiContainer = True
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.mnu
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ZendaDor"
        Me.mnu.ResumeLayout(False)
        Me.mnu.PerformLayout()
        Me.mnuBrowseItems.ResumeLayout(False)
        Me.mnuAnalysisItems.ResumeLayout(False)
        Me.mnuCalculationItems.ResumeLayout(False)
        Me.mnuToolsItems.ResumeLayout(False)
        Me.mnuReportItems.ResumeLayout(False)
        Me.tool.ResumeLayout(False)
        Me.tool.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
