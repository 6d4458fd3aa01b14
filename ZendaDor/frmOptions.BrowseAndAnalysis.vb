' Runs the General, Browse and Analysis pages of the options form. Browse buttons and
' double-clicked text boxes open folder or file dialogs, and each chosen path is written straight
' into Options.Options and copied back into its text box. Initialize_Browse and
' Initialize_Analysis load stored option values into the controls and enable each group box only
' when its module reports Available. After a path change or a successful import, Validation_Browse
' redraws the error provider marks, while Validated_Browse runs the same checks to give a single
' pass or fail answer. The progress handlers update one bar and label per database until that
' database's cancellation source is signalled.
Imports System.IO

Partial Public Class frmOptions
    Inherits frmDock
    Implements frmDockInterface

#Region "Initialisation - General"

    ''' <summary>
    ''' One handler serves all four General-page pickers: each button and its text box's
    ''' double-click come here, and the sender's Name picks the branch. The match is by name, so
    ''' every wired control needs a distinct Name.
    ''' </summary>
    Private Sub btnBrowseGeneral_Click(sender As Object, e As EventArgs) Handles btnGeneralUserPath.Click, txtGeneralUserPath.DoubleClick, btnGeneralOutputPath.Click, txtGeneralOutputPath.DoubleClick, btnGeneralHelpBrowse.Click, txtGeneralHelpDir.DoubleClick, btnGeneralITUGIMSDB.Click, txtGeneralITUGIMSDB.DoubleClick
        ' DirectCast throws InvalidCastException if the sender is not a Control. Every wired
        ' sender is a button or text box.
        Dim strName As String = DirectCast(sender, Control).Name

        If strName = btnGeneralUserPath.Name OrElse strName = txtGeneralUserPath.Name Then
            Dim strFolder As String = ""

            ' BrowseFolderDialog fills strFolder by reference and returns True only when a folder
            ' is chosen. A cancelled dialog leaves every setting untouched.
            If BrowseFolderDialog(strFolder, "ZendaDor User Directory") Then
                Try
                    ' The settings file is reloaded before saving, so the new user path is written
                    ' on top of its current contents. If access is denied, the handler returns
                    ' before any files are copied, and the user directory stays as it was.
                    CUSTOM_SETTINGS.Load(CONFIG_CUSTOMSETTINGS.FullName)
                    CUSTOM_SETTINGS.SaveSetting("Path:User", strFolder, False)
                Catch exUnauthorizedAccess As UnauthorizedAccessException
                    MessageBox(Me,
                           "frmOptions.btnBrowseGeneral_Click.btnGeneralUserPath.CustomSettingsUnauthorizedAccess",
                           "ZendaDor Settings No Permissions",
                           frmMessage.enumMessage.typError,
                           "ZendaDor does not have the required permissions to access the settings file. The settings file is located at: '" & CONFIG_CUSTOMSETTINGS.FullName & "'" & vbCrLf & vbCrLf &
                           "Please ensure ZendaDor has the required permission to access this file.",
                           frmMessage.enumButton.Button1, "OK", "", "", "", False)
                    Return
                End Try


                ' Seeds the new user directory from the current one. EnumerateFiles covers only
                ' top-level files, and CopyTo with overwrite False runs only when no file of that
                ' name exists yet, so files already in the destination are kept.
                Try
                    Dim diCurrent As New DirectoryInfo(PATH_USER.FullName)
                    Dim diNew As New DirectoryInfo(strFolder)

                    ' If either directory is missing, no copying happens, but Files_User below
                    ' still runs.
                    If diCurrent.Exists AndAlso diNew.Exists Then
                        For Each fiFile As FileInfo In diCurrent.EnumerateFiles
                            Dim fiNew As New FileInfo(Path.Combine(diNew.FullName, fiFile.Name))

                            If Not fiNew.Exists Then
                                fiFile.CopyTo(fiNew.FullName, False)
                            End If
                        Next


                    End If

                    ' Files_User runs after the copy. The text box shows the new folder only when
                    ' it returns True. Otherwise the box keeps the old path, while the saved
                    ' setting already holds the new one.
                    If Initialisation.Initialisation.Files_User Then
                        txtGeneralUserPath.Text = strFolder
                    End If
                Catch exUnauthorizedAccess As UnauthorizedAccessException
                    ' An access failure while copying or inside Files_User writes PATH_USER back
                    ' into the settings before the message appears, undoing the save made above.
                    CUSTOM_SETTINGS.Load(CONFIG_CUSTOMSETTINGS.FullName)
                    CUSTOM_SETTINGS.SaveSetting("Path:User", PATH_USER, False)

                    MessageBox(Me,
                               "frmOptions.btnBrowseGeneral_Click.btnGeneralUserPath.UserDirectoryUnauthorizedAccess",
                               "ZendaDor Directory No Permissions",
                               frmMessage.enumMessage.typError,
                               "ZendaDor does not have the required permissions to access the specified user directory. The user directory is specified as: '" & strFolder & "'" & vbCrLf & vbCrLf &
                               "Please ensure ZendaDor has the required permission to access the directory selected.",
                               frmMessage.enumButton.Button1, "OK", "", "", "", False)
                    Return
                End Try
            End If
        ElseIf strName = btnGeneralOutputPath.Name OrElse strName = txtGeneralOutputPath.Name Then
            Dim strFolder As String = ""

            ' The output folder is stored as soon as it is picked, with no existence check and no
            ' validation pass.
            If BrowseFolderDialog(strFolder, "ZendaDor Output Files Directory") Then
                txtGeneralOutputPath.Text = strFolder
                Options.Options.OutputFiles = strFolder
            End If
        ElseIf strName = btnGeneralITUGIMSDB.Name OrElse strName = txtGeneralITUGIMSDB.Name Then
            Dim strFile As String = ""

            ' Each ? in the filter matches exactly one character. For example,
            ' gims1234_part1of3.mdb is listed, but gims12_part1of3.mdb is not.
            If OpenFileDialog(strFile, Nothing, "ITU GIMS Default Database", "ITU GIMS Default DB|gims????_part1of3.mdb") Then
                Cursor = Cursors.WaitCursor
                txtGeneralITUGIMSDB.Text = strFile
                Options.Options.ITUGIMSDefaultDatabase = strFile
                ' Objects already built from the previous database are disposed and set to Nothing
                ' after the new path is stored. Code that runs afterwards therefore finds them
                ' unset rather than tied to the old file.
                If ITU_GIMS IsNot Nothing Then
                    ITU_GIMS.Dispose()
                    ITU_GIMS = Nothing
                End If
                If ITU_SHAPEDBEAM IsNot Nothing Then
                    ITU_SHAPEDBEAM.Dispose()
                    ITU_SHAPEDBEAM = Nothing
                End If

                ' OutputITULink runs after both objects are cleared, and Validation_General runs
                ' last, before the cursor is restored.
                Call OutputITULink()

                Call Validation_General()
                Cursor = Cursors.Default
            End If
        ElseIf strName = btnGeneralHelpBrowse.Name OrElse strName = txtGeneralHelpDir.Name Then
            Dim strFile As String = ""

            ' The filter lists only files with exactly this name, so a renamed help file cannot be
            ' picked here.
            If OpenFileDialog(strFile, Nothing, "ZendaDor Help File", "ZendaDor Help File (ZendaDor Help.chm)|ZendaDor Help.chm") Then
                txtGeneralHelpDir.Text = strFile
                Options.Options.HelpLocation = strFile
            End If
        End If
    End Sub

    ''' <summary>
    ''' Both link checkboxes share this handler. The value is written to Options whenever Checked
    ''' changes, including when it is set from code.
    ''' </summary>
    Private Sub chkLink_CheckedChanged(sender As Object, e As EventArgs) Handles chkGeneralLinkPDF.CheckedChanged, chkGeneralLinkHTTP.CheckedChanged
        Dim strName As String = DirectCast(sender, CheckBox).Name

        If strName = chkGeneralLinkHTTP.Name Then
            Options.Options.LinkHTTP = chkGeneralLinkHTTP.Checked
        ElseIf strName = chkGeneralLinkPDF.Name Then
            Options.Options.LinkPDF = chkGeneralLinkPDF.Checked
        End If
    End Sub

    Private Sub btnSpaceRef_Click(sender As Object, e As EventArgs)
        OpenLink(Me, "http://www.itu.int/en/ITU-R/software/Pages/spacerefdb.aspx")
    End Sub

#End Region

#Region "Initialisation - Browse"

    ''' <summary>
    ''' Copies stored Browse settings into the controls. Each database button is captioned Create or
    ''' Update depending on whether that local database exists. Group boxes are enabled by module
    ''' availability, and Validation_Browse runs last so the error marks match the loaded values.
    ''' </summary>
    Private Sub Initialize_Browse()
        'Databases
        txtSRSLocation.Text = Options.Options.SRSDBLocation
        txtIFICLocation.Text = Options.Options.IFICDBLocation
        txtSPSLocation.Text = Options.Options.SPSDBLocation
        txtAP30BLocation.Text = Options.Options.AP30BDBLocation
        'SNL
        txtSNLPartBLocation.Text = Options.Options.SNLPartBLocation
        txtPDFLocation.Text = Options.Options.SNLPDFLocation

        'UCS
        txtBrowseSpaceTrackUsername.Text = Options.Options.SpaceTrackUsername
        ' Setting Text here raises the TextChanged handlers further down, which write the same
        ' values back into Options.
        txtBrowseSpaceTrackPassword.Text = Options.Options.SpaceTrackPassword

        'Update the enable status
        btnUpdateSNLB.Enabled = (Options.Options.SNLPartBLocation <> "" AndAlso New System.IO.FileInfo(Options.Options.SNLPartBLocation).Exists)
        ' The Part C update button is always disabled on load, and the label explaining this is
        ' made visible.
        btnUpdateSNLC.Enabled = False
        lblSNLCFinished.Text = "Apologies, but access to the SNL Part C is currently unavailable. Please refer to the ITU website."
        lblSNLCFinished.Visible = True

        ' Each caption reflects only whether the database exists at load time. After an import,
        ' Validation_Browse refreshes the error marks but not these captions.
        If DB_SNL_BIU.Exists Then
            btnUpdateSNLBIU.Text = "Update SNL BIU Database"
        Else
            btnUpdateSNLBIU.Text = "Create SNL BIU Database"
        End If
        If DB_SNL_SUS.Exists Then
            btnUpdateSNLSUS.Text = "Update SNL Sus. Database"
        Else
            btnUpdateSNLSUS.Text = "Create SNL Sus. Database"
        End If
        If DB_SNL_Res40.Exists Then
            btnUpdateSNLRes40.Text = "Update SNL Res. 40 Database"
        Else
            btnUpdateSNLRes40.Text = "Create SNL Res. 40 Database"
        End If
        If DB_UCS.Exists Then
            btnUpdateUCS.Text = "Update UCS Satellite Database"
        Else
            btnUpdateUCS.Text = "Create UCS Satellite Database"
        End If
        If DB_SPACETRACK.Exists Then
            btnUpdateSpaceTrack.Text = "Update Space-Track Database"
        Else
            btnUpdateSpaceTrack.Text = "Create Space-Track Database"
        End If

        ' A disabled group stays visible but rejects input, so a user without the module can still
        ' see the stored paths.
        groupBrowseDBLocation.Enabled = MODULE_SNS.Available()
        groupBrowseSNL.Enabled = MODULE_SNL.Available()

        groupBrowseSatellite.Enabled = MODULE_SATELLITE.Available()

        Call Validation_Browse()
    End Sub

    ''' <summary>
    ''' Returns False at the first failing check, in the same order and under the same module
    ''' conditions as Validation_Browse. It returns True when nothing fails, including when no
    ''' module is available. Example: with only MODULE_SNL available and SNLPartBLocation empty, it
    ''' returns False without checking the PDF folder or any database.
    ''' </summary>
    Private Function Validated_Browse() As Boolean
        ' An empty path fails straight away, because Directory.Exists on an empty string would
        ' only return False anyway.
        If MODULE_SNS.Available() Then
            If Options.Options.SRSDBLocation = "" OrElse Not Directory.Exists(Options.Options.SRSDBLocation) Then
                Validated_Browse = False
                Exit Function
            End If
            If Options.Options.IFICDBLocation = "" OrElse Not Directory.Exists(Options.Options.IFICDBLocation) Then
                Validated_Browse = False
                Exit Function
            End If

            If Options.Options.SPSDBLocation = "" OrElse Not Directory.Exists(Options.Options.SPSDBLocation) Then
                Validated_Browse = False
                Exit Function
            End If
            If Options.Options.AP30BDBLocation = "" OrElse Not Directory.Exists(Options.Options.AP30BDBLocation) Then
                Validated_Browse = False
                Exit Function
            End If
        End If

        If MODULE_SNL.Available() Then
            ' Part B is a single database file, so File.Exists is used here, while the other
            ' locations are checked as directories.
            If Options.Options.SNLPartBLocation = "" OrElse Not File.Exists(Options.Options.SNLPartBLocation) Then
                Validated_Browse = False
                Exit Function
            End If
            If Options.Options.SNLPDFLocation = "" OrElse Not Directory.Exists(Options.Options.SNLPDFLocation) Then
                Validated_Browse = False
                Exit Function
            End If

            ' The local SNL databases count only through their Exists flags. A stored path alone
            ' does not make them valid.
            If Not DB_SNLC.Exists Then
                Validated_Browse = False
                Exit Function
            End If

            If Not DB_SNL_BIU.Exists Then
                Validated_Browse = False
                Exit Function
            End If

            If Not DB_SNL_SUS.Exists Then
                Validated_Browse = False
                Exit Function
            End If

            If Not DB_SNL_Res40.Exists Then
                Validated_Browse = False
                Exit Function
            End If
        End If

        ' Both satellite databases must exist for the page to pass when this module is available.
        If MODULE_SATELLITE.Available() Then
            If Not DB_UCS.Exists Then
                Validated_Browse = False
                Exit Function
            End If
            If Not DB_SPACETRACK.Exists Then
                Validated_Browse = False
                Exit Function
            End If
        End If


        ' Reached only when every applicable check passed.
        Validated_Browse = True
    End Function

    ''' <summary>
    ''' Clears every mark first, so a path that has been fixed loses its old error. It then marks
    ''' each failing check. Unlike Validated_Browse, it keeps going, so every failure is shown at
    ''' once. The two methods must change together to stay consistent.
    ''' </summary>
    Private Sub Validation_Browse()
        err.SetError(txtSRSLocation, "")
        err.SetError(txtIFICLocation, "")

        err.SetError(txtSPSLocation, "")
        err.SetError(txtAP30BLocation, "")

        err.SetError(txtSNLPartBLocation, "")
        err.SetError(txtPDFLocation, "")
        ' Buttons take error marks for the local databases because those have no path text box.
        err.SetError(btnUpdateSNLC, "")

        err.SetError(btnUpdateSNLBIU, "")
        err.SetError(btnUpdateSNLSUS, "")
        err.SetError(btnUpdateSNLRes40, "")

        err.SetError(btnUpdateUCS, "")
        err.SetError(btnUpdateSpaceTrack, "")

        ' Checks that apply to an unavailable module are skipped, so its controls keep the cleared
        ' state from above.
        If MODULE_SNS.Available() Then
            'Check the SRS
            If Options.Options.SRSDBLocation = "" OrElse Not Directory.Exists(Options.Options.SRSDBLocation) Then err.SetError(txtSRSLocation, "Directory does not exist.")
            'Check the IFIC
            If Options.Options.IFICDBLocation = "" OrElse Not Directory.Exists(Options.Options.IFICDBLocation) Then err.SetError(txtIFICLocation, "Directory does not exist.")

            'Check the SPS
            If Options.Options.SPSDBLocation = "" OrElse Not Directory.Exists(Options.Options.SPSDBLocation) Then err.SetError(txtSPSLocation, "Directory does not exist.")
            'Check the AP30B
            If Options.Options.AP30BDBLocation = "" OrElse Not Directory.Exists(Options.Options.AP30BDBLocation) Then err.SetError(txtAP30BLocation, "Directory does not exist.")
        End If

        If MODULE_SNL.Available() Then
            'Check the SNL Part B
            If Options.Options.SNLPartBLocation = "" OrElse Not File.Exists(Options.Options.SNLPartBLocation) Then err.SetError(txtSNLPartBLocation, "File does not exist.")
            'Check the SNL PDF
            If Options.Options.SNLPDFLocation = "" OrElse Not Directory.Exists(Options.Options.SNLPDFLocation) Then err.SetError(txtPDFLocation, "Directory does not exist.")

            'Check the SNL Part C
            If Not DB_SNLC.Exists Then err.SetError(btnUpdateSNLC, "SNL Part-C database does not exist.")

            'Check the SNL BIU
            If Not DB_SNL_BIU.Exists Then err.SetError(btnUpdateSNLBIU, "SNL Bringing Into Use database does not exist.")
            'Check the SNL SUS
            If Not DB_SNL_SUS.Exists Then err.SetError(btnUpdateSNLSUS, "SNL Suspension database does not exist.")
            'Check the SNL Res 40
            If Not DB_SNL_Res40.Exists Then err.SetError(btnUpdateSNLRes40, "SNL Res. 40 database does not exist.")
        End If

        If MODULE_SATELLITE.Available() Then
            'Check the UCS
            If Not DB_UCS.Exists Then err.SetError(btnUpdateUCS, "UCS database does not exist.")
            'Check the Space-Track
            If Not DB_SPACETRACK.Exists Then err.SetError(btnUpdateSpaceTrack, "Space-Track database does not exist.")
        End If

        ' UpdateIcons runs after all marks are final.
        Call UpdateIcons(Nothing)
    End Sub

    ''' <summary>
    ''' Shared handler for the Browse-page pickers: each browse button and its text box's
    ''' double-click route here by control Name. Every successful pick stores the path and then
    ''' revalidates.
    ''' </summary>
    Private Sub btnBrowse_Click(sender As Object, e As EventArgs) Handles txtSNLPartBLocation.DoubleClick, btnPartBBrowse.Click, txtPDFLocation.DoubleClick, btnPDFBrowse.Click, btnAP30BBrowse.Click, txtAP30BLocation.DoubleClick, btnSPSBrowse.Click, txtSPSLocation.DoubleClick, btnIFICBrowse.Click, txtIFICLocation.DoubleClick, btnSRSBrowse.Click, txtSRSLocation.DoubleClick
        Dim strName As String = DirectCast(sender, Control).Name

        If strName = btnSRSBrowse.Name OrElse strName = txtSRSLocation.Name Then
            Dim strFolder As String = ""

            If BrowseFolderDialog(strFolder, "Select the SRS DB Location") Then
                txtSRSLocation.Text = strFolder
                Options.Options.SRSDBLocation = strFolder
                Call Validation_Browse()
            End If
        ElseIf strName = btnPartBBrowse.Name OrElse strName = txtSNLPartBLocation.Name Then
            Dim strFile As String = ""

            ' The filter lists only a file with this exact name.
            If OpenFileDialog(strFile, Nothing, "SNL Part-B Database", "SNL Part-B Database File (snl-fin.mdb)|snl-fin.mdb") Then
                txtSNLPartBLocation.Text = strFile
                Options.Options.SNLPartBLocation = strFile
                ' The chosen file is checked again here, because the enable state comes from the
                ' stored option rather than from the dialog's result.
                btnUpdateSNLB.Enabled = New System.IO.FileInfo(Options.Options.SNLPartBLocation).Exists

                Call Validation_Browse()
            End If
        ElseIf strName = btnPDFBrowse.Name OrElse strName = txtPDFLocation.Name Then
            Dim strFolder As String = ""

            If BrowseFolderDialog(strFolder, "Select the SNL PDF Location") Then
                txtPDFLocation.Text = strFolder
                Options.Options.SNLPDFLocation = strFolder
                Call Validation_Browse()
            End If
        ElseIf strName = btnIFICBrowse.Name OrElse strName = txtIFICLocation.Name Then
            Dim strFolder As String = ""

            If BrowseFolderDialog(strFolder, "Select the IFIC DB Location") Then
                txtIFICLocation.Text = strFolder
                Options.Options.IFICDBLocation = strFolder
                Call Validation_Browse()
            End If
        ElseIf strName = btnSPSBrowse.Name OrElse strName = txtSPSLocation.Name Then
            Dim strFolder As String = ""

            If BrowseFolderDialog(strFolder, "Select the SPS DB Location") Then
                txtSPSLocation.Text = strFolder
                Options.Options.SPSDBLocation = strFolder
                Call Validation_Browse()
            End If
        ElseIf strName = btnAP30BBrowse.Name OrElse strName = txtAP30BLocation.Name Then
            Dim strFolder As String = ""

            If BrowseFolderDialog(strFolder, "Select the AP30B DB Location") Then
                txtAP30BLocation.Text = strFolder
                Options.Options.AP30BDBLocation = strFolder
                Call Validation_Browse()
            End If
        End If

    End Sub

    Private Sub btnITUSNLB_Click(sender As Object, e As EventArgs) Handles btnITUSNLB.Click
        OpenLink(Me, "http://www.itu.int/en/ITU-R/space/snl/Pages/collQuerySystem.aspx")
    End Sub

    Private Sub btnITUSNLC_Click(sender As Object, e As EventArgs) Handles btnITUSNLC.Click
        OpenLink(Me, "https://www.itu.int/en/ITU-R/space/snl/Pages/default.aspx")
    End Sub

    Private Sub btnITUSNLBIU_Click(sender As Object, e As EventArgs) Handles btnITUSNLBIU.Click
        OpenLink(Me, "http://www.itu.int/en/ITU-R/space/snl/Pages/default.aspx")
    End Sub

    Private Sub btnITUSNLSUS_Click(sender As Object, e As EventArgs) Handles btnITUSNLSUS.Click
        OpenLink(Me, "http://www.itu.int/en/ITU-R/space/snl/Pages/Default.aspx")
    End Sub

    Private Sub btnITUSNLRes40_Click(sender As Object, e As EventArgs) Handles btnITUSNLRes40.Click
        OpenLink(Me, "http://www.itu.int/en/ITU-R/space/snl/Pages/default.aspx")
    End Sub

    Private Sub btnUCS_Click(sender As Object, e As EventArgs) Handles btnUCS.Click
        OpenLink(Me, "http://www.ucsusa.org/nuclear-weapons/space-weapons/satellite-database")
    End Sub

    Private Sub btnSpaceTrack_Click(sender As Object, e As EventArgs) Handles btnSpaceTrack.Click
        OpenLink(Me, "http://www.space-track.org/")
    End Sub

    Private Sub btnIFICCollection_Click(sender As Object, e As EventArgs) Handles btnIFICCollection.Click
        OpenLink(Me, "http://www.itu.int/en/ITU-R/space/snl/Pages/collDVD.aspx")
    End Sub

    Private Sub rtSpaceTrackText_LinkClicked(sender As Object, e As LinkClickedEventArgs) Handles rtSpaceTrackText.LinkClicked
        OpenLink(Me, e.LinkText)
    End Sub

    ''' <summary>
    ''' Each ImportFromFile returns True on success. Only then are the error marks refreshed, so a
    ''' cancelled or failed import leaves the page unchanged.
    ''' </summary>
    Private Sub btnDBImport_Click(sender As Object, e As EventArgs) Handles btnSpaceTrackImport.Click, btnUCSImport.Click, btnSNLCImport.Click, btnSNLBImport.Click, btnSNLBIUImport.Click, btnSNLSUSImport.Click, btnSNLRes40Import.Click
        ' DirectCast to Button means only buttons can be wired to this handler, or it throws
        ' InvalidCastException.
        Dim strName As String = DirectCast(sender, Button).Name

        If strName = btnSNLBImport.Name Then
            ' The Part B import result is followed by the same validation pass, although Part B's
            ' mark depends on the stored file path rather than on DB_SNLB.
            If DB_SNLB.ImportFromFile Then Call Validation_Browse()
        ElseIf strName = btnSNLCImport.Name Then
            If DB_SNLC.ImportFromFile Then Call Validation_Browse()
        ElseIf strName = btnSNLBIUImport.Name Then
            If DB_SNL_BIU.ImportFromFile Then Call Validation_Browse()
        ElseIf strName = btnSNLSUSImport.Name Then
            If DB_SNL_SUS.ImportFromFile Then Call Validation_Browse()
        ElseIf strName = btnSNLRes40Import.Name Then
            If DB_SNL_Res40.ImportFromFile Then Call Validation_Browse()
        ElseIf strName = btnUCSImport.Name Then
            If DB_UCS.ImportFromFile Then Call Validation_Browse()
        ElseIf strName = btnSpaceTrackImport.Name Then
            If DB_SPACETRACK.ImportFromFile Then Call Validation_Browse()
        End If
    End Sub

    ''' <summary>
    ''' The username is written on every keystroke, so Options always matches the box, even when the
    ''' form is closed mid-edit.
    ''' </summary>
    Private Sub txtBrowseSpaceTrackUsername_TextChanged(sender As Object, e As EventArgs) Handles txtBrowseSpaceTrackUsername.TextChanged
        Options.Options.SpaceTrackUsername = txtBrowseSpaceTrackUsername.Text
    End Sub
    Private Sub txtBrowseSpaceTrackPassword_TextChanged(sender As Object, e As EventArgs) Handles txtBrowseSpaceTrackPassword.TextChanged
        ' The password is stored in Options exactly as typed, on every keystroke.
        Options.Options.SpaceTrackPassword = txtBrowseSpaceTrackPassword.Text
    End Sub

