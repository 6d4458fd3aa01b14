' Manages two local Access database files of satellite reference data. UCS keeps a per-user
' database that can be imported from a chosen file or rebuilt by Update. Update deletes the old
' file, creates the data and source tables, downloads tab-separated text, parses each line into
' rows, writes both tables back and returns the satellite count. Article5 maps one of four
' versions to a fixed file name in the data folder and opens it with the class's password string.
' Both classes offer Exists, which refreshes the cached file state, and ToDataSourceItem, which
' wraps an AccessDatabase under a display name and a short key.
Option Strict On
Option Explicit On
Option Infer Off

Imports ZendaDor.ErrorHandling
Imports ZendaDor.OutputTreeObjects

Imports System
Imports System.Data.OleDb
Imports System.IO
Imports System.Net.Http

Imports System.Text.RegularExpressions


Namespace Database

#Region "UCS Satellite Database"
    ''' <summary>
    ''' Wraps the per-user UCS database file; every instance points at the same file name under
    ''' PATH_USER, and Update can rebuild the database at any path passed to it.
    ''' </summary>
    <Serializable>
    Public Class UCS

        ''' <summary>
        ''' Location of the database; Exists, ToAccessDatabase with no argument and ImportFromFile
        ''' all act on this file.
        ''' </summary>
        Public objPath As System.IO.FileInfo

        Public Const URL_HEADING As String = "http://www.ucsusa.org/nuclear-weapons/space-weapons/satellite-database"
        ''' <summary>
        ''' Prefixed to links that RetrieveUCSDatabaseURL finds without a leading http, turning a
        ''' site-relative path into a full address.
        ''' </summary>
        Private Const URL_ROOT As String = "http://www.ucsusa.org"
        ''' <summary>
        ''' Passed through UCSUrl in Update to obtain the address that is actually downloaded.
        ''' </summary>
        Private Const URL_HARDCODED As String = "https://www.ucsusa.org/media/11493"

        ''' <summary>
        ''' Joined to PATH_USER in the constructor and also used as the pattern in the import dialog
        ''' filter, so only files with exactly this name are offered.
        ''' </summary>
        Private strFileName As String = "UCS-db.mdb"

        Public Sub New()
            Me.objPath = New FileInfo(IO.Path.Combine(PATH_USER.FullName, strFileName))
        End Sub

        Public Function Exists() As Boolean
            ' FileInfo caches existence when first queried; refreshing makes a file created by
            ' Update or ImportFromFile, or deleted since, report correctly.
            objPath.Refresh()
            Return objPath.Exists
        End Function

        Public Function ToDataSourceItem() As DataSourceItem
            ' Opens a new AccessDatabase on objPath on each call; the third argument is the key
            ' this source is filed under.
            Return New DataSourceItem("UCS Satellite Database", Me.ToAccessDatabase, "UCS")
        End Function

        ''' <summary>
        ''' Taking an explicit file lets Update build the database at a location other than objPath.
        ''' </summary>
        Public Function ToAccessDatabase(Optional objFile As FileInfo = Nothing) As AccessDatabase
            If objFile Is Nothing Then objFile = Me.objPath

            Return New AccessDatabase(objFile.FullName)
        End Function

        ''' <summary>
        ''' Asks the user for a file and copies it over objPath, replacing any existing file.
        ''' Returns True whenever the dialog is accepted, even if the chosen path no longer exists
        ''' and nothing was copied, and False only when the dialog is cancelled.
        ''' </summary>
        Public Function ImportFromFile() As Boolean
            Dim str_input As String = ""
            If Main.OpenFileDialog(str_input,, "Import UCS Satellite Database", "UCS Satellite Database|" & Me.objPath.Name) Then
                Dim obj_in As New System.IO.FileInfo(str_input)
                If obj_in.Exists Then
                    ' Clearing the read-only flag on the copy means a read-only source does not
                    ' leave a file that File.Delete in Update would refuse to remove.
                    obj_in.CopyTo(Me.objPath.FullName, True).IsReadOnly = False
                End If

                Return True
            End If

            Return False
        End Function

        ''' <summary>
        ''' Creates an empty database file and then its two tables; Update must call this before any
        ''' query, because it reads the empty tables to get DataTables with the right columns. The
        ''' data columns follow the field order of the downloaded text (indices 0 to 27, then 29),
        ''' and source holds any number of extra values per satellite.
        ''' </summary>
        Private Sub Create(objDB As AccessDatabase)
            objDB.Create()

            Dim objTableData As New AccessDatabase.Table("data")
            objTableData.Fields.Add(New AccessDatabase.Field("id", OleDbType.Integer))
            objTableData.Fields.Add(New AccessDatabase.Field("sat_name", OleDbType.WChar, 255))
            objTableData.Fields.Add(New AccessDatabase.Field("sat_name_off", OleDbType.WChar, 255))
            objTableData.Fields.Add(New AccessDatabase.Field("un_ctry", OleDbType.WChar, 255))
            objTableData.Fields.Add(New AccessDatabase.Field("op_ctry", OleDbType.WChar, 255))
            objTableData.Fields.Add(New AccessDatabase.Field("oper", OleDbType.WChar, 255))
            objTableData.Fields.Add(New AccessDatabase.Field("users", OleDbType.WChar, 255))
            objTableData.Fields.Add(New AccessDatabase.Field("purpose", OleDbType.WChar, 255))
            objTableData.Fields.Add(New AccessDatabase.Field("d_purpose", OleDbType.WChar, 255))
            objTableData.Fields.Add(New AccessDatabase.Field("orbit_cls", OleDbType.WChar, 255))
            objTableData.Fields.Add(New AccessDatabase.Field("orbit_typ", OleDbType.WChar, 255))
            objTableData.Fields.Add(New AccessDatabase.Field("long_nom", OleDbType.Double))
            objTableData.Fields.Add(New AccessDatabase.Field("perigee", OleDbType.Double))
            objTableData.Fields.Add(New AccessDatabase.Field("apogee", OleDbType.Double))
            objTableData.Fields.Add(New AccessDatabase.Field("ecc", OleDbType.Double))
            objTableData.Fields.Add(New AccessDatabase.Field("inc", OleDbType.Double))
            objTableData.Fields.Add(New AccessDatabase.Field("period", OleDbType.Double))
            objTableData.Fields.Add(New AccessDatabase.Field("l_mass", OleDbType.WChar, 255))
            objTableData.Fields.Add(New AccessDatabase.Field("d_mass", OleDbType.WChar, 255))
            objTableData.Fields.Add(New AccessDatabase.Field("pwr", OleDbType.WChar, 255))
            objTableData.Fields.Add(New AccessDatabase.Field("d_launch", OleDbType.Date))
            objTableData.Fields.Add(New AccessDatabase.Field("e_life", OleDbType.WChar, 255))
            objTableData.Fields.Add(New AccessDatabase.Field("ctr", OleDbType.WChar, 255))
            objTableData.Fields.Add(New AccessDatabase.Field("ctr_ctry", OleDbType.WChar, 255))
            objTableData.Fields.Add(New AccessDatabase.Field("l_site", OleDbType.WChar, 255))
            objTableData.Fields.Add(New AccessDatabase.Field("l_vehicle", OleDbType.WChar, 255))
            objTableData.Fields.Add(New AccessDatabase.Field("cospar", OleDbType.WChar, 255))
            objTableData.Fields.Add(New AccessDatabase.Field("norad", OleDbType.WChar, 255))
            ' Declared without a length, unlike the 255-character text columns; AddDataFromHTML
            ' does not crop this field because its cropping stops at index 25.
            objTableData.Fields.Add(New AccessDatabase.Field("comments", OleDbType.WChar))
            objTableData.Fields.Add(New AccessDatabase.Field("s_orbdata", OleDbType.WChar, 255))

            ' create data
            objDB.PerformNonQuery(objTableData.ToCreateTableSQL)

            Dim objTableSource As New AccessDatabase.Table("source")
            objTableSource.Fields.Add(New AccessDatabase.Field("id", OleDbType.Integer))
            objTableSource.Fields.Add(New AccessDatabase.Field("id_s", OleDbType.Integer))
            ' Each row ties one extra value to a data row: id matches data.id, and id_s counts
            ' from 1 within that satellite.
            objTableSource.Fields.Add(New AccessDatabase.Field("data", OleDbType.WChar))

            ' create source
            objDB.PerformNonQuery(objTableSource.ToCreateTableSQL)
        End Sub

        ''' <summary>
        ''' Finds the first href whose target ends in UCS_Satellite_Database_ followed by digits,
        ''' dashes or underscores and .txt, and returns it through strURL. Splitting the matched
        ''' text on double quotes gives the attribute name, the link and a trailing empty piece, so
        ''' element 1 is the link. Returns False, leaving strURL untouched, when nothing matches.
        ''' </summary>
        Private Function RetrieveUCSDatabaseURL(strHTML As String, ByRef strURL As String) As Boolean
            ' retrieve url
            Dim setLinks As New HashSet(Of String)
            Dim objRegEx As New Regex("href="".*UCS_Satellite_Database_[0123456789\-_]*\.txt""", RegexOptions.IgnoreCase)
            Dim objMatch As Match = objRegEx.Match(strHTML)
            If objMatch.Success Then
                Dim lstLink As List(Of String) = Strings.Split(objMatch.Groups(0).Value, """").ToList
                If lstLink.Count > 1 Then
                    strURL = lstLink(1)

                    If lstLink(1).Substring(0, 4) <> "http" Then
                        strURL = URL_ROOT & lstLink(1)
                    End If

                    Return True
                End If
            End If

            Return False
        End Function

        Private Sub AddDataFromHTML(dtData As DataTable, dtSource As DataTable, str As String)
            ' Next satellite id; starts at 1 and rises only when a row is actually added, so data
            ' ids stay consecutive and source rows point at them.
            Dim intIndexID As Integer = 1

            Dim lstLine As List(Of String) = Strings.Split(str, vbCrLf).ToList
            For i1 As Integer = 0 To lstLine.Count - 1
                If i1 > 0 Then
                    Dim lstSplit As List(Of String) = Strings.Split(lstLine(i1), vbTab).ToList
                    If lstSplit.Count > 25 Then
                        Dim objRowData As DataRow = dtData.NewRow
                        AccessDatabase.InsertValueIntoRow(intIndexID, objRowData, "id")
                        ' Numbers this satellite's source rows from 1; reset for every accepted
                        ' line.
                        Dim intIndexSource As Integer = 1

                        ' Every double quote in a field is removed, not only surrounding ones,
                        ' before trimming.
                        For i2 As Integer = 0 To lstSplit.Count - 1
                            ' strip double quotes, trim
                            Dim strData As String = lstSplit(i2).Replace(ChrW(34), "").Trim
                            ' crop to max length
                            If i2 <= 25 AndAlso strData.Length > 255 Then
                                ' Example: a 300-character operator name at index 4 keeps its
                                ' first 255 characters, while a 300-character value at index 27 is
                                ' stored whole.
                                strData = strData.Substring(0, 255)
                            End If

                            ' The field index decides the column; index 28 has no case and is
                            ' dropped, since Case Else stores only indices above 29.
                            Select Case i2
                                Case 0
                                    AccessDatabase.InsertValueIntoRow(strData, objRowData, "sat_name")
                                Case 1
                                    AccessDatabase.InsertValueIntoRow(strData, objRowData, "sat_name_off")
                                Case 2
                                    AccessDatabase.InsertValueIntoRow(strData, objRowData, "un_ctry")
                                Case 3
                                    AccessDatabase.InsertValueIntoRow(strData, objRowData, "op_ctry")
                                Case 4
                                    AccessDatabase.InsertValueIntoRow(strData, objRowData, "oper")
                                Case 5
                                    AccessDatabase.InsertValueIntoRow(strData, objRowData, "users")
                                Case 6
                                    AccessDatabase.InsertValueIntoRow(strData, objRowData, "purpose")
                                Case 7
                                    AccessDatabase.InsertValueIntoRow(strData, objRowData, "d_purpose")
                                Case 8
                                    AccessDatabase.InsertValueIntoRow(strData, objRowData, "orbit_cls")
                                Case 9
                                    AccessDatabase.InsertValueIntoRow(strData, objRowData, "orbit_typ")
                                Case 10
                                    Dim dubParse As Double
                                    ' Numeric columns 10 to 15 use the invariant culture, so a dot
                                    ' is the decimal separator whatever the user's locale;
                                    ' NumberStyles.Any also accepts thousands separators, so
                                    ' "35,786" parses as 35786. A value that fails to parse leaves
                                    ' the column unset.
                                    If Double.TryParse(strData, Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, dubParse) Then
                                        AccessDatabase.InsertValueIntoRow(dubParse, objRowData, "long_nom")
                                    End If

                                Case 11
                                    Dim dubParse As Double
                                    If Double.TryParse(strData, Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, dubParse) Then
                                        AccessDatabase.InsertValueIntoRow(dubParse, objRowData, "perigee")
                                    End If

                                Case 12
                                    Dim dubParse As Double
                                    If Double.TryParse(strData, Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, dubParse) Then
                                        AccessDatabase.InsertValueIntoRow(dubParse, objRowData, "apogee")
                                    End If

                                Case 13
                                    Dim dubParse As Double
                                    If Double.TryParse(strData, Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, dubParse) Then
                                        AccessDatabase.InsertValueIntoRow(dubParse, objRowData, "ecc")
                                    End If

                                Case 14
                                    Dim dubParse As Double
                                    If Double.TryParse(strData, Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, dubParse) Then
                                        AccessDatabase.InsertValueIntoRow(dubParse, objRowData, "inc")
                                    End If

                                Case 15
                                    Dim dubParse As Double
                                    If Double.TryParse(strData, Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, dubParse) Then
                                        AccessDatabase.InsertValueIntoRow(dubParse, objRowData, "period")
                                    End If


                                Case 16
                                    AccessDatabase.InsertValueIntoRow(strData, objRowData, "l_mass")
                                Case 17
                                    AccessDatabase.InsertValueIntoRow(strData, objRowData, "d_mass")
                                Case 18
                                    AccessDatabase.InsertValueIntoRow(strData, objRowData, "pwr")
                                Case 19
                                    Dim dteParse As Date
                                    ' Launch dates are read as month/day/two-digit year, trying
                                    ' M/d/yy and then MM/dd/yy. The calendar places a two-digit
                                    ' year in a century, so 3/15/98 becomes 15 March 1998; a date
                                    ' matching neither pattern leaves d_launch unset.
                                    If Date.TryParseExact(strData, "M/d/yy", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, dteParse) Then
                                        AccessDatabase.InsertValueIntoRow(dteParse, objRowData, "d_launch")
                                    ElseIf Date.TryParseExact(strData, "MM/dd/yy", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, dteParse) Then
                                        AccessDatabase.InsertValueIntoRow(dteParse, objRowData, "d_launch")
                                    End If

                                Case 20
                                    AccessDatabase.InsertValueIntoRow(strData, objRowData, "e_life")
                                Case 21
                                    AccessDatabase.InsertValueIntoRow(strData, objRowData, "ctr")
                                Case 22
                                    AccessDatabase.InsertValueIntoRow(strData, objRowData, "ctr_ctry")
                                Case 23
                                    AccessDatabase.InsertValueIntoRow(strData, objRowData, "l_site")
                                Case 24
                                    AccessDatabase.InsertValueIntoRow(strData, objRowData, "l_vehicle")
                                Case 25
                                    AccessDatabase.InsertValueIntoRow(strData, objRowData, "cospar")
                                Case 26
                                    AccessDatabase.InsertValueIntoRow(strData, objRowData, "norad")
                                Case 27
                                    AccessDatabase.InsertValueIntoRow(strData, objRowData, "comments")

                                    ' orbital data
                                Case 29
                                    ' Index 29 fills s_orbdata; every later non-empty field
                                    ' becomes its own source row.
                                    AccessDatabase.InsertValueIntoRow(strData, objRowData, "s_orbdata")

                                Case Else
                                    If i2 > 29 Then
                                        ' orbital data source

                                        If strData <> "" Then
                                            ' Example: if fields 30 and 31 are non-empty and 32 is
                                            ' empty in the line for satellite 7, two source rows
                                            ' result, (7, 1) and (7, 2); empty fields use up no
                                            ' id_s.
                                            Dim objRowOrb As DataRow = dtSource.NewRow
                                            AccessDatabase.InsertValueIntoRow(intIndexID, objRowOrb, "id")
                                            AccessDatabase.InsertValueIntoRow(intIndexSource, objRowOrb, "id_s")
                                            intIndexSource += 1
                                            AccessDatabase.InsertValueIntoRow(strData, objRowOrb, "data")

                                            dtSource.Rows.Add(objRowOrb)
                                        End If

                                    End If
                            End Select
                        Next

                        ' The data row is added once all its fields are read, while its source
                        ' rows were added during the loop; both exist only in the DataTables until
                        ' Update writes them.
                        dtData.Rows.Add(objRowData)
                        intIndexID += 1
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Rebuilds the database at objFile from the download and returns the number of satellites
        ''' parsed. The order matters: delete the old file, create the empty schema, read the empty
        ''' tables to shape the DataTables, download and parse the text, then write data and source.
        ''' Cancellation is checked between steps by ThrowIfCancellationRequested, which raises
        ''' OperationCanceledException.
        ''' </summary>
        Public Async Function Update(objFile As FileInfo, ByVal objProgress As IProgress(Of UpdateDatabaseProgress), ct As System.Threading.CancellationToken) As Task(Of Integer)
            ' delete old database
            If objFile.Exists Then objFile.Delete()
            ' create new database
            Dim objDB As AccessDatabase = Me.ToAccessDatabase(objFile)

            ct.ThrowIfCancellationRequested()
            ' Each status message here is sent with a progress value of -1; only the text changes
            ' between steps.
            objProgress.Report(New UpdateDatabaseProgress(-1, "Creating UCS Satellite Database..."))
            Me.Create(objDB)

            ct.ThrowIfCancellationRequested()
            ' prepare data
            Dim dtData As DataTable = objDB.PerformQuery("SELECT * from data")
            Dim dtSource As DataTable = objDB.PerformQuery("SELECT * from source")

            ct.ThrowIfCancellationRequested()
            Dim strURL As String = UCSUrl(URL_HARDCODED)

            ' retrieve UCS database
            ct.ThrowIfCancellationRequested()
            objProgress.Report(New UpdateDatabaseProgress(-1, "Retrieving UCS database..."))
            Try
                ' The response is disposed when the block ends, after its body has been read and
                ' parsed.
                Using objResult As HttpResponseMessage = Await RetrieveHttpResponseMessageAsync(strURL, ct)
                If objResult.IsSuccessStatusCode Then
                    Dim strData As String = Await objResult.Content.ReadAsStringAsync
                    Me.AddDataFromHTML(dtData, dtSource, strData)
                Else
                    ' A non-success status such as 404 becomes HandledError code 1 with the
                    ' requested URL attached; a transport failure raising HttpRequestException
                    ' becomes code 0.
                    Throw New HandledError(1, "The requested URL could not be found, please contact support for more help.", strURL)
                End If
                End Using
            Catch ex As HttpRequestException
                Throw New HandledError(0, "The requested data could not be retrieved. Please ensure that you have a working connection to the internet, and that UCS's website is currently active.", strURL)
            End Try

            ct.ThrowIfCancellationRequested()
            objProgress.Report(New UpdateDatabaseProgress(-1, "Updating UCS Database..."))
            ' UpdateData gets the same SELECT that read each table, so it writes the rows added in
            ' memory back to that table; data is written first, then source.
            objDB.UpdateData("SELECT * from data", dtData)

            ct.ThrowIfCancellationRequested()
            objDB.UpdateData("SELECT * from source", dtSource)

            ct.ThrowIfCancellationRequested()
            ' Counts satellite rows only; source rows are not included.
            Return dtData.Rows.Count
        End Function

    End Class

