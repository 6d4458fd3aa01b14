' Builds a local Access database of ITU SNL Part-C publications by fetching the as-received
' publication pages one submission number at a time and parsing their HTML tables into
' publication, files and freq rows. Update drives the flow: it deletes and recreates the target
' file, loads the three empty tables into DataTables, walks submission numbers and hands each page
' served without redirect to AddDataFromHTML, then writes all three tables back in one pass.
' AddDataFromHTML relies on StripTableHTML to turn each HTML table into pipe-separated lines and
' on RetrieveFileNameAndURL for link cells. The idPublication, idFiles and idFreq counters are
' instance state shared across those calls and supply both the row ids and the pub_id links.
' ImportFromFile copies a ready-made file into objPath instead.
Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports System.Threading
Imports ZendaDor.ErrorHandling
Imports ZendaDor.OutputTreeObjects

Namespace Database

	''' <summary>
	''' Instances carry the database location and the running id counters, so one instance keeps
	''' numbering rows across every page it parses.
	''' </summary>
	<Serializable()>
	Public Class SNLPartC

#Region "Properties"

		''' <summary>
		''' Set once by the constructor; Exists, ImportFromFile, ToDataSourceItem and
		''' ToAccessDatabase default to it, while Update writes to whatever file it is given.
		''' </summary>
		Public objPath As FileInfo ' Path to MDB

		Private strFileName As String = "snl_partC-db.mdb"

		Public Const URL_SNL As String = "https://www.itu.int/en/ITU-R/space/snl/Pages/default.aspx"

		''' <summary>
		''' Update appends the submission number to this base and passes the result through ITUUrl
		''' before fetching, e.g. submission 17 gives this string followed by "17".
		''' </summary>
		Private Const URL_ASRECEIVED As String = "https://www.itu.int/ITU-R/space/asreceived/Publication/DisplayPublication/"
		''' <summary>
		''' The scan in Update has no other normal exit: it stops only when a redirect follows
		''' another redirect at a submission number of at least this value, so redirects below it
		''' are treated as gaps and skipped.
		''' </summary>
		Private Const MAX_SUBMISSION_ID As Integer = 4000 ' Set a limit of going to ID 4000, it rarely goes this high

		''' <summary>
		''' Each counter is incremented before a row is built, so the first id is 1; Update never
		''' resets them, so a second run on the same instance continues from the previous values.
		''' </summary>
		Private idPublication As Integer = 0
		''' <summary>
		''' Counts rows in the files table; each row's pub_id is taken from idPublication at the
		''' moment it is added.
		''' </summary>
		Private idFiles As Integer = 0
		''' <summary>
		''' Counts rows in the freq table in the same way as idFiles.
		''' </summary>
		Private idFreq As Integer = 0

