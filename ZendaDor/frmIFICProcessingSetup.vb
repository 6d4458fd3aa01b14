' Dialog where the user picks a publication from the combo, up to three database files for it and
' a processing template from the tree, then reads the result through Data. Initialize checks three
' requirements in a fixed order and shows either the setup controls or a message with a refresh
' button that runs Initialize again. The combo is filled from a query, the tree from a serialized
' template list, and picking a publication searches configured folders for its database files.
' Every change recomputes OK through ValidateData. blnIsInitializing is shared state: it holds
' back the database search while the controls are filled, and it tells FormClosing whether to
' store the selections and rewrite the template file that Initialize reads back next time.
Imports System.IO
Imports ZendaDor.IFIC_Processing
Imports ZendaDor.SQL

Public Class frmIFICProcessingSetup

    ''' <summary>
    ''' Last snapshot of the user's choices. Data hands this back unchanged once the window handle
    ''' is gone, and FormClosing refreshes it on OK while the controls still exist.
    ''' </summary>
    Private _Data As New IFICSetupData
    ''' <summary>
    ''' Stays True until Initialize has passed every check and filled the controls. Only then does
    ''' picking a publication search for databases, and only then does closing save anything.
    ''' </summary>
    Private blnIsInitializing As Boolean = True

#Region "Public methods"

    ''' <summary>
    ''' While the handle exists, each read builds a fresh IFICSetupData from the controls. A
    ''' database slot is set only when its text box Tag holds a DatabaseData, otherwise it is
    ''' Nothing. The template is the selected node's Tag as is, which on OK is a valid IFICTemplate
    ''' because ValidateData enables OK only then.
    ''' </summary>
    Public ReadOnly Property Data As IFICSetupData
        Get
            If Not IsHandleCreated Then Return _Data ' Mono drops a closed dialog's handles and its tree selection with them
            _Data = New IFICSetupData
            With _Data
                .IFICData = cmbIFIC.SelectedItem
                If TypeOf txtDBIFIC.Tag Is DatabaseData Then
                    .IFICDatabase = txtDBIFIC.Tag
                Else
                    .IFICDatabase = Nothing
                End If
                If TypeOf txtDBSPS.Tag Is DatabaseData Then
                    .SPSDatabase = txtDBSPS.Tag
                Else
                    .SPSDatabase = Nothing
                End If
                If TypeOf txtDBAP30B.Tag Is DatabaseData Then
                    .AP30BDatabase = txtDBAP30B.Tag
                Else
                    .AP30BDatabase = Nothing
                End If
                .Template = tree.SelectedNode.Tag
            End With
            Return _Data
        End Get
    End Property

    ''' <summary>
    ''' With obj Nothing, the publication and template are restored from app settings and the
    ''' databases are searched for. With obj given, its publication number, databases and template
    ''' key are restored directly, with no file search. In that case obj.IFICData and obj.Template
    ''' must be set. The checks are nested, so only the first one that fails sets the message.
    ''' </summary>
    Public Sub Initialize(Optional obj As IFICSetupData = Nothing)

        ' Check the compatibility
        Dim blnCanInitialize As Boolean = True
        Me.Icon = My.Resources.ific_icon
        If MODULE_SNL.Available Then
            If File.Exists(Options.Options.SNLPartBLocation) Then
                If ITU_REFDB_ADM IsNot Nothing Then
                    ' Setup the imagelist
                    il.Images.Add("VALID", My.Resources.validate)
                    il.Images.Add("ERROR", My.Resources.exclamationmark)

                    ' Fill in the combo box
                    Dim lstInfo As List(Of IFICInformation) = RetrieveIFICInformation()
                    For Each info As IFICInformation In lstInfo
                        cmbIFIC.Items.Add(info)
                    Next

                    ' Try to reselect the last IFIC
                    Dim lastNum As Integer? = Nothing
                    If obj Is Nothing Then
                        ' The key is the form name plus ":IFICNumber". FormClosing writes it, and
                        ' Nothing means no publication was stored.
                        lastNum = APP_SETTINGS.LoadSetting(Of Integer?)(Me.Name & ":IFICNumber", Nothing)
                    Else
                        lastNum = obj.IFICData.Number
                    End If
                    Dim blnSelected As Boolean = False
                    If lastNum IsNot Nothing Then
                        ' Matching is by Number, not by object identity, because the combo holds
                        ' freshly queried objects. Setting SelectedItem raises
                        ' SelectedIndexChanged, which fills the date labels but skips
                        ' UpdateDatabases while blnIsInitializing is True.
                        For Each it As Object In cmbIFIC.Items
                            If TypeOf it Is IFICInformation Then
                                If DirectCast(it, IFICInformation).Number = lastNum Then
                                    cmbIFIC.SelectedItem = it
                                    blnSelected = True
                                    Exit For
                                End If
                            End If
                        Next
                    End If
                    ' Example: a stored number that is no longer in the query result leaves
                    ' nothing selected, so the first item, the highest number, is used instead.
                    If blnSelected = False AndAlso cmbIFIC.Items.Count > 0 Then cmbIFIC.SelectedIndex = 0

                    ' Update the database
                    If obj Is Nothing Then
                        If cmbIFIC.SelectedItem IsNot Nothing Then
                            If TypeOf cmbIFIC.SelectedItem Is IFICInformation Then
                                UpdateDatabases(cmbIFIC.SelectedItem)
                            End If
                        End If
                    Else
                        ' Each slot is written only when obj carries a database for it; a Nothing
                        ' entry leaves that text box as it was.
                        If obj.IFICDatabase IsNot Nothing Then
                            txtDBIFIC.Text = obj.IFICDatabase.Path
                            txtDBIFIC.Tag = obj.IFICDatabase
                        End If
                        If obj.SPSDatabase IsNot Nothing Then
                            txtDBSPS.Text = obj.SPSDatabase.Path
                            txtDBSPS.Tag = obj.SPSDatabase
                        End If
                        If obj.AP30BDatabase IsNot Nothing Then
                            txtDBAP30B.Text = obj.AP30BDatabase.Path
                            txtDBAP30B.Tag = obj.AP30BDatabase
                        End If
                    End If

                    ' Add in the existing templates and try to fall back on the last properly selected one
                    Dim last As String
                    If obj Is Nothing Then
                        last = APP_SETTINGS.LoadSetting(Of String)(Me.Name & ":Template", "")
                    Else
                        last = obj.Template.Key
                    End If
                    Dim colTemplate As List(Of IFICTemplate) = RetrieveIFICTemplates()
                    For Each template As IFICTemplate In colTemplate
                        Dim nodenew As TreeNode = tree.Nodes.Add(template.ToString)
                        nodenew.Tag = template
                        If template.Valid Then
                            nodenew.ImageKey = "VALID"
                        Else
                            nodenew.ImageKey = "ERROR"
                        End If
                        nodenew.SelectedImageKey = nodenew.ImageKey
                        ' Restoring is by Key, not by name, so a renamed template is still found.
                        ' The loop does not stop at a match, so when keys repeat, the last
                        ' matching node ends up selected.
                        If last <> "" Then      ' Try to restore last used one
                            If template.Key = last Then tree.SelectedNode = nodenew
                        End If
                    Next
                    ' The first node is chosen only when no key was stored. A stored key that
                    ' matches no template leaves the tree unselected, and OK stays disabled until
                    ' the user picks one.
                    If last = "" Then
                        If tree.Nodes.Count > 0 AndAlso tree.SelectedNode Is Nothing Then
                            tree.SelectedNode = tree.Nodes(0)
                        End If
                    End If
                    ' Run once after filling so the toolbar matches whether a template ended up
                    ' selected.
                    UpdateButtons()

                    ' Show the validation
                    btnOK.Enabled = ValidateData()
                    ' Reached only when all three checks passed. From here on, combo changes
                    ' search for databases and closing saves settings and templates.
                    blnIsInitializing = False

                Else
                    lblCompatibility.Text = "You must point to the ITU Space Reference Database in the options, or ensure it is not already in use by BR software, to use the IFIC Processing Setup."
                    btnCompatibilityRefresh.Visible = True
                    blnCanInitialize = False
                End If
            Else
                lblCompatibility.Text = "You must point to an SNL Part-B database in the options to use the IFIC Processing Setup."
                btnCompatibilityRefresh.Visible = True
                blnCanInitialize = False
            End If
        Else
            ' The refresh button lets the user run Initialize again after changing the options,
            ' without reopening the dialog.
            lblCompatibility.Text = "You must have an SNL Browsing module licence to use the IFIC Processing Setup."
            btnCompatibilityRefresh.Visible = True
            blnCanInitialize = False
        End If

        ' Check if we are compatible..
        If blnCanInitialize Then
            btnCompatibilityRefresh.Visible = False
            splitCompatibility.Panel2Collapsed = False
            splitCompatibility.Panel1Collapsed = True
        Else
            splitCompatibility.Panel1Collapsed = False
            splitCompatibility.Panel2Collapsed = True
        End If

    End Sub

