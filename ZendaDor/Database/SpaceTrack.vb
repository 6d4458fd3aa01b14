' Keeps a local Access database of Space-Track satellite catalog and latest two-line element (TLE)
' data, and fetches single TLE sets on demand. Update deletes the target file and builds two empty
' tables through Create. It then logs in with the credentials from the options to get an
' HttpClient and downloads the catalog and latest-TLE text in turn. Each download goes to a parser
' that splits the text by hand into DataRows and writes them back through
' AccessDatabase.UpdateData. The two RetrieveTLE overloads bypass the database and read the
' three-line text format straight into TLEModel.TLE objects. Each address passes through SiteUrl
' so the site root comes from the options, and failures reach callers as
' ErrorHandling.HandledError carrying an HttpError code.
Imports System.Data.OleDb
Imports System.IO
Imports System.Net.Http
Imports System.Threading

Namespace Database
    ''' <summary>
    ''' Instances hold only the database location. No connection or HttpClient is kept in fields,
    ''' because each method opens its own AccessDatabase or logs in again to get a fresh client.
    ''' </summary>
    <Serializable> Public Class SpaceTrack

#Region "Constants"

        Public Const URL_ROOT As String = "http://www.space-track.org/"

        ''' <summary>
        ''' The catalog query asks for current objects of type UNKNOWN or PAYLOAD ordered by
        ''' international designator. The latest-TLE query takes ordinal 1 of the same object types.
        ''' Neither has a format clause, and the parsers expect their reply to be a bracketed array
        ''' of objects. The last two ask for the 3le text format and contain the &lt;NORAD&gt;,
        ''' &lt;STARTDATE&gt; and &lt;STOPDATE&gt; placeholders that the RetrieveTLE overloads
        ''' replace. All of them start with the same https root, which SiteUrl swaps for the
        ''' configured address.
        ''' </summary>
        Private Const _
            URL_LOGIN As String = "https://www.space-track.org/ajaxauth/login",
            URL_LOGOUT As String = "https://www.space-track.org/ajaxauth/logout",
            URL_SATCAT As String =
                "https://www.space-track.org/basicspacedata/query/class/satcat/OBJECT_TYPE/UNKNOWN,PAYLOAD/CURRENT/Y/orderby/INTLDES asc/metadata/false/",
            URL_TLE As String =
                "https://www.space-track.org/basicspacedata/query/class/tle_latest/OBJECT_TYPE/UNKNOWN,PAYLOAD/ORDINAL/1/orderby/NORAD_CAT_ID asc/metadata/false",
            URL_TLE_MOSTRECENT As String =
                "https://www.space-track.org/basicspacedata/query/class/tle_latest/ORDINAL/1/NORAD_CAT_ID/<NORAD>/orderby/ORDINAL asc/format/3le/metadata/false",
            URL_TLE_DATERANGE As String =
                "https://www.space-track.org/basicspacedata/query/class/tle/EPOCH/<STARTDATE>--<STOPDATE>/NORAD_CAT_ID/<NORAD>/orderby/TLE_LINE1 ASC/format/3le/metadata/false"

#End Region

#Region "Variables"

        ''' <summary>
        ''' Full path of the database file. Exists, the default of ToAccessDatabase and the import
        ''' target in ImportFromFile all read it, while Update works on whatever file it is given.
        ''' </summary>
        Public objPath As FileInfo
        ''' <summary>
        ''' Read only by the constructor, so changing it afterwards does not move objPath. Its name
        ''' also becomes the file filter in ImportFromFile through objPath.Name.
        ''' </summary>
        Private strFileName As String = "spacetrack-db.mdb"

#End Region

#Region "Constructors"

        ''' <summary>
        ''' Only works out the path under Main.PATH_USER and creates no file; callers use Exists to
        ''' learn whether a database is already there.
        ''' </summary>
        Public Sub New()
            objPath = New FileInfo(Path.Combine(Main.PATH_USER.FullName, strFileName))

        End Sub

#End Region

#Region "Subs/Functions"

        Public Function Exists() As Boolean
            ' FileInfo caches its state from the first time it is queried. Without the refresh, a
            ' file created by Update or copied in by ImportFromFile after construction would still
            ' read as missing.
            objPath.Refresh()
            Return objPath.Exists

        End Function

        Public Function ToDataSourceItem() As OutputTreeObjects.DataSourceItem
            ' Labels the item "Space-Track Database" with the key "SPACETRACK". The AccessDatabase
            ' is built on objPath at the moment this is called.
            Return New OutputTreeObjects.DataSourceItem("Space-Track Database", ToAccessDatabase,
                                                        "SPACETRACK")

        End Function

        Public Function ToAccessDatabase(Optional objFile As FileInfo = Nothing) As AccessDatabase
            ' With no argument the database at objPath is used, and Update passes its own file so
            ' it can build a database at any location. Each call constructs a new AccessDatabase
            ' from the file's full path.
            If objFile Is Nothing Then objFile = objPath
            Return New AccessDatabase(objFile.FullName)

        End Function

        ''' <summary>
        ''' Returns True whenever the dialog is confirmed, even if the chosen file has gone and
        ''' nothing was copied. It returns False only when the dialog is dismissed.
        ''' </summary>
        Public Function ImportFromFile() As Boolean
            Dim strSelectedFile As String = ""
            ' The filter offers only files whose name equals objPath.Name, so the user picks a
            ' file with the same name as the local database.
            If OpenFileDialog(strSelectedFile, Nothing, "Import Space-Track Database",
                              "Space-Track Database|" & objPath.Name) Then
                Dim objFile As New FileInfo(strSelectedFile)
                ' The copy overwrites any existing database. File copies keep the source's
                ' attributes, so clearing read-only lets later updates write to a database
                ' imported from a read-only source.
                If objFile.Exists Then objFile.CopyTo(objPath.FullName, True).IsReadOnly = False
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Builds an empty database with the two tables the parsers fill. Column names match the
        ''' keys read from the site's replies, with these exceptions: RCSVAL is filled from the key
        ''' RCSVALUE, id is numbered locally and LONG_NOM is computed. Update deletes any old file
        ''' first, so this always runs against a new file. Text columns are WChar of 255 characters,
        ''' and dates, doubles and integers use the matching OleDb types.
        ''' </summary>
        Private Sub Create(objDB As AccessDatabase)
            objDB.Create()

            'Create table structure for satellite catalog information...
            Dim objSatelliteCatalog As New AccessDatabase.Table("satcat")
            ' The site sends no id. ProcessSatCatData numbers the rows 1, 2, 3 and so on in the
            ' order the records arrive.
            objSatelliteCatalog.Fields.Add(New AccessDatabase.Field("id", OleDbType.Integer))
            objSatelliteCatalog.Fields.Add(New AccessDatabase.Field("INTLDES", OleDbType.WChar, 255))
            objSatelliteCatalog.Fields.Add(New AccessDatabase.Field("NORAD_CAT_ID", OleDbType.Integer))
            objSatelliteCatalog.Fields.Add(New AccessDatabase.Field("OBJECT_TYPE", OleDbType.WChar, 255))
            objSatelliteCatalog.Fields.Add(New AccessDatabase.Field("SATNAME", OleDbType.WChar, 255))
            objSatelliteCatalog.Fields.Add(New AccessDatabase.Field("COUNTRY", OleDbType.WChar, 255))
            objSatelliteCatalog.Fields.Add(New AccessDatabase.Field("LAUNCH", OleDbType.Date))
            objSatelliteCatalog.Fields.Add(New AccessDatabase.Field("SITE", OleDbType.WChar, 255))
            objSatelliteCatalog.Fields.Add(New AccessDatabase.Field("DECAY", OleDbType.Date))
            objSatelliteCatalog.Fields.Add(New AccessDatabase.Field("PERIOD", OleDbType.Double))
            objSatelliteCatalog.Fields.Add(New AccessDatabase.Field("INCLINATION", OleDbType.Double))
            objSatelliteCatalog.Fields.Add(New AccessDatabase.Field("APOGEE", OleDbType.Double))
            objSatelliteCatalog.Fields.Add(New AccessDatabase.Field("PERIGEE", OleDbType.Double))
            objSatelliteCatalog.Fields.Add(New AccessDatabase.Field("COMMENT", OleDbType.WChar, 255))
            objSatelliteCatalog.Fields.Add(New AccessDatabase.Field("COMMENTCODE", OleDbType.Integer))
            objSatelliteCatalog.Fields.Add(New AccessDatabase.Field("RCSVAL", OleDbType.Integer))
            objSatelliteCatalog.Fields.Add(New AccessDatabase.Field("RCS_SIZE", OleDbType.WChar, 255))
            objSatelliteCatalog.Fields.Add(New AccessDatabase.Field("FILE", OleDbType.Integer))
            objSatelliteCatalog.Fields.Add(New AccessDatabase.Field("LAUNCH_YEAR", OleDbType.Integer))
            objSatelliteCatalog.Fields.Add(New AccessDatabase.Field("LAUNCH_NUM", OleDbType.Integer))
            objSatelliteCatalog.Fields.Add(New AccessDatabase.Field("LAUNCH_PIECE", OleDbType.WChar, 255))
            ' One character is enough because the catalog query filters on CURRENT equal to Y.
            objSatelliteCatalog.Fields.Add(New AccessDatabase.Field("CURRENT", OleDbType.WChar, 1))
            objSatelliteCatalog.Fields.Add(New AccessDatabase.Field("OBJECT_NAME", OleDbType.WChar, 255))
            objSatelliteCatalog.Fields.Add(New AccessDatabase.Field("OBJECT_ID", OleDbType.WChar, 255))
            objSatelliteCatalog.Fields.Add(New AccessDatabase.Field("OBJECT_NUMBER", OleDbType.Integer))
            ' The table is created through the SQL that AccessDatabase.Table generates from the
            ' field list, so the order of the Add calls is the column order.
            objDB.PerformNonQuery(objSatelliteCatalog.ToCreateTableSQL)

            'Create table structure for TLE information...
            Dim objTLE As New AccessDatabase.Table("tle_latest")
            ' Like the catalog id, this is numbered locally by ProcessTLEData in arrival order,
            ' which the query sorts by NORAD_CAT_ID.
            objTLE.Fields.Add(New AccessDatabase.Field("id", OleDbType.Integer))
            objTLE.Fields.Add(New AccessDatabase.Field("ORDINAL", OleDbType.Integer))
            objTLE.Fields.Add(New AccessDatabase.Field("COMMENT", OleDbType.WChar, 255))
            objTLE.Fields.Add(New AccessDatabase.Field("ORIGINATOR", OleDbType.WChar, 255))
            objTLE.Fields.Add(New AccessDatabase.Field("NORAD_CAT_ID", OleDbType.Integer))
            ' A single character, matching the one-letter classification field of a TLE.
            objTLE.Fields.Add(New AccessDatabase.Field("CLASSIFICATION_TYPE", OleDbType.WChar, 1))
            objTLE.Fields.Add(New AccessDatabase.Field("INTLDES", OleDbType.WChar, 255))
            objTLE.Fields.Add(New AccessDatabase.Field("EPOCH", OleDbType.Date))
            objTLE.Fields.Add(New AccessDatabase.Field("EPOCH_MICROSECONDS", OleDbType.Integer))
            objTLE.Fields.Add(New AccessDatabase.Field("MEAN_MOTION", OleDbType.Double))
            objTLE.Fields.Add(New AccessDatabase.Field("ECCENTRICITY", OleDbType.Double))
            objTLE.Fields.Add(New AccessDatabase.Field("INCLINATION", OleDbType.Double))
            objTLE.Fields.Add(New AccessDatabase.Field("RA_OF_ASC_NODE", OleDbType.Double))
            objTLE.Fields.Add(New AccessDatabase.Field("ARG_OF_PERICENTER", OleDbType.Double))
            objTLE.Fields.Add(New AccessDatabase.Field("MEAN_ANOMALY", OleDbType.Double))
            objTLE.Fields.Add(New AccessDatabase.Field("EPHEMERIS_TYPE", OleDbType.Integer))
            objTLE.Fields.Add(New AccessDatabase.Field("ELEMENT_SET_NO", OleDbType.Integer))
            objTLE.Fields.Add(New AccessDatabase.Field("REV_AT_EPOCH", OleDbType.Integer))
            objTLE.Fields.Add(New AccessDatabase.Field("BSTAR", OleDbType.Double))
            objTLE.Fields.Add(New AccessDatabase.Field("MEAN_MOTION_DOT", OleDbType.Double))
            objTLE.Fields.Add(New AccessDatabase.Field("MEAN_MOTION_DDOT", OleDbType.Double))
            objTLE.Fields.Add(New AccessDatabase.Field("FILE", OleDbType.Integer))
            ' The three raw TLE lines are kept as text, and ProcessTLEData also uses them to build
            ' a TLEModel.TLE for the LONG_NOM value.
            objTLE.Fields.Add(New AccessDatabase.Field("TLE_LINE0", OleDbType.WChar, 255))
            objTLE.Fields.Add(New AccessDatabase.Field("TLE_LINE1", OleDbType.WChar, 255))
            objTLE.Fields.Add(New AccessDatabase.Field("TLE_LINE2", OleDbType.WChar, 255))
            objTLE.Fields.Add(New AccessDatabase.Field("OBJECT_ID", OleDbType.WChar, 255))
            objTLE.Fields.Add(New AccessDatabase.Field("OBJECT_NUMBER", OleDbType.Integer))
            ' Not sent by the site. ProcessTLEData fills it only for objects that TLEModel.Data
            ' reports as geostationary, and leaves it empty for every other row.
            objTLE.Fields.Add(New AccessDatabase.Field("LONG_NOM", OleDbType.Double))
            objDB.PerformNonQuery(objTLE.ToCreateTableSQL)
        End Sub

        ''' <summary>
        ''' Ends a session only by disposing the client, and no request is sent to the site. It
        ''' accepts Nothing so error paths can call it when Login never returned a client.
        ''' </summary>
        Private Sub Logout(client As HttpClient)
            If client IsNot Nothing Then client.Dispose()

        End Sub

        ''' <summary>
        ''' Parses the catalog reply and appends one row to satcat per object. It returns the row
        ''' count of the table, which equals the number of parsed records because Update runs it on
        ''' a freshly created table. An empty reply returns 0 without touching the database. A reply
        ''' not wrapped in brackets raises a HandledError, and a cancellation after parsing returns
        ''' 0 without writing.
        ''' </summary>
        Private Function ProcessSatCatData(objDB As AccessDatabase, resultString As String,
                                           objProgress As IProgress(Of UpdateDatabaseProgress),
                                           ct As CancellationToken) As Integer
            If resultString = "" Then Return 0

            ' Loading the existing (empty) table gives a DataTable with the right schema. New rows
            ' are appended to it, and the same SELECT is used again to write them back.
            Dim objTable As DataTable = objDB.PerformQuery("SELECT * from satcat")

            ' Only the first and last characters are checked. For example, [{"A":"1"},{"A":"2"}]
            ' passes, while a page of text that does not start with a bracket goes to the
            ' HandledError below.
            If resultString.Length > 0 AndAlso resultString.Substring(0, 1) = "[" AndAlso resultString.Substring(
                resultString.Length - 1, 1) = "]" Then
                ' Every bracket in the text is removed, so a bracket inside a value is lost as
                ' well.
                resultString = resultString.Replace("[", "")
                resultString = resultString.Replace("]", "")

                Dim i As Integer = 1
                ' Splitting on the closing brace gives one piece per object. For example,
                ' {"A":"1"},{"A":"2"} becomes {"A":"1" and ,{"A":"2" plus a trailing empty piece,
                ' which the length check below skips.
                Dim objRecords As List(Of String) = Split(resultString, "}").ToList

                objProgress.Report(New UpdateDatabaseProgress(-1, "Processing Satellite Catalog Information from Space-Track online..."))
                For Each strRecord As String In objRecords
                    ' Throws OperationCanceledException between records, so a cancelled run never
                    ' reaches UpdateData and nothing is written.
                    ct.ThrowIfCancellationRequested()
                    If strRecord.Length > 0 Then
                        Dim objRow As DataRow = objTable.NewRow
                        ' Because i rises only for non-empty pieces, ids run 1 to n with no gaps
                        ' in the order the records arrive.
                        InsertValueIntoRow(i, objRow, "id")

                        ' Removes the comma left over from the separator between objects, then the
                        ' opening brace. For example, ,{"A":"1" becomes "A":"1".
                        If strRecord.Substring(0, 1) = "," Then strRecord = strRecord.Substring(1, strRecord.Length - 1)
                        strRecord = strRecord.Replace("{", "")

                        ' A value that itself contains a comma is split too. The piece after its
                        ' comma has no colon and is dropped by the count check, so "SATNAME":"X,
                        ' Y" stores only X.
                        Dim objParts As List(Of String) = Split(strRecord, ",").ToList

                        For Each strPart As String In objParts
                            ' The limit of 2 keeps any further colons in the value. For example,
                            ' "T":"12:30:00" gives the name T and the value 12:30:00.
                            Dim strPartList As String() = Split(strPart, ":", 2)
                            If strPartList.Count = 2 Then
                                ' Quotes are stripped and spaces trimmed. An unquoted JSON null
                                ' then reads as the word null, which the next line turns into an
                                ' empty string.
                                Dim strName As String = strPartList(0).Replace(Chr(34), "").Trim,
                                    strValue As String = strPartList(1).Replace(Chr(34), "").Trim
                                If strValue = "null" Then strValue = ""

                                ' Keys not listed are ignored. A numeric or date value that fails
                                ' to parse, such as an empty string from null, is skipped, so that
                                ' column stays unset in the new row.
                                Select Case strName
                                    Case "INTLDES"
                                        InsertValueIntoRow(strValue, objRow, strName) 'Text
                                    Case "NORAD_CAT_ID"
                                        Dim intValue As Integer
                                        If Integer.TryParse(strValue, intValue) Then _
                                            InsertValueIntoRow(intValue, objRow, strName) 'Integer
                                    Case "OBJECT_TYPE"
                                        InsertValueIntoRow(strValue, objRow, strName) 'Text
                                    Case "SATNAME"
                                        InsertValueIntoRow(strValue, objRow, strName) 'Text
                                    Case "COUNTRY"
                                        InsertValueIntoRow(strValue, objRow, strName) 'Text
                                    Case "LAUNCH"
                                        Dim datValue As DateTime
                                        ' Only the exact year-month-day form is accepted, read
                                        ' with the invariant culture. A value with a time part or
                                        ' another layout leaves LAUNCH unset.
                                        If DateTime.TryParseExact(strValue, "yyyy-MM-dd",
                                                                  Globalization.CultureInfo.InvariantCulture,
                                                                  Globalization.DateTimeStyles.None, datValue) Then _
                                            InsertValueIntoRow(datValue, objRow, strName) 'Date
                                    Case "SITE"
                                        InsertValueIntoRow(strValue, objRow, strName) 'Text
                                    Case "DECAY"
                                        Dim datValue As DateTime
                                        If DateTime.TryParseExact(strValue, "yyyy-MM-dd",
                                                                  Globalization.CultureInfo.InvariantCulture,
                                                                  Globalization.DateTimeStyles.None, datValue) Then _
                                            InsertValueIntoRow(datValue, objRow, strName) 'Date
                                    Case "PERIOD"
                                        Dim dblValue As Double
                                        ' NumberStyles.Any with the invariant culture always reads
                                        ' the dot as the decimal point. For example, 95.5 gives
                                        ' 95.5 even where the user's locale writes decimals with a
                                        ' comma.
                                        If Double.TryParse(strValue, Globalization.NumberStyles.Any,
                                                           Globalization.CultureInfo.InvariantCulture, dblValue) Then _
                                            InsertValueIntoRow(dblValue, objRow, strName) 'Double
                                    Case "INCLINATION"
                                        Dim dblValue As Double
                                        If Double.TryParse(strValue, Globalization.NumberStyles.Any,
                                                           Globalization.CultureInfo.InvariantCulture, dblValue) Then _
                                            InsertValueIntoRow(dblValue, objRow, strName) 'Double
                                    Case "APOGEE"
                                        Dim dblValue As Double
                                        If Double.TryParse(strValue, Globalization.NumberStyles.Any,
                                                           Globalization.CultureInfo.InvariantCulture, dblValue) Then _
                                            InsertValueIntoRow(dblValue, objRow, strName) 'Double
                                    Case "PERIGEE"
                                        Dim dblValue As Double
                                        If Double.TryParse(strValue, Globalization.NumberStyles.Any,
                                                           Globalization.CultureInfo.InvariantCulture, dblValue) Then _
                                            InsertValueIntoRow(dblValue, objRow, strName) 'Double
                                    Case "COMMENT"
                                        InsertValueIntoRow(strValue, objRow, strName) 'Text
                                    Case "COMMENTCODE"
                                        Dim intValue As Integer
                                        If Integer.TryParse(strValue, intValue) Then _
                                            InsertValueIntoRow(intValue, objRow, strName) 'Integer
                                    ' The site's key RCSVALUE is stored in the RCSVAL column that
                                    ' Create defines.
                                    Case "RCSVALUE"
                                        Dim intValue As Integer
                                        If Integer.TryParse(strValue, intValue) Then _
                                            InsertValueIntoRow(intValue, objRow, "RCSVAL") 'Integer
                                    Case "RCS_SIZE"
                                        InsertValueIntoRow(strValue, objRow, strName) 'Text
                                    Case "FILE"
                                        Dim intValue As Integer
                                        If Integer.TryParse(strValue, intValue) Then _
                                            InsertValueIntoRow(intValue, objRow, strName) 'Integer
                                    Case "LAUNCH_YEAR"
                                        Dim intValue As Integer
                                        If Integer.TryParse(strValue, intValue) Then _
                                            InsertValueIntoRow(intValue, objRow, strName) 'Integer
                                    Case "LAUNCH_NUM"
                                        Dim intValue As Integer
                                        If Integer.TryParse(strValue, intValue) Then _
                                            InsertValueIntoRow(intValue, objRow, strName) 'Integer
                                    Case "LAUNCH_PIECE"
                                        InsertValueIntoRow(strValue, objRow, strName) 'Text
                                    Case "CURRENT"
                                        InsertValueIntoRow(strValue, objRow, strName) 'Text
                                    Case "OBJECT_NAME"
                                        InsertValueIntoRow(strValue, objRow, strName) 'Text
                                    Case "OBJECT_ID"
                                        InsertValueIntoRow(strValue, objRow, strName) 'Text
                                    Case "OBJECT_NUMBER"
                                        Dim intValue As Integer
                                        If Integer.TryParse(strValue, intValue) Then _
                                            InsertValueIntoRow(intValue, objRow, strName) 'Integer
                                End Select
                            End If
                        Next
                        ' The row is added even when some of its fields did not parse, so one bad
                        ' value never drops the whole object.
                        objTable.Rows.Add(objRow)
                        i += 1
                    End If
                Next
            Else
                ' Raised when the reply is not a bracketed array, for example an error page
                ' returned with a success status.
                Throw New ErrorHandling.HandledError(HttpError.INCORRECT_DATA_FORMAT_RETURNED_FROM_SITE,
                                                     "Unable to retrieve Satellite Catalog Information from Space-Track online.", Nothing)
            End If

            ' The loop throws on cancellation, so this branch only returns 0 when cancellation
            ' arrives after the last record was parsed. In that case nothing is written.
            If ct.IsCancellationRequested = False Then
                objProgress.Report(New UpdateDatabaseProgress(-1, "Updating Satellite Catalog Information..."))
                ' The filled table goes to AccessDatabase.UpdateData with the SELECT that loaded
                ' it, and the count returned is the number of rows added above.
                objDB.UpdateData("SELECT * from satcat", objTable)
                Return objTable.Rows.Count
            Else
                Return 0
            End If

        End Function

        ''' <summary>
        ''' Parses the latest-TLE reply into tle_latest the same way ProcessSatCatData handles the
        ''' catalog, but with this table's keys and an EPOCH that includes a time. It also collects
        ''' each object's three TLE lines so it can compute LONG_NOM. An empty reply returns 0, an
        ''' unbracketed one raises a HandledError, and a cancellation after parsing returns 0.
        ''' </summary>
        Private Function ProcessTLEData(objDB As AccessDatabase, resultString As String,
                                        objProgress As IProgress(Of UpdateDatabaseProgress),
                                        ct As CancellationToken) As Integer
            Dim objTLE As New TLEModel()

            If resultString = "" Then Return 0

            ' As with the catalog, the empty table is loaded only to get its schema and is written
            ' back with the same SELECT.
            Dim objTable As DataTable = objDB.PerformQuery("SELECT * from tle_latest")

            If resultString.Length > 0 AndAlso resultString.Substring(0, 1) = "[" AndAlso resultString.Substring(
                resultString.Length - 1, 1) = "]" Then
                resultString = resultString.Replace("[", "")
                resultString = resultString.Replace("]", "")

                Dim i As Integer = 1
                ' The same brace split as the catalog parser. The trailing empty piece is skipped
                ' by the length check.
                Dim objRecords As List(Of String) = Split(resultString, "}").ToList

                objProgress.Report(New UpdateDatabaseProgress(-1, "Processing TLE Information from Space-Track online..."))
                For Each strRecord As String In objRecords
                    ct.ThrowIfCancellationRequested()
                    If strRecord.Length > 0 Then
                        Dim objRow As DataRow = objTable.NewRow
                        ' The local id counts only non-empty records, so it runs 1 to n in
                        ' NORAD_CAT_ID order.
                        InsertValueIntoRow(i, objRow, "id")

                        If strRecord.Substring(0, 1) = "," Then strRecord = strRecord.Substring(1, strRecord.Length - 1)
                        strRecord = strRecord.Replace("{", "")

                        Dim objParts As List(Of String) = Split(strRecord, ",").ToList

                        ' Reset for each record, so TLE lines from a previous object never carry
                        ' over into the next one.
                        Dim strLine0 As String = "",
                            strLine1 As String = "",
                            strLine2 As String = ""

                        For Each strPart As String In objParts
                            ' Splitting at the first colon only keeps time values whole. For
                            ' example, "EPOCH":"12:00:00" keeps 12:00:00 as the value.
                            Dim strPartList As String() = Split(strPart, ":", 2)
                            If strPartList.Count = 2 Then
                                Dim strName As String = strPartList(0).Replace(Chr(34), "").Trim,
                                    strValue As String = strPartList(1).Replace(Chr(34), "").Trim
                                If strValue = "null" Then strValue = ""

                                ' Keys not listed here are ignored, and values that fail to parse
                                ' leave their column unset.
                                Select Case strName
                                    Case "ORDINAL"
                                        Dim intValue As Integer
                                        If Integer.TryParse(strValue, intValue) Then _
                                            InsertValueIntoRow(intValue, objRow, strName) 'Integer
                                    Case "COMMENT"
                                        InsertValueIntoRow(strValue, objRow, strName) 'Text
                                    Case "ORIGINATOR"
                                        InsertValueIntoRow(strValue, objRow, strName) 'Text
                                    Case "NORAD_CAT_ID"
                                        Dim intValue As Integer
                                        If Integer.TryParse(strValue, intValue) Then _
                                            InsertValueIntoRow(intValue, objRow, strName) 'Integer
                                    Case "OBJECT_NAME"
                                        InsertValueIntoRow(strValue, objRow, strName) 'Text
                                    Case "OBJECT_TYPE"
                                        InsertValueIntoRow(strValue, objRow, strName) 'Text
                                    Case "CLASSIFICATION_TYPE"
                                        InsertValueIntoRow(strValue, objRow, strName) 'Text
                                    Case "INTLDES"
                                        InsertValueIntoRow(strValue, objRow, strName) 'Text
                                    Case "EPOCH"
                                        Dim datValue As DateTime
                                        ' The format must match exactly, so an epoch with
                                        ' fractional seconds leaves EPOCH unset. Sub-second
                                        ' precision arrives separately under EPOCH_MICROSECONDS.
                                        If DateTime.TryParseExact(strValue, "yyyy-MM-dd HH:mm:ss",
                                                                  Globalization.CultureInfo.InvariantCulture,
                                                                  Globalization.DateTimeStyles.None, datValue) Then _
                                            InsertValueIntoRow(datValue, objRow, strName) 'Date
                                    Case "EPOCH_MICROSECONDS"
                                        Dim intValue As Integer
                                        If Integer.TryParse(strValue, intValue) Then _
                                            InsertValueIntoRow(intValue, objRow, strName) 'Integer
                                    Case "MEAN_MOTION"
                                        Dim dblValue As Double
                                        ' These are read with the invariant culture so the site's
                                        ' dot decimals parse the same on every machine locale.
                                        If Double.TryParse(strValue, Globalization.NumberStyles.Any,
                                                           Globalization.CultureInfo.InvariantCulture, dblValue) Then _
                                            InsertValueIntoRow(dblValue, objRow, strName) 'Double
                                    Case "ECCENTRICITY"
                                        Dim dblValue As Double
                                        If Double.TryParse(strValue, Globalization.NumberStyles.Any,
                                                           Globalization.CultureInfo.InvariantCulture, dblValue) Then _
                                            InsertValueIntoRow(dblValue, objRow, strName) 'Double
                                    Case "INCLINATION"
                                        Dim dblValue As Double
                                        If Double.TryParse(strValue, Globalization.NumberStyles.Any,
                                                           Globalization.CultureInfo.InvariantCulture, dblValue) Then _
                                            InsertValueIntoRow(dblValue, objRow, strName) 'Double
                                    Case "RA_OF_ASC_NODE"
                                        Dim dblValue As Double
                                        If Double.TryParse(strValue, Globalization.NumberStyles.Any,
                                                           Globalization.CultureInfo.InvariantCulture, dblValue) Then _
                                            InsertValueIntoRow(dblValue, objRow, strName) 'Double
                                    Case "ARG_OF_PERICENTER"
                                        Dim dblValue As Double
                                        If Double.TryParse(strValue, Globalization.NumberStyles.Any,
                                                           Globalization.CultureInfo.InvariantCulture, dblValue) Then _
                                            InsertValueIntoRow(dblValue, objRow, strName) 'Double
                                    Case "MEAN_ANOMALY"
                                        Dim dblValue As Double
                                        If Double.TryParse(strValue, Globalization.NumberStyles.Any,
                                                           Globalization.CultureInfo.InvariantCulture, dblValue) Then _
                                            InsertValueIntoRow(dblValue, objRow, strName) 'Double
                                    Case "EPHEMERIS_TYPE"
                                        Dim intValue As Integer
                                        If Integer.TryParse(strValue, intValue) Then _
                                            InsertValueIntoRow(intValue, objRow, strName) 'Integer
                                    Case "ELEMENT_SET_NO"
                                        Dim intValue As Integer
                                        If Integer.TryParse(strValue, intValue) Then _
                                            InsertValueIntoRow(intValue, objRow, strName) 'Integer
                                    Case "REV_AT_EPOCH"
                                        Dim intValue As Integer
                                        If Integer.TryParse(strValue, intValue) Then _
                                            InsertValueIntoRow(intValue, objRow, strName) 'Integer
                                    Case "BSTAR"
                                        ' NumberStyles.Any also accepts exponent notation, so
                                        ' small drag and derivative values written that way still
                                        ' parse.
                                        Dim dblValue As Double
                                        If Double.TryParse(strValue, Globalization.NumberStyles.Any,
                                                           Globalization.CultureInfo.InvariantCulture, dblValue) Then _
                                            InsertValueIntoRow(dblValue, objRow, strName) 'Double
                                    Case "MEAN_MOTION_DOT"
                                        Dim dblValue As Double
                                        If Double.TryParse(strValue, Globalization.NumberStyles.Any,
                                                           Globalization.CultureInfo.InvariantCulture, dblValue) Then _
                                            InsertValueIntoRow(dblValue, objRow, strName) 'Double
                                    Case "MEAN_MOTION_DDOT"
                                        Dim dblValue As Double
                                        If Double.TryParse(strValue, Globalization.NumberStyles.Any,
                                                           Globalization.CultureInfo.InvariantCulture, dblValue) Then _
                                            InsertValueIntoRow(dblValue, objRow, strName) 'Double
                                    Case "FILE"
                                        Dim intValue As Integer
                                        If Integer.TryParse(strValue, intValue) Then _
                                            InsertValueIntoRow(intValue, objRow, strName) 'Integer
                                    ' Each line is stored in its column and also kept for building
                                    ' the TLE model once the whole record has been read.
                                    Case "TLE_LINE0"
                                        InsertValueIntoRow(strValue, objRow, strName) 'Text
                                        strLine0 = strValue
                                    Case "TLE_LINE1"
                                        InsertValueIntoRow(strValue, objRow, strName) 'Text
                                        strLine1 = strValue
                                    Case "TLE_LINE2"
                                        InsertValueIntoRow(strValue, objRow, strName) 'Text
                                        strLine2 = strValue
                                    Case "OBJECT_ID"
                                        InsertValueIntoRow(strValue, objRow, strName) 'Text
                                    Case "OBJECT_NUMBER"
                                        Dim intValue As Integer
                                        If Integer.TryParse(strValue, intValue) Then _
                                            InsertValueIntoRow(intValue, objRow, strName) 'Integer
                                End Select
                            End If
                        Next

                        ' The model is built only after all keys are read, because the three lines
                        ' can arrive in any order within the record. TLEModel.Data derives the
                        ' orbit from the set. When it reports a geostationary object,
                        ' GetNominalPosition is evaluated at the set's own epoch and the result is
                        ' stored as LONG_NOM.
                        Dim objStart As New TLEModel.TLE(strLine0, strLine1, strLine2)
                        Dim objTLEData As New TLEModel.Data(objStart)
                        If objTLEData.IsGeoStationary Then InsertValueIntoRow(objTLEData.GetNominalPosition(objTLEData.Epoch), objRow, "LONG_NOM") 'Double

                        ' Rows are added whether or not LONG_NOM was filled, so non-geostationary
                        ' objects keep an empty value there.
                        objTable.Rows.Add(objRow)
                        i += 1
                    End If
                Next
            Else
                ' Raised when the TLE reply is not a bracketed array.
                Throw New ErrorHandling.HandledError(HttpError.NO_DATA_RETURNED_FROM_SITE,
                                                     "Unable to retrieve TLE Information from Space-Track online.", Nothing)
            End If

            If ct.IsCancellationRequested = False Then
                objProgress.Report(New UpdateDatabaseProgress(-1, "Updating Space-Track TLE Information..."))
                Try
                    ' The same SELECT that loaded the table is used to write the new rows back.
                    objDB.UpdateData("SELECT * from tle_latest", objTable)
                Catch ex As Exception

                End Try
                ' Returns the number of rows built from the reply. Update adds it to the catalog
                ' count.
                Return objTable.Rows.Count
            Else
                Return 0
            End If

        End Function

        ''' <summary>
        ''' Rebuilds the database at objFile in fixed stages: delete, create tables, log in, load
        ''' the catalog, load the latest TLEs, then dispose the client. It returns catalog rows plus
        ''' TLE rows, for example 100 plus 100 gives 200. The file is deleted first, so a failure or
        ''' cancellation at any later stage leaves objFile missing or only partly filled.
        ''' </summary>
        Public Async Function Update(objFile As FileInfo, objProgress As IProgress(Of UpdateDatabaseProgress),
                                     ct As CancellationToken) As Task(Of Integer)
            Dim intCount As Integer = 0

            ' Create builds the file and its tables from nothing, so any old database at this path
            ' is removed first.
            If objFile.Exists Then objFile.Delete()

            Dim objDB As AccessDatabase = ToAccessDatabase(objFile)

            ' Cancellation is checked between stages. This way, a request made while one stage
            ' runs stops the update before the next stage starts.
            ct.ThrowIfCancellationRequested()

            objProgress.Report(New UpdateDatabaseProgress(-1, "Creating Space-Track Satellite Database..."))
            ' The tables exist before any network call, so both parsers can load the satcat and
            ' tle_latest schemas.
            Create(objDB)

            ct.ThrowIfCancellationRequested()

            ' Starting as Nothing lets the error handlers pass the client to Logout even when
            ' Login threw before returning one.
            Dim client As HttpClient = Nothing
            Try
                ' Login throws a HandledError on a rejected login. The catches below cover
                ' transport errors and HandledError.
                client = Await Login(ct)
            Catch ex As HttpRequestException
                Logout(client)
                Throw New ErrorHandling.HandledError(HttpError.FAILED_TO_CONNECT,
                                                     "The requested data could not be retrieved. Please ensure that you have a working connection to the internet, and that Space-Track's website is currently active.",
                                                     URL_LOGIN)
            Catch ex As ErrorHandling.HandledError
                Logout(client)
                Throw
            End Try

            ct.ThrowIfCancellationRequested()

            objProgress.Report(New UpdateDatabaseProgress(-1, "Retrieving Satellite Catalog Information from Space-Track online..."))
            Try
                Using response As HttpResponseMessage = Await client.GetAsync(SiteUrl(URL_SATCAT), ct)
                ' A 401 reply means the session from Login was not accepted and is reported as bad
                ' credentials. Every other non-success status, for example 500, is reported as an
                ' address not found.
                If response.IsSuccessStatusCode Then
                    Dim resultString As String = Await response.Content.ReadAsStringAsync

                    ' Assigned rather than added, because the catalog is the first stage to
                    ' contribute to the count.
                    intCount = ProcessSatCatData(objDB, resultString, objProgress, ct)
                Else
                    If response.StatusCode = Net.HttpStatusCode.Unauthorized Then
                        Logout(client)
                        Throw New ErrorHandling.HandledError(HttpError.USERNAME_PASSWORD_NOT_VALID,
                                                             "The Space-Track Username and Password are not valid.",
                                                             URL_SATCAT)
                    Else
                        Logout(client)
                        Throw New ErrorHandling.HandledError(HttpError.WEBSITE_ADDRESS_NOT_FOUND,
                                                             "The requested URL could not be found, please contact support for more help.",
                                                             URL_SATCAT)
                    End If
                End If
                End Using
            Catch ex As HttpRequestException
                ' Only transport failures are translated here. The HandledErrors thrown inside the
                ' Try are not HttpRequestException, so they pass through unchanged.
                Logout(client)
                Throw New ErrorHandling.HandledError(HttpError.FAILED_TO_CONNECT,
                                                     "The requested data could not be retrieved. Please ensure that you have a working connection to the internet, and that Space-Track's website is currently active.",
                                                     URL_SATCAT)
            End Try

            ct.ThrowIfCancellationRequested()

            objProgress.Report(New UpdateDatabaseProgress(-1, "Retrieving TLE Information from Space-Track online..."))
            Try
                ' The same logged-in client is reused, so the TLE request travels in the session
                ' opened by Login.
                Using response As HttpResponseMessage = Await client.GetAsync(SiteUrl(URL_TLE), ct)
                If response.IsSuccessStatusCode Then

                    Dim resultString As String = Await response.Content.ReadAsStringAsync

                    ' Adds the TLE rows to the catalog rows counted earlier.
                    intCount += ProcessTLEData(objDB, resultString, objProgress, ct)
                Else
                    If response.StatusCode = Net.HttpStatusCode.Unauthorized Then
                        Logout(client)
                        Throw New ErrorHandling.HandledError(HttpError.USERNAME_PASSWORD_NOT_VALID,
                                                             "The Space-Track Username and Password are not valid.",
                                                             URL_TLE)
                    Else
                        Logout(client)
                        Throw New ErrorHandling.HandledError(HttpError.WEBSITE_ADDRESS_NOT_FOUND,
                                                             "The requested URL could not be found, please contact support for more help.",
                                                             URL_TLE)
                    End If
                End If
                End Using
            Catch ex As HttpRequestException
                ' Transport failures during the TLE stage are reported with the TLE address so the
                ' message points at the request that failed.
                Logout(client)
                Throw New ErrorHandling.HandledError(HttpError.FAILED_TO_CONNECT,
                                                     "The requested data could not be retrieved. Please ensure that you have a working connection to the internet, and that the Space-Track's website is currently active.",
                                                     URL_TLE)
            End Try

            ct.ThrowIfCancellationRequested()

            ' Reached only after both downloads and both database writes have finished.
            Logout(client)

            ' A cancellation requested at this point still throws instead of returning the count,
            ' even though both tables are already written.
            ct.ThrowIfCancellationRequested()

            Return intCount

        End Function

        ''' <summary>
        ''' Logs in, asks for the most recent 3le set of one catalog number and returns it as a
        ''' TLEModel.TLE. It returns Nothing when the reply has fewer than three lines. The Finally
        ''' block disposes the client on success, error and cancellation alike. strNorad is put into
        ''' the address as given, with no checking.
        ''' </summary>
        Public Async Function RetrieveTLE(strNorad As String, ct As CancellationToken) As Task(Of TLEModel.TLE)
            Dim objTLE As TLEModel.TLE = Nothing

            Dim client As HttpClient = Nothing

            ' The address goes through SiteUrl before the placeholder is replaced, so the
            ' configured root and the catalog number both end up in the final request.
            Dim strUrl As String = SiteUrl(URL_TLE_MOSTRECENT).Replace("<NORAD>", strNorad)

            Try
                ' ConfigureAwait(False) lets the rest of the method continue on a pool thread.
                ' Nothing after it touches the UI.
                client = Await Login(ct).ConfigureAwait(False)

                'Do stuff with the client
                ct.ThrowIfCancellationRequested()
                Using response As HttpResponseMessage = Await client.GetAsync(strUrl, ct).ConfigureAwait(False)
                If response.IsSuccessStatusCode Then
                    ' The reply is split on CR LF. For a reply of three lines and a final line
                    ' break this gives four pieces, the last one empty. A reply using bare line
                    ' feeds stays one piece and yields Nothing.
                    Dim objResult As List(Of String) = Split(Await response.Content.ReadAsStringAsync, vbCrLf).ToList()
                    If objResult.Count > 2 Then objTLE = New TLEModel.TLE(objResult(0), objResult(1), objResult(2))
                Else
                    ' A 401 is reported against the login address, because it means the session
                    ' from Login was refused.
                    If response.StatusCode = Net.HttpStatusCode.Unauthorized Then
                        Throw New ErrorHandling.HandledError(HttpError.USERNAME_PASSWORD_NOT_VALID,
                                                             "The Space-Track Username and Password are not valid.",
                                                             URL_LOGIN)
                    Else
                        Throw New ErrorHandling.HandledError(HttpError.WEBSITE_ADDRESS_NOT_FOUND,
                                                             "The requested URL could not be found, please contact support for more help.",
                                                             strUrl)
                    End If
                End If
                End Using
            Catch ex As HttpRequestException
                ' Transport failures become a connection HandledError naming the requested
                ' address. The Finally block below still disposes the client.
                Throw New ErrorHandling.HandledError(HttpError.FAILED_TO_CONNECT,
                                                     "The requested data could not be retrieved. Please ensure that you have a working connection to the internet, and that Space-Track's website is currently active.",
                                                     strUrl)
            Finally
                Logout(client)
            End Try

            Return objTLE

        End Function

        Public Async Function RetrieveTLE(strNorad As String, startDate As Date, stopDate As Date,
                                          ct As CancellationToken) As Task(Of List(Of TLEModel.TLE))
            Dim objList As New List(Of TLEModel.TLE)

            Dim client As HttpClient = Nothing

            Dim strUrl As String = SiteUrl(URL_TLE_DATERANGE).Replace("<NORAD>", strNorad)
            ' Only the calendar date is used, so any time of day on startDate or stopDate is
            ' dropped from the range.
            strUrl = strUrl.Replace("<STARTDATE>", startDate.ToString("yyyy-MM-dd"))
            strUrl = strUrl.Replace("<STOPDATE>", stopDate.ToString("yyyy-MM-dd"))

            Try
                client = Await Login(ct).ConfigureAwait(False)

                'Do stuff with the client
                ct.ThrowIfCancellationRequested()
                Using response As HttpResponseMessage = Await client.GetAsync(strUrl, ct).ConfigureAwait(False)
                If response.IsSuccessStatusCode Then
                    ' The reply is split on CR LF into a flat list of lines that are read three at
                    ' a time below.
                    Dim objResult As List(Of String) = Split(Await response.Content.ReadAsStringAsync, vbCrLf).ToList()
                    If objResult.Count > 2 Then
                        ' Lines are grouped in threes. For example, seven pieces (two sets plus a
                        ' trailing empty one) build sets from 0 to 2 and from 3 to 5. At i equal
                        ' to 6 there are not enough lines left, so nothing is built.
                        For i As Integer = 0 To objResult.Count - 1 Step 3
                            ct.ThrowIfCancellationRequested()
                            ' Stops a partial group at the end, such as the trailing empty piece,
                            ' from being passed to TLEModel.TLE.
                            If objResult.Count > i + 2 Then
                                Dim objTLE As New TLEModel.TLE(objResult(i), objResult(i + 1), objResult(i + 2))
                                objList.Add(objTLE)
                            End If
                        Next
                    End If
                Else
                    ' As in the single-set overload, a 401 points at the login address because the
                    ' session was refused.
                    If response.StatusCode = Net.HttpStatusCode.Unauthorized Then
                        Throw New ErrorHandling.HandledError(HttpError.USERNAME_PASSWORD_NOT_VALID,
                                                             "The Space-Track Username and Password are not valid.",
                                                             URL_LOGIN)
                    Else
                        Throw New ErrorHandling.HandledError(HttpError.WEBSITE_ADDRESS_NOT_FOUND,
                                                             "The requested URL could not be found, please contact support for more help.",
                                                             strUrl)
                    End If
                End If
                End Using
            Catch ex As HttpRequestException
                ' Transport failures name the date-range address that was requested.
                Throw New ErrorHandling.HandledError(HttpError.FAILED_TO_CONNECT,
                                                     "The requested data could not be retrieved. Please ensure that you have a working connection to the internet, and that Space-Track's website is currently active.",
                                                     strUrl)
            Finally
                Logout(client)
            End Try

            Return objList

        End Function

        ''' <summary>
        ''' Posts the stored credentials as the form fields identity and password. A non-success
        ''' status throws a HandledError for invalid credentials. Only transport failures raise
        ''' HttpRequestException.
        ''' </summary>
        Private Async Function Login(ct As CancellationToken) As Task(Of HttpClient)
            'Secure network communications using TLS 1.2
            Net.ServicePointManager.SecurityProtocol = Net.ServicePointManager.SecurityProtocol Or Net.SecurityProtocolType.Tls12

            ' The timeout is 3 minutes 20 seconds, that is 200 seconds, long enough for the large
            ' catalog and TLE replies. Login returns this same client because its default handler
            ' keeps the session cookie the site sets on login, and later requests need that cookie
            ' to be accepted.
            Dim client As HttpClient = New HttpClient()
            client.Timeout = New TimeSpan(0, 3, 20)

            ' The credentials are read from the options at each call, so a change in the options
            ' takes effect at the next Login.
            Dim values As New List(Of KeyValuePair(Of String, String)) From {
                New KeyValuePair(Of String, String)("identity", Options.Options.SpaceTrackUsername),
                New KeyValuePair(Of String, String)("password", Options.Options.SpaceTrackPassword)}
            Dim content As New FormUrlEncodedContent(values)

            ' The post goes to the login address as rewritten by SiteUrl. It uses the caller's
            ' token, so a cancellation stops the login request itself.
            Using response As Task(Of HttpResponseMessage) = client.PostAsync(SiteUrl(URL_LOGIN), content, ct)

                ' On a success status the client is handed to the caller, who must dispose it
                ' through Logout once its requests are done.
                If (Await response.ConfigureAwait(False)).IsSuccessStatusCode Then
                    'Website login okay, continue to retrieve information...
                    Return client
                Else
                    Throw New ErrorHandling.HandledError(HttpError.USERNAME_PASSWORD_NOT_VALID,
                                                         "The Space-Track Username and Password are not valid.",
                                                         URL_LOGIN)
                End If

            End Using

        End Function

        ''' <summary>
        ''' A shared pass-through, so both parsers can call the AccessDatabase helper by its short
        ''' name. The row is changed in place by the helper.
        ''' </summary>
        Private Shared Sub InsertValueIntoRow(value As Object, ByRef row As DataRow, colName As String)
            AccessDatabase.InsertValueIntoRow(value, row, colName)
        End Sub

        ''' <summary>Points an address of the site at the one set in the options (Browse:SpaceTrackAddress).</summary>
        Private Shared Function SiteUrl(strUrl As String) As String
            ' This is a plain text replacement of the common root. The configured address must
            ' therefore end with a slash, because the remaining path, such as ajaxauth/login, is
            ' appended directly to it. Addresses that do not start with the https root are
            ' returned unchanged.
            Return strUrl.Replace("https://www.space-track.org/", Options.Options.SpaceTrackAddress)
        End Function

#End Region

    End Class
End Namespace
