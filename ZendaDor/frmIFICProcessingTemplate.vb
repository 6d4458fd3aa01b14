''' <summary>
''' A dialog for editing an IFIC processing template. Initialize fills the administration,
''' satellite-organisation and operator combos, the country tree, the database list and the options
''' control from a template, and Data builds a new template from the current control state each time
''' it is read. The selected administration drives the other three lists: the Update methods
''' re-query the reference tables by the administration's name. blnIsInitializing keeps the change
''' handlers idle while Initialize fills the controls. If the reference database is unavailable, a
''' compatibility panel is shown whose refresh button runs Initialize again. OK and Examine are
''' enabled only while the rebuilt template reports Valid.
''' </summary>
Public Class frmIFICProcessingTemplate

    ''' <summary>
    ''' Holds the template given to Initialize, or a new one when none was given and the reference
    ''' database is present. Its Name and Key are copied into every template built from the form,
    ''' and the refresh button passes it back to Initialize.
    ''' </summary>
    Private _Data As IFIC_Processing.IFICTemplate
    Public ReadOnly Property Data() As IFIC_Processing.IFICTemplate
        Get
            ' Returns a newly built template, not _Data, so changes made to the returned object do
            ' not reach the form.
            Return Me.ConstructDataFromForm()
        End Get
    End Property
    ''' <summary>
    ''' Stays True until Initialize finishes the reference-database branch. While it is set, the
    ''' cmbAdmin and lv handlers do nothing, so filling the controls does not start cascading
    ''' reloads that would reset the restored selections.
    ''' </summary>
    Private blnIsInitializing As Boolean = True

    Public Sub Initialize(ByVal objData As IFIC_Processing.IFICTemplate)

        ' Chooses which split panel is shown at the end. It is cleared only when the reference
        ' database is unavailable.
        Dim SHOW_DIALOG_NORMALLY As Boolean = True

        Me.Icon = My.Resources.ific_icon

        Me._Data = objData

        ' Only the satellite-organisation table is tested here, although this branch also reads
        ' the administration, operator and country tables.
        If ITU_REFDB_SAT_ORG IsNot Nothing Then

            Dim IsNew As Boolean = False

            ' A missing template is treated as new. IsNew later makes every country start checked.
            If objData Is Nothing Then
                objData = New IFIC_Processing.IFICTemplate
                IsNew = True
            End If
            Me._Data = objData

#Region "Padding icons for lv"
            ' These keys match the strImage values chosen in DatabaseDataToListViewItem and
            ' UpdateListViewItemWithDatabaseData.
            il.Images.Add("VALID", My.Resources.validate)
            il.Images.Add("ERROR", My.Resources.exclamationmark)
#End Region

#Region "Admin Data"

            Dim lstAdmin As List(Of IFIC_Processing.AdminInformation) = Me.RetrieveAdminInformation()
            For Each objAdmin As IFIC_Processing.AdminInformation In lstAdmin
                Me.cmbAdmin.Items.Add(objAdmin)
            Next

            ' ComboLookup returns the item that Equals the saved administration. If there is none,
            ' for example for a new template, the first sorted administration is selected.
            Dim objAdministration As Object = Me.ComboLookup(Of IFIC_Processing.AdminInformation)(Me.cmbAdmin, objData.Admin)
            If objAdministration Is Nothing Then
                Me.cmbAdmin.SelectedIndex = 0
            Else
                Me.cmbAdmin.SelectedItem = objAdministration
            End If

            ' Must run after the administration is selected, because it reads
            ' cmbAdmin.SelectedItem. The SelectedIndexChanged handler does not do this while
            ' blnIsInitializing is True.
            Me.UpdateSatelliteOrganisation()

            Dim objSatelliteOrganisation As Object = Me.ComboLookup(Of IFIC_Processing.SatelliteOrganisationInformation)(Me.cmbSatOrg, objData.SatelliteOrganisation)
            If objSatelliteOrganisation Is Nothing Then
                ' Index 0 is the "NONE" placeholder string. ConstructDataFromForm skips it, so the
                ' template keeps no satellite organisation.
                Me.cmbSatOrg.SelectedIndex = 0
            Else
                Me.cmbSatOrg.SelectedItem = objSatelliteOrganisation
            End If

            Me.UpdateOperatingAgency()

            'UPDATE OPERATOR
            Dim objOperatingAgency As Object = Nothing
            objOperatingAgency = Me.ComboLookup(Of IFIC_Processing.OperatingAgencyInformation)(Me.cmbOperator, objData.OperatingAgency)

            If objOperatingAgency Is Nothing Then
                ' Index 0 is the "ALL" placeholder added by UpdateOperatingAgency.
                Me.cmbOperator.SelectedIndex = 0
            Else
                Me.cmbOperator.SelectedItem = objOperatingAgency
            End If

            'UPDATE TERRITORY

            Me.UpdateCountry()

            ' UpdateCountry has just checked every node. For an existing template, each node is
            ' set again from whether the saved lstCountry Contains its tag, which relies on
            ' CountryInformation equality.
            For Each objParentNode As TreeNode In Me.treeCountry.Nodes
                If IsNew Then
                    objParentNode.Checked = True
                Else
                    If TypeOf objParentNode.Tag Is IFIC_Processing.CountryInformation Then
                        objParentNode.Checked = objData.lstCountry.Contains(CType(objParentNode.Tag, IFIC_Processing.CountryInformation))
                    Else
                        objParentNode.Checked = False
                    End If
                End If
            Next

