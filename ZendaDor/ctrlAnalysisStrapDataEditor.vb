''' <summary>
''' Lets the user edit a list of strap records, shown as tree nodes whose Tag holds each record.
''' Initialize stores clones of the given items. Selecting a node fills the text boxes from its
''' record. Each text edit, add or remove changes the tree or the selected record, then calls
''' CreateDataFromForm. That method rebuilds Data from the tree order, renumbers StrapID from 1 and
''' raises PropertyValueChanged with the whole list, so the tree, not Data, decides order and
''' content.
''' </summary>
Public Class ctrlAnalysisStrapDataEditor
    Private Data As List(Of Coordination.Data.cStrapData)
    Public Event PropertyValueChanged As EventHandler(Of ctrlAnalysisData.ChangedEventArgs)

    Private blnInitializing As Boolean = True

    Public Sub Initialize(ByVal strTitle As String, ByVal obj As List(Of Coordination.Data.cStrapData))
        ' Setup
        group.Text = strTitle
        groupStrap.Visible = False
        ' A null list gives an empty editor; otherwise each item is cloned, so edits change the
        ' copies.
        If obj Is Nothing Then
            Data = New List(Of Coordination.Data.cStrapData)
        Else
            Data = New List(Of Coordination.Data.cStrapData)
            For i As Integer = 0 To obj.Count - 1
                Data.Add(obj(i).Clone)
            Next
        End If
        PopulateForm()
    End Sub
    ''' <summary>
    ''' Raised after every change, carrying the full rebuilt list and a fixed description string.
    ''' </summary>
    Protected Overridable Sub OnPropertyValueChanged(ByVal e As ctrlAnalysisData.ChangedEventArgs)
        RaiseEvent PropertyValueChanged(Me, e)
    End Sub
    Private Sub PopulateForm()
        Dim o As List(Of Coordination.Data.cStrapData) = Me.Data

        ' Each node shows the record's ToString and keeps the record in Tag so handlers can reach
        ' it; selecting the first node fires AfterSelect, which fills the detail boxes.
        tree.Nodes.Clear()
        For Each c In Data
            Dim node As TreeNode = tree.Nodes.Add(c.ToString)
            node.Tag = c
        Next
        If tree.Nodes.Count > 0 Then
            tree.SelectedNode = tree.Nodes(0)
        End If
        UpdateButtons()
    End Sub
    Private Sub CreateDataFromForm()
        Dim i As Integer = 1

        ' Reorder Strap Positions
        Data.Clear()
        ' Tree order sets StrapID: three nodes get 1, 2, 3, and after removing the middle one the
        ' other two become 1 and 2. Nodes without a record are skipped and take no number.
        For Each node As TreeNode In tree.Nodes
            If TypeOf (node.Tag) Is Coordination.Data.cStrapData Then
                Dim obj As Coordination.Data.cStrapData = node.Tag
                obj.StrapID = i
                Data.Add(obj)
                i += 1
            End If
        Next

        ' Send out the update!
        OnPropertyValueChanged(New ctrlAnalysisData.ChangedEventArgs(Data, "Strap Data Change"))
    End Sub
    Private Sub UpdateButtons()
        btnRemove.Enabled = (tree.SelectedNode IsNot Nothing)
        btnAdd.Enabled = True
    End Sub
    Private Sub DisplayStrapData(ByVal obj As Coordination.Data.cStrapData)
        ' A null record hides the detail group and leaves the boxes' old text.
        If obj IsNot Nothing Then
            ' Setting Text raises the TextChanged handlers, so showing a record can write its
            ' values back and raise PropertyValueChanged.
            txtBeamDown.Text = obj.BeamDown
            txtBeamUp.Text = obj.BeamUp
            txtFreqDown.Text = obj.FreqDown.ToString
            txtFreqUp.Text = obj.FreqUp.ToString
        End If

        ' Visibility
        groupStrap.Visible = (obj IsNot Nothing)
    End Sub
    Private Sub UpdateNode(ByVal node As TreeNode)
        If node IsNot Nothing AndAlso TypeOf node.Tag Is Coordination.Data.cStrapData Then
            DisplayStrapData(node.Tag)
        Else
            DisplayStrapData(Nothing)
        End If
        UpdateButtons()
    End Sub
    Private Sub tree_AfterSelect(sender As Object, e As System.Windows.Forms.TreeViewEventArgs) Handles tree.AfterSelect
        UpdateNode(e.Node)
    End Sub
    Private Sub txtBeamUp_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtBeamUp.TextChanged
        ' The selected record is changed in place, then the whole list is rebuilt and sent out.
        If TypeOf tree.SelectedNode.Tag Is Coordination.Data.cStrapData Then
            CType(tree.SelectedNode.Tag, Coordination.Data.cStrapData).BeamUp = txtBeamUp.Text
            CreateDataFromForm()
        End If
    End Sub

    Private Sub txtBeamDown_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtBeamDown.TextChanged
        If TypeOf tree.SelectedNode.Tag Is Coordination.Data.cStrapData Then
            CType(tree.SelectedNode.Tag, Coordination.Data.cStrapData).BeamDown = txtBeamDown.Text
            CreateDataFromForm()
        End If
    End Sub

    Private Sub txtFreqUp_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtFreqUp.TextChanged
        Dim val As Single

        ' Clearing first lets a valid entry remove an earlier error marker.
        err.SetError(txtFreqUp, "")

        ' Text that fails to parse, such as "12a", leaves the stored value unchanged and shows an
        ' error beside the box; "12.5" is stored as 12.5.
        If Single.TryParse(txtFreqUp.Text, val) Then
            If TypeOf tree.SelectedNode.Tag Is Coordination.Data.cStrapData Then
                CType(tree.SelectedNode.Tag, Coordination.Data.cStrapData).FreqUp = val
                CreateDataFromForm()
            End If
        Else
            err.SetError(txtFreqUp, "Unable to convert '" & txtFreqUp.Text & "' to numeric data.")
        End If
    End Sub

    Private Sub txtFreqDown_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtFreqDown.TextChanged
        Dim val As Single

        err.SetError(txtFreqDown, "")

        If Single.TryParse(txtFreqDown.Text, val) Then
            If TypeOf tree.SelectedNode.Tag Is Coordination.Data.cStrapData Then
                CType(tree.SelectedNode.Tag, Coordination.Data.cStrapData).FreqDown = val
                CreateDataFromForm()
            End If
        Else
            err.SetError(txtFreqDown, "Unable to convert '" & txtFreqDown.Text & "' to numeric data.")
        End If
    End Sub
    Private Sub btnAdd_Click(sender As Object, e As System.EventArgs) Handles btnAdd.Click
        ' Add Node
        Dim node As New TreeNode(tree.Nodes.Count + 1)
        node.Tag = New Coordination.Data.cStrapData
        tree.Focus()
        tree.Nodes.Add(node)
        ' Selecting the new node shows its fields for editing before the list is rebuilt.
        tree.SelectedNode = node
        CreateDataFromForm()
        UpdateButtons()
    End Sub

    Private Sub btnRemove_Click(sender As Object, e As System.EventArgs) Handles btnRemove.Click
        tree.Focus()
        ' UpdateButtons enables this button only while a node is selected.
        tree.SelectedNode.Remove()

        ' Rename Tree
        Dim i As Integer = 1
        For Each node As TreeNode In tree.Nodes
            node.Text = i.ToString
            i += 1
        Next

        ' Refreshes the detail group for the tree's new selection, hiding it when none remains.
        UpdateNode(tree.SelectedNode)
        CreateDataFromForm()
    End Sub

End Class
