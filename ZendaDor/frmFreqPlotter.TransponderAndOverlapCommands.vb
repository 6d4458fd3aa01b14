' Handles the frequency plotter's commands for transponders and overlap exports, and builds the
' frequency search used to load data. Commands for a whole diagram act on the selected Diagram,
' and commands for one transponder act on the selected Transponder. Context-menu items forward to
' the toolbar handler, so each action is written only once. After a change to a diagram's
' transponder set, the code sorts the data, regenerates the merged view if it is shown, rebuilds
' that diagram's tree branch, regenerates overlaps and redraws. FindDiagram maps a transponder
' back to its diagram and reports whether it belongs to the merged view, which disables editing.
Option Explicit On
Imports ZendaDor.ctrlFreqPlot
Partial Public Class frmFreqPlotter
    Inherits frmDock
#Region "Menu Commands:Transponder(s)"
    ''' <summary>
    ''' One handler for every diagram-level transponder menu item, dispatched on the sender's Name.
    ''' Each branch changes the selected diagram's transponders, and the plot is redrawn once at the
    ''' end, whichever branch ran.
    ''' </summary>
    Private Sub mnuTransponders_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuTranspondersAdd.Click, _
    mnuTranspondersClear.Click, _
    mnuTranspondersHideNames.Click, _
    mnuTranspondersShowNames.Click, _
    mnuTranspondersShowAll.Click, _
    mnuTranspondersDownlink.Click, _
    mnuTranspondersUplink.Click, _
    mnuTranspondersExportCSV.Click, _
    mnuTranspondersExportText.Click, _
    mnuTranspondersImport.Click, _
    mnuTranspondersAddSet.Click, _
    mnuTranspondersFreqLabelsNone.Click, _
    mnuTranspondersFreqLabelsMaxMin.Click, _
    mnuTranspondersFreqLabelsAssBW.Click, _
    mnuTranspondersPosAuto.Click, _
    mnuTranspondersPosDown.Click, _
    mnuTranspondersPosUp.Click

        ' Without a selected Diagram nothing is changed or redrawn, but the diagram buttons below
        ' are still refreshed.
        If Not Me.plot.SelectedObject Is Nothing AndAlso TypeOf (Me.plot.SelectedObject) Is Diagram Then

            Dim objDiagram As Diagram = Me.plot.SelectedObject
            ' Comparing names lets one Select Case serve all the menu items; a new item must be
            ' added both to Handles and here, or its click does nothing.
            Select Case DirectCast(sender, ToolStripMenuItem).Name
                Case Me.mnuTranspondersAdd.Name
                    'Add Transponder
                    Using frmAdd As New frmEditTransponder
                        ' The dialog is seeded with a blank transponder, and what gets added is
                        ' whatever frmAdd.Transponder returns after OK.
                        Dim newTransponder As New Transponder
                        frmAdd.Initialize(newTransponder, "Add Transponder")
                        If frmAdd.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                            'Now add this transponder to the diagram
                            objDiagram.Data.Add(frmAdd.Transponder)
                            ' Data is kept sorted after every insert. Merged is rebuilt only while
                            ' the merged view is shown, because it is derived from Data.
                            objDiagram.Data.Sort()
                            If objDiagram.blnShowMerged Then objDiagram.GenerateMerge()
                            ' DiagramToNode builds a fresh branch; only its children are moved
                            ' under the existing diagram node, so that node keeps its place in the
                            ' tree.
                            Dim objTreeNode As TreeNode = Me.DiagramToNode(objDiagram, True)
                            ' The diagram node is found by the diagram's index in plot.Data, so
                            ' the root's child nodes must stay in the same order as plot.Data.
                            Dim nodeDiagram As TreeNode = Me.tree.Nodes(0).Nodes(plot.Data.IndexOf(objDiagram))
                            nodeDiagram.Nodes.Clear()
                            For Each tn As TreeNode In objTreeNode.Nodes
                                nodeDiagram.Nodes.Add(tn)
                            Next
                            ' Overlaps are recomputed because the transponder set has changed.
                            Me.GenerateOverlaps()
                        End If
                    End Using
                Case Me.mnuTranspondersAddSet.Name
                    Using frmAdd As New frmAddTransponderSet
                        frmAdd.Initialize()

                        If frmAdd.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                            ' The whole set is appended before one sort, rather than sorting after
                            ' each transponder.
                            objDiagram.Data.AddRange(frmAdd.Data)
                            objDiagram.Data.Sort()
                            If objDiagram.blnShowMerged Then objDiagram.GenerateMerge()
                            Dim objTreeNode As TreeNode = Me.DiagramToNode(objDiagram, True)
                            Dim nodeDiagram As TreeNode = Me.tree.Nodes(0).Nodes(plot.Data.IndexOf(objDiagram))
                            nodeDiagram.Nodes.Clear()
                            For Each tn As TreeNode In objTreeNode.Nodes
                                nodeDiagram.Nodes.Add(tn)
                            Next
                            Me.GenerateOverlaps()
                        End If
                    End Using
                Case Me.mnuTranspondersImport.Name
                    ' An empty import skips the update entirely; the plot is still redrawn below.
                    Dim lstTransponders = Me.ImportTranspondersFromFile()
                    ' The steps below are the same as for Add, applied to the whole imported list
                    ' at once.
                    If lstTransponders.Count > 0 Then
                        objDiagram.Data.AddRange(lstTransponders)
                        objDiagram.Data.Sort()
                        If objDiagram.blnShowMerged Then objDiagram.GenerateMerge()
                        Dim objTreeNode As TreeNode = Me.DiagramToNode(objDiagram, True)
                        Dim nodeDiagram As TreeNode = Me.tree.Nodes(0).Nodes(plot.Data.IndexOf(objDiagram))
                        nodeDiagram.Nodes.Clear()
                        For Each tn As TreeNode In objTreeNode.Nodes
                            nodeDiagram.Nodes.Add(tn)
                        Next
                        Me.GenerateOverlaps()
                    End If
                Case Me.mnuTranspondersExportText.Name
                    ' Writes a tab-separated export to a constructed output file and then opens
                    ' that file with OpenLink.
                    Dim fiOutput = FileOperations.FileOperations.ConstructOutputFileName("Freq Plotter", "txt", True, Nothing)
                    Using sw As New System.IO.StreamWriter(fiOutput.FullName)
                        sw.Write(Me.ExportTranspondersToFile(objDiagram, vbTab))
                    End Using
                    OpenLink(Me, fiOutput.FullName)
                Case Me.mnuTranspondersExportCSV.Name
                    Dim fiOutput = FileOperations.FileOperations.ConstructOutputFileName("Freq Plotter", "csv", True, Nothing)
                    Using sw As New System.IO.StreamWriter(fiOutput.FullName)
                        ' The CSV separator follows the current culture's list separator, for
                        ' example ";" in cultures that use a comma as the decimal mark, so the
                        ' file opens correctly in spreadsheets on that machine.
                        sw.Write(Me.ExportTranspondersToFile(objDiagram, System.Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator))
                    End Using
                    OpenLink(Me, fiOutput.FullName)
                Case Me.mnuTranspondersClear.Name
                    'Clear the data associated with the current diagram
                    Dim intIndex = Me.plot.Data().IndexOf(objDiagram)
                    ' Clears the diagram's own transponders and then rebuilds its tree branch,
                    ' which leaves the diagram node with no children.
                    objDiagram.Data.Clear()
                    ' Merged is emptied only while the merged view is shown; otherwise it is left
                    ' as it was.
                    If objDiagram.blnShowMerged Then objDiagram.Merged.Clear()
                    Dim objTreeNode As TreeNode = Me.DiagramToNode(objDiagram, True)
                    Dim nodeDiagram As TreeNode = Me.tree.Nodes(0).Nodes(plot.Data.IndexOf(objDiagram))
                    nodeDiagram.Nodes.Clear()
                    For Each tn As TreeNode In objTreeNode.Nodes
                        nodeDiagram.Nodes.Add(tn)
                    Next
                    Me.GenerateOverlaps()
                Case Me.mnuTranspondersShowNames.Name
                    ' Name display is set on Data only, even when the merged view is shown.
                    For Each tr As Transponder In objDiagram.Data
                        tr.blnShowName = True
                    Next
                Case Me.mnuTranspondersHideNames.Name
                    For Each tr As Transponder In objDiagram.Data
                        tr.blnShowName = False
                    Next
                Case Me.mnuTranspondersShowAll.Name
                    ' Visibility commands act on whichever list is being drawn: Merged in the
                    ' merged view, otherwise Data.
                    If objDiagram.blnShowMerged Then
                        For Each tr In objDiagram.Merged
                            tr.Visible = True
                        Next
                    Else
                        For Each tr In objDiagram.Data
                            tr.Visible = True
                        Next
                    End If
                Case Me.mnuTranspondersUplink.Name
                    If objDiagram.blnShowMerged Then
                        For Each tr In objDiagram.Merged
                            ' Only Uplink and Downlink are matched; a transponder with any other
                            ' Direction keeps its current visibility.
                            Select Case tr.Direction
                                Case ITUAPI.GIMS.Direction.Uplink
                                    tr.Visible = True
                                Case ITUAPI.GIMS.Direction.Downlink
                                    tr.Visible = False
                            End Select
                        Next
                    Else
                        For Each tr In objDiagram.Data
                            Select Case tr.Direction
                                Case ITUAPI.GIMS.Direction.Uplink
                                    tr.Visible = True
                                Case ITUAPI.GIMS.Direction.Downlink
                                    tr.Visible = False
                            End Select
                        Next
                    End If
                Case Me.mnuTranspondersDownlink.Name
                    If objDiagram.blnShowMerged Then
                        For Each tr In objDiagram.Merged
                            Select Case tr.Direction
                                Case ITUAPI.GIMS.Direction.Uplink
                                    tr.Visible = False
                                Case ITUAPI.GIMS.Direction.Downlink
                                    tr.Visible = True
                            End Select
                        Next
                    Else
                        For Each tr In objDiagram.Data
                            Select Case tr.Direction
                                Case ITUAPI.GIMS.Direction.Uplink
                                    tr.Visible = False
                                Case ITUAPI.GIMS.Direction.Downlink
                                    tr.Visible = True
                            End Select
                        Next
                    End If
                ' Position and label settings, like names, are applied to Data whatever the view.
                Case Me.mnuTranspondersPosAuto.Name
                    For Each tr In objDiagram.Data
                        tr.Position = Transponder.enumPosition.Auto
                    Next
                Case Me.mnuTranspondersPosUp.Name
                    For Each tr In objDiagram.Data
                        tr.Position = Transponder.enumPosition.Up
                    Next
                Case Me.mnuTranspondersPosDown.Name
                    For Each tr In objDiagram.Data
                        tr.Position = Transponder.enumPosition.Down
                    Next
                Case Me.mnuTranspondersFreqLabelsNone.Name
                    For Each tr In objDiagram.Data
                        tr.Label = Transponder.enumFreqLabel.None
                    Next
                Case Me.mnuTranspondersFreqLabelsMaxMin.Name
                    For Each tr In objDiagram.Data
                        tr.Label = Transponder.enumFreqLabel.MaxMin
                    Next
                Case Me.mnuTranspondersFreqLabelsAssBW.Name
                    For Each tr In objDiagram.Data
                        tr.Label = Transponder.enumFreqLabel.AssignedBandwidth
                    Next

            End Select
            ' A single redraw covers every branch, including those that only changed flags.
            Me.plot.ReDraw()
        End If

        ' Runs even when no diagram was selected, so the buttons always reflect the current
        ' selection.
        Me.UpdateDiagramButtons()

    End Sub
    ''' <summary>
    ''' Syncs the check and enabled states of the context menu and the toolbar from the selected
    ''' transponder. It does nothing when the selection is not a Transponder.
    ''' </summary>
    Private Sub UpdateTransponderButtons()
        If TypeOf (Me.plot.SelectedObject) Is Transponder Then
            Dim objTP As Transponder = Me.plot.SelectedObject
            ' Menu and toolbar items are set in pairs so both surfaces show the same state.
            Me.mnuTransponderUplink.Checked = objTP.Direction = ITUAPI.GIMS.Direction.Uplink
            Me.toolTransponderUplink.Checked = objTP.Direction = ITUAPI.GIMS.Direction.Uplink
            Me.mnuTransponderDownlink.Checked = objTP.Direction = ITUAPI.GIMS.Direction.Downlink
            Me.toolTransponderDownlink.Checked = objTP.Direction = ITUAPI.GIMS.Direction.Downlink
            'Show Name
            Me.mnuTransponderShowName.Checked = objTP.blnShowName
            Me.toolTransponderShowName.Checked = objTP.blnShowName
            'Position
            Me.mnuTransponderPosAuto.Checked = objTP.Position = ctrlFreqPlot.Transponder.enumPosition.Auto
            Me.toolTransponderPosAuto.Checked = objTP.Position = ctrlFreqPlot.Transponder.enumPosition.Auto
            Me.mnuTransponderPosUp.Checked = objTP.Position = ctrlFreqPlot.Transponder.enumPosition.Up
            Me.toolTransponderPosUp.Checked = objTP.Position = ctrlFreqPlot.Transponder.enumPosition.Up
            Me.mnuTransponderPosDown.Checked = objTP.Position = ctrlFreqPlot.Transponder.enumPosition.Down
            Me.toolTransponderPosDown.Checked = objTP.Position = ctrlFreqPlot.Transponder.enumPosition.Down
            'Labels
            Me.mnuTransponderFreqLabelNone.Checked = objTP.Label = ctrlFreqPlot.Transponder.enumFreqLabel.None
            Me.toolTransponderLabelNone.Checked = objTP.Label = ctrlFreqPlot.Transponder.enumFreqLabel.None
            Me.mnuTransponderFreqLabelMaxMin.Checked = objTP.Label = ctrlFreqPlot.Transponder.enumFreqLabel.MaxMin
            Me.toolTransponderLabelMaxMin.Checked = objTP.Label = ctrlFreqPlot.Transponder.enumFreqLabel.MaxMin
            Me.mnuTransponderFreqLabelAssBW.Checked = objTP.Label = ctrlFreqPlot.Transponder.enumFreqLabel.AssignedBandwidth
            Me.toolTransponderLabelAssBW.Checked = objTP.Label = ctrlFreqPlot.Transponder.enumFreqLabel.AssignedBandwidth
            'Visibility
            Me.mnuTransponderHide.Checked = Not objTP.Visible
            Me.toolTransponderHide.Checked = Not objTP.Visible
            Dim IsMerged As Boolean = False
            ' Only IsMerged is used here. If no diagram holds the transponder, IsMerged stays
            ' False and the controls stay enabled.
            FindDiagram(objTP, IsMerged)
            ' Transponders in the merged view cannot be edited, redirected, renamed or removed;
            ' position, labels, colour and hide stay enabled.
            Me.toolTransponderEdit.Enabled = Not IsMerged
            Me.mnuTransponderEditData.Enabled = Not IsMerged
            Me.toolTransponderDirection.Enabled = Not IsMerged
            Me.mnuTransponderDirection.Enabled = Not IsMerged
            Me.toolTransponderShowName.Enabled = Not IsMerged
            Me.mnuTransponderShowName.Enabled = Not IsMerged
            Me.toolTransponderRemove.Enabled = Not IsMerged
            Me.mnuTransponderRemove.Enabled = Not IsMerged
            ' The colour buttons show a small icon filled with the transponder's current fill
            ' colour.
            Dim bmp = IconExtraction.Routines.CreateIconFromColour(objTP.brushFillColor, SystemInformation.SmallIconSize)
            Me.toolTransponderColour.Image = bmp
            Me.mnuTransponderColour.Image = bmp
        End If
    End Sub
    ''' <summary>
    ''' Does the actual work for each single-transponder command, whether it comes from the toolbar
    ''' or, through contextTransponder_Click, from the context menu. It always ends by refreshing
    ''' the transponder buttons.
    ''' </summary>
    Private Sub toolTransponder_Click(ByVal sender As Object, ByVal e As EventArgs) Handles toolTransponderEdit.Click, _
    toolTransponderHide.Click, _
    toolTransponderDownlink.Click, _
    toolTransponderPosAuto.Click, _
    toolTransponderPosDown.Click, _
    toolTransponderPosUp.Click, _
    toolTransponderRemove.Click, _
    toolTransponderShowName.Click, _
    toolTransponderUplink.Click, _
    toolTransponderColour.Click, _
    toolTransponderLabelMaxMin.Click, _
    toolTransponderLabelNone.Click, _
    toolTransponderLabelAssBW.Click
        If Not Me.plot.SelectedObject Is Nothing AndAlso TypeOf (Me.plot.SelectedObject) Is Transponder Then
            Dim objTransponder As Transponder = Me.plot.SelectedObject
            ' Edit, show name, hide, remove and colour arrive as ToolStripButtons; direction,
            ' position and label arrive as ToolStripMenuItems, so a sender is matched only within
            ' its own type.
            If TypeOf (sender) Is ToolStripButton Then
                Select Case DirectCast(sender, ToolStripButton).Name

                    Case Me.toolTransponderEdit.Name
                        Using frmEdit As New frmEditTransponder
                            frmEdit.Initialize(objTransponder, "Edit Transponder Data")
                            If frmEdit.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                                ' The edited values are copied into the existing object rather
                                ' than replacing it, so the diagram's list and the tree keep
                                ' pointing at the same transponder.
                                objTransponder.Name = frmEdit.TransponderName
                                objTransponder.Data = frmEdit.Frequency
                                objTransponder.Direction = frmEdit.Direction
                                Dim blnIsMerged As Boolean = False
                                Dim objDiagram = Me.FindDiagram(objTransponder, blnIsMerged)
                                ' Only a diagram's own Data is re-sorted; a transponder found in
                                ' Merged is changed in place.
                                If Not blnIsMerged Then objDiagram.Data.Sort()
                                Dim objTreeNode As TreeNode = Me.DiagramToNode(objDiagram, True)
                                Dim nodeDiagram As TreeNode = Me.tree.Nodes(0).Nodes(plot.Data.IndexOf(objDiagram))
                                nodeDiagram.Nodes.Clear()
                                For Each tn As TreeNode In objTreeNode.Nodes
                                    nodeDiagram.Nodes.Add(tn)
                                Next

                                ' The tree branch was just rebuilt, so the transponder is selected
                                ' again to keep the tree selection on it.
                                Me.SelectObject(tree.Nodes(0), objTransponder)
                                Me.GenerateOverlaps()
                            End If
                        End Using
                    Case Me.toolTransponderShowName.Name
                        ' This toggles using the menu check, which mirrors blnShowName: true gives
                        ' a checked item, so the new value is Not True = False.
                        objTransponder.blnShowName = Not Me.mnuTransponderShowName.Checked
                    Case Me.toolTransponderHide.Name
                        ' This toggles because the check is the inverse of Visible: a visible
                        ' transponder has Hide unchecked (False), so Visible becomes False.
                        objTransponder.Visible = Me.mnuTransponderHide.Checked
                    Case Me.toolTransponderRemove.Name
                        Dim IsMerged As Boolean = False
                        Dim objDiagram = Me.FindDiagram(objTransponder, IsMerged)
                        ' Transponders from the merged view are never removed here; the click just
                        ' redraws.
                        If Not IsMerged Then
                            'Remove this transponder from the diagram
                            objDiagram.Data.Remove(objTransponder)
                            ' Removes the currently selected tree node, so that node must be the
                            ' one for this transponder when the command runs.
                            Me.tree.SelectedNode.Remove()
                            Me.GenerateOverlaps()
                        End If
                    Case Me.toolTransponderColour.Name
                        ' The dialog opens on the current colour; Cancel leaves the colour
                        ' unchanged.
                        Dim objDialog As New ColorDialog
                        objDialog.Color = objTransponder.brushFillColor
                        If objDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                            objTransponder.brushFillColor = objDialog.Color
                        End If
                End Select
            ElseIf TypeOf (sender) Is ToolStripMenuItem Then
                Select Case DirectCast(sender, ToolStripMenuItem).Name
                    Case Me.toolTransponderUplink.Name
                        ' After the direction changes, the diagram is re-sorted, its tree branch
                        ' rebuilt and the transponder selected again, the same way as after Edit.
                        objTransponder.Direction = ITUAPI.GIMS.Direction.Uplink
                        Dim IsMerged As Boolean = False
                        Dim objDiagram = Me.FindDiagram(objTransponder, IsMerged)
                        If Not IsMerged Then objDiagram.Data.Sort()
                        Dim objTreeNode As TreeNode = Me.DiagramToNode(objDiagram, True)
                        Dim nodeDiagram As TreeNode = Me.tree.Nodes(0).Nodes(plot.Data.IndexOf(objDiagram))
                        nodeDiagram.Nodes.Clear()
                        For Each tn As TreeNode In objTreeNode.Nodes
                            nodeDiagram.Nodes.Add(tn)
                        Next
                        Me.SelectObject(tree.Nodes(0), objTransponder)
                    Case Me.toolTransponderDownlink.Name
                        objTransponder.Direction = ITUAPI.GIMS.Direction.Downlink
                        Dim IsMerged As Boolean = False
                        Dim objDiagram = Me.FindDiagram(objTransponder, IsMerged)
                        If Not IsMerged Then objDiagram.Data.Sort()
                        Dim objTreeNode As TreeNode = Me.DiagramToNode(objDiagram, True)
                        Dim nodeDiagram As TreeNode = Me.tree.Nodes(0).Nodes(plot.Data.IndexOf(objDiagram))
                        nodeDiagram.Nodes.Clear()
                        For Each tn As TreeNode In objTreeNode.Nodes
                            nodeDiagram.Nodes.Add(tn)
                        Next
                        Me.SelectObject(tree.Nodes(0), objTransponder)
                    Case Me.toolTransponderPosAuto.Name
                        objTransponder.Position = ctrlFreqPlot.Transponder.enumPosition.Auto
                    Case Me.toolTransponderPosDown.Name
                        objTransponder.Position = ctrlFreqPlot.Transponder.enumPosition.Down
                    Case Me.toolTransponderPosUp.Name
                        objTransponder.Position = ctrlFreqPlot.Transponder.enumPosition.Up
                    Case Me.toolTransponderLabelNone.Name
                        objTransponder.Label = ctrlFreqPlot.Transponder.enumFreqLabel.None
                    Case Me.toolTransponderLabelAssBW.Name
                        objTransponder.Label = ctrlFreqPlot.Transponder.enumFreqLabel.AssignedBandwidth
                    Case Me.toolTransponderLabelMaxMin.Name
                        objTransponder.Label = ctrlFreqPlot.Transponder.enumFreqLabel.MaxMin
                End Select
            End If
            ' One redraw after any command on the selected transponder.
            Me.plot.ReDraw()

        End If
        ' Called outside the If so the buttons are refreshed even when nothing was selected.
        Me.UpdateTransponderButtons()
    End Sub
    ''' <summary>
    ''' Refreshes the check and enabled states just before the context menu appears, so it shows the
    ''' current transponder.
    ''' </summary>
    Private Sub contextTransponder_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles contextTransponder.Opening
        Me.UpdateTransponderButtons()
    End Sub
    ''' <summary>
    ''' Forwards each context-menu item to toolTransponder_Click with the matching toolbar item as
    ''' sender, so both surfaces share one implementation.
    ''' </summary>
    Private Sub contextTransponder_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuTransponderDownlink.Click, _
           mnuTransponderEditData.Click, _
           mnuTransponderFreqLabelAssBW.Click, _
           mnuTransponderFreqLabelMaxMin.Click, _
           mnuTransponderFreqLabelNone.Click, _
           mnuTransponderHide.Click, _
           mnuTransponderPosAuto.Click, _
           mnuTransponderPosDown.Click, _
           mnuTransponderPosUp.Click, _
           mnuTransponderRemove.Click, _
           mnuTransponderShowName.Click, _
           mnuTransponderUplink.Click, _
           mnuTransponderColour.Click
        If Not Me.plot.SelectedObject Is Nothing AndAlso TypeOf (Me.plot.SelectedObject) Is Transponder Then
            Dim objTP As Transponder = Me.plot.SelectedObject
            Select Case DirectCast(sender, ToolStripMenuItem).Name
                Case Me.mnuTransponderDownlink.Name
                    ' The toolbar item is passed as sender so its type and Name pick the branch; e
                    ' is passed as Nothing and is not read there.
                    Me.toolTransponder_Click(Me.toolTransponderDownlink, Nothing)
                Case Me.mnuTransponderEditData.Name
                    Me.toolTransponder_Click(Me.toolTransponderEdit, Nothing)
                Case Me.mnuTransponderFreqLabelAssBW.Name
                    Me.toolTransponder_Click(Me.toolTransponderLabelAssBW, Nothing)
                Case Me.mnuTransponderFreqLabelMaxMin.Name
                    Me.toolTransponder_Click(Me.toolTransponderLabelMaxMin, Nothing)
                Case Me.mnuTransponderFreqLabelNone.Name
                    Me.toolTransponder_Click(Me.toolTransponderLabelNone, Nothing)
                Case Me.mnuTransponderHide.Name
                    Me.toolTransponder_Click(Me.toolTransponderHide, Nothing)
                Case Me.mnuTransponderPosAuto.Name
                    Me.toolTransponder_Click(Me.toolTransponderPosAuto, Nothing)
                Case Me.mnuTransponderPosDown.Name
                    Me.toolTransponder_Click(Me.toolTransponderPosDown, Nothing)
                Case Me.mnuTransponderPosUp.Name
                    Me.toolTransponder_Click(Me.toolTransponderPosUp, Nothing)
                Case Me.mnuTransponderRemove.Name
                    Me.toolTransponder_Click(Me.toolTransponderRemove, Nothing)
                Case Me.mnuTransponderShowName.Name
                    Me.toolTransponder_Click(Me.toolTransponderShowName, Nothing)
                Case Me.mnuTransponderUplink.Name
                    Me.toolTransponder_Click(Me.toolTransponderUplink, Nothing)
                Case Me.mnuTransponderColour.Name
                    Me.toolTransponder_Click(Me.toolTransponderColour, Nothing)
            End Select
        End If
    End Sub

