' Shows a tree of beam data objects and plots what the selected node yields, in either a beam
' viewer or an AG/GSO viewer. Each node's Tag that implements IBeamDataViewer supplies that node's
' diagrams, error state, toolbar and context menu. DisplayData is the single refresh path;
' selection changes, toolbar actions and edits to the overlap list all lead back to it. An
' optional overlapping mode keeps a second tree of pinned beam diagrams that are drawn together
' with the current selection. SaveData captures and restores the flags, both trees and the beam
' viewer state. Initialize must finish before selection changes redraw, because blnInitializing
' suppresses DisplayData until then.
Imports ITUAPI
Imports ITUAPI.GIMS
Imports ZendaDor.BeamDataObjects

Public Class ctrlBeamDataViewer
    ''' <summary>
    ''' Interface for data objects that 
    ''' </summary>
    Public Interface IBeamDataViewer
        Sub SetNode(parent As ctrlBeamDataViewer, node As TreeNode)
        ''' <summary>
        ''' Returns True when the object cannot produce diagrams. The ByRef arguments return the
        ''' message, the button caption and the image that DisplayData puts on the error panel; an
        ''' empty caption hides the button.
        ''' </summary>
        Function IsError(ByRef strErrorText As String, ByRef strButtonText As String, ByRef imgButton As Image) As Boolean
        ''' <summary>
        ''' Called when the error panel's button is clicked, with the node that is selected in the
        ''' main tree.
        ''' </summary>
        Sub ErrorButton(sender As ctrlBeamDataViewer, node As TreeNode)

        ''' <summary>
        ''' May return Nothing, in which case the node adds no beam diagram but its children can
        ''' still be visited.
        ''' </summary>
        Function ToBeamDiagram(sender As ctrlBeamDataViewer, node As TreeNode) As ctrlBeamViewer.Diagram
        Function ToAGGSODiagram(sender As ctrlBeamDataViewer, node As TreeNode) As ctrlAGGSOViewer.Diagram
        ''' <summary>
        ''' While the tree is walked, the first non-null value becomes the horizontal centre of the
        ''' beam viewer's master view.
        ''' </summary>
        Function OrbitalPosition() As Single?
        ''' <summary>
        ''' When True, diagram collection recurses into this node's children, even if this node
        ''' itself reported an error.
        ''' </summary>
        Function CheckChildrenForDiagrams() As Boolean
        Function AllowNodeLabelEdit() As Boolean
        Function ToContextMenu() As ContextMenuStrip
        Function ToToolBar() As ToolStrip
        Function Clone() As IBeamDataViewer
        Function MoveOrbitalLocationMessage(Node As TreeNode) As ctrlMessageList.Item
        Sub MoveOrbitalLocation(Node As TreeNode, oldSatPos As Single, newSatPos As Single, ByRef blnRemove As Boolean)
        Sub DisposeIBeamDataViewer()
    End Interface


    ''' <summary>
    ''' Serializable snapshot of the control. The constructor that takes a control captures its
    ''' state, and SetDisplay writes it back. The field defaults match the control's own defaults,
    ''' so a fresh instance restores the default look.
    ''' </summary>
    <Serializable>
    Public Class SaveData
        Public blnShowToolBar As Boolean = True
        Public blnAllowAddDataSet As Boolean = True
        Public blnAllowImportGIMSDB As Boolean = True
        Public blnAllowOverlapping As Boolean = True
        ''' <summary>
        ''' Records whether the overlap panel was open. blnAllowOverlapping, by contrast, only
        ''' controls whether the mode button is offered.
        ''' </summary>
        Public blnOverlappingMode As Boolean = False
        Public objTreeData As TreeViewData
        Public objListData As TreeViewData
        Public cBeamViewerData As ctrlBeamViewer.SaveData

        ''' <summary>
        ''' Leaves the tree and viewer fields Nothing, so SetDisplay skips restoring them and keeps
        ''' whatever the control already holds. Initialize uses this when it is given no saved data.
        ''' </summary>
        Public Sub New()

        End Sub

        Public Sub New(obj As ctrlBeamDataViewer)
            With obj
                Me.blnShowToolBar = .ShowToolBar
                Me.blnAllowAddDataSet = .AllowAddDataSet
                Me.blnAllowImportGIMSDB = .AllowImportGIMSDB
                Me.blnAllowOverlapping = .AllowOverlapping
                Me.blnOverlappingMode = .toolOverlappingMode.Checked

                ' Both trees are captured through TreeViewData. The main tree's tags are later
                ' handed the control again by RecSetNode.
                Me.objTreeData = New TreeViewData(obj.treeData)
                Me.objListData = New TreeViewData(obj.treeList)

                Me.cBeamViewerData = New ctrlBeamViewer.SaveData(.beamViewer)
            End With
        End Sub

        ''' <summary>
        ''' Each property setter below runs UpdateToolBar, which copies the panel's collapsed state
        ''' into the mode button's Checked. Checked is therefore assigned after all the setters, and
        ''' the panel is then aligned to it, so the two agree.
        ''' </summary>
        Public Sub SetDisplay(obj As ctrlBeamDataViewer)
            With obj
                .ShowToolBar = Me.blnShowToolBar
                .AllowAddDataSet = Me.blnAllowAddDataSet
                .AllowImportGIMSDB = Me.blnAllowImportGIMSDB
                .AllowOverlapping = Me.blnAllowOverlapping
                .toolOverlappingMode.Checked = Me.blnOverlappingMode
                ' The panel shows exactly when the mode button is checked; UpdateToolBar later
                ' reads this panel state back into Checked.
                .splitData.Panel2Collapsed = Not .toolOverlappingMode.Checked

                If Me.objTreeData IsNot Nothing Then
                    ' After repopulating, every tagged node at any depth is given this control
                    ' through SetNode, so restored data objects refer to the live instance.
                    Me.objTreeData.PopulateTree(.treeData)
                    For Each node As TreeNode In .treeData.Nodes
                        RecSetNode(obj, node)
                    Next
                End If

                If Me.objListData IsNot Nothing Then
                    Me.objListData.PopulateTree(.treeList)
                End If

                ' The overlap list always needs a root node. Pinned diagrams are added under
                ' Nodes(0), and parentless nodes are treated as containers that cannot be renamed
                ' or dragged.
                If .treeList.Nodes.Count = 0 Then
                    Dim NewNode As TreeNode = .treeList.Nodes.Add("Diagrams")
                    NewNode.ImageKey = "OVERLAPPING"
                    NewNode.SelectedImageKey = "OVERLAPPING"
                End If

                If Me.cBeamViewerData IsNot Nothing Then
                    ' Only runs when saved viewer state exists; otherwise the viewer keeps the
                    ' blank state set by the constructor.
                    .beamViewer.Initialize(Me.cBeamViewerData)
                End If
            End With
        End Sub

        ''' <summary>
        ''' Depth-first walk. Nodes whose tag is not an IBeamDataViewer are skipped, but their
        ''' children are still visited.
        ''' </summary>
        Private Sub RecSetNode(obj As ctrlBeamDataViewer, node As TreeNode)
            If (node IsNot Nothing) AndAlso (node.Tag IsNot Nothing) AndAlso (TypeOf node.Tag Is IBeamDataViewer) Then
                CType(node.Tag, IBeamDataViewer).SetNode(obj, node)
            End If

            For Each fNode As TreeNode In node.Nodes
                RecSetNode(obj, fNode)
            Next
        End Sub

    End Class

    ''' <summary>
    ''' Carries the node selected in the main tree; it is Nothing when the selection was cleared.
    ''' </summary>
    Public Class NodeEventArgs
        Inherits EventArgs
        Public Property obj As TreeNode

        Public Sub New(_obj As TreeNode)
            Me.obj = _obj
        End Sub
    End Class

    ''' <summary>
    ''' Raised through the public OnBeforeObjectChanged(String, Object) overload, which lets any
    ''' caller holding the control report a pending change to subscribers.
    ''' </summary>
    Public Class BeforeEventArgs
        Inherits EventArgs
        Public Property strChange As String
        Public Property obj As Object

        Public Sub New(_strChange As String, _obj As Object)
            Me.strChange = _strChange
            Me.obj = _obj
        End Sub
    End Class

    Public Class AfterEventArgs
        Inherits EventArgs
        Public Property obj As Object

        Public Sub New(_obj As Object)
            Me.obj = _obj
        End Sub
    End Class


    ''' <summary>
    ''' Each of these setters reapplies toolbar visibility immediately, so changing a flag at run
    ''' time updates the UI.
    ''' </summary>
    Private _showToolBar As Boolean = True
    Public Property ShowToolBar As Boolean
        Get
            Return _showToolBar
        End Get
        Set(value As Boolean)
            _showToolBar = value
            UpdateToolBar()
        End Set
    End Property

    Private _AllowAddDataSet As Boolean = True
    Public Property AllowAddDataSet As Boolean
        Get
            Return _AllowAddDataSet
        End Get
        Set(value As Boolean)
            _AllowAddDataSet = value
            UpdateToolBar()
        End Set
    End Property

    Private _AllowImportGIMSDB As Boolean = True
    Public Property AllowImportGIMSDB As Boolean
        Get
            Return _AllowImportGIMSDB
        End Get
        Set(value As Boolean)
            _AllowImportGIMSDB = value
            UpdateToolBar()
        End Set
    End Property

    Private _AllowOverlapping As Boolean = True
    Public Property AllowOverlapping As Boolean
        Get
            Return _AllowOverlapping
        End Get
        Set(value As Boolean)
            _AllowOverlapping = value
            ' Turning overlapping off also closes the overlap panel, and UpdateToolBar then
            ' unchecks the mode button to match. Turning it on leaves the panel as it was.
            If Not value Then
                Me.splitData.Panel2Collapsed = True
            End If

            UpdateToolBar()
        End Set
    End Property

    ''' <summary>
    ''' Passes straight through to the beam viewer. DisplayData overwrites it on every beam plot
    ''' with the orbital position, or with the origin.
    ''' </summary>
    Public Property MasterViewPosition As PointF
        Set(value As PointF)
            Me.beamViewer.MasterViewPosition = value
        End Set
        Get
            Return Me.beamViewer.MasterViewPosition
        End Get
    End Property

    Public ReadOnly Property SelectedNode As TreeNode
        Get
            Return Me.treeData.SelectedNode
        End Get
    End Property

    Public Event SelectedNodeChanged As EventHandler(Of NodeEventArgs)
    Public Event BeforeObjectChanged As EventHandler(Of BeforeEventArgs)
    Public Event AfterObjectChanged As EventHandler(Of AfterEventArgs)

    ''' <summary>
    ''' True until Initialize ends, whichever branch it takes, so SetDisplay can populate the trees
    ''' without redrawing for each selection. SelectedNodeChanged is still raised during that time.
    ''' </summary>
    Private blnInitializing As Boolean = True

    ''' <summary>
    ''' The image list is filled and the beam viewer initialised with no saved data, so the control
    ''' can be shown before Initialize is called.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        Me.InitializeComponent()


        ' Add any initialization after the InitializeComponent() call.
        GlobalRoutines.FillImageList(Me.il)

        Me.beamViewer.Initialize(Nothing)
    End Sub

    ''' <summary>
    ''' Has three outcomes. Without a licence, or without IDWM even after loading the ITU modules,
    ''' the message panel is shown with its Refresh button. Otherwise the saved state is applied and
    ''' the plot is drawn. Refresh calls this method again with objInit, so a failed start can be
    ''' retried.
    ''' </summary>
    Public Sub Initialize(Optional obj As SaveData = Nothing)

        If MODULE_BEAMV.Available Then
            ' The modules are loaded only when IDWM is not yet present. The same test is repeated
            ' afterwards because loading can still leave ITU_IDWM Nothing.
            If ITU_IDWM Is Nothing Then
                Dim strAPL As String = ""
                Dim strGIMS As String = ""
                Dim strSHAPEDBEAM As String = ""
                Dim strIDWM As String = ""

                Initialisation.Initialisation.ITUModules(strAPL, strGIMS, strSHAPEDBEAM, strIDWM)
            End If

            If ITU_IDWM Is Nothing Then
                Me.lblCompatibility.Text = "The beam viewer requires ITU IDWM software to be installed."

                Me.btnCompatibilityRefresh.Visible = True
                Me.splitCompatibility.Panel1Collapsed = False
                Me.splitCompatibility.Panel2Collapsed = True

            Else
                Me.splitCompatibility.Panel2Collapsed = False
                Me.splitCompatibility.Panel1Collapsed = True

                ' The SaveData object is kept in objInit, which is a reference and not a copy, so
                ' Refresh can repeat initialisation with the same state.
                If obj Is Nothing Then
                    Me.objInit = New SaveData
                Else
                    objInit = obj
                End If

                objInit.SetDisplay(Me)

                Me.DisplayData()
            End If
        Else
            Me.lblCompatibility.Text = "You do not have a valid licence to view this beam plot data. Please check your licence details in the options."

            Me.btnCompatibilityRefresh.Visible = True
            Me.splitCompatibility.Panel1Collapsed = False
            Me.splitCompatibility.Panel2Collapsed = True
        End If


        ' Cleared on every path, including the message-panel paths, so later selection changes
        ' always redraw.
        Me.blnInitializing = False
    End Sub

    ''' <summary>
    ''' Selecting the first added node raises AfterSelect, which redraws the plot for it. An empty
    ''' list only adds nothing and changes no selection.
    ''' </summary>
    Public Sub AddNodes(lstNodes As List(Of TreeNode))
        Me.treeData.Nodes.AddRange(lstNodes.ToArray)
        If lstNodes.Count > 0 Then
            Me.treeData.SelectedNode = lstNodes(0)
            Me.treeData.SelectedNode.EnsureVisible()
        End If
    End Sub

    ''' <summary>
    ''' Selecting the new node raises AfterSelect, which redraws for that node.
    ''' </summary>
    Public Sub AddNode(node As TreeNode)
        Me.treeData.Nodes.Add(node)
        If Me.treeData.Nodes.Count > 0 Then
            Me.treeData.SelectedNode = node
        End If
        Me.treeData.SelectedNode.EnsureVisible()
    End Sub

    Public Sub RefreshDisplay(Optional blnResetView As Boolean = False)
        Me.DisplayData(blnResetView)
    End Sub

    Public Sub OnBeforeObjectChanged(ByVal strChange As String, ByVal obj As Object)
        Me.OnBeforeObjectChanged(New BeforeEventArgs(strChange, obj))
    End Sub

    Public Sub OnAfterObjectChanged(ByVal obj As Object)
        Me.OnAfterObjectChanged(New AfterEventArgs(obj))
    End Sub

    ''' <summary>
    ''' Token source supplied by ShowLoading; the "Stop" caption on the refresh button cancels it.
    ''' </summary>
    Private cs As System.Threading.CancellationTokenSource

    ''' <summary>
    ''' Shows the message panel with a progress bar and relabels the refresh button "Stop". The
    ''' button's click handler decides what to do from its caption, so that caption acts as state.
    ''' ShowPlot reverses this.
    ''' </summary>
    Public Sub ShowLoading(_cs As System.Threading.CancellationTokenSource)
        cs = _cs

        Me.ctrlProgress.Visible = True
        Me.lblCompatibility.Text = "Updating data please wait..."

        Me.btnCompatibilityRefresh.Text = "Stop"
        Me.btnCompatibilityRefresh.Visible = True
        Me.splitCompatibility.Panel1Collapsed = False
        Me.splitCompatibility.Panel2Collapsed = True
    End Sub

    ''' <summary>
    ''' An empty text keeps the previous label; the value goes straight to the progress control.
    ''' </summary>
    Public Sub ShowProgress(intProgress As Integer, strProgressText As String)
        If strProgressText <> "" Then
            Me.lblCompatibility.Text = strProgressText
        End If

        Me.ctrlProgress.Value = intProgress
    End Sub

    ''' <summary>
    ''' Hides the progress bar and the message panel and shows the plot. The button caption is
    ''' restored to "Refresh" so a later click re-runs Initialize.
    ''' </summary>
    Public Sub ShowPlot()
        Me.ctrlProgress.Visible = False
        Me.lblCompatibility.Text = "Updating data please wait..."

        Me.btnCompatibilityRefresh.Text = "Refresh"
        Me.btnCompatibilityRefresh.Visible = False
        Me.splitCompatibility.Panel2Collapsed = False
        Me.splitCompatibility.Panel1Collapsed = True
    End Sub

    Protected Overridable Sub OnSelectedNodeChanged(ByVal e As NodeEventArgs)
        RaiseEvent SelectedNodeChanged(Me, e)
    End Sub

    Protected Overridable Sub OnBeforeObjectChanged(ByVal e As BeforeEventArgs)
        RaiseEvent BeforeObjectChanged(Me, e)
    End Sub

    Protected Overridable Sub OnAfterObjectChanged(ByVal e As AfterEventArgs)
        RaiseEvent AfterObjectChanged(Me, e)
    End Sub

    ''' <summary>
    ''' Central redraw. First the selected node's toolbar is shown. If its object reports no error,
    ''' its beam and AG/GSO diagrams are collected. In overlapping mode the pinned diagrams are
    ''' merged in, and they can override both the error and the orbital position. Finally the error
    ''' panel, the AG/GSO viewer or the beam viewer is shown. Example: the selection yields diagrams
    ''' A and B, and the pinned list holds B. B is dropped from the selection's list, giving the
    ''' plot list [B, A] with the pinned entry first.
    ''' </summary>
    Private Sub DisplayData(Optional blnResetView As Boolean = False)
        Dim node As TreeNode = Me.treeData.SelectedNode
        DisplayToolBar(node)

        Dim blnError As Boolean = False
        Dim strErrorText As String = ""
        Dim strErrorButton As String = ""
        Dim imgError As Image = Nothing

        Dim lstDiagram As New List(Of ctrlBeamViewer.Diagram)
        Dim lstDiagramAGGSO As New List(Of ctrlAGGSOViewer.Diagram)
        Dim OrbPos As Single? = Nothing

        ' The selected object's own error check gates both walks. Inside the walks each
        ' descendant's errors are checked separately.
        If (node IsNot Nothing) AndAlso (node.Tag IsNot Nothing) AndAlso (TypeOf node.Tag Is IBeamDataViewer) Then
            blnError = CType(node.Tag, IBeamDataViewer).IsError(strErrorText, strErrorButton, imgError)

            If Not blnError Then
                ' The beam walk must run first because it fills in bBeamData children lazily; the
                ' AG/GSO walk does not, and relies on those children already existing.
                Me.RecBuildBeamDiagramList(node, lstDiagram, OrbPos)
                Me.RecBuildAGGSODiagramList(node, lstDiagramAGGSO)
            End If
        End If

        If toolOverlappingMode.Checked Then
            UpdateOverlapToolbar()

            ' Add is enabled only when the current selection produces at least one beam diagram to
            ' pin.
            If lstDiagram.Count > 0 Then
                toolOverlapAdd.Enabled = True
            End If

            Dim OverlappingOrbPos As Single? = Nothing
            Dim lstDiagramOverlap As List(Of ctrlBeamViewer.Diagram) = Me.BuildOverlappingDiagramList(OverlappingOrbPos)

            ' When the selection has an error its list is empty, so only pinned diagrams can clear
            ' the error here. They are then drawn instead of the error panel.
            If lstDiagram.Count > 0 OrElse lstDiagramOverlap.Count > 0 Then
                If blnError Then blnError = False
            End If

            ' The pinned list's orbital position takes priority over the selection's.
            If OverlappingOrbPos.HasValue Then
                OrbPos = OverlappingOrbPos
            End If

            'ignore any duplicates (where the overlap exists in the main list)
            Me.RemoveDuplicateDiagrams(lstDiagramOverlap, lstDiagram)

            lstDiagramOverlap.AddRange(lstDiagram)
            lstDiagram = lstDiagramOverlap
        End If

        If blnError Then
            Me.lblPlotError.Text = strErrorText
            Me.btnPlotErrorRefresh.Image = imgError
            Me.btnPlotErrorRefresh.Text = strErrorButton
            Me.btnPlotErrorRefresh.Visible = (strErrorButton <> "")

            Me.splitPlot.Panel1Collapsed = False
            Me.splitPlot.Panel2Collapsed = True
        Else
            ' The AG/GSO viewer is used only when there is no beam diagram at all. Any beam
            ' diagram, including a pinned one, selects the beam viewer, and the AG/GSO diagrams
            ' are then not shown.
            If (lstDiagram.Count = 0) AndAlso (lstDiagramAGGSO.Count > 0) Then
                Me.aggsoViewer.Data.Clear()
                Me.aggsoViewer.Data.AddRange(lstDiagramAGGSO)

                ' With exactly one diagram its name becomes the title; with two or more a generic
                ' title is used.
                If lstDiagramAGGSO.Count = 1 Then
                    Me.aggsoViewer.SetTitle(lstDiagramAGGSO(0).Name)
                Else
                    Me.aggsoViewer.SetTitle("AG/GSO Plot")
                End If

                Me.aggsoViewer.RefreshPlot()

                Me.aggsoViewer.Dock = DockStyle.Fill
                Me.aggsoViewer.Visible = True
                Me.beamViewer.Visible = False
            Else
                ' The orbital position becomes the view's X with Y = 0. Example: OrbPos = 30.5
                ' gives PointF(30.5, 0). With no position found the view is centred at (0, 0).
                If OrbPos.HasValue Then
                    Me.beamViewer.MasterViewPosition = New PointF(OrbPos.Value, 0)
                Else
                    Me.beamViewer.MasterViewPosition = New PointF(0, 0)
                End If

                Me.beamViewer.Data.Clear()
                Me.beamViewer.Data.AddRange(lstDiagram)
                ' blnResetView is True only when the selection handler saw a node whose tag is
                ' exactly bNoticeData.
                Me.beamViewer.RefreshPlot(blnResetView)

                Me.beamViewer.Dock = DockStyle.Fill
                Me.aggsoViewer.Visible = False
                Me.beamViewer.Visible = True
            End If

            ' The plot panel is shown even when both lists are empty, which leaves the beam viewer
            ' showing nothing.
            Me.splitPlot.Panel2Collapsed = False
            Me.splitPlot.Panel1Collapsed = True
        End If
    End Sub
    ''' <summary>
    ''' Pre-order depth-first walk, so a parent's diagram is listed before its children's. OrbPos is
    ''' set by the first node without an error whose OrbitalPosition is non-null. With blnLongName
    ''' each diagram's Name is replaced by GlobalRoutines.NodeToName(node); the pinning action uses
    ''' this.
    ''' </summary>
    Private Sub RecBuildBeamDiagramList(node As TreeNode, ByRef lstDiagram As List(Of ctrlBeamViewer.Diagram), ByRef OrbPos As Single?, Optional blnLongName As Boolean = False)

        If (node.Tag IsNot Nothing) AndAlso (TypeOf node.Tag Is IBeamDataViewer) Then
            Dim obj As IBeamDataViewer = CType(node.Tag, IBeamDataViewer)

            ' Children of bBeamData nodes are created on demand; filling them here lets the walk
            ' reach them even if the node was never expanded.
            If TypeOf obj Is bBeamData Then
                CType(obj, bBeamData).PopulateChildrenNodes(node)
            End If

            With obj
                Dim strErrorText As String = Nothing
                Dim strErrorButton As String = Nothing
                Dim imgError As Image = Nothing
                If Not .IsError(strErrorText, strErrorButton, imgError) Then
                    Dim Diagram As ctrlBeamViewer.Diagram = obj.ToBeamDiagram(Me, node)
                    If Diagram IsNot Nothing Then
                        If blnLongName Then
                            Diagram.Name = GlobalRoutines.NodeToName(node)
                        End If
                        lstDiagram.Add(Diagram)
                    End If

                    If Not OrbPos.HasValue Then
                        OrbPos = obj.OrbitalPosition()
                    End If
                End If
            End With


            ' This test is outside the error check, so children of a node with an error are still
            ' visited. A node without an IBeamDataViewer tag ends the walk for its whole subtree.
            If obj.CheckChildrenForDiagrams() Then
                For Each nxtNode As TreeNode In node.Nodes
                    RecBuildBeamDiagramList(nxtNode, lstDiagram, OrbPos, blnLongName)
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same walk as the beam list, but it neither fills in children nor tracks an orbital position.
    ''' </summary>
    Private Sub RecBuildAGGSODiagramList(node As TreeNode, ByRef lstDiagram As List(Of ctrlAGGSOViewer.Diagram))

        If (node.Tag IsNot Nothing) AndAlso (TypeOf node.Tag Is IBeamDataViewer) Then
            Dim obj As IBeamDataViewer = CType(node.Tag, IBeamDataViewer)

            With obj
                Dim strErrorText As String = Nothing
                Dim strErrorButton As String = Nothing
                Dim imgError As Image = Nothing
                If Not .IsError(strErrorText, strErrorButton, imgError) Then
                    Dim Diagram As ctrlAGGSOViewer.Diagram = obj.ToAGGSODiagram(Me, node)
                    If Diagram IsNot Nothing Then
                        lstDiagram.Add(Diagram)
                    End If
                End If
            End With


            If obj.CheckChildrenForDiagrams() Then
                For Each nxtNode As TreeNode In node.Nodes
                    RecBuildAGGSODiagramList(nxtNode, lstDiagram)
                Next
            End If
        End If
    End Sub


    ''' <summary>
    ''' Uses the overlap list's selected node, defaulting to the first root. A node with children
    ''' contributes each child's Diagram tag; a childless node contributes its own tag, so selecting
    ''' one pinned diagram shows only that diagram. An empty root yields an empty list. Only
    ''' diagrams whose Data implements IBeamDataViewer are included, and orbPos comes from the first
    ''' one that reports a position.
    ''' </summary>
    Private Function BuildOverlappingDiagramList(ByRef orbPos As Single?) As List(Of ctrlBeamViewer.Diagram)
        Dim lstDiagram As New List(Of ctrlBeamViewer.Diagram)

        If Me.treeList.Nodes.Count > 0 Then
            If Me.treeList.SelectedNode Is Nothing Then
                ' Setting SelectedNode can raise treeList.AfterSelect, which runs DisplayData
                ' again before this call returns. The nested call finds a selection in place and
                ' does not reach this branch.
                Me.treeList.SelectedNode = treeList.Nodes(0)
            End If

            Dim fNode As TreeNode = Me.treeList.SelectedNode
            If fNode.Nodes.Count > 0 Then
                For Each diagNode As TreeNode In fNode.Nodes
                    If (diagNode.Tag IsNot Nothing) AndAlso (TypeOf diagNode.Tag Is ctrlBeamViewer.Diagram) Then
                        Dim Diagram As ctrlBeamViewer.Diagram = CType(diagNode.Tag, ctrlBeamViewer.Diagram)

                        If TypeOf Diagram.Data Is IBeamDataViewer Then
                            Dim obj As IBeamDataViewer = CType(Diagram.Data, IBeamDataViewer)

                            If Not orbPos.HasValue Then
                                orbPos = obj.OrbitalPosition
                            End If
                            lstDiagram.Add(Diagram)
                        End If
                    End If
                Next
            Else
                If (fNode.Tag IsNot Nothing) AndAlso (TypeOf fNode.Tag Is ctrlBeamViewer.Diagram) Then
                    Dim Diagram As ctrlBeamViewer.Diagram = CType(fNode.Tag, ctrlBeamViewer.Diagram)
                    If TypeOf Diagram.Data Is IBeamDataViewer Then
                        Dim obj As IBeamDataViewer = CType(Diagram.Data, IBeamDataViewer)

                        If Not orbPos.HasValue Then
                            orbPos = obj.OrbitalPosition
                        End If
                        lstDiagram.Add(Diagram)
                    End If

                End If
            End If
        End If

        Return lstDiagram
    End Function

    ''' <summary>
    ''' Removes from newList, in place, every diagram that Contains finds in masterList, so equality
    ''' follows Diagram.Equals. Each match removes only the first equal element.
    ''' </summary>
    Private Sub RemoveDuplicateDiagrams(masterList As List(Of ctrlBeamViewer.Diagram), ByRef newList As List(Of ctrlBeamViewer.Diagram))
        For Each objDiagram As ctrlBeamViewer.Diagram In masterList
            If newList.Contains(objDiagram) Then
                newList.Remove(objDiagram)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Toolbar currently hosted in flowLayoutTop and registered in components.
    ''' </summary>
    Private curToolBar As ToolStrip = Nothing

    ''' <summary>
    ''' Swaps the hosted toolbar for the one the node's object returns. When the object returns the
    ''' same instance again, it is neither re-added nor removed. A node that is Nothing or untagged
    ''' only removes the old toolbar.
    ''' </summary>
    Private Sub DisplayToolBar(node As TreeNode)
        Dim oldToolbar As ToolStrip = curToolBar

        If node Is Nothing Then
            If oldToolbar IsNot Nothing Then
                DisposeToolBar(oldToolbar)
            End If
        Else
            If (node.Tag IsNot Nothing) AndAlso (TypeOf node.Tag Is IBeamDataViewer) Then
                Dim obj As IBeamDataViewer = CType(node.Tag, IBeamDataViewer)
                curToolBar = obj.ToToolBar()

                If Not Me.flowLayoutTop.Controls.Contains(curToolBar) Then
                    ' Registering the toolbar in components ties it to the control's container,
                    ' which disposes it along with the control.
                    Me.components.Add(curToolBar)
                    Me.flowLayoutTop.Controls.Add(curToolBar)
                End If

                If oldToolbar IsNot Nothing Then
                    If oldToolbar IsNot curToolBar Then
                        DisposeToolBar(oldToolbar)
                    End If
                End If
            Else
                If oldToolbar IsNot Nothing Then
                    DisposeToolBar(oldToolbar)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Detaches the toolbar from the layout and from the container without calling Dispose on it.
    ''' </summary>
    Private Sub DisposeToolBar(objToolbar As ToolStrip)
        Me.flowLayoutTop.Controls.Remove(objToolbar)
        Me.components.Remove(objToolbar)
    End Sub

    ''' <summary>
    ''' pt is in screen coordinates. The menu is only shown when the node's object supplies one.
    ''' </summary>
    Private Sub DisplayContextMenu(node As TreeNode, pt As Point)
        If (node IsNot Nothing) AndAlso (node.Tag IsNot Nothing) AndAlso (TypeOf node.Tag Is IBeamDataViewer) Then
            Dim obj As IBeamDataViewer = CType(node.Tag, IBeamDataViewer)
            Dim cMenu As ContextMenuStrip = obj.ToContextMenu()
            If cMenu IsNot Nothing Then
                cMenu.Show(pt)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Matches by reference on Tag. A matched node's own children are not searched, but siblings
    ''' still are, so with several matches the last one visited ends up selected.
    ''' </summary>
    Private Sub RecSelectItemFromTag(node As TreeNode, obj As Object)
        If (node IsNot Nothing) AndAlso (node.Tag IsNot Nothing) AndAlso (node.Tag Is obj) Then
            node.TreeView.SelectedNode = node
            node.EnsureVisible()
        ElseIf (node IsNot Nothing) AndAlso (node.Nodes.Count > 0) Then
            For Each nxtNode As TreeNode In node.Nodes
                RecSelectItemFromTag(nxtNode, obj)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Opens the chosen database and builds a data set root node. Under it, one notice node is
    ''' added per network entry, with a child node per beam direction. Any failure, including a
    ''' missing orbital position, shows an error and returns Nothing, discarding the partial tree.
    ''' The Finally block closes ITU_GIMS on every path, including the successful return.
    ''' </summary>
    Private Function ImportFromGIMS(strPath As String) As TreeNode
        Dim db As New GIMSDB(strPath)
        Try
            db.Open(ITU_GIMS)

            Dim objDataSet As New bDataSetData("Imported From '" & db.ToString & "'", strPath)
            Dim RootNode As TreeNode = objDataSet.ToNode(Me)

            Dim lstNotices As New List(Of bNoticeData)
            Dim NtwkList As List(Of String) = ITU_GIMS.RetrieveNetworkNames()
            ' Databases with 100 or more networks are refused with a message, and the method
            ' returns Nothing.
            If NtwkList.Count < 100 Then
                For Each ntwk In NtwkList
                    Dim lstNetworks As List(Of String) = ITU_GIMS.RetrieveNetworkIDNtfRsnAdm(ntwk)
                    For Each item In lstNetworks
                        ' Every "<" is removed and the text is split on ">". Part 0 is parsed as
                        ' the integer id, part 1 is rsn and part 2 is adm. Example: "<1>a>b"
                        ' becomes "1>a>b", which gives 1, "a" and "b".
                        Dim lstItem As List(Of String) = item.Replace("<", "").Split(CChar(">")).ToList
                        Dim fsid As Integer = CInt(lstItem(0))
                        Dim adm As String = lstItem(2)
                        Dim rsn As String = lstItem(1)

                        Dim objNotice As New bNoticeData(fsid, adm, ntwk, rsn, 0)
                        Try
                            Dim lstBeam As New List(Of bBeamData)
                            Dim dirpoldef As List(Of String) = ITU_GIMS.RetrieveBeamDirectionPol(fsid)
                            Dim lstBeamDef As New HashSet(Of String)
                            For Each strItem In dirpoldef
                                ' Only the text before the first "/" is kept. The HashSet
                                ' collapses entries that differ only after it, so each beam and
                                ' direction appears once.
                                Dim pair As List(Of String) = strItem.Split("/"c).ToList
                                lstBeamDef.Add(pair(0))
                            Next
                            For Each ent As String In lstBeamDef
                                ' The part after "<" selects the direction: "E" gives downlink and
                                ' "R" gives uplink. Any other code is ignored. Example: "X<E"
                                ' gives beam X as downlink.
                                Dim lstDef As List(Of String) = ent.Split("<"c).ToList
                                Select Case lstDef(1)
                                    Case "E"
                                        lstBeam.Add(New bBeamData(lstDef(0), Direction.Downlink, 0, False))
                                    Case "R"
                                        lstBeam.Add(New bBeamData(lstDef(0), Direction.Uplink, 0, False))
                                End Select
                            Next

                            If lstBeam.Count > 0 Then
                                Try
                                    ' The position is looked up for the first beam only, using
                                    ' co-polar data. The gain contour is tried first, then the
                                    ' first service area, then GSO, and the result is applied to
                                    ' the notice and to every beam.
                                    Dim GimsData As Diagrams = ITU_GIMS.RetrieveDiagrams(fsid, lstBeam(0).Name, lstBeam(0).Direction, Polarisation.Co)
                                    Dim BeamPosition As Single? = Nothing

                                    If GimsData.GainContour Then
                                        BeamPosition = ITU_GIMS.RetrieveSatellitePosition(fsid, lstBeam(0).Name, lstBeam(0).Direction, Polarisation.Co, Nothing, DiagramType.CO_DIAG)
                                    ElseIf (GimsData.ServiceAreas IsNot Nothing) AndAlso (GimsData.ServiceAreas.Count > 0) Then
                                        BeamPosition = ITU_GIMS.RetrieveSatellitePosition(fsid, lstBeam(0).Name, lstBeam(0).Direction, Polarisation.Co, GimsData.ServiceAreas(0).Number, DiagramType.SA_DIAG)
                                    ElseIf GimsData.GSO Then
                                        BeamPosition = ITU_GIMS.RetrieveSatellitePosition(fsid, lstBeam(0).Name, lstBeam(0).Direction, Polarisation.Co, Nothing, DiagramType.GSO_DIAG)

                                    End If

                                    If BeamPosition.HasValue Then
                                        objNotice.OrbitalLocation = BeamPosition.Value

                                        Dim NoticeNode As TreeNode = objNotice.ToNode(Me)
                                        For Each objBeam In lstBeam
                                            objBeam.OrbitalLocation = BeamPosition.Value
                                            NoticeNode.Nodes.Add(objBeam.ToNode(Me))
                                        Next

                                        RootNode.Nodes.Add(NoticeNode)
                                    Else
                                        ' The exception passes through the inner rethrows to the
                                        ' outer handler, so a single unplaced notice aborts the
                                        ' whole import.
                                        Throw New Exception("Unable to determine orbital location for: " & objNotice.NetworkName)
                                    End If

                                Catch ex As Exception
                                    Throw
                                End Try
                            End If

                        Catch ex As Exception
                            Throw
                        End Try
                    Next
                Next

                RootNode.Expand()

                Return RootNode
            Else
                Main.MessageBox(Me.ParentForm, "ctrlBeamDataViewer.ImportFromGIMS.toomanyNetworks", "Too Many Networks", frmMessage.enumMessage.typError, "Too many networks in selected database. Please select a GIMS database with less than 100 networks included." & vbNewLine & vbNewLine & "If you are trying to add networks from the GIMS reference database then send them to the beam plotter from a database browser window.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
            End If
        Catch gimsEx As Exception
            Main.MessageBox(Me.ParentForm, "ctrlBeamDataViewer.ImportFromGIMS.Exception", "Error Importing GIMS Beam", frmMessage.enumMessage.typError, "The following error occurred trying to import the GIMS Beam: " & gimsEx.Message, frmMessage.enumButton.Button1, "OK", "", "", "", False)
        Finally
            ITU_GIMS.Close()
        End Try

        Return Nothing
    End Function

#Region "Treeview Events"
    ''' <summary>
    ''' Redrawing is skipped while Initialize is still running. Only tags whose exact type is
    ''' bNoticeData reset the view; derived types do not. The selection event is raised in every
    ''' case.
    ''' </summary>
    Private Sub treeData_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles treeData.AfterSelect
        If Not Me.blnInitializing Then
            If (e.Node IsNot Nothing) AndAlso (e.Node.Tag IsNot Nothing) Then
                If e.Node.Tag.GetType = GetType(bNoticeData) Then
                    Me.DisplayData(True)
                Else
                    Me.DisplayData()
                End If
            Else
                Me.DisplayData()
            End If
        End If

        Me.OnSelectedNodeChanged(New NodeEventArgs(e.Node))
    End Sub

    ''' <summary>
    ''' Fills in bBeamData children just before they are shown, the same way the beam walk does.
    ''' </summary>
    Private Sub treeData_BeforeExpand(sender As Object, e As TreeViewCancelEventArgs) Handles treeData.BeforeExpand
        If (e.Node.Tag IsNot Nothing) AndAlso (TypeOf e.Node.Tag Is bBeamData) Then
            CType(e.Node.Tag, bBeamData).PopulateChildrenNodes(e.Node)
        End If
    End Sub

    ''' <summary>
    ''' A label can be edited only when the node's object allows it; nodes with other tags never
    ''' can.
    ''' </summary>
    Private Sub treeData_BeforeLabelEdit(sender As Object, e As NodeLabelEditEventArgs) Handles treeData.BeforeLabelEdit
        If (e.Node IsNot Nothing) AndAlso (e.Node.Tag IsNot Nothing) AndAlso (TypeOf e.Node.Tag Is IBeamDataViewer) Then
            e.CancelEdit = Not CType(e.Node.Tag, IBeamDataViewer).AllowNodeLabelEdit
        Else
            e.CancelEdit = True
        End If
    End Sub

    ''' <summary>
    ''' A right-click selects the node under the cursor, or clears the selection over empty space,
    ''' which also redraws through AfterSelect. The menu is then opened for that node.
    ''' </summary>
    Private Sub treeData_MouseUp(sender As Object, e As MouseEventArgs) Handles treeData.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Me.treeData.SelectedNode = Me.treeData.HitTest(e.Location).Node

            If (Me.treeData.SelectedNode IsNot Nothing) AndAlso (Me.treeData.SelectedNode.Tag IsNot Nothing) AndAlso (TypeOf Me.treeData.SelectedNode.Tag Is IBeamDataViewer) Then
                Me.DisplayContextMenu(Me.treeData.SelectedNode, Me.treeData.PointToScreen(e.Location))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Choosing a different pinned group or diagram changes what is overlaid, so the button states
    ''' and the plot are both refreshed.
    ''' </summary>
    Private Sub treeList_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles treeList.AfterSelect
        UpdateOverlapToolbar()
        Me.DisplayData()
    End Sub

    Private Sub treeList_BeforeLabelEdit(sender As Object, e As NodeLabelEditEventArgs) Handles treeList.BeforeLabelEdit
        '# Don't allow edit of root nodes
        e.CancelEdit = (e.Node.Parent Is Nothing)
    End Sub

    ''' <summary>
    ''' e.Label is Nothing when the edit was cancelled, so the diagram's name changes only on a real
    ''' edit. The redraw shows the new name.
    ''' </summary>
    Private Sub treeList_AfterLabelEdit(sender As Object, e As NodeLabelEditEventArgs) Handles treeList.AfterLabelEdit
        If (e.Node.Tag IsNot Nothing) AndAlso (TypeOf e.Node.Tag Is ctrlBeamViewer.Diagram) AndAlso (e.Label IsNot Nothing) Then
            CType(e.Node.Tag, ctrlBeamViewer.Diagram).Name = e.Label

            Me.DisplayData()
        End If
    End Sub

    Private Sub treeList_PerformedDragDrop(sender As Object, e As ctrlTreeViewExtended.PerformedEventArgs) Handles treeList.PerformedDragDrop
        Me.DisplayData()
    End Sub

    ''' <summary>
    ''' Root nodes cannot be moved. A pinned diagram can be dropped into a root, or above or below
    ''' another diagram, but not onto empty space. Other node types leave the flags as
    ''' ctrlTreeViewExtended set them.
    ''' </summary>
    Private Sub treeList_ValidateDragDrop(sender As Object, e As ctrlTreeViewExtended.ValidateEventArgs) Handles treeList.ValidateDragDrop
        If e.nodeFrom.Parent Is Nothing Then
            e.blnAllowAboveBelow = False
            e.blnAllowInto = False
        ElseIf TypeOf e.nodeFrom.Tag Is ctrlBeamViewer.Diagram Then
            If e.nodeTo Is Nothing Then
                e.blnAllowInto = False
                e.blnAllowAboveBelow = False
            ElseIf e.nodeTo.Parent Is Nothing Then
                e.blnAllowInto = True
                e.blnAllowAboveBelow = False
            Else
                e.blnAllowInto = False
                e.blnAllowAboveBelow = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' The right-clicked node is selected first, so the overlap menu acts on it.
    ''' </summary>
    Private Sub treeList_MouseUp(sender As Object, e As MouseEventArgs) Handles treeList.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Me.treeList.SelectedNode = Me.treeList.HitTest(e.Location).Node

            If (Me.treeList.SelectedNode IsNot Nothing) Then
                Me.contextOverlapping.Show(Me.treeList.PointToScreen(e.Location))
            End If
        End If
    End Sub

    Private Sub btnPlotErrorRefresh_Click(sender As Object, e As EventArgs) Handles btnPlotErrorRefresh.Click
        If (Me.treeData.SelectedNode IsNot Nothing) AndAlso (Me.treeData.SelectedNode.Tag IsNot Nothing) AndAlso (TypeOf Me.treeData.SelectedNode.Tag Is IBeamDataViewer) Then
            CType(Me.treeData.SelectedNode.Tag, IBeamDataViewer).ErrorButton(Me, Me.treeData.SelectedNode)
        End If
    End Sub

    ''' <summary>
    ''' Any object change in the beam viewer asks the selected node's object for its toolbar again,
    ''' so the toolbar can reflect the viewer's state.
    ''' </summary>
    Private Sub beamViewer_ObjectModified(sender As Object, e As ctrlBeamPlot.pObjectEventArgs) Handles beamViewer.ObjectAdded, beamViewer.ObjectChanged, beamViewer.ObjectRemoved
        DisplayToolBar(Me.treeData.SelectedNode)
    End Sub

    ''' <summary>
    ''' Maps an object picked in the viewer back to its tree node by searching every root.
    ''' </summary>
    Private Sub beamViewer_SelectOwner(sender As Object, e As ctrlBeamViewer.ViewerEventArgs) Handles beamViewer.SelectOwner
        For Each node As TreeNode In Me.treeData.Nodes
            RecSelectItemFromTag(node, e.obj)
        Next
    End Sub

    ''' <summary>
    ''' Dispatches on the caption set by ShowLoading and ShowPlot. "Stop" cancels the running work,
    ''' and "Refresh" retries Initialize with the stored SaveData.
    ''' </summary>
    Private Sub btnCompatibilityRefresh_Click(sender As Object, e As EventArgs) Handles btnCompatibilityRefresh.Click
        Select Case Me.btnCompatibilityRefresh.Text
            Case "Stop"
                cs.Cancel()
            Case "Refresh"
                Me.Initialize(objInit)
        End Select

    End Sub
#End Region

#Region "Toolbar"
    ''' <summary>
    ''' When the toolbar is hidden, its items are left as they were. The separator is shown if
    ''' either of the first two buttons is. Import is enabled only when ITU_GIMS is loaded, and the
    ''' mode button mirrors the overlap panel.
    ''' </summary>
    Private Sub UpdateToolBar()
        Me.toolMain.Visible = Me.ShowToolBar

        If Me.ShowToolBar Then
            Me.toolAddDataSet.Visible = Me.AllowAddDataSet
            Me.toolImportGIMS.Visible = Me.AllowImportGIMSDB
            Me.toolImportGIMS.Enabled = (ITU_GIMS IsNot Nothing)
            Me.toolOverlappingMode.Visible = Me.AllowOverlapping
            Me.toolSep1.Visible = (Me.AllowAddDataSet OrElse Me.AllowImportGIMSDB)

            Me.toolOverlappingMode.Checked = Not Me.splitData.Panel2Collapsed
        End If
    End Sub

    ''' <summary>
    ''' Dispatches on the sender's Name, so only ToolStripButtons reach the cases.
    ''' </summary>
    Private Sub tool_Click(sender As Object, e As EventArgs) Handles toolAddDataSet.Click, toolImportGIMS.Click, toolOverlappingMode.Click
        If TypeOf sender Is ToolStripButton Then
            Dim strName As String = CType(sender, ToolStripButton).Name

            Select Case strName
                Case Me.toolAddDataSet.Name
                    ' The new empty data set is selected and put straight into label editing.
                    ' BeginEdit passes through BeforeLabelEdit, which asks the object whether
                    ' renaming is allowed.
                    Dim objDataSet As New bDataSetData
                    Dim NewNode As TreeNode = objDataSet.ToNode(Me)

                    Me.treeData.Nodes.Add(NewNode)
                    Me.treeData.SelectedNode = NewNode
                    NewNode.EnsureVisible()

                    NewNode.BeginEdit()
                Case Me.toolImportGIMS.Name
                    If ITU_GIMS IsNot Nothing Then
                        Dim selIFilePath As String = ""
                        Try
                            'open the db browser window
                            If ITU_GIMS.OpenDBByContainer(selIFilePath) Then
                                ITU_GIMS.Close()

                                Me.Cursor = Cursors.WaitCursor

                                Dim rootNode As TreeNode = ImportFromGIMS(selIFilePath)
                                If rootNode IsNot Nothing Then
                                    ' BeginUpdate and EndUpdate batch the tree redraw while the
                                    ' imported subtree is added and selected.
                                    Me.treeData.BeginUpdate()
                                    Me.treeData.Nodes.Add(rootNode)
                                    Me.treeData.SelectedNode = rootNode
                                    rootNode.EnsureVisible()
                                    Me.treeData.EndUpdate()
                                End If

                                Me.Cursor = Cursors.Arrow
                            End If
                        Catch ex As GIMSDatabaseException
                            ' ImportFromGIMS handles its own errors; this handler only sees a
                            ' GIMSDatabaseException raised by the database browser step.
                            Main.MessageBox(Nothing, "ctrlBeamDataViewer.tool_Click.toolImportGIMS.GIMSDatabaseException", "Error Importing GIMS Beam", frmMessage.enumMessage.typError, "The following error occurred trying to import the GIMS Beam: " & ex.Message, frmMessage.enumButton.Button1, "OK", "", "", "", False)
                        End Try
                    End If

                Case Me.toolOverlappingMode.Name
                    ' The overlap panel follows the button's new Checked state, and the plot is
                    ' redrawn with or without the pinned diagrams.
                    Me.splitData.Panel2Collapsed = Not Me.toolOverlappingMode.Checked
                    If Me.treeData.SelectedNode IsNot Nothing Then Me.treeData.SelectedNode.EnsureVisible()
                    Me.DisplayData()
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Everything is disabled first and then re-enabled according to the selection. A root enables
    ''' only Remove, and only when it has children. A pinned diagram enables Remove, Rename and
    ''' Colour, and gets a swatch of its colour. The menu items mirror the buttons.
    ''' </summary>
    Private Sub UpdateOverlapToolbar()
        Me.toolOverlapRemove.Enabled = False
        Me.toolOverlapColor.Enabled = False
        Me.toolOverlapRename.Enabled = False

        Me.mnuOverlapRemove.Enabled = False
        Me.mnuOverlapColor.Enabled = False
        Me.mnuOverlapRename.Enabled = False

        If Me.treeList.SelectedNode IsNot Nothing Then
            If Me.treeList.SelectedNode.Parent Is Nothing Then
                Me.toolOverlapRemove.Enabled = (Me.treeList.SelectedNode.Nodes.Count > 0)
                Me.mnuOverlapRemove.Enabled = Me.toolOverlapRemove.Enabled
            Else
                If TypeOf Me.treeList.SelectedNode.Tag Is ctrlBeamViewer.Diagram Then
                    Dim Diagram As ctrlBeamViewer.Diagram = CType(Me.treeList.SelectedNode.Tag, ctrlBeamViewer.Diagram)

                    Me.toolOverlapRemove.Enabled = True
                    Me.toolOverlapRename.Enabled = True

                    Me.mnuOverlapRemove.Enabled = True
                    Me.mnuOverlapRename.Enabled = True

                    Me.toolOverlapColor.Image = IconExtraction.Routines.CreateIconFromColour(Diagram.Color, SystemInformation.SmallIconSize)
                    Me.toolOverlapColor.Enabled = True
                    Me.mnuOverlapColor.Image = Me.toolOverlapColor.Image
                    Me.mnuOverlapColor.Enabled = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Add pins the selected main-tree node's diagrams under long names. Remove clears a root's
    ''' children or deletes one diagram. Colour and Rename edit the selected diagram. Every action
    ''' ends by refreshing the button states.
    ''' </summary>
    Private Sub toolOverlap_Click(sender As Object, e As EventArgs) Handles toolOverlapAdd.Click, toolOverlapRemove.Click, toolOverlapColor.Click, toolOverlapRename.Click
        If TypeOf sender Is ToolStripButton Then
            Dim toolName As String = CType(sender, ToolStripButton).Name
            Select Case toolName
                Case Me.toolOverlapAdd.Name
                    Dim selectedNode As TreeNode = Me.treeData.SelectedNode
                    Dim lstDiagram As New List(Of ctrlBeamViewer.Diagram)

                    If (selectedNode IsNot Nothing) AndAlso (selectedNode.Tag IsNot Nothing) AndAlso (TypeOf selectedNode.Tag Is IBeamDataViewer) Then
                        Dim obj As IBeamDataViewer = CType(selectedNode.Tag, IBeamDataViewer)

                        Dim strErrorText As String = Nothing
                        Dim strErrorButton As String = Nothing
                        Dim imgError As Image = Nothing

                        If Not obj.IsError(strErrorText, strErrorButton, imgError) Then
                            ' Nothing is passed for the ByRef orbital position because only the
                            ' diagrams are needed here.
                            Me.RecBuildBeamDiagramList(selectedNode, lstDiagram, Nothing, True)
                        End If
                    End If

                    If lstDiagram.Count > 0 Then
                        Dim orbPos As Single? = Nothing
                        Dim lstCurrentDiagram As List(Of ctrlBeamViewer.Diagram) = BuildOverlappingDiagramList(orbPos)
                        ' Diagrams already shown by the overlap list's current selection are
                        ' dropped, so adding the same node twice does not duplicate them. New
                        ' diagrams always go under the first root, not under the selected one.
                        Me.RemoveDuplicateDiagrams(lstCurrentDiagram, lstDiagram)

                        If (lstDiagram.Count > 0) Then
                            If Me.treeList.Nodes.Count > 0 Then
                                Dim rootNode As TreeNode = Me.treeList.Nodes(0)

                                For Each Diagram As ctrlBeamViewer.Diagram In lstDiagram
                                    rootNode.Nodes.Add(Diagram.ToNode())
                                Next

                                rootNode.Expand()

                                Me.DisplayData()
                            End If
                        End If
                    End If


                Case Me.toolOverlapRemove.Name
                    ' A root is emptied but kept, since the list must always have a root; any
                    ' other node is removed.
                    If Me.treeList.SelectedNode.Parent Is Nothing Then
                        Me.treeList.SelectedNode.Nodes.Clear()
                        Me.DisplayData()
                    Else
                        Me.treeList.SelectedNode.Remove()
                        Me.DisplayData()
                    End If
                Case Me.toolOverlapColor.Name
                    If (Me.treeList.SelectedNode IsNot Nothing) AndAlso (Me.treeList.SelectedNode.Tag IsNot Nothing) AndAlso (TypeOf Me.treeList.SelectedNode.Tag Is ctrlBeamViewer.Diagram) Then
                        Dim Diagram As ctrlBeamViewer.Diagram = CType(Me.treeList.SelectedNode.Tag, ctrlBeamViewer.Diagram)
                        Dim fd As New ColorDialog
                        fd.Color = Diagram.Color
                        ' The colour changes only when the dialog is confirmed, and DisplayData
                        ' redraws with it.
                        If fd.ShowDialog = DialogResult.OK Then
                            Diagram.Color = fd.Color
                            Me.DisplayData()
                        End If
                    End If
                Case Me.toolOverlapRename.Name
                    Me.treeList.SelectedNode.EnsureVisible()
                    Me.treeList.SelectedNode.BeginEdit()
            End Select

            UpdateOverlapToolbar()
        End If
    End Sub

    ''' <summary>
    ''' Sends each menu item to the matching toolbar case by passing that toolbar button as sender,
    ''' which passes the ToolStripButton check.
    ''' </summary>
    Private Sub contextOverlap_Click(sender As Object, e As EventArgs) Handles mnuOverlapColor.Click, mnuOverlapRemove.Click, mnuOverlapRename.Click
        Select Case CType(sender, ToolStripMenuItem).Name
            Case Me.mnuOverlapColor.Name : toolOverlap_Click(Me.toolOverlapColor, Nothing)
            Case Me.mnuOverlapRemove.Name : toolOverlap_Click(Me.toolOverlapRemove, Nothing)
            Case Me.mnuOverlapRename.Name : toolOverlap_Click(Me.toolOverlapRename, Nothing)
        End Select

    End Sub
#End Region

#Region "Save/Load/Clear"

    ''' <summary>
    ''' Set by Initialize only once IDWM is available; until then it stays Nothing. The "Refresh"
    ''' caption re-runs Initialize with it.
    ''' </summary>
    Private objInit As SaveData
#End Region
End Class
