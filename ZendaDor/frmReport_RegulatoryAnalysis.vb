' Collects the inputs for a regulatory analysis report: a database template, a frequency template,
' whether to include GSO and NGSO, and an optional orbital arc range. Initialize loads the
' template lists from their serialized files, or the default templates if none are found. It then
' fills both combo boxes, reselecting the last-used keys, and restores the checkbox and text
' values from APP_SETTINGS. Every control change handler reruns ValidateData, which sets
' ErrorProvider messages and decides btnOK.Enabled, and the read-only properties expose the chosen
' values. On closing, the selections are saved only after OK, while both template lists are
' written back to their files whatever the result.
Imports ZendaDor.Reports

Public Class frmReport_RegulatoryAnalysis

#Region "  Properties  "

    ''' <summary>
    ''' Working copy of the database templates behind cmbDB; it is replaced by Initialize and by the
    ''' template editor, and serialized back in FormClosing.
    ''' </summary>
    Private lstDatabaseTemplates As New List(Of DatabaseTemplate)
    ''' <summary>
    ''' Working copy of the frequency templates behind cmbFreq, handled the same way as the database
    ''' list.
    ''' </summary>
    Private lstFrequencyTemplates As New List(Of FrequencyTemplate)

    ''' <summary>
    ''' Gives Nothing unless the selected combo item really is a DatabaseTemplate, so a caller must
    ''' still check for Nothing.
    ''' </summary>
    Public ReadOnly Property Database As DatabaseTemplate
        Get
            If cmbDB.SelectedItem IsNot Nothing AndAlso TypeOf cmbDB.SelectedItem Is DatabaseTemplate Then
                Return cmbDB.SelectedItem
            End If
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property Frequency As FrequencyTemplate
        Get
            If cmbFreq.SelectedItem IsNot Nothing AndAlso TypeOf cmbFreq.SelectedItem Is FrequencyTemplate Then
                Return cmbFreq.SelectedItem
            End If
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property IncludeGSO As Boolean
        Get
            Return chkGSO.Checked
        End Get
    End Property

    Public ReadOnly Property IncludeNGSO As Boolean
        Get
            Return chkNGSO.Checked
        End Get
    End Property

    ''' <summary>
    ''' Gives (start, stop) only when the arc box is ticked and both texts parse as Single, and
    ''' Nothing otherwise; for example "-5" and "5" give (-5, 5), while "abc" gives Nothing. It does
    ''' not check chkGSO, the -180 to 180 range or the ordering, because ValidateData enforces those
    ''' through btnOK.
    ''' </summary>
    Public ReadOnly Property OrbArc As Tuple(Of Single, Single)
        Get
            If chkArc.Checked Then
                Dim start, stop_ As Single
                If Single.TryParse(txtOrbArcStart.Text, start) AndAlso Single.TryParse(txtOrbArcStop.Text, stop_) Then
                    Return New Tuple(Of Single, Single)(start, stop_)
                End If
            End If
            Return Nothing
        End Get
    End Property

#End Region

