''' <summary>
''' A dialog that collects the options for a priority analysis report: a database, admin and
''' frequency template picked from combo boxes, plus an optional priority date and an optional
''' orbital arc range. Initialize must run before the form is shown. It loads each template list
''' from its serialized file, falling back to the defaults when that yields nothing, restores the
''' last choices from APP_SETTINGS keyed by the form name, and fills the combos. Every change to a
''' combo, the arc checkbox or the arc text reruns ValidateData, which sets error messages and
''' enables OK only when all checks pass. The read-only properties hand the current choices to the
''' caller, and closing saves them and the template lists.
''' </summary>
Public Class frmReport_PriorityAnalysis

#Region "Form Properties"
    ''' <summary>
    ''' Returns Nothing when no item is selected or the selected item isn't a DatabaseTemplate. The
    ''' property can be read at any time, so callers should still check for Nothing even though OK
    ''' stays disabled without a valid choice.
    ''' </summary>
    Public ReadOnly Property Database As Reports.DatabaseTemplate
        Get
            If cmbDB.SelectedItem IsNot Nothing AndAlso TypeOf cmbDB.SelectedItem Is Reports.DatabaseTemplate Then
                Return CType(cmbDB.SelectedItem, Reports.DatabaseTemplate)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property Admin As Reports.AdminTemplate
        Get
            If cmbAdmin.SelectedItem IsNot Nothing AndAlso TypeOf cmbAdmin.SelectedItem Is Reports.AdminTemplate Then
                Return CType(cmbAdmin.SelectedItem, Reports.AdminTemplate)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property Frequency As Reports.FrequencyTemplate
        Get
            If cmbFreq.SelectedItem IsNot Nothing AndAlso TypeOf cmbFreq.SelectedItem Is Reports.FrequencyTemplate Then
                Return CType(cmbFreq.SelectedItem, Reports.FrequencyTemplate)
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing whenever the checkbox is clear, even though the picker still holds a date.
    ''' </summary>
    Public ReadOnly Property PriorityDate As DateTime?
        Get
            If chkPriority.Checked Then
                Return dtpPriority.Value
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing when the arc is unchecked or either box fails to parse. Range and order are
    ''' not checked here; they are enforced only through ValidateData keeping OK disabled. For
    ''' example, the default texts "-5" and "5" give (-5, 5).
    ''' </summary>
    Public ReadOnly Property OrbArc As Tuple(Of Single, Single)
        Get
            If chkArc.Checked Then
                Dim start As Single
                Dim [stop] As Single
                If Single.TryParse(txtOrbArcStart.Text, start) AndAlso Single.TryParse(txtOrbArcStop.Text, [stop]) Then
                    Return New Tuple(Of Single, Single)(start, [stop])
                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If
        End Get
    End Property

#End Region
#Region "Form Methods"

    ''' <summary>
    ''' Each template list is loaded before its Display call so that the stored key can be matched
    ''' against it. Setting the checkboxes and arc texts can fire their change handlers part-way
    ''' through, so the final ValidateData call is what sets the OK state from the fully restored
    ''' form.
    ''' </summary>
    Public Sub Initialize()
        Me.Icon = My.Resources.report_icon

        'database
        Dim strDB As String = APP_SETTINGS.LoadSetting(Of String)(Me.Name & ":DBTEMPLATE", "")
        ' The list comes back empty when the file is missing or holds something other than the
        ' expected list. The defaults then replace it, and they are written to disk on the next
        ' close.
        lstDatabaseTemplates = RetrieveDatabaseTemplates()
        If lstDatabaseTemplates.Count = 0 Then
            'there are no templates, so load the defaults
            lstDatabaseTemplates = Reports.DatabaseTemplate.DefaultTemplates
        End If
        DisplayDatabaseTemplates(strDB)

        'admin
        Dim strAdmin As String = APP_SETTINGS.LoadSetting(Of String)(Me.Name & ":ADMINTEMPLATE", "")
        lstAdminTemplates = RetrieveAdminTemplates()
        If lstAdminTemplates.Count = 0 Then
            'there are no templates, so load the defaults
            lstAdminTemplates = Reports.AdminTemplate.DefaultTemplates
        End If
        DisplayAdminTemplates(strAdmin)

        'frequencies
        Dim strFreq As String = APP_SETTINGS.LoadSetting(Of String)(Me.Name & ":FREQTEMPLATE", "")
        lstFrequencyTemplates = RetrieveFrequencyTemplates()
        If lstFrequencyTemplates.Count = 0 Then
            'there are no templates, so load the defaults
            lstFrequencyTemplates = Reports.FrequencyTemplate.DefaultTemplates
        End If
        DisplayFrequencyTemplates(strFreq)

        'priority date
        chkPriority.Checked = APP_SETTINGS.LoadSetting(Of Boolean)(Me.Name & ":USEPRIORITY", False)
        ' Now is used only when no date has been stored yet.
        dtpPriority.Value = APP_SETTINGS.LoadSetting(Of Date)(Me.Name & ":PRIORITYDATE", Now)

        'orbital arc
        chkArc.Checked = APP_SETTINGS.LoadSetting(Of Boolean)(Me.Name & ":USEARC", False)
        ' The arc texts are restored as raw strings and only checked later by ValidateData, so
        ' with no stored values the arc runs from -5 to 5.
        txtOrbArcStart.Text = APP_SETTINGS.LoadSetting(Of String)(Me.Name & ":ARCSTART", "-5")
        txtOrbArcStop.Text = APP_SETTINGS.LoadSetting(Of String)(Me.Name & ":ARCSTOP", "5")

        btnOK.Enabled = ValidateData()


    End Sub

    ''' <summary>
    ''' Each control's message is cleared before its check so stale errors disappear. There is no
    ''' early exit, so every faulty control shows its message at once. The result is True only if no
    ''' check failed.
    ''' </summary>
    Private Function ValidateData() As Boolean
        Dim isOK As Boolean = True
        'database template
        err.SetError(cmbDB, "")
        If cmbDB.SelectedItem Is Nothing OrElse Not TypeOf cmbDB.SelectedItem Is Reports.DatabaseTemplate Then
            err.SetError(cmbDB, "No Database Template selected")
            isOK = False
        ElseIf Not DirectCast(cmbDB.SelectedItem, Reports.DatabaseTemplate).Valid Then
            err.SetError(cmbDB, "Invalid Database Template")
            isOK = False
        End If

        'administration template
        err.SetError(cmbAdmin, "")
        If cmbAdmin.SelectedItem Is Nothing OrElse Not TypeOf cmbAdmin.SelectedItem Is Reports.AdminTemplate Then
            err.SetError(cmbAdmin, "No Admin Template selected")
            isOK = False
        ElseIf Not DirectCast(cmbAdmin.SelectedItem, Reports.AdminTemplate).Valid Then
            err.SetError(cmbAdmin, "Invalid Admin Template")
            isOK = False
        End If

        'frequency template
        err.SetError(cmbFreq, "")
        If cmbFreq.SelectedItem Is Nothing OrElse Not TypeOf cmbFreq.SelectedItem Is Reports.FrequencyTemplate Then
            err.SetError(cmbFreq, "No Frequency Template selected")
            isOK = False
        ElseIf Not DirectCast(cmbFreq.SelectedItem, Reports.FrequencyTemplate).Valid Then
            err.SetError(cmbFreq, "Invalid Frequency Template")
            isOK = False
        End If

        'orbital arc 
        err.SetError(txtOrbArcStart, "")
        err.SetError(txtOrbArcStop, "")
        ' Arc errors stay cleared while the arc is unchecked, so its text may hold anything in
        ' that state.
        If chkArc.Checked Then
            Dim start As Single
            If Not Single.TryParse(txtOrbArcStart.Text, start) Then
                err.SetError(txtOrbArcStart, "Please specify a numeric value")
                isOK = False
            ElseIf start < -180 OrElse start > 180 Then
                err.SetError(txtOrbArcStart, "Please specify a value between -180 and 180")
                isOK = False
            End If

            err.SetError(txtOrbArcStop, "")
            Dim [stop] As Single
            If Not Single.TryParse(txtOrbArcStop.Text, [stop]) Then
                err.SetError(txtOrbArcStop, "Please specify a numeric value")
                isOK = False
            ElseIf [stop] < -180 OrElse [stop] > 180 Then
                err.SetError(txtOrbArcStop, "Please specify a value between -180 and 180")
                isOK = False
            End If

            ' The order test runs only when both values parse, and equal values pass. For example,
            ' start 10 and stop 10 is accepted, but start 10 and stop -10 flags the stop box. Only
            ' one message is kept per control, so this order message replaces a range message set
            ' on the stop box just above (start 200 and stop 190 shows only the order message).
            If Single.TryParse(txtOrbArcStart.Text, start) AndAlso Single.TryParse(txtOrbArcStop.Text, [stop]) Then
                If start > [stop] Then
                    err.SetError(txtOrbArcStop, "Please specify a value greater than or equal to the start of the orbital arc")
                    isOK = False
                End If
            End If
        End If

        Return isOK
    End Function

    ''' <summary>
    ''' Refresh makes Exists reflect the file currently on disk. If the file is absent or
    ''' deserializes to anything other than this list type, an empty list is returned, and
    ''' Initialize treats that as needing defaults.
    ''' </summary>
    Private Function RetrieveDatabaseTemplates() As List(Of Reports.DatabaseTemplate)
        Dim lst As New List(Of Reports.DatabaseTemplate)
        REPORT_DATABASETEMPLATES.Refresh()
        If REPORT_DATABASETEMPLATES.Exists Then
            Dim oTemps As Object = LoadFromSerialization(REPORT_DATABASETEMPLATES.FullName, Nothing)
            If TypeOf oTemps Is List(Of Reports.DatabaseTemplate) Then
                lst = CType(oTemps, List(Of Reports.DatabaseTemplate))
            End If
        End If

        Return lst
    End Function

    ''' <summary>
    ''' Rebuilds the combo from lstDatabaseTemplates and selects the item whose Key equals
    ''' curTemplate. An empty key matches nothing. With duplicate keys the last match wins, because
    ''' each match sets SelectedIndex again. Every selection change also fires
    ''' cmb_SelectedIndexChanged and so reruns ValidateData.
    ''' </summary>
    Private Sub DisplayDatabaseTemplates(curTemplate As String)
        cmbDB.Items.Clear()

        For Each dt As Reports.DatabaseTemplate In lstDatabaseTemplates
            Dim index As Integer = cmbDB.Items.Add(dt)
            If Not curTemplate = "" AndAlso dt.Key = curTemplate Then
                cmbDB.SelectedIndex = index
            End If
        Next

        'if nothing is selected, select the first one
        If cmbDB.SelectedItem Is Nothing AndAlso cmbDB.Items.Count > 0 Then
            cmbDB.SelectedIndex = 0
        End If

    End Sub

    ''' <summary>
    ''' Follows the same missing-file and wrong-type fallback to an empty list as the database
    ''' retrieval.
    ''' </summary>
    Private Function RetrieveAdminTemplates() As List(Of Reports.AdminTemplate)
        Dim lst As New List(Of Reports.AdminTemplate)
        REPORT_ADMINTEMPLATES.Refresh()
        If REPORT_ADMINTEMPLATES.Exists Then
            Dim oTemps As Object = LoadFromSerialization(REPORT_ADMINTEMPLATES.FullName, Nothing)
            If TypeOf oTemps Is List(Of Reports.AdminTemplate) Then
                lst = CType(oTemps, List(Of Reports.AdminTemplate))
            End If
        End If

        Return lst
    End Function

    ''' <summary>
    ''' When the saved key no longer exists, for example after the template was deleted in the
    ''' editor, the first admin template is selected instead.
    ''' </summary>
    Private Sub DisplayAdminTemplates(curTemplate As String)
        cmbAdmin.Items.Clear()

        For Each at As Reports.AdminTemplate In lstAdminTemplates
            Dim index As Integer = cmbAdmin.Items.Add(at)
            If Not curTemplate = "" AndAlso at.Key = curTemplate Then
                cmbAdmin.SelectedIndex = index
            End If
        Next

        'if nothing is selected, select the first one
        If cmbAdmin.SelectedItem Is Nothing AndAlso cmbAdmin.Items.Count > 0 Then
            cmbAdmin.SelectedIndex = 0
        End If

    End Sub

    ''' <summary>
    ''' Reads the frequency template file. A failed or mismatched load yields an empty list, never
    ''' Nothing.
    ''' </summary>
    Private Function RetrieveFrequencyTemplates() As List(Of Reports.FrequencyTemplate)
        Dim lst As New List(Of Reports.FrequencyTemplate)
        REPORT_FREQUENCYTEMPLATES.Refresh()
        If REPORT_FREQUENCYTEMPLATES.Exists Then
            Dim oTemps As Object = LoadFromSerialization(REPORT_FREQUENCYTEMPLATES.FullName, Nothing)
            If TypeOf oTemps Is List(Of Reports.FrequencyTemplate) Then
                lst = CType(oTemps, List(Of Reports.FrequencyTemplate))
            End If
        End If

        Return lst
    End Function

    ''' <summary>
    ''' Leaves the combo with no selection only when lstFrequencyTemplates is empty, and
    ''' ValidateData then flags it.
    ''' </summary>
    Private Sub DisplayFrequencyTemplates(curTemplate As String)
        cmbFreq.Items.Clear()

        For Each ft As Reports.FrequencyTemplate In lstFrequencyTemplates
            Dim index As Integer = cmbFreq.Items.Add(ft)
            If Not curTemplate = "" AndAlso ft.Key = curTemplate Then
                cmbFreq.SelectedIndex = index
            End If
        Next

        'if nothing is selected, select the first one
        If cmbFreq.SelectedItem Is Nothing AndAlso cmbFreq.Items.Count > 0 Then
            cmbFreq.SelectedIndex = 0
        End If

    End Sub
#End Region

#Region "Form Members"
    ''' <summary>
    ''' These hold the lists currently shown in the combos. The editor dialogs replace them
    ''' wholesale, and every close writes them back to their files.
    ''' </summary>
    Private lstDatabaseTemplates As New List(Of Reports.DatabaseTemplate)
    Private lstAdminTemplates As New List(Of Reports.AdminTemplate)
    Private lstFrequencyTemplates As New List(Of Reports.FrequencyTemplate)
#End Region

#Region "Form Event Handlers"
    Private Sub frm_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        ' Restores the saved form placement once the form is on screen.
        APP_SETTINGS.LoadFormSettings(Me, Me.Name, False)
    End Sub

    ''' <summary>
    ''' Selections are persisted only for an OK close, so cancelling keeps the previous choices.
    ''' Placement and template lists are saved on every close, so edits made in the template editors
    ''' survive a cancel.
    ''' </summary>
    Private Sub frm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'save the user's selections
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            'Database
            If cmbDB.SelectedItem IsNot Nothing AndAlso TypeOf cmbDB.SelectedItem Is Reports.DatabaseTemplate Then
                APP_SETTINGS.SaveSetting(Me.Name & ":DBTEMPLATE", DirectCast(cmbDB.SelectedItem, Reports.DatabaseTemplate).Key, False)
            Else
                APP_SETTINGS.SaveSetting(Me.Name & ":DBTEMPLATE", Nothing, False)
            End If

            'Admin
            If cmbAdmin.SelectedItem IsNot Nothing AndAlso TypeOf cmbAdmin.SelectedItem Is Reports.AdminTemplate Then
                APP_SETTINGS.SaveSetting(Me.Name & ":ADMINTEMPLATE", DirectCast(cmbAdmin.SelectedItem, Reports.AdminTemplate).Key, False)
            Else
                APP_SETTINGS.SaveSetting(Me.Name & ":ADMINTEMPLATE", Nothing, False)
            End If

            'Frequencies
            If cmbFreq.SelectedItem IsNot Nothing AndAlso TypeOf cmbFreq.SelectedItem Is Reports.FrequencyTemplate Then
                APP_SETTINGS.SaveSetting(Me.Name & ":FREQTEMPLATE", DirectCast(cmbFreq.SelectedItem, Reports.FrequencyTemplate).Key, False)
            Else
                APP_SETTINGS.SaveSetting(Me.Name & ":FREQTEMPLATE", Nothing, False)
            End If

            'priority
            APP_SETTINGS.SaveSetting(Me.Name & ":USEPRIORITY", chkPriority.Checked, False)
            APP_SETTINGS.SaveSetting(Me.Name & ":PRIORITYDATE", dtpPriority.Value, False)

            'orbital arc
            APP_SETTINGS.SaveSetting(Me.Name & ":USEARC", chkArc.Checked, False)
            ' The arc values are stored as typed. While the arc is unchecked they are not
            ' validated, so any text can be saved and later restored.
            APP_SETTINGS.SaveSetting(Me.Name & ":ARCSTART", txtOrbArcStart.Text, False)
            APP_SETTINGS.SaveSetting(Me.Name & ":ARCSTOP", txtOrbArcStop.Text, False)
        End If

        'save the form placement on every close
        APP_SETTINGS.SaveFormSettings(Me, Me.Name, False, False)
        'save the templates on every close
        SaveToSerialization(REPORT_DATABASETEMPLATES.FullName, lstDatabaseTemplates)
        SaveToSerialization(REPORT_ADMINTEMPLATES.FullName, lstAdminTemplates)
        SaveToSerialization(REPORT_FREQUENCYTEMPLATES.FullName, lstFrequencyTemplates)

    End Sub

    ''' <summary>
    ''' The form gets this event while a child control has focus only if KeyPreview is enabled.
    ''' </summary>
    Private Sub frmMain_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                OpenHelp(Me, "Priority Analysis")
        End Select
    End Sub


    ''' <summary>
    ''' Opens the editor on the current list with the selected key. On OK the list is replaced by
    ''' the editor's Data and the editor's chosen item is reselected. If the editor returns no
    ''' selection, the empty key makes the combo fall back to its first item. A cancelled editor
    ''' leaves the list and combo untouched, and the Using block disposes the editor either way.
    ''' </summary>
    Private Sub btnDB_Click(sender As Object, e As EventArgs) Handles btnDB.Click
        Using frmEdit As New frmDatabaseTemplates
            Dim strSelTemplate As String = ""
            If cmbDB.SelectedItem IsNot Nothing AndAlso TypeOf cmbDB.SelectedItem Is Reports.DatabaseTemplate Then
                strSelTemplate = DirectCast(cmbDB.SelectedItem, reports.DatabaseTemplate).Key
            End If

            frmEdit.Initialize(lstDatabaseTemplates, strSelTemplate)
            If frmEdit.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim [sel] As reports.DatabaseTemplate = frmEdit.SelectedItem
                Dim selKey As String = ""
                If [sel] IsNot Nothing Then
                    selKey = [sel].Key
                End If

                ' The new list must be in place before DisplayDatabaseTemplates, which reads the
                ' field rather than taking the list as a parameter.
                lstDatabaseTemplates = frmEdit.Data
                DisplayDatabaseTemplates(selKey)

                'errors
                btnOK.Enabled = ValidateData()

            End If
        End Using
    End Sub

    ''' <summary>
    ''' Works like the database editor, but on the admin template list and combo.
    ''' </summary>
    Private Sub btnAdmin_click(sender As Object, e As EventArgs) Handles btnAdmin.Click
        Using frmEdit As New frmAdminTemplates
            Dim strSelTemplate As String = ""
            If cmbAdmin.SelectedItem IsNot Nothing AndAlso TypeOf cmbAdmin.SelectedItem Is Reports.AdminTemplate Then
                strSelTemplate = DirectCast(cmbAdmin.SelectedItem, reports.AdminTemplate).Key
            End If

            frmEdit.Initialize(lstAdminTemplates, strSelTemplate)
            If frmEdit.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim [sel] As reports.AdminTemplate = frmEdit.SelectedItem
                Dim selKey As String = ""
                If [sel] IsNot Nothing Then
                    selKey = [sel].Key
                End If

                ' Revalidating afterwards matters because the reselected template may now be
                ' invalid, or the list may be empty.
                lstAdminTemplates = frmEdit.Data
                DisplayAdminTemplates(selKey)

                'errors
                btnOK.Enabled = ValidateData()

            End If
        End Using
    End Sub


    ''' <summary>
    ''' Works like the database editor, but on the frequency template list and combo.
    ''' </summary>
    Private Sub btnFreqEdit_Click(sender As Object, e As EventArgs) Handles btnFreqEdit.Click
        Using frmEdit As New frmFrequencyTemplates
            Dim strSelTemplate As String = ""
            If cmbFreq.SelectedItem IsNot Nothing AndAlso TypeOf cmbFreq.SelectedItem Is Reports.FrequencyTemplate Then
                strSelTemplate = DirectCast(cmbFreq.SelectedItem, reports.FrequencyTemplate).Key
            End If

            frmEdit.Initialize(lstFrequencyTemplates, strSelTemplate)
            If frmEdit.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim [sel] As reports.FrequencyTemplate = frmEdit.SelectedItem
                Dim selKey As String = ""
                If [sel] IsNot Nothing Then
                    selKey = [sel].Key
                End If

                lstFrequencyTemplates = frmEdit.Data
                DisplayFrequencyTemplates(selKey)

                'errors
                btnOK.Enabled = ValidateData()

            End If
        End Using
    End Sub

    ''' <summary>
    ''' Both boxes share this handler because the start-before-stop check depends on both, so typing
    ''' in either one updates the stop box's error.
    ''' </summary>
    Private Sub txtOrbArc_TextChanged(sender As Object, e As EventArgs) Handles txtOrbArcStop.TextChanged, txtOrbArcStart.TextChanged
        btnOK.Enabled = ValidateData()
    End Sub

    Private Sub chkPriority_CheckedChanged(sender As Object, e As EventArgs) Handles chkPriority.CheckedChanged
        ' The priority date has no validation, so this toggle only enables or disables the picker
        ' and leaves the OK state alone.
        dtpPriority.Enabled = chkPriority.Checked
    End Sub

    ''' <summary>
    ''' Revalidating here clears or raises the arc errors to match the new checkbox state.
    ''' </summary>
    Private Sub chkArc_CheckedChanged(sender As Object, e As EventArgs) Handles chkArc.CheckedChanged
        txtOrbArcStart.Enabled = chkArc.Checked
        txtOrbArcStop.Enabled = chkArc.Checked
        btnOK.Enabled = ValidateData()
    End Sub

    ''' <summary>
    ''' One handler serves all three combos, including the selection changes made by the Display
    ''' methods.
    ''' </summary>
    Private Sub cmb_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbDB.SelectedIndexChanged, _
                                                                                        cmbAdmin.SelectedIndexChanged, _
                                                                                        cmbFreq.SelectedIndexChanged

        btnOK.Enabled = ValidateData()
    End Sub
#End Region

End Class
