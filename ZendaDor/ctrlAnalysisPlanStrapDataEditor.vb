''' <summary>
''' A WinForms editor control for a list of plan strap records, where each record is a top-level
''' tree node and the node's Tag holds the record. Initialize must run first: it fills Data with
''' clones of the caller's items and builds the tree from them. Selecting a node shows its four
''' values in text boxes. Each value that parses is written straight into that node's record.
''' CreateDataFromForm then rebuilds Data in tree order and raises PropertyValueChanged with the
''' list. Adding or removing a node goes through the same rebuild and event.
''' </summary>
Public Class ctrlAnalysisPlanStrapDataEditor
    Private Data As List(Of Coordination.Data.cPlanStrapData)
    Public Event PropertyValueChanged As EventHandler(Of ctrlAnalysisData.ChangedEventArgs)
    Private blnInitializing As Boolean = True

    Public Sub Initialize(strTitle As String, obj As List(Of Coordination.Data.cPlanStrapData))
        'initialize the container
        Me.group.Text = strTitle
        Me.groupStrap.Visible = False

        'load the data
        If obj Is Nothing Then
            ' A Nothing argument gives an empty editor rather than an error.
            Data = New List(Of Coordination.Data.cPlanStrapData)
        Else
            Data = New List(Of Coordination.Data.cPlanStrapData)
            For i As Integer = 0 To obj.Count - 1
                ' Items are copied with Clone, so the edits below act on this control's copies,
                ' and the caller's list itself is not kept.
                Data.Add(obj(i).Clone())
            Next i
        End If

        'display
        Me.PopulateForm()
    End Sub

    Protected Overridable Sub OnPropertyValueChanged(e As ctrlAnalysisData.ChangedEventArgs)
        RaiseEvent PropertyValueChanged(Me, e)
    End Sub
    Private Sub PopulateForm()
        tree.Nodes.Clear()

        For Each pStrap As Coordination.Data.cPlanStrapData In Data
            ' The Tag holds the record itself, which lets the TextChanged handlers write edits
            ' back to it through the selected node.
            With tree.Nodes.Add(pStrap.ToString)
                .Tag = pStrap
            End With
        Next pStrap
        ' Setting the selection raises AfterSelect, which shows the first strap's values. With an
        ' empty list nothing is selected and the strap panel stays hidden.
        If tree.Nodes.Count > 0 Then tree.SelectedNode = tree.Nodes(0)

        Call Me.UpdateButtons()
    End Sub
    Private Sub CreateDataFromForm()
        ' Data is refilled from the tree each time, so node order sets list order, and nodes
        ' without a strap Tag are skipped.
        Data.Clear()
        For Each oNode As TreeNode In tree.Nodes
            If TypeOf oNode.Tag Is Coordination.Data.cPlanStrapData Then
                Dim pStrap As Coordination.Data.cPlanStrapData = oNode.Tag
                Data.Add(pStrap)
            End If
        Next oNode

        ' The event argument carries the Data list, which is cleared and refilled by the next
        ' edit.
        OnPropertyValueChanged(New ctrlAnalysisData.ChangedEventArgs(Data, "Plan Strap Data Change"))
    End Sub
    Private Sub UpdateButtons()
        btnRemove.Enabled = tree.SelectedNode IsNot Nothing
        btnAdd.Enabled = True
    End Sub
    ''' <summary>
    ''' Setting these Text values can raise the TextChanged handlers. They parse each value back
    ''' into the selected record and raise the change event.
    ''' </summary>
    Private Sub DisplayStrapData(obj As Coordination.Data.cPlanStrapData)
        If obj IsNot Nothing Then
            txtGroupDown.Text = obj.GrpDn.ToString()
            txtGroupUp.Text = obj.GrpUp.ToString()
            txtFreqDown.Text = obj.FreqDn.ToString()
            txtFreqUp.Text = obj.FreqUp.ToString()
        End If

        ' When Nothing is passed, the panel is hidden and the boxes keep their previous text.
        groupStrap.Visible = obj IsNot Nothing
    End Sub
    Private Sub tree_AfterSelect(sender As Object, e As System.Windows.Forms.TreeViewEventArgs) Handles tree.AfterSelect
        If e.Node IsNot Nothing AndAlso TypeOf e.Node.Tag Is Coordination.Data.cPlanStrapData Then
            'display the selected strap
            DisplayStrapData(e.Node.Tag)
        Else
            'hide
            DisplayStrapData(Nothing)
        End If
        UpdateButtons()
    End Sub

    Private Sub txtGroupUp_TextChanged(sender As Object, e As EventArgs) Handles txtGroupUp.TextChanged
        ' Any earlier error is cleared first. When parsing fails, the error icon is set, the
        ' record keeps its old value and no event is raised.
        err.SetError(txtGroupUp, "")
        Dim strValue As String = txtGroupUp.Text
        Dim intValue As Integer
        If Integer.TryParse(strValue, intValue) Then
            ' A valid value typed while no strap is selected is discarded.
            If Me.tree.SelectedNode IsNot Nothing AndAlso TypeOf Me.tree.SelectedNode.Tag Is Coordination.Data.cPlanStrapData Then
                CType(Me.tree.SelectedNode.Tag, Coordination.Data.cPlanStrapData).GrpUp = intValue
                CreateDataFromForm()
            End If
        Else
            err.SetError(txtGroupUp, "Unable to convert '" & strValue & "' to an integer.")
        End If
    End Sub
    Private Sub txtGroupDown_TextChanged(sender As Object, e As EventArgs) Handles txtGroupDown.TextChanged
        err.SetError(txtGroupDown, "")
        Dim strValue As String = txtGroupDown.Text
        Dim intValue As Integer
        If Integer.TryParse(strValue, intValue) Then
            If Me.tree.SelectedNode IsNot Nothing AndAlso TypeOf Me.tree.SelectedNode.Tag Is Coordination.Data.cPlanStrapData Then
                CType(Me.tree.SelectedNode.Tag, Coordination.Data.cPlanStrapData).GrpDn = intValue
                CreateDataFromForm()
            End If
        Else
            err.SetError(txtGroupDown, "Unable to convert '" & strValue & "' to an integer.")
        End If
    End Sub
    Private Sub txtFreqUp_TextChanged(sender As Object, e As System.EventArgs) Handles txtFreqUp.TextChanged
        err.SetError(txtFreqUp, "")
        Dim strValue As String = txtFreqUp.Text
        Dim sngValue As Single
        ' Single.TryParse uses the current culture's number format, so the accepted decimal
        ' separator depends on the machine's settings.
        If Single.TryParse(strValue, sngValue) Then
            If Me.tree.SelectedNode IsNot Nothing AndAlso TypeOf Me.tree.SelectedNode.Tag Is Coordination.Data.cPlanStrapData Then
                CType(Me.tree.SelectedNode.Tag, Coordination.Data.cPlanStrapData).FreqUp = sngValue
                CreateDataFromForm()
            End If
        Else
            err.SetError(txtFreqUp, "Unable to convert '" & strValue & "' to numeric data.")
        End If
    End Sub
    Private Sub txtFreqDown_TextChanged(sender As Object, e As System.EventArgs) Handles txtFreqDown.TextChanged
        err.SetError(txtFreqDown, "")
        Dim strValue As String = txtFreqDown.Text
        Dim sngValue As Single
        If Single.TryParse(strValue, sngValue) Then
            If Me.tree.SelectedNode IsNot Nothing AndAlso TypeOf Me.tree.SelectedNode.Tag Is Coordination.Data.cPlanStrapData Then
                CType(Me.tree.SelectedNode.Tag, Coordination.Data.cPlanStrapData).FreqDn = sngValue
                CreateDataFromForm()
            End If
        Else
            err.SetError(txtFreqDown, "Unable to convert '" & strValue & "' to numeric data.")
        End If
    End Sub
    Private Sub btnAdd_Click(sender As System.Object, e As System.EventArgs) Handles btnAdd.Click
        'add a node
        Dim strKey As String = (tree.Nodes.Count + 1).ToString()
        Dim oParentNode As New TreeNode(strKey)
        ' The new record starts with whatever defaults cPlanStrapData's constructor gives it.
        oParentNode.Tag = New Coordination.Data.cPlanStrapData

        'add the new strap
        tree.Nodes.Add(oParentNode)

        'select the new strap
        tree.SelectedNode = oParentNode

        'process new data
        CreateDataFromForm()

        'update the buttons
        Me.UpdateButtons()
    End Sub
    ''' <summary>
    ''' UpdateButtons enables Remove only while a node is selected, so SelectedNode is expected to
    ''' be set here.
    ''' </summary>
    Private Sub btnRemove_Click(sender As System.Object, e As System.EventArgs) Handles btnRemove.Click
        'drop the selected node
        tree.SelectedNode.Remove()

        'process new data
        CreateDataFromForm()

        'update the buttons
        UpdateButtons()
    End Sub
End Class
