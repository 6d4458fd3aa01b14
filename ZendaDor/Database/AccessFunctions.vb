' Wraps one Jet database file, reached through the Jet 4.0 OLE DB provider. It can create the
' file, test and open connections, run queries and non-queries, write DataTable changes back, and
' read the table and column schema. Every instance method builds its connection string from the
' public path, credential and workgroup fields, so those must be set before any call. Most methods
' open their own connection and dispose it in a Finally block. The nested Table and Field types
' turn schema read from the file into CREATE and DROP statements, while LookupTable caches a whole
' table in memory for repeated searches by column value.
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.IO
Imports ADOX
Imports System.Runtime.InteropServices

Namespace Database
    ''' <summary>
    ''' Holds connection settings only and keeps no connection between calls, so a Clone or a
    ''' serialized copy reaches the same file with the same credentials.
    ''' </summary>
    <Serializable()> _
    Public Class AccessDatabase

#Region "Constructors"

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Only the path is set, so ConnectionString yields the plain form with just the provider
        ''' and data source.
        ''' </summary>
        Public Sub New(ByVal strPath As String)
            Path = strPath
        End Sub
        ''' <summary>
        ''' Sets needPassword with no user name, so ConnectionString picks the database password
        ''' form rather than user id and password.
        ''' </summary>
        Public Sub New(ByVal strPath As String, ByVal strPassword As String)
            Path = strPath
            needPassword = True
            Password = strPassword
        End Sub
        ''' <summary>
        ''' With a non-empty user name and no workgroup file, ConnectionString sends User Id and
        ''' Password instead of a database password.
        ''' </summary>
        Public Sub New(ByVal strPath As String, ByVal strUsername As String, ByVal strPassword As String)
            Path = strPath
            needPassword = True
            UserName = strUsername
            Password = strPassword
        End Sub

        ''' <summary>
        ''' Also sets needWorkBook, which makes ConnectionString add the Jet OLEDB:System Database
        ''' key pointing at WorkBookPath along with the user credentials.
        ''' </summary>
        Public Sub New(ByVal strPath As String, ByVal strWorkBookPath As String, ByVal strUsername As String, ByVal strPassword As String)
            Path = strPath
            needPassword = True
            UserName = strUsername
            Password = strPassword

            needWorkBook = True
            WorkBookPath = strWorkBookPath

        End Sub
#End Region

