' Loads notices, one per com_el row returned by a query against an Access database that may be
' filtered, and copies their rows into another Access database of the same schema. The FilingData
' constructor builds the Notices list through ConstructDataTable, and each NoticeData shares the
' parent's criteria, database and schema key. ExportToNewDB copies the empty template for the
' schema and runs one INSERT … IN per table in exportTables. ExportToExistingDB checks the
' destination's schema, loads its notices, and for each source notice deletes any copy already
' there before inserting it. Both export paths report progress through IProgress and check the
' cancellation token after each table or notice.
Imports System.IO
Imports System.Threading
Imports ZendaDor.SQL.Search

<Serializable()>
Partial Public Class FilingData
#Region "Private Class Variables"
    ''' <summary>
    ''' Filled once by the constructor, then searched by FindNotice and walked by
    ''' ExportToExistingDB.
    ''' </summary>
    Public Notices As New List(Of NoticeData)
    <NonSerialized()>
    Private Const DELIMITER = "|"
    ''' <summary>
    ''' Key into SCHEMAS, PATH_AP4 and exportTables, so it chooses the SQL schema, the empty
    ''' template and the list of tables to export.
    ''' </summary>
    Public strSchemaKey As String
    ''' <summary>
    ''' Filter applied both when Notices is loaded and when ExportToNewDB selects rows; Nothing
    ''' loads or exports without a filter.
    ''' </summary>
    Public objCriteria As interfaceCriteria
    ''' <summary>
    ''' Source database that the notices are read from and that the export INSERT statements run
    ''' against.
    ''' </summary>
    Public objDB As Database.AccessDatabase
