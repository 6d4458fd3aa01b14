' Collects the settings for a GSO slot analysis report: a database template, a frequency template,
' an optional priority date and an orbital arc given as a start and stop angle. Initialize fills
' both combo boxes, using serialized template files or built-in defaults, and restores the last
' saved choices from APP_SETTINGS. Every change to a combo box or arc text box reruns
' ValidateData, which sets ErrorProvider messages and enables OK only when every field passes.
' Callers read the results through the read-only Database, Frequency, PriorityDate and OrbArc
' properties. On closing, the selections are saved only after OK, but the form layout and both
' template lists are saved every time.
Imports ZendaDor.Reports

''' <summary>
''' Form for selecting the various settings to use for generating a GSO Slot Analysis report
''' </summary>
''' <remarks></remarks>
Public Class frmReport_GSOSlotAnalysis

    ''' <summary>
    ''' Working copy of the templates listed in cmbDB. Initialize replaces it, and so does a
    ''' confirmed edit dialog. It is written back to REPORT_DATABASETEMPLATES on every close,
    ''' including Cancel.
    ''' </summary>
    Private lstDatabaseTemplates As New List(Of DatabaseTemplate)
    Private lstFrequencyTemplates As New List(Of FrequencyTemplate)

    ''' <summary>
    ''' The form has been displayed
    ''' </summary>
    ''' <param name="sender">Sending object</param>
    ''' <param name="e">Additional Parameters</param>
    ''' <remarks></remarks>
    Private Sub frm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Form layout is restored on Shown rather than in Initialize.
        APP_SETTINGS.LoadFormSettings(Me, Me.Name, False)
    End Sub

    ''' <summary>
    ''' Form has been closed
    ''' </summary>
    ''' <param name="sender">Sending object</param>
    ''' <param name="e">Additional Parameters</param>
    ''' <remarks></remarks>
    Private Sub frm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Selections are remembered only when the dialog is accepted, so Cancel keeps the
        ' previously stored choices.
        If DialogResult = Windows.Forms.DialogResult.OK Then
            'Save Selections
            If cmbDB.SelectedItem IsNot Nothing AndAlso TypeOf cmbDB.SelectedItem Is DatabaseTemplate Then
                ' The template's Key is stored rather than the object itself, and Initialize later
                ' matches that key against the loaded list to reselect it.
                APP_SETTINGS.SaveSetting(Me.Name & ":DBTEMPLATE", CType(cmbDB.SelectedItem, DatabaseTemplate).Key, False)
            Else
                ' With no usable selection the stored key is cleared, so on the next Initialize no
                ' key matches and the combo falls back to its first item.
                APP_SETTINGS.SaveSetting(Me.Name & ":DBTEMPLATE", Nothing, False)
            End If

            If cmbFreq.SelectedItem IsNot Nothing AndAlso TypeOf cmbFreq.SelectedItem Is FrequencyTemplate Then
                APP_SETTINGS.SaveSetting(Me.Name & ":FREQTEMPLATE", CType(cmbFreq.SelectedItem, FrequencyTemplate).Key, False)
            Else
                APP_SETTINGS.SaveSetting(Me.Name & ":FREQTEMPLATE", Nothing, False)
            End If

            APP_SETTINGS.SaveSetting(Me.Name & ":USEPRIORITY", chkPriority.Checked, False)
            ' The date is stored even when the priority box is unchecked, so it is still there if
            ' the box is ticked next time.
            APP_SETTINGS.SaveSetting(Me.Name & ":PRIORITYDATE", dtpPriority.Value, False)
            ' Arc bounds are stored as the raw text from the boxes and are parsed again when the
            ' form is next used.
            APP_SETTINGS.SaveSetting(Me.Name & ":ARCSTART", txtOrbArcStart.Text, False)
            APP_SETTINGS.SaveSetting(Me.Name & ":ARCSTOP", txtOrbArcStop.Text, False)
        End If

        APP_SETTINGS.SaveFormSettings(Me, Me.Name, False, False)

        'Save the various templates
        SaveToSerialization(REPORT_DATABASETEMPLATES.FullName, lstDatabaseTemplates)
        ' Both lists are saved whatever the dialog result, so template edits made through the
        ' editor dialogs persist even if the report is cancelled.
        SaveToSerialization(REPORT_FREQUENCYTEMPLATES.FullName, lstFrequencyTemplates)
    End Sub

    Private Sub frmMain_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            ' F1 opens this report's help topic; every other key is ignored here.
            Case Keys.F1
                OpenHelp(Me, "GSO Slot Analysis")
        End Select
    End Sub

    Public ReadOnly Property Database As DatabaseTemplate
        Get
            ' Returns Nothing unless the selected item really is a DatabaseTemplate.
            If cmbDB.SelectedItem IsNot Nothing AndAlso TypeOf cmbDB.SelectedItem Is DatabaseTemplate Then
                Return cmbDB.SelectedItem
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property Frequency As FrequencyTemplate
        Get
            If cmbFreq.SelectedItem IsNot Nothing AndAlso TypeOf cmbFreq.SelectedItem Is FrequencyTemplate Then
                Return cmbFreq.SelectedItem
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property PriorityDate As System.Nullable(Of DateTime)
        Get
            ' An unchecked box gives an empty nullable, so callers must check HasValue before
            ' using the date.
            If chkPriority.Checked Then
                Return New DateTime?(dtpPriority.Value)
            Else
                Return New DateTime?()
            End If
        End Get
    End Property

    Public ReadOnly Property OrbArc As Tuple(Of Single, Single)
        Get
            Dim retVal As Single
            Dim retVal2 As Single

            ' Item1 is the start and Item2 is the stop; for example, "-5" and "5" give (-5, 5). If
            ' either text fails to parse the result is Nothing. Range and order are checked only
            ' by ValidateData, not here.
            If Single.TryParse(txtOrbArcStart.Text, retVal) AndAlso Single.TryParse(txtOrbArcStop.Text, retVal2) Then
                Return New Tuple(Of Single, Single)(retVal, retVal2)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public Sub Initialize()
        'Display Icon
        Me.Icon = My.Resources.report_icon

        'Retrieve saved templates, falling back to the defaults
        Dim strDBTemplate As String = APP_SETTINGS.LoadSetting(Of String)(Me.Name & ":DBTEMPLATE", "")
        lstDatabaseTemplates = RetrieveDatabaseTemplates()
        ' An empty list is treated the same as a missing or unreadable file, so deleting every
        ' template brings back the defaults on the next open.
        If lstDatabaseTemplates.Count = 0 Then
            lstDatabaseTemplates = DatabaseTemplate.DefaultTemplates
        End If
        DisplayDatabaseTemplates(strDBTemplate)

        Dim strFreq As String = APP_SETTINGS.LoadSetting(Of String)(Me.Name & ":FREQTEMPLATE", "")
        lstFrequencyTemplates = RetrieveFrequencyTemplates()
        If lstFrequencyTemplates.Count = 0 Then
            lstFrequencyTemplates = FrequencyTemplate.DefaultTemplates
        End If
        DisplayFrequencyTemplates(strFreq)

        'Set default selections
        chkPriority.Checked = APP_SETTINGS.LoadSetting(Of Boolean)(Me.Name & ":USEPRIORITY", False)
        ' If nothing has been saved yet, the priority date defaults to the current time and the
        ' arc to -5 to 5.
        dtpPriority.Value = APP_SETTINGS.LoadSetting(Of DateTime)(Me.Name & ":PRIORITYDATE", Now)
        txtOrbArcStart.Text = APP_SETTINGS.LoadSetting(Of String)(Me.Name & ":ARCSTART", "-5")
        txtOrbArcStop.Text = APP_SETTINGS.LoadSetting(Of String)(Me.Name & ":ARCSTOP", "5")

        'Enable the OK Button only if the entries are valid
        btnOK.Enabled = ValidateData()
    End Sub

    ''' <summary>
    ''' Validate the various entries before producing the report
    ''' </summary>
    ''' <returns>True if data is valid, False otherwise</returns>
    ''' <remarks></remarks>
    Private Function ValidateData() As Boolean
        ' Each field is checked in turn without stopping at the first failure, so every invalid
        ' field gets its own error icon.
        Dim blnValid As Boolean = True

        'Database Template
        err.SetError(cmbDB, "")
        If cmbDB.SelectedItem Is Nothing OrElse TypeOf cmbDB.SelectedItem IsNot DatabaseTemplate Then
            err.SetError(cmbDB, "No Database Template selected")
            blnValid = False
        ElseIf Not CType(cmbDB.SelectedItem, DatabaseTemplate).Valid Then
            err.SetError(cmbDB, "Invalid Database Template")
            blnValid = False
        End If

        'Frequency Template
        err.SetError(cmbFreq, "")
        If cmbFreq.SelectedItem Is Nothing OrElse TypeOf cmbFreq.SelectedItem IsNot FrequencyTemplate Then
            err.SetError(cmbFreq, "No Frequency Template selected")
            blnValid = False
        ElseIf Not CType(cmbFreq.SelectedItem, FrequencyTemplate).Valid Then
            err.SetError(cmbFreq, "Invalid Frequency Template")
            blnValid = False
        End If

        'Start of Orbital Arc
        err.SetError(txtOrbArcStart, "")
        Dim dOrbArcStart As Single
        If Not Single.TryParse(txtOrbArcStart.Text, dOrbArcStart) Then
            err.SetError(txtOrbArcStart, "Please specify a numeric value")
            blnValid = False
        ElseIf dOrbArcStart < -180 OrElse dOrbArcStart > 180 Then
            err.SetError(txtOrbArcStart, "Please specify a value between -180 and 180")
            blnValid = False
        End If

        'End of Orbital Arc
        err.SetError(txtOrbArcStop, "")
        Dim dOrbArcStop As Single
        If Not Single.TryParse(txtOrbArcStop.Text, dOrbArcStop) Then
            err.SetError(txtOrbArcStop, "Please specify a numeric value")
            blnValid = False
        ElseIf dOrbArcStop < -180 OrElse dOrbArcStop > 180 Then
            err.SetError(txtOrbArcStop, "Please specify a value between -180 and 180")
            blnValid = False
        End If

        'Check order
        If Single.TryParse(txtOrbArcStart.Text, dOrbArcStart) AndAlso Single.TryParse(txtOrbArcStop.Text, dOrbArcStop) AndAlso dOrbArcStart > dOrbArcStop Then
            err.SetError(txtOrbArcStop, "Please specify a value greater than or equal to the start of the orbital arc")
            blnValid = False
        End If

        Return blnValid
    End Function

    ''' <summary>
    ''' Retrieve the saved templates for the database selection
    ''' </summary>
    ''' <returns>List of Database Templates</returns>
    ''' <remarks></remarks>
    Private Function RetrieveDatabaseTemplates() As List(Of DatabaseTemplate)
        Dim lstTemp As New List(Of DatabaseTemplate)

        ' Refreshing first makes Exists reflect the file as it is now, not a cached state.
        REPORT_DATABASETEMPLATES.Refresh()

        If REPORT_DATABASETEMPLATES.Exists Then
            Dim data As Object = LoadFromSerialization(REPORT_DATABASETEMPLATES.FullName, Nothing)
            ' Anything other than a List(Of DatabaseTemplate), including Nothing from a failed
            ' load, leaves the empty list, and Initialize then falls back to the defaults.
            If TypeOf (data) Is List(Of DatabaseTemplate) Then
                lstTemp = data
            End If
        End If

        Return lstTemp
    End Function

    ''' <summary>
    ''' Display the various Database Templates in the list
    ''' </summary>
    ''' <param name="curTemplate">Selected Template Key</param>
    ''' <remarks></remarks>
    Private Sub DisplayDatabaseTemplates(curTemplate As String)
        ' Rebuilds the combo from lstDatabaseTemplates. Each SelectedIndex change here raises
        ' SelectedIndexChanged, which revalidates the form.
        cmbDB.Items.Clear()

        For Each d As DatabaseTemplate In lstDatabaseTemplates
            Dim intIndex As Integer = cmbDB.Items.Add(d)

            ' If several templates share the key, the last match wins because each match
            ' overwrites SelectedIndex.
            If curTemplate <> "" AndAlso d.Key = curTemplate Then
                'Set the selected item
                cmbDB.SelectedIndex = intIndex
            End If
        Next

        ' When no key matched, or the key was empty, the first template is selected so the combo
        ' is never left empty while it has items.
        If cmbDB.SelectedItem Is Nothing AndAlso cmbDB.Items.Count > 0 Then
            cmbDB.SelectedIndex = 0
        End If
    End Sub


    ''' <summary>
    ''' Retrieve the saved templates for the frequency selection
    ''' </summary>
    ''' <returns>List of Frequency Templates</returns>
    ''' <remarks></remarks>
    Private Function RetrieveFrequencyTemplates() As List(Of FrequencyTemplate)
        ' Works like RetrieveDatabaseTemplates, but for the frequency template file and type.
        Dim lstTemp As New List(Of FrequencyTemplate)

        REPORT_FREQUENCYTEMPLATES.Refresh()

        If REPORT_FREQUENCYTEMPLATES.Exists Then
            Dim data As Object = LoadFromSerialization(REPORT_FREQUENCYTEMPLATES.FullName, Nothing)
            If TypeOf (data) Is List(Of FrequencyTemplate) Then
                lstTemp = data
            End If
        End If

        Return lstTemp
    End Function

    ''' <summary>
    ''' Display the various Frequency Templates in the list
    ''' </summary>
    ''' <param name="curTemplate">Selected Template Key</param>
    ''' <remarks></remarks>
    Private Sub DisplayFrequencyTemplates(curTemplate As String)
        ' Same selection rules as DisplayDatabaseTemplates: select by key match, the last
        ' duplicate wins, otherwise select the first item.
        cmbFreq.Items.Clear()

        For Each d As FrequencyTemplate In lstFrequencyTemplates
            Dim intIndex As Integer = cmbFreq.Items.Add(d)

            If curTemplate <> "" AndAlso d.Key = curTemplate Then
                'Set the selected item
                cmbFreq.SelectedIndex = intIndex
            End If
        Next

        If cmbFreq.SelectedItem Is Nothing AndAlso cmbFreq.Items.Count > 0 Then
            cmbFreq.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Edit Database Templates button click
    ''' </summary>
    ''' <param name="sender">Sending object</param>
    ''' <param name="e">Additional Parameters</param>
    ''' <remarks></remarks>
    Private Sub btnDB_Click(sender As Object, e As EventArgs) Handles btnDB.Click
        ' The editor receives the current list and the selected key. Its result is adopted only on
        ' OK; Cancel leaves both the list and the selection unchanged.
        Using frm As New frmDatabaseTemplates()
            Dim curKey As String = ""
            If cmbDB.SelectedItem IsNot Nothing AndAlso TypeOf cmbDB.SelectedItem Is DatabaseTemplate Then
                curKey = CType(cmbDB.SelectedItem, DatabaseTemplate).Key
            End If
            frm.Initialize(lstDatabaseTemplates, curKey)

            If frm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Dim selTemplate As DatabaseTemplate = frm.SelectedItem

                Dim SelectKey As String = ""
                If selTemplate IsNot Nothing Then
                    SelectKey = selTemplate.Key
                End If

                ' The editor's Data list replaces the working list, and the combo reselects the
                ' editor's chosen template by key, or the first item if the editor chose none.
                lstDatabaseTemplates = frm.Data
                DisplayDatabaseTemplates(SelectKey)

                ' Revalidated explicitly, because the rebuilt list may now hold an invalid
                ' template, or nothing at all.
                btnOK.Enabled = ValidateData()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Edit Frequency Template button click
    ''' </summary>
    ''' <param name="sender">Sending object</param>
    ''' <param name="e">Additional Parameters</param>
    ''' <remarks></remarks>
    Private Sub btnFreqEdit_Click(sender As Object, e As EventArgs) Handles btnFreqEdit.Click
        ' Mirrors btnDB_Click for frequency templates.
        Using frm As New frmFrequencyTemplates()
            Dim curKey As String = ""
            If cmbFreq.SelectedItem IsNot Nothing AndAlso TypeOf cmbFreq.SelectedItem Is FrequencyTemplate Then
                curKey = CType(cmbFreq.SelectedItem, FrequencyTemplate).Key
            End If
            frm.Initialize(lstFrequencyTemplates, curKey)

            If frm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Dim selTemplate As FrequencyTemplate = frm.SelectedItem

                Dim SelectKey As String = ""
                If selTemplate IsNot Nothing Then
                    SelectKey = selTemplate.Key
                End If

                lstFrequencyTemplates = frm.Data
                DisplayFrequencyTemplates(SelectKey)

                btnOK.Enabled = ValidateData()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Both arc boxes share this handler, so every keystroke revalidates the whole form.
    ''' </summary>
    Private Sub txtOrbArc_TextChanged(sender As Object, e As EventArgs) Handles txtOrbArcStart.TextChanged, txtOrbArcStop.TextChanged
        btnOK.Enabled = ValidateData()
    End Sub

    Private Sub chkPriority_CheckedChanged(sender As Object, e As EventArgs) Handles chkPriority.CheckedChanged
        ' Only enables or disables the date picker; the priority date is not validated, so OK is
        ' not recomputed.
        dtpPriority.Enabled = chkPriority.Checked
    End Sub

    ''' <summary>
    ''' Either combo changing its selection reruns the full validation.
    ''' </summary>
    Private Sub cmb_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbFreq.SelectedIndexChanged, cmbDB.SelectedIndexChanged
        btnOK.Enabled = ValidateData()
    End Sub
End Class