#Region "Class Variables"

        ''' <summary>
        ''' Passed to FileInfo in ConnectionString, so a relative path resolves against the process
        ''' working directory; it must be set before any connection is made.
        ''' </summary>
        Public Path As String = Nothing
        ''' <summary>
        ''' Chooses between the credential forms of the connection string; while it is False,
        ''' UserName, Password and the workgroup settings are ignored.
        ''' </summary>
        Public needPassword As Boolean = False
        Public UserName As String = Nothing
        Public Password As String = Nothing

        ''' <summary>
        ''' Only read when needPassword is also True.
        ''' </summary>
        Public needWorkBook As Boolean = False
        Public WorkBookPath As String = Nothing

#End Region

        ''' <summary>
        ''' Creates a new empty database file at Path through the ADOX catalog, using the same
        ''' connection string the other methods open with.
        ''' </summary>
        Public Function Create() As Boolean

            Dim Success As Boolean = False
            ' Create the access database
            Dim Cat As Catalog = New Catalog
            Try
                ' Failures propagate as exceptions, so in practice the method either returns True
                ' or throws.
                Cat.Create(ConnectionString)
                ' The catalog holds an open connection to the new file; closing it here releases
                ' that connection before later OLE DB connections are made.
                DirectCast(Cat.ActiveConnection, ADODB.Connection).Close()
                Success = True
            Catch ex As COMException
                Throw
            Finally
                ' Release resources
                Cat = Nothing
            End Try

            Return Success
        End Function

        ''' <summary>
        ''' Reports whether a connection can be opened without throwing; on failure the provider's
        ''' message is written back into strError and False is returned.
        ''' </summary>
        Public Function Test(Optional ByRef strError As String = "") As Boolean
            Dim Success As Boolean = True

            ' The Using block disposes the connection whether or not Open succeeded, so a
            ' successful test leaves nothing open.
            Using oCon As New System.Data.OleDb.OleDbConnection
                oCon.ConnectionString = ConnectionString()
                Try
                    oCon.Open()
                Catch ex As Exception
                    strError = ex.Message
                    Success = False
                End Try
            End Using

            Return Success

        End Function

        ''' <summary>
        ''' Returns an already opened connection that the caller owns and must hand to Close; if
        ''' Open throws, the exception propagates and no connection is returned.
        ''' </summary>
        Public Function Open() As OleDbConnection
            Dim myConn As New OleDbConnection
            myConn.ConnectionString = ConnectionString()
            Try
                myConn.Open()
            Catch exp As OleDbException
                Throw
            Catch exp As Exception
                Throw
            End Try

            Return myConn

        End Function

        ''' <summary>
        ''' Disposing also closes the connection; being shared, it serves both the Finally blocks
        ''' below and callers holding the result of Open.
        ''' </summary>
        Public Shared Sub Close(ByVal ODC As OleDbConnection)

            ODC.Dispose()

        End Sub

        ''' <summary>
        ''' Runs the query on a connection the caller supplies and leaves that connection as it
        ''' found it, because Fill opens and closes a closed connection by itself.
        ''' </summary>
        Public Function PerformQuery(ByVal SQL As String, ByVal ODC As OleDbConnection) As DataTable

            Dim DT As New DataTable
            Dim DA As New OleDbDataAdapter

            DA.SelectCommand = New OleDbCommand(SQL, ODC)
            DA.Fill(DT)
            DA.Dispose()

            Return DT

        End Function

        ''' <summary>
        ''' Opens a private connection for one query and disposes both the adapter and the
        ''' connection in Finally, so nothing stays open after the table returns or an error is
        ''' thrown.
        ''' </summary>
        Public Function PerformQuery(ByVal SQL As String) As DataTable

            Dim DT As New DataTable
            Dim DA As New OleDbDataAdapter
            Dim ODC As New OleDbConnection
            ODC.ConnectionString = ConnectionString()
            Try
                ODC.Open()

                ' The empty check comes after Open, so an unreachable file fails first with the
                ' provider's error even when no SQL was given.
                If SQL = "" Then Throw New Exception("No SQL query specified")
                DA.SelectCommand = New OleDbCommand(SQL, ODC)
                DA.Fill(DT)

            Catch exp As OleDbException
                Throw

            Catch exp As Exception
                Throw

            Finally
                DA.Dispose()

                Close(ODC)

            End Try

            Return DT

        End Function

        ''' <summary>
        ''' Executes a non-query SQL statement
        ''' </summary>
        ''' <param name="SQL">The SQL statement to be performed</param>
        Public Sub PerformNonQuery(ByVal SQL As String)
            ' Each call opens and disposes its own connection, so statements issued through
            ' separate calls share no connection or transaction.
            Dim ODC As New OleDbConnection
            ODC.ConnectionString = ConnectionString()
            Try
                ODC.Open()

                If SQL = "" Then Throw New Exception("No SQL query specified")
                Using cmdSQL As New OleDbCommand(SQL, ODC)
                    ' The affected row count returned here is discarded.
                    cmdSQL.ExecuteNonQuery()
                End Using


            Catch exp As OleDbException
                Throw

            Catch exp As Exception
                Throw

            Finally
                Close(ODC)

            End Try

        End Sub

        ''' <summary>
        ''' Performs an update on the data in the database
        ''' </summary>
        ''' <param name="SQL">the sql statement to be executed for the update.</param>
        ''' <param name="DT">the datatable to be updated</param>
        ''' <remarks></remarks>
        Public Sub UpdateData(ByVal SQL As String, ByVal DT As DataTable)

            ' SQL should be the SELECT the DataTable was filled from; the command builder derives
            ' INSERT, UPDATE and DELETE statements from it, which needs a primary key or unique
            ' column in that select.
            Dim ODC As New OleDbConnection
            ODC.ConnectionString = ConnectionString()
            Try
                ODC.Open()

                Dim cmd As New OleDbCommand(SQL, ODC)
                cmd.CommandType = CommandType.Text

                Dim da As New OleDbDataAdapter(cmd)

                'The command builder will generate update syntax for the data.
                Dim cb As New OleDbCommandBuilder(da)
                ' Bracket quoting lets the generated statements handle table and column names
                ' containing spaces or reserved words.
                cb.QuotePrefix = "["
                cb.QuoteSuffix = "]"
                ' Update applies each row by its RowState, inserting added rows, updating modified
                ' ones and deleting removed ones.
                da.Update(DT)

            Catch ex As Exception
                Throw
            Finally
                Close(ODC)
            End Try

        End Sub


        ''' <summary>
        ''' Reads the schema of every user table, one Table per table with a Field per column, which
        ''' ToCreateTableSQL can later turn back into DDL.
        ''' </summary>
        Public Function RetrieveTableFieldsFromDB() As List(Of Table)
            Dim TableLst As New List(Of Table)
            Dim ODC As New OleDbConnection
            ODC.ConnectionString = ConnectionString()
            Try
                ODC.Open()
                'Retrieve all Tables from database.
                Dim GetTables As DataTable = ODC.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})
                For jdx As Integer = 0 To GetTables.Rows.Count - 1
                    Dim DBTbl As New Table(GetTables.Rows(jdx)(GetTables.Columns("TABLE_NAME")).ToString)
                    ' The third restriction is the table name, so only this table's columns are
                    ' returned.
                    Dim getColumns As DataTable = ODC.GetOleDbSchemaTable(OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, DBTbl.Name})
                    If getColumns.Rows.Count > 0 Then
                        For idx As Integer = 0 To getColumns.Rows.Count - 1
                            Dim strFieldName As String = getColumns.Rows(idx)(getColumns.Columns("COLUMN_NAME")).ToString
                            Dim strDescription As String = getColumns.Rows(idx)(getColumns.Columns("DESCRIPTION")).ToString
                            ' DATA_TYPE holds the OLE DB type code as an integer, which maps
                            ' directly onto OleDbType values such as WChar or Integer.
                            Dim oleType As OleDbType = CType(getColumns.Rows(idx)(getColumns.Columns("DATA_TYPE")), Integer)
                            Dim blIsNullable As Boolean = CType(getColumns.Rows(idx)(getColumns.Columns("IS_NULLABLE")), Boolean)
                            Dim lSize As Long
                            ' Columns with no maximum length get 0 here; on a WChar field that 0
                            ' would later become MEMO in ToCreateFieldSQL.
                            If IsDBNull(getColumns.Rows(idx)(getColumns.Columns("CHARACTER_MAXIMUM_LENGTH"))) Then
                                lSize = 0
                            Else
                                lSize = CType(getColumns.Rows(idx)(getColumns.Columns("CHARACTER_MAXIMUM_LENGTH")), Long)
                            End If
                            DBTbl.Fields.Add(New Field(strFieldName, strDescription, oleType, blIsNullable, lSize))
                        Next
                    End If
                    TableLst.Add(DBTbl)
                Next
            Catch exp As OleDbException
                Throw
            Catch exp As Exception
                Throw
            Finally
                Close(ODC)
            End Try
            Return TableLst
        End Function

        ''' <summary>
        ''' Queries the Tables schema collection with only the name restriction set; the unset
        ''' entries are Nothing and match anything, so any row with that name counts.
        ''' </summary>
        Public Function DoesTableExist(ByVal tblName As String) As Boolean


            ' Open runs before the Try, so if it throws there is no connection to close.
            Dim ODC As OleDbConnection = Open()
            Try

                Dim varTable(3) As String
                varTable(2) = tblName

                Dim DT As DataTable = ODC.GetSchema("Tables", varTable)
                If DT.Rows.Count = 0 Then
                    DoesTableExist = False
                Else
                    DoesTableExist = True
                End If
                DT.Dispose()
            Finally
                Close(ODC)
            End Try
        End Function

        ''' <summary>
        ''' Reads at most one row and checks the returned column names; Fill still builds the
        ''' columns for an empty table, so the check works without data.
        ''' </summary>
        Public Function DoesFieldExist(ByVal tblName As String, ByVal fldName As String) As Boolean

            Dim ODC As OleDbConnection = Open()
            Try
                Dim DT As New DataTable
                Dim SQL As String = "Select TOP 1 * from " & tblName

                Dim DA As New OleDbDataAdapter(SQL, ODC)
                DA.Fill(DT)

                If DT.Columns.IndexOf(fldName) = -1 Then
                    'The field does not exist
                    DoesFieldExist = False
                Else
                    DoesFieldExist = True
                End If
                DT.Dispose()

            Finally
                Close(ODC)
            End Try

        End Function
        ''' <summary>
        ''' Copies every setting field into a new instance, giving an independent object that
        ''' connects to the same file with the same credentials.
        ''' </summary>
        Public Function Clone() As AccessDatabase

            Dim DB As New AccessDatabase
            DB.Path = Path
            DB.needPassword = needPassword
            DB.UserName = UserName
            DB.Password = Password
            DB.needWorkBook = needWorkBook
            DB.WorkBookPath = WorkBookPath

            Return DB

        End Function

