' Docked window for browsing one data source. It checks the schema key against a licence and
' against the loaded schemas, then links an output tree of results with a search tree of saved
' searches, and runs searches, exports and removals on background tasks. Each background job gets
' a GUID key that ties together its cancellation token source in dictSearchCT or dictExportCT, its
' spinner and label in the status strip and, for searches, its SQL text in dictGeneratedSQL. An
' Async Sub on the UI thread starts each job with Task.Run, Progress(Of T) handlers create the
' status items on demand, and a Finally block removes them. Once blnClose is set on closing,
' continuations stop touching controls.
Imports WeifenLuo.WinFormsUI.Docking

''' <summary>
''' Implements frmDockInterface so the docking host can call Initialize, SaveData and UpdateLicence;
''' UpdateLicence feeds SaveData's result straight back into Initialize.
''' </summary>
Public Class frmDatabaseBrowser
    Implements frmDockInterface

#Region "Structures"
    ''' <summary>
    ''' Payload accepted by Initialize and returned by SaveData. When objData is present it is a
    ''' tree snapshot restored into the output tree. When objSearch is present it is run once
    ''' against the root node at the end of a successful Initialize. The two-argument constructor
    ''' leaves objSearch as Nothing, and that is the constructor SaveData uses, so a restored window
    ''' does not rerun its starting search.
    ''' </summary>
    <Serializable()> Public Class InitObject
        Public objDataSource As OutputTreeObjects.DataSourceItem
        Public objData As TreeViewData
        Public objSearch As SQL.Search = Nothing
        Public Sub New(ByVal objDS As OutputTreeObjects.DataSourceItem, ByVal treeData As TreeViewData)
            objDataSource = objDS
            objData = treeData
        End Sub
        Public Sub New(ByVal objDS As OutputTreeObjects.DataSourceItem, ByVal objS As SQL.Search, ByVal treeData As TreeViewData)
            objDataSource = objDS
            objSearch = objS
            objData = treeData
        End Sub
    End Class
    ''' <summary>
    ''' Per-search record kept in dictSearchCT: the token source to cancel, the node the search
    ''' started on, and a TreeNodeData snapshot of that node taken before the search changed it,
    ''' which treeOutput.CancelSearch uses to put the node back. Because this is a Structure,
    ''' reading dictSearchCT(key) yields a copy, but the fields are references, so .cs.Cancel still
    ''' acts on the shared source.
    ''' </summary>
    Private Structure StoredSearchData
        Public cs As System.Threading.CancellationTokenSource
        Public objNode As TreeNode
        Public objOriginalNodeData As TreeNodeData
        Public Sub New(ByVal _cs As System.Threading.CancellationTokenSource, ByVal _objNode As TreeNode, ByVal _objOriginalNodeData As TreeNodeData)
            cs = _cs
            objNode = _objNode
            objOriginalNodeData = _objOriginalNodeData
        End Sub
    End Structure
    ''' <summary>
    ''' Progress message for a search, sent from the worker to ProgressChanged_Search. strKey is the
    ''' job's GUID and selects which status-strip spinner and label are updated; an empty strMessage
    ''' leaves the label text unchanged.
    ''' </summary>
    <Serializable()> Public Class ProgressEventArgs
        Inherits EventArgs
        Public Property strKey As String
        Public Property strMessage As String
        Public Sub New(ByVal _strKey As String, ByVal _strMessage As String)
            strKey = _strKey
            strMessage = _strMessage
        End Sub
    End Class
#End Region

#Region "Initialization"
    ''' <summary>
    ''' Last valid object given to Initialize. It is kept even when the window is locked, so the
    ''' refresh button and UpdateLicence can retry with the same data.
    ''' </summary>
    Private objInit As InitObject
    ''' <summary>
    ''' Accepts only an InitObject; anything else shows an error in the compatibility panel, hides
    ''' the refresh button and leaves IsLocked and objInit unchanged. For a valid object, the schema
    ''' key selects the icon, then the licence module for that key's family decides whether the
    ''' browser may open. The trees are initialised, saved data restored, settings loaded and
    ''' IsInitialized set only when the licence is available and SCHEMAS holds the key; otherwise
    ''' the compatibility panel is shown with the refresh button.
    ''' </summary>
    Public Sub Initialize(obj As Object) Implements frmDockInterface.Initialize
        If TypeOf (obj) Is InitObject Then
            objInit = obj
            With objInit
                ' A key not listed here leaves the icon as it was.
                Select Case .objDataSource.SCHEMAKEY
                    Case "SNS5_2"
                        UpdateIcon(MetaData.enumIconType.DatabaseSNS5_2)
                    Case "SNS6_0"
                        UpdateIcon(MetaData.enumIconType.DatabaseSNS6_0)
                    Case "SNS6_1"
                        UpdateIcon(MetaData.enumIconType.DatabaseSNS6_1)
                    Case "SNS7_0"
                        UpdateIcon(MetaData.enumIconType.DatabaseSNS7_0)
                    Case "SNS8_0"
                        UpdateIcon(MetaData.enumIconType.DatabaseSNS8_0)
                    Case "SNS9_0"
                        UpdateIcon(MetaData.enumIconType.DatabaseSNS9_0)
                    Case "SNS9_1"
                        UpdateIcon(MetaData.enumIconType.DatabaseSNS9_1)
                    Case "SNS10_0"
                        UpdateIcon(MetaData.enumIconType.DatabaseSNS10_0)
                    Case "SNL_B"
                        UpdateIcon(MetaData.enumIconType.DatabaseSNLB)
                    Case "SNL_C"
                        UpdateIcon(MetaData.enumIconType.DatabaseSNLC)
                    Case "SNL_BIU"
                        UpdateIcon(MetaData.enumIconType.DatabaseSNLBIU)
                    Case "SNL_SUS"
                        UpdateIcon(MetaData.enumIconType.DatabaseSNLSUS)
                    Case "SNL_RES40"
                        UpdateIcon(MetaData.enumIconType.DatabaseSNLRes40)
                    Case "UCS"
                        UpdateIcon(MetaData.enumIconType.DatabaseUCS)
                    Case "SPACETRACK"
                        UpdateIcon(MetaData.enumIconType.DatabaseSpaceTrack)
                    Case "ART5"
                        UpdateIcon(MetaData.enumIconType.DatabaseArt5)
                End Select

                ' A key outside every case below leaves blnUseLicence False without setting any
                ' message, so the window locks with whatever lblCompatibility already held. ART5
                ' is checked against the same module as the SNS keys but shows its own message.
                Dim blnUseLicence As Boolean = False
                Select Case .objDataSource.SCHEMAKEY
                    Case "SNS5_2", "SNS6_0", "SNS6_1", "SNS7_0", "SNS8_0", "SNS9_0", "SNS9_1", "SNS10_0"
                        If MODULE_SNS.Available Then blnUseLicence = True Else lblCompatibility.Text = "You do not have a valid licence to view this SNS data. Please check your licence details in the options."
                    Case "SNL_B", "SNL_C", "SNL_BIU", "SNL_SUS", "SNL_RES40"
                        If MODULE_SNL.Available Then blnUseLicence = True Else lblCompatibility.Text = "You do not have a valid licence to view this SNL data. Please check your licence details in the options."
                    Case "UCS", "SPACETRACK"
                        If MODULE_SATELLITE.Available Then blnUseLicence = True Else lblCompatibility.Text = "You do not have a valid licence to view this UCS data. Please check your licence details in the options."
                    Case "ART5"
                        If MODULE_SNS.Available Then blnUseLicence = True Else lblCompatibility.Text = "You do not have a valid licence to view this Article 5 data. Please check your licence details in the options."
                End Select
                If blnUseLicence Then
                    ' A licence alone is not enough. The schema for the key must also be loaded,
                    ' because the search tree and the SQL built in the worker both look it up in
                    ' SCHEMAS.
                    If SCHEMAS.ContainsKey(.objDataSource.SCHEMAKEY) Then
                        ' Success shows panel 2 and collapses panel 1, the panel that every
                        ' failure path in this method uses to show lblCompatibility.
                        Me.splitCompatibility.Panel2Collapsed = False : Me.splitCompatibility.Panel1Collapsed = True
                        ' The output tree is given its data source before LoadData restores nodes
                        ' into it; the search tree only needs the schema key.
                        treeOutput.Initialize(.objDataSource)
                        treeSearch.Initialize(.objDataSource.SCHEMAKEY, True)

                        If objInit.objData IsNot Nothing Then treeOutput.LoadData(.objData)

                        APP_SETTINGS.LoadFormSettings(Me, Me.Name, False)
                        If settingsForm IsNot Nothing Then settingsForm.LoadFormSettings(Me, "", False)

                        ' IsInitialized is set before the starting search runs, so any SaveData
                        ' call from then on snapshots the live tree instead of returning objInit.
                        IsInitialized = True
                        ' A stored search is wrapped as a SearchItem and passed through the same
                        ' handler the output tree raises, so it goes through RunSearch on the root
                        ' node. With no root node, nothing runs.
                        If objInit.objSearch IsNot Nothing Then
                            Dim objSearchItem As New SearchTreeObjects.SearchItem(objInit.objSearch, False, False)
                            If treeOutput.RootNode IsNot Nothing Then
                                treeOutput_PerformSearch(Me, New ctrlOutputTree.PerformSearchEventArgs(treeOutput.RootNode, objSearchItem))
                            End If
                        End If
                    Else
                        lblCompatibility.Text = "The schema associated with the database type: '" & .objDataSource.SCHEMAKEY & "' was not found."
                        btnCompatibilityRefresh.Visible = True
                        Me.splitCompatibility.Panel1Collapsed = False : Me.splitCompatibility.Panel2Collapsed = True
                    End If
                    ' IsLocked stays False when only the schema is missing. UpdateLicence compares
                    ' IsLocked with licence availability, so a missing schema by itself does not
                    ' cause a re-initialise there.
                    IsLocked = False
                Else
                    btnCompatibilityRefresh.Visible = True
                    Me.splitCompatibility.Panel1Collapsed = False : Me.splitCompatibility.Panel2Collapsed = True
                    ' IsLocked True marks a licence block, which UpdateLicence clears by
                    ' re-initialising once the licence becomes available.
                    IsLocked = True
                End If
            End With
        Else
            'Error
            lblCompatibility.Text = "The initialization object associated with this database browser was not valid."
            btnCompatibilityRefresh.Visible = False
            Me.splitCompatibility.Panel1Collapsed = False
            Me.splitCompatibility.Panel2Collapsed = True
        End If
    End Sub
    ''' <summary>
    ''' Works out availability with the same key groups as Initialize and re-runs Initialize with
    ''' SaveData only when IsLocked equals the new availability: locked but now licensed, or open
    ''' but no longer licensed. Example: a window locked on SNL_C (IsLocked True) re-initialises
    ''' once MODULE_SNL.Available is True. An open window whose licence still holds (False versus
    ''' True) is left alone.
    ''' </summary>
    Public Sub UpdateLicence() Implements frmDockInterface.UpdateLicence
        With objInit
            Dim blnUseLicence As Boolean
            Select Case .objDataSource.SCHEMAKEY
                Case "SNS5_2", "SNS6_0", "SNS6_1", "SNS7_0", "SNS8_0", "SNS9_0", "SNS9_1", "SNS10_0"
                    blnUseLicence = MODULE_SNS.Available
                Case "SNL_B", "SNL_C", "SNL_BIU", "SNL_SUS", "SNL_RES40"
                    blnUseLicence = MODULE_SNL.Available
                Case "UCS", "SPACETRACK"
                    blnUseLicence = MODULE_SATELLITE.Available
                Case "ART5"
                    blnUseLicence = MODULE_SNS.Available
                Case Else
                    blnUseLicence = False
            End Select

            If Me.IsLocked = blnUseLicence Then
                ' When the window was initialised, SaveData carries the current tree, so
                ' re-initialising keeps the user's results.
                Me.Initialize(Me.SaveData)
            End If
        End With
    End Sub
    ''' <summary>
    ''' When initialised, a new InitObject is built from the output tree's current data source and a
    ''' snapshot of its nodes. Before that, objInit is returned unchanged, so a locked or failed
    ''' window keeps exactly what it was opened with, including any stored search.
    ''' </summary>
    Public Function SaveData() As Object Implements frmDockInterface.SaveData
        If IsInitialized Then Return New InitObject(Me.treeOutput.objDataSource, Me.treeOutput.SaveData) Else Return Me.objInit
    End Function
    ''' <summary>
    ''' Returns an empty string until Initialize has received a valid object.
    ''' </summary>
    Public Function CurrentSchemaKey() As String
        If Me.objInit IsNot Nothing AndAlso Me.objInit.objDataSource IsNot Nothing Then
            Return objInit.objDataSource.SCHEMAKEY
        Else
            Return ""
        End If
    End Function
#End Region

#Region "Export/Remove/Cancel"
    ''' <summary>
    ''' Signals the search's token source and restores its node from the stored snapshot. The worker
    ''' itself only stops at its next cancellation check. The status-strip cleanup is skipped while
    ''' the form is closing. The lookup is called with create set to True, so if no spinner or label
    ''' existed for the key they are added and then removed again by the lines below.
    ''' </summary>
    Private Sub CancelSearch(ByVal objKey As String)
        If dictSearchCT.ContainsKey(objKey) Then
            With dictSearchCT(objKey)
                .cs.Cancel()
                treeOutput.CancelSearch(.objNode, .objOriginalNodeData)
            End With
        End If
        If blnClose = False Then
            Dim statusProgress As ctrlProgressCircularMarqueeToolStrip = Nothing
            Dim statusProgressLabel As ToolStripLabel = Nothing
            RetrieveStatusProgressControls(objKey, status, statusProgressLabel, statusProgress, True)
            If statusProgress IsNot Nothing Then
                statusProgress.ProgressControl.ProgressStop()
                status.Items.Remove(statusProgress)
            End If
            If statusProgressLabel IsNot Nothing Then
                status.Items.Remove(statusProgressLabel)
            End If
            statusLabel.Text = "Cancelled search."
        End If
    End Sub
    ''' <summary>
    ''' Set once in FormClosing and never reset. Every continuation checks it before touching
    ''' controls, so jobs that finish after the form closes only do their non-UI cleanup.
    ''' </summary>
    Private blnClose As Boolean = False
    ''' <summary>
    ''' Running searches by GUID key. Entries are added in RunSearch on the UI thread and removed in
    ''' its Finally.
    ''' </summary>
    Private dictSearchCT As New Dictionary(Of String, StoredSearchData)
    ''' <summary>
    ''' Running jobs by GUID key for both export methods and for RemoveData, so Escape and closing
    ''' cancel all three kinds.
    ''' </summary>
    Private dictExportCT As New Dictionary(Of String, System.Threading.CancellationTokenSource)
    Private Sub frm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Set before the loops so that CancelSearch skips its status-strip work while the form is
        ' going away.
        blnClose = True
        For Each obj In dictExportCT
            obj.Value.Cancel()
        Next
        For Each obj In dictSearchCT
            CancelSearch(obj.Key)
        Next
        ' Cleared only after the loop, since changing a Dictionary during For Each over it throws.
        dictSearchCT.Clear()
    End Sub
    ''' <summary>
    ''' Escape cancels every running export, removal and search in this window. The dictionary
    ''' entries remain until each job's Finally runs after its task ends, so the loops never see the
    ''' collections change.
    ''' </summary>
    Private Sub frm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.Escape
                For Each obj In dictExportCT
                    obj.Value.Cancel()
                Next
                For Each obj In dictSearchCT
                    CancelSearch(obj.Key)
                Next
        End Select
    End Sub
#End Region

#Region "Link with other forms"
    ''' <summary>
    ''' The search tree asks for the output tree through this event instead of holding a reference;
    ''' treeOutput_RequestSearchTree does the reverse.
    ''' </summary>
    Private Sub treeSearch_RequestOutputTree(sender As Object, e As ctrlSearchTree.OutputTreeEventArgs) Handles treeSearch.RequestOutputTree
        e.obj = Me.treeOutput
    End Sub

    Private Sub treeSearch_ApplySearch(sender As Object, e As ctrlSearchTree.SearchEventArgs) Handles treeSearch.ApplySearch
        ' Runs only when the output tree allows a search on its selection. e.obj drives the query
        ' and the conversion, while e.orig is what CompleteSearch receives.
        If treeOutput.CanApplySearch Then RunSearch(treeOutput.SelectedNode, e.orig, e.obj, False)
    End Sub
    ''' <summary>
    ''' Starts at the first child of the selected node whose Tag is a SearchResult, then stops
    ''' looking. Because blnApplyToAllChildren is True, RunSearch continues through NextNode to
    ''' every following sibling, whatever its Tag. Each sibling's search starts only after the
    ''' previous one completes without error or cancellation.
    ''' </summary>
    Private Sub treeSearch_ApplySearchToAllChilren(sender As Object, e As ctrlSearchTree.SearchEventArgs) Handles treeSearch.ApplySearchToAllChildren
        For Each nodeSelected As TreeNode In treeOutput.SelectedNode.Nodes
            If TypeOf nodeSelected.Tag Is OutputTreeObjects.SearchResult Then
                RunSearch(nodeSelected, e.orig, e.obj, True)
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' Passes an edited search tree to every other initialised browser in the dock panel that
    ''' shares this one's schema key. A browser that is not yet initialised gets UpdateLicence
    ''' first, which may initialise it, so it can be included in the same pass.
    ''' </summary>
    Private Sub treeSearch_SearchTreeUpdated(sender As Object, e As ctrlSearchTree.SearchTreeUpdatedEventArgs) Handles treeSearch.SearchTreeUpdated
        For Each objContents In Me.DockPanel.Contents
            If TypeOf objContents Is frmDatabaseBrowser Then
                Dim frmBrowser As frmDatabaseBrowser = objContents
                If frmBrowser.IsInitialized = False Then frmBrowser.UpdateLicence()
                If frmBrowser.IsInitialized AndAlso
                                            frmBrowser IsNot Me AndAlso
                                            frmBrowser.treeOutput.objDataSource.SCHEMAKEY = treeOutput.objDataSource.SCHEMAKEY Then
                    frmBrowser.treeSearch.UpdateTree(e.obj)
                End If
            End If
        Next
    End Sub


    ''' <summary>
    ''' A search built from the output tree is stored in this window's search tree.
    ''' </summary>
    Private Sub treeOutput_AddSearch(sender As Object, e As ctrlOutputTree.SearchEventArgs) Handles treeOutput.AddSearch
        treeSearch.AddSearch(e.obj)
    End Sub
    Private Sub treeOutput_PerformSearch(sender As Object, e As ctrlOutputTree.PerformSearchEventArgs) Handles treeOutput.PerformSearch
        ' The same SearchItem serves as both the original and the working search, unlike the
        ' ApplySearch path.
        RunSearch(e.node, e.obj, e.obj, False)
    End Sub

    Private Sub treeOutput_SNLBDataSummary(sender As Object, e As ctrlOutputTree.CriteriaEventArgs) Handles treeOutput.SNLBDataSummary
        ' Each data-summary handler opens a new docked form for the current data source and the
        ' criteria of the clicked node. Nothing is reused, so every request gives a new window.
        OpenFormInDockPanel(Me.DockPanel, New frmSNLB_DataSummary, New frmSNLB_DataSummary.InitObject(Me.treeOutput.objDataSource, e.obj, Nothing))
    End Sub
    Private Sub treeOutput_SNLCDataSummary(sender As Object, e As ctrlOutputTree.CriteriaEventArgs) Handles treeOutput.SNLCDataSummary
        OpenFormInDockPanel(Me.DockPanel, New frmSNLC_DataSummary, New frmSNLC_DataSummary.InitObject(Me.treeOutput.objDataSource, e.obj, Nothing))
    End Sub
    Private Sub treeOutput_SNLBIUDataSummary(sender As Object, e As ctrlOutputTree.CriteriaEventArgs) Handles treeOutput.SNLBIUDataSummary
        OpenFormInDockPanel(Me.DockPanel, New frmSNLBIU_DataSummary, New frmSNLBIU_DataSummary.InitObject(Me.treeOutput.objDataSource, e.obj, Nothing))
    End Sub
    Private Sub treeOutput_SNLSUSDataSummary(sender As Object, e As ctrlOutputTree.CriteriaEventArgs) Handles treeOutput.SNLSUSDataSummary
        OpenFormInDockPanel(Me.DockPanel, New frmSNLSUS_DataSummary, New frmSNLSUS_DataSummary.InitObject(Me.treeOutput.objDataSource, e.obj, Nothing))
    End Sub
    Private Sub treeOutput_SNLRes40DataSummary(sender As Object, e As ctrlOutputTree.CriteriaEventArgs) Handles treeOutput.SNLRes40DataSummary
        OpenFormInDockPanel(Me.DockPanel, New frmSNLRes40_DataSummary, New frmSNLRes40_DataSummary.InitObject(Me.treeOutput.objDataSource, e.obj, Nothing))
    End Sub
    Private Sub treeOutput_UCSDataSummary(sender As Object, e As ctrlOutputTree.CriteriaEventArgs) Handles treeOutput.UCSDataSummary
        OpenFormInDockPanel(Me.DockPanel, New frmUCS_DataSummary, New frmUCS_DataSummary.InitObject(Me.treeOutput.objDataSource, e.obj, Nothing))
    End Sub
    ''' <summary>
    ''' Output handlers share one pattern. With no target in e.frm, a new form is docked with an
    ''' empty InitObject and then given the data. Otherwise the chosen form is focused and given the
    ''' data only if it has the expected type, so a form of another type is focused but receives
    ''' nothing.
    ''' </summary>
    Private Sub treeOutput_UCSTLESummary(sender As Object, e As ctrlOutputTree.FormEventArgs) Handles treeOutput.UCSTLESummary
        If e.frm Is Nothing Then
            Dim frmUCSTLE As New frmAnalysis_TLE
            OpenFormInDockPanel(Me.DockPanel, frmUCSTLE, New frmAnalysis_TLE.InitObject)
            frmUCSTLE.AddUCSData(treeOutput.NodeToString, treeOutput.objDataSource, e.obj)
        Else
            e.frm.Focus()
            If TypeOf (e.frm) Is frmAnalysis_TLE Then CType(e.frm, frmAnalysis_TLE).AddUCSData(treeOutput.NodeToString, treeOutput.objDataSource, e.obj)
        End If
    End Sub

    Private Sub treeOutput_SRSBeamOutput(sender As Object, e As ctrlOutputTree.FormEventArgs) Handles treeOutput.SRSBeamOutput
        ' Same pattern as the TLE handler, with the data source first and the node text last in
        ' AddData.
        If e.frm Is Nothing Then
            Dim frmNew As New frmBeamPlotter
            OpenFormInDockPanel(Me.DockPanel, frmNew, New frmBeamPlotter.InitObject)
            frmNew.AddData(treeOutput.objDataSource, e.obj, treeOutput.NodeToString)
        Else
            e.frm.Focus()
            If TypeOf (e.frm) Is frmBeamPlotter Then CType(e.frm, frmBeamPlotter).AddData(treeOutput.objDataSource, e.obj, treeOutput.NodeToString)
        End If
    End Sub
    ''' <summary>
    ''' Fills e.lst with every open beam plotter in the dock panel, giving an empty list when none
    ''' is open. The output handler above receives the chosen one as e.frm.
    ''' </summary>
    Private Sub treeOutput_SRSBeamDropDown(sender As Object, e As ctrlOutputTree.FormListEventArgs) Handles treeOutput.SRSBeamDropDown
        'Get a list of possible data sources
        Dim lst As New List(Of frmBeamPlotter)
        For Each objContents In Me.DockPanel.Contents
            If TypeOf objContents Is frmBeamPlotter Then lst.Add(CType(objContents, frmBeamPlotter))
        Next
        e.lst = lst
    End Sub
    Private Sub treeOutput_SRSFreqOutput(sender As Object, e As ctrlOutputTree.FormEventArgs) Handles treeOutput.SRSFreqOutput
        ' Same open-or-reuse pattern, for the frequency plotter.
        If e.frm Is Nothing Then
            Dim frmNew As New frmFreqPlotter
            OpenFormInDockPanel(Me.DockPanel, frmNew, New frmFreqPlotter.InitObject)
            frmNew.AddData(treeOutput.objDataSource, e.obj, treeOutput.NodeToString)
        Else
            e.frm.Focus()
            If TypeOf (e.frm) Is frmFreqPlotter Then CType(e.frm, frmFreqPlotter).AddData(treeOutput.objDataSource, e.obj, treeOutput.NodeToString)
        End If
    End Sub
    Private Sub treeOutput_SRSFreqDropDown(sender As Object, e As ctrlOutputTree.FormListEventArgs) Handles treeOutput.SRSFreqDropDown
        'Get a list of possible data sources
        Dim lst As New List(Of frmFreqPlotter)
        For Each objContents In Me.DockPanel.Contents
            If TypeOf objContents Is frmFreqPlotter Then lst.Add(CType(objContents, frmFreqPlotter))
        Next
        e.lst = lst
    End Sub
    Private Sub treeOutput_SRSAntennaOutput(sender As Object, e As ctrlOutputTree.FormEventArgs) Handles treeOutput.SRSAntennaOutput
        ' Same open-or-reuse pattern, for the antenna plotter.
        If e.frm Is Nothing Then
            Dim frmNew As New frmESAntennaPlotter
            OpenFormInDockPanel(Me.DockPanel, frmNew, New frmESAntennaPlotter.InitObject)
            frmNew.AddData(treeOutput.objDataSource, e.obj, treeOutput.NodeToString)
        Else
            e.frm.Focus()
            If TypeOf (e.frm) Is frmESAntennaPlotter Then CType(e.frm, frmESAntennaPlotter).AddData(treeOutput.objDataSource, e.obj, treeOutput.NodeToString)
        End If
    End Sub
    Private Sub treeOutput_SRSAntennaDropDown(sender As Object, e As ctrlOutputTree.FormListEventArgs) Handles treeOutput.SRSAntennaDropDown
        'Get a list of possible data sources
        Dim lst As New List(Of frmESAntennaPlotter)
        For Each objContents In Me.DockPanel.Contents
            If TypeOf objContents Is frmESAntennaPlotter Then lst.Add(CType(objContents, frmESAntennaPlotter))
        Next
        e.lst = lst
    End Sub

    Private Sub treeOutput_SRSAnalysisPFDDownDropDown(sender As Object, e As ctrlOutputTree.FormListEventArgs) Handles treeOutput.SRSAnalysisPFDDownDropDown
        'Get a list of possible data sources
        Dim lst As New List(Of frmAnalysis_PFDDownlink)
        For Each objContents In Me.DockPanel.Contents
            If TypeOf objContents Is frmAnalysis_PFDDownlink Then lst.Add(CType(objContents, frmAnalysis_PFDDownlink))
        Next
        e.lst = lst
    End Sub
    ''' <summary>
    ''' Victim and interferer handlers for an analysis form differ only in the Add method they call,
    ''' so the same window can be given both sides by picking it twice.
    ''' </summary>
    Private Sub treeOutput_SRSAnalysisPFDDownOutputVictim(sender As Object, e As ctrlOutputTree.FormEventArgs) Handles treeOutput.SRSAnalysisPFDDownOutputVictim
        If e.frm Is Nothing Then
            Dim frmNew As New frmAnalysis_PFDDownlink
            OpenFormInDockPanel(Me.DockPanel, frmNew, New frmAnalysis_PFDDownlink.InitObject)
            frmNew.AddVictimData(treeOutput.NodeToString, treeOutput.objDataSource, e.obj)
        Else
            e.frm.Focus()
            If TypeOf (e.frm) Is frmAnalysis_PFDDownlink Then CType(e.frm, frmAnalysis_PFDDownlink).AddVictimData(treeOutput.NodeToString, treeOutput.objDataSource, e.obj)
        End If
    End Sub
    Private Sub treeOutput_SRSAnalysisPFDDownOutputInterferer(sender As Object, e As ctrlOutputTree.FormEventArgs) Handles treeOutput.SRSAnalysisPFDDownOutputInterferer
        ' Interferer side of the same form; a new window is created only when no existing one was
        ' chosen.
        If e.frm Is Nothing Then
            Dim frmNew As New frmAnalysis_PFDDownlink
            OpenFormInDockPanel(Me.DockPanel, frmNew, New frmAnalysis_PFDDownlink.InitObject)
            frmNew.AddInterfererData(treeOutput.NodeToString, treeOutput.objDataSource, e.obj)
        Else
            e.frm.Focus()
            If TypeOf (e.frm) Is frmAnalysis_PFDDownlink Then CType(e.frm, frmAnalysis_PFDDownlink).AddInterfererData(treeOutput.NodeToString, treeOutput.objDataSource, e.obj)
        End If
    End Sub

    Private Sub treeOutput_SRSAnalysisAP8DropDown(sender As Object, e As ctrlOutputTree.FormListEventArgs) Handles treeOutput.SRSAnalysisAP8DropDown
        'Get a list of possible data sources
        Dim lst As New List(Of frmAnalysis_Appendix8)
        For Each objContents In Me.DockPanel.Contents
            If TypeOf objContents Is frmAnalysis_Appendix8 Then lst.Add(CType(objContents, frmAnalysis_Appendix8))
        Next
        e.lst = lst
    End Sub
    Private Sub treeOutput_SRSAnalysisAP8OutputVictim(sender As Object, e As ctrlOutputTree.FormEventArgs) Handles treeOutput.SRSAnalysisAP8OutputVictim
        ' Victim side for the Appendix 8 analysis, same pattern as above.
        If e.frm Is Nothing Then
            Dim frmNew As New frmAnalysis_Appendix8
            OpenFormInDockPanel(Me.DockPanel, frmNew, New frmAnalysis_Appendix8.InitObject)
            frmNew.AddVictimData(treeOutput.NodeToString, treeOutput.objDataSource, e.obj)
        Else
            e.frm.Focus()
            If TypeOf (e.frm) Is frmAnalysis_Appendix8 Then CType(e.frm, frmAnalysis_Appendix8).AddVictimData(treeOutput.NodeToString, treeOutput.objDataSource, e.obj)
        End If
    End Sub
    Private Sub treeOutput_SRSAnalysisAP8OutputInterferer(sender As Object, e As ctrlOutputTree.FormEventArgs) Handles treeOutput.SRSAnalysisAP8OutputInterferer
        ' Interferer side for the Appendix 8 analysis.
        If e.frm Is Nothing Then
            Dim frmNew As New frmAnalysis_Appendix8
            OpenFormInDockPanel(Me.DockPanel, frmNew, New frmAnalysis_Appendix8.InitObject)
            frmNew.AddInterfererData(treeOutput.NodeToString, treeOutput.objDataSource, e.obj)
        Else
            e.frm.Focus()
            If TypeOf (e.frm) Is frmAnalysis_Appendix8 Then CType(e.frm, frmAnalysis_Appendix8).AddInterfererData(treeOutput.NodeToString, treeOutput.objDataSource, e.obj)
        End If
    End Sub

    Private Sub treeOutput_SRSAnalysisAP30B_A4DropDown(sender As Object, e As ctrlOutputTree.FormListEventArgs) Handles treeOutput.SRSAnalysisAP30B_A4DropDown
        'Get a list of possible data sources
        Dim lst As New List(Of frmAnalysis_Appendix30B_A4)
        For Each objContents In Me.DockPanel.Contents
            If TypeOf objContents Is frmAnalysis_Appendix30B_A4 Then lst.Add(CType(objContents, frmAnalysis_Appendix30B_A4))
        Next
        e.lst = lst
    End Sub
    Private Sub treeOutput_SRSAnalysisAP30B_A4OutputVictim(sender As Object, e As ctrlOutputTree.FormEventArgs) Handles treeOutput.SRSAnalysisAP30B_A4OutputVictim
        ' Victim side for the Appendix 30B A4 analysis.
        If e.frm Is Nothing Then
            Dim frmNew As New frmAnalysis_Appendix30B_A4
            OpenFormInDockPanel(Me.DockPanel, frmNew, New frmAnalysis_Appendix30B_A4.InitObject)
            frmNew.AddVictimData(treeOutput.NodeToString, treeOutput.objDataSource, e.obj)
        Else
            e.frm.Focus()
            If TypeOf (e.frm) Is frmAnalysis_Appendix30B_A4 Then CType(e.frm, frmAnalysis_Appendix30B_A4).AddVictimData(treeOutput.NodeToString, treeOutput.objDataSource, e.obj)
        End If
    End Sub
    Private Sub treeOutput_SRSAnalysisAP30B_A4OutputInterferer(sender As Object, e As ctrlOutputTree.FormEventArgs) Handles treeOutput.SRSAnalysisAP30B_A4OutputInterferer
        ' Interferer side for the Appendix 30B A4 analysis.
        If e.frm Is Nothing Then
            Dim frmNew As New frmAnalysis_Appendix30B_A4
            OpenFormInDockPanel(Me.DockPanel, frmNew, New frmAnalysis_Appendix30B_A4.InitObject)
            frmNew.AddInterfererData(treeOutput.NodeToString, treeOutput.objDataSource, e.obj)
        Else
            e.frm.Focus()
            If TypeOf (e.frm) Is frmAnalysis_Appendix30B_A4 Then CType(e.frm, frmAnalysis_Appendix30B_A4).AddInterfererData(treeOutput.NodeToString, treeOutput.objDataSource, e.obj)
        End If
    End Sub

    Private Sub treeOutput_SRSAnalysisCIDropDown(sender As Object, e As ctrlOutputTree.FormListEventArgs) Handles treeOutput.SRSAnalysisCIDropDown
        'Get a list of possible data sources
        Dim lst As New List(Of frmAnalysis_CI)
        For Each objContents In Me.DockPanel.Contents
            If TypeOf objContents Is frmAnalysis_CI Then lst.Add(CType(objContents, frmAnalysis_CI))
        Next
        e.lst = lst
    End Sub
    Private Sub treeOutput_SRSAnalysisCIOutputVictim(sender As Object, e As ctrlOutputTree.FormEventArgs) Handles treeOutput.SRSAnalysisCIOutputVictim
        ' Victim side for the C/I analysis.
        If e.frm Is Nothing Then
            Dim frmNew As New frmAnalysis_CI
            OpenFormInDockPanel(Me.DockPanel, frmNew, New frmAnalysis_CI.InitObject)
            frmNew.AddVictimData(treeOutput.NodeToString, treeOutput.objDataSource, e.obj)
        Else
            e.frm.Focus()
            If TypeOf (e.frm) Is frmAnalysis_CI Then CType(e.frm, frmAnalysis_CI).AddVictimData(treeOutput.NodeToString, treeOutput.objDataSource, e.obj)
        End If
    End Sub
    Private Sub treeOutput_SRSAnalysisCIOutputInterferer(sender As Object, e As ctrlOutputTree.FormEventArgs) Handles treeOutput.SRSAnalysisCIOutputInterferer
        ' Interferer side for the C/I analysis.
        If e.frm Is Nothing Then
            Dim frmNew As New frmAnalysis_CI
            OpenFormInDockPanel(Me.DockPanel, frmNew, New frmAnalysis_CI.InitObject)
            frmNew.AddInterfererData(treeOutput.NodeToString, treeOutput.objDataSource, e.obj)
        Else
            e.frm.Focus()
            If TypeOf (e.frm) Is frmAnalysis_CI Then CType(e.frm, frmAnalysis_CI).AddInterfererData(treeOutput.NodeToString, treeOutput.objDataSource, e.obj)
        End If
    End Sub


    Private Sub treeOutput_SRSSNLBOutput(sender As Object, e As ctrlOutputTree.CriteriaEventArgs) Handles treeOutput.SRSSNLBOutput
        ' Opens a fresh summary window for the clicked criteria; the third InitObject argument is
        ' left as Nothing, as in the other summaries.
        OpenFormInDockPanel(Me.DockPanel, New frmSRSSNLBSummary, New frmSRSSNLBSummary.InitObject(Me.treeOutput.objDataSource, e.obj, Nothing))
    End Sub
    Private Sub treeOutput_SRSArt5Output(sender As Object, e As ctrlOutputTree.CriteriaEventArgs) Handles treeOutput.SRSArt5Output
        'Create a form for the latest version of art 5 database
        Dim frmArt5 As New frmArticle5_Summary
        frmArt5.Text = "Exp. Art. 5 Summary " & DB_ART5.objVersion.ToString

        OpenFormInDockPanel(Me.DockPanel, frmArt5, New frmArticle5_Summary.InitObject(DB_ART5, Me.treeOutput.objDataSource, e.obj, Nothing))
    End Sub
    Private Sub treeOutput_SRSExportNew(sender As Object, e As ctrlOutputTree.CriteriaEventArgs) Handles treeOutput.SRSExportNew
        Dim strFileP As String = ""
        ' SaveFileDialog fills strFileP only when it returns True; cancelling the dialog starts
        ' nothing.
        If SaveFileDialog(strFileP, Nothing, "Export to New Appendix 4 Database", "Access Database File (*.mdb)|*.mdb") Then
            Me.AddNewData(New IO.FileInfo(strFileP), e.obj)
        End If
    End Sub
    Private Sub treeOutput_SRSExportExisting(sender As Object, e As ctrlOutputTree.CriteriaEventArgs) Handles treeOutput.SRSExportExisting
        Dim strFileP As String = ""
        ' Same dialog rule, but choosing an existing file; the export merges into it.
        If OpenFileDialog(strFileP, Nothing, "Export into Existing Appendix 4 Database", "Access Database File (*.mdb)|*.mdb") Then
            Me.AddExistingData(New IO.FileInfo(strFileP), e.obj)
        End If
    End Sub
    Private Sub treeOutput_SRSRemove(sender As Object, e As ctrlOutputTree.CriteriaEventArgs) Handles treeOutput.SRSRemove
        ' No confirmation is asked here; RemoveData backs up the file before changing it.
        Me.RemoveData(e.obj)
    End Sub

    Private Sub treeOutput_SpaceTrackUCSOutput(sender As Object, e As ctrlOutputTree.CriteriaEventArgs) Handles treeOutput.SpaceTrackUCSOutput
        ' New summary window each time, as with the data summaries.
        OpenFormInDockPanel(Me.DockPanel, New frmSpaceTrackUCSSummary, New frmSpaceTrackUCSSummary.InitObject(Me.treeOutput.objDataSource, e.obj, Nothing))
    End Sub
    Private Sub treeOutput_SpaceTrackTLEDropDown(sender As Object, e As ctrlOutputTree.FormListEventArgs) Handles treeOutput.SpaceTrackTLEDropDown
        'Get a list of possible data sources
        Dim lst As New List(Of frmAnalysis_TLE)
        For Each objContents In Me.DockPanel.Contents
            If TypeOf objContents Is frmAnalysis_TLE Then lst.Add(CType(objContents, frmAnalysis_TLE))
        Next
        e.lst = lst
    End Sub
    Private Sub treeOutput_SpaceTrackTLESummary(sender As Object, e As ctrlOutputTree.FormEventArgs) Handles treeOutput.SpaceTrackTLESummary
        ' Same open-or-reuse pattern as the UCS TLE handler, but calls AddSpaceTrackData.
        If e.frm Is Nothing Then
            Dim frmSpaceTrackTLE As New frmAnalysis_TLE
            OpenFormInDockPanel(Me.DockPanel, frmSpaceTrackTLE, New frmAnalysis_TLE.InitObject)
            frmSpaceTrackTLE.AddSpaceTrackData(treeOutput.NodeToString, treeOutput.objDataSource, e.obj)
        Else
            e.frm.Focus()
            If TypeOf (e.frm) Is frmAnalysis_TLE Then CType(e.frm, frmAnalysis_TLE).AddSpaceTrackData(treeOutput.NodeToString, treeOutput.objDataSource, e.obj)
        End If
    End Sub

    Private Sub treeOutput_Art5Summary(sender As Object, e As ctrlOutputTree.CriteriaEventArgs) Handles treeOutput.Art5Summary
        ' A new Database.Article5 is built from the data source's Name on the UI thread each time,
        ' and its version goes into the window title.
        Dim objDB As New Database.Article5(treeOutput.objDataSource.Name)

        'Create a form for the art 5 database of this data source
        Dim frmArt5 As New frmArticle5_Summary
        frmArt5.Text = "Art. 5 Summary " & objDB.objVersion.ToString
        OpenFormInDockPanel(Me.DockPanel, frmArt5, New frmArticle5_Summary.InitObject(objDB, Me.treeOutput.objDataSource, e.obj, Nothing))
    End Sub
    Private Sub treeOutput_Art5SummaryFiltered(sender As Object, e As ctrlOutputTree.CriteriaEventArgs) Handles treeOutput.Art5SummaryFiltered
        ' Same as Art5Summary, but opens the filtered summary form and adds a suffix to the title.
        Dim objDB As New Database.Article5(treeOutput.objDataSource.Name)

        'Create a form for the art 5 database of this data source
        Dim frmArt5 As New frmArticle5_SummaryFiltered
        frmArt5.Text = "Art. 5 Summary " & objDB.objVersion.ToString & " (Filtered)"
        OpenFormInDockPanel(Me.DockPanel, frmArt5, New frmArticle5_SummaryFiltered.InitObject(objDB, Me.treeOutput.objDataSource, e.obj, Nothing))
    End Sub


    Private Sub treeOutput_RequestSearchTree(sender As Object, e As ctrlOutputTree.SearchTreeEventArgs) Handles treeOutput.RequestSearchTree
        ' Answers the output tree's request with this window's search tree.
        e.obj = Me.treeSearch
    End Sub

    Private Sub btnCompatibilityRefresh_Click(sender As Object, e As EventArgs) Handles btnCompatibilityRefresh.Click
        ' Retries with the stored objInit, so once a licence or schema becomes available the
        ' window opens without being recreated. The button is hidden when the init object itself
        ' was invalid.
        Me.Initialize(objInit)
    End Sub
#End Region

#Region "Status"
    ''' <summary>
    ''' Finds the spinner and label tagged with threadKey among the status strip items. The loop
    ''' does not stop early, so if several items match, the last one is returned. The ByRef outputs
    ''' are assigned only on a match, so callers pass Nothing in and test the results. With
    ''' blnCreateIfDontExist True, any missing item is created with the key as its Tag and appended
    ''' to the strip, so both outputs are set afterwards.
    ''' </summary>
    Private Sub RetrieveStatusProgressControls(ByVal threadKey As String, ByVal status As StatusStrip, ByRef statusProgressLabel As ToolStripLabel, ByRef statusProgress As ctrlProgressCircularMarqueeToolStrip, Optional ByVal blnCreateIfDontExist As Boolean = False)
        For Each objItem As ToolStripItem In status.Items
            If TypeOf objItem Is ctrlProgressCircularMarqueeToolStrip AndAlso CType(objItem, ctrlProgressCircularMarqueeToolStrip).Tag.ToString = threadKey Then
                statusProgress = CType(objItem, ctrlProgressCircularMarqueeToolStrip)
            End If
            If TypeOf objItem Is ToolStripLabel Then
                Dim objTag As Object = CType(objItem, ToolStripLabel).Tag
                ' The Tag is type-checked first, so labels without a string Tag are skipped
                ' instead of compared.
                If TypeOf objTag Is String AndAlso CStr(objTag) = threadKey Then
                    statusProgressLabel = CType(objItem, ToolStripLabel)
                End If
            End If
        Next
        If blnCreateIfDontExist Then
            If statusProgress Is Nothing Then
                statusProgress = New ctrlProgressCircularMarqueeToolStrip
                statusProgress.Tag = threadKey
                status.Items.Add(statusProgress)
            End If
            If statusProgressLabel Is Nothing Then
                statusProgressLabel = New ToolStripLabel
                statusProgressLabel.Tag = threadKey
                status.Items.Add(statusProgressLabel)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs on the UI thread, because a Progress(Of T) created there posts its events back to it.
    ''' Each report makes sure this job's spinner and label exist, starts the spinner and shows
    ''' both; the label text changes only for a non-empty message.
    ''' </summary>
    Private Sub ProgressChanged(sender As Object, e As FilingData.ProgressEventArgs)
        If blnClose = False Then
            Dim statusProgress As ctrlProgressCircularMarqueeToolStrip = Nothing
            Dim statusProgressLabel As ToolStripLabel = Nothing
            RetrieveStatusProgressControls(e.strKey, status, statusProgressLabel, statusProgress, True)
            statusProgress.ProgressControl.ProgressStart()
            statusProgress.Visible = True
            statusProgressLabel.Visible = True
            If e.strMessage <> "" Then statusProgressLabel.Text = e.strMessage
        End If
    End Sub
#End Region

#Region "Search"
    ''' <summary>
    ''' Holds the SQL of each running search by its key. It is written from the background thread
    ''' and read when a search error is reported.
    ''' </summary>
    Private dictGeneratedSQL As New System.Collections.Concurrent.ConcurrentDictionary(Of String, String)

    ''' <summary>
    ''' Builds a narrowed copy of objSearch for a node deep in the output tree. Walking up from
    ''' objNode, each OutputItem whose parent is a SearchResult adds one equals criterion per
    ''' column, pairing Output(i) with Data(i), plus that result's own criteria. A level whose
    ''' column and value counts differ adds nothing. Example: a row with Data (x, y) under a result
    ''' with Output (A, B) and Criteria C0 gives {A = x, B = y, C0}; with objSearch.Criteria C, the
    ''' copy gets SQLLogical {C, that group}.
    ''' </summary>
    Private Function SearchFromTreeNode(ByVal objSearch As SQL.Search, ByVal objNode As TreeNode) As SQL.Search
        Dim objLogical As New SQL.Search.SQLLogical
        Dim objCurrent As TreeNode = objNode
        ' The root node is never examined, because the loop stops at the first node without a
        ' parent.
        Do While objCurrent IsNot Nothing AndAlso objCurrent.Parent IsNot Nothing
            If TypeOf objCurrent.Tag Is OutputTreeObjects.OutputItem Then
                Dim objItem As OutputTreeObjects.OutputItem = CType(objCurrent.Tag, OutputTreeObjects.OutputItem)
                If TypeOf objCurrent.Parent.Tag Is OutputTreeObjects.SearchResult Then
                    Dim objResult As OutputTreeObjects.SearchResult = CType(objCurrent.Parent.Tag, OutputTreeObjects.SearchResult)
                    If objResult.Search IsNot Nothing AndAlso objResult.Search.Output.Count = objItem.Data.Count Then
                        For i As Integer = 0 To objItem.Data.Count - 1
                            objLogical.Children.Add(New SQL.Search.SQLCriteria(objResult.Search.Output(i), SQL.Search.SQLCriteria.typCompOperator.equals, objItem.Data(i)))
                        Next
                        If objResult.Search.Criteria IsNot Nothing Then objLogical.Children.Add(objResult.Search.Criteria)
                    End If
                End If
            End If
            objCurrent = objCurrent.Parent
        Loop
        Dim objNewSearch As SQL.Search = objSearch.Clone
        ' Three outcomes: with both sets present they are joined in one SQLLogical; with only the
        ' search's own criteria, those are wrapped alone; with only the path criteria, they are
        ' used directly. With neither, the copy keeps the criteria it was cloned with.
        If objSearch.Criteria IsNot Nothing Then
            If objLogical.Children.Count = 0 Then
                objNewSearch.Criteria = New SQL.Search.SQLLogical(New SQL.Search.interfaceCriteria() {objSearch.Criteria})
            Else
                objNewSearch.Criteria = New SQL.Search.SQLLogical(New SQL.Search.interfaceCriteria() {objSearch.Criteria, objLogical})
            End If
        ElseIf objLogical.Children.Count > 0 Then
            objNewSearch.Criteria = objLogical
        End If
        Return objNewSearch
    End Function

    ''' <summary>
    ''' UI-thread driver. It registers the job, hands the node to StartSearch and awaits the worker
    ''' overload on a pool thread. Nothing at all happens when Exists returns False. On success the
    ''' results go into the tree and the status bar shows the item count. On cancellation the catch
    ''' is empty because CancelSearch already restored the node. On any other error the node is
    ''' restored here and a message is shown.
    ''' </summary>
    Private Async Sub RunSearch(ByVal objNode As TreeNode, ByVal objSearchOrig As SearchTreeObjects.SearchItem, ByVal objSearch As SearchTreeObjects.SearchItem, ByVal blnApplyToAllChildren As Boolean)
        If treeOutput.objDataSource.Exists(Me, True) Then
            ' Elapsed time is counted in 100-nanosecond ticks: a difference of 25,000,000 ticks
            ' becomes a TimeSpan of 2.5 seconds for TimeSpanToString.
            Dim lngStart As Long = Now.Ticks
            Dim objProgress As New Progress(Of ProgressEventArgs)
            AddHandler objProgress.ProgressChanged, AddressOf ProgressChanged_Search
            ' A new GUID per run keys the dictionaries and the status items, so several searches
            ' can run side by side without sharing a spinner.
            Dim strKey As String = Guid.NewGuid.ToString
            Dim cs As New System.Threading.CancellationTokenSource
            ' The snapshot is taken before StartSearch changes the node, so cancellation or
            ' failure can put it back.
            Dim objNodeData As New TreeNodeData(objNode)
            dictSearchCT.Add(strKey, New StoredSearchData(cs, objNode, objNodeData))
            ' Set so that a failure before the SQL is built reports an empty statement.
            dictGeneratedSQL(strKey) = ""
            ' Captured before StartSearch as well, then handed to CompleteSearch when results
            ' arrive.
            Dim objTreeData As New TreeViewData(objNode.TreeView)
            treeOutput.StartSearch(strKey, objNode, objSearch.Data, New OutputTreeObjects.LabelItem(New String() {"performing search..."}).ToNode(Nothing))
            Try
                ' The lambda calls the six-argument overload, chosen by its argument list, and
                ' runs it on a thread-pool thread.
                Dim objTask As Task(Of List(Of TreeNode)) = Task.Run(Function() RunSearch(strKey, objNode, objSearchOrig, objSearch, objProgress, cs.Token))
                ' Await resumes on the UI thread, so the code after it may touch controls; an
                ' exception thrown in the worker is rethrown here.
                Await objTask
                ' If the form closed in the meantime, the results are dropped.
                If blnClose = False Then
                    Dim lstNodes As List(Of TreeNode) = objTask.Result
                    treeOutput.CompleteSearch(objTreeData, objSearchOrig, objNode, lstNodes)
                    Dim intCount As Integer = 0
                    ' Only OutputItem nodes count as found items; other kinds of node in the list
                    ' are not counted.
                    For Each objResultNode As TreeNode In lstNodes
                        If TypeOf objResultNode.Tag Is OutputTreeObjects.OutputItem Then intCount += 1
                    Next
                    statusLabel.Text = "Search completed. Time taken: " & TimeSpanToString(New TimeSpan(Now.Ticks - lngStart)) & ". " & intCount & " items found."
                    ' The chained call is not awaited. This run's Finally executes as soon as the
                    ' next sibling's search has started, and that search has its own key, spinner
                    ' and entry.
                    If blnApplyToAllChildren AndAlso objNode.NextNode IsNot Nothing Then
                        RunSearch(objNode.NextNode, objSearchOrig, objSearch, True)
                    End If
                End If
            Catch ex As OperationCanceledException
            Catch ex As Exception
                treeOutput.CancelSearch(objNode, objNodeData)
                If blnClose = False Then
                    ' One specific OleDb error code gets its own message about long text
                    ' comparisons, with only an OK button. Any other error shows its message and
                    ' the SQL recorded for this key, with a second button that calls
                    ' ContactSupport with the same details.
                    If TypeOf ex Is System.Data.OleDb.OleDbException AndAlso CType(ex, System.Data.OleDb.OleDbException).ErrorCode = -2147217833 Then
                        MessageBox(Me, "frmDatabaseBrowser.RunSearch.LongTextIssue", "Error Performing Search", frmMessage.enumMessage.typExclamation, "ZendaDor was unable to output the results of the search." & vbCrLf & vbCrLf & "Due to a database limitation, for cases where long text fields have cases of greater than 255 charaters in length, Microsoft Access can raise an error comparing them with each other." & vbCrLf & vbCrLf & "Please try to restrict your data before performing the long text search.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                    ElseIf MessageBox(Me, "frmDatabaseBrowser.RunSearch", "Error Performing Search", frmMessage.enumMessage.typError, "The following error occured: " & ex.Message & vbCrLf & vbCrLf & "The following SQL statement was generated: " & dictGeneratedSQL(strKey) & vbCrLf & vbCrLf & "Please contact support if you do not know how to fix this issue.", frmMessage.enumButton.Button1, "Cancel", "Contact Support", "", "", False) = frmMessage.enumButton.Button2 Then
                        ContactSupport("ZendaDor Support Request", "Error Source: frmDatabaseBrowser.RunSearch" & vbCrLf & "Error Message: " & ex.Message & vbCrLf & "SQL Statement: " & dictGeneratedSQL(strKey))
                    End If
                    statusLabel.Text = "An error occurred performing search which resulted in the search being cancelled. Time taken: " & TimeSpanToString(New TimeSpan(Now.Ticks - lngStart)) & "."
                End If
            Finally
                ' Cleanup runs on every path: the handler is detached, and the SQL entry is
                ' dropped whether the search succeeded or not.
                RemoveHandler objProgress.ProgressChanged, AddressOf ProgressChanged_Search
                Dim strRemovedSQL As String = Nothing
                dictGeneratedSQL.TryRemove(strKey, strRemovedSQL)
                ' Disposes the token source only while the entry is still present; FormClosing
                ' clears dictSearchCT, in which case the entry is already gone.
                If dictSearchCT.ContainsKey(strKey) Then
                    dictSearchCT(strKey).cs.Dispose()
                    dictSearchCT.Remove(strKey)
                End If
                If blnClose = False Then
                    Dim statusProgress As ctrlProgressCircularMarqueeToolStrip = Nothing
                    Dim statusProgressLabel As ToolStripLabel = Nothing
                    ' As in CancelSearch, the lookup creates missing items, so the removal below
                    ' clears them in every case.
                    RetrieveStatusProgressControls(strKey, status, statusProgressLabel, statusProgress, True)
                    If statusProgress IsNot Nothing Then
                        statusProgress.ProgressControl.ProgressStop()
                        status.Items.Remove(statusProgress)
                    End If
                    If statusProgressLabel IsNot Nothing Then
                        status.Items.Remove(statusProgressLabel)
                    End If
                End If
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Runs on a pool thread. It builds the SQL from the node's position in the output tree with
    ''' this data source's schema, records that SQL under the key, queries every database in the
    ''' data source and converts the table to nodes. The query call is not given the token, so a
    ''' cancellation during it is only noticed by the check after it returns and inside the
    ''' conversion.
    ''' </summary>
    Private Function RunSearch(ByVal strKey As String, ByVal objNode As TreeNode, ByVal objSearchOrig As SearchTreeObjects.SearchItem, ByVal objSearch As SearchTreeObjects.SearchItem, ByVal objProgress As IProgress(Of ProgressEventArgs), ByVal ct As System.Threading.CancellationToken) As List(Of TreeNode)
        objProgress.Report(New ProgressEventArgs(strKey, "Performing search..."))
        Dim strSQL As String = treeOutput.SearchFromTreeNode(objSearch.Data, objNode).ToSQL(SCHEMAS(treeOutput.objDataSource.SCHEMAKEY))
        ' Stored before the query runs, so a failing query can report the statement that caused
        ' it.
        dictGeneratedSQL(strKey) = strSQL
        Dim dtResults As DataTable = Database.AccessDatabase.PerformQuery(strSQL, treeOutput.objDataSource.Data.ToArray)
        ct.ThrowIfCancellationRequested()
        Return treeOutput.ConvertDataTableToOutputItems(dtResults, objSearch.Data, ct)
    End Function
    ''' <summary>
    ''' Same steps as the other progress handlers, for the search's own event type.
    ''' </summary>
    Private Sub ProgressChanged_Search(sender As Object, e As ProgressEventArgs)
        If blnClose = False Then
            Dim statusProgress As ctrlProgressCircularMarqueeToolStrip = Nothing
            Dim statusProgressLabel As ToolStripLabel = Nothing
            RetrieveStatusProgressControls(e.strKey, status, statusProgressLabel, statusProgress, True)
            statusProgress.ProgressControl.ProgressStart()
            statusProgress.Visible = True
            statusProgressLabel.Visible = True
            If e.strMessage <> "" Then statusProgressLabel.Text = e.strMessage
        End If
    End Sub
#End Region

#Region "Export"
    ''' <summary>
    ''' Exports the rows matching objCriteria to a new file. The target is backed up before the
    ''' worker starts; the backup is removed on success and restored on cancellation or error, so a
    ''' failed export leaves the file as it was. On success a new browser window is opened on the
    ''' written file with this data source's schema key.
    ''' </summary>
    Private Async Sub AddNewData(ByVal objFile As IO.FileInfo, ByVal objCriteria As SQL.Search.interfaceCriteria)
        Dim lngStart As Long = Now.Ticks
        Dim objProgress As New Progress(Of FilingData.ProgressEventArgs)
        ' Progress for this job is shown through ProgressChanged_Remove, whose steps are the same
        ' as the other progress handlers.
        AddHandler objProgress.ProgressChanged, AddressOf ProgressChanged_Remove
        Dim strKey As String = Guid.NewGuid.ToString
        Dim cs As New System.Threading.CancellationTokenSource
        ' Registered in dictExportCT, so Escape and FormClosing can cancel it.
        dictExportCT.Add(strKey, cs)
        ' PerformingExport is matched by CompletedExport on every path taken while the form is
        ' open.
        treeOutput.PerformingExport()
        FileOperations.FileOperations.CreateBackup(objFile)
        Try
            Await Task.Run(Function() AddNewData(strKey, objFile, objCriteria, objProgress, cs.Token))
            FileOperations.FileOperations.RemoveBackup(objFile)
            If blnClose = False Then
                treeOutput.CompletedExport()
                Dim frmNew As New frmDatabaseBrowser
                frmNew.Text = "Browsing " & IO.Path.GetFileNameWithoutExtension(objFile.FullName)
                ' The new window is shown in the dock panel before Initialize, which then applies
                ' the usual licence and schema checks to it.
                frmNew.Show(Me.DockPanel)
                frmNew.Initialize(New InitObject(New OutputTreeObjects.DataSourceItem(IO.Path.GetFileNameWithoutExtension(objFile.FullName), New Database.AccessDatabase(objFile.FullName), treeOutput.objDataSource.SCHEMAKEY), Nothing))
                statusLabel.Text = "Export completed. Time taken: " & TimeSpanToString(New TimeSpan(Now.Ticks - lngStart)) & "."
            End If
        Catch ex As OperationCanceledException
            FileOperations.FileOperations.RestoreBackup(objFile)
            If blnClose = False Then
                treeOutput.CompletedExport()
                statusLabel.Text = "Cancelled data export. Time taken: " & TimeSpanToString(New TimeSpan(Now.Ticks - lngStart)) & "."
            End If
        Catch ex As Exception
            FileOperations.FileOperations.RestoreBackup(objFile)
            If blnClose = False Then
                treeOutput.CompletedExport()
                statusLabel.Text = "An error occurred attempting to export data (" & ex.Message & ") which resulted in the operation being cancelled. Time taken: " & TimeSpanToString(New TimeSpan(Now.Ticks - lngStart)) & "."
            End If
        Finally
            RemoveHandler objProgress.ProgressChanged, AddressOf ProgressChanged_Remove
            ' The token source is disposed only if its entry is still in the dictionary.
            If dictExportCT.ContainsKey(strKey) Then
                dictExportCT(strKey).Dispose()
                dictExportCT.Remove(strKey)
            End If
            If blnClose = False Then
                Dim statusProgress As ctrlProgressCircularMarqueeToolStrip = Nothing
                Dim statusProgressLabel As ToolStripLabel = Nothing
                RetrieveStatusProgressControls(strKey, status, statusProgressLabel, statusProgress, True)
                If statusProgress IsNot Nothing Then
                    statusProgress.ProgressControl.ProgressStop()
                    status.Items.Remove(statusProgress)
                End If
                If statusProgressLabel IsNot Nothing Then
                    status.Items.Remove(statusProgressLabel)
                End If
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Worker overload on a pool thread. Only the first database of the data source is exported,
    ''' through a FilingData built from the criteria and the schema key. ExportToNewDB receives the
    ''' key and the token so it can report progress and stop on cancellation. The Boolean result is
    ''' always True and the caller does not read it.
    ''' </summary>
    Private Function AddNewData(ByVal strKey As String, ByVal objFile As IO.FileInfo, ByVal objCriteria As SQL.Search.interfaceCriteria, ByVal objProgress As IProgress(Of FilingData.ProgressEventArgs), ByVal ct As System.Threading.CancellationToken) As Boolean
        objProgress.Report(New FilingData.ProgressEventArgs(strKey, "Creating new database..."))
        Dim objFiling As New FilingData(objCriteria, treeOutput.objDataSource.Data(0), treeOutput.objDataSource.SCHEMAKEY)
        objFiling.ExportToNewDB(strKey, objFile, objProgress, ct)
        Return True
    End Function

    ''' <summary>
    ''' Same flow as AddNewData, but merges into the chosen existing file; the backup holds that
    ''' file's prior contents until the worker finishes. In Finally, the entry leaves dictExportCT
    ''' only while the form is open.
    ''' </summary>
    Private Async Sub AddExistingData(ByVal objFile As IO.FileInfo, ByVal objCriteria As SQL.Search.interfaceCriteria)
        Dim lngStart As Long = Now.Ticks
        Dim objProgress As New Progress(Of FilingData.ProgressEventArgs)
        AddHandler objProgress.ProgressChanged, AddressOf ProgressChanged_Remove
        Dim strKey As String = Guid.NewGuid.ToString
        Dim cs As New System.Threading.CancellationTokenSource
        dictExportCT.Add(strKey, cs)
        treeOutput.PerformingExport()
        FileOperations.FileOperations.CreateBackup(objFile)
        Try
            Await Task.Run(Function() AddExistingData(strKey, objFile, objCriteria, objProgress, cs.Token))
            FileOperations.FileOperations.RemoveBackup(objFile)
            If blnClose = False Then
                treeOutput.CompletedExport()
                Dim frmNew As New frmDatabaseBrowser
                frmNew.Text = "Browsing " & IO.Path.GetFileNameWithoutExtension(objFile.FullName)
                frmNew.Show(Me.DockPanel)
                frmNew.Initialize(New InitObject(New OutputTreeObjects.DataSourceItem(IO.Path.GetFileNameWithoutExtension(objFile.FullName), New Database.AccessDatabase(objFile.FullName), treeOutput.objDataSource.SCHEMAKEY), Nothing))
                statusLabel.Text = "Export completed. Time taken: " & TimeSpanToString(New TimeSpan(Now.Ticks - lngStart)) & "."
            End If
        Catch ex As OperationCanceledException
            FileOperations.FileOperations.RestoreBackup(objFile)
            If blnClose = False Then
                treeOutput.CompletedExport()
                statusLabel.Text = "Cancelled data export. Time taken: " & TimeSpanToString(New TimeSpan(Now.Ticks - lngStart)) & "."
            End If
        Catch ex As Exception
            FileOperations.FileOperations.RestoreBackup(objFile)
            If blnClose = False Then
                treeOutput.CompletedExport()
                statusLabel.Text = "An error occurred attempting to export data (" & ex.Message & ") which resulted in the operation being cancelled. Time taken: " & TimeSpanToString(New TimeSpan(Now.Ticks - lngStart)) & "."
            End If
        Finally
            RemoveHandler objProgress.ProgressChanged, AddressOf ProgressChanged_Remove
            If blnClose = False Then
                dictExportCT.Remove(strKey)
                Dim statusProgress As ctrlProgressCircularMarqueeToolStrip = Nothing
                Dim statusProgressLabel As ToolStripLabel = Nothing
                RetrieveStatusProgressControls(strKey, status, statusProgressLabel, statusProgress, True)
                If statusProgress IsNot Nothing Then
                    statusProgress.ProgressControl.ProgressStop()
                    status.Items.Remove(statusProgress)
                End If
                If statusProgressLabel IsNot Nothing Then
                    status.Items.Remove(statusProgressLabel)
                End If
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Mirrors the new-database worker, but calls ExportToExistingDB on the first database of the
    ''' data source.
    ''' </summary>
    Private Function AddExistingData(ByVal strKey As String, ByVal objFile As IO.FileInfo, ByVal objCriteria As SQL.Search.interfaceCriteria, ByVal objProgress As IProgress(Of FilingData.ProgressEventArgs), ByVal ct As System.Threading.CancellationToken) As Boolean
        objProgress.Report(New FilingData.ProgressEventArgs(strKey, "Creating new database..."))
        Dim objFiling As New FilingData(objCriteria, treeOutput.objDataSource.Data(0), treeOutput.objDataSource.SCHEMAKEY)
        objFiling.ExportToExistingDB(strKey, objFile, objProgress, ct)
        Return True
    End Function
    ''' <summary>
    ''' Same steps as ProgressChanged_Remove, for FilingData progress events.
    ''' </summary>
    Private Sub ProgressChanged_Add(sender As Object, e As FilingData.ProgressEventArgs)
        If blnClose = False Then
            Dim statusProgress As ctrlProgressCircularMarqueeToolStrip = Nothing
            Dim statusProgressLabel As ToolStripLabel = Nothing
            RetrieveStatusProgressControls(e.strKey, status, statusProgressLabel, statusProgress, True)
            statusProgress.ProgressControl.ProgressStart()
            statusProgress.Visible = True
            statusProgressLabel.Visible = True
            If e.strMessage <> "" Then statusProgressLabel.Text = e.strMessage
        End If
    End Sub
#End Region

#Region "Remove"
    ''' <summary>
    ''' Deletes the notices matching objCriteria from the first database of the data source, in
    ''' place. The file is backed up first and restored on cancellation or error, so a partial
    ''' removal is rolled back. The worker's count drives the status text: 1 gives "notice", and any
    ''' other count, including 0, gives "notices". N0 formatting adds the culture's group separator,
    ''' so 1234 becomes, for example, 1,234.
    ''' </summary>
    Private Async Sub RemoveData(ByVal objCriteria As SQL.Search.interfaceCriteria)
        Dim lngStart As Long = Now.Ticks
        Dim objProgress As New Progress(Of FilingData.ProgressEventArgs)
        AddHandler objProgress.ProgressChanged, AddressOf ProgressChanged_Remove
        Dim strKey As String = Guid.NewGuid.ToString
        Dim cs As New System.Threading.CancellationTokenSource
        dictExportCT.Add(strKey, cs)
        treeOutput.PerformingRemove()
        ' The path comes from Data(0), the same database the worker removes from.
        Dim objFile As New IO.FileInfo(treeOutput.objDataSource.Data(0).Path)
        FileOperations.FileOperations.CreateBackup(objFile)
        Try
            Dim objTask As Task(Of Integer) = Task.Run(Function() RemoveData(strKey, objCriteria, objProgress, cs.Token))
            Await objTask
            FileOperations.FileOperations.RemoveBackup(objFile)
            If blnClose = False Then
                treeOutput.CompletedRemove()
                Dim intCount As Integer = objTask.Result
                If intCount = 1 Then
                    statusLabel.Text = "Completed removal of " & intCount.ToString("N0") & " notice. Time taken: " & TimeSpanToString(New TimeSpan(Now.Ticks - lngStart)) & "."
                Else
                    statusLabel.Text = "Completed removal of " & intCount.ToString("N0") & " notices. Time taken: " & TimeSpanToString(New TimeSpan(Now.Ticks - lngStart)) & "."
                End If
            End If
        Catch ex As OperationCanceledException
            FileOperations.FileOperations.RestoreBackup(objFile)
            If blnClose = False Then
                treeOutput.CompletedRemove()
                statusLabel.Text = "Cancelled remove data. Time taken: " & TimeSpanToString(New TimeSpan(Now.Ticks - lngStart)) & "."
            End If
        Catch ex As Exception
            FileOperations.FileOperations.RestoreBackup(objFile)
            If blnClose = False Then
                treeOutput.CompletedRemove()
                statusLabel.Text = "An error occurred attempting to remove data (" & ex.Message & ") which resulted In the operation being cancelled. Time taken: " & TimeSpanToString(New TimeSpan(Now.Ticks - lngStart)) & "."
            End If
        Finally
            RemoveHandler objProgress.ProgressChanged, AddressOf ProgressChanged_Remove
            If blnClose = False Then
                dictExportCT.Remove(strKey)
                Dim statusProgress As ctrlProgressCircularMarqueeToolStrip = Nothing
                Dim statusProgressLabel As ToolStripLabel = Nothing
                RetrieveStatusProgressControls(strKey, status, statusProgressLabel, statusProgress, True)
                If statusProgress IsNot Nothing Then
                    statusProgress.ProgressControl.ProgressStop()
                    status.Items.Remove(statusProgress)
                End If
                If statusProgressLabel IsNot Nothing Then
                    status.Items.Remove(statusProgressLabel)
                End If
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Builds a FilingData for the criteria, then removes notices one at a time. The token is
    ''' checked before the loop and after each notice, so a cancellation stops between notices and
    ''' lands in the caller's OperationCanceledException branch, where the backup is restored.
    ''' Progress counts from 1: the third of ten notices reports "Removing notice 3 of 10". Returns
    ''' the number of notices, 0 when none matched.
    ''' </summary>
    Private Function RemoveData(ByVal strKey As String, ByVal objCriteria As SQL.Search.interfaceCriteria, ByVal objProgress As IProgress(Of FilingData.ProgressEventArgs), ByVal ct As System.Threading.CancellationToken) As Integer
        objProgress.Report(New FilingData.ProgressEventArgs(strKey, "Removing data..."))
        Dim objFiling As New FilingData(objCriteria, treeOutput.objDataSource.Data(0), treeOutput.objDataSource.SCHEMAKEY)
        ct.ThrowIfCancellationRequested()
        For i As Integer = 0 To objFiling.Notices.Count - 1
            objProgress.Report(New FilingData.ProgressEventArgs(strKey, "Removing notice " & (i + 1) & " of " & objFiling.Notices.Count))
            objFiling.Notices(i).RemoveNoticeFromDB(New IO.FileInfo(treeOutput.objDataSource.Data(0).Path), ct)
            ct.ThrowIfCancellationRequested()
        Next
        Return objFiling.Notices.Count
    End Function
    ''' <summary>
    ''' Serves both exports and the removal; it updates only the spinner and label tagged with
    ''' e.strKey and leaves statusLabel to the job's completion code.
    ''' </summary>
    Private Sub ProgressChanged_Remove(sender As Object, e As FilingData.ProgressEventArgs)
        If blnClose = False Then
            Dim statusProgress As ctrlProgressCircularMarqueeToolStrip = Nothing
            Dim statusProgressLabel As ToolStripLabel = Nothing
            RetrieveStatusProgressControls(e.strKey, status, statusProgressLabel, statusProgress, True)
            statusProgress.ProgressControl.ProgressStart()
            statusProgress.Visible = True
            statusProgressLabel.Visible = True
            If e.strMessage <> "" Then statusProgressLabel.Text = e.strMessage
        End If
    End Sub
#End Region
End Class
