' A Windows Forms user control that shows Appendix 8 coordination results grouped under string
' keys in a tree, with a frequency plot and a property grid for the selected entry. Callers either
' put up a status message in the label panel or pass a keyed dictionary to UpdateData. UpdateData
' builds the tree, and selecting a node redraws the plot and grid from the holder stored in that
' node's Tag. Toolbar actions open a result form or a report for the selected holder, and the
' progress-state overload keeps a cancellation source that the refresh button, relabelled Cancel,
' triggers.
Option Strict On
Option Explicit On
Option Infer Off

Imports ITUAPI
Imports ITUAPI.GIMS
Imports ZendaDor.Coordination
Imports ZendaDor.Coordination.Appendix8
Imports ZendaDor.IFIC_Processing

Public Class ctrlAppendix8ResultByCategory

  ''' <summary>
  ''' Holder kept in each TreeNode.Tag that pairs the uplink and downlink frequency sets with one
  ''' result; the synthetic ALL holder is built from the other entries.
  ''' </summary>
  <Serializable()>
  Public Class Appendix8ResultData

    Public freqUp As Frequencies
    Public freqDn As Frequencies
    Public result As ResultOutput

    Public Sub New(_freqUp As Frequencies, _freqDn As Frequencies, _result As ResultOutput)
      freqUp = _freqUp
      freqDn = _freqDn
      result = _result
    End Sub

    ''' <summary>
    ''' Deep copy made by cloning each of the three parts; a field that is Nothing raises
    ''' NullReferenceException here.
    ''' </summary>
    Public Function Clone() As Appendix8ResultData
      Return New Appendix8ResultData(freqUp.Clone, freqDn.Clone, result.Clone)
    End Function

  End Class

  Public Event ShowForm As EventHandler(Of ShowFormEventArgs)
  ''' <summary>
  ''' The category is simply the caption of the group box around the tree.
  ''' </summary>
  Public Property Category As String
    Get
      Return Me.groupTree.Text
    End Get
    Set(value As String)
      Me.groupTree.Text = value
    End Set
  End Property
  ''' <summary>
  ''' Replaced wholesale by UpdateData, so it can become Nothing; each key becomes the label of a
  ''' child node.
  ''' </summary>
  Public Data As New Dictionary(Of String, Appendix8ResultData)
  ''' <summary>
  ''' Assigned only by the ShowLoading overload that takes a source, and read by the refresh button
  ''' handler.
  ''' </summary>
  Private cs As Threading.CancellationTokenSource


  ''' <summary>
  ''' Each message state shows the label panel (Panel1) and collapses the results panel (Panel2);
  ''' only the cancellable loading state keeps the button visible.
  ''' </summary>
  Public Sub ShowNoItem()
    ctrlProgress.Visible = False
    Me.lblCompatibility.Text = "No item selected."
    btnCompatibilityRefresh.Visible = False
    Me.splitCompatibility.Panel1Collapsed = False
    Me.splitCompatibility.Panel2Collapsed = True
  End Sub

  Public Sub ShowNoData()
    ctrlProgress.Visible = False
    Me.lblCompatibility.Text = "Double click on an item to show the details for that item."
    btnCompatibilityRefresh.Visible = False
    Me.splitCompatibility.Panel1Collapsed = False
    Me.splitCompatibility.Panel2Collapsed = True
  End Sub

  Public Sub ShowLoading()
    ctrlProgress.Visible = False
    Me.lblCompatibility.Text = "Updating data please wait..."
    btnCompatibilityRefresh.Visible = False
    Me.splitCompatibility.Panel1Collapsed = False
    Me.splitCompatibility.Panel2Collapsed = True
  End Sub

  Public Sub ShowMessage(strMessage As String)
    ctrlProgress.Visible = False
    Me.lblCompatibility.Text = strMessage
    btnCompatibilityRefresh.Visible = False
    Me.splitCompatibility.Panel1Collapsed = False
    Me.splitCompatibility.Panel2Collapsed = True
  End Sub

  ''' <summary>
  ''' Repurposes the refresh button as Cancel; clicking it cancels the source stored here, so the
  ''' caller's work must observe that token.
  ''' </summary>
  Public Sub ShowLoading(_cs As Threading.CancellationTokenSource)
    cs = _cs
    ctrlProgress.Visible = True
    Me.lblCompatibility.Text = "Updating data please wait..."
    btnCompatibilityRefresh.Text = "Cancel"
    btnCompatibilityRefresh.Visible = True
    Me.splitCompatibility.Panel1Collapsed = False
    Me.splitCompatibility.Panel2Collapsed = True
  End Sub

  ''' <summary>
  ''' An empty text keeps the current label, so callers can update only the bar value.
  ''' </summary>
  Public Sub ShowProgress(intProgress As Integer, strProgressText As String)
    If strProgressText <> "" Then Me.lblCompatibility.Text = strProgressText
    ctrlProgress.Value = intProgress
  End Sub

  ''' <summary>
  ''' Nothing or an empty dictionary shows a message instead of the tree; otherwise the panels flip
  ''' so the results side is visible.
  ''' </summary>
  Public Sub UpdateData(_data As Dictionary(Of String, Appendix8ResultData))
    Data = _data
    If Data Is Nothing OrElse Data.Count = 0 Then
      ctrlProgress.Visible = False
      Me.lblCompatibility.Text = "No Appendix 8 results found."
      btnCompatibilityRefresh.Visible = False
      Me.splitCompatibility.Panel1Collapsed = False
      Me.splitCompatibility.Panel2Collapsed = True
      Exit Sub
    End If
    DisplayData()
    Me.splitCompatibility.Panel1Collapsed = True
    Me.splitCompatibility.Panel2Collapsed = False
  End Sub

  Protected Overridable Sub OnShowForm(ByVal e As ShowFormEventArgs)
    RaiseEvent ShowForm(Me, e)
  End Sub

  ''' <summary>
  ''' Rebuilds the tree as one root "ALL" with a child per key. The root's holder unions all
  ''' frequency sets and keeps the result with the largest DeltaToverT. For example, entries with 4
  ''' and 7 give ALL the 7 result. The comparison is strict, so on a tie the first entry is kept.
  ''' </summary>
  Private Sub DisplayData()
    If Data.Count > 0 Then
      Dim node As TreeNode
      tree.Nodes.Clear()
      node = tree.Nodes.Add("ALL")
      Dim fAll As New ctrlAppendix8ResultByCategory.Appendix8ResultData(New Frequencies, New Frequencies, Nothing)
      For Each Item As KeyValuePair(Of String, Appendix8ResultData) In Data
        node.Nodes.Add(Item.Key).Tag = Item.Value
        fAll.freqDn = fAll.freqDn.Union(Item.Value.freqDn)
        fAll.freqUp = fAll.freqUp.Union(Item.Value.freqUp)
        ' Each entry's result is read for DeltaToverT, so every dictionary value needs a
        ' non-Nothing result.
        If fAll.result Is Nothing OrElse fAll.result.DeltaToverT < Item.Value.result.DeltaToverT Then fAll.result = Item.Value.result
      Next
      node.Tag = fAll
      node.ExpandAll()
      ' Setting SelectedNode raises AfterSelect, which fills the plot and grid for the ALL node
      ' right away.
      Me.tree.SelectedNode = node
      node.EnsureVisible()
    End If
  End Sub

  ''' <summary>
  ''' Open Result is enabled only when the selected node carries a result holder.
  ''' </summary>
  Private Sub UpdateButtons()
    If tree.SelectedNode IsNot Nothing AndAlso
       tree.SelectedNode.Tag IsNot Nothing AndAlso
       TypeOf tree.SelectedNode.Tag Is Appendix8ResultData Then
      toolOpenResult.Enabled = True
    Else
      toolOpenResult.Enabled = False
    End If
  End Sub