#Region "Shared Functions"

        ''' <summary>
        ''' Same as peforming a query on a single database but takes multiple databases.
        ''' </summary>
        ''' <param name="SQL"></param>
        ''' <param name="DB"></param>
        ''' <returns></returns>
        Public Shared Function PerformQuery(ByVal SQL As String, ByVal ParamArray DB() As AccessDatabase) As DataTable

            ' Files that do not exist are skipped silently, so the result is an empty table when
            ' none of the paths exist.
            Dim DT As New DataTable
            For Each objDB As AccessDatabase In DB
                ' Merge appends each file's rows; with no primary key on these results, rows from
                ' different files are added rather than matched.
                If File.Exists(objDB.Path) Then DT.Merge(objDB.PerformQuery(SQL))
            Next

            ' With more than one database passed, the merged rows are sorted on every column and
            ' SortDataTable's distinct copy drops rows identical across files; a single database's
            ' result is returned as it is.
            If DB.Count > 1 Then
                Return SortDataTable(DT, "")
            Else
                Return DT
            End If

        End Function

        ''' <summary>
        ''' Sorts a given datatable.
        ''' </summary>
        ''' <param name="DT">Unsorted datatable.</param>
        ''' <param name="sortSQL">The sql sort statement usually includes the "order by"</param>
        ''' <returns>A sorted Datatable</returns>
        Public Shared Function SortDataTable(ByVal DT As DataTable, Optional ByVal sortSQL As String = "") As DataTable
            ' A missing or empty table is returned as it is, since there is nothing to sort.
            If DT Is Nothing OrElse DT.Rows.Count <= 0 Then Return DT
            If sortSQL = "" Then
                ' Builds a sort over all columns in order: for columns A, B and C the sort string
                ' is "A,B,C ASC", where only C carries ASC and the others use the default
                ' ascending order.
                Dim strArray(DT.Columns.Count - 1) As String
                For idx As Integer = 0 To strArray.Length - 1
                    strArray(idx) = DT.Columns(idx).Caption
                Next
                DT.DefaultView.Sort = Join(strArray, ",") & " ASC"

            Else
                DT.DefaultView.Sort = sortSQL
            End If
            ' ToTable(True) returns a new table with only distinct rows across all columns, so
            ' duplicates are removed as well as the rows being sorted.
            Return DT.DefaultView.ToTable(True)
        End Function


        ''' <summary>
        ''' Writes value only if the named column exists; an empty string is turned into Nothing, so
        ''' empty, Nothing and DBNull values all leave the row untouched rather than writing DBNull.
        ''' </summary>
        Public Shared Sub InsertValueIntoRow(ByVal value As Object, ByRef row As DataRow, ByVal colName As String)
            If row.Table.Columns.Contains(colName) Then
                If Not value Is Nothing AndAlso value.ToString = "" Then value = Nothing
                If Not IsDBNull(value) AndAlso Not value Is Nothing Then
                    ' Types must match exactly with no conversion, so an Integer value for an
                    ' Int64 column throws even though the number would fit.
                    If value.GetType Is row.Table.Columns(colName).DataType Then
                        row(colName) = value
                    Else
                        Throw New Exception("Invalid value format")
                    End If
                End If
            End If
        End Sub