#End Region

#Region "Data Location"
            ' Items are collected first and added to the list view in a single AddRange call.
            Dim arrLVItems As New List(Of ListViewItem)
            For Each objData2 As IFIC_Processing.DatabaseData In objData.lstData
                arrLVItems.Add(Me.DatabaseDataToListViewItem(objData2))
            Next
            If arrLVItems.Count > 0 Then
                Me.lv.Items.AddRange(arrLVItems.ToArray)
            End If

#End Region

#Region "Processing Options"

            ' The options control owns the processing options. They are read back through
            ' cOptions.Data in ConstructDataFromForm.
            Me.cOptions.Initialize(objData.Options)

#End Region

            Me.UpdateButtons()

            ' Validity is checked on the fully loaded form, and Examine follows the same state as
            ' OK.
            Me.btnOK.Enabled = Me.ValidateData()
            Me.btnExamine.Enabled = Me.btnOK.Enabled

            Me.blnIsInitializing = False
        Else
            ' In this branch the lists stay empty, and only the message and the refresh button are
            ' offered.
            Me.lblCompatibility.Text = "You must point to the ITU Space Reference Database in the options, or ensure it is not already in use by BR software, to use the IFIC Processing Setup."
            Me.btnCompatibilityRefresh.Visible = True
            SHOW_DIALOG_NORMALLY = False
        End If

        ' Panel1 holds the compatibility message and Panel2 holds the editor, so exactly one of
        ' them is collapsed.
        If SHOW_DIALOG_NORMALLY Then
            Me.btnCompatibilityRefresh.Visible = False
            splitCompatibility.Panel2Collapsed = False
            Me.splitCompatibility.Panel1Collapsed = True
        Else
            Me.splitCompatibility.Panel1Collapsed = False
            Me.splitCompatibility.Panel2Collapsed = True
        End If

    End Sub

    ''' <summary>
    ''' Builds the template from control state. Combo entries that fail the TypeOf test, such as the
    ''' "NONE" and "ALL" strings, leave that property unset. Only checked country nodes are added.
    ''' Data entries are taken in list order and are the same objects held in the item tags, so
    ''' changes made through the Criteria and Edit buttons appear here.
    ''' </summary>
    Private Function ConstructDataFromForm() As IFIC_Processing.IFICTemplate

        Dim objData As New IFIC_Processing.IFICTemplate

        With objData

            .Name = _Data.Name
            .Key = _Data.Key

            If Me.cmbAdmin.SelectedItem IsNot Nothing AndAlso TypeOf Me.cmbAdmin.SelectedItem Is IFIC_Processing.AdminInformation Then
                .Admin = DirectCast(Me.cmbAdmin.SelectedItem, IFIC_Processing.AdminInformation)
            End If

            If Me.cmbSatOrg.SelectedItem IsNot Nothing AndAlso TypeOf Me.cmbSatOrg.SelectedItem Is IFIC_Processing.SatelliteOrganisationInformation Then
                .SatelliteOrganisation = DirectCast(Me.cmbSatOrg.SelectedItem, IFIC_Processing.SatelliteOrganisationInformation)
            End If

            If Me.cmbOperator.SelectedItem IsNot Nothing AndAlso TypeOf Me.cmbOperator.SelectedItem Is IFIC_Processing.OperatingAgencyInformation Then
                .OperatingAgency = DirectCast(Me.cmbOperator.SelectedItem, IFIC_Processing.OperatingAgencyInformation)
            End If

