''' <summary>
''' A dialog that collects three inputs for a coordination analysis report: a database template, a
''' satellite network name and a frequency template, which callers read back through the read-only
''' properties. Initialize must run before the form is shown; it loads the template lists from
''' serialized files, restores the previous choices from APP_SETTINGS and fills the combo boxes.
''' Every change to a selection, the network name or a template list re-runs ValidateData, which
''' gates the OK button and the two search buttons. The search buttons build SQL.Search criteria
''' trees from the selected database template, run them against that template's Access database, and
''' either fill the network name drop-down or append a new frequency template. On closing, the
''' choices are saved only when the result is OK, but both template lists are written back to their
''' files every time.
''' </summary>
Public Class frmReport_CoordinationAnalysis
    ''' <summary>
    ''' Working copy of the database templates shown in cmbDB; it is replaced by the editor dialog's
    ''' result and serialized to REPORT_DATABASETEMPLATES when the form closes.
    ''' </summary>
    Private lstDatabaseTemplates As New List(Of Reports.DatabaseTemplate)
    ''' <summary>
    ''' Working copy of the frequency templates shown in cmbFreq; it grows when frequencies are
    ''' imported and is serialized to REPORT_FREQUENCYTEMPLATES when the form closes.
    ''' </summary>
    Private lstFrequencyTemplates As New List(Of Reports.FrequencyTemplate)

    ''' <summary>
    ''' Yields Nothing when nothing is selected or the item is not a DatabaseTemplate; the Valid
    ''' flag is not checked here, and btnSearchName_Click relies on the Nothing result to skip
    ''' querying.
    ''' </summary>
    Public ReadOnly Property Database() As Reports.DatabaseTemplate
        Get
            If Me.cmbDB.SelectedItem IsNot Nothing AndAlso TypeOf (Me.cmbDB.SelectedItem) Is Reports.DatabaseTemplate Then
                Return Me.cmbDB.SelectedItem
            Else
                Return Nothing
            End If
        End Get
    End Property
    ''' <summary>
    ''' Same pattern as Database: Nothing unless the selected item is a FrequencyTemplate, whether
    ''' or not it is Valid.
    ''' </summary>
    Public ReadOnly Property Frequency() As Reports.FrequencyTemplate
        Get
            If Me.cmbFreq.SelectedItem IsNot Nothing AndAlso TypeOf (Me.cmbFreq.SelectedItem) Is Reports.FrequencyTemplate Then
                Return Me.cmbFreq.SelectedItem
            Else
                Return Nothing
            End If
        End Get
    End Property
    ''' <summary>
    ''' Returns whatever text is typed or picked, possibly empty; it is not checked against the
    ''' names found by the search.
    ''' </summary>
    Public ReadOnly Property SatelliteNetworkName() As String
        Get
            Return Me.cmbNetworkName.Text
        End Get
    End Property

    ''' <summary>
    ''' The order matters: each template list is filled before its combo box is populated, because
    ''' the Display methods read the fields to rebuild the items and reselect the saved key.
    ''' </summary>
    Public Sub Initialize()
        'Setup form icon
        Me.Icon = My.Resources.report_icon

        'Display the database templates to the user
        Dim curDBTemplate As String = APP_SETTINGS.LoadSetting(Of String)(Me.Name & ":DBTEMPLATE", "")
        Me.lstDatabaseTemplates = RetrieveDatabaseTemplates()
        ' An empty result covers both a missing file and a file holding some other type, so the
        ' defaults also replace an unreadable list.
        If Me.lstDatabaseTemplates.Count = 0 Then Me.lstDatabaseTemplates = Reports.DatabaseTemplate.DefaultTemplates()
        Me.DisplayDatabaseTemplates(curDBTemplate)

        'Display the search texts
        Me.cmbNetworkName.Text = APP_SETTINGS.LoadSetting(Of String)(Me.Name & ":NETWORKNAME", "")

        'Display the frequency templates to the user
        Dim curFreqTemplate As String = APP_SETTINGS.LoadSetting(Of String)(Me.Name & ":FREQTEMPLATE", "")
        Me.lstFrequencyTemplates = RetrieveFrequencyTemplates()
        If Me.lstFrequencyTemplates.Count = 0 Then Me.lstFrequencyTemplates = Reports.FrequencyTemplate.DefaultTemplates()
        Me.DisplayFrequencyTemplates(curFreqTemplate)

        'Enable or disable the OK button accordingly
        Me.btnOK.Enabled = Me.ValidateData()
    End Sub

    ''' <summary>
    ''' Clears each error first and then re-checks all three inputs without stopping early, so every
    ''' control shows its own error text at once; any failed check makes the result False. As a side
    ''' effect, btnSearchName is enabled only for a valid database template, and btnImportFreq only
    ''' for a non-empty network name. Example: valid database, empty name, valid frequency template
    ''' gives btnSearchName enabled, btnImportFreq disabled and a False result.
    ''' </summary>
    Private Function ValidateData() As Boolean
        Dim valid As Boolean = True

        'Check the database template
        Me.err.SetError(Me.cmbDB, "")
        ' Reset to enabled before checking so a failure from an earlier call does not leave the
        ' button disabled.
        Me.btnSearchName.Enabled = True
        If Me.cmbDB.SelectedItem Is Nothing OrElse TypeOf (Me.cmbDB.SelectedItem) IsNot Reports.DatabaseTemplate Then
            Me.err.SetError(Me.cmbDB, "No Database Template selected")
            Me.btnSearchName.Enabled = False
            valid = False
        ElseIf CType(Me.cmbDB.SelectedItem, Reports.DatabaseTemplate).Valid = False Then
            Me.err.SetError(Me.cmbDB, "Invalid Database Template")
            Me.btnSearchName.Enabled = False
            valid = False
        End If

        'Check the search texts
        Me.err.SetError(Me.cmbNetworkName, "")
        Me.btnImportFreq.Enabled = True
        ' Only an empty string fails; a name made of spaces passes.
        If Me.cmbNetworkName.Text = "" Then
            Me.err.SetError(Me.cmbNetworkName, "A satellite network name must be specified")
            Me.btnImportFreq.Enabled = False
            valid = False
        End If

        'Check the frequency template
        Me.err.SetError(Me.cmbFreq, "")
        If Me.cmbFreq.SelectedItem Is Nothing OrElse TypeOf (Me.cmbFreq.SelectedItem) IsNot Reports.FrequencyTemplate Then
            Me.err.SetError(Me.cmbFreq, "No Frequency Template selected")
            valid = False
        ElseIf CType(Me.cmbFreq.SelectedItem, Reports.FrequencyTemplate).Valid = False Then
            Me.err.SetError(Me.cmbFreq, "Invalid Frequency Template")
            valid = False
        End If

        'Return
        Return valid
    End Function

    ''' <summary>
    ''' Returns an empty list when the file is absent or holds something other than a list of
    ''' database templates; Initialize treats that empty list as a cue to load the defaults.
    ''' </summary>
    Private Function RetrieveDatabaseTemplates() As List(Of Reports.DatabaseTemplate)
        Dim res As New List(Of Reports.DatabaseTemplate)
        ' Refresh comes before Exists so the check reflects the file as it is now, not as it was
        ' when the object was first read.
        REPORT_DATABASETEMPLATES.Refresh()
        If REPORT_DATABASETEMPLATES.Exists = True Then
            Dim data As Object = LoadFromSerialization(REPORT_DATABASETEMPLATES.FullName, Nothing)
            If TypeOf (data) Is List(Of Reports.DatabaseTemplate) Then res = data
        End If
        Return res
    End Function
    ''' <summary>
    ''' Rebuilds cmbDB from lstDatabaseTemplates and reselects the item whose Key equals
    ''' curTemplate. If several items share that key, the last one wins, because the loop keeps
    ''' overwriting SelectedIndex. Example: keys A, B, C with curTemplate "B" selects index 1; with
    ''' "Z" or "" nothing matches and the fallback selects index 0. Each selection change fires
    ''' cmbDB_SelectedIndexChanged, so validation also runs during the rebuild.
    ''' </summary>
    Private Sub DisplayDatabaseTemplates(curTemplate As String)
        'Setup
        Me.cmbDB.Items.Clear()

        'Loop through each
        For Each item As Reports.DatabaseTemplate In Me.lstDatabaseTemplates
            'Add this item
            Dim i As Integer = Me.cmbDB.Items.Add(item)
            'Was this template selected last time? Then select it again
            If curTemplate <> "" AndAlso item.Key = curTemplate Then Me.cmbDB.SelectedIndex = i
        Next

        'Ensure something is always selected
        If Me.cmbDB.SelectedItem Is Nothing AndAlso Me.cmbDB.Items.Count > 0 Then Me.cmbDB.SelectedIndex = 0
    End Sub

    Private Function RetrieveFrequencyTemplates() As List(Of Reports.FrequencyTemplate)
        Dim res As New List(Of Reports.FrequencyTemplate)
        REPORT_FREQUENCYTEMPLATES.Refresh()
        If REPORT_FREQUENCYTEMPLATES.Exists = True Then
            Dim data As Object = LoadFromSerialization(REPORT_FREQUENCYTEMPLATES.FullName, Nothing)
            If TypeOf (data) Is List(Of Reports.FrequencyTemplate) Then res = data
        End If
        Return res
    End Function
    ''' <summary>
    ''' Rebuilds cmbFreq the same way as DisplayDatabaseTemplates: the last item whose Key matches
    ''' is selected, otherwise the first. Callers call ValidateData afterwards to refresh the OK
    ''' button.
    ''' </summary>
    Private Sub DisplayFrequencyTemplates(curTemplate As String)
        'Setup
        Me.cmbFreq.Items.Clear()

        'Loop through each
        For Each item As Reports.FrequencyTemplate In Me.lstFrequencyTemplates
            'Add this item
            Dim i As Integer = Me.cmbFreq.Items.Add(item)
            'Was this template selected last time? Then select it again
            If curTemplate <> "" AndAlso item.Key = curTemplate Then Me.cmbFreq.SelectedIndex = i
        Next

        'Ensure something is always selected
        If Me.cmbFreq.SelectedItem Is Nothing AndAlso Me.cmbFreq.Items.Count > 0 Then Me.cmbFreq.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Builds a query returning the network names in com_el. The criteria tree is AND[ntf_rsn =
    ''' "C", OR[ntc_type = "G", ntc_type = "N"], template criteria], so a row must satisfy both
    ''' fixed groups and, when present, the template's own filter.
    ''' </summary>
    Private Function ConstructSearchNameSearch(ByVal objDB As Reports.DatabaseTemplate) As SQL.Search
        'Generate a new search object
        Dim search As New SQL.Search

        'Add the satellite name output field
        With search.Output
            ' btnSearchName_Click reads the result back by the column name sat_name, so this
            ' output must keep that column.
            .Add(New SQL.Search.SQLExpression("", "[com_el].[sat_name]", SQL.Search.typExpression.typString))
        End With

        'Filing status should be complete
        Dim filingStatusCriteria As New SQL.Search.SQLLogical
        With filingStatusCriteria
            .Type = SQL.Search.SQLLogical.typLogical.typAND
            .Children.Add(New SQL.Search.SQLCriteria(
                   New SQL.Search.SQLExpression("", "[com_el].[ntf_rsn]", SQL.Search.typExpression.typString),
                   SQL.Search.SQLCriteria.typCompOperator.equals,
                   New SQL.Search.SQLValue("C", SQL.Search.typExpression.typString)))
        End With

        'Only browse the coord section
        Dim sectionCriteria As New SQL.Search.SQLLogical
        With sectionCriteria
            .Type = SQL.Search.SQLLogical.typLogical.typOR
            .Children.Add(New SQL.Search.SQLCriteria(
                   New SQL.Search.SQLExpression("", "[com_el].[ntc_type]", SQL.Search.typExpression.typString),
                   SQL.Search.SQLCriteria.typCompOperator.equals,
                   New SQL.Search.SQLValue("G", SQL.Search.typExpression.typString)))
            .Children.Add(New SQL.Search.SQLCriteria(
                   New SQL.Search.SQLExpression("", "[com_el].[ntc_type]", SQL.Search.typExpression.typString),
                   SQL.Search.SQLCriteria.typCompOperator.equals,
                   New SQL.Search.SQLValue("N", SQL.Search.typExpression.typString)))
        End With

        'Compile the search criteria from the database template
        Dim complexCriteria As New SQL.Search.SQLLogical
        With complexCriteria
            .Type = SQL.Search.SQLLogical.typLogical.typAND
            .Children.Add(filingStatusCriteria)
            .Children.Add(sectionCriteria)
            ' The template's criteria are added as a third AND child only when present; without
            ' them the two fixed groups alone restrict the rows.
            If objDB.objCriteria IsNot Nothing Then .Children.Add(objDB.objCriteria)
        End With
        search.Criteria = complexCriteria

        'Return
        Return search
    End Function

    ''' <summary>
    ''' Builds the same fixed filter as ConstructSearchNameSearch, plus an exact match on sat_name,
    ''' and outputs the direction code and the frequency bounds. btnImportFreq_Click reads these
    ''' back by name, with emi_rcp as a string and freq_min and freq_max as Double.
    ''' </summary>
    Private Function ConstructFrequencySearch(ByVal objDB As Reports.DatabaseTemplate, ByVal strSatelliteName As String) As SQL.Search
        'Generate a new search object
        Dim search As New SQL.Search

        'Add the frequency output field
        With search.Output
            .Add(New SQL.Search.SQLExpression("", "[freq].[emi_rcp]", SQL.Search.typExpression.typString))
            .Add(New SQL.Search.SQLExpression("", "[freq].[freq_min]", SQL.Search.typExpression.typNumeric))
            .Add(New SQL.Search.SQLExpression("", "[freq].[freq_max]", SQL.Search.typExpression.typNumeric))
        End With

        'Construct the filing status/satellite name part of the criteria
        Dim filingCriteria As New SQL.Search.SQLLogical
        With filingCriteria
            .Type = SQL.Search.SQLLogical.typLogical.typAND
            .Children.Add(New SQL.Search.SQLCriteria(
                   New SQL.Search.SQLExpression("", "[com_el].[ntf_rsn]", SQL.Search.typExpression.typString),
                   SQL.Search.SQLCriteria.typCompOperator.equals,
                   New SQL.Search.SQLValue("C", SQL.Search.typExpression.typString)))
            ' Equality comparison, so the typed name must match the stored sat_name value exactly;
            ' an empty name simply returns no rows.
            .Children.Add(New SQL.Search.SQLCriteria(
                   New SQL.Search.SQLExpression("", "[com_el].[sat_name]", SQL.Search.typExpression.typString),
                   SQL.Search.SQLCriteria.typCompOperator.equals,
                   New SQL.Search.SQLValue(strSatelliteName, SQL.Search.typExpression.typString)))
        End With

        'Only browse the coord section
        Dim sectionCriteria As New SQL.Search.SQLLogical
        With sectionCriteria
            .Type = SQL.Search.SQLLogical.typLogical.typOR
            .Children.Add(New SQL.Search.SQLCriteria(
                   New SQL.Search.SQLExpression("", "[com_el].[ntc_type]", SQL.Search.typExpression.typString),
                   SQL.Search.SQLCriteria.typCompOperator.equals,
                   New SQL.Search.SQLValue("G", SQL.Search.typExpression.typString)))
            .Children.Add(New SQL.Search.SQLCriteria(
                   New SQL.Search.SQLExpression("", "[com_el].[ntc_type]", SQL.Search.typExpression.typString),
                   SQL.Search.SQLCriteria.typCompOperator.equals,
                   New SQL.Search.SQLValue("N", SQL.Search.typExpression.typString)))
        End With

        'Compile the search criteria from the database template
        Dim complexCriteria As New SQL.Search.SQLLogical
        With complexCriteria
            .Type = SQL.Search.SQLLogical.typLogical.typAND
            .Children.Add(filingCriteria)
            .Children.Add(sectionCriteria)
            If objDB.objCriteria IsNot Nothing Then .Children.Add(objDB.objCriteria)
        End With
        search.Criteria = complexCriteria

        'Return
        Return search
    End Function

    Private Sub frm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' Restores the saved window placement once the form is visible.
        APP_SETTINGS.LoadFormSettings(Me, Me.Name, False)
    End Sub
    ''' <summary>
    ''' The selected keys and the network name are stored only when the dialog result is OK, with
    ''' Nothing stored for a missing selection. The window placement and both template lists are
    ''' saved on every close, including Cancel.
    ''' </summary>
    Private Sub frm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        'If our dialogresult <> ok then we ignore any changes
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            'Save the settings
            If Me.cmbDB.SelectedItem IsNot Nothing AndAlso TypeOf (Me.cmbDB.SelectedItem) Is Reports.DatabaseTemplate Then
                APP_SETTINGS.SaveSetting(Me.Name & ":DBTEMPLATE", CType(Me.cmbDB.SelectedItem, Reports.DatabaseTemplate).Key, False)
            Else
                APP_SETTINGS.SaveSetting(Me.Name & ":DBTEMPLATE", Nothing, False)
            End If
            If Me.cmbFreq.SelectedItem IsNot Nothing AndAlso TypeOf (Me.cmbFreq.SelectedItem) Is Reports.FrequencyTemplate Then
                APP_SETTINGS.SaveSetting(Me.Name & ":FREQTEMPLATE", CType(Me.cmbFreq.SelectedItem, Reports.FrequencyTemplate).Key, False)
            Else
                APP_SETTINGS.SaveSetting(Me.Name & ":FREQTEMPLATE", Nothing, False)
            End If
            APP_SETTINGS.SaveSetting(Me.Name & ":NETWORKNAME", Me.cmbNetworkName.Text, False)
        End If

        'Save the location
        APP_SETTINGS.SaveFormSettings(Me, Me.Name, False, False)

        'Save the additional data
        SaveToSerialization(REPORT_DATABASETEMPLATES.FullName, Me.lstDatabaseTemplates)
        SaveToSerialization(REPORT_FREQUENCYTEMPLATES.FullName, Me.lstFrequencyTemplates)
    End Sub

    Private Sub frmMain_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        'What key did we press?
        Select Case e.KeyCode
            ' F1 opens the help topic for this report.
            Case Keys.F1 : OpenHelp(Me, "Coordination Analysis")
        End Select
    End Sub

    ''' <summary>
    ''' Opens the database template editor on the current list and selected key. On OK, the editor's
    ''' list replaces lstDatabaseTemplates and its selection is reselected; if the editor returns no
    ''' selection, the empty key makes DisplayDatabaseTemplates fall back to the first item. On
    ''' Cancel, nothing here changes.
    ''' </summary>
    Private Sub btnDB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDB.Click
        'Construct the form
        Using tmp As New frmDatabaseTemplates

            'Initialize the form
            Dim curTemplate As String = ""
            If Me.cmbDB.SelectedItem IsNot Nothing AndAlso TypeOf (Me.cmbDB.SelectedItem) Is Reports.DatabaseTemplate Then
                curTemplate = CType(Me.cmbDB.SelectedItem, Reports.DatabaseTemplate).Key
            End If
            tmp.Initialize(Me.lstDatabaseTemplates, curTemplate)

            'Run the form
            If tmp.ShowDialog() = Windows.Forms.DialogResult.OK Then
                'Update
                Dim selKey As Reports.DatabaseTemplate = tmp.SelectedItem
                Dim selKeyString As String = ""
                If selKey IsNot Nothing Then selKeyString = selKey.Key
                Me.lstDatabaseTemplates = tmp.Data
                Me.DisplayDatabaseTemplates(selKeyString)

                'Enable or disable the OK button accordingly
                Me.btnOK.Enabled = Me.ValidateData()
            End If

        End Using
    End Sub

    ''' <summary>
    ''' Mirrors btnDB_Click for frequency templates: on OK it takes the editor's list and reselects
    ''' its selected key.
    ''' </summary>
    Private Sub btnFreqEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFreqEdit.Click
        Using tmp As New frmFrequencyTemplates

            'Initialize the form
            Dim curTemplate As String = ""
            If Me.cmbFreq.SelectedItem IsNot Nothing AndAlso TypeOf (Me.cmbFreq.SelectedItem) Is Reports.FrequencyTemplate Then
                curTemplate = CType(Me.cmbFreq.SelectedItem, Reports.FrequencyTemplate).Key
            End If
            tmp.Initialize(Me.lstFrequencyTemplates, curTemplate)

            'Run the form
            If tmp.ShowDialog() = Windows.Forms.DialogResult.OK Then
                'Update
                Dim selKey As Reports.FrequencyTemplate = tmp.SelectedItem
                Dim selKeyString As String = ""
                If selKey IsNot Nothing Then selKeyString = selKey.Key
                Me.lstFrequencyTemplates = tmp.Data
                Me.DisplayFrequencyTemplates(selKeyString)

                'Enable or disable the OK button accordingly
                Me.btnOK.Enabled = Me.ValidateData()

            End If

        End Using
    End Sub

    ''' <summary>
    ''' Runs on each edit and when a name is picked from the drop-down, keeping btnImportFreq in
    ''' step with the text.
    ''' </summary>
    Private Sub cmbNetworkName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbNetworkName.TextChanged
        'Enable or disable the OK button accordingly
        Me.btnOK.Enabled = Me.ValidateData()
    End Sub

    ''' <summary>
    ''' Runs the network name query against the selected template's Access database, converting it
    ''' to SQL with the schema found in SCHEMAS under the template's SchemaKey.
    ''' </summary>
    Private Sub btnSearchName_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSearchName.Click
        'Grab the selected and valid database
        Dim objDB As Reports.DatabaseTemplate = Me.Database
        Dim lstNetworks As New List(Of String)
        If objDB IsNot Nothing Then
            Me.Cursor = Cursors.WaitCursor

            'Search
            Dim searchResult As DataTable = objDB.ToAccessDatabase().PerformQuery(Me.ConstructSearchNameSearch(objDB).ToSQL(SCHEMAS(objDB.SchemaKey)))
            For Each row As DataRow In searchResult.Rows
                Dim curName As String = row.Field(Of String)("sat_name")
                ' A DBNull sat_name comes back as Nothing, and in VB Nothing compares equal to "",
                ' so null and empty names are both skipped.
                If curName <> "" Then lstNetworks.Add(curName)
            Next
            ' The drop-down is replaced only when at least one name was found, so an empty result
            ' keeps the previous entries. Duplicate names are kept as returned.
            If lstNetworks.Count > 0 Then
                Me.cmbNetworkName.Items.Clear()
                Me.cmbNetworkName.Items.AddRange(lstNetworks.ToArray)
            End If

            ' The cursor is restored only on this path; the Else branch never sets the wait
            ' cursor.
            Me.Cursor = Cursors.Default
        Else
            'We don't have a valid database template selected
            Main.MessageBox(Me, "btnSearchName.NoDatabaseTemplate", "No Database Template Found", frmMessage.enumMessage.typError, "No Database Template found. Please ensure you have selected a valid database template.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
        End If
    End Sub

    ''' <summary>
    ''' Queries the frequency ranges of the named network, groups them by direction code, and turns
    ''' them into a new frequency template named after the network, which is then added and
    ''' selected.
    ''' </summary>
    Private Sub btnImportFreq_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnImportFreq.Click
        'Grab the selected and valid database
        Dim objDB As Reports.DatabaseTemplate = Me.Database
        Dim strNetworkName As String = Me.SatelliteNetworkName
        If objDB IsNot Nothing Then
            Me.Cursor = Cursors.WaitCursor

            'Search
            Dim tmpFreqUp As New List(Of Frequency)
            Dim tmpFreqDown As New List(Of Frequency)
            Dim searchResult As DataTable = objDB.ToAccessDatabase().PerformQuery(Me.ConstructFrequencySearch(objDB, strNetworkName).ToSQL(SCHEMAS(objDB.SchemaKey)))
            For Each row As DataRow In searchResult.Rows
                ' If() maps a null code to "" before Trim and ToUpper, so " e " becomes "E"; rows
                ' with any code other than "E" or "R" are ignored.
                Dim rowEmiRcp As String = If(row.Field(Of String)("emi_rcp"), "").Trim.ToUpper
                ' The Double bounds are passed as strings and tagged as MHz.
                Dim objFreq As New Frequency(row.Field(Of Double)("freq_min").ToString, row.Field(Of Double)("freq_max").ToString, ZendaDor.Frequency.enumType.MHz)
                Select Case rowEmiRcp
                    Case "E" : tmpFreqUp.Add(objFreq)
                    Case "R" : tmpFreqDown.Add(objFreq)
                End Select
            Next

            'Create the final list of frequencies
            If tmpFreqUp.Count > 0 OrElse tmpFreqDown.Count > 0 Then
                ' Each direction group is passed through Frequencies, and its Data becomes the
                ' list of ranges stored in the template.
                Dim objUp As New Frequencies(tmpFreqUp, True, 0)
                Dim objDown As New Frequencies(tmpFreqDown, True, 0)
                Dim lstFrequencies As New List(Of System.Tuple(Of Frequency, FilingData.BeamData.typEmissionDirection))
                For Each objFreq As Frequency In objUp.Data
                    lstFrequencies.Add(New System.Tuple(Of Frequency, FilingData.BeamData.typEmissionDirection)(objFreq, FilingData.BeamData.typEmissionDirection.Downlink))
                Next
                For Each objFreq As Frequency In objDown.Data
                    lstFrequencies.Add(New System.Tuple(Of Frequency, FilingData.BeamData.typEmissionDirection)(objFreq, FilingData.BeamData.typEmissionDirection.Uplink))
                Next
                ' The new template is named after the network; if its Key equals an existing
                ' template's, DisplayFrequencyTemplates selects the later match, which is this
                ' newly added one.
                Dim objTemplate As New Reports.FrequencyTemplate(strNetworkName, lstFrequencies)
                Me.lstFrequencyTemplates.Add(objTemplate)
                Me.DisplayFrequencyTemplates(objTemplate.Key)

                'Enable or disable the OK button accordingly
                Me.btnOK.Enabled = Me.ValidateData()
            End If

            ' The cursor is reset whether or not a template was added.
            Me.Cursor = Cursors.Default
        Else
            'We don't have a valid database template selected
            Main.MessageBox(Me, "btnSearchName.NoFrequencies", "No Frequencies Found", frmMessage.enumMessage.typError, "No frequencies found. Please ensure you have selected a valid database template and a valid satellite network name.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
        End If
    End Sub

    ''' <summary>
    ''' Revalidates on every selection change, including the ones made while
    ''' DisplayDatabaseTemplates rebuilds the list.
    ''' </summary>
    Private Sub cmbDB_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbDB.SelectedIndexChanged
        'Enable or disable the OK button accordingly
        Me.btnOK.Enabled = Me.ValidateData()
    End Sub
End Class
