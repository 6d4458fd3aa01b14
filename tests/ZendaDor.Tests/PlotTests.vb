Imports System.Reflection
Imports System.Runtime.Serialization.Formatters.Binary
Imports ZendaDor

''' <summary>
''' The frequency plotter's overlap job (Tools > Frequency Plotter, overlap list) and the ListView
''' snapshot that tabs save. The plotter test sets the Frequency Plotter module status by
''' its own call and puts it back.
''' </summary>
<Collection("Module licences")>
Public Class PlotTests

    ''' <summary>
    ''' Covers instance members of either visibility, so the helpers below can reach the forms'
    ''' private controls and handlers by name.
    ''' </summary>
    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public

    ''' <summary>
    ''' Reads an instance property by name through reflection; a misspelt name makes GetProperty
    ''' return Nothing and the call fail with a NullReferenceException rather than a clear
    ''' assertion.
    ''' </summary>
    Private Shared Function Member(ByVal obj As Object, ByVal strName As String) As Object
        Return obj.GetType.GetProperty(strName, Flags).GetValue(obj)
    End Function

    ''' <summary>
    ''' Calls a handler with the (sender, EventArgs) shape, passing EventArgs.Empty, so it fits only
    ''' handlers that take plain EventArgs; the sender passed in is the control the test chose, as a
    ''' real click would pass it.
    ''' </summary>
    Private Shared Sub Invoke(ByVal obj As Object, ByVal strName As String, ByVal sender As Object)
        obj.GetType.GetMethod(strName, Flags).Invoke(obj, New Object() {sender, EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' Turns a range in megahertz into the whole-hertz Long bounds that Frequency takes; MHz(6400,
    ''' 6425) gives 6400000000 to 6425000000.
    ''' </summary>
    Private Shared Function MHz(ByVal dblMin As Double, ByVal dblMax As Double) As Frequency
        Return New Frequency(CLng(dblMin * 1000000.0), CLng(dblMax * 1000000.0))
    End Function

    <Fact>
    Public Sub FrequencyPlotter_OverlapPairFindsOnlyVisibleIntersectionsAndTogglesOff()
        ' The module status is shared state, so it is saved here and put back in the Finally block
        ' whatever the test's outcome; the class's collection keeps other tests that read it from
        ' running at the same time.
        Dim old As Main.ModuleStatus.enumStatus = Main.MODULE_FREQ.Status
        Main.MODULE_FREQ.Status = Main.ModuleStatus.enumStatus.Purchased
        Try
            Using frm As New frmFreqPlotter
                frm.Initialize(New frmFreqPlotter.InitObject)
                Dim plot As ctrlFreqPlotViewer = CType(Member(frm, "plot"), ctrlFreqPlotViewer)

                ' Worked pairs: A's U1 (5925-6425) and B's U2 (6400-6500) share 6400-6425; D1 ends
                ' at 4200 where D2 starts, so they only touch; H (6000-6100) would overlap U1 if
                ' it were visible.
                Dim a As New ctrlFreqPlot.Diagram("A", {New ctrlFreqPlot.Transponder("U1", MHz(5925, 6425), ITUAPI.GIMS.Direction.Uplink),
                                                        New ctrlFreqPlot.Transponder("D1", MHz(3700, 4200), ITUAPI.GIMS.Direction.Downlink)})
                Dim hidden As New ctrlFreqPlot.Transponder("H", MHz(6000, 6100), ITUAPI.GIMS.Direction.Uplink) With {.Visible = False}
                Dim b As New ctrlFreqPlot.Diagram("B", {New ctrlFreqPlot.Transponder("U2", MHz(6400, 6500), ITUAPI.GIMS.Direction.Uplink),
                                                        New ctrlFreqPlot.Transponder("D2", MHz(4200, 4400), ITUAPI.GIMS.Direction.Downlink), hidden})
                ' The order of adding gives A index 0 and B index 1, the values diagramA and
                ' diagramB are checked against below.
                plot.AddData(a)
                plot.AddData(b)

                ' Open the overlap list and pick "A vs B", as the toolbar does.
                Dim list As ToolStripDropDownButton = CType(Member(frm, "toolOverlapsList"), ToolStripDropDownButton)
                Invoke(frm, "toolOverlapsList_DropDownOpening", list)
                ' Two diagrams make a single pair to offer.
                Assert.Equal(1, list.DropDownItems.Count)
                Invoke(frm, "toolOverlapsDropDown_Click", list.DropDownItems(0))

                ' Only 6400-6425 MHz: the hidden transponder is left out and touching ranges do not overlap.
                Dim ov As ctrlFreqPlot.Overlap = Assert.Single(plot.Overlaps)
                Assert.Equal(MHz(6400, 6425), ov.Data)
                Assert.Equal(0, ov.diagramA)
                Assert.Equal(1, ov.diagramB)
                Dim tree As TreeView = CType(Member(frm, "tree"), TreeView)
                ' The overlap's tree entry is the one child of the second root node, and that
                ' child's Tag is the overlap object itself.
                Assert.Same(ov, Assert.Single(tree.Nodes(1).Nodes.Cast(Of TreeNode)).Tag)

                ' The same pair picked again is found among the stored pairs and switched off.
                Invoke(frm, "toolOverlapsList_DropDownOpening", list)
                ' Opening the list again marks the already stored pair as checked.
                Assert.True(CType(list.DropDownItems(0), ToolStripMenuItem).Checked)
                Invoke(frm, "toolOverlapsDropDown_Click", list.DropDownItems(0))
                Assert.Empty(plot.Overlaps)
                Assert.Empty(tree.Nodes(1).Nodes)
            End Using
        Finally
            Main.MODULE_FREQ.Status = old
        End Try
    End Sub

    <Fact>
    Public Sub ListViewData_RestoresColumnsGroupsItemsAndTagsAfterSerialization()
        ' Builds a list with every part the snapshot must carry: column widths and alignment, a
        ' group, a checked item and tags of several kinds.
        Dim lv As New ListView
        lv.Columns.Add("name", "Name", 120, HorizontalAlignment.Left, "")
        lv.Columns.Add("freq", "Frequency", 80, HorizontalAlignment.Right, "")
        Dim grp As ListViewGroup = lv.Groups.Add("g1", "Group 1")
        Dim itm As New ListViewItem("SAT-1") With {.Checked = True, .Tag = MHz(10700, 10950), .Group = grp}
        itm.SubItems.Add(New ListViewItem.ListViewSubItem(itm, "10700") With {.Tag = New ctrlListViewExtended.SubItem("10700", 10700.0)})
        lv.Items.Add(itm)
        ' A Form is used as this tag because it cannot be serialized.
        lv.Items.Add(New ListViewItem({"SAT-2", "3700"}) With {.Tag = New Form})

        Dim saved As ListViewData
        ' The snapshot goes through BinaryFormatter and back, so only what ListViewData keeps in
        ' serializable form reaches lv2.
        Using ms As New MemoryStream
            Dim bf As New BinaryFormatter
            bf.Serialize(ms, New ListViewData(lv))
            ms.Position = 0
            saved = CType(bf.Deserialize(ms), ListViewData)
        End Using
        Dim lv2 As New ListView
        ' The "old" item shows that PopulateListView replaces existing items: the count afterwards
        ' is 2, not 3.
        lv2.Items.Add("old")
        saved.PopulateListView(lv2)

        Assert.Equal({"Name", "Frequency"}, lv2.Columns.Cast(Of ColumnHeader).Select(Function(c) c.Text))
        Assert.Equal(80, lv2.Columns(1).Width)
        Assert.Equal(HorizontalAlignment.Right, lv2.Columns(1).TextAlign)
        Assert.Equal(2, lv2.Items.Count)
        Dim r As ListViewItem = lv2.Items(0)
        Assert.Equal({"SAT-1", "10700"}, r.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text))
        Assert.True(r.Checked)
        Assert.Equal(MHz(10700, 10950), r.Tag)
        Assert.Equal(10700.0, CType(r.SubItems(1).Tag, ctrlListViewExtended.SubItem).Data)
        Assert.Equal("Group 1", r.Group.Header)
        ' A tag that cannot be serialized is dropped, the item itself is kept.
        Assert.Equal("3700", lv2.Items(1).SubItems(1).Text)
        Assert.Null(lv2.Items(1).Tag)
    End Sub

    <Fact>
    Public Sub ListViewExtended_SortSetBeforeShowingAndExportOfRowsWithEmptyLastCells()
        Using lv As New ctrlListViewExtended
            lv.Columns.Add("Network") : lv.Columns.Add("Frequency") : lv.Columns.Add("Notes")
            lv.Items.Add(New ListViewItem({"SAT-1", "10700", "draft"}))
            lv.Items.Add(New ListViewItem({"SAT-2", "3700"}))   ' no notes

            ' A saved sort is put on the list before it is first shown.
            lv.SortColumn(New Dictionary(Of Integer, SortOrder) From {{1, SortOrder.Descending}})
            ' RetrieveSort is keyed by column index, so the saved order is read back at key 1.
            Assert.Equal(SortOrder.Descending, lv.RetrieveSort()(1))

            ' SAT-2 has no Notes cell, yet its exported row still ends with a separator, giving
            ' three fields like every other row.
            Assert.Equal("Network,Frequency,Notes" & vbCrLf & "SAT-1,10700,draft" & vbCrLf & "SAT-2,3700,", lv.ExportData(True, False, ","))
        End Using
    End Sub

    <Fact>
    Public Sub SortDialog_RemovingTheOnlySavedSortLeavesRenameAndRemoveOff()
        ' A fresh GUID in the key keeps this test's saved sorts apart from settings left by other
        ' tests or earlier runs.
        Dim strKey As String = "PlotTests.Sort." & Guid.NewGuid.ToString("N")
        ' The single saved sort is stored before Initialize, so the dialog loads it as the tree's
        ' only node.
        Main.APP_SETTINGS.SaveSetting(strKey & ".savedsorts", New List(Of frmSort.SavedSort) From {New frmSort.SavedSort("By frequency", New Dictionary(Of Integer, SortOrder) From {{1, SortOrder.Descending}})})
        Using lv As New ctrlListViewExtended, frm As New frmSort
            lv.Columns.Add("Network") : lv.Columns.Add("Frequency")
            frm.Initialize(strKey, lv)
            Dim tree As TreeView = CType(Member(frm, "treeSaved"), TreeView)
            Dim btnRename As ToolStripButton = CType(Member(frm, "toolSavedRename"), ToolStripButton)
            Dim btnRemove As ToolStripButton = CType(Member(frm, "toolSavedRemove"), ToolStripButton)
            tree.SelectedNode = tree.Nodes(0)
            ' The handler is called directly with the chosen node, so the buttons are set as a
            ' user's selection would set them.
            frm.GetType.GetMethod("treeSaved_AfterSelect", Flags).Invoke(frm, New Object() {tree, New TreeViewEventArgs(tree.Nodes(0))})
            Assert.True(btnRemove.Enabled)

            ' Removing goes through the shared toolSaved_Click handler, which takes the clicked
            ' button as sender.
            Invoke(frm, "toolSaved_Click", btnRemove)
            Assert.Empty(tree.Nodes)
            ' Nothing is selected now, so a further click would find no node.
            Assert.False(btnRename.Enabled)
            Assert.False(btnRemove.Enabled)
        End Using
    End Sub

End Class
