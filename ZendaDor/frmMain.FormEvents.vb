' Saves and restores the main window's docked forms, tracks which docked form is selected, and
' enables tool and menu items from module availability and file checks. On Load a serialized
' dictionary of per-form data is read into dictDataLoad, falling back to backups if that fails. On
' Shown the dock layout is rebuilt and each restored frmDock takes its entry from that dictionary
' through InitializeForm. Selection is held in objSelectedContent and changed by dock, visibility,
' tab-strip and removal events; each change passes through UpdateSelectedForm, then UpdateLicence,
' then UpdateButtons. blnInitializing holds back these updates until Shown finishes, and blnClose
' sends content removal to closing the main form during shutdown.
Imports WeifenLuo.WinFormsUI.Docking
Imports System.IO
Imports ZendaDor.FileOperations
Imports System.Xml.Serialization
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports ZendaDor.Locking


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Private Variables"

#End Region

#Region "Private Functions"

    ''' <summary>
    ''' Returns False only when the form failed and was closed; a Nothing argument returns True. A
    ''' frmDock.Data entry sets settingsForm before Initialize is called with its bjj value. Any
    ''' other stored object is passed to Initialize as it is.
    ''' </summary>
    Private Function InitializeForm(ByVal obj As frmDock) As Boolean

        Dim blnError As Boolean = False
        If obj IsNot Nothing Then
            If dictDataLoad.ContainsKey(obj.Key) Then
                Try
                    Dim objData As Object = dictDataLoad(obj.Key)
                    If TypeOf objData Is frmDock.Data Then
                        obj.settingsForm = CType(objData, frmDock.Data).settingsForm
                        CType(obj, frmDockInterface).Initialize(CType(objData, frmDock.Data).bjj)
                    Else
                        CType(obj, frmDockInterface).Initialize(objData)
                    End If
                Catch ex As Exception
                    ' In both failure paths the form is hidden, the message is shown, and then the
                    ' form is closed, so its data is dropped.
                    obj.Hide()
                    MessageBox(Me, "frmMain:InitializeForm:ErrorShowingForm", "Error Initialising Form", frmMessage.enumMessage.typError, "Unfortunately the " & obj.Text & " form could not be properly initialised." & vbNewLine & vbNewLine & "It reported the following error: " & ex.Message & vbNewLine & vbNewLine & "This form has been closed and the data contained inside lost.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                    CType(obj, Form).Close()
                    blnError = True
                Finally
                    ' The entry is removed even when Initialize throws, so each key is used at
                    ' most once; a second call for the same Key falls into the "No data was found"
                    ' branch.
                    dictDataLoad.Remove(obj.Key)
                End Try
            Else
                obj.Hide()
                MessageBox(Me, "frmMain:InitializeForm:ErrorShowingForm2", "Error Initialising Form", frmMessage.enumMessage.typError, "Unfortunately the " & obj.Text & " form could not be properly initialised." & vbNewLine & vbNewLine & "No data was found for this form." & vbNewLine & vbNewLine & "This form has been closed and the data contained inside lost.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                CType(obj, Form).Close()
                blnError = True
            End If
        End If

        Return Not blnError

    End Function

    ''' <summary>
    ''' Only content that is both a frmDockInterface and a frmDock, and is initialized or locked, is
    ''' refreshed; every other case returns True. False means the form threw and has been closed.
    ''' </summary>
    Private Function UpdateLicence(ByVal objContent As IDockContent) As Boolean

        If objContent IsNot Nothing Then
            If TypeOf objContent Is frmDockInterface AndAlso TypeOf objContent Is frmDock Then
                Dim obj As frmDock = CType(objContent, frmDock)
                If obj.IsInitialized OrElse obj.IsLocked Then
                    Try
                        CType(objContent, frmDockInterface).UpdateLicence()
                    Catch ex As Exception
                        obj.Hide()
                        MessageBox(Me, "frmMain:UpdateLicence:ErrorShowingForm", "Error Initialising Form", frmMessage.enumMessage.typError, "Unfortunately the " & obj.Text & " form could not be properly initialised." & vbNewLine & vbNewLine & "It reported the following error: " & ex.Message & vbNewLine & vbNewLine & "This form has been closed and the data contained inside lost.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                        CType(obj, Form).Close()
                        Return False
                    End Try
                End If
            End If
        End If

        Return True

    End Function

    ''' <summary>
    ''' If the licence update fails, that form is closed, so the pane's new active content is tried
    ''' next. The loop ends at the first success or when no content is left. For example, with two
    ''' tabs where the active one throws, it is closed and the remaining tab is tried.
    ''' </summary>
    Private Sub UpdateSelectedForm(ByVal objContent As IDockContent)

        While objContent IsNot Nothing
            If UpdateLicence(objContent) Then Exit While
            objContent = dockPanel.ActiveDocumentPane?.ActiveContent
        End While

        ' Buttons follow objSelectedContent, not the content passed in, so callers set that field
        ' first when the selection itself changes.
        UpdateButtons()

    End Sub

    Private Sub UpdateButtons()

        ' Save and rename need any selected content, but saving a layout also needs a frmDock.
        toolFileSave.Enabled = (objSelectedContent IsNot Nothing)
        toolFileRename.Enabled = (objSelectedContent IsNot Nothing)
        toolFileSaveLayout.Enabled = (objSelectedContent IsNot Nothing) AndAlso (TypeOf objSelectedContent Is frmDock)

        'Enable only if required modules are available
        SetEnableToolItem(toolBeamPlotter, MODULE_BEAMV)
        SetEnableToolItem(toolFrequencyPlotter, MODULE_FREQ)
        SetEnableToolItem(toolAntennaPlotter, MODULE_ANTENNA)
        ' Reports is enabled when at least one of the four analysis modules is available.
        SetEnableToolItemMultipleOR(toolReports, "This item requires one of the analysis modules.", MODULE_PFD, MODULE_AP8, MODULE_AP30B_A4, MODULE_CI)
        SetEnableToolItem(toolIFICProcessing, MODULE_IFIC)

    End Sub

    ''' <summary>
    ''' The enabled button's tooltip repeats its text; the disabled one names the missing module.
    ''' Returns the module's Available value.
    ''' </summary>
    Private Function SetEnableToolItem(ByVal mnu As ToolStripButton, ByVal objModule As Main.ModuleStatus) As Boolean

        Dim blnEnabled As Boolean = objModule.Available

        If blnEnabled Then
            mnu.Enabled = True
            mnu.ToolTipText = mnu.Text
        Else
            mnu.Enabled = False
            mnu.ToolTipText = "This item requires the '" & objModule.Name & "' module."
        End If

        SetEnableToolItem = blnEnabled

    End Function

    ''' <summary>
    ''' Enabled if any listed module is available; an empty list leaves the item disabled with
    ''' strFailureText as its tooltip.
    ''' </summary>
    Private Function SetEnableToolItemMultipleOR(ByVal mnu As ToolStripDropDownButton, ByVal strFailureText As String, ByVal ParamArray objModule() As Main.ModuleStatus) As Boolean

        Dim blnEnabled As Boolean = False

        For Each objM In objModule
            If objM.Available Then
                blnEnabled = True
                Exit For
            End If
        Next

        If blnEnabled Then
            mnu.Enabled = True
            mnu.ToolTipText = mnu.Text
        Else
            mnu.Enabled = False
            mnu.ToolTipText = strFailureText
        End If

        SetEnableToolItemMultipleOR = blnEnabled

    End Function

    ''' <summary>
    ''' Unlike the toolbar version, an enabled menu item gets an empty tooltip instead of its own
    ''' text.
    ''' </summary>
    Private Function SetEnableMenuItem(ByVal mnu As ToolStripMenuItem, ByVal objModule As Main.ModuleStatus) As Boolean

        Dim blnEnabled As Boolean = objModule.Available

        If blnEnabled Then
            mnu.Enabled = True
            mnu.ToolTipText = ""
        Else
            mnu.Enabled = False
            mnu.ToolTipText = "This item requires the '" & objModule.Name & "' module."
        End If

        SetEnableMenuItem = blnEnabled

    End Function

    ''' <summary>
    ''' Refresh makes Exists read the disk state now. A path that makes DirectoryInfo throw, such as
    ''' an invalid one, is treated as a missing directory.
    ''' </summary>
    Private Function SetEnableMenuItemFromDirectory(ByVal mnu As ToolStripMenuItem, ByVal strPath As String, ByVal strFailureText As String) As Boolean

        Dim blnEnabled As Boolean = True

        Try
            Dim info As New DirectoryInfo(strPath)
            info.Refresh()
            blnEnabled = info.Exists
        Catch ex As Exception
            blnEnabled = False
        End Try

        If blnEnabled Then
            mnu.Enabled = True
            mnu.ToolTipText = ""
        Else
            mnu.Enabled = False
            mnu.ToolTipText = strFailureText
        End If

        SetEnableMenuItemFromDirectory = blnEnabled

    End Function

    ''' <summary>
    ''' File counterpart of the directory check: any exception while building or refreshing FileInfo
    ''' counts as a missing file.
    ''' </summary>
    Private Function SetEnableMenuItemFromFile(ByVal mnu As ToolStripMenuItem, ByVal strPath As String, ByVal strFailureText As String) As Boolean

        Dim blnEnabled As Boolean = True

        Try
            Dim info As New FileInfo(strPath)
            info.Refresh()
            blnEnabled = info.Exists
        Catch ex As Exception
            blnEnabled = False
        End Try

        If blnEnabled Then
            mnu.Enabled = True
            mnu.ToolTipText = ""
        Else
            mnu.Enabled = False
            mnu.ToolTipText = strFailureText
        End If

        SetEnableMenuItemFromFile = blnEnabled

    End Function

    ''' <summary>
    ''' Menu form of the any-of check: one available module is enough to enable the item.
    ''' </summary>
    Private Function SetEnableMenuItemMultipleOR(ByVal mnu As ToolStripMenuItem, ByVal strFailureText As String, ByVal ParamArray objModule() As Main.ModuleStatus) As Boolean

        Dim blnEnabled As Boolean = False

        For Each objM In objModule
            If objM.Available Then
                blnEnabled = True
                Exit For
            End If
        Next

        If blnEnabled Then
            mnu.Enabled = True
            mnu.ToolTipText = ""
        Else
            mnu.Enabled = False
            mnu.ToolTipText = strFailureText
        End If

        SetEnableMenuItemMultipleOR = blnEnabled

    End Function

#End Region

#Region "Form Events"

    ''' <summary>
    ''' The extension is the text after the last dot, upper-cased; for example "sat.v2.mdb" gives
    ''' "MDB". A path with no dot yields the whole path, which matches nothing. Only MDB files are
    ''' opened, each named by its file name without extension, and the first failed open stops the
    ''' rest.
    ''' </summary>
    Private Sub frmMain_DragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop

        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            Dim strFiles() As String = CType(e.Data.GetData(DataFormats.FileDrop), String())
            For Each file In strFiles
                Dim lstExt As List(Of String) = Split(file, ".").ToList
                Dim strExt As String = lstExt(lstExt.Count - 1).ToUpper
                Select Case strExt
                    Case "MDB"
                        If Not OpenDatabaseFromFile(file, IO.Path.GetFileNameWithoutExtension(file)) Then
                            Exit For
                        End If
                End Select
            Next
        End If

    End Sub

    ''' <summary>
    ''' The drop is accepted if at least one dragged file ends in .mdb; other files are then skipped
    ''' by DragDrop.
    ''' </summary>
    Private Sub frmMain_DragEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter

        Dim blnOpen As Boolean = False

        If e.Data.GetDataPresent(DataFormats.FileDrop) Then

            Dim strFiles() As String = CType(e.Data.GetData(DataFormats.FileDrop), String())

            For Each file In strFiles
                Dim lstExt As List(Of String) = Split(file, ".").ToList
                Dim strExt As String = lstExt(lstExt.Count - 1).ToUpper
                Select Case strExt
                    Case "MDB"
                        blnOpen = True
                        Exit For
                End Select
            Next

        End If

        If blnOpen Then
            e.Effect = DragDropEffects.All
        Else
            e.Effect = DragDropEffects.None
        End If

    End Sub

    ''' <summary>
    ''' Ctrl+W closes the selected docked form, or the main window when nothing is selected.
    ''' Modifiers must equal Control exactly, so Ctrl+Shift+W does nothing. Escape is caught and
    ''' ignored.
    ''' </summary>
    Private Sub frmMain_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Select Case e.KeyCode
            Case Keys.W
                If e.Modifiers = Keys.Control Then
                    If objSelectedContent Is Nothing Then
                        Me.Close()
                    Else
                        CType(objSelectedContent, Form).Close()
                    End If
                End If
            Case Keys.Escape
            Case Keys.F1
                If objSelectedContent IsNot Nothing AndAlso TypeOf objSelectedContent Is frmDock Then
                    ' Help topics are matched on the exact runtime type, so a subclass of a listed
                    ' form falls to Case Else.
                    Select Case CType(objSelectedContent, Object).GetType
                        Case GetType(frmBeamPlotter)
                            OpenHelp(Me, "BeamViewer")
                        Case GetType(frmDatabaseBrowser)
                            ' A schema key not listed here opens no help at all, because this
                            ' inner Select has no Case Else.
                            Select Case CType(objSelectedContent, frmDatabaseBrowser).CurrentSchemaKey
                                Case "SNS5_2", "SNS6_0", "SNS6_1", "SNS7_0", "SNS8_0", "SNS9_0", "SNS9_1", "SNS10_0"
                                    OpenHelp(Me, "SNSDatabaseBrowsing")
                                Case "SNL_B", "SNL_C", "SNL_BIU", "SNL_SUS", "SNL_RES40"
                                    OpenHelp(Me, "SNLDatabaseBrowsing")
                                Case "UCS"
                                    OpenHelp(Me, "UCSDatabaseBrowsing")
                                Case "SPACETRACK"
                                    OpenHelp(Me, "SpaceTrackDatabaseBrowsing")
                                Case "ART5"
                                    OpenHelp(Me, "Article5DatabaseBrowsing")
                            End Select
                        Case GetType(frmESAntennaPlotter)
                            OpenHelp(Me, "ESAntennaPlotter")
                        Case GetType(frmFreqPlotter)
                            OpenHelp(Me, "FrequencyPlotter")
                        Case GetType(frmIFICProcessing)
                            OpenHelp(Me, "IFICProcessing")
                        Case GetType(frmOptions)
                            OpenHelp(Me, "Options")

                            'Analysis
                        Case GetType(frmAnalysis_Appendix30B_A4)
                            OpenHelp(Me, "AP30BA4Analysis")
                        Case GetType(frmAnalysis_Appendix8)
                            OpenHelp(Me, "AP8Analysis")
                        Case GetType(frmAnalysis_CI)
                            OpenHelp(Me, "CIAnalysis")
                        Case GetType(frmAnalysis_PFDDownlink)
                            OpenHelp(Me, "PFDDownlinkAnalysis")
                        Case GetType(frmSNLB_DataSummary)
                            OpenHelp(Me, "SNLPartBDataSummary")
                        Case GetType(frmSNLC_DataSummary)
                            OpenHelp(Me, "SNLPartCDataSummary")
                        Case GetType(frmUCS_DataSummary)
                            OpenHelp(Me, "UCSDataSummary")
                        Case GetType(frmSRSSNLBSummary)
                            OpenHelp(Me, "SNStoSNLPartBDataSummary")

                            'Calculation
                        Case GetType(frmPFD_Downlink)
                            OpenHelp(Me, "PFDCalculationDownlink")
                        Case GetType(frmCI_Downlink)
                            OpenHelp(Me, "CICalculationDownlink")
                        Case GetType(frmCI_Uplink)
                            OpenHelp(Me, "CICalculationUplink")
                        Case GetType(frmCI_Bi)
                            OpenHelp(Me, "CICalculationBidirectional")
                        Case GetType(frmAppendix8_Downlink)
                            OpenHelp(Me, "AP8CalculationDownlink")
                        Case GetType(frmAppendix8_Uplink)
                            OpenHelp(Me, "AP8CalculationUplink")
                        Case GetType(frmAppendix8_Bi)
                            OpenHelp(Me, "AP8CalculationBidirectional")
                        Case GetType(frmAnalysis_TLE)
                            OpenHelp(Me, "TLEAnalysis")
                        Case GetType(frmSpaceTrackUCSSummary)
                            OpenHelp(Me, "SpaceTracktoUCSDataSummary")
                        Case GetType(frmAppendix30B_A4_Downlink)
                            OpenHelp(Me, "AP30BA4CalculationDownlink")
                        Case GetType(frmAppendix30B_A4_Uplink)
                            OpenHelp(Me, "AP30BA4CalculationUplink")
                        Case GetType(frmAppendix30B_A4_Aggregate)
                            OpenHelp(Me, "AP30BA4CalculationAggregate")
                        Case GetType(frmArticle5_Summary)
                            OpenHelp(Me, "Article5DataSummary")
                        ' Both Article 5 summary forms share one help topic.
                        Case GetType(frmArticle5_SummaryFiltered)
                            OpenHelp(Me, "Article5DataSummary")
                        Case GetType(frmSNLBIU_DataSummary)
                            OpenHelp(Me, "SNLBIUDataSummary")
                        Case GetType(frmSNLSUS_DataSummary)
                            OpenHelp(Me, "SNLSUSDataSummary")
                        Case GetType(frmSNLRes40_DataSummary)
                            OpenHelp(Me, "SNLRes40DataSummary")
                        ' Any other frmDock gets the general help topic, as does no selection or
                        ' non-frmDock content below.
                        Case Else
                            OpenHelp(Me, "UsingZendaDor")
                    End Select
                Else
                    OpenHelp(Me, "UsingZendaDor")
                End If

        End Select

    End Sub

    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Set the Applicationn window icon
        Me.Icon = My.Resources.zendador_icon

        'Initialise the Application
        CType(My.Application.SplashScreen, frmInitialize).Progress("Opening Previous Data...")

        Dim objLoad As Object

        If CONFIG_APPDATA IsNot Nothing AndAlso CONFIG_APPDATA.Exists Then
            Try
                objLoad = LoadFromSerialization(CONFIG_APPDATA.FullName, Nothing)
                ' Only a Dictionary(Of String, Object) replaces dictDataLoad; any other
                ' deserialized type leaves it unchanged.
                If TypeOf objLoad Is Dictionary(Of String, Object) Then dictDataLoad = CType(objLoad, Dictionary(Of String, Object))
            Catch ex As Exception
                MessageBox(Me, "frmMain_Load.Error", "Error Loading Data", frmMessage.enumMessage.typError, "Unable to load previous form data." & vbNewLine & vbNewLine & "ZendaDor will attempt to load your data from the most recent backup.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                Try
                    ' The data file and the dock layout are both restored from backup, so the
                    ' layout matches the restored form data.
                    RestoreBackup(CONFIG_APPDATA)
                    objLoad = LoadFromSerialization(CONFIG_APPDATA.FullName, Nothing)
                    If TypeOf objLoad Is Dictionary(Of String, Object) Then dictDataLoad = CType(objLoad, Dictionary(Of String, Object))
                    RestoreBackup(CONFIG_DOCKPANEL)
                Catch exx As Exception
                    MessageBox(Me, "frmMain_Load.Error2", "Error Loading Data", frmMessage.enumMessage.typError, "Unable to load previous form data from backup.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                    ' If the backup also fails, the backups and both files are removed, so the
                    ' next start begins with no saved forms instead of failing again.
                    RemoveBackup(CONFIG_APPDATA)
                    RemoveBackup(CONFIG_DOCKPANEL)
                    If CONFIG_APPDATA.Exists Then CONFIG_APPDATA.Delete()
                    If CONFIG_DOCKPANEL.Exists Then CONFIG_DOCKPANEL.Delete()
                End Try
            End Try
        End If

    End Sub

    Private Sub frmMain_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        Me.Cursor = Cursors.WaitCursor

        'Load Form Size and Position from previous run.
        APP_SETTINGS.LoadFormSettings(Me, Me.Name, False)
        Application.DoEvents()

        ' Refresh re-reads Exists, because Load may have restored or deleted the layout file.
        CONFIG_DOCKPANEL.Refresh()
        If CONFIG_DOCKPANEL.Exists Then dockPanel.LoadFromXml(CONFIG_DOCKPANEL.FullName, New DeserializeDockContent(AddressOf frmDock.GetContentFromPersistString))

        Dim datToday As Date = Now

        ' A copy of Contents is iterated because InitializeForm can close forms, which removes
        ' them from dockPanel.Contents during the loop.
        For Each objContent As IDockContent In New List(Of IDockContent)(dockPanel.Contents)
            If TypeOf objContent Is frmDock Then
                Dim obj As frmDock = CType(objContent, frmDock)
                InitializeForm(obj)
            End If
            If dockPanel.Contents.Count = 0 Then Exit For
        Next

        'Backup last launch

        Try
            ' Backups are taken only after this launch has loaded, so a later failed load falls
            ' back to files that did load. Backup errors are ignored.
            CreateBackup(CONFIG_APPDATA)
            CreateBackup(CONFIG_DOCKPANEL)
        Catch ex As Exception
        End Try

        'Licence
        InitializeLicenceData(Me)
        ' Licence data is initialised before the first selection update, because that update calls
        ' UpdateLicence on the active form.
        UpdateSelectedForm(dockPanel.ActiveDocumentPane?.ActiveContent)

        Me.Cursor = Cursors.Default
        ' Selection events are accepted only from here on; command-line actions run after the
        ' restored layout is in place.
        blnInitializing = False

        'Check for command line arguments
        PerformCommandLineArguments(My.Application.CommandLineArgs)

    End Sub

    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' While blnClose is True, ContentRemoved closes the main form instead of picking a new
        ' selection; each cancelling path sets it back to False.
        blnClose = True

        If Not e.Cancel Then

            'Save Form Size and Position
            APP_SETTINGS.SaveFormSettings(Me, Me.Name, False, False)
            Me.Hide()

            Dim dictSave As New Dictionary(Of String, Object)
            For Each objContent As IDockContent In dockPanel.Contents
                If TypeOf objContent Is frmDockInterface AndAlso TypeOf objContent Is frmDock Then
                    Dim obj As frmDock = CType(objContent, frmDock)
                    Try
                        ' Each docked form's data is stored under its Key. A duplicate Key makes
                        ' Add throw, and it is handled like any other save failure.
                        dictSave.Add(obj.Key, New frmDock.Data(objContent))
                    Catch ex As Exception
                        ' Button1 is "Cancel": closing stops, the window is shown again, and
                        ' nothing further is saved. Choosing "Close" goes on without this form's
                        ' data.
                        If frmMessage.ShowDialog(Me, "Error saving form data.", frmMessage.enumMessage.typError, "ZendaDor has encountered a problem saving the data on the form '" & CType(objContent, frmDock).Text & "'. If you close ZendaDor your data for this form will be lost." & vbNewLine & vbNewLine & "Do you want to continue closing ZendaDor?", "Cancel", "Close", "", "", False, frmMessage.enumButton.Button1) = frmMessage.enumButton.Button1 Then
                            e.Cancel = True
                            blnClose = False
                            Me.Show()
                            Exit Sub
                        End If
                    End Try
                End If
            Next

            Try

                ' Order: licence data, app settings, custom settings (only when they hold
                ' entries), form data, and then the dock layout that refers to those forms.
                FinaliseLicenceData(Me)

                APP_SETTINGS.Save(CONFIG_APPSETTINGS.FullName)
                If CUSTOM_SETTINGS IsNot Nothing AndAlso CUSTOM_SETTINGS.Data IsNot Nothing AndAlso CUSTOM_SETTINGS.Data.Count > 0 Then CUSTOM_SETTINGS.Save(CONFIG_CUSTOMSETTINGS.FullName)
                SaveToSerialization(CONFIG_APPDATA.FullName, dictSave)
                dockPanel.SaveAsXml(CONFIG_DOCKPANEL.FullName)
            Catch ex As Exception
                If frmMessage.ShowDialog(Me, "Error saving form data.", frmMessage.enumMessage.typError, "ZendaDor has encountered a problem saving your data. If you close ZendaDor your data will be lost." & vbNewLine & vbNewLine & "Do you want to continue closing ZendaDor?", "Cancel", "Close", "", "", False, frmMessage.enumButton.Button1) = frmMessage.enumButton.Button1 Then
                    e.Cancel = True
                    blnClose = False
                    Me.Show()
                Else
                    Try
                        ' When the user closes after a failed save, both the data and the layout
                        ' are deleted, so the next start does not load a half-written pair.
                        CONFIG_APPDATA.Delete()
                        CONFIG_DOCKPANEL.Delete()
                    Catch exx As Exception
                    End Try
                End If
            End Try

        End If

    End Sub

    Private Sub dockPanel_ActiveDocumentChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dockPanel.ActiveDocumentChanged

        ' During startup Shown makes the first selection update itself, so dock events raised
        ' while the layout loads are ignored.
        If blnInitializing Then Exit Sub

        Dim objPanel As DockPanel = CType(sender, DockPanel)
        UpdateSelectedForm(objPanel.ActiveDocumentPane?.ActiveContent)

    End Sub

    ' Under Mono DockPanelSuite tracks no focus, so ActiveDocumentChanged does not follow the tab the
    ' user picks; the pane shows the picked content, whose VisibleChanged runs the same update.
    Private Sub dockPanel_ContentAdded(ByVal sender As Object, ByVal e As WeifenLuo.WinFormsUI.Docking.DockContentEventArgs) Handles dockPanel.ContentAdded
        ' Every added form gets a VisibleChanged handler, which tracks selection when
        ' ActiveDocumentChanged does not.
        AddHandler CType(e.Content, Form).VisibleChanged, AddressOf Content_VisibleChanged
    End Sub

    Private Sub Content_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Only becoming visible counts as a selection; being hidden is ignored.
        If Not CType(sender, Form).Visible Then Exit Sub
        ' A tab of another group, already shown, raises only its tab strip's mouse events.
        RemoveHandler CType(sender, IDockContent).DockHandler.Pane.TabStripControl.MouseUp, AddressOf TabStrip_MouseUp
        ' Removing and then adding the handler leaves the pane's tab strip with one MouseUp
        ' subscription, however often the form becomes visible.
        AddHandler CType(sender, IDockContent).DockHandler.Pane.TabStripControl.MouseUp, AddressOf TabStrip_MouseUp
        ' The selection is recorded even during startup; only the update that follows is held
        ' back.
        objSelectedContent = CType(sender, IDockContent)
        If blnInitializing Then Exit Sub
        UpdateSelectedForm(objSelectedContent)
    End Sub

    Private Sub TabStrip_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
        ' The tab strip's parent must be a DockPane; its active content becomes the selection.
        objSelectedContent = CType(CType(sender, Control).Parent, DockPane).ActiveContent
        UpdateSelectedForm(objSelectedContent)
    End Sub

    Private Sub dockPanel_ContentRemoved(ByVal sender As Object, ByVal e As WeifenLuo.WinFormsUI.Docking.DockContentEventArgs) Handles dockPanel.ContentRemoved
        If blnClose Then
            ' During shutdown any removal calls Close again unless the form is already being
            ' disposed.
            If Not Me.Disposing Then Me.Close()
        ElseIf e.Content Is objSelectedContent Then
            ' The picked tab was closed: the one DockPanelSuite holds active is picked instead.
            objSelectedContent = dockPanel.ActiveDocumentPane?.ActiveContent
            ' The fallback may be Nothing when no document is left, and then the file buttons are
            ' disabled.
            UpdateButtons()
        End If
    End Sub

    Private Sub mnuFile_DropDownOpening(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile.DropDownOpening

        ' File menu items are set each time the menu opens, from the current selection and not
        ' from the toolbar state.
        mnuFileSave.Enabled = (objSelectedContent IsNot Nothing)
        mnuFileRename.Enabled = (objSelectedContent IsNot Nothing)
        mnuFileSaveLayout.Enabled = (objSelectedContent IsNot Nothing) AndAlso (TypeOf objSelectedContent Is frmDock)
        ' Re-open is enabled when the top entry of frmDock.lastClosedTab is not Nothing.
        mnuFileReOpen.Enabled = (frmDock.lastClosedTab.Peek IsNot Nothing)

    End Sub

#End Region

End Class
