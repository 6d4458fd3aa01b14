Imports System.Data
Imports System.Threading
Imports ZendaDor.Database
Imports ZendaDor.SQL
Imports ZendaDor.SQL.Search

''' <summary>
''' The database layer over the OleDb stand-in (stubs/OleDb): searches on the sample SRS database, the Jet SQL
''' forms the program sends, the export to a new database, and the validation of database files. The sample
''' databases are made by ZendaDor/Data/make-databases.sh (needs sqlite3) in a folder of the test's own.
''' </summary>
Public Class DatabaseTests
    Implements IClassFixture(Of DatabaseTests.SampleData)

    ''' <summary>
    ''' xUnit builds one instance of this fixture for the whole class. It runs the script, loads
    ''' every schema into Main.SCHEMAS and points PATH_AP4 at the generated files before any test
    ''' runs.
    ''' </summary>
    Public Class SampleData
        Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath, "zendador-db-" & Guid.NewGuid.ToString("N"))

        Public Sub New()
            Dim dir As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
            ' Walks up from the folder of the test binaries until it finds the repository folder
            ' that holds ZendaDor/Data/make-databases.sh.
            Do Until File.Exists(Path.Combine(dir.FullName, "ZendaDor", "Data", "make-databases.sh"))
                dir = dir.Parent
            Loop
            Dim data As String = Path.Combine(dir.FullName, "ZendaDor", "Data")
            ' sh receives the script path and the output folder, each in quotes so that paths with
            ' spaces stay single arguments; UseShellExecute False starts sh directly as a process.
            Using p As System.Diagnostics.Process = System.Diagnostics.Process.Start(New System.Diagnostics.ProcessStartInfo("sh", """" & Path.Combine(data, "make-databases.sh") & """ """ & Folder & """") With {.UseShellExecute = False})
                p.WaitForExit()
                ' A nonzero exit code stops the fixture, so no test runs against databases that
                ' were only partly made.
                If p.ExitCode <> 0 Then Throw New Exception("make-databases.sh failed")
            End Using
            ' The schema text files are copied next to the databases; the next loop loads them
            ' from there.
            For Each fi In New DirectoryInfo(data).GetFiles("*.schema.txt")
                fi.CopyTo(Path.Combine(Folder, fi.Name), True)
            Next
            For Each fi In New DirectoryInfo(Folder).GetFiles("*.schema.txt")
                Dim schema As Schema = Main.LoadSchemaText(fi)
                ' The indexer assignment replaces any schema already registered under the same
                ' key, so a schema kept from earlier is overwritten by the fixture's copy.
                Main.SCHEMAS(schema.Key) = schema
            Next
            Main.PATH_AP4("SNS7_0") = New FileInfo(Path.Combine(Folder, "AP4", "SNS7_0.mdb"))
        End Sub

        ''' <summary>
        ''' Copy makes a GUID-named copy in the fixture folder, so a test that changes a database
        ''' leaves the shared sample unchanged for the other tests.
        ''' </summary>
        Public Function Copy(strFile As String) As String
            Dim strNew As String = Path.Combine(Folder, Guid.NewGuid.ToString("N") & ".mdb")
            File.Copy(Path.Combine(Folder, strFile), strNew)
            Return strNew
        End Function
    End Class

    Private ReadOnly data As SampleData

    ''' <summary>
    ''' xUnit passes in the shared fixture instance through this constructor.
    ''' </summary>
    Public Sub New(fixture As SampleData)
        data = fixture
    End Sub

    ''' <summary>
    ''' A new AccessDatabase is opened on the shared sample file at each call; tests that write to a
    ''' database use Copy instead.
    ''' </summary>
    Private Function SampleSRS() As AccessDatabase
        Return New AccessDatabase(Path.Combine(data.Folder, "Samples", "SRS_sample.mdb"))
    End Function

    ''' <summary>
    ''' Takes the first column of each row as text and sorts it, so the assertions do not depend on
    ''' the order in which rows come back.
    ''' </summary>
    Private Shared Function Names(dt As DataTable) As String()
        Return dt.Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString).OrderBy(Function(s) s).ToArray
    End Function

    <Fact>
    Public Sub Search_SampleSRS_JoinsThroughSchemaLinks()
        ' Satellites with a Ku-band frequency (freq is reached from com_el through the grp linking table),
        ' received after 2016 and named like '%sat%'.
        Dim objSearch As New Search
        objSearch.Output.Add(New SQLExpression("Satellite", "[com_el].[sat_name]", typExpression.typString))
        Dim objAnd As New SQLLogical("AND")
        ' freq_min is in the freq table, not com_el, so ToSQL has to join the two through the grp
        ' linking table named in the schema.
        objAnd.Children.Add(New SQLCriteria(New SQLExpression("Min", "[freq].[freq_min]", typExpression.typNumeric), SQLCriteria.typCompOperator.greaterthanorequalto, New SQLValue(10700.0, typExpression.typNumeric)))
        objAnd.Children.Add(New SQLCriteria(New SQLExpression("Name", "[com_el].[sat_name]", typExpression.typString), SQLCriteria.typCompOperator.contains, New SQLValue("sat", typExpression.typString)))
        objAnd.Children.Add(New SQLCriteria(New SQLExpression("Received", "[com_el].[d_rcv]", typExpression.typDate), SQLCriteria.typCompOperator.greaterthan, New SQLValue(#1/1/2016#, typExpression.typDate)))
        objSearch.Criteria = objAnd

        ' The SNS7_0 schema supplies the links that ToSQL uses to build the joins.
        Dim dt As DataTable = AccessDatabase.PerformQuery(objSearch.ToSQL(Main.SCHEMAS("SNS7_0")), SampleSRS())
        Assert.Equal({"SAMPLESAT-128E"}, Names(dt))

        ' An empty value searches for Is Null; OR widens the result.
        objAnd.Type = SQLLogical.typLogical.typOR
        ' The same three children joined by OR match six satellites instead of one.
        Assert.Equal(6, AccessDatabase.PerformQuery(objSearch.ToSQL(Main.SCHEMAS("SNS7_0")), SampleSRS()).Rows.Count)
        ' A Nothing value with equals becomes an Is Null test; the sample has no row without a
        ' nominal longitude, so no rows come back.
        objSearch.Criteria = New SQLCriteria(New SQLExpression("Long", "[geo].[long_nom]", typExpression.typNumeric), SQLCriteria.typCompOperator.equals, New SQLValue(Nothing, typExpression.typNumeric))
        Assert.Equal(0, AccessDatabase.PerformQuery(objSearch.ToSQL(Main.SCHEMAS("SNS7_0")), SampleSRS()).Rows.Count)

        ' Beams of non-GSO systems: the f_all_orbit UNION goes through orbit_lnk for beams on some orbits only.
        Dim objBeams As New Search
        objBeams.Output.Add(New SQLExpression("Beam", "[s_beam].[beam_name]", typExpression.typString))
        objBeams.Output.Add(New SQLExpression("Orbit", "[orbit].[orb_id]", typExpression.typInteger))
        Dim dtBeams As DataTable = AccessDatabase.PerformQuery(objBeams.ToSQL(Main.SCHEMAS("SNS7_0")), SampleSRS())
        ' Beam and orbit are joined into one string so that pairs are compared: D1 appears on
        ' orbits 1 and 2, U1 on orbit 1 only.
        Assert.Equal({"D1|1", "D1|2", "U1|1"}, dtBeams.Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString & "|" & r(1).ToString).OrderBy(Function(s) s).ToArray)
    End Sub

    <Fact>
    Public Sub SchemaEditor_RenameLeftUnchangedAndTableLinkSectionsKeepTheLinks()
        ' The schema holds one field, one link named Satellite and one linking table with one
        ' table in each of its two sections.
        Dim schema As New Schema
        schema.TableFields.Add(New Schema.TableField("com_el", "sat_name", System.Data.OleDb.OleDbType.WChar, True, 20))
        Dim link As New Schema.Link With {.Name = "Satellite"}
        link.TableFields.Add("com_el.sat_name")
        schema.Links.Add(link)
        Dim linkTable As New Schema.LinkTable With {.Name = "Groups", .strTableToAdd = "grp"}
        linkTable.lstTableA.Add("com_el")
        linkTable.lstTableB.Add("freq")
        schema.LinkingTables.Add(linkTable)
        Using frm As New frmDatabaseSchema
            frm.Initialize(New frmDatabaseSchema.InitObject(schema))
            ' The form's controls are read as non-public instance properties through reflection.
            Dim find = Function(strName As String) frm.GetType.GetProperty(strName, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(frm)
            Dim treeFields As TreeView = find("treeFields"), treeLinks As TreeView = find("treeLinks"), treeTableLinks As TreeView = find("treeTableLinks")
            Dim btnRemove As ToolStripButton = find("toolTableLinksRemove")
            Dim handler = Function(strName As String) frm.GetType.GetMethod(strName, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
            ' Sets the node and then calls the form's AfterSelect handler directly, so the Remove
            ' button's state is worked out as it would be after a user's selection.
            Dim selectNode = Sub(tree As TreeView, n As TreeNode)
                                 tree.SelectedNode = n
                                 handler("tree_AfterSelect").Invoke(frm, {tree, New TreeViewEventArgs(n)})
                             End Sub

            ' A rename ended by Enter on the unchanged text, or by Escape, comes with no label.
            handler("tree_AfterLabelEdit").Invoke(frm, {treeLinks, New NodeLabelEditEventArgs(treeLinks.Nodes(0), Nothing)})

            ' A link can be removed, its sections (read by position) cannot, a table listed in one can.
            selectNode(treeTableLinks, treeTableLinks.Nodes(0))
            Assert.True(btnRemove.Enabled)
            ' Nodes(0).Nodes(1) is a section of the table link; its Remove stays disabled.
            selectNode(treeTableLinks, treeTableLinks.Nodes(0).Nodes(1))
            Assert.False(btnRemove.Enabled)
            selectNode(treeFields, treeFields.Nodes(0))
            ' The node under that section is a table listed in it; this one can be removed.
            selectNode(treeTableLinks, treeTableLinks.Nodes(0).Nodes(1).Nodes(0))
            Assert.True(btnRemove.Enabled)

            ' Only selections and an empty rename were made, so the saved schema must keep the
            ' link name and both section lists exactly as they were.
            Dim saved As Schema = CType(frm.SaveData(), frmDatabaseSchema.InitObject).objSchema
            Assert.Equal("Satellite", saved.Links.Single.Name)
            Assert.Equal({"com_el"}, saved.LinkingTables.Single.lstTableA)
            Assert.Equal({"freq"}, saved.LinkingTables.Single.lstTableB)
        End Using
    End Sub

    <Fact>
    Public Sub JetSql_FormsTheProgramSends()
        Dim db As New AccessDatabase(Path.Combine(data.Folder, Guid.NewGuid.ToString("N") & ".mdb"))
        ' Create makes a new empty database at a GUID-named path and reports success.
        Assert.True(db.Create())
        ' CREATE TABLE with the Jet types of AccessDatabase.Field, read back with their OleDb types and sizes.
        Dim tbl As New AccessDatabase.Table("t")
        tbl.Fields.Add(New AccessDatabase.Field("id", System.Data.OleDb.OleDbType.Integer, -1))
        tbl.Fields.Add(New AccessDatabase.Field("name", System.Data.OleDb.OleDbType.WChar, 20))
        ' A WChar given no size reads back with size 0, while the one sized 20 keeps 20.
        tbl.Fields.Add(New AccessDatabase.Field("memo", System.Data.OleDb.OleDbType.WChar))
        tbl.Fields.Add(New AccessDatabase.Field("flag", System.Data.OleDb.OleDbType.Boolean))
        tbl.Fields.Add(New AccessDatabase.Field("d", System.Data.OleDb.OleDbType.Date))
        tbl.Fields.Add(New AccessDatabase.Field("x", System.Data.OleDb.OleDbType.Double))
        tbl.Fields.Add(New AccessDatabase.Field("n", System.Data.OleDb.OleDbType.SmallInt))
        db.PerformNonQuery(tbl.ToCreateTableSQL)
        ' Single works because the new database contains only this one table.
        Dim read As AccessDatabase.Table = db.RetrieveTableFieldsFromDB.Single
        Assert.Equal({"Integer", "WChar", "WChar", "Boolean", "Date", "Double", "SmallInt"}, read.Fields.Select(Function(f) f.DataType.ToString).ToArray)
        Assert.Equal({20L, 0L}, {read.Fields(1).fieldSize, read.Fields(2).fieldSize})
        Assert.True(db.DoesTableExist("t"))
        Assert.False(db.DoesFieldExist("t", "nothere"))

        ' Rows written through UpdateData (the command builder path), typed as Jet types them.
        Dim dt As DataTable = db.PerformQuery("SELECT * from t")
        ' id is left empty in both rows and reads back as 1 and 2. The quote in O'NE checks that a
        ' single quote in the data survives the command-builder path.
        dt.Rows.Add(Nothing, "O'NE", "m", True, #5/1/2010#, 1.5, 1)
        dt.Rows.Add(Nothing, "TWO", Nothing, False, #1/31/2012 10:00:00 AM#, 2.5, 2)
        db.UpdateData("SELECT * from t", dt)
        Dim all As DataTable = db.PerformQuery("SELECT * FROM t")
        Assert.Equal(GetType(Integer), all.Columns("id").DataType)
        Assert.Equal(GetType(Boolean), all.Columns("flag").DataType)
        Assert.Equal({1, 2}, all.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("id"))).ToArray)

        Dim q = Function(sql As String) Names(db.PerformQuery(sql))
        ' Jet literals: True for a Boolean, # delimiters for a date, and & to join text, with the
        ' Double 1.5 read back as the text 1.5.
        Assert.Equal({"O'NE"}, q("SELECT [t].[name] FROM t WHERE [t].[flag] = True"))
        Assert.Equal({"TWO"}, q("SELECT [t].[name] FROM t WHERE [t].[d] > #01/01/2011 00:00:00#"))
        Assert.Equal({"TWO"}, q("SELECT [t].[name] FROM t WHERE [t].[name] = 'two'")) ' text compares without case, as in Jet
        Assert.Equal({"O'NE|1.5"}, q("SELECT [t].[name] & '|' & [t].[x] FROM t WHERE [t].[flag] = True"))
        ' EQV and XOR bind more loosely than AND and OR.
        Assert.Equal({"O'NE", "TWO"}, q("SELECT [t].[name] FROM t WHERE ([t].[flag] = True EQV [t].[x] < 2 AND [t].[n] = 1)"))
        ' As (n=1 OR flag=False) XOR x>1, each row gives True XOR True, which is False, so nothing
        ' is returned. As n=1 OR (...), O'NE would match.
        Assert.Empty(q("SELECT [t].[name] FROM t WHERE ([t].[n] = 1 OR [t].[flag] = False XOR [t].[x] > 1)"))
        ' The UNION combines O'NE (n=1) and TWO (memo Is Null).
        Assert.Equal({"O'NE", "TWO"}, q("SELECT [t].[name] FROM t WHERE [t].[n] = 1 UNION SELECT [t].[name] FROM t WHERE [t].[memo] Is Null;"))
        Assert.Equal(1, db.PerformQuery("Select TOP 1 * from t").Rows.Count)
        Assert.Equal(2, CInt(db.PerformQuery("SELECT MAX(n) AS [MAX] FROM t").Rows(0)("MAX")))

        db.PerformNonQuery("CREATE TABLE [u] ([n] SMALLINT)")
        db.PerformNonQuery("INSERT INTO u (n) VALUES (2)")
        ' Jet's multi-table DELETE removes the rows of t whose n matches a row of u, which is the
        ' one row with n=2.
        db.PerformNonQuery("DELETE [t].* FROM t,u WHERE t.n=u.n;")
        Assert.Equal({"O'NE"}, q("SELECT name FROM t"))
        db.PerformNonQuery("DELETE * FROM t WHERE n <= 1")
        Assert.Empty(q("SELECT name FROM t"))
        db.PerformNonQuery(tbl.ToRemoveTableSQL)
        Assert.False(db.DoesTableExist("t"))
        ' Once the table is dropped, a query on it throws; the exception type is compared by name.
        Assert.Equal("OleDbException", Assert.ThrowsAny(Of Exception)(Sub() db.PerformQuery("SELECT * FROM t")).GetType.Name)
    End Sub

    <Fact>
    Public Sub Export_ToNewDatabase_RoundTrip()
        Dim objCriteria As New SQLCriteria(New SQLExpression("NoticeID", "[notice].[ntc_id]", typExpression.typInteger), SQLCriteria.typCompOperator.equals, New SQLValue(100001, typExpression.typInteger))
        ' Loads notice 100001 from the sample SRS; exactly one notice matches.
        Dim objFiling As New FilingData(objCriteria, SampleSRS(), "SNS7_0")
        Assert.Single(objFiling.Notices)

        Dim objFile As New FileInfo(Path.Combine(data.Folder, Guid.NewGuid.ToString("N") & ".mdb"))
        ' The Progress has no handler, and CancellationToken.None means the export cannot be
        ' cancelled.
        objFiling.ExportToNewDB("export", objFile, New Progress(Of FilingData.ProgressEventArgs), CancellationToken.None)

        Dim strKey As String = ""
        ' The exported file has to pass validation and be recognised as the SNS7_0 schema.
        Assert.True(Main.ValidateSRSDatabase(Nothing, objFile.FullName, strKey, True))
        Assert.Equal("SNS7_0", strKey)
        Dim objExported As New AccessDatabase(objFile.FullName)
        Assert.Equal({"SAMPLESAT-13E"}, Names(objExported.PerformQuery("SELECT sat_name FROM com_el")))
        Assert.Equal({"1001", "1002"}, Names(objExported.PerformQuery("SELECT grp_id FROM emiss")))
        Assert.Equal({"PARIS", "TYPICAL"}, Names(objExported.PerformQuery("SELECT stn_name FROM e_as_stn")))
        ' With Nothing as criteria, the whole exported database is read, and it holds just the one
        ' notice that was exported.
        Assert.Single(New FilingData(Nothing, objExported, "SNS7_0").Notices)
    End Sub

    <Fact>
    Public Sub Article5Summaries_WholeTableAndTheOutputsRows()
        ' The output tree's Art. 5 "Summary" shows the whole table, "Summary (Filtered)" the rows of the selected output.
        Dim objPathData As DirectoryInfo = Main.PATH_DATA
        Main.PATH_DATA = New DirectoryInfo(data.Folder)
        Try
            Dim objDB As New Article5(Article5.enumVersion.WRC19)
            Dim objCriteria As New SQLCriteria(New SQLExpression("Region", "[art5].[region]", typExpression.typString), SQLCriteria.typCompOperator.equals, New SQLValue("R1", typExpression.typString))
            Dim objInit As New frmArticle5_Summary.InitObject(objDB, objDB.ToDataSourceItem, objCriteria, Nothing)
            Using frm As New frmArticle5_Summary, frmFiltered As New frmArticle5_SummaryFiltered
                Assert.Equal({"1", "2", "3", "4", "5", "6"}, Names(frm.RetrieveData(objInit)))
                ' The region R1 criteria narrow the six rows of the whole table to rows 1, 3 and
                ' 4.
                Assert.Equal({"1", "3", "4"}, Names(frmFiltered.RetrieveData(objInit)))
            End Using
        Finally
            Main.PATH_DATA = objPathData
        End Try
    End Sub

    <Fact>
    Public Sub OutputTree_OpensOnTheSampleSRS()
        ' The browser's output tree selects its database node on Initialize, which reads the undo and redo stacks.
        Using tree As New ctrlOutputTree
            ' Nothing is asserted: the test passes as long as Initialize on the sample completes
            ' without throwing.
            tree.Initialize(New OutputTreeObjects.DataSourceItem("SRS_sample", SampleSRS(), "SNS7_0"))
        End Using
    End Sub

    <Fact>
    Public Sub Properties_SearchDataHeadingsCanBeSelected()
        ' An output's properties list its search as OUTPUT and CRITERIA headings, which carry no Tag.
        Dim objSearch As New Search
        objSearch.Output.Add(New SQLExpression("Satellite", "[com_el].[sat_name]", typExpression.typString))
        objSearch.Criteria = New SQLCriteria(New SQLExpression("Name", "[com_el].[sat_name]", typExpression.typString), SQLCriteria.typCompOperator.equals, New SQLValue("SAMPLESAT-13E", typExpression.typString))
        Using tv As New TreeView With {.ImageList = New ImageList}, frm As New frmProperties
            Dim node As TreeNode = tv.Nodes.Add("SAMPLESAT-13E")
            node.Tag = New OutputTreeObjects.OutputItem("SAMPLESAT-13E") With {.Search = objSearch}
            ' Initialize returns True when the node's Tag holds an output item it can show.
            Assert.True(frm.Initialize(node, "SNS7_0", Nothing))
            Dim tree As TreeView = frm.Controls.Find("treeSearchData", True)(0)
            Dim btnDescription As Control = frm.Controls.Find("btnSearchDataDescription", True)(0)
            Dim selectNode = Sub(n As TreeNode)
                                 tree.SelectedNode = n
                                 GetType(frmProperties).GetMethod("treeSearchData_AfterSelect", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(frm, {tree, New TreeViewEventArgs(n)})
                             End Sub
            ' The first child under the first heading is an expression with a Tag, so the
            ' description button is enabled.
            selectNode(tree.Nodes(0).Nodes(0))
            Assert.True(btnDescription.Enabled)
            ' Each top-level heading has no Tag, so selecting it must disable the button.
            For Each heading As TreeNode In tree.Nodes
                selectNode(heading)
                Assert.False(btnDescription.Enabled)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub Criteria_ValueJustTypedIsWhatTheSearchFormValidates()
        ' The search form enables OK from ValidateData on DataChanged, which the criteria's label edit raises
        ' before the tree applies the new label (the tree's own OnAfterLabelEdit raises the edit here).
        Using ctrl As New ctrlCriteria
            Dim objReceived As New SQLExpression("Received", "[com_el].[d_rcv]", typExpression.typDate)
            ctrl.Initialize(New SQLCriteria(objReceived, SQLCriteria.typCompOperator.equals, objReceived.DefaultValue))
            Dim tree As TreeView = ctrl.Controls.Find("treeCriteria", True)(0)
            Dim strError As String = Nothing
            AddHandler ctrl.DataChanged, Sub() strError = ctrl.ValidateData()
            ' The third child of the criterion node is the one edited here.
            tree.SelectedNode = tree.Nodes(0).Nodes(2)
            ' OnAfterLabelEdit is called on the TreeView itself through reflection, so
            ' AfterLabelEdit is raised as it would be after a user's edit.
            Dim edit = Sub(strLabel As String) GetType(TreeView).GetMethod("OnAfterLabelEdit", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(tree, {New NodeLabelEditEventArgs(tree.SelectedNode, strLabel)})
            ' Month 13 and day 45 cannot be read as a date, so ValidateData has to report a type
            ' error for the label just typed.
            edit("2015-13-45")
            Assert.StartsWith("Incorrect data type", strError)
            ' A real calendar date clears the error, so ValidateData sees the new label even
            ' though the tree has not applied it yet.
            edit("2015-12-31")
            Assert.Equal("", strError)
        End Using
    End Sub

    <Fact>
    Public Sub ValidateSRSDatabase_KnowsGoodFilesAndRefusesOthers()
        Dim strKey As String = ""
        ' strKey is filled by reference with the schema key of the file that was recognised.
        Assert.True(Main.ValidateSRSDatabase(Nothing, Path.Combine(data.Folder, "Samples", "IFIC2900.mdb"), strKey, True))
        Assert.Equal("SNS7_0", strKey)
        Assert.True(Main.ValidateSRSDatabase(Nothing, Path.Combine(data.Folder, "art5_wrc19-db.mdb"), strKey, True))
        Assert.Equal("ART5", strKey)

        ' A database of no known schema, an SRS version without a schema, a file that is no database.
        Assert.False(Main.ValidateSRSDatabase(Nothing, Path.Combine(data.Folder, "Samples", "SpaceRefdb.mdb"), strKey, True))
        ' On a database of no known schema, the key is set back to empty.
        Assert.Equal("", strKey)
        Dim strOld As String = data.Copy(Path.Combine("Samples", "SRS_sample.mdb"))
        ' version_no is set to 3 in the copied file's srs_ooak table; the test expects validation
        ' to refuse this version.
        Call New AccessDatabase(strOld).PerformNonQuery("UPDATE srs_ooak SET version_no = 3")
        Assert.False(Main.ValidateSRSDatabase(Nothing, strOld, strKey, True))
        Dim strText As String = Path.Combine(data.Folder, "not-a-database.mdb")
        File.WriteAllText(strText, "not a database")
        Assert.False(Main.ValidateSRSDatabase(Nothing, strText, strKey, True))
    End Sub

    <Fact>
    Public Sub RunSRSMacro_RelinksSplitParts()
        ' A split SRS database: part 1 links freq, history and provn to part 2 (at a stale path until relinked).
        Dim strDir As String = Path.Combine(data.Folder, Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(strDir)
        Dim strPart1 As String = Path.Combine(strDir, "SRS9999_part1of2.mdb")
        Dim strPart2 As String = Path.Combine(strDir, "SRS9999_part2of2.mdb")
        File.Copy(Path.Combine(data.Folder, "Samples", "SRS_sample.mdb"), strPart1)
        File.Copy(Path.Combine(data.Folder, "Samples", "SRS_sample.mdb"), strPart2)
        Dim db1 As New AccessDatabase(strPart1)
        ' MSysLinks is created by hand with name and datasource columns. Each dropped table is
        ' then recorded there as linked to a part 2 path that does not exist.
        db1.PerformNonQuery("CREATE TABLE MSysLinks (name TEXT(64), datasource TEXT(255))")
        For Each strTable In {"freq", "history", "provn"}
            db1.PerformNonQuery("DROP TABLE [" & strTable & "]")
            db1.PerformNonQuery("INSERT INTO MSysLinks (name, datasource) VALUES ('" & strTable & "', 'C:\old\SRS9999_part2of2.mdb')")
        Next
        ' Before validation, freq cannot be read from part 1.
        Assert.Equal("OleDbException", Assert.ThrowsAny(Of Exception)(Sub() db1.PerformQuery("SELECT * FROM freq")).GetType.Name)

        Dim strKey As String = ""
        Assert.True(Main.ValidateSRSDatabase(Nothing, strPart1, strKey, True))
        ' After validation, freq reads part 2's copy of the sample, which has eight rows.
        Assert.Equal(8, db1.PerformQuery("SELECT * FROM freq").Rows.Count)
    End Sub

    <Fact>
    Public Sub Criteria_GroupReadAgainKeepsEachComparisonOnce()
        ' Each read of Data rebuilds the group from the tree, and the search form reads it each time its own Data is read.
        Using ctrl As New ctrlCriteria
            Dim objAdm As New SQLExpression("Administration", "[com_el].[adm]", typExpression.typString)
            Dim objSat As New SQLExpression("Satellite", "[com_el].[sat_name]", typExpression.typString)
            ctrl.Initialize(New SQLLogical(New SQLCriteria(objAdm, SQLCriteria.typCompOperator.equals, New SQLValue("F", typExpression.typString)),
                                           New SQLCriteria(objSat, SQLCriteria.typCompOperator.equals, New SQLValue("SAMPLESAT-13E", typExpression.typString))))
            ' Data is read twice. The SQL stays the same and the group keeps two children, so
            ' rebuilding on each read does not add the comparisons again.
            Dim strSQL As String = ctrl.Data.ToSQL
            Assert.Equal(strSQL, ctrl.Data.ToSQL)
            Assert.Equal(2, CType(ctrl.Data, SQLLogical).Children.Count)
        End Using
    End Sub

    <Fact>
    Public Sub SearchTree_LoadFromFileKeepsTheUsersOwnSearches()
        ' A search marked 1 in the eighth field is the user's own, kept when the master tree is updated.
        Dim strFile As String = Path.Combine(data.Folder, Guid.NewGuid.ToString("N") & ".csv")
        ' The first SEARCH line has seven fields and the second has eight, ending in 1, so only
        ' the second is marked as the user's own.
        File.WriteAllText(strFile, String.Join(vbCrLf, "FOLDER,1,Notice", "SEARCH,1,com_el,sat_name,130,Satellite Name,1", "SEARCH,1,com_el,adm,130,My Administration,0,1"))
        Using ctrl As New ctrlSearchTree
            ' Children(0) of the returned root is the Notice folder declared by the FOLDER line.
            Dim objFolder As TreeItem = ctrl.SearchTreeDataFromFile(strFile).Children(0)
            Assert.False(CType(objFolder.Children(0), SearchTreeObjects.SearchItem).UserGenerated)
            Assert.True(CType(objFolder.Children(1), SearchTreeObjects.SearchItem).UserGenerated)
        End Using
    End Sub

    <Fact>
    Public Sub OutputTree_ExtraMergeColumnBeforeTheBandColumn()
        ' A search with two merged frequency columns, then a band column: the band column moves left once the
        ' second merged column is set aside.
        Dim objSearch As New Search
        objSearch.Output = New List(Of SQLExpression) From {
            New SQLExpression("Uplink", "[grp].[freq_up]", typExpression.typCUSTOMFREQRANGEMERGE),
            New SQLExpression("Downlink", "[grp].[freq_dn]", typExpression.typCUSTOMFREQRANGEMERGE),
            New SQLExpression("Band", "[grp].[freq_band]", typExpression.typCUSTOMFREQBAND)}
        Dim dt As New DataTable
        dt.Columns.Add("up") : dt.Columns.Add("dn") : dt.Columns.Add("band")
        dt.Rows.Add("10700|11200", "10700|11200", "11450|11700")
        Using tree As New ctrlOutputTree
            ' ConstructOutputItemsFromDataTable is non-public, so it is invoked by reflection with
            ' no cancellation.
            Dim lst As List(Of OutputTreeObjects.OutputItem) = GetType(ctrlOutputTree).GetMethod("ConstructOutputItemsFromDataTable", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(tree, {dt, objSearch, CancellationToken.None})
            Assert.Single(lst)
            Assert.Equal(3, lst(0).Data.Count)
            ' The band column's 11450|11700 is shown as the Ku-Band name, even though one merged
            ' column was set aside before it.
            Assert.Equal("Ku-Band", lst(0).Data(2).ToString)
            Assert.IsType(Of SQLRange)(lst(0).Data(0))
            Assert.IsType(Of SQLRange)(lst(0).Data(1))

            ' With no band column, the second merged column comes back once.
            objSearch.Output.RemoveAt(2)
            dt.Columns.RemoveAt(2)
            lst = GetType(ctrlOutputTree).GetMethod("ConstructOutputItemsFromDataTable", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(tree, {dt, objSearch, CancellationToken.None})
            ' With no band column, both merged frequency columns are in the item, which has two
            ' values.
            Assert.Equal(2, lst(0).Data.Count)
        End Using
    End Sub

    <Fact>
    Public Sub Search_NegativeOperatorWithAList_ExcludesEveryItem()
        ' "Does not equal" SAMPLESAT-128E and SAMPLESAT-13E: neither of the two is left.
        Dim objSearch As New Search
        objSearch.Output.Add(New SQLExpression("Satellite", "[com_el].[sat_name]", typExpression.typString))
        ' doesnotequal with a list must exclude every listed value, not only the first one.
        objSearch.Criteria = New SQLCriteria(New SQLExpression("Name", "[com_el].[sat_name]", typExpression.typString), SQLCriteria.typCompOperator.doesnotequal,
                                             New SQLList(New SQLValue("SAMPLESAT-128E", typExpression.typString), New SQLValue("SAMPLESAT-13E", typExpression.typString)))
        Dim dt As DataTable = AccessDatabase.PerformQuery(objSearch.ToSQL(Main.SCHEMAS("SNS7_0")), SampleSRS())
        ' The four satellites left are those outside the list.
        Assert.Equal({"SAMPLE-LEO", "SAMPLE-MEO", "SAMPLESAT-16E", "SAMPLESAT-45W"}, Names(dt))
    End Sub

End Class
