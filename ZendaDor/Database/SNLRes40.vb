' Builds and maintains a local Access database of satellite relocation records and exposes it as a
' data source for the rest of the program. Update deletes any previous file, creates an empty
' res40 table through Create, and reads it back to get a DataTable with the right columns. It then
' downloads a comma-separated export, fills that table through AddDataFromHTML and writes the rows
' back. ImportFromFile instead copies an existing database file into the same location that Exists
' and ToDataSourceItem read through objPath.
Imports System.Threading
Imports System.Data.OleDb
Imports System.Net.Http
Imports ZendaDor.ErrorHandling

Namespace Database
    ''' <summary>
    ''' This class takes care of encapsulating the data and operations performed on the SNL Resolution 40 Database
    ''' </summary>
    <Serializable()>
    Public Class SNLRes40
        ''' <summary>
        ''' A constant sting containing the URL for the SNL Online Database site
        ''' </summary>
        Public Const URL_SNL As String = "http://www.itu.int/en/ITU-R/space/snl/Pages/default.aspx"

        Private Const URL_DATA As String = "https://www.itu.int/net/ITU-R/space/snl/sat_relocation/export_txt.asp"
        Private Const URL_SNS_GSO_ROOT As String = "https://www.itu.int/online/sns/geo.sh?sat_type=G&ie=y&ntc_id="
        Private Const URL_SNS_NGSO_ROOT As String = "https://www.itu.int/online/sns/geo.sh?sat_type=G&ie=y&ntc_id="

        ''' <summary>
        ''' Target database file under the PATH_USER folder; ImportFromFile copies into it and
        ''' ToAccessDatabase opens it when no other file is given.
        ''' </summary>
        Public objPath As IO.FileInfo

        Private strFileName As String = "snl_res40-db.mdb"

        Sub New()
            objPath = New IO.FileInfo(IO.Path.Combine(PATH_USER.FullName, strFileName))
        End Sub

        Public Function Exists() As Boolean
            ' FileInfo caches the file state, so without Refresh a file created or imported after
            ' construction would still report as missing.
            objPath.Refresh()
            Return objPath.Exists
        End Function

        Public Function ToDataSourceItem() As OutputTreeObjects.DataSourceItem
            Return New OutputTreeObjects.DataSourceItem("SNL Resolution 40", ToAccessDatabase, "SNL_RES40")
        End Function

        Public Function ImportFromFile() As Boolean
            Dim strPath As String = ""

            ' The dialog filter only offers files named like objPath, so a user can only pick a
            ' file with the expected database name.
            If OpenFileDialog(strPath, Nothing, "Import SNL Resolution 40 Database", "SNL Resolution 40 Database|" & objPath.Name) Then
                Dim objFile As New IO.FileInfo(strPath)
                If objFile.Exists Then
                    ' Overwrites any existing copy and clears the read-only flag so later updates
                    ' can write to it. True is returned even when the chosen file no longer exists
                    ' and nothing was copied.
                    objFile.CopyTo(objPath.FullName, True).IsReadOnly = False
                End If
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' With no argument the database at objPath is opened; Update passes its own target file
        ''' instead.
        ''' </summary>
        Private Function ToAccessDatabase(Optional ByVal objFile As IO.FileInfo = Nothing) As AccessDatabase
            If objFile Is Nothing Then objFile = objPath
            Return New AccessDatabase(objFile.FullName)
        End Function

        ''' <summary>
        ''' Creates an empty database and one res40 table whose column names must match those used
        ''' by AddDataFromHTML.
        ''' </summary>
        Private Sub Create(ByVal objDB As AccessDatabase)
            objDB.Create()
            Dim objRes40Table As New AccessDatabase.Table("res40")
            objRes40Table.Fields.Add(New AccessDatabase.Field("sat_name", OleDbType.WChar, 50))
            objRes40Table.Fields.Add(New AccessDatabase.Field("adm", OleDbType.WChar, 3))
            objRes40Table.Fields.Add(New AccessDatabase.Field("ntwk_org", OleDbType.WChar, 3))
            objRes40Table.Fields.Add(New AccessDatabase.Field("long_nom", OleDbType.Double))
            objRes40Table.Fields.Add(New AccessDatabase.Field("d_in_pos", OleDbType.Date))
            objRes40Table.Fields.Add(New AccessDatabase.Field("prov", OleDbType.WChar, 50))
            objRes40Table.Fields.Add(New AccessDatabase.Field("relocation", OleDbType.Boolean))
            objRes40Table.Fields.Add(New AccessDatabase.Field("long_nom_prev", OleDbType.Double))
            objRes40Table.Fields.Add(New AccessDatabase.Field("sat_name_prev", OleDbType.WChar, 128))
            objRes40Table.Fields.Add(New AccessDatabase.Field("d_relocated", OleDbType.Date))
            objDB.PerformNonQuery(objRes40Table.ToCreateTableSQL)
        End Sub

        ''' <summary>
        ''' Each line after the first header line is one record. Lines with fewer than 10
        ''' comma-separated fields are skipped silently, and any value that fails to parse leaves
        ''' its column unset.
        ''' </summary>
        Private Sub AddDataFromHTML(ByVal DT As DataTable, ByVal strHTML As String, ByVal ct As CancellationToken)
            Dim lstLines As List(Of String) = strHTML.Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).ToList
            If lstLines IsNot Nothing AndAlso lstLines.Count > 0 Then
                Dim lstHeader As String() = Split(lstLines.Item(0), ",")
                For k = 1 To lstLines.Count - 1
                    ct.ThrowIfCancellationRequested()
                    Dim lstValues As List(Of String) = lstLines.Item(k).Split({","}, StringSplitOptions.None).ToList
                    If lstValues.Count >= 10 Then
                        Dim objNewRow As DataRow = DT.NewRow
                        AccessDatabase.InsertValueIntoRow(lstValues.Item(0).Trim, objNewRow, "sat_name")
                        Dim strAdmnWork As String = lstValues.Item(1).Trim
                        ' A combined value such as "ABC/XYZ" is split into adm "ABC" and ntwk_org
                        ' "XYZ". Otherwise the second and third fields are used as adm and
                        ' ntwk_org.
                        If strAdmnWork.Contains("/") Then
                            Dim lstData As List(Of String) = strAdmnWork.Split({"/"}, StringSplitOptions.None).ToList
                            AccessDatabase.InsertValueIntoRow(lstData.Item(0).Trim, objNewRow, "adm")
                            AccessDatabase.InsertValueIntoRow(lstData.Item(1).Trim, objNewRow, "ntwk_org")
                        Else
                            AccessDatabase.InsertValueIntoRow(lstValues.Item(1).Trim, objNewRow, "adm")
                            AccessDatabase.InsertValueIntoRow(lstValues.Item(2).Trim, objNewRow, "ntwk_org")
                        End If
                        Dim dblValue As Double
                        ' The invariant culture makes "-12.5" parse with a dot as the decimal
                        ' separator whatever the machine locale is.
                        If Double.TryParse(lstValues.Item(3).Trim, Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, dblValue) Then
                            AccessDatabase.InsertValueIntoRow(dblValue, objNewRow, "long_nom")
                        End If
                        Dim dtmValue As Date
                        ' Dates must be in exact day.month.year form, so "05.03.2012" becomes 5
                        ' March 2012. Any other form leaves d_in_pos empty.
                        If Date.TryParseExact(lstValues.Item(4).Trim, "dd.MM.yyyy", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, dtmValue) Then
                            AccessDatabase.InsertValueIntoRow(dtmValue, objNewRow, "d_in_pos")
                        End If
                        AccessDatabase.InsertValueIntoRow(lstValues.Item(5).Trim, objNewRow, "prov")
                        Dim Relocation As String = lstValues.Item(6).Trim.ToUpper
                        ' The comparison ignores case, so "yes" and "Yes" give True, while an
                        ' empty or any other value gives False.
                        If Relocation = "YES" Then
                            AccessDatabase.InsertValueIntoRow(True, objNewRow, "relocation")
                        Else
                            AccessDatabase.InsertValueIntoRow(False, objNewRow, "relocation")
                        End If
                        Dim dblValuePrevious As Double
                        If Double.TryParse(lstValues.Item(7).Trim, Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, dblValuePrevious) Then
                            AccessDatabase.InsertValueIntoRow(dblValuePrevious, objNewRow, "long_nom_prev")
                        End If
                        ' Previous names may contain commas and so be split across several fields.
                        ' Everything from index 8 up to the third-from-last field is rejoined with
                        ' ", ". With 12 fields, indices 8 and 9 are joined and index 10 holds the
                        ' relocation date. With exactly 10 fields the loop does not run and an
                        ' empty string is stored.
                        Dim lstSatNamePrev As New List(Of String)
                        For i = 8 To lstValues.Count - 3
                            lstSatNamePrev.Add(lstValues.Item(i).Trim)
                        Next
                        AccessDatabase.InsertValueIntoRow(Join(lstSatNamePrev.ToArray, ", "), objNewRow, "sat_name_prev")
                        Dim dtmRelocated As Date
                        If Date.TryParseExact(lstValues.Item(lstValues.Count - 2), "dd.MM.yyyy", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, dtmRelocated) Then
                            AccessDatabase.InsertValueIntoRow(dtmRelocated, objNewRow, "d_relocated")
                        End If
                        DT.Rows.Add(objNewRow)
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Replaces the database in objFile with a fresh download and returns the number of rows
        ''' written. Cancellation is checked between each stage, so a cancelled run can leave a
        ''' created but empty database.
        ''' </summary>
        Public Async Function Update(ByVal objFile As IO.FileInfo, ByVal objProgress As IProgress(Of UpdateDatabaseProgress), ByVal ct As CancellationToken) As Task(Of Integer)
            ' Deleting first lets Create build the file and table from scratch instead of failing
            ' on an existing file.
            If objFile.Exists Then objFile.Delete()
            Dim objAccessDB As AccessDatabase = ToAccessDatabase(objFile)
            ct.ThrowIfCancellationRequested()
            objProgress.Report(New UpdateDatabaseProgress(-1, "Creating SNL Resolution 40 Database..."))
            Create(objAccessDB)
            ct.ThrowIfCancellationRequested()
            ' Querying the empty new table gives a DataTable whose columns match the schema, ready
            ' to receive new rows.
            Dim SNLRes40DT As DataTable = objAccessDB.PerformQuery("SELECT * from res40")
            ct.ThrowIfCancellationRequested()
            objProgress.Report(New UpdateDatabaseProgress(-1, "Adding SNL Resolution 40 Data..."))
            Try
                Using HTTPResponse As HttpResponseMessage = Await RetrieveHttpResponseMessageAsync(ITUUrl(URL_DATA), ct)
                ' A non-success status raises HandledError, which is not an HttpRequestException,
                ' so it passes through the Catch unchanged.
                If HTTPResponse.IsSuccessStatusCode Then
                    Dim strHTML As String = Await HTTPResponse.Content.ReadAsStringAsync
                    AddDataFromHTML(SNLRes40DT, strHTML, ct)
                Else
                    Throw New HandledError(HandledError.ErrorType.URLNotAvailable, "The requested URL could not be found, please contact support for more help.", URL_DATA)
                End If
                End Using
            Catch ex As HttpRequestException
                ' Network-level failures are rewrapped as a HandledError that tells the user to
                ' check their connection.
                Throw New HandledError(HandledError.ErrorType.ITUConnectionError, "The requested data could not be retrieved. Please ensure that you have a working connection to the internet, and that the ITU's website is currently active.", URL_DATA)
            End Try
            ct.ThrowIfCancellationRequested()
            objProgress.Report(New UpdateDatabaseProgress(-1, "Updating SNL Resolution 40 Database..."))
            ' The filled table is written back to res40 using the same select statement that
            ' produced its schema.
            objAccessDB.UpdateData("SELECT * from res40", SNLRes40DT)
            ct.ThrowIfCancellationRequested()
            Return SNLRes40DT.Rows.Count
        End Function
    End Class
End Namespace