#End Region
    ''' <summary>
    ''' Returns the first diagram, in plot order, whose displayed list contains the transponder, and
    ''' sets IsMerged to tell which list matched.
    ''' </summary>
    Private Function FindDiagram(ByVal tr As Transponder, ByRef IsMerged As Boolean) As Diagram
        For Each dia As Diagram In Me.plot.Data
            ' For a diagram in the merged view only Merged is searched, so a transponder still in
            ' that diagram's Data is not found there.
            If dia.blnShowMerged Then
                If dia.Merged.Contains(tr) Then
                    IsMerged = True
                    Return dia
                End If
            Else
                If dia.Data.Contains(tr) Then
                    IsMerged = False
                    Return dia
                End If
            End If
        Next
        ' When nothing matches, this returns Nothing and IsMerged keeps the value the caller
        ' passed in.
        Return Nothing
    End Function
#Region "Menu Commands:Overlaps"
    ''' <summary>
    ''' Overlap export is enabled only when there is at least one overlap; a Nothing list counts as
    ''' none.
    ''' </summary>
    Private Sub UpdateOverlapButtons()
        Me.toolOverlapExport.Enabled = Me.Overlaps IsNot Nothing AndAlso Me.Overlaps.Count > 0
    End Sub
    ''' <summary>
    ''' Exports the overlap analysis as tab-separated text or CSV, depending on which item was
    ''' clicked.
    ''' </summary>
    Private Sub toolOverlap_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles toolOverlapExport.ButtonClick, _
    toolOverlapExportCSV.Click, _
    toolOverlapExportTXT.Click
        If TypeOf (sender) Is ToolStripSplitButton Then
            ' A click on the split button's main part re-enters this handler with the TXT item, so
            ' text is the default export.
            Me.toolOverlap_Click(Me.toolOverlapExportTXT, Nothing)
        ElseIf TypeOf (sender) Is ToolStripMenuItem Then
            Dim fiOutput As System.IO.FileInfo = Nothing
            Select Case DirectCast(sender, ToolStripMenuItem).Name

                Case Me.toolOverlapExportTXT.Name
                    fiOutput = FileOperations.FileOperations.ConstructOutputFileName("Overlap Analysis", "txt", True, Nothing)
                    Me.ExportOverlaps(fiOutput, vbTab)
                Case Me.toolOverlapExportCSV.Name
                    fiOutput = FileOperations.FileOperations.ConstructOutputFileName("Overlap Analysis", "csv", True, Nothing)
                    ' As with the transponder CSV export, the current culture's list separator is
                    ' used as the delimiter.
                    Me.ExportOverlaps(fiOutput, System.Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator)
            End Select

        End If

    End Sub
