''' <summary>
''' Edits a list of AP30B aggregate reference situation records, shown as one tree node per record
''' with text boxes for the selected record. Initialize fills Data with a Clone of each supplied
''' item and builds the tree, with each node's Tag holding its record. Each text-box handler parses
''' its text and writes the value into the selected node's record. CreateDataFromForm then rebuilds
''' Data in tree order and raises PropertyValueChanged unless blnInitializing is set. Data is only
''' assigned in Initialize, so Initialize must run before the buttons or text boxes are used.
''' </summary>
Public Class ctrlAnalysisAP30BRefSitAggDataEditor

	Private Data As Generic.List(Of Coordination.Data.cAP30BRefSitAggData)
	Public Event PropertyValueChanged As EventHandler(Of ctrlAnalysisData.ChangedEventArgs)
	''' <summary>
	''' Starts True so nothing is raised before Initialize finishes. DisplayRefSitData also sets it
	''' while it fills the text boxes.
	''' </summary>
	Private blnInitializing As Boolean = True
	Public Sub Initialize(ByVal strTitle As String, ByVal obj As Generic.List(Of Coordination.Data.cAP30BRefSitAggData))
		group.Text = strTitle

		' Stays hidden until a record is selected. The first-node selection in PopulateForm shows
		' it again when the list is not empty.
		groupRefSit.Visible = False

		If obj Is Nothing Then
			Data = New Generic.List(Of Coordination.Data.cAP30BRefSitAggData)
		Else
			' The list holds the results of Clone rather than the caller's items, so edits act on
			' those results.
			Data = New Generic.List(Of Coordination.Data.cAP30BRefSitAggData)
			Dim i As Integer
			For i = 0 To obj.Count - 1
				Data.Add(obj.Item(i).Clone)
			Next
		End If

		' Keeps the selection made in PopulateForm from raising PropertyValueChanged.
		blnInitializing = True
		PopulateForm()
		blnInitializing = False
	End Sub
	Protected Overridable Sub OnPropertyValueChanged(ByVal e As ctrlAnalysisData.ChangedEventArgs)
		RaiseEvent PropertyValueChanged(Me, e)
	End Sub

	Private Sub PopulateForm()
		'-------------------------------------------------------------------------------------------
		'populate the tree
		tree.Nodes.Clear()
		For Each obj As Coordination.Data.cAP30BRefSitAggData In Data
			' The node's Tag is the record held in Data, so the handlers change Data's items by
			' reference through tree.SelectedNode.Tag.
			tree.Nodes.Add(obj.ToString()).Tag = obj
		Next
		' Selecting the first node raises AfterSelect, which fills the text boxes; their
		' TextChanged handlers write the values back, but PropertyValueChanged is not raised while loading.
		If tree.Nodes.Count > 0 Then tree.SelectedNode = tree.Nodes(0)
		'-------------------------------------------------------------------------------------------

		UpdateButtons()
	End Sub
	Private Sub CreateDataFromForm()
		' Data is rebuilt from the nodes each time, so it always follows tree order after adds,
		' removals and edits. Nodes whose Tag is not a record are skipped.
		Data.Clear()
		For Each node As TreeNode In tree.Nodes
			If TypeOf node.Tag Is Coordination.Data.cAP30BRefSitAggData Then
				Dim obj As Coordination.Data.cAP30BRefSitAggData = CType(node.Tag, Coordination.Data.cAP30BRefSitAggData)
				Data.Add(obj)
			End If
		Next

		' The event carries the Data list itself, not a copy.
		If Not blnInitializing Then OnPropertyValueChanged(New ctrlAnalysisData.ChangedEventArgs(Data, "AP30B Aggregate Reference Situation Data Change"))
	End Sub

	Private Sub UpdateButtons()

		' Remove is enabled only while a node is selected. Add is always enabled.
		btnRemove.Enabled = (tree.SelectedNode IsNot Nothing)
		btnAdd.Enabled = True
	End Sub
	Private Sub DisplayRefSitData(ByVal obj As Coordination.Data.cAP30BRefSitAggData)
		If obj IsNot Nothing Then
			' Setting the Text properties below fires the TextChanged handlers, which write the
			' same values back. The flag stops those writes from raising PropertyValueChanged. A
			' Nullable with no value gives "" from ToString, so an empty box maps back to Nothing.
			blnInitializing = True
			txtGroupDown.Text = obj.GrpDn.ToString()
			txtGroupUp.Text = obj.GrpUp.ToString()
			txtSeqPt.Text = obj.SeqPt.ToString()
			txtFreqBand.Text = obj.FreqBand.ToString()
			txtRefSit.Text = obj.RefSitAgg.ToString()
			blnInitializing = False
		End If
		groupRefSit.Visible = (obj IsNot Nothing)
	End Sub
	Private Sub tree_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tree.AfterSelect
		If (e.Node IsNot Nothing) AndAlso (TypeOf e.Node.Tag Is Coordination.Data.cAP30BRefSitAggData) Then
			DisplayRefSitData(CType(e.Node.Tag, Coordination.Data.cAP30BRefSitAggData))
		Else
			DisplayRefSitData(Nothing)
		End If

		UpdateButtons()
	End Sub

	Private Sub txtGroupUp_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtGroupUp.TextChanged
		err.SetError(txtGroupUp, "")

		' Empty text clears the value to Nothing. Text that fails to parse, such as "1a", shows an
		' error and leaves the stored value unchanged.
		If txtGroupUp.Text <> "" Then
			Dim Val As Integer
			If Integer.TryParse(txtGroupUp.Text, Val) Then
				If TypeOf tree.SelectedNode.Tag Is Coordination.Data.cAP30BRefSitAggData Then
					CType(tree.SelectedNode.Tag, Coordination.Data.cAP30BRefSitAggData).GrpUp = CType(Val, Nullable(Of Integer))
					CreateDataFromForm()
				End If
			Else
				err.SetError(txtGroupUp, "Unable to convert '" & txtGroupUp.Text & "' to an integer.")
			End If

		Else
			If TypeOf tree.SelectedNode.Tag Is Coordination.Data.cAP30BRefSitAggData Then
				CType(tree.SelectedNode.Tag, Coordination.Data.cAP30BRefSitAggData).GrpUp = Nothing
				CreateDataFromForm()
			End If
		End If
	End Sub
	Private Sub txtGroupDown_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtGroupDown.TextChanged
		err.SetError(txtGroupDown, "")

		If txtGroupDown.Text <> "" Then
			Dim Val As Integer
			If Integer.TryParse(txtGroupDown.Text, Val) Then
				If TypeOf tree.SelectedNode.Tag Is Coordination.Data.cAP30BRefSitAggData Then
					CType(tree.SelectedNode.Tag, Coordination.Data.cAP30BRefSitAggData).GrpDn = CType(Val, Nullable(Of Integer))
					CreateDataFromForm()
				End If
			Else
				err.SetError(txtGroupDown, "Unable to convert '" & txtGroupDown.Text & "' to an integer.")
			End If

		Else
			If TypeOf tree.SelectedNode.Tag Is Coordination.Data.cAP30BRefSitAggData Then
				CType(tree.SelectedNode.Tag, Coordination.Data.cAP30BRefSitAggData).GrpDn = Nothing
				CreateDataFromForm()
			End If
		End If
	End Sub
	Private Sub txtSeqPt_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSeqPt.TextChanged
		err.SetError(txtSeqPt, "")

		If txtSeqPt.Text <> "" Then
			Dim Val As Integer
			If Integer.TryParse(txtSeqPt.Text, Val) Then
				If TypeOf tree.SelectedNode.Tag Is Coordination.Data.cAP30BRefSitAggData Then
					CType(tree.SelectedNode.Tag, Coordination.Data.cAP30BRefSitAggData).SeqPt = CType(Val, Nullable(Of Integer))
					CreateDataFromForm()
				End If
			Else
				err.SetError(txtSeqPt, "Unable to convert '" & txtSeqPt.Text & "' to an integer.")
			End If

		Else
			If TypeOf tree.SelectedNode.Tag Is Coordination.Data.cAP30BRefSitAggData Then
				CType(tree.SelectedNode.Tag, Coordination.Data.cAP30BRefSitAggData).SeqPt = Nothing
				CreateDataFromForm()
			End If
		End If
	End Sub
	Private Sub txtFreqBand_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFreqBand.TextChanged
		err.SetError(txtFreqBand, "")

		' FreqBand is stored as the raw text with no parsing, so any text, including empty, is
		' accepted.
		If TypeOf tree.SelectedNode.Tag Is Coordination.Data.cAP30BRefSitAggData Then
			CType(tree.SelectedNode.Tag, Coordination.Data.cAP30BRefSitAggData).FreqBand = txtFreqBand.Text
			CreateDataFromForm()
		End If
	End Sub
	Private Sub txtRefSit_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtRefSit.TextChanged
		err.SetError(txtRefSit, "")

		If txtRefSit.Text <> "" Then
			Dim Val As Single
			' Single.TryParse uses the current culture, so the decimal separator follows the
			' system settings.
			If Single.TryParse(txtRefSit.Text, Val) Then
				If TypeOf tree.SelectedNode.Tag Is Coordination.Data.cAP30BRefSitAggData Then
					CType(tree.SelectedNode.Tag, Coordination.Data.cAP30BRefSitAggData).RefSitAgg = Val
					CreateDataFromForm()
				End If
			Else
				err.SetError(txtRefSit, "Unable to convert '" & txtRefSit.Text & "' to numeric data.")
			End If

		Else
			If TypeOf tree.SelectedNode.Tag Is Coordination.Data.cAP30BRefSitAggData Then
				CType(tree.SelectedNode.Tag, Coordination.Data.cAP30BRefSitAggData).RefSitAgg = Nothing
				CreateDataFromForm()
			End If
		End If
	End Sub

	Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
		' The label is the node count plus one, for example "4" when three nodes exist. Labels are
		' not renumbered after a removal: removing "2" from 1, 2, 3 and then adding gives a second
		' "3".
		Dim node As New TreeNode((tree.Nodes.Count + 1).ToString)
		node.Tag = New Coordination.Data.cAP30BRefSitAggData()
		tree.Nodes.Add(node)

		' Selecting the new node raises AfterSelect, which shows its empty record in the text
		' boxes.
		tree.SelectedNode = node

		' This raises PropertyValueChanged, because blnInitializing is False after Initialize.
		CreateDataFromForm()
		UpdateButtons()
	End Sub
	Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
		tree.SelectedNode.Remove()
		' After the selected node is removed, the tree may select another one. The group is hidden
		' only when no node is left selected.
		If tree.SelectedNode Is Nothing Then DisplayRefSitData(Nothing)

		CreateDataFromForm()
		UpdateButtons()
	End Sub
End Class
