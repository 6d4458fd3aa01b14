' Lets the user build a list of search criteria (iScope objects) by picking template fields from a
' catalog tree and editing their operator and value in a second tree. SetupInputTree fills
' treeInput with folders of template scopes, each built by one of the *LevelItems functions.
' Adding clones a template and turns it into a three-child node in treeOutput through
' CreateScopeNode. Label-edit handlers write edits back into the iScope held in the root node's
' Tag, and Data reads those tags back out. UpdateButtons and CanEdit keep the toolbar in step with
' the current selections.
Imports System.ComponentModel
Imports ZendaDor.Scope
Imports ZendaDor.SQL.Search
Imports ZendaDor.FilingData

''' <summary>
''' The iScope objects tagged on treeOutput's top-level nodes are the only store of the chosen
''' criteria; each root's child order (title, operator, value) is relied on by the edit and add
''' code.
''' </summary>
Public Class ctrlScope
    '-------------------------------------------------------------------------------
    ' DATA
    '-------------------------------------------------------------------------------
    Public ReadOnly Property Data() As ScopeList
            Get
                ' Only top-level nodes of treeOutput are scanned, so the ITEM/OPERATOR/VALUE
                ' children never reach the result; an empty output tree gives an empty list.
                Dim result As New ScopeList
                For Each node As TreeNode In treeOutput.Nodes
                    ' The TypeOf check skips any top-level node whose Tag is not an iScope, so
                    ' only scope roots are collected.
                    If node.Tag IsNot Nothing AndAlso TypeOf node.Tag Is iScope Then
                        ' Each scope is passed through Clone, so callers receive whatever Clone
                        ' returns rather than the object held in the node's Tag.
                        result.Add(DirectCast(node.Tag, iScope).Clone)
                    End If
                Next

                Return result
            End Get

        End Property

        ''' <summary>
        ''' Entry point for the control: it builds the template catalog first and then shows the
        ''' given list, which may be Nothing.
        ''' </summary>
        Public Sub Initialize(ByVal obj As ScopeList)
            SetupInputTree()
            ' Nodes are appended to treeOutput; nothing here clears what is already in the output
            ' tree.
            DisplayData(obj)
        End Sub

        '-------------------------------------------------------------------------------
        ' SETUP INPUT TREE
        '-------------------------------------------------------------------------------
        Private Sub SetupInputTree()
            ' Folder nodes get no ImageKey of their own; these two keys name the images the tree
            ' uses for closed and open folders, and they must match the keys added to il below.
            treeInput.ClosedFolderImage = "CFOLDER"
            treeInput.OpenFolderImage = "OFOLDER"
            ' FIELD is the key each template leaf sets as its ImageKey and SelectedImageKey in the
            ' *LevelItems functions.
            Me.il.Images.Add("CFOLDER", My.Resources.folder_closed2)
            Me.il.Images.Add("OFOLDER", My.Resources.folder_open2)
            Me.il.Images.Add("FIELD", My.Resources.search)
            treeInput.ImageList = Me.il

            Dim nodes As New List(Of TreeNode)
            ' Each folder is a plain TreeNode with no Tag, which is why UpdateButtons keeps
            ' toolAdd disabled while a folder is selected.
            Dim nFolderNotice As New TreeNode("Notice Data") : nFolderNotice.Nodes.AddRange(NoticeLevelItems.ToArray)
            Dim nFolderBeam As New TreeNode("Beam Data") : nFolderBeam.Nodes.AddRange(BeamLevelItems.ToArray)
            Dim nFolderGroup As New TreeNode("Group Data") : nFolderGroup.Nodes.AddRange(GroupLevelItems.ToArray)
            Dim nFolderFreq As New TreeNode("Frequency Data") : nFolderFreq.Nodes.AddRange(FreqLevelItems.ToArray)
            Dim nFolderEmission As New TreeNode("Emission Data") : nFolderEmission.Nodes.AddRange(EmissionLevelItems.ToArray)
            Dim nFolderES As New TreeNode("Associated Earth Station Data") : nFolderES.Nodes.AddRange(ESLevelItems.ToArray)
            ' Display order follows these Add calls, not the build order above, so Frequency Data
            ' ends up last even though it is built fourth.
            nodes.Add(nFolderNotice)
            nodes.Add(nFolderBeam)
            nodes.Add(nFolderGroup)
            nodes.Add(nFolderEmission)
            nodes.Add(nFolderES)
            nodes.Add(nFolderFreq)

            ' BeginUpdate/EndUpdate suppress repainting while the whole catalog is swapped in.
            treeInput.BeginUpdate()
            ' Clearing first means a repeat call replaces the catalog instead of duplicating the
            ' folders.
            treeInput.Nodes.Clear()
            treeInput.Nodes.AddRange(nodes.ToArray)
            treeInput.EndUpdate()
        End Sub

        '-------------------------------------------------------------------------------
        ' DISPLAY OUTPUT DATA
        '-------------------------------------------------------------------------------
        Private Sub DisplayData(ByVal obj As ScopeList)
            ' A Nothing list simply adds no nodes.
            If obj IsNot Nothing Then
                For Each o As iScope In obj
                    treeOutput.Nodes.Add(CreateScopeNode(o))
                Next
            End If
        End Sub

        '-------------------------------------------------------------------------------
        ' CREATE SCOPE NODE
        '-------------------------------------------------------------------------------
        Private Function CreateScopeNode(ByVal obj As iScope) As TreeNode
            ' root

            Dim result As New TreeNode(obj.ToString)
            ' The root's Tag is the live iScope that later label edits change and that Data
            ' clones, so the edit handlers reach it through a child's Parent.Tag.
            result.Tag = obj

            Dim nTitle As New TreeNode(obj.Title)
            ' The title child is tagged ITEM, which CanEdit does not accept, so it stays
            ' read-only.
            nTitle.Tag = "ITEM"
            result.Nodes.Add(nTitle)

            ' operator
            Dim nOperator As New TreeNodeCombo(SQLCriteria.OperatorToString(obj.typOperator))
            ' The operator child is index 1 under the root; AfterLabelEdit maps that index back to
            ' typOperator.
            nOperator.Tag = "OPERATOR"
            ' DropDownList restricts the combo to the listed operators, so OperatorFromString only
            ' ever gets text produced by OperatorToString.
            nOperator.ComboBox.DropDownStyle = ComboBoxStyle.DropDownList
            ' The choices come from the scope's own Operators list, so each field offers only the
            ' comparisons it supports.
            For Each oper As SQLCriteria.typCompOperator In obj.Operators
                nOperator.ComboBox.Items.Add(SQLCriteria.OperatorToString(oper))
            Next
            result.Nodes.Add(nOperator)

            ' value
            Dim values As List(Of Object) = obj.AcceptableValues
            ' With no AcceptableValues the value is free text, checked later by ValidateValue.
            ' Otherwise it becomes a combo of the allowed values.
            If values Is Nothing Then
                Dim nValue As New TreeNode(obj.Value.ToString)
                nValue.Tag = "VALUE"
                result.Nodes.Add(nValue)
            Else
                ' The node text comes from the value's TypeDescriptor converter rather than
                ' ToString; the combo items themselves are the raw objects from AcceptableValues.
                Dim nValue As New TreeNodeCombo(TypeDescriptor.GetConverter(obj.Value).ConvertToString(obj.Value))
                nValue.Tag = "VALUE"
                nValue.ComboBox.DropDownStyle = ComboBoxStyle.DropDownList
                For Each o As Object In values
                    nValue.ComboBox.Items.Add(o)
                Next
                result.Nodes.Add(nValue)
            End If

            ' The result always has exactly three children in the order title, operator, value,
            ' which tool_Click's Nodes(2) and AfterLabelEdit's index cases depend on.
            Return result
        End Function

        '-------------------------------------------------------------------------------
        ' UPDATE BUTTONS
        '-------------------------------------------------------------------------------
        Private Sub UpdateButtons()
            ' Add is enabled only while a template leaf (Tag is an iScope) is selected in
            ' treeInput, not a folder.
            toolAdd.Enabled = (treeInput.SelectedNode IsNot Nothing AndAlso _
                               treeInput.SelectedNode.Tag IsNot Nothing AndAlso _
                               TypeOf (treeInput.SelectedNode.Tag) Is iScope)


            toolEdit.Enabled = False

            ' Remove is enabled only for a scope root in treeOutput, so a single child can never
            ' be removed and the three-child layout holds.
            toolRemove.Enabled = (treeOutput.SelectedNode IsNot Nothing AndAlso _
                                  TypeOf (treeOutput.SelectedNode.Tag) Is iScope)

            ' This overrides the False set just above with CanEdit's result for the current output
            ' selection.
            toolEdit.Enabled = CanEdit(treeOutput.SelectedNode)
        End Sub
#Region "LEVEL ITEMS"
        '-------------------------------------------------------------------------------
        ' Notice Level Items
        '-------------------------------------------------------------------------------
        Private Function NoticeLevelItems() As List(Of TreeNode)
            ' Every template leaf follows the same pattern: a scope built with a default value and
            ' operator, a node labelled with its Title, the FIELD image for both states, and the
            ' scope as Tag for tool_Click to clone.
            Dim nodes As New List(Of TreeNode)

            ' reason
            Dim scopeReason As New ScopeNotificationReason(NoticeData.typNotificationReason.C, SQLCriteria.typCompOperator.equals)
            ' The scope's Title supplies the leaf label, so the catalog text always matches the
            ' title child shown later in treeOutput.
            Dim nodeReason As New TreeNode(scopeReason.Title)
            nodeReason.ImageKey = "FIELD"
            nodeReason.SelectedImageKey = "FIELD"
            ' Tagging the scope itself is what makes this node addable; UpdateButtons and
            ' tool_Click test the Tag for iScope.
            nodeReason.Tag = scopeReason
            nodes.Add(nodeReason)

            ' plan id
            Dim scopePlanID As New ScopePlanID(NoticeData.typPlanID.None, SQLCriteria.typCompOperator.equals)
            Dim nodePlanID As New TreeNode(scopePlanID.Title)
            nodePlanID.ImageKey = "FIELD"
            nodePlanID.SelectedImageKey = "FIELD"
            nodePlanID.Tag = scopePlanID
            nodes.Add(nodePlanID)

            ' sat network name
            Dim scopeSatelliteNetworkName As New ScopeSatelliteNetworkName("", SQLCriteria.typCompOperator.equals)
            Dim nodeSatelliteNetworkName As New TreeNode(scopeSatelliteNetworkName.Title)
            nodeSatelliteNetworkName.ImageKey = "FIELD"
            nodeSatelliteNetworkName.SelectedImageKey = "FIELD"
            nodeSatelliteNetworkName.Tag = scopeSatelliteNetworkName
            nodes.Add(nodeSatelliteNetworkName)

            ' orbital position
            Dim scopeOrbitalPosition As New ScopeOrbitalPosition(0, SQLCriteria.typCompOperator.equals)
            ' This template starts with a value of 0 and the equals operator.
            Dim nodeOrbitalPosition As New TreeNode(scopeOrbitalPosition.Title)
            nodeOrbitalPosition.ImageKey = "FIELD"
            nodeOrbitalPosition.SelectedImageKey = "FIELD"
            nodeOrbitalPosition.Tag = scopeOrbitalPosition
            nodes.Add(nodeOrbitalPosition)

            Return nodes
        End Function

        '-------------------------------------------------------------------------------
        ' Beam Level Items
        '-------------------------------------------------------------------------------
        Private Function BeamLevelItems() As List(Of TreeNode)
            Dim nodes As New List(Of TreeNode)

            ' direction
            Dim scopeDirection As New ScopeDirection(BeamData.typEmissionDirection.Downlink, SQLCriteria.typCompOperator.equals)
            Dim nodeDirection As New TreeNode(scopeDirection.Title)
            nodeDirection.ImageKey = "FIELD"
            nodeDirection.SelectedImageKey = "FIELD"
            nodeDirection.Tag = scopeDirection
            nodes.Add(nodeDirection)

            ' beam gain
            Dim scopeBeamGain As New ScopeBeamGainRange(0, 30, SQLCriteria.typCompOperator.equals)
            ' Range scopes receive two numbers before the operator; here they are 0 and 30.
            Dim nodeBeamGain As New TreeNode(scopeBeamGain.Title)
            nodeBeamGain.ImageKey = "FIELD"
            nodeBeamGain.SelectedImageKey = "FIELD"
            nodeBeamGain.Tag = scopeBeamGain
            nodes.Add(nodeBeamGain)

            ' beam name
            Dim scopeBeamName As New ScopeBeamName("", SQLCriteria.typCompOperator.equals)
            Dim nodeBeamName As New TreeNode(scopeBeamName.Title)
            nodeBeamName.ImageKey = "FIELD"
            nodeBeamName.SelectedImageKey = "FIELD"
            nodeBeamName.Tag = scopeBeamName
            nodes.Add(nodeBeamName)

            Return nodes
        End Function

        '-------------------------------------------------------------------------------
        ' Group Level Items
        '-------------------------------------------------------------------------------
        Private Function GroupLevelItems() As List(Of TreeNode)
            Dim nodes As New List(Of TreeNode)

            ' polarisation
            Dim scopePolarisation As New ScopePolarisation(GroupData.typPolarisation.Mixed, SQLCriteria.typCompOperator.equals)
            Dim nodePolarisation As New TreeNode(scopePolarisation.Title)
            nodePolarisation.ImageKey = "FIELD"
            nodePolarisation.SelectedImageKey = "FIELD"
            nodePolarisation.Tag = scopePolarisation
            nodes.Add(nodePolarisation)

            ' findings conformity
            Dim scopeFC As New ScopeFindingsConformityWithRR(GroupData.typFindingsConformityWithRR.Favourable, SQLCriteria.typCompOperator.equals)
            Dim nodeFC As New TreeNode(scopeFC.Title)
            nodeFC.ImageKey = "FIELD"
            nodeFC.SelectedImageKey = "FIELD"
            nodeFC.Tag = scopeFC
            nodes.Add(nodeFC)

            ' service class
            Dim scopeServiceClass As New ScopeServiceClass(ServiceClassData.typClass.FSS, SQLCriteria.typCompOperator.contains)
            ' This is the one template that defaults to contains rather than equals.
            Dim nodeServiceClass As New TreeNode(scopeServiceClass.Title)
            nodeServiceClass.ImageKey = "FIELD"
            nodeServiceClass.SelectedImageKey = "FIELD"
            nodeServiceClass.Tag = scopeServiceClass
            nodes.Add(nodeServiceClass)

            Return nodes
        End Function

        '-------------------------------------------------------------------------------
        ' Emission Level Items
        '-------------------------------------------------------------------------------
        Private Function EmissionLevelItems() As List(Of TreeNode)
            Dim nodes As New List(Of TreeNode)

            ' emission type
            Dim scopeEmissionType As New ScopeEmissionType(EmissionData.typCarrier.Digital, SQLCriteria.typCompOperator.equals)
            Dim nodeEmissionType As New TreeNode(scopeEmissionType.Title)
            nodeEmissionType.ImageKey = "FIELD"
            nodeEmissionType.SelectedImageKey = "FIELD"
            nodeEmissionType.Tag = scopeEmissionType
            nodes.Add(nodeEmissionType)

            ' max power
            Dim scopeMaxPower As New ScopeEmissionMaxPowerRange(0, 50, SQLCriteria.typCompOperator.equals)
            ' The power range templates receive 0 and 50 as their two numeric arguments.
            Dim nodeMaxPower As New TreeNode(scopeMaxPower.Title)
            nodeMaxPower.ImageKey = "FIELD"
            nodeMaxPower.SelectedImageKey = "FIELD"
            nodeMaxPower.Tag = scopeMaxPower
            nodes.Add(nodeMaxPower)

            ' min power
            Dim scopeMinPower As New ScopeEmissionMinPowerRange(0, 50, SQLCriteria.typCompOperator.equals)
            Dim nodeMinPower As New TreeNode(scopeMinPower.Title)
            nodeMinPower.ImageKey = "FIELD"
            nodeMinPower.SelectedImageKey = "FIELD"
            nodeMinPower.Tag = scopeMinPower
            nodes.Add(nodeMinPower)

            ' max PSD
            Dim scopeMaxPSD As New ScopeEmissionMaxPSDRange(-50, 0, SQLCriteria.typCompOperator.equals)
            ' The PSD range templates receive -50 and 0, so their default range runs below zero.
            Dim nodeMaxPSD As New TreeNode(scopeMaxPSD.Title)
            nodeMaxPSD.ImageKey = "FIELD"
            nodeMaxPSD.SelectedImageKey = "FIELD"
            nodeMaxPSD.Tag = scopeMaxPSD
            nodes.Add(nodeMaxPSD)

            ' min PSD
            Dim scopeMinPSD As New ScopeEmissionMinPSDRange(-50, 0, SQLCriteria.typCompOperator.equals)
            Dim nodeMinPSD As New TreeNode(scopeMinPSD.Title)
            nodeMinPSD.ImageKey = "FIELD"
            nodeMinPSD.SelectedImageKey = "FIELD"
            nodeMinPSD.Tag = scopeMinPSD
            nodes.Add(nodeMinPSD)

            ' name
            Dim scopeEmissionName As New ScopeEmissionName("", SQLCriteria.typCompOperator.equals)
            Dim nodeEmissionName As New TreeNode(scopeEmissionName.Title)
            nodeEmissionName.ImageKey = "FIELD"
            nodeEmissionName.SelectedImageKey = "FIELD"
            nodeEmissionName.Tag = scopeEmissionName
            nodes.Add(nodeEmissionName)

            ' necessary bandwidth
            Dim scopeNBW As New ScopeEmissionNecessaryBWRange(0, 1000, SQLCriteria.typCompOperator.equals)
            Dim nodeNBW As New TreeNode(scopeNBW.Title)
            nodeNBW.ImageKey = "FIELD"
            nodeNBW.SelectedImageKey = "FIELD"
            nodeNBW.Tag = scopeNBW
            nodes.Add(nodeNBW)

            Return nodes
        End Function

        '-------------------------------------------------------------------------------
        ' Associated Earth Station Level Items
        '-------------------------------------------------------------------------------
        Private Function ESLevelItems() As List(Of TreeNode)
            Dim nodes As New List(Of TreeNode)

            ' type
            Dim scopeES As New ScopeAssociatedEarthStationType(AssociatedEarthStationData.typAssociatedEarthStation.Typical, SQLCriteria.typCompOperator.equals)
            ' Earth-station templates default to the Typical type and the equals operator.
            Dim nodeES As New TreeNode(scopeES.Title)
            nodeES.ImageKey = "FIELD"
            nodeES.SelectedImageKey = "FIELD"
            nodeES.Tag = scopeES
            nodes.Add(nodeES)

            ' gain
            Dim scopeGain As New ScopeAssociatedEarthStationGainRange(0, 50, SQLCriteria.typCompOperator.equals)
            Dim nodeGain As New TreeNode(scopeGain.Title)
            nodeGain.ImageKey = "FIELD"
            nodeGain.SelectedImageKey = "FIELD"
            nodeGain.Tag = scopeGain
            nodes.Add(nodeGain)

            ' name
            Dim scopeName As New ScopeAssociatedEarthStationName("", SQLCriteria.typCompOperator.equals)
            Dim nodeName As New TreeNode(scopeName.Title)
            nodeName.ImageKey = "FIELD"
            nodeName.SelectedImageKey = "FIELD"
            nodeName.Tag = scopeName
            nodes.Add(nodeName)

            Return nodes
        End Function

        '-------------------------------------------------------------------------------
        ' Freq Level Items
        '-------------------------------------------------------------------------------
        Private Function FreqLevelItems() As List(Of TreeNode)
            Dim nodes As New List(Of TreeNode)

            ' range
            Dim scopeFreqRange As New ScopeFrequencyRange(New Frequencies(New List(Of Frequency)(New Frequency() {New Frequency(3400000000L, 4200000000L)}), False, 0L), SQLCriteria.typCompOperator.equals)
            ' The default value is a Frequencies holding a single Frequency built from the two
            ' Long bounds above.
            Dim nodeFreqRange As New TreeNode(scopeFreqRange.Title)
            nodeFreqRange.ImageKey = "FIELD"
            nodeFreqRange.SelectedImageKey = "FIELD"
            nodeFreqRange.Tag = scopeFreqRange
            nodes.Add(nodeFreqRange)

            ' band
            Dim scopeFreqBand As New ScopeFrequencyBand(Options.Options.FreqBands.Bands(0), SQLCriteria.typCompOperator.equals)
            ' Bands(0) needs at least one band in Options.Options.FreqBands when the catalog is
            ' built.
            Dim nodeFreqBand As New TreeNode(scopeFreqBand.Title)
            nodeFreqBand.ImageKey = "FIELD"
            nodeFreqBand.SelectedImageKey = "FIELD"
            nodeFreqBand.Tag = scopeFreqBand
            nodes.Add(nodeFreqBand)

            Return nodes
        End Function
#End Region

        '-------------------------------------------------------------------------------
        ' CAN EDIT
        '-------------------------------------------------------------------------------
        Private Function CanEdit(ByVal node As TreeNode) As Boolean
            ' The test is made on treeOutput's selected node: only a child node whose string Tag
            ' is VALUE or OPERATOR qualifies, so scope roots and ITEM titles are refused.
            If treeOutput.SelectedNode IsNot Nothing AndAlso _
                    treeOutput.SelectedNode.Parent IsNot Nothing AndAlso _
                    treeOutput.SelectedNode.Tag IsNot Nothing AndAlso _
                    TypeOf (treeOutput.SelectedNode.Tag) Is String AndAlso _
                    (DirectCast(treeOutput.SelectedNode.Tag, String) = "VALUE" OrElse DirectCast(treeOutput.SelectedNode.Tag, String) = "OPERATOR") Then
                Return True
            Else
                Return False
            End If
        End Function

#Region "HANDLERS"
        ''' <summary>
        ''' Both trees share UpdateButtons, because toolAdd depends on treeInput's selection while
        ''' toolEdit and toolRemove depend on treeOutput's.
        ''' </summary>
        Private Sub treeInput_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles treeInput.AfterSelect
            UpdateButtons()
        End Sub

        Private Sub treeOutput_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles treeOutput.AfterSelect
            UpdateButtons()
        End Sub

        Private Sub treeOutput_BeforeLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles treeOutput.BeforeLabelEdit
            ' Cancelling here blocks in-place editing of roots and titles, whichever way the edit
            ' is started.
            e.CancelEdit = (Not CanEdit(e.Node))
        End Sub

        Private Sub treeOutput_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles treeOutput.AfterLabelEdit
            ' The Parent check ensures the edited node is a child whose Parent.Tag can hold the
            ' scope.
            If treeOutput.SelectedNode IsNot Nothing AndAlso treeOutput.SelectedNode.Parent IsNot Nothing Then

                ' A Nothing label means the edit was cancelled or left unchanged, so the scope is
                ' not touched.
                If e.Label IsNot Nothing AndAlso TypeOf (treeOutput.SelectedNode.Parent.Tag) Is iScope Then
                    Dim scope As iScope = DirectCast(treeOutput.SelectedNode.Parent.Tag, iScope)

                    ' The child index picks the field: 0 title, 1 operator, 2 value, matching the
                    ' order CreateScopeNode uses.
                    Select Case treeOutput.SelectedNode.Index
                        ' Titles are never edited because CanEdit refuses ITEM nodes.
                        Case 0 ' title

                        Case 1 ' operator
                            ' The root's text is rebuilt from scope.ToString so the summary line
                            ' shows the new operator.
                            scope.typOperator = SQLCriteria.OperatorFromString(e.Label)
                            treeOutput.SelectedNode.Parent.Text = scope.ToString()

                        Case 2 ' value
                            ' For a combo value the selected item object is validated and stored,
                            ' not the label text; if validation fails nothing changes and no
                            ' message is shown.
                            If TypeOf (treeOutput.SelectedNode) Is TreeNodeCombo Then
                                Dim nCombo As TreeNodeCombo = DirectCast(treeOutput.SelectedNode, TreeNodeCombo)
                                Dim message As String = ""
                                If scope.ValidateValue(nCombo.ComboBox.SelectedItem, message) Then
                                    scope.Value = nCombo.ComboBox.SelectedItem
                                    treeOutput.SelectedNode.Parent.Text = scope.ToString()
                                End If
                            Else
                                Dim message As String = ""
                                ' Free-text values go through ValidateValue, which can fill
                                ' message with the reason shown when it fails.
                                If scope.ValidateValue(e.Label, message) Then
                                    scope.Value = e.Label
                                    treeOutput.SelectedNode.Parent.Text = scope.ToString()
                                Else
                                    ' The message text comes from the scope's ValidateValue call.
                                    MessageBox(Me.ParentForm, "ctrlScope.treeOutput_AfterLabelEdit.InvalidValue", _
                                               "Invalid Value", frmMessage.enumMessage.typExclamation, message, _
                                               frmMessage.enumButton.Button1, "OK", "", "", "", False)
                                    ' Cancelling the edit puts the node label back to its previous
                                    ' text, matching the unchanged scope.
                                    e.CancelEdit = True
                                End If
                            End If
                    End Select
                End If

                ' Refreshed after every edit of an output child, whatever the outcome.
                UpdateButtons()
            End If
        End Sub

        Private Sub tool_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles toolAdd.Click, _
                                                                                            toolEdit.Click, _
                                                                                            toolRemove.Click
            ' One handler serves all three buttons; the sender's Name decides which action runs.
            Dim name As String = DirectCast(sender, ToolStripButton).Name
            If name = toolAdd.Name Then
                If treeInput.SelectedNode IsNot Nothing AndAlso TypeOf treeInput.SelectedNode.Tag Is iScope Then
                    ' The selected template is cloned, so the new output node uses what Clone
                    ' returns rather than the tag still held by the catalog node.
                    Dim data As iScope = DirectCast(treeInput.SelectedNode.Tag, iScope).Clone
                    Dim nScope As TreeNode = CreateScopeNode(data)
                    ' Expanding first makes the value child visible so it can be selected and
                    ' edited at once.
                    nScope.ExpandAll()
                    treeOutput.Nodes.Add(nScope)
                    ' Index 2 is the value child, so a new criterion opens straight into editing
                    ' its value; BeforeLabelEdit allows this because that node is tagged VALUE.
                    treeOutput.SelectedNode = nScope.Nodes(2)
                    treeOutput.SelectedNode.EnsureVisible()
                    treeOutput.SelectedNode.BeginEdit()
                End If

            ElseIf name = toolEdit.Name Then
                ' toolEdit is enabled only when CanEdit is true, which requires a selected output
                ' child.
                treeOutput.SelectedNode.BeginEdit()

            ElseIf name = toolRemove.Name Then
                ' toolRemove is enabled only on a scope root, so this removes the whole criterion
                ' along with its three children.
                treeOutput.SelectedNode.Remove()
                ' The removal can change or clear the selection, so the button states are
                ' recomputed.
                UpdateButtons()

            End If
        End Sub
        #End Region

    End Class
