' Designer-managed part of a dockable form, derived from frmDock and implementing
' frmDockInterface, that holds a list view, a coordination-requirements summary, a message list
' and a toolbar with analysis, sort and export menus. Its fields keep the controls, the state
' shared by three cancellable operations, one instance of each coordination rule class, and dotted
' option keys. Disposal releases the designer component container first and then always hands off
' to the base form.
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmIFICProcessing
    Inherits frmDock
    Implements frmDockInterface

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block ensures the base form is disposed even if releasing the component
        ' container throws.
        Try
            ' When disposing is False, the components are left alone and only the base class runs.
            ' The container can also be Nothing if the form never created one.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Controls are declared WithEvents so that handler methods can attach to them through Handles
    ''' clauses rather than explicit AddHandler calls.
    ''' </summary>
    Friend WithEvents toolBrowseData As ToolStripButton
    Friend WithEvents status As StatusStrip
    Friend WithEvents statusText As ToolStripStatusLabel
    Friend WithEvents statusProgressLabel As ToolStripStatusLabel
    Friend WithEvents statusProgress As ToolStripProgressBar
    Friend WithEvents splitMessage As SplitContainer
    Friend WithEvents splitMain As SplitContainer
    Friend WithEvents lv As ctrlListViewExtended
    Friend WithEvents summary As ctrlCoordinationRequirements
    Friend WithEvents messages As ctrlMessageList
    Friend WithEvents splitCompatibility As SplitContainer
    Friend WithEvents tableLayout As TableLayoutPanel
    Friend WithEvents lblCompatibility As Label
    Friend WithEvents btnCompatibilityRefresh As Button
    Friend WithEvents tool As ToolStrip
    Friend WithEvents toolPerformAnalysis As ToolStripSplitButton
    Friend WithEvents mnuPerformFull As ToolStripMenuItem
    Friend WithEvents il As ImageList
    Friend WithEvents mnuPerformITU As ToolStripMenuItem
    Friend WithEvents mnuPerformOptions As ToolStripMenuItem
    Friend WithEvents toolSep0 As ToolStripSeparator
    Friend WithEvents toolData As ToolStripButton
    Friend WithEvents toolSep5 As ToolStripSeparator
    Friend WithEvents toolSort As ToolStripSplitButton
    Friend WithEvents toolExportSummary As ToolStripMenuItem
    Friend WithEvents toolExportText As ToolStripMenuItem
    Friend WithEvents toolExportCSV As ToolStripMenuItem
    Friend WithEvents DetailedAffectedNetworkSummaryToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents toolExportDetailedText As ToolStripMenuItem
    Friend WithEvents toolExportDetailedCSV As ToolStripMenuItem

    Private LVKEY As String

    ''' <summary>
    ''' These colours are public, mutable fields with no initial value here, so they stay
    ''' Color.Empty until something assigns them.
    ''' </summary>
    Public COLOUR_RED As Color
    Public COLOUR_LIGHTRED As Color
    Public COLOUR_BLUE As Color
    Public COLOUR_YELLOW As Color
    Public COLOUR_GREEN As Color
    Public COLOUR_GRAY As Color

    Dim objInit As InitObject

    ''' <summary>
    ''' There is one cancellation source per kind of operation, so cancelling one of them leaves the
    ''' other two running.
    ''' </summary>
    Dim csPerformIFICProcessing As Threading.CancellationTokenSource
    Dim csPerformItemProcess As Threading.CancellationTokenSource
    Dim csPerformPopulateListView As Threading.CancellationTokenSource

    ''' <summary>
    ''' Pending-request state. The list-view and whole-run requests need only a flag, while an item
    ''' request also stores the ListViewItem and the enumIFICOptions value it was asked with.
    ''' </summary>
    Private blnPopulatedListView As Boolean
    Private blnPerformListViewInQueue As Boolean
    Private blnPerformIFICProcessingInQueue As Boolean
    Private blnPerformItemProcessingInQueue As Boolean
    Private objPerformItemProcessingInQueue As ListViewItem
    Private objPerformitemProcessingInQueueOptions As enumIFICOptions

    Dim homeData As List(Of FilingData)

    Dim Admin As String
    Dim SatelliteOrganisation As String
    ''' <summary>
    ''' The nullable type lets "no operating agency" (Nothing) be told apart from an agency value of
    ''' zero.
    ''' </summary>
    Dim OperatingAgency? As Integer

    Dim IFICNumber As Integer

    Dim lstCountries As List(Of String)
    ''' <summary>
    ''' Entries may be Nothing. vNoticeCount is kept as a separate field, so it is not guaranteed to
    ''' match the list's Count.
    ''' </summary>
    Dim vNoticeIDs As List(Of Integer?)
    Dim vNoticeCount As Integer
    Dim curItemTag As IFIC_Processing.ItemTag

    Dim curIndex As Integer

    ''' <summary>
    ''' Total and current item positions, as counters that can feed the status-bar progress label
    ''' and bar.
    ''' </summary>
    Dim intTotalItemsInProcessing As Integer
    Dim intCurrentItemInProcessing As Integer

    ''' <summary>
    ''' Each coordination object is created as soon as the form is constructed, and WithEvents lets
    ''' the form handle the events they raise.
    ''' </summary>
    Dim WithEvents api_res As New Coordination.API_ResolutionOfDifficulties
    Dim WithEvents art23_13B As New Coordination.Article23_13B
    Dim WithEvents ap5 As New Coordination.Appendix5
    Dim WithEvents ap30_a1 As New Coordination.Appendix30_Annex1
    Dim WithEvents ap30_a4 As New Coordination.Appendix30_Annex4
    Dim WithEvents ap30a_a1 As New Coordination.Appendix30A_Annex1
    Dim WithEvents ap30a_a4 As New Coordination.Appendix30A_Annex4
    Dim WithEvents ap30b_a4 As New Coordination.Appendix30B_Annex4
    Dim WithEvents ap30b_66 As New Coordination.Appendix30B_6_6
    Dim WithEvents art11_28_1 As New Coordination.Article11_28_1
    Dim WithEvents art9_52_1 As New Coordination.Article9_52_1

    ''' <summary>
    ''' Option keys form a dot-separated hierarchy in which the text before the first dot names the
    ''' group. For example, "crc.ap5.941" sits under "crc.ap5", which sits under "crc". Values do
    ''' not always echo the constant names: OPTION_APIA_NTSC holds "apia.nstc".
    ''' </summary>
    Private Const OPTION_IGNOREADM As String = "ignoreadm"
    Private Const OPTION_APIA As String = "apia"
    Private Const OPTION_APIA_ITU As String = "apia.itu"
    Private Const OPTION_APIA_NTSC As String = "apia.nstc"
    Private Const OPTION_APIA_NTSC_44V As String = "apia.nstc.44v"
    Private Const OPTION_APIA_NTSC_44I As String = "apia.nstc.44i"
    Private Const OPTION_APIA_STC As String = "apia.stc"
    Private Const OPTION_APIB As String = "apib"
    Private Const OPTION_APIB_ITU As String = "apib.itu"
    Private Const OPTION_APIB_STC As String = "apib.nstc"
    Private Const OPTION_CRC As String = "crc"
    Private Const OPTION_CRC_ITU As String = "crc.itu"
    Private Const OPTION_CRC_AP5 As String = "crc.ap5"
    Private Const OPTION_CRC_AP5_941 As String = "crc.ap5.941"
    Private Const OPTION_CRC_AP3030AA4 As String = "crc.ap3030aa4"
    Private Const OPTION_CRC_SA2313B As String = "crc.sa2313b"
    Private Const OPTION_CRC_952_1 As String = "crc.952_1"
    Private Const OPTION_CRD As String = "crd"
    Private Const OPTION_CRD_ITU As String = "crd.itu"
    Private Const OPTION_CRD_AP5 As String = "crd.ap5"
    Private Const OPTION_CRE As String = "cre"
    Private Const OPTION_CRE_ITU As String = "cre.itu"
    Private Const OPTION_CRE_941 As String = "cre.941"
    Private Const OPTION_CRF As String = "crf"
    Private Const OPTION_CRF_ITU As String = "crf.itu"
    Private Const OPTION_CRF_AP5 As String = "crf.ap5"
    Private Const OPTION_CRF_SA2313B As String = "crf.sa2313b"
    Private Const OPTION_AP3030AFC As String = "ap3030afc"
    Private Const OPTION_AP3030AFC_ITU As String = "ap3030afc.itu"
    Private Const OPTION_AP3030AFC_AP5 As String = "ap3030afc.ap5"
    Private Const OPTION_AP3030AFC_AP3030AA4 As String = "ap3030afc.ap3030aa4"
    Private Const OPTION_AP3030AFD As String = "ap3030afd"
    Private Const OPTION_AP3030AFD_ITU As String = "ap3030afd.itu"
    Private Const OPTION_AP30E As String = "ap30e"
    Private Const OPTION_AP30E_ITU As String = "ap30e.itu"
    Private Const OPTION_AP30E_AP30A1 As String = "ap30e.ap30a1"
    Private Const OPTION_AP30E_SA2313B As String = "ap30e.sa2313b"
    Private Const OPTION_AP30AE As String = "ap30ae"
    Private Const OPTION_AP30AE_ITU As String = "ap30ae.itu"
    Private Const OPTION_AP30AE_AP30AA1 As String = "ap30ae.ap30aa1"
    Private Const OPTION_AP3030AE As String = "ap3030ae"
    Private Const OPTION_AP3030AE_ITU As String = "ap3030ae.itu"
    Private Const OPTION_AP3030AE_AP3030AA1 As String = "ap3030ae.ap3030aa1"
    Private Const OPTION_AP30BA6A As String = "ap30ba6a"
    Private Const OPTION_AP30BA6A_ITU As String = "ap30ba6a.itu"
    Private Const OPTION_AP30BA6A_AP30BA4 As String = "ap30ba6a.ap30ba4"
    Private Const OPTION_AP30BA6A_AP30B66 As String = "ap30ba6a.ap30b66"
    ''' <summary>
    ''' The part keys use mixed case ("partIS", "partIIS", "partIIIS"), so any comparison against
    ''' them has to match that exact casing unless it ignores case.
    ''' </summary>
    Private Const OPTION_PARTIS As String = "partIS"
    Private Const OPTION_PARTIS_ITU As String = "partIS.itu"
    Private Const OPTION_PARTIS_NTSC As String = "partIS.nstc"
    Private Const OPTION_PARTIIS As String = "partIIS"
    Private Const OPTION_PARTIIS_ITU As String = "partIIS.itu"
    Private Const OPTION_PARTIIIS As String = "partIIIS"
    Private Const OPTION_PARTIIIS_ITU As String = "partIIIS.itu"
End Class
