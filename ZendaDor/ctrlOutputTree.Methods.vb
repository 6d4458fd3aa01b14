' Connects a tree view to a data source item, runs the tree side of a search, and raises the
' control's events. Initialize must run first. It resets undo and redo, registers node images,
' sets up the send-to menu and toolbar for the data source's schema key, and adds the root node. A
' search is split into steps: StartSearch puts a placeholder child under a SearchResult node,
' ConvertDataTableToOutputItems builds the result nodes, and then CompleteSearch records an undo
' step and installs them, or CancelSearch restores the saved node. SaveData and LoadData
' round-trip the whole tree through TreeViewData.
Imports ZendaDor.DataGridViewExtensions

Imports System.Collections.Generic
Imports System.Threading
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.ControlChars
Imports ZendaDor.OutputTreeObjects
Imports ZendaDor.SQL

Partial Public Class ctrlOutputTree
    Inherits UserControl

#Region "Methods"
    ''' <summary>Sets the OutputDataSource and loads existing search criteria if available. Resets the search criteria/data, if set.</summary>
    Public Sub Initialize(_objDataSource As DataSourceItem)
        ' Each call replaces the undo and redo stacks, so any earlier history is discarded when
        ' the control is re-initialized.
        objDataSource = _objDataSource
        UNDO_COLLECTION = New LimitedStack(Of UNDO_ITEM) : REDO_COLLECTION = New LimitedStack(Of UNDO_ITEM)

        ' set everything here
        il.Images.Add(GetType(OutputItem).FullName, My.Resources.output) 'itemType.output
        il.Images.Add(GetType(OutputItem).FullName & "CRITERIA", My.Resources.output_criteria) 'itemType.output_criteria
        il.Images.Add(GetType(NullOutputItem).FullName, My.Resources.delete5) 'itemType.null
        il.Images.Add(GetType(LabelItem).FullName, My.Resources.label) 'itemType.output

        ' Both export images come from FileOperations, and each is shared by a context-menu item
        ' and a toolbar button.
        Dim imgExportText As Image
        Dim imgExportCSV As Image
        imgExportText = FileOperations.FileOperations.ImageTXT
        imgExportCSV = FileOperations.FileOperations.ImageCSV
        mnuExportText.Image = imgExportText
        toolEditExportText.Image = imgExportText
        mnuExportCSV.Image = imgExportCSV
        toolEditExportCSV.Image = imgExportCSV

        'switch the image assembled in il to add, depending on the data source?
        Select Case objDataSource.SCHEMAKEY
            Case "SNS5_2"
                il.Images.Add(GetType(DataSourceItem).FullName, My.Resources.database_SNS5_2)
                il.Images.Add(GetType(DataSourceItem).FullName & "CRITERIA", My.Resources.database_sns_5_2_criteria)
                ' SNS5_2 is the only key that hides the send-to item and its separator instead of
                ' giving it a dropdown.
                mnuSendDataTo.Visible = False
                mnuSep5.Visible = False
                toolSRS.Visible = False
            Case "SNS6_0"
                il.Images.Add(GetType(DataSourceItem).FullName, My.Resources.database_SNS6_0)
                il.Images.Add(GetType(DataSourceItem).FullName & "CRITERIA", My.Resources.database_sns_6_criteria)
                mnuSendDataTo.DropDown = contextSRS
                toolSRS.Visible = True
            Case "SNS6_1"
                il.Images.Add(GetType(DataSourceItem).FullName, My.Resources.database_SNS6_1)
                il.Images.Add(GetType(DataSourceItem).FullName & "CRITERIA", My.Resources.database_sns_6_1_criteria)
                mnuSendDataTo.DropDown = contextSRS
                toolSRS.Visible = True
            Case "SNS7_0"
                il.Images.Add(GetType(DataSourceItem).FullName, My.Resources.database_SNS7_0)
                il.Images.Add(GetType(DataSourceItem).FullName & "CRITERIA", My.Resources.database_sns_7_criteria)
                mnuSendDataTo.DropDown = contextSRS
                toolSRS.Visible = True
            Case "SNS8_0"
                il.Images.Add(GetType(DataSourceItem).FullName, My.Resources.database_SNS8_0)
                il.Images.Add(GetType(DataSourceItem).FullName & "CRITERIA", My.Resources.database_sns_8_criteria)
                mnuSendDataTo.DropDown = contextSRS
                toolSRS.Visible = True
            Case "SNS9_0"
                il.Images.Add(GetType(DataSourceItem).FullName, My.Resources.database_SNS9_0)
                il.Images.Add(GetType(DataSourceItem).FullName & "CRITERIA", My.Resources.database_sns_9_criteria)
                mnuSendDataTo.DropDown = contextSRS
                toolSRS.Visible = True
            Case "SNS9_1"
                il.Images.Add(GetType(DataSourceItem).FullName, My.Resources.database_SNS9_1)
                il.Images.Add(GetType(DataSourceItem).FullName & "CRITERIA", My.Resources.database_sns_9_1_criteria)
                mnuSendDataTo.DropDown = contextSRS
                toolSRS.Visible = True
            Case "SNS10_0"
                il.Images.Add(GetType(DataSourceItem).FullName, My.Resources.database_SNS10_0)
                il.Images.Add(GetType(DataSourceItem).FullName & "CRITERIA", My.Resources.database_sns_10_0_criteria)
                mnuSendDataTo.DropDown = contextSRS
                toolSRS.Visible = True
            Case "SNL_B"
                il.Images.Add(GetType(DataSourceItem).FullName, My.Resources.database_snlb)
                il.Images.Add(GetType(DataSourceItem).FullName & "CRITERIA", My.Resources.database_snlb_criteria)
                mnuSendDataTo.DropDown = contextSNLB
                toolSNLB.Visible = True
            Case "SNL_C"
                il.Images.Add(GetType(DataSourceItem).FullName, My.Resources.database_snlc)
                il.Images.Add(GetType(DataSourceItem).FullName & "CRITERIA", My.Resources.database_snlc_criteria)
                mnuSendDataTo.DropDown = contextSNLC
                toolSNLC.Visible = True
            Case "SNL_BIU"
                il.Images.Add(GetType(DataSourceItem).FullName, My.Resources.database_snlbiu)
                il.Images.Add(GetType(DataSourceItem).FullName & "CRITERIA", My.Resources.database_snlbiu_criteria)
                mnuSendDataTo.DropDown = contextSNLBIU
                toolSNLBIU.Visible = True
            Case "SNL_SUS"
                il.Images.Add(GetType(DataSourceItem).FullName, My.Resources.database_snlsus)
                il.Images.Add(GetType(DataSourceItem).FullName & "CRITERIA", My.Resources.database_snlsus_criteria)
                mnuSendDataTo.DropDown = contextSNLSUS
                toolSNLSUS.Visible = True
            Case "SNL_RES40"
                il.Images.Add(GetType(DataSourceItem).FullName, My.Resources.database_snlres40)
                il.Images.Add(GetType(DataSourceItem).FullName & "CRITERIA", My.Resources.database_snlres40_criteria)
                mnuSendDataTo.DropDown = contextSNLRes40
                toolSNLRes40.Visible = True
            Case "UCS"
                il.Images.Add(GetType(DataSourceItem).FullName, My.Resources.database_ucs)
                il.Images.Add(GetType(DataSourceItem).FullName & "CRITERIA", My.Resources.database_ucs_criteria)
                mnuSendDataTo.DropDown = contextUCS
                toolUCS.Visible = True
            Case "SPACETRACK"
                il.Images.Add(GetType(DataSourceItem).FullName, My.Resources.database_st)
                il.Images.Add(GetType(DataSourceItem).FullName & "CRITERIA", My.Resources.database_st_criteria)
                mnuSendDataTo.DropDown = contextSpaceTrack
                toolSpaceTrack.Visible = True
            Case "ART5"
                il.Images.Add(GetType(DataSourceItem).FullName, My.Resources.database_art5)
                il.Images.Add(GetType(DataSourceItem).FullName & "CRITERIA", My.Resources.database_art5_criteria)
                mnuSendDataTo.DropDown = contextArt5
                toolArt5.Visible = True
        End Select
        ' The remove button starts enabled only when the data source is editable.
        toolSRSRemove.Enabled = objDataSource.blnEditable

        tree.ImageList = il

        Dim nodeRoot As TreeNode
        ' The data source builds its own root node, which is kept in _rootNode and selected so the
        ' other methods have a starting node.
        nodeRoot = objDataSource.ToNode()

        tree.Nodes.Add(nodeRoot)

        _rootNode = nodeRoot
        tree.SelectedNode = nodeRoot

    End Sub

    ''' <summary>
    ''' Returns True only when a node is selected and its Tag is a SearchResult. A Nothing Tag fails
    ''' the TypeOf test and gives False.
    ''' </summary>
    Public Function CanApplySearch() As Boolean
        If tree.SelectedNode Is Nothing Then Return False
        If TypeOf (tree.SelectedNode.Tag) Is SearchResult Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Builds the search to run for a node by merging the node's tree criteria into a clone of the
    ''' given search. If both have criteria, they are wrapped together in one SQLLogical. If only
    ''' the search has criteria, the clone keeps them. If only the tree has criteria, those become
    ''' the clone's criteria. If neither has any, the result has Nothing as its criteria.
    ''' </summary>
    Public Function SearchFromTreeNode(objSearch As Search, objNode As TreeNode) As Search
        Dim objTreeCriteria As Search.interfaceCriteria = CriteriaFromTreeNode(objNode)
        Dim retSearch As Search = objSearch.Clone
        If objSearch.Criteria IsNot Nothing Then
            'search criteria already exists
            If objTreeCriteria IsNot Nothing Then retSearch.Criteria = New Search.SQLLogical(New Search.interfaceCriteria() {retSearch.Criteria, objTreeCriteria})
        Else
            retSearch.Criteria = objTreeCriteria
        End If
        Return retSearch
    End Function

    ''' <summary>
    ''' Captures the current tree as TreeViewData, which LoadData can later feed back in.
    ''' </summary>
    Public Function SaveData() As TreeViewData
        Return New TreeViewData(tree)
    End Function

    ''' <summary>
    ''' PopulateTree runs before BeginUpdate. Afterwards the label and long-form settings are
    ''' applied again recursively from the first root node, so the rebuilt tree matches the
    ''' control's current display options. The tree must have at least one root node, or Nodes(0)
    ''' throws.
    ''' </summary>
    Public Sub LoadData(objData As TreeViewData)
        objData.PopulateTree(tree)
        tree.BeginUpdate()
        RecLabels(tree.Nodes(0), ShowLabels)
        RecLongForm(tree.Nodes(0), ShowSearchOutputLongForm)
        tree.EndUpdate()
    End Sub

