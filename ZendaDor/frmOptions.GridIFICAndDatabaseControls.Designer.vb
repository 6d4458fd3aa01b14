Partial Class frmOptions
    Inherits ZendaDor.frmDock

    Friend WithEvents chkAnalysisCIPriority As CheckBox
#Disable Warning IDE1006 ' Naming Styles
    Friend WithEvents chkAnalysisCIAssMaxBWOnly As CheckBox
#Enable Warning IDE1006 ' Naming Styles
    Friend WithEvents picAnalysisAP30B_A4 As PictureBox
    Friend WithEvents picAnalysisAP8 As PictureBox
#Disable Warning IDE1006 ' Naming Styles
    Friend WithEvents cmbAnalysisCIResult As ComboBox
#Enable Warning IDE1006 ' Naming Styles
    Friend WithEvents lblAnalysisCIResultType As Label
#Disable Warning IDE1006 ' Naming Styles
    Friend WithEvents pnlGridTop As Panel
    Friend WithEvents lblGridText As Label
    Friend WithEvents lblGridTitle As Label
    Friend WithEvents picGrid As PictureBox
    Friend WithEvents groupGrid As GroupBox
    Friend WithEvents radioGridXR2 As RadioButton
    Friend WithEvents radioGridSmall As RadioButton
    Friend WithEvents radioGridGlobal As RadioButton
#Enable Warning IDE1006 ' Naming Styles
    Friend WithEvents lblGridResolution As Label
#Disable Warning IDE1006 ' Naming Styles
    Friend WithEvents cmbGridResolution As ComboBox
#Enable Warning IDE1006 ' Naming Styles
    Friend WithEvents ctrlGridBeam As ctrlBeamViewer
    Friend WithEvents pnlIFICProcTop As Panel
    Friend WithEvents lblIFICProcText As Label
    Friend WithEvents lblIFICProcTitle As Label
    Friend WithEvents picIFICProc As PictureBox
    Friend WithEvents groupIFIC As GroupBox
    Friend WithEvents cIFICOptions As ctrlIFICProcessingOptions
    Friend WithEvents pnlIFICProcTop2 As Panel
#Disable Warning IDE1006 ' Naming Styles
    Friend WithEvents chkIFICProcAutoStart As CheckBox
    Friend WithEvents btnIFICCollection As Button
#Enable Warning IDE1006 ' Naming Styles
    Friend WithEvents lblITUSBErr As Label
    Friend WithEvents lblITUGIMSErr As Label
    Friend WithEvents lblITUIDWMErr As Label
    Friend WithEvents lblITUAPLErr As Label
    Friend WithEvents lblSpaceTrackProgress As Label
    Friend WithEvents btnUpdateSpaceTrack As Button
#Disable Warning IDE1006 ' Naming Styles
    Friend WithEvents txtBrowseSpaceTrackPassword As TextBox
#Enable Warning IDE1006 ' Naming Styles
    Friend WithEvents lblBrowseSpaceTrackPassword As Label
#Disable Warning IDE1006 ' Naming Styles
    Friend WithEvents txtBrowseSpaceTrackUsername As TextBox
#Enable Warning IDE1006 ' Naming Styles
    Friend WithEvents lblBrowseSpaceTrackUserName As Label
    Friend WithEvents btnSpaceTrack As Button
    Friend WithEvents btnSpaceTrackImport As Button
    Friend WithEvents btnUCSImport As Button
    Friend WithEvents btnSNLCImport As Button
    Friend WithEvents btnSNLBImport As Button
    Friend WithEvents rtSpaceTrackText As RichTextBox
    Friend WithEvents btnSNLCSupport As Button
    Friend WithEvents lblSNLCFinished As Label
#Enable Warning IDE1006 ' Naming Styles
    Friend WithEvents btnSNLBSupport As Button
#Disable Warning IDE1006 ' Naming Styles
    Friend WithEvents btnSpaceTrackSupport As Button
#Enable Warning IDE1006 ' Naming Styles
    Friend WithEvents lblSpaceTrackFinished As Label
    Friend WithEvents btnUCSSupport As Button
    Friend WithEvents lblUCSFinished As Label
    Friend WithEvents progSNLB As ctrlProgressCircularMarquee
    Friend WithEvents lblSNLBFinished As Label
    Friend WithEvents progSNLC As ctrlProgressCircularMarquee
    Friend WithEvents progSpaceTrack As ctrlProgressCircularMarquee
    Friend WithEvents progUCS As ctrlProgressCircularMarquee
    Friend WithEvents progSNLBIU As ctrlProgressCircularMarquee
    Friend WithEvents lblSNLBIUFinished As Label
#Enable Warning IDE1006 ' Naming Styles
End Class
