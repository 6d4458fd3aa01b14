Imports System.Windows.Forms

Partial Class frmOptions
    Inherits ZendaDor.frmDock

    Implements ZendaDor.frmDockInterface

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.splitMain = New System.Windows.Forms.SplitContainer()
        Me.tree = New System.Windows.Forms.TreeView()
        Me.pnlAnalysis = New System.Windows.Forms.Panel()
        Me.groupAnalysisCI = New System.Windows.Forms.GroupBox()
        Me.cmbAnalysisCIResult = New System.Windows.Forms.ComboBox()
        Me.lblAnalysisCIResultType = New System.Windows.Forms.Label()
        Me.picAnalysisCI = New System.Windows.Forms.PictureBox()
        Me.chkAnalysisCIConformityRR = New System.Windows.Forms.CheckBox()
        Me.chkAnalysisCIPriority = New System.Windows.Forms.CheckBox()
        Me.chkAnalysisCIAssMaxBWOnly = New System.Windows.Forms.CheckBox()
        Me.groupAnalysisAP30B_A4 = New System.Windows.Forms.GroupBox()
        Me.picAnalysisAP30B_A4 = New System.Windows.Forms.PictureBox()
        Me.chkAnalysisAP30B_A4ConfirmityRR = New System.Windows.Forms.CheckBox()
        Me.chkAnalysisAP30B_A4Priority = New System.Windows.Forms.CheckBox()
        Me.chkAnalysisAP30B_A4CR355ROP = New System.Windows.Forms.CheckBox()
        Me.groupAnalysisAP8 = New System.Windows.Forms.GroupBox()
        Me.picAnalysisAP8 = New System.Windows.Forms.PictureBox()
        Me.chkAnalysisAP8ConfirmityRR = New System.Windows.Forms.CheckBox()
        Me.chkAnalysisAP8Priority = New System.Windows.Forms.CheckBox()
        Me.chkAnalysisAP8Polarisation = New System.Windows.Forms.CheckBox()
        Me.pnlAnalysisTop = New System.Windows.Forms.Panel()
        Me.lblAnalysisText = New System.Windows.Forms.Label()
        Me.lblAnalysisTitle = New System.Windows.Forms.Label()
        Me.picAnalysis = New System.Windows.Forms.PictureBox()
        Me.pnlFrequency = New System.Windows.Forms.Panel()
        Me.groupFreqMerged = New System.Windows.Forms.GroupBox()
        Me.lblFreqMergeUnit = New System.Windows.Forms.Label()
        Me.numFreqMerged = New System.Windows.Forms.NumericUpDown()
        Me.lblFreqMergedHeader = New System.Windows.Forms.Label()
        Me.groupFreqBand = New System.Windows.Forms.GroupBox()
        Me.splitFreqData = New System.Windows.Forms.SplitContainer()
        Me.lvFreq = New System.Windows.Forms.ListView()
        Me.colFreqName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colFreqStart = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colStopFreq = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.toolFrequency = New System.Windows.Forms.ToolStrip()
        Me.toolFreqAdd = New System.Windows.Forms.ToolStripButton()
        Me.toolFreqEdit = New System.Windows.Forms.ToolStripButton()
        Me.toolFreqSep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolFreqRemove = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolFreqImport = New System.Windows.Forms.ToolStripDropDownButton()
        Me.mnuFreqImportDefault = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFreqImportText = New System.Windows.Forms.ToolStripMenuItem()
        Me.freqPlot = New ZendaDor.ctrlFreqPlotViewer()
        Me.pnlFrequencyTop = New System.Windows.Forms.Panel()
        Me.lblFrequencyText = New System.Windows.Forms.Label()
        Me.lblFrequencyTitle = New System.Windows.Forms.Label()
        Me.picFrequency = New System.Windows.Forms.PictureBox()
        Me.pnlLicence = New System.Windows.Forms.Panel()
        Me.groupLicence = New System.Windows.Forms.GroupBox()
        Me.btnLicenceQuotation = New System.Windows.Forms.Button()
        Me.btnLicenceRequest = New System.Windows.Forms.Button()
        Me.btnLicenceDetails = New System.Windows.Forms.Button()
        Me.lblLicenceIFICFullExpiry = New System.Windows.Forms.Label()
        Me.lblLicenceIFICFullExpiryHeader = New System.Windows.Forms.Label()
        Me.lblLicenceIFICExpiry = New System.Windows.Forms.Label()
        Me.lblLicenceIFICExpiryHeader = New System.Windows.Forms.Label()
        Me.lblLicenceCIFullExpiry = New System.Windows.Forms.Label()
        Me.lblLicenceCIFullExpiryHeader = New System.Windows.Forms.Label()
        Me.lblLicenceCIExpiry = New System.Windows.Forms.Label()
        Me.lblLicenceCIExpiryHeader = New System.Windows.Forms.Label()
        Me.lblLicenceAP30B_A4FullExpiry = New System.Windows.Forms.Label()
        Me.lblLicenceAP30B_A4FullExpiryHeader = New System.Windows.Forms.Label()
        Me.lblLicenceAP30B_A4Expiry = New System.Windows.Forms.Label()
        Me.lblLicenceAP30B_A4ExpiryHeader = New System.Windows.Forms.Label()
        Me.lblLicenceAP8FullExpiry = New System.Windows.Forms.Label()
        Me.lblLicenceAP8FullExpiryHeader = New System.Windows.Forms.Label()
        Me.lblLicenceAP8Expiry = New System.Windows.Forms.Label()
        Me.lblLicenceAP8ExpiryHeader = New System.Windows.Forms.Label()
        Me.lblLicencePFDFullExpiry = New System.Windows.Forms.Label()
        Me.lblLicencePFDFullExpiryHeader = New System.Windows.Forms.Label()
        Me.lblLicencePFDExpiry = New System.Windows.Forms.Label()
        Me.lblLicencePFDExpiryHeader = New System.Windows.Forms.Label()
        Me.lblLicenceANTENNAFullExpiry = New System.Windows.Forms.Label()
        Me.lblLicenceANTENNAFullExpiryHeader = New System.Windows.Forms.Label()
        Me.lblLicenceANTENNAExpiry = New System.Windows.Forms.Label()
        Me.lblLicenceANTENNAExpiryHeader = New System.Windows.Forms.Label()
        Me.lblLicenceFREQFullExpiry = New System.Windows.Forms.Label()
        Me.lblLicenceFREQFullExpiryHeader = New System.Windows.Forms.Label()
        Me.lblLicenceFREQExpiry = New System.Windows.Forms.Label()
        Me.lblLicenceFREQExpiryHeader = New System.Windows.Forms.Label()
        Me.lblLicenceBEAMEFullExpiry = New System.Windows.Forms.Label()
        Me.lblLicenceBEAMEFullExpiryHeader = New System.Windows.Forms.Label()
        Me.lblLicenceBEAMEExpiry = New System.Windows.Forms.Label()
        Me.lblLicenceBEAMEExpiryHeader = New System.Windows.Forms.Label()
        Me.lblLicenceBEAMVFullExpiry = New System.Windows.Forms.Label()
        Me.lblLicenceBEAMVFullExpiryHeader = New System.Windows.Forms.Label()
        Me.lblLicenceBEAMVExpiry = New System.Windows.Forms.Label()
        Me.lblLicenceBEAMVExpiryHeader = New System.Windows.Forms.Label()
        Me.lblLicenceUCSFullExpiry = New System.Windows.Forms.Label()
        Me.lblLicenceUCSFullExpiryHeader = New System.Windows.Forms.Label()
        Me.lblLicenceUCSExpiry = New System.Windows.Forms.Label()
        Me.lblLicenceUCSExpiryHeader = New System.Windows.Forms.Label()
        Me.lblLicenceSNLFullExpiry = New System.Windows.Forms.Label()
        Me.lblLicenceSNLFullExpiryHeader = New System.Windows.Forms.Label()
        Me.lblLicenceSNLExpiry = New System.Windows.Forms.Label()
        Me.lblLicenceSNLExpiryHeader = New System.Windows.Forms.Label()
        Me.lblLicenceSNSFullExpiry = New System.Windows.Forms.Label()
        Me.lblLicenceSNSFullExpiryHeader = New System.Windows.Forms.Label()
        Me.lblLicenceNote = New System.Windows.Forms.Label()
        Me.btnLicenceIFIC = New System.Windows.Forms.Button()
        Me.btnLicenceCI = New System.Windows.Forms.Button()
        Me.btnLicenceAP30B_A4 = New System.Windows.Forms.Button()
        Me.btnLicenceAP8 = New System.Windows.Forms.Button()
        Me.btnLicencePFD = New System.Windows.Forms.Button()
        Me.btnLicenceAntenna = New System.Windows.Forms.Button()
        Me.btnLicenceFreq = New System.Windows.Forms.Button()
        Me.btnLicenceBeamE = New System.Windows.Forms.Button()
        Me.btnLicenceBeamV = New System.Windows.Forms.Button()
        Me.btnLicenceUCS = New System.Windows.Forms.Button()
        Me.btnLicenceSNL = New System.Windows.Forms.Button()
        Me.btnLicenceSNS = New System.Windows.Forms.Button()
        Me.picLicenceImageIFIC = New System.Windows.Forms.PictureBox()
        Me.picLicenceImageCI = New System.Windows.Forms.PictureBox()
        Me.picLicenceImageAP30B_A4 = New System.Windows.Forms.PictureBox()
        Me.picLicenceImageAP8 = New System.Windows.Forms.PictureBox()
        Me.picLicenceImagePFD = New System.Windows.Forms.PictureBox()
        Me.picLicenceImageAntenna = New System.Windows.Forms.PictureBox()
        Me.picLicenceImageFreq = New System.Windows.Forms.PictureBox()
        Me.picLicenceImageBeamE = New System.Windows.Forms.PictureBox()
        Me.picLicenceImageBeamV = New System.Windows.Forms.PictureBox()
        Me.picLicenceImageUCS = New System.Windows.Forms.PictureBox()
        Me.picLicenceImageSNL = New System.Windows.Forms.PictureBox()
        Me.picLicenceImageSNS = New System.Windows.Forms.PictureBox()
        Me.btnLicenceUpdate = New System.Windows.Forms.Button()
        Me.lblLicenceIFIC = New System.Windows.Forms.Label()
        Me.picLicenceIFIC = New System.Windows.Forms.PictureBox()
        Me.lblLicenceCI = New System.Windows.Forms.Label()
        Me.picLicenceCI = New System.Windows.Forms.PictureBox()
        Me.lblLicenceAP30B_A4 = New System.Windows.Forms.Label()
        Me.picLicenceAP30B_A4 = New System.Windows.Forms.PictureBox()
        Me.lblLicenceAP8 = New System.Windows.Forms.Label()
        Me.picLicenceAP8 = New System.Windows.Forms.PictureBox()
        Me.lblLicencePFD = New System.Windows.Forms.Label()
        Me.picLicencePFD = New System.Windows.Forms.PictureBox()
        Me.lblLicenceAntenna = New System.Windows.Forms.Label()
        Me.picLicenceAntenna = New System.Windows.Forms.PictureBox()
        Me.lblLicenceFreq = New System.Windows.Forms.Label()
        Me.picLicenceFreq = New System.Windows.Forms.PictureBox()
        Me.lblLicenceBeamE = New System.Windows.Forms.Label()
        Me.picLicenceBeamE = New System.Windows.Forms.PictureBox()
        Me.lblLicenceBeamV = New System.Windows.Forms.Label()
        Me.picLicenceBeamV = New System.Windows.Forms.PictureBox()
        Me.lblLicenceUCS = New System.Windows.Forms.Label()
        Me.picLicenceUCS = New System.Windows.Forms.PictureBox()
        Me.lblLicenceSNL = New System.Windows.Forms.Label()
        Me.picLicenceSNL = New System.Windows.Forms.PictureBox()
        Me.lblLicenceSNSExpiry = New System.Windows.Forms.Label()
        Me.lblLicenceSNSExpiryHeader = New System.Windows.Forms.Label()
        Me.lblLicenceSNS = New System.Windows.Forms.Label()
        Me.picLicenceSNS = New System.Windows.Forms.PictureBox()
        Me.pnlLicenceTop = New System.Windows.Forms.Panel()
        Me.lblLicenceText = New System.Windows.Forms.Label()
        Me.lblLicenceTitle = New System.Windows.Forms.Label()
        Me.picLicence = New System.Windows.Forms.PictureBox()
        Me.pnlReport = New System.Windows.Forms.Panel()
        Me.groupReport = New System.Windows.Forms.GroupBox()
        Me.pnlReportingListView = New System.Windows.Forms.Panel()
        Me.lvReport = New ZendaDor.ctrlListViewExtended()
        Me.colName = New System.Windows.Forms.ColumnHeader()
        Me.colValue = New System.Windows.Forms.ColumnHeader()
        Me.toolReport = New System.Windows.Forms.ToolStrip()
        Me.toolReportAdd = New System.Windows.Forms.ToolStripButton()
        Me.toolReportEdit = New System.Windows.Forms.ToolStripButton()
        Me.toolReportSep = New System.Windows.Forms.ToolStripSeparator()
        Me.toolReportRemove = New System.Windows.Forms.ToolStripButton()
        Me.toolReportSep2 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolReportImport = New System.Windows.Forms.ToolStripDropDownButton()
        Me.mnuReportImportDefault = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuReportImportText = New System.Windows.Forms.ToolStripMenuItem()
        Me.pnlReportTop = New System.Windows.Forms.Panel()
        Me.lblReportText = New System.Windows.Forms.Label()
        Me.lblReportTitle = New System.Windows.Forms.Label()
        Me.picReport = New System.Windows.Forms.PictureBox()
        Me.pnlIFICProc = New System.Windows.Forms.Panel()
        Me.groupIFIC = New System.Windows.Forms.GroupBox()
        Me.cIFICOptions = New ZendaDor.ctrlIFICProcessingOptions()
        Me.pnlIFICProcTop2 = New System.Windows.Forms.Panel()
        Me.chkIFICProcAutoStart = New System.Windows.Forms.CheckBox()
        Me.pnlIFICProcTop = New System.Windows.Forms.Panel()
        Me.lblIFICProcText = New System.Windows.Forms.Label()
        Me.lblIFICProcTitle = New System.Windows.Forms.Label()
        Me.picIFICProc = New System.Windows.Forms.PictureBox()
        Me.pnlBrowse = New System.Windows.Forms.Panel()
        Me.groupBrowseSatellite = New System.Windows.Forms.GroupBox()
        Me.progSpaceTrack = New ZendaDor.ctrlProgressCircularMarquee()
        Me.progUCS = New ZendaDor.ctrlProgressCircularMarquee()
        Me.btnSpaceTrackSupport = New System.Windows.Forms.Button()
        Me.lblSpaceTrackFinished = New System.Windows.Forms.Label()
        Me.btnUCSSupport = New System.Windows.Forms.Button()
        Me.rtSpaceTrackText = New System.Windows.Forms.RichTextBox()
        Me.lblUCSFinished = New System.Windows.Forms.Label()
        Me.btnSpaceTrackImport = New System.Windows.Forms.Button()
        Me.btnUCSImport = New System.Windows.Forms.Button()
        Me.lblSpaceTrackProgress = New System.Windows.Forms.Label()
        Me.btnUpdateSpaceTrack = New System.Windows.Forms.Button()
        Me.txtBrowseSpaceTrackPassword = New System.Windows.Forms.TextBox()
        Me.lblBrowseSpaceTrackPassword = New System.Windows.Forms.Label()
        Me.txtBrowseSpaceTrackUsername = New System.Windows.Forms.TextBox()
        Me.lblBrowseSpaceTrackUserName = New System.Windows.Forms.Label()
        Me.btnSpaceTrack = New System.Windows.Forms.Button()
        Me.btnUCS = New System.Windows.Forms.Button()
        Me.lblUCSProgress = New System.Windows.Forms.Label()
        Me.btnUpdateUCS = New System.Windows.Forms.Button()
        Me.groupBrowseSNL = New System.Windows.Forms.GroupBox()
        Me.btnITUSNLRes40 = New System.Windows.Forms.Button()
        Me.progSNLRes40 = New ZendaDor.ctrlProgressCircularMarquee()
        Me.lblSNLRes40Finished = New System.Windows.Forms.Label()
        Me.btnSNLRes40Support = New System.Windows.Forms.Button()
        Me.lblSNLRes40Progress = New System.Windows.Forms.Label()
        Me.btnSNLRes40Import = New System.Windows.Forms.Button()
        Me.btnUpdateSNLRes40 = New System.Windows.Forms.Button()
        Me.btnITUSNLSUS = New System.Windows.Forms.Button()
        Me.btnITUSNLBIU = New System.Windows.Forms.Button()
        Me.btnITUSNLC = New System.Windows.Forms.Button()
        Me.progSNLSUS = New ZendaDor.ctrlProgressCircularMarquee()
        Me.lblSNLSUSFinished = New System.Windows.Forms.Label()
        Me.btnSNLSUSSupport = New System.Windows.Forms.Button()
        Me.lblSNLSUSProgress = New System.Windows.Forms.Label()
        Me.btnSNLSUSImport = New System.Windows.Forms.Button()
        Me.btnUpdateSNLSUS = New System.Windows.Forms.Button()
        Me.progSNLBIU = New ZendaDor.ctrlProgressCircularMarquee()
        Me.lblSNLBIUFinished = New System.Windows.Forms.Label()
        Me.btnSNLBIUSupport = New System.Windows.Forms.Button()
        Me.btnSNLBIUImport = New System.Windows.Forms.Button()
        Me.lblSNLBIUProgress = New System.Windows.Forms.Label()
        Me.btnUpdateSNLBIU = New System.Windows.Forms.Button()
        Me.progSNLC = New ZendaDor.ctrlProgressCircularMarquee()
        Me.progSNLB = New ZendaDor.ctrlProgressCircularMarquee()
        Me.btnSNLBSupport = New System.Windows.Forms.Button()
        Me.lblSNLBFinished = New System.Windows.Forms.Label()
        Me.btnSNLCSupport = New System.Windows.Forms.Button()
        Me.lblSNLCFinished = New System.Windows.Forms.Label()
        Me.btnSNLCImport = New System.Windows.Forms.Button()
        Me.btnSNLBImport = New System.Windows.Forms.Button()
        Me.btnIFICCollection = New System.Windows.Forms.Button()
        Me.lblSNLCProgress = New System.Windows.Forms.Label()
        Me.txtSNLPartBLocation = New System.Windows.Forms.TextBox()
        Me.lblBrowseSNLPartBLocation = New System.Windows.Forms.Label()
        Me.lblSNLBProgress = New System.Windows.Forms.Label()
        Me.btnPartBBrowse = New System.Windows.Forms.Button()
        Me.lblBrowsePDFLocation = New System.Windows.Forms.Label()
        Me.btnUpdateSNLC = New System.Windows.Forms.Button()
        Me.txtPDFLocation = New System.Windows.Forms.TextBox()
        Me.btnUpdateSNLB = New System.Windows.Forms.Button()
        Me.btnPDFBrowse = New System.Windows.Forms.Button()
        Me.btnITUSNLB = New System.Windows.Forms.Button()
        Me.groupBrowseDBLocation = New System.Windows.Forms.GroupBox()
        Me.btnAP30BBrowse = New System.Windows.Forms.Button()
        Me.txtAP30BLocation = New System.Windows.Forms.TextBox()
        Me.lblBrowseAP30BLocation = New System.Windows.Forms.Label()
        Me.btnSPSBrowse = New System.Windows.Forms.Button()
        Me.txtSPSLocation = New System.Windows.Forms.TextBox()
        Me.lblBrowseSPSLocation = New System.Windows.Forms.Label()
        Me.btnIFICBrowse = New System.Windows.Forms.Button()
        Me.txtIFICLocation = New System.Windows.Forms.TextBox()
        Me.lblBrowseIFICLocation = New System.Windows.Forms.Label()
        Me.btnSRSBrowse = New System.Windows.Forms.Button()
        Me.txtSRSLocation = New System.Windows.Forms.TextBox()
        Me.lblBrowseSRSLocation = New System.Windows.Forms.Label()
        Me.pnlBrowseTop = New System.Windows.Forms.Panel()
        Me.lblBrowseText = New System.Windows.Forms.Label()
        Me.lblBrowseTitle = New System.Windows.Forms.Label()
        Me.picBrowse = New System.Windows.Forms.PictureBox()
        Me.pnlGrid = New System.Windows.Forms.Panel()
        Me.ctrlGridBeam = New ZendaDor.ctrlBeamViewer()
        Me.groupGrid = New System.Windows.Forms.GroupBox()
        Me.radioGridXR2 = New System.Windows.Forms.RadioButton()
        Me.radioGridSmall = New System.Windows.Forms.RadioButton()
        Me.radioGridGlobal = New System.Windows.Forms.RadioButton()
        Me.lblGridResolution = New System.Windows.Forms.Label()
        Me.cmbGridResolution = New System.Windows.Forms.ComboBox()
        Me.pnlGridTop = New System.Windows.Forms.Panel()
        Me.lblGridText = New System.Windows.Forms.Label()
        Me.lblGridTitle = New System.Windows.Forms.Label()
        Me.picGrid = New System.Windows.Forms.PictureBox()
        Me.pnlGeneral = New System.Windows.Forms.Panel()
        Me.groupHelp = New System.Windows.Forms.GroupBox()
        Me.lblGeneralHelpLocation = New System.Windows.Forms.Label()
        Me.btnGeneralHelpBrowse = New System.Windows.Forms.Button()
        Me.txtGeneralHelpDir = New System.Windows.Forms.TextBox()
        Me.groupGeneralITU = New System.Windows.Forms.GroupBox()
        Me.lblITUSBErr = New System.Windows.Forms.Label()
        Me.lblITUGIMSErr = New System.Windows.Forms.Label()
        Me.lblITUIDWMErr = New System.Windows.Forms.Label()
        Me.lblITUAPLErr = New System.Windows.Forms.Label()
        Me.picITUSB = New System.Windows.Forms.PictureBox()
        Me.picITUGIMS = New System.Windows.Forms.PictureBox()
        Me.picITUIDWM = New System.Windows.Forms.PictureBox()
        Me.picITUAPL = New System.Windows.Forms.PictureBox()
        Me.lblITUSB = New System.Windows.Forms.Label()
        Me.lblITUGIMS = New System.Windows.Forms.Label()
        Me.lblITUIDWM = New System.Windows.Forms.Label()
        Me.lblITUAPL = New System.Windows.Forms.Label()
        Me.btnGeneralITUGIMSDB = New System.Windows.Forms.Button()
        Me.txtGeneralITUGIMSDB = New System.Windows.Forms.TextBox()
        Me.lblGeneralITUGIMSDBHeader = New System.Windows.Forms.Label()
        Me.groupGeneral = New System.Windows.Forms.GroupBox()
        Me.btnGeneralUserPath = New System.Windows.Forms.Button()
        Me.txtGeneralUserPath = New System.Windows.Forms.TextBox()
        Me.lblGeneralUserPathHeader = New System.Windows.Forms.Label()
        Me.btnGeneralOutputPath = New System.Windows.Forms.Button()
        Me.txtGeneralOutputPath = New System.Windows.Forms.TextBox()
        Me.lblGeneralOutputPathHeader = New System.Windows.Forms.Label()
        Me.chkGeneralLinkPDF = New System.Windows.Forms.CheckBox()
        Me.chkGeneralLinkHTTP = New System.Windows.Forms.CheckBox()
        Me.pnlGeneralTop = New System.Windows.Forms.Panel()
        Me.lblGeneralText = New System.Windows.Forms.Label()
        Me.lblGeneralTitle = New System.Windows.Forms.Label()
        Me.picGeneral = New System.Windows.Forms.PictureBox()
        Me.il = New System.Windows.Forms.ImageList(Me.components)
        Me.err = New System.Windows.Forms.ErrorProvider(Me.components)
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitMain.Panel1.SuspendLayout()
        Me.splitMain.Panel2.SuspendLayout()
        Me.splitMain.SuspendLayout()
        Me.pnlAnalysis.SuspendLayout()
        Me.groupAnalysisCI.SuspendLayout()
        CType(Me.picAnalysisCI, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.groupAnalysisAP30B_A4.SuspendLayout()
        CType(Me.picAnalysisAP30B_A4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.groupAnalysisAP8.SuspendLayout()
        CType(Me.picAnalysisAP8, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlAnalysisTop.SuspendLayout()
        CType(Me.picAnalysis, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlFrequency.SuspendLayout()
        Me.groupFreqMerged.SuspendLayout()
        CType(Me.numFreqMerged, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.groupFreqBand.SuspendLayout()
        CType(Me.splitFreqData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitFreqData.Panel1.SuspendLayout()
        Me.splitFreqData.Panel2.SuspendLayout()
        Me.splitFreqData.SuspendLayout()
        Me.toolFrequency.SuspendLayout()
        Me.pnlFrequencyTop.SuspendLayout()
        CType(Me.picFrequency, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlLicence.SuspendLayout()
        Me.groupLicence.SuspendLayout()
        CType(Me.picLicenceImageIFIC, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLicenceImageCI, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLicenceImageAP30B_A4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLicenceImageAP8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLicenceImagePFD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLicenceImageAntenna, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLicenceImageFreq, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLicenceImageBeamE, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLicenceImageBeamV, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLicenceImageUCS, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLicenceImageSNL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLicenceImageSNS, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLicenceIFIC, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLicenceCI, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLicenceAP30B_A4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLicenceAP8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLicencePFD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLicenceAntenna, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLicenceFreq, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLicenceBeamE, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLicenceBeamV, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLicenceUCS, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLicenceSNL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLicenceSNS, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlLicenceTop.SuspendLayout()
        CType(Me.picLicence, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlReport.SuspendLayout()
        Me.groupReport.SuspendLayout()
        Me.pnlReportingListView.SuspendLayout()
        Me.toolReport.SuspendLayout()
        Me.pnlReportTop.SuspendLayout()
        CType(Me.picReport, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlIFICProc.SuspendLayout()
        Me.groupIFIC.SuspendLayout()
        Me.pnlIFICProcTop2.SuspendLayout()
        Me.pnlIFICProcTop.SuspendLayout()
        CType(Me.picIFICProc, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlBrowse.SuspendLayout()
        Me.groupBrowseSatellite.SuspendLayout()
        Me.groupBrowseSNL.SuspendLayout()
        Me.groupBrowseDBLocation.SuspendLayout()
        Me.pnlBrowseTop.SuspendLayout()
        CType(Me.picBrowse, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlGrid.SuspendLayout()
        Me.groupGrid.SuspendLayout()
        Me.pnlGridTop.SuspendLayout()
        CType(Me.picGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlGeneral.SuspendLayout()
        Me.groupHelp.SuspendLayout()
        Me.groupGeneralITU.SuspendLayout()
        CType(Me.picITUSB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picITUGIMS, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picITUIDWM, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picITUAPL, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.groupGeneral.SuspendLayout()
        Me.pnlGeneralTop.SuspendLayout()
        CType(Me.picGeneral, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.err, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'splitMain
        '
        Me.splitMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitMain.Location = New System.Drawing.Point(0, 0)
        Me.splitMain.Margin = New System.Windows.Forms.Padding(4)
        Me.splitMain.Name = "splitMain"
        '
        'splitMain.Panel1
        '
        Me.splitMain.Panel1.Controls.Add(Me.tree)
        '
        'splitMain.Panel2
        '
        Me.splitMain.Panel2.Controls.Add(Me.pnlAnalysis)
        Me.splitMain.Panel2.Controls.Add(Me.pnlFrequency)
        Me.splitMain.Panel2.Controls.Add(Me.pnlLicence)
        Me.splitMain.Panel2.Controls.Add(Me.pnlReport)
        Me.splitMain.Panel2.Controls.Add(Me.pnlIFICProc)
        Me.splitMain.Panel2.Controls.Add(Me.pnlBrowse)
        Me.splitMain.Panel2.Controls.Add(Me.pnlGrid)
        Me.splitMain.Panel2.Controls.Add(Me.pnlGeneral)
        Me.splitMain.Size = New System.Drawing.Size(1666, 1029)
        Me.splitMain.SplitterDistance = 340
        Me.splitMain.SplitterWidth = 6
        Me.splitMain.TabIndex = 1
        '
        'tree
        '
        Me.tree.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tree.HideSelection = False
        Me.tree.Location = New System.Drawing.Point(0, 0)
        Me.tree.Margin = New System.Windows.Forms.Padding(4)
        Me.tree.Name = "tree"
        Me.tree.Size = New System.Drawing.Size(340, 1029)
        Me.tree.TabIndex = 0
        '
        'pnlAnalysis
        '
        Me.pnlAnalysis.Controls.Add(Me.groupAnalysisCI)
        Me.pnlAnalysis.Controls.Add(Me.groupAnalysisAP30B_A4)
        Me.pnlAnalysis.Controls.Add(Me.groupAnalysisAP8)
        Me.pnlAnalysis.Controls.Add(Me.pnlAnalysisTop)
        Me.pnlAnalysis.Location = New System.Drawing.Point(1500, 1500)
        Me.pnlAnalysis.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlAnalysis.Name = "pnlAnalysis"
        Me.pnlAnalysis.Size = New System.Drawing.Size(1264, 844)
        Me.pnlAnalysis.TabIndex = 37
        '
        'groupAnalysisCI
        '
        Me.groupAnalysisCI.BackColor = System.Drawing.SystemColors.Window
        Me.groupAnalysisCI.Controls.Add(Me.cmbAnalysisCIResult)
        Me.groupAnalysisCI.Controls.Add(Me.lblAnalysisCIResultType)
        Me.groupAnalysisCI.Controls.Add(Me.picAnalysisCI)
        Me.groupAnalysisCI.Controls.Add(Me.chkAnalysisCIConformityRR)
        Me.groupAnalysisCI.Controls.Add(Me.chkAnalysisCIPriority)
        Me.groupAnalysisCI.Controls.Add(Me.chkAnalysisCIAssMaxBWOnly)
        Me.groupAnalysisCI.Dock = System.Windows.Forms.DockStyle.Fill
        Me.groupAnalysisCI.Location = New System.Drawing.Point(0, 421)
        Me.groupAnalysisCI.Margin = New System.Windows.Forms.Padding(4)
        Me.groupAnalysisCI.Name = "groupAnalysisCI"
        Me.groupAnalysisCI.Padding = New System.Windows.Forms.Padding(4)
        Me.groupAnalysisCI.Size = New System.Drawing.Size(1264, 423)
        Me.groupAnalysisCI.TabIndex = 46
        Me.groupAnalysisCI.TabStop = False
        Me.groupAnalysisCI.Text = "C/I Analysis Default Options"
        '
        'cmbAnalysisCIResult
        '
        Me.cmbAnalysisCIResult.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAnalysisCIResult.FormattingEnabled = True
        Me.cmbAnalysisCIResult.Items.AddRange(New Object() {"Margin", "C/I", "Co/Io", "C/(N+I)", "Co/(No+Io)", "I/N", "Io/No"})
        Me.cmbAnalysisCIResult.Location = New System.Drawing.Point(158, 134)
        Me.cmbAnalysisCIResult.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbAnalysisCIResult.Name = "cmbAnalysisCIResult"
        Me.cmbAnalysisCIResult.Size = New System.Drawing.Size(252, 29)
        Me.cmbAnalysisCIResult.TabIndex = 50
        '
        'lblAnalysisCIResultType
        '
        Me.lblAnalysisCIResultType.AutoSize = True
        Me.lblAnalysisCIResultType.Location = New System.Drawing.Point(46, 138)
        Me.lblAnalysisCIResultType.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblAnalysisCIResultType.Name = "lblAnalysisCIResultType"
        Me.lblAnalysisCIResultType.Size = New System.Drawing.Size(104, 21)
        Me.lblAnalysisCIResultType.TabIndex = 6
        Me.lblAnalysisCIResultType.Text = "Result Type:"
        '
        'picAnalysisCI
        '
        Me.picAnalysisCI.Image = My.Resources.Resources.analysis_ci
        Me.picAnalysisCI.Location = New System.Drawing.Point(18, 30)
        Me.picAnalysisCI.Margin = New System.Windows.Forms.Padding(4)
        Me.picAnalysisCI.Name = "picAnalysisCI"
        Me.picAnalysisCI.Size = New System.Drawing.Size(24, 24)
        Me.picAnalysisCI.TabIndex = 5
        Me.picAnalysisCI.TabStop = False
        '
        'chkAnalysisCIConformityRR
        '
        Me.chkAnalysisCIConformityRR.AutoSize = True
        Me.chkAnalysisCIConformityRR.Location = New System.Drawing.Point(51, 64)
        Me.chkAnalysisCIConformityRR.Margin = New System.Windows.Forms.Padding(4)
        Me.chkAnalysisCIConformityRR.Name = "chkAnalysisCIConformityRR"
        Me.chkAnalysisCIConformityRR.Size = New System.Drawing.Size(341, 25)
        Me.chkAnalysisCIConformityRR.TabIndex = 48
        Me.chkAnalysisCIConformityRR.Text = "Check Conformity with Radio Regulations"
        Me.chkAnalysisCIConformityRR.UseVisualStyleBackColor = True
        '
        'chkAnalysisCIPriority
        '
        Me.chkAnalysisCIPriority.AutoSize = True
        Me.chkAnalysisCIPriority.Location = New System.Drawing.Point(51, 30)
        Me.chkAnalysisCIPriority.Margin = New System.Windows.Forms.Padding(4)
        Me.chkAnalysisCIPriority.Name = "chkAnalysisCIPriority"
        Me.chkAnalysisCIPriority.Size = New System.Drawing.Size(206, 25)
        Me.chkAnalysisCIPriority.TabIndex = 47
        Me.chkAnalysisCIPriority.Text = "Use Regulatory Priority"
        Me.chkAnalysisCIPriority.UseVisualStyleBackColor = True
        '
        'chkAnalysisCIAssMaxBWOnly
        '
        Me.chkAnalysisCIAssMaxBWOnly.AutoSize = True
        Me.chkAnalysisCIAssMaxBWOnly.Location = New System.Drawing.Point(51, 99)
        Me.chkAnalysisCIAssMaxBWOnly.Margin = New System.Windows.Forms.Padding(4)
        Me.chkAnalysisCIAssMaxBWOnly.Name = "chkAnalysisCIAssMaxBWOnly"
        Me.chkAnalysisCIAssMaxBWOnly.Size = New System.Drawing.Size(676, 25)
        Me.chkAnalysisCIAssMaxBWOnly.TabIndex = 49
        Me.chkAnalysisCIAssMaxBWOnly.Text = "Assumption: Only use the maximum bandwidth overlap for each carrier vs carrier ca" &
    "se"
        Me.chkAnalysisCIAssMaxBWOnly.UseVisualStyleBackColor = True
        '
        'groupAnalysisAP30B_A4
        '
        Me.groupAnalysisAP30B_A4.BackColor = System.Drawing.SystemColors.Window
        Me.groupAnalysisAP30B_A4.Controls.Add(Me.picAnalysisAP30B_A4)
        Me.groupAnalysisAP30B_A4.Controls.Add(Me.chkAnalysisAP30B_A4ConfirmityRR)
        Me.groupAnalysisAP30B_A4.Controls.Add(Me.chkAnalysisAP30B_A4Priority)
        Me.groupAnalysisAP30B_A4.Controls.Add(Me.chkAnalysisAP30B_A4CR355ROP)
        Me.groupAnalysisAP30B_A4.Dock = System.Windows.Forms.DockStyle.Top
        Me.groupAnalysisAP30B_A4.Location = New System.Drawing.Point(0, 275)
        Me.groupAnalysisAP30B_A4.Margin = New System.Windows.Forms.Padding(4)
        Me.groupAnalysisAP30B_A4.Name = "groupAnalysisAP30B_A4"
        Me.groupAnalysisAP30B_A4.Padding = New System.Windows.Forms.Padding(4)
        Me.groupAnalysisAP30B_A4.Size = New System.Drawing.Size(1264, 146)
        Me.groupAnalysisAP30B_A4.TabIndex = 42
        Me.groupAnalysisAP30B_A4.TabStop = False
        Me.groupAnalysisAP30B_A4.Text = "Appendix 30B Annex 4 Analysis Default Options"
        '
        'picAnalysisAP30B_A4
        '
        Me.picAnalysisAP30B_A4.Image = My.Resources.Resources.analysis_ap30b
        Me.picAnalysisAP30B_A4.Location = New System.Drawing.Point(18, 30)
        Me.picAnalysisAP30B_A4.Margin = New System.Windows.Forms.Padding(4)
        Me.picAnalysisAP30B_A4.Name = "picAnalysisAP30B_A4"
        Me.picAnalysisAP30B_A4.Size = New System.Drawing.Size(24, 24)
        Me.picAnalysisAP30B_A4.TabIndex = 4
        Me.picAnalysisAP30B_A4.TabStop = False
        '
        'chkAnalysisAP30B_A4ConfirmityRR
        '
        Me.chkAnalysisAP30B_A4ConfirmityRR.AutoSize = True
        Me.chkAnalysisAP30B_A4ConfirmityRR.Location = New System.Drawing.Point(51, 64)
        Me.chkAnalysisAP30B_A4ConfirmityRR.Margin = New System.Windows.Forms.Padding(4)
        Me.chkAnalysisAP30B_A4ConfirmityRR.Name = "chkAnalysisAP30B_A4ConfirmityRR"
        Me.chkAnalysisAP30B_A4ConfirmityRR.Size = New System.Drawing.Size(341, 25)
        Me.chkAnalysisAP30B_A4ConfirmityRR.TabIndex = 44
        Me.chkAnalysisAP30B_A4ConfirmityRR.Text = "Check Conformity with Radio Regulations"
        Me.chkAnalysisAP30B_A4ConfirmityRR.UseVisualStyleBackColor = True
        '
        'chkAnalysisAP30B_A4Priority
        '
        Me.chkAnalysisAP30B_A4Priority.AutoSize = True
        Me.chkAnalysisAP30B_A4Priority.Location = New System.Drawing.Point(51, 30)
        Me.chkAnalysisAP30B_A4Priority.Margin = New System.Windows.Forms.Padding(4)
        Me.chkAnalysisAP30B_A4Priority.Name = "chkAnalysisAP30B_A4Priority"
        Me.chkAnalysisAP30B_A4Priority.Size = New System.Drawing.Size(206, 25)
        Me.chkAnalysisAP30B_A4Priority.TabIndex = 43
        Me.chkAnalysisAP30B_A4Priority.Text = "Use Regulatory Priority"
        Me.chkAnalysisAP30B_A4Priority.UseVisualStyleBackColor = True
        '
        'chkAnalysisAP30B_A4CR355ROP
        '
        Me.chkAnalysisAP30B_A4CR355ROP.AutoSize = True
        Me.chkAnalysisAP30B_A4CR355ROP.Location = New System.Drawing.Point(51, 99)
        Me.chkAnalysisAP30B_A4CR355ROP.Margin = New System.Windows.Forms.Padding(4)
        Me.chkAnalysisAP30B_A4CR355ROP.Name = "chkAnalysisAP30B_A4CR355ROP"
        Me.chkAnalysisAP30B_A4CR355ROP.Size = New System.Drawing.Size(408, 25)
        Me.chkAnalysisAP30B_A4CR355ROP.TabIndex = 45
        Me.chkAnalysisAP30B_A4CR355ROP.Text = "Use RRB-Circular Letter CR/355 Rule of Procedure"
        Me.chkAnalysisAP30B_A4CR355ROP.UseVisualStyleBackColor = True
        '
        'groupAnalysisAP8
        '
        Me.groupAnalysisAP8.BackColor = System.Drawing.SystemColors.Window
        Me.groupAnalysisAP8.Controls.Add(Me.picAnalysisAP8)
        Me.groupAnalysisAP8.Controls.Add(Me.chkAnalysisAP8ConfirmityRR)
        Me.groupAnalysisAP8.Controls.Add(Me.chkAnalysisAP8Priority)
        Me.groupAnalysisAP8.Controls.Add(Me.chkAnalysisAP8Polarisation)
        Me.groupAnalysisAP8.Dock = System.Windows.Forms.DockStyle.Top
        Me.groupAnalysisAP8.Location = New System.Drawing.Point(0, 129)
        Me.groupAnalysisAP8.Margin = New System.Windows.Forms.Padding(4)
        Me.groupAnalysisAP8.Name = "groupAnalysisAP8"
        Me.groupAnalysisAP8.Padding = New System.Windows.Forms.Padding(4)
        Me.groupAnalysisAP8.Size = New System.Drawing.Size(1264, 146)
        Me.groupAnalysisAP8.TabIndex = 38
        Me.groupAnalysisAP8.TabStop = False
        Me.groupAnalysisAP8.Text = "Appendix 8 Analysis Default Options"
        '
        'picAnalysisAP8
        '
        Me.picAnalysisAP8.Image = My.Resources.Resources.analysis_ap8
        Me.picAnalysisAP8.Location = New System.Drawing.Point(18, 30)
        Me.picAnalysisAP8.Margin = New System.Windows.Forms.Padding(4)
        Me.picAnalysisAP8.Name = "picAnalysisAP8"
        Me.picAnalysisAP8.Size = New System.Drawing.Size(24, 24)
        Me.picAnalysisAP8.TabIndex = 3
        Me.picAnalysisAP8.TabStop = False
        '
        'chkAnalysisAP8ConfirmityRR
        '
        Me.chkAnalysisAP8ConfirmityRR.AutoSize = True
        Me.chkAnalysisAP8ConfirmityRR.Location = New System.Drawing.Point(51, 64)
        Me.chkAnalysisAP8ConfirmityRR.Margin = New System.Windows.Forms.Padding(4)
        Me.chkAnalysisAP8ConfirmityRR.Name = "chkAnalysisAP8ConfirmityRR"
        Me.chkAnalysisAP8ConfirmityRR.Size = New System.Drawing.Size(341, 25)
        Me.chkAnalysisAP8ConfirmityRR.TabIndex = 40
        Me.chkAnalysisAP8ConfirmityRR.Text = "Check Conformity with Radio Regulations"
        Me.chkAnalysisAP8ConfirmityRR.UseVisualStyleBackColor = True
        '
        'chkAnalysisAP8Priority
        '
        Me.chkAnalysisAP8Priority.AutoSize = True
        Me.chkAnalysisAP8Priority.Location = New System.Drawing.Point(51, 30)
        Me.chkAnalysisAP8Priority.Margin = New System.Windows.Forms.Padding(4)
        Me.chkAnalysisAP8Priority.Name = "chkAnalysisAP8Priority"
        Me.chkAnalysisAP8Priority.Size = New System.Drawing.Size(206, 25)
        Me.chkAnalysisAP8Priority.TabIndex = 39
        Me.chkAnalysisAP8Priority.Text = "Use Regulatory Priority"
        Me.chkAnalysisAP8Priority.UseVisualStyleBackColor = True
        '
        'chkAnalysisAP8Polarisation
        '
        Me.chkAnalysisAP8Polarisation.AutoSize = True
        Me.chkAnalysisAP8Polarisation.Location = New System.Drawing.Point(51, 99)
        Me.chkAnalysisAP8Polarisation.Margin = New System.Windows.Forms.Padding(4)
        Me.chkAnalysisAP8Polarisation.Name = "chkAnalysisAP8Polarisation"
        Me.chkAnalysisAP8Polarisation.Size = New System.Drawing.Size(155, 25)
        Me.chkAnalysisAP8Polarisation.TabIndex = 41
        Me.chkAnalysisAP8Polarisation.Text = "Use Polarisation"
        Me.chkAnalysisAP8Polarisation.UseVisualStyleBackColor = True
        '
        'pnlAnalysisTop
        '
        Me.pnlAnalysisTop.BackColor = System.Drawing.SystemColors.Window
        Me.pnlAnalysisTop.Controls.Add(Me.lblAnalysisText)
        Me.pnlAnalysisTop.Controls.Add(Me.lblAnalysisTitle)
        Me.pnlAnalysisTop.Controls.Add(Me.picAnalysis)
        Me.pnlAnalysisTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlAnalysisTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlAnalysisTop.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlAnalysisTop.Name = "pnlAnalysisTop"
        Me.pnlAnalysisTop.Size = New System.Drawing.Size(1264, 129)
        Me.pnlAnalysisTop.TabIndex = 1
        '
        'lblAnalysisText
        '
        Me.lblAnalysisText.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblAnalysisText.Location = New System.Drawing.Point(104, 46)
        Me.lblAnalysisText.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblAnalysisText.Name = "lblAnalysisText"
        Me.lblAnalysisText.Size = New System.Drawing.Size(1143, 69)
        Me.lblAnalysisText.TabIndex = 2
        Me.lblAnalysisText.Text = "Here you can set the default options associated with the Appendix 8, Appendix 30B" &
    " Annex 4 and C/I Analysis"
        '
        'lblAnalysisTitle
        '
        Me.lblAnalysisTitle.AutoSize = True
        Me.lblAnalysisTitle.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAnalysisTitle.Location = New System.Drawing.Point(75, 18)
        Me.lblAnalysisTitle.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblAnalysisTitle.Name = "lblAnalysisTitle"
        Me.lblAnalysisTitle.Size = New System.Drawing.Size(153, 21)
        Me.lblAnalysisTitle.TabIndex = 1
        Me.lblAnalysisTitle.Text = "Analysis Options"
        '
        'picAnalysis
        '
        Me.picAnalysis.Image = My.Resources.Resources.analysis_large
        Me.picAnalysis.Location = New System.Drawing.Point(18, 18)
        Me.picAnalysis.Margin = New System.Windows.Forms.Padding(4)
        Me.picAnalysis.Name = "picAnalysis"
        Me.picAnalysis.Size = New System.Drawing.Size(48, 48)
        Me.picAnalysis.TabIndex = 0
        Me.picAnalysis.TabStop = False
        '
        'pnlFrequency
        '
        Me.pnlFrequency.Controls.Add(Me.groupFreqMerged)
        Me.pnlFrequency.Controls.Add(Me.groupFreqBand)
        Me.pnlFrequency.Controls.Add(Me.pnlFrequencyTop)
        Me.pnlFrequency.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.pnlFrequency.Location = New System.Drawing.Point(1500, 1500)
        Me.pnlFrequency.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlFrequency.Name = "pnlFrequency"
        Me.pnlFrequency.Size = New System.Drawing.Size(878, 777)
        Me.pnlFrequency.TabIndex = 30
        '
        'groupFreqMerged
        '
        Me.groupFreqMerged.BackColor = System.Drawing.SystemColors.Window
        Me.groupFreqMerged.Controls.Add(Me.lblFreqMergeUnit)
        Me.groupFreqMerged.Controls.Add(Me.numFreqMerged)
        Me.groupFreqMerged.Controls.Add(Me.lblFreqMergedHeader)
        Me.groupFreqMerged.Dock = System.Windows.Forms.DockStyle.Fill
        Me.groupFreqMerged.Location = New System.Drawing.Point(0, 672)
        Me.groupFreqMerged.Margin = New System.Windows.Forms.Padding(4)
        Me.groupFreqMerged.Name = "groupFreqMerged"
        Me.groupFreqMerged.Padding = New System.Windows.Forms.Padding(4)
        Me.groupFreqMerged.Size = New System.Drawing.Size(878, 105)
        Me.groupFreqMerged.TabIndex = 35
        Me.groupFreqMerged.TabStop = False
        Me.groupFreqMerged.Text = "Frequency Range Merged"
        '
        'lblFreqMergeUnit
        '
        Me.lblFreqMergeUnit.AutoSize = True
        Me.lblFreqMergeUnit.Location = New System.Drawing.Point(604, 33)
        Me.lblFreqMergeUnit.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblFreqMergeUnit.Name = "lblFreqMergeUnit"
        Me.lblFreqMergeUnit.Size = New System.Drawing.Size(42, 21)
        Me.lblFreqMergeUnit.TabIndex = 2
        Me.lblFreqMergeUnit.Text = "MHz"
        '
        'numFreqMerged
        '
        Me.numFreqMerged.Location = New System.Drawing.Point(508, 30)
        Me.numFreqMerged.Margin = New System.Windows.Forms.Padding(4)
        Me.numFreqMerged.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.numFreqMerged.Name = "numFreqMerged"
        Me.numFreqMerged.Size = New System.Drawing.Size(87, 27)
        Me.numFreqMerged.TabIndex = 36
        '
        'lblFreqMergedHeader
        '
        Me.lblFreqMergedHeader.AutoSize = True
        Me.lblFreqMergedHeader.Location = New System.Drawing.Point(14, 33)
        Me.lblFreqMergedHeader.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblFreqMergedHeader.Name = "lblFreqMergedHeader"
        Me.lblFreqMergedHeader.Size = New System.Drawing.Size(496, 21)
        Me.lblFreqMergedHeader.TabIndex = 0
        Me.lblFreqMergedHeader.Text = "Treat the following gap between frequency ranges as contiguous:"
        '
        'groupFreqBand
        '
        Me.groupFreqBand.BackColor = System.Drawing.SystemColors.Window
        Me.groupFreqBand.Controls.Add(Me.splitFreqData)
        Me.groupFreqBand.Dock = System.Windows.Forms.DockStyle.Top
        Me.groupFreqBand.Location = New System.Drawing.Point(0, 129)
        Me.groupFreqBand.Margin = New System.Windows.Forms.Padding(4)
        Me.groupFreqBand.Name = "groupFreqBand"
        Me.groupFreqBand.Padding = New System.Windows.Forms.Padding(4)
        Me.groupFreqBand.Size = New System.Drawing.Size(878, 543)
        Me.groupFreqBand.TabIndex = 31
        Me.groupFreqBand.TabStop = False
        Me.groupFreqBand.Text = "Frequency Bands"
        '
        'splitFreqData
        '
        Me.splitFreqData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitFreqData.Location = New System.Drawing.Point(4, 24)
        Me.splitFreqData.Margin = New System.Windows.Forms.Padding(4)
        Me.splitFreqData.Name = "splitFreqData"
        '
        'splitFreqData.Panel1
        '
        Me.splitFreqData.Panel1.Controls.Add(Me.lvFreq)
        Me.splitFreqData.Panel1.Controls.Add(Me.toolFrequency)
        '
        'splitFreqData.Panel2
        '
        Me.splitFreqData.Panel2.Controls.Add(Me.freqPlot)
        Me.splitFreqData.Size = New System.Drawing.Size(870, 515)
        Me.splitFreqData.SplitterDistance = 401
        Me.splitFreqData.SplitterWidth = 6
        Me.splitFreqData.TabIndex = 3
        '
        'lvFreq
        '
        Me.lvFreq.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colFreqName, Me.colFreqStart, Me.colStopFreq})
        Me.lvFreq.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvFreq.FullRowSelect = True
        Me.lvFreq.HideSelection = False
        Me.lvFreq.Location = New System.Drawing.Point(0, 33)
        Me.lvFreq.Margin = New System.Windows.Forms.Padding(4)
        Me.lvFreq.MultiSelect = False
        Me.lvFreq.Name = "lvFreq"
        Me.lvFreq.Size = New System.Drawing.Size(401, 482)
        Me.lvFreq.TabIndex = 33
        Me.lvFreq.UseCompatibleStateImageBehavior = False
        Me.lvFreq.View = System.Windows.Forms.View.Details
        '
        'colFreqName
        '
        Me.colFreqName.Text = "Frequency Band"
        Me.colFreqName.Width = 200
        '
        'colFreqStart
        '
        Me.colFreqStart.Text = "Start Freq. (MHz)"
        Me.colFreqStart.Width = 100
        '
        'colStopFreq
        '
        Me.colStopFreq.Text = "Stop Freq. (MHz)"
        Me.colStopFreq.Width = 100
        '
        'toolFrequency
        '
        Me.toolFrequency.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.toolFrequency.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.toolFrequency.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolFreqAdd, Me.toolFreqEdit, Me.toolFreqSep1, Me.toolFreqRemove, Me.ToolStripSeparator2, Me.toolFreqImport})
        Me.toolFrequency.Location = New System.Drawing.Point(0, 0)
        Me.toolFrequency.Name = "toolFrequency"
        Me.toolFrequency.Padding = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.toolFrequency.Size = New System.Drawing.Size(401, 33)
        Me.toolFrequency.TabIndex = 32
        Me.toolFrequency.Text = "ToolStrip1"
        '
        'toolFreqAdd
        '
        Me.toolFreqAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolFreqAdd.Image = My.Resources.Resources.add1
        Me.toolFreqAdd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolFreqAdd.Name = "toolFreqAdd"
        Me.toolFreqAdd.Size = New System.Drawing.Size(34, 28)
        Me.toolFreqAdd.Text = "Add"
        '
        'toolFreqEdit
        '
        Me.toolFreqEdit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolFreqEdit.Enabled = False
        Me.toolFreqEdit.Image = My.Resources.Resources.edit2
        Me.toolFreqEdit.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolFreqEdit.Name = "toolFreqEdit"
        Me.toolFreqEdit.Size = New System.Drawing.Size(34, 28)
        Me.toolFreqEdit.Text = "Edit"
        '
        'toolFreqSep1
        '
        Me.toolFreqSep1.Name = "toolFreqSep1"
        Me.toolFreqSep1.Size = New System.Drawing.Size(6, 33)
        '
        'toolFreqRemove
        '
        Me.toolFreqRemove.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolFreqRemove.Enabled = False
        Me.toolFreqRemove.Image = My.Resources.Resources.delete5
        Me.toolFreqRemove.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolFreqRemove.Name = "toolFreqRemove"
        Me.toolFreqRemove.Size = New System.Drawing.Size(34, 28)
        Me.toolFreqRemove.Text = "Remove"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 33)
        '
        'toolFreqImport
        '
        Me.toolFreqImport.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolFreqImport.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFreqImportDefault, Me.mnuFreqImportText})
        Me.toolFreqImport.Image = My.Resources.Resources.freq_transponderset_import
        Me.toolFreqImport.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolFreqImport.Name = "toolFreqImport"
        Me.toolFreqImport.Size = New System.Drawing.Size(42, 28)
        Me.toolFreqImport.Text = "Import"
        '
        'mnuFreqImportDefault
        '
        Me.mnuFreqImportDefault.Name = "mnuFreqImportDefault"
        Me.mnuFreqImportDefault.Size = New System.Drawing.Size(222, 34)
        Me.mnuFreqImportDefault.Text = "From Default"
        '
        'mnuFreqImportText
        '
        Me.mnuFreqImportText.Name = "mnuFreqImportText"
        Me.mnuFreqImportText.Size = New System.Drawing.Size(222, 34)
        Me.mnuFreqImportText.Text = "From Text File"
        '
        'freqPlot
        '
        Me.freqPlot.AllowSelect = True
        Me.freqPlot.Dock = System.Windows.Forms.DockStyle.Fill
        Me.freqPlot.Location = New System.Drawing.Point(0, 0)
        Me.freqPlot.Margin = New System.Windows.Forms.Padding(6, 8, 6, 8)
        Me.freqPlot.Name = "freqPlot"
        Me.freqPlot.ShowStatusBar = True
        Me.freqPlot.ShowTitle = True
        Me.freqPlot.ShowToolBar = True
        Me.freqPlot.Size = New System.Drawing.Size(463, 515)
        Me.freqPlot.TabIndex = 34
        '
        'pnlFrequencyTop
        '
        Me.pnlFrequencyTop.BackColor = System.Drawing.SystemColors.Window
        Me.pnlFrequencyTop.Controls.Add(Me.lblFrequencyText)
        Me.pnlFrequencyTop.Controls.Add(Me.lblFrequencyTitle)
        Me.pnlFrequencyTop.Controls.Add(Me.picFrequency)
        Me.pnlFrequencyTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlFrequencyTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlFrequencyTop.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlFrequencyTop.Name = "pnlFrequencyTop"
        Me.pnlFrequencyTop.Size = New System.Drawing.Size(878, 129)
        Me.pnlFrequencyTop.TabIndex = 6
        '
        'lblFrequencyText
        '
        Me.lblFrequencyText.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblFrequencyText.Location = New System.Drawing.Point(104, 46)
        Me.lblFrequencyText.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblFrequencyText.Name = "lblFrequencyText"
        Me.lblFrequencyText.Size = New System.Drawing.Size(756, 69)
        Me.lblFrequencyText.TabIndex = 2
        Me.lblFrequencyText.Text = "Here you can define the frequency bands used within ZendaDor and how frequency r" &
    "anges are merged."
        '
        'lblFrequencyTitle
        '
        Me.lblFrequencyTitle.AutoSize = True
        Me.lblFrequencyTitle.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFrequencyTitle.Location = New System.Drawing.Point(75, 18)
        Me.lblFrequencyTitle.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblFrequencyTitle.Name = "lblFrequencyTitle"
        Me.lblFrequencyTitle.Size = New System.Drawing.Size(144, 21)
        Me.lblFrequencyTitle.TabIndex = 1
        Me.lblFrequencyTitle.Text = "Frequency Data"
        '
        'picFrequency
        '
        Me.picFrequency.Image = My.Resources.Resources.freq_transponders_large
        Me.picFrequency.Location = New System.Drawing.Point(18, 18)
        Me.picFrequency.Margin = New System.Windows.Forms.Padding(4)
        Me.picFrequency.Name = "picFrequency"
        Me.picFrequency.Size = New System.Drawing.Size(48, 48)
        Me.picFrequency.TabIndex = 0
        Me.picFrequency.TabStop = False
        '
        'pnlLicence
        '
        Me.pnlLicence.Controls.Add(Me.groupLicence)
        Me.pnlLicence.Controls.Add(Me.pnlLicenceTop)
        Me.pnlLicence.Location = New System.Drawing.Point(-1500, -1500)
        Me.pnlLicence.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlLicence.Name = "pnlLicence"
        Me.pnlLicence.Size = New System.Drawing.Size(1102, 914)
        Me.pnlLicence.TabIndex = 67
        '
        'groupLicence
        '
        Me.groupLicence.BackColor = System.Drawing.SystemColors.Window
        Me.groupLicence.Controls.Add(Me.btnLicenceQuotation)
        Me.groupLicence.Controls.Add(Me.btnLicenceRequest)
        Me.groupLicence.Controls.Add(Me.btnLicenceDetails)
        Me.groupLicence.Controls.Add(Me.lblLicenceIFICFullExpiry)
        Me.groupLicence.Controls.Add(Me.lblLicenceIFICFullExpiryHeader)
        Me.groupLicence.Controls.Add(Me.lblLicenceIFICExpiry)
        Me.groupLicence.Controls.Add(Me.lblLicenceIFICExpiryHeader)
        Me.groupLicence.Controls.Add(Me.lblLicenceCIFullExpiry)
        Me.groupLicence.Controls.Add(Me.lblLicenceCIFullExpiryHeader)
        Me.groupLicence.Controls.Add(Me.lblLicenceCIExpiry)
        Me.groupLicence.Controls.Add(Me.lblLicenceCIExpiryHeader)
        Me.groupLicence.Controls.Add(Me.lblLicenceAP30B_A4FullExpiry)
        Me.groupLicence.Controls.Add(Me.lblLicenceAP30B_A4FullExpiryHeader)
        Me.groupLicence.Controls.Add(Me.lblLicenceAP30B_A4Expiry)
        Me.groupLicence.Controls.Add(Me.lblLicenceAP30B_A4ExpiryHeader)
        Me.groupLicence.Controls.Add(Me.lblLicenceAP8FullExpiry)
        Me.groupLicence.Controls.Add(Me.lblLicenceAP8FullExpiryHeader)
        Me.groupLicence.Controls.Add(Me.lblLicenceAP8Expiry)
        Me.groupLicence.Controls.Add(Me.lblLicenceAP8ExpiryHeader)
        Me.groupLicence.Controls.Add(Me.lblLicencePFDFullExpiry)
        Me.groupLicence.Controls.Add(Me.lblLicencePFDFullExpiryHeader)
        Me.groupLicence.Controls.Add(Me.lblLicencePFDExpiry)
        Me.groupLicence.Controls.Add(Me.lblLicencePFDExpiryHeader)
        Me.groupLicence.Controls.Add(Me.lblLicenceANTENNAFullExpiry)
        Me.groupLicence.Controls.Add(Me.lblLicenceANTENNAFullExpiryHeader)
        Me.groupLicence.Controls.Add(Me.lblLicenceANTENNAExpiry)
        Me.groupLicence.Controls.Add(Me.lblLicenceANTENNAExpiryHeader)
        Me.groupLicence.Controls.Add(Me.lblLicenceFREQFullExpiry)
        Me.groupLicence.Controls.Add(Me.lblLicenceFREQFullExpiryHeader)
        Me.groupLicence.Controls.Add(Me.lblLicenceFREQExpiry)
        Me.groupLicence.Controls.Add(Me.lblLicenceFREQExpiryHeader)
        Me.groupLicence.Controls.Add(Me.lblLicenceBEAMEFullExpiry)
        Me.groupLicence.Controls.Add(Me.lblLicenceBEAMEFullExpiryHeader)
        Me.groupLicence.Controls.Add(Me.lblLicenceBEAMEExpiry)
        Me.groupLicence.Controls.Add(Me.lblLicenceBEAMEExpiryHeader)
        Me.groupLicence.Controls.Add(Me.lblLicenceBEAMVFullExpiry)
        Me.groupLicence.Controls.Add(Me.lblLicenceBEAMVFullExpiryHeader)
        Me.groupLicence.Controls.Add(Me.lblLicenceBEAMVExpiry)
        Me.groupLicence.Controls.Add(Me.lblLicenceBEAMVExpiryHeader)
        Me.groupLicence.Controls.Add(Me.lblLicenceUCSFullExpiry)
        Me.groupLicence.Controls.Add(Me.lblLicenceUCSFullExpiryHeader)
        Me.groupLicence.Controls.Add(Me.lblLicenceUCSExpiry)
        Me.groupLicence.Controls.Add(Me.lblLicenceUCSExpiryHeader)
        Me.groupLicence.Controls.Add(Me.lblLicenceSNLFullExpiry)
        Me.groupLicence.Controls.Add(Me.lblLicenceSNLFullExpiryHeader)
        Me.groupLicence.Controls.Add(Me.lblLicenceSNLExpiry)
        Me.groupLicence.Controls.Add(Me.lblLicenceSNLExpiryHeader)
        Me.groupLicence.Controls.Add(Me.lblLicenceSNSFullExpiry)
        Me.groupLicence.Controls.Add(Me.lblLicenceSNSFullExpiryHeader)
        Me.groupLicence.Controls.Add(Me.lblLicenceNote)
        Me.groupLicence.Controls.Add(Me.btnLicenceIFIC)
        Me.groupLicence.Controls.Add(Me.btnLicenceCI)
        Me.groupLicence.Controls.Add(Me.btnLicenceAP30B_A4)
        Me.groupLicence.Controls.Add(Me.btnLicenceAP8)
        Me.groupLicence.Controls.Add(Me.btnLicencePFD)
        Me.groupLicence.Controls.Add(Me.btnLicenceAntenna)
        Me.groupLicence.Controls.Add(Me.btnLicenceFreq)
        Me.groupLicence.Controls.Add(Me.btnLicenceBeamE)
        Me.groupLicence.Controls.Add(Me.btnLicenceBeamV)
        Me.groupLicence.Controls.Add(Me.btnLicenceUCS)
        Me.groupLicence.Controls.Add(Me.btnLicenceSNL)
        Me.groupLicence.Controls.Add(Me.btnLicenceSNS)
        Me.groupLicence.Controls.Add(Me.picLicenceImageIFIC)
        Me.groupLicence.Controls.Add(Me.picLicenceImageCI)
        Me.groupLicence.Controls.Add(Me.picLicenceImageAP30B_A4)
        Me.groupLicence.Controls.Add(Me.picLicenceImageAP8)
        Me.groupLicence.Controls.Add(Me.picLicenceImagePFD)
        Me.InitializeComponentPart2()
        Me.InitializeComponentPart3()
        Me.InitializeComponentPart4()
    End Sub


End Class
