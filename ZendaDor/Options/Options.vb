Imports ZendaDor.Main

Namespace Options
''' <summary>
''' Each property reads or writes one key in APP_SETTINGS and returns the given default when the key
''' is absent. Renaming a key string orphans values already saved under it.
''' </summary>
Public Module Options
    ''' <summary>
    ''' The default ends in a directory separator because "Data\" keeps its trailing backslash
    ''' through IO.Path.Combine, so with a startup folder of C:\App it reads C:\App\Data\. Once any
    ''' value is saved, that value is returned instead, whatever form it takes.
    ''' </summary>
    Public Property PathData As String
        Get
            Return APP_SETTINGS.LoadSetting(Of String)("Path:Data", IO.Path.Combine(Application.StartupPath, "Data\"))
        End Get
        Set(ByVal value As String)
            ' The value is saved exactly as given, with no check that the folder exists and no
            ' trailing separator added, so a path saved without a backslash comes back without
            ' one.
            APP_SETTINGS.SaveSetting("Path:Data", value)
        End Set
    End Property
    Public Property PathReport As String
        Get
            ' The stored key is "Path:User", not one matching the property name. Keep it so
            ' existing settings still load.
            Return APP_SETTINGS.LoadSetting(Of String)("Path:User", IO.Path.Combine(Application.StartupPath, "Report Templates\"))
        End Get
        Set(ByVal value As String)
            APP_SETTINGS.SaveSetting("Path:User", value)
        End Set
    End Property
    Public Property PathSystem As String
        Get
            ' The default follows the same pattern as PathData, for example C:\App\System\ with a
            ' startup folder of C:\App, and it is rebuilt from Application.StartupPath on each
            ' read.
            Return APP_SETTINGS.LoadSetting(Of String)("Path:System", IO.Path.Combine(Application.StartupPath, "System\"))
        End Get
        Set(ByVal value As String)
            APP_SETTINGS.SaveSetting("Path:System", value)
        End Set
    End Property
    ''' <summary>
    ''' The property has no setter, so the first read of LicenceID is the only place in this module
    ''' that writes the Licence:SoftwareID key.
    ''' </summary>
    Public ReadOnly Property LicenceID As Byte()
        Get
            ' The ID is generated once: four random bytes are saved on first read, so later reads
            ' return the same ID.
            Dim bytaData As Byte() = APP_SETTINGS.LoadSetting(Of Byte())("Licence:SoftwareID", Nothing)
            ' Only a missing value triggers generation. A stored array of any length, including an
            ' empty one, is returned unchanged.
            If bytaData Is Nothing Then
                Dim rand As New Random
                ' The four-element array fixes the ID length at four bytes. NextBytes then
                ' overwrites every element, so the zeros never survive.
                bytaData = New Byte() {0, 0, 0, 0}
                rand.NextBytes(bytaData)
                ' The bytes are saved before they are returned. Without this step every read would
                ' produce a different random ID.
                APP_SETTINGS.SaveSetting("Licence:SoftwareID", bytaData)
                Return bytaData
            Else
                Return bytaData
            End If
        End Get
    End Property
    Public Property LicenceMachineID As String
        Get
            ' The empty string is the "not set" value for MachineID, Username and Email, so
            ' callers cannot tell an unset key from one deliberately saved as "".
            Return APP_SETTINGS.LoadSetting(Of String)("Licence:MachineID", "")
        End Get
        Set(ByVal value As String)
            APP_SETTINGS.SaveSetting("Licence:MachineID", value)
        End Set
    End Property
    Public Property LicenceUsername As String
        Get
            Return APP_SETTINGS.LoadSetting(Of String)("Licence:Username", "")
        End Get
        Set(ByVal value As String)
            APP_SETTINGS.SaveSetting("Licence:Username", value)
        End Set
    End Property
    Public Property LicenceEmail As String
        Get
            Return APP_SETTINGS.LoadSetting(Of String)("Licence:Email", "")
        End Get
        Set(ByVal value As String)
            APP_SETTINGS.SaveSetting("Licence:Email", value)
        End Set
    End Property
    ''' <summary>
    ''' Because the property is Integer?, an unset serial number differs from a stored 0.
    ''' </summary>
    Public Property LicenceSN As Integer?
        Get
            ' Returns Nothing when no serial number has been stored.
            Return APP_SETTINGS.LoadSetting(Of Integer?)("Licence:SN", Nothing)
        End Get
        Set(ByVal value As Integer?)
            APP_SETTINGS.SaveSetting("Licence:SN", value)
        End Set
    End Property
    Public Property LicenceMethod As Byte
        Get
            ' The Integer literal 0 is converted to Byte for the default, so an unset method reads
            ' as 0, and stored values are limited to the Byte range of 0 to 255.
            Return APP_SETTINGS.LoadSetting(Of Byte)("Licence:Method", 0)
        End Get
        Set(ByVal value As Byte)
            APP_SETTINGS.SaveSetting("Licence:Method", value)
        End Set
    End Property
    Public Property LicenceData As String
        Get
            ' Licence data is kept in LICENCE_SETTINGS rather than APP_SETTINGS, unlike the other
            ' licence keys.
            Return LICENCE_SETTINGS.LoadSetting(Of String)("Licence:Data", "")
        End Get
        Set(ByVal value As String)
            ' This is the only setter in the module that passes a third argument, True, to
            ' SaveSetting. Every other property uses the two-argument form.
            LICENCE_SETTINGS.SaveSetting("Licence:Data", value, True)
        End Set
    End Property
    ''' <summary>
    ''' The priority and RR-conformity options of all three analyses default to on; AP8 polarisation
    ''' defaults to off.
    ''' </summary>
    Public Property AnalysisAP8UsePriority As Boolean
        Get
            Return APP_SETTINGS.LoadSetting(Of Boolean)("Analysis:AP8:UsePriority", True)
        End Get
        Set(ByVal value As Boolean)
            APP_SETTINGS.SaveSetting("Analysis:AP8:UsePriority", value)
        End Set
    End Property
    Public Property AnalysisAP8CheckConformityRR As Boolean
        Get
            Return APP_SETTINGS.LoadSetting(Of Boolean)("Analysis:AP8:CheckConformityRR", True)
        End Get
        Set(ByVal value As Boolean)
            APP_SETTINGS.SaveSetting("Analysis:AP8:CheckConformityRR", value)
        End Set
    End Property
    Public Property AnalysisAP8UsePolarisation As Boolean
        Get
            Return APP_SETTINGS.LoadSetting(Of Boolean)("Analysis:AP8:UsePolarisation", False)
        End Get
        Set(ByVal value As Boolean)
            APP_SETTINGS.SaveSetting("Analysis:AP8:UsePolarisation", value)
        End Set
    End Property
    Public Property AnalysisAP8ResultType As ZendaDor.Coordination.Appendix8.enumResultType
        Get
            ' The enum default is typDeltaToverT. A stored value comes back as whatever enum
            ' member LoadSetting produces for that key.
            Return APP_SETTINGS.LoadSetting(Of ZendaDor.Coordination.Appendix8.enumResultType)("Analysis:AP8:ResultType", ZendaDor.Coordination.Appendix8.enumResultType.typDeltaToverT)
        End Get
        Set(ByVal value As ZendaDor.Coordination.Appendix8.enumResultType)
            APP_SETTINGS.SaveSetting("Analysis:AP8:ResultType", value)
        End Set
    End Property
    Public Property AnalysisAP30B_A4UsePriority As Boolean
        Get
            Return APP_SETTINGS.LoadSetting(Of Boolean)("Analysis:AP30B_A4:UsePriority", True)
        End Get
        Set(ByVal value As Boolean)
            APP_SETTINGS.SaveSetting("Analysis:AP30B_A4:UsePriority", value)
        End Set
    End Property
    Public Property AnalysisAP30B_A4CheckConformityRR As Boolean
        Get
            Return APP_SETTINGS.LoadSetting(Of Boolean)("Analysis:AP30B_A4:CheckConformityRR", True)
        End Get
        Set(ByVal value As Boolean)
            APP_SETTINGS.SaveSetting("Analysis:AP30B_A4:CheckConformityRR", value)
        End Set
    End Property
    ''' <summary>
    ''' The summary above covers only priority and conformity, but CR355ROP also defaults to on.
    ''' </summary>
    Public Property AnalysisAP30B_A4UseCR355ROP As Boolean
        Get
            Return APP_SETTINGS.LoadSetting(Of Boolean)("Analysis:AP30B_A4:UseCR355ROP", True)
        End Get
        Set(ByVal value As Boolean)
            APP_SETTINGS.SaveSetting("Analysis:AP30B_A4:UseCR355ROP", value)
        End Set
    End Property
    Public Property AnalysisCIUsePriority As Boolean
        Get
            Return APP_SETTINGS.LoadSetting(Of Boolean)("Analysis:CI:UsePriority", True)
        End Get
        Set(ByVal value As Boolean)
            APP_SETTINGS.SaveSetting("Analysis:CI:UsePriority", value)
        End Set
    End Property
    Public Property AnalysisCICheckConformityRR As Boolean
        Get
            Return APP_SETTINGS.LoadSetting(Of Boolean)("Analysis:CI:CheckConformityRR", True)
        End Get
        Set(ByVal value As Boolean)
            APP_SETTINGS.SaveSetting("Analysis:CI:CheckConformityRR", value)
        End Set
    End Property
    Public Property AnalysisCIUseAssMaxBWOnly As Boolean
        Get
            ' UseAssMaxBWOnly also defaults to True, so every CI boolean option in this module
            ' starts switched on.
            Return APP_SETTINGS.LoadSetting(Of Boolean)("Analysis:CI:UseAssMaxBWOnly", True)
        End Get
        Set(ByVal value As Boolean)
            APP_SETTINGS.SaveSetting("Analysis:CI:UseAssMaxBWOnly", value)
        End Set
    End Property
    Public Property AnalysisCIResultType As ZendaDor.Coordination.CI.enumResultType
        Get
            ' The CI result type defaults to typMargin, while the AP8 result type defaults to
            ' typDeltaToverT.
            Return APP_SETTINGS.LoadSetting(Of ZendaDor.Coordination.CI.enumResultType)("Analysis:CI:ResultType", ZendaDor.Coordination.CI.enumResultType.typMargin)
        End Get
        Set(ByVal value As ZendaDor.Coordination.CI.enumResultType)
            APP_SETTINGS.SaveSetting("Analysis:CI:ResultType", value)
        End Set
    End Property
    Public Property UserVariables As Dictionary(Of String, String)
        Get
            ' DefaultUserVariables runs on every read, even when a stored dictionary exists.
            Return APP_SETTINGS.LoadSetting(Of Dictionary(Of String, String))("Report:UserVariables", DefaultUserVariables)
        End Get
        Set(ByVal value As Dictionary(Of String, String))
            ' The whole dictionary is saved under one key, so this setter replaces all user
            ' variables at once. Individual entries cannot be saved separately.
            APP_SETTINGS.SaveSetting("Report:UserVariables", value)
        End Set
    End Property
    ''' <summary>
    ''' Seed variables for reports. Values come from the running environment, so they differ per
    ''' user, machine and install location.
    ''' </summary>
    Public Function DefaultUserVariables() As Dictionary(Of String, String)
        ' Dictionary.Add throws on a duplicate key, so each of the four keys must stay unique. The
        ' keys are uppercase and case-sensitive under the default comparer.
        Dim dict As New Dictionary(Of String, String)
        dict.Add("USERNAME", Environment.UserName)
        dict.Add("MACHINENAME", Environment.MachineName)
        ' OSVersion.ToString returns the platform name and version together as one string, not a
        ' bare version number.
        dict.Add("OSVERSION", Environment.OSVersion.ToString)
        ' ExecutablePath includes the executable's file name. Application.StartupPath, used
        ' elsewhere in this module, is only the folder.
        dict.Add("EXECUTABLEPATH", Application.ExecutablePath)
        Return dict
    End Function
    Public Property GridResolution As ServiceArea_SpaceStation.GridResolution
        Get
            ' When nothing is stored, the grid resolution defaults to Medium.
            Return APP_SETTINGS.LoadSetting(Of ServiceArea_SpaceStation.GridResolution)("Grid:Resolution", ServiceArea_SpaceStation.GridResolution.Medium)
        End Get
        Set(ByVal value As ServiceArea_SpaceStation.GridResolution)
            APP_SETTINGS.SaveSetting("Grid:Resolution", value)
        End Set
    End Property
    Public Property OutputFiles As String
        Get
            ' The fallback is a folder named after the product inside the user's Documents folder.
            Dim strDefault As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), Application.ProductName)
            ' An empty string means "not set" here and sends the getter to the Documents fallback.
            Dim strPath As String = APP_SETTINGS.LoadSetting(Of String)("General:OutputFiles", "")
            ' A stored path is used only if the directory still exists. Otherwise the default
            ' applies, and the stored value is left unchanged.
            If strPath <> "" AndAlso (New IO.DirectoryInfo(strPath)).Exists Then
                Return strPath
            Else
                ' The default folder is created on demand. Only UnauthorizedAccessException is
                ' caught, giving an empty string; other IO errors reach the caller.
                Try
                    ' CreateDirectory also creates any missing parent folders. The Exists check
                    ' only skips the call when the folder is already there.
                    If Not (New System.IO.DirectoryInfo(strDefault)).Exists Then
                        System.IO.Directory.CreateDirectory(strDefault)
                    End If
                    ' The default folder is returned whenever the stored path is empty or missing
                    ' on disk, even though the stored key still holds the old path.
                    Return strDefault
                Catch ex As UnauthorizedAccessException
                    ' An empty string here means the default folder could not be reached or
                    ' created. It is the same value as an unset key, so callers should treat "" as
                    ' "no output folder".
                    Return ""
                End Try
            End If
        End Get
        Set(ByVal value As String)
            ' The setter does not check that the directory exists. A missing folder is still saved
            ' and is simply skipped at read time in favour of the default.
            APP_SETTINGS.SaveSetting("General:OutputFiles", value)
        End Set
    End Property
    Public Property LinkHTTP As Boolean
        Get
            ' Both link options, HTTP here and PDF below, default to True.
            Return APP_SETTINGS.LoadSetting(Of Boolean)("General:LinkHTTP", True)
        End Get
        Set(ByVal value As Boolean)
            APP_SETTINGS.SaveSetting("General:LinkHTTP", value)
        End Set
    End Property
    Public Property LinkPDF As Boolean
        Get
            Return APP_SETTINGS.LoadSetting(Of Boolean)("General:LinkPDF", True)
        End Get
        Set(ByVal value As Boolean)
            APP_SETTINGS.SaveSetting("General:LinkPDF", value)
        End Set
    End Property
    Public Property ITUSpaceRefDB As String
        Get
            ' The default is a fixed absolute path, returned without checking that the file
            ' exists.
            Return APP_SETTINGS.LoadSetting(Of String)("General:ITUSpaceRefDBLocation", "C:\BR_SOFT\RefData\SpaceRefdb.mdb")
        End Get
        Set(ByVal value As String)
            APP_SETTINGS.SaveSetting("General:ITUSpaceRefDBLocation", value)
        End Set
    End Property
    Public Property ITUGIMSDefaultDatabase As String
        Get
            ' The default is built from PATH_DATA on every read, so PATH_DATA must be set before
            ' this getter is used.
            Dim strDefault As String = IO.Path.Combine(PATH_DATA.FullName, "grefdb_sample.mdb")
            ' Unlike HelpLocation, a stored database path is returned without any check that the
            ' file exists.
            Return APP_SETTINGS.LoadSetting(Of String)("General:ITUGIMSDefaultDatabase", strDefault)
        End Get
        Set(ByVal value As String)
            APP_SETTINGS.SaveSetting("General:ITUGIMSDefaultDatabase", value)
        End Set
    End Property
    Public Property HelpLocation As String
        Get
            ' The fallback help file is expected in the startup folder, under the fixed file name
            ' given here.
            Dim strDefault As String = IO.Path.Combine(Application.StartupPath, "ZendaDor Help.chm")
            Dim strPath As String = APP_SETTINGS.LoadSetting(Of String)("General:HelpLocation", "")
            ' Lookup order is the stored file if it exists, then the help file beside the
            ' executable, else Nothing, which callers must handle.
            If strPath <> "" AndAlso (New IO.FileInfo(strPath)).Exists Then
                Return strPath
            ElseIf (New IO.FileInfo(strDefault)).Exists Then
                Return strDefault
            Else
                ' Nothing is returned only when neither the stored path nor the default file
                ' exists on disk.
                Return Nothing
            End If
        End Get
        Set(ByVal value As String)
            ' Any path can be saved. A stored path that no longer exists is ignored at read time
            ' rather than cleared.
            APP_SETTINGS.SaveSetting("General:HelpLocation", value)
        End Set
    End Property
    Public Property SRSDBLocation As String
        Get
            ' The Browse locations default to "" and have no fallback of their own.
            ' LookupSRSDBLocation adds one for SRS only.
            Return APP_SETTINGS.LoadSetting(Of String)("Browse:SRSDBLocation", "")
        End Get
        Set(ByVal value As String)
            APP_SETTINGS.SaveSetting("Browse:SRSDBLocation", value)
        End Set
    End Property
    ''' <summary>
    ''' This is the SRS lookup used in place of the raw property, and it depends on PATH_DATA being
    ''' set first. For example, a stored "D:\SRS" is returned as it is, with no existence check,
    ''' while an empty setting yields PATH_DATA.FullName.
    ''' </summary>
    Public Function LookupSRSDBLocation() As String
        Dim strPath As String = SRSDBLocation
        ' VB string comparison treats Nothing as "", so both an unset and an empty location fall
        ' back to the data folder.
        If strPath = "" Then strPath = PATH_DATA.FullName
        Return strPath
    End Function
    Public Property IFICDBLocation As String
        Get
            ' Like SRS, the IFIC, SPS and AP30B locations default to empty strings, but this
            ' module gives them no lookup function with a data-folder fallback.
            Return APP_SETTINGS.LoadSetting(Of String)("Browse:IFICDBLocation", "")
        End Get
        Set(ByVal value As String)
            APP_SETTINGS.SaveSetting("Browse:IFICDBLocation", value)
        End Set
    End Property
    Public Property SPSDBLocation As String
        Get
            Return APP_SETTINGS.LoadSetting(Of String)("Browse:SPSDBLocation", "")
        End Get
        Set(ByVal value As String)
            APP_SETTINGS.SaveSetting("Browse:SPSDBLocation", value)
        End Set
    End Property
    Public Property AP30BDBLocation As String
        Get
            Return APP_SETTINGS.LoadSetting(Of String)("Browse:AP30BDBLocation", "")
        End Get
        Set(ByVal value As String)
            APP_SETTINGS.SaveSetting("Browse:AP30BDBLocation", value)
        End Set
    End Property
    Public Property SNLPartBLocation As String
        Get
            ' An empty string means that no SNL Part B location has been chosen yet.
            Return APP_SETTINGS.LoadSetting(Of String)("Browse:SNLPartBLocation", "")
        End Get
        Set(ByVal value As String)
            APP_SETTINGS.SaveSetting("Browse:SNLPartBLocation", value)
        End Set
    End Property
    Public Property SNLPDFLocation As String
        Get
            ' The stored key is "Browse:PDFLocation", without the SNL prefix of the property name.
            ' Changing it would orphan values already saved.
            Return APP_SETTINGS.LoadSetting(Of String)("Browse:PDFLocation", "")
        End Get
        Set(ByVal value As String)
            APP_SETTINGS.SaveSetting("Browse:PDFLocation", value)
        End Set
    End Property
    Public Property SNLPartBDate As Date?
        Get
            ' Returns Nothing until a date has been stored.
            Return APP_SETTINGS.LoadSetting(Of Date?)("Browse:SNLPartBDate", Nothing)
        End Get
        Set(ByVal value As Date?)
            APP_SETTINGS.SaveSetting("Browse:SNLPartBDate", value)
        End Set
    End Property
    Public Property SpaceTrackUsername As String
        Get
            ' The Space-Track username and password both default to empty strings and are read and
            ' written through the same APP_SETTINGS calls as the other Browse strings.
            Return APP_SETTINGS.LoadSetting(Of String)("Browse:SpaceTrackUsername", "")
        End Get
        Set(ByVal value As String)
            APP_SETTINGS.SaveSetting("Browse:SpaceTrackUsername", value)
        End Set
    End Property
    Public Property SpaceTrackPassword As String
        Get
            Return APP_SETTINGS.LoadSetting(Of String)("Browse:SpaceTrackPassword", "")
        End Get
        Set(ByVal value As String)
            APP_SETTINGS.SaveSetting("Browse:SpaceTrackPassword", value)
        End Set
    End Property
    Public Property SpaceTrackAddress As String
        Get
            ' The three web address defaults each end in a slash, and any saved value replaces
            ' them as it stands.
            Return APP_SETTINGS.LoadSetting(Of String)("Browse:SpaceTrackAddress", "https://www.space-track.org/")
        End Get
        Set(ByVal value As String)
            APP_SETTINGS.SaveSetting("Browse:SpaceTrackAddress", value)
        End Set
    End Property
    Public Property ITUAddress As String
        Get
            Return APP_SETTINGS.LoadSetting(Of String)("Browse:ITUAddress", "https://www.itu.int/")
        End Get
        Set(ByVal value As String)
            APP_SETTINGS.SaveSetting("Browse:ITUAddress", value)
        End Set
    End Property
    Public Property UCSAddress As String
        Get
            Return APP_SETTINGS.LoadSetting(Of String)("Browse:UCSAddress", "https://www.ucsusa.org/")
        End Get
        Set(ByVal value As String)
            APP_SETTINGS.SaveSetting("Browse:UCSAddress", value)
        End Set
    End Property
    Public Property FreqIgnoreGap As Int64
        Get
            ' The Integer literal 0 widens to Int64 for the default, so an unset gap reads as 0.
            Return APP_SETTINGS.LoadSetting(Of Int64)("Report:FreqIgnoreGap", 0)
        End Get
        Set(ByVal value As Int64)
            APP_SETTINGS.SaveSetting("Report:FreqIgnoreGap", value)
        End Set
    End Property
    Public Property FreqBands As FrequencyBands
        Get
            ' The default bands are rebuilt on every read, even when a stored set exists.
            Return APP_SETTINGS.LoadSetting(Of FrequencyBands)("Report:FreqBands", DefaultFreqBands)
        End Get
        Set(ByVal value As FrequencyBands)
            ' The whole FrequencyBands object is saved under one key. Editing a band list read
            ' from the getter does not write anything back until the property is assigned.
            APP_SETTINGS.SaveSetting("Report:FreqBands", value)
        End Set
    End Property
    ''' <summary>
    ''' Bounds are in Hz, and each band starts where the previous one ends, covering 0 to 275 GHz
    ''' without gaps. The ^ operator yields Double, so 1.98 * 10 ^ 9 gives 1,980,000,000.
    ''' </summary>
    Public Function DefaultFreqBands() As FrequencyBands
        ' Bands.Add is called straight after construction, so the FrequencyBands constructor must
        ' leave Bands ready to use.
        Dim result As New FrequencyBands()
        ' For example, 225 * 10 ^ 6 gives the Double 225,000,000, which is the upper bound of this
        ' band and the lower bound of the next.
        result.Bands.Add(New FrequencyBands.Band("VLF-VHF", 0, 225 * 10 ^ 6))
        result.Bands.Add(New FrequencyBands.Band("P-Band", 225 * 10 ^ 6, 1 * 10 ^ 9))
        result.Bands.Add(New FrequencyBands.Band("L-Band", 1 * 10 ^ 9, 1.98 * 10 ^ 9))
        result.Bands.Add(New FrequencyBands.Band("S-Band", 1.98 * 10 ^ 9, 3.3 * 10 ^ 9))
        result.Bands.Add(New FrequencyBands.Band("C-Band", 3.3 * 10 ^ 9, 7.05 * 10 ^ 9))
        result.Bands.Add(New FrequencyBands.Band("X-Band", 7.05 * 10 ^ 9, 10 * 10 ^ 9))
        result.Bands.Add(New FrequencyBands.Band("Ku-Band", 10 * 10 ^ 9, 16 * 10 ^ 9))
        result.Bands.Add(New FrequencyBands.Band("Ka-Band", 16 * 10 ^ 9, 36 * 10 ^ 9))
        result.Bands.Add(New FrequencyBands.Band("V-Band", 36 * 10 ^ 9, 52 * 10 ^ 9))
        result.Bands.Add(New FrequencyBands.Band("W-Band", 52 * 10 ^ 9, 86 * 10 ^ 9))
        ' The upper bound, 275 * 10 ^ 9, is 275,000,000,000 and lies beyond the Int32 range.
        ' Because ^ produces a Double, the expression avoids the overflow that multiplying Integer
        ' literals would cause.
        result.Bands.Add(New FrequencyBands.Band("EHF", 86 * 10 ^ 9, 275 * 10 ^ 9))
        Return result
    End Function
    Public Property IFICProcessingAutoStart As Boolean
        Get
            ' IFIC processing auto start defaults to on when no value is stored.
            Return APP_SETTINGS.LoadSetting(Of Boolean)("IFICProcessing:AutoStart", True)
        End Get
        Set(ByVal value As Boolean)
            APP_SETTINGS.SaveSetting("IFICProcessing:AutoStart", value)
        End Set
    End Property
    Public Property IFICProcessingDefaultOptions As Dictionary(Of String, Boolean)
        Get
            ' When nothing is stored, a new empty dictionary is returned, so edits to it persist
            ' only after assigning the property back.
            Return APP_SETTINGS.LoadSetting(Of Dictionary(Of String, Boolean))("IFICProcessing:DefaultOptions", New Dictionary(Of String, Boolean))
        End Get
        Set(ByVal value As Dictionary(Of String, Boolean))
            ' The dictionary is saved whole under a single key, so saving it replaces every stored
            ' option flag.
            APP_SETTINGS.SaveSetting("IFICProcessing:DefaultOptions", value)
        End Set
    End Property
    Public Property WorldMapDensity As Byte
        Get
            ' The value is a Byte, so it is limited to 0 to 255; the default is 20.
            Return APP_SETTINGS.LoadSetting(Of Byte)("WorldMap:Density", 20)
        End Get
        Set(ByVal value As Byte)
            APP_SETTINGS.SaveSetting("WorldMap:Density", value)
        End Set
    End Property
    ''' <summary>
    ''' Plot defaults are: gain contours red at width 1, included service area orange at 2, excluded
    ''' service area black at 2, test points black at 2.
    ''' </summary>
    Public Property BeamGainContourColor As System.Drawing.Color
        Get
            ' The colour is loaded and saved as a System.Drawing.Color through the generic setting
            ' calls, with Red as the default.
            Return APP_SETTINGS.LoadSetting(Of System.Drawing.Color)("BeamPlotter:GainContourColour", Drawing.Color.Red)
        End Get
        Set(ByVal value As System.Drawing.Color)
            APP_SETTINGS.SaveSetting("BeamPlotter:GainContourColour", value)
        End Set
    End Property
    Public Property BeamGainContourWidth As Single
        Get
            ' The widths are Single, so fractional values can be stored. The Integer literals 1
            ' and 2 used as defaults widen to Single.
            Return APP_SETTINGS.LoadSetting(Of Single)("BeamPlotter:GainContourWidth", 1)
        End Get
        Set(ByVal value As Single)
            APP_SETTINGS.SaveSetting("BeamPlotter:GainContourWidth", value)
        End Set
    End Property
    Public Property BeamServiceAreaIncColor As System.Drawing.Color
        Get
            Return APP_SETTINGS.LoadSetting(Of System.Drawing.Color)("BeamPlotter:ServiceAreaIncColour", Drawing.Color.Orange)
        End Get
        Set(ByVal value As System.Drawing.Color)
            APP_SETTINGS.SaveSetting("BeamPlotter:ServiceAreaIncColour", value)
        End Set
    End Property
    Public Property BeamServiceAreaIncWidth As Single
        Get
            Return APP_SETTINGS.LoadSetting(Of Single)("BeamPlotter:ServiceAreaIncWidth", 2)
        End Get
        Set(ByVal value As Single)
            APP_SETTINGS.SaveSetting("BeamPlotter:ServiceAreaIncWidth", value)
        End Set
    End Property
    Public Property BeamServiceAreaExcColor As System.Drawing.Color
        Get
            ' Excluded service areas and test points below share the default of Black at width 2,
            ' so they look alike until one of them is changed.
            Return APP_SETTINGS.LoadSetting(Of System.Drawing.Color)("BeamPlotter:ServiceAreaExcColour", Drawing.Color.Black)
        End Get
        Set(ByVal value As System.Drawing.Color)
            APP_SETTINGS.SaveSetting("BeamPlotter:ServiceAreaExcColour", value)
        End Set
    End Property
    Public Property BeamServiceAreaExcWidth As Single
        Get
            Return APP_SETTINGS.LoadSetting(Of Single)("BeamPlotter:ServiceAreaExcWidth", 2)
        End Get
        Set(ByVal value As Single)
            APP_SETTINGS.SaveSetting("BeamPlotter:ServiceAreaExcWidth", value)
        End Set
    End Property
    Public Property BeamTestPointColor As System.Drawing.Color
        Get
            Return APP_SETTINGS.LoadSetting(Of System.Drawing.Color)("BeamPlotter:TestPointColour", Drawing.Color.Black)
        End Get
        Set(ByVal value As System.Drawing.Color)
            APP_SETTINGS.SaveSetting("BeamPlotter:TestPointColour", value)
        End Set
    End Property
    Public Property BeamTestPointWidth As Single
        Get
            ' The last plot default, 2, matches the width used for both service-area outlines.
            Return APP_SETTINGS.LoadSetting(Of Single)("BeamPlotter:TestPointWidth", 2)
        End Get
        Set(ByVal value As Single)
            APP_SETTINGS.SaveSetting("BeamPlotter:TestPointWidth", value)
        End Set
    End Property
End Module
End Namespace