#Region "PerformSearch"
    ''' <summary>Given an evaluated datatable, construct a list of OutputItems</summary>
    ''' <remarks></remarks><param name="dt"></param><returns></returns>
    Public Function ConvertDataTableToOutputItems(dt As DataTable, objSearch As Search, ct As CancellationToken) As List(Of TreeNode)
        ' Builds the child nodes for a finished search. If ShowLabels is set, a label node comes
        ' first. An empty or Nothing item list yields a single null-output node instead of result
        ' nodes. For example, with labels on, three items give four nodes and zero items give two.
        Dim lstData As List(Of OutputItem) = ConstructOutputItemsFromDataTable(dt, objSearch, ct)
        'With each of the outputItems, create respective treeNodes
        Dim lstNodes As New List(Of TreeNode)

        If ShowLabels Then lstNodes.Add(New LabelItem(objSearch).ToNode)

        If lstData Is Nothing OrElse lstData.Count = 0 Then
            lstNodes.Add(New NullOutputItem().ToNode())
        Else
            For Each objItem As OutputItem In lstData
                lstNodes.Add(objItem.ToNode())
                ' The token is checked after each node is built, so a cancelled search stops
                ' partway by throwing OperationCanceledException rather than returning a partial
                ' list.
                ct.ThrowIfCancellationRequested()
            Next
        End If

        Return lstNodes
    End Function

    ''' <summary>Updates the specified TreeNode (nor) to Searching and adds a new Node to it, specifying the new searchNode [newNode]</summary>
    ''' <remarks>For UI Thread Safety</remarks>
    Public Function StartSearch(strKey As String, node As TreeNode, objSearch As Search, newNode As TreeNode) As SearchResult
        ' The node's Tag must be a SearchResult, or CType throws. The start time, search and
        ' thread key are written onto that object, and the node's children are replaced by the
        ' single placeholder node given by the caller.
        Dim output As SearchResult = CType(node.Tag, SearchResult)
        output.startTime = Now
        output.Search = objSearch
        output.threadKey = strKey
        node.Nodes.Clear()
        node.Nodes.Add(newNode)
        node.Expand()
        Return output
    End Function

    ''' <summary>If the given thread was canceled, return the selected TreeNode to its original state (Clear any nodes and return the previous output)</summary>
    ''' <remarks>For UI Thread Safety</remarks>
    Public Function CancelSearch(node As TreeNode, oldNodeData As TreeNodeData) As SearchResult
        ' Restores the node from the snapshot taken before the search. The Tag is restored first,
        ' then the children are cleared and rebuilt from the saved child data. The saved expanded
        ' state is reapplied only when there were saved children.
        oldNodeData.ToNode()
        node.Tag = oldNodeData.Tag
        node.Nodes.Clear()

        ' The node must still belong to a tree view, because BeginUpdate and EndUpdate are called
        ' through node.TreeView.
        node.TreeView.BeginUpdate()
        If oldNodeData.Nodes IsNot Nothing AndAlso oldNodeData.Nodes.Count > 0 Then
            For Each objItem As TreeNodeData In oldNodeData.Nodes
                node.Nodes.Add(objItem.ToNode())
            Next
            If oldNodeData.Expanded Then node.Expand()
        End If
        node.TreeView.EndUpdate()

        Return CType(node.Tag, SearchResult)
    End Function

    ''' <summary>Mark the search output node as empty, update information and supply it with the childNodes specified</summary>
    ''' <remarks>For UI Thread Safety</remarks>
    Public Function CompleteSearch(objOriginalTreeViewData As TreeViewData, objSearchOrig As SearchTreeObjects.SearchItem, objNode As TreeNode, result As List(Of TreeNode)) As SearchResult
        ' The undo step is recorded first, using the tree snapshot the caller took before the
        ' search, so undoing returns to the state before the search.
        AddUndoOperation("Search", objOriginalTreeViewData)


        Dim output As SearchResult = CType(objNode.Tag, SearchResult)
        output.endTime = Now
        ' Any sort dictionary kept from the previous results is dropped because the children are
        ' about to be replaced.
        output.dictSort = Nothing

        ' These updates are made on the search item that started the run, not on the output node,
        ' and count how many times it has run and when it last ran.
        objSearchOrig.counter += 1
        objSearchOrig.lastRun = Now

        objNode.Nodes.Clear()

        objNode.TreeView.BeginUpdate()
        ' The image keys are read again from the Tag, which must be a TreeItem, so the icon can
        ' change now that the node has results.
        objNode.ImageKey = CType(objNode.Tag, TreeItem).ImageKey()
        objNode.SelectedImageKey = CType(objNode.Tag, TreeItem).SelectedImageKey()
        ' In long form, only OutputItem nodes are retitled, using the search stored by StartSearch
        ' and ", " as the separator. Label and null-output nodes keep their text.
        If ShowSearchOutputLongForm Then
            For Each node As TreeNode In result
                If TypeOf (node.Tag) Is OutputItem Then
                    node.Text = CType(node.Tag, OutputItem).ToString(output.Search, True, ", ")
                End If
            Next
        End If
        ' The result nodes are added in one AddRange call inside the BeginUpdate block to avoid a
        ' redraw for each node.
        objNode.Nodes.AddRange(result.ToArray)
        objNode.Expand()
        objNode.TreeView.EndUpdate()

        ' Buttons are refreshed only after the new children are in place, so their state reflects
        ' the finished search.
        UpdateButtons()

        Return output
    End Function
