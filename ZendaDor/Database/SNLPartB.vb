' Builds and refreshes a local Access database of SNL Part-B publication records by scraping ITU
' web pages for each IFIC issue newer than what a reference database already holds. Update is the
' entry point. It prepares the output file, either by reusing an earlier output of the current
' schema version or by creating a fresh one through Create, works out the first missing IFIC, then
' pages through the HTML results for each one. Each page passes through StripHTML into
' pipe-separated rows, and AddDataFromHTML maps the cells to publication columns. The Construct
' helpers then derive the remaining fields from values already placed in the same DataRow, so they
' must run after the columns they read, while a per-IFIC text export matched by FindHTMLtxtData
' supplies the notice IDs.
Imports System
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.Common
Imports System.Data.OleDb
Imports System.Globalization
Imports System.Linq
Imports System.Text.RegularExpressions
Imports System.Threading

Namespace Database
    ''' <summary>
    ''' Holds the location of the update database alongside the constants for the pages it is filled
    ''' from; the schema version in curVersion decides whether an existing output file can be
    ''' reused.
    ''' </summary>
    <Serializable>
    Public Class SNLPartB
        ''' <summary>
        ''' Path of the update database, built in the constructor from PATH_USER and strFileName;
        ''' Exists, ImportFromFile and the defaults of the helper methods all use it.
        ''' </summary>
        Public objPath As IO.FileInfo
        Private strFileName As String = "snl_partB-db.mdb"
        ''' <summary>
        ''' Written into the version table by Create and compared by Update against Version() of the
        ''' previous output; raising it makes Update rebuild the output instead of copying the old
        ''' file.
        ''' </summary>
        Const curVersion As Integer = 4
        ''' <summary>
        ''' Lowest acceptable MAX(wic_no) in the reference database. Update throws when the
        ''' reference falls below it, and uses it as the last covered IFIC when the reference file
        ''' is absent or has no wic_no values.
        ''' </summary>
        Public Const CUR_MAX_IFIC_ON_REF_DB As Integer = 2986
        Public Const URL_ROOT As String = "http://www.itu.int/net/ITU-R/space/snl/bsearchb/spublication.asp"
        Public Const URL_IFIC_CONTENTS As String = "http://www.itu.int/net/ITU-R/space/snl/bresult/radvance.asp?sel_ific="
        Public Const URL_PARTB_DB As String = "http://www.itu.int/en/ITU-R/space/snl/Pages/collQuerySystem.aspx"
        ''' <summary>
        ''' Per-IFIC comma-separated text export, read once per IFIC in Update and searched by
        ''' FindHTMLtxtData for notice IDs.
        ''' </summary>
        Private Const URL_IFIC_DATA_TXT As String = "http://www.itu.int/net/ITU-R/space/snl/bresult/radvancedw_txt.asp?sel_ific="
        ''' <summary>
        ''' Per-IFIC HTML result pages, requested with an added npage number until a page yields no
        ''' data rows.
        ''' </summary>
        Private Const URL_IFIC_DATA As String = "http://www.itu.int/net/ITU-R/space/snl/bresult/radvance.asp?sel_ific="
        ''' <summary>
        ''' Prefix for removal details; ConstructRemovalLink appends the notice ID.
        ''' </summary>
        Private Const URL_REMOVAL As String = "http://www.itu.int/online/snl/removal_details.sh?ntc_id="


        Public Sub New()
            ' The database file sits in the user folder, so every instance points at the same
            ' update file.
            objPath = New IO.FileInfo(IO.Path.Combine(PATH_USER.FullName, strFileName))
        End Sub
        Function Exists() As Boolean
            ' Refresh drops the cached file state, so a file created or imported since the
            ' FileInfo was built is seen.
            Me.objPath.Refresh()
            Return Me.objPath.Exists
        End Function

        ''' <summary>
        ''' Converts this Database into a form suitable for use as a data source.
        ''' </summary>
        ''' <returns>The DataSourceBase for this Database</returns>
        Public Function ToDataSourceItem() As OutputTreeObjects.DataSourceItem
            ' Passes the list from ToAccessDatabaseFull, so the source holds zero, one or two
            ' databases depending on which files exist.
            Return New OutputTreeObjects.DataSourceItem("SNL Part-B", ToAccessDatabaseFull, "SNL_B")
        End Function
        ''' <summary>
        ''' Allows for user to choose a file on the system to import
        ''' </summary>
        Function ImportFromFile() As Boolean
            Dim strDatabasePath As String = ""
            ' The dialog filter limits the choice to files with the same name as the update
            ' database.
            If OpenFileDialog(strDatabasePath, Nothing, "Import SNL Part-B Database", "SNL Part-B Database|" & Me.objPath.Name) Then
                Dim infNewDB As New IO.FileInfo(strDatabasePath)
                If infNewDB.Exists Then
                    ' Overwrites the current update file and clears the read-only flag on the
                    ' copy, so later updates can write to it.
                    infNewDB.CopyTo(Me.objPath.FullName, True).IsReadOnly = False
                End If
                ' True means the dialog was confirmed, even when the chosen path did not exist and
                ' nothing was copied.
                Return True
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' Returns the id from the version table only when exactly one row exists. Zero or several
        ''' rows give Nothing, and so does an OleDbException such as a missing table, so Update
        ''' treats every one of these as an outdated file.
        ''' </summary>
        Function Version(Optional obj As IO.FileInfo = Nothing) As Integer?
            If obj Is Nothing Then obj = objPath
            Dim db As New AccessDatabase(obj.FullName)
            Try
                Dim dt As DataTable = db.PerformQuery("SELECT id FROM version")
                If dt.Rows.Count = 1 Then
                    Return dt.Rows(0).Field(Of Integer?)("id")
                End If
            Catch ex As System.Data.OleDb.OleDbException
                'Probably means that the table doesn't exist
            End Try
            Return Nothing
        End Function
        ''' <summary>
        ''' The reference file named in the options comes first when it exists, and the update file
        ''' is appended when objPath exists.
        ''' </summary>
        Private Function ToAccessDatabaseFull(Optional objUpdate As IO.FileInfo = Nothing) As List(Of AccessDatabase)
            If objUpdate Is Nothing Then
                objUpdate = Me.objPath
            End If
            Dim lstDatabases As New List(Of AccessDatabase)
            If IO.File.Exists(ZendaDor.Options.Options.SNLPartBLocation) Then
                lstDatabases.Add(New AccessDatabase(ZendaDor.Options.Options.SNLPartBLocation))
            End If
            If Me.Exists Then
                lstDatabases.Add(New AccessDatabase(objUpdate.FullName))
            End If
            Return lstDatabases
        End Function
        ''' <summary>
        ''' Wraps the given file, or objPath when none is given, in an AccessDatabase; the file need
        ''' not exist yet, since Update may call Create on it.
        ''' </summary>
        Private Function ToAccessDatabase(Optional objFile As IO.FileInfo = Nothing) As AccessDatabase
            If objFile Is Nothing Then
                objFile = Me.objPath
            End If
            Return New AccessDatabase(objFile.FullName)
        End Function
        ''' <summary>
        ''' Creates the file and a publication table whose columns receive the values
        ''' AddDataFromHTML writes. It then adds a version table holding curVersion, so that
        ''' Version() recognises the file later.
        ''' </summary>
        Private Sub Create(objDB As AccessDatabase)
            objDB.Create()

            'Add Tables
            Dim tblPublication As New AccessDatabase.Table("publication")
            tblPublication.Fields.Add(New AccessDatabase.Field("ntc_id", OleDbType.Integer, 0))
            tblPublication.Fields.Add(New AccessDatabase.Field("tgt_ntc_id", OleDbType.Integer, 0))
            tblPublication.Fields.Add(New AccessDatabase.Field("other_pub_id", OleDbType.Integer, 0))
            tblPublication.Fields.Add(New AccessDatabase.Field("sns_link", OleDbType.WChar, 255))
            tblPublication.Fields.Add(New AccessDatabase.Field("wic_no", OleDbType.Integer, 0))
            tblPublication.Fields.Add(New AccessDatabase.Field("d_wic", OleDbType.Date, 0))
            tblPublication.Fields.Add(New AccessDatabase.Field("wic_part", OleDbType.WChar, 50))
            tblPublication.Fields.Add(New AccessDatabase.Field("ssn_ref", OleDbType.WChar, 50))
            tblPublication.Fields.Add(New AccessDatabase.Field("ssn_no", OleDbType.Integer, 0))
            tblPublication.Fields.Add(New AccessDatabase.Field("ssn_rev", OleDbType.WChar, 50))
            tblPublication.Fields.Add(New AccessDatabase.Field("ssn_rev_no", OleDbType.Integer, 0))
            tblPublication.Fields.Add(New AccessDatabase.Field("resolution", OleDbType.WChar, 50))
            tblPublication.Fields.Add(New AccessDatabase.Field("f_plan", OleDbType.SmallInt, 0))
            tblPublication.Fields.Add(New AccessDatabase.Field("plan_part", OleDbType.WChar, 50))
            tblPublication.Fields.Add(New AccessDatabase.Field("adm", OleDbType.WChar, 50))
            tblPublication.Fields.Add(New AccessDatabase.Field("ntwk_org", OleDbType.WChar, 50))
            tblPublication.Fields.Add(New AccessDatabase.Field("sat_name", OleDbType.WChar, 50))
            tblPublication.Fields.Add(New AccessDatabase.Field("long_nom", OleDbType.Double, 0))
            tblPublication.Fields.Add(New AccessDatabase.Field("ntf_rsn", OleDbType.WChar, 50))
            tblPublication.Fields.Add(New AccessDatabase.Field("stn_name", OleDbType.WChar, 50))
            tblPublication.Fields.Add(New AccessDatabase.Field("d_rcv", OleDbType.Date, 0))
            tblPublication.Fields.Add(New AccessDatabase.Field("removal", OleDbType.WChar, 255))
            tblPublication.Fields.Add(New AccessDatabase.Field("pdf_path", OleDbType.WChar, 150))

            objDB.PerformNonQuery(tblPublication.ToCreateTableSQL)

            Dim tblVersion As New AccessDatabase.Table("version")
            tblVersion.Fields.Add(New AccessDatabase.Field("id", OleDbType.Integer, 0))
            objDB.PerformNonQuery(tblVersion.ToCreateTableSQL)
            ' Exactly one row is inserted, which is the only case in which Version() returns a
            ' value.
            objDB.PerformNonQuery("INSERT INTO version (id) VALUES (" & curVersion & ");")


        End Sub

        ''' <summary>
        ''' Turns one HTML result page into new rows of DT. It returns True when the page had more
        ''' than two stripped rows, which tells Update to request the next page, and False to stop
        ''' paging for that IFIC. The first two stripped rows are skipped, and a row is kept only if
        ''' it has at least 15 cells and the link text of cell 0 parses as an integer.
        ''' </summary>
        Private Function AddDataFromHTML(DT As DataTable, strHTML As String, strHTMLtxt As List(Of String), ct As CancellationToken) As Boolean
            'This needs to be re-written to properly read the new HTML format
            Dim lstNewHTML As List(Of String) = StripHTML(strHTML)

            If lstNewHTML.Count > 2 Then
                For i = 2 To lstNewHTML.Count - 1
                    ' Cells are separated by the pipes StripHTML put in place of closing td tags;
                    ' cell 0 still holds an anchor, whose link goes to sns_link and whose text
                    ' becomes misID.
                    Dim lstLine As List(Of String) = Split(lstNewHTML(i), "|").ToList
                    If lstLine.Count >= 15 Then
                        Dim newRow As DataRow
                        newRow = DT.NewRow
                        Dim misID As Integer
                        If Integer.TryParse(RemoveHyperLink(lstLine(0)), misID) Then
                            AccessDatabase.InsertValueIntoRow(RetrieveHyperLink(lstLine(0)), newRow, "sns_link")
                            AccessDatabase.InsertValueIntoRow(lstLine(1).Trim, newRow, "adm")
                            AccessDatabase.InsertValueIntoRow(lstLine(2).Trim, newRow, "ntwk_org")
                            ' The satellite-name link is kept aside because it may later become
                            ' pdf_path.
                            Dim strSatNameLink = RetrieveHyperLink(lstLine(3))
                            AccessDatabase.InsertValueIntoRow(RemoveHyperLink(lstLine(3)), newRow, "sat_name")
                            AccessDatabase.InsertValueIntoRow(lstLine(4).Trim, newRow, "stn_name")
                            Dim longTest As Single
                            ' The invariant culture makes a dot the decimal separator whatever the
                            ' machine locale. The longitude is stored rounded to two places, so
                            ' 57.123 becomes 57.12, and it is left empty when the cell does not
                            ' parse.
                            If Single.TryParse(lstLine(5).Trim, NumberStyles.Any, CultureInfo.InvariantCulture, longTest) Then
                                AccessDatabase.InsertValueIntoRow(Math.Round(longTest, 2), newRow, "long_nom")
                            End If
                            Dim testDate As Date
                            ' The date must be day, month and four-digit year separated by dots
                            ' with two-digit day and month; any other form leaves d_rcv empty.
                            If Date.TryParseExact(lstLine(6).Trim, "dd.MM.yyyy", CultureInfo.InvariantCulture, Nothing, testDate) Then
                                AccessDatabase.InsertValueIntoRow(testDate, newRow, "d_rcv")
                            End If
                            AccessDatabase.InsertValueIntoRow(lstLine(7).Trim, newRow, "ssn_ref")
                            Dim test As Integer
                            ' test is reused for several integer cells; each TryParse overwrites
                            ' it, and a failed parse skips the insert so the column stays empty.
                            If Integer.TryParse(lstLine(8).Trim, test) Then
                                AccessDatabase.InsertValueIntoRow(test, newRow, "ssn_no")
                            End If

                            AccessDatabase.InsertValueIntoRow(lstLine(9).Trim, newRow, "ssn_rev")
                            If Integer.TryParse(lstLine(10).Trim, test) Then
                                AccessDatabase.InsertValueIntoRow(test, newRow, "ssn_rev_no")
                            End If
                            AccessDatabase.InsertValueIntoRow(lstLine(12).Trim, newRow, "plan_part")

                            ' Cell 13 may be an anchor, so its text is extracted before parsing
                            ' the IFIC number.
                            If Integer.TryParse(RemoveHyperLink(lstLine(13)), test) Then
                                AccessDatabase.InsertValueIntoRow(test, newRow, "wic_no")
                            End If
                            If Date.TryParseExact(lstLine(14).Trim, "dd.MM.yyyy", CultureInfo.InvariantCulture, Nothing, testDate) Then
                                AccessDatabase.InsertValueIntoRow(testDate, newRow, "d_wic")
                            End If
                            ' These three derive fields from the ssn_ref already in the row, and
                            ' ConstructNtfRsn reads the f_plan set just before it, so their order
                            ' matters.
                            AccessDatabase.InsertValueIntoRow(ConstructWICPart(newRow), newRow, "wic_part")
                            AccessDatabase.InsertValueIntoRow(ConstructFPlan(newRow), newRow, "f_plan")
                            AccessDatabase.InsertValueIntoRow(ConstructNtfRsn(newRow), newRow, "ntf_rsn")
                            ' A matching text-export row supplies the notice ID from column 0 and
                            ' the target notice ID from column 1. Without a match both fall back
                            ' to misID, and a target that does not parse falls back to the notice
                            ' ID.
                            Dim lstHTMLtxtLine = FindHTMLtxtData(strHTMLtxt, misID, lstLine(7).Trim)
                            Dim intNoticeID As Integer = misID
                            If lstHTMLtxtLine IsNot Nothing Then
                                Integer.TryParse(lstHTMLtxtLine(0), intNoticeID)
                            End If
                            Dim tgtNoticeID As Integer
                            If lstHTMLtxtLine Is Nothing OrElse Not Integer.TryParse(lstHTMLtxtLine(1), tgtNoticeID) Then
                                tgtNoticeID = intNoticeID
                            End If
                            ' ntc_id and tgt_ntc_id must be in the row before ConstructPDFPath
                            ' runs, because its title for Part I/II/III-S records is built from
                            ' them.
                            AccessDatabase.InsertValueIntoRow(intNoticeID, newRow, "ntc_id")
                            AccessDatabase.InsertValueIntoRow(tgtNoticeID, newRow, "tgt_ntc_id")
                            AccessDatabase.InsertValueIntoRow(lstLine(11), newRow, "removal")
                            ' An empty cell 11 means no removal entry. pdf_path is then the local
                            ' path built from the row when there is no satellite-name link or the
                            ' reference is RES35, and that link otherwise. A non-empty cell makes
                            ' pdf_path the removal-details address for the notice.
                            If lstLine(11) = "" Then
                                If strSatNameLink = "" OrElse lstLine(7).Trim = "RES35" Then
                                    AccessDatabase.InsertValueIntoRow(ConstructPDFPath(newRow), newRow, "pdf_path")
                                Else
                                    AccessDatabase.InsertValueIntoRow(strSatNameLink, newRow, "pdf_path")
                                End If
                            Else
                                AccessDatabase.InsertValueIntoRow(ConstructRemovalLink(intNoticeID), newRow, "pdf_path")
                            End If

                            ' Rows only enter DT here; they reach the file when Update passes DT
                            ' to UpdateData.
                            DT.Rows.Add(newRow)
                        End If
                    End If
                Next
                Return True
            Else
                Return False
            End If

        End Function
        ''' <summary>
        ''' Returns the first comma-separated line with more than eight fields whose column 8 equals
        ''' ssn_ref and whose column 1 or column 0 parses to intNoticeID; column 1 is tested first
        ''' within each line. Returns Nothing when no line matches.
        ''' </summary>
        Private Function FindHTMLtxtData(lst As List(Of String), intNoticeID As Integer, ssn_ref As String) As List(Of String)
            For Each row In lst
                Dim lstRow As List(Of String) = Split(row, ",").ToList
                If lstRow.Count > 8 Then
                    Dim testID As Integer
                    If Integer.TryParse(lstRow(1), testID) AndAlso testID = intNoticeID AndAlso lstRow(8) = ssn_ref Then
                        Return lstRow
                    End If
                    If Integer.TryParse(lstRow(0), testID) AndAlso testID = intNoticeID AndAlso lstRow(8) = ssn_ref Then
                        Return lstRow
                    End If

                End If
            Next
            Return Nothing
        End Function
        ''' <summary>
        ''' Extracts the first table opened with border='1' and returns its rows as strings of
        ''' trimmed, pipe-separated cells. Opening anchor tags are left in place for
        ''' RetrieveHyperLink and RemoveHyperLink. It returns Nothing when that table or its closing
        ''' tag is not found.
        ''' </summary>
        Private Function StripHTML(strHTML As String) As List(Of String)
            'We need to trim out the Heading first
            Dim strPatern = "<TABLE\b[^>]*>"
            Dim test As New Regex(strPatern, RegexOptions.IgnoreCase)
            Dim mtc As Match = test.Match(strHTML)

            Dim intStartPos = strHTML.IndexOf("<table border='1'", 0, StringComparison.OrdinalIgnoreCase)
            ' The table must start after position 0 and its closing tag must come after the start;
            ' the closing tag itself is not part of the substring.
            If intStartPos > 0 Then
                Dim intEndPos = strHTML.IndexOf("</table>", intStartPos, StringComparison.OrdinalIgnoreCase)
                If intEndPos > 0 Then
                    If intEndPos > intStartPos Then
                        Dim tmp As String = strHTML.Substring(intStartPos, intEndPos - intStartPos)
                        'OK, removing these rn seems to screw up the normal parsing of stuff for some reason
                        'Doesn't really matter now though, preserving them has little to no benefit
                        tmp = tmp.Replace(vbCr, "")
                        ' Line breaks, tabs and non-breaking spaces are dropped so that the only
                        ' row breaks are the ones inserted for closing tr tags.
                        tmp = tmp.Replace(vbLf, "")
                        tmp = tmp.Replace(vbCrLf, "")
                        tmp = tmp.Replace(vbTab, "")
                        tmp = tmp.Replace("&nbsp;", "")
                        ' Each closing tr becomes CRLF, giving one line per table row.
                        tmp = Regex.Replace(tmp, "</tr>", vbCrLf, RegexOptions.IgnoreCase)
                        strPatern = "<TR\b[^>]*>"
                        test = New Regex(strPatern, RegexOptions.IgnoreCase)
                        mtc = test.Match(tmp, 0)

                        ' Each match is removed by plain replacement of every identical tag text,
                        ' then the search restarts, so the loop ends when no opening tr tag is
                        ' left.
                        While (mtc.Success)
                            tmp = tmp.Replace(mtc.Value, "")
                            mtc = test.Match(tmp)
                        End While
                        ' Closing td becomes the pipe separator, so a row whose last cell is
                        ' closed ends with a pipe and an extra empty cell; a row of 15 cells
                        ' therefore splits into 16.
                        tmp = tmp.Replace("</td>", "|")
                        'NB: This will remove images
                        strPatern = "<IMG\b[^>]*>"
                        test = New Regex(strPatern, RegexOptions.IgnoreCase)
                        mtc = test.Match(tmp, 0)

                        While (mtc.Success)
                            tmp = tmp.Replace(mtc.Value, "")
                            mtc = test.Match(tmp)
                        End While

                        'Now any remaining <TD>s
                        strPatern = "<TD\b[^>]*>"
                        test = New Regex(strPatern, RegexOptions.IgnoreCase)
                        mtc = test.Match(tmp, 0)

                        While (mtc.Success)
                            tmp = tmp.Replace(mtc.Value, "")
                            mtc = test.Match(tmp)
                        End While
                        ' Closing anchors are removed but opening ones stay, so a linked cell
                        ' reads as an opening anchor followed by its text, which the hyperlink
                        ' helpers split apart.
                        tmp = Regex.Replace(tmp, "</a>", "", RegexOptions.IgnoreCase)

                        Dim lstOutput As New List(Of String)
                        ' Empty lines are discarded, and each remaining row is rejoined after
                        ' trimming every cell, so ' 12 | ABC |' becomes '12|ABC|'.
                        Dim lst As List(Of String) = tmp.Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries).ToList
                        For Each str As String In lst
                            Dim strRow = str.Split({"|"}, StringSplitOptions.None).ToList
                            Dim strNewRow As New List(Of String)
                            For Each col In strRow
                                strNewRow.Add(col.Trim)
                            Next
                            lstOutput.Add(Join(strNewRow.ToArray, "|"))
                        Next
                        Return lstOutput
                    End If
                End If
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' For a cell holding an anchor, returns the text between the first pair of single quotes,
        ''' which is the href when it is single-quoted; a value starting with // gets http:
        ''' prepended. Cells without an anchor give an empty string, which AddDataFromHTML treats as
        ''' no link.
        ''' </summary>
        Private Function RetrieveHyperLink(strHTML As String) As String
            Dim strHyperLinkToken = "<a href"
            If strHTML.IndexOf(strHyperLinkToken, 0, StringComparison.OrdinalIgnoreCase) >= 0 Then
                Dim parts As List(Of String) = Split(strHTML, "'").ToList
                If parts.Count > 1 Then
                    Dim strOutput As String = parts(1).Trim
                    If strOutput.StartsWith("//") Then
                        strOutput = "http:" & strOutput
                    End If
                    Return strOutput
                End If
            End If
            Return ""
        End Function
        ''' <summary>
        ''' For an anchor cell, returns the text after the first '&gt;'. Because StripHTML already
        ''' removed closing anchors, that is the link text: &lt;a href='x'&gt;1234 gives 1234. Other
        ''' cells are returned trimmed.
        ''' </summary>
        Private Function RemoveHyperLink(strHTML As String) As String
            Dim strHyperLinkToken = "<a href"
            If strHTML.IndexOf(strHyperLinkToken, 0, StringComparison.OrdinalIgnoreCase) >= 0 Then
                Dim parts As List(Of String) = Split(strHTML, ">").ToList
                If parts.Count > 1 Then
                    Return parts(1).Trim
                End If
            End If
            Return strHTML.Trim
        End Function
        'Recreating other Fields, not found directly from the HTML
        Private Function ConstructWICPart(row As DataRow) As String
            Select Case row.Field(Of String)("ssn_ref")
                Case Is = "PART I-S"
                    Return "1"
                Case Is = "PART II-S"
                    Return "2"
                Case Is = "PART III-S"
                    Return "3"
                Case Else
                    Return ""
            End Select
        End Function
        ''' <summary>
        ''' Returns -1 for references that start with AP30 and are longer than four characters, such
        ''' as AP30B/A6A, and 0 otherwise, including a bare AP30 or Nothing.
        ''' </summary>
        Private Function ConstructFPlan(row As DataRow) As Int16
            Dim strSSNRef = row.Field(Of String)("ssn_ref")
            If strSSNRef IsNot Nothing AndAlso strSSNRef.Length > 4 AndAlso Left(strSSNRef, 4) = "AP30" Then
                Return -1
            Else
                Return 0
            End If
        End Function
        ''' <summary>
        ''' Reads the f_plan stored by ConstructFPlan, so any nonzero flag gives B ahead of the
        ''' prefix checks. Otherwise API, CR and PART prefixes give A, C and N, exactly RES49 gives
        ''' U, and anything else gives an empty string. Each prefix test also needs the reference to
        ''' be longer than the prefix, so a bare CR gives an empty string.
        ''' </summary>
        Private Function ConstructNtfRsn(row As DataRow) As String
            Dim intFPlan As Int16? = row.Field(Of Int16?)("f_plan")
            Dim strSSNRef = row.Field(Of String)("ssn_ref")
            If intFPlan IsNot Nothing AndAlso intFPlan.Value <> 0 Then
                Return "B"
            Else
                If strSSNRef IsNot Nothing Then
                    If strSSNRef.Length > 3 AndAlso Left(strSSNRef, 3) = "API" Then
                        Return "A"
                    ElseIf strSSNRef.Length > 2 AndAlso Left(strSSNRef, 2) = "CR" Then
                        Return "C"
                    ElseIf strSSNRef.Length > 4 AndAlso Left(strSSNRef, 4) = "PART" Then
                        'part-i-s and part-ii-s are Sound broadcast Frequency plan modifications
                        'Part III-S is a Television
                        Return "N"
                    ElseIf strSSNRef.Length = 5 AndAlso Left(strSSNRef, 5) = "RES49" Then
                        Return "U"
                    End If
                End If
                Return ""
            End If
        End Function
        ''' <summary>
        ''' Builds the bare file name for ConstructPDFPath. Part I/II/III-S references use a
        ''' lowercase prefix plus ntc_id, or tgt_ntc_id when ntc_id is empty. Other references keep
        ''' their text, with slashes turned into hyphens for AP30B, hyphens into underscores for
        ''' SPA-AA, and slashes removed otherwise, then append ssn_no padded to four digits (0 when
        ''' empty), the revision text and the revision number.
        ''' </summary>
        Private Function ConstructPubTitle(row As DataRow) As String
            Dim ntc_id = row.Field(Of Int32?)("ntc_id")
            Dim tgt_ntc_id = row.Field(Of Int32?)("tgt_ntc_id")
            Dim strSSNRef = row.Field(Of String)("ssn_ref")
            Dim intSSNNo = row.Field(Of Int32?)("ssn_no")
            Dim strSSNRev = row.Field(Of String)("ssn_rev")
            Dim intSSNRevNum = row.Field(Of Int32?)("ssn_rev_no")
            Dim output As String = ""
            If strSSNRef IsNot Nothing Then
                ' PART II-S and PART III-S cannot match this first test because their first eight
                ' characters differ from PART I-S.
                If strSSNRef.Length > 7 AndAlso Left(strSSNRef, 8) = "PART I-S" Then
                    'ITU part1s database uses notice IDs
                    output = "part1s_"
                    If ntc_id IsNot Nothing Then
                        output = output & ntc_id.ToString
                    ElseIf tgt_ntc_id IsNot Nothing Then
                        output = output & tgt_ntc_id.ToString
                    End If
                ElseIf strSSNRef.Length > 8 AndAlso Left(strSSNRef, 9) = "PART II-S" Then
                    'ITU part2s database uses notice IDs
                    output = "part2s_"
                    If ntc_id IsNot Nothing Then
                        output = output & ntc_id.ToString
                    ElseIf tgt_ntc_id IsNot Nothing Then
                        output = output & tgt_ntc_id.ToString
                    End If
                ElseIf strSSNRef.Length > 9 AndAlso Left(strSSNRef, 10) = "PART III-S" Then
                    'ITU part3s database uses notice IDs
                    output = "part3s_"
                    If ntc_id IsNot Nothing Then
                        output = output & ntc_id.ToString
                    ElseIf tgt_ntc_id IsNot Nothing Then
                        output = output & tgt_ntc_id.ToString
                    End If
                ElseIf strSSNRef.Length > 5 AndAlso Left(strSSNRef, 5) = "AP30B" Then
                    output = Replace(strSSNRef, "/", "-")
                    Dim intNumber As Integer = 0
                    If intSSNNo IsNot Nothing Then
                        intNumber = intSSNNo.ToString
                    End If
                    output = output & intNumber.ToString("D4")
                    If strSSNRev IsNot Nothing Then
                        output = output & strSSNRev
                    End If
                    If intSSNRevNum IsNot Nothing Then
                        output = output & intSSNRevNum.ToString
                    End If
                ElseIf strSSNRef.Length > 5 AndAlso Left(strSSNRef, 6) = "SPA-AA" Then
                    output = Replace(strSSNRef, "-", "_")
                    Dim intNumber As Integer = 0
                    If intSSNNo IsNot Nothing AndAlso intSSNNo.ToString <> "" Then
                        intNumber = intSSNNo.ToString
                    End If
                    output = output & intNumber.ToString("D4")
                    If strSSNRev IsNot Nothing Then
                        output = output & strSSNRev
                    End If
                    If intSSNRevNum IsNot Nothing Then
                        output = output & intSSNRevNum.ToString
                    End If
                Else
                    ' For example, API/A with ssn_no 345 and no revision gives APIA0345.
                    output = Replace(strSSNRef, "/", "")
                    Dim intNumber As Integer = 0
                    If intSSNNo IsNot Nothing AndAlso intSSNNo.ToString <> "" Then
                        intNumber = intSSNNo.ToString
                    End If
                    output = output & intNumber.ToString("D4")
                    If strSSNRev IsNot Nothing Then
                        output = output & strSSNRev
                    End If
                    If intSSNRevNum IsNot Nothing Then
                        output = output & intSSNRevNum.ToString
                    End If
                End If
            End If
            Return output
        End Function

        ''' <summary>
        ''' Returns a relative path made of the IFIC number, a folder chosen by ssn_ref, the bare
        ''' title and .pdf, so wic_no 2800 with API/A and title APIA0345 gives
        ''' 2800\APIA\APIA0345.pdf. Unmatched references get no folder segment, and the title
        ''' follows the number directly.
        ''' </summary>
        Private Function ConstructPDFPath(row As DataRow) As String
            Dim intWICNo As Integer? = row.Field(Of Integer?)("wic_no")
            Dim strSSNRef As String = row.Field(Of String)("ssn_ref")
            Dim strBareName As String = ConstructPubTitle(row)
            Dim output As String = ""

            If intWICNo IsNot Nothing Then
                output = intWICNo.ToString
            End If


            If strSSNRef IsNot Nothing Then
                If strSSNRef.Length = 5 AndAlso Left(strSSNRef, 5) = "API/A" Then
                    output = output & "\APIA\"
                ElseIf strSSNRef.Length = 5 AndAlso Left(strSSNRef, 5) = "API/B" Then
                    output = output & "\APIB\"
                ElseIf strSSNRef.Length > 5 AndAlso Left(strSSNRef, 5) = "AP30/" Then
                    output = output & "\AP30\"
                ElseIf strSSNRef.Length > 6 AndAlso Left(strSSNRef, 6) = "AP30A/" Then
                    output = output & "\AP30A\"
                ElseIf intWICNo.Value > 2707 AndAlso strSSNRef.Length = 9 AndAlso strSSNRef = "AP30B/A6A" Then
                    output = output & "\AP30B-A6A\"
                ElseIf intWICNo.Value > 2707 AndAlso strSSNRef.Length = 9 AndAlso strSSNRef = "AP30B/A6B" Then
                    output = output & "\AP30B-A6B\"
                ElseIf intWICNo.Value <= 2707 AndAlso strSSNRef.Length > 5 AndAlso Left(strSSNRef, 6) = "AP30B/" Then
                    output = output & "\AP30B\"
                ElseIf strSSNRef.Length > 8 AndAlso Left(strSSNRef, 9) = "AP30-30A/" Then
                    output = output & "\AP30-30A\"
                ElseIf strSSNRef.Length = 4 AndAlso Left(strSSNRef, 4) = "CR/C" Then
                    output = output & "\CRC\"
                ElseIf strSSNRef.Length = 6 AndAlso Left(strSSNRef, 6) = "AR11/C" Then
                    output = output & "\CRC\"
                ElseIf strSSNRef.Length = 4 AndAlso Left(strSSNRef, 4) = "CR/D" Then
                    output = output & "\CRD\"
                ElseIf strSSNRef.Length = 4 AndAlso Left(strSSNRef, 4) = "CR/E" Then
                    output = output & "\CRE\"
                ElseIf strSSNRef.Length = 4 AndAlso Left(strSSNRef, 4) = "CR/F" Then
                    output = output & "\CRF\"
                ElseIf strSSNRef.Length > 7 AndAlso Left(strSSNRef, 8) = "PART I-S" Then
                    output = output & "\PART_IS\"
                ElseIf strSSNRef.Length > 8 AndAlso Left(strSSNRef, 9) = "PART II-S" Then
                    output = output & "\PART_IIS\"
                ElseIf strSSNRef.Length > 9 AndAlso Left(strSSNRef, 10) = "PART III-S" Then
                    output = output & "\PART_IIIS\"
                ElseIf strSSNRef.Length = 6 AndAlso Left(strSSNRef, 6) = "RES552" Then
                    output = output & "\RES552\"
                ElseIf strSSNRef.Length = 5 AndAlso Left(strSSNRef, 5) = "RES49" Then
                    output = output & "\RES49\"
                ElseIf strSSNRef.Length = 5 AndAlso Left(strSSNRef, 5) = "RES35" Then
                    output = output & "\RES35\"
                ElseIf strSSNRef.Length = 4 AndAlso Left(strSSNRef, 4) = "RES4" Then
                    output = output & "\RES4\"
                ElseIf strSSNRef.Length = 6 AndAlso Left(strSSNRef, 6) = "RES148" Then
                    output = output & "\RES148\"
                ElseIf strSSNRef.Length = 6 AndAlso Left(strSSNRef, 6) = "SPA-AA" Then
                    output = output & "\APIA\"
                ElseIf strSSNRef.Length = 6 AndAlso Left(strSSNRef, 6) = "AR11/A" Then
                    output = output & "\APIA\"
                ElseIf strSSNRef.Length = 7 AndAlso Left(strSSNRef, 7) = "RES46/A" Then
                    output = output & "\APIA\"
                ElseIf strSSNRef.Length = 7 AndAlso Left(strSSNRef, 7) = "RES46/C" Then
                    output = output & "\CRC\"
                End If

            End If
            If strBareName IsNot Nothing Then
                output = output & strBareName & ".pdf"
            End If
            Return output
        End Function

        ''' <summary>
        ''' Used as pdf_path for removed notices, so such rows point to a removal-details page
        ''' rather than a file.
        ''' </summary>
        Private Function ConstructRemovalLink(intNoticeID As Integer) As String
            Return URL_REMOVAL & intNoticeID
        End Function


        ''' <summary>
        ''' Updates the Access Database
        ''' </summary>
        ''' <returns></returns>
        Public Async Function Update(objOriginal As IO.FileInfo, objOld As IO.FileInfo, objNew As IO.FileInfo, objProgress As IProgress(Of UpdateDatabaseProgress), ct As CancellationToken) As Task(Of Tuple(Of Integer, Integer))
            ' objOriginal is the reference database, objOld a previous output and objNew the file
            ' to write. For example, a reference maximum of 3000, an output maximum of 3005 after
            ' pruning and 3008 online make it fetch IFICs 3006 to 3008 and return (3006, 3008).
            objProgress.Report(New UpdateDatabaseProgress(-1, "Initialising SNL Part-B Database update..."))


            Dim db As AccessDatabase = ToAccessDatabase(objOriginal) 'SNL Part-B Database

            Dim dbUpdated As AccessDatabase = ToAccessDatabase(objNew) 'SNL Part-B Database Output

            ' A previous output is reused only when its version equals curVersion, and copying it
            ' over objNew keeps the IFICs fetched before; otherwise a fresh empty schema is
            ' created in objNew.
            If objOld.Exists Then
                Dim intOldVersion = Version(objOld)
                If intOldVersion IsNot Nothing AndAlso intOldVersion.Value = curVersion Then
                    objOld.CopyTo(objNew.FullName, True)
                Else
                    Create(dbUpdated)
                End If
            Else
                Create(dbUpdated)
            End If

            ct.ThrowIfCancellationRequested()
            Dim intCurMaxIFIC As Integer = CUR_MAX_IFIC_ON_REF_DB

            If objOriginal.Exists Then
                ' The reference must reach CUR_MAX_IFIC_ON_REF_DB or the update stops with an
                ' error asking for a newer file; a higher maximum replaces the constant as the
                ' last IFIC already covered.
                Dim dtMaxIFIC As DataTable = db.PerformQuery("SELECT MAX(WIC_no) AS [MAX] FROM publication")
                If dtMaxIFIC.Rows.Count > 0 Then
                    Dim maxIFIC As Integer? = dtMaxIFIC.Rows(0).Field(Of Integer?)("MAX")
                    If maxIFIC IsNot Nothing Then
                        If maxIFIC.Value < CUR_MAX_IFIC_ON_REF_DB Then
                            Throw New ZendaDor.ErrorHandling.HandledError(2, "You have an old version of the ITU SNL-B Database file. Please download the most recent version from the ITU website to ensure that you are Not missing data.", maxIFIC)
                        Else
                            intCurMaxIFIC = maxIFIC.Value
                        End If
                    End If
                End If
            End If

            ct.ThrowIfCancellationRequested()
            ' Removes output rows whose IFIC the reference already covers, so the output keeps
            ' only newer IFICs.
            dbUpdated.PerformNonQuery("DELETE * FROM publication WHERE WIC_no <= " & intCurMaxIFIC)

            ct.ThrowIfCancellationRequested()

            Dim intLatestIFIC As Integer? = Nothing
            ' What remains is the newest IFIC fetched by an earlier run, or Nothing when the
            ' output is empty.
            Dim dtMaxIFICOnline As DataTable = dbUpdated.PerformQuery("SELECT MAX(WIC_no) AS [MAX] FROM publication")
            If dtMaxIFICOnline.Rows.Count > 0 Then
                intLatestIFIC = dtMaxIFICOnline.Rows(0).Field(Of Integer?)("MAX")
            End If

            ct.ThrowIfCancellationRequested()

            'Get the Latest IFIC from the ITU site
            Dim intLatestIFICOnline As Integer = 0
            Try
                ' A failed status or a connection failure is turned into a HandledError naming the
                ' address.
                Using response As Net.Http.HttpResponseMessage = Await RetrieveHttpResponseMessageAsync(ITUUrl(URL_ROOT), ct)

                If response.IsSuccessStatusCode Then
                    ' Read the string.
                    Dim result As String = Await response.Content.ReadAsStringAsync()

                    ' The latest IFIC is read as the four characters after the marker text on the
                    ' search page. If the marker is absent or those characters are not a number,
                    ' the value stays 0, which leads to the error at the end.
                    Dim loc As Integer = InStr(result, "Last update: IFIC ")
                    If loc > 0 Then
                        Integer.TryParse(Mid(result, loc + Len("Last update: IFIC "), 4), intLatestIFICOnline)
                    End If
                Else
                    Throw New ZendaDor.ErrorHandling.HandledError(ZendaDor.ErrorHandling.HandledError.ErrorType.URLNotAvailable, "The requested URL could not be found, please contact support for more help.", URL_ROOT)
                End If
                End Using
            Catch ex As Net.Http.HttpRequestException
                Throw New ZendaDor.ErrorHandling.HandledError(ZendaDor.ErrorHandling.HandledError.ErrorType.ITUConnectionError, "The requested data could not be retrieved. Please ensure that you have a working connection to the internet, and that the ITU's website is currently active.", URL_ROOT)
            End Try

            ct.ThrowIfCancellationRequested()
            ' Fetching starts one after the larger of the reference maximum and the output
            ' maximum; when that already exceeds the online value, the loop body never runs and
            ' nothing is added.
            Dim intCompIFIC As Integer = intCurMaxIFIC

            If intLatestIFIC IsNot Nothing Then
                intCompIFIC = Math.Max(intCompIFIC, intLatestIFIC.Value)
            End If
            intCompIFIC = intCompIFIC + 1

            If intLatestIFICOnline > 0 Then
                ' The whole publication table is loaded once, and new rows from every IFIC
                ' accumulate in this same DataTable.
                Dim data As DataTable = dbUpdated.PerformQuery("SELECT * from publication")
                For ific As Integer = intCompIFIC To intLatestIFICOnline
                    objProgress.Report(New UpdateDatabaseProgress(-1, "Adding IFIC " & ific.ToString & " data to SNL Part-B database..."))
                    Dim intCurPage = 1
                    ' The text export for this IFIC is fetched once, split into lines on LF, and
                    ' shared by every page of the IFIC.
                    Dim strURL As String = URL_IFIC_DATA_TXT & ific.ToString
                    Dim lstHTMLtxt As New List(Of String)
                    Try
                        Using response As Net.Http.HttpResponseMessage = Await RetrieveHttpResponseMessageAsync(ITUUrl(strURL), ct)

                        If response.IsSuccessStatusCode Then
                            ' Read the string.
                            Dim result As String = Await response.Content.ReadAsStringAsync()
                            lstHTMLtxt = Split(result, vbLf).ToList
                        Else
                            Throw New ZendaDor.ErrorHandling.HandledError(ZendaDor.ErrorHandling.HandledError.ErrorType.URLNotAvailable, "The requested URL could not be found, please contact support For more help.", strURL)
                        End If
                        End Using
                    Catch ex As Net.Http.HttpRequestException
                        Throw New ZendaDor.ErrorHandling.HandledError(ZendaDor.ErrorHandling.HandledError.ErrorType.ITUConnectionError, "The requested data could not be retrieved. Please ensure that you have a working connection to the internet, and that the ITU's website is currently active.", strURL)
                    End Try


' Label-based loop: each pass requests page intCurPage. A page with data rows advances the page
' and jumps back here, and a page without them jumps to NoMoreData.
MoreData:
                    Dim strURLNxt As String = URL_IFIC_DATA & ific.ToString & "&npage=" & intCurPage.ToString
                    Try
                        Using response As Net.Http.HttpResponseMessage = Await RetrieveHttpResponseMessageAsync(ITUUrl(strURLNxt), ct)

                        If response.IsSuccessStatusCode Then
                            ' Read the string.
                            Dim result As String = Await response.Content.ReadAsStringAsync()
                            If AddDataFromHTML(data, result, lstHTMLtxt, ct) Then
                                intCurPage = intCurPage + 1
                            Else
                                GoTo NoMoreData
                            End If
                        Else
                            Throw New ZendaDor.ErrorHandling.HandledError(ZendaDor.ErrorHandling.HandledError.ErrorType.URLNotAvailable, "The requested URL could not be found, please contact support For more help.", strURLNxt)
                        End If

                        End Using
                    Catch ex As Net.Http.HttpRequestException
                        Throw New ZendaDor.ErrorHandling.HandledError(ZendaDor.ErrorHandling.HandledError.ErrorType.ITUConnectionError, "The requested data could not be retrieved. Please ensure that you have a working connection to the internet, and that the ITU's website is currently active.", strURLNxt)
                    Catch ex As OperationCanceledException
                        Throw
                    Catch ex As ZendaDor.ErrorHandling.HandledError
                        Throw
                    Catch ex As Exception
                        Throw New ZendaDor.ErrorHandling.HandledError(4, "Unable to correctly read data from IFIC " & ific & ", please contact support for more help", strURLNxt)
                    End Try
                    ct.ThrowIfCancellationRequested()
                    GoTo MoreData

NoMoreData:
                    ct.ThrowIfCancellationRequested()

                    ' Writes DT back through the same select, once per IFIC after its last page.
                    dbUpdated.UpdateData("Select * from publication", data)
                Next

                ct.ThrowIfCancellationRequested()
                objProgress.Report(New UpdateDatabaseProgress(-1, "Finalising SNL Part-B Database..."))
            Else
                ' Reached when no latest IFIC could be read from the root page.
                Throw New ZendaDor.ErrorHandling.HandledError(3, "Unable to retrieve the latest IFIC online, please contact support for more help.", URL_ROOT)
            End If

            ct.ThrowIfCancellationRequested()
            Return New Tuple(Of Integer, Integer)(intCompIFIC, intLatestIFICOnline)

        End Function

    End Class

End Namespace
