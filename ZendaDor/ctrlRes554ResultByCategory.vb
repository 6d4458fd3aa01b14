' Shows Res554 results for one category in a Windows Forms user control. UpdateData stores a
' dictionary keyed by item name, and DisplayData builds a tree with an "ALL" root whose children
' carry each entry, while the root carries a merged entry. Selecting a node draws that entry's
' uplink and downlink frequencies on the plot and shows its result in the property grid. The
' toolbar opens a result form through the ShowForm event or builds reports for the selected node.
' The Show methods swap in a message panel in place of the details, and the cancel button stops a
' running update through the stored token source.
Imports ITU.DB.Applications.GSO
Imports ITU.DB.Applications.NGSO
Imports ITUAPI
Imports ITUAPI.GIMS
Imports ZendaDor.Coordination

Public Class ctrlRes554ResultByCategory
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Groups the uplink and downlink frequency sets with the Res554 result they belong to, and is
    ''' stored in each tree node's Tag.
    ''' </summary>
    <Serializable>
    Public Class Res554ResultData
        Public freqUp As Frequencies
        Public freqDn As Frequencies
        Public result As Appendix5.Res554Data
        Public Sub New(_freqUp As Frequencies, _freqDn As Frequencies, _result As Appendix5.Res554Data)
            freqUp = _freqUp
            freqDn = _freqDn
            result = _result
        End Sub

        ''' <summary>
        ''' Deep copy made by calling Clone on each field, so any field left as Nothing makes this
        ''' throw a NullReferenceException.
        ''' </summary>
        Public Function clone() As Res554ResultData
            Return New Res554ResultData(freqUp.Clone(), freqDn.Clone(), result.Clone())
        End Function
    End Class

    Public Event ShowForm As EventHandler(Of IFIC_Processing.ShowFormEventArgs)

    ''' <summary>
    ''' The category has no field of its own and is read from and written to the group box caption.
    ''' </summary>
    Public Property Category() As String
        Get
            Return groupTree.Text
        End Get
        Set(value As String)
            groupTree.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Replaced as a whole by UpdateData, so it can become Nothing when UpdateData is passed
    ''' Nothing.
    ''' </summary>
    Public Data As New Dictionary(Of String, Res554ResultData)

    ''' <summary>
    ''' ShowNoItem, ShowNoData, ShowLoading and ShowMessage share one layout: the progress bar and
    ''' button are hidden, and only the message panel is shown.
    ''' </summary>
    Public Sub ShowNoItem()
        ctrlProgress.Visible = False
        lblCompatibility.Text = "No item selected."
        btnCompatibilityRefresh.Visible = False
        splitCompatibility.Panel1Collapsed = False
        splitCompatibility.Panel2Collapsed = True
    End Sub

    Public Sub ShowNoData()
        ctrlProgress.Visible = False
        lblCompatibility.Text = "Double click on an item to show the details for that item."
        btnCompatibilityRefresh.Visible = False
        splitCompatibility.Panel1Collapsed = False
        splitCompatibility.Panel2Collapsed = True
    End Sub

    Public Sub ShowLoading()
        ctrlProgress.Visible = False
        lblCompatibility.Text = "Updating data please wait..."
        btnCompatibilityRefresh.Visible = False
        splitCompatibility.Panel1Collapsed = False
        splitCompatibility.Panel2Collapsed = True
    End Sub

    Public Sub ShowMessage(strMessage As String)
        ctrlProgress.Visible = False
        lblCompatibility.Text = strMessage
        btnCompatibilityRefresh.Visible = False
        splitCompatibility.Panel1Collapsed = False
        splitCompatibility.Panel2Collapsed = True
    End Sub

    ''' <summary>
    ''' Set only by ShowLoading with a token source, which is also the only method here that makes
    ''' the cancel button visible.
    ''' </summary>
    Dim cs As Threading.CancellationTokenSource

    Public Sub ShowLoading(_cs As System.Threading.CancellationTokenSource)
        cs = _cs
        ctrlProgress.Visible = True
        lblCompatibility.Text = "Updating data please wait..."
        btnCompatibilityRefresh.Text = "Cancel"
        btnCompatibilityRefresh.Visible = True
        splitCompatibility.Panel1Collapsed = False
        splitCompatibility.Panel2Collapsed = True
    End Sub

    ''' <summary>
    ''' An empty text leaves the previous message in place, so callers can update only the progress
    ''' value.
    ''' </summary>
    Public Sub ShowProgress(intProgress As Integer, strProgressText As String)
        If strProgressText <> "" Then
            lblCompatibility.Text = strProgressText
        End If
        ctrlProgress.Value = intProgress
    End Sub

    ''' <summary>
    ''' Update the controls from the Data information
    ''' </summary>
    ''' <param name="_data"></param>
    ''' <remarks></remarks>
    Public Sub UpdateData(_data As Dictionary(Of String, Res554ResultData))
        ' Assigned before the check, so an empty or Nothing dictionary still replaces the previous
        ' data.
        Data = _data

        If Data Is Nothing OrElse Data.Count = 0 Then
            ctrlProgress.Visible = False
            lblCompatibility.Text = "No Res554 results found."
            btnCompatibilityRefresh.Visible = False
            splitCompatibility.Panel1Collapsed = False
            splitCompatibility.Panel2Collapsed = True

            Exit Sub
        End If

        ' The tree is rebuilt before the details panel is shown, so the panel never shows a stale
        ' tree.
        DisplayData()
        splitCompatibility.Panel1Collapsed = True
        splitCompatibility.Panel2Collapsed = False
        Exit Sub
    End Sub

    ''' <summary>
    ''' Called when the a child window has to be shown to the user
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overridable Sub OnShowForm(ByVal e As IFIC_Processing.ShowFormEventArgs)
        RaiseEvent ShowForm(Me, e)
    End Sub

    ''' <summary>
    ''' Shows the database
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DisplayData()
        If Data.Count > 0 Then
            tree.Nodes.Clear()

            Dim node As TreeNode = tree.Nodes.Add("ALL")
            ' Starts with empty frequency sets and no result, so the first entry's result is
            ' always taken.
            Dim allData As New Res554ResultData(New Frequencies, New Frequencies, Nothing)
            For Each kvp In Data
                node.Nodes.Add(kvp.Key).Tag = kvp.Value
                ' Each entry's frequencies are merged by Union, so the root shows every frequency
                ' used by any item.
                allData.freqDn = allData.freqDn.Union(kvp.Value.freqDn)
                allData.freqUp = allData.freqUp.Union(kvp.Value.freqUp)
                ' Keeps the result with the largest Delta. For deltas of 2, 5 and 3, the root ends
                ' with the 5 result. Because the test is strict, a tie keeps the earlier entry. An
                ' entry with a Nothing result throws here.
                If allData.result Is Nothing OrElse allData.result.Limit.Delta(allData.result.vGroup, allData.result.iEmiss.Parent, allData.result.Result) < kvp.Value.result.Limit.Delta(kvp.Value.result.vGroup, kvp.Value.result.iEmiss.Parent, kvp.Value.result.Result) Then
                    allData.result = kvp.Value.result
                End If
            Next
            ' Lets a user select "ALL" and see the merged frequencies and the worst result like
            ' any other node.
            node.Tag = allData
            node.ExpandAll()

            ' Setting the selection raises AfterSelect, which fills the plot and grid for the root
            ' right away.
            tree.SelectedNode = node
            node.EnsureVisible()
        End If
    End Sub

    Private Sub UpdateButtons()
        ' Can we show something
        If tree.SelectedNode IsNot Nothing AndAlso tree.SelectedNode.Tag IsNot Nothing AndAlso TypeOf tree.SelectedNode.Tag Is Res554ResultData Then
            toolOpenResult.Enabled = True
        Else
            toolOpenResult.Enabled = False
        End If
    End Sub

    Private Sub tree_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles tree.AfterSelect
        ' Cleared first, so a node without data leaves an empty plot and not the previous item's
        ' plot.
        freqPlot.Clear()

        If e.Node IsNot Nothing AndAlso e.Node.Tag IsNot Nothing AndAlso TypeOf e.Node.Tag Is Res554ResultData Then
            Dim kvp As Res554ResultData = e.Node.Tag

            ' Downlinks are added before uplinks, but Sort then fixes the drawing order by the
            ' Transponder comparison.
            Dim transponders As New List(Of ctrlFreqPlot.Transponder)
            For Each oFreq As Frequency In kvp.freqDn.Data
                transponders.Add(New ctrlFreqPlot.Transponder("", oFreq, Direction.Downlink))
            Next
            For Each oFreq As Frequency In kvp.freqUp.Data
                transponders.Add(New ctrlFreqPlot.Transponder("", oFreq, Direction.Uplink))
            Next
            transponders.Sort()
            Dim oDiag As New ctrlFreqPlot.Diagram("Frequencies Applicable", transponders)
            oDiag.blnShowTitle = False
            freqPlot.AddData(oDiag)
            freqPlot.ResetView()

            ' Rebuilds the grid object from the result's group, the emission's parent, the value
            ' and the limit.
            pg.SelectedObject = New frmPFD_Downlink.gResult(kvp.result.vGroup, kvp.result.iEmiss.Parent, kvp.result.Result, kvp.result.Limit)
        End If

        ' Runs after every selection so that the open-result button matches the new node.
        UpdateButtons()
    End Sub

    ''' <summary>
    ''' One handler serves every toolbar button and menu item, and it chooses the action from the
    ''' sender's type and Name.
    ''' </summary>
    Private Sub tool_Click(sender As Object, e As EventArgs) Handles toolReport.ButtonClick, mnuReportCustom.Click, mnuReportDefault.Click, toolOpenResult.Click, toolShowFreq.Click, toolShowServices.Click
        Dim strName As String
        If TypeOf (sender) Is ToolStripButton Then
            strName = DirectCast(sender, ToolStripButton).Name

            If strName = toolShowServices.Name Then
                ' Show Services
                splitDetails.Panel1Collapsed = Not toolShowServices.Checked
                Exit Sub
            ElseIf strName = toolShowFreq.Name Then
                ' Show Frequency
                splitMain.Panel2Collapsed = Not toolShowFreq.Checked
                Exit Sub
            ElseIf strName = toolOpenResult.Name Then
                If tree.SelectedNode IsNot Nothing AndAlso tree.SelectedNode.Tag IsNot Nothing AndAlso TypeOf tree.SelectedNode.Tag Is Res554ResultData Then
                    Dim kvp As Res554ResultData = tree.SelectedNode.Tag
                    Dim oRetFromShow As Object = Nothing

                    ' oRetFromShow goes in with the result and is then passed on in the event
                    ' arguments. When no form comes back, nothing is raised.
                    Dim frm As frmDock = ctrlCoordinationRequirements.GenerateOutputForm(kvp.result, oRetFromShow)

                    If frm IsNot Nothing Then
                        OnShowForm(New IFIC_Processing.ShowFormEventArgs(frm, oRetFromShow))
                        Exit Sub
                    End If
                End If
            End If
        ElseIf TypeOf (sender) Is ToolStripSplitButton Then
            strName = DirectCast(sender, ToolStripSplitButton).Name

            ' A click on the split button's main part calls this handler again with the default
            ' menu item as sender, so it reaches the default report branch below.
            If strName = toolReport.Name Then
                ' To Default Report
                tool_Click(mnuReportDefault, Nothing)
            End If
        ElseIf TypeOf (sender) Is ToolStripMenuItem Then
            strName = DirectCast(sender, ToolStripMenuItem).Name

            If strName = mnuReportDefault.Name Then
                ' To Default Report
                If tree.SelectedNode IsNot Nothing AndAlso tree.SelectedNode.Tag IsNot Nothing AndAlso TypeOf tree.SelectedNode.Tag Is Res554ResultData Then
                    Dim kvp As Res554ResultData = tree.SelectedNode.Tag
                    ctrlCoordinationRequirements.GenerateOutputReportDefault(ParentForm, kvp.result)
                    Exit Sub
                End If
            ElseIf strName = mnuReportCustom.Name Then
                ' To Custom Report
                If tree.SelectedNode IsNot Nothing AndAlso tree.SelectedNode.Tag IsNot Nothing AndAlso TypeOf tree.SelectedNode.Tag Is Res554ResultData Then
                    Dim kvp As Res554ResultData = tree.SelectedNode.Tag
                    ctrlCoordinationRequirements.GenerateOutputReportCustom(ParentForm, kvp.result)
                    Exit Sub
                End If
            End If
        End If

    End Sub

    Private Sub btnCompatibilityRefresh_Click(sender As Object, e As EventArgs) Handles btnCompatibilityRefresh.Click
        ' Only signals the token. The update that holds it must watch for cancellation and restore
        ' the display itself.
        cs.Cancel()
    End Sub

End Class
