' These routines make up part of the IFIC processing form, one per item category, and each works
' on the shared curItemTag. A master option gates the whole item. An ITU option then loads ITU
' coordination data into the item's notice and builds summary, notice-level and group-level
' results. Further analysis options compare the item's notice against every notice in homeData
' using form-level engines (ap5, ap30_a4, ap30a_a4, ap30_a1, ap30a_a1, art23_13B). processStateITU
' and processStateSC go to InProcessing before work and to Completed after it, or to Ignored when
' their options are off.
Imports System.Threading
Imports ZendaDor.Coordination

Partial Public Class frmIFICProcessing
	Inherits frmDock

	''' <summary>
	''' Handles a CR/E item. The ITU half uses the CR/E provision list, and the second half runs
	''' only the Appendix 5 analysis, limited to the 9.7 checks.
	''' </summary>
	Private Sub ProcessItemCRE(objOptions As enumIFICOptions, objProgress As IProgress(Of Coordination.ProgressEventArgs), ct As CancellationToken)
		' Every member starting with a dot refers to curItemTag, the item currently being
		' processed.
		With curItemTag
			If CheckOption(objOptions, OPTION_CRE, True) Then
				If CheckOption(objOptions, OPTION_CRE_ITU, True) Then
					' The state becomes Completed only after all three results are built, so an
					' exception or cancellation part way through leaves it at InProcessing.
					.processStateITU = IFIC_Processing.ItemTag.enumprocessState.InProcessing

					' The Construct calls below read from .iNotice, so its ITU coordination data
					' must be loaded first.
					.iNotice.PopulateITUCoordinationData(Nothing, ct)

					Dim lstProv As List(Of Coordination.Space_Coordination_Provision)
					' Filters all three ITU results to the CR/E provisions. Most other routines
					' pass Nothing here, and only the AP30/30A F/D routine uses its own list.
					lstProv = Coordination.Space_Coordination_Provision.ProvCRE

					.summaryITU = IFIC_Processing.SummaryData.ConstructFromITUData(.iNotice, Me.Admin, Me.SatelliteOrganisation, Nothing, lstProv)
					' The second argument is Nothing here, whereas the CR/F routine passes
					' IFICNumber.
					.noticeITU = IFIC_Processing.NoticeLevelData.ConstructFromITUData(.iNotice, Nothing, vNoticeIDs, lstProv)
					.groupITU = IFIC_Processing.GroupLevelData.ConstructFromITUData(.iNotice, Me.Admin, Me.SatelliteOrganisation, lstProv)

					.processStateITU = IFIC_Processing.ItemTag.enumprocessState.Completed
				Else
					.processStateITU = IFIC_Processing.ItemTag.enumprocessState.Ignored
				End If

				' Unlike the master and ITU options, this analysis option is checked with False as
				' the third argument, as are all analysis options in these routines.
				If CheckOption(objOptions, OPTION_CRE_941, False) Then
					.processStateSC = IFIC_Processing.ItemTag.enumprocessState.InProcessing

					' The item notice's Appendix 5 data is loaded before Ntc is built from it, and
					' that single Ntc is passed as the second argument of every Run in the loop.
					.iNotice.PopulateAppendix5Data(Nothing, ct)
					Dim Ntc As New Coordination.Data.cNoticeData(.iNotice)

					' i counts every home notice visited, including the skipped plan types, so
					' progress keeps advancing. For example, the third notice visited reports
					' ProcessProgressValue(2, vNoticeCount).
					Dim i As Integer = 0

					' ap5 is a shared form field, so every flag is set explicitly here. CR/E
					' enables only 9.7 with causing, receiving and optional, plus priority, while
					' the CR/F and AP30/30A F/C routines enable all 9.x checks except 9.7A, 9.7B
					' and optional.
					ap5.Include9_7 = True
					ap5.Include9_12 = False
					ap5.Include9_12A = False
					ap5.Include9_13 = False
					ap5.Include9_21A = False
					ap5.Include9_21B = False
					ap5.Include9_7_AP8 = False
					ap5.Include9_7_Arc = False
					ap5.Include9_7Causing = True
					ap5.Include9_7Receiving = True
					ap5.Include9_7A = False
					ap5.Include9_7B = False
					ap5.Include9_7_Optional = True
					ap5.UsePriority = True

					For j As Integer = 0 To homeData.Count - 1
						' curIndex tracks which homeData entry is being scanned and keeps the last
						' index after the loop.
						curIndex = j
						For Each objNotice As FilingData.NoticeData In homeData(j).Notices
							' Only home notices without a plan (PlanID None) get Appendix 5
							' analysis. AP30, AP30A, AP30_A_R2 and any other plan fall through
							' with no action.
							Select Case objNotice.PlanID
								Case FilingData.NoticeData.typPlanID.None
									objNotice.PopulateAppendix5Data(Nothing, ct)


									If objProgress IsNot Nothing Then objProgress.Report(New Coordination.ProgressEventArgs(ProcessProgressValue(i, vNoticeCount), "Performing Appendix 5 Analysis (" & .iNotice.ToString & " vs. " & objNotice.ToString & ")"))

									' Tag is assigned only in this routine, and the other routines
									' leave whatever value ap5 already holds.
									ap5.Tag = "CR/E"
									' Each comparison is bracketed: the home notice's data is
									' loaded just before Run, the engine cache is cleared
									' afterwards, and UnPopulateAllData releases the notice's
									' loaded data.
									ap5.Run(New Coordination.Data.cNoticeData(objNotice), Ntc, Nothing, ct)
									ap5.ClearCache()

									objNotice.UnPopulateAllData()
								Case FilingData.NoticeData.typPlanID.AP30, FilingData.NoticeData.typPlanID.AP30A, FilingData.NoticeData.typPlanID.AP30_A_R2
								Case Else
							End Select

							i += 1
						Next
					Next


					.processStateSC = IFIC_Processing.ItemTag.enumprocessState.Completed
				Else
					.processStateSC = IFIC_Processing.ItemTag.enumprocessState.Ignored
				End If
			Else
				' With the master option off, neither half runs and both are marked Ignored.
				.processStateITU = IFIC_Processing.ItemTag.enumprocessState.Ignored
				.processStateSC = IFIC_Processing.ItemTag.enumprocessState.Ignored
			End If
		End With
	End Sub

	''' <summary>
	''' Handles a CR/F item. The ITU half has no provision filter, and the second half can run
	''' Appendix 5 against home notices and/or a one-off Article 23.13B analysis.
	''' </summary>
	Private Sub ProcessItemCRF(objOptions As enumIFICOptions, objProgress As IProgress(Of Coordination.ProgressEventArgs), ct As CancellationToken)
		With curItemTag
			If CheckOption(objOptions, OPTION_CRF, True) Then
				If CheckOption(objOptions, OPTION_CRF_ITU, True) Then
					.processStateITU = IFIC_Processing.ItemTag.enumprocessState.InProcessing

					.iNotice.PopulateITUCoordinationData(Nothing, ct)

					' Nothing for the provision list means the results are not limited to a
					' provision subset, in contrast to CR/E.
					.summaryITU = IFIC_Processing.SummaryData.ConstructFromITUData(.iNotice, Me.Admin, Me.SatelliteOrganisation, Nothing, Nothing)
					.noticeITU = IFIC_Processing.NoticeLevelData.ConstructFromITUData(.iNotice, IFICNumber, vNoticeIDs, Nothing)
					.groupITU = IFIC_Processing.GroupLevelData.ConstructFromITUData(.iNotice, Me.Admin, Me.SatelliteOrganisation, Nothing)

					.processStateITU = IFIC_Processing.ItemTag.enumprocessState.Completed
				Else
					.processStateITU = IFIC_Processing.ItemTag.enumprocessState.Ignored
				End If

				' Either option alone switches the second half on, and each option loads only the
				' item data its own analysis needs.
				Dim bolAP5 As Boolean = CheckOption(objOptions, OPTION_CRF_AP5, False)
				Dim boo2313b As Boolean = CheckOption(objOptions, OPTION_CRF_SA2313B, False)

				If bolAP5 OrElse boo2313b Then
					.processStateSC = IFIC_Processing.ItemTag.enumprocessState.InProcessing

					If bolAP5 Then .iNotice.PopulateAppendix5Data(Nothing, ct)
					If boo2313b Then .iNotice.PopulateArt21_13BData(Nothing, ct)

					Dim Ntc As New Coordination.Data.cNoticeData(.iNotice)

					Dim i As Integer = 0

					' All 9.x checks are enabled except 9.7A, 9.7B and optional, and priority is
					' applied.
					ap5.Include9_7 = True
					ap5.Include9_12 = True
					ap5.Include9_12A = True
					ap5.Include9_13 = True
					ap5.Include9_21A = True
					ap5.Include9_21B = True
					ap5.Include9_7_AP8 = True
					ap5.Include9_7_Arc = True
					ap5.Include9_7Causing = True
					ap5.Include9_7Receiving = True
					ap5.Include9_7A = False
					ap5.Include9_7B = False
					ap5.Include9_7_Optional = False
					ap5.UsePriority = True
					ap30_a4.UsePriority = True
					ap30a_a4.UsePriority = True

					For j As Integer = 0 To homeData.Count - 1
						curIndex = j
						For Each objNotice As FilingData.NoticeData In homeData(j).Notices
							Select Case objNotice.PlanID
								Case FilingData.NoticeData.typPlanID.None
									' With only the 23.13B option set, the loop still walks every
									' notice and advances i but runs nothing, so i ends equal to
									' the number of notices visited.
									If bolAP5 Then
										objNotice.PopulateAppendix5Data(Nothing, ct)

										If objProgress IsNot Nothing Then objProgress.Report(New Coordination.ProgressEventArgs(ProcessProgressValue(i, vNoticeCount), "Performing Appendix 5 Analysis (" & .iNotice.ToString & " vs. " & objNotice.ToString & ")"))

										ap5.Run(New Coordination.Data.cNoticeData(objNotice), Ntc, Nothing, ct)
										ap5.ClearCache()

										objNotice.UnPopulateAllData()
									End If
								Case FilingData.NoticeData.typPlanID.AP30, FilingData.NoticeData.typPlanID.AP30A, FilingData.NoticeData.typPlanID.AP30_A_R2
								Case Else
							End Select

							i += 1
						Next
					Next

					' Article 23.13B runs once after the loop, against lstCountries rather than
					' the home notices. Its progress uses the final i, for example
					' ProcessProgressValue(40, vNoticeCount) after 40 notices.
					If boo2313b Then
						If objProgress IsNot Nothing Then objProgress.Report(New Coordination.ProgressEventArgs(ProcessProgressValue(i, vNoticeCount), "Performing Article 23.13B Analysis (" & .iNotice.ToString & ")"))

						art23_13B.Run(lstCountries, New Coordination.Data.cNoticeData(.iNotice), Nothing, ct)
						art23_13B.ClearCache()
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
	''' Handles an AP30/30A F/C item. The ITU half has no provision filter. The second half
	''' dispatches each home notice by plan: Appendix 30 Annex 4, Appendix 30A Annex 4, or Appendix
	''' 5.
	''' </summary>
	Private Sub ProcessItemAP3030AFC(objOptions As enumIFICOptions, objProgress As IProgress(Of Coordination.ProgressEventArgs), ct As CancellationToken)
		With curItemTag
			If CheckOption(objOptions, OPTION_AP3030AFC, True) Then
				If CheckOption(objOptions, OPTION_AP3030AFC_ITU, True) Then
					.processStateITU = IFIC_Processing.ItemTag.enumprocessState.InProcessing

					.iNotice.PopulateITUCoordinationData(Nothing, ct)

					.summaryITU = IFIC_Processing.SummaryData.ConstructFromITUData(.iNotice, Me.Admin, Me.SatelliteOrganisation, Nothing, Nothing)
					.noticeITU = IFIC_Processing.NoticeLevelData.ConstructFromITUData(.iNotice, Nothing, vNoticeIDs, Nothing)
					.groupITU = IFIC_Processing.GroupLevelData.ConstructFromITUData(.iNotice, Me.Admin, Me.SatelliteOrganisation, Nothing)

					.processStateITU = IFIC_Processing.ItemTag.enumprocessState.Completed
				Else
					.processStateITU = IFIC_Processing.ItemTag.enumprocessState.Ignored
				End If

				Dim bolAP5 As Boolean = CheckOption(objOptions, OPTION_AP3030AFC_AP5, False)
				Dim bool304A4 As Boolean = CheckOption(objOptions, OPTION_AP3030AFC_AP3030AA4, False)

				If bolAP5 OrElse bool304A4 Then
					.processStateSC = IFIC_Processing.ItemTag.enumprocessState.InProcessing

					If bolAP5 Then .iNotice.PopulateAppendix5Data(Nothing, ct)
					' Annex 1/4 data is loaded on the item notice only when the Annex 4 option is
					' set.
					If bool304A4 Then .iNotice.PopulateAppendix30_A_Annex1_4Data(Nothing, ct)

					Dim Ntc As New Coordination.Data.cNoticeData(.iNotice)

					Dim i As Integer = 0

					ap5.Include9_7 = True
					ap5.Include9_12 = True
					ap5.Include9_12A = True
					ap5.Include9_13 = True
					ap5.Include9_21A = True
					ap5.Include9_21B = True
					ap5.Include9_7_AP8 = True
					ap5.Include9_7_Arc = True
					ap5.Include9_7Causing = True
					ap5.Include9_7Receiving = True
					ap5.Include9_7A = False
					ap5.Include9_7B = False
					ap5.Include9_7_Optional = False
					ap5.UsePriority = True

					' Both Annex 4 engines get priority enabled before the loop, whichever of them
					' ends up running.
					ap30_a4.UsePriority = True
					ap30a_a4.UsePriority = True

					For j As Integer = 0 To homeData.Count - 1
						curIndex = j
						For Each objNotice As FilingData.NoticeData In homeData(j).Notices
							Select Case objNotice.PlanID
								' AP30 and AP30_A_R2 home notices go to ap30_a4 only when all
								' three conditions hold: the item notice has no plan, the home
								' notice is of type AP30, and the item notice is a
								' SpaceStationList. Otherwise they are skipped but still counted
								' in i.
								Case FilingData.NoticeData.typPlanID.AP30, FilingData.NoticeData.typPlanID.AP30_A_R2
									If Ntc.PlanID = FilingData.NoticeData.typPlanID.None AndAlso
										objNotice.NoticeType = FilingData.NoticeData.typNoticeType.AP30 AndAlso
										Ntc.NoticeType = FilingData.NoticeData.typNoticeType.SpaceStationList Then
										If bool304A4 Then
											objNotice.PopulateAppendix5Data(Nothing, ct)

											If objProgress IsNot Nothing Then objProgress.Report(New Coordination.ProgressEventArgs(ProcessProgressValue(i, vNoticeCount), "Performing Appendix 30 Annex 4 Analysis (" & .iNotice.ToString & " vs. " & objNotice.ToString & ")"))

											ap30_a4.Run(New Coordination.Data.cNoticeData(objNotice), Ntc, Nothing, ct)
											ap30_a4.ClearCache()

											objNotice.UnPopulateAllData()
										End If
									End If
								' AP30A home notices go to ap30a_a4 with no notice-type check,
								' provided the Annex 4 option is set.
								Case FilingData.NoticeData.typPlanID.AP30A
									If bool304A4 Then
										objNotice.PopulateAppendix5Data(Nothing, ct)

										If objProgress IsNot Nothing Then objProgress.Report(New Coordination.ProgressEventArgs(ProcessProgressValue(i, vNoticeCount), "Performing Appendix 30A Annex 4 Analysis (" & .iNotice.ToString & " vs. " & objNotice.ToString & ")"))

										ap30a_a4.Run(New Coordination.Data.cNoticeData(objNotice), Ntc, Nothing, ct)
										ap30a_a4.ClearCache()

										objNotice.UnPopulateAllData()
									End If
								' Home notices without a plan take the Appendix 5 path, gated by
								' its own option, exactly as in CR/F.
								Case FilingData.NoticeData.typPlanID.None
									If bolAP5 Then
										objNotice.PopulateAppendix5Data(Nothing, ct)

										If objProgress IsNot Nothing Then objProgress.Report(New Coordination.ProgressEventArgs(ProcessProgressValue(i, vNoticeCount), "Performing Appendix 5 Analysis (" & .iNotice.ToString & " vs. " & objNotice.ToString & ")"))

										ap5.Run(New Coordination.Data.cNoticeData(objNotice), Ntc, Nothing, ct)
										ap5.ClearCache()

										objNotice.UnPopulateAllData()
									End If
								Case Else
							End Select

							i += 1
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

	''' <summary>
	''' Handles an AP30/30A F/D item, which has only an ITU half, filtered to the AP30/30A F/D
	''' provision list. No analysis runs here.
	''' </summary>
	Private Sub ProcessItemAP3030AFD(objOptions As enumIFICOptions, objProgress As IProgress(Of Coordination.ProgressEventArgs), ct As CancellationToken)
		With curItemTag
			If CheckOption(objOptions, OPTION_AP3030AFD, True) Then
				If CheckOption(objOptions, OPTION_AP3030AFD_ITU, True) Then
					.processStateITU = IFIC_Processing.ItemTag.enumprocessState.InProcessing

					.iNotice.PopulateITUCoordinationData(Nothing, ct)

					Dim lstProv As List(Of Coordination.Space_Coordination_Provision)
					lstProv = Coordination.Space_Coordination_Provision.ProvAP30_30AFD

					.summaryITU = IFIC_Processing.SummaryData.ConstructFromITUData(.iNotice, Me.Admin, Me.SatelliteOrganisation, Nothing, lstProv)
					.noticeITU = IFIC_Processing.NoticeLevelData.ConstructFromITUData(.iNotice, Nothing, vNoticeIDs, lstProv)
					.groupITU = IFIC_Processing.GroupLevelData.ConstructFromITUData(.iNotice, Me.Admin, Me.SatelliteOrganisation, lstProv)

					.processStateITU = IFIC_Processing.ItemTag.enumprocessState.Completed
				Else
					.processStateITU = IFIC_Processing.ItemTag.enumprocessState.Ignored
				End If
			Else
				' When the master option is off, only the ITU state is set to Ignored, since the
				' other state is set unconditionally below.
				.processStateITU = IFIC_Processing.ItemTag.enumprocessState.Ignored
			End If

			' processStateSC is always NotProcessed here, whatever the options, whereas the other
			' routines use Ignored when an analysis is switched off.
			.processStateSC = IFIC_Processing.ItemTag.enumprocessState.NotProcessed
		End With
	End Sub

	''' <summary>
	''' Handles an AP30 E item. The ITU half adds SPS notice-level data, and the second half can run
	''' Appendix 30 Annex 1 against home notices and/or Article 23.13B.
	''' </summary>
	Private Sub ProcessItemAP30E(objOptions As enumIFICOptions, objProgress As IProgress(Of Coordination.ProgressEventArgs), ct As CancellationToken)
		With curItemTag
			If CheckOption(objOptions, OPTION_AP30E, True) Then
				If CheckOption(objOptions, OPTION_AP30E_ITU, True) Then
					.processStateITU = IFIC_Processing.ItemTag.enumprocessState.InProcessing

					.iNotice.PopulateITUCoordinationData(Nothing, ct)

					.summaryITU = IFIC_Processing.SummaryData.ConstructFromITUData(.iNotice, Me.Admin, Me.SatelliteOrganisation, Nothing, Nothing)
					.noticeITU = IFIC_Processing.NoticeLevelData.ConstructFromITUData(.iNotice, Nothing, vNoticeIDs, Nothing)
					' Only the three E routines build spsnoticeITU in addition to the usual three
					' results.
					.spsnoticeITU = IFIC_Processing.SPSNoticeLevelData.ConstructFromITUData(.iNotice, vNoticeIDs)
					.groupITU = IFIC_Processing.GroupLevelData.ConstructFromITUData(.iNotice, Me.Admin, Me.SatelliteOrganisation, Nothing)

					.processStateITU = IFIC_Processing.ItemTag.enumprocessState.Completed
				Else
					.processStateITU = IFIC_Processing.ItemTag.enumprocessState.Ignored
				End If

				Dim bool30A1 As Boolean = CheckOption(objOptions, OPTION_AP30E_AP30A1, False)
				Dim bool2313b As Boolean = CheckOption(objOptions, OPTION_AP30E_SA2313B, False)

				If bool30A1 OrElse bool2313b Then
					.processStateSC = IFIC_Processing.ItemTag.enumprocessState.InProcessing

					If bool30A1 Then .iNotice.PopulateAppendix30_A_Annex1_4Data(Nothing, ct)
					If bool2313b Then .iNotice.PopulateArt21_13BData(Nothing, ct)

					Dim Ntc As New Coordination.Data.cNoticeData(.iNotice)

					If bool30A1 Then
						' i is scoped to this block, so it is not available to the Article 23.13B
						' progress report below.
						Dim i As Integer = 0

						ap30_a1.UsePriority = True

						For j As Integer = 0 To homeData.Count - 1
							curIndex = j
							For Each objNotice As FilingData.NoticeData In homeData(j).Notices
								' Home notices are selected by NotificationReason rather than
								' PlanID. Only B, C and N are analysed, while A, P, U and any
								' other reason are skipped.
								Select Case objNotice.NotificationReason
									Case FilingData.NoticeData.typNotificationReason.A
									Case FilingData.NoticeData.typNotificationReason.B, FilingData.NoticeData.typNotificationReason.C, FilingData.NoticeData.typNotificationReason.N
										objNotice.PopulateAppendix30_A_Annex1_4Data(Nothing, ct)

										If objProgress IsNot Nothing Then objProgress.Report(New Coordination.ProgressEventArgs(ProcessProgressValue(i, vNoticeCount), "Performing Appendix 30 Annex 1 Analysis (" & .iNotice.ToString & " vs. " & objNotice.ToString & ")"))

										ap30_a1.Run(New Coordination.Data.cNoticeData(objNotice), Ntc, Nothing, ct)
										ap30_a1.ClearCache()

										objNotice.UnPopulateAllData()
									Case FilingData.NoticeData.typNotificationReason.P, FilingData.NoticeData.typNotificationReason.U
									Case Else
								End Select

								i += 1
							Next
						Next
					End If

					If bool2313b Then
						' Article 23.13B runs only when the item notice is a SpaceStationList.
						' Otherwise the second half still ends as Completed without running it.
						If Ntc.NoticeType = FilingData.NoticeData.typNoticeType.SpaceStationList Then
							' Progress is a fixed ProcessProgressValue(0, 1) rather than a notice
							' count.
							If objProgress IsNot Nothing Then objProgress.Report(New Coordination.ProgressEventArgs(ProcessProgressValue(0, 1), "Performing Article 23.13B Analysis (" & .iNotice.ToString & ")"))

							art23_13B.Run(lstCountries, New Coordination.Data.cNoticeData(.iNotice), Nothing, ct)
							art23_13B.ClearCache()
						End If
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
	''' Handles an AP30A E item. It has the same structure as AP30 E but uses the Appendix 30A Annex
	''' 1 engine, and it has no Article 23.13B step.
	''' </summary>
	Private Sub ProcessItemAP30AE(objOptions As enumIFICOptions, objProgress As IProgress(Of Coordination.ProgressEventArgs), ct As CancellationToken)
		With curItemTag
			If CheckOption(objOptions, OPTION_AP30AE, True) Then
				If CheckOption(objOptions, OPTION_AP30AE_ITU, True) Then
					.processStateITU = IFIC_Processing.ItemTag.enumprocessState.InProcessing

					.iNotice.PopulateITUCoordinationData(Nothing, ct)

					.summaryITU = IFIC_Processing.SummaryData.ConstructFromITUData(.iNotice, Me.Admin, Me.SatelliteOrganisation, Nothing, Nothing)
					.noticeITU = IFIC_Processing.NoticeLevelData.ConstructFromITUData(.iNotice, Nothing, vNoticeIDs, Nothing)
					.spsnoticeITU = IFIC_Processing.SPSNoticeLevelData.ConstructFromITUData(.iNotice, vNoticeIDs)
					.groupITU = IFIC_Processing.GroupLevelData.ConstructFromITUData(.iNotice, Me.Admin, Me.SatelliteOrganisation, Nothing)

					.processStateITU = IFIC_Processing.ItemTag.enumprocessState.Completed
				Else
					.processStateITU = IFIC_Processing.ItemTag.enumprocessState.Ignored
				End If

				Dim bool30A1 As Boolean = CheckOption(objOptions, OPTION_AP30AE_AP30AA1, False)

				If bool30A1 Then
					.processStateSC = IFIC_Processing.ItemTag.enumprocessState.InProcessing

					If bool30A1 Then .iNotice.PopulateAppendix30_A_Annex1_4Data(Nothing, ct)

					Dim Ntc As New Coordination.Data.cNoticeData(.iNotice)

					If bool30A1 Then
						Dim i As Integer = 0

						' Only ap30a_a1 is configured and run in this routine.
						ap30a_a1.UsePriority = True

						For j As Integer = 0 To homeData.Count - 1
							curIndex = j
							For Each objNotice As FilingData.NoticeData In homeData(j).Notices
								Select Case objNotice.NotificationReason
									Case FilingData.NoticeData.typNotificationReason.A
									' As in AP30 E, only B, C and N notification reasons are
									' analysed, and every notice still advances i.
									Case FilingData.NoticeData.typNotificationReason.B, FilingData.NoticeData.typNotificationReason.C, FilingData.NoticeData.typNotificationReason.N
										objNotice.PopulateAppendix30_A_Annex1_4Data(Nothing, ct)

										If objProgress IsNot Nothing Then objProgress.Report(New Coordination.ProgressEventArgs(ProcessProgressValue(i, vNoticeCount), "Performing Appendix 30A Annex 1 Analysis (" & .iNotice.ToString & " vs. " & objNotice.ToString & ")"))

										ap30a_a1.Run(New Coordination.Data.cNoticeData(objNotice), Ntc, Nothing, ct)
										ap30a_a1.ClearCache()

										objNotice.UnPopulateAllData()
									Case FilingData.NoticeData.typNotificationReason.P, FilingData.NoticeData.typNotificationReason.U
									Case Else
								End Select

								i += 1
							Next
						Next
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
	''' Handles an AP30/30A E item. Each qualifying home notice is compared under both Appendix 30
	''' Annex 1 and Appendix 30A Annex 1.
	''' </summary>
	Private Sub ProcessItemAP3030AE(objOptions As enumIFICOptions, objProgress As IProgress(Of Coordination.ProgressEventArgs), ct As CancellationToken)
		With curItemTag
			If CheckOption(objOptions, OPTION_AP3030AE, True) Then
				If CheckOption(objOptions, OPTION_AP3030AE_ITU, True) Then
					.processStateITU = IFIC_Processing.ItemTag.enumprocessState.InProcessing

					.iNotice.PopulateITUCoordinationData(Nothing, ct)

					.summaryITU = IFIC_Processing.SummaryData.ConstructFromITUData(.iNotice, Me.Admin, Me.SatelliteOrganisation, Nothing, Nothing)
					.noticeITU = IFIC_Processing.NoticeLevelData.ConstructFromITUData(.iNotice, Nothing, vNoticeIDs, Nothing)
					.spsnoticeITU = IFIC_Processing.SPSNoticeLevelData.ConstructFromITUData(.iNotice, vNoticeIDs)
					.groupITU = IFIC_Processing.GroupLevelData.ConstructFromITUData(.iNotice, Me.Admin, Me.SatelliteOrganisation, Nothing)

					.processStateITU = IFIC_Processing.ItemTag.enumprocessState.Completed
				Else
					.processStateITU = IFIC_Processing.ItemTag.enumprocessState.Ignored
				End If

				Dim bool30A1 As Boolean = CheckOption(objOptions, OPTION_AP3030AE_AP3030AA1, False)

				If bool30A1 Then
					.processStateSC = IFIC_Processing.ItemTag.enumprocessState.InProcessing

					If bool30A1 Then .iNotice.PopulateAppendix30_A_Annex1_4Data(Nothing, ct)

					Dim Ntc As New Coordination.Data.cNoticeData(.iNotice)

					If bool30A1 Then
						Dim i As Integer = 0

						' Only ap30a_a1 gets priority set here, so ap30_a1 keeps whatever
						' UsePriority value it already holds from earlier use.
						ap30a_a1.UsePriority = True

						For j As Integer = 0 To homeData.Count - 1
							curIndex = j
							For Each objNotice As FilingData.NoticeData In homeData(j).Notices
								Select Case objNotice.NotificationReason
									Case FilingData.NoticeData.typNotificationReason.A
									Case FilingData.NoticeData.typNotificationReason.B, FilingData.NoticeData.typNotificationReason.C, FilingData.NoticeData.typNotificationReason.N
										objNotice.PopulateAppendix30_A_Annex1_4Data(Nothing, ct)
										' One cNoticeData wrapper is shared by both Run calls
										' below. The other loops build a fresh wrapper for each
										' Run.
										Dim objNTC As New Coordination.Data.cNoticeData(objNotice)

										If objProgress IsNot Nothing Then objProgress.Report(New Coordination.ProgressEventArgs(ProcessProgressValue(i, vNoticeCount), "Performing Appendix 30 Annex 1 Analysis (" & .iNotice.ToString & " vs. " & objNotice.ToString & ")"))
										' Each engine's cache is cleared straight after its own
										' run, before the other engine runs.
										ap30_a1.Run(objNTC, Ntc, Nothing, ct)
										ap30_a1.ClearCache()

										' Both progress reports for a notice carry the same value
										' and differ only in their message.
										If objProgress IsNot Nothing Then objProgress.Report(New Coordination.ProgressEventArgs(ProcessProgressValue(i, vNoticeCount), "Performing Appendix 30A Annex 1 Analysis (" & .iNotice.ToString & " vs. " & objNotice.ToString & ")"))
										ap30a_a1.Run(objNTC, Ntc, Nothing, ct)
										ap30a_a1.ClearCache()

										' The home notice's data is released only after both
										' analyses have used it.
										objNotice.UnPopulateAllData()
									Case FilingData.NoticeData.typNotificationReason.P, FilingData.NoticeData.typNotificationReason.U
									Case Else
								End Select

								i += 1
							Next
						Next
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

End Class
