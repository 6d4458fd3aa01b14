' Processes one IFIC list item from start to finish. ProcessItem gathers the interferer notice
' data and stores the tag in the shared curItemTag field. It then either sets a final state at
' once or picks a handler from the item's type text. Each handler sets two state pairs on
' curItemTag: ITU coordination (processStateITU) and the technical analyses (processStateSC).
' Before looping over every notice in homeData, a handler configures the shared analysis objects
' (api_res, ap5, ap30_a4, ap30a_a4, art9_52_1, art23_13B). Each home notice's data is loaded,
' analysed and unloaded in turn, so only one home notice is held in memory at a time.
Imports ZendaDor.IFIC_Processing.ItemTag
Imports ZendaDor.Coordination.Data

Partial Public Class frmIFICProcessing
    Inherits frmDock
    Implements frmDockInterface

#Region " ProcessItems - Logic Functions "

    ''' <summary>
    ''' Returns the processed tag for one list row. The row's subitem 4 names the item in progress
    ''' text, and subitem 8 holds the type that selects the handler. The tag goes into curItemTag
    ''' before any handler runs, because the handlers read and write that field and never the
    ''' parameter.
    ''' </summary>
    Private Function ProcessItem(objItem As ListViewItem, objItemTag As IFIC_Processing.ItemTag,
                                 objOptions As enumIFICOptions,
                                 objProgress As IProgress(Of Coordination.ProgressEventArgs),
                                 ct As Threading.CancellationToken) As IFIC_Processing.ItemTag

        ' The first progress report goes out before data retrieval, as step 0 of 1. Unlike the
        ' handler loops, this call uses objProgress directly, without the null-conditional
        ' operator.
        objProgress.Report(New Coordination.ProgressEventArgs(ProcessProgressValue(0, 1), "Retrieving data for " & objItem.SubItems(4).Text & "..."))
        Dim strError As String = ""

        ' strError is tested only after the two data checks below. So an item that finds no data,
        ' or no compatible data, ends as NotProcessed even if this call also produced error text.
        ConstructInterfererNoticeData(objItem, objItemTag, strError)
        curItemTag = objItemTag

        ' The checks run in a fixed order, and the first match wins. The administration-ignore
        ' option comes first, then the no-data and no-compatible-data tests, then the error text,
        ' and only then the dispatch. Only the dispatch branch clears the tag and runs analyses.
        If CheckOption(objOptions, OPTION_IGNOREADM, False) AndAlso MatchingAdmin(objItem) Then
            curItemTag.processStateITU = enumprocessState.Ignored
            curItemTag.processStateSC = enumprocessState.Ignored
        ElseIf curItemTag.FoundNoData() Then
            curItemTag.processStateITU = enumprocessState.NotProcessed
            curItemTag.processStateSC = enumprocessState.NotProcessed
        ElseIf curItemTag.FoundNoCompatibleData() Then
            curItemTag.processStateITU = enumprocessState.NotProcessed
            curItemTag.processStateSC = enumprocessState.NotProcessed
        ElseIf strError <> "" Then
            curItemTag.processStateITU = enumprocessState.HadError
            curItemTag.processStateSC = enumprocessState.HadError
            curItemTag.strError = strError
        Else
            ' Clear is called only on the dispatch path. Tags that end as Ignored, NotProcessed or
            ' HadError skip it.
            curItemTag.Clear()

            ' The type text is upper-cased first, so the match ignores case ("cr/c" picks the CR/C
            ' handler). Any type not listed leaves both states as NotProcessed, with no analysis
            ' run.
            Select Case objItem.SubItems(8).Text.ToUpper
                Case "API/A"
                    ProcessItemAPIA(objOptions, objProgress, ct)
                Case "API/B"
                    ProcessItemAPIB(objOptions, objProgress, ct)
                Case "CR/C"
                    ProcessItemCRC(objOptions, objProgress, ct)
                Case "CR/D"
                    ProcessItemCRD(objOptions, objProgress, ct)
                Case "CR/E"
                    ProcessItemCRE(objOptions, objProgress, ct)
                Case "CR/F"
                    ProcessItemCRF(objOptions, objProgress, ct)
                Case "AP30-30A/F/C"
                    ProcessItemAP3030AFC(objOptions, objProgress, ct)
                Case "AP30-30A/F/D"
                    ProcessItemAP3030AFD(objOptions, objProgress, ct)
                Case "AP30/E"
                    ProcessItemAP30E(objOptions, objProgress, ct)
                Case "AP30A/E"
                    ProcessItemAP30AE(objOptions, objProgress, ct)
                Case "AP30-30A/E"
                    ProcessItemAP3030AE(objOptions, objProgress, ct)
                Case "AP30B/A6A"
                    ProcessItemAP30BA6A(objOptions, objProgress, ct)
                Case "PART I-S"
                    ProcessItemPartIS(objOptions, objProgress, ct)
                Case "PART II-S"
                    ProcessItemPartIIS(objOptions, objProgress, ct)
                Case "PART III-S"
                    ProcessItemPartIIIS(objOptions, objProgress, ct)
                Case Else
                    curItemTag.processStateITU = enumprocessState.NotProcessed
                    curItemTag.processStateSC = enumprocessState.NotProcessed
            End Select

            ' After the handler finishes, all data loaded into the interferer notice is released.
            ' The guard skips this when the tag or its notice object is Nothing.
            If curItemTag IsNot Nothing AndAlso curItemTag.iNotice IsNot Nothing Then
                curItemTag.iNotice.UnPopulateAllData()
            End If
        End If

        ' This is the curItemTag field. It is the same object passed in as objItemTag, since none
        ' of the handlers shown here replace it.
        Return curItemTag
    End Function

    ''' <summary>
    ''' Handles API/A items. The master option and the ITU option are queried with True, while each
    ''' analysis flag is queried with False. Turning the master option off marks both states
    ''' Ignored. The resolution-of-difficulties part runs when either the NTSC or the STC flag is
    ''' set.
    ''' </summary>
    Private Sub ProcessItemAPIA(objOptions As enumIFICOptions,
                                objProgress As IProgress(Of Coordination.ProgressEventArgs),
                                ct As Threading.CancellationToken)

        With curItemTag
            If CheckOption(objOptions, OPTION_APIA, True) Then

                '#######################
                'ITU Coordination
                '#######################
                If CheckOption(objOptions, OPTION_APIA_ITU, True) Then
                    ' The state becomes InProcessing before the data is loaded. If a call below
                    ' throws or is cancelled, the state stays at InProcessing and never reaches
                    ' Completed.
                    .processStateITU = enumprocessState.InProcessing

                    .iNotice.PopulateITUCoordinationData(Nothing, ct)
                    ' Both ITU results are built from the data just loaded into the interferer
                    ' notice. For API/A no extra coordination provisions are passed, whereas API/B
                    ' passes ProvAPIB.
                    .summaryITU = IFIC_Processing.SummaryData.ConstructFromITUData(.iNotice, Admin,
                                                       SatelliteOrganisation, Nothing, Nothing)
                    .noticeITU = IFIC_Processing.NoticeLevelData.ConstructFromITUData(.iNotice, IFICNumber,
                                                      vNoticeIDs, Nothing)

                    .processStateITU = enumprocessState.Completed
                Else
                    .processStateITU = enumprocessState.Ignored
                End If
                '#################

                '#######################
                'API Resolution of Difficulties
                '#######################

                Dim bolNTSC As Boolean = CheckOption(objOptions, OPTION_APIA_NTSC, False)
                Dim bolSTC As Boolean = CheckOption(objOptions, OPTION_APIA_STC, False)
                ' The two visibility flags are the NEW and INCUMBENT options, and each is assigned
                ' below to the api_res property whose name carries the opposite party first.
                Dim bolIgnoreNEWVisibilityTest As Boolean = CheckOption(objOptions, OPTION_APIA_NTSC_44V, False)
                Dim bolIgnoreINCUMBENTVisibilityTest As Boolean = CheckOption(objOptions, OPTION_APIA_NTSC_44I, False)
                ' The SC state covers only the resolution-of-difficulties analysis, so it is
                ' Ignored when both the NTSC and STC flags are off.
                If bolNTSC OrElse bolSTC Then
                    .processStateSC = enumprocessState.InProcessing

                    ' api_res is a shared field reused for every item. Every setting is therefore
                    ' written again on each run, so values left by the previous item cannot carry
                    ' over.
                    api_res.Include9_3 = bolNTSC
                    api_res.Include9_5B = bolSTC
                    api_res.IgnoreIncumbent44NewNot = bolIgnoreNEWVisibilityTest
                    api_res.IgnoreNew44IncumbentNot = bolIgnoreINCUMBENTVisibilityTest
                    ' The interferer's data is loaded once, before the loop. Each home notice is
                    ' loaded and unloaded inside the loop.
                    .iNotice.PopulateAPIResolutionOfDifficulties(Nothing, ct)
                    ' The counter runs across all homeData groups, not per group. For example,
                    ' with groups of 3 and 2 notices, the fifth notice reports intCountRunning = 4
                    ' against vNoticeCount.
                    Dim intCountRunning As Integer = 0
                    For iHomeData As Integer = 0 To homeData.Count - 1
                        ' curIndex is set to the group index before that group's notices are
                        ' analysed, so the field follows the group in progress.
                        curIndex = iHomeData

                        For Each itmNotice As FilingData.NoticeData In homeData(iHomeData).Notices
                            ' The null-conditional call lets a Nothing progress object skip
                            ' reporting without an error.
                            objProgress?.Report(New Coordination.ProgressEventArgs(ProcessProgressValue(intCountRunning, vNoticeCount), "Performing API Resolution of Difficulties Analysis (" & .iNotice.ToString & " vs. " & itmNotice.ToString & ")"))
                            itmNotice.PopulateAPIResolutionOfDifficulties(Nothing, ct)
                            ' The home notice is passed first and the interferer notice second.
                            api_res.Run(itmNotice, .iNotice, Nothing, ct)
                            ' Each home notice's data is released right after its run, which keeps
                            ' only one home notice loaded at a time.
                            itmNotice.UnPopulateAllData()

                            intCountRunning += 1
                        Next
                    Next
                    ' Completed is reached only when the loop over every home notice finishes
                    ' without an exception.
                    .processStateSC = enumprocessState.Completed
                Else
                    .processStateSC = enumprocessState.Ignored
                End If
            Else
                .processStateITU = enumprocessState.Ignored
                .processStateSC = enumprocessState.Ignored
            End If
        End With
    End Sub

    ''' <summary>
    ''' Handles API/B items. It follows the same pattern as API/A, with three differences. The ITU
    ''' results receive the ProvAPIB provision list. The analysis flags are read from the
    ''' OPTION_APIA_* options. Only the NTSC analysis can run.
    ''' </summary>
    Private Sub ProcessItemAPIB(objOptions As enumIFICOptions,
                                objProgress As IProgress(Of Coordination.ProgressEventArgs),
                                ct As Threading.CancellationToken)

        With curItemTag
            If CheckOption(objOptions, OPTION_APIB, True) Then
                If CheckOption(objOptions, OPTION_APIB_ITU, True) Then
                    .processStateITU = enumprocessState.InProcessing

                    .iNotice.PopulateITUCoordinationData(Nothing, ct)
                    ' The same extra provision list is passed to both the summary and the
                    ' notice-level construction, so both results reflect the same provision set.
                    Dim lstExtraCoordinationData As List(Of Coordination.Space_Coordination_Provision) = Coordination.Space_Coordination_Provision.ProvAPIB()

                    .summaryITU = IFIC_Processing.SummaryData.ConstructFromITUData(.iNotice, Admin,
                                                       SatelliteOrganisation, Nothing, lstExtraCoordinationData)
                    .noticeITU = IFIC_Processing.NoticeLevelData.ConstructFromITUData(.iNotice, IFICNumber,
                                                      vNoticeIDs, lstExtraCoordinationData)

                    .processStateITU = enumprocessState.Completed
                Else
                    .processStateITU = enumprocessState.Ignored
                End If

                ' The NTSC and visibility flags are the same OPTION_APIA_* options that the API/A
                ' handler reads.
                Dim bolNTSC As Boolean = CheckOption(objOptions, OPTION_APIA_NTSC, False)
                Dim bolIgnoreNEWVisibilityTest As Boolean = CheckOption(objOptions, OPTION_APIA_NTSC_44V, False)
                Dim bolIgnoreINCUMBENTVisibilityTest As Boolean = CheckOption(objOptions, OPTION_APIA_NTSC_44I, False)
                If bolNTSC Then
                    .processStateSC = enumprocessState.InProcessing

                    api_res.Include9_3 = bolNTSC
                    ' Include9_5B is forced to False on the shared api_res. Otherwise a True value
                    ' left by an earlier API/A item would still apply here.
                    api_res.Include9_5B = False
                    api_res.IgnoreIncumbent44NewNot = bolIgnoreNEWVisibilityTest
                    api_res.IgnoreNew44IncumbentNot = bolIgnoreINCUMBENTVisibilityTest
                    .iNotice.PopulateAPIResolutionOfDifficulties(Nothing, ct)
                    Dim intCountRunning As Integer = 0
                    ' The loop is the same as in API/A. It counts notices across all groups, sets
                    ' curIndex per group, and loads and unloads each home notice around its run.
                    For iHomeData As Integer = 0 To homeData.Count - 1
                        curIndex = iHomeData
                        For Each itmNotice As FilingData.NoticeData In homeData(iHomeData).Notices
                            objProgress?.Report(New Coordination.ProgressEventArgs(ProcessProgressValue(intCountRunning, vNoticeCount), "Performing API Resolution of Difficulties Analysis (" & .iNotice.ToString & " vs. " & itmNotice.ToString & ")"))
                            itmNotice.PopulateAPIResolutionOfDifficulties(Nothing, ct)
                            api_res.Run(itmNotice, .iNotice, Nothing, ct)
                            itmNotice.UnPopulateAllData()

                            intCountRunning += 1
                        Next
                    Next

                    ' The SC state becomes Completed only once every home notice has been
                    ' analysed.
                    .processStateSC = enumprocessState.Completed
                Else
                    .processStateSC = enumprocessState.Ignored
                End If
            Else
                .processStateITU = enumprocessState.Ignored
                .processStateSC = enumprocessState.Ignored
            End If
        End With
    End Sub

    ''' <summary>
    ''' Handles CR/C items. The ITU part adds group-level data to the summary and notice-level
    ''' results, without extra provisions. The analysis part can run four analyses: Appendix 5,
    ''' Appendix 30/30A Annex 4, Article 23.13B and 9.52.1. Which ones run depends on the
    ''' interferer's and each home notice's plan and notice type.
    ''' </summary>
    Private Sub ProcessItemCRC(objOptions As enumIFICOptions,
                               objProgress As IProgress(Of Coordination.ProgressEventArgs),
                               ct As Threading.CancellationToken)

        With curItemTag
            If CheckOption(objOptions, OPTION_CRC, True) Then

                '#######################
                'ITU Coordination
                '#######################
                If CheckOption(objOptions, OPTION_CRC_ITU, True) Then
                    .processStateITU = enumprocessState.InProcessing

                    .iNotice.PopulateITUCoordinationData(Nothing, ct)
                    .summaryITU = IFIC_Processing.SummaryData.ConstructFromITUData(.iNotice, Admin,
                                                       SatelliteOrganisation, Nothing, Nothing)
                    .noticeITU = IFIC_Processing.NoticeLevelData.ConstructFromITUData(.iNotice, IFICNumber,
                                                      vNoticeIDs, Nothing)
                    .groupITU = IFIC_Processing.GroupLevelData.ConstructFromITUData(.iNotice, Admin,
                                                     SatelliteOrganisation, Nothing)

                    .processStateITU = enumprocessState.Completed
                Else
                    .processStateITU = enumprocessState.Ignored
                End If
                '#################

                '#######################
                'Articles 9, 11, and 13: Appendices 4, 5, and 6
                '#######################

                Dim bolAP5 As Boolean = CheckOption(objOptions, OPTION_CRC_AP5, False)
                ' The 9.41 flag only feeds ap5.Include9_7_Optional. It is not part of the test
                ' below, so setting it alone starts no analysis.
                Dim bolAP5_941 As Boolean = CheckOption(objOptions, OPTION_CRC_AP5_941, False)
                Dim bolAP30A_A4_1 As Boolean = CheckOption(objOptions, OPTION_CRC_AP3030AA4, False)
                Dim bolArt23_13B As Boolean = CheckOption(objOptions, OPTION_CRC_SA2313B, False)
                Dim bol9_52_1 As Boolean = CheckOption(objOptions, OPTION_CRC_952_1, False)
                ' The SC state is Ignored unless at least one of the four analysis flags is set.
                If bolAP5 OrElse bolAP30A_A4_1 OrElse bolArt23_13B OrElse bol9_52_1 Then
                    .processStateSC = enumprocessState.InProcessing

                    'Generate Appendix data as necessary
                    If bolAP5 Then .iNotice.PopulateAppendix5Data(Nothing, ct)
                    ' The interferer's data is loaded once for each enabled analysis, before the
                    ' loop over home notices.
                    If bolAP30A_A4_1 Then .iNotice.PopulateAppendix30_A_Annex1_4Data(Nothing, ct)
                    If bolArt23_13B Then .iNotice.PopulateArt21_13BData(Nothing, ct)
                    If bol9_52_1 Then .iNotice.Populate9_52_1(Nothing, ct)

                    ' A single wrapper of the interferer is built once and reused for every run.
                    ' Each home notice gets a fresh wrapper per run.
                    Dim cND As New cNoticeData(.iNotice)
                    Dim intCountRunning As Integer = 0
                    ' ap5 is shared with the CR/D handler, which turns the 9.7 variants off. Every
                    ' ap5 flag is therefore set again here, with all 9.7 variants on except the
                    ' optional one, which follows the 9.41 flag.
                    ap5.Include9_7 = True
                    ap5.Include9_12 = True
                    ap5.Include9_12A = True
                    ap5.Include9_13 = True
                    ap5.Include9_21A = True
                    ap5.Include9_21B = True
                    ap5.Include9_7_AP8 = True
                    ap5.Include9_7_Arc = True
                    ap5.Include9_7_FO = True
                    ap5.Include9_7Causing = True
                    ap5.Include9_7Receiving = True
                    ap5.Include9_7A = True
                    ap5.Include9_7B = True
                    ap5.Include9_7_Optional = bolAP5_941
                    ap5.UsePriority = True
                    ' Priority use is switched on for all three plan analysers, because any of
                    ' them may run in the loop below.
                    ap30_a4.UsePriority = True
                    ap30a_a4.UsePriority = True
                    For iHomeData As Integer = 0 To homeData.Count - 1
                        curIndex = iHomeData

                        For Each itmNotice As FilingData.NoticeData In homeData(iHomeData).Notices
                            ' The home notice's plan decides which analysis applies. Plan values
                            ' not listed are skipped, though still counted for progress.
                            Select Case itmNotice.PlanID
                                Case FilingData.NoticeData.typPlanID.AP30
                                    ' The Annex 4 analysis runs only when the interferer has no
                                    ' plan, both notices are RES49 type, and the Annex 4 flag is
                                    ' set. The home notice is loaded with Appendix 5 data before
                                    ' the run.
                                    If cND.PlanID = FilingData.NoticeData.typPlanID.None AndAlso itmNotice.NoticeType() = FilingData.NoticeData.typNoticeType.RES49 AndAlso cND.NoticeType = FilingData.NoticeData.typNoticeType.RES49 AndAlso bolAP30A_A4_1 Then
                                        itmNotice.PopulateAppendix5Data(Nothing, ct)
                                        objProgress?.Report(New Coordination.ProgressEventArgs(ProcessProgressValue(intCountRunning, vNoticeCount), "Performing Appendix 30 Annex 4 Analysis (" & .iNotice.ToString & " vs. " & itmNotice.ToString & ")"))
                                        ap30_a4.Run(New cNoticeData(itmNotice), cND, Nothing, ct)
                                        ' The analyser's cache is cleared after each pairing,
                                        ' before the home notice's data is released.
                                        ap30_a4.ClearCache()
                                        itmNotice.UnPopulateAllData()
                                    End If
                                Case FilingData.NoticeData.typPlanID.AP30A
                                    If cND.PlanID = FilingData.NoticeData.typPlanID.None AndAlso itmNotice.NoticeType() = FilingData.NoticeData.typNoticeType.RES49 AndAlso cND.NoticeType = FilingData.NoticeData.typNoticeType.RES49 AndAlso bolAP30A_A4_1 Then
                                        itmNotice.PopulateAppendix5Data(Nothing, ct)
                                        objProgress?.Report(New Coordination.ProgressEventArgs(ProcessProgressValue(intCountRunning, vNoticeCount), "Performing Appendix 30A Annex 4 Analysis (" & .iNotice.ToString & " vs. " & itmNotice.ToString & ")"))
                                        ap30a_a4.Run(New cNoticeData(itmNotice), cND, Nothing, ct)
                                        ap30a_a4.ClearCache()
                                        itmNotice.UnPopulateAllData()
                                    End If
                                ' A home notice under this plan is checked against both annexes in
                                ' turn. Both runs share one data load and one progress count.
                                Case FilingData.NoticeData.typPlanID.AP30_A_R2
                                    If cND.PlanID = FilingData.NoticeData.typPlanID.None AndAlso itmNotice.NoticeType() = FilingData.NoticeData.typNoticeType.RES49 AndAlso cND.NoticeType = FilingData.NoticeData.typNoticeType.RES49 AndAlso bolAP30A_A4_1 Then
                                        itmNotice.PopulateAppendix5Data(Nothing, ct)

                                        objProgress?.Report(New Coordination.ProgressEventArgs(ProcessProgressValue(intCountRunning, vNoticeCount), "Performing Appendix 30 Annex 4 Analysis (" & .iNotice.ToString & " vs. " & itmNotice.ToString & ")"))
                                        ap30_a4.Run(New cNoticeData(itmNotice), cND, Nothing, ct)
                                        ap30_a4.ClearCache()

                                        objProgress?.Report(New Coordination.ProgressEventArgs(ProcessProgressValue(intCountRunning, vNoticeCount), "Performing Appendix 30A Annex 4 Analysis (" & .iNotice.ToString & " vs. " & itmNotice.ToString & ")"))
                                        ap30a_a4.Run(New cNoticeData(itmNotice), cND, Nothing, ct)
                                        ap30a_a4.ClearCache()
                                        itmNotice.UnPopulateAllData()
                                    End If
                                ' For a home notice with no plan, Appendix 5 and 9.52.1 each run
                                ' only if their own flag is set. Both may run against the same
                                ' loaded notice.
                                Case FilingData.NoticeData.typPlanID.None
                                    If bolAP5 Then
                                        itmNotice.PopulateAppendix5Data(Nothing, ct)
                                        objProgress?.Report(New Coordination.ProgressEventArgs(ProcessProgressValue(intCountRunning, vNoticeCount), "Performing Appendix 5 Analysis (" & .iNotice.ToString & " vs. " & itmNotice.ToString & ")"))
                                        ap5.Run(New cNoticeData(itmNotice), cND, Nothing, ct)
                                        ap5.ClearCache()
                                    End If

                                    If bol9_52_1 Then
                                        itmNotice.Populate9_52_1(Nothing, ct)
                                        objProgress?.Report(New Coordination.ProgressEventArgs(ProcessProgressValue(intCountRunning, vNoticeCount), "Performing 9.52.1 Analysis (" & .iNotice.ToString & " vs. " & itmNotice.ToString & ")"))
                                        ' The 9.52.1 analyser is given the raw notice objects, not
                                        ' cNoticeData wrappers, with the home notice first.
                                        art9_52_1.Run(itmNotice, .iNotice, Nothing, ct)
                                    End If

                                    ' Data is released only when one of the two analyses loaded
                                    ' it. When both flags are off, nothing was loaded for this
                                    ' notice.
                                    If bolAP5 OrElse bol9_52_1 Then itmNotice.UnPopulateAllData()
                            End Select

                            ' The counter advances for every home notice, including skipped ones,
                            ' so progress moves evenly across vNoticeCount.
                            intCountRunning += 1
                        Next
                    Next

                    ' Article 23.13B runs once, after the loop, for RES49 interferers only. It
                    ' works on lstCountries rather than on home notices. Its progress report uses
                    ' the final count, which equals the number of home notices visited.
                    If cND.NoticeType = FilingData.NoticeData.typNoticeType.RES49 AndAlso bolArt23_13B Then
                        objProgress?.Report(New Coordination.ProgressEventArgs(ProcessProgressValue(intCountRunning, vNoticeCount), "Performing Article 23.13B Analysis (" & .iNotice.ToString & ")"))
                        art23_13B.Run(lstCountries, New cNoticeData(.iNotice), Nothing, ct)
                        art23_13B.ClearCache()
                    End If

                    ' The SC state becomes Completed once the loop and the optional Article 23.13B
                    ' run both finish.
                    .processStateSC = enumprocessState.Completed
                Else
                    .processStateSC = enumprocessState.Ignored
                End If
            Else
                .processStateITU = enumprocessState.Ignored
                .processStateSC = enumprocessState.Ignored
            End If
        End With
    End Sub

    ''' <summary>
    ''' Handles CR/D items. ITU results, including group-level data, are built with the ProvCRD
    ''' provision list. The only analysis is Appendix 5, with every 9.7 variant turned off.
    ''' </summary>
    Private Sub ProcessItemCRD(objOptions As enumIFICOptions,
                               objProgress As IProgress(Of Coordination.ProgressEventArgs),
                               ct As Threading.CancellationToken)

        With curItemTag
            If CheckOption(objOptions, OPTION_CRD, True) Then
                If CheckOption(objOptions, OPTION_CRD_ITU, True) Then
                    .processStateITU = enumprocessState.InProcessing

                    .iNotice.PopulateITUCoordinationData(Nothing, ct)
                    ' The CR/D provision list is passed to all three ITU constructions, unlike
                    ' CR/C, which passes none.
                    Dim lstExtraCoordinationData As List(Of Coordination.Space_Coordination_Provision) = Coordination.Space_Coordination_Provision.ProvCRD()

                    .summaryITU = IFIC_Processing.SummaryData.ConstructFromITUData(.iNotice, Admin,
                                                       SatelliteOrganisation, Nothing, lstExtraCoordinationData)
                    .noticeITU = IFIC_Processing.NoticeLevelData.ConstructFromITUData(.iNotice, IFICNumber,
                                                      vNoticeIDs, lstExtraCoordinationData)
                    .groupITU = IFIC_Processing.GroupLevelData.ConstructFromITUData(.iNotice, Admin,
                                                     SatelliteOrganisation, lstExtraCoordinationData)

                    .processStateITU = enumprocessState.Completed
                Else
                    .processStateITU = enumprocessState.Ignored
                End If

                '#######################
                'Appendix 5
                '#######################
                Dim bolAP5 As Boolean = CheckOption(objOptions, OPTION_CRD_AP5, False)
                ' The SC state depends only on the Appendix 5 flag, so with it off no home notice
                ' is visited.
                If bolAP5 Then
                    .processStateSC = enumprocessState.InProcessing

                    ' The interferer's Appendix 5 data is loaded only when the Appendix 5 flag is
                    ' set. In CR/C it is loaded only under the same condition.
                    .iNotice.PopulateAppendix5Data(Nothing, ct)
                    Dim cND As New cNoticeData(.iNotice)
                    Dim intCountRunning As Integer = 0
                    ' Every ap5 flag is written because the object is shared with CR/C. Here the
                    ' 9.7 family, including the optional variant, is turned off, leaving 9.12,
                    ' 9.12A, 9.13, 9.21A and 9.21B.
                    ap5.Include9_7 = False
                    ap5.Include9_12 = True
                    ap5.Include9_12A = True
                    ap5.Include9_13 = True
                    ap5.Include9_21A = True
                    ap5.Include9_21B = True
                    ap5.Include9_7_AP8 = False
                    ap5.Include9_7_Arc = False
                    ap5.Include9_7_FO = False
                    ap5.Include9_7Causing = False
                    ap5.Include9_7Receiving = False
                    ap5.Include9_7A = False
                    ap5.Include9_7B = False
                    ap5.Include9_7_Optional = False
                    ap5.UsePriority = True
                    For iHomeData As Integer = 0 To homeData.Count - 1
                        curIndex = iHomeData

                        For Each itmNotice As FilingData.NoticeData In homeData(iHomeData).Notices
                            ' Only home notices with no plan are analysed. Notices under any plan
                            ' fall through the Select without a run, but the counter still
                            ' advances.
                            Select Case itmNotice.PlanID
                                Case FilingData.NoticeData.typPlanID.None
                                    itmNotice.PopulateAppendix5Data(Nothing, ct)
                                    objProgress?.Report(New Coordination.ProgressEventArgs(ProcessProgressValue(intCountRunning, vNoticeCount), "Performing Appendix 5 Analysis (" & .iNotice.ToString & " vs. " & itmNotice.ToString & ")"))
                                    ' The analyser's cache is cleared after each pairing, and the
                                    ' home notice's data is released before the next notice.
                                    ap5.Run(New cNoticeData(itmNotice), cND, Nothing, ct)
                                    ap5.ClearCache()
                                    itmNotice.UnPopulateAllData()
                            End Select

                            intCountRunning += 1
                        Next
                    Next

                    ' The SC state becomes Completed only after all groups and notices are
                    ' visited.
                    .processStateSC = enumprocessState.Completed
                Else
                    .processStateSC = enumprocessState.Ignored
                End If
            Else
                ' With the CR/D master option off, neither ITU coordination nor Appendix 5 runs,
                ' and both states are Ignored.
                .processStateITU = enumprocessState.Ignored
                .processStateSC = enumprocessState.Ignored
            End If
        End With
    End Sub

#End Region
End Class
