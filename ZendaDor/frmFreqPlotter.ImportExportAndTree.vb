' Reads and writes transponder lists as delimited text, exports the frequency overlaps of chosen
' diagram pairs, and keeps a tree view, a frequency plot and the menu and toolbar buttons in step.
' Diagrams live in plot.Data, and the children of the first tree root mirror that list index for
' index, so adding, reordering and removing touch both in the same order. Tree selection, plot
' selection and right-clicks lead to PerformSelect, SelectObject and the context menus. Diagram
' commands from either the toolbar or the context menu end in toolDiagram_Click. Changes to
' visibility, order or the pairs in Overlaps are followed by GenerateOverlaps and plot.ReDraw, and
' work registered in dictCT is cancelled on close or Escape.
#Region "Imports"

Imports System.ComponentModel
Imports System.IO
Imports System.Threading
Imports ITUAPI.API
Imports ITUAPI
Imports ITUAPI.GIMS
Imports WeifenLuo.WinFormsUI.Docking

#End Region

Partial Public Class frmFreqPlotter
    Inherits ZendaDor.frmDock

#Region "Variable Declarations"

    Implements frmDockInterface

#End Region

#Region "Transponder Import/Export"

    ''' <summary>
    ''' Lets the user pick a .txt or .csv file and turns each valid line into a Transponder. The
    ''' columns are direction, start MHz and stop MHz, then an optional name, position, label, fill
    ''' colour and hidden flag. A cancelled dialog or an IOException gives an empty list, and bad
    ''' lines are skipped and counted rather than ending the import.
    ''' </summary>
    Private Function ImportTranspondersFromFile() As List(Of ctrlFreqPlot.Transponder)

        Dim list As New List(Of ctrlFreqPlot.Transponder)

        Dim fileopen As String = ""

        If OpenFileDialog(fileopen, Nothing, "Import Transponders From File", "Text or CSV File|*.txt;*.csv") Then

            Try

                Using reader As New StreamReader(fileopen)

                    ' Splitting on carriage return alone leaves the line feed of a CRLF pair at
                    ' the start of the next piece; the Trim below removes it, so both CRLF and
                    ' CR-only files read correctly.
                    Dim lines As List(Of String) = reader.ReadToEnd.Split(CChar(vbCr)).ToList
                    Dim i As Integer = 1
                    Dim intError As Integer = 0

                    For Each line As String In lines

                        line = line.Trim

                        ' Blank lines and lines that start with an apostrophe are treated as
                        ' comments and are not counted as errors.
                        If line.Length = 0 OrElse line.Substring(0, 1) = "'" Then
                            i += 1
                            Continue For
                        End If

                        ' The separator is the current culture's list separator, so the file's
                        ' delimiter must match it. For example, under a culture using ";", the
                        ' line "E,3700,4200" is a single field and is counted as an error.
                        Dim fields As List(Of String) =
                            line.Split(CChar(Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator)).ToList

                        ' Direction, start and stop are required; a line with fewer than three
                        ' fields counts as one error.
                        If fields.Count < 3 Then
                            intError += 1
                            i += 1
                            Continue For
                        Else

                            Dim direction As String = fields(0).ToUpper
                            Dim startfreq As String = fields(1)
                            Dim stopfreq As String = fields(2)
                            Dim start As Single

                            ' Both frequencies are parsed with the current culture's number format
                            ' and then passed on as text, in MHz.
                            If Not Single.TryParse(startfreq, start) Then
                                intError += 1
                                i += 1
                                Continue For
                            Else
                                Dim stop_ As Single

                                If Not Single.TryParse(stopfreq, stop_) Then
                                    intError += 1
                                    i += 1
                                    Continue For
                                Else

                                    Dim obj As New ctrlFreqPlot.Transponder

                                    ' "E" maps to Downlink and "R" to Uplink, in any letter case;
                                    ' any other direction rejects the line. Example:
                                    ' "R;5925;6425;Up band" gives an Uplink from 5925 to 6425 MHz
                                    ' named "Up band".
                                    If direction = "E" Then
                                        obj.Direction = GIMS.Direction.Downlink
                                    ElseIf direction = "R" Then
                                        obj.Direction = GIMS.Direction.Uplink
                                    Else
                                        intError += 1
                                        i += 1
                                        Continue For
                                    End If

                                    obj.Data = New Frequency(start.ToString, stop_.ToString, Frequency.enumType.MHz)

                                    If fields.Count > 3 Then
                                        obj.Name = fields(3)
                                    End If
                                    ' For position, "U" means Up and "D" means Down. Any other
                                    ' text, including the "A" the exporter writes, falls back to
                                    ' Auto. If the column is missing, the Transponder keeps its
                                    ' default.
                                    If fields.Count > 4 Then
                                        Dim type As String = fields(4).ToUpper
                                        If type = "U" Then
                                            obj.Position = ctrlFreqPlot.Transponder.enumPosition.Up
                                        ElseIf type = "D" Then
                                            obj.Position = ctrlFreqPlot.Transponder.enumPosition.Down
                                        Else
                                            obj.Position = ctrlFreqPlot.Transponder.enumPosition.Auto
                                        End If
                                    End If
                                    ' For the label, "N" means None and "A" means
                                    ' AssignedBandwidth. Anything else, such as the exporter's
                                    ' "M", means MaxMin.
                                    If fields.Count > 5 Then
                                        Dim type As String = fields(5).ToUpper
                                        If type = "N" Then
                                            obj.Label = ctrlFreqPlot.Transponder.enumFreqLabel.None
                                        ElseIf type = "A" Then
                                            obj.Label = ctrlFreqPlot.Transponder.enumFreqLabel.AssignedBandwidth
                                        Else
                                            obj.Label = ctrlFreqPlot.Transponder.enumFreqLabel.MaxMin
                                        End If
                                    End If
                                    ' An empty colour column leaves fill off. A colour that
                                    ' ColorTranslator.FromHtml cannot parse throws, the exception
                                    ' is ignored, and the line is still imported without fill.
                                    If fields.Count > 6 AndAlso fields(6).Length > 0 Then
                                        Try
                                            Dim colorFill As Color = ColorTranslator.FromHtml(fields(6))
                                            obj.blnFill = True
                                            obj.brushFillColor = colorFill
                                        Catch ex As Exception
                                        End Try
                                    End If
                                    ' "Y" in the eighth column hides the transponder, matching the
                                    ' flag the exporter writes for invisible ones; any other value
                                    ' makes it visible.
                                    If fields.Count > 7 Then
                                        Dim type As String = fields(7).ToUpper
                                        obj.Visible = (type <> "Y")
                                    End If

                                    list.Add(obj)
                                End If
                            End If
                        End If

                        i += 1

                    Next

                    ' The count of skipped lines is reported once, after the whole file has been
                    ' read, so one bad line does not stop the rest from loading.
                    If intError > 0 Then
                        MessageBox(Me,
                                   "frmFreqPlotter.ImportTranspondersFromFile",
                                   "Errors Importing Transponders From File",
                                   frmMessage.enumMessage.typExclamation,
                                   intError.ToString & " line(s) were skipped in the import file due to errors." & vbCrLf & vbCrLf &
                                   "Possible errors include: not including all required data items on a line, or incorrectly specifying the direction, or incorrectly specifying the start/stop frequency.",
                                   frmMessage.enumButton.Button1, "OK", "", "", "", False)
                    End If

                End Using

            Catch ex As IOException

                MessageBox(Me,
                           "frmFreqPlotter.ImportTranspondersFromFile.IOException",
                           "Error",
                           frmMessage.enumMessage.typError,
                           "The following error occurred: " & ex.Message,
                           frmMessage.enumButton.Button1, "OK", "", "", "", False)

            End Try

        End If

        Return list

    End Function

    ''' <summary>
    ''' Builds the text for one diagram's transponders in the column layout that
    ''' ImportTranspondersFromFile reads, one line per transponder joined with the caller's
    ''' delimiter. The text reads back only if that delimiter matches the importing culture's list
    ''' separator.
    ''' </summary>
    Private Function ExportTranspondersToFile(ByVal obj As ctrlFreqPlot.Diagram, strDelimiter As String) As String

        Dim objempty As New ctrlFreqPlot.Transponder
        Dim list As New List(Of String)

        For Each tran As ctrlFreqPlot.Transponder In obj.Data

            Dim fields As New List(Of String)

            ' Uplink is written as "R" and Downlink as "E", the reverse of the importer's mapping.
            Select Case tran.Direction
                Case GIMS.Direction.Uplink
                    fields.Add("R")
                Case GIMS.Direction.Downlink
                    fields.Add("E")
            End Select

            ' Both edges are written in MHz because the importer builds the Frequency with
            ' enumType.MHz.
            fields.Add(tran.Data(Frequency.enumType.MHz).ToString)
            fields.Add(tran.Data.Maximum(Frequency.enumType.MHz).ToString)
            fields.Add(tran.Name)

            ' The four optional columns are written only when position, label, fill colour or
            ' visibility differs from a newly constructed Transponder, so default transponders
            ' stay at four fields. When any one of them differs, all of them are written.
            If Not tran.Position = objempty.Position OrElse
               Not tran.Label = objempty.Label OrElse
               Not tran.brushFillColor = objempty.brushFillColor OrElse
               Not tran.Visible = objempty.Visible Then

                Select Case tran.Position
                    Case ctrlFreqPlot.Transponder.enumPosition.Auto
                        fields.Add("A")
                    Case ctrlFreqPlot.Transponder.enumPosition.Down
                        fields.Add("D")
                    Case ctrlFreqPlot.Transponder.enumPosition.Up
                        fields.Add("U")
                End Select

                Select Case tran.Label
                    Case ctrlFreqPlot.Transponder.enumFreqLabel.AssignedBandwidth
                        fields.Add("A")
                    Case ctrlFreqPlot.Transponder.enumFreqLabel.MaxMin
                        fields.Add("M")
                    Case ctrlFreqPlot.Transponder.enumFreqLabel.None
                        fields.Add("N")
                End Select

                ' The colour is written in HTML notation, the form that ColorTranslator.FromHtml
                ' reads back on import.
                fields.Add(ColorTranslator.ToHtml(tran.brushFillColor))

                ' Visible transponders get no eighth field, so on import the Transponder keeps its
                ' default visibility.
                If tran.Visible = False Then
                    fields.Add("Y")
                End If

            End If

            list.Add(Join(fields.ToArray, strDelimiter))

        Next

        ' Lines are joined with a platform newline, which the importer's carriage-return split
        ' handles.
        Return Join(list.ToArray, vbNewLine)

    End Function

    ''' <summary>
    ''' Writes one line for each intersecting frequency range of every pair in Overlaps, as first
    ''' diagram name, second diagram name and range text. A pair whose frequencies do not intersect
    ''' adds no lines. Any existing file is overwritten, and the new file is then opened with
    ''' OpenLink.
    ''' </summary>
    Private Sub ExportOverlaps(objFile As FileInfo, strDelimiter As String)

        Dim list As New List(Of String)

        For Each overlap In Overlaps

            ' The intersection's Data can hold several ranges, and each one becomes its own line.
            Dim intersection As Frequencies = overlap.A.ToFrequencies.Intersect(overlap.B.ToFrequencies)

            For Each freq In intersection.Data

                Dim lstFields As New List(Of String)

                lstFields.Add(overlap.A.Name)
                lstFields.Add(overlap.B.Name)
                lstFields.Add(freq.ToString)

                list.Add(Join(lstFields.ToArray, strDelimiter))

            Next

        Next

        Using writer As New StreamWriter(objFile.FullName)
            writer.Write(Join(list.ToArray, vbNewLine))
        End Using

        If TypeOf Me Is frmDock Then OpenLink(Me, objFile.FullName)

    End Sub

