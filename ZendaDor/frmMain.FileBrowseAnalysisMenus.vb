' Runs the main window's File, Browse, Analysis, Calculation and Tools menus, plus the toolbar
' buttons that copy the File menu. Browse menus are rebuilt or re-enabled each time they open:
' module flags on Main decide whether an item is usable, and configured database locations decide
' whether it has a target. Dynamic database entries keep their target in Tag (a FileInfo, a
' DirectoryInfo or the string "CLEAR"), and mnuBrowseSub_Click routes on that type, while
' mnuBrowse_Click routes on item Name. Both routes end in OpenDatabaseFromFile or
' Main.OpenFormInDockPanel, which hosts a form in dockPanel, and the other-database history is
' kept in Main.APP_SETTINGS.
Option Explicit On
Option Strict On

Imports WeifenLuo.WinFormsUI.Docking
Imports ZendaDor.OutputTreeObjects

Partial Public Class frmMain
    Inherits Form

#Region " FILES "
    ''' <summary>
    ''' One handler for every File menu item, which picks the action by comparing the sender's Name
    ''' with each designer item's Name. toolFile_Click reuses it by passing the menu item itself as
    ''' sender and Nothing as e, which is harmless because e is never read here.
    ''' </summary>
    Private Sub mnuFile_Click(sender As System.Object, e As System.EventArgs) Handles mnuFileSave.Click, _
        mnuFileReOpen.Click, mnuFileRename.Click, _
        mnuFileExit.Click, _
        mnuFileLoad.Click, _
        mnuFileSaveLayout.Click

        If TypeOf sender Is ToolStripMenuItem Then
            Select Case CType(sender, ToolStripMenuItem).Name

                Case mnuFileSave.Name
                    ' Save acts on objSelectedContent as it stands. Rename and Save Layout below
                    ' use DirectCast, so for them the selected content must be a frmDock (or
                    ' Nothing), and any other type raises InvalidCastException.
                    frmDock.SaveTab(objSelectedContent)

                Case mnuFileReOpen.Name
                    ' The top of frmDock.lastClosedTab is checked before it is popped, so Reopen
                    ' does nothing when no closed tab is waiting.
                    If frmDock.lastClosedTab.Peek IsNot Nothing Then
                        ' The wait cursor stays on while the tab's form is rebuilt. The Finally
                        ' block puts the default cursor back even when ShowForm throws, and the
                        ' exception then passes on to the caller.
                        Me.Cursor = Cursors.WaitCursor
                        Try
                            frmDock.lastClosedTab.Pop.ShowForm(dockPanel)
                        Catch ex As Exception
                            Throw
                        Finally
                            Me.Cursor = Cursors.Default
                        End Try
                    End If

                Case mnuFileRename.Name
                    frmDock.RenameTab(DirectCast(objSelectedContent, frmDock))

                Case mnuFileSaveLayout.Name
                    frmDock.SaveLayout(DirectCast(objSelectedContent, frmDock))

                Case mnuFileLoad.Name
                    ' Load gets both dockPanel and this form, because frmDock.LoadTab hosts the
                    ' loaded tab in the panel itself instead of returning it.
                    Call frmDock.LoadTab(dockPanel, Me)

                Case mnuFileExit.Name
                    Me.Close()
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Each toolbar button forwards to the matching File menu item, so the two share a single code
    ''' path. A button whose Name has no Case here does nothing.
    ''' </summary>
    Private Sub toolFile_Click(sender As System.Object, e As System.EventArgs) Handles toolFileSave.Click, _
        toolFileLoad.Click, _
        toolFileRename.Click, _
        toolFileSaveLayout.Click

        Select Case CType(sender, ToolStripButton).Name
            Case toolFileSave.Name : Call mnuFile_Click(mnuFileSave, Nothing)
            Case toolFileLoad.Name : Call mnuFile_Click(mnuFileLoad, Nothing)
            Case toolFileRename.Name : Call mnuFile_Click(mnuFileRename, Nothing)
            Case toolFileSaveLayout.Name : Call mnuFile_Click(mnuFileSaveLayout, Nothing)
        End Select

    End Sub

    ''' <summary>
    ''' Fills root with the newest database files in directory that match any of fileMasks, followed
    ''' by a separator and a "Browse Folder" entry. Called from the Browse submenus' DropDownOpening
    ''' handlers, so the list reflects the folder each time the menu is opened.
    ''' </summary>
    Private Sub BuildMenu(root As ToolStripMenuItem, directory As IO.DirectoryInfo, ParamArray fileMasks As String())

        ' The search is flat (no subfolders) and collects every match rather than stopping at the
        ' first one. The same searcher is reused for each mask, with only FileMask changed between
        ' runs.
        Dim searcher As New FileSearch
        searcher.StopOnFirstResult = False
        searcher.IncludeSubDirectories = False
        searcher.InitialDirectory = directory
        ' When the folder does not exist, root is left untouched, so its previous items stay, and
        ' the parent handler has already disabled the item through SetEnableMenuItemFromDirectory.
        If searcher.InitialDirectory.Exists Then
            Dim lst As New List(Of IO.FileInfo)
            ' Results from all masks go into one list, so the SRS variants (single file and split
            ' "part1of…" files) all appear together in the menu.
            For Each fileMask As String In fileMasks
                searcher.FileMask = fileMask
                searcher.Search(Nothing, Nothing, Nothing)
                For Each file As IO.FileInfo In searcher.Files
                    If Not (lst.Contains(file)) Then
                        lst.Add(file)
                    End If
                Next
            Next
            'first clear the root
            root.DropDownItems.Clear()
            'then sort
            lst.Sort(Function(file1 As IO.FileInfo, file2 As IO.FileInfo)
                         ' Orders files by the last four characters of the name without its
                         ' extension, read as an integer. For example, "SRS2301" gives 2301 and
                         ' "IFIC2950" gives 2950. "SRS_sample" gives "mple" and "SRS2301_part1of2"
                         ' gives "1of2", both of which fail to parse and count as 0, as does any
                         ' name of four characters or fewer.
                         Dim name1 As String = IO.Path.GetFileNameWithoutExtension(file1.Name)
                         Dim name2 As String = IO.Path.GetFileNameWithoutExtension(file2.Name)
                         Dim numberText1 As String = ""
                         Dim numberText2 As String = ""
                         If name1.Length > 4 Then
                             numberText1 = name1.Substring(name1.Length - 4, 4)
                         End If
                         If name2.Length > 4 Then
                             numberText2 = name2.Substring(name2.Length - 4, 4)
                         End If
                         Dim number1 As Integer = 0
                         Dim number2 As Integer = 0
                         Integer.TryParse(numberText1, number1)
                         Integer.TryParse(numberText2, number2)
                         Return number1.CompareTo(number2)
                     End Function)
            If lst.Count > 0 Then
                ' The sort is ascending, so walking backwards puts the highest number first and
                ' stops after at most MAX_DATABASE_ITEMS entries. For example, with 10 files and a
                ' limit of 5, i runs 9, 8, 7, 6, 5; with 3 files, i runs 2, 1, 0.
                For i As Integer = lst.Count - 1 To Math.Max(0, lst.Count - MAX_DATABASE_ITEMS) Step -1
                    With root.DropDownItems.Add(IO.Path.GetFileNameWithoutExtension(lst.Item(i).Name))
                        ' The FileInfo in Tag is what mnuBrowseSub_Click uses to open this file
                        ' directly.
                        .Tag = lst.Item(i)
                        AddHandler .Click, AddressOf Me.mnuBrowseSub_Click
                    End With
                Next
            Else
                ' A disabled placeholder keeps the submenu from showing only the separator and the
                ' browse entry when nothing matched.
                root.DropDownItems.Add("no files found").Enabled = False
            End If
            root.DropDownItems.Add("-")
            With root.DropDownItems.Add("Browse Folder")
                ' A DirectoryInfo Tag makes mnuBrowseSub_Click show an open-file dialog starting
                ' in this folder instead of opening a file.
                .Tag = directory
                AddHandler .Click, AddressOf Me.mnuBrowseSub_Click
            End With

        End If
    End Sub

    ''' <summary>
    ''' Rebuilds root from the "frmMain.OtherDatabases" setting, which mnuBrowse_Click keeps as a
    ''' most-recent-first list of paths. It runs each time the Browse menu opens, so a Clear or a
    ''' newly opened database shows up the next time the menu is opened.
    ''' </summary>
    Private Sub BuildOtherDatabase(root As ToolStripMenuItem)
        Dim btn As ToolStripMenuItem
        Dim locations As List(Of String) = Main.APP_SETTINGS.LoadSetting(Of List(Of String))("frmMain.OtherDatabases", New List(Of String))

        root.DropDownItems.Clear()
        If locations.Count > 0 Then
            For i As Integer = 0 To locations.Count - 1
                ' Each stored path becomes an entry labelled with the file name, with the full
                ' path as its tooltip. The entry is disabled when the file no longer exists, but
                ' it stays in the list.
                Dim path As New IO.FileInfo(locations.Item(i))
                With root.DropDownItems.Add(path.Name)
                    .ToolTipText = path.FullName
                    .Enabled = path.Exists
                    .Tag = path
                    AddHandler .Click, AddressOf Me.mnuBrowseSub_Click
                End With
            Next
            If locations.Count > 0 Then
                root.DropDownItems.Add("-")
                With root.DropDownItems.Add("Clear")
                    ' The string tag "CLEAR" is how mnuBrowseSub_Click recognises this entry; it
                    ' then saves an empty list in place of the stored paths.
                    .Tag = "CLEAR"
                    AddHandler .Click, AddressOf Me.mnuBrowseSub_Click
                End With
            End If
        Else
            root.DropDownItems.Add("no files found").Enabled = False
        End If

        root.DropDownItems.Add("-")
        ' The Name "mnuBrowseOtherDB" is the key mnuBrowse_Click matches on, because this item is
        ' created at run time and has no designer field to compare with.
        btn = New ToolStripMenuItem("Browse...")
        btn.Name = "mnuBrowseOtherDB"
        root.DropDownItems.Add(btn)
        ' The dialog starts in the folder of the last database opened this way, or in the
        ' application's startup folder when none has been saved yet.
        btn.Tag = New IO.DirectoryInfo(Main.APP_SETTINGS.LoadSetting(Of String)("frmMain.OtherDatabasesDirectory", Application.StartupPath))
        AddHandler btn.Click, AddressOf Me.mnuBrowse_Click
    End Sub

    ''' <summary>
    ''' Shared by the menu bar and the toolbar Browse drop-downs. Each item is first enabled from
    ''' its module flag; only when SetEnableMenuItem returns True is its database folder or file
    ''' checked, with the message passed along for when the location is missing.
    ''' </summary>
    Private Sub mnuBrowse_DropDownOpening(sender As System.Object, e As System.EventArgs) Handles mnuBrowse.DropDownOpening, toolBrowse.DropDownOpening
        If SetEnableMenuItem(mnuBrowseSRS, Main.MODULE_SNS) Then
            SetEnableMenuItemFromDirectory(mnuBrowseSRS, Options.Options.LookupSRSDBLocation(), "SRS Database location does not exist.")
        End If
        If SetEnableMenuItem(mnuBrowseIFIC, Main.MODULE_SNS) Then
            SetEnableMenuItemFromDirectory(mnuBrowseIFIC, Options.Options.IFICDBLocation, "IFIC Database location does not exist.")
        End If
        If SetEnableMenuItem(mnuBrowseSPS, Main.MODULE_SNS) Then
            SetEnableMenuItemFromDirectory(mnuBrowseSPS, Options.Options.SPSDBLocation, "SPS Database location does not exist.")
        End If
        If SetEnableMenuItem(mnuBrowseAP30B, Main.MODULE_SNS) Then
            SetEnableMenuItemFromDirectory(mnuBrowseAP30B, Options.Options.AP30BDBLocation, "Appendix 30B Database location does not exist.")
        End If
        If SetEnableMenuItem(mnuBrowseArt5, Main.MODULE_SNS) Then
            ' Article 5, SNL Part-C, BIU and Suspension are checked against the objPath of the
            ' shared instances on Main, while SRS, IFIC, SPS and AP30B are checked against folder
            ' settings in Options.
            SetEnableMenuItemFromFile(mnuBrowseArt5, Main.DB_ART5.objPath.FullName, "Article 5 Database location does not exist.")
        End If

        If SetEnableMenuItem(mnuBrowseSNLB, Main.MODULE_SNL) Then
            SetEnableMenuItemFromFile(mnuBrowseSNLB, Options.Options.SNLPartBLocation, "SNL Part-B Database location does not exist.")
        End If
        If SetEnableMenuItem(mnuBrowseSNLC, Main.MODULE_SNL) Then
            SetEnableMenuItemFromFile(mnuBrowseSNLC, Main.DB_SNLC.objPath.FullName, "SNL Part-C Database location does not exist.")
        End If
        If SetEnableMenuItem(mnuBrowseSNLBIU, Main.MODULE_SNL) Then
            SetEnableMenuItemFromFile(mnuBrowseSNLBIU, Main.DB_SNL_BIU.objPath.FullName, "SNL BIU Database location does not exist.")
        End If
        If SetEnableMenuItem(mnuBrowseSNLSUS, Main.MODULE_SNL) Then
            SetEnableMenuItemFromFile(mnuBrowseSNLSUS, Main.DB_SNL_SUS.objPath.FullName, "SNL Suspension Database location does not exist.")
        End If
        ' Only the satellite parent is enabled here; its UCS and Space-Track children are checked
        ' in mnuBrowseSatellite_DropDownOpening when that submenu opens.
        SetEnableMenuItem(mnuBrowseSatellite, Main.MODULE_SATELLITE)
        If SetEnableMenuItem(mnuBrowseDB, Main.MODULE_SNS) Then
            ' The other-database list is rebuilt only when the SNS module is available; otherwise
            ' the item is disabled and its old items remain.
            Call BuildOtherDatabase(mnuBrowseDB)
        End If

    End Sub

    ''' <summary>
    ''' Same pattern as the Browse menu: enable each satellite database from MODULE_SATELLITE, then
    ''' check that its file exists.
    ''' </summary>
    Private Sub mnuBrowseSatellite_DropDownOpening(sender As Object, e As EventArgs) Handles mnuBrowseSatellite.DropDownOpening
        If SetEnableMenuItem(mnuBrowseUCS, Main.MODULE_SATELLITE) Then
            SetEnableMenuItemFromFile(mnuBrowseUCS, Main.DB_UCS.objPath.FullName, "UCS Database location does not exist.")
        End If
        If SetEnableMenuItem(mnuBrowseSpaceTrack, Main.MODULE_SATELLITE) Then
            SetEnableMenuItemFromFile(mnuBrowseSpaceTrack, Main.DB_SPACETRACK.objPath.FullName, "Space-Track Database location does not exist.")
        End If
    End Sub

    Private Sub mnuBrowseSRS_DropDownOpening(sender As Object, e As EventArgs) Handles mnuBrowseSRS.DropDownOpening
        ' SRS files come in a single-file form and in split forms of two, three or four parts, and
        ' only the first part of each split form is matched. The "????" masks match exactly four
        ' characters, which is what the sort in BuildMenu reads as the number.
        BuildMenu(mnuBrowseSRS, New IO.DirectoryInfo(Options.Options.LookupSRSDBLocation()), "SRS????.mdb", "SRS????_part1of2.mdb", "SRS????_part1of3.mdb", "SRS????_part1of4.mdb", "SRS_sample.mdb")
    End Sub

    Private Sub mnuBrowseIFIC_DropDownOpening(sender As Object, e As EventArgs) Handles mnuBrowseIFIC.DropDownOpening
        BuildMenu(mnuBrowseIFIC, New IO.DirectoryInfo(Options.Options.IFICDBLocation), "IFIC*.mdb")
    End Sub

    Private Sub mnuBrowseSPS_DropDownOpening(sender As Object, e As EventArgs) Handles mnuBrowseSPS.DropDownOpening
        BuildMenu(mnuBrowseSPS, New IO.DirectoryInfo(Options.Options.SPSDBLocation), "SPS_ALL_IFIC*.mdb")
    End Sub

    Private Sub mnuBrowseAP30B_DropDownOpening(sender As Object, e As EventArgs) Handles mnuBrowseAP30B.DropDownOpening
        BuildMenu(mnuBrowseAP30B, New IO.DirectoryInfo(Options.Options.AP30BDBLocation), "30B_*.mdb")
    End Sub

    ''' <summary>
    ''' Open a Access database and Browse it
    ''' </summary>
    ''' <returns>True if sucessful, otherwise False</returns>
    Private Function OpenDatabaseFromFile(strPath As String, Optional strTitle As String = "") As Boolean
        ' Must start empty; ValidateSRSDatabase fills it by reference when the file is valid.
        Dim strSchemaKey As String = ""
        ' strSchemaKey, as left by ValidateSRSDatabase, is handed to the DataSourceItem along with
        ' the opened database. Nothing is opened when validation fails.
        If Main.ValidateSRSDatabase(Me, strPath, strSchemaKey, False) Then

            ' With no title supplied, the tab and the data source are named after the file, for
            ' example "SRS2301" for "…\SRS2301.mdb".
            If strTitle = "" Then strTitle = IO.Path.GetFileNameWithoutExtension(strPath)

            Dim frmNew As New frmDatabaseBrowser()
            frmNew.Text = strTitle
            ' The same title is used both for the tab text and for the DataSourceItem, so both
            ' show the same name.
            Call Main.OpenFormInDockPanel(dockPanel, frmNew, New frmDatabaseBrowser.InitObject(New DataSourceItem(strTitle, New Database.AccessDatabase(strPath), strSchemaKey), Nothing))
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Attached with AddHandler to the items built by BuildMenu and BuildOtherDatabase. It acts on
    ''' the runtime type of Tag. A FileInfo opens the file, a DirectoryInfo asks for a file starting
    ''' in that folder, and the string "CLEAR" empties the stored list. Items with no Tag, and tags
    ''' of other types, are ignored.
    ''' </summary>
    Private Sub mnuBrowseSub_Click(sender As System.Object, e As System.EventArgs)

        If TypeOf sender Is ToolStripItem Then
            Dim theMenu As ToolStripItem = DirectCast(sender, ToolStripItem)
            If theMenu.Tag Is Nothing Then Exit Sub
            ' The type is compared exactly with Is, so a Tag of a subclass of these types would
            ' match none of the branches.
            Dim theType As Type = theMenu.Tag.GetType

            If theType Is GetType(System.IO.FileInfo) Then
                Dim strPath As String = CType(theMenu.Tag, IO.FileInfo).FullName
                Call OpenDatabaseFromFile(strPath)
            ElseIf theType Is GetType(System.IO.DirectoryInfo) Then
                Dim strPath As String = ""
                ' The path is opened only if the dialog returns True; it comes back through
                ' strPath by reference.
                If Main.OpenFileDialog(strPath, CType(theMenu.Tag, IO.DirectoryInfo).FullName, "Open Database", "Access Database File (*.mdb)|*.mdb") Then
                    Call OpenDatabaseFromFile(strPath)
                End If
            ElseIf theType Is GetType(String) Then
                If theMenu.Tag.ToString = "CLEAR" Then
                    ' Only the stored setting is emptied here; the visible menu changes the next
                    ' time BuildOtherDatabase runs.
                    Call Main.APP_SETTINGS.SaveSetting("frmMain.OtherDatabases", New List(Of String), True)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Handles designer items by comparing against their Name, and the dynamic "Browse..." item by
    ''' its literal Name. Items in the Handles list with no Case below, such as mnuBrowseSRS, do
    ''' nothing when clicked; their submenus do the work.
    ''' </summary>
    Private Sub mnuBrowse_Click(sender As System.Object, e As System.EventArgs) Handles _
                        mnuBrowseSRS.Click, _
                        mnuBrowseSNLB.Click, _
                        mnuBrowseSNLC.Click, _
                        mnuBrowseSNLSUS.Click, _
                        mnuBrowseArt5WRC12.Click, _
                        mnuBrowseArt5WRC15.Click, _
                        mnuBrowseArt5WRC19.Click, _
                        mnuBrowseArt5WRC23.Click, _
                        mnuBrowseSNLBIU.Click, _
                        mnuBrowseSNLRes40.Click, _
                        mnuBrowseUCS.Click, _
                        mnuBrowseSpaceTrack.Click

        If TypeOf sender Is ToolStripMenuItem Then
            Select Case CType(sender, ToolStripMenuItem).Name

                Case "mnuBrowseOtherDB"
                    Dim strPath As String = ""
                    ' The starting folder comes from the DirectoryInfo that BuildOtherDatabase put
                    ' in Tag.
                    If Main.OpenFileDialog(strPath, CType(CType(sender, ToolStripMenuItem).Tag, IO.DirectoryInfo).FullName, "Open Database", "Access Database File (*.mdb)|*.mdb") Then
                        ' The history and last folder are updated only when the database passes
                        ' validation and opens, so rejected files never join the list.
                        If OpenDatabaseFromFile(strPath, IO.Path.GetFileNameWithoutExtension(strPath)) Then
                            Dim locations As List(Of String) = Main.APP_SETTINGS.LoadSetting(Of List(Of String))("frmMain.OtherDatabases", New List(Of String))
                            ' Keeps the list most-recent-first with no duplicates. For example,
                            ' [a, b, c] after opening b becomes [b, a, c]; with a full list of
                            ' MAX_DATABASE_ITEMS entries, a new path goes to the front and the
                            ' oldest entry is cut off by RemoveRange.
                            If locations.Contains(strPath) Then locations.Remove(strPath)
                            locations.Insert(0, strPath)
                            If locations.Count > MAX_DATABASE_ITEMS Then locations.RemoveRange(MAX_DATABASE_ITEMS, locations.Count - MAX_DATABASE_ITEMS)
                            ' The file's folder is saved so the next "Browse..." dialog opens
                            ' there, through the Tag set in BuildOtherDatabase.
                            Call Main.APP_SETTINGS.SaveSetting("frmMain.OtherDatabasesDirectory", New IO.FileInfo(strPath).Directory.FullName, False)
                            Call Main.APP_SETTINGS.SaveSetting("frmMain.OtherDatabases", locations, False)
                        End If
                    End If

                Case mnuBrowseSNLB.Name
                    Dim db As Database.SNLPartB
                    Dim frmNew As New frmDatabaseBrowser()
                    frmNew.Text = "SNL Part-B"
                    ' The SNL, UCS and Space-Track cases wrap the instances already held on Main,
                    ' whose paths the DropDownOpening handlers checked. Each click still opens a
                    ' new browser tab.
                    db = Main.DB_SNLB
                    Call Main.OpenFormInDockPanel(dockPanel, frmNew, New frmDatabaseBrowser.InitObject(db.ToDataSourceItem, Nothing))

                Case mnuBrowseSNLC.Name
                    Dim db As Database.SNLPartC
                    Dim frmNew As New frmDatabaseBrowser()
                    frmNew.Text = "SNL Part-C"
                    db = Main.DB_SNLC
                    Call Main.OpenFormInDockPanel(dockPanel, frmNew, New frmDatabaseBrowser.InitObject(db.ToDataSourceItem, Nothing))

                Case mnuBrowseSNLBIU.Name
                    Dim db As Database.SNLBringingIntoUse
                    Dim frmNew As New frmDatabaseBrowser()
                    frmNew.Text = "SNL Bringing Into Use"
                    db = Main.DB_SNL_BIU
                    Call Main.OpenFormInDockPanel(dockPanel, frmNew, New frmDatabaseBrowser.InitObject(db.ToDataSourceItem, Nothing))

                Case mnuBrowseSNLSUS.Name
                    Dim db As Database.SNLSuspension
                    Dim frmNew As New frmDatabaseBrowser()
                    frmNew.Text = "SNL Suspension"
                    db = Main.DB_SNL_SUS
                    Call Main.OpenFormInDockPanel(dockPanel, frmNew, New frmDatabaseBrowser.InitObject(db.ToDataSourceItem, Nothing))

                Case mnuBrowseSNLRes40.Name
                    Dim db As Database.SNLRes40
                    Dim frmNew As New frmDatabaseBrowser()
                    frmNew.Text = "SNL Resolution 40"
                    db = Main.DB_SNL_Res40
                    Call Main.OpenFormInDockPanel(dockPanel, frmNew, New frmDatabaseBrowser.InitObject(db.ToDataSourceItem, Nothing))

                Case mnuBrowseUCS.Name
                    Dim db As Database.UCS
                    Dim frmNew As New frmDatabaseBrowser()
                    frmNew.Text = "UCS Satellite Database"
                    db = Main.DB_UCS
                    Call Main.OpenFormInDockPanel(dockPanel, frmNew, New frmDatabaseBrowser.InitObject(db.ToDataSourceItem, Nothing))

                Case mnuBrowseSpaceTrack.Name
                    Dim db As Database.SpaceTrack
                    Dim frmNew As New frmDatabaseBrowser()
                    frmNew.Text = "Space-Track Database"
                    db = Main.DB_SPACETRACK
                    Call Main.OpenFormInDockPanel(dockPanel, frmNew, New frmDatabaseBrowser.InitObject(db.ToDataSourceItem, Nothing))

                Case mnuBrowseArt5WRC12.Name

                    ' Article 5 is different: each click builds a new Article5 object for the
                    ' chosen version, and the tab title comes from the resulting DataSourceItem's
                    ' ToString.
                    Dim objArt5 As New Database.Article5(Database.Article5.enumVersion.WRC12)
                    Dim objSource As DataSourceItem = objArt5.ToDataSourceItem
                    Dim frmNew As New frmDatabaseBrowser()
                    frmNew.Text = objSource.ToString
                    Call Main.OpenFormInDockPanel(dockPanel, frmNew, New frmDatabaseBrowser.InitObject(objSource, Nothing))

                Case mnuBrowseArt5WRC15.Name
                    Dim objArt5 As New Database.Article5(Database.Article5.enumVersion.WRC15)
                    Dim objSource As DataSourceItem = objArt5.ToDataSourceItem
                    Dim frmNew As New frmDatabaseBrowser()
                    frmNew.Text = objSource.ToString
                    Call Main.OpenFormInDockPanel(dockPanel, frmNew, New frmDatabaseBrowser.InitObject(objSource, Nothing))

                Case mnuBrowseArt5WRC19.Name
                    Dim objArt5 As New Database.Article5(Database.Article5.enumVersion.WRC19)
                    Dim objSource As DataSourceItem = objArt5.ToDataSourceItem
                    Dim frmNew As New frmDatabaseBrowser()
                    frmNew.Text = objSource.ToString
                    Call Main.OpenFormInDockPanel(dockPanel, frmNew, New frmDatabaseBrowser.InitObject(objSource, Nothing))

                Case mnuBrowseArt5WRC23.Name
                    Dim objArt5 As New Database.Article5(Database.Article5.enumVersion.WRC23)
                    Dim objSource As DataSourceItem = objArt5.ToDataSourceItem
                    Dim frmNew As New frmDatabaseBrowser()
                    frmNew.Text = objSource.ToString
                    Call Main.OpenFormInDockPanel(dockPanel, frmNew, New frmDatabaseBrowser.InitObject(objSource, Nothing))

            End Select
        End If
    End Sub

#End Region

#Region " ANALYSIS "

    ''' <summary>
    ''' Enables each analysis entry from its own module flag each time the menu opens, so a change
    ''' in licensed modules shows without a restart.
    ''' </summary>
    Private Sub mnuAnalysis_DropDownOpening(sender As System.Object, e As System.EventArgs) Handles mnuAnalysis.DropDownOpening
        SetEnableMenuItem(mnuAnalysisDownPFD, Main.MODULE_PFD)
        SetEnableMenuItem(mnuAnalysisAP8, Main.MODULE_AP8)
        SetEnableMenuItem(mnuAnalysisCI, Main.MODULE_CI)
        SetEnableMenuItem(mnuAnalysisAP30B_A4, Main.MODULE_AP30B_A4)
        SetEnableMenuItem(mnuAnalysisTLE, Main.MODULE_SATELLITE)
    End Sub

    Private Sub mnuAnalysis_Click(sender As System.Object, e As System.EventArgs) Handles mnuAnalysisDownPFD.Click, mnuAnalysisAP8.Click, mnuAnalysisAP30B_A4.Click, mnuAnalysisCI.Click, mnuAnalysisTLE.Click

        Select Case CType(sender, ToolStripMenuItem).Name
            Case mnuAnalysisDownPFD.Name
                ' PFD downlink analysis passes the My.Forms default instance, so repeated clicks
                ' hand the same form object to OpenFormInDockPanel. The other analyses create a
                ' new form on each click.
                Call Main.OpenFormInDockPanel(dockPanel, My.Forms.frmAnalysis_PFDDownlink, New frmAnalysis_PFDDownlink.InitObject())

            Case mnuAnalysisAP8.Name
                Call Main.OpenFormInDockPanel(dockPanel, New frmAnalysis_Appendix8, New frmAnalysis_Appendix8.InitObject())

            Case mnuAnalysisAP30B_A4.Name
                Call Main.OpenFormInDockPanel(dockPanel, New frmAnalysis_Appendix30B_A4, New frmAnalysis_Appendix30B_A4.InitObject())

            Case mnuAnalysisCI.Name
                Call Main.OpenFormInDockPanel(dockPanel, New frmAnalysis_CI, New frmAnalysis_CI.InitObject())

            Case mnuAnalysisTLE.Name
                Call Main.OpenFormInDockPanel(dockPanel, New frmAnalysis_TLE, New frmAnalysis_TLE.InitObject())

        End Select

    End Sub

    ''' <summary>
    ''' Only the parent items are enabled per module here; their children (downlink, uplink and so
    ''' on) follow the state of their parent.
    ''' </summary>
    Private Sub mnuCalculation_DropDownOpening(sender As System.Object, e As System.EventArgs) Handles mnuCalculation.DropDownOpening
        SetEnableMenuItem(mnuCalculationDownPFD, Main.MODULE_PFD)
        SetEnableMenuItem(mnuCalculationAP8, Main.MODULE_AP8)
        SetEnableMenuItem(mnuCalculationAP30B_A4, Main.MODULE_AP30B_A4)
        SetEnableMenuItem(mnuCalculationCI, Main.MODULE_CI)
    End Sub

    ''' <summary>
    ''' Every Calculation child item opens a new form with a fresh InitObject in dockPanel, chosen
    ''' by matching the sender's Name.
    ''' </summary>
    Private Sub mnuCalculation_Click(sender As System.Object, e As System.EventArgs) Handles mnuCalculationDownPFD.Click, _
        mnuCalculationAP8Down.Click, _
        mnuCalculationAP8Up.Click, _
        mnuCalculationAP8Bi.Click, _
        mnuCalculationAP8Overall1.Click, _
        mnuCalculationAP8Overall2.Click, _
        mnuCalculationAP30B_A4Down.Click, _
        mnuCalculationAP30B_A4Up.Click, _
        mnuCalculationAP30B_A4Agg.Click, _
        mnuCalculationCIDown.Click, _
        mnuCalculationCIUp.Click, _
        mnuCalculationCIBi.Click

        Select Case CType(sender, ToolStripMenuItem).Name
            Case mnuCalculationDownPFD.Name
                Call Main.OpenFormInDockPanel(dockPanel, New frmPFD_Downlink, New frmPFD_Downlink.InitObject())

            Case mnuCalculationAP8Down.Name
                Call Main.OpenFormInDockPanel(dockPanel, New frmAppendix8_Downlink, New frmAppendix8_Downlink.InitObject())
            Case mnuCalculationAP8Up.Name
                Call Main.OpenFormInDockPanel(dockPanel, New frmAppendix8_Uplink, New frmAppendix8_Uplink.InitObject())
            Case mnuCalculationAP8Bi.Name
                Call Main.OpenFormInDockPanel(dockPanel, New frmAppendix8_Bi, New frmAppendix8_Bi.InitObject())
            Case mnuCalculationAP8Overall1.Name
                Call Main.OpenFormInDockPanel(dockPanel, New frmAppendix8_Overall_CaseI, New frmAppendix8_Overall_CaseI.InitObject())
            Case mnuCalculationAP8Overall2.Name
                Call Main.OpenFormInDockPanel(dockPanel, New frmAppendix8_Overall_CaseII, New frmAppendix8_Overall_CaseII.InitObject())
            Case mnuCalculationAP30B_A4Down.Name
                Call Main.OpenFormInDockPanel(dockPanel, New frmAppendix30B_A4_Downlink, New frmAppendix30B_A4_Downlink.InitObject())
            Case mnuCalculationAP30B_A4Up.Name
                Call Main.OpenFormInDockPanel(dockPanel, New frmAppendix30B_A4_Uplink, New frmAppendix30B_A4_Uplink.InitObject())
            Case mnuCalculationAP30B_A4Agg.Name
                Call Main.OpenFormInDockPanel(dockPanel, New frmAppendix30B_A4_Aggregate, New frmAppendix30B_A4_Aggregate.InitObject())
            Case mnuCalculationCIDown.Name
                Call Main.OpenFormInDockPanel(dockPanel, New frmCI_Downlink, New frmCI_Downlink.InitObject())
            Case mnuCalculationCIUp.Name
                Call Main.OpenFormInDockPanel(dockPanel, New frmCI_Uplink, New frmCI_Uplink.InitObject())
            Case mnuCalculationCIBi.Name
                Call Main.OpenFormInDockPanel(dockPanel, New frmCI_Bi, New frmCI_Bi.InitObject())
        End Select

    End Sub

#End Region

#Region " TOOLS "

    ''' <summary>
    ''' Each tool is enabled from its own module flag. Reports is the exception: it receives four
    ''' analysis module flags at once, together with the message to show, through
    ''' SetEnableMenuItemMultipleOR.
    ''' </summary>
    Private Sub mnuTools_DropDownOpening(sender As Object, e As System.EventArgs) Handles mnuTools.DropDownOpening
        SetEnableMenuItem(mnuBeamPlotter, Main.MODULE_BEAMV)
        SetEnableMenuItem(mnuFrequencyPlotter, Main.MODULE_FREQ)
        SetEnableMenuItem(mnuAntennaPlotter, Main.MODULE_ANTENNA)
        SetEnableMenuItemMultipleOR(mnuReports, "This item requires one of the analysis modules.", Main.MODULE_PFD, Main.MODULE_AP8, Main.MODULE_AP30B_A4, Main.MODULE_CI)
        SetEnableMenuItem(mnuIFICProcessing, Main.MODULE_IFIC)
    End Sub


#End Region

End Class