#Region "Databases"

    ''' <summary>
    ''' Shows the Part B progress bar and message only while csSNLB has not been cancelled. Reports
    ''' that arrive after cancellation therefore do not bring the controls back. ProgressStart is
    ''' called on every report, not just the first.
    ''' </summary>
    Private Sub SNLB_ProgressChanged(sender As Object, e As Database.UpdateDatabaseProgress)
        If csSNLB.IsCancellationRequested = False Then
            progSNLB.Visible = True
            progSNLB.ProgressStart()

            lblSNLBProgress.Visible = True
            lblSNLBProgress.Text = e.strMessage
        End If
    End Sub

    ''' <summary>
    ''' The Tag must hold a Tuple of two strings, passed to ContactSupport as first and second
    ''' arguments. If Tag is Nothing or another type, the TypeOf test fails and the click does
    ''' nothing.
    ''' </summary>
    Private Sub btnSNLCSupport_Click(sender As Object, e As EventArgs) Handles btnSNLCSupport.Click
        'Send the email
        If TypeOf btnSNLCSupport.Tag Is Tuple(Of String, String) Then
            With DirectCast(btnSNLCSupport.Tag, Tuple(Of String, String))
                ContactSupport(.Item1, .Item2)
            End With
        End If
    End Sub
    ''' <summary>
    ''' Follows the Part B handler's pattern but is gated on csSNLC, so cancelling one database's
    ''' update hides only that database's progress.
    ''' </summary>
    Private Sub SNLC_ProgressChanged(sender As Object, e As Database.UpdateDatabaseProgress)
        If csSNLC.IsCancellationRequested = False Then
            progSNLC.Visible = True
            progSNLC.ProgressStart()

            lblSNLCProgress.Visible = True
            lblSNLCProgress.Text = e.strMessage
        End If
    End Sub

    ''' <summary>
    ''' The Tag pair is set elsewhere. Until then this button does nothing when clicked.
    ''' </summary>
    Private Sub btnSNLBIUSupport_Click(sender As Object, e As EventArgs) Handles btnSNLBIUSupport.Click
        'Send the email
        If TypeOf btnSNLBIUSupport.Tag Is Tuple(Of String, String) Then
            With DirectCast(btnSNLBIUSupport.Tag, Tuple(Of String, String))
                ContactSupport(.Item1, .Item2)
            End With
        End If
    End Sub
    ''' <summary>
    ''' Gated on csSNLBIU. Each report's strMessage replaces the previous label text instead of
    ''' adding to it.
    ''' </summary>
    Private Sub SNLBIU_ProgressChanged(sender As Object, e As Database.UpdateDatabaseProgress)
        If csSNLBIU.IsCancellationRequested = False Then
            progSNLBIU.Visible = True
            progSNLBIU.ProgressStart()

            lblSNLBIUProgress.Visible = True
            lblSNLBIUProgress.Text = e.strMessage
        End If
    End Sub

    ''' <summary>
    ''' Same Tag check as the other support buttons. Only a two-string tuple is forwarded.
    ''' </summary>
    Private Sub btnSNLSUSSupport_Click(sender As Object, e As EventArgs) Handles btnSNLSUSSupport.Click
        'Send the email
        If TypeOf btnSNLSUSSupport.Tag Is Tuple(Of String, String) Then
            With DirectCast(btnSNLSUSSupport.Tag, Tuple(Of String, String))
                ContactSupport(.Item1, .Item2)
            End With
        End If
    End Sub
    ''' <summary>
    ''' Gated on csSNLSUS. The label is shown and updated on every report until cancellation is
    ''' requested.
    ''' </summary>
    Private Sub SNLSUS_ProgressChanged(sender As Object, e As Database.UpdateDatabaseProgress)
        If csSNLSUS.IsCancellationRequested = False Then
            progSNLSUS.Visible = True
            progSNLSUS.ProgressStart()

            lblSNLSUSProgress.Visible = True
            lblSNLSUSProgress.Text = e.strMessage
        End If
    End Sub

    ''' <summary>
    ''' Reads the Tag at click time, so whatever pair is stored when the click happens is the one
    ''' sent.
    ''' </summary>
    Private Sub btnSNLRes40Support_Click(sender As Object, e As EventArgs) Handles btnSNLRes40Support.Click
        'Send the email
        If TypeOf btnSNLRes40Support.Tag Is Tuple(Of String, String) Then
            With DirectCast(btnSNLRes40Support.Tag, Tuple(Of String, String))
                ContactSupport(.Item1, .Item2)
            End With
        End If
    End Sub
    ''' <summary>
    ''' Gated on csSNLRes40. After cancellation, later reports leave the bar and label as they were.
    ''' </summary>
    Private Sub SNLRes40_ProgressChanged(sender As Object, e As Database.UpdateDatabaseProgress)
        If csSNLRes40.IsCancellationRequested = False Then
            progSNLRes40.Visible = True
            progSNLRes40.ProgressStart()

            lblSNLRes40Progress.Visible = True
            lblSNLRes40Progress.Text = e.strMessage
        End If
    End Sub

    ''' <summary>
    ''' Forwards the UCS button's Tag pair to ContactSupport and ignores any other Tag value.
    ''' </summary>
    Private Sub btnUCSSupport_Click(sender As Object, e As EventArgs) Handles btnUCSSupport.Click
        'Send the email
        If TypeOf btnUCSSupport.Tag Is Tuple(Of String, String) Then
            With DirectCast(btnUCSSupport.Tag, Tuple(Of String, String))
                ContactSupport(.Item1, .Item2)
            End With
        End If
    End Sub
    ''' <summary>
    ''' Gated on csUCS. The bar is made visible and restarted on each report.
    ''' </summary>
    Private Sub UCS_ProgressChanged(sender As Object, e As Database.UpdateDatabaseProgress)
        If csUCS.IsCancellationRequested = False Then
            progUCS.Visible = True
            progUCS.ProgressStart()

            lblUCSProgress.Visible = True
            lblUCSProgress.Text = e.strMessage
        End If
    End Sub

    ''' <summary>
    ''' Same two-string Tag rule as the other support buttons.
    ''' </summary>
    Private Sub btnSpaceTrackSupport_Click(sender As Object, e As EventArgs) Handles btnSpaceTrackSupport.Click
        'Send the email
        If TypeOf btnSpaceTrackSupport.Tag Is Tuple(Of String, String) Then
            With DirectCast(btnSpaceTrackSupport.Tag, Tuple(Of String, String))
                ContactSupport(.Item1, .Item2)
            End With
        End If
    End Sub
    ''' <summary>
    ''' Gated on csSpaceTrack. After cancellation, later reports no longer update the Space-Track
    ''' bar or label.
    ''' </summary>
    Private Sub SpaceTrack_ProgressChanged(sender As Object, e As Database.UpdateDatabaseProgress)
        If csSpaceTrack.IsCancellationRequested = False Then
            progSpaceTrack.Visible = True
            progSpaceTrack.ProgressStart()

            lblSpaceTrackProgress.Visible = True
            lblSpaceTrackProgress.Text = e.strMessage
        End If
    End Sub

