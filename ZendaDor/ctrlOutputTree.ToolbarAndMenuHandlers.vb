' Runs the toolbar and context-menu commands of the output tree control, where each toolbar button
' has a twin menu item. Menu handlers forward to the toolbar handlers, passing the matching
' toolbar control as sender, so the command logic lives only in the toolbar handlers. Those
' handlers pick a branch first by the runtime type of the sender and then by its Name.
' UpdateButtons recomputes every enabled and checked state from the selected node's Tag type, the
' module availability flags, database existence and the current data source, and it runs after
' toolMain_Click and toolSRS_Click finish and whenever the context menu opens. Undo and redo keep
' UNDO_ITEM entries on two stacks, UNDO_COLLECTION and REDO_COLLECTION.
Imports System.ComponentModel
Imports System.IO
Imports WeifenLuo.WinFormsUI.Docking

Partial Public Class ctrlOutputTree
  Inherits System.Windows.Forms.UserControl

  ''' <summary>
  ''' Each command group is first disabled and then re-enabled only when the current selection
  ''' qualifies, so no state left over from an earlier selection survives. Every toolbar button is
  ''' set together with its menu twin, so any change to one must be copied to the other.
  ''' </summary>
  Private Sub UpdateButtons()
    toolEditCopy.Enabled = False
    toolEditClear.Enabled = False
    toolEditExport.Enabled = False
    toolEditSearchData.Enabled = False
    toolEditProperties.Enabled = False
    toolEditSort.Enabled = False

    mnuCopy.Enabled = False
    mnuClear.Enabled = False
    mnuExport.Enabled = False
    mnuEditSearchData.Enabled = False
    mnuEditProperties.Enabled = False
    mnuSort.Enabled = False

    ' The toolbar toggles hold the real state and the menu check marks only copy it, which is why
    ' mnu_Click flips the toolbar toggle rather than the menu item.
    mnuShowLabels.Checked = toolEditShowLabels.Checked
    mnuShowLongFormSearchOutput.Checked = toolEditShowLongForm.Checked

    If Not (tree.SelectedNode Is Nothing) AndAlso TypeOf tree.SelectedNode.Tag Is OutputTreeObjects.SearchResult Then
      toolEditProperties.Enabled = True
      mnuEditProperties.Enabled = True
    End If

    If Not (tree.SelectedNode Is Nothing) AndAlso TypeOf tree.SelectedNode.Tag Is OutputTreeObjects.SearchResult Then
      toolEditSearchData.Enabled = True
      mnuEditSearchData.Enabled = True
      toolEditCopy.Enabled = True
      mnuCopy.Enabled = True
      ' Export, clear and sort need the SearchResult node to have child nodes, so a result without
      ' children offers only copy, search data and properties.
      If tree.SelectedNode.Nodes.Count > 0 Then
        toolEditExport.Enabled = True
        mnuExport.Enabled = True
        toolEditClear.Enabled = True
        mnuClear.Enabled = True
        toolEditSort.Enabled = True
        mnuSort.Enabled = True
      End If
    End If

    ' Undo and redo states depend only on the two stacks, not on what is selected.
    UpdateUndoRedoButtons()

    toolUCSNetwork.Enabled = False
    mnuUCSDataSummary.Enabled = False
    toolUCSTLE.Enabled = False
    mnuUCSTLE.Enabled = False
    If Not tree.SelectedNode Is Nothing AndAlso TypeOf tree.SelectedNode.Tag Is OutputTreeObjects.SearchResult Then
      toolUCSNetwork.Enabled = MODULE_SATELLITE.Available
      mnuUCSDataSummary.Enabled = MODULE_SATELLITE.Available
      ' The UCS TLE command also needs the Tag to be an OutputItem and DB_SPACETRACK to exist, on
      ' top of MODULE_SATELLITE being available.
      If TypeOf tree.SelectedNode.Tag Is OutputTreeObjects.OutputItem Then
        toolUCSTLE.Enabled = MODULE_SATELLITE.Available AndAlso DB_SPACETRACK.Exists
        mnuUCSTLE.Enabled = toolUCSTLE.Enabled
      End If
    End If

    toolSNLBNetwork.Enabled = False
    mnuSNLBDataSummary.Enabled = False
    If Not tree.SelectedNode Is Nothing AndAlso TypeOf tree.SelectedNode.Tag Is OutputTreeObjects.SearchResult Then
      toolSNLBNetwork.Enabled = MODULE_SNL.Available
      mnuSNLBDataSummary.Enabled = MODULE_SNL.Available
    End If

    toolSNLCNetwork.Enabled = False
    mnuSNLCDataSummary.Enabled = False
    If Not tree.SelectedNode Is Nothing AndAlso TypeOf tree.SelectedNode.Tag Is OutputTreeObjects.SearchResult Then
      toolSNLCNetwork.Enabled = MODULE_SNL.Available
      mnuSNLCDataSummary.Enabled = MODULE_SNL.Available
    End If


    ' blnPopulate is True only when the data source's schema key is present both in
    ' FilingData.exportTables and in PATH_AP4. It does not depend on the selection, so the DB edit
    ' toggle can be enabled even when no node is selected, while export and remove also need an
    ' OutputItem selection.
    Dim blnPopulate As Boolean = FilingData.exportTables.ContainsKey(objDataSource.SCHEMAKEY) AndAlso PATH_AP4.ContainsKey(objDataSource.SCHEMAKEY)

    toolSRSBeam.Enabled = False
    toolSRSSNLB.Enabled = False
    toolSRSArt5.Enabled = False
    toolSRSFreq.Enabled = False
    toolSRSExport.Enabled = False
    toolSRSRemove.Enabled = False
    toolSRSAntenna.Enabled = False
    toolSRSAnalysisPFDDown.Enabled = False
    toolSRSAnalysisCI.Enabled = False
    toolSRSAnalysisAP30B_A4.Enabled = False
    toolSRSAnalysisAP8.Enabled = False

    mnuSRSBeam.Enabled = False
    mnuSRSSNLB.Enabled = False
    mnuSRSArt5.Enabled = False
    mnuSRSFreq.Enabled = False
    mnuSRSExport.Enabled = False
    mnuSRSAntenna.Enabled = False
    mnuSRSRemove.Enabled = False
    mnuSRSAnalysisPFDDown.Enabled = False
    mnuSRSAnalysisCI.Enabled = False
    mnuSRSAnalysisAP30B_A4.Enabled = False
    mnuSRSAnalysisAP8.Enabled = False

    toolSRSDBEdit.Enabled = blnPopulate
    mnuSRSDBEdit.Enabled = blnPopulate
    ' The check mark shows objDataSource.blnEditable but is forced off whenever the schema cannot
    ' be populated, even if the flag is still True.
    toolSRSDBEdit.Checked = blnPopulate AndAlso objDataSource.blnEditable
    mnuSRSDBEdit.Checked = blnPopulate AndAlso objDataSource.blnEditable
    ' The SRS analysis and output commands apply only to an OutputItem node, and each one is gated
    ' by its own module's Available flag.
    If Not tree.SelectedNode Is Nothing AndAlso TypeOf tree.SelectedNode.Tag Is OutputTreeObjects.OutputItem Then
      toolSRSAnalysisPFDDown.Enabled = MODULE_PFD.Available
      mnuSRSAnalysisPFDDown.Enabled = MODULE_PFD.Available
      toolSRSAnalysisCI.Enabled = MODULE_CI.Available
      mnuSRSAnalysisCI.Enabled = MODULE_CI.Available
      toolSRSAnalysisAP8.Enabled = MODULE_AP8.Available
      mnuSRSAnalysisAP8.Enabled = MODULE_AP8.Available
      toolSRSAnalysisAP30B_A4.Enabled = MODULE_AP30B_A4.Available
      mnuSRSAnalysisAP30B_A4.Enabled = MODULE_AP30B_A4.Available

      toolSRSBeam.Enabled = MODULE_BEAMV.Available
      mnuSRSBeam.Enabled = MODULE_BEAMV.Available
      toolSRSFreq.Enabled = MODULE_FREQ.Available
      mnuSRSFreq.Enabled = MODULE_FREQ.Available
      toolSRSAntenna.Enabled = MODULE_ANTENNA.Available
      mnuSRSAntenna.Enabled = MODULE_ANTENNA.Available
      ' SNLB also needs the file at Options.Options.SNLPartBLocation to exist on disk, and the
      ' file is checked again on every update, so the button follows the file appearing or
      ' disappearing.
      toolSRSSNLB.Enabled = MODULE_SNL.Available AndAlso IO.File.Exists(Options.Options.SNLPartBLocation)
      mnuSRSSNLB.Enabled = MODULE_SNL.Available AndAlso IO.File.Exists(Options.Options.SNLPartBLocation)
      toolSRSArt5.Enabled = DB_ART5.Exists
      mnuSRSArt5.Enabled = DB_ART5.Exists

      toolSRSExport.Enabled = blnPopulate
      mnuSRSExport.Enabled = toolSRSExport.Enabled
      ' Remove needs both a schema that can be populated and a data source that is switched to
      ' editable.
      toolSRSRemove.Enabled = blnPopulate AndAlso objDataSource.blnEditable
      mnuSRSRemove.Enabled = blnPopulate AndAlso objDataSource.blnEditable
    End If

    toolSpaceTrackUCS.Enabled = False
    mnuSpaceTrackUCS.Enabled = False
    toolSpaceTrackTLE.Enabled = False
    mnuSpaceTrackTLE.Enabled = False
    ' The SpaceTrack commands also need an OutputItem selection, and the UCS one additionally
    ' needs DB_UCS to exist.
    If Not tree.SelectedNode Is Nothing AndAlso TypeOf tree.SelectedNode.Tag Is OutputTreeObjects.OutputItem Then
      toolSpaceTrackTLE.Enabled = MODULE_SATELLITE.Available
      mnuSpaceTrackTLE.Enabled = MODULE_SATELLITE.Available
      toolSpaceTrackUCS.Enabled = MODULE_SATELLITE.Available AndAlso DB_UCS.Exists
      mnuSpaceTrackUCS.Enabled = toolSpaceTrackUCS.Enabled
    End If

    toolArt5Summary.Enabled = False
    mnuArt5Summary.Enabled = False
    toolArt5SummaryFiltered.Enabled = False
    mnuArt5SummaryFiltered.Enabled = False
    ' The Art5 summaries do not depend on the selection, only on whether DB_ART5 exists, and the
    ' menu items and the filtered variant copy the toolbar button's state.
    toolArt5Summary.Enabled = DB_ART5.Exists
    mnuArt5Summary.Enabled = toolArt5Summary.Enabled
    toolArt5SummaryFiltered.Enabled = toolArt5Summary.Enabled
    mnuArt5SummaryFiltered.Enabled = toolArt5Summary.Enabled

  End Sub

  ''' <summary>
  ''' Peek reads the top entry without removing it, so the caption names the action that would be
  ''' undone. For example, after a Sort and then a Clear the button reads "Undo Clear", and the bare
  ''' caption with the button disabled is shown when the stack is empty.
  ''' </summary>
  Private Sub UpdateUndoRedoButtons()
    If UNDO_COLLECTION.Count > 0 Then
      toolEditUndo.Text = "Undo " + UNDO_COLLECTION.Peek.action
      mnuUndo.Text = toolEditUndo.Text
      toolEditUndo.Enabled = True
      mnuUndo.Enabled = True
    Else
      toolEditUndo.Text = "Undo"
      mnuUndo.Text = "Undo"
      toolEditUndo.Enabled = False
      mnuUndo.Enabled = False
    End If

    If REDO_COLLECTION.Count > 0 Then
      toolEditRedo.Text = "Redo " + REDO_COLLECTION.Peek.action
      mnuRedo.Text = toolEditRedo.Text
      toolEditRedo.Enabled = True
      mnuRedo.Enabled = True
    Else
      toolEditRedo.Text = "Redo"
      mnuRedo.Text = toolEditRedo.Text
      toolEditRedo.Enabled = False
      mnuRedo.Enabled = False
    End If
  End Sub

  ''' <summary>
  ''' Menu handlers call this with a toolbar control as sender and Nothing for e, so no branch may
  ''' read e. The final UpdateButtons call brings every button up to date with whatever the command
  ''' changed.
  ''' </summary>
  Private Sub toolMain_Click(ByVal sender As Object, ByVal e As EventArgs) Handles toolEditSort.Click, toolEditProperties.Click, toolEditExport.ButtonClick, toolEditExportCSV.Click, toolEditExportText.Click, toolEditShowLongForm.Click, toolEditShowLabels.Click, toolEditSearchData.Click, toolEditClear.Click, toolEditCopy.Click, toolEditRedo.Click, toolEditUndo.Click
    If TypeOf sender Is System.Windows.Forms.ToolStripButton Then
      Select Case DirectCast(sender, System.Windows.Forms.ToolStripButton).Name
        Case toolEditUndo.Name
          If UNDO_COLLECTION.Count > 0 Then
            ' The current tree is captured into the redo stack under the same action label before
            ' PopulateTree overwrites it, and reversing these steps would lose the state being
            ' left. Re-labelling starts at tree.Nodes(0), so the restored tree must have at least
            ' one root node.
            Dim tmp As UNDO_ITEM = UNDO_COLLECTION.Pop
            REDO_COLLECTION.Push(New UNDO_ITEM(tmp.action, New TreeViewData(tree)))
            UpdateUndoRedoButtons()
            tmp.data.PopulateTree(tree)
            RecLabels(tree.Nodes(0), toolEditShowLabels.Checked)
          End If
        Case toolEditRedo.Name
          If REDO_COLLECTION.Count > 0 Then
            Dim tmp As UNDO_ITEM = REDO_COLLECTION.Pop
            ' Redo mirrors undo with the stacks swapped: the current tree goes onto the undo stack
            ' before the popped snapshot is restored.
            UNDO_COLLECTION.Push(New UNDO_ITEM(tmp.action, New TreeViewData(tree)))
            UpdateUndoRedoButtons()
            tmp.data.PopulateTree(tree)
            RecLabels(tree.Nodes(0), toolEditShowLabels.Checked)
          End If
        Case toolEditCopy.Name
          If Not (tree.SelectedNode Is Nothing) AndAlso TypeOf tree.SelectedNode.Tag Is OutputTreeObjects.SearchResult Then
            Dim lstStrings As New List(Of String)
            ' RecCopyBranch collects lines for the selected branch using a tab separator and the
            ' current label setting, and the lines are joined with newlines into Unicode clipboard
            ' text.
            RecCopyBranch(tree.SelectedNode, lstStrings, toolEditShowLabels.Checked, vbTab, 0, True)
            Clipboard.SetText(Join(lstStrings.ToArray, vbNewLine), TextDataFormat.UnicodeText)
          End If
        Case toolEditClear.Name
          If Not (tree.SelectedNode Is Nothing) AndAlso TypeOf tree.SelectedNode.Tag Is OutputTreeObjects.SearchResult Then
            ' The undo entry labelled "Clear" is added before anything changes. The node's image
            ' keys are then reset from its Tag, treated as a TreeItem, so the icon matches the
            ' emptied result.
            AddUndoOperation("Clear", Nothing)
            DirectCast(tree.SelectedNode.Tag, OutputTreeObjects.SearchResult).Clear()
            tree.SelectedNode.Nodes.Clear()
            tree.SelectedNode.ImageKey = DirectCast(tree.SelectedNode.Tag, TreeItem).ImageKey
            tree.SelectedNode.SelectedImageKey = DirectCast(tree.SelectedNode.Tag, TreeItem).SelectedImageKey
          End If
        Case toolEditExport.Name
          ' The main part of the Export button defaults to text export by re-entering this handler
          ' with the text menu item as sender.
          toolMain_Click(toolEditExportText, Nothing)
        Case toolEditSearchData.Name
          ' The search dialog opens only after objDataSource.Exists succeeds, and it is seeded
          ' with the selected result's Search. OK runs the edited search against the selected node
          ' through OnPerformSearch, while Yes raises OnAddSearch with a Clone of the dialog's
          ' data.
          If objDataSource.Exists(Me.ParentForm, True) Then
            Dim sr As OutputTreeObjects.SearchResult = DirectCast(tree.SelectedNode.Tag, OutputTreeObjects.SearchResult)
            Using frmS As New frmSearch
              Call frmS.Initialize(objDataSource.SCHEMAKEY, sr.Search, True, True, True, True)
              Dim ans As System.Windows.Forms.DialogResult = frmS.ShowDialog
              If ans = Windows.Forms.DialogResult.OK Then
                Dim sn As New SearchTreeObjects.SearchItem
                sn.Data = frmS.Data
                Me.OnPerformSearch(New PerformSearchEventArgs(tree.SelectedNode, sn))
              ElseIf ans = Windows.Forms.DialogResult.Yes Then
                Dim srch As SQL.Search = frmS.Data.Clone
                Me.OnAddSearch(New SearchEventArgs(srch))
              End If
            End Using
          End If
        Case toolEditShowLabels.Name
          ' BeginUpdate and EndUpdate stop redrawing while every node below the root is changed
          ' recursively, and the toggle's Checked value is read after the click has already
          ' flipped it.
          tree.BeginUpdate()
          RecLabels(tree.Nodes(0), toolEditShowLabels.Checked)
          tree.EndUpdate()
        Case toolEditShowLongForm.Name
          tree.BeginUpdate()
          RecLongForm(tree.Nodes(0), toolEditShowLongForm.Checked)
          tree.EndUpdate()
        Case toolEditProperties.Name
          Using frmP As New frmProperties
            ' The dialog is used only when the control sits on a frmDock and Initialize returns
            ' True. On OK the node's Tag and Text are replaced, and a DataSourceItem result also
            ' becomes objDataSource, so later schema-key checks in UpdateButtons use the new
            ' source.
            If TypeOf Me.ParentForm Is frmDock AndAlso frmP.Initialize(tree.SelectedNode, objDataSource.SCHEMAKEY, DirectCast(Me.ParentForm, frmDock).DockPanel) Then
              If frmP.ShowDialog = Windows.Forms.DialogResult.OK Then
                tree.SelectedNode.Tag = frmP.Result
                tree.SelectedNode.Text = frmP.Result.ToString
                If TypeOf frmP.Result Is OutputTreeObjects.DataSourceItem Then
                  objDataSource = DirectCast(frmP.Result, OutputTreeObjects.DataSourceItem)
                End If
              End If
            End If
          End Using
        Case toolEditSort.Name
          If Not (tree.SelectedNode Is Nothing) AndAlso TypeOf tree.SelectedNode.Tag Is OutputTreeObjects.SearchResult Then
            Using frmS As New frmSort
              Call frmS.Initialize(DirectCast(tree.SelectedNode.Tag, OutputTreeObjects.SearchResult))
              If frmS.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' The undo entry is added only after the user confirms the sort, so cancelling the
                ' dialog leaves the undo stack unchanged.
                AddUndoOperation("Sort", Nothing)
                ReSortOutput(tree.SelectedNode, frmS.Data)
              End If
            End Using
          End If
      End Select
    ElseIf TypeOf sender Is ToolStripSplitButton Then
      ' Pressing the main part of a split button raises ButtonClick with the split button itself
      ' as sender, which lands here and is routed to text export.
      Select Case DirectCast(sender, ToolStripSplitButton).Name
        Case toolEditExport.Name
          toolMain_Click(toolEditExportText, Nothing)
      End Select
    ElseIf TypeOf sender Is ToolStripMenuItem Then
      Select Case DirectCast(sender, ToolStripMenuItem).Name
        Case toolEditExportText.Name
          Dim lstStrings As New List(Of String)
          ' Text export separates columns with a tab, and the CSV branch uses the current
          ' culture's list separator, for example a semicolon in cultures that write decimals with
          ' a comma. The writer is closed by the Using block before OpenLink opens the file, and
          ' the file is opened only when the control is hosted on a frmDock.
          RecCopyBranchTabular(tree.SelectedNode, lstStrings, True, vbTab, Nothing, 0, 0)
          Dim file As IO.FileInfo = FileOperations.FileOperations.ConstructOutputFileName("Database Output", "txt", True, Nothing)
          Using FILE_TEXT As New StreamWriter(file.FullName)
            FILE_TEXT.Write(Join(lstStrings.ToArray, vbNewLine))
          End Using
          If TypeOf Me.ParentForm Is frmDock Then OpenLink(Me.ParentForm, file.FullName)
        Case toolEditExportCSV.Name
          Dim lstStrings As New List(Of String)
          RecCopyBranchTabular(tree.SelectedNode, lstStrings, True, Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator, Nothing, 0, 0)
          Dim file As IO.FileInfo = FileOperations.FileOperations.ConstructOutputFileName("Database Output", "csv", True, Nothing)
          Using FILE_TEXT As New StreamWriter(file.FullName)
            FILE_TEXT.Write(Join(lstStrings.ToArray, vbNewLine))
          End Using
          If TypeOf Me.ParentForm Is frmDock Then OpenLink(Me.ParentForm, file.FullName)
      End Select
    End If

    UpdateButtons()
  End Sub

  ''' <summary>
  ''' The selection may have changed since the last update, so states are refreshed just before the
  ''' context menu is shown.
  ''' </summary>
  Private Sub context_Opening(sender As Object, e As CancelEventArgs) Handles context.Opening
    UpdateButtons()
  End Sub
  ''' <summary>
  ''' Each menu item is forwarded to its toolbar twin so the behaviour exists only once. For the two
  ''' toggles, the toolbar button's Checked value is flipped first, because toolMain_Click reads
  ''' that value, and UpdateButtons then copies it back to the menu check mark.
  ''' </summary>
  Private Sub mnu_Click(sender As Object, e As EventArgs) Handles mnuSort.Click, mnuEditProperties.Click, mnuExportCSV.Click, mnuExportText.Click, mnuShowLongFormSearchOutput.Click, mnuShowLabels.Click, mnuEditSearchData.Click, mnuClear.Click, mnuCopy.Click, mnuUndo.Click, mnuRedo.Click
    Select Case CType(sender, ToolStripMenuItem).Name
      Case mnuUndo.Name
        toolMain_Click(toolEditUndo, Nothing)
      Case mnuRedo.Name
        toolMain_Click(toolEditRedo, Nothing)
      Case mnuCopy.Name
        toolMain_Click(toolEditCopy, Nothing)
      Case mnuClear.Name
        toolMain_Click(toolEditClear, Nothing)
      Case mnuSort.Name
        toolMain_Click(toolEditSort, Nothing)
      Case mnuEditSearchData.Name
        toolMain_Click(toolEditSearchData, Nothing)
      Case mnuEditProperties.Name
        toolMain_Click(toolEditProperties, Nothing)
      Case mnuExportText.Name
        toolMain_Click(toolEditExportText, Nothing)
      Case mnuExportCSV.Name
        toolMain_Click(toolEditExportCSV, Nothing)
      Case mnuShowLabels.Name
        toolEditShowLabels.Checked = Not toolEditShowLabels.Checked
        toolMain_Click(toolEditShowLabels, Nothing)
      Case mnuShowLongFormSearchOutput.Name
        toolEditShowLongForm.Checked = Not toolEditShowLongForm.Checked
        toolMain_Click(toolEditShowLongForm, Nothing)
    End Select

  End Sub

  ''' <summary>
  ''' Each summary command raises its event with criteria built from the selected node, but only
  ''' after objDataSource.Exists succeeds. Every control handled here must be a ToolStripButton, or
  ''' the DirectCast throws. Unlike the other toolbar handlers, this one does not call
  ''' UpdateButtons.
  ''' </summary>
  Private Sub toolSNL_Click(ByVal sender As Object, ByVal e As EventArgs) Handles toolSNLBIUNetwork.Click, toolSNLSUSNetwork.Click, toolSNLRes40Network.Click, toolArt5SummaryFiltered.Click, toolArt5Summary.Click, toolSNLBNetwork.Click, toolSNLCNetwork.Click
    Select Case DirectCast(sender, System.Windows.Forms.ToolStripButton).Name
      Case toolSNLBNetwork.Name
        If objDataSource.Exists(Me.ParentForm, True) Then
          OnSNLBDataSummary(New CriteriaEventArgs(CriteriaFromTreeNode(tree.SelectedNode)))
        End If
      Case toolSNLCNetwork.Name
        If objDataSource.Exists(Me.ParentForm, True) Then
          OnSNLCDataSummary(New CriteriaEventArgs(CriteriaFromTreeNode(tree.SelectedNode)))
        End If
      Case toolSNLBIUNetwork.Name
        If objDataSource.Exists(Me.ParentForm, True) Then
          OnSNLBIUDataSummary(New CriteriaEventArgs(CriteriaFromTreeNode(tree.SelectedNode)))
        End If
      Case toolSNLSUSNetwork.Name
        If objDataSource.Exists(Me.ParentForm, True) Then
          OnSNLSUSDataSummary(New CriteriaEventArgs(CriteriaFromTreeNode(tree.SelectedNode)))
        End If
      Case toolSNLRes40Network.Name
        If objDataSource.Exists(Me.ParentForm, True) Then
          OnSNLRes40DataSummary(New CriteriaEventArgs(CriteriaFromTreeNode(tree.SelectedNode)))
        End If
      Case toolArt5SummaryFiltered.Name
        If objDataSource.Exists(Me.ParentForm, True) Then
          OnArt5SummaryFiltered(New CriteriaEventArgs(CriteriaFromTreeNode(tree.SelectedNode)))
        End If
      Case toolArt5Summary.Name
        If objDataSource.Exists(Me.ParentForm, True) Then
          OnArt5Summary(New CriteriaEventArgs(CriteriaFromTreeNode(tree.SelectedNode)))
        End If
    End Select
  End Sub

  ''' <summary>
  ''' Forwards each summary menu item to toolSNL_Click with the matching toolbar button as sender.
  ''' </summary>
  Private Sub mnuSNLDataSummary_Click(sender As Object, e As EventArgs) Handles mnuArt5SummaryFiltered.Click, mnuArt5Summary.Click, mnuSNLCDataSummary.Click, mnuSNLBDataSummary.Click, mnuSNLBIUDataSummary.Click, mnuSNLSUSDataSummary.Click, mnuSNLRes40DataSummary.Click
    Select Case DirectCast(sender, System.Windows.Forms.ToolStripMenuItem).Name
      Case mnuSNLBDataSummary.Name
        toolSNL_Click(toolSNLBNetwork, Nothing)
      Case mnuSNLCDataSummary.Name
        toolSNL_Click(toolSNLCNetwork, Nothing)
      Case mnuSNLBIUDataSummary.Name
        toolSNL_Click(toolSNLBIUNetwork, Nothing)
      Case mnuSNLSUSDataSummary.Name
        toolSNL_Click(toolSNLSUSNetwork, Nothing)
      Case mnuSNLRes40DataSummary.Name
        toolSNL_Click(toolSNLRes40Network, Nothing)
      Case mnuArt5SummaryFiltered.Name
        toolSNL_Click(toolArt5SummaryFiltered, Nothing)
      Case mnuArt5Summary.Name
        toolSNL_Click(toolArt5Summary, Nothing)
    End Select
  End Sub
  ''' <summary>
  ''' Uses the same type-then-name dispatch as toolMain_Click: the main part of a split button
  ''' arrives as a ToolStripSplitButton, and its drop-down entries arrive as ToolStripMenuItem. The
  ''' main part of Export behaves the same as Export New.
  ''' </summary>
  Private Sub toolSRS_Click(ByVal sender As Object, ByVal e As EventArgs) Handles toolSRSDBEdit.Click, toolSRSRemove.Click, toolSRSFreq.ButtonClick, toolSRSAntenna.ButtonClick, toolSRSBeam.ButtonClick, toolSRSExportExisting.Click, toolSRSArt5.Click, toolSRSSNLB.Click, toolSRSExportNew.Click, toolSRSExport.ButtonClick
    If TypeOf sender Is ToolStripButton Then
      Select Case DirectCast(sender, System.Windows.Forms.ToolStripButton).Name
        Case toolSRSSNLB.Name
          If objDataSource.Exists(Me.ParentForm, True) Then
            OnSRSSNLBOutput(New CriteriaEventArgs(CriteriaFromTreeNode(tree.SelectedNode)))
          End If
        Case toolSRSArt5.Name
          If objDataSource.Exists(Me.ParentForm, True) Then
            OnSRSArt5Output(New CriteriaEventArgs(CriteriaFromTreeNode(tree.SelectedNode)))
          End If
        Case toolSRSDBEdit.Name
          ' The button's Checked state is copied into objDataSource.blnEditable, and the
          ' UpdateButtons call at the end then enables or disables Remove to match.
          objDataSource.blnEditable = toolSRSDBEdit.Checked
        Case toolSRSRemove.Name
          OnSRSRemove(New CriteriaEventArgs(CriteriaFromTreeNode(tree.SelectedNode)))
      End Select
    ElseIf TypeOf sender Is ToolStripSplitButton Then
      Select Case DirectCast(sender, System.Windows.Forms.ToolStripSplitButton).Name
        Case toolSRSExport.Name
          If objDataSource.Exists(Me.ParentForm, True) Then
            OnSRSExportNew(New CriteriaEventArgs(CriteriaFromTreeNode(tree.SelectedNode)))
          End If
        Case toolSRSBeam.Name
          If objDataSource.Exists(Me.ParentForm, True) Then
            ' Beam, frequency and antenna output pass FormEventArgs with criteria from the
            ' selected node and Nothing as the second argument.
            OnSRSBeamOutput(New FormEventArgs(CriteriaFromTreeNode(tree.SelectedNode), Nothing))
          End If
        Case toolSRSFreq.Name
          If objDataSource.Exists(Me.ParentForm, True) Then
            OnSRSFreqOutput(New FormEventArgs(CriteriaFromTreeNode(tree.SelectedNode), Nothing))
          End If
        Case toolSRSAntenna.Name
          If objDataSource.Exists(Me.ParentForm, True) Then
            OnSRSAntennaOutput(New FormEventArgs(CriteriaFromTreeNode(tree.SelectedNode), Nothing))
          End If
      End Select
    ElseIf TypeOf sender Is ToolStripMenuItem Then
      Select Case DirectCast(sender, System.Windows.Forms.ToolStripMenuItem).Name
        Case toolSRSExportNew.Name
          If objDataSource.Exists(Me.ParentForm, True) Then
            OnSRSExportNew(New CriteriaEventArgs(CriteriaFromTreeNode(tree.SelectedNode)))
          End If
        Case toolSRSExportExisting.Name
          If objDataSource.Exists(Me.ParentForm, True) Then
            OnSRSExportExisting(New CriteriaEventArgs(CriteriaFromTreeNode(tree.SelectedNode)))
          End If
      End Select
    End If
    UpdateButtons()
  End Sub
  ''' <summary>
  ''' Forwards to toolSRS_Click. For DB edit, the toolbar check is flipped first because
  ''' toolSRS_Click copies that value into the data source.
  ''' </summary>
  Private Sub mnuSRS_Click(sender As Object, e As EventArgs) Handles mnuSRSArt5.Click, mnuSRSSNLB.Click, mnuSRSDBEdit.Click, mnuSRSRemove.Click, mnuSRSExportExisting.Click, mnuSRSExportNew.Click
    Select Case DirectCast(sender, System.Windows.Forms.ToolStripMenuItem).Name
      Case mnuSRSSNLB.Name
        toolSRS_Click(toolSRSSNLB, Nothing)
      Case mnuSRSArt5.Name
        toolSRS_Click(toolSRSArt5, Nothing)
      Case mnuSRSExportNew.Name
        toolSRS_Click(toolSRSExportNew, Nothing)
      Case mnuSRSExportExisting.Name
        toolSRS_Click(toolSRSExportExisting, Nothing)
      Case mnuSRSRemove.Name
        toolSRS_Click(toolSRSRemove, Nothing)
      Case mnuSRSDBEdit.Name
        toolSRSDBEdit.Checked = Not toolSRSDBEdit.Checked
        toolSRS_Click(toolSRSDBEdit, Nothing)
    End Select

  End Sub


End Class
