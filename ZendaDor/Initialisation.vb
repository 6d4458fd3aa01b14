Imports System.IO

Namespace Initialisation
    ''' <summary>
    ''' Sets the program up before the main window opens (paths, settings, licence state, ITU
    ''' libraries, reference tables, schemas, report templates and databases) and shuts it down.
    ''' </summary>
    Public Module Initialisation

        ''' <summary>Runs at launch with the splash shown; False cancels the launch.</summary>
        Public Function Startup(ByVal frm As frmInitialize) As Boolean
            ' The steps run in a fixed order because later ones use what earlier ones set: the
            ' settings objects are assigned before PATH_DATA and PATH_SYSTEM are read from Options
            ' and before the licence is read. Any exception not caught by a step ends up in the
            ' Catch below, which shows the error and returns False so the launch is cancelled.
            Try
                Progress(frm, "Loading Settings...")
                ' The configuration directory sits under the user's roaming application data
                ' folder, and Create does nothing when it already exists.
                PATH_CONFIG = New DirectoryInfo(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "ZendaDor"))
                PATH_CONFIG.Create()
                ' Only the first three files are loaded here; AppData.dat and DockPanel.xml just
                ' get their paths.
                CONFIG_APPSETTINGS = New FileInfo(Path.Combine(PATH_CONFIG.FullName, "AppSettings.dat"))
                CONFIG_CUSTOMSETTINGS = New FileInfo(Path.Combine(PATH_CONFIG.FullName, "CustomSettings.dat"))
                CONFIG_LICENCE = New FileInfo(Path.Combine(PATH_CONFIG.FullName, "Licence.dat"))
                CONFIG_APPDATA = New FileInfo(Path.Combine(PATH_CONFIG.FullName, "AppData.dat"))
                CONFIG_DOCKPANEL = New FileInfo(Path.Combine(PATH_CONFIG.FullName, "DockPanel.xml"))
                ' Each call goes through LoadSettings, so a missing or damaged file gives empty
                ' settings instead of stopping the launch.
                APP_SETTINGS = LoadSettings(CONFIG_APPSETTINGS)
                CUSTOM_SETTINGS = LoadSettings(CONFIG_CUSTOMSETTINGS)
                LICENCE_SETTINGS = LoadSettings(CONFIG_LICENCE)
                ' Options.LicenceData is saved with the change event: write the licence file then.
                AddHandler LICENCE_SETTINGS.SettingsChanged, Sub(sender, e) LICENCE_SETTINGS.Save(CONFIG_LICENCE.FullName)

                ' A DirectoryInfo does not need the directory to exist, which is why
                ' PATH_DATA.Exists is tested before schemas are read.
                PATH_DATA = New DirectoryInfo(Options.PathData)
                PATH_SYSTEM = New DirectoryInfo(Options.PathSystem)

                Progress(frm, "Checking Licence...")
                Locking.ReadLicence()

                Progress(frm, "Loading ITU Libraries...")
                ' The four texts are literals, so the failure reasons are thrown away and launch
                ' goes on without them. Any library whose constructor threw stays Nothing.
                ITUModules("", "", "", "")
                ' This follows ITUModules because the map is built from ITU_IDWM, and the map
                ' stays empty when that library is missing.
                LoadWorldMap()

                Progress(frm, "Loading ITU Reference Data...")
                ' When the reference database file is absent this returns at once, and the lookup
                ' tables keep whatever they held before.
                ReferenceTables()

                Progress(frm, "Loading Database Schemas...")
                ' The dictionary is cleared first so that a repeated start does not keep schemas
                ' whose files have gone.
                SCHEMAS.Clear()
                If PATH_DATA.Exists Then
                    ' Schemas saved by Debug > Database Schema (*.schema), or shipped as text (*.schema.txt).
                    For Each fi As FileInfo In PATH_DATA.GetFiles("*.schema")
                        ' Objects that do not deserialize to SQL.Schema are skipped silently.
                        Dim obj As Object = LoadFromSerialization(fi.FullName, Nothing)
                        If TypeOf obj Is SQL.Schema Then
                            Dim schema As SQL.Schema = CType(obj, SQL.Schema)
                            ' A schema with an empty Key is stored under the file name without its
                            ' extension, so "X.schema" gives "X". An equal key later replaces an
                            ' earlier entry.
                            SCHEMAS(If(schema.Key <> "", schema.Key, Path.GetFileNameWithoutExtension(fi.Name))) = schema
                        End If
                    Next
                    ' This loop runs after the serialized schemas, so a text schema with the same
                    ' key replaces a "*.schema" one.
                    For Each fi As FileInfo In PATH_DATA.GetFiles("*.schema.txt")
                        Try
                            ' LoadSchemaText takes the key from the file name minus ".schema.txt",
                            ' so "X.schema.txt" gives "X". It throws when a FIELDS database cannot
                            ' be read, and the Catch then skips the file.
                            Dim schema As SQL.Schema = LoadSchemaText(fi)
                            SCHEMAS(schema.Key) = schema
                        Catch ex As Exception
                            ' A schema whose database is missing is left out; its databases cannot be browsed.
                        End Try
                    Next
                End If
                ' Empty Appendix 4 export databases, one per schema key: Data\AP4\<key>.mdb.
                PATH_AP4.Clear()
                ' The AP4 directory is optional, and "X.mdb" is stored under the key "X".
                Dim diAP4 As New DirectoryInfo(Path.Combine(PATH_DATA.FullName, "AP4"))
                If diAP4.Exists Then
                    For Each fi As FileInfo In diAP4.GetFiles("*.mdb")
                        PATH_AP4(Path.GetFileNameWithoutExtension(fi.Name)) = fi
                    Next
                End If

                Progress(frm, "Loading User Files...")
                ' The result of the launch is the result of setting up the user directory.
                Return Files_User()
            Catch ex As Exception
                MessageBox(Nothing, "Initialisation.Startup.Error", "ZendaDor Failed to Start", frmMessage.enumMessage.typError, "ZendaDor was unable to start. The following error occurred: " & ex.Message)
                Return False
            End Try
        End Function

        ''' <summary>Runs when the program ends: releases the ITU libraries.</summary>
        Public Sub Close()
            Try
                ' Dispose errors are swallowed so both references are still cleared below. If the
                ' first Dispose throws, the second is skipped.
                If ITU_GIMS IsNot Nothing Then ITU_GIMS.Dispose()
                If ITU_SHAPEDBEAM IsNot Nothing Then ITU_SHAPEDBEAM.Dispose()
            Catch ex As Exception
            End Try
            ITU_GIMS = Nothing
            ITU_SHAPEDBEAM = Nothing
        End Sub

        ''' <summary>
        ''' Creates whichever ITU library objects are not set yet. Each text returns "" or the reason
        ''' its library could not be loaded, in the order APL, GIMS, SHAPEDBEAM, IDWM.
        ''' </summary>
        Public Sub ITUModules(ByRef strAPL As String, ByRef strGIMS As String, ByRef strSHAPEDBEAM As String, ByRef strIDWM As String)
            ' All four are reset first, so a library that is already loaded reports "".
            strAPL = "" : strGIMS = "" : strSHAPEDBEAM = "" : strIDWM = ""
            ' Only missing libraries are created, so repeated calls keep loaded ones and retry the
            ' ones that failed.
            If ITU_APL Is Nothing Then
                Try : CreateAPL() : Catch ex As Exception : strAPL = "ITU APL not available: " & ex.Message : End Try
            End If
            If ITU_GIMS Is Nothing Then
                Try : CreateGIMS() : Catch ex As Exception : strGIMS = "ITU GIMS not available: " & ex.Message : End Try
            End If
            If ITU_SHAPEDBEAM Is Nothing Then
                Try : CreateSHAPEDBEAM() : Catch ex As Exception : strSHAPEDBEAM = "ITU Shaped Beam not available: " & ex.Message : End Try
            End If
            If ITU_IDWM Is Nothing Then
                Try : CreateIDWM() : Catch ex As Exception : strIDWM = "ITU IDWM not available: " & ex.Message : End Try
            End If
        End Sub

        ' Kept apart so that a missing ITU library fails when called, inside ITUModules' Try.
        <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)>
        Private Sub CreateAPL()
            ITU_APL = New ITUAPI.APL()
        End Sub
        <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)>
        Private Sub CreateGIMS()
            ' GIMS and Shaped Beam are both opened on Options.ITUGIMSDefaultDatabase.
            ITU_GIMS = New ITUAPI.GIMS(Options.ITUGIMSDefaultDatabase)
        End Sub
        <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)>
        Private Sub CreateSHAPEDBEAM()
            ITU_SHAPEDBEAM = New ITUAPI.SHAPEDBEAM(Options.ITUGIMSDefaultDatabase)
        End Sub
        <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)>
        Private Sub CreateIDWM()
            ITU_IDWM = New ITUAPI.IDWM()
        End Sub

        ''' <summary>
        ''' Points PATH_USER at the user directory ("Path:User" in CUSTOM_SETTINGS, else
        ''' Options.PathReport) and sets up the files kept there: report templates and databases.
        ''' </summary>
        Public Function Files_User() As Boolean
            Try
                ' The stored value may be a DirectoryInfo or a string. Any other value, or an
                ' empty string, leaves Options.PathReport in use.
                Dim objUser As Object = CUSTOM_SETTINGS.LoadSetting(Of Object)("Path:User", Nothing)
                Dim strUser As String = Options.PathReport
                If TypeOf objUser Is DirectoryInfo Then
                    strUser = CType(objUser, DirectoryInfo).FullName
                ElseIf TypeOf objUser Is String AndAlso CStr(objUser) <> "" Then
                    strUser = CStr(objUser)
                End If
                PATH_USER = New DirectoryInfo(strUser)
                ' Create also makes missing parent directories. A failure goes to the Catch, which
                ' reports it and returns False.
                PATH_USER.Create()

                ' Only paths are set here; the files need not exist yet.
                REPORT_PFD = UserFile("PFD Downlink.rtf")
                REPORT_AP8UP = UserFile("Appendix 8 Uplink.rtf")
                REPORT_AP8DOWN = UserFile("Appendix 8 Downlink.rtf")
                REPORT_AP8BI = UserFile("Appendix 8 Bidirectional.rtf")
                REPORT_AP30BUP = UserFile("Appendix 30B Annex 4 Uplink.rtf")
                REPORT_AP30BDOWN = UserFile("Appendix 30B Annex 4 Downlink.rtf")
                REPORT_AP30BAGG = UserFile("Appendix 30B Annex 4 Aggregate.rtf")
                REPORT_CIUP = UserFile("CI Uplink.rtf")
                REPORT_CIDOWN = UserFile("CI Downlink.rtf")
                REPORT_CIBI = UserFile("CI Bidirectional.rtf")
                REPORT_FREQUENCYTEMPLATES = UserFile("Frequency Templates.dat")
                REPORT_DATABASETEMPLATES = UserFile("Database Templates.dat")
                REPORT_ADMINTEMPLATES = UserFile("Administration Templates.dat")
                IFIC_TEMPLATES = UserFile("IFIC Templates.dat")

                ' These are built after PATH_USER is set.
                DB_SNLB = New Database.SNLPartB()
                DB_SNLC = New Database.SNLPartC()
                DB_SNL_BIU = New Database.SNLBringingIntoUse()
                DB_SNL_SUS = New Database.SNLSuspension()
                DB_SNL_Res40 = New Database.SNLRes40()
                DB_UCS = New Database.UCS()
                DB_SPACETRACK = New Database.SpaceTrack()
                DB_ART5 = New Database.Article5()
                Return True
            Catch ex As Exception
                ' The If covers the case where PATH_USER was never assigned before the failure.
                MessageBox(Nothing, "Initialisation.Files_User.Error", "User Directory", frmMessage.enumMessage.typError, "Unable to set up the user directory '" & If(PATH_USER Is Nothing, "", PATH_USER.FullName) & "': " & ex.Message)
                Return False
            End Try
        End Function

        Private Function UserFile(ByVal strName As String) As FileInfo
            ' This relies on PATH_USER being set, which is why it is only called after PATH_USER
            ' is assigned in Files_User.
            Return New FileInfo(Path.Combine(PATH_USER.FullName, strName))
        End Function

        Private Sub Progress(ByVal frm As frmInitialize, ByVal strMessage As String)
            ' frm may be Nothing, in which case progress is not shown.
            If frm IsNot Nothing Then frm.Progress(strMessage)
        End Sub

        ''' <summary>A settings file of the program's own; a missing or unreadable one gives empty settings.</summary>
        Private Function LoadSettings(ByVal fi As FileInfo) As Settings
            Dim obj As New Settings
            Try
                obj.Load(fi.FullName)
            Catch ex As Exception
                ' A fresh object replaces one that may hold part of a failed load.
                obj = New Settings
            End Try
            Return obj
        End Function

        ''' <summary>The look-up tables of the ITU Space Reference database, when it is there.</summary>
        Private Sub ReferenceTables()
            ' Any failure after this point is swallowed, and lookup tables assigned before it keep
            ' their new values.
            If Not File.Exists(Options.ITUSpaceRefDB) Then Return
            Try
                ' All seven lookup tables are read from this one database object.
                Dim db As New Database.AccessDatabase(Options.ITUSpaceRefDB)
                ITU_REFDB_ANT_TYPE = New Database.AccessDatabase.LookupTable("ant_type", db)
                ITU_REFDB_ADM = New Database.AccessDatabase.LookupTable("adm", db)
                ITU_REFDB_STNCLS = New Database.AccessDatabase.LookupTable("stn_cls", db)
                ITU_REFDB_SAT_ORG = New Database.AccessDatabase.LookupTable("sat_org", db)
                ITU_REFDB_OP_AGENCY = New Database.AccessDatabase.LookupTable("op_agency", db)
                ITU_REFDB_NATSRV = New Database.AccessDatabase.LookupTable("nat_srv", db)
                ITU_REFDB_CTRY = New Database.AccessDatabase.LookupTable("ctry", db)
            Catch ex As Exception
            End Try
        End Sub
    End Module
End Namespace