#End Region

#End Region

#Region "Initialisation - Analysis"

    ''' <summary>
    ''' Loads stored analysis flags into the controls, then enables each group by its module's
    ''' availability. Setting Checked raises a CheckedChanged handler only when the value actually
    ''' changes, and those handlers write the same value back to Options.
    ''' </summary>
    Private Sub Initialize_Analysis()
        'Initialise the AP8 settings
        chkAnalysisAP8Priority.Checked = Options.Options.AnalysisAP8UsePriority
        chkAnalysisAP8ConfirmityRR.Checked = Options.Options.AnalysisAP8CheckConformityRR
        chkAnalysisAP8Polarisation.Checked = Options.Options.AnalysisAP8UsePolarisation

        'Initialise the AP30B settings
        chkAnalysisAP30B_A4Priority.Checked = Options.Options.AnalysisAP30B_A4UsePriority
        chkAnalysisAP30B_A4ConfirmityRR.Checked = Options.Options.AnalysisAP30B_A4CheckConformityRR
        chkAnalysisAP30B_A4CR355ROP.Checked = Options.Options.AnalysisAP30B_A4UseCR355ROP

        'Initialise the Complete Interference settings
        chkAnalysisCIPriority.Checked = Options.Options.AnalysisCIUsePriority
        chkAnalysisCIConformityRR.Checked = Options.Options.AnalysisCICheckConformityRR
        chkAnalysisCIAssMaxBWOnly.Checked = Options.Options.AnalysisCIUseAssMaxBWOnly
        ' SelectedIndex must be between -1 and the item count minus one. A stored
        ' AnalysisCIResultType outside that range makes the setter throw
        ' ArgumentOutOfRangeException.
        cmbAnalysisCIResult.SelectedIndex = Options.Options.AnalysisCIResultType

        ' Groups are enabled after the values are loaded, so a disabled group still shows the
        ' stored settings.
        groupAnalysisAP8.Enabled = MODULE_AP8.Available()
        groupAnalysisAP30B_A4.Enabled = MODULE_AP30B_A4.Available()
        groupAnalysisCI.Enabled = MODULE_CI.Available()
    End Sub

    ''' <summary>
    ''' Each analysis checkbox writes its option the moment it changes. No apply step or validation
    ''' pass is involved.
    ''' </summary>
    Private Sub chkAnalysisAP8Priority_CheckedChanged(sender As Object, e As EventArgs) Handles chkAnalysisAP8Priority.CheckedChanged
        Options.Options.AnalysisAP8UsePriority = chkAnalysisAP8Priority.Checked
    End Sub
    Private Sub chkAnalysisAP8ConfirmityRR_CheckedChanged(sender As Object, e As EventArgs) Handles chkAnalysisAP8ConfirmityRR.CheckedChanged
        Options.Options.AnalysisAP8CheckConformityRR = chkAnalysisAP8ConfirmityRR.Checked
    End Sub
    Private Sub chkAnalysisAP8Polarisation_CheckedChanged(sender As Object, e As EventArgs) Handles chkAnalysisAP8Polarisation.CheckedChanged
        Options.Options.AnalysisAP8UsePolarisation = chkAnalysisAP8Polarisation.Checked
    End Sub

    ''' <summary>
    ''' The AP30B_A4 handlers follow the same direct-write pattern, one option per checkbox.
    ''' </summary>
    Private Sub chkAnalysisAP30B_A4Priority_CheckedChanged(sender As Object, e As EventArgs) Handles chkAnalysisAP30B_A4Priority.CheckedChanged
        Options.Options.AnalysisAP30B_A4UsePriority = chkAnalysisAP30B_A4Priority.Checked
    End Sub
    Private Sub chkAnalysisAP30B_A4ConfirmityRR_CheckedChanged(sender As Object, e As EventArgs) Handles chkAnalysisAP30B_A4ConfirmityRR.CheckedChanged
        Options.Options.AnalysisAP30B_A4CheckConformityRR = chkAnalysisAP30B_A4ConfirmityRR.Checked
    End Sub
    Private Sub chkAnalysisAP30B_A4CR355ROP_CheckedChanged(sender As Object, e As EventArgs) Handles chkAnalysisAP30B_A4CR355ROP.CheckedChanged
        Options.Options.AnalysisAP30B_A4UseCR355ROP = chkAnalysisAP30B_A4CR355ROP.Checked
    End Sub

    ''' <summary>
    ''' Writes the CI priority flag immediately, just as the AP8 and AP30B_A4 handlers do.
    ''' </summary>
    Private Sub chkAnalysisCIPriority_CheckedChanged(sender As Object, e As EventArgs) Handles chkAnalysisCIPriority.CheckedChanged
        Options.Options.AnalysisCIUsePriority = chkAnalysisCIPriority.Checked
    End Sub


#End Region

End Class
