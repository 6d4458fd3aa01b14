Imports System.IO
Imports System.Net.Http
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Threading
Imports WeifenLuo.WinFormsUI.Docking

''' <summary>
''' The program's shared state (settings, paths, ITU library objects, databases and module licence
''' status) and the routines that every form uses. Initialisation.Startup fills the fields.
''' </summary>
Partial Public Module Main

#Region "Settings, files and paths"
    Public APP_SETTINGS As New Settings
    Public CUSTOM_SETTINGS As New Settings
    Public LICENCE_SETTINGS As New Settings

    Public CONFIG_APPDATA As FileInfo
    Public CONFIG_DOCKPANEL As FileInfo
    Public CONFIG_APPSETTINGS As FileInfo
    Public CONFIG_CUSTOMSETTINGS As FileInfo
    Public CONFIG_LICENCE As FileInfo

    Public PATH_CONFIG As DirectoryInfo
    Public PATH_USER As DirectoryInfo
    Public PATH_DATA As DirectoryInfo
    Public PATH_SYSTEM As DirectoryInfo
    Public PATH_AP4 As New Dictionary(Of String, FileInfo)
    Public SCHEMAS As New Dictionary(Of String, SQL.Schema)

    Public REPORT_PFD As FileInfo
    Public REPORT_AP8UP As FileInfo
    Public REPORT_AP8DOWN As FileInfo
    Public REPORT_AP8BI As FileInfo
    Public REPORT_AP30BUP As FileInfo
    Public REPORT_AP30BDOWN As FileInfo
    Public REPORT_AP30BAGG As FileInfo
    Public REPORT_CIUP As FileInfo
    Public REPORT_CIDOWN As FileInfo
    Public REPORT_CIBI As FileInfo
    Public REPORT_FREQUENCYTEMPLATES As FileInfo
    Public REPORT_DATABASETEMPLATES As FileInfo
    Public REPORT_ADMINTEMPLATES As FileInfo
    Public IFIC_TEMPLATES As FileInfo
#End Region

#Region "ITU libraries and reference tables"
    Public ITU_IDWM As ITUAPI.IDWM
    Public ITU_GIMS As ITUAPI.GIMS
    Public ITU_APL As ITUAPI.APL
    Public ITU_SHAPEDBEAM As ITUAPI.SHAPEDBEAM

    Public ITU_REFDB_ANT_TYPE As Database.AccessDatabase.LookupTable
    Public ITU_REFDB_ADM As Database.AccessDatabase.LookupTable
    Public ITU_REFDB_STNCLS As Database.AccessDatabase.LookupTable
    Public ITU_REFDB_SAT_ORG As Database.AccessDatabase.LookupTable
    Public ITU_REFDB_OP_AGENCY As Database.AccessDatabase.LookupTable
    Public ITU_REFDB_NATSRV As Database.AccessDatabase.LookupTable
    Public ITU_REFDB_CTRY As Database.AccessDatabase.LookupTable
#End Region

#Region "Databases"
    Public DB_SNLB As Database.SNLPartB
    Public DB_SNLC As Database.SNLPartC
    Public DB_SNL_BIU As Database.SNLBringingIntoUse
    Public DB_SNL_SUS As Database.SNLSuspension
    Public DB_SNL_Res40 As Database.SNLRes40
    Public DB_UCS As Database.UCS
    Public DB_SPACETRACK As Database.SpaceTrack
    Public DB_ART5 As Database.Article5
#End Region