#Region "Events ---------------------"
  ''' <summary>
  ''' Clears the plot, lists downlink then uplink frequencies as transponders, sorts them and draws
  ''' them as one diagram. It then picks a grid wrapper by the exact runtime type of the result.
  ''' Select Case on a Type compares for equality, so a subclass matches no case. For an unmatched
  ''' type the grid and caption keep their previous content.
  ''' </summary>
  Private Sub tree_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles tree.AfterSelect
    freqPlot.Clear()
    If e.Node IsNot Nothing AndAlso
       e.Node.Tag IsNot Nothing AndAlso
       TypeOf e.Node.Tag Is Appendix8ResultData Then
      Dim Data As Appendix8ResultData = DirectCast(e.Node.Tag, Appendix8ResultData)
      Dim freq As New List(Of ctrlFreqPlot.Transponder)

      For Each FrequencyItem As Frequency In Data.freqDn.Data
        freq.Add(New ctrlFreqPlot.Transponder("", FrequencyItem, Direction.Downlink))
      Next
      For Each FrequencyItem As Frequency In Data.freqUp.Data
        freq.Add(New ctrlFreqPlot.Transponder("", FrequencyItem, Direction.Uplink))
      Next
      freq.Sort()

      Dim d As New ctrlFreqPlot.Diagram("Frequencies Applicable", freq)
      d.blnShowTitle = False
      freqPlot.AddData(d)
      freqPlot.ResetView()
      If Data.result IsNot Nothing Then
        Select Case Data.result.GetType
          Case GetType(ResultCaseI_Downlink)
            Dim rr As ResultCaseI_Downlink = DirectCast(Data.result, ResultCaseI_Downlink)
            groupResult.Text = "Downlink Appendix8 Result"
            ' The frequency overlap, in MHz, is narrowed to Single for the grid wrapper.
            Me.pg.SelectedObject = New frmAppendix8_Downlink.gResult(rr.Result, Convert.ToSingle(rr.freq.overlap(Frequency.enumType.MHz)))
          Case GetType(ResultCaseI_Uplink)
            Dim rr As ResultCaseI_Uplink = DirectCast(Data.result, ResultCaseI_Uplink)
            groupResult.Text = "Uplink Appendix8 Result"
            Me.pg.SelectedObject = New frmAppendix8_Uplink.gResult(rr.Result, Convert.ToSingle(rr.freq.overlap(Frequency.enumType.MHz)))
          Case GetType(ResultCaseII)
            Dim rr As ResultCaseII = DirectCast(Data.result, ResultCaseII)
            groupResult.Text = "Bidirectional Appendix8 Result"
            Me.pg.SelectedObject = New frmAppendix8_Bi.gResult(rr.Result, Convert.ToSingle(rr.freq.overlap(Frequency.enumType.MHz)))
          Case GetType(ResultOverall_CaseI)
            Dim rr As ResultOverall_CaseI = DirectCast(Data.result, ResultOverall_CaseI)
            groupResult.Text = "Overall Appendix8 Result (CaseI)"
            Me.pg.SelectedObject = New frmAppendix8_Overall_CaseI.gResult(New frmAppendix8_Overall_CaseI.InputDataHolder(rr).Data, Nothing)
          Case GetType(ResultOverall_CaseII)
            Dim rr As ResultOverall_CaseII = DirectCast(Data.result, ResultOverall_CaseII)
            groupResult.Text = "Overall Appendix8 Result (CaseII)"
            Me.pg.SelectedObject = New frmAppendix8_Overall_CaseII.gResult(New frmAppendix8_Overall_CaseII.InputDataHolder(rr).Data, Nothing)
        End Select
      End If
    End If
    ' Runs even when the node has no holder, so Open Result is disabled after selecting such a
    ' node.
    UpdateButtons()
  End Sub

  ''' <summary>
  ''' A single handler for every toolbar item, dispatched first on the sender's type and then on its
  ''' Name.
  ''' </summary>
  Private Sub tool_Click(sender As Object, e As EventArgs) Handles toolOpenResult.Click, toolShowFreq.Click, toolShowServices.Click, toolReport.ButtonClick, mnuReportCustom.Click, mnuReportDefault.Click
    If TypeOf sender Is ToolStripButton Then
      Select Case CType(sender, ToolStripButton).Name
        Case toolShowServices.Name
          splitDetails.Panel1Collapsed = Not toolShowServices.Checked
        Case toolShowFreq.Name
          splitMain.Panel2Collapsed = Not toolShowFreq.Checked
        Case toolOpenResult.Name
          If tree.SelectedNode IsNot Nothing AndAlso
             tree.SelectedNode.Tag IsNot Nothing AndAlso
              TypeOf tree.SelectedNode.Tag Is Appendix8ResultData Then
            Dim Data As Appendix8ResultData = DirectCast(tree.SelectedNode.Tag, Appendix8ResultData)
            ' objData starts as Nothing and is sent with the generated form in the event args; no
            ' event is raised when no form is returned.
            Dim objData As Object = Nothing
            Dim f As frmDock = ctrlCoordinationRequirements.GenerateOutputForm(Data.result, objData)
            If f IsNot Nothing Then
              OnShowForm(New ShowFormEventArgs(f, objData))
            End If
          End If

      End Select

    ElseIf TypeOf sender Is ToolStripSplitButton Then
      Select Case CType(sender, ToolStripSplitButton).Name
        Case toolReport.Name
          ' A click on the split button's main part re-enters this handler with the default menu
          ' item as sender, which then takes the menu-item branch.
          tool_Click(mnuReportDefault, Nothing)
      End Select
    ElseIf TypeOf sender Is ToolStripMenuItem Then
      Select Case CType(sender, ToolStripMenuItem).Name
        Case mnuReportDefault.Name
          If tree.SelectedNode IsNot Nothing AndAlso
             tree.SelectedNode.Tag IsNot Nothing AndAlso
              TypeOf tree.SelectedNode.Tag Is Appendix8ResultData Then
            Dim Data As Appendix8ResultData = DirectCast(tree.SelectedNode.Tag, Appendix8ResultData)
            ctrlCoordinationRequirements.GenerateOutputReportDefault(Me.ParentForm, Data.result)
          End If
        Case mnuReportCustom.Name
          If tree.SelectedNode IsNot Nothing AndAlso
             tree.SelectedNode.Tag IsNot Nothing AndAlso
              TypeOf tree.SelectedNode.Tag Is Appendix8ResultData Then
            Dim Data As Appendix8ResultData = DirectCast(tree.SelectedNode.Tag, Appendix8ResultData)
            ctrlCoordinationRequirements.GenerateOutputReportCustom(Me.ParentForm, Data.result)
          End If
      End Select
    End If

  End Sub

  ''' <summary>
  ''' The button is made visible only by the ShowLoading overload that stores cs, so cs has been set
  ''' whenever it can be clicked.
  ''' </summary>
  Private Sub btnCompatibilityRefresh_Click(sender As Object, e As EventArgs) Handles btnCompatibilityRefresh.Click
    cs.Cancel()
  End Sub

#End Region


End Class
