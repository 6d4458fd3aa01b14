' Shows a settings window as a tree of option categories. Each node's Tag holds an enumOption
' value that picks one docked panel to show, a help topic and an icon key. Initialize loads the
' saved form settings and selects the node for the option it is given. It then shows that node's
' panel and sets IsInitialized, after which each tree selection refreshes the panel. UpdateIcons
' walks the tree and swaps a node's icon for its "error" variant when that category fails
' validation. Closing the form or pressing Escape calls Cancel on each background-work field that
' is set.
Imports System.Threading

Partial Public Class frmOptions
    Inherits frmDock
    Implements frmDockInterface

#Region "Controls"
#End Region

#Region "Variables"
    ''' <summary>
    ''' Set to True when the form starts closing, before the background work is cancelled.
    ''' </summary>
    Private blnClose As Boolean = False
    Private blnGridInitializing As Boolean = True
#End Region

#Region "Form"
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

        pnlAnalysis.Dock = DockStyle.Fill
        ' Every panel fills the same area, so DisplayData only has to toggle Visible to switch
        ' pages.
        pnlGeneral.Dock = DockStyle.Fill
        pnlBrowse.Dock = DockStyle.Fill
        pnlIFICProc.Dock = DockStyle.Fill
        pnlGrid.Dock = DockStyle.Fill
        pnlReport.Dock = DockStyle.Fill
        pnlLicence.Dock = DockStyle.Fill
        pnlFrequency.Dock = DockStyle.Fill

        ' Image keys are the enum name, plus "error" for the failed state, because UpdateIcons
        ' builds the key from node.Tag.ToString. Only General, Browse and Licence have an "error"
        ' image, and these are the only categories UpdateIcons can mark as failed.
        il.Images.Add(enumOption.General.ToString, My.Resources.options)
        il.Images.Add(enumOption.General.ToString & "error", My.Resources.options_error)

        il.Images.Add(enumOption.Browse.ToString, My.Resources.database_browse)
        il.Images.Add(enumOption.Browse.ToString & "error", My.Resources.database_browse_error)
        il.Images.Add(enumOption.Freq.ToString, My.Resources.freq_transponders)
        il.Images.Add(enumOption.Analysis.ToString, My.Resources.analysis)
        il.Images.Add(enumOption.Grid.ToString, My.Resources.grid)
        il.Images.Add(enumOption.Report.ToString, My.Resources.report)


        il.Images.Add(enumOption.Licence.ToString, My.Resources.certificate)
        il.Images.Add(enumOption.Licence.ToString & "error", My.Resources.certificate_error)
        il.Images.Add(enumOption.IFIC.ToString, My.Resources.ific)

        tree.ImageList = il

        Dim parentGen As TreeNode

        ' The tree has two roots. General holds Browse, Freq, Analysis and IFIC, and Analysis
        ' holds Report and Grid. Licence is the second root. Each Tag is set to an enumOption,
        ' which FindNodeFromTag, DisplayData, SaveData, UpdateIcons and the F1 handler all read
        ' back.
        parentGen = tree.Nodes.Add("General Options")
        parentGen.ImageKey = enumOption.General.ToString
        parentGen.SelectedImageKey = enumOption.General.ToString
        parentGen.Tag = enumOption.General

        Dim parentBrowse As TreeNode
        parentBrowse = parentGen.Nodes.Add("Browse Database Options")
        parentBrowse.ImageKey = enumOption.Browse.ToString
        parentBrowse.SelectedImageKey = enumOption.Browse.ToString
        parentBrowse.Tag = enumOption.Browse

        Dim parentFreq As TreeNode
        parentFreq = parentGen.Nodes.Add("Frequency Data")
        parentFreq.ImageKey = enumOption.Freq.ToString
        parentFreq.SelectedImageKey = enumOption.Freq.ToString
        parentFreq.Tag = enumOption.Freq

        Dim parent As TreeNode
        parent = parentGen.Nodes.Add("Analysis Options")
        parent.ImageKey = enumOption.Analysis.ToString
        parent.SelectedImageKey = enumOption.Analysis.ToString
        parent.Tag = enumOption.Analysis

        Dim childRep As TreeNode
        childRep = parent.Nodes.Add("Report Data")
        childRep.ImageKey = enumOption.Report.ToString
        childRep.SelectedImageKey = enumOption.Report.ToString
        childRep.Tag = enumOption.Report

        Dim child As TreeNode
        child = parent.Nodes.Add("Service Area Gridding")
        child.ImageKey = enumOption.Grid.ToString
        child.SelectedImageKey = enumOption.Grid.ToString
        child.Tag = enumOption.Grid

        Dim parentIFICproc As TreeNode
        parentIFICproc = parentGen.Nodes.Add("IFIC Processing Options")
        parentIFICproc.ImageKey = enumOption.IFIC.ToString
        parentIFICproc.SelectedImageKey = enumOption.IFIC.ToString
        parentIFICproc.Tag = enumOption.IFIC

        Dim parentLicence As TreeNode
        parentLicence = tree.Nodes.Add("Licence Information")
        parentLicence.ImageKey = enumOption.Licence.ToString
        parentLicence.SelectedImageKey = enumOption.Licence.ToString
        parentLicence.Tag = enumOption.Licence

        tree.ExpandAll()

    End Sub

    ''' <summary>
    ''' The flag is set and the work cancelled before the layout is saved.
    ''' </summary>
    Private Sub frmOptions_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        blnClose = True
        ThreadsCancel()

        SaveLayout(Me)
    End Sub

    ''' <summary>
    ''' SelectedNode is set while IsInitialized is still False, so tree_AfterSelect skips
    ''' DisplayData there. DisplayData then runs once at the end. If obj is not an enumOption, is
    ''' None, or matches no node, the selection is left as it was.
    ''' </summary>
    Public Sub Initialize(obj As Object) Implements frmDockInterface.Initialize
        APP_SETTINGS.LoadFormSettings(Me, Me.Name, False)
        If TypeOf obj Is enumOption Then
            Dim objOpt As enumOption = DirectCast(obj, enumOption)
            Select Case objOpt
                Case enumOption.None
                    ' Do nothing
                Case Else
                    Dim node As TreeNode
                    node = FindNodeFromTag(tree.Nodes, objOpt)
                    If node IsNot Nothing Then
                        tree.SelectedNode = node
                    End If
            End Select
        End If
        DisplayData()
        ' From here on, tree_AfterSelect refreshes the panel on each change of selection.
        IsInitialized = True
    End Sub

    ''' <summary>
    ''' Returns the selected category so a later Initialize call can reselect it. It returns None
    ''' when there is no selection or the node has no Tag.
    ''' </summary>
    Public Function SaveData() As Object Implements frmDockInterface.SaveData
        If tree.SelectedNode IsNot Nothing AndAlso tree.SelectedNode.Tag IsNot Nothing Then
            Return DirectCast(tree.SelectedNode.Tag, enumOption)
        Else
            Return enumOption.None
        End If
    End Function

    ''' <summary>
    ''' Icons are refreshed first, then the visible panel is rebuilt so it reflects the new licence
    ''' state.
    ''' </summary>
    Public Sub UpdateLicence() Implements frmDockInterface.UpdateLicence
        UpdateIcons()
        DisplayData()
    End Sub
#End Region

    ''' <summary>
    ''' Searches the tree recursively. A node whose Tag equals objOption is returned at once;
    ''' otherwise its children are searched and the result is held in nodeFound. It returns Nothing
    ''' when no node matches.
    ''' </summary>
    Private Function FindNodeFromTag(nodes As TreeNodeCollection, objOption As enumOption) As TreeNode
        Dim nodeFound As TreeNode = Nothing
        For Each n As TreeNode In nodes
            If n.Tag IsNot Nothing AndAlso DirectCast(n.Tag, enumOption) = objOption Then
                Return n
            Else
                If n.Nodes.Count > 0 Then
                    nodeFound = FindNodeFromTag(n.Nodes, objOption)
                End If
            End If
        Next
        Return nodeFound
    End Function

    ''' <summary>
    ''' Displays the panel based on the option selected
    ''' </summary>
    Private Sub DisplayData()
        ' The matching Initialize_* routine refreshes the panel's controls before it is shown. If
        ' nothing valid is selected, pnl stays Nothing and every panel is hidden.
        Dim pnl As Panel = Nothing
        If tree.SelectedNode IsNot Nothing AndAlso
            TypeOf tree.SelectedNode.Tag Is enumOption Then
            Select Case DirectCast(tree.SelectedNode.Tag, enumOption)
                Case enumOption.Analysis
                    Initialize_Analysis()
                    pnl = pnlAnalysis
                Case enumOption.Browse
                    Initialize_Browse()
                    pnl = pnlBrowse
                Case enumOption.Freq
                    Initialize_Frequency()
                    pnl = pnlFrequency
                ' None shares the General page.
                Case enumOption.General, enumOption.None
                    Initialize_GeneralOptions()
                    pnl = pnlGeneral
                Case enumOption.Grid
                    Initialize_Grid()
                    pnl = pnlGrid
                Case enumOption.IFIC
                    Initialize_IFIC()
                    pnl = pnlIFICProc
                Case enumOption.Licence
                    Initialize_Licence()
                    pnl = pnlLicence
                Case enumOption.Report
                    Initialize_Report()
                    pnl = pnlReport
            End Select
        End If
        ' Each panel is visible only when it is the chosen one, so at most one panel shows at a
        ' time.
        pnlAnalysis.Visible = pnl Is pnlAnalysis
        pnlBrowse.Visible = pnl Is pnlBrowse
        pnlFrequency.Visible = pnl Is pnlFrequency
        pnlGeneral.Visible = pnl Is pnlGeneral
        pnlGrid.Visible = pnl Is pnlGrid
        pnlIFICProc.Visible = pnl Is pnlIFICProc
        pnlLicence.Visible = pnl Is pnlLicence
        pnlReport.Visible = pnl Is pnlReport
    End Sub

    ''' <summary>
    ''' Called with no argument, it starts at the tree roots and recurses into child collections.
    ''' For example, if Validated_Browse returns False, the Browse node gets the key "Browseerror",
    ''' the image added in the constructor.
    ''' </summary>
    Private Sub UpdateIcons(Optional nodes As TreeNodeCollection = Nothing)
        If nodes Is Nothing Then
            nodes = tree.Nodes
        End If

        For Each node As TreeNode In nodes
            If node.Tag IsNot Nothing AndAlso
                TypeOf node.Tag Is enumOption Then
                Dim blnOK As Boolean = True
                Select Case DirectCast(node.Tag, enumOption)
                    ' Categories without a case, including Analysis and Report, keep blnOK = True
                    ' and always show the normal icon.
                    Case enumOption.Browse
                        blnOK = Validated_Browse()
                    Case enumOption.General
                        blnOK = Validated_General()
                    Case enumOption.Licence
                        blnOK = Validated_Licence()
                    Case enumOption.Analysis
                    Case enumOption.Report
                End Select
                Dim strImage As String = node.Tag.ToString
                If Not blnOK Then strImage &= "error"
                node.ImageKey = strImage
                node.SelectedImageKey = strImage
            End If
            If node.Nodes.Count > 0 Then
                UpdateIcons(node.Nodes)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Each field is checked for Nothing first, so cancelling when one is unset causes no error.
    ''' </summary>
    Public Sub ThreadsCancel()

        If csSNLB IsNot Nothing Then csSNLB.Cancel()
        If csSNLC IsNot Nothing Then csSNLC.Cancel()
        If csSNLBIU IsNot Nothing Then csSNLBIU.Cancel()

        If csSpaceTrack IsNot Nothing Then Call csSpaceTrack.Cancel()
        If csUCS IsNot Nothing Then Call csUCS.Cancel()
    End Sub

    Private Sub frmOptions_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        ' Escape cancels background work. F1 opens the help topic for the selected category.
        Select Case e.KeyCode
            Case Keys.Escape
                Call ThreadsCancel()
            Case Keys.F1
                If tree.SelectedNode IsNot Nothing AndAlso
                    TypeOf tree.SelectedNode.Tag Is enumOption Then
                    Select Case DirectCast(tree.SelectedNode.Tag, enumOption)
                        Case enumOption.None
                            OpenHelp(Me, "Options")
                        Case enumOption.Analysis
                            OpenHelp(Me, "AnalysisOptions")
                        Case enumOption.Browse
                            OpenHelp(Me, "BrowseDatabaseOptions")
                        Case enumOption.Freq
                            OpenHelp(Me, "FrequencyData")
                        Case enumOption.General
                            OpenHelp(Me, "GeneralOptions")
                        Case enumOption.Grid
                            OpenHelp(Me, "ServiceAreaGridding")
                        Case enumOption.IFIC
                            OpenHelp(Me, "IFICProcessingOptions")
                        Case enumOption.Licence
                            OpenHelp(Me, "LicenceInformation")
                        Case enumOption.Report
                            OpenHelp(Me, "ReportData")
                    End Select
                End If
        End Select

    End Sub

#Region "Tree"
    ''' <summary>
    ''' The guard skips DisplayData for selections made before Initialize finishes.
    ''' </summary>
    Private Sub tree_AfterSelect(sender As Object, e As System.Windows.Forms.TreeViewEventArgs) Handles tree.AfterSelect
        If IsInitialized Then DisplayData()
    End Sub