#Region "Licensing"
    ''' <summary>
    ''' Licence state of one module. Only Locking sets it from the licence data; a module is
    ''' available when it is not Locked and its expiry (UTC) has not passed.
    ''' </summary>
    Public Class ModuleStatus
        Public Enum enumStatus As Byte
            Demo
            Locked
            Purchased
        End Enum
        Public Name As String
        ''' <summary>
        ''' A new module starts Locked, so it stays unavailable until the licence data gives it
        ''' another status.
        ''' </summary>
        Public Status As enumStatus = enumStatus.Locked
        ''' <summary>
        ''' Nothing means no time limit, so a Demo or Purchased module without an expiry is always
        ''' available.
        ''' </summary>
        Public Expiry As Date?
        Public FullExpiry As Date?

        Public Sub New(ByVal strName As String)
            Name = strName
        End Sub

        Public Function Available() As Boolean
            If Status = enumStatus.Locked Then Return False
            ' Example: Purchased with an expiry one hour before now gives False, while Demo with
            ' no expiry gives True. The comparison uses UtcNow, so Expiry must hold a UTC time.
            Return Not Expiry.HasValue OrElse Expiry.Value > DateTime.UtcNow
        End Function
    End Class

    ''' <summary>
    ''' Each Name is the text shown for its module, and all twelve objects start Locked with no
    ''' expiry.
    ''' </summary>
    Public MODULE_SNS As New ModuleStatus("SNS Database Browsing")
    Public MODULE_SNL As New ModuleStatus("SNL Database Browsing")
    Public MODULE_SATELLITE As New ModuleStatus("Real World Satellite Information")
    Public MODULE_BEAMV As New ModuleStatus("Beam Viewer")
    Public MODULE_BEAME As New ModuleStatus("Beam Editor")
    Public MODULE_FREQ As New ModuleStatus("Frequency Plotter")
    Public MODULE_ANTENNA As New ModuleStatus("Earth Station Antenna Plotter")
    Public MODULE_PFD As New ModuleStatus("PFD Downlink Analysis")
    Public MODULE_AP8 As New ModuleStatus("Appendix 8 Analysis")
    Public MODULE_AP30B_A4 As New ModuleStatus("Appendix 30B Annex 4 Analysis")
    Public MODULE_CI As New ModuleStatus("C/I Analysis")
    Public MODULE_IFIC As New ModuleStatus("IFIC Processing")

    Public Function Modules() As ModuleStatus()
        ' A new array is built on each call, but it holds the shared module objects, so a change
        ' made through an element changes the module field itself.
        Return {MODULE_SNS, MODULE_SNL, MODULE_SATELLITE, MODULE_BEAMV, MODULE_BEAME, MODULE_FREQ, MODULE_ANTENNA, MODULE_PFD, MODULE_AP8, MODULE_AP30B_A4, MODULE_CI, MODULE_IFIC}
    End Function
#End Region

    ''' <summary>Error codes carried by ErrorHandling.HandledError for web requests.</summary>
    Public Enum HttpError As Integer
        ''' <summary>
        ''' Numbering starts at 1, so the value 0 is not one of these codes.
        ''' </summary>
        FAILED_TO_CONNECT = 1
        USERNAME_PASSWORD_NOT_VALID
        WEBSITE_ADDRESS_NOT_FOUND
        INCORRECT_DATA_FORMAT_RETURNED_FROM_SITE
        NO_DATA_RETURNED_FROM_SITE
    End Enum

    Public Const SUPPORT_EMAIL As String = "support@vendor.example"
    ''' <summary>
    ''' A single client is used for the life of the program by every request made through
    ''' RetrieveHttpResponseMessageAsync.
    ''' </summary>
    Private ReadOnly HTTP_CLIENT As New HttpClient()

