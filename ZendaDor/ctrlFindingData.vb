Imports ZendaDor.Coordination.Data

''' <summary>
''' Class: ctrlFindingData
''' Description: This control will handle data entry for a collection of cFindingData objects.
''' </summary>
Public Class ctrlFindingData

    ' The internal data cache.
    Private Data As List(Of cFindingData)

    ' The property value changed event
    Public Event PropertyValueChanged As EventHandler(Of ctrlAnalysisData.ChangedEventArgs)

    ' A flag to store if we are currently handling a display event so we won't reprocess 
    ' an update event
    Private blnDisplaying As Boolean = False

    ''' <summary>
    ''' Function: Initialize
    ''' Description: This is the initialization method for this control. It will prepare the 
    ''' form and data for use.
    ''' </summary>
    ''' <param name="strTitle">The title for the primary "group" on this control</param>
    ''' <param name="obj">The information to load into this control for editing</param>
    Public Sub Initialize(ByVal strTitle As String, ByVal obj As List(Of cFindingData))

        ' Set the group title
        Me.group.Text = strTitle

        ' Hide the data group
        Me.groupData.Visible = False

        ' Store the data
        If obj Is Nothing Then
            ' A Nothing input gives an empty list, so PopulateForm adds no nodes.
            Me.Data = New List(Of cFindingData)
        Else
            ' The panel builds its own list, so adding or removing rows never changes the caller's
            ' list. Edits go to the objects returned by Clone.
            Me.Data = New List(Of cFindingData)
            For f As Integer = 0 To obj.Count - 1
                Me.Data.Add(obj(f).Clone)
            Next
        End If

        ' Populate the form
        Me.PopulateForm()

    End Sub

    ''' <summary>
    ''' Routine: OnPropertyValueChanged
    ''' Data raised to inform a host control that the value of a form field has changed.
    ''' </summary>
    ''' <param name="e">The ChangedEventArgs containing the updated data.</param>
    Protected Overridable Sub OnPropertyValueChanged(ByVal e As ctrlAnalysisData.ChangedEventArgs)

        ' Raise the event to any attached handlers.
        RaiseEvent PropertyValueChanged(Me, e)

    End Sub

    ''' <summary>
    ''' Routine: PopulateForm
    ''' Description: This is the oppuite of createdatafromform -- for each field on the form, this routine will populate it with the information from the underlying data object.
    ''' </summary>
    Private Sub PopulateForm()

        ' Clear the tree
        Me.tree.Nodes.Clear()

        ' Add each of the data items to the tree
        For Each d As cFindingData In Me.Data
            ' The Tag holds the record itself. Handlers find the record to edit from the selected
            ' node's Tag.
            Dim node As New TreeNode(d.ToString)
            node.Tag = d
            Me.tree.Nodes.Add(node)
        Next

        ' Select the first node
        If Me.tree.Nodes.Count > 0 Then
            ' Selecting the node raises AfterSelect, which shows the first record. DisplayData
            ' sets the display flag, so loading never raises PropertyValueChanged. With no nodes,
            ' the data group stays hidden.
            Me.tree.SelectedNode = Me.tree.Nodes(0)
        End If

        ' Update the button status
        Me.UpdateButtons()

    End Sub

    ''' <summary>
    ''' Routine: CreateDataFromForm
    ''' Description: This routine will create the data object from form fields. 
    ''' </summary>
    Private Sub CreateDataFromForm()

        ' First, initialize the data object if required
        If Me.Data Is Nothing Then
            Me.Data = New List(Of cFindingData)
        End If

        ' Clear the current data from the object
        Me.Data.Clear()

        ' Now, parse each of the items from the tree back into our object.
        For Each n As TreeNode In Me.tree.Nodes
            ' Data is rebuilt in tree order from the node Tags. The host therefore receives the
            ' same objects the handlers edit in place.
            If TypeOf n.Tag Is cFindingData Then
                Dim dat As cFindingData = n.Tag
                Me.Data.Add(dat)
            End If
        Next

        ' Finally, clear the data if there are no items
        If Me.Data.Count = 0 Then
            Me.Data = Nothing
        End If

        ' Raise the changed event so the change can be processed
        Me.OnPropertyValueChanged(New ctrlAnalysisData.ChangedEventArgs(Me.Data, "Finding Data Change"))

    End Sub

    ''' <summary>
    ''' Routine: UpdateButtons
    ''' Description: This routine will update the button status based on the current form.
    ''' </summary>
    Private Sub UpdateButtons()

        ' Initialize
        Me.btnRemove.Enabled = Not Me.tree.SelectedNode Is Nothing
        ' Add never depends on the selection, so a new record can always be started.
        Me.btnAdd.Enabled = True

    End Sub

    ''' <summary>
    ''' Function: DisplayData
    ''' Description: This routine will populate the form with the associated data.
    ''' </summary>
    ''' <param name="obj">The data to load into the form</param>
    Private Sub DisplayData(ByVal obj As cFindingData)

        ' Set a flag to indicate that we are currently loading 
        ' data and events should not be processed.
        Me.blnDisplaying = True

        ' Test that data was passed
        If Not obj Is Nothing Then

            ' Populate the type
            If obj.FindingType Is Nothing Then
                ' The indexes below must match the order of cmbType.Items in the designer.
                ' "(none)" is at 0, followed by the letters, and there is no B or T. An unknown or
                ' blank code falls to 0.
                Me.cmbType.SelectedIndex = 0
            Else
                Select Case obj.FindingType.ToUpper.Trim
                    Case "A" : Me.cmbType.SelectedIndex = 1
                    Case "C" : Me.cmbType.SelectedIndex = 2
                    Case "D" : Me.cmbType.SelectedIndex = 3
                    Case "E" : Me.cmbType.SelectedIndex = 4
                    Case "F" : Me.cmbType.SelectedIndex = 5
                    Case "G" : Me.cmbType.SelectedIndex = 6
                    Case "H" : Me.cmbType.SelectedIndex = 7
                    Case "I" : Me.cmbType.SelectedIndex = 8
                    Case "J" : Me.cmbType.SelectedIndex = 9
                    Case "K" : Me.cmbType.SelectedIndex = 10
                    Case "L" : Me.cmbType.SelectedIndex = 11
                    Case "M" : Me.cmbType.SelectedIndex = 12
                    Case "N" : Me.cmbType.SelectedIndex = 13
                    Case "O" : Me.cmbType.SelectedIndex = 14
                    Case "P" : Me.cmbType.SelectedIndex = 15
                    Case "Q" : Me.cmbType.SelectedIndex = 16
                    Case "R" : Me.cmbType.SelectedIndex = 17
                    Case "S" : Me.cmbType.SelectedIndex = 18
                    Case "U" : Me.cmbType.SelectedIndex = 19
                    Case "V" : Me.cmbType.SelectedIndex = 20
                    Case Else : Me.cmbType.SelectedIndex = 0
                End Select
            End If

            ' Update the description
            Me.UpdateDescription()

            ' Now, update the date
            Me.chkDate.Checked = obj.FindingDate.HasValue
            Me.dt.Visible = obj.FindingDate.HasValue
            If obj.FindingDate.HasValue Then Me.dt.Value = obj.FindingDate.Value

            ' Finally, the provision
            Me.txtProvision.Text = obj.Provision

        End If

        ' Finally, show the form based on whether data was passed and 
        ' turn off the display flag
        Me.groupData.Visible = (Not obj Is Nothing)
        ' The flag is cleared only after every field is set. Each field write above fires its
        ' change handler, and the flag makes those handlers skip saving.
        Me.blnDisplaying = False

    End Sub

    ''' <summary>
    ''' Routine: UpdateDescription
    ''' Description: This routine will update the description of the finding field on the form.
    ''' </summary>
    Private Sub UpdateDescription()

        ' Get the selected finding item
        Dim v As String = Me.cmbType.SelectedItem.ToString

        ' Cases must match the combo item text exactly. Every item has a case, so the label is
        ' always replaced. An item must be selected before this runs.
        Select Case v
            Case "A" : Me.lblDescription.Text = "BR Date of Review: This assignment is recorded in MIFR on a provisional basis before it is put into use. If the notifying administration has not confirmed the putting into use by the date specified, the assignment will be deleted."
            Case "C" : Me.lblDescription.Text = "BR Date of Review: To store the expiry date of the use of a group of assignments after it has been brought into use (e.g. 15 year expiry date of List assignments brought into use in case of App. 30 and 30A Lists)."
            Case "D" : Me.lblDescription.Text = "BR Date of Review: In accordance with the provisions of the Radio Regulations, the use of this assignment has been suspended. If the notifying administration has not brought back into use this assignment by the date specified, it will be deleted."
            Case "E" : Me.lblDescription.Text = "BR Regulatory Date: The date on which the request for Special-Procedure under Resolution 553 cases is received; This date will be different from that of the date from which an assignment is taken into account according to the RR (2D date) which will be established by the Bureau according to Paragraph 10 of Attachment to Resolution 553 (WRC-12)."
            Case "F" : Me.lblDescription.Text = "BR Date of Review: In accordance with the provisions of the Radio Regulations, which apply to the frequency band in which this assignment is situated, this assignment will be reviewed on the date specified."
            Case "G" : Me.lblDescription.Text = "BR Regulatory Date: The Regulatory deadline date to be used as a regulatory time limit for bringing into use. Required for coordination. notification and Plan notices."
            Case "H" : Me.lblDescription.Text = "BR Regulatory Date: The Regulatory deadline date to be used as regulatory time limit for submission of CR. Required for API (No. 9.5D) notices."
            Case "I" : Me.lblDescription.Text = "BR Regulatory Date: The date of receipt of the complete due diligence information. Required for notices othr than Resolution 49 and Resolution 552 (WRC-12)."
            Case "J" : Me.lblDescription.Text = "BR Regulatory Date: The confirmed date of bringing into use."
            Case "K" : Me.lblDescription.Text = "BR Regulatory Date: The date of receipt of the corresponding coordination request group of frequency assignments. Required for notification notices only."
            Case "L" : Me.lblDescription.Text = "BR Regulatory Date: The date of receipt of launch failure information. Required only for App. 30, 30A and 30B notices."
            Case "M" : Me.lblDescription.Text = "BR Regulatory Date: The date of receipt of the corresponding assignment in the MIFR with a favourable finding. Required for certain App. 30 Art 4 notices."
            Case "N" : Me.lblDescription.Text = "BR Regulatory Date: The date of receipt of the corresponding Notification information received in 21.4 - 22 GHz band for implementing PFD masks Resolution 553 (WRC-12)."
            Case "O" : Me.lblDescription.Text = "BR Regulatory Date: The date on which ordinary case in the 21.4 - 22 GHz band is received; This date will be the same as that of the date from which an assignment is taken into account according to the RR (2D Date)."
            Case "P" : Me.lblDescription.Text = "BR Regulatory Date: The date the assignment entered into the Plan/List. Required only for App. 30, 30A and 30B notices."
            Case "Q" : Me.lblDescription.Text = "BR Regulatory Date: The date of receipt of the related Part A submission. Required only for App. 30, 30A and 30B notices."
            Case "R" : Me.lblDescription.Text = "BR Regulatory Date: The Bureau has been informed that use of this assignment, which had been suspended, was resumed on that date."
            Case "S" : Me.lblDescription.Text = "BR Regulatory Date: The Bureau has been informed that use of this assignment is suspended as from that date."
            Case "U" : Me.lblDescription.Text = "BR Regulatory Date: The first date of bringing into use (point h) of Annex 2 to Resolution 552. This date has already been provided under Article 11 and is inserted by the Bureau."
            Case "V" : Me.lblDescription.Text = "BR Regulatory Date: The date of receipt of the first notification request submitted by the administration."
            Case "(none)" : Me.lblDescription.Text = "No finding type."
        End Select

    End Sub

    ''' <summary>
    ''' Routine: UpdateNode
    ''' Description: This routine will update data based on the selected node.
    ''' </summary>
    ''' <param name="node">The node to update from</param>
    Private Sub UpdateNode(ByVal node As TreeNode)

        ' Load the data into the form
        If Not node Is Nothing AndAlso TypeOf node.Tag Is cFindingData Then
            Me.DisplayData(node.Tag)
        Else
            Me.DisplayData(Nothing)
        End If

        ' Update the buttons
        Me.UpdateButtons()

    End Sub

    Private Sub tree_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles tree.AfterSelect

        ' Update the data
        Me.UpdateNode(e.Node)

    End Sub

    ''' <summary>
    ''' The display flag keeps DisplayData's own writes from being saved back and raised as user
    ''' changes.
    ''' </summary>
    Private Sub txtProvision_TextChanged(sender As Object, e As EventArgs) Handles txtProvision.TextChanged

        ' Check that we are not currently displaying data
        If Not Me.blnDisplaying AndAlso TypeOf (Me.tree.SelectedNode.Tag) Is cFindingData Then

            ' Update the text
            Dim dat As cFindingData = Me.tree.SelectedNode.Tag
            ' The edit goes straight into the Tag object. The node text is re-read from it so the
            ' tree label follows the edit.
            dat.Provision = Me.txtProvision.Text
            Me.tree.SelectedNode.Text = dat.ToString

            ' Update the finding data
            Me.CreateDataFromForm()

        End If

    End Sub

    ''' <summary>
    ''' The same display-flag guard as the provision handler applies here. The description is
    ''' refreshed explicitly because DisplayData calls UpdateDescription itself only while loading.
    ''' </summary>
    Private Sub cmbType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbType.SelectedIndexChanged

        ' Check that we are not currently displaying data
        If Not Me.blnDisplaying AndAlso TypeOf (Me.tree.SelectedNode.Tag) Is cFindingData Then

            ' Save the field back to our data store
            Dim dat As cFindingData = Me.tree.SelectedNode.Tag
            ' Choosing "(none)" stores Nothing. DisplayData maps it back to index 0.
            Dim strType As String = Me.cmbType.SelectedItem.ToString
            dat.FindingType = If(strType = "(none)", Nothing, strType)
            Me.tree.SelectedNode.Text = dat.ToString

            ' Update the description
            Me.UpdateDescription()

            ' Update the finding data
            Me.CreateDataFromForm()

        End If

    End Sub

    Private Sub dt_ValueChanged(sender As Object, e As EventArgs) Handles dt.ValueChanged

        ' Check that we are not currently displaying data
        If Not Me.blnDisplaying AndAlso TypeOf (Me.tree.SelectedNode.Tag) Is cFindingData Then

            ' Update the date
            Dim dat As cFindingData = Me.tree.SelectedNode.Tag
            dat.FindingDate = Me.dt.Value
            Me.tree.SelectedNode.Text = dat.ToString

            ' Update the finding data
            Me.CreateDataFromForm()

        End If

    End Sub

    ''' <summary>
    ''' The picker is shown or hidden only for a user change. DisplayData sets its visibility
    ''' directly.
    ''' </summary>
    Private Sub chkDate_CheckedChanged(sender As Object, e As EventArgs) Handles chkDate.CheckedChanged

        ' Check that we are not currently displaying data
        If Not Me.blnDisplaying AndAlso TypeOf (Me.tree.SelectedNode.Tag) Is cFindingData Then

            ' Update the visibility of the date field
            Me.dt.Visible = Me.chkDate.Checked

            ' Now, test if we should insert a date field
            Dim dat As cFindingData = Me.tree.SelectedNode.Tag
            If Me.chkDate.Checked Then
                ' Checking the box takes whatever the picker currently shows. This may be the
                ' default current date or a value left from another record.
                dat.FindingDate = Me.dt.Value
            Else
                ' FindingDate is nullable (HasValue is used), so Nothing clears it rather than
                ' storing a zero date.
                dat.FindingDate = Nothing
            End If
            Me.tree.SelectedNode.Text = dat.ToString

            ' Update the finding data
            Me.CreateDataFromForm()

        End If

    End Sub

    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click

        ' New Entry
        Dim dat As New cFindingData

        ' Add this to the current tree
        Dim n As New TreeNode(dat.ToString)
        n.Tag = dat

        Me.tree.Focus()
        Me.tree.Nodes.Add(n)
        ' Setting SelectedNode raises AfterSelect, which shows the new blank record. This happens
        ' before the change event is raised below.
        Me.tree.SelectedNode = n

        ' Handle the event to the parent control
        Me.CreateDataFromForm()

        ' Finally, force a button update
        Me.UpdateButtons()

    End Sub

    ''' <summary>
    ''' Remove is enabled only while a node is selected, so n is set. After removal the tree's new
    ''' selection, or Nothing when the list is empty, drives UpdateNode. Nothing hides the data
    ''' group.
    ''' </summary>
    Private Sub btnRemove_Click(sender As Object, e As EventArgs) Handles btnRemove.Click

        ' Set the focus to the tree
        Me.tree.Focus()

        ' Store the current node
        Dim n As TreeNode = Me.tree.SelectedNode

        ' Remove this node
        n.Remove()

        ' Update the tree
        Me.UpdateNode(Me.tree.SelectedNode)

        ' Finally, raise a changed event
        Me.CreateDataFromForm()

    End Sub

End Class
