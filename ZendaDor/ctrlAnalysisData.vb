' Shows a list of notices as an editable TreeView: each notice node holds beam nodes, each beam
' holds group nodes, and each group holds a Frequencies node plus optional emission and associated
' earth station nodes. Depending on typData, a notice can also hold strap, NGMA, plan strap and
' AP30B aggregate list nodes. Each node's Tag carries the wrapper or list being edited. Selecting
' a node shows the matching docked editor and toolbar, and editor changes flow back into the
' selected node's Tag. Every change made through the control first pushes a TreeViewData snapshot
' onto objUndo. Initialize must run before the control is used, because it registers the image
' keys and adds the editors that the rest of the code depends on.
Option Explicit On

Imports ZendaDor.Coordination.Data
Public Class ctrlAnalysisData
    Inherits UserControl

#Region "inner class ChangedEventArgs"
    ''' <summary>
    ''' Event payload raised by the editors. Data is the edited object, which ctrl_PropertyChanged
    ''' stores as the selected node's new Tag, and strMessage is the undo label; an empty message
    ''' means the change is applied without an undo snapshot.
    ''' </summary>
    <System.Serializable()> _
Public Class ChangedEventArgs
    Inherits EventArgs

    Private _strMessage As String
    Private _Data As Object

    Public Property strMessage() As String
        Get
            Return _strMessage
        End Get
        Set(ByVal value As String)
            _strMessage = value
        End Set
    End Property

    Public Property Data() As Object
        Get
            Return _Data
        End Get
        Set(ByVal value As Object)
            _Data = value
        End Set
    End Property

    ''' <summary>
    ''' Data comes first and the message second, and both are assigned through the public
    ''' properties.
    ''' </summary>
    Public Sub New(ByVal _data As Object, ByVal _strMessage As String)
        Data = _data
        strMessage = _strMessage
    End Sub
End Class
#End Region
    ''' <summary>
    ''' The six editors share splitMain.Panel2 and are docked to fill it, so DisplayEditor keeps at
    ''' most one of them visible. WithEvents lets the PropertyValueChanged and request handlers
    ''' below bind to them.
    ''' </summary>
    Private WithEvents ctrlEditor As New ctrlAnalysisDataEditor
    Private WithEvents ctrlFrequency As New ctrlAnalysisFrequencyDataEditor
    Private WithEvents ctrlStrap As New ctrlAnalysisStrapDataEditor
    Private WithEvents ctrlPlanStrap As New ctrlAnalysisPlanStrapDataEditor
    Private WithEvents ctrlNGMA As New ctrlAnalysisNGMADataEditor
    Private WithEvents ctrlAP30BRefSit As New ctrlAnalysisAP30BRefSitAggDataEditor

    ''' <summary>
    ''' Holds whole-tree TreeViewData snapshots. Each mutating action in this control adds one
    ''' before changing the tree, so an undo restores the state from before that action.
    ''' </summary>
    Public objUndo As New Undo_Redo
    ''' <summary>
    ''' Decides which optional child nodes the converters build, which fields HideFieldsByType
    ''' hides, and which group toolbar buttons are enabled. It is set in Initialize; the shared
    ''' TreeData function takes its own value instead.
    ''' </summary>
    Public typData As gDataType

    ''' <summary>
    ''' Rebuilds the cNoticeData list from the tree on every read by converting each root node. Root
    ''' nodes whose Tag is not a gNoticeData convert to Nothing and are left out. The strap, NGMA,
    ''' plan strap and AP30B lists are taken straight from the node Tags, so the returned notices
    ''' hold the same list instances the editors change.
    ''' </summary>
    Public ReadOnly Property Data() As List(Of cNoticeData)
        Get
            Data = New List(Of cNoticeData)
            For Each node As TreeNode In tree.Nodes
                Dim objTmp As cNoticeData = ConvertNoticeNodeToCNotice(node)
                If Not objTmp Is Nothing Then Data.Add(objTmp)
            Next
        End Get
    End Property

    ''' <summary>
    ''' Captures the current tree in the same TreeViewData form that the undo snapshots use.
    ''' </summary>
    Public ReadOnly Property SaveData() As TreeViewData
        Get
            Return New TreeViewData(tree)
        End Get
    End Property

    ''' <summary>
    ''' Converts a notice list into TreeViewData without a control instance. It builds the nodes in
    ''' a temporary TreeView through ConvertCNoticeToNode, so the result has the same structure
    ''' Initialize expects for its treeData argument.
    ''' </summary>
    Public Shared Function TreeData(ByVal lst As List(Of cNoticeData), ByVal typData As gDataType) As TreeViewData
        Dim objTmp As New TreeView
        For Each objNotice As cNoticeData In lst
            Dim node As TreeNode = ConvertCNoticeToNode(objNotice, typData)
            objTmp.Nodes.Add(node)
        Next
        TreeData = New TreeViewData(objTmp)
    End Function

    ''' <summary>
    ''' These image keys must be registered before any node is shown, because the node factories
    ''' below refer to them by key, such as "BEAM_UPDOWN" and "FREQ_TRANSPONDERS".
    ''' </summary>
    Public Sub Initialize(ByVal treeData As TreeViewData, ByVal _typData As gDataType)
        il.Images.Add("OFOLDER", My.Resources.folder_open2)
        il.Images.Add("CFOLDER", My.Resources.folder_closed2)
        il.Images.Add("SAT", My.Resources.sat)
        il.Images.Add("ES", My.Resources.es_antenna)
        il.Images.Add("BEAMUP", My.Resources.beam_up)
        il.Images.Add("BEAMDOWN", My.Resources.beam_down)
        il.Images.Add("GROUP", My.Resources.group)
        il.Images.Add("ES_ANTENNA", My.Resources.es_antenna)
        il.Images.Add("EMISSION", My.Resources.emission)
        il.Images.Add("FREQ_TRANSPONDERS", My.Resources.freq_transponders)
        il.Images.Add("BEAM_UPDOWN", My.Resources.beam_updown)
        tree.ImageList = il

        ' All editors start hidden; DisplayEditor reveals one only when a node with a recognised
        ' Tag is selected.
        ctrlEditor.Dock = DockStyle.Fill
        ctrlEditor.Visible = False
        ctrlFrequency.Dock = DockStyle.Fill
        ctrlFrequency.Visible = False
        ctrlStrap.Dock = DockStyle.Fill
        ctrlStrap.Visible = False
        ctrlPlanStrap.Dock = DockStyle.Fill
        ctrlPlanStrap.Visible = False
        ctrlNGMA.Dock = DockStyle.Fill
        ctrlNGMA.Visible = False
        ctrlAP30BRefSit.Dock = DockStyle.Fill
        ctrlAP30BRefSit.Visible = False
        splitMain.Panel2.Controls.Add(ctrlEditor)
        splitMain.Panel2.Controls.Add(ctrlFrequency)
        splitMain.Panel2.Controls.Add(ctrlStrap)
        splitMain.Panel2.Controls.Add(ctrlPlanStrap)
        splitMain.Panel2.Controls.Add(ctrlNGMA)
        splitMain.Panel2.Controls.Add(ctrlAP30BRefSit)

        ' typData is stored before the tree is populated so that selections and additions after
        ' loading use the right data type. A Nothing treeData leaves the tree empty.
        Me.typData = _typData

        If Not treeData Is Nothing Then treeData.PopulateTree(Me.tree)

    End Sub

    ''' <summary>
    ''' Builds the node with the current typData, appends it at root level and selects it, which
    ''' raises AfterSelect and so shows its editor and toolbar. No undo snapshot is taken here,
    ''' unlike the toolbar's Add Notice action.
    ''' </summary>
    Public Sub AddData(ByVal obj As cNoticeData)
        Dim node As TreeNode
        node = ConvertCNoticeToNode(obj, typData)
        tree.BeginUpdate()
        tree.Nodes.Add(node)
        tree.SelectedNode = node
        node.EnsureVisible()
        tree.EndUpdate()
    End Sub

    ''' <summary>
    ''' Searches every root subtree. Matching compares references through IsMatching, so only the
    ''' exact data object wrapped by a node is found. If several nodes match, each is selected in
    ''' turn and the last one in traversal order stays selected.
    ''' </summary>
    Public Sub SelectItemFromTag(ByVal tag As Object)
        For Each node As TreeNode In tree.Nodes
            RecSelectItemFromTag(node, tag)
        Next
    End Sub

    ''' <summary>
    ''' Builds the notice node with its children in a fixed order: the strap, NGMA, plan strap and
    ''' AP30B aggregate list nodes, each only when typData makes it visible, then one node per beam.
    ''' ConvertNoticeNodeToCNotice reads the children back by Tag type, not by position.
    ''' </summary>
    Private Shared Function ConvertCNoticeToNode(ByVal objN As cNoticeData, ByVal typData As gDataType) As TreeNode
        Dim g As New gNoticeData(objN)
        ConvertCNoticeToNode = g.ToNode
        If gNoticeData.IsVisibleStrap(typData) Then
            ' The list node's Tag is the notice's own list object, so the strap editor edits that
            ' list in place.
            Dim nodeSTRAP As TreeNode = StrapNode(objN.Straps)
            ConvertCNoticeToNode.Nodes.Add(nodeSTRAP)
        End If
        If gNoticeData.IsVisibleNGMA(typData) Then
            Dim nodeNGMA As TreeNode = NGMANode(objN.NGMAs)
            ConvertCNoticeToNode.Nodes.Add(nodeNGMA)
        End If
        If gNoticeData.IsVisiblePlanStrap(typData) Then
            Dim nodePlanStrap As TreeNode = PlanStrapNode(objN.PlanStraps)
            ConvertCNoticeToNode.Nodes.Add(nodePlanStrap)
        End If
        If gNoticeData.IsVisibleAP30BAggregateRefSituation(typData) Then
            Dim nodePlanStrap As TreeNode = AP30BAggRefSitNode(objN.AP30BRefSitAggs)
            ConvertCNoticeToNode.Nodes.Add(nodePlanStrap)
        End If
        ' A Nothing or empty beam list just produces a notice node without beam children.
        If Not objN.Beams Is Nothing AndAlso objN.Beams.Count > 0 Then
            For Each objB As cBeamData In objN.Beams
                Dim node As TreeNode = ConvertCBeamToNode(objB, typData)
                ConvertCNoticeToNode.Nodes.Add(node)
            Next
        End If
    End Function

    ''' <summary>
    ''' Adds one child per group, in list order. A beam with no groups, or a Nothing group list,
    ''' gets no children.
    ''' </summary>
    Private Shared Function ConvertCBeamToNode(ByVal objB As cBeamData, ByVal typdata As gDataType) As TreeNode
        Dim g As New gBeamData(objB)
        ConvertCBeamToNode = g.ToNode
        If Not objB.Groups Is Nothing AndAlso objB.Groups.Count > 0 Then
            For Each objG As cGroupData In objB.Groups
                ConvertCBeamToNode.Nodes.Add(ConvertCGroupToNode(objG, typdata))
            Next
        End If
    End Function

    ''' <summary>
    ''' The Frequencies node is always added first, at index 0, even when objG.Freq is Nothing. The
    ''' emission insertion logic in tool_Click relies on this position. Emissions then follow, and
    ''' associated earth stations come last.
    ''' </summary>
    Private Shared Function ConvertCGroupToNode(ByVal objG As cGroupData, ByVal typData As gDataType) As TreeNode
        Dim g As New gGroupData(objG)
        ConvertCGroupToNode = g.ToNode
        ConvertCGroupToNode.Nodes.Add(FrequencyNode(objG.Freq))
        ' Emission and earth station children are built only when typData makes them visible, so a
        ' group node can hold just its Frequencies child.
        If gEmissionData.IsVisible(typData) Then
            If Not objG.Emissions Is Nothing AndAlso objG.Emissions.Count > 0 Then
                For Each objE As cEmissionData In objG.Emissions
                    ConvertCGroupToNode.Nodes.Add(ConvertCEmissionToNode(objE, typData))
                Next
            End If
        End If
        If gAssociatedEarthStationData.IsVisible(typData) Then
            If Not objG.AssociatedEarthStations Is Nothing AndAlso objG.AssociatedEarthStations.Count > 0 Then
                For Each objES As cAssociatedEarthStationData In objG.AssociatedEarthStations
                    ConvertCGroupToNode.Nodes.Add(ConvertCESToNode(objES, typData))
                Next
            End If
        End If
    End Function

    ''' <summary>
    ''' Thin wrapper around gEmissionData.ToNode; typData is accepted for a uniform signature but
    ''' does not affect the result.
    ''' </summary>
    Private Shared Function ConvertCEmissionToNode(ByVal objE As cEmissionData, ByVal typData As gDataType) As TreeNode
        Dim g As New gEmissionData(objE)
        ConvertCEmissionToNode = g.ToNode
    End Function

    ''' <summary>
    ''' Same pattern for associated earth stations: wrap, then build the node.
    ''' </summary>
    Private Shared Function ConvertCESToNode(ByVal objES As cAssociatedEarthStationData, ByVal typData As gDataType) As TreeNode
        Dim g As New gAssociatedEarthStationData(objES)
        Return g.ToNode
    End Function

    ''' <summary>
    ''' Reverses ConvertCNoticeToNode. A gNoticeData Tag gives the base notice, and each child is
    ''' then dispatched by its exact Tag type. A subclass of a listed type would not match, and
    ''' unknown child types are skipped. If two children carry the same list type, the later one
    ''' wins, because each match overwrites the property.
    ''' </summary>
    Private Shared Function ConvertNoticeNodeToCNotice(ByVal node As TreeNode) As cNoticeData
        Dim objN As cNoticeData
        If TypeOf node.Tag Is gNoticeData Then
            objN = CType(node.Tag, gNoticeData).ToNoticeData
            Dim typ As Type
            For Each childNode As TreeNode In node.Nodes
                ' GetType on the child Tag requires a non-Nothing Tag on every child of a notice
                ' node.
                typ = childNode.Tag.GetType
                If typ Is GetType(List(Of cStrapData)) Then
                    objN.Straps = CType(childNode.Tag, List(Of cStrapData))
                ElseIf typ Is GetType(List(Of cNGMAData)) Then
                    objN.NGMAs = CType(childNode.Tag, List(Of cNGMAData))
                ElseIf typ Is GetType(List(Of cPlanStrapData)) Then
                    objN.PlanStraps = CType(childNode.Tag, List(Of cPlanStrapData))
                ElseIf typ Is GetType(List(Of cAP30BRefSitAggData)) Then
                    objN.AP30BRefSitAggs = CType(childNode.Tag, List(Of cAP30BRefSitAggData))
                ElseIf typ Is GetType(gBeamData) Then
                    ' The beam is attached to the notice first and then filled with groups, so
                    ' objN receives the same objB that the loop below keeps adding to.
                    Dim objB As cBeamData = CType(childNode.Tag, gBeamData).ToBeamData
                    objN.AddBeam(objB)
                    For Each beamNode As TreeNode In childNode.Nodes
                        ' Only gGroupData children of a beam are converted; any other child of a
                        ' beam node is ignored.
                        If TypeOf beamNode.Tag Is gGroupData Then
                            Dim objG As cGroupData = CType(beamNode.Tag, gGroupData).ToGroupData
                            objB.AddGroup(objG)
                            For Each groupNode As TreeNode In beamNode.Nodes
                                Dim typ2 As Type = groupNode.Tag.GetType
                                ' Within a group, the Frequencies Tag becomes objG.Freq, and each
                                ' emission and earth station wrapper is converted and appended in
                                ' tree order. With several Frequencies nodes, the last one would
                                ' be kept.
                                If typ2 Is GetType(Frequencies) Then
                                    objG.Freq = CType(groupNode.Tag, Frequencies)
                                ElseIf typ2 Is GetType(gEmissionData) Then
                                    Dim objE As cEmissionData = CType(groupNode.Tag, gEmissionData).ToEmissionData
                                    objG.AddEmission(objE)
                                ElseIf typ2 Is GetType(gAssociatedEarthStationData) Then
                                    Dim objES As cAssociatedEarthStationData = CType(groupNode.Tag, gAssociatedEarthStationData).ToAssociatedEarthStationData
                                    objG.AddAssociatedEarthStation(objES)
                                End If
                            Next
                        End If
                    Next
                End If
            Next
            ConvertNoticeNodeToCNotice = objN
        Else
            ConvertNoticeNodeToCNotice = Nothing
        End If
    End Function

    ''' <summary>
    ''' The node's Tag is the list itself rather than a wrapper; DisplayEditor and
    ''' ConvertNoticeNodeToCNotice identify it by the exact generic list type.
    ''' </summary>
    Private Shared Function NGMANode(ByVal lst As List(Of cNGMAData)) As TreeNode
        Dim node As New TreeNode("NGMA Data")
        node.Tag = lst
        node.ImageKey = "BEAM_UPDOWN"
        node.SelectedImageKey = "BEAM_UPDOWN"
        Return node
    End Function

    ''' <summary>
    ''' The Tag is the group's Frequencies object, so ctrlFrequency works on that same instance
    ''' until an edit replaces the Tag.
    ''' </summary>
    Private Shared Function FrequencyNode(ByVal freq As Frequencies) As TreeNode
        Dim node As New TreeNode("Frequencies")
        node.Tag = freq
        node.ImageKey = "FREQ_TRANSPONDERS"
        node.SelectedImageKey = "FREQ_TRANSPONDERS"
        Return node
    End Function

    ''' <summary>
    ''' Strapping list node; its Tag type, List(Of cStrapData), is what routes it to ctrlStrap.
    ''' </summary>
    Private Shared Function StrapNode(ByVal lst As List(Of cStrapData)) As TreeNode
        Dim node As New TreeNode("Strapping Data")
        node.Tag = lst
        node.ImageKey = "BEAM_UPDOWN"
        node.SelectedImageKey = "BEAM_UPDOWN"
        Return node
    End Function

    ''' <summary>
    ''' Plan strapping list node, identified by List(Of cPlanStrapData) and edited in ctrlPlanStrap.
    ''' </summary>
    Private Shared Function PlanStrapNode(ByVal lst As List(Of cPlanStrapData)) As TreeNode
        Dim node As New TreeNode("Plan Strapping Data")
        node.Tag = lst
        node.ImageKey = "BEAM_UPDOWN"
        node.SelectedImageKey = "BEAM_UPDOWN"
        Return node
    End Function

    ''' <summary>
    ''' AP30B aggregate list node, identified by List(Of cAP30BRefSitAggData) and edited in
    ''' ctrlAP30BRefSit.
    ''' </summary>
    Private Shared Function AP30BAggRefSitNode(ByVal lst As List(Of cAP30BRefSitAggData)) As TreeNode
        Dim node As New TreeNode("Aggregate Reference Situation Data")
        node.Tag = lst
        node.ImageKey = "BEAM_UPDOWN"
        node.SelectedImageKey = "BEAM_UPDOWN"
        Return node
    End Function

    ''' <summary>
    ''' Chooses the editor from the exact Tag type. The five wrapper types share ctrlEditor, while
    ''' Frequencies and each list type have their own editor. In every branch the chosen editor is
    ''' initialised first and then shown while the other five are hidden, so at most one editor is
    ''' visible. Any other Tag type, a Nothing Tag or a Nothing node hides all six.
    ''' </summary>
    Private Sub DisplayEditor(ByVal node As TreeNode)
        If Not node Is Nothing AndAlso Not node.Tag Is Nothing Then
            Dim typ As Type = node.Tag.GetType
            If typ Is GetType(gNoticeData) Then
                With CType(node.Tag, gNoticeData)
                    ' HideFieldsByType runs before Initialize, so the editor receives the wrapper
                    ' already adjusted for the current typData.
                    .HideFieldsByType(Me.typData)
                    ctrlEditor.Initialize("Edit Notice Data", CType(node.Tag, gNoticeData))
                    ctrlFrequency.Visible = False
                    ctrlStrap.Visible = False
                    ctrlNGMA.Visible = False
                    ctrlPlanStrap.Visible = False
                    ctrlAP30BRefSit.Visible = False
                    ctrlEditor.Visible = True
                End With
            ElseIf typ Is GetType(gBeamData) Then
                With CType(node.Tag, gBeamData)
                    .HideFieldsByType(Me.typData)
                    ctrlEditor.Initialize("Edit Beam Data", CType(node.Tag, gBeamData))
                    ctrlFrequency.Visible = False
                    ctrlStrap.Visible = False
                    ctrlNGMA.Visible = False
                    ctrlPlanStrap.Visible = False
                    ctrlAP30BRefSit.Visible = False
                    ctrlEditor.Visible = True
                End With
            ElseIf typ Is GetType(gGroupData) Then
                With CType(node.Tag, gGroupData)
                    .HideFieldsByType(Me.typData)
                    ctrlEditor.Initialize("Edit Group Data", CType(node.Tag, gGroupData))
                    ctrlFrequency.Visible = False
                    ctrlStrap.Visible = False
                    ctrlNGMA.Visible = False
                    ctrlPlanStrap.Visible = False
                    ctrlAP30BRefSit.Visible = False
                    ctrlEditor.Visible = True
                End With
            ElseIf typ Is GetType(gEmissionData) Then
                With CType(node.Tag, gEmissionData)
                    .HideFieldsByType(Me.typData)
                    ' The emission editor also receives the current checked state of the lock
                    ' button; toolEmissionLockPowerPSD_Click keeps it in step afterwards.
                    ctrlEditor.Initialize("Edit Emission Data", CType(node.Tag, gEmissionData), toolEmissionLockPowerPSD.Checked)
                    ctrlFrequency.Visible = False
                    ctrlStrap.Visible = False
                    ctrlNGMA.Visible = False
                    ctrlPlanStrap.Visible = False
                    ctrlAP30BRefSit.Visible = False
                    ctrlEditor.Visible = True
                End With
            ElseIf typ Is GetType(gAssociatedEarthStationData) Then
                With CType(node.Tag, gAssociatedEarthStationData)
                    .HideFieldsByType(Me.typData)
                    ctrlEditor.Initialize("Edit Associated Earth Station Data", CType(node.Tag, gAssociatedEarthStationData))
                    ctrlFrequency.Visible = False
                    ctrlStrap.Visible = False
                    ctrlNGMA.Visible = False
                    ctrlPlanStrap.Visible = False
                    ctrlAP30BRefSit.Visible = False
                    ctrlEditor.Visible = True
                End With
            ElseIf typ Is GetType(Frequencies) Then
                ' Frequency and list nodes skip HideFieldsByType, because their Tags are plain
                ' data objects rather than wrappers.
                ctrlFrequency.Initialize("Edit Frequency Data", CType(node.Tag, Frequencies))
                ctrlEditor.Visible = False
                ctrlStrap.Visible = False
                ctrlNGMA.Visible = False
                ctrlPlanStrap.Visible = False
                ctrlAP30BRefSit.Visible = False
                ctrlFrequency.Visible = True
            ElseIf typ Is GetType(List(Of cStrapData)) Then
                ctrlStrap.Initialize("Edit Strap Data", CType(node.Tag, List(Of cStrapData)))
                ctrlEditor.Visible = False
                ctrlFrequency.Visible = False
                ctrlNGMA.Visible = False
                ctrlPlanStrap.Visible = False
                ctrlAP30BRefSit.Visible = False
                ctrlStrap.Visible = True
            ElseIf typ Is GetType(List(Of cPlanStrapData)) Then
                ctrlPlanStrap.Initialize("Edit Plan Strap Data", CType(node.Tag, List(Of cPlanStrapData)))
                ctrlEditor.Visible = False
                ctrlFrequency.Visible = False
                ctrlNGMA.Visible = False
                ctrlStrap.Visible = False
                ctrlAP30BRefSit.Visible = False
                ctrlPlanStrap.Visible = True
            ElseIf typ Is GetType(List(Of cNGMAData)) Then
                ctrlNGMA.Initialize("Edit NGMA Data", CType(node.Tag, List(Of cNGMAData)))
                ctrlEditor.Visible = False
                ctrlFrequency.Visible = False
                ctrlStrap.Visible = False
                ctrlPlanStrap.Visible = False
                ctrlAP30BRefSit.Visible = False
                ctrlNGMA.Visible = True
            ElseIf typ Is GetType(List(Of cAP30BRefSitAggData)) Then
                ctrlAP30BRefSit.Initialize("Edit AP30B Aggregate Reference Situation Data", CType(node.Tag, List(Of cAP30BRefSitAggData)))
                ctrlEditor.Visible = False
                ctrlFrequency.Visible = False
                ctrlStrap.Visible = False
                ctrlPlanStrap.Visible = False
                ctrlNGMA.Visible = False
                ctrlAP30BRefSit.Visible = True
            Else
                ctrlEditor.Visible = False
                ctrlFrequency.Visible = False
                ctrlStrap.Visible = False
                ctrlNGMA.Visible = False
                ctrlPlanStrap.Visible = False
                ctrlAP30BRefSit.Visible = False
            End If
        Else
            ctrlEditor.Visible = False
            ctrlFrequency.Visible = False
            ctrlStrap.Visible = False
            ctrlNGMA.Visible = False
            ctrlPlanStrap.Visible = False
            ctrlAP30BRefSit.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Picks at most one toolbar for the selected node's Tag type; list nodes and unknown types
    ''' leave tool as Nothing, which hides every toolbar. UpdateButtons runs first so the undo, redo
    ''' and reset states are current whichever toolbar ends up visible.
    ''' </summary>
    Private Sub SetupToolBar(ByVal node As TreeNode)
        Dim tool As ToolStrip = Nothing
        UpdateButtons()
        If Not node Is Nothing AndAlso Not node.Tag Is Nothing Then
            Dim typ As Type = node.Tag.GetType
            If typ Is GetType(gNoticeData) Then
                tool = toolNotice
            ElseIf typ Is GetType(gBeamData) Then
                tool = toolBeam
            ElseIf typ Is GetType(gGroupData) Then
                ' The group toolbar's add buttons follow the same visibility rules that
                ' ConvertCGroupToNode uses, so the user cannot add children that this typData
                ' would not display.
                toolGroupAddEmission.Enabled = gEmissionData.IsVisible(Me.typData)
                toolGroupAddES.Enabled = gAssociatedEarthStationData.IsVisible(Me.typData)
                tool = toolGroup
            ElseIf typ Is GetType(gEmissionData) Then
                tool = toolEmission
            ElseIf typ Is GetType(gAssociatedEarthStationData) Then
                tool = toolEarthStation
            ElseIf typ Is GetType(Frequencies) Then
                tool = toolFrequencies
            End If
        End If
        ' Each toolbar's visibility is a reference comparison with the chosen toolbar, so exactly
        ' one is shown, or none when tool is Nothing.
        toolNotice.Visible = tool Is toolNotice
        toolBeam.Visible = tool Is toolBeam
        toolGroup.Visible = tool Is toolGroup
        toolFrequencies.Visible = tool Is toolFrequencies
        toolEmission.Visible = tool Is toolEmission
        toolEarthStation.Visible = tool Is toolEarthStation
    End Sub

    ''' <summary>
    ''' Mirrors objUndo's enabled state and labels onto the undo and redo buttons. The two reset
    ''' buttons are enabled only while the shared ITU_GIMS object exists. The first two assignments
    ''' are overwritten right away by the objUndo values.
    ''' </summary>
    Private Sub UpdateButtons()
        toolUndo.Enabled = False
        toolRedo.Enabled = False
        toolUndo.Enabled = objUndo.UndoEnabled
        toolUndo.Text = objUndo.UndoText
        toolRedo.Enabled = objUndo.RedoEnabled
        toolRedo.Text = objUndo.RedoText
        toolBeamReset.Enabled = ITU_GIMS IsNot Nothing
        toolNoticeBeamReset.Enabled = ITU_GIMS IsNot Nothing
    End Sub

    ''' <summary>
    ''' Returns the smallest positive integer not used as a notice ID; notices without an ID are
    ''' ignored. For example, IDs {1, 2, 4} give 3, and an empty tree gives 1. Each call rebuilds
    ''' every notice through the Data property.
    ''' </summary>
    Private Function GetNoticeID() As Integer
        Dim lst As New List(Of Integer)
        For Each objTmp As cNoticeData In Me.Data
            If objTmp.NoticeID.HasValue Then lst.Add(objTmp.NoticeID)
        Next
        GetNoticeID = 1
        Do While lst.Contains(GetNoticeID)
            GetNoticeID += 1
        Loop
    End Function

    ''' <summary>
    ''' Same smallest-free search over the group IDs of every group in every beam of every notice,
    ''' so group IDs are kept unique across the whole tree, not just within one beam. For example,
    ''' group IDs {1, 3} give 2.
    ''' </summary>
    Private Function GetGroupID() As Integer
        Dim lst As New List(Of Integer)
        For Each objNotice As cNoticeData In Me.Data
            For Each objB As cBeamData In objNotice.Beams
                For Each objG As cGroupData In objB.Groups
                    If objG.GroupID.HasValue Then lst.Add(objG.GroupID)
                Next
            Next
        Next
        GetGroupID = 1
        Do While lst.Contains(GetGroupID)
            GetGroupID += 1
        Loop
    End Function

    ''' <summary>
    ''' Returns the index of the last emission child, or Nothing when there is none. For children
    ''' [Frequencies, Emission, Emission, EarthStation] it returns 2, so tool_Click inserts the new
    ''' emission at 3, after the other emissions and before the earth station.
    ''' </summary>
    Private Function EmissionIndex(ByVal parent As TreeNode) As Integer?
        EmissionIndex = Nothing
        If Not parent Is Nothing AndAlso parent.Nodes.Count > 0 Then
            For Each node As TreeNode In parent.Nodes
                If Not node.Tag Is Nothing AndAlso TypeOf node.Tag Is gEmissionData Then
                    EmissionIndex = node.Index
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' Depth-first search. A matching node is selected, scrolled into view and focused, and its own
    ''' children are not searched further.
    ''' </summary>
    Private Sub RecSelectItemFromTag(ByVal node As TreeNode, ByVal obj As Object)
        If Not node Is Nothing AndAlso Not node.Tag Is Nothing AndAlso IsMatching(node, obj) Then
            node.TreeView.SelectedNode = node
            node.EnsureVisible()
            node.TreeView.Focus()
        ElseIf Not node Is Nothing AndAlso node.Nodes.Count > 0 Then
            For Each objNode As TreeNode In node.Nodes
                RecSelectItemFromTag(objNode, obj)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Compares references between the wrapper's cData and obj, so a different object with equal
    ''' values does not match. Only the five wrapper types can match; Frequencies and list Tags,
    ''' like any other type, fall through to False. The caller guarantees that node.Tag is not
    ''' Nothing.
    ''' </summary>
    Private Function IsMatching(ByVal node As TreeNode, ByVal obj As Object) As Boolean
        Dim typ = node.Tag.GetType()
        If typ Is GetType(gNoticeData) Then
            Return CType(node.Tag, gNoticeData).cData Is obj
        ElseIf typ Is GetType(gBeamData) Then
            Return CType(node.Tag, gBeamData).cData Is obj
        ElseIf typ Is GetType(gGroupData) Then
            Return CType(node.Tag, gGroupData).cData Is obj
        ElseIf typ Is GetType(gEmissionData) Then
            Return CType(node.Tag, gEmissionData).cData Is obj
        ElseIf typ Is GetType(gAssociatedEarthStationData) Then
            Return CType(node.Tag, gAssociatedEarthStationData).cData Is obj
        ElseIf typ Is GetType(Frequencies) OrElse
        typ Is GetType(List(Of cStrapData)) OrElse
        typ Is GetType(List(Of cPlanStrapData)) OrElse typ Is GetType(List(Of cNGMAData)) OrElse
        typ Is GetType(List(Of cAP30BRefSitAggData)) Then
        End If
        Return False
    End Function

    ''' <summary>
    ''' Value-based matching: a node matches only if both the tree path and the data object's Parent
    ''' chain agree at every level. That means the notice ID, then beam name and direction, then
    ''' group ID, then emission name or earth station name and CoAntenna. For example, a group
    ''' matches when its notice ID, its beam's name and direction, and its own GroupID all equal
    ''' those of obj.
    ''' </summary>
    Private Function IsMatchingOLD(ByVal node As TreeNode, ByVal obj As Object) As Boolean
        Dim tag As Object = node.Tag
        Dim typ = tag.GetType()
        If typ Is GetType(gNoticeData) Then
            If Not TypeOf obj Is cNoticeData Then
                Return False
            Else
                Return CType(tag, gNoticeData).NoticeID_Value.Equals(CType(obj, cNoticeData).NoticeID)
            End If
        ElseIf typ Is GetType(gBeamData) Then
            If Not TypeOf obj Is cBeamData Then
                Return False
            End If
            Dim objNotice As cNoticeData = CType(obj, cBeamData).Parent
            Dim objBeam As cBeamData = obj
            Dim beamData As gBeamData = CType(tag, gBeamData)
            ' A beam node counts only under a notice node; a beam at root level or under another
            ' kind of node never matches.
            If node.Parent Is Nothing OrElse Not TypeOf node.Parent.Tag Is gNoticeData Then
                Return False
            End If
            If Not CType(node.Parent.Tag, gNoticeData).NoticeID_Value.Equals(objNotice.NoticeID) Then
                Return False
            Else
                If beamData.BeamName <> objBeam.Name Then
                    Return False
                End If
                If beamData.Direction <> objBeam.Direction Then
                    Return False
                End If
                Return True
            End If
        ElseIf typ Is GetType(gGroupData) Then
            If Not TypeOf obj Is cGroupData Then
                Return False
            End If
            ' The data object's Parent chain runs group, then beam, then notice, mirroring the
            ' node's Parent chain that is checked below.
            Dim objNotice As cNoticeData = CType(obj, cGroupData).Parent.Parent
            Dim objBeam As cBeamData = CType(obj, cGroupData).Parent
            Dim objGroup As cGroupData = obj
            Dim groupData As gGroupData = CType(tag, gGroupData)
            If node.Parent Is Nothing OrElse Not TypeOf node.Parent.Tag Is gBeamData Then
                Return False
            End If
            Dim beamData As gBeamData = CType(node.Parent.Tag, gBeamData)
            If node.Parent.Parent Is Nothing OrElse Not TypeOf node.Parent.Parent.Tag Is gNoticeData Then
                Return False
            End If
            If Not CType(node.Parent.Parent.Tag, gNoticeData).NoticeID_Value.Equals(objNotice.NoticeID) Then
                Return False
            End If
            If beamData.BeamName <> objBeam.Name Then
                Return False
            End If
            If beamData.Direction <> objBeam.Direction Then
                Return False
            End If
            If Not groupData.GroupID_Value.Equals(objGroup.GroupID) Then
                Return False
            End If
            Return True
        ElseIf typ Is GetType(gEmissionData) Then
            If Not TypeOf obj Is cEmissionData Then
                Return False
            Else
                ' An emission's Parent chain runs emission, group, beam, notice; all three
                ' ancestors are compared against the node's three tree ancestors.
                Dim objNotice As cNoticeData = CType(obj, cEmissionData).Parent.Parent.Parent
                Dim objBeam As cBeamData = CType(obj, cEmissionData).Parent.Parent
                Dim objGroup As cGroupData = CType(obj, cEmissionData).Parent
                Dim objEmission As cEmissionData = obj
                Dim emissionData As gEmissionData = CType(tag, gEmissionData)
                If node.Parent Is Nothing OrElse Not TypeOf node.Parent.Tag Is gGroupData Then
                    Return False
                End If
                Dim groupData As gGroupData = CType(node.Parent.Tag, gGroupData)
                If node.Parent.Parent Is Nothing OrElse Not TypeOf node.Parent.Parent.Tag Is gBeamData Then
                    Return False
                End If
                Dim beamData As gBeamData = CType(node.Parent.Parent.Tag, gBeamData)
                If node.Parent.Parent.Parent Is Nothing OrElse Not TypeOf node.Parent.Parent.Parent.Tag Is gNoticeData Then
                    Return False
                End If
                If Not CType(node.Parent.Parent.Parent.Tag, gNoticeData).NoticeID_Value.Equals(objNotice.NoticeID) Then
                    Return False
                End If
                If beamData.BeamName <> objBeam.Name Then
                    Return False
                End If
                If beamData.Direction <> objBeam.Direction Then
                    Return False
                End If
                If Not groupData.GroupID_Value.Equals(objGroup.GroupID) Then
                    Return False
                End If
                If emissionData.Name <> objEmission.Name Then
                    Return False
                End If
                Return True
            End If
        ElseIf typ Is GetType(gAssociatedEarthStationData) Then
            If Not TypeOf obj Is cAssociatedEarthStationData Then
                Return False
            Else
                Dim objNotice As cNoticeData = CType(obj, cAssociatedEarthStationData).Parent.Parent.Parent
                Dim objBeam As cBeamData = CType(obj, cAssociatedEarthStationData).Parent.Parent
                Dim objGroup As cGroupData = CType(obj, cAssociatedEarthStationData).Parent
                Dim objAssociatedEarthStation As cAssociatedEarthStationData = obj
                Dim earthStationData As gAssociatedEarthStationData = CType(tag, gAssociatedEarthStationData)
                If node.Parent Is Nothing OrElse Not TypeOf node.Parent.Tag Is gGroupData Then
                    Return False
                End If
                Dim groupData As gGroupData = CType(node.Parent.Tag, gGroupData)
                If node.Parent.Parent Is Nothing OrElse Not TypeOf node.Parent.Parent.Tag Is gBeamData Then
                    Return False
                End If
                Dim beamData As gBeamData = CType(node.Parent.Parent.Tag, gBeamData)
                If node.Parent.Parent.Parent Is Nothing OrElse Not TypeOf node.Parent.Parent.Parent.Tag Is gNoticeData Then
                    Return False
                End If
                If Not CType(node.Parent.Parent.Parent.Tag, gNoticeData).NoticeID_Value.Equals(objNotice.NoticeID) Then
                    Return False
                End If
                If beamData.BeamName <> objBeam.Name Then
                    Return False
                End If
                If beamData.Direction <> objBeam.Direction Then
                    Return False
                End If
                If Not groupData.GroupID_Value.Equals(objGroup.GroupID) Then
                    Return False
                End If
                If earthStationData.EarthStationName <> objAssociatedEarthStation.Name Then
                    Return False
                End If
                ' Earth stations are told apart by CoAntenna as well as by name, so two stations
                ' with the same name but different CoAntenna values do not match.
                If Not earthStationData.CoAntenna.Equals(objAssociatedEarthStation.CoAntenna) Then
                    Return False
                End If
                Return True
            End If
        ElseIf typ Is GetType(Frequencies) OrElse
        typ Is GetType(List(Of cStrapData)) OrElse
        typ Is GetType(List(Of cPlanStrapData)) OrElse typ Is GetType(List(Of cNGMAData)) OrElse
        typ Is GetType(List(Of cAP30BRefSitAggData)) Then
        End If

        Return False
    End Function
    ''' <summary>
    ''' Builds an AdminInformation for each row of ITU_REFDB_ADM.DT and returns their Name values,
    ''' sorted with the default string comparison. Duplicate names are kept.
    ''' </summary>
    Private Function RetrieveAdminInformation() As List(Of String)
        RetrieveAdminInformation = New List(Of String)
        For Each objRow As DataRow In ITU_REFDB_ADM.DT.Rows
            Dim objADMIN As New ZendaDor.IFIC_Processing.AdminInformation(objRow)
            RetrieveAdminInformation.Add(objADMIN.Name)
        Next
        RetrieveAdminInformation.Sort()
    End Function