#Region "Messages"
    ''' <summary>
    ''' Shows frmMessage and returns the button pressed. strKey names the message for support.
    ''' </summary>
    Public Function MessageBox(ByVal owner As Form, ByVal strKey As String, ByVal strTitle As String, ByVal typ As frmMessage.enumMessage, ByVal strMessage As String,
                               Optional ByVal defButton As frmMessage.enumButton = frmMessage.enumButton.Button1, Optional ByVal btn1 As String = "OK", Optional ByVal btn2 As String = "",
                               Optional ByVal btn3 As String = "", Optional ByVal strCheck As String = "", Optional ByVal blnChecked As Boolean = False) As frmMessage.enumButton
        ' The Using block disposes the dialog form once ShowDialog has returned the pressed
        ' button.
        Using frm As New frmMessage
            Return frm.ShowDialog(owner, strTitle, typ, strMessage, btn1, btn2, btn3, strCheck, blnChecked, defButton)
        End Using
    End Function

    ''' <summary>
    ''' As MessageBox, with a "do not show again" box. Once ticked, the answer given is stored in
    ''' APP_SETTINGS under strKey and returned without showing the message.
    ''' </summary>
    Public Function MessageBoxChkShow(ByVal owner As Form, ByVal strKey As String, ByVal strTitle As String, ByVal typ As frmMessage.enumMessage, ByVal strMessage As String,
                                      ByVal defButton As frmMessage.enumButton, ByVal btn1 As String, ByVal btn2 As String, ByVal btn3 As String) As frmMessage.enumButton
        ' The stored key is the message key with a prefix, so "Main.OpenFile.Error" is kept under
        ' "MessageBox.Main.OpenFile.Error" and cannot clash with other settings.
        Dim strSetting As String = "MessageBox." & strKey
        ' None is the default and means no answer has been remembered, so any other stored value
        ' skips the dialog and is returned at once.
        Dim stored As frmMessage.enumButton = APP_SETTINGS.LoadSetting(Of frmMessage.enumButton)(strSetting, frmMessage.enumButton.None)
        If stored <> frmMessage.enumButton.None Then Return stored
        Using frm As New frmMessage
            Dim result As frmMessage.enumButton = frm.ShowDialog(owner, strTitle, typ, strMessage, btn1, btn2, btn3, "Do not show this message again", False, defButton)
            ' The answer is saved only when the box is ticked and a real button was pressed, so
            ' closing the dialog without a choice never hides the message later.
            If frm.Checked AndAlso result <> frmMessage.enumButton.None Then APP_SETTINGS.SaveSetting(strSetting, result)
            Return result
        End Using
    End Function

    ''' <summary>Opens an e-mail to support in the default mail program.</summary>
    Public Sub ContactSupport(ByVal strSubject As String, ByVal strBody As String)
        ' Subject and body are percent-encoded so spaces, ampersands and line breaks survive in
        ' the mailto query, so "A&B" is sent as "A%26B".
        Dim strMail As String = "mailto:" & SUPPORT_EMAIL & "?subject=" & Uri.EscapeDataString(strSubject) & "&body=" & Uri.EscapeDataString(strBody)
        Try
            Process.Start(strMail)
        Catch ex As Exception
            ' When no mail handler opens, the subject and body are shown in full so the user can
            ' still copy them into an e-mail.
            MessageBox(Nothing, "Main.ContactSupport.NoMail", "Contact Support", frmMessage.enumMessage.typInformation, "No e-mail program could be opened. Please e-mail your request to " & SUPPORT_EMAIL & "." & vbCrLf & vbCrLf & "Subject: " & strSubject & vbCrLf & vbCrLf & strBody)
        End Try
    End Sub
#End Region