#End Region

#Region "Private methods"

    ''' <summary>
    ''' Queries two columns, wic_no and d_wic, where wic_no is at least 2785 and d_rcv is not null.
    ''' The query runs against the DB_SNLB data source using the SNL_B schema, and each row becomes
    ''' one IFICInformation. No matching rows give an empty list, an empty combo and a disabled OK.
    ''' </summary>
    Private Function RetrieveIFICInformation() As List(Of IFICInformation)
        Dim lstResult As New List(Of IFICInformation)

        ' Perform a query
        Dim plan As New Search
        plan.Output.Add(New Search.SQLExpression("", "[publication].[wic_no]", Search.typExpression.typInteger))
        plan.Output.Add(New Search.SQLExpression("", "[publication].[d_wic]", Search.typExpression.typDate))
        Dim logical As New Search.SQLLogical With {.Type = Search.SQLLogical.typLogical.typAND}
        logical.Children.Add(New Search.SQLCriteria(New Search.SQLExpression("", "[publication].[wic_no]", Search.typExpression.typInteger),
                                                    Search.SQLCriteria.typCompOperator.greaterthanorequalto,
                                                    New Search.SQLValue(2785, Search.typExpression.typInteger)))
        logical.Children.Add(New Search.SQLCriteria(New Search.SQLExpression("", "[publication].[d_rcv]", Search.typExpression.typDate),
                                                    Search.SQLCriteria.typCompOperator.doesnotequal,
                                                    New Search.SQLValue(Nothing, Search.typExpression.typDate)))
        plan.Criteria = logical
        Dim dsiSource As OutputTreeObjects.DataSourceItem = DB_SNLB.ToDataSourceItem
        Dim dt As DataTable = Database.AccessDatabase.PerformQuery(plan.ToSQL(SCHEMAS("SNL_B")), dsiSource.Data.ToArray)
        ' The descending sort by wic_no makes index 0 the highest number, which Initialize's
        ' fallback selection depends on.
        dt = Database.AccessDatabase.SortDataTable(dt, "wic_no DESC")

        For Each row As DataRow In dt.Rows
            Dim info As New IFICInformation(row)

            ' Add it into the list
            lstResult.Add(info)
        Next

        Return lstResult
    End Function

    ''' <summary>
    ''' Refresh re-reads the file's state, because FormClosing may have created or rewritten it
    ''' since the last check. A missing file, or content that is not a List(Of IFICTemplate), gives
    ''' an empty list rather than an error.
    ''' </summary>
    Private Function RetrieveIFICTemplates() As List(Of IFICTemplate)
        Dim lstResult As New List(Of IFICTemplate)

        ' Do we need to refresh the information?
        IFIC_TEMPLATES.Refresh()

        ' Does the file exist?
        If IFIC_TEMPLATES.Exists Then
            ' Deserialize
            Dim d As Object = LoadFromSerialization(IFIC_TEMPLATES.FullName, Nothing)
            If TypeOf d Is List(Of IFICTemplate) Then
                Dim lstLoading As List(Of IFICTemplate) = DirectCast(d, List(Of IFICTemplate))
                If lstLoading IsNot Nothing Then
                    lstResult = lstLoading
                End If
            End If
        End If

        Return lstResult
    End Function

    ''' <summary>
    ''' Collects the template of every top-level node in tree order, which becomes the load order
    ''' next time. The whole file is replaced, so removed nodes are dropped from it.
    ''' </summary>
    Private Function SaveIFICTemplates() As Boolean
        ' Convert into a list..
        Dim lstTemplates As New List(Of IFICTemplate)
        For Each nod As TreeNode In tree.Nodes
            If nod.Tag IsNot Nothing Then
                If TypeOf nod.Tag Is IFICTemplate Then
                    lstTemplates.Add(DirectCast(nod.Tag, IFICTemplate))
                End If
            End If
        Next

        ' Serialize
        SaveToSerialization(IFIC_TEMPLATES.FullName, lstTemplates)
        Return True
    End Function

    ''' <summary>
    ''' OK needs a selected publication, a selected template marked Valid, and at least one of the
    ''' three databases. Example: with no IFIC database found but the SPS one located, the data is
    ''' valid.
    ''' </summary>
    Private Function ValidateData() As Boolean
        Dim blnValid As Boolean
        If cmbIFIC.SelectedItem Is Nothing OrElse Not TypeOf cmbIFIC.SelectedItem Is IFICInformation Then
            blnValid = False
        ElseIf tree.SelectedNode Is Nothing OrElse Not TypeOf tree.SelectedNode.Tag Is IFICTemplate Then
            blnValid = False
        ElseIf Not DirectCast(tree.SelectedNode.Tag, IFICTemplate).Valid Then
            blnValid = False
        ElseIf TypeOf txtDBIFIC.Tag Is DatabaseData _
            OrElse TypeOf txtDBSPS.Tag Is DatabaseData _
            OrElse TypeOf txtDBAP30B.Tag Is DatabaseData Then
            blnValid = True
        Else
            blnValid = False
        End If

        Return blnValid
    End Function

    ''' <summary>
    ''' For each configured folder, the search looks for a file name built from the publication
    ''' number, including subfolders, and stops at the first hit. Example: number 2800 looks for
    ''' IFIC2800.mdb, SPS_ALL_IFIC2800.mdb and 30B_2800.mdb. A folder option that is empty or points
    ''' to a missing folder leaves that slot as it was.
    ''' </summary>
    Private Sub UpdateDatabases(obj As IFICInformation)

        Dim fs As New FileSearch With {.StopOnFirstResult = True, .IncludeSubDirectories = True}
        If Options.Options.IFICDBLocation <> "" Then
            If New DirectoryInfo(Options.Options.IFICDBLocation).Exists Then
                fs.InitialDirectory = New DirectoryInfo(Options.Options.IFICDBLocation)
                If fs.InitialDirectory.Exists Then
                    fs.FileMask = "IFIC" & obj.Number & ".mdb"
                    fs.Search(Nothing, Nothing, Nothing)

                    ' Validate that we found one
                    Dim defaultPath As String = ""
                    ' A file that was not found, or that fails ValidateSRSDatabase, clears the
                    ' slot. That keeps the Tag either a checked DatabaseData or Nothing, which is
                    ' what Data and ValidateData test for.
                    If fs.Files.Count = 0 OrElse Not ValidateSRSDatabase(Me, fs.Files(0).FullName, defaultPath, True) Then
                        txtDBIFIC.Text = ""
                        txtDBIFIC.Tag = Nothing
                    Else
                        txtDBIFIC.Text = fs.Files(0).FullName
                        ' defaultPath is passed into ValidateSRSDatabase, and the value it holds
                        ' afterwards becomes the first argument of the DatabaseData.
                        txtDBIFIC.Tag = New DatabaseData(defaultPath, fs.Files(0).FullName, Nothing)
                    End If
                End If
            End If
        End If
        If Options.Options.SPSDBLocation <> "" Then
            If New DirectoryInfo(Options.Options.SPSDBLocation).Exists Then
                ' The same FileSearch object is reused. Clearing it first makes sure Files(0)
                ' comes from this search and not the previous folder's.
                fs.Clear()
                fs.InitialDirectory = New DirectoryInfo(Options.Options.SPSDBLocation)
                If fs.InitialDirectory.Exists Then
                    fs.FileMask = "SPS_ALL_IFIC" & obj.Number & ".mdb"
                    fs.Search(Nothing, Nothing, Nothing)

                    ' Validate that we found one
                    Dim defaultPath As String = ""
                    If fs.Files.Count = 0 OrElse Not ValidateSRSDatabase(Me, fs.Files(0).FullName, defaultPath, True) Then
                        txtDBSPS.Text = ""
                        txtDBSPS.Tag = Nothing
                    Else
                        txtDBSPS.Text = fs.Files(0).FullName
                        txtDBSPS.Tag = New DatabaseData(defaultPath, fs.Files(0).FullName, Nothing)
                    End If
                End If
            End If
        End If
        If Options.Options.AP30BDBLocation <> "" Then
            If New DirectoryInfo(Options.Options.AP30BDBLocation).Exists Then
                fs.Clear()
                fs.InitialDirectory = New DirectoryInfo(Options.Options.AP30BDBLocation)
                If fs.InitialDirectory.Exists Then
                    fs.FileMask = "30B_" & obj.Number & ".mdb"
                    fs.Search(Nothing, Nothing, Nothing)

                    ' Validate that we found one
                    Dim defaultPath As String = ""
                    If fs.Files.Count = 0 OrElse Not ValidateSRSDatabase(Me, fs.Files(0).FullName, defaultPath, True) Then
                        txtDBAP30B.Text = ""
                        txtDBAP30B.Tag = Nothing
                    Else
                        txtDBAP30B.Text = fs.Files(0).FullName
                        txtDBAP30B.Tag = New DatabaseData(defaultPath, fs.Files(0).FullName, Nothing)
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Every template action except Examine needs a template node to be selected; Examine also
    ''' needs that template to be Valid. Add and Import are not touched here and stay enabled.
    ''' </summary>
    Private Sub UpdateButtons()
        Dim blnItemChecked As Boolean = (tree.SelectedNode IsNot Nothing AndAlso TypeOf tree.SelectedNode.Tag Is IFICTemplate)
        toolCopy.Enabled = blnItemChecked
        toolRemove.Enabled = blnItemChecked
        toolRename.Enabled = blnItemChecked
        toolEdit.Enabled = blnItemChecked
        toolExamine.Enabled = (blnItemChecked AndAlso DirectCast(tree.SelectedNode.Tag, IFICTemplate).Valid)
        toolExport.Enabled = blnItemChecked
    End Sub

#End Region

#Region "Control events"

    ''' <summary>
    ''' The expiry date is the publication date plus four months, and AddMonths clamps the day.
    ''' Example: 31 October gives 28 or 29 February. The expiry label turns red once that date is
    ''' past.
    ''' </summary>
    Private Sub cmbIFIC_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cmbIFIC.SelectedIndexChanged
        If TypeOf cmbIFIC.SelectedItem Is IFICInformation Then
            Dim r As IFICInformation = cmbIFIC.SelectedItem
            lblIFICDate.Text = r.IFICDate.ToLongDateString
            Dim dtExpiry As Date = r.IFICDate.AddMonths(4)
            lblExpiryDate.Text = dtExpiry.ToLongDateString
            If dtExpiry < Now Then
                lblExpiryDate.ForeColor = Color.Red
            Else
                lblExpiryDate.ForeColor = Color.Black
            End If
            lblIFICDateTitle.Visible = True
            lblIFICDate.Visible = True
            lblExpiryDateTitle.Visible = True
            lblExpiryDate.Visible = True
            ' During Initialize the search is left out because Initialize runs it once itself, or
            ' restores obj's databases instead.
            If blnIsInitializing = False Then
                UpdateDatabases(r)
            End If
        Else
            lblIFICDateTitle.Visible = False
            lblIFICDate.Visible = False
            lblExpiryDateTitle.Visible = False
            lblExpiryDate.Visible = False
        End If
        btnOK.Enabled = ValidateData()
    End Sub

    ''' <summary>
    ''' One handler serves all three browse buttons and dispatches on the sender's Name. It does
    ''' nothing unless a publication is selected, because the file filter is built from that
    ''' publication's number.
    ''' </summary>
    Private Sub btnDB_Click(sender As Object, e As System.EventArgs) Handles btnDBIFIC.Click, btnDBSPS.Click, btnDBAP30B.Click
        If TypeOf cmbIFIC.SelectedItem Is IFICInformation Then

            Dim r As IFICInformation = cmbIFIC.SelectedItem

            Select Case DirectCast(sender, Button).Name
                Case btnDBIFIC.Name
                    Dim ret As String = ""
                    ' The filter only accepts the exact file name for this publication, for
                    ' example IFIC2800.mdb. A cancelled dialog leaves the slot unchanged, while a
                    ' chosen file that fails validation clears it.
                    If OpenFileDialog(ret, Nothing, "IFIC" & r.Number, " Database File (IFIC" & r.Number & ".mdb)|IFIC" & r.Number & ".mdb") Then
                        ' Validate the database
                        Dim res As String = ""
                        If Not ValidateSRSDatabase(Me, ret, res, True) Then
                            txtDBIFIC.Text = ""
                            txtDBIFIC.Tag = Nothing
                        Else
                            txtDBIFIC.Text = ret
                            txtDBIFIC.Tag = New DatabaseData(res, ret, Nothing)
                        End If
                    End If
                Case btnDBSPS.Name
                    Dim ret As String = ""
                    If OpenFileDialog(ret, Nothing, "SPS " & r.Number, " Database File (SPS_ALL_IFIC" & r.Number & ".mdb)|SPS_ALL_IFIC" & r.Number & ".mdb") Then
                        ' Validate the database
                        Dim res As String = ""
                        If Not ValidateSRSDatabase(Me, ret, res, True) Then
                            txtDBSPS.Text = ""
                            txtDBSPS.Tag = Nothing
                        Else
                            txtDBSPS.Text = ret
                            txtDBSPS.Tag = New DatabaseData(res, ret, Nothing)
                        End If
                    End If
                Case btnDBAP30B.Name
                    Dim ret As String = ""
                    If OpenFileDialog(ret, Nothing, "AP30B " & r.Number, " Database File (30B_" & r.Number & ".mdb)|30B_" & r.Number & ".mdb") Then
                        ' Validate the database
                        Dim res As String = ""
                        If Not ValidateSRSDatabase(Me, ret, res, True) Then
                            txtDBAP30B.Text = ""
                            txtDBAP30B.Tag = Nothing
                        Else
                            txtDBAP30B.Text = ret
                            txtDBAP30B.Tag = New DatabaseData(res, ret, Nothing)
                        End If
                    End If
            End Select
        End If

        btnOK.Enabled = ValidateData()
    End Sub

    Private Sub tree_AfterLabelEdit(sender As Object, e As System.Windows.Forms.NodeLabelEditEventArgs) Handles tree.AfterLabelEdit
        ' e.Label is Nothing when the edit is cancelled. Otherwise the new text is copied into the
        ' template's Name, so the saved file and any later ToString carry it.
        If TypeOf e.Node.Tag Is IFICTemplate AndAlso e.Label IsNot Nothing Then
            DirectCast(e.Node.Tag, IFICTemplate).Name = e.Label
        End If
    End Sub

    Private Sub tree_AfterSelect(sender As Object, e As System.Windows.Forms.TreeViewEventArgs) Handles tree.AfterSelect
        UpdateButtons()
        btnOK.Enabled = ValidateData()
    End Sub

    ''' <summary>
    ''' One handler serves all eight toolbar buttons and dispatches on the sender's Name. Every
    ''' change lives only in the tree until FormClosing saves the file. The calls at the end refresh
    ''' the toolbar and OK after whichever action ran.
    ''' </summary>
    Private Sub tool_Click(sender As System.Object, e As System.EventArgs) Handles toolAdd.Click, toolEdit.Click, toolRemove.Click,
                                                                                   toolRename.Click, toolCopy.Click, toolExport.Click,
                                                                                   toolImport.Click, toolExamine.Click
        Select Case DirectCast(sender, ToolStripButton).Name
            Case toolAdd.Name
                Using frm As New frmIFICProcessingTemplate
                    frm.Initialize(Nothing)
                    If frm.ShowDialog = Windows.Forms.DialogResult.OK Then

                        ' Add the template into the tree
                        Dim template As IFICTemplate = frm.Data
                        Dim nodenew As TreeNode = tree.Nodes.Add(template.ToString)
                        ' Selecting the node raises AfterSelect before its Tag is set, so that
                        ' event sees no template. The UpdateButtons and ValidateData calls at the
                        ' end of the handler correct the state.
                        tree.SelectedNode = nodenew
                        nodenew.Tag = template
                        nodenew.EnsureVisible()
                        If template.Valid Then
                            nodenew.ImageKey = "VALID"
                        Else
                            nodenew.ImageKey = "ERROR"
                        End If
                        nodenew.SelectedImageKey = nodenew.ImageKey
                        ' Starts label editing straight away so the user can name the new
                        ' template; tree_AfterLabelEdit stores the result.
                        nodenew.BeginEdit()
                    End If
                End Using
            Case toolExamine.Name
                If tree.SelectedNode IsNot Nothing AndAlso TypeOf tree.SelectedNode.Tag Is IFICTemplate Then
                    DirectCast(tree.SelectedNode.Tag, IFICTemplate).BrowseData(Me)
                End If
            Case toolCopy.Name
                If tree.SelectedNode IsNot Nothing AndAlso TypeOf tree.SelectedNode.Tag Is IFICTemplate Then
                    Dim copy As IFICTemplate = DirectCast(tree.SelectedNode.Tag, IFICTemplate).Clone
                    ' The copy gets its own key. Without it, the original and the copy would share
                    ' one key, and restoring the selection by key could land on either.
                    copy.GenerateNewKey()
                    copy.Name = "Copy of " & copy.Name

                    ' Add the template into the tree
                    Dim nodenew As TreeNode = tree.Nodes.Add(copy.ToString)
                    nodenew.Tag = copy
                    nodenew.EnsureVisible()
                    If copy.Valid Then
                        nodenew.ImageKey = "VALID"
                    Else
                        nodenew.ImageKey = "ERROR"
                    End If
                    nodenew.SelectedImageKey = nodenew.ImageKey
                    tree.SelectedNode = nodenew
                    nodenew.BeginEdit()
                End If
            Case toolEdit.Name
                If tree.SelectedNode IsNot Nothing AndAlso TypeOf tree.SelectedNode.Tag Is IFICTemplate Then
                    Using frm As New frmIFICProcessingTemplate
                        ' The dialog edits a clone, so Cancel leaves the stored template
                        ' untouched. On OK the node's Tag, text and icon are all replaced.
                        frm.Initialize(DirectCast(tree.SelectedNode.Tag, IFICTemplate).Clone)
                        If frm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                            Dim template As IFICTemplate = frm.Data
                            tree.SelectedNode.Tag = template
                            tree.SelectedNode.Text = template.ToString
                            If template.Valid Then
                                tree.SelectedNode.ImageKey = "VALID"
                            Else
                                tree.SelectedNode.ImageKey = "ERROR"
                            End If
                            tree.SelectedNode.SelectedImageKey = tree.SelectedNode.ImageKey
                        End If
                    End Using
                End If
            ' These two act on the selected node directly. Their buttons are only enabled while
            ' UpdateButtons sees a selected template node.
            Case toolRename.Name
                tree.SelectedNode.BeginEdit()
            Case toolRemove.Name
                tree.SelectedNode.Remove()
            Case toolExport.Name
                If tree.SelectedNode IsNot Nothing AndAlso TypeOf tree.SelectedNode.Tag Is IFICTemplate Then
                    Dim sPath As String = ""
                    If SaveFileDialog(sPath, Nothing, "Export IFIC Template..", "ZendaDor IFIC Template (*.scific)|*.scific") Then
                        ' Writes the single selected template as its own serialized file, separate
                        ' from the template list file.
                        SaveToSerialization(sPath, tree.SelectedNode.Tag)
                    End If
                End If
            Case toolImport.Name
                Dim sPath As String = ""
                If OpenFileDialog(sPath, Nothing, "Import IFIC Template...", "ZendaDor IFIC Template (*.scific)|*.scific") Then
                    Dim data As Object = LoadFromSerialization(sPath, Nothing)
                    ' Only a file that deserializes to an IFICTemplate is added; anything else is
                    ' ignored without a message. The template keeps the key stored in the file.
                    If TypeOf data Is IFICTemplate Then
                        Dim template As IFICTemplate = DirectCast(data, IFICTemplate)
                        Dim nodenew As TreeNode = tree.Nodes.Add(template.ToString)
                        nodenew.Tag = template
                        nodenew.EnsureVisible()
                        If template.Valid Then
                            nodenew.ImageKey = "VALID"
                        Else
                            nodenew.ImageKey = "ERROR"
                        End If
                        nodenew.SelectedImageKey = nodenew.ImageKey
                        tree.SelectedNode = nodenew
                    End If
                End If
        End Select

        UpdateButtons()
        btnOK.Enabled = ValidateData()
    End Sub

    Private Sub frm_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        ' Restores the saved window layout once the form is on screen. FormClosing writes the
        ' matching settings.
        APP_SETTINGS.LoadFormSettings(Me, Me.Name, False)
    End Sub

    ''' <summary>
    ''' Runs on both OK and Cancel, so the last selections are remembered and the template file is
    ''' rewritten from the tree every time the dialog closes after Initialize passed its checks.
    ''' Adding, copying, editing, renaming or removing a template only reaches disk here.
    ''' </summary>
    Private Sub frm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Captured while the controls still exist, so Data can return these values after the
        ' handle is gone.
        If DialogResult = DialogResult.OK Then _Data = Data
        ' After a failed check the combo and the tree were never filled, so the stored selections
        ' and templates stay as they are.
        If Not blnIsInitializing Then
            If cmbIFIC.SelectedItem IsNot Nothing AndAlso TypeOf cmbIFIC.SelectedItem Is IFICInformation Then
                ' Initialize reads these two settings back when it is called without a setup
                ' object.
                APP_SETTINGS.SaveSetting(Me.Name & ":IFICNumber", DirectCast(cmbIFIC.SelectedItem, IFICInformation).Number, False)
            Else
                APP_SETTINGS.SaveSetting(Me.Name & ":IFICNumber", Nothing, False)
            End If
            If tree.SelectedNode IsNot Nothing AndAlso TypeOf tree.SelectedNode.Tag Is IFICTemplate Then
                APP_SETTINGS.SaveSetting(Me.Name & ":Template", DirectCast(tree.SelectedNode.Tag, IFICTemplate).Key, False)
            Else
                APP_SETTINGS.SaveSetting(Me.Name & ":Template", "", False)
            End If
            SaveIFICTemplates()
        End If

        ' The layout is saved on every close, including after a failed check.
        APP_SETTINGS.SaveFormSettings(Me, Me.Name, False, False)
    End Sub

    Private Sub btnCompatibilityRefresh_Click(sender As System.Object, e As System.EventArgs) Handles btnCompatibilityRefresh.Click
        ' Runs all the checks again. If they pass, the controls are filled and the setup panel
        ' replaces the message.
        Me.Initialize(Nothing)
    End Sub

#End Region

End Class