#Region "  Shared Code  "

    ''' <summary>
    ''' The saved template key is read before each list is filled so that the Display method can
    ''' reselect that template by its Key.
    ''' </summary>
    Public Sub Initialize()
        Icon = My.Resources.report_icon

        'Load previous settings
        Dim curDB As String = APP_SETTINGS.LoadSetting(Of String)(Name & ":DBTEMPLATE", "")

        ' A missing file or content of the wrong type yields an empty list, which triggers the
        ' fallback to the default templates.
        lstDatabaseTemplates = RetrieveDatabaseTemplates()
        If lstDatabaseTemplates.Count = 0 Then
            'No stored configuration - fallback on default
            lstDatabaseTemplates = DatabaseTemplate.DefaultTemplates()
        End If

        DisplayDatabaseTemplates(curDB)

        Dim curFreq As String = APP_SETTINGS.LoadSetting(Of String)(Name & ":FREQTEMPLATE", "")

        lstFrequencyTemplates = RetrieveFrequencyTemplates()
        If lstFrequencyTemplates.Count = 0 Then
            'No stored configuration - fallback on default
            lstFrequencyTemplates = FrequencyTemplate.DefaultTemplates()
        End If
        DisplayFrequencyTemplates(curFreq)

        ' When no setting is stored, both orbit types are included, the arc is off, and the arc
        ' runs from -5 to 5.
        chkGSO.Checked = APP_SETTINGS.LoadSetting(Of Boolean)(Name & ":INCLUDEGSO", True)
        chkNGSO.Checked = APP_SETTINGS.LoadSetting(Of Boolean)(Name & ":INCLUDENGSO", True)
        chkArc.Checked = APP_SETTINGS.LoadSetting(Of Boolean)(Name & ":USEARC", False)
        txtOrbArcStart.Text = APP_SETTINGS.LoadSetting(Of String)(Name & ":ARCSTART", "-5")
        txtOrbArcStop.Text = APP_SETTINGS.LoadSetting(Of String)(Name & ":ARCSTOP", "5")

        ' Validation runs once more after every control is populated, since any handlers raised
        ' during loading saw a partly filled form.
        btnOK.Enabled = ValidateData()
    End Sub

    ''' <summary>
    ''' Clears and then re-sets the error message on each control, and keeps checking after a
    ''' failure so that every invalid control shows its error at once; the result is False if any
    ''' check failed.
    ''' </summary>
    Private Function ValidateData() As Boolean
        Dim bIsValid As Boolean = True

        'Validate the database template
        err.SetError(cmbDB, "")
        If cmbDB.SelectedItem Is Nothing OrElse Not TypeOf cmbDB.SelectedItem Is DatabaseTemplate Then
            'No Database Template selected
            err.SetError(cmbDB, "No Database Template selected")
            bIsValid = False
        ElseIf Not DirectCast(cmbDB.SelectedItem, DatabaseTemplate).Valid() Then
            'Database Template must be valid
            err.SetError(cmbDB, "Invalid Database Template")
            bIsValid = False
        End If

        'Validate the frequency template
        err.SetError(cmbFreq, "")
        If cmbFreq.SelectedItem Is Nothing OrElse Not TypeOf cmbFreq.SelectedItem Is FrequencyTemplate Then
            'No Frequency Template selected
            err.SetError(cmbFreq, "No Frequency Template selected")
            bIsValid = False
        ElseIf Not DirectCast(cmbFreq.SelectedItem, FrequencyTemplate).Valid() Then
            'Frequency Template must be valid
            err.SetError(cmbFreq, "Invalid Frequency Template")
            bIsValid = False
        End If

        'Validate the inclusion parameters
        err.SetError(chkGSO, "")
        ' Unticking both orbit types is invalid, and the error is shown on chkGSO only.
        If Not chkGSO.Checked AndAlso Not chkNGSO.Checked Then
            'At least one of GSO and NGSO must be selected
            err.SetError(chkGSO, "At least one of GSO and NGSO must be checked")
            bIsValid = False
        End If
        ' Arc errors are cleared before the condition below, so they disappear as soon as GSO or
        ' the arc is unticked.
        err.SetError(txtOrbArcStart, "")
        err.SetError(txtOrbArcStop, "")
        ' Arc values are checked only when GSO is included and the arc is enabled; otherwise any
        ' text in the boxes is ignored.
        If chkGSO.Checked AndAlso chkArc.Checked Then
            Dim arcStart As Single
            'Check the orbital arc start is valid
            err.SetError(txtOrbArcStart, "")
            If Not Single.TryParse(txtOrbArcStart.Text, arcStart) Then
                err.SetError(txtOrbArcStart, "Please specify a numeric value")
                bIsValid = False
            ElseIf arcStart < -180 OrElse arcStart > 180 Then
                err.SetError(txtOrbArcStart, "Please specify a value between -180 and 180")
                bIsValid = False
            End If

            Dim arcStop As Single
            'Check the orbital arc stop is valid
            err.SetError(txtOrbArcStop, "")
            If Not Single.TryParse(txtOrbArcStop.Text, arcStop) Then
                err.SetError(txtOrbArcStop, "Please specify a numeric value")
                bIsValid = False
            ElseIf arcStop < -180 OrElse arcStop > 180 Then
                err.SetError(txtOrbArcStop, "Please specify a value between -180 and 180")
                bIsValid = False
            End If
            ' Both texts are parsed again so the ordering is checked only when both are numeric;
            ' start 10 with stop -5 fails, while 5 and 5 pass. This message replaces any range
            ' message already set on the stop box, for example with start 300 and stop 200.
            If Single.TryParse(txtOrbArcStart.Text, arcStart) AndAlso Single.TryParse(txtOrbArcStop.Text, arcStop) AndAlso arcStart > arcStop Then
                err.SetError(txtOrbArcStop, "Please specify a value greater than or equal to the start of the orbital arc")
                bIsValid = False
            End If
        End If

        Return bIsValid
    End Function

    ''' <summary>
    ''' Refresh updates the cached file state before Exists is tested, so a file created or deleted
    ''' since the last check is seen.
    ''' </summary>
    Private Function RetrieveDatabaseTemplates() As List(Of DatabaseTemplate)
        Dim lstTemplates As New List(Of DatabaseTemplate)

        'Load the database templates file
        REPORT_DATABASETEMPLATES.Refresh()
        If REPORT_DATABASETEMPLATES.Exists Then
            Dim oTemplates As Object = LoadFromSerialization(REPORT_DATABASETEMPLATES.FullName, Nothing)
            If TypeOf oTemplates Is List(Of DatabaseTemplate) Then
                lstTemplates = oTemplates
            End If
        End If

        Return lstTemplates
    End Function

    ''' <summary>
    ''' Refills cmbDB and selects the template whose Key equals curTemplate. With duplicate keys the
    ''' last match wins, because each match sets SelectedIndex again. With no match the first item
    ''' is chosen; with an empty list nothing is selected and ValidateData reports the error.
    ''' Changing SelectedIndex raises cmb_SelectedIndexChanged, which revalidates.
    ''' </summary>
    Private Sub DisplayDatabaseTemplates(curTemplate As String)
        cmbDB.Items.Clear()

        'Add the templates available
        For Each template As DatabaseTemplate In lstDatabaseTemplates
            Dim idx As Integer = cmbDB.Items.Add(template)

            'Set the selected index if this is the template to be selected
            If curTemplate <> "" AndAlso template.Key = curTemplate Then
                cmbDB.SelectedIndex = idx
            End If
        Next

        'If no item is selected and there is at least one template available then select the first template
        If cmbDB.SelectedItem Is Nothing AndAlso cmbDB.Items.Count > 0 Then
            cmbDB.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as RetrieveDatabaseTemplates: an empty list is returned when the file is
    ''' missing or holds anything other than a List(Of FrequencyTemplate).
    ''' </summary>
    Private Function RetrieveFrequencyTemplates() As List(Of FrequencyTemplate)
        Dim lstTemplates As New List(Of FrequencyTemplate)

        'Load the frequency templates file
        REPORT_FREQUENCYTEMPLATES.Refresh()
        If REPORT_FREQUENCYTEMPLATES.Exists Then
            Dim oTemplates As Object = LoadFromSerialization(REPORT_FREQUENCYTEMPLATES.FullName, Nothing)
            If TypeOf oTemplates Is List(Of FrequencyTemplate) Then
                lstTemplates = oTemplates
            End If
        End If

        Return lstTemplates
    End Function

    ''' <summary>
    ''' Same selection rules as DisplayDatabaseTemplates: match by Key, otherwise the first item,
    ''' otherwise nothing.
    ''' </summary>
    Private Sub DisplayFrequencyTemplates(curTemplate As String)
        cmbFreq.Items.Clear()

        'Add the templates available
        For Each template As FrequencyTemplate In lstFrequencyTemplates
            Dim idx As Integer = cmbFreq.Items.Add(template)

            'Set the selected index if this is the template to be selected
            If curTemplate <> "" AndAlso template.Key = curTemplate Then
                cmbFreq.SelectedIndex = idx
            End If
        Next

        'If no item is selected and there is at least one template available then select the first template
        If cmbFreq.SelectedItem Is Nothing AndAlso cmbFreq.Items.Count > 0 Then
            cmbFreq.SelectedIndex = 0
        End If
    End Sub

#End Region

#Region "  Form Events  "

    ''' <summary>
    ''' Form settings are applied on Shown rather than in Initialize.
    ''' </summary>
    Private Sub frm_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        'Load the form settings
        APP_SETTINGS.LoadFormSettings(Me, Name, False)
    End Sub

    ''' <summary>
    ''' Only an OK result stores the selections. The template lists are serialized on every close,
    ''' so edits accepted in the template editors are kept even when this dialog is cancelled.
    ''' </summary>
    Private Sub frm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        'Save the previous configuration if this is a successful run
        If DialogResult = DialogResult.OK Then
            If cmbDB.SelectedItem IsNot Nothing AndAlso TypeOf cmbDB.SelectedItem Is DatabaseTemplate Then
                APP_SETTINGS.SaveSetting(Name & ":DBTEMPLATE", DirectCast(cmbDB.SelectedItem, DatabaseTemplate).Key, False)
            Else
                APP_SETTINGS.SaveSetting(Name & ":DBTEMPLATE", Nothing, False)
            End If
            If cmbFreq.SelectedItem IsNot Nothing AndAlso TypeOf cmbFreq.SelectedItem Is FrequencyTemplate Then
                APP_SETTINGS.SaveSetting(Name & ":FREQTEMPLATE", DirectCast(cmbFreq.SelectedItem, FrequencyTemplate).Key, False)
            Else
                APP_SETTINGS.SaveSetting(Name & ":FREQTEMPLATE", Nothing, False)
            End If
            APP_SETTINGS.SaveSetting(Name & ":INCLUDEGSO", chkGSO.Checked, False)
            APP_SETTINGS.SaveSetting(Name & ":INCLUDENGSO", chkNGSO.Checked, False)
            APP_SETTINGS.SaveSetting(Name & ":USEARC", chkArc.Checked, False)
            APP_SETTINGS.SaveSetting(Name & ":ARCSTART", txtOrbArcStart.Text, False)
            APP_SETTINGS.SaveSetting(Name & ":ARCSTOP", txtOrbArcStop.Text, False)
        End If

        'Save the form settings
        APP_SETTINGS.SaveFormSettings(Me, Name, False, False)

        'Save the database and frequency templates
        SaveToSerialization(REPORT_DATABASETEMPLATES.FullName, lstDatabaseTemplates)
        SaveToSerialization(REPORT_FREQUENCYTEMPLATES.FullName, lstFrequencyTemplates)
    End Sub

    ''' <summary>
    ''' F1 opens the help topic for this dialog.
    ''' </summary>
    Private Sub frmMain_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                OpenHelp(Me, "Regulatory Analysis")
        End Select
    End Sub

    ''' <summary>
    ''' Passes the current list and selected key to the editor. On OK, the list is replaced by the
    ''' editor's Data and redisplayed, with the editor's selected item chosen or the first item if
    ''' none. Any other result leaves the list and selection unchanged.
    ''' </summary>
    Private Sub btnDB_Click(sender As Object, e As EventArgs) Handles btnDB.Click
        Using form As New frmDatabaseTemplates()
            'Initialize the form
            Dim curKey As String = ""
            If cmbDB.SelectedItem IsNot Nothing AndAlso TypeOf cmbDB.SelectedItem Is DatabaseTemplate Then
                curKey = DirectCast(cmbDB.SelectedItem, DatabaseTemplate).Key
            End If
            form.Initialize(lstDatabaseTemplates, curKey)

            'Display the form
            If form.ShowDialog() = DialogResult.OK Then
                Dim selected As DatabaseTemplate = form.SelectedItem
                Dim newKey As String = ""
                If selected IsNot Nothing Then
                    newKey = selected.Key
                End If

                'Update the underlying data
                lstDatabaseTemplates = form.Data

                'Re-display the template list
                DisplayDatabaseTemplates(newKey)

                'Validate the data
                btnOK.Enabled = ValidateData()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Mirrors btnDB_Click for frequency templates, replacing lstFrequencyTemplates only when the
    ''' editor returns OK.
    ''' </summary>
    Private Sub btnFreqEdit_Click(sender As Object, e As EventArgs) Handles btnFreqEdit.Click
        Using form As New frmFrequencyTemplates()
            'Initialize the form
            Dim curKey As String = ""
            If cmbFreq.SelectedItem IsNot Nothing AndAlso TypeOf cmbFreq.SelectedItem Is FrequencyTemplate Then
                curKey = DirectCast(cmbFreq.SelectedItem, FrequencyTemplate).Key
            End If
            form.Initialize(lstFrequencyTemplates, curKey)

            'Display the form
            If form.ShowDialog() = DialogResult.OK Then
                Dim selected As FrequencyTemplate = form.SelectedItem
                Dim newKey As String = ""
                If selected IsNot Nothing Then
                    newKey = selected.Key
                End If

                'Update the underlying data
                lstFrequencyTemplates = form.Data

                'Re-display the template list
                DisplayFrequencyTemplates(newKey)

                'Validate the data
                btnOK.Enabled = ValidateData()
            End If
        End Using
    End Sub

    Private Sub txtOrbArc_TextChanged(sender As Object, e As EventArgs) Handles txtOrbArcStart.TextChanged, txtOrbArcStop.TextChanged
        btnOK.Enabled = ValidateData()
    End Sub

    ''' <summary>
    ''' The arc text boxes are editable only when both the arc and GSO are ticked.
    ''' </summary>
    Private Sub chkArc_CheckedChanged(sender As Object, e As EventArgs) Handles chkArc.CheckedChanged
        txtOrbArcStart.Enabled = chkArc.Checked AndAlso chkGSO.Checked
        txtOrbArcStop.Enabled = chkArc.Checked AndAlso chkGSO.Checked
        btnOK.Enabled = ValidateData()
    End Sub

    Private Sub cmb_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbDB.SelectedIndexChanged, cmbFreq.SelectedIndexChanged
        btnOK.Enabled = ValidateData()
    End Sub

    ''' <summary>
    ''' After setting the GSO-dependent controls, it calls chkArc_CheckedChanged so that the text
    ''' boxes also follow the arc checkbox and validation reruns. This clears arc errors when GSO is
    ''' unticked, and restores them when it is ticked again with bad values.
    ''' </summary>
    Private Sub chkGSO_CheckedChanged(sender As Object, e As EventArgs) Handles chkGSO.CheckedChanged
        chkArc.Enabled = chkGSO.Checked
        txtOrbArcStart.Enabled = chkGSO.Checked
        txtOrbArcStop.Enabled = chkGSO.Checked
        lblOrbArcSeparator.Enabled = chkGSO.Checked
        chkArc_CheckedChanged(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' NGSO affects only the rule that at least one orbit type is included.
    ''' </summary>
    Private Sub chkNGSO_CheckedChanged(sender As Object, e As EventArgs) Handles chkNGSO.CheckedChanged
        btnOK.Enabled = ValidateData()
    End Sub

#End Region

End Class
