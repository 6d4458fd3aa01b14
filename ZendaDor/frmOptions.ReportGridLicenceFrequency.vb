' Binds several option pages to the shared Options.Options store: the Initialize_ routines load
' saved values into the controls, and each control handler writes its value straight back. Report
' values and frequency bands are edited in list views, and after each edit the whole list is read
' back to replace the stored collection, so the list view acts as the working copy. The grid page
' draws a preview of an example service area and its grid at the chosen resolution. The flag
' blnGridInitializing stops control events raised during setup from redrawing early. The licence
' page arranges its action buttons by registration state and shows a status icon and expiry dates
' for each module; the other licence buttons open help topics.
Partial Public Class frmOptions
    Inherits frmDock
    Implements frmDockInterface

#Region "CI"
    Private Sub chkAnalysisCIConformityRR_CheckedChanged(sender As Object, e As EventArgs) Handles chkAnalysisCIConformityRR.CheckedChanged
        ' The CI handlers write each change into the options at once, so there is no separate
        ' apply step for these settings.
        Options.Options.AnalysisCICheckConformityRR = chkAnalysisCIConformityRR.Checked
    End Sub

    Private Sub chkAnalysisCIAssMaxBWOnly_CheckedChanged(sender As Object, e As EventArgs) Handles chkAnalysisCIAssMaxBWOnly.CheckedChanged
        Options.Options.AnalysisCIUseAssMaxBWOnly = chkAnalysisCIAssMaxBWOnly.Checked
    End Sub

    Private Sub cmbAnalysisCIResult_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbAnalysisCIResult.SelectedIndexChanged
        ' The selected index is cast directly to the enum, so the combo's item order must match
        ' the enum's numeric values: index 0 becomes the member with value 0, and so on. With no
        ' selection the index is -1.
        Options.Options.AnalysisCIResultType = CType(cmbAnalysisCIResult.SelectedIndex, Coordination.CI.enumResultType)
    End Sub
#End Region

