' Runs the per-item stages of IFIC processing for Appendix 30B section 6A, Part I-S, Part II-S and
' Part III-S items, and stores the results in the shared `curItemTag`. Each `ProcessItem…` method
' checks options through `CheckOption`, marks the ITU and SC process states on `curItemTag`, and
' runs any analyses over every notice in `homeData`. Results come back through the `api_res` event
' handlers and the `AddTo…` helpers. These helpers merge the results into the summary, notice,
' group and AP30B lists held on `curItemTag`. `curItemTag` and `curIndex` must be set before an
' analysis runs, because the handlers and helpers read them while the analysis is running.
Imports System.Threading
Imports ZendaDor.Coordination
Imports ZendaDor.Coordination.Data
Imports ZendaDor.GlobalFunctions

Partial Public Class frmIFICProcessing
    Inherits frmDock

#Region " Properties "

    'to calculate overall progress 

#End Region

#Region " Constants "


#End Region

#Region " AP30B_A6.A "

    ''' <summary>
    ''' Works on `curItemTag`, which the caller must set beforehand. It has two independent
    ''' branches. The ITU branch builds summary, notice and AP30B notice data from the populated ITU
    ''' coordination data. The SC branch runs Annex 4 against each home notice and/or section 6.6
    ''' once. If the top-level option is off, both states end as Ignored.
    ''' </summary>
    Private Sub ProcessItemAP30BA6A(ByVal objOptions As enumIFICOptions, ByVal objProgress As IProgress(Of ProgressEventArgs), ByVal ct As CancellationToken)

        With curItemTag

            If CheckOption(objOptions, OPTION_AP30BA6A, True) Then

                ' Passing True as the third argument makes this ITU step on under the Minimal
                ' option. The two SC checks below use the default False, so Minimal runs only the
                ' ITU part.
                Dim blnAP30BITU = CheckOption(objOptions, OPTION_AP30BA6A_ITU, True)

                If blnAP30BITU Then

                    ' The state moves InProcessing, then Completed, around the work. If a call in
                    ' between throws or is cancelled, the state stays InProcessing.
                    .processStateITU = IFIC_Processing.ItemTag.enumprocessState.InProcessing

                    .iNotice.PopulateITUCoordinationData(Nothing, ct)

                    ' The summary receives `lstCountries`, but the Part I-S/II-S/III-S summaries
                    ' pass `Nothing` in this position.
                    .summaryITU = IFIC_Processing.SummaryData.ConstructFromITUData(.iNotice, Me.Admin, Me.SatelliteOrganisation, Me.lstCountries, Nothing)
                    .noticeITU = IFIC_Processing.NoticeLevelData.ConstructFromITUData(.iNotice, Nothing, Me.vNoticeIDs, Nothing)
                    .ap30bnoticeITU = IFIC_Processing.AP30BNoticeLevelData.ConstructFromITUData(.iNotice, Me.vNoticeIDs)

                    .processStateITU = IFIC_Processing.ItemTag.enumprocessState.Completed

                Else

                    .processStateITU = IFIC_Processing.ItemTag.enumprocessState.Ignored

                End If

                Dim blnAP30BAP30BA4 = CheckOption(objOptions, OPTION_AP30BA6A_AP30BA4)
                Dim blnAP30BAP30B66 = CheckOption(objOptions, OPTION_AP30BA6A_AP30B66)


                ' The SC state is set once for both sub-analyses. It counts as Completed when
                ' either one is selected, even if the other is skipped.
                If blnAP30BAP30BA4 OrElse blnAP30BAP30B66 Then

                    .processStateSC = IFIC_Processing.ItemTag.enumprocessState.InProcessing

                    If blnAP30BAP30BA4 Then

                        .iNotice.PopulateAppendix30B_Annex4Data(Nothing, ct)

                    End If


                    If blnAP30BAP30B66 Then

                        .iNotice.PopulateArt21_13BData(Nothing, ct)

                    End If


                    ' A single wrapper of the item's own notice is built once and reused as the
                    ' second list in every Annex 4 comparison inside the loop.
                    Dim vNotice As New cNoticeData(.iNotice)

                    Dim counter = 0

                    ' `UsePriority` is set on the shared Annex 4 object before the loop, so it
                    ' applies to every comparison run here.
                    Me.ap30b_a4.UsePriority = True

                    'for all notices, and all beams 
                    For n = 0 To Me.homeData.Count - 1

                        ' `curIndex` is stored before the notices of entry `n` are analysed.
                        ' `AddToNoticeLevelData` reads it to key results raised by events during
                        ' `Run`.
                        Me.curIndex = n

                        'for all networks 
                        For Each nt As FilingData.NoticeData In Me.homeData(n).Notices

                            ' Only AP30B plan notices are compared. Notices of other plans fall
                            ' through without work but still advance the progress counter.
                            Select Case nt.PlanID

                                Case FilingData.NoticeData.typPlanID.AP30B
                                    'analyse only new notices or modification with new satellite information
                                    If blnAP30BAP30BA4 AndAlso nt.NotificationReason <> FilingData.NoticeData.typNotificationReason.N Then
                                        'ignore any N notices 
                                        'populate the data
                                        nt.PopulateAppendix30B_Annex4Data(Nothing, ct)
                                        ' Progress is reported before the comparison starts, using
                                        ' the count of notices already visited.
                                        objProgress?.Report(New ProgressEventArgs(ProcessProgressValue(counter, Me.vNoticeCount),
                                                          "Performing Appendix 30B Annex 4 Analysis (" & .iNotice.ToString & " vs. " & nt.ToString & ")"))
                                        ' Each comparison pairs one home notice against the item
                                        ' notice, so results arrive one pair at a time.
                                        Me.ap30b_a4.Run(New List(Of cNoticeData) From {New cNoticeData(nt)}, New List(Of cNoticeData) From {vNotice}, Nothing, ct)
                                        ' The cache and the notice's populated data are dropped
                                        ' after every comparison. The next notice then starts from
                                        ' its own freshly populated data.
                                        Me.ap30b_a4.ClearCache()
                                        nt.UnPopulateAllData()

                                    End If


                            End Select

                            ' `counter` increments for every notice visited, whether or not it was
                            ' analysed. It therefore ends equal to the total number of notices
                            ' across `homeData`.
                            counter += 1

                        Next

                    Next

                    If blnAP30BAP30B66 Then
                        ' After the loop, `counter` holds the total, so this report shows the
                        ' item's progress as fully through its notices.
                        objProgress?.Report(New ProgressEventArgs(ProcessProgressValue(counter, Me.vNoticeCount),
                                      "Performing Appendix 30B 6.6 Analysis (" & .iNotice.ToString & ")"))
                        ' Section 6.6 runs once for the item notice against the country list, not
                        ' once per home notice.
                        Me.ap30b_66.Run(Me.lstCountries, New cNoticeData(.iNotice), Nothing, ct)
                        Me.ap30b_66.ClearCache()

                    End If

                    .processStateSC = IFIC_Processing.ItemTag.enumprocessState.Completed

                Else

                    .processStateSC = IFIC_Processing.ItemTag.enumprocessState.Ignored

                End If

            Else

                .processStateITU = IFIC_Processing.ItemTag.enumprocessState.Ignored
                .processStateSC = IFIC_Processing.ItemTag.enumprocessState.Ignored

            End If

        End With

    End Sub

    ''' <summary>
    ''' Raised by `api_res` for each No. 9.3 result. It records the result at summary, notice and
    ''' group level, flagging each level as Mandatory. Nothing is recorded unless a current item is
    ''' set.
    ''' </summary>
    Private Sub api_res_No9_3(sender As Object, e As Coordination.API_ResolutionOfDifficulties.ResultEventArgs) Handles api_res.No9_3

        If Me.curItemTag IsNot Nothing Then

            Dim prov As New Space_Coordination_Provision(Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_3)
            Dim flgSummary = SetupSummaryFlag(False, True, False)
            ' The country is passed as an empty string, so all No. 9.3 results for the admin and
            ' organisation merge into one summary item. Their frequencies go into the non-optional
            ' uplink or downlink set.
            AddToSummaryData(prov, "", e.freq, e.vBeam.EmissionDirection, False, flgSummary)

            Dim flgNotice = SetupNoticeFlag(False, True, False, False, False, False)

            ' The notice and group levels are skipped when the ID is missing, but the summary
            ' entry above is still added.
            If e.vNotice.NoticeID.HasValue Then

                AddToNoticeLevelData(prov, e.vNotice.NoticeID.Value, flgNotice)

            End If


            Dim flgGroup = SetupGroupFlag(False, True, False, False, False)

            ' `Average` returns MHz. Dividing by 1000 and flooring gives whole GHz, for example
            ' 11700 MHz becomes 11.
            Dim freq = CInt(Math.Floor(e.iGroup.ToFrequencies(True).Average(Frequency.enumType.MHz) / 1000)) 'Average works on MHz 

            If e.iGroup.GroupID.HasValue Then

                AddToGroupLevelData(prov, e.iBeam.Name, e.iBeam.EmissionDirection, e.iGroup.GroupID.Value, freq, flgGroup)

            End If


        End If

    End Sub

    ''' <summary>
    ''' Raised by `api_res` for each No. 9.5B result. It mirrors the No. 9.3 handler but flags every
    ''' level as optional. Passing True to `AddToSummaryData` puts the overlap into the optional
    ''' frequency sets.
    ''' </summary>
    Private Sub api_res_No9_5B(sender As Object, e As Coordination.API_ResolutionOfDifficulties.ResultEventArgs) Handles api_res.No9_5B

        If Me.curItemTag IsNot Nothing Then

            Dim prov As New Space_Coordination_Provision(Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_5B)
            Dim flgSummary = SetupSummaryFlag(False, False, True)
            AddToSummaryData(prov, "", e.freq, e.vBeam.EmissionDirection, True, flgSummary)

            Dim flgNotice = SetupNoticeFlag(False, False, False, False, False, True)

            If e.vNotice.NoticeID.HasValue Then

                AddToNoticeLevelData(prov, e.vNotice.NoticeID.Value, flgNotice)

            End If


            Dim flgGroup = SetupGroupFlag(False, False, False, False, True)

            ' The value is a whole number of GHz, as in the No. 9.3 handler, for example 3950 MHz
            ' becomes 3.
            Dim freq = CInt(Math.Floor(e.iGroup.ToFrequencies(True).Average(Frequency.enumType.MHz) / 1000)) 'Average works on MHz 

            If e.iGroup.GroupID.HasValue Then

                AddToGroupLevelData(prov, e.iBeam.Name, e.iBeam.EmissionDirection, e.iGroup.GroupID.Value, freq, flgGroup)

            End If


        End If


    End Sub