#Region "Links, files and forms"
    ''' <summary>Opens a link from a form: inside its dock panel where the options allow.</summary>
    Public Sub OpenLink(ByVal owner As Form, ByVal strLink As String)
        ' Panel stays Nothing for any other form type, and the panel overload then sends the link
        ' to OpenFile.
        Dim panel As DockPanel = Nothing
        If TypeOf owner Is DockContent Then
            panel = CType(owner, DockContent).DockPanel
        ElseIf TypeOf owner Is frmMain Then
            panel = CType(owner, frmMain).dockPanel
        End If
        OpenLink(panel, strLink)
    End Sub

    ''' <summary>
    ''' Web pages and PDF files open in a frmWebBrowser tab when Options.LinkHTTP / LinkPDF are
    ''' set and a dock panel is given; anything else goes to the program the system associates.
    ''' </summary>
    Public Sub OpenLink(ByVal panel As DockPanel, ByVal strLink As String)
        ' Nothing or an empty link is ignored without any message.
        If strLink Is Nothing OrElse strLink = "" Then Return
        Dim blnWeb As Boolean = strLink.StartsWith("http://", StringComparison.OrdinalIgnoreCase) OrElse strLink.StartsWith("https://", StringComparison.OrdinalIgnoreCase)
        Dim blnPDF As Boolean = strLink.EndsWith(".pdf", StringComparison.OrdinalIgnoreCase)
        ' A link ending in .pdf is judged only by LinkPDF, even when it is a web address. So an
        ' https address ending .pdf with LinkPDF off goes to OpenFile even when LinkHTTP is on.
        If panel IsNot Nothing AndAlso ((blnPDF AndAlso Options.LinkPDF) OrElse (blnWeb AndAlso Not blnPDF AndAlso Options.LinkHTTP)) Then
            OpenFormInDockPanel(panel, New frmWebBrowser, New frmWebBrowser.InitObject(strLink))
        Else
            ' Local paths, and links whose option is off or that have no panel, are passed to the
            ' associated program.
            OpenFile(strLink)
        End If
    End Sub

    ''' <summary>Opens a file or address with the program the system associates with it.</summary>
    Public Sub OpenFile(ByVal strPath As String)
        Try
            Process.Start(strPath)
        Catch ex As Exception
            ' Failures from Process.Start, such as a missing file or no associated program, become
            ' an error message rather than an exception to the caller.
            MessageBox(Nothing, "Main.OpenFile.Error", "Unable to Open", frmMessage.enumMessage.typError, "Unable to open '" & strPath & "': " & ex.Message)
        End Try
    End Sub

    ''' <summary>Opens a topic of the help file (Options.HelpLocation).</summary>
    Public Sub OpenHelp(ByVal owner As Form, ByVal strTopic As String)
        Dim strHelp As String = Options.HelpLocation
        ' Only an empty setting is caught here; problems with a set location surface from ShowHelp
        ' below.
        If strHelp Is Nothing OrElse strHelp = "" Then
            MessageBox(owner, "Main.OpenHelp.NotFound", "Help Not Found", frmMessage.enumMessage.typExclamation, "The ZendaDor help file was not found. Please set its location in the options.")
            Return
        End If
        Try
            ' Topic names are page names inside the help file, so topic "Mercator" opens
            ' "Mercator.htm".
            Help.ShowHelp(owner, strHelp, HelpNavigator.Topic, strTopic & ".htm")
        Catch ex As Exception
            ' If the topic cannot be shown, the whole help file is opened with its associated
            ' program instead.
            OpenFile(strHelp)
        End Try
    End Sub

    ''' <summary>Opens the help topic of a database field of the given schema.</summary>
    Public Sub OpenHelp(ByVal owner As Form, ByVal strSchemaKey As String, ByVal objItem As Object)
        Dim strField As String = ""
        ' Only an SQLExpression yields a field name. Any other object leaves the field empty, and
        ' the topic becomes the schema key followed by "_".
        If TypeOf objItem Is SQL.Search.SQLExpression Then strField = CType(objItem, SQL.Search.SQLExpression).Value
        ' Example: schema "SNS" with expression "[grp].[freq_min]" loses its brackets to
        ' "grp.freq_min", then its dot, giving topic "SNS_grp_freq_min".
        OpenHelp(owner, strSchemaKey & "_" & strField.Replace("[", "").Replace("]", "").Replace(".", "_"))
    End Sub

    ''' <summary>Shows a dock form in the panel, then initializes it with objInit.</summary>
    Public Sub OpenFormInDockPanel(ByVal panel As DockPanel, ByVal frm As IDockContent, ByVal objInit As Object)
        ' The form is docked before Initialize runs, so it loads its data already shown. The cast
        ' throws if frm is not a DockContent.
        CType(frm, DockContent).Show(panel)
        ' A form that is not a frmDockInterface gets no initialisation, and objInit is then
        ' ignored.
        If TypeOf frm Is frmDockInterface Then CType(frm, frmDockInterface).Initialize(objInit)
    End Sub

    ''' <summary>Brings the open options tab forward, or opens one on the given page.</summary>
    Public Sub OpenOptions(ByVal panel As DockPanel, ByVal page As frmOptions.enumOption)
        ' A panel keeps at most one options tab; an open one is only activated, and the requested
        ' page is not applied to it.
        For Each content As IDockContent In panel.Contents
            If TypeOf content Is frmOptions Then
                CType(content, frmOptions).Activate()
                Return
            End If
        Next
        OpenFormInDockPanel(panel, New frmOptions, page)
    End Sub

    ''' <summary>
    ''' strPath carries the suggested file name in and the chosen path out, and it changes only when
    ''' the user presses OK.
    ''' </summary>
    Public Function OpenFileDialog(ByRef strPath As String, Optional ByVal strInitialDirectory As String = Nothing, Optional ByVal strTitle As String = "", Optional ByVal strFilter As String = "") As Boolean
        Return ShowFileDialog(New System.Windows.Forms.OpenFileDialog, strPath, strInitialDirectory, strTitle, strFilter)
    End Function

    Public Function SaveFileDialog(ByRef strPath As String, Optional ByVal strInitialDirectory As String = Nothing, Optional ByVal strTitle As String = "", Optional ByVal strFilter As String = "") As Boolean
        Return ShowFileDialog(New System.Windows.Forms.SaveFileDialog, strPath, strInitialDirectory, strTitle, strFilter)
    End Function

    ''' <summary>
    ''' The Using block disposes the dialog passed in, so each call needs a new dialog, as both
    ''' wrappers supply.
    ''' </summary>
    Private Function ShowFileDialog(ByVal dlg As FileDialog, ByRef strPath As String, ByVal strInitialDirectory As String, ByVal strTitle As String, ByVal strFilter As String) As Boolean
        Using dlg
            dlg.Title = strTitle
            dlg.Filter = strFilter
            ' In Visual Basic, comparison with "" treats Nothing as empty, so the optional Nothing
            ' default leaves the dialog's own starting folder.
            If strInitialDirectory <> "" Then dlg.InitialDirectory = strInitialDirectory
            If strPath <> "" Then dlg.FileName = strPath
            If dlg.ShowDialog() = DialogResult.OK Then
                strPath = dlg.FileName
                Return True
            End If
        End Using
        ' Reached on Cancel or any result other than OK, with strPath left as it was given.
        Return False
    End Function

    Public Function BrowseFolderDialog(ByRef strFolder As String, ByVal strDescription As String) As Boolean
        Using dlg As New FolderBrowserDialog
            dlg.Description = strDescription
            ' As with the file dialogs, strFolder is both the starting selection and the result,
            ' and it is changed only on OK.
            If strFolder <> "" Then dlg.SelectedPath = strFolder
            If dlg.ShowDialog() = DialogResult.OK Then
                strFolder = dlg.SelectedPath
                Return True
            End If
        End Using
        Return False
    End Function