#Region "Report"
    ''' <summary>
    ''' Rebuilds the report list from the stored user variables and enables the group only when at
    ''' least one of the five analysis modules is available.
    ''' </summary>
    Private Sub Initialize_Report()
        lvReport.Items.Clear()
        ' Items are collected first and added in one AddRange call rather than one at a time.
        Dim lst As New List(Of ListViewItem)
        For Each var In Options.Options.UserVariables
            ' Column 0 holds the variable name and column 1 its value; UpdateReportData and the
            ' edit handler read these columns by the same indexes.
            lst.Add(CreateReportListViewItem(var.Key, var.Value))
        Next
        lvReport.Items.AddRange(lst.ToArray)

        groupReport.Enabled = (MODULE_PFD.Available OrElse MODULE_AP8.Available OrElse MODULE_AP30B_A4.Available OrElse MODULE_CI.Available OrElse MODULE_IFIC.Available)

        ' Button states are reset because clearing the list also clears any selection.
        UpdateReportButtons()
    End Sub

    Private Function CreateReportListViewItem(name As String, value As String) As ListViewItem
        Dim lst As New List(Of ctrlListViewExtended.SubItem)
        lst.Add(New ctrlListViewExtended.SubItem(name, name))
        lst.Add(New ctrlListViewExtended.SubItem(value, value))

        ' No tag object is passed, so report rows carry only their text and are read back by text,
        ' unlike frequency rows.
        Return New ctrlListViewExtended.Item(Nothing, lst).ToItem(lvReport.Font)
    End Function

    Private Sub UpdateReportButtons()
        toolReportAdd.Enabled = True
        ' Edit and Remove both act on SelectedItems(0), so they are enabled only when exactly one
        ' row is selected.
        toolReportEdit.Enabled = (lvReport.SelectedItems.Count = 1)
        toolReportRemove.Enabled = (lvReport.SelectedItems.Count = 1)
    End Sub

    ''' <summary>
    ''' Replaces the stored user variables with a new dictionary built from the visible rows. If two
    ''' rows share a name, the first row wins and later ones are dropped.
    ''' </summary>
    Private Sub UpdateReportData()
        Dim dict As New Dictionary(Of String, String)
        For Each item As ListViewItem In lvReport.Items
            Dim key As String = item.SubItems(0).Text
            Dim val As String = item.SubItems(1).Text

            If dict.ContainsKey(key) = False Then
                dict.Add(key, val)
            End If
        Next

        Options.Options.UserVariables = dict
    End Sub

    Private Sub lvReport_ItemSelectionChanged(sender As Object, e As ListViewItemSelectionChangedEventArgs) Handles lvReport.ItemSelectionChanged
        UpdateReportButtons()
    End Sub

    ''' <summary>
    ''' One handler serves all three toolbar buttons and tells them apart by control name. Every
    ''' path ends in UpdateReportData, including a cancelled dialog, so the options always mirror
    ''' the list view afterwards.
    ''' </summary>
    Private Sub toolReport_Click(sender As Object, e As EventArgs) Handles toolReportAdd.Click, toolReportEdit.Click, toolReportRemove.Click
        Dim toolItem As System.Windows.Forms.ToolStripButton = CType(sender, System.Windows.Forms.ToolStripButton)
        Select Case toolItem.Name
            Case toolReportAdd.Name
                Using ipt As New frmInputUserVariable
                    ' The add dialog receives the current variables as they are stored.
                    ipt.Initialize("Add User Defined Report Value", Options.Options.UserVariables)
                    If ipt.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                        lvReport.Items.Add(CreateReportListViewItem(ipt.VarName, ipt.Value))
                    End If
                End Using
            Case toolReportRemove.Name
                ' Safe to index 0 only because UpdateReportButtons enables Remove just for a
                ' single selection.
                lvReport.SelectedItems(0).Remove()
            Case toolReportEdit.Name
                Using ipt As New frmInputUserVariable
                    Dim orgName As String = lvReport.SelectedItems(0).SubItems(0).Text
                    Dim orgValue As String = lvReport.SelectedItems(0).SubItems(1).Text
                    Dim comp As New Dictionary(Of String, String)
                    ' The variables are copied into a new dictionary, which then loses the edited
                    ' row's own name, so the dialog gets every other existing name but not the one
                    ' being edited. When no variables are stored, an empty dictionary is used.
                    If Options.Options.UserVariables IsNot Nothing Then comp = New Dictionary(Of String, String)(Options.Options.UserVariables)

                    comp.Remove(orgName)
                    ipt.Initialize("Edit User Defined Report Value", comp)
                    ipt.VarName = orgName
                    ipt.Value = orgValue
                    If ipt.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                        With lvReport.SelectedItems(0).SubItems(0)
                            .Text = ipt.VarName
                            ' The Tag is replaced with a fresh SubItem that matches the new text,
                            ' keeping tag and text in step as CreateReportListViewItem built them.
                            .Tag = New ctrlListViewExtended.SubItem(ipt.VarName, ipt.VarName)
                        End With
                        With lvReport.SelectedItems(0).SubItems(1)
                            .Text = ipt.Value
                            .Tag = New ctrlListViewExtended.SubItem(ipt.Value, ipt.Value)
                        End With
                    End If
                End Using
        End Select
        UpdateReportData()
    End Sub
    ''' <summary>
    ''' One handler serves both import menu items, selected by item name.
    ''' </summary>
    Private Sub mnuReportImport_Click(sender As Object, e As EventArgs) Handles mnuReportImportDefault.Click, mnuReportImportText.Click
        Dim menuItem As ToolStripMenuItem = CType(sender, ToolStripMenuItem)

        Select Case menuItem.Name
            Case mnuReportImportDefault.Name
                ' The default set is assigned and the list is rebuilt from it, discarding any
                ' values entered before.
                Options.Options.UserVariables = Options.Options.DefaultUserVariables
                Me.Initialize_Report()
            Case mnuReportImportText.Name
                Dim strReportVariablesPath As String = ""
                ' The chosen path comes back through strReportVariablesPath, which is opened only
                ' when the call returns True.
                If Main.OpenFileDialog(strReportVariablesPath, Nothing, "Report Value Data", "Report Value Data (*.txt)|*.txt") Then
                    Dim dict As New Dictionary(Of String, String)
                    Try
                        Using objStreamReader As New System.IO.StreamReader(strReportVariablesPath)
                            ' Lines are split only on the carriage-return and line-feed pair given
                            ' by vbNewLine.
                            Dim strLines As String() = Split(objStreamReader.ReadToEnd(), vbNewLine)
                            For Each s As String In strLines
                                If s.Length > 0 Then
                                    ' Empty lines and lines starting with an apostrophe are
                                    ' skipped as comments.
                                    If s.Substring(0, 1) <> "'" Then
                                        ' Fields are separated by the current culture's list
                                        ' separator. With "," as separator, the line "Gain,42,x"
                                        ' gives key "Gain" and value "42", and the third field is
                                        ' ignored.
                                        Dim data As String() = Split(s, System.Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator)
                                        ' A line with no separator yields one field and is
                                        ' skipped.
                                        If data.Length > 1 Then
                                            Dim key As String = data(0)
                                            Dim val As String = data(1)

                                            ' If a key repeats, the first value read is kept.
                                            If dict.ContainsKey(key) = False Then
                                                dict.Add(key, val)
                                            End If
                                        End If
                                    End If
                                End If
                            Next
                        End Using
                    Catch ex As Exception
                        Main.MessageBox(Me, "mnuReportImport_Click.mnuReportImportText.Error", "Error Importing Report Values",
                                        frmMessage.enumMessage.typError,
                                        "The following error occurred attempting to import the report values: '" & ex.Message & "'",
                                        frmMessage.enumButton.Button1,
                                        "OK", "", "", "", False)
                    End Try
                    ' A failed read leaves the dictionary empty, so this no-data message also
                    ' appears after the error message. The stored variables are replaced only when
                    ' at least one pair was read.
                    If dict Is Nothing OrElse dict.Count = 0 Then
                        Main.MessageBox(Me, "mnuReportImport_Click.mnuReportImportText.NoData", "Error Importing Report Values",
                                        frmMessage.enumMessage.typError,
                                        "No report values were found in the file specified.",
                                        frmMessage.enumButton.Button1,
                                        "OK", "", "", "", False)
                    Else
                        Options.Options.UserVariables = dict
                        Me.Initialize_Report()
                    End If
                End If
        End Select
    End Sub