#Region "Territory"

            For Each objCountryNode As TreeNode In Me.treeCountry.Nodes
                If objCountryNode.Checked Then
                    If TypeOf objCountryNode.Tag Is IFIC_Processing.CountryInformation Then
                        .lstCountry.Add(CType(objCountryNode.Tag, IFIC_Processing.CountryInformation))
                    End If
                End If
            Next

#End Region

#Region "Data Location"

            For Each objLI As ListViewItem In Me.lv.Items
                If objLI.Tag IsNot Nothing AndAlso TypeOf objLI.Tag Is IFIC_Processing.DatabaseData Then
                    .lstData.Add(CType(objLI.Tag, IFIC_Processing.DatabaseData))
                End If
            Next

#End Region

#Region "Processing Options"

            .Options = Me.cOptions.Data
#End Region

        End With

        Return objData

    End Function

    Private Function ValidateData() As Boolean
        ' Validity rules belong entirely to the template's Valid property. Each call builds a full
        ' template from the form.
        Return ConstructDataFromForm().Valid
    End Function

    ''' <summary>
    ''' Creates one AdminInformation per row of the administration table and sorts them using that
    ''' type's own comparison.
    ''' </summary>
    Private Function RetrieveAdminInformation() As List(Of IFIC_Processing.AdminInformation)
        Dim retVal As New List(Of IFIC_Processing.AdminInformation)

        For Each dr As DataRow In ITU_REFDB_ADM.DT.Rows
            Dim objAdmin As New IFIC_Processing.AdminInformation(dr)
            retVal.Add(objAdmin)
        Next

        retVal.Sort()

        Return retVal
    End Function

    Private Function RetrieveSatelliteOrganisationInformation(ByVal strAdmin As String) As List(Of IFIC_Processing.SatelliteOrganisationInformation)
        Dim retVal As New List(Of IFIC_Processing.SatelliteOrganisationInformation)
        ' Lookup returns the rows whose "adm" field equals strAdmin, each as a dictionary that the
        ' constructor reads.
        For Each objDict As Dictionary(Of String, Object) In ITU_REFDB_SAT_ORG.Lookup(Of String)("adm", strAdmin)
            Dim objSatOrg As New IFIC_Processing.SatelliteOrganisationInformation(objDict)
            retVal.Add(objSatOrg)
        Next
        retVal.Sort()
        Return retVal
    End Function

    Private Function RetrieveOperatingAgencyInformation(ByVal strAdmin As String) As List(Of IFIC_Processing.OperatingAgencyInformation)
        Dim retVal As New List(Of IFIC_Processing.OperatingAgencyInformation)
        For Each objDict As Dictionary(Of String, Object) In ITU_REFDB_OP_AGENCY.Lookup(Of String)("adm", strAdmin)
            Dim objOPAgency As New IFIC_Processing.OperatingAgencyInformation(objDict)
            retVal.Add(objOPAgency)
        Next
        retVal.Sort()
        Return retVal
    End Function

    ''' <summary>
    ''' Unlike the other retrieve methods, this one does not sort, so the tree follows the lookup
    ''' order.
    ''' </summary>
    Private Function RetrieveCountryInformation(ByVal strAdmin As String) As List(Of IFIC_Processing.CountryInformation)
        Dim retVal As New List(Of IFIC_Processing.CountryInformation)
        For Each objDict As Dictionary(Of String, Object) In ITU_REFDB_CTRY.Lookup(Of String)("adm", strAdmin)
            Dim objCountry As New IFIC_Processing.CountryInformation(objDict)
            retVal.Add(objCountry)
        Next

        Return retVal
    End Function

    ''' <summary>
    ''' Does nothing when no administration is selected, which leaves the previous items in place.
    ''' Otherwise "NONE" is always at index 0, ahead of the sorted organisations.
    ''' </summary>
    Private Sub UpdateSatelliteOrganisation()
        If Me.cmbAdmin.SelectedItem IsNot Nothing AndAlso TypeOf Me.cmbAdmin.SelectedItem Is IFIC_Processing.AdminInformation Then
            Dim objAdmin As IFIC_Processing.AdminInformation = DirectCast(Me.cmbAdmin.SelectedItem, IFIC_Processing.AdminInformation)
            Me.cmbSatOrg.Items.Clear()
            Me.cmbSatOrg.Items.Add("NONE")
            Dim lstSatOrg As List(Of IFIC_Processing.SatelliteOrganisationInformation) = Me.RetrieveSatelliteOrganisationInformation(objAdmin.Name)
            For Each objSatOrg As IFIC_Processing.SatelliteOrganisationInformation In lstSatOrg
                Me.cmbSatOrg.Items.Add(objSatOrg)
            Next
        End If
    End Sub

    Private Sub UpdateOperatingAgency()
        If Me.cmbAdmin.SelectedItem IsNot Nothing AndAlso TypeOf Me.cmbAdmin.SelectedItem Is IFIC_Processing.AdminInformation Then
            Dim objAdmin As IFIC_Processing.AdminInformation = DirectCast(Me.cmbAdmin.SelectedItem, IFIC_Processing.AdminInformation)
            Me.cmbOperator.Items.Clear()
            ' "ALL" sits at index 0 so that index 0 can stand for no specific operator.
            Me.cmbOperator.Items.Add("ALL")
            Dim lstOPAgency As List(Of IFIC_Processing.OperatingAgencyInformation) = Me.RetrieveOperatingAgencyInformation(objAdmin.Name)
            For Each objOPAgency As IFIC_Processing.OperatingAgencyInformation In lstOPAgency
                Me.cmbOperator.Items.Add(objOPAgency)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the tree with every node checked. Changing the administration therefore discards
    ''' earlier country choices.
    ''' </summary>
    Private Sub UpdateCountry()
        If Me.cmbAdmin.SelectedItem IsNot Nothing AndAlso TypeOf Me.cmbAdmin.SelectedItem Is IFIC_Processing.AdminInformation Then
            Dim objAdmin As IFIC_Processing.AdminInformation = DirectCast(Me.cmbAdmin.SelectedItem, IFIC_Processing.AdminInformation)
            Me.treeCountry.Nodes.Clear()
            Dim lstCountry As List(Of IFIC_Processing.CountryInformation) = Me.RetrieveCountryInformation(objAdmin.Name)
            For Each objTerr As IFIC_Processing.CountryInformation In lstCountry
                Dim objNode As TreeNode = Me.treeCountry.Nodes.Add(objTerr.ToString)
                objNode.Tag = objTerr
                objNode.Checked = True
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns the first item of type T that Equals obj, skipping items of other types such as the
    ''' placeholder strings. The result is typed Object so it can be assigned to SelectedItem
    ''' directly.
    ''' </summary>
    Private Function ComboLookup(Of T)(ByVal cmb As ComboBox, ByVal obj As T) As Object
        For Each objItem As Object In cmb.Items
            If TypeOf objItem Is T Then
                If objItem.Equals(obj) Then
                    Return objItem
                End If
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Criteria, Remove and Edit need exactly one selected entry. Add is never disabled here.
    ''' </summary>
    Private Sub UpdateButtons()
        Me.toolCriteria.Enabled = False
        Me.toolRemove.Enabled = False
        Me.toolEdit.Enabled = False

        If Me.lv.SelectedItems.Count = 1 Then
            Me.toolCriteria.Enabled = True
            Me.toolRemove.Enabled = True
            Me.toolEdit.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Builds three columns: a file-exists flag, the path, and "Yes" or "No" for whether criteria
    ''' are set. The icon reflects whether the file existed when this ran. It is not checked again
    ''' unless the item is rebuilt.
    ''' </summary>
    Private Function DatabaseDataToListViewItem(ByVal obj As IFIC_Processing.DatabaseData) As ListViewItem
        Dim lstSubItems As New List(Of ctrlListViewExtended.SubItem)
        Dim f As New IO.FileInfo(obj.Path)
        Dim strImage As String
        If f.Exists Then
            strImage = "VALID"
        Else
            strImage = "ERROR"
        End If

        lstSubItems.Add(New ctrlListViewExtended.SubItem("", f.Exists))
        lstSubItems.Add(New ctrlListViewExtended.SubItem(obj.Path, obj.Path))

        'Handle Criteria
        Dim strCriteriaDisplay As String = "No"
        If obj.objCriteria IsNot Nothing Then strCriteriaDisplay = "Yes"
        lstSubItems.Add(New ctrlListViewExtended.SubItem(strCriteriaDisplay, strCriteriaDisplay))

        Dim objItem As ListViewItem = New ctrlListViewExtended.Item(strImage, lstSubItems).ToItem(Me.lv.Font)
        objItem.Tag = obj

        Return objItem
    End Function

    ''' <summary>
    ''' Replaces sub-items 0 to 2 in place, keeping the item's position. These indices must match
    ''' the column order built in DatabaseDataToListViewItem.
    ''' </summary>
    Private Sub UpdateListViewItemWithDatabaseData(ByVal lvItem As ListViewItem, ByVal obj As IFIC_Processing.DatabaseData)
        Dim f As New IO.FileInfo(obj.Path)
        Dim strImage As String
        If f.Exists Then
            strImage = "VALID"
        Else
            strImage = "ERROR"
        End If

        lvItem.SubItems(0) = New ctrlListViewExtended.SubItem("", f.Exists).ToSubItem(lvItem, Me.lv.Font)
        lvItem.SubItems(1) = New ctrlListViewExtended.SubItem(obj.Path, obj.Path).ToSubItem(lvItem, Me.lv.Font)

        Dim strCriteriaDisplay As String = "No"
        If obj.objCriteria IsNot Nothing Then strCriteriaDisplay = "Yes"
        lvItem.SubItems(2) = New ctrlListViewExtended.SubItem(strCriteriaDisplay, strCriteriaDisplay).ToSubItem(lvItem, Me.lv.Font)

        lvItem.ImageKey = strImage
        lvItem.Tag = obj

    End Sub

#Region "Form Events"

    Private Sub frm_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Restores the layout saved under the form's name, and always opens on the first tab.
        APP_SETTINGS.LoadFormSettings(Me, Me.Name, False)
        Me.tab.SelectedIndex = 0
    End Sub

    Private Sub frm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        APP_SETTINGS.SaveFormSettings(Me, Me.Name, False, False)
    End Sub

    Private Sub btnCompatibilityRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCompatibilityRefresh.Click
        ' Runs the whole setup again, so the user can retry after pointing the options at the
        ' reference database.
        Me.Initialize(Me._Data)
    End Sub

    Private Sub btnExamine_Click(sender As Object, e As EventArgs) Handles btnExamine.Click
        Dim objData As IFIC_Processing.IFICTemplate = Me.ConstructDataFromForm
        If objData IsNot Nothing Then
            objData.BrowseData(Me)
        End If
    End Sub

    Private Sub cmbAdmin_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbAdmin.SelectedIndexChanged
        ' Any administration change refreshes all dependent lists and resets them to their
        ' placeholders, then checks validity again.
        If Not blnIsInitializing Then
            Me.UpdateSatelliteOrganisation()
            If Me.cmbSatOrg.Items.Count > 0 Then Me.cmbSatOrg.SelectedIndex = 0

            Me.UpdateOperatingAgency()
            If Me.cmbOperator.Items.Count > 0 Then Me.cmbOperator.SelectedIndex = 0

            Me.UpdateCountry()
            Me.btnOK.Enabled = Me.ValidateData()
            Me.btnExamine.Enabled = Me.btnOK.Enabled
        End If
    End Sub

    Private Sub lv_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lv.SelectedIndexChanged
        If Not blnIsInitializing Then
            Me.UpdateButtons()
        End If
    End Sub

    Private Sub toolData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolAdd.Click, toolEdit.Click, toolCriteria.Click, toolRemove.Click
        ' All four toolbar buttons share this handler and are told apart by the Name of the
        ' sender.
        Dim strButton As String = DirectCast(sender, ToolStripButton).Name

        If strButton = Me.toolAdd.Name Then
            Dim strPath As String = ""
            If OpenFileDialog(strPath, Nothing, "Open Database", "Access Database File (*.mdb)|*.mdb") Then
                Dim strKey As String = ""
                ' The key left in strKey after validation is stored as the entry's schema key.
                If ValidateSRSDatabase(Me, strPath, strKey, False) Then
                    ' A new entry starts without criteria, so it shows "No".
                    Dim objDBData As New IFIC_Processing.DatabaseData(strKey, strPath, Nothing)
                    Dim objNewItem As ListViewItem = DatabaseDataToListViewItem(objDBData)
                    lv.Items.Add(objNewItem)
                    ' Selecting the new item enables Edit, Criteria and Remove through the
                    ' selection handler.
                    objNewItem.Selected = True
                End If
            End If
        ElseIf strButton = Me.toolCriteria.Name Then
            If lv.SelectedItems.Count = 1 Then
                Dim objItem As ListViewItem = lv.SelectedItems(0)
                If TypeOf objItem.Tag Is IFIC_Processing.DatabaseData Then
                    Dim objDBData As IFIC_Processing.DatabaseData = objItem.Tag
                    Using frm As New frmSearch
                        Dim obj As New SQL.Search
                        ' Existing criteria are loaded into the search dialog so the user edits
                        ' rather than replaces them.
                        obj.Criteria = objDBData.objCriteria
                        frm.Initialize(objDBData.SchemaKey, obj, False, False, True, False)
                        If frm.ShowDialog = DialogResult.OK Then
                            Dim objCriteria As SQL.Search.interfaceCriteria = frm.Data.Criteria
                            ' An empty logical group is treated the same as no criteria, so the
                            ' entry shows "No" and stores Nothing.
                            If objCriteria Is Nothing OrElse (TypeOf objCriteria Is SQL.Search.SQLLogical AndAlso DirectCast(objCriteria, SQL.Search.SQLLogical).Children.Count = 0) Then
                                objDBData.objCriteria = Nothing
                            Else
                                objDBData.objCriteria = objCriteria
                            End If
                            ' objDBData is the same object as the item's Tag, so the data has
                            ' already changed. This call only refreshes the display.
                            UpdateListViewItemWithDatabaseData(objItem, objDBData)
                        End If
                    End Using
                End If

            End If
        ElseIf strButton = Me.toolEdit.Name Then
            If lv.SelectedItems.Count = 1 Then
                Dim objItem As ListViewItem = lv.SelectedItems(0)
                If TypeOf objItem.Tag Is IFIC_Processing.DatabaseData Then
                    Dim objDBData As IFIC_Processing.DatabaseData = objItem.Tag
                    Dim strNewPath As String = ""
                    If OpenFileDialog(strNewPath, Nothing, "Open Database", "Access Database File (*.mdb)|*.mdb") Then
                        Dim strKey As String = ""
                        If ValidateSRSDatabase(Me, strNewPath, strKey, False) Then
                            objDBData.SchemaKey = strKey
                            objDBData.Path = strNewPath
                            UpdateListViewItemWithDatabaseData(objItem, objDBData)
                        End If
                    End If
                End If
            End If
        ElseIf strButton = Me.toolRemove.Name Then
            ' Acts on the first selected item, relying on Remove being enabled only when exactly
            ' one item is selected.
            lv.SelectedItems(0).Remove()
        End If
        ' Validity is checked again after every toolbar action, including cancelled dialogs.
        Me.btnOK.Enabled = Me.ValidateData()
        Me.btnExamine.Enabled = Me.btnOK.Enabled
    End Sub
#End Region

End Class