#End Region

#Region "Class Table"

        ''' <summary>
        ''' Schema of one table as read by RetrieveTableFieldsFromDB, able to produce the statements
        ''' to recreate or remove it.
        ''' </summary>
        <Serializable()> _
        Public Class Table

            Public Name As String
            Public Fields As New List(Of Field)

            Public Sub New(ByVal strName As String)

                Name = strName

            End Sub

            Public Function ToCreateTableSQL() As String

                Dim FieldSQL As New List(Of String)

                For Each DBField As Field In Fields
                    FieldSQL.Add(DBField.ToCreateFieldSQL)
                Next

                ' For table Orders with fields Id (Integer, size -1) and Note (WChar, size 50)
                ' this yields CREATE TABLE [Orders] ([Id] AUTOINCREMENT,[Note] TEXT(50)); an
                ' unsupported field type throws before the statement is built.
                Return "CREATE TABLE [" & Name & "] (" & Join(FieldSQL.ToArray, ",") & ")"

            End Function

            Public Function ToRemoveTableSQL() As String

                Return "DROP TABLE [" & Name & "]"

            End Function

        End Class

#End Region

#Region "Class Field"

        ''' <summary>
        ''' Name, OLE DB type, nullability and size of one column; fieldSize doubles as a marker,
        ''' with 0 on a WChar field meaning MEMO and -1 on an Integer field meaning AUTOINCREMENT.
        ''' </summary>
        <Serializable()> _
        Public Class Field

            Public Name As String
            Public Description As String
            Public DataType As OleDb.OleDbType
            Public Nullable As Boolean = True
            Public fieldSize As Long

            Public Sub New(ByVal strName As String, ByVal strDescription As String, ByVal oleType As OleDb.OleDbType, ByVal isNullable As Boolean, ByVal colSize As Long)
                Name = strName
                Description = strDescription
                DataType = oleType
                Nullable = isNullable
                fieldSize = colSize
            End Sub

            ''' <summary>
            ''' Leaves Description unset and Nullable at its default True, so fields built this way
            ''' never get Not NULL.
            ''' </summary>
            Public Sub New(ByVal strName As String, ByVal typField As OleDbType, Optional ByVal colSize As Long = 0)
                Name = strName
                DataType = typField
                fieldSize = colSize
            End Sub

            Public Function ToCreateFieldSQL() As String

                Dim strTemp As String = ""
                ' Maps the OLE DB type to a Jet DDL type name; only the listed types are handled,
                ' and any other, such as BigInt or Guid, throws.
                Select Case DataType
                    Case OleDbType.WChar
                        Select Case fieldSize
                            ' Size 0 becomes MEMO; a positive size such as 50 becomes TEXT(50).
                            Case 0

                                strTemp = "[" & Name & "] MEMO"
                            Case Else
                                strTemp = "[" & Name & "] TEXT(" & fieldSize.ToString & ")"

                        End Select

                    Case OleDbType.Boolean
                        strTemp = "[" & Name & "] YESNO"
                    Case OleDbType.Currency
                        strTemp = "[" & Name & "] CURRENCY"
                    Case OleDbType.Date
                        strTemp = "[" & Name & "] DATETIME"
                    Case OleDbType.UnsignedTinyInt
                        strTemp = "[" & Name & "] Byte"
                    Case OleDbType.SmallInt
                        strTemp = "[" & Name & "] SMALLINT"
                    Case OleDbType.Integer
                        Select Case fieldSize
                            ' -1 marks an auto-numbered column; any other size yields a plain
                            ' Integer.
                            Case -1
                                strTemp = "[" & Name & "] AUTOINCREMENT"
                            Case Else
                                strTemp = "[" & Name & "] Integer"

                        End Select

                    Case OleDbType.Single
                        strTemp = "[" & Name & "] Single"
                    Case OleDbType.Double
                        strTemp = "[" & Name & "] Double"
                    Case OleDbType.Numeric
                        strTemp = "[" & Name & "] Decimal"
                    Case Else
                        Throw New Exception("Data type Is Not supported")
                End Select

                ' Appends the constraint for non-nullable fields, so a WChar field named Code with
                ' size 10 and Nullable False gives [Code] TEXT(10) Not NULL.
                If Nullable = False AndAlso strTemp <> "" Then
                    strTemp = strTemp & " Not NULL"
                End If

                Return strTemp
            End Function
        End Class