#End Region

#Region "Grid"
    ''' <summary>
    ''' Prepares the grid preview page. The resolution list is filled only on the first call, since
    ''' Items.Count is zero only then, so repeated initialization does not add duplicate entries.
    ''' </summary>
    Private Sub Initialize_Grid()
        If cmbGridResolution.Items.Count = 0 Then
            For Each GridRes As ServiceArea_SpaceStation.GridResolution In [Enum].GetValues(GetType(ServiceArea_SpaceStation.GridResolution))
                cmbGridResolution.Items.Add(GridRes)
            Next
            ' Selecting the stored resolution raises cmbGridResolution_SelectedIndexChanged, and
            ' setting the radio button below raises radioGrid_CheckedChanged. While
            ' blnGridInitializing is set, the UpdateGrid calls they cause return at once.
            cmbGridResolution.SelectedItem = Options.Options.GridResolution
        End If

        radioGridGlobal.Checked = True

        ' The small and XR2 previews need a country outline from ITU_IDWM, so they are offered
        ' only when Main.ITU_IDWM exists.
        radioGridSmall.Enabled = (Not Main.ITU_IDWM Is Nothing)
        radioGridXR2.Enabled = (Not Main.ITU_IDWM Is Nothing)

        ctrlGridBeam.Initialize(Nothing)

        ' Clearing the flag before the explicit UpdateGrid call means the preview is drawn once,
        ' after all controls are set.
        blnGridInitializing = False

        UpdateGrid()

        Dim blnEnabled As Boolean = (MODULE_PFD.Available OrElse MODULE_AP8.Available OrElse MODULE_AP30B_A4.Available OrElse MODULE_CI.Available OrElse MODULE_IFIC.Available)

        groupGrid.Enabled = blnEnabled
        ctrlGridBeam.Enabled = blnEnabled
    End Sub

    ''' <summary>
    ''' Redraws the preview from scratch. It clears the plot, resets the view to the origin, builds
    ''' an example service area from the checked radio button, and builds a grid over that area at
    ''' the stored resolution.
    ''' </summary>
    Private Sub UpdateGrid()
        If blnGridInitializing = True Then Exit Sub

        Me.Cursor = Cursors.WaitCursor

        ctrlGridBeam.Data.Clear()
        ctrlGridBeam.MasterViewPosition = New PointF(0, 0)

        Dim bSA As New BeamDataObjects.bServiceAreaData
        bSA.DiagramName = "Example Service Area"
        bSA.blnCustomEditable = False

        ' The global option uses a Simple service area, and the other two use a Custom area built
        ' from a country window for code "G" or "XR2".
        If radioGridGlobal.Checked = True Then
            bSA.type = BeamDataObjects.bServiceAreaData.typSA.Simple
            bSA.dSimple = New ServiceArea_SpaceStation.Simple
        ElseIf radioGridSmall.Checked = True Then
            bSA.type = BeamDataObjects.bServiceAreaData.typSA.Custom
            bSA.dCustom = New ServiceArea_SpaceStation.Custom(ConstructServiceAreaData("G"))
        ElseIf radioGridXR2.Checked = True Then
            bSA.type = BeamDataObjects.bServiceAreaData.typSA.Custom
            bSA.dCustom = New ServiceArea_SpaceStation.Custom(ConstructServiceAreaData("XR2"))
        End If

        ' The grid is built from the service area object just made, so it always matches the shape
        ' shown in the same preview.
        Dim bGrid As New BeamDataObjects.bGridData(bSA, Options.Options.GridResolution, Nothing)
        bGrid.DiagramName = "Example Grid"
        bGrid.blnEditable = False

        ' The service area diagram is added before the grid diagram.
        ctrlGridBeam.Data.Add(bSA.ToBeamDiagram(Nothing, Nothing))
        ctrlGridBeam.Data.Add(bGrid.ToBeamDiagram(Nothing, Nothing))

        ctrlGridBeam.RefreshPlot(False)

        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Builds service area data with one region named "IDWM:" plus the code, using the points of
    ''' that country window converted from radians to degrees.
    ''' </summary>
    Private Function ConstructServiceAreaData(strCode As String) As ITUAPI.GIMS.ServiceArea_Data
        Try
            ' The lock is released in the Finally block, so ITU_IDWM is unlocked even when
            ' retrieving the window throws.
            ITU_IDWM.Lock()

            Dim region As New ITUAPI.GIMS.Elements.ServiceArea_Region
            region.Name = "IDWM:" & strCode
            region.pos = BeamDataObjects.GlobalRoutines.PointsRadToDeg(ITU_IDWM.RetrieveCountryWindow(strCode).ToArray).ToArray

            Dim sa_data As New ITUAPI.GIMS.ServiceArea_Data
            sa_data.AddRegion(region)

            Return sa_data
        Finally
            ITU_IDWM.UnLock()
        End Try
    End Function
    Private Sub cmbGridResolution_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbGridResolution.SelectedIndexChanged
        ' The type test skips the case where nothing is selected, because SelectedItem is then
        ' Nothing.
        If TypeOf cmbGridResolution.SelectedItem Is ServiceArea_SpaceStation.GridResolution Then
            Options.Options.GridResolution = CType(cmbGridResolution.SelectedItem, ServiceArea_SpaceStation.GridResolution)
            UpdateGrid()
        End If
    End Sub
    Private Sub radioGrid_CheckedChanged(sender As Object, e As EventArgs) Handles radioGridGlobal.CheckedChanged, radioGridSmall.CheckedChanged, radioGridXR2.CheckedChanged
        ' Switching options raises CheckedChanged on both the old and the new button; only the
        ' newly checked one redraws, giving one redraw per switch.
        If CType(sender, RadioButton).Checked = True Then UpdateGrid()
    End Sub
#End Region

#Region "IFIC"
    Private Sub Initialize_IFIC()
        chkIFICProcAutoStart.Checked = Options.Options.IFICProcessingAutoStart
        ' The IFIC options control is filled from the stored default options. Its changes come
        ' back through cIFICOptions_DataChanged, which copies the control's Data into the options.
        cIFICOptions.Initialize(Options.Options.IFICProcessingDefaultOptions)
    End Sub
    Private Sub cIFICOptions_DataChanged(sender As ctrlIFICProcessingOptions)
        Options.Options.IFICProcessingDefaultOptions = cIFICOptions.Data
    End Sub

    Private Sub chkIFICProcAutoStart_CheckedChanged(sender As Object, e As EventArgs) Handles chkIFICProcAutoStart.CheckedChanged
        Options.Options.IFICProcessingAutoStart = chkIFICProcAutoStart.Checked
    End Sub
#End Region

#Region "Licence"
    ''' <summary>
    ''' Lays out the licence action buttons from the left at x = 12, 178, 344 and 510 (166 pixels
    ''' apart) on y = 20, then refreshes the status row of each module.
    ''' </summary>
    Private Sub Initialize_Licence()
        btnLicenceDetails.Location = New Point(12, 20)

        ' If either the username or the email is empty, only Details and Quotation are shown.
        ' Online registration shows Details, Update and Quotation, and any other method adds
        ' Request before Update.
        If Options.Options.LicenceUsername = "" OrElse Options.Options.LicenceEmail = "" Then
            btnLicenceDetails.Text = "Add Licence Details"
            btnLicenceQuotation.Location = New Point(178, 20)
            btnLicenceQuotation.Visible = True
            btnLicenceUpdate.Visible = False
            btnLicenceRequest.Visible = False
        Else
            btnLicenceDetails.Text = "Edit Licence Details"
            If Options.Options.LicenceMethod = Options.GlobalRoutines.enumLicenceMethod.Online Then
                btnLicenceRequest.Visible = False
                btnLicenceUpdate.Location = New Point(178, 20)
                btnLicenceUpdate.Visible = True
                btnLicenceQuotation.Location = New Point(344, 20)
                btnLicenceQuotation.Visible = True
            Else
                btnLicenceRequest.Location = New Point(178, 20)
                btnLicenceRequest.Visible = True
                btnLicenceUpdate.Location = New Point(344, 20)
                btnLicenceUpdate.Visible = True
                btnLicenceQuotation.Location = New Point(510, 20)
                btnLicenceQuotation.Visible = True
            End If
        End If

        UpdateLicenceText(MODULE_SNS, picLicenceSNS, lblLicenceSNS, lblLicenceSNSExpiryHeader, lblLicenceSNSExpiry, lblLicenceSNSFullExpiryHeader, lblLicenceSNSFullExpiry)
        UpdateLicenceText(MODULE_SNL, picLicenceSNL, lblLicenceSNL, lblLicenceSNLExpiryHeader, lblLicenceSNLExpiry, lblLicenceSNLFullExpiryHeader, lblLicenceSNLFullExpiry)
        UpdateLicenceText(MODULE_SATELLITE, picLicenceUCS, lblLicenceUCS, lblLicenceUCSExpiryHeader, lblLicenceUCSExpiry, lblLicenceUCSFullExpiryHeader, lblLicenceUCSFullExpiry)
        UpdateLicenceText(MODULE_BEAMV, picLicenceBeamV, lblLicenceBeamV, lblLicenceBEAMVExpiryHeader, lblLicenceBEAMVExpiry, lblLicenceBEAMVFullExpiryHeader, lblLicenceBEAMVFullExpiry)
        UpdateLicenceText(MODULE_BEAME, picLicenceBeamE, lblLicenceBeamE, lblLicenceBEAMEExpiryHeader, lblLicenceBEAMEExpiry, lblLicenceBEAMEFullExpiryHeader, lblLicenceBEAMEFullExpiry)
        UpdateLicenceText(MODULE_FREQ, picLicenceFreq, lblLicenceFreq, lblLicenceFREQExpiryHeader, lblLicenceFREQExpiry, lblLicenceFREQFullExpiryHeader, lblLicenceFREQFullExpiry)
        UpdateLicenceText(MODULE_ANTENNA, picLicenceAntenna, lblLicenceAntenna, lblLicenceANTENNAExpiryHeader, lblLicenceANTENNAExpiry, lblLicenceANTENNAFullExpiryHeader, lblLicenceANTENNAFullExpiry)
        UpdateLicenceText(MODULE_PFD, picLicencePFD, lblLicencePFD, lblLicencePFDExpiryHeader, lblLicencePFDExpiry, lblLicencePFDFullExpiryHeader, lblLicencePFDFullExpiry)
        UpdateLicenceText(MODULE_AP8, picLicenceAP8, lblLicenceAP8, lblLicenceAP8ExpiryHeader, lblLicenceAP8Expiry, lblLicenceAP8FullExpiryHeader, lblLicenceAP8FullExpiry)
        UpdateLicenceText(MODULE_AP30B_A4, picLicenceAP30B_A4, lblLicenceAP30B_A4, lblLicenceAP30B_A4ExpiryHeader, lblLicenceAP30B_A4Expiry, lblLicenceAP30B_A4FullExpiryHeader, lblLicenceAP30B_A4FullExpiry)
        UpdateLicenceText(MODULE_CI, picLicenceCI, lblLicenceCI, lblLicenceCIExpiryHeader, lblLicenceCIExpiry, lblLicenceCIFullExpiryHeader, lblLicenceCIFullExpiry)
        UpdateLicenceText(MODULE_IFIC, picLicenceIFIC, lblLicenceIFIC, lblLicenceIFICExpiryHeader, lblLicenceIFICExpiry, lblLicenceIFICFullExpiryHeader, lblLicenceIFICFullExpiry)
    End Sub

    ''' <summary>
    ''' Returns Locking.ModuleAvailable unchanged.
    ''' </summary>
    Private Function Validated_Licence() As Boolean
        Return Locking.ModuleAvailable
    End Function
    ''' <summary>
    ''' Fills one module's status row. The icon follows the module status when it is available and
    ''' is the lock image otherwise; the labels are enabled only when the module is available.
    ''' </summary>
    Private Sub UpdateLicenceText(l As Main.ModuleStatus, pic As PictureBox, lblHeader As Label, lblExpiryHeader As Label, lblExpiry As Label, lblFullExpiryHeader As Label, lblFullExpiry As Label)
        Dim blnEnabled As Boolean = l.Available

        With pic
            If blnEnabled Then
                Select Case l.Status
                    Case Main.ModuleStatus.enumStatus.Demo
                        .Image = My.Resources.Resources.tick_blue
                    Case Main.ModuleStatus.enumStatus.Locked
                        .Image = My.Resources.Resources.lock
                    Case Main.ModuleStatus.enumStatus.Purchased
                        .Image = My.Resources.Resources.validate
                End Select
            Else
                .Image = My.Resources.Resources.lock
            End If
        End With

        With lblExpiry
            If l.Expiry.HasValue Then
                ' The remaining time is the expiry's ticks minus the current UTC ticks.
                Dim expiry As New TimeSpan(l.Expiry.Value.Ticks - DateTime.UtcNow.Ticks)

                ' Red marks an expiry from zero to ten days ahead. An expiry 5 days away gives
                ' TotalDays about 5 and turns red, while one 3 days past gives -3 and stays black,
                ' as does anything beyond ten days.
                If expiry.TotalDays < 0 Then
                    .ForeColor = System.Drawing.Color.Black
                ElseIf expiry.TotalDays <= 10 Then
                    .ForeColor = System.Drawing.Color.Red
                Else
                    .ForeColor = System.Drawing.Color.Black
                End If

                ' The date is formatted as day, full month name and year, using the current
                ' culture's month names.
                .Text = l.Expiry.Value.ToString("dd MMMM yyyy")
            Else
                .Text = "-"
            End If
        End With

        ' The full-expiry row is shown only when both dates exist and the full expiry falls after
        ' the normal expiry; otherwise it is hidden.
        If l.Expiry.HasValue AndAlso l.FullExpiry.HasValue AndAlso l.FullExpiry.Value > l.Expiry.Value Then
            With lblFullExpiry
                If l.FullExpiry.HasValue Then
                    Dim expiry As New TimeSpan(l.FullExpiry.Value.Ticks - DateTime.UtcNow.Ticks)

                    If expiry.TotalDays < 0 Then
                        .ForeColor = System.Drawing.Color.Black
                    ElseIf expiry.TotalDays <= 10 Then
                        .ForeColor = System.Drawing.Color.Red
                    Else
                        .ForeColor = System.Drawing.Color.Black
                    End If

                    .Text = l.FullExpiry.Value.ToString("dd MMMM yyyy")
                Else
                    .Text = "-"
                End If
            End With

            lblFullExpiryHeader.Visible = True
            lblFullExpiry.Visible = True
        Else
            lblFullExpiryHeader.Visible = False
            lblFullExpiry.Visible = False
        End If

        lblHeader.Enabled = blnEnabled
        lblExpiryHeader.Enabled = blnEnabled
        lblExpiry.Enabled = blnEnabled
        lblFullExpiry.Enabled = blnEnabled
        lblFullExpiryHeader.Enabled = blnEnabled
    End Sub
    ''' <summary>
    ''' One handler serves every licence button and chooses its action by button name. The
    ''' per-module buttons only open the matching help topic.
    ''' </summary>
    Private Sub btnLicence_Click(sender As Object, e As EventArgs) Handles btnLicenceCI.Click, btnLicenceAP30B_A4.Click, btnLicencePFD.Click, btnLicenceIFIC.Click, btnLicenceUpdate.Click, btnLicenceDetails.Click, btnLicenceRequest.Click, btnLicenceQuotation.Click, btnLicenceSNS.Click, btnLicenceSNL.Click, btnLicenceUCS.Click, btnLicenceBeamV.Click, btnLicenceBeamE.Click, btnLicenceFreq.Click, btnLicenceAntenna.Click, btnLicenceAP8.Click
        Dim btnItem As Button = CType(sender, Button)
        Select Case btnItem.Name
            Case btnLicenceDetails.Name
                Using frm As New frmLicenceDetails
                    If frm.ShowDialog() = DialogResult.OK Then
                        ' After details are confirmed, online registration runs at once and then
                        ' redraws this page, the icons and, when the host is frmMain, its buttons.
                        ' Other methods only redraw this page.
                        If Options.Options.LicenceMethod = Options.GlobalRoutines.enumLicenceMethod.Online Then
                            Locking.PerformRegistrationOnline(Me)
                            Me.Initialize_Licence()
                            Me.UpdateIcons(Nothing)
                            If TypeOf Me.ParentForm Is frmMain Then
                                CType(Me.ParentForm, frmMain).RefreshButtons()
                            End If
                        Else
                            Me.Initialize_Licence()
                        End If
                    End If
                End Using

            Case btnLicenceRequest.Name
                Locking.PerformRegistrationEmail(Me)
            Case btnLicenceUpdate.Name
                ' Update registers online when the method is online; otherwise it opens the
                ' register-code dialog and redraws the page only when that dialog returns OK.
                If Options.Options.LicenceMethod = Options.GlobalRoutines.enumLicenceMethod.Online Then
                    Locking.PerformRegistrationOnline(Me)
                    Me.Initialize_Licence()
                    Me.UpdateIcons(Nothing)
                    If TypeOf Me.ParentForm Is frmMain Then
                        CType(Me.ParentForm, frmMain).RefreshButtons()
                    End If
                Else
                    Using frm As New frmRegisterCode
                        If frm.ShowDialog = DialogResult.OK Then
                            Me.Initialize_Licence()
                        End If
                    End Using
                End If
            Case btnLicenceQuotation.Name
                Locking.RequestQuote()
            Case btnLicenceSNS.Name
                Main.OpenHelp(Me, "SNSDatabaseBrowsing")
            Case btnLicenceSNL.Name
                Main.OpenHelp(Me, "SNLDatabaseBrowsing")
            Case btnLicenceUCS.Name
                Main.OpenHelp(Me, "UCSDatabaseBrowsing")
            Case btnLicenceBeamV.Name
                Main.OpenHelp(Me, "BeamViewer")
            Case btnLicenceBeamE.Name
                Main.OpenHelp(Me, "BeamEditor")
            Case btnLicenceFreq.Name
                Main.OpenHelp(Me, "FrequencyPlotter")
            Case btnLicenceAntenna.Name
                Main.OpenHelp(Me, "ESAntennaPlotter")
            Case btnLicencePFD.Name
                Main.OpenHelp(Me, "PFDDownlinkAnalysis")
            Case btnLicenceAP8.Name
                Main.OpenHelp(Me, "AP8Analysis")
            Case btnLicenceAP30B_A4.Name
                Main.OpenHelp(Me, "AP30BA4Analysis")
            Case btnLicenceCI.Name
                Main.OpenHelp(Me, "CIAnalysis")
            Case btnLicenceIFIC.Name
                Main.OpenHelp(Me, "IFICProcessing")
        End Select
    End Sub
