Imports System.Net

Namespace Locking
    ''' <summary>
    ''' Module licences. The licence data ("Licence:Data") comes from the vendor's licence server or
    ''' a registration code and must be verified with the vendor's key, which this build does not
    ''' hold; so no licence data is accepted and every module stays Locked.
    ''' </summary>
    Public Module Locking

        ''' <summary>
        ''' These are the recipients for PerformRegistrationEmail and RequestQuote.
        ''' </summary>
        Private Const LICENCE_EMAIL As String = "licence@vendor.example"
        Private Const SALES_EMAIL As String = "sales@vendor.example"

        ''' <summary>Address of the licence server (setting "Licence:Server"), by default on this machine.</summary>
        Public ReadOnly Property LicenceServer As String
            Get
                ' The setting is read on each use, so a change takes effect at the next call.
                Return APP_SETTINGS.LoadSetting(Of String)("Licence:Server", "http://localhost:8731/licence/")
            End Get
        End Property

        ''' <summary>
        ''' Sets each MODULE_* from the stored licence data (Options.LicenceData). Without the key to
        ''' verify that data none of it is accepted, so every module is Locked.
        ''' </summary>
        Public Sub ReadLicence()
            ' Expiry is cleared as well, so SystemSummary shows no "until" date for any module.
            For Each m As ModuleStatus In Modules()
                m.Expiry = Nothing
                m.FullExpiry = Nothing
                m.Status = ModuleStatus.enumStatus.Locked
            Next
        End Sub

        Public Sub InitializeLicenceData(ByVal frm As frmMain)
            ' The machine ID is created once and then kept in the options.
            If Options.LicenceMachineID = "" Then Options.LicenceMachineID = MachineID()
            ReadLicence()
            ' Buttons are refreshed after ReadLicence so they match the new module statuses.
            frm.RefreshButtons()
        End Sub

        Public Sub FinaliseLicenceData(ByVal frm As frmMain)
            ' CONFIG_LICENCE is only set by Initialisation.Startup, so nothing is saved before
            ' startup has run.
            If CONFIG_LICENCE IsNot Nothing Then LICENCE_SETTINGS.Save(CONFIG_LICENCE.FullName)
        End Sub

        ''' <summary>True when any module may be used.</summary>
        Public ReadOnly Property ModuleAvailable As Boolean
            Get
                ' Any returns False when Modules() is empty.
                Return Modules().Any(Function(m) m.Available)
            End Get
        End Property

        Private Function MachineID() As String
            ' The SHA-1 hash of the machine name is 20 bytes, or 40 hex digits once the dashes are
            ' removed, and the first 16 are kept. The same machine name always gives the same ID.
            Return BitConverter.ToString(System.Security.Cryptography.SHA1.Create().ComputeHash(Text.Encoding.UTF8.GetBytes(Environment.MachineName))).Replace("-", "").Substring(0, 16)
        End Function

        Private Function RegistrationDetails() As Specialized.NameValueCollection
            Dim nvc As New Specialized.NameValueCollection
            nvc.Add("username", Options.LicenceUsername)
            nvc.Add("email", Options.LicenceEmail)
            ' An empty text stands for no serial number.
            nvc.Add("sn", If(Options.LicenceSN.HasValue, Options.LicenceSN.Value.ToString, ""))
            ' The licence ID bytes are sent as continuous hex digits.
            nvc.Add("softwareid", BitConverter.ToString(Options.LicenceID).Replace("-", ""))
            nvc.Add("machineid", Options.LicenceMachineID)
            nvc.Add("version", VersionToString())
            Return nvc
        End Function

        ''' <summary>Sends the registration to the licence server and stores the licence it returns.</summary>
        Public Sub PerformRegistrationOnline(ByVal owner As Form)
            Dim strMessage As String
            Try
                Using wc As New WebClient
                    ' UploadValues sends the details as form fields in a POST, and the reply bytes
                    ' are decoded as UTF-8. Setting LicenceData raises the change event that
                    ' Startup hooked up to save the licence file.
                    Dim strData As String = Text.Encoding.UTF8.GetString(wc.UploadValues(LicenceServer, RegistrationDetails()))
                    Options.LicenceData = strData
                    ReadLicence()
                    ' Returning here disposes the WebClient and skips the failure message.
                    If ModuleAvailable Then Return
                    strMessage = "The licence returned by the licence server is not valid."
                End Using
            Catch ex As WebException When TypeOf ex.Response Is HttpWebResponse
                Using sr As New IO.StreamReader(ex.Response.GetResponseStream)
                    strMessage = "The licence server refused the registration: " & sr.ReadToEnd
                End Using
            Catch ex As Exception
                strMessage = "Unable to contact the licence server (" & LicenceServer & "): " & ex.Message
            End Try
            ' Every path except a successful registration ends here.
            MessageBox(owner, "Locking.PerformRegistrationOnline.Failed", "Registration Failed", frmMessage.enumMessage.typExclamation, strMessage)
        End Sub

        ''' <summary>Opens an e-mail requesting a registration code.</summary>
        Public Sub PerformRegistrationEmail(ByVal owner As Form)
            Dim nvc As Specialized.NameValueCollection = RegistrationDetails()
            ' The body has one "key: value" line per registration detail, joined with CRLF.
            Dim strBody As String = String.Join(vbCrLf, nvc.AllKeys.Select(Function(k) k & ": " & nvc(k)))
            SendMail(LICENCE_EMAIL, "ZendaDor Registration Request", strBody)
        End Sub

        Public Sub RequestQuote()
            SendMail(SALES_EMAIL, "ZendaDor Quotation Request", "<Please list the modules you would like a quotation for>" & vbCrLf & vbCrLf & "Name: " & Options.LicenceUsername & vbCrLf & "Email: " & Options.LicenceEmail)
        End Sub

        Private Sub SendMail(ByVal strTo As String, ByVal strSubject As String, ByVal strBody As String)
            Try
                ' Subject and body are percent-escaped so spaces, line breaks and "&" cannot break
                ' the mailto URI. If no handler opens, the text is shown to be sent by hand.
                Process.Start("mailto:" & strTo & "?subject=" & Uri.EscapeDataString(strSubject) & "&body=" & Uri.EscapeDataString(strBody))
            Catch ex As Exception
                MessageBox(Nothing, "Locking.SendMail.NoMail", strSubject, frmMessage.enumMessage.typInformation, "No e-mail program could be opened. Please e-mail the following to " & strTo & ":" & vbCrLf & vbCrLf & strBody)
            End Try
        End Sub

        ''' <summary>Lines describing the program, the system and the licence, for support.</summary>
        Public Function SystemSummary() As List(Of String)
            Dim lst As New List(Of String)
            lst.Add("ZendaDor " & VersionToString())
            lst.Add("Operating System: " & Environment.OSVersion.ToString & If(Environment.Is64BitOperatingSystem, " (64-bit)", " (32-bit)"))
            lst.Add("Runtime: " & Environment.Version.ToString & If(Type.GetType("Mono.Runtime") IsNot Nothing, " (Mono)", ""))
            lst.Add("Process: " & If(Environment.Is64BitProcess, "64-bit", "32-bit"))
            lst.Add("Culture: " & Globalization.CultureInfo.CurrentCulture.Name)
            lst.Add("Executable: " & Application.ExecutablePath)
            lst.Add("User Directory: " & If(PATH_USER Is Nothing, "", PATH_USER.FullName))
            lst.Add("Data Directory: " & If(PATH_DATA Is Nothing, "", PATH_DATA.FullName))
            lst.Add("ITU APL: " & If(ITU_APL Is Nothing, "not loaded", "loaded"))
            lst.Add("ITU GIMS: " & If(ITU_GIMS Is Nothing, "not loaded", "loaded"))
            lst.Add("ITU Shaped Beam: " & If(ITU_SHAPEDBEAM Is Nothing, "not loaded", "loaded"))
            lst.Add("ITU IDWM: " & If(ITU_IDWM Is Nothing, "not loaded", "loaded"))
            lst.Add("Licence Username: " & Options.LicenceUsername)
            lst.Add("Licence Email: " & Options.LicenceEmail)
            lst.Add("Licence Machine ID: " & Options.LicenceMachineID)
            For Each m As ModuleStatus In Modules()
                ' An expiry date is written as day, full month name and four-digit year in the
                ' current culture.
                lst.Add("Module " & m.Name & ": " & m.Status.ToString & If(m.Expiry.HasValue, " until " & m.Expiry.Value.ToString("dd MMMM yyyy"), "") & If(m.Available, "", " (unavailable)"))
            Next
            Return lst
        End Function
    End Module
End Namespace