#End Region

#Region "Tree Node Functions"

    ''' <summary>
    ''' Root node for the diagram list. Its string Tag marks it as a group, so handlers that look
    ''' for a Diagram or Transponder Tag ignore it.
    ''' </summary>
    Private Function DiagramsNode() As TreeNode
        Return New TreeNode("Diagrams") With {
            .ImageKey = "DIAGRAMS",
            .SelectedImageKey = "DIAGRAMS",
            .Tag = "DIAGRAMS"
        }
    End Function

    Private Function OverlapsNode() As TreeNode
        Return New TreeNode("Overlaps") With {
            .ImageKey = "OVERLAPS",
            .SelectedImageKey = "OVERLAPS",
            .Tag = "OVERLAPS"
        }
    End Function

    ''' <summary>
    ''' Builds a node tagged with the diagram itself. When blnChildren is set, it also adds Uplink
    ''' and Downlink group nodes holding the transponders, and both groups are added even when
    ''' empty.
    ''' </summary>
    Private Function DiagramToNode(obj As ctrlFreqPlot.Diagram, Optional blnChildren As Boolean = True) As TreeNode

        Dim node As New TreeNode(obj.Name)
        node.ImageKey = "DIAGRAM"
        node.SelectedImageKey = "DIAGRAM"
        node.Tag = obj

        If blnChildren = True Then

            Dim nodeUp As New TreeNode("Uplink")
            nodeUp.ImageKey = "UPLINK"
            nodeUp.SelectedImageKey = "UPLINK"
            nodeUp.Tag = "UPLINK"

            Dim nodeDown As New TreeNode("Downlink")
            nodeDown.ImageKey = "DOWNLINK"
            nodeDown.SelectedImageKey = "DOWNLINK"
            nodeDown.Tag = "DOWNLINK"

            ' Each direction has its own counter starting at zero, so unnamed transponders are
            ' numbered within their group. Example: the second unnamed uplink becomes "Transponder
            ' 2" even if downlinks came before it. Transponders with any other direction are left
            ' out of the tree.
            Dim i As Integer = 0
            Dim u As Integer = 0

            For Each tran As ctrlFreqPlot.Transponder In obj.Data

                Select Case tran.Direction
                    Case GIMS.Direction.Uplink
                        nodeUp.Nodes.Add(TransponderToNode(tran, i))
                        i += 1
                    Case GIMS.Direction.Downlink
                        nodeDown.Nodes.Add(TransponderToNode(tran, u))
                        u += 1
                End Select

            Next

            node.Nodes.Add(nodeUp)
            node.Nodes.Add(nodeDown)

        End If

        Return node

    End Function

    ''' <summary>
    ''' The text is the name, or "Transponder n" when the name is empty (n being the one-based index
    ''' passed in), followed by the frequency text in parentheses. The Tag keeps the Transponder so
    ''' that selection and context menus can find it.
    ''' </summary>
    Private Function TransponderToNode(obj As ctrlFreqPlot.Transponder, int As Integer) As TreeNode

        Dim node As New TreeNode
        Dim strLine As String

        If obj.Name = "" Then
            strLine = "Transponder " & (int + 1).ToString
        Else
            strLine = obj.Name
        End If

        strLine &= " (" & obj.Data.ToString & ")"

        node.Text = strLine
        node.Tag = obj
        node.ImageKey = "TRANSPONDER"
        node.SelectedImageKey = "TRANSPONDER"

        Return node

    End Function

    ''' <summary>
    ''' diagramA and diagramB are indexes into lst, so the list passed in must be in the order the
    ''' overlap was built for; an index outside the list throws.
    ''' </summary>
    Private Function OverlapToNode(obj As ctrlFreqPlot.Overlap, lst As List(Of ctrlFreqPlot.Diagram)) As TreeNode
        Dim strText As String =
        lst(obj.diagramA).Name & " and " &
        lst(obj.diagramB).Name & " (" & obj.Data.ToString & ")"
        Return New TreeNode(strText) With {
            .Tag = obj,
            .ImageKey = "OVERLAP",
            .SelectedImageKey = "OVERLAP"
        }
    End Function

    ''' <summary>
    ''' Rebuilds an overlap node's text, for example after a diagram is renamed; nodes whose Tag is
    ''' not an Overlap are left unchanged.
    ''' </summary>
    Private Sub UpdateOverlapNode(node As TreeNode, lst As List(Of ctrlFreqPlot.Diagram))
        If node.Tag IsNot Nothing AndAlso TypeOf node.Tag Is ctrlFreqPlot.Overlap Then
            Dim obj As ctrlFreqPlot.Overlap = node.Tag
            node.Text = lst(obj.diagramA).Name & " and " & lst(obj.diagramB).Name & " (" & obj.Data.ToString & ")"
        End If
    End Sub