#End Region

#Region "Serialization"
    Public Sub SaveToSerialization(ByVal strFile As String, ByVal obj As Object)
        ' FileMode.Create replaces any existing file of that name.
        Using fs As New FileStream(strFile, FileMode.Create)
            Dim formatter As New BinaryFormatter
            formatter.Serialize(fs, obj)
        End Using
    End Sub

    ''' <summary>Reads back an object written by SaveToSerialization. objBinder may be a SerializationBinder.</summary>
    Public Function LoadFromSerialization(ByVal strFile As String, ByVal objBinder As Object) As Object
        Using fs As New FileStream(strFile, FileMode.Open, FileAccess.Read)
            Dim formatter As New BinaryFormatter
            ' Any other objBinder value, Nothing included, leaves the formatter's default type
            ' binding.
            If TypeOf objBinder Is Runtime.Serialization.SerializationBinder Then formatter.Binder = CType(objBinder, Runtime.Serialization.SerializationBinder)
            Return formatter.Deserialize(fs)
        End Using
    End Function
#End Region

#Region "Reports"
    ''' <summary>
    ''' Writes a copy of the .rtf template with every "%%NAME%%" replaced by its value from vars or
    ''' from Options.UserVariables, and returns the output file's path ("" when none was written).
    ''' </summary>
    Public Function ConstructReport(ByVal owner As Form, ByVal strTemplate As String, ByVal vars As Dictionary(Of String, String), Optional ByVal strName As String = "", Optional ByVal objData As Object = Nothing) As String
        Try
            Dim strText As String = File.ReadAllText(strTemplate)
            ' User variables are copied first and vars second, so a name present in both takes its
            ' value from vars.
            Dim all As New Dictionary(Of String, String)
            If Options.UserVariables IsNot Nothing Then
                For Each kvp As KeyValuePair(Of String, String) In Options.UserVariables
                    all(kvp.Key) = kvp.Value
                Next
            End If
            If vars IsNot Nothing Then
                For Each kvp As KeyValuePair(Of String, String) In vars
                    all(kvp.Key) = kvp.Value
                Next
            End If
            For Each kvp As KeyValuePair(Of String, String) In all
                ' Placeholders match the name exactly and case-sensitively; a Nothing value
                ' becomes empty, and a placeholder with no entry stays in the text. Example: vars
                ' "SAT" = "ALPHA" turns "%%SAT%%" into "ALPHA".
                strText = strText.Replace("%%" & kvp.Key & "%%", If(kvp.Value, ""))
            Next
            ' Without a name the template's own base name is used, so "pfd.rtf" gives an output
            ' named from "pfd".
            If strName = "" Then strName = Path.GetFileNameWithoutExtension(strTemplate)
            Dim fiOut As FileInfo = FileOperations.ConstructOutputFileName(strName, "rtf", True, Nothing)
            File.WriteAllText(fiOut.FullName, strText)
            Return fiOut.FullName
        Catch ex As Exception
            ' Any failure reading the template or writing the output ends here, and the "" result
            ' tells the caller that no report exists.
            MessageBox(owner, "Main.ConstructReport.Error", "Unable to Create Report", frmMessage.enumMessage.typError, "The following error occurred creating the report: " & ex.Message)
            Return ""
        End Try
    End Function

    ''' <summary>An RTF picture group (PNG) of the image, shown at the given size in twips. blnDispose disposes the image once read.</summary>
    Public Function ToRTFImageString(ByVal img As Image, ByVal intWidthTwips As Integer, ByVal intHeightTwips As Integer, Optional ByVal blnDispose As Boolean = False) As String
        Dim bytes As Byte()
        Using ms As New MemoryStream
            img.Save(ms, Imaging.ImageFormat.Png)
            bytes = ms.ToArray
        End Using
        Dim sb As New System.Text.StringBuilder
        ' picw and pich give the source size in pixels, and picwgoal and pichgoal give the shown
        ' size in twips at 1440 per inch, so goals of 2880 by 1440 show 2 by 1 inches.
        sb.Append("{\pict\pngblip\picw" & img.Width & "\pich" & img.Height & "\picwgoal" & intWidthTwips & "\pichgoal" & intHeightTwips & " ")
        ' The dispose comes after the PNG bytes, Width and Height have all been read, since a
        ' disposed image can no longer supply them.
        If blnDispose Then img.Dispose()
        For Each b As Byte In bytes
            ' Each byte becomes two lower-case hex digits, the text form RTF picture data takes,
            ' so byte 10 is written "0a".
            sb.Append(b.ToString("x2"))
        Next
        sb.Append("}")
        Return sb.ToString
    End Function
