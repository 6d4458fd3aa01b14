' Reads single fields of one filing notice from a keyed value store and loads related filing data
' on demand for each kind of analysis. Each public Populate method opens one database connection
' and passes it to a fixed list of loaders chosen by the notice type. Every loader is guarded by
' its own populated flag, so data already loaded by one analysis is not fetched again by another.
' The entry points share the progress reporter, cancellation token and flags held in instance
' fields. Queries are built as SQL searches filtered to this notice's ID, optionally combined with
' the extra criteria held in objCriteria.
Imports ZendaDor.SQL.Search
Imports ZendaDor.Database
Imports System.Threading
Imports System.Web

Partial Public Class FilingData

  Partial Public Class NoticeData
    Inherits Data

    ''' <summary>
    ''' Maps a stored reason code to the enumeration by its text form, so any object whose ToString
    ''' gives one of the eight listed letters is accepted. For example, "P" returns
    ''' typNotificationReason.P, while Nothing, an empty string or an unlisted letter raises the
    ''' same "not known" exception.
    ''' </summary>
    Public Shared Function NotificationReason(obj As Object) As typNotificationReason
      If obj Is Nothing Then Throw New Exception("Notification reason not known")
      Select Case obj.ToString
        Case "A"
          Return typNotificationReason.A
        Case "B"
          Return typNotificationReason.B
        Case "C"
          Return typNotificationReason.C
        Case "D"
          Return typNotificationReason.D
        Case "N"
          Return typNotificationReason.N
        Case "P"
          Return typNotificationReason.P
        Case "U"
          Return typNotificationReason.U
        Case "X"
          Return typNotificationReason.X
        Case Else
          Throw New Exception("Notification reason not known")
      End Select
    End Function

    ''' <summary>
    ''' Returns the "prov" value as text, or Nothing when the store holds Nothing for that key;
    ''' IsFSSPlan depends on this Nothing result.
    ''' </summary>
    Public Function Provision() As String
      Dim obj = values("prov")
      If obj Is Nothing Then
        Return Nothing
      Else
        Return CType(obj, String)
      End If
    End Function

    ''' <summary>
    ''' Gives the "long_nom" value as a nullable Single, so callers can tell an absent position
    ''' (Nothing) apart from a real 0.
    ''' </summary>
    Public Function OrbitalPosition() As Single?
      Dim obj = values("long_nom")
      If obj Is Nothing Then
        Return Nothing
      Else
        Return CType(obj, Single)
      End If
    End Function

    ''' <summary>
    ''' Builds the location with longitude as X and latitude as Y; e.g. long_dec 12.5 and lat_dec
    ''' 41.9 give PointF(12.5, 41.9). Both values must be present, otherwise the result is Nothing
    ''' rather than a half-filled point.
    ''' </summary>
    Public Function EarthStationLocation() As PointF?
      Dim longObj = values("long_dec")
      Dim latObj = values("lat_dec")
      If longObj IsNot Nothing AndAlso latObj IsNot Nothing Then
        Return New PointF(CType(longObj, Single), CType(latObj, Single))
      Else
        Return Nothing
      End If
    End Function

    ''' <summary>
    ''' A notice counts as a plan notice exactly when it has no provision value, so any non-Nothing
    ''' "prov" text makes this False.
    ''' </summary>
    Public Function IsFSSPlan() As Boolean
      Return Me.Provision Is Nothing
    End Function

    ''' <summary>
    ''' Returns the "st_cur" value as text, or Nothing when the store holds Nothing for that key.
    ''' </summary>
    Public Function ProcessingStatus() As String
      Dim obj = values("st_cur")
      If obj Is Nothing Then
        Return Nothing
      Else
        Return CType(obj, String)
      End If
    End Function

    ''' <summary>
    ''' Linear search of Beams by key; with duplicate keys the first beam in list order wins, and
    ''' Nothing means no match.
    ''' </summary>
    Private Function FindBeam(key As String) As BeamData
      For Each itm In Beams
        If itm.Key = key Then Return itm
      Next
      Return Nothing
    End Function

    ''' <summary>
    ''' Same first-match linear search as FindBeam, over the earth station antenna list.
    ''' </summary>
    Private Function FindEarthStationAntenna(key As String) As EarthStationAntennaData
      For Each itm In EarthStationAntennas
        If itm.Key = key Then Return itm
      Next
      Return Nothing
    End Function

    ''' <summary>
    ''' Groups hang under earth station antennas for earth station notices and under beams
    ''' otherwise, so the notice type picks which tree to walk. The first matching group wins, and
    ''' IsEarthStation throws for an unrecognised notice type before any search starts.
    ''' </summary>
    Private Function FindGroup(key As String) As GroupData
      If Me.IsEarthStation Then
        For Each esa In EarthStationAntennas
          For Each grp In esa.Groups
            If grp.Key = key Then Return grp
          Next
        Next
      Else
        For Each beam In Beams
          For Each grp In beam.Groups
            If grp.Key = key Then Return grp
          Next
        Next
      End If
      Return Nothing
    End Function

    ''' <summary>
    ''' Splits notice types into space station kinds (Geo, NonGeo) and earth station kinds
    ''' (SpecificES, TypicalES, RA); any other value raises an exception instead of defaulting.
    ''' </summary>
    Private Function IsEarthStation() As Boolean
      Select Case NoticeType()
        Case typNoticeType.Geo, typNoticeType.NonGeo
          Return False
        Case typNoticeType.SpecificES, typNoticeType.TypicalES, typNoticeType.RA
          Return True
        Case Else
          Throw New Exception("Unknown notice type")
      End Select
    End Function

    ''' <summary>
    ''' Every query is always limited to this notice; when extra criteria are held in objCriteria
    ''' they are combined with the notice filter through SQLLogical, otherwise the notice filter is
    ''' used alone.
    ''' </summary>
    Private Function ConstructCriteria() As interfaceCriteria
      Dim objReturn = ConstructNoticeLevelCriteria()
      If objCriteria Is Nothing Then
        Return objReturn
      Else
        Return New SQLLogical(objCriteria, objReturn)
      End If
    End Function

    ''' <summary>
    ''' Filters on [notice].[ntc_id] equal to this notice's key, which must convert to Integer; e.g.
    ''' a key of 1234 yields ntc_id = 1234.
    ''' </summary>
    Private Function ConstructNoticeLevelCriteria() As interfaceCriteria
      Return New SQLCriteria(New SQLExpression("NoticeID", "[notice].[ntc_id]", typExpression.typInteger), SQLCriteria.typCompOperator.equals, New SQLValue(CType(Me.Key, Integer), typExpression.typInteger))
    End Function

    ''' <summary>
    ''' Runs a search that outputs the given expressions under the combined criteria, rendered to
    ''' SQL for the schema selected by strSchemaKey. Passing Nothing for ODC lets objDB run the
    ''' query without a caller connection, while passing an open connection reuses it, as the
    ''' Populate methods do with their shared connection.
    ''' </summary>
    Private Function ConstructDataTable(ODC As OleDb.OleDbConnection, ParamArray obj() As SQLExpression) As DataTable
      Dim objSearch As New SQL.Search
      objSearch.Output.AddRange(obj.ToList)
      objSearch.Criteria = Me.ConstructCriteria
      If ODC Is Nothing Then
        Return objDB.PerformQuery(objSearch.ToSQL(Main.SCHEMAS(strSchemaKey)))
      Else
        Return objDB.PerformQuery(objSearch.ToSQL(Main.SCHEMAS(strSchemaKey)), ODC)
      End If
    End Function

    ''' <summary>
    ''' Same as ConstructDataTable except that it ignores objCriteria, so the query is restricted
    ''' only by this notice's ID.
    ''' </summary>
    Private Function ConstructNoticeLevelDataTable(ODC As OleDb.OleDbConnection, ParamArray obj() As SQLExpression) As DataTable
      Dim objSearch As New SQL.Search
      objSearch.Output.AddRange(obj.ToList)
      objSearch.Criteria = Me.ConstructNoticeLevelCriteria
      If ODC Is Nothing Then
        Return objDB.PerformQuery(objSearch.ToSQL(Main.SCHEMAS(strSchemaKey)))
      Else
        Return objDB.PerformQuery(objSearch.ToSQL(Main.SCHEMAS(strSchemaKey)), ODC)
      End If
    End Function

    ''' <summary>
    ''' The progress reporter and token are stored in shared fields on every call, replacing earlier
    ''' ones, even when the data is already loaded. Each loader is skipped if its own flag is set,
    ''' so work done by other Populate methods is reused. Beams or antennas are loaded before
    ''' groups, and groups before the group-level loaders. The overall flag is set only after all
    ''' loaders return, so if one throws a later call runs again and skips any loader whose own flag
    ''' is already set.
    ''' </summary>
    Public Function PopulateFilingData(Optional _objProgress As IProgress(Of ProgressEventArgs) = Nothing, Optional _ct As CancellationToken = Nothing) As Boolean
      objProgress = _objProgress
      ct = _ct
      If blnPopulatedFilingData = False Then
        ' One connection serves every loader in this call; the Finally block closes it whether the
        ' loaders succeed or throw.
        Dim dbCon = objDB.Open()
        Try
          ' The Select Case has no Case Else, so a notice type not listed runs no loaders but
          ' still has its overall flag set.
          Select Case NoticeType()
            Case typNoticeType.Geo
              If blnPopulatedGeoData = False Then PopulateGeoData(dbCon)
              If blnPopulatedBeamData = False Then PopulateBeamData(dbCon)
              If blnPopulatedGroupData = False Then PopulateGroupData(dbCon)
              If blnPopulatedServiceClassData = False Then PopulateServiceClassData(dbCon)
              If blnPopulatedFrequencyData = False Then PopulateFrequencyData(dbCon)
              If blnPopulatedFindingsData = False Then PopulateFindingsData(dbCon)
              If blnPopulatedAssociatedEarthStationData = False Then PopulateAssociatedEarthStationData(dbCon)
              If blnPopulatedEmissionData = False Then PopulateEmissionData(dbCon)
            Case typNoticeType.NonGeo
              If blnPopulatedNonGeoData = False Then PopulateNonGeoData(dbCon)
              If blnPopulatedBeamData = False Then PopulateBeamData(dbCon)
              If blnPopulatedGroupData = False Then PopulateGroupData(dbCon)
              If blnPopulatedServiceClassData = False Then PopulateServiceClassData(dbCon)
              If blnPopulatedFrequencyData = False Then PopulateFrequencyData(dbCon)
              If blnPopulatedFindingsData = False Then PopulateFindingsData(dbCon)
              If blnPopulatedAssociatedEarthStationData = False Then PopulateAssociatedEarthStationData(dbCon)
              If blnPopulatedEmissionData = False Then PopulateEmissionData(dbCon)
            ' Earth station notices load station and antenna data in place of orbit and beam data,
            ' and skip findings and associated station loaders.
            Case typNoticeType.SpecificES, typNoticeType.TypicalES, typNoticeType.RA
              If blnPopulatedEarthStationData = False Then PopulateEarthStationData(dbCon)
              If blnPopulatedEarthStationAntennaData = False Then PopulateEarthStationAntennaData(dbCon)
              If blnPopulatedGroupData = False Then PopulateGroupData(dbCon)
              If blnPopulatedServiceClassData = False Then PopulateServiceClassData(dbCon)
              If blnPopulatedFrequencyData = False Then PopulateFrequencyData(dbCon)
              If blnPopulatedEmissionData = False Then PopulateEmissionData(dbCon)
          End Select
          blnPopulatedFilingData = True
        Finally
          AccessDatabase.Close(dbCon)
        End Try
      End If
      ' The result is True on every path that returns; failures surface only as exceptions.
      Return True
    End Function

    ''' <summary>
    ''' Loads the subset used for resolution of difficulties: orbit, beams, groups, frequencies and
    ''' service classes, with frequencies before service classes. Earth station notice types match
    ''' no case here, so only the flag is set for them.
    ''' </summary>
    Public Function PopulateAPIResolutionOfDifficulties(Optional _objProgress As IProgress(Of ProgressEventArgs) = Nothing, Optional _ct As CancellationToken = Nothing) As Boolean
      objProgress = _objProgress
      ct = _ct
      If blnPopulatedAPIResolutionOfDifficultiesData = False Then
        Dim dbCon = objDB.Open()
        Try
          Select Case NoticeType()
            Case typNoticeType.Geo
              If blnPopulatedGeoData = False Then PopulateGeoData(dbCon)
              If blnPopulatedBeamData = False Then PopulateBeamData(dbCon)
              If blnPopulatedGroupData = False Then PopulateGroupData(dbCon)
              If blnPopulatedFrequencyData = False Then PopulateFrequencyData(dbCon)
              If blnPopulatedServiceClassData = False Then PopulateServiceClassData(dbCon)
            Case typNoticeType.NonGeo
              If blnPopulatedNonGeoData = False Then PopulateNonGeoData(dbCon)
              If blnPopulatedBeamData = False Then PopulateBeamData(dbCon)
              If blnPopulatedGroupData = False Then PopulateGroupData(dbCon)
              If blnPopulatedFrequencyData = False Then PopulateFrequencyData(dbCon)
              If blnPopulatedServiceClassData = False Then PopulateServiceClassData(dbCon)
          End Select
          blnPopulatedAPIResolutionOfDifficultiesData = True
        Finally
          AccessDatabase.Close(dbCon)
        End Try
      End If
      Return True
    End Function

    ''' <summary>
    ''' Loads for Geo notices the same loaders as the C/I set, with findings before service classes;
    ''' other notice types load nothing. The entry guard reads blnPopulatedAppendix5Data while
    ''' completion sets blnPopulatedPFDDownlinkData, so whether it runs depends on the Appendix 5
    ''' flag.
    ''' </summary>
    Public Function PopulatePFDDownlinkData(Optional _objProgress As IProgress(Of ProgressEventArgs) = Nothing, Optional _ct As CancellationToken = Nothing) As Boolean
      objProgress = _objProgress
      ct = _ct
      If blnPopulatedAppendix5Data = False Then
        Dim dbCon = objDB.Open()
        Try
          Select Case NoticeType()
            Case typNoticeType.Geo
              If blnPopulatedGeoData = False Then PopulateGeoData(dbCon)
              If blnPopulatedBeamData = False Then PopulateBeamData(dbCon)
              If blnPopulatedGroupData = False Then PopulateGroupData(dbCon)
              If blnPopulatedFrequencyData = False Then PopulateFrequencyData(dbCon)
              If blnPopulatedFindingsData = False Then PopulateFindingsData(dbCon)
              If blnPopulatedServiceClassData = False Then PopulateServiceClassData(dbCon)
              If blnPopulatedAssociatedEarthStationData = False Then PopulateAssociatedEarthStationData(dbCon)
              If blnPopulatedEmissionData = False Then PopulateEmissionData(dbCon)
          End Select
          blnPopulatedPFDDownlinkData = True
        Finally
          AccessDatabase.Close(dbCon)
        End Try
      End If
      Return True
    End Function

    ''' <summary>
    ''' The widest load: Geo notices add notice extra data, strap and NGMA data and associated space
    ''' stations, NonGeo notices add associated space stations, and SpecificES loads the earth
    ''' station set. TypicalES and RA notices match no case, so only the flag is set for them.
    ''' </summary>
    Public Function PopulateAppendix5Data(Optional _objProgress As IProgress(Of ProgressEventArgs) = Nothing, Optional _ct As CancellationToken = Nothing) As Boolean
      objProgress = _objProgress
      ct = _ct
      If blnPopulatedAppendix5Data = False Then
        Dim dbCon = objDB.Open()
        Try
          Select Case NoticeType()
            Case typNoticeType.Geo
              ' Notice extra data is loaded first, before the orbit data, in this method and in
              ' the Appendix 30/30A method only.
              If blnPopulatedNoticeExtraData = False Then PopulateNoticeExtraData(dbCon)
              If blnPopulatedGeoData = False Then PopulateGeoData(dbCon)
              If blnPopulatedStrapData = False Then PopulateStrapData(dbCon)
              If blnPopulatedNGMAData = False Then PopulateNGMAData(dbCon)
              If blnPopulatedBeamData = False Then PopulateBeamData(dbCon)
              If blnPopulatedGroupData = False Then PopulateGroupData(dbCon)
              If blnPopulatedFrequencyData = False Then PopulateFrequencyData(dbCon)
              If blnPopulatedFindingsData = False Then PopulateFindingsData(dbCon)
              If blnPopulatedServiceClassData = False Then PopulateServiceClassData(dbCon)
              If blnPopulatedAssociatedEarthStationData = False Then PopulateAssociatedEarthStationData(dbCon)
              If blnPopulatedAssociatedSpaceStationData = False Then PopulateAssociatedSpaceStationData(dbCon)
              If blnPopulatedEmissionData = False Then PopulateEmissionData(dbCon)
            Case typNoticeType.NonGeo
              If blnPopulatedNonGeoData = False Then PopulateNonGeoData(dbCon)
              If blnPopulatedBeamData = False Then PopulateBeamData(dbCon)
              If blnPopulatedGroupData = False Then PopulateGroupData(dbCon)
              If blnPopulatedFrequencyData = False Then PopulateFrequencyData(dbCon)
              If blnPopulatedFindingsData = False Then PopulateFindingsData(dbCon)
              If blnPopulatedServiceClassData = False Then PopulateServiceClassData(dbCon)
              If blnPopulatedAssociatedEarthStationData = False Then PopulateAssociatedEarthStationData(dbCon)
              If blnPopulatedAssociatedSpaceStationData = False Then PopulateAssociatedSpaceStationData(dbCon)
              If blnPopulatedEmissionData = False Then PopulateEmissionData(dbCon)
            Case typNoticeType.SpecificES
              If blnPopulatedEarthStationData = False Then PopulateEarthStationData(dbCon)
              If blnPopulatedEarthStationAntennaData = False Then PopulateEarthStationAntennaData(dbCon)
              If blnPopulatedGroupData = False Then PopulateGroupData(dbCon)
              If blnPopulatedServiceClassData = False Then PopulateServiceClassData(dbCon)
              If blnPopulatedFrequencyData = False Then PopulateFrequencyData(dbCon)
              If blnPopulatedEmissionData = False Then PopulateEmissionData(dbCon)
          End Select
          blnPopulatedAppendix5Data = True
        Finally
          AccessDatabase.Close(dbCon)
        End Try
      End If
      Return True
    End Function

    ''' <summary>
    ''' Geo notices load orbit, beams, groups, frequencies, findings and service classes. The NonGeo
    ''' case has no loaders, so for non-geostationary and earth station notices the call only sets
    ''' the flag.
    ''' </summary>
    Public Function PopulateArt21_13BData(Optional _objProgress As IProgress(Of ProgressEventArgs) = Nothing, Optional _ct As CancellationToken = Nothing) As Boolean
      objProgress = _objProgress
      ct = _ct
      If blnPopulatedArt21_13BData = False Then
        Dim dbCon = objDB.Open()
        Try
          Select Case NoticeType()
            Case typNoticeType.Geo
              If blnPopulatedGeoData = False Then PopulateGeoData(dbCon)
              If blnPopulatedBeamData = False Then PopulateBeamData(dbCon)
              If blnPopulatedGroupData = False Then PopulateGroupData(dbCon)
              If blnPopulatedFrequencyData = False Then PopulateFrequencyData(dbCon)
              If blnPopulatedFindingsData = False Then PopulateFindingsData(dbCon)
              If blnPopulatedServiceClassData = False Then PopulateServiceClassData(dbCon)
            Case typNoticeType.NonGeo
          End Select
          blnPopulatedArt21_13BData = True
        Finally
          AccessDatabase.Close(dbCon)
        End Try
      End If
      Return True
    End Function

    ''' <summary>
    ''' For Geo notices this adds strap and NGMA data after the orbit data and before beams, then
    ''' loads the usual group-level set; other notice types only set the flag.
    ''' </summary>
    Public Function PopulateAppendix8Data(Optional _objProgress As IProgress(Of ProgressEventArgs) = Nothing, Optional _ct As CancellationToken = Nothing) As Boolean
      objProgress = _objProgress
      ct = _ct
      If blnPopulatedAppendix8Data = False Then
        Dim dbCon = objDB.Open()
        Try
          Select Case NoticeType()
            Case typNoticeType.Geo
              If blnPopulatedGeoData = False Then PopulateGeoData(dbCon)
              If blnPopulatedStrapData = False Then PopulateStrapData(dbCon)
              If blnPopulatedNGMAData = False Then PopulateNGMAData(dbCon)
              If blnPopulatedBeamData = False Then PopulateBeamData(dbCon)
              If blnPopulatedGroupData = False Then PopulateGroupData(dbCon)
              If blnPopulatedServiceClassData = False Then PopulateServiceClassData(dbCon)
              If blnPopulatedFrequencyData = False Then PopulateFrequencyData(dbCon)
              If blnPopulatedFindingsData = False Then PopulateFindingsData(dbCon)
              If blnPopulatedAssociatedEarthStationData = False Then PopulateAssociatedEarthStationData(dbCon)
              If blnPopulatedEmissionData = False Then PopulateEmissionData(dbCon)
          End Select
          blnPopulatedAppendix8Data = True
        Finally
          AccessDatabase.Close(dbCon)
        End Try
      End If
      Return True
    End Function

    ''' <summary>
    ''' Geo notices load the common chain without service classes, then three plan-specific loaders
    ''' (plan strap, AP30B reference SE and aggregate data) after emissions; other types only set
    ''' the flag.
    ''' </summary>
    Public Function PopulateAppendix30B_Annex4Data(Optional _objProgress As IProgress(Of ProgressEventArgs) = Nothing, Optional _ct As CancellationToken = Nothing) As Boolean
      objProgress = _objProgress
      ct = _ct
      If blnPopulatedAppendix30B_Annex4Data = False Then
        Dim dbCon = objDB.Open()
        Try
          Select Case NoticeType()
            Case typNoticeType.Geo
              If blnPopulatedGeoData = False Then PopulateGeoData(dbCon)
              If blnPopulatedBeamData = False Then PopulateBeamData(dbCon)
              If blnPopulatedGroupData = False Then PopulateGroupData(dbCon)
              If blnPopulatedFrequencyData = False Then PopulateFrequencyData(dbCon)
              If blnPopulatedFindingsData = False Then PopulateFindingsData(dbCon)
              If blnPopulatedAssociatedEarthStationData = False Then PopulateAssociatedEarthStationData(dbCon)
              If blnPopulatedEmissionData = False Then PopulateEmissionData(dbCon)
              If blnPopulatedPlanStrapData = False Then PopulatePlanStrapData(dbCon)
              If blnPopulatedAP30BRefSEData = False Then PopulateAP30BRefSEData(dbCon)
              If blnPopulatedAP30BRefAggData = False Then PopulateAP30BRefAggData(dbCon)
          End Select
          blnPopulatedAppendix30B_Annex4Data = True
        Finally
          AccessDatabase.Close(dbCon)
        End Try
      End If
      Return True
    End Function

    ''' <summary>
    ''' Geo notices load only orbit, beams, groups, frequencies and findings. The NonGeo case has no
    ''' loaders, so non-geostationary and earth station notices only set the flag.
    ''' </summary>
    Public Function PopulateAppendix30B_6_6(Optional _objProgress As IProgress(Of ProgressEventArgs) = Nothing, Optional _ct As CancellationToken = Nothing) As Boolean
      objProgress = _objProgress
      ct = _ct
      If blnPopulatedAppendix30B_6_6Data = False Then
        Dim dbCon = objDB.Open()
        Try
          Select Case NoticeType()
            Case typNoticeType.Geo
              If blnPopulatedGeoData = False Then PopulateGeoData(dbCon)
              If blnPopulatedBeamData = False Then PopulateBeamData(dbCon)
              If blnPopulatedGroupData = False Then PopulateGroupData(dbCon)
              If blnPopulatedFrequencyData = False Then PopulateFrequencyData(dbCon)
              If blnPopulatedFindingsData = False Then PopulateFindingsData(dbCon)
            Case typNoticeType.NonGeo
          End Select
          blnPopulatedAppendix30B_6_6Data = True
        Finally
          AccessDatabase.Close(dbCon)
        End Try
      End If
      Return True
    End Function

    ''' <summary>
    ''' Loads the same Geo list and order as PopulateFilingData's Geo branch, under its own flag;
    ''' for any other notice type only the flag is set.
    ''' </summary>
    Public Function PopulateCIData(Optional _objProgress As IProgress(Of ProgressEventArgs) = Nothing, Optional _ct As CancellationToken = Nothing) As Boolean
      objProgress = _objProgress
      ct = _ct
      If blnPopulatedCIData = False Then
        Dim dbCon = objDB.Open()
        Try
          Select Case NoticeType()
            Case typNoticeType.Geo
              If blnPopulatedGeoData = False Then PopulateGeoData(dbCon)
              If blnPopulatedBeamData = False Then PopulateBeamData(dbCon)
              If blnPopulatedGroupData = False Then PopulateGroupData(dbCon)
              If blnPopulatedServiceClassData = False Then PopulateServiceClassData(dbCon)
              If blnPopulatedFrequencyData = False Then PopulateFrequencyData(dbCon)
              If blnPopulatedFindingsData = False Then PopulateFindingsData(dbCon)
              If blnPopulatedAssociatedEarthStationData = False Then PopulateAssociatedEarthStationData(dbCon)
              If blnPopulatedEmissionData = False Then PopulateEmissionData(dbCon)
          End Select
          blnPopulatedCIData = True
        Finally
          AccessDatabase.Close(dbCon)
        End Try
      End If
      Return True
    End Function

    ''' <summary>
    ''' Geo notices load notice extra data first, then the same chain as the C/I set; other notice
    ''' types only set the flag.
    ''' </summary>
    Public Function PopulateAppendix30_A_Annex1_4Data(Optional _objProgress As IProgress(Of ProgressEventArgs) = Nothing, Optional _ct As CancellationToken = Nothing) As Boolean
      objProgress = _objProgress
      ct = _ct
      If blnPopulatedAppendix30_A_Annex1_4Data = False Then
        Dim dbCon = objDB.Open()
        Try
          Select Case NoticeType()
            Case typNoticeType.Geo
              If blnPopulatedNoticeExtraData = False Then PopulateNoticeExtraData(dbCon)
              If blnPopulatedGeoData = False Then PopulateGeoData(dbCon)
              If blnPopulatedBeamData = False Then PopulateBeamData(dbCon)
              If blnPopulatedGroupData = False Then PopulateGroupData(dbCon)
              If blnPopulatedServiceClassData = False Then PopulateServiceClassData(dbCon)
              If blnPopulatedFrequencyData = False Then PopulateFrequencyData(dbCon)
              If blnPopulatedFindingsData = False Then PopulateFindingsData(dbCon)
              If blnPopulatedAssociatedEarthStationData = False Then PopulateAssociatedEarthStationData(dbCon)
              If blnPopulatedEmissionData = False Then PopulateEmissionData(dbCon)
          End Select
          blnPopulatedAppendix30_A_Annex1_4Data = True
        Finally
          AccessDatabase.Close(dbCon)
        End Try
      End If
      Return True
    End Function

  End Class

End Class