#End Region

#Region "OnLoad/OnClose Handlers"

    ''' <summary>
    ''' Sets blnClose and then cancels every CancellationTokenSource in dictCT, so that no
    ''' registered work keeps running while the form closes.
    ''' </summary>
    Private Sub frm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        blnClose = True
        For Each ct As KeyValuePair(Of String, CancellationTokenSource) In dictCT
            ct.Value.Cancel()
        Next
    End Sub

    ''' <summary>
    ''' Escape cancels all registered work in dictCT, like closing the form but without setting
    ''' blnClose.
    ''' </summary>
    Private Sub frm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.Escape
                For Each ct As KeyValuePair(Of String, CancellationTokenSource) In dictCT
                    ct.Value.Cancel()
                Next
        End Select
    End Sub

#End Region

#Region "Tree Event Handlers"

    Private Sub tree_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles tree.AfterSelect
        PerformSelect()
    End Sub

    ''' <summary>
    ''' Only Diagram nodes can be renamed. e.Label is Nothing when the edit is cancelled, so the old
    ''' name is kept. Otherwise, overlaps are refreshed so their labels show the new name, and the
    ''' plot is redrawn.
    ''' </summary>
    Private Sub tree_AfterLabelEdit(sender As Object, e As NodeLabelEditEventArgs) Handles tree.AfterLabelEdit
        If tree.SelectedNode IsNot Nothing AndAlso
           tree.SelectedNode.Tag IsNot Nothing AndAlso
           TypeOf tree.SelectedNode.Tag Is ctrlFreqPlot.Diagram Then
            Dim obj As ctrlFreqPlot.Diagram = tree.SelectedNode.Tag
            If e.Label IsNot Nothing Then
                obj.Name = e.Label
                UpdateOverlaps()
                plot.ReDraw()
            End If
        Else
            e.CancelEdit = True
        End If
    End Sub

    ''' <summary>
    ''' Cancels label editing before it starts for root, group, transponder and overlap nodes;
    ''' together with AfterLabelEdit, this limits renaming to diagrams.
    ''' </summary>
    Private Sub tree_BeforeLabelEdit(sender As Object, e As NodeLabelEditEventArgs) Handles tree.BeforeLabelEdit
        If tree.SelectedNode Is Nothing OrElse tree.SelectedNode.Tag Is Nothing OrElse Not TypeOf tree.SelectedNode.Tag Is ctrlFreqPlot.Diagram Then e.CancelEdit = True
    End Sub

    ''' <summary>
    ''' A right click first selects the node under the pointer, so the menu commands then act on
    ''' that node's object. Clicking empty space shows no menu.
    ''' </summary>
    Private Sub tree_MouseUp(sender As Object, e As MouseEventArgs) Handles tree.MouseUp

        If e.Button = MouseButtons.Right Then
            tree.SelectedNode = tree.HitTest(e.Location).Node
            If tree.SelectedNode IsNot Nothing AndAlso tree.SelectedNode.Tag IsNot Nothing Then
                Select Case tree.SelectedNode.Tag.GetType
                    Case GetType(ctrlFreqPlot.Diagram)
                        contextDiagram.Show(tree.PointToScreen(e.Location))
                    Case GetType(ctrlFreqPlot.Transponder)
                        contextTransponder.Show(tree.PointToScreen(e.Location))
                End Select
            End If
        End If

    End Sub

#End Region

#Region "Plot Event Handlers"

    Private Sub plot_PerformedMerge(sender As Object, e As EventArgs) Handles plot.PerformedMerge
        PerformSelect()
    End Sub

    ''' <summary>
    ''' Shows the same diagram or transponder context menu as the tree, at the location the plot
    ''' reports.
    ''' </summary>
    Private Sub plot_RightClickObject(sender As Object, e As ctrlFreqPlotViewer.RightClickEventArgs) Handles plot.RightClickObject

        If e.obj IsNot Nothing Then
            Select Case e.obj.GetType
                Case GetType(ctrlFreqPlot.Diagram)
                    contextDiagram.Show(e.location)
                Case GetType(ctrlFreqPlot.Transponder)
                    contextTransponder.Show(e.location)
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Passes each root node to SelectObject, so the tree follows a selection made in the plot.
    ''' </summary>
    Private Sub plot_SelectedObjectChanged(sender As Object, e As ctrlFreqPlotViewer.SelectEventArgs) Handles plot.SelectedObjectChanged
        For Each Node As TreeNode In tree.Nodes
            SelectObject(Node, e.obj)
        Next
    End Sub