#End Region
		Public Sub New()
			' The file always sits in PATH_USER's folder under the fixed name held in strFileName.
			objPath = New FileInfo(Path.Combine(PATH_USER.FullName, strFileName))
		End Sub

		Public Function Exists() As Boolean
			' FileInfo caches its state, so without Refresh a file created or deleted after
			' construction would still be reported with its old status.
			objPath.Refresh()
			Return objPath.Exists
		End Function

		Public Function ToDataSourceItem() As DataSourceItem
			' Every call builds a new AccessDatabase over objPath; "SNL_C" is the key passed with
			' the display name.
			Return New DataSourceItem("SNL Part-C", ToAccessDatabase, "SNL_C")
		End Function

		Public Function ImportFromFile() As Boolean
			Dim strPath As String = ""
			' The filter's pattern is the database's own file name, so the dialog offers only
			' files named like objPath; strPath is read as the chosen path once the dialog returns
			' True.
			If OpenFileDialog(strPath, Nothing, "Import SNL Part-C Database", "SNL Part-C Database|" & objPath.Name) Then
				Dim objImport As New FileInfo(strPath)
				If objImport.Exists Then
					' Overwrites any existing database and clears the read-only flag on the copy
					' so later updates can write to it; True is returned whenever the dialog was
					' confirmed, even if the chosen file was gone and nothing was copied.
					objImport.CopyTo(objPath.FullName, True).IsReadOnly = False
				End If
				Return True
			End If
			Return False
		End Function

		''' <summary>
		''' The optional file lets Update build into a given file while every other caller opens the
		''' default objPath.
		''' </summary>
		Private Function ToAccessDatabase(Optional objFile As FileInfo = Nothing) As AccessDatabase
			If objFile Is Nothing Then objFile = objPath
			Return New AccessDatabase(objFile.FullName)
		End Function

		''' <summary>
		''' Creates the empty file and the three tables; no key columns are declared, because ids
		''' come from the class counters, and the column names here must match the names
		''' AddDataFromHTML writes with InsertValueIntoRow.
		''' </summary>
		Private Sub Create(objDB As AccessDatabase)
			objDB.Create()

			' Publication
			Dim objTable As AccessDatabase.Table = New AccessDatabase.Table("publication")
			objTable.Fields.Add(New AccessDatabase.Field("id", OleDb.OleDbType.Integer))
			objTable.Fields.Add(New AccessDatabase.Field("ntc_id", OleDb.OleDbType.Integer))
			objTable.Fields.Add(New AccessDatabase.Field("wic_no", OleDb.OleDbType.Integer))
			objTable.Fields.Add(New AccessDatabase.Field("d_wic", OleDb.OleDbType.Date))
			' Text widths cap the stored values, e.g. adm and ntwk_org take at most 3 characters
			' and act_code only 1.
			objTable.Fields.Add(New AccessDatabase.Field("adm", OleDb.OleDbType.WChar, 3))
			objTable.Fields.Add(New AccessDatabase.Field("ntwk_org", OleDb.OleDbType.WChar, 3))
			objTable.Fields.Add(New AccessDatabase.Field("sat_name", OleDb.OleDbType.WChar, 50))
			objTable.Fields.Add(New AccessDatabase.Field("long_nom", OleDb.OleDbType.Double))
			objTable.Fields.Add(New AccessDatabase.Field("stn_name", OleDb.OleDbType.WChar, 50))
			objTable.Fields.Add(New AccessDatabase.Field("latitude", OleDb.OleDbType.Double))
			objTable.Fields.Add(New AccessDatabase.Field("longitude", OleDb.OleDbType.Double))
			objTable.Fields.Add(New AccessDatabase.Field("d_rcv", OleDb.OleDbType.Date))
			objTable.Fields.Add(New AccessDatabase.Field("act_code", OleDb.OleDbType.WChar, 1))
			objTable.Fields.Add(New AccessDatabase.Field("region", OleDb.OleDbType.WChar, 50))
			objTable.Fields.Add(New AccessDatabase.Field("num_planes", OleDb.OleDbType.Integer))
			objTable.Fields.Add(New AccessDatabase.Field("ref_body", OleDb.OleDbType.WChar, 50))
			objTable.Fields.Add(New AccessDatabase.Field("provision", OleDb.OleDbType.WChar, 50))
			objTable.Fields.Add(New AccessDatabase.Field("type", OleDb.OleDbType.WChar, 50))
			objTable.Fields.Add(New AccessDatabase.Field("url", OleDb.OleDbType.WChar, 128))
			objDB.PerformNonQuery(objTable.ToCreateTableSQL)

			' Files
			objTable = New AccessDatabase.Table("files")
			objTable.Fields.Add(New AccessDatabase.Field("id", OleDb.OleDbType.Integer))
			' pub_id holds the id of the publication row parsed from the same page.
			objTable.Fields.Add(New AccessDatabase.Field("pub_id", OleDb.OleDbType.Integer))
			objTable.Fields.Add(New AccessDatabase.Field("doc_type", OleDb.OleDbType.WChar, 50))
			objTable.Fields.Add(New AccessDatabase.Field("file_name", OleDb.OleDbType.WChar, 128))
			objTable.Fields.Add(New AccessDatabase.Field("url", OleDb.OleDbType.WChar, 128))
			objTable.Fields.Add(New AccessDatabase.Field("file_size", OleDb.OleDbType.WChar, 50))
			objDB.PerformNonQuery(objTable.ToCreateTableSQL)

			' Freq
			objTable = New AccessDatabase.Table("freq")
			objTable.Fields.Add(New AccessDatabase.Field("id", OleDb.OleDbType.Integer))
			objTable.Fields.Add(New AccessDatabase.Field("pub_id", OleDb.OleDbType.Integer))
			' Single-character code read from the first cell of a three-cell frequency row;
			' two-cell rows leave it empty.
			objTable.Fields.Add(New AccessDatabase.Field("emi_rcp", OleDb.OleDbType.WChar, 1))
			objTable.Fields.Add(New AccessDatabase.Field("freq_min", OleDb.OleDbType.Double))
			objTable.Fields.Add(New AccessDatabase.Field("freq_max", OleDb.OleDbType.Double))
			objDB.PerformNonQuery(objTable.ToCreateTableSQL)
		End Sub

		''' <summary>
		''' Parses one publication page: the first stripped table gives key/value pairs for one
		''' publication row, the second gives its files and the fourth its frequency ranges; the
		''' third is never read. Rows are only added to the in-memory tables here, and nothing is
		''' written to the database.
		''' </summary>
		Private Sub AddDataFromHTML(curURL As String,
									dtPublication As DataTable,
									dtFiles As DataTable,
									dtFreq As DataTable,
									strHTML As String,
									objProgress As IProgress(Of UpdateDatabaseProgress),
									ct As CancellationToken)

			' Break up the tables
			Dim lstTables As List(Of String) = Split(strHTML, "</table>").ToList
			Dim lstNewTables As List(Of String) = New List(Of String)

			For Each strTable As String In lstTables
				Dim strPattern = "<TABLE\b[^>]*>"
				Dim rx As Regex = New Regex(strPattern, RegexOptions.IgnoreCase)
				' When no opening tag matches, SearchString is empty, IndexOf returns 0 and the
				' piece is skipped by the test below.
				Dim SearchString = rx.Match(strTable).Groups(0).Value 'the value of whatever html tag is first in the order

				' Only a piece whose opening tag starts after position 0 is kept, e.g.
				' "<div><table class=x>..." yields everything after "<table class=x>"; a piece
				' that begins exactly with the tag is also skipped.
				Dim nIndexOfTable As Integer = strTable.IndexOf(SearchString)
				If nIndexOfTable > 0 Then
					Dim strNewTable As String = strTable.Substring(nIndexOfTable + SearchString.Length, strTable.Length - nIndexOfTable - SearchString.Length)
					lstNewTables.Add(StripTableHTML(strNewTable))
				End If
			Next

			' Import the publication details
			Dim drPub As DataRow = Nothing
			' StripTableHTML ends each table row with a line break and each cell with "|", so
			' every line here is one row, e.g. "Ific date|05.03.2019|".
			For Each strRow As String In Split(lstNewTables(0), vbNewLine)
				ct.ThrowIfCancellationRequested()

				' Add data to the row - columns are key | value | (tool tip)
				Dim lstCols As List(Of String) = Split(strRow, "|").ToList
				' Exactly two separators give three parts, the last empty, so only two-cell rows
				' are read as key and value; longer or shorter rows are ignored.
				If lstCols.Count = 3 Then
					' The row is created lazily on the first matching line, so a page without
					' key/value rows consumes no publication id.
					If drPub Is Nothing Then
						drPub = dtPublication.NewRow
						idPublication += 1
						AccessDatabase.InsertValueIntoRow(idPublication, drPub, "id")
					End If

					Dim strColVal As String = Trim(lstCols(1))
					' Keys are trimmed and lowercased before matching the literals below; unknown
					' keys are ignored, and a repeated key writes its column again.
					Dim strColKey As String = Trim(lstCols(0)).ToLower
					Select Case strColKey
						Case "ntc id"
							Dim nID As Integer
							If Integer.TryParse(strColVal, nID) Then
								AccessDatabase.InsertValueIntoRow(nID, drPub, "ntc_id")
							End If

						Case "ific no."
							Dim nID As Integer
							If Integer.TryParse(strColVal, nID) Then
								AccessDatabase.InsertValueIntoRow(nID, drPub, "wic_no")
							End If

						Case "ific date"
							Dim dtDate As Date
							' Only the exact dd.MM.yyyy form is accepted, e.g. "05.03.2019"
							' becomes 5 March 2019; any other text leaves d_wic unset.
							If Date.TryParseExact(strColVal, "dd.MM.yyyy", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, dtDate) Then
								AccessDatabase.InsertValueIntoRow(dtDate, drPub, "d_wic")
							End If

						Case "administration"
							AccessDatabase.InsertValueIntoRow(strColVal, drPub, "adm")

						Case "ntwk. org."
							AccessDatabase.InsertValueIntoRow(strColVal, drPub, "ntwk_org")

						Case "satellite name"
							' Progress text names the satellite as soon as its row is reached.
							objProgress.Report(New UpdateDatabaseProgress(-1, "Adding SNL Part-C Data for " & strColVal))
							AccessDatabase.InsertValueIntoRow(strColVal, drPub, "sat_name")

						' Both labels feed the same column; "NGSO" stores Nothing, and otherwise
						' the last character is the hemisphere, e.g. "12.5 W" parses "12.5" and
						' stores -12.5. A direction other than E or W, or an unparsable number,
						' leaves the column unset.
						Case "orbital position", "long nom."
							If strColVal.ToLower = "ngso" Then
								AccessDatabase.InsertValueIntoRow(Nothing, drPub, "long_nom")
							ElseIf strColVal <> "" Then
								Dim nDegrees As Double
								Dim strDirection As String = strColVal.Substring(strColVal.Length - 1, 1)

								If Double.TryParse(Trim(strColVal.Substring(0, strColVal.Length - 1)), Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, nDegrees) Then
									Select Case strDirection.ToUpper
										Case "E"
											AccessDatabase.InsertValueIntoRow(nDegrees, drPub, "long_nom")
										Case "W"
											AccessDatabase.InsertValueIntoRow(-nDegrees, drPub, "long_nom")
									End Select
								End If
							End If

						Case "station name"
							AccessDatabase.InsertValueIntoRow(strColVal, drPub, "stn_name")

						Case "latitude"
							' Empty text stores Nothing; otherwise the last character gives the
							' hemisphere, e.g. "45.2 S" stores -45.2 and "45.2 N" stores 45.2.
							If strColVal.ToLower = "" Then
								AccessDatabase.InsertValueIntoRow(Nothing, drPub, "latitude")
							Else
								Dim nDegrees As Double
								Dim strDirection As String = strColVal.Substring(strColVal.Length - 1, 1)

								If Double.TryParse(Trim(strColVal.Substring(0, strColVal.Length - 1)), Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, nDegrees) Then
									Select Case strDirection.ToUpper
										Case "N"
											AccessDatabase.InsertValueIntoRow(nDegrees, drPub, "latitude")
										Case "S"
											AccessDatabase.InsertValueIntoRow(-nDegrees, drPub, "latitude")
									End Select
								End If
							End If

						Case "longitude"
							' Same rule as the orbital position: a trailing E keeps the value
							' positive and W negates it.
							If strColVal.ToLower = "" Then
								AccessDatabase.InsertValueIntoRow(Nothing, drPub, "longitude")
							Else
								Dim nDegrees As Double
								Dim strDirection As String = strColVal.Substring(strColVal.Length - 1, 1)

								If Double.TryParse(Trim(strColVal.Substring(0, strColVal.Length - 1)), Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, nDegrees) Then
									Select Case strDirection.ToUpper
										Case "E"
											AccessDatabase.InsertValueIntoRow(nDegrees, drPub, "longitude")
										Case "W"
											AccessDatabase.InsertValueIntoRow(-nDegrees, drPub, "longitude")
									End Select
								End If
							End If

						Case "br registry date"
							Dim dtDate As Date
							' Same dd.MM.yyyy rule as the IFIC date, stored in d_rcv.
							If Date.TryParseExact(strColVal, "dd.MM.yyyy", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, dtDate) Then
								AccessDatabase.InsertValueIntoRow(dtDate, drPub, "d_rcv")
							End If

						Case "act. code"
							AccessDatabase.InsertValueIntoRow(strColVal, drPub, "act_code")

						Case "region(s)"
							' Only &amp; is decoded; other entities are kept as they are.
							strColVal = strColVal.Replace("&amp;", "&")
							AccessDatabase.InsertValueIntoRow(strColVal, drPub, "region")

						Case "number of planes"
							Dim nVal As Integer
							If Integer.TryParse(strColVal, nVal) Then
								AccessDatabase.InsertValueIntoRow(nVal, drPub, "num_planes")
							End If

						Case "reference body"
							AccessDatabase.InsertValueIntoRow(strColVal, drPub, "ref_body")

						Case "provision"
							AccessDatabase.InsertValueIntoRow(strColVal, drPub, "provision")

						Case "type of submission"
							AccessDatabase.InsertValueIntoRow(strColVal, drPub, "type")

					End Select
				End If
			Next
			' The publication row is stored, with its page address, only when the page also has a
			' second table; if not, the id taken above is consumed but no row is added.
			If drPub IsNot Nothing AndAlso lstNewTables.Count > 1 Then
				AccessDatabase.InsertValueIntoRow(curURL, drPub, "url")
				dtPublication.Rows.Add(drPub)

				' Extract the file data
				For Each strRow As String In Split(lstNewTables(1), vbNewLine)
					ct.ThrowIfCancellationRequested()

					Dim drFile As DataRow = Nothing

					Dim lstCols As List(Of String) = Split(strRow, "|").ToList
					' Four parts mean three cells; the header row is dropped by the text of its
					' first cell.
					If lstCols.Count = 4 AndAlso Trim(lstCols(0)).ToLower <> "doc type" Then
						Dim strFileName As String = ""
						Dim strURL As String = ""
						' The second cell holds the raw link HTML; rows whose link can't be split
						' into address and name are dropped.
						If RetrieveFileNameAndURL(Trim(lstCols(1)), strFileName, strURL) Then
							drFile = dtFiles.NewRow
							idFiles += 1
							AccessDatabase.InsertValueIntoRow(idFiles, drFile, "id")
							AccessDatabase.InsertValueIntoRow(idPublication, drFile, "pub_id")
							AccessDatabase.InsertValueIntoRow(Trim(lstCols(0)), drFile, "doc_type")
							AccessDatabase.InsertValueIntoRow(strFileName, drFile, "file_name")
							AccessDatabase.InsertValueIntoRow(strURL, drFile, "url")
							AccessDatabase.InsertValueIntoRow(Trim(lstCols(2)), drFile, "file_size")

							dtFiles.Rows.Add(drFile)
						End If
					End If
				Next


				' Extract out the freq data
				If lstNewTables.Count > 3 Then
					Dim strRows As String() = Split(lstNewTables(3), vbNewLine)
					For Each strRow As String In strRows
						ct.ThrowIfCancellationRequested()

						Dim drFreq As DataRow = Nothing

						Dim lstCols As List(Of String) = Split(strRow, "|").ToList
						' Two-cell rows hold only the lower and upper frequency; three-cell rows,
						' below, lead with the emission/reception code.
						If lstCols.Count = 3 Then
							If Trim(lstCols(0)).ToLower <> "freq from (mhz)" Then
								Dim nMin As Double
								Dim nMax As Double
								' Invariant culture keeps the decimal point fixed regardless of
								' machine locale, e.g. "10950.5" becomes 10950.5; a row where
								' either bound fails to parse is dropped.
								If Double.TryParse(Trim(lstCols(0)), Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, nMin) AndAlso Double.TryParse(Trim(lstCols(1)), Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, nMax) Then
									drFreq = dtFreq.NewRow
									idFreq += 1
									AccessDatabase.InsertValueIntoRow(idFreq, drFreq, "id")
									AccessDatabase.InsertValueIntoRow(idPublication, drFreq, "pub_id")
									AccessDatabase.InsertValueIntoRow(nMin, drFreq, "freq_min")
									AccessDatabase.InsertValueIntoRow(nMax, drFreq, "freq_max")

									dtFreq.Rows.Add(drFreq)
								End If
							End If
						ElseIf lstCols.Count = 4 Then
							' Header rows are dropped in any case because their frequency cells do
							' not parse as numbers.
							If Trim(lstCols(0)).ToLower <> "emi/Rcp" Then
								Dim strEmiRcp As String = Trim(lstCols(0))
								Dim nMin As Double
								Dim nMax As Double
								If Double.TryParse(Trim(lstCols(1)), Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, nMin) AndAlso Double.TryParse(Trim(lstCols(2)), Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, nMax) Then
									drFreq = dtFreq.NewRow
									idFreq += 1
									AccessDatabase.InsertValueIntoRow(idFreq, drFreq, "id")
									AccessDatabase.InsertValueIntoRow(idPublication, drFreq, "pub_id")
									AccessDatabase.InsertValueIntoRow(strEmiRcp, drFreq, "emi_rcp")
									AccessDatabase.InsertValueIntoRow(nMin, drFreq, "freq_min")
									AccessDatabase.InsertValueIntoRow(nMax, drFreq, "freq_max")

									dtFreq.Rows.Add(drFreq)
								End If
							End If
						End If
					Next
				End If
			End If
		End Sub

		''' <summary>
		''' Splits the cell on "&gt;", e.g. an anchor whose href is a site-relative path and whose
		''' text is "doc.pdf" yields the quoted href in the first part and "doc.pdf&lt;/a" in the
		''' second. The href loses its prefix and quotes and is appended to the fixed host string.
		''' False is returned only when the text contains no "&gt;".
		''' </summary>
		Private Function RetrieveFileNameAndURL(strHTML As String, ByRef strFileName As String, ByRef strURL As String) As Boolean
			Dim lstText As List(Of String) = Split(strHTML, ">").ToList
			If lstText.Count >= 2 Then
				strURL = lstText(0).Replace("<a href=", "")
				strURL = strURL.Replace("""", "")
				strURL = "http://www.itu.int" & strURL

				strFileName = lstText(1).Replace("</a", "")
				Return True
			End If

			Return False
		End Function

		''' <summary>
		''' Flattens one table into text lines: line breaks and tabs are removed first so the page's
		''' own formatting creates no rows, opening tags are deleted, then closing tags become
		''' separators, with row ends turning into line breaks and cell ends into "|". Example:
		''' "&lt;tr&gt;&lt;td&gt;NTC ID&lt;/td&gt;&lt;td&gt;123&lt;/td&gt;&lt;/tr&gt;" becomes "NTC
		''' ID|123|" followed by a line break.
		''' </summary>
		Private Function StripTableHTML(strText As String) As String
			strText = strText.Replace(vbCr, "")
			strText = strText.Replace(vbLf, "")
			strText = strText.Replace(vbCrLf, "")
			strText = strText.Replace(vbTab, "")

			' strip out <tr>
			Dim strPattern As String = "<tr\b[^>]*>"
			Dim rx As Regex = New Regex(strPattern, RegexOptions.IgnoreCase)
			Dim rm As Match = rx.Match(strText)
			' Each found tag text is replaced everywhere at once and the search repeats until no
			' further variant, with different attributes, is left.
			Do Until rm.Success = False
				strText = strText.Replace(rm.Value, "")
				rm = rx.Match(strText)
			Loop

			'strip out <th>
			strPattern = "<th\b[^>]*>"
			rx = New Regex(strPattern, RegexOptions.IgnoreCase)
			rm = rx.Match(strText)
			Do Until rm.Success = False
				strText = strText.Replace(rm.Value, "")
				rm = rx.Match(strText)
			Loop

			'strip out <td>
			strPattern = "<td\b[^>]*>"
			rx = New Regex(strPattern, RegexOptions.IgnoreCase)
			rm = rx.Match(strText)
			Do Until rm.Success = False
				strText = strText.Replace(rm.Value, "")
				rm = rx.Match(strText)
			Loop

			'strip out <thead>
			strPattern = "<thead\b[^>]*>"
			rx = New Regex(strPattern, RegexOptions.IgnoreCase)
			rm = rx.Match(strText)
			Do Until rm.Success = False
				strText = strText.Replace(rm.Value, "")
				rm = rx.Match(strText)
			Loop

			'strip out <tbody>
			strPattern = "<tbody\b[^>]*>"
			rx = New Regex(strPattern, RegexOptions.IgnoreCase)
			rm = rx.Match(strText)
			Do Until rm.Success = False
				strText = strText.Replace(rm.Value, "")
				rm = rx.Match(strText)
			Loop

			'strip out <i >
			strPattern = "<i \b[^>]*>"
			rx = New Regex(strPattern, RegexOptions.IgnoreCase)
			rm = rx.Match(strText)
			Do Until rm.Success = False
				strText = strText.Replace(rm.Value, "")
				rm = rx.Match(strText)
			Loop

			' replace </...>
			strText = Regex.Replace(strText, "</i>", vbCrLf, RegexOptions.IgnoreCase)
			strText = Regex.Replace(strText, "</tr>", vbCrLf, RegexOptions.IgnoreCase)
			strText = Regex.Replace(strText, "</td>", "|", RegexOptions.IgnoreCase)
			strText = Regex.Replace(strText, "</th>", "|", RegexOptions.IgnoreCase)
			strText = Regex.Replace(strText, "</table>", "", RegexOptions.IgnoreCase)
			strText = Regex.Replace(strText, "</thead>", vbCrLf, RegexOptions.IgnoreCase)
			strText = Regex.Replace(strText, "</tbody>", vbCrLf, RegexOptions.IgnoreCase)
			strText = Regex.Replace(strText, "&nbsp;", "", RegexOptions.IgnoreCase)
			strText = Regex.Replace(strText, "<span>", "", RegexOptions.IgnoreCase)
			strText = Regex.Replace(strText, "</span>", "", RegexOptions.IgnoreCase)

			Return strText
		End Function

		''' <summary>
		''' Whole-page variant of StripTableHTML that returns trimmed lines instead of one string,
		''' dropping empty lines and lines that are just ",". It also removes script, button,
		''' paragraph and list blocks with their content, and turns each &lt;/strong&gt; into a "|"
		''' so bold labels become keys.
		''' </summary>
		Private Function StripHTML(strText As String) As List(Of String)
			strText = strText.Replace(vbCr, "")
			strText = strText.Replace(vbLf, "")
			strText = strText.Replace(vbCrLf, "")
			strText = strText.Replace(vbTab, "")

			' replace </div> with \r\n
			strText = Regex.Replace(strText, "</div>", vbNewLine, RegexOptions.IgnoreCase)

			' strip out <div>
			Dim strPattern As String = "<div\b[^>]*>"
			Dim rx As Regex = New Regex(strPattern, RegexOptions.IgnoreCase)
			Dim rm As Match = rx.Match(strText)
			Do Until rm.Success = False
				strText = strText.Replace(rm.Value, "")
				rm = rx.Match(strText)
			Loop

			' strip out <span>
			strPattern = "<span\b[^>]*>"
			rx = New Regex(strPattern, RegexOptions.IgnoreCase)
			rm = rx.Match(strText, 0)
			Do Until rm.Success = False
				strText = strText.Replace(rm.Value, "")
				rm = rx.Match(strText)
			Loop

			'strip out </span>
			strText = Regex.Replace(strText, "</span>", "", RegexOptions.IgnoreCase)

			'strip out <script>...</script>
			strPattern = "<script\b[^>]*>(.*?)</script>"
			rx = New Regex(strPattern, RegexOptions.IgnoreCase)
			rm = rx.Match(strText, 0)
			Do Until rm.Success = False
				strText = strText.Replace(rm.Value, "")
				rm = rx.Match(strText)
			Loop

			' strip out <strong>, replace </strong> with the column separator and <br /> with \r\n
			strText = Regex.Replace(strText, "<strong>", "", RegexOptions.IgnoreCase)
			strText = Regex.Replace(strText, "</strong>", "|", RegexOptions.IgnoreCase)
			strText = Regex.Replace(strText, "<br />", vbNewLine, RegexOptions.IgnoreCase)

			' strip out <button>...</button>
			strPattern = "<button\b[^>]*>(.*?)</button>"
			rx = New Regex(strPattern, RegexOptions.IgnoreCase)
			rm = rx.Match(strText, 0)
			Do Until rm.Success = False
				strText = strText.Replace(rm.Value, "")
				rm = rx.Match(strText)
			Loop

			'strip out <p>...</p>
			strPattern = "<p>(.*?)</p>"
			rx = New Regex(strPattern, RegexOptions.IgnoreCase)
			rm = rx.Match(strText, 0)
			Do Until rm.Success = False
				strText = strText.Replace(rm.Value, "")
				rm = rx.Match(strText)
			Loop

			'strip out <ul>...</ul>
			strPattern = "<ul\b[^>]*>(.*?)</ul>"
			rx = New Regex(strPattern, RegexOptions.IgnoreCase)
			rm = rx.Match(strText, 0)
			Do Until rm.Success = False
				strText = strText.Replace(rm.Value, "")
				rm = rx.Match(strText)
			Loop

			'strip out <table>
			strPattern = "<table \b[^>]*>"
			rx = New Regex(strPattern, RegexOptions.IgnoreCase)
			rm = rx.Match(strText)
			Do Until rm.Success = False
				strText = strText.Replace(rm.Value, "")
				rm = rx.Match(strText)
			Loop

			' strip out <tr>
			strPattern = "<tr\b[^>]*>"
			rx = New Regex(strPattern, RegexOptions.IgnoreCase)
			rm = rx.Match(strText)
			Do Until rm.Success = False
				strText = strText.Replace(rm.Value, "")
				rm = rx.Match(strText)
			Loop

			'strip out <th>
			strPattern = "<th\b[^>]*>"
			rx = New Regex(strPattern, RegexOptions.IgnoreCase)
			rm = rx.Match(strText)
			Do Until rm.Success = False
				strText = strText.Replace(rm.Value, "")
				rm = rx.Match(strText)
			Loop

			'strip out <td>
			strPattern = "<td\b[^>]*>"
			rx = New Regex(strPattern, RegexOptions.IgnoreCase)
			rm = rx.Match(strText)
			Do Until rm.Success = False
				strText = strText.Replace(rm.Value, "")
				rm = rx.Match(strText)
			Loop

			'strip out <thead>
			strPattern = "<thead\b[^>]*>"
			rx = New Regex(strPattern, RegexOptions.IgnoreCase)
			rm = rx.Match(strText)
			Do Until rm.Success = False
				strText = strText.Replace(rm.Value, "")
				rm = rx.Match(strText)
			Loop

			'strip out <tbody>
			strPattern = "<tbody\b[^>]*>"
			rx = New Regex(strPattern, RegexOptions.IgnoreCase)
			rm = rx.Match(strText)
			Do Until rm.Success = False
				strText = strText.Replace(rm.Value, "")
				rm = rx.Match(strText)
			Loop

			'strip out <i >
			strPattern = "<i \b[^>]*>"
			rx = New Regex(strPattern, RegexOptions.IgnoreCase)
			rm = rx.Match(strText)
			Do Until rm.Success = False
				strText = strText.Replace(rm.Value, "")
				rm = rx.Match(strText)
			Loop

			' replace </...>
			strText = Regex.Replace(strText, "</i>", vbCrLf, RegexOptions.IgnoreCase)
			strText = Regex.Replace(strText, "</tr>", vbCrLf, RegexOptions.IgnoreCase)
			strText = Regex.Replace(strText, "</td>", "|", RegexOptions.IgnoreCase)
			strText = Regex.Replace(strText, "</th>", "|", RegexOptions.IgnoreCase)
			strText = Regex.Replace(strText, "</table>", "", RegexOptions.IgnoreCase)
			strText = Regex.Replace(strText, "</thead>", vbCrLf, RegexOptions.IgnoreCase)
			strText = Regex.Replace(strText, "</tbody>", vbCrLf, RegexOptions.IgnoreCase)
			strText = Regex.Replace(strText, "</form>", "", RegexOptions.IgnoreCase)
			strText = Regex.Replace(strText, "</body>", "", RegexOptions.IgnoreCase)
			strText = Regex.Replace(strText, "</html>", "", RegexOptions.IgnoreCase)

			strText = Regex.Replace(strText, "&nbsp;", "", RegexOptions.IgnoreCase)
			strText = Regex.Replace(strText, "<!--", "", RegexOptions.IgnoreCase)
			strText = Regex.Replace(strText, "-->", "", RegexOptions.IgnoreCase)

			' Lines are split on CrLf, the break that both the row and the </div> replacements
			' insert.
			Dim lstReturn As List(Of String) = Split(strText, vbCrLf).ToList
			Dim lstClean As New List(Of String)
			For Each strRow As String In lstReturn
				Dim strRowClean As String = strRow.Trim
				If strRowClean <> "" AndAlso strRowClean <> "," Then lstClean.Add(strRowClean)
			Next
			Return lstClean
		End Function

		''' <summary>
		''' Rebuilds the given file from scratch and returns the number of publication rows parsed.
		''' All rows stay in memory until the scan ends, so a failure or cancellation during the
		''' scan leaves the file with empty tables. Non-success responses other than status 500 stop
		''' the run with a HandledError.
		''' </summary>
		Public Async Function Update(objFile As FileInfo, objProgress As IProgress(Of UpdateDatabaseProgress), ct As CancellationToken) As Task(Of Integer)
			' Deleting first means Create always starts on a fresh file.
			If objFile.Exists Then objFile.Delete()
			Dim objDB As AccessDatabase = ToAccessDatabase(objFile)
			ct.ThrowIfCancellationRequested()
			objProgress.Report(New UpdateDatabaseProgress(-1, "Creating SNL Part-C Database..."))
			Create(objDB)

			ct.ThrowIfCancellationRequested()

			' The queries load the empty tables so rows added to these DataTables match the
			' created columns for the write-back below.
			Dim dtPublication As DataTable = objDB.PerformQuery("SELECT * from publication")
			Dim dtFiles As DataTable = objDB.PerformQuery("SELECT * from files")
			Dim dtFreq As DataTable = objDB.PerformQuery("SELECT * from freq")

			ct.ThrowIfCancellationRequested()

			objProgress.Report(New UpdateDatabaseProgress(-1, "Adding SNL Part-C Data..."))

			Dim curURL As String = ""
			Try
				Dim nSubmission As Integer = 1 ' set our start
				Dim bRedirected As Boolean = False
				' The condition never becomes true; the loop ends through Exit Do or an exception,
				' including cancellation.
				Do Until False
					curURL = ITUUrl(URL_ASRECEIVED & nSubmission)
					ct.ThrowIfCancellationRequested()
					Dim objResponse As Http.HttpResponseMessage = Await RetrieveHttpResponseMessageAsync(curURL, ct)
					objProgress.Report(New UpdateDatabaseProgress(-1, "Examining SNL Part-C Data..."))

					If objResponse.IsSuccessStatusCode Then
						' HTTP redirects are followed, so a final address that differs from the
						' requested one marks a missing submission. For example, if 4001 and 4002
						' both redirect, the loop exits at 4002; a successful page clears the
						' flag.
						If objResponse.RequestMessage.RequestUri.AbsoluteUri = curURL Then
							bRedirected = False
							Dim strHTML As String = Await objResponse.Content.ReadAsStringAsync()
							AddDataFromHTML(curURL, dtPublication, dtFiles, dtFreq, strHTML, objProgress, ct)
						ElseIf bRedirected Then
							If nSubmission >= MAX_SUBMISSION_ID Then Exit Do ' we have gone too far
						Else
							bRedirected = True
						End If
					ElseIf objResponse.StatusCode = HttpStatusCode.InternalServerError Then
						' Skip submissions that return a server error
					Else
						Throw New HandledError(HandledError.ErrorType.URLNotAvailable, "The requested URL could not be found, please contact support for more help.", curURL)
					End If

					nSubmission += 1
				Loop
			Catch ex As HttpRequestException
				Throw New HandledError(HandledError.ErrorType.ITUConnectionError, "The requested data could not be retrieved. Please ensure that you have a working connection to the internet, and that the ITU's website is currently active.", curURL)
			End Try

			ct.ThrowIfCancellationRequested()
			objProgress.Report(New UpdateDatabaseProgress(-1, "Updating SNL Part-C Database..."))
			' Publications are written before their files and frequencies.
			objDB.UpdateData("SELECT * from publication", dtPublication)
			objDB.UpdateData("SELECT * from files", dtFiles)
			objDB.UpdateData("SELECT * from freq", dtFreq)

			ct.ThrowIfCancellationRequested()
			' The table started empty, so the count equals the publications added in this run.
			Return dtPublication.Rows.Count
		End Function

	End Class

End Namespace