#End Region

#Region "Text helpers"
    Public Function TimeSpanToString(ByVal ts As TimeSpan) As String
        ' Whole days are written separately because the "hh" format holds only the hours part; 1
        ' day, 2 hours, 3 minutes and 4 seconds gives "1d 02:03:04".
        If ts.TotalDays >= 1 Then Return Math.Floor(ts.TotalDays).ToString & "d " & ts.ToString("hh\:mm\:ss")
        Return ts.ToString("hh\:mm\:ss")
    End Function

    Public Function FileLengthToString(ByVal lngBytes As Long) As String
        Dim units As String() = {"bytes", "KB", "MB", "GB", "TB"}
        Dim dbl As Double = lngBytes
        Dim i As Integer = 0
        ' Divides by 1024 until the value is under 1024 or TB is reached, so 1536 becomes 1.5
        ' after one step, giving "1.5 KB".
        While dbl >= 1024 AndAlso i < units.Length - 1
            dbl /= 1024
            i += 1
        End While
        ' Values under 1024 keep the exact integer count, so 500 gives "500 bytes".
        Return If(i = 0, lngBytes.ToString & " bytes", dbl.ToString("0.##") & " " & units(i))
    End Function

    Public Function VersionToString() As String
        Dim v As Version = GetType(Main).Assembly.GetName().Version
        Return v.Major & "." & v.Minor & "." & v.Build
    End Function

    ''' <summary>Full path of an SNL publication PDF given by its path relative to Options.SNLPDFLocation.</summary>
    Public Function ConstructSNLPDFPath(ByVal strRelative As String) As String
        ' Leading slashes are removed because Path.Combine returns a rooted second part alone, so
        ' "\a.pdf" would otherwise drop SNLPDFLocation.
        Return Path.Combine(Options.SNLPDFLocation, strRelative.TrimStart("\"c, "/"c))
    End Function

    Public Function IsMathsExpression(ByVal str As String) As Boolean
        ' Both maths helpers pass straight through to Coordination.Data.CommonRoutines, so forms
        ' can call them without naming that namespace.
        Return Coordination.Data.CommonRoutines.IsMathsExpression(str)
    End Function

    Public Function MathsParse(ByVal str As String) As Double?
        Return Coordination.Data.CommonRoutines.MathsParse(str)
    End Function
#End Region

    ''' <summary>GETs the address; the caller checks the response's status.</summary>
    Public Async Function RetrieveHttpResponseMessageAsync(ByVal strURL As String, ByVal ct As CancellationToken) As Task(Of HttpResponseMessage)
        ' Errors are not caught here: a cancelled token ends the wait with a
        ' TaskCanceledException, and a network failure raises an HttpRequestException to the
        ' caller.
        Return Await HTTP_CLIENT.GetAsync(strURL, ct)
    End Function

End Module