#End Region

#Region "Class LookupTable"

        ''' <summary>
        ''' Loads an entire table once on construction and answers every lookup from that in-memory
        ''' copy, so later changes in the file are not seen.
        ''' </summary>
        Public Class LookupTable

            Public Table As String
            Public DT As DataTable

            ''' <summary>
            ''' The query runs through PerformQuery on its own connection, so DB is only used during
            ''' construction.
            ''' </summary>
            Public Sub New(ByVal strTable As String, ByVal DB As AccessDatabase)

                Me.Table = strTable

                'Keep the table in memory
                DT = DB.PerformQuery("Select * FROM " & Me.Table)

            End Sub

            ''' <summary>
            ''' Returns every data row of the table.
            ''' </summary>
            ''' <returns>List of all rows, each as column name and value.</returns>
            ''' <remarks></remarks>
            Public Function Lookup() As List(Of Dictionary(Of String, Object))
                ' Each row becomes a dictionary keyed by column caption, with DBNull turned into
                ' Nothing so callers only need to test for Nothing.
                Dim LookupLst As New List(Of Dictionary(Of String, Object))
                For Each dataRow As DataRow In DT.Rows
                    Dim newline As New Dictionary(Of String, Object)
                    For idx As Integer = 0 To DT.Columns.Count - 1
                        If IsDBNull(dataRow(idx)) Then
                            newline.Add(DT.Columns(idx).Caption, Nothing)
                        Else
                            newline.Add(DT.Columns(idx).Caption, dataRow(idx))
                        End If
                    Next
                    LookupLst.Add(newline)
                Next
                Return LookupLst
            End Function

            ''' <summary>
            ''' Returns every row whose column equals val; rows where Field reads the column as
            ''' Nothing are skipped rather than compared.
            ''' </summary>
            Public Function Lookup(Of T)(ByVal colName As String, ByVal val As T) As List(Of Dictionary(Of String, Object))
                Dim LookupLst As New List(Of Dictionary(Of String, Object))
                For Each dataRow As DataRow In DT.Rows
                    If dataRow.Field(Of T)(colName) IsNot Nothing AndAlso dataRow.Field(Of T)(colName).Equals(val) Then
                        Dim newline As New Dictionary(Of String, Object)
                        For idx As Integer = 0 To DT.Columns.Count - 1
                            If IsDBNull(dataRow(idx)) Then
                                newline.Add(DT.Columns(idx).Caption, Nothing)
                            Else
                                newline.Add(DT.Columns(idx).Caption, dataRow(idx))
                            End If
                        Next
                        LookupLst.Add(newline)
                    End If
                Next
                Return LookupLst
            End Function

            ''' <summary>
            ''' This will return the first datarow that can be lookup from a column value lookup reference
            ''' </summary>
            ''' <typeparam name="T"></typeparam>
            ''' <param name="colName">The column name.</param>
            ''' <param name="val">The cell value being used as a lookup refernce</param>
            ''' <returns>Returns the first datarow that can be lookup from a column value lookup reference</returns>
            ''' <remarks></remarks>
            Public Function LookupFromKey(Of T)(ByVal colName As String, ByVal val As T) As Dictionary(Of String, Object)
                ' Returns an empty dictionary when no row matches, so callers check Count rather
                ' than testing for Nothing.
                Dim Line As New Dictionary(Of String, Object)
                For Each dRow As DataRow In DT.Rows
                    ' String keys are compared after trimming the stored value, so a stored "AB  "
                    ' matches "AB"; val itself is not trimmed and the comparison is case
                    ' sensitive.
                    If GetType(T) Is GetType(String) Then
                        If dRow.Field(Of String)(colName) Is Nothing OrElse Not dRow.Field(Of String)(colName).Trim.Equals(val) Then
                            Continue For
                        Else
                            For idx As Integer = 0 To DT.Columns.Count - 1
                                If IsDBNull(dRow(idx)) Then
                                    Line.Add(DT.Columns(idx).Caption, Nothing)
                                Else
                                    Line.Add(DT.Columns(idx).Caption, dRow(idx))
                                End If
                            Next
                            ' Stops at the first match, so only the first matching row in table
                            ' order is returned.
                            Exit For
                        End If
                    Else
                        ' Other types compare the stored value with val through Equals, without
                        ' any trimming.
                        If dRow.Field(Of T)(colName).Equals(val) Then
                            For idx As Integer = 0 To DT.Columns.Count - 1
                                If IsDBNull(dRow(idx)) Then
                                    Line.Add(DT.Columns(idx).Caption, Nothing)
                                Else
                                    Line.Add(DT.Columns(idx).Caption, dRow(idx))
                                End If
                            Next
                            Exit For
                        End If
                    End If
                Next
                Return Line
            End Function

        End Class
#End Region

        ''' <summary>
        ''' Builds the Jet 4.0 provider string: just the data source when needPassword is False;
        ''' workgroup file plus user credentials when needWorkBook is set; otherwise a database
        ''' password if UserName is empty or Nothing, else user id and password.
        ''' </summary>
        Private Function ConnectionString() As String
            Dim ConnStr As String = ""
            ' FileInfo expands Path to a full path; a Path that is Nothing or empty throws here,
            ' before any connection attempt.
            Dim DBInfo As New FileInfo(Path)
            If needPassword = True Then
                If needWorkBook = True Then
                    ConnStr = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & DBInfo.FullName & ";User Id=" & UserName & ";Password=" & Password & ";Jet OLEDB:System Database=" & WorkBookPath & ";"
                Else
                    If UserName = "" Then
                        ConnStr = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & DBInfo.FullName & ";Jet OLEDB:Database Password=" & Password & ";"
                    Else
                        ConnStr = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & DBInfo.FullName & ";User Id=" & UserName & ";Password=" & Password & ";"
                    End If
                End If

            Else
                ConnStr = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & DBInfo.FullName & ";"
            End If
            Return ConnStr
        End Function

    End Class

    ''' <summary>
    ''' Carries a percentage and a status message together as one serializable value; nothing here
    ''' checks that the percentage lies between 0 and 100.
    ''' </summary>
    <Serializable()> _
    Public Class UpdateDatabaseProgress
        Sub New(ByVal _intPercent As Integer, ByVal _strMessage As String)

            intPercent = _intPercent
            strMessage = _strMessage

        End Sub

        Public intPercent As Integer
        Public strMessage As String

    End Class

End Namespace
