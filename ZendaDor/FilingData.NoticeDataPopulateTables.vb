' Loads a notice's data from an OLE DB database into this NoticeData object's lists and objects,
' on demand and at most once per kind of data. Each of the three public entry points opens one
' connection, runs the private Populate loaders picked by NoticeType(), and closes the connection
' in a Finally block. Each loader reads one table, builds one typed object per row and then sets
' its own blnPopulated flag, so later entry points skip it. Group-level rows are hung on groups,
' so beams or earth-station antennas must load first, then groups, then their children.
' UnPopulateAllData empties the data and resets every flag so the next call reads the database
' again.
Option Explicit On

Imports System.Data.OleDb
Imports System.Threading
Imports ZendaDor.SQL.Search
Imports ZendaDor.Database
Imports ZendaDor.SatWinLink
Imports ZendaDor.SpaceStation

Partial Public Class FilingData
    Partial Public Class NoticeData
        Inherits Data

        ''' <summary>
        ''' Loads everything the ITU coordination view needs, reusing any part an earlier call
        ''' already loaded, and returns True whenever it finishes without throwing. Database and
        ''' cancellation failures surface as exceptions rather than as a False result.
        ''' </summary>
        Public Function PopulateITUCoordinationData(Optional ByVal _objProgress As IProgress(Of ProgressEventArgs) = Nothing, Optional ByVal _ct As CancellationToken = Nothing) As Boolean

            ' The progress reporter and token go into instance fields, replacing those from any
            ' earlier call, because the private loaders take only the connection and read the
            ' token from ct. A token left as Nothing is the default token, which is never
            ' cancelled, so the loaders' cancellation checks do nothing.
            objProgress = _objProgress
            ct = _ct

            ' Once the umbrella flag is set, the whole call does nothing, not even open a
            ' connection, until UnPopulateAllData clears the flag.
            If Not blnPopulatedITUCoordinationData Then
                ' A single connection is shared by every loader in this call, which avoids
                ' reopening the database for each table.
                Dim ODC As OleDbConnection = objDB.Open

                ' Affected networks and transaction coordination information are loaded for every
                ' notice type, ahead of the type-specific part.
                Try
                    If Not blnPopulatedAffectedNetworkData Then PopulateAffectedNetworkData(ODC)
                    If Not blnPopulatedTransactionCoordinationInformationData Then PopulateTransactionCoordinationInformationData(ODC)
                    ' SPS and AP30B Annex 4 results are loaded only for Geo notices; for other
                    ' types their flags stay False and their lists keep whatever they held.
                    If Not blnPopulatedSPSResultsData AndAlso NoticeType() = typNoticeType.Geo Then PopulateSPSResultsData(ODC)
                    If Not blnPopulatedAP30BAnnex4ResultsData AndAlso NoticeType() = typNoticeType.Geo Then PopulateAP30BAnnex4ResultsData(ODC)

                    ' Order matters in both branches: PopulateGroupData attaches groups to beams
                    ' or antennas already in memory, and findings, frequencies and coordination
                    ' information are then attached to those groups, so loading out of order would
                    ' drop rows. A notice type outside the listed cases loads nothing here.
                    Select Case NoticeType()
                        Case typNoticeType.Geo, typNoticeType.NonGeo
                            If Not blnPopulatedBeamData Then PopulateBeamData(ODC)
                            If Not blnPopulatedGroupData Then PopulateGroupData(ODC)
                            If Not blnPopulatedFrequencyData Then PopulateFrequencyData(ODC)
                            If Not blnPopulatedFindingsData Then PopulateFindingsData(ODC)
                            If Not blnPopulatedCoordinationInformationData Then PopulateCoordinationInformationData(ODC)
                        Case typNoticeType.SpecificES, typNoticeType.TypicalES, typNoticeType.SpecificES
                            ' Earth-station notices hang their groups on antennas instead of
                            ' beams, so the antennas are loaded in place of the beams before the
                            ' groups.
                            If Not blnPopulatedEarthStationAntennaData Then PopulateEarthStationAntennaData(ODC)
                            If Not blnPopulatedGroupData Then PopulateGroupData(ODC)
                            If Not blnPopulatedFrequencyData Then PopulateFrequencyData(ODC)
                            If Not blnPopulatedFindingsData Then PopulateFindingsData(ODC)
                            If Not blnPopulatedCoordinationInformationData Then PopulateCoordinationInformationData(ODC)
                    End Select

                    ' Reached only when every loader returned normally; if one throws, including
                    ' through cancellation, this flag stays False and a later call retries the
                    ' loaders whose own flags are still False.
                    blnPopulatedITUCoordinationData = True
                Finally
                    ' Runs on both success and exception, so the connection opened above is always
                    ' handed back, even when a loader throws partway through.
                    AccessDatabase.Close(ODC)
                End Try
            End If

            Return True

        End Function

        ''' <summary>
        ''' Loads the notice-level record, the Geo or NonGeo record, then beams, groups and
        ''' frequencies, which is the chain a 9.52.1 view reads. Other notice types load nothing,
        ''' yet the flag is still set and True is returned.
        ''' </summary>
        Public Function Populate9_52_1(Optional ByVal _objProgress As IProgress(Of ProgressEventArgs) = Nothing, Optional ByVal _ct As CancellationToken = Nothing) As Boolean

            objProgress = _objProgress
            ct = _ct

            ' The same once-only guard as the coordination entry point: loaders already run by
            ' other entry points are skipped through their own flags.
            If Not blnPopulated9_52_1 Then
                Dim ODC As OleDbConnection = objDB.Open

                Try
                    ' PopulateNoticeExtraData and PopulateGeoData or PopulateNonGeoData throw a
                    ' FilingDataException when the notice row is missing, which skips every later
                    ' loader and leaves blnPopulated9_52_1 False.
                    Select Case NoticeType()
                        Case typNoticeType.Geo
                            If Not blnPopulatedNoticeExtraData Then PopulateNoticeExtraData(ODC)
                            If Not blnPopulatedGeoData Then PopulateGeoData(ODC)
                            If Not blnPopulatedBeamData Then PopulateBeamData(ODC)
                            If Not blnPopulatedGroupData Then PopulateGroupData(ODC)
                            If Not blnPopulatedFrequencyData Then PopulateFrequencyData(ODC)
                        Case typNoticeType.NonGeo
                            If Not blnPopulatedNoticeExtraData Then PopulateNoticeExtraData(ODC)
                            If Not blnPopulatedNonGeoData Then PopulateNonGeoData(ODC)
                            If Not blnPopulatedBeamData Then PopulateBeamData(ODC)
                            If Not blnPopulatedGroupData Then PopulateGroupData(ODC)
                            If Not blnPopulatedFrequencyData Then PopulateFrequencyData(ODC)
                    End Select

                    blnPopulated9_52_1 = True
                Finally
                    AccessDatabase.Close(ODC)
                End Try
            End If

            Return True

        End Function

        ''' <summary>
        ''' Loads the same data as Populate9_52_1, beams to frequencies, but records completion
        ''' under its own flag, so calling both entry points runs each loader at most once.
        ''' </summary>
        Public Function PopulateNResolutionOfDifficulties(Optional ByVal _objProgress As IProgress(Of ProgressEventArgs) = Nothing, Optional ByVal _ct As CancellationToken = Nothing) As Boolean

            objProgress = _objProgress
            ct = _ct

            If Not blnPopulatedNResolutionOfDifficultiesData Then
                Dim ODC As OleDbConnection = objDB.Open

                Try
                    Select Case NoticeType()
                        Case typNoticeType.Geo
                            If Not blnPopulatedNoticeExtraData Then PopulateNoticeExtraData(ODC)
                            If Not blnPopulatedGeoData Then PopulateGeoData(ODC)
                            If Not blnPopulatedBeamData Then PopulateBeamData(ODC)
                            If Not blnPopulatedGroupData Then PopulateGroupData(ODC)
                            If Not blnPopulatedFrequencyData Then PopulateFrequencyData(ODC)
                        Case typNoticeType.NonGeo
                            If Not blnPopulatedNoticeExtraData Then PopulateNoticeExtraData(ODC)
                            If Not blnPopulatedNonGeoData Then PopulateNonGeoData(ODC)
                            If Not blnPopulatedBeamData Then PopulateBeamData(ODC)
                            If Not blnPopulatedGroupData Then PopulateGroupData(ODC)
                            If Not blnPopulatedFrequencyData Then PopulateFrequencyData(ODC)
                    End Select

                    blnPopulatedNResolutionOfDifficultiesData = True
                Finally
                    AccessDatabase.Close(ODC)
                End Try
            End If

            Return True

        End Function

        ''' <summary>
        ''' Drops all loaded data and resets every populated flag, so the next call to any entry
        ''' point reloads from the database. The stored progress reporter and token are left
        ''' unchanged.
        ''' </summary>
        Public Sub UnPopulateAllData()

            ' Groups and their findings, frequencies and other children live inside beams and
            ' antennas, so clearing those two lists also drops the group-level data.
            Beams.Clear()
            AffectedNetworks.Clear()
            TransactionCoordinationInformation.Clear()
            SPSResults.Clear()
            AP30BAnnex4Results.Clear()
            Strap.Clear()
            NGMA.Clear()
            PlanStrap.Clear()
            AP30B_Ref_Agg.Clear()

            EarthStationAntennas.Clear()

            ' The single-record objects go to Nothing rather than being emptied, because their
            ' loaders build new objects instead of refilling old ones.
            NoticeExtraData = Nothing
            GeoData = Nothing
            NonGeoData = Nothing
            EarthStationData = Nothing

            ' The flags must be reset together with the data, since a flag left True would make
            ' the entry points skip a loader and leave its list empty.
            blnPopulatedFilingData = False
            blnPopulatedAPIResolutionOfDifficultiesData = False
            blnPopulatedPFDDownlinkData = False
            blnPopulatedAppendix5Data = False
            blnPopulatedArt21_13BData = False
            blnPopulatedAppendix8Data = False
            blnPopulatedAppendix30_A_Annex1_4Data = False
            blnPopulatedAppendix30B_Annex4Data = False
            blnPopulatedAppendix30B_6_6Data = False
            blnPopulatedCIData = False
            blnPopulatedITUCoordinationData = False
            blnPopulatedNResolutionOfDifficultiesData = False
            blnPopulated9_52_1 = False
            blnPopulatedAP30BAnnex4ResultsData = False
            blnPopulatedAP30BRefSEData = False
            blnPopulatedAP30BRefAggData = False
            blnPopulatedAssociatedEarthStationData = False
            blnPopulatedAssociatedSpaceStationData = False
            blnPopulatedEmissionData = False
            blnPopulatedFindingsData = False
            blnPopulatedFrequencyData = False
            blnPopulatedGeoData = False
            blnPopulatedEarthStationData = False
            blnPopulatedGroupData = False
            blnPopulatedNGMAData = False
            blnPopulatedNonGeoData = False
            blnPopulatedNoticeExtraData = False
            blnPopulatedPlanStrapData = False
            blnPopulatedCoordinationInformationData = False
            blnPopulatedBeamData = False
            blnPopulatedEarthStationAntennaData = False
            blnPopulatedServiceClassData = False
            blnPopulatedStrapData = False
            blnPopulatedSPSResultsData = False
            blnPopulatedAffectedNetworkData = False
            blnPopulatedTransactionCoordinationInformationData = False

        End Sub

        ''' <summary>
        ''' Reads the notice-level extra record and keeps only the first row when more than one
        ''' comes back. When no row comes back, it throws, and the entry point's Finally still
        ''' closes the connection.
        ''' </summary>
        Private Sub PopulateNoticeExtraData(Optional ByVal ODC As OleDbConnection = Nothing)

            Dim dt As DataTable

            ' Cleared first, so a failed lookup leaves Nothing behind rather than data from an
            ' earlier load.
            NoticeExtraData = Nothing
            ' The field list is wrapped in a one-element array, which suggests the table builder
            ' can accept several field sets at once.
            dt = ConstructNoticeLevelDataTable(ODC, {FilingData.NoticeExtraData.OutputFields})
            If dt.Rows.Count >= 1 Then
                NoticeExtraData = New FilingData.NoticeExtraData(dt.Rows(0), dt.Columns)

                blnPopulatedNoticeExtraData = True
            Else
                ' error condition; no matching notice ID found
                Throw New FilingDataException("No matching Notice ID found to populate notice extra data.")
            End If

        End Sub

        ''' <summary>
        ''' Works like PopulateNoticeExtraData for the Geo record: takes the first row, or throws
        ''' when the table comes back empty.
        ''' </summary>
        Private Sub PopulateGeoData(Optional ByVal ODC As OleDbConnection = Nothing)

            Dim dt As DataTable

            GeoData = Nothing
            dt = ConstructNoticeLevelDataTable(ODC, {FilingData.GeoData.OutputFields})
            If dt.Rows.Count >= 1 Then
                GeoData = New FilingData.GeoData(dt.Rows(0), dt.Columns)

                blnPopulatedGeoData = True
            Else
                ' error condition; no matching notice ID found
                Throw New FilingDataException("No matching Notice ID found to populate geo data.")
            End If

        End Sub

        ''' <summary>
        ''' Works like PopulateGeoData for NonGeo notices: takes the first row, or throws on an
        ''' empty table.
        ''' </summary>
        Private Sub PopulateNonGeoData(Optional ByVal ODC As OleDbConnection = Nothing)

            Dim dt As DataTable

            NonGeoData = Nothing
            dt = ConstructNoticeLevelDataTable(ODC, {FilingData.NonGeoData.OutputFields})
            If dt.Rows.Count >= 1 Then
                NonGeoData = New FilingData.NonGeoData(dt.Rows(0), dt.Columns)

                blnPopulatedNonGeoData = True
            Else
                ' error condition; no matching notice ID found
                Throw New FilingDataException("No matching Notice ID found to populate non-geo data.")
            End If

        End Sub

        ''' <summary>
        ''' Unlike the other single-record loaders, this accepts exactly one row: zero rows or two
        ''' or more both lead to the FilingDataException.
        ''' </summary>
        Private Sub PopulateEarthStationData(Optional ByVal ODC As OleDbConnection = Nothing)

            Dim dt As DataTable

            EarthStationData = Nothing
            dt = ConstructNoticeLevelDataTable(ODC, {FilingData.EarthStationData.OutputFields})
            If dt.Rows.Count = 1 Then
                EarthStationData = New FilingData.EarthStationData(dt.Rows(0), dt.Columns)

                blnPopulatedEarthStationData = True
            Else
                ' error condition; no matching notice ID found
                Throw New FilingDataException("No matching Notice ID found to populate earth-station data.")
            End If

        End Sub

        ''' <summary>
        ''' Rebuilds the transaction coordination list from scratch, one object per row, in the
        ''' order the table returns them.
        ''' </summary>
        Private Sub PopulateTransactionCoordinationInformationData(Optional ByVal ODC As OleDbConnection = Nothing)

            Dim dt As DataTable

            ' Clearing first means a reload after UnPopulateAllData, or after a cancelled run,
            ' never duplicates entries.
            TransactionCoordinationInformation.Clear()
            dt = ConstructNoticeLevelDataTable(ODC, {TransactionCoordinationInformationData.OutputFields})
            For Each dr As DataRow In dt.Rows
                TransactionCoordinationInformation.Add(New TransactionCoordinationInformationData(dr, dt.Columns))
                ' The cancellation check runs after each row is added, so a cancellation leaves a
                ' partly filled list with the flag still False, and the next run clears it again.
                ct.ThrowIfCancellationRequested()
            Next dr

            blnPopulatedTransactionCoordinationInformationData = True

        End Sub

        ''' <summary>
        ''' Same clear, fill and flag pattern as the transaction loader, for the affected-network
        ''' list.
        ''' </summary>
        Private Sub PopulateAffectedNetworkData(Optional ByVal ODC As OleDbConnection = Nothing)

            Dim dt As DataTable

            AffectedNetworks.Clear()
            dt = ConstructNoticeLevelDataTable(ODC, {AffectedNetworkData.OutputFields})
            For Each dr As DataRow In dt.Rows
                AffectedNetworks.Add(New AffectedNetworkData(dr, dt.Columns))
                ct.ThrowIfCancellationRequested()
            Next dr

            blnPopulatedAffectedNetworkData = True

        End Sub

        ''' <summary>
        ''' Called only for Geo notices by the coordination entry point; the pattern is the same
        ''' clear, one object per row, and flag.
        ''' </summary>
        Private Sub PopulateSPSResultsData(Optional ByVal ODC As OleDbConnection = Nothing)

            Dim dt As DataTable

            SPSResults.Clear()
            dt = ConstructNoticeLevelDataTable(ODC, {SPSResultData.OutputFields})
            For Each dr As DataRow In dt.Rows
                SPSResults.Add(New SPSResultData(dr, dt.Columns))
                ct.ThrowIfCancellationRequested()
            Next dr

            blnPopulatedSPSResultsData = True

        End Sub

        ''' <summary>
        ''' Strap, NGMA and plan strap rows follow the same clear and fill pattern, using the
        ''' notice-level table builder.
        ''' </summary>
        Private Sub PopulateStrapData(Optional ByVal ODC As OleDbConnection = Nothing)

            Dim dt As DataTable

            Strap.Clear()
            dt = ConstructNoticeLevelDataTable(ODC, {StrapData.OutputFields})
            For Each dr As DataRow In dt.Rows
                Strap.Add(New StrapData(dr, dt.Columns))
                ct.ThrowIfCancellationRequested()
            Next dr

            blnPopulatedStrapData = True

        End Sub

        Private Sub PopulateNGMAData(Optional ByVal ODC As OleDbConnection = Nothing)

            Dim dt As DataTable

            NGMA.Clear()
            dt = ConstructNoticeLevelDataTable(ODC, {NGMAData.OutputFields})
            For Each dr As DataRow In dt.Rows
                NGMA.Add(New NGMAData(dr, dt.Columns))
                ct.ThrowIfCancellationRequested()
            Next dr

            blnPopulatedNGMAData = True

        End Sub

        Private Sub PopulatePlanStrapData(Optional ByVal ODC As OleDbConnection = Nothing)

            Dim dt As DataTable

            PlanStrap.Clear()
            dt = ConstructNoticeLevelDataTable(ODC, {PlanStrapData.OutputFields})
            For Each dr As DataRow In dt.Rows
                PlanStrap.Add(New PlanStrapData(dr, dt.Columns))
                ct.ThrowIfCancellationRequested()
            Next dr

            blnPopulatedPlanStrapData = True

        End Sub

        ''' <summary>
        ''' Beams are read with ConstructDataTable rather than the notice-level builder. They must
        ''' be loaded before PopulateGroupData, which looks each group's beam up in this list.
        ''' </summary>
        Private Sub PopulateBeamData(Optional ByVal ODC As OleDbConnection = Nothing)

            Dim dt As DataTable

            Beams.Clear()
            dt = ConstructDataTable(ODC, {BeamData.OutputFields})
            For Each dr As DataRow In dt.Rows
                Beams.Add(New BeamData(dr, dt.Columns))
                ct.ThrowIfCancellationRequested()
            Next dr

            blnPopulatedBeamData = True

        End Sub

        ''' <summary>
        ''' Plays the beam loader's part for earth-station notices: groups are later hung on these
        ''' antenna objects through FindEarthStationAntenna.
        ''' </summary>
        Private Sub PopulateEarthStationAntennaData(Optional ByVal ODC As OleDbConnection = Nothing)

            Dim dt As DataTable

            EarthStationAntennas.Clear()
            dt = ConstructDataTable(ODC, {EarthStationAntennaData.OutputFields})
            For Each dr As DataRow In dt.Rows
                EarthStationAntennas.Add(New EarthStationAntennaData(dr, dt.Columns))
                ct.ThrowIfCancellationRequested()
            Next dr

            blnPopulatedEarthStationAntennaData = True

        End Sub

        ''' <summary>
        ''' Attaches each group row to its parent beam or antenna through the BeamLink field. For
        ''' example, a group whose BeamLink matches the second beam is added to that beam's Groups,
        ''' while a group whose link matches nothing is silently dropped.
        ''' </summary>
        Private Sub PopulateGroupData(Optional ByVal ODC As OleDbConnection = Nothing)

            Dim blnES As Boolean
            Dim dt As DataTable

            ' Existing groups are cleared first so a reload does not duplicate them; only beams or
            ' antennas already in memory are touched.
            If IsEarthStation() Then
                For Each essAnt As EarthStationAntennaData In EarthStationAntennas
                    essAnt.Groups.Clear()
                Next essAnt
            Else
                For Each beam As BeamData In Beams
                    beam.Groups.Clear()
                Next beam
            End If

            ' Caching IsEarthStation() keeps the per-row branch from calling it again for every
            ' row.
            blnES = IsEarthStation()

            dt = ConstructDataTable(ODC, {GroupData.OutputFields})
            For Each dr As DataRow In dt.Rows

                Dim g As New GroupData(dr, dt.Columns)
                If blnES Then
                    Dim essAnt As EarthStationAntennaData = FindEarthStationAntenna(g.BeamLink)
                    If essAnt IsNot Nothing Then essAnt.Groups.Add(g)
                Else
                    Dim beam As BeamData = FindBeam(g.BeamLink)
                    If beam IsNot Nothing Then beam.Groups.Add(g)
                End If
                ct.ThrowIfCancellationRequested()
            Next dr

            blnPopulatedGroupData = True

        End Sub

        ''' <summary>
        ''' Clears the findings on every loaded group, then adds each findings row to the group
        ''' FindGroup returns for its GroupLink. Rows with no matching group are dropped, which is
        ''' why the callers run this after PopulateGroupData.
        ''' </summary>
        Private Sub PopulateFindingsData(Optional ByVal ODC As OleDbConnection = Nothing)

            Dim dt As DataTable

            If IsEarthStation() Then
                For Each essAnt As EarthStationAntennaData In EarthStationAntennas
                    For Each g As GroupData In essAnt.Groups
                        g.Findings.Clear()
                    Next g
                Next essAnt
            Else
                For Each beam As BeamData In Beams
                    For Each g As GroupData In beam.Groups
                        g.Findings.Clear()
                    Next g
                Next beam
            End If

            dt = ConstructDataTable(ODC, {FindingsData.OutputFields})
            For Each dr As DataRow In dt.Rows
                Dim f As New FindingsData(dr, dt.Columns)
                Dim g As GroupData = FindGroup(f.GroupLink)
                If g IsNot Nothing Then g.Findings.Add(f)
                ct.ThrowIfCancellationRequested()
            Next dr

            blnPopulatedFindingsData = True

        End Sub

        ''' <summary>
        ''' Same clear, look up and attach pattern as the findings loader, filling each group's
        ''' CoordinationInformation from its GroupLink.
        ''' </summary>
        Private Sub PopulateCoordinationInformationData(Optional ByVal ODC As OleDbConnection = Nothing)

            Dim dt As DataTable

            If IsEarthStation() Then
                For Each essAnt As EarthStationAntennaData In EarthStationAntennas
                    For Each g As GroupData In essAnt.Groups
                        g.CoordinationInformation.Clear()
                    Next g
                Next essAnt
            Else
                For Each beam As BeamData In Beams
                    For Each g As GroupData In beam.Groups
                        g.CoordinationInformation.Clear()
                    Next g
                Next beam
            End If

            dt = ConstructDataTable(ODC, {CoordinationInformationData.OutputFields})
            For Each dr As DataRow In dt.Rows
                Dim c As New CoordinationInformationData(dr, dt.Columns)
                Dim g As GroupData = FindGroup(c.GroupLink)
                If g IsNot Nothing Then g.CoordinationInformation.Add(c)
                ct.ThrowIfCancellationRequested()
            Next dr

            blnPopulatedCoordinationInformationData = True

        End Sub

        ''' <summary>
        ''' Service classes are attached to groups in the same way; this loader is not reached from
        ''' the entry points in this file.
        ''' </summary>
        Private Sub PopulateServiceClassData(Optional ByVal ODC As OleDbConnection = Nothing)

            Dim dt As DataTable

            If IsEarthStation() Then
                For Each essAnt As EarthStationAntennaData In EarthStationAntennas
                    For Each g As GroupData In essAnt.Groups
                        g.ServiceClasses.Clear()
                    Next g
                Next essAnt
            Else
                For Each beam As BeamData In Beams
                    For Each g As GroupData In beam.Groups
                        g.ServiceClasses.Clear()
                    Next g
                Next beam
            End If

            dt = ConstructDataTable(ODC, {ServiceClassData.OutputFields})
            For Each dr As DataRow In dt.Rows
                Dim c As New ServiceClassData(dr, dt.Columns)
                Dim g As GroupData = FindGroup(c.GroupLink)
                If g IsNot Nothing Then g.ServiceClasses.Add(c)
                ct.ThrowIfCancellationRequested()
            Next dr

            blnPopulatedServiceClassData = True

        End Sub

        ''' <summary>
        ''' Frequencies are attached per group by GroupLink, so frequencies for a group that has not
        ''' been loaded are lost until groups are loaded and this runs again.
        ''' </summary>
        Private Sub PopulateFrequencyData(Optional ByVal ODC As OleDbConnection = Nothing)

            Dim dt As DataTable

            If IsEarthStation() Then
                For Each essAnt As EarthStationAntennaData In EarthStationAntennas
                    For Each g As GroupData In essAnt.Groups
                        g.Frequencies.Clear()
                    Next g
                Next essAnt
            Else
                For Each beam As BeamData In Beams
                    For Each g As GroupData In beam.Groups
                        g.Frequencies.Clear()
                    Next g
                Next beam
            End If

            dt = ConstructDataTable(ODC, {FrequencyData.OutputFields})
            For Each dr As DataRow In dt.Rows
                Dim f As New FrequencyData(dr, dt.Columns)
                Dim g As GroupData = FindGroup(f.GroupLink)
                If g IsNot Nothing Then g.Frequencies.Add(f)
                ct.ThrowIfCancellationRequested()
            Next dr

            blnPopulatedFrequencyData = True

        End Sub

        ''' <summary>
        ''' Associated earth stations follow the same per-group pattern, cleared on every loaded
        ''' group and then re-added by GroupLink.
        ''' </summary>
        Private Sub PopulateAssociatedEarthStationData(Optional ByVal ODC As OleDbConnection = Nothing)

            Dim dt As DataTable

            If IsEarthStation() Then
                For Each essAnt As EarthStationAntennaData In EarthStationAntennas
                    For Each g As GroupData In essAnt.Groups
                        g.AssociatedEarthStations.Clear()
                    Next g
                Next essAnt
            Else
                For Each beam As BeamData In Beams
                    For Each g As GroupData In beam.Groups
                        g.AssociatedEarthStations.Clear()
                    Next g
                Next beam
            End If

            dt = ConstructDataTable(ODC, {AssociatedEarthStationData.OutputFields})
            For Each dr As DataRow In dt.Rows
                Dim a As New AssociatedEarthStationData(dr, dt.Columns)
                Dim g As GroupData = FindGroup(a.GroupLink)
                If g IsNot Nothing Then g.AssociatedEarthStations.Add(a)
                ct.ThrowIfCancellationRequested()
            Next dr

            blnPopulatedAssociatedEarthStationData = True

        End Sub

    End Class

End Class
