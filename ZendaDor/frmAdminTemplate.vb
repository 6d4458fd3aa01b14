''' <summary>
''' Edits a list of administration entries held as top-level tree nodes, each node's Tag carrying an
''' AdminData built from three combo boxes: administration, satellite organisation and operating
''' agency. Initialize fills the tree from a template and loads the administration combo from the
''' reference table. Selecting a node pushes its AdminData into the combos through
''' PerformSelectNode, and changing a combo writes a fresh AdminData back onto the selected node
''' through UpdateSelectedItem. Data rebuilds a template from the node tags, and blnInitializing
''' suppresses the write-back while the combos are being filled or cascaded.
''' </summary>
Public Class frmAdminTemplate
    ''' <summary>
    ''' Starts True so combo events raised before Initialize finishes do not rewrite node tags.
    ''' Initialize clears it at its end, and cmbAdmin_SelectedIndexChanged sets it only for the
    ''' length of its cascade.
    ''' </summary>
    Private blnInitializing As Boolean = True

    Public ReadOnly Property Data() As Reports.AdminTemplate
        Get
            Dim template As New Reports.AdminTemplate
            ' Only top-level nodes are read, in tree order, and nodes whose Tag is not AdminData
            ' are skipped, so the template can hold fewer entries than the tree shows.
            For Each node As TreeNode In tree.Nodes
                If (Not (node.Tag Is Nothing)) AndAlso (TypeOf node.Tag Is Reports.AdminTemplate.AdminData) Then
                    template.Data.Add(node.Tag)
                End If
            Next
            Return template
        End Get
    End Property

    Public Sub Initialize(ByVal data As Reports.AdminTemplate)
        'Load preferences
        Dim nodes As New List(Of TreeNode)
        If Not (data Is Nothing) Then
            For Each admin As ZendaDor.Reports.AdminTemplate.AdminData In data.Data
                Dim node As New TreeNode(admin.ToString)
                node.Tag = admin
                nodes.Add(node)
            Next
            tree.Nodes.AddRange(nodes.ToArray)
            ' When there are nodes, the first one is selected and its data is shown through
            ' tree_AfterSelect. When there are none, the edit group is hidden directly.
            If tree.Nodes.Count > 0 Then
                tree.SelectedNode = tree.Nodes(0)
            Else
                PerformSelectNode(Nothing)
            End If
        Else
            PerformSelectNode(Nothing)
        End If
        'Update UI
        Dim lst As List(Of IFIC_Processing.AdminInformation) = RetrieveAdminInformation()
        For Each info As ZendaDor.IFIC_Processing.AdminInformation In lst
            cmbAdmin.Items.Add(info)
        Next
        ' The flag is cleared only after cmbAdmin is filled, so from here on user changes to the
        ' combos reach UpdateSelectedItem.
        blnInitializing = False
    End Sub

    Private Function ValidateData() As Boolean
        ' Only the first top-level node is checked, so an empty tree gives False and later nodes
        ' are never inspected.
        If (tree.Nodes.Count > 0) AndAlso (TypeOf (tree.Nodes(0).Tag) Is Reports.AdminTemplate.AdminData) Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Function RetrieveAdminInformation() As List(Of IFIC_Processing.AdminInformation)
        Dim lst As New List(Of IFIC_Processing.AdminInformation)
        ' One AdminInformation per row of the administration table, sorted by that type's own
        ' comparison. The first entry after sorting is the default used by toolAdd and
        ' PerformSelectNode.
        For Each row As DataRow In ZendaDor.Main.ITU_REFDB_ADM.DT.Rows
            Dim info As New IFIC_Processing.AdminInformation(row)
            lst.Add(info)
        Next
        lst.Sort()
        Return lst
    End Function

    Private Function RetrieveSatelliteOrganisationInformation(ByVal strAdmin As String) As List(Of IFIC_Processing.SatelliteOrganisationInformation)
        Dim lst As New List(Of IFIC_Processing.SatelliteOrganisationInformation)
        ' Rows are matched on the "adm" key against the administration name passed in.
        For Each info As Dictionary(Of String, Object) In ZendaDor.Main.ITU_REFDB_SAT_ORG.Lookup("adm", strAdmin)
            Dim obj As New IFIC_Processing.SatelliteOrganisationInformation(info)
            lst.Add(obj)
        Next
        lst.Sort()
        Return lst
    End Function

    Private Function RetrieveOperatingAgencyInformation(ByVal strAdmin As String) As List(Of IFIC_Processing.OperatingAgencyInformation)
        Dim lst As New List(Of IFIC_Processing.OperatingAgencyInformation)
        For Each info As Dictionary(Of String, Object) In ZendaDor.Main.ITU_REFDB_OP_AGENCY.Lookup("adm", strAdmin)
            Dim obj As New IFIC_Processing.OperatingAgencyInformation(info)
            lst.Add(obj)
        Next
        lst.Sort()
        Return lst
    End Function

    Private Sub UpdateSatelliteOrganisation()
        If (Not cmbAdmin.SelectedItem Is Nothing) AndAlso TypeOf (cmbAdmin.SelectedItem) Is IFIC_Processing.AdminInformation Then
            Dim adm As IFIC_Processing.AdminInformation = cmbAdmin.SelectedItem
            'Clear the list
            cmbSatOrg.Items.Clear()
            ' The "NONE" string sits at index 0, so it is the fallback when no stored organisation
            ' matches. Because it is not a SatelliteOrganisationInformation, choosing it leaves
            ' that AdminData field unset.
            cmbSatOrg.Items.Add("NONE")
            'Load the satellite organization information
            Dim lst As List(Of IFIC_Processing.SatelliteOrganisationInformation) = RetrieveSatelliteOrganisationInformation(adm.Name)
            For Each satOrg As IFIC_Processing.SatelliteOrganisationInformation In lst
                cmbSatOrg.Items.Add(satOrg)
            Next
        End If
    End Sub

    Private Sub UpdateOperatingAgency()
        If (Not cmbAdmin.SelectedItem Is Nothing) AndAlso TypeOf (cmbAdmin.SelectedItem) Is IFIC_Processing.AdminInformation Then
            Dim adm As IFIC_Processing.AdminInformation = cmbAdmin.SelectedItem
            'Clear the list
            cmbOperator.Items.Clear()
            ' "ALL" plays the same role here: it is the index-0 fallback, and choosing it leaves
            ' OperatingAgency unset.
            cmbOperator.Items.Add("ALL")
            'Load the operating agency information
            Dim lst As List(Of IFIC_Processing.OperatingAgencyInformation) = RetrieveOperatingAgencyInformation(adm.Name)
            For Each operatingAgency As IFIC_Processing.OperatingAgencyInformation In lst
                cmbOperator.Items.Add(operatingAgency)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns the combo's own item instance that Equals obj, so it can be assigned to
    ''' SelectedItem. The TypeOf test skips the placeholder strings, and Nothing means there is no
    ''' match.
    ''' </summary>
    Private Function ComboLookup(Of T)(ByVal cmb As ComboBox, ByVal obj As T) As Object
        For Each value As Object In cmb.Items
            If (TypeOf value Is T) AndAlso (value.Equals(obj)) Then
                Return value
            End If
        Next
        Return Nothing
    End Function

    Private Sub UpdateSelectedItem()
        If Not tree.SelectedNode Is Nothing Then
            ' A new AdminData is built on every change instead of editing the old one. Any combo
            ' without a typed selection leaves its field at the AdminData default.
            Dim adminData As New Reports.AdminTemplate.AdminData
            'Update data object
            If (Not cmbAdmin.SelectedItem Is Nothing) AndAlso (TypeOf (cmbAdmin.SelectedItem) Is IFIC_Processing.AdminInformation) Then
                adminData.Admin = CType(cmbAdmin.SelectedItem, IFIC_Processing.AdminInformation).Clone
            End If
            If (Not cmbSatOrg.SelectedItem Is Nothing) AndAlso (TypeOf (cmbSatOrg.SelectedItem) Is IFIC_Processing.SatelliteOrganisationInformation) Then
                adminData.SatelliteOrganisation = CType(cmbSatOrg.SelectedItem, IFIC_Processing.SatelliteOrganisationInformation).Clone
            End If
            If (Not cmbOperator.SelectedItem Is Nothing) AndAlso (TypeOf (cmbOperator.SelectedItem) Is IFIC_Processing.OperatingAgencyInformation) Then
                adminData.OperatingAgency = CType(cmbOperator.SelectedItem, IFIC_Processing.OperatingAgencyInformation).Clone
            End If
            'Update node information
            tree.SelectedNode.Text = adminData.ToString
            tree.SelectedNode.Tag = adminData
        End If
    End Sub

    Private Sub PerformSelectNode(ByVal node As TreeNode)
        If (Not node Is Nothing) AndAlso (TypeOf node.Tag Is Reports.AdminTemplate.AdminData) Then
            ' The tag is captured before any combo changes. Setting cmbAdmin fires
            ' cmbAdmin_SelectedIndexChanged, which resets the dependent combos to index 0 and
            ' rewrites node.Tag. The lookups below therefore have to use this saved copy; its
            ' later combo selections then write the stored values back.
            Dim adminData As Reports.AdminTemplate.AdminData = node.Tag
            Dim item As Object
            'Retrieve admin information
            item = ComboLookup(Of IFIC_Processing.AdminInformation)(cmbAdmin, adminData.Admin)
            If item Is Nothing Then
                ' If the stored admin is no longer in the list, the first sorted administration is
                ' shown instead.
                cmbAdmin.SelectedIndex = 0
            Else
                cmbAdmin.SelectedItem = item
            End If
            'Retrieve satellite organisation information
            UpdateSatelliteOrganisation()
            item = ComboLookup(Of IFIC_Processing.SatelliteOrganisationInformation)(cmbSatOrg, adminData.SatelliteOrganisation)
            If item Is Nothing Then
                cmbSatOrg.SelectedIndex = 0
            Else
                cmbSatOrg.SelectedItem = item
            End If
            'Retrieve operating agency information
            UpdateOperatingAgency()
            item = Nothing
            item = ComboLookup(Of IFIC_Processing.OperatingAgencyInformation)(cmbOperator, adminData.OperatingAgency)
            If item Is Nothing Then
                cmbOperator.SelectedIndex = 0
            Else
                cmbOperator.SelectedItem = item
            End If

            'Show the UI
            groupAdmin.Visible = True
        Else
            groupAdmin.Visible = False
        End If
    End Sub

    Private Sub frmMain_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                ' F1 opens the help topic for this form.
                OpenHelp(Me, "Administration Template")
        End Select
    End Sub

    Private Sub cmbAdmin_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbAdmin.SelectedIndexChanged
        If Not blnInitializing Then
            ' Raising the flag keeps the index resets below from each calling UpdateSelectedItem
            ' through cmb_SelectedIndexChanged. The node is written once, at the end, after the
            ' flag is cleared.
            blnInitializing = True
            UpdateSatelliteOrganisation()
            If cmbSatOrg.Items.Count > 0 Then
                cmbSatOrg.SelectedIndex = 0
            End If
            UpdateOperatingAgency()
            If cmbOperator.Items.Count > 0 Then
                cmbOperator.SelectedIndex = 0
            End If
            ValidateData()
            blnInitializing = False
            UpdateSelectedItem()
        End If
    End Sub

    ''' <summary>
    ''' One handler serves both dependent combos, since either change only needs the selected node
    ''' rewritten.
    ''' </summary>
    Private Sub cmb_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSatOrg.SelectedIndexChanged, cmbOperator.SelectedIndexChanged
        If Not blnInitializing Then
            UpdateSelectedItem()
        End If
    End Sub

    Private Sub tree_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tree.AfterSelect
        PerformSelectNode(tree.SelectedNode)
    End Sub

    Private Sub tool_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolAdd.Click, toolRemove.Click
        Dim btn As ToolStripButton = sender
        ' The clicked button is identified by comparing names, because both buttons share this
        ' handler.
        Select Case btn.Name
            Case toolAdd.Name
                Dim admin As New Reports.AdminTemplate.AdminData
                ' A new entry starts with the first administration in cmbAdmin and no organisation
                ' or agency. Selecting it then shows it through tree_AfterSelect.
                admin.Admin = cmbAdmin.Items(0)
                Dim node As New TreeNode(admin.ToString)
                node.Tag = admin
                tree.Nodes.Add(node)
                tree.SelectedNode = node
            Case toolRemove.Name
                If tree.SelectedNode IsNot Nothing Then
                    ' Only the selected node is removed, and its AdminData leaves Data with it.
                    tree.SelectedNode.Remove()
                End If
        End Select
    End Sub

End Class
