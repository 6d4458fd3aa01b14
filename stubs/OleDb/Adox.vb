' Stand-in for the ADOX (Microsoft ADO Ext. for DDL and Security) and ADODB COM libraries, as plain classes
' the code reaches with New (no COM). Only what ZendaDor calls: Catalog.Create / ActiveConnection / Tables,
' Table.Name and Table.Properties("Jet OLEDB:Link Datasource").Value, ADODB.Connection.Open / Close / State.
' The databases are SQLite files (see System.Data.OleDb.vb beside this file); a linked table is a row of the
' table MSysLinks(name, datasource) in the first file, which the OleDb stand-in attaches on Open.
Imports System.IO
Imports System.Runtime.InteropServices
Imports Mono.Data.Sqlite

Namespace ADODB
    Public Enum ObjectStateEnum
        adStateClosed = 0
        adStateOpen = 1
    End Enum

    Public Class Connection
        Public Property ConnectionString As String = ""

        ''' <summary>
        ''' This stub only checks that the file named by Data Source exists and marks the connection
        ''' open. It ignores UserID, Password and Options and never reads the file, so a file that
        ''' is not a database opens here, where ADO would fail.
        ''' </summary>
        Public Sub Open(Optional strConnection As String = "", Optional UserID As String = "", Optional Password As String = "", Optional Options As Integer = -1)
            If strConnection <> "" Then ConnectionString = strConnection
            If Not File.Exists(Path) Then Throw New COMException("Could not find file '" & Path & "'.", -2147467259)
            State = ObjectStateEnum.adStateOpen
        End Sub

        ''' <summary>
        ''' Closing an already closed connection just sets the state here, whereas ADO raises an
        ''' error for it.
        ''' </summary>
        Public Sub Close()
            State = ObjectStateEnum.adStateClosed
        End Sub

        Public Property State As Integer

        ' The "Data Source=" part of the connection string.
        Friend ReadOnly Property Path As String
            Get
                For Each part In ConnectionString.Split(";"c)
                    Dim i As Integer = part.IndexOf("="c)
                    If i > 0 AndAlso part.Substring(0, i).Trim.Equals("Data Source", StringComparison.OrdinalIgnoreCase) Then Return part.Substring(i + 1).Trim
                Next
                Return ""
            End Get
        End Property

        Friend Function OpenSqlite() As SqliteConnection
            Dim c As New SqliteConnection("Data Source=" & Path & ";Version=3;")
            c.Open()
            Return c
        End Function
    End Class
End Namespace

Namespace ADOX
    Public Class Catalog
        Private objConnection As ADODB.Connection

        ' Set to an ADODB.Connection or a connection string.
        Public Property ActiveConnection As Object
            Get
                Return objConnection
            End Get
            Set(value As Object)
                If TypeOf value Is ADODB.Connection Then
                    objConnection = DirectCast(value, ADODB.Connection)
                Else
                    objConnection = New ADODB.Connection
                    objConnection.Open(CStr(value))
                End If
            End Set
        End Property

        ' Creates a new empty database file and leaves ActiveConnection open on it.
        Public Function Create(strConnection As String) As Object
            Dim c As New ADODB.Connection With {.ConnectionString = strConnection}
            If File.Exists(c.Path) Then Throw New COMException("Database already exists.", -2147217897)
            c.OpenSqlite().Dispose()
            c.OpenSqlite()
            objConnection = c
            Return c
        End Function

        Public ReadOnly Property Tables As List(Of Table)
            Get
                Dim lst As New List(Of Table)
                Using db = objConnection.OpenSqlite()
                    Dim links As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                    If HasLinks(db) Then
                        Using cmd As New SqliteCommand("SELECT name, datasource FROM MSysLinks", db), rd = cmd.ExecuteReader
                            While rd.Read
                                links(rd.GetString(0)) = If(rd.IsDBNull(1), "", rd.GetString(1))
                            End While
                        End Using
                    End If
                    Using cmd As New SqliteCommand("SELECT name FROM sqlite_master WHERE type = 'table' AND name NOT LIKE 'sqlite%' ORDER BY name", db), rd = cmd.ExecuteReader
                        While rd.Read
                            If Not links.ContainsKey(rd.GetString(0)) Then lst.Add(New Table(Me, rd.GetString(0), Nothing))
                        End While
                    End Using
                    For Each kv In links
                        lst.Add(New Table(Me, kv.Key, kv.Value))
                    Next
                End Using
                Return lst
            End Get
        End Property

        Friend Shared Function HasLinks(db As SqliteConnection) As Boolean
            Using cmd As New SqliteCommand("SELECT COUNT(*) FROM sqlite_master WHERE type = 'table' AND name = 'MSysLinks'", db)
                Return CLng(cmd.ExecuteScalar) > 0
            End Using
        End Function

        ' Writes a table's link target; a read-only file gives the COM error Jet gives (E_FAIL).
        Friend Sub SetLink(strTable As String, strSource As String)
            If New FileInfo(objConnection.Path).IsReadOnly Then Throw New COMException("Cannot update. Database or object is read-only.", -2147467259)
            Try
                Using db = objConnection.OpenSqlite()
                    Using cmd As New SqliteCommand("UPDATE MSysLinks SET datasource = @s WHERE name = @n", db)
                        cmd.Parameters.Add(New SqliteParameter("@s", strSource))
                        cmd.Parameters.Add(New SqliteParameter("@n", strTable))
                        cmd.ExecuteNonQuery()
                    End Using
                End Using
            Catch ex As SqliteException
                Throw New COMException(ex.Message, -2147467259)
            End Try
        End Sub
    End Class

    Public Class Table
        Public ReadOnly Property Name As String
        Private ReadOnly objCatalog As Catalog
        Private ReadOnly strLink As String

        Friend Sub New(cat As Catalog, strName As String, strLinkSource As String)
            objCatalog = cat
            Name = strName
            strLink = strLinkSource
        End Sub

        Public ReadOnly Property Properties(strName As String) As [Property]
            Get
                Return New [Property](Me, strName)
            End Get
        End Property

        Public Class [Property]
            Private ReadOnly objTable As Table
            Public ReadOnly Property Name As String

            Friend Sub New(tbl As Table, strName As String)
                objTable = tbl
                Name = strName
            End Sub

            Public Property Value As Object
                Get
                    If Name = "Jet OLEDB:Link Datasource" Then Return If(objTable.strLink, "")
                    ' Any other property name reads as an empty string here. In ADOX, asking
                    ' Properties for a name the table lacks raises an error.
                    Return ""
                End Get
                Set(value As Object)
                    If Name <> "Jet OLEDB:Link Datasource" OrElse objTable.strLink Is Nothing Then Throw New COMException("Property is read-only.", -2147217887)
                    objTable.objCatalog.SetLink(objTable.Name, CStr(value))
                End Set
            End Property
        End Class
    End Class
End Namespace