#End Region

#Region "Overlaps"

#Region "Drop Down Button Functions"

    ''' <summary>
    ''' Runs initialization again with the stored objInit.
    ''' </summary>
    Private Sub btnCompatibilityRefresh_Click(sender As Object, e As EventArgs) Handles btnCompatibilityRefresh.Click
        Initialize(objInit)
    End Sub

    ''' <summary>
    ''' The list is rebuilt each time it opens, with one item per unordered pair of diagrams (i
    ''' before u). n diagrams give n(n-1)/2 pairs, and at most 25 items are shown. Example: 5
    ''' diagrams give 10 items, while 8 diagrams give 28 pairs and only the first 25 are listed.
    ''' </summary>
    Private Sub toolOverlapsList_DropDownOpening(sender As Object, e As EventArgs) Handles toolOverlapsList.DropDownOpening

        Dim items As Integer = 0

        toolOverlapsList.DropDownItems.Clear()

        For i As Integer = 0 To plot.Data.Count - 1
            For u As Integer = i + 1 To plot.Data.Count - 1

                ' The counter goes up before the check, so the 26th pair ends the inner loop, and
                ' the test after that loop ends the outer loop as well.
                items += 1
                If items > 25 Then Exit For

                Dim menu As New ToolStripMenuItem(plot.Data(i).Name & " vs " & plot.Data(u).Name)
                ' The pair's indexes into plot.Data are stored as the text "i,u" for the click
                ' handler to parse.
                menu.Tag = i & "," & u

                ' An item is checked when Overlaps holds an entry with exactly these two diagram
                ' objects, in A then B order, compared by reference.
                For Each overlap As OverlapData In Overlaps
                    If plot.Data(i) Is overlap.A AndAlso
                       plot.Data(u) Is overlap.B Then
                        menu.Checked = True
                    End If
                Next

                AddHandler menu.Click, AddressOf toolOverlapsDropDown_Click
                toolOverlapsList.DropDownItems.Add(menu)

            Next
            If items > 25 Then Exit For
        Next

    End Sub

    ''' <summary>
    ''' Adds the clicked pair to Overlaps or removes it, then regenerates the overlaps and redraws.
    ''' The indexes are read back from the Tag, so they refer to plot.Data as it was when the list
    ''' was opened.
    ''' </summary>
    Private Sub toolOverlapsDropDown_Click(sender As Object, e As EventArgs)

        Dim str As List(Of String) = CType(sender, ToolStripMenuItem).Tag.ToString.Split(CChar(",")).ToList

        Dim i As Integer = Integer.Parse(str(0))
        Dim u As Integer = Integer.Parse(str(1))

        Dim overlap As New OverlapData(plot.Data(i), plot.Data(u))

        If Overlaps.Contains(overlap) Then
            Overlaps.Remove(overlap)
        Else
            Overlaps.Add(overlap)
        End If

        GenerateOverlaps()
        plot.ReDraw()

    End Sub

#End Region

#End Region

#Region "Context/Tool Button Click Event Handlers"

    ''' <summary>
    ''' New diagrams are added to the end of plot.Data, and their node to the end of the first root,
    ''' keeping both in the same order. The node is selected before BeginEdit because
    ''' BeforeLabelEdit cancels editing unless the selected node holds a Diagram.
    ''' </summary>
    Private Sub tool_Click(sender As Object, e As EventArgs) Handles toolAdd.Click, toolShowData.Click
        If TypeOf sender Is ToolStripButton Then
            Select Case CType(sender, ToolStripButton).Name
                Case toolAdd.Name
                    Dim diagram As New ctrlFreqPlot.Diagram
                    plot.Data.Add(diagram)
                    plot.ReDraw()
                    Dim node As TreeNode = DiagramToNode(diagram)
                    tree.Nodes.Item(0).Nodes.Add(node)
                    tree.SelectedNode = node
                    node.EnsureVisible()
                    node.BeginEdit()
                Case toolShowData.Name
                    ' The data panel is collapsed whenever toolShowData is unchecked.
                    splitMain.Panel1Collapsed = Not toolShowData.Checked
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Sets every diagram's visibility at once, then regenerates the overlaps, redraws, and
    ''' refreshes the buttons for the selected diagram.
    ''' </summary>
    Private Sub mnuShowAll_Click(sender As Object, e As EventArgs) Handles mnuShowAll.Click, mnuHideAll.Click
        If TypeOf sender Is ToolStripMenuItem Then
            Select Case CType(sender, ToolStripMenuItem).Name
                Case mnuShowAll.Name
                    For Each dia As ctrlFreqPlot.Diagram In plot.Data
                        dia.Visible = True
                    Next
                Case mnuHideAll.Name
                    For Each dia As ctrlFreqPlot.Diagram In plot.Data
                        dia.Visible = False
                    Next
            End Select
            GenerateOverlaps()
            plot.ReDraw()
            UpdateDiagramButtons()
        End If
    End Sub

    ''' <summary>
    ''' Every button starts disabled and is enabled only for a selected Diagram that has room to
    ''' move. Example with three diagrams: index 0 enables only Down, index 1 enables both, and
    ''' index 2 enables only Up; a single diagram enables neither. Check states are copied from the
    ''' diagram, so the menu and toolbar show the same values.
    ''' </summary>
    Private Sub UpdateDiagramButtons()
        mnuDiagramUp.Enabled = False
        mnuDiagramDown.Enabled = False
        toolDiagramUp.Enabled = False
        toolDiagramDown.Enabled = False
        If TypeOf plot.SelectedObject Is ctrlFreqPlot.Diagram Then
            Dim dia As ctrlFreqPlot.Diagram = plot.SelectedObject
            Dim i As Integer = plot.Data.IndexOf(dia)
            If plot.Data.Count > 1 Then
                If i > 0 Then
                    mnuDiagramUp.Enabled = True
                    toolDiagramUp.Enabled = True
                End If
                If i < plot.Data.Count - 1 Then
                    mnuDiagramDown.Enabled = True
                    toolDiagramDown.Enabled = True
                End If
            End If
            mnuDiagramShowTitle.Checked = dia.blnShowTitle
            toolDiagramShowTitle.Checked = dia.blnShowTitle
            mnuDiagramShowMerged.Checked = dia.blnShowMerged
            toolDiagramShowMerged.Checked = dia.blnShowMerged
            mnuDiagramHide.Checked = Not dia.Visible
            toolDiagramHide.Checked = Not dia.Visible
        End If
    End Sub

    ''' <summary>
    ''' Shared handler for the diagram toolbar, also reached from contextDiagram_Click with the
    ''' matching toolbar button as sender. It acts on plot.SelectedObject and expects the selected
    ''' tree node to be that diagram's node under the first root.
    ''' </summary>
    Private Sub toolDiagram_Click(sender As Object, e As EventArgs) Handles toolDiagramUp.Click, toolDiagramDown.Click, toolDiagramRename.Click, toolDiagramShowTitle.Click, toolDiagramShowMerged.Click, toolDiagramHide.Click, toolDiagramRemove.Click, toolDiagramCopy.Click
        If plot.SelectedObject IsNot Nothing AndAlso TypeOf plot.SelectedObject Is ctrlFreqPlot.Diagram Then
            Dim dia As ctrlFreqPlot.Diagram = plot.SelectedObject
            Select Case CType(sender, ToolStripButton).Name
                Case toolDiagramDown.Name
                    ' Removing the diagram and then inserting it at i + 1 moves it one place
                    ' later. Example: [A, B, C] with A at 0 becomes [B, C] and then [B, A, C].
                    ' UpdateDiagramButtons disables Down for the last diagram, where i + 1 would
                    ' be past the end.
                    Dim i As Integer = plot.Data.IndexOf(dia)
                    plot.Data.Remove(dia)
                    plot.Data.Insert(i + 1, dia)
                    ' The node is cloned with its Tag and children, the original is removed, and
                    ' the clone is inserted at the same index as in plot.Data, keeping the tree in
                    ' step with the list.
                    Dim NewNode As TreeNode = tree.SelectedNode.Clone
                    Dim ParentNode As TreeNode = tree.SelectedNode.Parent
                    ParentNode.Nodes.Remove(tree.SelectedNode)
                    ParentNode.Nodes.Insert(i + 1, NewNode)
                    tree.SelectedNode = NewNode
                    tree.SelectedNode.EnsureVisible()
                    GenerateOverlaps()
                Case toolDiagramHide.Name
                    ' The new visibility comes from the menu item's check state, which
                    ' UpdateDiagramButtons sets to the opposite of Visible.
                    dia.Visible = mnuDiagramHide.Checked
                    GenerateOverlaps()
                Case toolDiagramRemove.Name
                    ' The diagram's index in plot.Data is also its node index under the first
                    ' root, so the node is removed by that index before the diagram leaves the
                    ' list.
                    Dim i As Integer = plot.Data.IndexOf(dia)
                    tree.Nodes(0).Nodes(i).Remove()
                    plot.Data.Remove(dia)
                    GenerateOverlaps()
                Case toolDiagramRename.Name
                    tree.SelectedNode.BeginEdit()
                Case toolDiagramCopy.Name
                    ' The copy is named "Copy of " plus the original name, and then goes through
                    ' the same add, select and edit steps as a new diagram.
                    Dim copy As ctrlFreqPlot.Diagram = dia.Clone
                    copy.Name = "Copy of " & copy.Name
                    plot.Data.Add(copy)
                    plot.ReDraw()
                    Dim node As TreeNode = DiagramToNode(copy)
                    tree.Nodes.Item(0).Nodes.Add(node)
                    tree.SelectedNode = node
                    node.EnsureVisible()
                    node.BeginEdit()
                Case toolDiagramShowMerged.Name
                    ' Inverting the menu check state flips the flag, and the merge is generated
                    ' only when the flag is being turned on.
                    dia.blnShowMerged = Not mnuDiagramShowMerged.Checked
                    If dia.blnShowMerged Then dia.GenerateMerge()
                Case toolDiagramShowTitle.Name
                    dia.blnShowTitle = Not mnuDiagramShowTitle.Checked
                Case toolDiagramUp.Name
                    ' Mirrors the Down case with i - 1; Up is disabled for the first diagram,
                    ' where i - 1 would be negative.
                    Dim i As Integer = plot.Data.IndexOf(dia)
                    plot.Data.Remove(dia)
                    plot.Data.Insert(i - 1, dia)
                    Dim NewNode As TreeNode = tree.SelectedNode.Clone
                    Dim ParentNode As TreeNode = tree.SelectedNode.Parent
                    ParentNode.Nodes.Remove(tree.SelectedNode)
                    ParentNode.Nodes.Insert(i - 1, NewNode)
                    tree.SelectedNode = NewNode
                    tree.SelectedNode.EnsureVisible()
                    GenerateOverlaps()
            End Select
            ' The plot is redrawn after every command; the button refresh below also runs when no
            ' diagram is selected, which leaves the buttons disabled.
            plot.ReDraw()
        End If
        UpdateDiagramButtons()
    End Sub

    ''' <summary>
    ''' Context menu items call toolDiagram_Click with the toolbar button for the same command,
    ''' because that handler chooses its action by ToolStripButton name.
    ''' </summary>
    Private Sub contextDiagram_Click(sender As Object, e As EventArgs) Handles mnuDiagramUp.Click, mnuDiagramDown.Click, mnuDiagramRename.Click, mnuDiagramShowTitle.Click, mnuDiagramShowMerged.Click, mnuDiagramHide.Click, mnuDiagramRemove.Click, mnuDiagramCopy.Click
        If plot.SelectedObject IsNot Nothing AndAlso TypeOf plot.SelectedObject Is ctrlFreqPlot.Diagram Then
            Dim obj As ctrlFreqPlot.Diagram = plot.SelectedObject
            Select Case CType(sender, ToolStripMenuItem).Name
                Case mnuDiagramDown.Name
                    toolDiagram_Click(toolDiagramDown, Nothing)
                Case mnuDiagramHide.Name
                    toolDiagram_Click(toolDiagramHide, Nothing)
                Case mnuDiagramRemove.Name
                    toolDiagram_Click(toolDiagramRemove, Nothing)
                Case mnuDiagramRename.Name
                    toolDiagram_Click(toolDiagramRename, Nothing)
                Case mnuDiagramCopy.Name
                    toolDiagram_Click(toolDiagramCopy, Nothing)
                Case mnuDiagramShowMerged.Name
                    toolDiagram_Click(toolDiagramShowMerged, Nothing)
                Case mnuDiagramShowTitle.Name
                    toolDiagram_Click(toolDiagramShowTitle, Nothing)
                Case mnuDiagramUp.Name
                    toolDiagram_Click(toolDiagramUp, Nothing)
            End Select
        End If
    End Sub

    Private Sub contextTransponders_Opening(sender As Object, e As CancelEventArgs) Handles contextTransponders.Opening

    End Sub

#End Region

End Class
