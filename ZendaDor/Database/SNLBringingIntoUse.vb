' Maintains a local Access database of ITU Space Network List bringing-into-use records and
' rebuilds it from two comma-separated listings downloaded from the ITU site. Update deletes the
' target file, creates an empty biu table, reads it back as a DataTable, and fills it first from
' the unplanned listing (type "Main") and then from the planned listing (type "Plan Pending"). It
' then writes all rows back in one UpdateData call. Both parsers locate columns by header name, so
' column order in a download does not matter, and each finishes a row by building an SNS link from
' its notice id, provision and longitude. objPath is the location of the live database that
' Exists, ImportFromFile and ToDataSourceItem work on.
Imports System.Data.OleDb
Imports System.Globalization
Imports System.Net.Http
Imports System.Threading
Imports ZendaDor.ErrorHandling
Imports ZendaDor.OutputTreeObjects

Namespace Database
    ''' <summary>
    ''' Holds no open connection; each database access builds a fresh AccessDatabase from a file
    ''' path.
    ''' </summary>
    <Serializable()>
    Public Class SNLBringingIntoUse
        Public objPath As IO.FileInfo
        ''' <summary>
        ''' Combined with Main.PATH_USER in the constructor, and through objPath.Name also used as
        ''' the file filter in the import dialog.
        ''' </summary>
        Private strFileName As String = "snl_bringingintouse-db.mdb"

        Public Const URL_SNL As String = "http://www.itu.int/en/ITU-R/space/snl/Pages/default.aspx"
        ''' <summary>
        ''' Fetched by Update before URL_PLANNED; their rows end up in the same table.
        ''' </summary>
        Private Const URL_UNPLANNED As String = "http://www.itu.int/net/ITU-R/space/snl/listinuse/index-txt.asp"
        Private Const URL_PLANNED As String = "http://www.itu.int/net/ITU-R/space/snl/listinuseplan/index-txt.asp"

        ''' <summary>
        ''' The notice id is appended directly to these roots, so each must end with "ntc_id=".
        ''' </summary>
        Private Const URL_SNS_GSO_ROOT As String = "https://www.itu.int/online/sns/geo.sh?sat_type=G&ie=y&ntc_id="
        Private Const URL_SNS_NGSO_ROOT As String = "https://www.itu.int/online/sns/geo.sh?sat_type=G&ie=y&ntc_id="

        Public Sub New()
            objPath = New IO.FileInfo(IO.Path.Combine(Main.PATH_USER.FullName, strFileName))
        End Sub

        Public Function Exists() As Boolean
            ' FileInfo caches file state, so Refresh is needed to report a file created or deleted
            ' after this object was built.
            objPath.Refresh()
            Return objPath.Exists
        End Function

        Public Function ToDataSourceItem() As DataSourceItem
            ' The data source always wraps the live file at objPath, not a file that was passed to
            ' Update.
            Return New DataSourceItem("SNL Bringing Into Use", ToAccessDatabase, "SNL_BIU")
        End Function

        Public Function ImportFromFile() As Boolean
            Dim strPath As String = ""
            ' The filter only offers files with the same name as the live database; when the
            ' dialog returns True, strPath is read as the chosen file's path.
            If Main.OpenFileDialog(strPath, , "Import SNL Bringing Into Use Database", "SNL Bringing Into Use Database|" & objPath.Name) Then
                Dim objImportFile As New IO.FileInfo(strPath)
                If objImportFile.Exists() Then
                    ' The copy overwrites the live database, and its read-only flag is cleared so
                    ' later writes to it can succeed.
                    objImportFile.CopyTo(objPath.FullName, True).IsReadOnly = False
                End If

                ' Returns True whenever the dialog was confirmed and False when it was cancelled.
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Update passes its own target file here; callers that pass nothing get the live file at
        ''' objPath.
        ''' </summary>
        Private Function ToAccessDatabase(Optional objFile As IO.FileInfo = Nothing) As AccessDatabase
            If objFile Is Nothing Then objFile = objPath
            Return New AccessDatabase(objFile.FullName)
        End Function

        ''' <summary>
        ''' Builds the biu schema that both parsers and ConstructSNSLink rely on; adm and ntwk_org
        ''' hold 3 characters and status 1, and type receives either "Main" or "Plan Pending".
        ''' </summary>
        Private Sub Create(objDB As AccessDatabase)
            objDB.Create()

            Dim objTable As New AccessDatabase.Table("biu")
            objTable.Fields.Add(New AccessDatabase.Field("ntc_id", OleDbType.Integer))
            objTable.Fields.Add(New AccessDatabase.Field("sat_name", OleDbType.WChar, 50))
            objTable.Fields.Add(New AccessDatabase.Field("adm", OleDbType.WChar, 3))
            objTable.Fields.Add(New AccessDatabase.Field("ntwk_org", OleDbType.WChar, 3))
            objTable.Fields.Add(New AccessDatabase.Field("long_nom", OleDbType.Double))
            objTable.Fields.Add(New AccessDatabase.Field("d_rcv", OleDbType.Date))
            objTable.Fields.Add(New AccessDatabase.Field("d_biu", OleDbType.Date))
            objTable.Fields.Add(New AccessDatabase.Field("status", OleDbType.WChar, 1))
            objTable.Fields.Add(New AccessDatabase.Field("d_biu_ex", OleDbType.Date))
            objTable.Fields.Add(New AccessDatabase.Field("publication", OleDbType.WChar, 50))
            objTable.Fields.Add(New AccessDatabase.Field("provision", OleDbType.WChar, 50))
            objTable.Fields.Add(New AccessDatabase.Field("type", OleDbType.WChar, 50))
            objTable.Fields.Add(New AccessDatabase.Field("sns_link", OleDbType.WChar, 255))
            ' The table must exist before Update runs its SELECT, which gives the DataTable its
            ' columns.
            objDB.PerformNonQuery(objTable.ToCreateTableSQL)
        End Sub

        Private Sub AddDataFromHTML_Unplanned(DT As DataTable, strHTML As String, strType As String, ct As CancellationToken)
            ' Splits on line feeds only and drops blank lines; the first remaining line is the
            ' header. A trailing carriage return stays on the last field, and the Trim below
            ' removes it.
            Dim astrRows As List(Of String) = strHTML.Split(New String() {ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries).ToList
            If astrRows IsNot Nothing AndAlso astrRows.Count > 0 Then
                ' Header names are trimmed and lowercased per column below, so matching ignores
                ' case and surrounding spaces.
                Dim astrColumns() As String = Split(astrRows(0), ",")
                For intRow As Integer = 1 To astrRows.Count - 1
                    ct.ThrowIfCancellationRequested()

                    ' Empty entries are kept so each field's position matches its header position.
                    Dim astrNew As List(Of String) = astrRows(intRow).Split(New String() {","}, StringSplitOptions.None).ToList
                    ' Rows with fewer than 9 fields are skipped without any error.
                    If astrNew.Count >= 8 + 1 Then
                        'Valid Entry
                        Dim objNewRow As DataRow = DT.NewRow

                        AccessDatabase.InsertValueIntoRow(strType, objNewRow, "type")

                        ' Stops at the shorter of row and header; with 10 header names and a
                        ' 12-field row, only fields 0 to 9 are read.
                        For intColumn As Integer = 0 To Math.Min(astrNew.Count, astrColumns.Length) - 1
                            Dim strValue As String = astrNew(intColumn).Trim
                            Dim strColumn As String = astrColumns(intColumn).Trim.ToLower
                            Select Case strColumn
                                Case "notice id"
                                    Dim intVal As Integer
                                    ' A value that fails to parse leaves the column unset rather
                                    ' than stopping the import.
                                    If Integer.TryParse(strValue, intVal) Then AccessDatabase.InsertValueIntoRow(intVal, objNewRow, "ntc_id")
                                Case "satellite name"
                                    AccessDatabase.InsertValueIntoRow(strValue, objNewRow, "sat_name")
                                Case "adm"
                                    AccessDatabase.InsertValueIntoRow(strValue, objNewRow, "adm")
                                Case "org"
                                    AccessDatabase.InsertValueIntoRow(strValue, objNewRow, "ntwk_org")
                                Case "long_nom"
                                    ' "N-GSO" in any case gives a null longitude, which
                                    ' ConstructSNSLink reads as the non-geostationary case.
                                    If strValue.ToLower = "n-gso" Then
                                        AccessDatabase.InsertValueIntoRow(Nothing, objNewRow, "long_nom")
                                    Else
                                        Dim dblVal As Double
                                        ' Parsed with the invariant culture, so "-57.5" yields
                                        ' -57.5 whatever the machine's regional settings.
                                        If Double.TryParse(strValue, NumberStyles.Any, CultureInfo.InvariantCulture, dblVal) Then AccessDatabase.InsertValueIntoRow(dblVal, objNewRow, "long_nom")
                                    End If
                                Case "date of bringing into use"
                                    Dim dtmVal As Date
                                    ' Only the exact dd.MM.yyyy form is accepted, so "05.03.2019"
                                    ' becomes 5 March 2019 and any other form is left unset.
                                    If Date.TryParseExact(strValue, "dd.MM.yyyy", CultureInfo.InvariantCulture, Nothing, dtmVal) Then AccessDatabase.InsertValueIntoRow(dtmVal, objNewRow, "d_biu")
                                Case "status"
                                    AccessDatabase.InsertValueIntoRow(strValue, objNewRow, "status")
                                Case "expiry date for bringing into use"
                                    Dim dtmVal As Date
                                    If Date.TryParseExact(strValue, "dd.MM.yyyy", CultureInfo.InvariantCulture, Nothing, dtmVal) Then AccessDatabase.InsertValueIntoRow(dtmVal, objNewRow, "d_biu_ex")
                                Case "provision"
                                    AccessDatabase.InsertValueIntoRow(strValue, objNewRow, "provision")
                            End Select
                        Next

                        ' The unplanned listing has no receipt date or publication columns, so
                        ' both are set to Nothing here.
                        AccessDatabase.InsertValueIntoRow(Nothing, objNewRow, "d_rcv")
                        AccessDatabase.InsertValueIntoRow(Nothing, objNewRow, "publication")
                        ' Built after the column loop so the link can see the parsed ntc_id,
                        ' provision and long_nom.
                        AccessDatabase.InsertValueIntoRow(ConstructSNSLink(objNewRow), objNewRow, "sns_link")

                        DT.Rows.Add(objNewRow)
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Same parsing as the unplanned listing, but this listing also carries a receipt date and
        ''' a publication column and needs at least 11 fields per row.
        ''' </summary>
        Private Sub AddDataFromHTML_Planned(DT As DataTable, strHTML As String, strType As String, ct As CancellationToken)
            Dim astrRows As List(Of String) = strHTML.Split(New String() {ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries).ToList
            If astrRows IsNot Nothing AndAlso astrRows.Count > 0 Then
                Dim astrColumns() As String = Split(astrRows(0), ",")
                For intRow As Integer = 1 To astrRows.Count - 1
                    ct.ThrowIfCancellationRequested()

                    Dim astrNew As List(Of String) = astrRows(intRow).Split(New String() {","}, StringSplitOptions.None).ToList
                    ' Rows with fewer than 11 fields are skipped without any error.
                    If astrNew.Count >= 10 + 1 Then
                        'Valid Entry
                        Dim objNewRow As DataRow = DT.NewRow

                        AccessDatabase.InsertValueIntoRow(strType, objNewRow, "type")

                        For intColumn As Integer = 0 To Math.Min(astrNew.Count, astrColumns.Length) - 1
                            Dim strValue As String = astrNew(intColumn).Trim
                            Dim strColumn As String = astrColumns(intColumn).Trim.ToLower
                            Select Case strColumn
                                Case "notice id"
                                    Dim intVal As Integer
                                    If Integer.TryParse(strValue, intVal) Then AccessDatabase.InsertValueIntoRow(intVal, objNewRow, "ntc_id")
                                Case "satellite name"
                                    AccessDatabase.InsertValueIntoRow(strValue, objNewRow, "sat_name")
                                Case "adm"
                                    AccessDatabase.InsertValueIntoRow(strValue, objNewRow, "adm")
                                Case "org"
                                    AccessDatabase.InsertValueIntoRow(strValue, objNewRow, "ntwk_org")
                                Case "long_nom"
                                    If strValue.ToLower = "n-gso" Then
                                        AccessDatabase.InsertValueIntoRow(Nothing, objNewRow, "long_nom")
                                    Else
                                        Dim dblVal As Double
                                        If Double.TryParse(strValue, NumberStyles.Any, CultureInfo.InvariantCulture, dblVal) Then AccessDatabase.InsertValueIntoRow(dblVal, objNewRow, "long_nom")
                                    End If
                                Case "date of receipt of the notice"
                                    Dim dtmVal As Date
                                    If Date.TryParseExact(strValue, "dd.MM.yyyy", CultureInfo.InvariantCulture, Nothing, dtmVal) Then AccessDatabase.InsertValueIntoRow(dtmVal, objNewRow, "d_rcv")
                                Case "date of bringing into use"
                                    Dim dtmVal As Date
                                    If Date.TryParseExact(strValue, "dd.MM.yyyy", CultureInfo.InvariantCulture, Nothing, dtmVal) Then AccessDatabase.InsertValueIntoRow(dtmVal, objNewRow, "d_biu")
                                Case "status"
                                    AccessDatabase.InsertValueIntoRow(strValue, objNewRow, "status")
                                Case "expiry date for bringing into use"
                                    Dim dtmVal As Date
                                    If Date.TryParseExact(strValue, "dd.MM.yyyy", CultureInfo.InvariantCulture, Nothing, dtmVal) Then AccessDatabase.InsertValueIntoRow(dtmVal, objNewRow, "d_biu_ex")
                                Case "publication"
                                    AccessDatabase.InsertValueIntoRow(strValue, objNewRow, "publication")
                                Case "provision"
                                    AccessDatabase.InsertValueIntoRow(strValue, objNewRow, "provision")
                            End Select
                        Next

                        ' Built only after every column is parsed, for the same reason as in the
                        ' unplanned parser.
                        AccessDatabase.InsertValueIntoRow(ConstructSNSLink(objNewRow), objNewRow, "sns_link")

                        DT.Rows.Add(objNewRow)
                    End If
                Next
            End If
        End Sub

        Private Function ConstructSNSLink(row As DataRow) As String
            ' Field with nullable types returns Nothing for a missing value; an empty notice id
            ' then converts to "", so the link ends right after "ntc_id=".
            Dim intNoticeID As Integer? = row.Field(Of Integer?)("ntc_id")
            Dim strProvision As String = row.Field(Of String)("provision")
            Dim dblLongNom As Double? = row.Field(Of Double?)("long_nom")

            ' These four provision strings mark plan entries and get "&plan_id=plan" appended; for
            ' example, provision "5.1.6", longitude 10.0 and id 123 give the GSO root, then
            ' "123&plan_id=plan".
            If strProvision = "A30B#8.1" OrElse strProvision = "5.1.6" OrElse strProvision = "5.1.2" OrElse strProvision = "5.1.2/5.1.6" Then
                ' A missing longitude, set for "N-GSO" or an unparsable value, selects the NGSO
                ' root.
                If Not dblLongNom.HasValue Then
                    Return URL_SNS_NGSO_ROOT & intNoticeID.ToString & "&plan_id=plan"
                Else
                    Return URL_SNS_GSO_ROOT & intNoticeID.ToString & "&plan_id=plan"
                End If
            Else
                If Not dblLongNom.HasValue Then
                    Return URL_SNS_NGSO_ROOT & intNoticeID.ToString
                Else
                    Return URL_SNS_GSO_ROOT & intNoticeID.ToString
                End If
            End If
        End Function

        ''' <summary>
        ''' Rebuilds the database at objFile and returns the number of rows written. The existing
        ''' file is deleted first, so it is gone even if a later download fails.
        ''' </summary>
        Public Async Function Update(objFile As IO.FileInfo, objProgress As IProgress(Of UpdateDatabaseProgress), ct As CancellationToken) As Task(Of Integer)
            If objFile.Exists Then objFile.Delete()
            Dim objDB As AccessDatabase = ToAccessDatabase(objFile)

            'Creating Blank Database
            ct.ThrowIfCancellationRequested()
            ' Every progress report carries -1 and a status message; the token is checked before
            ' each stage.
            objProgress.Report(New UpdateDatabaseProgress(-1, "Creating SNL Bringing Into Use Database..."))
            Create(objDB)

            ct.ThrowIfCancellationRequested()
            ' Reads the new empty table so the DataTable has the schema's columns, ready to take
            ' new rows.
            Dim DT As DataTable = objDB.PerformQuery("SELECT * from biu")

            'Adding Data From HTML to DataBase
            ct.ThrowIfCancellationRequested()
            objProgress.Report(New UpdateDatabaseProgress(-1, "Adding SNL Bringing Into Use Data..."))
            Try
                ' The response is disposed when the Using block ends, after its content has been
                ' read.
                Using objReponse As HttpResponseMessage = Await Main.RetrieveHttpResponseMessageAsync(ITUUrl(URL_UNPLANNED), ct)
                If objReponse.IsSuccessStatusCode Then
                    Dim strHTML As String = Await objReponse.Content.ReadAsStringAsync
                    AddDataFromHTML_Unplanned(DT, strHTML, "Main", ct)
                Else
                    ' A non-success status becomes a URLNotAvailable error naming the URL. It is
                    ' not an HttpRequestException, so the Catch below passes it on unchanged.
                    Throw New HandledError(HandledError.ErrorType.URLNotAvailable, "The requested URL could not be found, please contact support for more help.", URL_UNPLANNED)
                End If
                End Using
            Catch ex As HttpRequestException
                ' Only HttpRequestException is translated into a connection error; cancellation
                ' and other exceptions propagate as they are.
                Throw New HandledError(HandledError.ErrorType.ITUConnectionError, "The requested data could not be retrieved. Please ensure that you have a working connection to the internet, and that the ITU's website is currently active.", URL_UNPLANNED)
            End Try

            ct.ThrowIfCancellationRequested()
            objProgress.Report(New UpdateDatabaseProgress(-1, "Adding SNL Bringing Into Use Data..."))
            Try
                Using objReponse As HttpResponseMessage = Await Main.RetrieveHttpResponseMessageAsync(ITUUrl(URL_PLANNED), ct)
                If objReponse.IsSuccessStatusCode Then
                    Dim strHTML As String = Await objReponse.Content.ReadAsStringAsync
                    ' Planned rows are appended after the unplanned ones in the same table, so one
                    ' notice id can appear twice with different type values.
                    AddDataFromHTML_Planned(DT, strHTML, "Plan Pending", ct)
                Else
                    Throw New HandledError(HandledError.ErrorType.URLNotAvailable, "The requested URL could Not be found, please contact support For more help.", URL_PLANNED)
                End If
                End Using
            Catch ex As HttpRequestException
                Throw New HandledError(HandledError.ErrorType.ITUConnectionError, "The requested data could not be retrieved. Please ensure that you have a working connection to the internet, and that the ITU's website is currently active.", URL_PLANNED)
            End Try

            ct.ThrowIfCancellationRequested()
            objProgress.Report(New UpdateDatabaseProgress(-1, "Updating SNL Bringing Into Use Database..."))
            ' Writes every row collected from both listings in a single call.
            objDB.UpdateData("SELECT * from biu", DT)

            ct.ThrowIfCancellationRequested()
            ' The returned count covers rows from both listings together.
            Return DT.Rows.Count
        End Function
    End Class
End Namespace