#End Region
#Region "Backup"
    ''' <summary>
    ''' These calls come in pairs: a Performing call disables its button while the export or remove
    ''' runs, and the matching Completed call enables it again.
    ''' </summary>
    Public Sub PerformingExport()
        toolSRSExport.Enabled = False
    End Sub
    Public Sub PerformingRemove()
        toolSRSRemove.Enabled = False
    End Sub
    Public Sub CompletedExport()
        toolSRSExport.Enabled = True
    End Sub
    Public Sub CompletedRemove()
        toolSRSRemove.Enabled = True
    End Sub
#End Region
#Region "Persistence Images"

    ''' <summary>
    ''' Walks up from the selected node while each Tag is an OutputItem, putting each parent's text
    ''' in front. For example, with A &gt; B &gt; C and C selected, the result is "A, B, C". The
    ''' walk stops at the first node of another type, such as a search result. It returns an empty
    ''' string if nothing is selected or the selected node is not an output item.
    ''' </summary>
    Public Function NodeToString() As String
        Dim strAll As String = ""
        Dim node As TreeNode = SelectedNode
        While node IsNot Nothing
            If Not TypeOf node.Tag Is OutputItem Then Exit While
            If strAll = "" Then
                strAll = node.Text
            Else
                strAll = node.Text & ", " & strAll
            End If
            node = node.Parent
        End While
        Return strAll
    End Function