#Region "Treeview"
    ''' <summary>
    ''' Shows the editor, then the toolbar, then refreshes the buttons. SetupToolBar already calls
    ''' UpdateButtons, so the buttons are refreshed twice per selection.
    ''' </summary>
    Private Sub tree_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tree.AfterSelect
        DisplayEditor(e.Node)
        SetupToolBar(e.Node)
        UpdateButtons()
    End Sub
#End Region


#Region "Tree Nodes Maipulation"
    ''' <summary>
    ''' Pre-order walk that appends a clone of each ICloneable Tag, so a parent's clone comes before
    ''' its children's clones. Tags that are not ICloneable add nothing, but their children are
    ''' still visited.
    ''' </summary>
    Private Sub RecConstructList(ByVal node As TreeNode, ByRef lst As List(Of Object))
        If Not node.Tag Is Nothing AndAlso TypeOf node.Tag Is ICloneable Then
            lst.Add(CType(node.Tag, ICloneable).Clone)
        End If
        For Each objNode As TreeNode In node.Nodes
            RecConstructList(objNode, lst)
        Next
    End Sub

    ''' <summary>
    ''' Shared by all six editors. The snapshot is taken before the Tag is replaced, so an undo
    ''' restores the value from before this edit. The editor's e.Data then becomes the selected
    ''' node's Tag, and wrapper types refresh the node's display through UpdateNode. Frequencies and
    ''' list Tags need no refresh, so nothing more is done for them.
    ''' </summary>
    Private Sub ctrl_PropertyChanged(ByVal sender As System.Object, ByVal e As ChangedEventArgs) Handles ctrlStrap.PropertyValueChanged, ctrlPlanStrap.PropertyValueChanged, ctrlNGMA.PropertyValueChanged, ctrlFrequency.PropertyValueChanged, ctrlAP30BRefSit.PropertyValueChanged, ctrlEditor.PropertyValueChanged
        If Not e.strMessage = "" Then objUndo.AddUndoOperation(e.strMessage, New TreeViewData(Me.tree))
        If Not tree.SelectedNode Is Nothing AndAlso Not tree.SelectedNode.Tag Is Nothing Then
            tree.SelectedNode.Tag = e.Data
            Dim typ As Type = tree.SelectedNode.Tag.GetType
            If typ Is GetType(gNoticeData) Then
                CType(tree.SelectedNode.Tag, gNoticeData).UpdateNode(tree.SelectedNode)
            ElseIf typ Is GetType(gBeamData) Then
                CType(tree.SelectedNode.Tag, gBeamData).UpdateNode(tree.SelectedNode)
            ElseIf typ Is GetType(gGroupData) Then
                CType(tree.SelectedNode.Tag, gGroupData).UpdateNode(tree.SelectedNode)
            ElseIf typ Is GetType(gEmissionData) Then
                CType(tree.SelectedNode.Tag, gEmissionData).UpdateNode(tree.SelectedNode)
            ElseIf typ Is GetType(gAssociatedEarthStationData) Then
                CType(tree.SelectedNode.Tag, gAssociatedEarthStationData).UpdateNode(tree.SelectedNode)
            ElseIf typ Is GetType(Frequencies) OrElse typ Is GetType(List(Of cStrapData)) OrElse
            typ Is GetType(List(Of cPlanStrapData)) OrElse
            typ Is GetType(List(Of cAP30BRefSitAggData)) Then
            End If
        End If
        UpdateButtons()
    End Sub

    ''' <summary>
    ''' The beam editor asks for its owning notice. When a beam under a notice node is selected, the
    ''' parent notice is converted with ToNoticeData and returned in e.objNotice; otherwise
    ''' e.objNotice is left as it was.
    ''' </summary>
    Private Sub ctrlEditor_RequestNoticeData(ByVal sender As Object, ByVal e As Coordination.Data.gBeamData.RequestNoticeEventArgs) Handles ctrlEditor.RequestNoticeData
        If Not tree.SelectedNode Is Nothing AndAlso TypeOf tree.SelectedNode.Tag Is gBeamData Then
            Dim parent As TreeNode = tree.SelectedNode.Parent
            If Not parent Is Nothing AndAlso TypeOf parent.Tag Is gNoticeData Then
                e.objNotice = CType(parent.Tag, gNoticeData).ToNoticeData
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs only when a notice is selected. If e.oldSatPos parses as a Single, the notice's beam
    ''' wrappers are collected and frmMoveOrbitalPosition is prepared with them. Only when the move
    ''' is accepted is a snapshot taken and every beam's Diagrams moved to e.newSatPos. If a notice
    ''' is selected but the parse fails or the dialog returns anything but OK, blnFailed is True; if
    ''' no notice is selected, blnFailed is left unchanged.
    ''' </summary>
    Private Sub ctrlEditor_MoveOrbitalPositionRoutine(ByVal sender As Object, ByVal e As gNoticeData.MoveEventArgs) Handles ctrlEditor.MoveOrbitalPositionRoutine
        If Not tree.SelectedNode Is Nothing AndAlso TypeOf tree.SelectedNode.Tag Is gNoticeData Then
            Dim oldSatPos As Single
            If Single.TryParse(e.oldSatPos, oldSatPos) Then
                Dim lstBeam As New List(Of gBeamData)
                For Each beamNode As TreeNode In tree.SelectedNode.Nodes
                    If TypeOf beamNode.Tag Is gBeamData Then lstBeam.Add(CType(beamNode.Tag, gBeamData))
                Next
                ' Using disposes the form on every path, including the early Return below. The
                ' wait cursor covers only the Initialize call.
                Using objMove As New frmMoveOrbitalPosition
                    Me.Cursor = Cursors.WaitCursor
                    objMove.Initialize(lstBeam)
                    Me.Cursor = Cursors.Default
                    ' OrElse short-circuits, so when objMove.Pass is True the dialog is never
                    ' shown and the move goes ahead at once.
                    If objMove.Pass OrElse objMove.ShowDialog(Me.ParentForm) = Windows.Forms.DialogResult.OK Then
                        objUndo.AddUndoOperation("Move Orbital Position", New TreeViewData(Me.tree))
                        Me.ParentForm.Cursor = Cursors.WaitCursor
                        For Each objBeam As gBeamData In lstBeam
                            If Not objBeam.Diagrams Is Nothing Then objBeam.Diagrams.MoveOrbitalPosition(e.newSatPos)
                        Next
                        Me.ParentForm.Cursor = Cursors.Default
                        e.blnFailed = False
                        ' Returning here skips the failure assignment below; the Using block still
                        ' disposes the form.
                        Return
                    End If
                End Using
            End If
            e.blnFailed = True
        End If
    End Sub


#End Region

#Region "ToolBar specifics"

    ''' <summary>
    ''' One handler serves twelve buttons and tells them apart by Name. Each adding or removing
    ''' branch checks that the selected node's Tag, and for removals its parent's Tag, has the
    ''' expected type, so a misplaced node is never changed. It then snapshots the tree before
    ''' changing it. Senders that are not ToolStripButton do nothing except refresh the buttons.
    ''' </summary>
    Private Sub tool_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles toolUndo.Click, toolRedo.Click, toolAdd.Click, toolGroupAddEmission.Click, toolGroupAddES.Click, toolNoticeAddBeam.Click, toolNoticeRemove.Click, toolEmissionRemove.Click, toolBeamRemove.Click, toolGroupRemove.Click, toolESRemove.Click, toolBeamAddGroup.Click

        If TypeOf sender Is ToolStripButton Then
            Dim nom As String = CType(sender, ToolStripButton).Name
            If nom = toolUndo.Name Then
                ' The current tree is handed to objUndo along with the request; the tree is
                ' rebuilt only if a TreeViewData comes back.
                Dim obj As Object = objUndo.PerformUndo(New TreeViewData(Me.tree))
                If TypeOf obj Is TreeViewData Then CType(obj, TreeViewData).PopulateTree(Me.tree)
            ElseIf nom = toolRedo.Name Then
                Dim obj As Object = objUndo.PerformRedo(New TreeViewData(Me.tree))
                If TypeOf obj Is TreeViewData Then CType(obj, TreeViewData).PopulateTree(Me.tree)
            ElseIf nom = toolAdd.Name Then
                objUndo.AddUndoOperation("Add Notice", New TreeViewData(Me.tree))
                ' The new notice gets the next free ID and is built with the current typData, so
                ' it already holds the optional list nodes for that data type.
                Dim objNotice As New cNoticeData With {.NoticeID = GetNoticeID}
                Dim node As TreeNode = ConvertCNoticeToNode(objNotice, typData)
                tree.Nodes.Add(node)
                tree.SelectedNode = node
                node.EnsureVisible()
            ElseIf nom = toolNoticeAddBeam.Name Then
                If Not tree.SelectedNode Is Nothing AndAlso TypeOf tree.SelectedNode.Tag Is gNoticeData Then
                    objUndo.AddUndoOperation("Add Beam", New TreeViewData(Me.tree))
                    Dim objNotice As gNoticeData = CType(tree.SelectedNode.Tag, gNoticeData)
                    ' The new beam is created from the selected notice's orbital position value.
                    Dim node As TreeNode = ConvertCBeamToNode(New cBeamData(objNotice.OrbitalPosition_Value), typData)
                    tree.SelectedNode.Nodes.Add(node)
                    tree.SelectedNode = node
                    node.EnsureVisible()
                End If
            ElseIf nom = toolBeamAddGroup.Name Then
                If Not tree.SelectedNode Is Nothing AndAlso TypeOf tree.SelectedNode.Tag Is gBeamData Then
                    objUndo.AddUndoOperation("Add Group", New TreeViewData(Me.tree))
                    ' The new group takes the next ID that is free across the whole tree. Its node
                    ' already contains the Frequencies child, as ConvertCGroupToNode always adds
                    ' it.
                    Dim node As TreeNode = ConvertCGroupToNode(New cGroupData With {.GroupID = GetGroupID}, typData)
                    tree.SelectedNode.Nodes.Add(node)
                    tree.SelectedNode = node
                    node.EnsureVisible()
                End If
            ElseIf nom = toolGroupAddEmission.Name Then
                If Not tree.SelectedNode Is Nothing AndAlso TypeOf tree.SelectedNode.Tag Is gGroupData Then
                    objUndo.AddUndoOperation("Add Emission", New TreeViewData(Me.tree))
                    Dim node As TreeNode = ConvertCEmissionToNode(New cEmissionData, typData)
                    ' Insertion point: just after the last emission if there is one; otherwise at
                    ' index 1, right after the Frequencies node at index 0; otherwise appended
                    ' when the group has no children. For example, [Frequencies, EarthStation]
                    ' becomes [Frequencies, Emission, EarthStation].
                    Dim intEmissionIndex As Integer? = EmissionIndex(tree.SelectedNode)
                    If intEmissionIndex.HasValue Then
                        tree.SelectedNode.Nodes.Insert(intEmissionIndex.Value + 1, node)
                    ElseIf tree.SelectedNode.Nodes.Count >= 1 Then
                        tree.SelectedNode.Nodes.Insert(1, node)
                    Else
                        tree.SelectedNode.Nodes.Add(node)
                    End If
                    tree.SelectedNode = node
                    node.EnsureVisible()
                End If
            ElseIf nom = toolGroupAddES.Name Then
                If Not tree.SelectedNode Is Nothing AndAlso TypeOf tree.SelectedNode.Tag Is gGroupData Then
                    objUndo.AddUndoOperation("Add Associated ES", New TreeViewData(Me.tree))
                    ' Earth stations are simply appended, so they stay after the Frequencies node
                    ' and the emissions.
                    Dim node As TreeNode = ConvertCESToNode(New cAssociatedEarthStationData, typData)
                    tree.SelectedNode.Nodes.Add(node)
                    tree.SelectedNode = node
                    node.EnsureVisible()
                End If
            ElseIf nom = toolNoticeRemove.Name Then
                ' Removing a node drops its whole subtree. The tree is the only store of this
                ' data, so nothing else needs updating.
                If Not tree.SelectedNode Is Nothing AndAlso TypeOf tree.SelectedNode.Tag Is gNoticeData Then
                    objUndo.AddUndoOperation("Remove Notice", New TreeViewData(Me.tree))
                    tree.SelectedNode.Remove()
                End If
            ElseIf nom = toolBeamRemove.Name Then
                If Not tree.SelectedNode Is Nothing AndAlso TypeOf tree.SelectedNode.Tag Is gBeamData AndAlso
                                                    Not tree.SelectedNode.Parent Is Nothing AndAlso
                                                    TypeOf tree.SelectedNode.Parent.Tag Is gNoticeData Then
                    objUndo.AddUndoOperation("Remove Beam", New TreeViewData(Me.tree))
                    tree.SelectedNode.Remove()
                End If
            ElseIf nom = toolGroupRemove.Name Then
                If Not tree.SelectedNode Is Nothing AndAlso TypeOf tree.SelectedNode.Tag Is gGroupData AndAlso
                                                    Not tree.SelectedNode.Parent Is Nothing AndAlso
                                                    TypeOf tree.SelectedNode.Parent.Tag Is gBeamData Then
                    objUndo.AddUndoOperation("Remove Group", New TreeViewData(Me.tree))
                    tree.SelectedNode.Remove()
                End If
            ElseIf nom = toolEmissionRemove.Name Then
                If Not tree.SelectedNode Is Nothing AndAlso TypeOf tree.SelectedNode.Tag Is gEmissionData AndAlso
                                                    Not tree.SelectedNode.Parent Is Nothing AndAlso
                                                    TypeOf tree.SelectedNode.Parent.Tag Is gGroupData Then
                    objUndo.AddUndoOperation("Remove Emission", New TreeViewData(Me.tree))
                    tree.SelectedNode.Remove()
                End If
            ElseIf nom = toolESRemove.Name Then
                If Not tree.SelectedNode Is Nothing AndAlso TypeOf tree.SelectedNode.Tag Is gAssociatedEarthStationData AndAlso
                                                    Not tree.SelectedNode.Parent Is Nothing AndAlso
                                                    TypeOf tree.SelectedNode.Parent.Tag Is gGroupData Then
                    objUndo.AddUndoOperation("Remove Associated ES", New TreeViewData(Me.tree))
                    tree.SelectedNode.Remove()
                End If
            End If
        End If
        ' Runs after every click, including clicks that changed nothing, so the undo and redo
        ' labels always match objUndo.
        UpdateButtons()

    End Sub

    ''' <summary>
    ''' Clicking the face of either split button behaves like choosing its REFDB menu entry, because
    ''' the menu handler is called with that menu item as the sender.
    ''' </summary>
    Private Sub toolBeamReset_ButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles toolBeamReset.ButtonClick,
        toolNoticeBeamReset.ButtonClick
        If TypeOf sender Is ToolStripSplitButton Then
            Dim nom As String = CType(sender, ToolStripSplitButton).Name
            If nom = toolNoticeBeamReset.Name Then
                mnuNoticeImportGIMS_Click(mnuNoticeGIMSREFDB, Nothing)
            ElseIf nom = toolBeamReset.Name Then
                mnuBeamImportGIMS_Click(mnuBeamImportGIMSREFDB, Nothing)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Both menu items reset the selected beam's coverage data from a GIMSDB. The REFDB item uses a
    ''' default GIMSDB. The DB item opens a database through ITU_GIMS.OpenDBByContainer, closes
    ''' ITU_GIMS, and opens a new GIMSDB on the path it produced. If that open returns False or
    ''' throws GIMSDatabaseException, blnError blocks the reset. The reset needs a beam node under a
    ''' notice node, snapshots the tree, and passes the notice's ID, admin, network name,
    ''' notification reason and orbital position.
    ''' </summary>
    Private Sub mnuBeamImportGIMS_Click(sender As Object, e As System.EventArgs) Handles mnuBeamImportGIMSREFDB.Click, mnuBeamImportGIMSDB.Click

        If TypeOf sender Is ToolStripMenuItem Then
            Dim nom As String = CType(sender, ToolStripMenuItem).Name
            If nom = mnuBeamImportGIMSREFDB.Name OrElse nom = mnuBeamImportGIMSDB.Name Then
                Dim objGIMS As New ITUAPI.GIMS.GIMSDB()
                Dim blnError As Boolean = False
                If CType(sender, ToolStripMenuItem).Name = mnuBeamImportGIMSDB.Name Then
                    Dim pathDB As String = ""
                    Try
                        If ITU_GIMS.OpenDBByContainer(pathDB) Then
                            ITU_GIMS.Close()
                            objGIMS = New ITUAPI.GIMS.GIMSDB(pathDB)
                        Else
                            blnError = True
                        End If
                    Catch ex As ITUAPI.GIMS.GIMSDatabaseException
                        ' The error is reported to the user and then suppressed; blnError stops
                        ' any tree change.
                        MessageBox(Nothing, "ctrlAnalysisData.mnuBeamImportGIMS.GIMSDatabaseException", "Error Importing GIMS Beams", frmMessage.enumMessage.typError, "The following error occurred trying to " &
                                                              "import the GIMS Beams: " & ex.Message, frmMessage.enumButton.Button1, "OK", "", "", "", False)
                        blnError = True
                    End Try
                End If

                If Not blnError AndAlso Not tree.SelectedNode Is Nothing AndAlso TypeOf tree.SelectedNode.Tag Is gBeamData AndAlso
                                                        Not tree.SelectedNode.Parent Is Nothing AndAlso
                                                        TypeOf tree.SelectedNode.Parent.Tag Is gNoticeData Then
                    objUndo.AddUndoOperation("Reset Beam Coverage Data", New TreeViewData(Me.tree))
                    Dim objNotice As gNoticeData = CType(tree.SelectedNode.Parent.Tag, gNoticeData)
                    CType(tree.SelectedNode.Tag, gBeamData).RetrieveBeamData(objNotice.NoticeID_Value,
                                                                             objNotice.Admin,
                                                                             objNotice.SatelliteNetworkName,
                                                                             objNotice.NotificationReason,
                                                                             objNotice.OrbitalPosition_Value,
                                                                             objGIMS)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same database choice as the beam version, but applied to every beam child of the selected
    ''' notice with one shared snapshot, so a single undo reverts the reset of all the beams.
    ''' </summary>
    Private Sub mnuNoticeImportGIMS_Click(sender As Object, e As System.EventArgs) Handles mnuNoticeGIMSREFDB.Click, mnuNoticeGIMSDB.Click

        If TypeOf sender Is ToolStripMenuItem Then
            Dim nom As String = CType(sender, ToolStripMenuItem).Name
            If nom = mnuNoticeGIMSDB.Name OrElse nom = mnuNoticeGIMSREFDB.Name Then
                Dim objGIMS As New ITUAPI.GIMS.GIMSDB()
                Dim blnError As Boolean = False

                If CType(sender, ToolStripMenuItem).Name = mnuNoticeGIMSDB.Name Then
                    Dim pathDB As String = ""
                    Try
                        If ITU_GIMS.OpenDBByContainer(pathDB) Then
                            ITU_GIMS.Close()
                            objGIMS = New ITUAPI.GIMS.GIMSDB(pathDB)
                        Else
                            blnError = True
                        End If
                    Catch ex As ITUAPI.GIMS.GIMSDatabaseException
                        MessageBox(Nothing, "ctrlAnalysisData.mnuNoticeImportGIMS.GIMSDatabaseException", "Error Importing GIMS Beams", frmMessage.enumMessage.typError, "The following error occurred trying to " &
                                                              "import the GIMS Beams: " & ex.Message, frmMessage.enumButton.Button1, "OK", "", "", "", False)
                        blnError = True
                    End Try
                End If
                If Not blnError AndAlso Not tree.SelectedNode Is Nothing AndAlso TypeOf tree.SelectedNode.Tag Is gNoticeData Then
                    objUndo.AddUndoOperation("Reset Notice Beam Coverage Data", New TreeViewData(Me.tree))
                    Dim objNotice As gNoticeData = CType(tree.SelectedNode.Tag, gNoticeData)
                    For Each beamNode As TreeNode In tree.SelectedNode.Nodes
                        ' Children that are not beams, such as the strap or NGMA list nodes, are
                        ' skipped.
                        If TypeOf beamNode.Tag Is gBeamData Then
                            CType(beamNode.Tag, gBeamData).RetrieveBeamData(objNotice.NoticeID_Value,
                                                                         objNotice.Admin,
                                                                         objNotice.SatelliteNetworkName,
                                                                         objNotice.NotificationReason,
                                                                         objNotice.OrbitalPosition_Value,
                                                                         objGIMS)
                        End If
                    Next
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the button's checked state into the editor, so an emission editor that is already
    ''' open follows the lock without reselecting the node.
    ''' </summary>
    Private Sub toolEmissionLockPowerPSD_Click(sender As System.Object, e As System.EventArgs) Handles toolEmissionLockPowerPSD.Click
        ctrlEditor.blnLockPowerPSD = toolEmissionLockPowerPSD.Checked
    End Sub

#End Region

End Class