#End Region
    ''' <summary>
    ''' Progress payload: strKey is copied from the strKey argument of the export methods, and
    ''' strMessage holds the text for the current step.
    ''' </summary>
    <Serializable()>
    Public Class ProgressEventArgs
        Inherits EventArgs

        Public Sub New(_strKey As String, _strMessage As String)
            strKey = _strKey
            strMessage = _strMessage
        End Sub

        Property strKey As String
        Property strMessage As String
    End Class
    ''' <summary>
    ''' Thrown by the export methods when the schema key has no template or table list, or when the
    ''' destination fails validation or has another schema.
    ''' </summary>
    <Serializable>
    Public Class FilingDataException
        Inherits Exception

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(message As String, inner As Exception)
            MyBase.New(message, inner)
        End Sub

        ' Ensure base class serialization constructor is called
        Public Sub New(info As Runtime.Serialization.SerializationInfo,
    context As Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub
    End Class
#Region "Constructors and Destructors"
    ''' <summary>
    ''' Runs the com_el query at once, so SCHEMAS must hold the schema key and the database must be
    ''' queryable when the object is created; a Nothing criteria loads every com_el row.
    ''' </summary>
    Public Sub New(_objCriteria As interfaceCriteria, _objDB As Database.AccessDatabase, _strSchemaKey As String)
        Notices.Clear()

        strSchemaKey = _strSchemaKey
        objCriteria = _objCriteria
        objDB = _objDB

        ' OutputFields selects [com_el].*, so each returned row becomes one NoticeData that shares
        ' this object's criteria, database and key.
        Dim objTable As DataTable = ConstructDataTable(NoticeData.OutputFields())

        For Each objRow As DataRow In objTable.Rows
            Dim _objNotice As New NoticeData(objRow, objTable.Columns, objCriteria, objDB, strSchemaKey)
            Notices.Add(_objNotice)
        Next

    End Sub
#End Region
#Region "Methods"
    ''' <summary>
    ''' Search for and return the specified notice if found
    ''' </summary>
    ''' <param name="ntcID">Notice ID to find</param>
    Public Function FindNotice(ntcID As Integer) As NoticeData
        ' Linear scan that returns the first match; for a notice whose NoticeID is Nothing, the
        ' comparison gives Nothing, which If treats as False, so that notice is skipped.
        For Each objNotice As NoticeData In Notices
            If objNotice.NoticeID = ntcID Then Return objNotice
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Export data from one MS Access database to a new copy of an empty database of the same filing type
    ''' </summary>
    Public Sub ExportToNewDB(strKey As String, objFile As FileInfo, objProgress As IProgress(Of ProgressEventArgs), ct As CancellationToken)

        'Verify temlate database is available
        If PATH_AP4.ContainsKey(strSchemaKey) Then
            'Verify export tables
            If exportTables.ContainsKey(strSchemaKey) Then
                ' A single Search is reused for every table; only its Output changes, and the
                ' criteria stays the one that loaded Notices.
                Dim objSearch As New SQL.Search
                ' Use the criteria that extracted the data from the source database
                ' so that a filtered set of data will be exported to the empty database
                ' template 
                objSearch.Criteria = objCriteria

                ' Overwrites any file already at the destination with the empty template, so its
                ' earlier contents are lost.
                PATH_AP4(strSchemaKey).CopyTo(objFile.FullName, True)

                ' Refresh the FileInfo object to reflect the new 
                ' properties of the copied template database file
                objFile.Refresh()

                ' Clear the read-only attribute of the copied template database file                 
                objFile.IsReadOnly = False

                ' Get the list of tables to export
                Dim intCount As Integer = 0
                Dim lstTables As List(Of String) = exportTables(strSchemaKey)

                ' Loop through and export the records
                For Each strTable As String In lstTables

                    ' One report per table, sent before its INSERT; cancellation is checked only
                    ' after each INSERT finishes, so a cancelled export leaves the earlier tables
                    ' filled in the new file.
                    objProgress.Report(New ProgressEventArgs(strKey, "Exporting from " & strTable))

                    objSearch.Output.Clear()
                    ' Output is reset for each table so the generated SELECT returns only that
                    ' table's columns.
                    objSearch.Output.Add(New SQLExpression("ALL", "[" & strTable & "].*", typExpression.typString))

                    ' The generated statement ends in a semicolon, and this turns it into the
                    ' bracket that closes the "SELECT * FROM (" opened below, e.g. "… WHERE
                    ' notice.today = #…#;" becomes "… WHERE notice.today = #…#);".
                    Dim strValue As String = objSearch.ToSQL(SCHEMAS(strSchemaKey)).Replace(";", ");")

                    ' The Access IN clause writes into the external file, and single quotes in the
                    ' path are doubled so the path stays a valid SQL string literal.
                    Dim strSQL As String = _
                        "INSERT INTO " & strTable & " IN '" & objFile.FullName.Replace("'", "''") & "' SELECT * FROM (" & strValue
                    'INSERT INTO notice SELECT * FROM (SELECT DISTINCT [notice].* FROM ( com_el INNER JOIN notice ON notice.ntc_id = com_el.ntc_id  )  WHERE notice.today = #11/07/1996#);

                    objDB.PerformNonQuery(strSQL)

                    ' Throw an OperationCanceledException if cancellation requested
                    ct.ThrowIfCancellationRequested()

                    intCount += 1

                Next
            Else
                ' The template is checked first and the table list second; either failure throws
                ' before any file is copied.
                Throw New FilingDataException("No export data associated with this database type.")
            End If
        Else
            Throw New FilingDataException("No empty Appendix 4 data associated with this database type.")
        End If


    End Sub
    ''' <summary>
    ''' Export the notices to an existing database of the same filing type, replacing the notices already held there
    ''' </summary>
    Public Sub ExportToExistingDB(strKey As String, objFile As FileInfo, objProgress As IProgress(Of ProgressEventArgs), ct As CancellationToken)
        ' Passed to ValidateSRSDatabase and then compared with strSchemaKey, and the export goes
        ' ahead only when the two match.
        Dim strSchema As String = ""

        ' Verify export tables
        If exportTables.ContainsKey(strSchemaKey) Then
            ' The destination must pass validation before anything in it is read or changed.
            If ValidateSRSDatabase(Nothing, objFile.FullName, strSchema, False) Then
                If strSchema = strSchemaKey Then

                    objProgress.Report(New ProgressEventArgs(strKey, "Retrieving notices to be exported..."))
                    ' The HashSet drops duplicate IDs, so each notice is removed and exported at
                    ' most once; notices whose ID is Nothing are left out.
                    Dim hshNoticeIDs As New HashSet(Of Integer)
                    For Each objNotice As NoticeData In Notices
                        Dim intID As Integer? = objNotice.NoticeID()
                        If intID.HasValue Then hshNoticeIDs.Add(intID.Value)
                    Next

                    objProgress.Report(New ProgressEventArgs(strKey, "Retrieving notices in export database..."))
                    ' A Nothing criteria makes the constructor load every com_el row of the
                    ' destination, and these notices are read here only for their IDs.
                    Dim objExisting As New FilingData(Nothing, New Database.AccessDatabase(objFile.FullName), strSchemaKey)
                    Dim hshExistingIDs As New HashSet(Of Integer)
                    For Each objNotice As NoticeData In objExisting.Notices
                        Dim intID As Integer? = objNotice.NoticeID()
                        If intID.HasValue Then hshExistingIDs.Add(intID.Value)
                    Next

                    Dim intCount As Integer = 0
                    For Each intNoticeID As Integer In hshNoticeIDs
                        ' Finds the first notice in Notices with this ID, so the source notice is
                        ' the one that gets exported.
                        Dim objNotice As NoticeData = FindNotice(intNoticeID)
                        If objNotice IsNot Nothing Then
                            ' Remove the notice first if it is already in the export database
                            If hshExistingIDs.Contains(intNoticeID) Then
                                ' intCount counts positions in the ID set, including any ID that
                                ' FindNotice misses, so with 3 IDs the messages run from "1 of 3"
                                ' to "3 of 3".
                                objProgress.Report(New ProgressEventArgs(strKey, "Removing notice " & CStr(intCount + 1) & " of " & CStr(hshNoticeIDs.Count)))
                                ' Deleting before inserting stops the destination from getting a
                                ' second set of rows for a notice it already holds.
                                objNotice.RemoveNoticeFromDB(objFile, ct)
                            End If
                            objProgress.Report(New ProgressEventArgs(strKey, "Exporting notice " & CStr(intCount + 1) & " of " & CStr(hshNoticeIDs.Count)))
                            objNotice.ExportToDB(objFile, ct)
                        End If
                        ' Cancellation is checked after each notice, so notices handled before it
                        ' stay in the destination.
                        intCount += 1

                        ' Throw an OperationCanceledException if cancellation requested
                        ct.ThrowIfCancellationRequested()
                    Next
                Else
                    Throw New FilingDataException("Unable To export, destination database is Of the wrong version.")
                End If
            Else
                Throw New FilingDataException("Unable To export, destination database Is Of the wrong format.")
            End If
        Else
            Throw New FilingDataException("Cannot export from this type Of database")
        End If
    End Sub
    ''' <summary>
    ''' Builds a query whose output columns are the given expressions, adds objCriteria only when it
    ''' is set, and runs it on objDB using the SCHEMAS entry for strSchemaKey.
    ''' </summary>
    Private Function ConstructDataTable(ParamArray obj As SQLExpression()) As DataTable
        Dim objSearch As New SQL.Search
        objSearch.Output.AddRange(obj.ToList)
        If objCriteria IsNot Nothing Then objSearch.Criteria = objCriteria
        Return objDB.PerformQuery(objSearch.ToSQL(SCHEMAS(strSchemaKey)))
    End Function
#End Region
#Region "Object Properties"
    ''' <summary>
    ''' Only SNS7_0 has a table list; for any other key the FilingData export methods throw and the
    ''' NoticeData ones do nothing. Tables are handled in list order, except notice and grp, which
    ''' RemoveNoticeFromDB deletes last.
    ''' </summary>
    <NonSerialized()>
    Public Shared exportTables As New Dictionary(Of String, List(Of String)) From {
        {
            "SNS7_0",
            New List(Of String) From {
            "scraft_cmr_syst", "scraft_cmr_freq", "com_el", "notice", "ap30b_tr_res", "e_stn", "e_ant", "hor_elev", "e_ant_elev", "geo", "strap", "ngma", "pl_strap",
                "non_geo", "orbit", "phase", "sat_oper", "s_beam", "pub_ssn", "history", "attch", "ntc_memo", "ntc_lnk", "adm_assoc", "tr_provn", "tr_aff_ntw",
                "sps_results", "c_pfd", "cmr_syst", "orbit_lnk", "beam_tr", "mask_info", "cmr_notice", "cmr_history", "grp", "freq", "assgn", "emiss",
                "provn", "fdg_ref", "gpub", "mod_char", "grp_lnk", "cmr_grp_lnk", "srv_cls", "srv_area", "e_as_stn", "e_srvcls", "pwr_ctrl", "link_epm", "ex_op_grp",
                "s_as_stn", "mask_lnk1", "mask_lnk2", "carrier_fr", "diag_grp", "ap30b_ref_agg", "ap30b_ref_se", "ovrl_epm", "cost_recov"
            }
        }
    }
#End Region
End Class

Partial Public Class FilingData
    <Serializable()>
    Partial Public Class NoticeData
        Inherits Data

#Region "Class Variables"
        Public NoticeExtraData As FilingData.NoticeExtraData
        Public GeoData As FilingData.GeoData
        Public NonGeoData As FilingData.NonGeoData
        Public EarthStationData As FilingData.EarthStationData
        Public TransactionCoordinationInformation As New List(Of TransactionCoordinationInformationData)
        Public AffectedNetworks As New List(Of AffectedNetworkData)
        Public SPSResults As New List(Of SPSResultData)
        Public AP30BAnnex4Results As New List(Of AP30BAnnex4ResultData)
        Public AP30B_Ref_Agg As New List(Of AP30BRefAggData)
        Public Strap As New List(Of StrapData)
        Public NGMA As New List(Of NGMAData)
        Public PlanStrap As New List(Of PlanStrapData)
        ''' <summary>
        ''' ToFrequencies and ToFrequenciesByDirection read Beams for notices that are not earth
        ''' stations and EarthStationAntennas for notices that are.
        ''' </summary>
        Public Beams As New List(Of BeamData)
        Public EarthStationAntennas As New List(Of EarthStationAntennaData)
        ''' <summary>
        ''' Copied from the parent FilingData; ExportToDB and RemoveNoticeFromDB use it to look up
        ''' the table list and the SCHEMAS entry.
        ''' </summary>
        Public strSchemaKey As String
        Public objCriteria As interfaceCriteria
        ''' <summary>
        ''' Source database that ExportToDB reads from; RemoveNoticeFromDB opens its own connection
        ''' to the destination file instead.
        ''' </summary>
        Public objDB As Database.AccessDatabase
        <NonSerialized()>
        Private ct As CancellationToken = Nothing
        <NonSerialized()>
        Private objProgress As IProgress(Of ProgressEventArgs)
        Private blnPopulatedFilingData As Boolean = False
        Private blnPopulatedAPIResolutionOfDifficultiesData As Boolean = False
        Private blnPopulatedPFDDownlinkData As Boolean = False
        Private blnPopulatedAppendix5Data As Boolean = False
        Private blnPopulatedArt21_13BData As Boolean = False
        Private blnPopulatedAppendix8Data As Boolean = False
        Private blnPopulatedAppendix30_A_Annex1_4Data As Boolean = False
        Private blnPopulatedAppendix30B_Annex4Data As Boolean = False
        Private blnPopulatedAppendix30B_6_6Data As Boolean = False
        Private blnPopulatedCIData As Boolean = False
        Private blnPopulatedITUCoordinationData As Boolean = False
        Private blnPopulatedNResolutionOfDifficultiesData As Boolean = False
        Private blnPopulated9_52_1 As Boolean = False
        Private blnPopulatedAP30BAnnex4ResultsData As Boolean = False
        Private blnPopulatedAP30BRefSEData As Boolean = False
        Private blnPopulatedAP30BRefAggData As Boolean = False
        Private blnPopulatedAssociatedEarthStationData As Boolean = False
        Private blnPopulatedAssociatedSpaceStationData As Boolean = False
        Private blnPopulatedEmissionData As Boolean = False
        Private blnPopulatedFindingsData As Boolean = False
        Private blnPopulatedFrequencyData As Boolean = False
        Private blnPopulatedGeoData As Boolean = False
        Private blnPopulatedEarthStationData As Boolean = False
        Private blnPopulatedGroupData As Boolean = False
        Private blnPopulatedNGMAData As Boolean = False
        Private blnPopulatedNonGeoData As Boolean = False
        Private blnPopulatedNoticeExtraData As Boolean = False
        Private blnPopulatedPlanStrapData As Boolean = False
        Private blnPopulatedCoordinationInformationData As Boolean = False
        Private blnPopulatedBeamData As Boolean = False
        Private blnPopulatedEarthStationAntennaData As Boolean = False
        Private blnPopulatedServiceClassData As Boolean = False
        Private blnPopulatedStrapData As Boolean = False
        Private blnPopulatedSPSResultsData As Boolean = False
        Private blnPopulatedAffectedNetworkData As Boolean = False
        Private blnPopulatedTransactionCoordinationInformationData As Boolean = False
#End Region
#Region "Constructors and Destructors"
        ''' <summary>
        ''' The row and its columns are passed to the Data base class, and the remaining arguments
        ''' are stored for the export and removal methods.
        ''' </summary>
        Public Sub New(row As DataRow, columns As DataColumnCollection, _objCriteria As interfaceCriteria, _objDB As Database.AccessDatabase, _strSchemaKey As String)
            MyBase.New(row, columns)
            strSchemaKey = _strSchemaKey
            objCriteria = _objCriteria
            objDB = _objDB

        End Sub

#End Region
#Region "Shared Public Functions"
        ''' <summary>
        ''' Selects every com_el column, so each FilingData notice corresponds to one com_el row.
        ''' </summary>
        Public Shared Function OutputFields() As SQLExpression
            Return New SQLExpression("ALL", "[com_el].*", typExpression.typString)
        End Function
#End Region
#Region "Methods"
        ''' <summary>
        ''' String form of ntc_id, or Nothing when the lookup returns Nothing; RemoveNoticeFromDB
        ''' turns it back into an integer for its criteria.
        ''' </summary>
        Public Overrides Function Key() As String
            Return If(values("ntc_id") Is Nothing, Nothing, CStr(values("ntc_id")))
        End Function

        ''' <summary>
        ''' Joins the parts with ", "; earth stations add the station name after the ID. Example: ID
        ''' 42, network ABC and a reason member X give "42, ABC, X", and a missing ID gives an empty
        ''' first part.
        ''' </summary>
        Public Overrides Function ToString() As String
            If IsEarthStation() Then
                ' Earth Stations will be classified by SNS for a particular admin and they will have a name 
                Return Join(New List(Of String) From {
                    NoticeID().ToString,
                    EarthStationName(),
                    SatelliteNetworkName(),
                    NotificationReason().ToString
                    }.ToArray, ", ")
            Else
                Return Join(New List(Of String) From {
                    NoticeID().ToString,
                    SatelliteNetworkName(),
                    NotificationReason().ToString
                    }.ToArray, ", ")
            End If
        End Function
        ''' <summary>
        ''' Combine frequencies recorded for the notice in both geo and non-Geo fashion, then break the ranges into sub-ranges
        ''' this method was developed to attempt to identify and analyze seemingly erroneous frequencies recorded in the SNS databases.
        ''' </summary>
        Public Function ToFrequencies() As Frequencies
            ' Starts from an empty set and unions in the frequencies of each antenna or each beam,
            ' chosen by IsEarthStation; with no antennas or beams the result is empty.
            Dim objFrequencies As New Frequencies
            If IsEarthStation() Then
                For Each objAntenna As EarthStationAntennaData In EarthStationAntennas
                    objFrequencies = objFrequencies.Union(objAntenna.ToFrequencies())
                Next
            Else
                For Each objBeam As BeamData In Beams
                    objFrequencies = objFrequencies.Union(objBeam.ToFrequencies)
                Next
            End If
            Return objFrequencies
        End Function
        ''' <summary>
        ''' Combine frequencies recorded for the notice in both geo and non-Geo fashion, then break the ranges into sub-ranges for a particular transmit or receive direction
        ''' this method was developed to attempt to identify and analyze seemingly erroneous frequencies recorded in the SNS databases.
        ''' </summary>
        Public Function ToFrequenciesByDirection(typDir As BeamData.typEmissionDirection) As Frequencies
            Dim objFrequencies As New Frequencies

            ' Loop through and add all frequencies
            If IsEarthStation() Then

                ' Add geo station frequencies
                For Each objAntenna As EarthStationAntennaData In EarthStationAntennas

                    ' Only items whose EmissionDirection equals typDir are added; items with any
                    ' other direction are skipped.
                    If objAntenna.EmissionDirection = typDir _
                        Then objFrequencies = objFrequencies.Union(objAntenna.ToFrequencies)
                Next
            Else

                ' Add non-geo station frequencies
                For Each objBeam As BeamData In Beams

                    If objBeam.EmissionDirection = typDir _
                        Then objFrequencies = objFrequencies.Union(objBeam.ToFrequencies)
                Next
            End If
            Return objFrequencies
        End Function
        ''' <summary>
        ''' Copies this notice's rows table by table from objDB into objFile, using the same INSERT
        ''' … IN … SELECT * FROM (…) form as ExportToNewDB. The criteria comes from
        ''' ConstructCriteria, and the local variable hides the objCriteria field. Nothing runs when
        ''' strSchemaKey has no table list.
        ''' </summary>
        Public Sub ExportToDB(objFile As FileInfo, ct As CancellationToken)

            Dim objSearch As New SQL.Search
            Dim objCriteria As interfaceCriteria = ConstructCriteria()
            objSearch.Criteria = objCriteria
            ' Get the list of tables to export
            If exportTables.ContainsKey(strSchemaKey) Then
                Dim lstTables As List(Of String) = exportTables(strSchemaKey)

                ' Loop through and export the records
                For Each strTable As String In lstTables

                    objSearch.Output.Clear()
                    objSearch.Output.Add(New SQLExpression("ALL", "[" & strTable & "].*", typExpression.typString))

                    ' As in ExportToNewDB, the trailing semicolon becomes the bracket that closes
                    ' the subquery opened in the INSERT below.
                    Dim strValue As String = objSearch.ToSQL(SCHEMAS(strSchemaKey)).Replace(";", ");")

                    Dim strSQL As String = _
                        "INSERT INTO " & strTable & " IN '" & objFile.FullName.Replace("'", "''") & "' SELECT * FROM (" & strValue
                    'INSERT INTO notice SELECT * FROM (SELECT DISTINCT [notice].* FROM ( com_el INNER JOIN notice ON notice.ntc_id = com_el.ntc_id  )  WHERE notice.today = #11/07/1996#);

                    objDB.PerformNonQuery(strSQL)

                    ' Throw an OperationCanceledException if cancellation requested
                    ct.ThrowIfCancellationRequested()

                Next
            End If

        End Sub
        ''' <summary>
        ''' Deletes every row tied to this notice's ntc_id from the destination file, through a new
        ''' AccessDatabase on objFile that hides the objDB field. Cancellation is checked after each
        ''' table.
        ''' </summary>
        Public Sub RemoveNoticeFromDB(objFile As FileInfo, ct As CancellationToken)

            Dim objSearch As New SQL.Search
            ' Filters on [notice].[ntc_id], so the statement generated for each other table has to
            ' reach notice, and the notice row must still exist while they run.
            Dim objCriteria As New SQLCriteria(New SQLExpression("NoticeID", "[notice].[ntc_id]", typExpression.typInteger), SQLCriteria.typCompOperator.equals, New SQLValue(CInt(Key()), typExpression.typInteger))
            objSearch.Criteria = objCriteria

            'Get the list of tables to export
            If exportTables.ContainsKey(strSchemaKey) Then
                Dim lstTables As List(Of String) = exportTables(strSchemaKey)
                Dim objDB As New Database.AccessDatabase(objFile.FullName)
                ' Loop through and export the records

                For Each strTable As String In lstTables

                    Select Case strTable
                        ' notice and grp are skipped in this loop and deleted after it, grp first
                        ' and then notice, once the other tables' statements have matched against
                        ' them.
                        Case "notice", "grp" ' Do these last

                        Case Else

                            objSearch.Output.Clear()
                            objSearch.Output.Add(New SQLExpression("ALL", "[" & strTable & "].*", typExpression.typString))

                            Dim strValue As String = objSearch.ToSQL(SCHEMAS(strSchemaKey))
                            ' Turns "SELECT DISTINCT [t].* FROM … WHERE …" into "DELETE [t].* FROM
                            ' … WHERE …", the Access form of a delete over joined tables; this
                            ' depends on ToSQL producing that exact prefix.
                            strValue = strValue.Replace("SELECT DISTINCT", "DELETE")

                            objDB.PerformNonQuery(strValue)

                    End Select

                    ' Throw an OperationCanceledException if cancellation requested
                    ct.ThrowIfCancellationRequested()
                Next

                ' grp is removed after all other listed tables but before notice.
                objSearch.Output.Clear()
                objSearch.Output.Add(New SQLExpression("ALL", "[grp].*", typExpression.typString))
                Dim strGrpValue As String = objSearch.ToSQL(SCHEMAS(strSchemaKey))
                strGrpValue = strGrpValue.Replace("SELECT DISTINCT", "DELETE")
                objDB.PerformNonQuery(strGrpValue)

                ' Throw an OperationCanceledException if cancellation requested
                ct.ThrowIfCancellationRequested()

                ' notice goes last because every earlier statement filters on its ntc_id.
                objSearch.Output.Clear()
                objSearch.Output.Add(New SQLExpression("ALL", "[notice].*", typExpression.typString))
                Dim strNoticeValue As String = objSearch.ToSQL(SCHEMAS(strSchemaKey))
                strNoticeValue = strNoticeValue.Replace("SELECT DISTINCT", "DELETE")
                objDB.PerformNonQuery(strNoticeValue)

                ' Throw an OperationCanceledException if cancellation requested
                ct.ThrowIfCancellationRequested()

            End If


        End Sub

#End Region
#Region "Field Values"
        ''' <summary>
        ''' Reads ntc_type and hands it to the shared overload, which can also decode a raw column
        ''' value without a NoticeData instance.
        ''' </summary>
        Public Function NoticeType() As typNoticeType
            Return NoticeType(values("ntc_type"))
        End Function

        ''' <summary>
        ''' Maps the one-letter code: G to Geo, N to NonGeo, R to RA, S to SpecificES and T to
        ''' TypicalES; Nothing or any other value throws a plain Exception.
        ''' </summary>
        Public Shared Function NoticeType(obj As Object) As typNoticeType
            If obj Is Nothing Then Throw New Exception("Notice type not known")

            Select Case obj.ToString
                Case "G"
                    Return typNoticeType.Geo
                Case "N"
                    Return typNoticeType.NonGeo
                Case "R"
                    Return typNoticeType.RA
                Case "S"
                    Return typNoticeType.SpecificES
                Case "T"
                    Return typNoticeType.TypicalES
                Case Else
                    Throw New Exception("Notice type not known")
            End Select
        End Function

        Public Function PlanID() As typPlanID
            Return PlanID(values("plan_id"))
        End Function

        ''' <summary>
        ''' Unlike NoticeType, a missing or unknown code falls back to None instead of throwing;
        ''' e.g. "A30B" gives AP30B and "XXXX" gives None.
        ''' </summary>
        Public Shared Function PlanID(obj As Object) As typPlanID
            If obj Is Nothing Then Return typPlanID.None

            Select Case obj.ToString
                Case "00DN"
                    Return typPlanID.AP30
                Case "00UP"
                    Return typPlanID.AP30A
                Case "30_2"
                    Return typPlanID.AP30_A_R2
                Case "A30B"
                    Return typPlanID.AP30B
                Case Else
                    Return typPlanID.None
            End Select
        End Function

        ''' <summary>
        ''' Nullable result, so callers such as ExportToExistingDB can skip rows that have no
        ''' ntc_id.
        ''' </summary>
        Public Function NoticeID() As Integer?
            Dim objValue As Object = values("ntc_id")
            If objValue Is Nothing Then Return Nothing
            Return CInt(objValue)
        End Function

        ''' <summary>
        ''' Like the other text accessors below, returns Nothing when the lookup gives Nothing and
        ''' otherwise converts the value with CStr.
        ''' </summary>
        Public Function Admin() As String
            Dim objValue As Object = values("adm")
            If objValue Is Nothing Then Return Nothing
            Return CStr(objValue)
        End Function

        Public Function NetworkOrganisation() As String
            Dim objValue As Object = values("ntwk_org")
            If objValue Is Nothing Then Return Nothing
            Return CStr(objValue)
        End Function

        ''' <summary>
        ''' VB's = treats a Nothing string as equal to "", so a missing or empty organisation gives
        ''' Admin alone; admin "ABC" with organisation "XYZ" gives "ABC/XYZ".
        ''' </summary>
        Public Function AdminAndNetworkOrganisation() As String
            If NetworkOrganisation() = "" Then
                Return Admin()
            Else
                Return Admin() & "/" & NetworkOrganisation()
            End If
        End Function

        Public Function SatelliteNetworkName() As String
            Dim objValue As Object = values("sat_name")
            If objValue Is Nothing Then Return Nothing
            Return CStr(objValue)
        End Function

        Public Function EarthStationName() As String
            Dim objValue As Object = values("stn_name")
            If objValue Is Nothing Then Return Nothing
            Return CStr(objValue)
        End Function

        ''' <summary>
        ''' Passes the raw ntf_rsn value to the overload that takes an Object, in the same way as
        ''' NoticeType and PlanID.
        ''' </summary>
        Public Function NotificationReason() As typNotificationReason
            Return NotificationReason(values("ntf_rsn"))
        End Function
#End Region
    End Class
End Class