#End Region
    ''' <summary>
    ''' Runs the frequency query for one data source and returns the result table, reporting
    ''' progress under strKey before it starts.
    ''' </summary>
    Private Function AddData(ByVal strKey As String, _
                             ByVal strName As String, _
                             ByVal objDataSource As OutputTreeObjects.DataSourceItem, _
                             ByVal objCriteria As SQL.Search.interfaceCriteria, _
                             ByVal objProgress As IProgress(Of frmFreqPlotter.ProgressEventArgs), _
                             ByVal ct As System.Threading.CancellationToken) As System.Data.DataTable
        objProgress.Report(New ProgressEventArgs(strKey, "Retrieving " & strName & " data..."))

        Dim objSearch = Me.ConstructFreqSearch(objCriteria)

        ' The SQL is generated for the schema chosen by the data source's SCHEMAKEY, and the data
        ' source's Data is passed to the query as an array.
        Dim tmp = Database.AccessDatabase.PerformQuery(objSearch.ToSQL(SCHEMAS(objDataSource.SCHEMAKEY)), objDataSource.Data.ToArray)

        ' Cancellation is checked only after the query returns, so a cancel during the query takes
        ' effect once it finishes, by throwing OperationCanceledException.
        ct.ThrowIfCancellationRequested()
        Return tmp
    End Function
    ''' <summary>
    ''' Builds a search that returns direction, minimum frequency and maximum frequency from the
    ''' freq table, filtered by the given criteria.
    ''' </summary>
    Private Function ConstructFreqSearch(ByVal objCriteria As SQL.Search.interfaceCriteria) As SQL.Search
        Dim objSearch As New SQL.Search
        ' Direction is read as a string from emi_rcp, and the frequency limits are read as
        ' numbers.
        With objSearch
            'Direction
            .Output.Add(New SQL.Search.SQLExpression("Direction", "[freq].[emi_rcp]", SQL.Search.typExpression.typString))

            'Data
            .Output.Add(New SQL.Search.SQLExpression("Freq Min", "[freq].[freq_min]", SQL.Search.typExpression.typNumeric))
            .Output.Add(New SQL.Search.SQLExpression("Freq Max", "[freq].[freq_max]", SQL.Search.typExpression.typNumeric))
            ' The caller's criteria object is attached as given, not copied or merged with other
            ' criteria.
            .Criteria = objCriteria
        End With
        Return objSearch
    End Function
End Class