#End Region

#Region " Part IS "

    ''' <summary>
    ''' Handles a Part I-S item. The ITU branch builds only the summary from ITU coordination data.
    ''' The SC branch runs the Art. 11.28.1 resolution-of-difficulties check of every home notice
    ''' against the item notice. With the top-level option off, both states are Ignored.
    ''' </summary>
    Private Sub ProcessItemPartIS(ByVal objOptions As enumIFICOptions, ByVal objProgress As IProgress(Of ProgressEventArgs), ByVal ct As CancellationToken)

        With curItemTag

            If CheckOption(objOptions, OPTION_PARTIS, True) Then

                Dim blnITU = CheckOption(objOptions, OPTION_PARTIS_ITU, True)

                If blnITU Then

                    .processStateITU = IFIC_Processing.ItemTag.enumprocessState.InProcessing

                    .iNotice.PopulateITUCoordinationData(Nothing, ct)

                    ' Unlike section 6A, only summary data is built, and no country list is
                    ' passed.
                    .summaryITU = IFIC_Processing.SummaryData.ConstructFromITUData(.iNotice, Me.Admin, Me.SatelliteOrganisation, Nothing, Nothing)

                    .processStateITU = IFIC_Processing.ItemTag.enumprocessState.Completed

                Else

                    .processStateITU = IFIC_Processing.ItemTag.enumprocessState.Ignored

                End If

                'Phase 2 analysis for Art11.28.1

                blnITU = CheckOption(objOptions, OPTION_PARTIS_NTSC)

                If blnITU Then

                    .processStateSC = IFIC_Processing.ItemTag.enumprocessState.InProcessing

                    ' The item notice is populated once before the loop, while each home notice is
                    ' populated and unpopulated in turn.
                    .iNotice.PopulateNResolutionOfDifficulties(Nothing, ct)

                    Dim counter = 0

                    For n = 0 To Me.homeData.Count - 1

                        ' `curIndex` is set per entry so that results raised during `Run` are
                        ' keyed to the right entry.
                        Me.curIndex = n

                        For Each nt As FilingData.NoticeData In Me.homeData(n).Notices

                            ' Here every notice is analysed, so progress is reported for each one,
                            ' before its data is populated.
                            objProgress?.Report(New ProgressEventArgs(ProcessProgressValue(counter, Me.vNoticeCount),
                                                         "Performing Notification Resolution of Difficulties Analysis (" & .iNotice.ToString & " vs. " & nt.ToString & ")"))
                            nt.PopulateNResolutionOfDifficulties(Nothing, ct)

                            Me.art11_28_1.Run(nt, .iNotice, Nothing, ct)

                            nt.UnPopulateAllData()

                            counter += 1

                        Next

                    Next

                    .processStateSC = IFIC_Processing.ItemTag.enumprocessState.Completed

                Else

                    .processStateSC = IFIC_Processing.ItemTag.enumprocessState.Ignored

                End If

            Else

                .processStateITU = IFIC_Processing.ItemTag.enumprocessState.Ignored
                .processStateSC = IFIC_Processing.ItemTag.enumprocessState.Ignored

            End If

        End With

    End Sub

#End Region

#Region " Part IIS "

    ''' <summary>
    ''' Handles a Part II-S item. It runs only the ITU summary step. The SC state is always set to
    ''' NotProcessed, whatever the options.
    ''' </summary>
    Private Sub ProcessItemPartIIS(ByVal objOptions As enumIFICOptions, ByVal objProgress As IProgress(Of ProgressEventArgs), ByVal ct As CancellationToken)

        With curItemTag

            If CheckOption(objOptions, OPTION_PARTIIS, True) Then

                Dim blnITU = CheckOption(objOptions, OPTION_PARTIIS_ITU, True)

                If blnITU Then

                    .processStateITU = IFIC_Processing.ItemTag.enumprocessState.InProcessing

                    .iNotice.PopulateITUCoordinationData(Nothing, ct)

                    .summaryITU = IFIC_Processing.SummaryData.ConstructFromITUData(.iNotice, Me.Admin, Me.SatelliteOrganisation, Nothing, Nothing)

                    .processStateITU = IFIC_Processing.ItemTag.enumprocessState.Completed

                Else

                    .processStateITU = IFIC_Processing.ItemTag.enumprocessState.Ignored

                End If
            Else

                .processStateITU = IFIC_Processing.ItemTag.enumprocessState.Ignored

            End If

            ' This is set after the If block, so it overrides any earlier SC state regardless of
            ' which branch ran.
            .processStateSC = IFIC_Processing.ItemTag.enumprocessState.NotProcessed

        End With

    End Sub

#End Region

#Region " Part IIIS "

    ''' <summary>
    ''' Handles a Part III-S item. It is identical in shape to Part II-S: an optional ITU summary,
    ''' and the SC state fixed at NotProcessed.
    ''' </summary>
    Private Sub ProcessItemPartIIIS(ByVal objOptions As enumIFICOptions, ByVal objProgress As IProgress(Of ProgressEventArgs), ByVal ct As CancellationToken)

        With curItemTag

            If CheckOption(objOptions, OPTION_PARTIIIS, True) Then

                Dim blnITU = CheckOption(objOptions, OPTION_PARTIIIS_ITU, True)

                If blnITU Then

                    .processStateITU = IFIC_Processing.ItemTag.enumprocessState.InProcessing

                    .iNotice.PopulateITUCoordinationData(Nothing, ct)

                    .summaryITU = IFIC_Processing.SummaryData.ConstructFromITUData(.iNotice, Me.Admin, Me.SatelliteOrganisation, Nothing, Nothing)

                    .processStateITU = IFIC_Processing.ItemTag.enumprocessState.Completed

                Else

                    .processStateITU = IFIC_Processing.ItemTag.enumprocessState.Ignored

                End If

            Else

                .processStateITU = IFIC_Processing.ItemTag.enumprocessState.Ignored

            End If

            .processStateSC = IFIC_Processing.ItemTag.enumprocessState.NotProcessed

        End With

    End Sub

#End Region

#Region " Data management "

    ''' <summary>
    ''' Merges one result into the SC summary of the current item. It finds or creates the entry for
    ''' the provision, then the item for the admin, organisation and country. It unions the overlap
    ''' into the direction's mandatory or optional set and ORs in the flag. Repeated calls only grow
    ''' the frequency sets and flags, never shrinking them.
    ''' </summary>
    Private Sub AddToSummaryData(ByVal prov As Space_Coordination_Provision, ByVal Country As String, ByVal overlap As Frequencies, ByVal direction As FilingData.BeamData.typEmissionDirection, ByVal blnOptional As Boolean, ByVal flag As IFIC_Processing.SummaryData.Item.flagsCode)

        With curItemTag

            Dim data = IFIC_Processing.SummaryData.FindDataByProvision(prov, .summarySC)
            If data Is Nothing Then

                data = New IFIC_Processing.SummaryData(prov)
                ' The list is created lazily, on the first result for the item.
                If .summarySC Is Nothing Then .summarySC = New List(Of IFIC_Processing.SummaryData)
                .summarySC.Add(data)

            End If

            Dim item = data.FindItem(Admin, SatelliteOrganisation, Country)
            If item Is Nothing Then

                item = New IFIC_Processing.SummaryData.Item(Admin, SatelliteOrganisation, Country, False)
                data.Data.Add(item)

            End If

            ' Directions other than Uplink and Downlink add no frequencies, but the flag below is
            ' still merged.
            Select Case direction
                'update global frequencies only 
                Case FilingData.BeamData.typEmissionDirection.Uplink
                    If blnOptional Then item.OptionalFreqUp = item.OptionalFreqUp.Union(overlap) Else item.FreqUp = item.FreqUp.Union(overlap)

                Case FilingData.BeamData.typEmissionDirection.Downlink
                    If blnOptional Then item.OptionalFreqDn = item.OptionalFreqDn.Union(overlap) Else item.FreqDn = item.FreqDn.Union(overlap)

            End Select

            ' Flags are ORed, so an item hit first as Mandatory and later as Opt carries both
            ' bits.
            item.code = item.code Or flag

        End With

    End Sub

    ''' <summary>
    ''' Combines the booleans into a bit set. All False gives None, and (False, True, False) gives
    ''' Mandatory alone.
    ''' </summary>
    Private Function SetupSummaryFlag(ByVal blnForInformation As Boolean, ByVal blnMandatory As Boolean, ByVal blnOptional As Boolean) As IFIC_Processing.SummaryData.Item.flagsCode

        Dim flag = IFIC_Processing.SummaryData.Item.flagsCode.None

        If blnForInformation Then flag = flag Or IFIC_Processing.SummaryData.Item.flagsCode.ForInformation
        If blnMandatory Then flag = flag Or IFIC_Processing.SummaryData.Item.flagsCode.Mandatory
        If blnOptional Then flag = flag Or IFIC_Processing.SummaryData.Item.flagsCode.Opt

        Return flag

    End Function


    ''' <summary>
    ''' Finds or creates the notice-level entry for the provision, and within it the item keyed by
    ''' the current `curIndex` and notice ID. It then ORs in the flag. The same notice ID under
    ''' different home data entries gives separate items.
    ''' </summary>
    Private Sub AddToNoticeLevelData(ByVal prov As Space_Coordination_Provision, ByVal noticeID As Integer, ByVal flag As IFIC_Processing.NoticeLevelData.Item.flagsCode)

        With curItemTag

            Dim data = IFIC_Processing.NoticeLevelData.FindDataByProvision(prov, .noticeSC)
            If data Is Nothing Then

                data = New IFIC_Processing.NoticeLevelData(prov)
                If .noticeSC Is Nothing Then .noticeSC = New List(Of IFIC_Processing.NoticeLevelData)
                .noticeSC.Add(data)

            End If

            Dim item = data.FindItem(Me.curIndex, noticeID)
            If item Is Nothing Then

                ' The admin, organisation and index are captured only when the item is created.
                item = New IFIC_Processing.NoticeLevelData.Item(Admin, SatelliteOrganisation, noticeID, curIndex)
                data.Data.Add(item)

            End If

            item.code = item.code Or flag

        End With

    End Sub

    ''' <summary>
    ''' Each True argument adds one bit. For example, (False, True, False, False, False, False)
    ''' gives just Mandatory, as used for No. 9.3.
    ''' </summary>
    Private Function SetupNoticeFlag(ByVal blnForInformation As Boolean, ByVal blnMandatory As Boolean, ByVal blnCausing As Boolean, ByVal blnReceiving As Boolean, ByVal blnArc As Boolean, ByVal blnOptional As Boolean) As IFIC_Processing.NoticeLevelData.Item.flagsCode

        Dim flag = IFIC_Processing.NoticeLevelData.Item.flagsCode.None

        If blnForInformation Then flag = flag Or IFIC_Processing.NoticeLevelData.Item.flagsCode.ForInformation
        If blnMandatory Then flag = flag Or IFIC_Processing.NoticeLevelData.Item.flagsCode.Mandatory
        If blnCausing Then flag = flag Or IFIC_Processing.NoticeLevelData.Item.flagsCode.Causing
        If blnReceiving Then flag = flag Or IFIC_Processing.NoticeLevelData.Item.flagsCode.Receiving
        If blnArc Then flag = flag Or IFIC_Processing.NoticeLevelData.Item.flagsCode.Arc
        If blnOptional Then flag = flag Or IFIC_Processing.NoticeLevelData.Item.flagsCode.Opt

        Return flag

    End Function

    ''' <summary>
    ''' Finds or creates the group-level item keyed by admin, organisation and group ID, then ORs in
    ''' the flag. The beam name, direction and frequency are stored only when the item is first
    ''' created. Later results for the same group keep those first values.
    ''' </summary>
    Private Sub AddToGroupLevelData(ByVal prov As Space_Coordination_Provision, ByVal beamName As String, ByVal Direction As FilingData.BeamData.typEmissionDirection, ByVal groupID As Integer, ByVal freq As Integer, ByVal flag As IFIC_Processing.GroupLevelData.Item.flagsCode)

        With curItemTag

            Dim data = IFIC_Processing.GroupLevelData.FindDataByProvision(prov, .groupSC)
            If data Is Nothing Then

                data = New IFIC_Processing.GroupLevelData(prov)
                If .groupSC Is Nothing Then .groupSC = New List(Of IFIC_Processing.GroupLevelData)
                .groupSC.Add(data)

            End If

            Dim item = data.FindItem(Admin, SatelliteOrganisation, groupID)
            If item Is Nothing Then

                item = New IFIC_Processing.GroupLevelData.Item(Admin, SatelliteOrganisation, beamName, Direction, groupID, freq)
                data.Data.Add(item)

            End If

            item.code = item.code Or flag

        End With

    End Sub

    ''' <summary>
    ''' Builds the group flag set from the booleans in the same way as the summary and notice
    ''' versions. For example, (False, False, False, False, True) gives only Opt.
    ''' </summary>
    Private Function SetupGroupFlag(ByVal blnForInformation As Boolean, ByVal blnMandatory As Boolean, ByVal blnDToverT As Boolean, ByVal blnArc As Boolean, ByVal blnOptional As Boolean) As IFIC_Processing.GroupLevelData.Item.flagsCode

        Dim flag = IFIC_Processing.GroupLevelData.Item.flagsCode.None

        If blnForInformation Then flag = flag Or IFIC_Processing.GroupLevelData.Item.flagsCode.ForInformation
        If blnMandatory Then flag = flag Or IFIC_Processing.GroupLevelData.Item.flagsCode.Mandatory
        If blnDToverT Then flag = flag Or IFIC_Processing.GroupLevelData.Item.flagsCode.DToverT
        If blnArc Then flag = flag Or IFIC_Processing.GroupLevelData.Item.flagsCode.Arc
        If blnOptional Then flag = flag Or IFIC_Processing.GroupLevelData.Item.flagsCode.Opt

        Return flag

    End Function

    ''' <summary>
    ''' Records the AP30B degradation values for a notice under the frequency band implied by the
    ''' provision. Each non-null value replaces the stored one only when it is larger, so the item
    ''' keeps the maximum seen per field. Null arguments leave the stored value untouched.
    ''' </summary>
    Private Sub AddToAP30BNoticeLevelData(ByVal noticeID As Integer, ByVal prov As Space_Coordination_Provision, ByVal degDownTP As Single?, ByVal degDownGP As Single?, ByVal degUp As Single?, ByVal degAgg As Single?)

        With curItemTag

            If .ap30bnoticeSC Is Nothing Then .ap30bnoticeSC = New List(Of IFIC_Processing.AP30BNoticeLevelData)

            'find the suitable data 
            Dim freqBand = IFIC_Processing.AP30BNoticeLevelData.enumFreqBand.None

            ' Provisions ending in _1 map to C band and those ending in _2 map to Ku band. Any
            ' other provision keeps the band as None, and its data is filed under a None-band
            ' entry.
            Select Case prov.Data

                Case Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5A1_1, Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5A2_1, Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5A3_1,
                     Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5B1_1, Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5B2_1, Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5B3_1,
                     Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5C1_1, Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5C2_1, Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5C3_1

                    freqBand = IFIC_Processing.AP30BNoticeLevelData.enumFreqBand.CBand

                Case Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5A1_2, Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5A2_2, Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5A3_2,
                     Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5B1_2, Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5B2_2, Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5B3_2,
                     Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5C1_2, Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5C2_2, Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5C3_2

                    freqBand = IFIC_Processing.AP30BNoticeLevelData.enumFreqBand.KuBand


            End Select

            Dim data = IFIC_Processing.AP30BNoticeLevelData.FindDataByFreqBand(freqBand, .ap30bnoticeSC)
            If data Is Nothing Then

                data = New IFIC_Processing.AP30BNoticeLevelData(freqBand)
                .ap30bnoticeSC.Add(data)

            End If

            Dim item = data.FindItem(noticeID)

            If item Is Nothing Then

                item = New IFIC_Processing.AP30BNoticeLevelData.Item(noticeID)
                data.Data.Add(item)

            End If

            If degDownTP IsNot Nothing Then

                ' An example of the maximum rule: with 1.2 stored, an incoming 0.8 is ignored and
                ' an incoming 1.5 replaces it.
                If item.degDownTP Is Nothing OrElse item.degDownTP < degDownTP Then item.degDownTP = degDownTP

            End If

            If degDownGP IsNot Nothing Then

                If item.degDownGP Is Nothing OrElse item.degDownGP < degDownGP Then item.degDownGP = degDownGP

            End If

            If degUp IsNot Nothing Then

                If item.degUp Is Nothing OrElse item.degUp < degUp Then item.degUp = degUp

            End If

            If degAgg IsNot Nothing Then

                If item.degAgg Is Nothing OrElse item.degAgg < degAgg Then item.degAgg = degAgg

            End If

        End With

    End Sub

    ''' <summary>
    ''' Adds an SA group item for the current item. The SA data is a single object, created on the
    ''' first call with that call's provision. Later calls reuse it whatever `prov` they pass. A new
    ''' item is added only when the country is not already listed for the admin, organisation and
    ''' group ID.
    ''' </summary>
    Private Sub AddToSAGroupLevelData(ByVal prov As Space_Coordination_Provision, ByVal strCountry As String, ByVal beamName As String, ByVal Direction As FilingData.BeamData.typEmissionDirection, ByVal SANumber As Integer?, ByVal GroupID As Integer, ByVal freq As Integer)

        With curItemTag

            Dim data = .saDataSC

            If data Is Nothing Then

                data = New IFIC_Processing.SAGrouplevelData(prov)
                .saDataSC = data

            End If

            Dim resCountries As New List(Of String)

            ' `FindItem` fills `resCountries` with the countries already present for the group.
            ' That list, not the returned item, decides whether to add a new item.
            Dim item = data.FindItem(Admin, SatelliteOrganisation, GroupID, resCountries)
            If Not resCountries.Contains(strCountry) Then

                item = New IFIC_Processing.SAGrouplevelData.Item(Admin, SatelliteOrganisation, strCountry, beamName, Direction, SANumber, GroupID, freq)
                data.Data.Add(item)

            End If

        End With

    End Sub

    ''' <summary>
    ''' Returns overall progress as a percentage. The finished items' share of the whole is added to
    ''' this item's share, scaled by the fraction of its notices done. For example, with current
    ''' item 2 of 4 total, and counter 5 of 10, the result is 0.5 + 5/40 = 0.625, and `CInt` rounds
    ''' 62.5 to even, giving 62. A zero total or zero items gives 0 and avoids division by zero.
    ''' </summary>
    Private Function ProcessProgressValue(ByVal counter As Integer, ByVal items As Integer) As Integer

        Dim percent# = 0

        If Me.intTotalItemsInProcessing = 0 OrElse items = 0 Then

            percent = 0

        Else

            percent = CDbl(Me.intCurrentItemInProcessing) / CDbl(Me.intTotalItemsInProcessing)
            percent = percent + (CDbl(counter) / CDbl(items * Me.intTotalItemsInProcessing))


        End If

        Return CInt(percent * 100)

    End Function

    ''' <summary>
    ''' Resolves whether an option key is on. Full uses the control's default for the key. Minimal
    ''' returns only the `blnITU` argument, so keys checked without True are off. AsOptions uses the
    ''' template value when present, falling back to the default. Any other option type throws.
    ''' </summary>
    Private Function CheckOption(ByVal objOptions As enumIFICOptions, ByVal strKey As String, Optional blnITU As Boolean = False) As Boolean

        Select Case objOptions

            Case enumIFICOptions.Full

                Return ctrlIFICProcessingOptions.DefaultValue(strKey)

            Case enumIFICOptions.Minimal

                Return blnITU

            Case enumIFICOptions.AsOptions

                If Me.objInit.objData.Template.Options.ContainsKey(strKey) Then

                    Return Me.objInit.objData.Template.Options.Item(strKey)

                Else

                    Return ctrlIFICProcessingOptions.DefaultValue(strKey)

                End If


            Case Else

                Throw New Exception("Unknown option type")

        End Select

    End Function

#End Region

#Region " Error event handlers "

    ''' <summary>
    ''' Forwards `api_res` errors to the message list with their data rendered including children.
    ''' The message and warning handlers below do the same at their own severity.
    ''' </summary>
    Private Sub api_res_ErrorOccured(sender As Object, e As InterfaceDataEventArgs) Handles api_res.ErrorOccurred

        messages.AddItem(ctrlMessageList.ItemType.typError, e.strMessage, Nothing, e.Data.ToStringWithChildren())

    End Sub

    Private Sub api_res_MessageOccured(sender As Object, e As InterfaceDataEventArgs) Handles api_res.MessageOccurred

        messages.AddItem(ctrlMessageList.ItemType.typMessage, e.strMessage, Nothing, e.Data.ToStringWithChildren())

    End Sub

    Private Sub api_res_WarningOccured(sender As Object, e As InterfaceDataEventArgs) Handles api_res.WarningOccurred

        messages.AddItem(ctrlMessageList.ItemType.typWarning, e.strMessage, Nothing, e.Data.ToStringWithChildren())

    End Sub


#End Region

End Class