#End Region

#Region "Frequency"
    Private Sub Initialize_Frequency()
        ' The stored gap is shown divided by 1,000,000 and rounded by CLng. Setting Value raises
        ' numFreqMerged_ValueChanged when it changes, which stores the shown whole number times
        ' 1,000,000; for example, 2,500,000 shows as 2 (banker's rounding) and is written back as
        ' 2,000,000.
        numFreqMerged.Value = CLng(Options.Options.FreqIgnoreGap / 1000000)
        DisplayFreqBandData()
    End Sub

    ''' <summary>
    ''' Rebuilds the band list and the plot from the stored bands, then resets the buttons because
    ''' the selection was cleared.
    ''' </summary>
    Private Sub DisplayFreqBandData()
        lvFreq.Items.Clear()
        Dim lst As New List(Of ListViewItem)
        For Each band In Options.Options.FreqBands.Bands
            lst.Add(CreateFreqListViewItem(band))
        Next
        lvFreq.Items.AddRange(lst.ToArray)

        UpdateFreqPlot()
        UpdateFreqButtons()
    End Sub

    Private Function CreateFreqListViewItem(obj As FrequencyBands.Band) As ListViewItem
        Dim lst As New List(Of ctrlListViewExtended.SubItem)
        lst.Add(New ctrlListViewExtended.SubItem(obj.Name, obj.Name))
        ' Start and stop are shown divided by 1,000,000 and rounded to two decimals, so
        ' 1,234,567,890 is displayed as 1234.57.
        lst.Add(New ctrlListViewExtended.SubItem(Math.Round(obj.startFreq / 1000000, 2).ToString, Math.Round(obj.startFreq / 1000000, 2).ToString))
        lst.Add(New ctrlListViewExtended.SubItem(Math.Round(obj.stopFreq / 1000000, 2).ToString, Math.Round(obj.stopFreq / 1000000, 2).ToString))

        Dim item As ListViewItem = New ctrlListViewExtended.Item(Nothing, lst).ToItem(lvFreq.Font)
        ' The Band object itself is kept in Tag, so UpdateFreqData rebuilds the bands from the
        ' tags, not from the rounded text.
        item.Tag = obj
        Return item
    End Function

    ''' <summary>
    ''' Draws every stored band as a named transponder in a single untitled diagram. The direction
    ''' is fixed to Uplink and hidden, since the plot needs one but it means nothing for a band.
    ''' </summary>
    Private Sub UpdateFreqPlot()
        freqPlot.plot.Title = "Frequency Bands"

        freqPlot.Data.Clear()
        Dim lstT As New List(Of ctrlFreqPlot.Transponder)
        For Each band In Options.Options.FreqBands.Bands
            Dim objTrans As New ctrlFreqPlot.Transponder(band.Name, band.ToFrequency, ITUAPI.GIMS.Direction.Uplink)
            objTrans.blnShowName = True
            objTrans.blnShowDirection = False
            lstT.Add(objTrans)
        Next
        Dim objDiag As New ctrlFreqPlot.Diagram("Frequency Bands", lstT)
        objDiag.blnShowTitle = False
        freqPlot.Data.Add(objDiag)
        ' The view is reset so that the new set of bands fits the plot.
        freqPlot.ResetView()
    End Sub

    Private Sub UpdateFreqButtons()
        toolFreqAdd.Enabled = True
        ' Edit and Remove need exactly one selected band.
        toolFreqEdit.Enabled = (lvFreq.SelectedItems.Count = 1)
        toolFreqRemove.Enabled = (lvFreq.SelectedItems.Count = 1)
    End Sub

    ''' <summary>
    ''' Replaces the stored bands with a new FrequencyBands built from the rows' tags in list order.
    ''' Rows whose Tag is not a Band are skipped.
    ''' </summary>
    Private Sub UpdateFreqData()
        Dim lst As New List(Of FrequencyBands.Band)
        For Each lvItem As ListViewItem In lvFreq.Items
            If TypeOf lvItem.Tag Is FrequencyBands.Band Then
                lst.Add(CType(lvItem.Tag, FrequencyBands.Band))
            End If
        Next
        Options.Options.FreqBands = New FrequencyBands(lst)
    End Sub

    Private Sub lvFreq_ItemSelectionChanged(sender As Object, e As ListViewItemSelectionChangedEventArgs) Handles lvFreq.ItemSelectionChanged
        UpdateFreqButtons()
    End Sub

    Private Sub numFreqMerged_ValueChanged(sender As Object, e As EventArgs) Handles numFreqMerged.ValueChanged
        ' The whole-number value shown in the control is multiplied back by 1,000,000 to give the
        ' stored gap, matching the division in Initialize_Frequency.
        Options.Options.FreqIgnoreGap = CLng(numFreqMerged.Value * 1000000)
    End Sub

#End Region

End Class