#End Region

#Region "Article 5 Database"

    ''' <summary>
    ''' Points at one versioned Article 5 database in the shared data folder; the version picks both
    ''' the file name and the display name.
    ''' </summary>
    <Serializable>
    Public Class Article5

        ''' <summary>
        ''' Byte-backed version tag; each defined value has its own file name in FileNameFromVersion
        ''' and its own display name in ToDataSourceItem.
        ''' </summary>
        Public Enum enumVersion As Byte
            WRC12 = 0
            WRC15 = 1
            WRC19 = 2
            WRC23 = 3
        End Enum

        Public objPath As System.IO.FileInfo
        Public objVersion As enumVersion

        Private strPass As String = "DATABASE_PASSWORD"

        ''' <summary>
        ''' With no argument the version defaults to WRC19.
        ''' </summary>
        Public Sub New()
            Dim strFileName As String = FileNameFromVersion(enumVersion.WRC19)
            Me.objPath = New FileInfo(IO.Path.Combine(PATH_DATA.FullName, strFileName))
            Me.objVersion = enumVersion.WRC19
        End Sub

        Public Sub New(_objVersion As enumVersion)
            Dim strFileName As String = FileNameFromVersion(_objVersion)
            Me.objPath = New FileInfo(IO.Path.Combine(PATH_DATA.FullName, strFileName))
            Me.objVersion = _objVersion
        End Sub

        ''' <summary>
        ''' Accepts the display names that ToDataSourceItem produces, so an item's name can recreate
        ''' its object; any other string falls back to WRC19.
        ''' </summary>
        Public Sub New(objDataSourceName As String)
            Dim _objVersion As enumVersion = enumVersion.WRC19

            Select Case objDataSourceName
                Case "Article 5 Database (WRC12)"
                    _objVersion = enumVersion.WRC12
                Case "Article 5 Database (WRC15)"
                    _objVersion = enumVersion.WRC15
                Case "Article 5 Database (WRC19)"
                    _objVersion = enumVersion.WRC19
                Case "Article 5 Database (WRC23)"
                    _objVersion = enumVersion.WRC23
            End Select

            Dim strFileName As String = FileNameFromVersion(_objVersion)
            Me.objPath = New FileInfo(IO.Path.Combine(PATH_DATA.FullName, strFileName))
            Me.objVersion = _objVersion
        End Sub

        Public Function Exists() As Boolean
            ' Refreshed for the same reason as in UCS, since FileInfo otherwise reports its cached
            ' state.
            objPath.Refresh()
            Return objPath.Exists
        End Function

        Public Function ToDataSourceItem() As DataSourceItem
            Dim objReturn As DataSourceItem

            ' A value outside the four defined versions, possible because the enum is a Byte,
            ' gives Nothing.
            Select Case Me.objVersion
                Case enumVersion.WRC12
                    objReturn = New DataSourceItem("Article 5 Database (WRC12)", Me.ToAccessDatabase, "ART5")

                Case enumVersion.WRC15
                    objReturn = New DataSourceItem("Article 5 Database (WRC15)", Me.ToAccessDatabase, "ART5")

                Case enumVersion.WRC19
                    objReturn = New DataSourceItem("Article 5 Database (WRC19)", Me.ToAccessDatabase, "ART5")

                Case enumVersion.WRC23
                    objReturn = New DataSourceItem("Article 5 Database (WRC23)", Me.ToAccessDatabase, "ART5")

                Case Else
                    objReturn = Nothing
            End Select

            Return objReturn
        End Function

        Private Function FileNameFromVersion(obj As enumVersion) As String
            Select Case obj
                Case enumVersion.WRC12
                    Return "art5_wrc12-db.mdb"
                Case enumVersion.WRC15
                    Return "art5_wrc15-db.mdb"
                Case enumVersion.WRC19
                    Return "art5_wrc19-db.mdb"
                Case enumVersion.WRC23
                    Return "art5_wrc23-db.mdb"
                Case Else
                    Return ""
            End Select
        End Function

        Public Function ToAccessDatabase(Optional objFile As FileInfo = Nothing) As AccessDatabase
            If objFile Is Nothing Then objFile = Me.objPath

            ' Unlike UCS, the connection is given strPass along with the path.
            Return New AccessDatabase(objFile.FullName, Me.strPass)
        End Function

    End Class

#End Region

End Namespace