#End Region

#Region "General Options"
    ''' <summary>
    ''' OutputITULink also writes txtGeneralITUGIMSDB and refreshes the ITU module status images.
    ''' Validation_General then sets the field's error and updates the tree icons.
    ''' </summary>
    Private Sub Initialize_GeneralOptions()
        txtGeneralUserPath.Text = PATH_USER.FullName
        txtGeneralOutputPath.Text = Options.OutputFiles
        chkGeneralLinkHTTP.Checked = Options.LinkHTTP
        chkGeneralLinkPDF.Checked = Options.LinkPDF
        txtGeneralITUGIMSDB.Text = Options.ITUGIMSDefaultDatabase
        OutputITULink()
        txtGeneralHelpDir.Text = Options.HelpLocation

        Validation_General()
    End Sub

    ''' <summary>
    ''' Returns False if the space reference or GIMS database path is empty or missing on disk, or
    ''' if any of the four ITU module objects is Nothing. UpdateIcons uses this result to pick the
    ''' General icon.
    ''' </summary>
    Private Function Validated_General() As Boolean
        If Options.ITUSpaceRefDB = "" OrElse
            Not IO.File.Exists(Options.ITUSpaceRefDB) Then
            Return False
        ElseIf Options.ITUGIMSDefaultDatabase = "" OrElse
            Not IO.File.Exists(Options.ITUGIMSDefaultDatabase) Then
            Return False
        ElseIf ITU_APL Is Nothing Then
            Return False
        ElseIf ITU_IDWM Is Nothing Then
            Return False
        ElseIf ITU_GIMS Is Nothing Then
            Return False
        ElseIf ITU_SHAPEDBEAM Is Nothing Then
            Return False
        Else
            Return True
        End If

    End Function
    Private Sub Validation_General()
        ' The old message is cleared first so it disappears once the problem is gone. Both checks
        ' below write to the same control, so when both fail, the ITU link message replaces the
        ' file message.
        err.SetError(txtGeneralITUGIMSDB, "")

        If Options.ITUGIMSDefaultDatabase = "" OrElse
            Not IO.File.Exists(Options.ITUGIMSDefaultDatabase) Then

            err.SetError(txtGeneralITUGIMSDB, "File does not exist.")
        End If

        If ITU_APL Is Nothing OrElse
            ITU_IDWM Is Nothing OrElse
            ITU_GIMS Is Nothing OrElse
            ITU_SHAPEDBEAM Is Nothing Then

            err.SetError(txtGeneralITUGIMSDB, "ITU Link up not functioning correctly. Please ensure you have installed the relevant ITU software packages and are pointing to the correct location for the ITU system files.")
        End If
        ' Refreshing the tree afterwards keeps the General node's icon in step with the new state.
        UpdateIcons()
    End Sub


    Private Sub OutputITULink()
        Dim strAPL As String = ""
        Dim strGIMS As String = ""
        Dim strSB As String = ""
        Dim strIDWM As String = ""
        ' The four strings passed here are then shown as the per-module messages in the labels
        ' below.
        Initialisation.ITUModules(strAPL, strGIMS, strSB, strIDWM)

        txtGeneralITUGIMSDB.Text = Options.ITUGIMSDefaultDatabase

        ' Each of the four ITU modules shows the validate image when its object is loaded and the
        ' delete image when it is Nothing.
        If ITU_APL Is Nothing Then
            picITUAPL.Image = My.Resources.delete4
        Else
            picITUAPL.Image = My.Resources.validate
        End If
        lblITUAPLErr.Text = strAPL
        If ITU_IDWM Is Nothing Then
            picITUIDWM.Image = My.Resources.delete4
        Else
            picITUIDWM.Image = My.Resources.validate
        End If
        lblITUIDWMErr.Text = strIDWM
        If ITU_GIMS Is Nothing Then
            picITUGIMS.Image = My.Resources.delete4
        Else
            picITUGIMS.Image = My.Resources.validate
        End If
        lblITUGIMSErr.Text = strGIMS
        If ITU_SHAPEDBEAM Is Nothing Then
            picITUSB.Image = My.Resources.delete4
        Else
            picITUSB.Image = My.Resources.validate
        End If
        lblITUSBErr.Text = strSB

    End Sub


#End Region

End Class
