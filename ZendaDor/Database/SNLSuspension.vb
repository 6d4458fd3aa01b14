' Builds a local Access database of suspension records from a comma-separated text list downloaded
' from the ITU site, and lets the user import or open that database. Update drives the whole path
' in order: it deletes the target file, creates the schema, loads an empty DataTable, downloads
' and parses the list with AddDataFromHTML, and writes the rows back. Each parsed row also gets an
' SNS link from ConstructSNSLink, which reads columns already set on that row. Exists,
' ImportFromFile and ToDataSourceItem all work on the fixed file in objPath.
Imports System.IO
Imports System.Net.Http
Imports System.Globalization
Imports System.Threading
Imports ZendaDor.ErrorHandling

Namespace Database
<Serializable()> Public Class SNLSuspension
	Public objPath As FileInfo
	Dim strFileName As String = "snl_suspension-db.mdb"

	Public Const URL_SNL As String = "http://www.itu.int/en/ITU-R/space/snl/Pages/Default.aspx"
	Private Const URL As String = "http://www.itu.int/net/ITU-R/space/snl/list1149/index-txt.asp"
	Private Const URL_SNS_GSO_ROOT As String = "https://www.itu.int/online/sns/geo.sh?sat_type=G&ie=y&ntc_id="
	Private Const URL_SNS_NGSO_ROOT As String = "https://www.itu.int/online/sns/geo.sh?sat_type=G&ie=y&ntc_id="

	Sub New()
		' The database location is fixed once here from PATH_USER, and every method except Update
		' uses it.
		objPath = New FileInfo(IO.Path.Combine(PATH_USER.FullName, strFileName))
	End Sub

	Public Function Exists() As Boolean
		' FileInfo caches file state, so without Refresh this could report a stale answer after
		' Update or an import has changed the file.
		objPath.Refresh()
		Exists = objPath.Exists
	End Function

	Public Function ToDataSourceItem() As OutputTreeObjects.DataSourceItem
		' This always points at objPath, even when Update wrote to a different file.
		Return New OutputTreeObjects.DataSourceItem("SNL Suspension", ToAccessDatabase, "SNL_SUS")
	End Function

	Public Function ImportFromFile() As Boolean

		Dim strFileLoc As String = ""
		If OpenFileDialog(strFileLoc, Nothing, "Import SNL Suspension Database", "SNL Suspension Database|" & objPath.Name) Then
			Dim objCurrent As New FileInfo(strFileLoc)
			If objCurrent.Exists Then
				' Overwrites the current database and clears the read-only flag so later updates
				' can replace it.
				objCurrent.CopyTo(objPath.FullName, True).IsReadOnly = False
			End If
			Return True
		Else
			Return False
		End If
	End Function

	Private Function ToAccessDatabase(Optional ByVal objFile As FileInfo = Nothing) As AccessDatabase
		' Falls back to the default database when Update or ToDataSourceItem gives no file.
		If objFile Is Nothing Then objFile = objPath
		ToAccessDatabase = New AccessDatabase(objFile.FullName)
	End Function

	Private Sub Create(ByVal objDB As AccessDatabase)

		objDB.Create()

		'Create Table
		Dim objTable As New AccessDatabase.Table("suspension")
		' These column names must match the names AddDataFromHTML and ConstructSNSLink use to fill
		' and read rows.
		objTable.Fields.Add(New AccessDatabase.Field("ntc_id", Data.OleDb.OleDbType.Integer, 0))
		objTable.Fields.Add(New AccessDatabase.Field("sat_name", Data.OleDb.OleDbType.WChar, 50))
		objTable.Fields.Add(New AccessDatabase.Field("adm", Data.OleDb.OleDbType.WChar, 3))
		objTable.Fields.Add(New AccessDatabase.Field("ntwk_org", Data.OleDb.OleDbType.WChar, 3))
		objTable.Fields.Add(New AccessDatabase.Field("long_nom", Data.OleDb.OleDbType.Double, 0))
		objTable.Fields.Add(New AccessDatabase.Field("d_rcv", Data.OleDb.OleDbType.Date, 0))
		objTable.Fields.Add(New AccessDatabase.Field("status", Data.OleDb.OleDbType.WChar, 1))
		objTable.Fields.Add(New AccessDatabase.Field("type", Data.OleDb.OleDbType.WChar, 1))
		objTable.Fields.Add(New AccessDatabase.Field("d_suspension", Data.OleDb.OleDbType.Date, 0))
		objTable.Fields.Add(New AccessDatabase.Field("d_resumption", Data.OleDb.OleDbType.Date, 0))
		objTable.Fields.Add(New AccessDatabase.Field("d_limit", Data.OleDb.OleDbType.Date, 0))
		objTable.Fields.Add(New AccessDatabase.Field("provision", Data.OleDb.OleDbType.WChar, 50))
		objTable.Fields.Add(New AccessDatabase.Field("sns_link", Data.OleDb.OleDbType.WChar, 255))

		objDB.PerformNonQuery(objTable.ToCreateTableSQL)

	End Sub
	Private Sub AddDataFromHTML(ByVal DT As DataTable, ByVal strHTML As String, ByVal ct As CancellationToken)
		' Lines are split on line feed only, so a trailing carriage return stays on each line
		' until the per-value Trim removes it from the last field; blank lines are dropped.
		Dim strLines As List(Of String) = strHTML.Split(New String() {Chr(10)}, StringSplitOptions.RemoveEmptyEntries).ToList
		Dim strTitles As List(Of String)
		Dim strValues As List(Of String)

		If strLines Is Nothing OrElse strLines.Count <= 0 Then Exit Sub

		' The first line is a header and is skipped; data columns are mapped by position, not by
		' these titles.
		strTitles = Split(strLines(0), ",").ToList

		For i As Integer = 1 To strLines.Count - 1
			ct.ThrowIfCancellationRequested()

			strValues = strLines(i).Split(New String() {","}, StringSplitOptions.None).ToList

			' Lines with fewer than 11 fields are skipped; a line with exactly 11 has no
			' provision, and any fields past the twelfth are ignored by the Select Case.
			If strValues.Count < 11 Then Continue For

			Dim objRow As DataRow = DT.NewRow

			For ii As Integer = 0 To strValues.Count - 1
				Dim strVal As String = strValues(ii).Trim
				Select Case ii
					Case 0 'Ntc Id
						Dim iRes As Integer
						' Values that fail to parse are not inserted, so that column keeps its
						' default instead of raising an error.
						If Integer.TryParse(strVal, iRes) Then
							AccessDatabase.InsertValueIntoRow(iRes, objRow, "ntc_id")
						End If
					Case 1 'Sat Name
						AccessDatabase.InsertValueIntoRow(strVal, objRow, "sat_name")
					Case 2 'adm
						AccessDatabase.InsertValueIntoRow(strVal, objRow, "adm")
					Case 3 'ntwk_org
						AccessDatabase.InsertValueIntoRow(strVal, objRow, "ntwk_org")
					Case 4 'long_nom
						' The check ignores case, so "N-GSO" or "n-gso" leaves long_nom empty;
						' otherwise "57.0" parses to 57 under the invariant culture whatever the
						' user's locale.
						If strVal.ToLower = "n-gso" Then
							AccessDatabase.InsertValueIntoRow(Nothing, objRow, "long_nom")
						Else
							Dim dRes As Double
							If Double.TryParse(strVal, NumberStyles.Any, CultureInfo.InvariantCulture, dRes) Then
								AccessDatabase.InsertValueIntoRow(dRes, objRow, "long_nom")
							End If
						End If
					Case 5 'status
						AccessDatabase.InsertValueIntoRow(strVal, objRow, "status")
					Case 6 'Type
						AccessDatabase.InsertValueIntoRow(strVal, objRow, "type")
					' The source column order is d_rcv, d_suspension, d_limit, d_resumption, which
					' differs from the table's field order.
					Case 7 'd_rcv
						Dim dRes As Date
						' Dates are day.month.year, so "05.03.2012" becomes 5 March 2012; any
						' other format leaves the column empty.
						If Date.TryParseExact(strVal, "dd.MM.yyyy", CultureInfo.InvariantCulture, DateTimeStyles.None, dRes) Then
							AccessDatabase.InsertValueIntoRow(dRes, objRow, "d_rcv")
						End If
					Case 8 'd_suspension
						Dim dRes As Date
						If Date.TryParseExact(strVal, "dd.MM.yyyy", CultureInfo.InvariantCulture, DateTimeStyles.None, dRes) Then
							AccessDatabase.InsertValueIntoRow(dRes, objRow, "d_suspension")
						End If
					Case 9 'd_limit
						Dim dRes As Date
						If Date.TryParseExact(strVal, "dd.MM.yyyy", CultureInfo.InvariantCulture, DateTimeStyles.None, dRes) Then
							AccessDatabase.InsertValueIntoRow(dRes, objRow, "d_limit")
						End If
					Case 10 'd_resumption
						Dim dRes As Date
						If Date.TryParseExact(strVal, "dd.MM.yyyy", CultureInfo.InvariantCulture, DateTimeStyles.None, dRes) Then
							AccessDatabase.InsertValueIntoRow(dRes, objRow, "d_resumption")
						End If
					Case 11 'Provision
						AccessDatabase.InsertValueIntoRow(strVal, objRow, "provision")
				End Select

			Next
			' Built last because the link depends on ntc_id, provision and long_nom already being
			' set on the row.
			AccessDatabase.InsertValueIntoRow(ConstructSNSLink(objRow), objRow, "sns_link")
			DT.Rows.Add(objRow)
		Next

	End Sub

	Private Function ConstructSNSLink(ByVal row As DataRow) As String
		' Nullable reads turn missing values into Nothing instead of throwing; a missing id then
		' adds an empty string to the root.
		Dim iNtcId As Integer? = row.Field(Of Integer?)("ntc_id")
		Dim strProvision As String = row.Field(Of String)("provision")
		Dim dblLongNom As Double? = row.Field(Of Double?)("long_nom")

		' Only a provision of exactly "11.49" gets a link without "&plan_id=plan"; any other
		' value, including an empty one, gets the suffix. An empty long_nom selects the NGSO root.
		If strProvision = "11.49" Then
			If dblLongNom Is Nothing Then
				Return URL_SNS_NGSO_ROOT & iNtcId.ToString
			Else
				Return URL_SNS_GSO_ROOT & iNtcId.ToString
			End If
		Else
            If dblLongNom Is Nothing Then
                Return URL_SNS_NGSO_ROOT & iNtcId.ToString & "&plan_id=plan"
            Else
                Return URL_SNS_GSO_ROOT & iNtcId.ToString & "&plan_id=plan"
            End If
        End If

	End Function

	Public Async Function Update(ByVal objFile As FileInfo, ByVal objProgress As IProgress(Of UpdateDatabaseProgress), ByVal ct As CancellationToken) As Task(Of Integer)

		' Deleting first means Create always starts from an empty file rather than adding to old
		' data.
		If objFile.Exists Then objFile.Delete()
		Dim objDB As AccessDatabase = ToAccessDatabase(objFile)

		ct.ThrowIfCancellationRequested()
		objProgress.Report(New UpdateDatabaseProgress(-1, "Creating SNL Suspension Database..."))

		Create(objDB)

		ct.ThrowIfCancellationRequested()
		' The query returns the table's schema with no rows, giving AddDataFromHTML a target with
		' the right columns.
		Dim DT As DataTable = objDB.PerformQuery("Select * from suspension")
		ct.ThrowIfCancellationRequested()
		objProgress.Report(New UpdateDatabaseProgress(-1, "Adding SNL Suspension Data..."))

		Try

			' A failed status becomes URLNotAvailable and an HttpRequestException becomes
			' ITUConnectionError; other exceptions, including cancellation, pass through
			' unchanged.
			Using objResponse As HttpResponseMessage = Await RetrieveHttpResponseMessageAsync(ITUUrl(URL), ct)
				If objResponse.IsSuccessStatusCode Then

					Dim strContent As String = Await objResponse.Content.ReadAsStringAsync
					AddDataFromHTML(DT, strContent, ct)

				Else
					Throw New HandledError(HandledError.ErrorType.URLNotAvailable, "The requested URL could Not be found, please contact support For more help.", URL)
				End If
			End Using

		Catch exHTTP As HttpRequestException
			Throw New HandledError(HandledError.ErrorType.ITUConnectionError, "The requested data could Not be retrieved. Please ensure that you have a working connection To the internet, And that the ITU's website is currently active.", URL)
		End Try

		ct.ThrowIfCancellationRequested()
		objProgress.Report(New UpdateDatabaseProgress(-1, "Updating SNL Suspension Database..."))
		' Writes the rows added to DT back into the new file.
		objDB.UpdateData("SELECT * from suspension", DT)
		ct.ThrowIfCancellationRequested()

        ' The result is the number of parsed rows, not counting skipped lines.
        Return DT.Rows.Count

    End Function


End Class
End Namespace