#End Region

#End Region

#Region "Events"
    ''' <summary>
    ''' Each On method raises its matching event with this control as sender. They are overridable,
    ''' so a derived control can intercept or extend any event before or after it is raised.
    ''' </summary>
    Protected Overridable Sub OnAddSearch(e As SearchEventArgs)
        RaiseEvent AddSearch(Me, e)
    End Sub
    Protected Overridable Sub OnPerformSearch(e As PerformSearchEventArgs)
        RaiseEvent PerformSearch(Me, e)
    End Sub
    Protected Overridable Sub OnSNLBDataSummary(e As CriteriaEventArgs)
        RaiseEvent SNLBDataSummary(Me, e)
    End Sub
    Protected Overridable Sub OnSNLCDataSummary(e As CriteriaEventArgs)
        RaiseEvent SNLCDataSummary(Me, e)
    End Sub
    Protected Overridable Sub OnSNLBIUDataSummary(e As CriteriaEventArgs)
        RaiseEvent SNLBIUDataSummary(Me, e)
    End Sub
    Protected Overridable Sub OnSNLSUSDataSummary(e As CriteriaEventArgs)
        RaiseEvent SNLSUSDataSummary(Me, e)
    End Sub
    Protected Overridable Sub OnSNLRes40DataSummary(e As CriteriaEventArgs)
        RaiseEvent SNLRes40DataSummary(Me, e)
    End Sub
    Protected Overridable Sub OnUCSDataSummary(e As CriteriaEventArgs)
        RaiseEvent UCSDataSummary(Me, e)
    End Sub
    Protected Overridable Sub OnUCSTLESummary(e As FormEventArgs)
        RaiseEvent UCSTLESummary(Me, e)
    End Sub
    Protected Overridable Sub OnSRSSNLBOutput(e As CriteriaEventArgs)
        RaiseEvent SRSSNLBOutput(Me, e)
    End Sub
    Protected Overridable Sub OnSRSArt5Output(e As CriteriaEventArgs)
        RaiseEvent SRSArt5Output(Me, e)
    End Sub
    Protected Overridable Sub OnSRSBeamOutput(e As FormEventArgs)
        RaiseEvent SRSBeamOutput(Me, e)
    End Sub
    Protected Overridable Sub OnSRSBeamDropDown(e As FormListEventArgs)
        RaiseEvent SRSBeamDropDown(Me, e)
    End Sub
    Protected Overridable Sub OnSRSFreqOutput(e As FormEventArgs)
        RaiseEvent SRSFreqOutput(Me, e)
    End Sub
    Protected Overridable Sub OnSRSFreqDropDown(e As FormListEventArgs)
        RaiseEvent SRSFreqDropDown(Me, e)
    End Sub
    Protected Overridable Sub OnSRSAntennaOutput(e As FormEventArgs)
        RaiseEvent SRSAntennaOutput(Me, e)
    End Sub
    Protected Overridable Sub OnSRSAntennaDropDown(e As FormListEventArgs)
        RaiseEvent SRSAntennaDropDown(Me, e)
    End Sub
    Protected Overridable Sub OnSRSRemove(e As CriteriaEventArgs)
        RaiseEvent SRSRemove(Me, e)
    End Sub
    Protected Overridable Sub OnSRSExportNew(e As CriteriaEventArgs)
        RaiseEvent SRSExportNew(Me, e)
    End Sub
    Protected Overridable Sub OnSRSExportExisting(e As CriteriaEventArgs)
        RaiseEvent SRSExportExisting(Me, e)
    End Sub
    Protected Overridable Sub OnSRSAnalysisPFDDownDropDown(e As FormListEventArgs)
        RaiseEvent SRSAnalysisPFDDownDropDown(Me, e)
    End Sub
    Protected Overridable Sub OnSRSAnalysisPFDDownOutputVictim(e As FormEventArgs)
        RaiseEvent SRSAnalysisPFDDownOutputVictim(Me, e)
    End Sub
    Protected Overridable Sub OnSRSAnalysisPFDDownOutputInterferer(e As FormEventArgs)
        RaiseEvent SRSAnalysisPFDDownOutputInterferer(Me, e)
    End Sub
    Protected Overridable Sub OnSRSAnalysisAP8DropDown(e As FormListEventArgs)
        RaiseEvent SRSAnalysisAP8DropDown(Me, e)
    End Sub
    Protected Overridable Sub OnSRSAnalysisAP8OutputVictim(e As FormEventArgs)
        RaiseEvent SRSAnalysisAP8OutputVictim(Me, e)
    End Sub
    Protected Overridable Sub OnSRSAnalysisAP8OutputInterferer(e As FormEventArgs)
        RaiseEvent SRSAnalysisAP8OutputInterferer(Me, e)
    End Sub
    Protected Overridable Sub OnSRSAnalysisAP30B_A4DropDown(e As FormListEventArgs)
        RaiseEvent SRSAnalysisAP30B_A4DropDown(Me, e)
    End Sub
    Protected Overridable Sub OnSRSAnalysisAP30B_A4OutputVictim(e As FormEventArgs)
        RaiseEvent SRSAnalysisAP30B_A4OutputVictim(Me, e)
    End Sub
    Protected Overridable Sub OnSRSAnalysisAP30B_A4OutputInterferer(e As FormEventArgs)
        RaiseEvent SRSAnalysisAP30B_A4OutputInterferer(Me, e)
    End Sub
    Protected Overridable Sub OnSRSAnalysisCIDropDown(e As FormListEventArgs)
        RaiseEvent SRSAnalysisCIDropDown(Me, e)
    End Sub
    Protected Overridable Sub OnSRSAnalysisCIOutputVictim(e As FormEventArgs)
        RaiseEvent SRSAnalysisCIOutputVictim(Me, e)
    End Sub

#End Region

End Class
