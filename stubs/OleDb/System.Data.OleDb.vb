' Stand-in for the System.Data.OleDb members ZendaDor uses (Jet 4.0 provider), handing the work on to SQLite
' through Mono.Data.Sqlite (shipped with Mono). A database path in "Data Source=" is a plain SQLite 3 file,
' whatever its extension (.mdb). JetSql turns the Jet SQL the program sends into SQLite SQL; nothing more.
'
' Why a VB source file and not an assembly: System.Data.dll already holds System.Data.OleDb (which throws
' under Mono). Two referenced assemblies with the same full type name make VB report BC30560 (ambiguous),
' but a type declared in the compilation's own source wins silently over a referenced one. So ZendaDor.vbproj
' compiles this file into the program (<Compile Include="..\stubs\OleDb\System.Data.OleDb.vb" />) and no
' call in the project changes. OleDbType stays System.Data's enum. Linked tables (split SRS files, written by
' the ADOX stand-in into the table MSysLinks) are attached on Open and shown as temporary views.
Imports System.Data.Common
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public NotInheritable Class OleDbSchemaGuid
        Public Shared ReadOnly Tables As Guid = New Guid("c8b52229-5cf3-11ce-ade5-00aa0044773d")
        Public Shared ReadOnly Columns As Guid = New Guid("c8b52214-5cf3-11ce-ade5-00aa0044773d")
    End Class

    <Serializable>
    Public Class OleDbException
        Inherits DbException
        Public Sub New(message As String, Optional errorCode As Integer = -2147467259, Optional inner As Exception = Nothing)
            MyBase.New(message, inner)
            HResult = errorCode ' ErrorCode (from ExternalException) reads HResult
        End Sub
    End Class

    Public Class OleDbConnection
        Implements IDisposable

        Public Property ConnectionString As String = ""
        Friend Inner As SqliteConnection

        Public Sub New()
        End Sub
        Public Sub New(strConnection As String)
            ConnectionString = strConnection
        End Sub

        Public ReadOnly Property State As ConnectionState
            Get
                Return If(Inner Is Nothing, ConnectionState.Closed, ConnectionState.Open)
            End Get
        End Property

        Public ReadOnly Property DataSource As String
            Get
                Return JetSql.DataSource(ConnectionString)
            End Get
        End Property

        ''' <summary>
        ''' This stub makes no check for an already open connection. Open here replaces Inner with a
        ''' new connection, where OleDb throws InvalidOperationException.
        ''' </summary>
        Public Sub Open()
            Dim strPath As String = DataSource
            If strPath = "" OrElse Not File.Exists(strPath) Then Throw New OleDbException("Could not find file '" & strPath & "'.")
            Try
                Inner = New SqliteConnection("Data Source=" & strPath & ";Version=3;")
                Inner.Open()
                Exec("SELECT COUNT(*) FROM sqlite_master") ' refuses a file that is no database
                AttachLinks()
            Catch ex As SqliteException
                Close()
                Throw New OleDbException(ex.Message, -2147467259, ex)
            End Try
        End Sub

        ' Linked tables: MSysLinks(name, datasource) names the file holding each table.
        Private Sub AttachLinks()
            Dim dt = Query("SELECT name, datasource FROM MSysLinks", True)
            If dt Is Nothing Then Exit Sub
            Dim attached As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            For Each r As DataRow In dt.Rows
                Dim ds As String = r(1).ToString
                If Not File.Exists(ds) Then Continue For
                If Not attached.ContainsKey(ds) Then
                    attached(ds) = "lnk" & attached.Count
                    Exec("ATTACH DATABASE '" & ds.Replace("'", "''") & "' AS " & attached(ds))
                End If
                Exec("CREATE TEMP VIEW [" & r(0).ToString & "] AS SELECT * FROM " & attached(ds) & ".[" & r(0).ToString & "]")
            Next
        End Sub

        Friend Sub Exec(strSQL As String)
            Using cmd As New SqliteCommand(strSQL, Inner)
                cmd.ExecuteNonQuery()
            End Using
        End Sub

        ' Runs a plain SQLite query; Nothing when blnQuiet and it fails (e.g. no such table).
        Friend Function Query(strSQL As String, Optional blnQuiet As Boolean = False) As DataTable
            Try
                Using cmd As New SqliteCommand(strSQL, Inner)
                    Dim dt As New DataTable
                    JetSql.Fill(cmd, dt)
                    Return dt
                End Using
            Catch ex As SqliteException
                If blnQuiet Then Return Nothing
                Throw New OleDbException(ex.Message, -2147467259, ex)
            End Try
        End Function

        Public Sub Close()
            If Inner IsNot Nothing Then
                Inner.Dispose()
                Inner = Nothing
            End If
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

        ' Tables: restrictions {catalog, schema, name, type}; Columns: {catalog, schema, table, column}.
        Public Function GetOleDbSchemaTable(schema As Guid, restrictions As Object()) As DataTable
            ' Only the Tables and Columns rowsets are served, and the Columns rowset has fewer
            ' columns than OleDb gives, with DESCRIPTION always null. Any other Guid throws here,
            ' where OleDb serves many more rowsets.
            If schema = OleDbSchemaGuid.Tables Then
                Return GetSchema("Tables", Array.ConvertAll(If(restrictions, New Object() {}), Function(o) If(o Is Nothing, Nothing, o.ToString)))
            ElseIf schema = OleDbSchemaGuid.Columns Then
                Dim dt As New DataTable("Columns")
                For Each c In {"TABLE_NAME", "COLUMN_NAME", "DESCRIPTION"}
                    dt.Columns.Add(c, GetType(String))
                Next
                dt.Columns.Add("ORDINAL_POSITION", GetType(Long))
                dt.Columns.Add("DATA_TYPE", GetType(Integer))
                dt.Columns.Add("IS_NULLABLE", GetType(Boolean))
                dt.Columns.Add("CHARACTER_MAXIMUM_LENGTH", GetType(Long))
                Dim strTable As String = If(restrictions IsNot Nothing AndAlso restrictions.Length > 2 AndAlso restrictions(2) IsNot Nothing, restrictions(2).ToString, Nothing)
                For Each t As DataRow In GetSchema("Tables", {Nothing, Nothing, strTable, Nothing}).Rows
                    Dim info = Query("PRAGMA table_info([" & t("TABLE_NAME").ToString & "])")
                    For Each r As DataRow In info.Rows
                        Dim strDecl As String = r("type").ToString
                        Dim lngLen As Object = DBNull.Value
                        If JetSql.ClrType(strDecl) Is GetType(String) Then lngLen = JetSql.TextSize(strDecl)
                        dt.Rows.Add(t("TABLE_NAME"), r("name"), DBNull.Value, CLng(r("cid")) + 1, CInt(JetSql.OleType(strDecl)), CLng(r("notnull")) = 0, lngLen)
                    Next
                Next
                Return dt
            End If
            Throw New OleDbException("Schema rowset not supported by the SQLite stand-in.")
        End Function

        Public Function GetSchema(collectionName As String, restrictionValues As String()) As DataTable
            ' Only the Tables collection exists here, with four columns. OleDb also answers other
            ' collection names and gives Tables more columns.
            If collectionName <> "Tables" Then Throw New OleDbException("Schema collection not supported by the SQLite stand-in.")
            Dim dt As New DataTable("Tables")
            For Each c In {"TABLE_CATALOG", "TABLE_SCHEMA", "TABLE_NAME", "TABLE_TYPE"}
                dt.Columns.Add(c, GetType(String))
            Next
            Dim src = Query("SELECT name, type, 0 AS t FROM sqlite_master WHERE type IN ('table','view') UNION ALL SELECT name, type, 1 FROM sqlite_temp_master WHERE type = 'view' ORDER BY name")
            For Each r As DataRow In src.Rows
                Dim strName As String = r(0).ToString
                If strName.StartsWith("sqlite_") Then Continue For
                Dim strType As String = If(CLng(r(2)) = 1, "LINK", If(strName.StartsWith("MSys"), "SYSTEM TABLE", If(r(1).ToString = "view", "VIEW", "TABLE")))
                If restrictionValues IsNot Nothing Then
                    If restrictionValues.Length > 2 AndAlso restrictionValues(2) IsNot Nothing AndAlso Not String.Equals(restrictionValues(2), strName, StringComparison.OrdinalIgnoreCase) Then Continue For
                    If restrictionValues.Length > 3 AndAlso restrictionValues(3) IsNot Nothing AndAlso restrictionValues(3) <> strType Then Continue For
                End If
                dt.Rows.Add(DBNull.Value, DBNull.Value, strName, strType)
            Next
            Return dt
        End Function

        Friend Function RequireOpen() As SqliteConnection
            If Inner Is Nothing Then Throw New InvalidOperationException("The connection is not open.")
            Return Inner
        End Function
    End Class

    Public Class OleDbCommand
        Implements IDisposable

        Public Property CommandText As String
        Public Property Connection As OleDbConnection
        ''' <summary>
        ''' CommandType is stored but never read, so every command runs as text. OleDb treats
        ''' StoredProcedure and TableDirect differently.
        ''' </summary>
        Public Property CommandType As CommandType = CommandType.Text

        Public Sub New()
        End Sub
        Public Sub New(strSQL As String)
            CommandText = strSQL
        End Sub
        Public Sub New(strSQL As String, conn As OleDbConnection)
            CommandText = strSQL
            Connection = conn
        End Sub

        Public Function ExecuteNonQuery() As Integer
            Dim strAttach As String = Nothing
            Dim strSQL As String = JetSql.Translate(CommandText, strAttach)
            ' With no Connection set, this throws NullReferenceException here, where OleDb throws
            ' InvalidOperationException.
            Dim conn = Connection.RequireOpen
            Try
                If strAttach IsNot Nothing Then
                    If Not File.Exists(strAttach) Then Throw New OleDbException("Could not find file '" & strAttach & "'.")
                    Connection.Exec("ATTACH DATABASE '" & strAttach.Replace("'", "''") & "' AS " & JetSql.IN_DB)
                End If
                Try
                    Using cmd As New SqliteCommand(strSQL, conn)
                        Return cmd.ExecuteNonQuery()
                    End Using
                Finally
                    If strAttach IsNot Nothing Then Connection.Exec("DETACH DATABASE " & JetSql.IN_DB)
                End Try
            Catch ex As SqliteException
                Throw New OleDbException(ex.Message, -2147467259, ex)
            End Try
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class OleDbDataAdapter
        Implements IDisposable

        Public Property SelectCommand As OleDbCommand

        Public Sub New()
        End Sub
        Public Sub New(cmd As OleDbCommand)
            SelectCommand = cmd
        End Sub
        Public Sub New(strSQL As String, conn As OleDbConnection)
            SelectCommand = New OleDbCommand(strSQL, conn)
        End Sub

        ' Opens and closes the connection when it was closed; leaves an open one open.
        Public Function Fill(dt As DataTable) As Integer
            ' Rows are always appended, and afterwards all of dt's changes are accepted, including
            ' pending ones from before. OleDb merges rows on a primary key and accepts only the
            ' rows it loads.
            Dim conn = SelectCommand.Connection
            Dim blnOpened As Boolean = conn.State = ConnectionState.Closed
            If blnOpened Then conn.Open()
            Try
                Using cmd As New SqliteCommand(JetSql.Translate(SelectCommand.CommandText, Nothing), conn.Inner)
                    Return JetSql.Fill(cmd, dt)
                End Using
            Catch ex As SqliteException
                Throw New OleDbException(ex.Message, -2147467259, ex)
            Finally
                If blnOpened Then conn.Close()
            End Try
        End Function

        ' Writes the rows' changes back to the single table of SelectCommand, keyed on its primary key
        ' (or on all original values when it has none), as the command builder's commands would.
        Public Function Update(dt As DataTable) As Integer
            ' Unlike OleDb, Update here needs no builder or update commands. It keys on all
            ' columns of a table without a primary key instead of refusing. A change that matches
            ' no row simply counts zero rather than raising DBConcurrencyException.
            Dim m = Regex.Match(SelectCommand.CommandText, "\bFROM\s+\[?([^\s\];]+)\]?", RegexOptions.IgnoreCase)
            If Not m.Success Then Throw New InvalidOperationException("Update needs a single-table SELECT.")
            Dim strTable As String = m.Groups(1).Value
            Dim conn = SelectCommand.Connection
            Dim blnOpened As Boolean = conn.State = ConnectionState.Closed
            If blnOpened Then conn.Open()
            Dim intCount As Integer = 0
            Try
                Dim info = conn.Query("PRAGMA table_info([" & strTable & "])")
                Dim lstCols As New List(Of String), lstKeys As New List(Of String)
                For Each r As DataRow In info.Rows
                    If dt.Columns.Contains(r("name").ToString) Then
                        lstCols.Add(r("name").ToString)
                        If CLng(r("pk")) > 0 Then lstKeys.Add(r("name").ToString)
                    End If
                Next
                If lstKeys.Count = 0 Then lstKeys.AddRange(lstCols)
                Using tr = conn.Inner.BeginTransaction
                    For Each row As DataRow In dt.Rows
                        Dim cmd As New SqliteCommand("", conn.Inner, tr)
                        Select Case row.RowState
                            Case DataRowState.Added
                                Dim lstIns As New List(Of String)
                                For Each c In lstCols
                                    If Not IsDBNull(row(c)) Then lstIns.Add(c)
                                Next
                                cmd.CommandText = "INSERT INTO [" & strTable & "] ([" & String.Join("],[", lstIns) & "]) VALUES (" & String.Join(",", lstIns.Select(Function(c, i) "@v" & i)) & ")"
                                For i = 0 To lstIns.Count - 1
                                    cmd.Parameters.Add(New SqliteParameter("@v" & i, JetSql.ToDb(row(lstIns(i)))))
                                Next
                            Case DataRowState.Modified
                                cmd.CommandText = "UPDATE [" & strTable & "] SET " & String.Join(",", lstCols.Select(Function(c, i) "[" & c & "]=@v" & i)) & KeyWhere(cmd, row, lstKeys)
                                For i = 0 To lstCols.Count - 1
                                    cmd.Parameters.Add(New SqliteParameter("@v" & i, JetSql.ToDb(row(lstCols(i)))))
                                Next
                            Case DataRowState.Deleted
                                cmd.CommandText = "DELETE FROM [" & strTable & "]" & KeyWhere(cmd, row, lstKeys)
                            Case Else
                                Continue For
                        End Select
                        intCount += cmd.ExecuteNonQuery()
                        cmd.Dispose()
                    Next
                    tr.Commit()
                End Using
                dt.AcceptChanges()
            Catch ex As SqliteException
                Throw New OleDbException(ex.Message, -2147467259, ex)
            Finally
                If blnOpened Then conn.Close()
            End Try
            Return intCount
        End Function

        Private Shared Function KeyWhere(cmd As SqliteCommand, row As DataRow, lstKeys As List(Of String)) As String
            Dim lst As New List(Of String)
            For i = 0 To lstKeys.Count - 1
                lst.Add("[" & lstKeys(i) & "] IS @k" & i)
                cmd.Parameters.Add(New SqliteParameter("@k" & i, JetSql.ToDb(row(lstKeys(i), DataRowVersion.Original))))
            Next
            Return " WHERE " & String.Join(" AND ", lst)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ' The adapter's Update writes the changes itself, as the commands this builder generates would.
    Public Class OleDbCommandBuilder
        Implements IDisposable

        ''' <summary>
        ''' QuotePrefix and QuoteSuffix are kept but never used, because Update always brackets
        ''' names itself.
        ''' </summary>
        Public Property QuotePrefix As String = ""
        Public Property QuoteSuffix As String = ""
        Public Property DataAdapter As OleDbDataAdapter

        Public Sub New(da As OleDbDataAdapter)
            DataAdapter = da
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>
    ''' Jet SQL to SQLite, and the Jet column types. Only the forms the program sends: [brackets] (SQLite's own),
    ''' comma joins and UNION (the same), &amp; concatenation, #dates#, True/False, EQV/XOR, TOP n, DELETE * and
    ''' DELETE [t].* FROM t,u..., INSERT INTO t IN 'file', and the CREATE TABLE types (AUTOINCREMENT).
    ''' </summary>
    Friend NotInheritable Class JetSql
        Friend Const IN_DB As String = "jet_in_db"
        Private Const DATE_FORMAT As String = "yyyy-MM-dd HH:mm:ss"

        Friend Shared Function DataSource(strConnection As String) As String
            For Each part In Split(If(strConnection, ""), ";")
                Dim i As Integer = part.IndexOf("="c)
                If i > 0 AndAlso part.Substring(0, i).Trim.Equals("Data Source", StringComparison.OrdinalIgnoreCase) Then Return part.Substring(i + 1).Trim
            Next
            Return ""
        End Function

        Friend Shared Function Translate(strSQL As String, ByRef strAttach As String) As String
            Dim s As String = strSQL.Trim
            Dim m As Match = Regex.Match(s, "^INSERT\s+INTO\s+(\S+)\s+IN\s+'((?:[^']|'')*)'\s+(.*)$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            If m.Success Then
                strAttach = m.Groups(2).Value.Replace("''", "'")
                s = "INSERT INTO " & IN_DB & "." & m.Groups(1).Value & " " & m.Groups(3).Value
            End If
            s = Regex.Replace(s, "^DELETE\s+\*\s+FROM\b", "DELETE FROM", RegexOptions.IgnoreCase)
            m = Regex.Match(s, "^DELETE\s+(\[[^\]]+\]|\w+)\.\*\s+FROM\s+(.*?);?\s*$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            If m.Success Then s = "DELETE FROM " & m.Groups(1).Value & " WHERE rowid IN (SELECT " & m.Groups(1).Value & ".rowid FROM " & m.Groups(2).Value & ")"
            m = Regex.Match(s, "^SELECT\s+(DISTINCT\s+)?TOP\s+(\d+)\s+(.*?);?\s*$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            ' SQLite's LIMIT cuts at exactly n rows, while Jet's TOP n also returns any rows tied
            ' with the last one under the ORDER BY.
            If m.Success Then s = "SELECT " & m.Groups(1).Value & m.Groups(3).Value & " LIMIT " & m.Groups(2).Value
            If Regex.IsMatch(s, "^CREATE\s+TABLE\b", RegexOptions.IgnoreCase) Then
                s = Regex.Replace(s, "\bAUTOINCREMENT\b", "INTEGER PRIMARY KEY AUTOINCREMENT", RegexOptions.IgnoreCase)
                s = Regex.Replace(s, "(?<=\s)(TEXT\s*\(\d+\)|MEMO)(?=\s*(,|\)|NOT\b))", "$1 COLLATE NOCASE", RegexOptions.IgnoreCase) ' Jet compares text without case
            End If
            Return Logic(Tokens(s))
        End Function

        ' Outside 'strings' and [names]: #date# literals, &amp;, True and False.
        Private Shared Function Tokens(s As String) As String
            Dim sb As New StringBuilder
            Dim i As Integer = 0
            While i < s.Length
                Dim c As Char = s(i)
                If c = "'"c OrElse c = "["c Then
                    Dim j As Integer = SkipQuoted(s, i)
                    sb.Append(s, i, j - i)
                    i = j
                ElseIf c = "#"c AndAlso s.IndexOf("#"c, i + 1) > i Then
                    Dim j As Integer = s.IndexOf("#"c, i + 1)
                    Dim d As DateTime = DateTime.Parse(s.Substring(i + 1, j - i - 1), CultureInfo.InvariantCulture)
                    sb.Append("'" & d.ToString(DATE_FORMAT, CultureInfo.InvariantCulture) & "'")
                    i = j + 1
                ElseIf c = "&"c Then
                    ' Jet's & treats Null as an empty string, while SQLite's || gives NULL when
                    ' either side is NULL.
                    sb.Append("||")
                    i += 1
                ElseIf Char.IsLetter(c) OrElse c = "_"c Then
                    Dim j As Integer = i
                    While j < s.Length AndAlso (Char.IsLetterOrDigit(s(j)) OrElse s(j) = "_"c)
                        j += 1
                    End While
                    Dim w As String = s.Substring(i, j - i)
                    Dim blnMember As Boolean = i > 0 AndAlso s(i - 1) = "."c
                    ' True becomes 1 here, matching how ToDb stores it. Jet itself holds True as
                    ' -1, so SQL that compares a Yes/No field with -1 or sums it gives other
                    ' results here.
                    If Not blnMember AndAlso w.Equals("True", StringComparison.OrdinalIgnoreCase) Then
                        sb.Append("1")
                    ElseIf Not blnMember AndAlso w.Equals("False", StringComparison.OrdinalIgnoreCase) Then
                        sb.Append("0")
                    Else
                        sb.Append(w)
                    End If
                    i = j
                Else
                    sb.Append(c)
                    i += 1
                End If
            End While
            Return sb.ToString
        End Function

        ' Index just past the quoted string or bracketed name starting at i.
        Private Shared Function SkipQuoted(s As String, i As Integer) As Integer
            If s(i) = "["c Then
                Dim j As Integer = s.IndexOf("]"c, i)
                Return If(j < 0, s.Length, j + 1)
            End If
            Dim k As Integer = i + 1
            While k < s.Length
                If s(k) = "'"c Then
                    If k + 1 < s.Length AndAlso s(k + 1) = "'"c Then
                        k += 2
                        Continue While
                    End If
                    Return k + 1
                End If
                k += 1
            End While
            Return s.Length
        End Function

        ' EQV and XOR bind more loosely than AND and OR in Jet: inside each bracket level, a EQV b becomes
        ' ((a) = (b)) and a XOR b becomes ((a) <> (b)).
        Private Shared Function Logic(s As String) As String
            Dim sb As New StringBuilder
            Dim i As Integer = 0
            While i < s.Length
                Dim c As Char = s(i)
                If c = "'"c OrElse c = "["c Then
                    Dim j As Integer = SkipQuoted(s, i)
                    sb.Append(s, i, j - i)
                    i = j
                ElseIf c = "("c Then
                    Dim j As Integer = CloseParen(s, i)
                    sb.Append("(" & Logic(s.Substring(i + 1, j - i - 1)) & ")")
                    i = j + 1
                Else
                    sb.Append(c)
                    i += 1
                End If
            End While
            Return Fold(sb.ToString, "EQV", "=")
        End Function

        Private Shared Function Fold(s As String, strWord As String, strOp As String) As String
            Dim parts As List(Of String) = SplitTop(s, strWord)
            If strWord = "EQV" Then parts = parts.Select(Function(p) Fold(p, "XOR", "<>")).ToList
            If parts.Count = 1 Then Return parts(0)
            Dim r As String = "(" & parts(0).Trim & ")"
            For k = 1 To parts.Count - 1
                r = "(" & r & " " & strOp & " (" & parts(k).Trim & "))"
            Next
            Return r
        End Function

        Private Shared Function SplitTop(s As String, strWord As String) As List(Of String)
            Dim lst As New List(Of String)
            Dim intStart As Integer = 0, intDepth As Integer = 0, i As Integer = 0
            While i < s.Length
                Dim c As Char = s(i)
                If c = "'"c OrElse c = "["c Then
                    i = SkipQuoted(s, i)
                    Continue While
                ElseIf c = "("c Then
                    intDepth += 1
                ElseIf c = ")"c Then
                    intDepth -= 1
                ElseIf intDepth = 0 AndAlso String.Compare(s, i, strWord, 0, strWord.Length, StringComparison.OrdinalIgnoreCase) = 0 AndAlso
                        (i = 0 OrElse Not Char.IsLetterOrDigit(s(i - 1))) AndAlso (i + strWord.Length >= s.Length OrElse Not Char.IsLetterOrDigit(s(i + strWord.Length))) Then
                    lst.Add(s.Substring(intStart, i - intStart))
                    i += strWord.Length
                    intStart = i
                    Continue While
                End If
                i += 1
            End While
            lst.Add(s.Substring(intStart))
            Return lst
        End Function

        Private Shared Function CloseParen(s As String, i As Integer) As Integer
            Dim intDepth As Integer = 0
            Dim k As Integer = i
            While k < s.Length
                Dim c As Char = s(k)
                If c = "'"c OrElse c = "["c Then
                    k = SkipQuoted(s, k)
                    Continue While
                ElseIf c = "("c Then
                    intDepth += 1
                ElseIf c = ")"c Then
                    intDepth -= 1
                    If intDepth = 0 Then Return k
                End If
                k += 1
            End While
            Return s.Length
        End Function

        ' Jet column type (from the declared SQLite type) to the CLR type OleDb gives for it.
        Friend Shared Function ClrType(strDecl As String) As Type
            Select Case Regex.Replace(If(strDecl, ""), "\s*\(.*$", "").Trim.ToUpperInvariant
                Case "TEXT", "MEMO", "CHAR", "VARCHAR", "LONGTEXT", "STRING" : Return GetType(String)
                Case "YESNO", "BIT", "BOOLEAN", "LOGICAL" : Return GetType(Boolean)
                Case "CURRENCY", "MONEY", "DECIMAL", "NUMERIC" : Return GetType(Decimal)
                Case "DATETIME", "DATE", "TIME" : Return GetType(DateTime)
                Case "BYTE", "TINYINT" : Return GetType(Byte)
                Case "SMALLINT", "SHORT" : Return GetType(Short)
                Case "INTEGER", "INT", "LONG", "COUNTER", "AUTOINCREMENT" : Return GetType(Integer)
                Case "SINGLE", "REAL" : Return GetType(Single)
                Case "DOUBLE", "FLOAT" : Return GetType(Double)
                Case Else : Return Nothing
            End Select
        End Function

        Friend Shared Function OleType(strDecl As String) As OleDbType
            Dim t As Type = ClrType(strDecl)
            If t Is GetType(Boolean) Then Return OleDbType.Boolean
            If t Is GetType(Decimal) Then Return If(strDecl.ToUpperInvariant.StartsWith("CURRENCY") OrElse strDecl.ToUpperInvariant.StartsWith("MONEY"), OleDbType.Currency, OleDbType.Numeric)
            If t Is GetType(DateTime) Then Return OleDbType.Date
            If t Is GetType(Byte) Then Return OleDbType.UnsignedTinyInt
            If t Is GetType(Short) Then Return OleDbType.SmallInt
            If t Is GetType(Integer) Then Return OleDbType.Integer
            If t Is GetType(Single) Then Return OleDbType.Single
            If t Is GetType(Double) Then Return OleDbType.Double
            Return OleDbType.WChar
        End Function

        ' TEXT(n) gives n; MEMO (long text) gives 0; TEXT alone 255.
        Friend Shared Function TextSize(strDecl As String) As Long
            Dim m = Regex.Match(strDecl, "\((\d+)\)")
            If m.Success Then Return CLng(m.Groups(1).Value)
            Return If(strDecl.ToUpperInvariant.StartsWith("MEMO") OrElse strDecl.ToUpperInvariant.StartsWith("LONGTEXT"), 0, 255)
        End Function

        Friend Shared Function ToDb(value As Object) As Object
            If TypeOf value Is DateTime Then Return CType(value, DateTime).ToString(DATE_FORMAT, CultureInfo.InvariantCulture)
            If TypeOf value Is Boolean Then Return If(CBool(value), 1, 0)
            Return value
        End Function

        ' Fills dt with the result, typed as Jet would type it. A name that comes from two tables becomes
        ' "table.name", as Jet names it.
        Friend Shared Function Fill(cmd As SqliteCommand, dt As DataTable) As Integer
            Using rd As SqliteDataReader = cmd.ExecuteReader()
                Dim n As Integer = rd.FieldCount
                Dim names(n - 1) As String, types(n - 1) As Type
                For i = 0 To n - 1
                    names(i) = rd.GetName(i)
                    If Not Regex.IsMatch(names(i), "^[\w ]+$") Then names(i) = "Expr" & (1000 + i) ' unnamed expression, as Jet names it
                    types(i) = ClrType(rd.GetDataTypeName(i))
                Next
                If names.Distinct(StringComparer.OrdinalIgnoreCase).Count < n Then
                    Dim st As DataTable = rd.GetSchemaTable
                    Dim orig As String() = CType(names.Clone, String())
                    For i = 0 To n - 1
                        Dim k As Integer = i
                        If orig.Where(Function(x) String.Equals(x, orig(k), StringComparison.OrdinalIgnoreCase)).Count > 1 AndAlso Not IsDBNull(st.Rows(i)("BaseTableName")) Then
                            names(i) = st.Rows(i)("BaseTableName").ToString & "." & names(i)
                        End If
                    Next
                End If
                Dim rows As New List(Of Object())
                While rd.Read()
                    Dim vals(n - 1) As Object
                    For i = 0 To n - 1
                        vals(i) = If(types(i) Is Nothing, rd.GetValue(i), RawValue(rd, i))
                    Next
                    rows.Add(vals)
                End While
                For i = 0 To n - 1
                    If types(i) Is Nothing Then
                        Dim k As Integer = i
                        Dim first = rows.Select(Function(r) r(k)).FirstOrDefault(Function(v) Not IsDBNull(v))
                        types(i) = If(first Is Nothing, GetType(String), If(TypeOf first Is Long, GetType(Integer), first.GetType))
                    End If
                    If Not dt.Columns.Contains(names(i)) Then dt.Columns.Add(names(i), types(i))
                Next
                dt.BeginLoadData()
                For Each vals In rows
                    Dim row As DataRow = dt.NewRow
                    For i = 0 To n - 1
                        If Not IsDBNull(vals(i)) Then row(names(i)) = ConvertTo(vals(i), dt.Columns(names(i)).DataType)
                    Next
                    dt.Rows.Add(row)
                Next
                dt.EndLoadData()
                dt.AcceptChanges()
                Return rows.Count
            End Using
        End Function

        Private Shared Function RawValue(rd As SqliteDataReader, i As Integer) As Object
            If rd.IsDBNull(i) Then Return DBNull.Value
            Try
                Return rd.GetValue(i)
            Catch ex As FormatException
                Return rd.GetString(i)
            End Try
        End Function

        Private Shared Function ConvertTo(value As Object, t As Type) As Object
            If value.GetType Is t Then Return value
            If t Is GetType(DateTime) AndAlso TypeOf value Is String Then Return DateTime.Parse(CStr(value), CultureInfo.InvariantCulture)
            If t Is GetType(Boolean) Then Return Convert.ToDouble(value, CultureInfo.InvariantCulture) <> 0
            If t Is GetType(String) AndAlso TypeOf value Is Double Then Return CDbl(value).ToString("R", CultureInfo.InvariantCulture)
            Return Convert.ChangeType(value, t, CultureInfo.InvariantCulture)
        End Function
    End Class

End Namespace
