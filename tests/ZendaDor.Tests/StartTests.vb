Imports ZendaDor
Imports WeifenLuo.WinFormsUI.Docking

''' <summary>
''' The program's start (Initialisation.Startup with its settings, paths and module licences) and the
''' tab save/load round trip of the File menu (frmDock.Data through Save/LoadFromSerialization).
''' </summary>
Public Class StartTests

    ''' <summary>
    ''' Each call creates a new folder named with a GUID under the system temp path. A test that
    ''' points the configuration root there, or writes files there, starts from an empty folder that
    ''' no other test shares.
    ''' </summary>
    Private Shared Function TempDir() As String
        Dim strDir As String = Path.Combine(Path.GetTempPath, "ZendaDorStartTests_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(strDir)
        Return strDir
    End Function

    <Fact>
    Public Sub Startup_LoadsOwnSettingsAndLeavesEveryModuleLocked()
        ' The program keeps its settings under the user's application data folder (XDG_CONFIG_HOME under
        ' Mono). A licence file whose data cannot be verified must unlock nothing.
        Dim strConfig As String = TempDir()
        ' The variable has to be set before Startup runs, because the settings path checked below
        ' is resolved from it. It is set for the whole process, so it also stays in effect for
        ' tests that run later.
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", strConfig)
        Directory.CreateDirectory(Path.Combine(strConfig, "ZendaDor"))
        ' The licence file is an ordinary Settings file saved into the program's own folder under
        ' the configuration root. It holds plain text instead of verifiable data.
        Dim lic As New Settings
        lic.SaveSetting("Licence:Data", "ALL MODULES PURCHASED")
        lic.Save(Path.Combine(strConfig, "ZendaDor", "Licence.dat"))

        ' Startup still returns True although the licence unlocks nothing, so an unverifiable
        ' licence does not stop the program from starting.
        Assert.True(Initialisation.Initialisation.Startup(Nothing))

        ' The licence text is read into the options unchanged. Reading it and unlocking modules
        ' with it are separate steps.
        Assert.Equal("ALL MODULES PURCHASED", Options.Options.LicenceData)
        Assert.StartsWith(strConfig, Main.CONFIG_APPSETTINGS.FullName)
        Assert.True(Main.PATH_USER.Exists)
        ' The SNL Part-B database path lies inside the user folder that Startup created.
        Assert.Equal(Main.PATH_USER.FullName, Main.DB_SNLB.objPath.DirectoryName)
        ' Twelve modules are listed whatever the licence says, and each one must be Locked and
        ' unavailable.
        Assert.Equal(12, Main.Modules().Length)
        For Each m As Main.ModuleStatus In Main.Modules()
            Assert.Equal(Main.ModuleStatus.enumStatus.Locked, m.Status)
            Assert.False(m.Available)
        Next
        Assert.False(Locking.ModuleAvailable)
    End Sub

    <Fact>
    Public Sub MainFormShown_ClosesEveryRestoredTabThatHasNoSavedData()
        ' A saved layout of two tabs whose form data is missing: each is reported and closed at start-up.
        Dim strConfig As String = TempDir()
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", strConfig)
        ' A fresh configuration root means only the layout saved below exists there. No form data
        ' has been saved for either tab.
        Assert.True(Initialisation.Initialisation.Startup(Nothing))
        Using frmHost As New Form, panel As New DockPanel With {.Dock = DockStyle.Fill}
            panel.Theme = New DockTheme.PlainTheme()
            frmHost.Controls.Add(panel)
            frmHost.Show()
            For Each strName As String In {"First", "Second"}
                ' Two schema tabs are opened in a throw-away host so that the saved layout records
                ' two documents.
                Main.OpenFormInDockPanel(panel, New frmDatabaseSchema With {.Text = strName}, New frmDatabaseSchema.InitObject(New SQL.Schema With {.Name = strName, .Key = strName}))
            Next
            ' The layout is written to the path that frmMain reads when it is shown. The host is
            ' then closed without saving either tab's data.
            panel.SaveAsXml(Main.CONFIG_DOCKPANEL.FullName)
            frmHost.Close()
        End Using

        ' Each closed tab's error message is answered as the user would.
        Using frm As New frmMain, tmr As New Windows.Forms.Timer With {.Interval = 100}
            ' frmMain_Shown reports each tab it cannot restore in a frmMessage. The timer closes
            ' any open ones every 100 ms so the handler can run to its end, which is why it is
            ' started before the handler is called.
            AddHandler tmr.Tick, Sub() Application.OpenForms.OfType(Of frmMessage).ToList.ForEach(Sub(f) f.Close())
            tmr.Start()
            ' The Shown handler is non-public, so it is called by reflection on a form that is
            ' never shown.
            GetType(frmMain).GetMethod("frmMain_Shown", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(frm, {frm, EventArgs.Empty})
            tmr.Stop()
            Dim panel As DockPanel = CType(GetType(frmMain).GetProperty("dockPanel", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(frm), DockPanel)
            Assert.Empty(panel.Contents)
        End Using
    End Sub

    <Fact>
    Public Sub ModuleStatus_AvailableOnlyWhenNotLockedAndNotExpired()
        ' A new ModuleStatus is unavailable before any status or expiry is set.
        Dim m As New Main.ModuleStatus("Test")
        Assert.False(m.Available)
        m.Status = Main.ModuleStatus.enumStatus.Demo
        ' Demo counts as available only while its expiry lies ahead of the current UTC time.
        ' Moving the expiry one day either side flips the result.
        m.Expiry = DateTime.UtcNow.AddDays(1)
        Assert.True(m.Available)
        m.Expiry = DateTime.UtcNow.AddDays(-1)
        Assert.False(m.Available)
        m.Status = Main.ModuleStatus.enumStatus.Locked
        m.Expiry = Nothing
        Assert.False(m.Available)
    End Sub

    <Fact>
    Public Sub SaveTab_LoadTab_RestoresTheTabAndItsData()
        Dim schema As New SQL.Schema With {.Name = "Round Trip", .Key = "RT"}
        schema.TableFields.Add(New SQL.Schema.TableField("notice", "ntc_id", System.Data.OleDb.OleDbType.Integer, False, 4))
        schema.TableFields.Add(New SQL.Schema.TableField("notice", "sat_name", System.Data.OleDb.OleDbType.WChar, True, 50))
        Dim strFile As String = Path.Combine(TempDir(), "tab.scdata")

        Using frmHost As New Form, panel As New DockPanel With {.Dock = DockStyle.Fill}
            panel.Theme = New DockTheme.PlainTheme()
            frmHost.Controls.Add(panel)
            frmHost.Show()

            Dim frm As New frmDatabaseSchema With {.Text = "My Schema"}
            Main.OpenFormInDockPanel(panel, frm, New frmDatabaseSchema.InitObject(schema))
            ' frmDock.Data captures the form together with its init data, and SaveToSerialization
            ' writes it to the file.
            Main.SaveToSerialization(strFile, New frmDock.Data(frm))

            Dim obj As Object = Main.LoadFromSerialization(strFile, Nothing)
            Assert.IsType(Of frmDock.Data)(obj)
            ' ShowForm opens a new tab from the loaded data while the original tab is still open.
            ' That gives two contents, with the restored tab at index 1.
            CType(obj, frmDock.Data).ShowForm(panel)

            Assert.Equal(2, panel.Contents.Count)
            Dim frmLoaded As frmDatabaseSchema = CType(panel.Contents(1), frmDatabaseSchema)
            Assert.NotSame(frm, frmLoaded)
            Assert.Equal("My Schema", frmLoaded.Text)
            ' SaveData hands back the form's current InitObject. Fields are compared as sorted
            ' "table.field" strings so that their order after loading does not matter.
            Dim loaded As SQL.Schema = CType(frmLoaded.SaveData(), frmDatabaseSchema.InitObject).objSchema
            Assert.Equal({"notice.ntc_id", "notice.sat_name"}, loaded.TableFields.Select(Function(t) t.Table & "." & t.Field).OrderBy(Function(s) s).ToArray())
            frmHost.Close()
        End Using
    End Sub
End Class
