' Handles the toolbar, menu and property-grid events of a C/I uplink analysis window, and declares
' the InitObject state class and the InputDataHolder fields. Before an edit changes
' objInit.currentData, the handlers clone it into prevData and record an undo step. They then
' apply the change and refresh the grids, map and plots as needed. InitObject keeps two
' InputDataHolder instances: origData is the baseline that Reset restores, and currentData is the
' working copy that everything else reads and edits. Its Boolean flags copy the checked state of
' toolbar and menu toggles so those settings are stored with the data.
Option Strict Off
Option Explicit On

Imports System.IO
Imports ZendaDor.Coordination.CI
Partial Public Class frmCI_Uplink
	Inherits frmDock

#Region "Tool Events"
	''' <summary>
	''' A single handler serves every toolbar button, split button and menu item. Select Case
	''' compares Name strings, so the sender is first sorted by its control type, and only names
	''' from that type's list are tested. A name that matches nothing in its branch simply returns.
	''' </summary>
	Private Sub tool_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles toolReset.Click, toolUndo.Click, toolRedo.Click, mnuWorstCaseESLocationMarginV.Click, mnuWorstCaseESLocationCIV.Click, mnuWorstCaseESLocationC0I0V.Click, mnuWorstCaseESLocationCNIV.Click, mnuWorstCaseESLocationC0N0I0V.Click, mnuWorstCaseESLocationINV.Click, mnuWorstCaseESLocationI0N0V.Click, mnuBestCaseESLocationMarginV.Click, mnuBestCaseESLocationCIV.Click, mnuBestCaseESLocationC0I0V.Click, mnuBestCaseESLocationCNIV.Click, mnuBestCaseESLocationC0N0I0V.Click, mnuBestCaseESLocationINV.Click, mnuBestCaseESLocationI0N0V.Click, mnuWorstCaseESLocationMarginI.Click, mnuWorstCaseESLocationCII.Click, mnuWorstCaseESLocationC0I0I.Click, mnuWorstCaseESLocationCNII.Click, mnuWorstCaseESLocationC0N0I0I.Click, mnuWorstCaseESLocationINI.Click, mnuWorstCaseESLocationI0N0I.Click, mnuBestCaseESLocationMarginI.Click, mnuBestCaseESLocationCII.Click, mnuBestCaseESLocationC0I0I.Click, mnuBestCaseESLocationCNII.Click, mnuBestCaseESLocationC0N0I0I.Click, mnuBestCaseESLocationINI.Click, mnuBestCaseESLocationI0N0I.Click, toolShowMapV.Click, toolShowMapI.Click, toolMapAutoUpdate.Click, toolReport.ButtonClick, mnuReportDefault.Click, mnuReportCustom.Click, mnuWorstCaseESLocationTPMarginV.Click, mnuWorstCaseESLocationTPCIV.Click, mnuWorstCaseESLocationTPC0I0V.Click, mnuWorstCaseESLocationTPCNIV.Click, mnuWorstCaseESLocationTPC0N0I0V.Click, mnuWorstCaseESLocationTPINV.Click, mnuWorstCaseESLocationTPI0N0V.Click, mnuBestCaseESLocationTPMarginV.Click, mnuBestCaseESLocationTPCIV.Click, mnuBestCaseESLocationTPC0I0V.Click, mnuBestCaseESLocationTPCNIV.Click, mnuBestCaseESLocationTPC0N0I0V.Click, mnuBestCaseESLocationTPINV.Click, mnuBestCaseESLocationTPI0N0V.Click, mnuWorstCaseESLocationTPMarginI.Click, mnuWorstCaseESLocationTPCII.Click, mnuWorstCaseESLocationTPC0I0I.Click, mnuWorstCaseESLocationTPCNII.Click, mnuWorstCaseESLocationTPC0N0I0I.Click, mnuWorstCaseESLocationTPINI.Click, mnuWorstCaseESLocationTPI0N0I.Click, mnuBestCaseESLocationTPMarginI.Click, mnuBestCaseESLocationTPCII.Click, mnuBestCaseESLocationTPC0I0I.Click, mnuBestCaseESLocationTPCNII.Click, mnuBestCaseESLocationTPC0N0I0I.Click, mnuBestCaseESLocationTPINI.Click, mnuBestCaseESLocationTPI0N0I.Click, toolLockPowerPSD.Click, mnuShowInput.Click, mnuShowResult.Click, mnuShowBeam.Click, mnuShowFreq.Click, toolConstraints.Click
		If TypeOf sender Is ToolStripButton Then
			Select Case DirectCast(sender, ToolStripButton).Name
				Case toolReset.Name
					' The snapshot and its undo entry are taken before currentData is replaced, so
					' Undo can bring back the edited state. The clone of origData keeps later
					' edits from changing the baseline.
					prevData = objInit.currentData.Clone
					AddUndoOperation("Reset to source data", prevData)
					objInit.currentData = objInit.origData.Clone
					DisplayData()
					UpdateMap()
					ShowFreqData(objInit.currentData, freqPlot)
					Return
				Case toolUndo.Name
					' PerformUndo is given a clone of the current state and returns an Object.
					' currentData is replaced only when that result is an InputDataHolder. Any
					' other result, including Nothing, leaves the data unchanged, but the display
					' is still redrawn.
					Dim obj As Object = objInit.PerformUndo(objInit.currentData.Clone)
					If TypeOf obj Is InputDataHolder Then
						objInit.currentData = DirectCast(obj, InputDataHolder)
					End If
					DisplayData()
					UpdateMap()
					Return
				Case toolRedo.Name
					' Redo follows the same rule as Undo: the returned object is applied only when
					' it is an InputDataHolder.
					Dim obj As Object = objInit.PerformRedo(objInit.currentData.Clone)
					If TypeOf obj Is InputDataHolder Then
						objInit.currentData = DirectCast(obj, InputDataHolder)
					End If
					DisplayData()
					UpdateMap()
					Return
				Case toolConstraints.Name
					' The dialog edits the current constraints for the uplink condition type and
					' is disposed when the Using block ends. Its Data replaces objConstraints only
					' when the user confirms with OK. Cancelling leaves the results and the map
					' untouched.
					Using frm As New frmCI_Constraints
						frm.Initialize("C/I Uplink Calculation", objInit.currentData.objConstraints, Constraint.enumConditionType.Uplink)

						If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
							objInit.currentData.objConstraints = frm.Data
							' Results and map are recalculated so they reflect the constraints
							' that were just accepted.
							UpdateResult(Nothing)
							UpdateMap()
						End If
					End Using
				Case toolLockPowerPSD.Name
					' The flag copies the button's Checked state, so the stored setting follows
					' the toolbar toggle.
					objInit.blnLockPowerPSD = toolLockPowerPSD.Checked
					Return
				Case toolMapAutoUpdate.Name
					objInit.blnMapAutoUpdate = toolMapAutoUpdate.Checked
					' The map is redrawn at once, so switching auto-update on brings the map up to
					' date immediately.
					UpdateMap()
					Return
			End Select
			Return
		End If
		If TypeOf sender Is ToolStripSplitButton Then
			Select Case DirectCast(sender, ToolStripSplitButton).Name
				Case toolReport.Name
					' A click on the main part of the split button is handled as the
					' default-report entry. The menu item is passed as sender, so the call enters
					' the ToolStripMenuItem branch below.
					tool_Click(mnuReportDefault, Nothing)
					Return
			End Select
			Return
		End If
		If TypeOf sender Is ToolStripMenuItem Then
			Select Case DirectCast(sender, ToolStripMenuItem).Name
				' Each Show item refreshes the layout and then stores the item's Checked state in
				' the matching objInit flag.
				Case mnuShowInput.Name
					UpdateDisplay()
					objInit.blnShowInput = mnuShowInput.Checked
					Return
				Case mnuShowResult.Name
					UpdateDisplay()
					objInit.blnShowResult = mnuShowResult.Checked
					Return
				Case mnuShowBeam.Name
					UpdateDisplay()
					objInit.blnShowBeam = mnuShowBeam.Checked
					Return
				Case mnuShowFreq.Name
					UpdateDisplay()
					objInit.blnShowFreq = mnuShowFreq.Checked
					Return
				' In the shown calls to FindESLocation, the first argument is True for victim
				' items and False for interferer items. The second is True for worst case and
				' False for best case, and the third picks the metric. The fourth is True only for
				' the TP (test point) menu items.
				Case mnuWorstCaseESLocationMarginV.Name
					'Worst case victim
					FindESLocation(True, True, enumMetric.Margin, False)
					Return
				Case mnuWorstCaseESLocationCIV.Name
					'Worst case victim
					FindESLocation(True, True, enumMetric.CoverI, False)
					Return
				Case mnuWorstCaseESLocationC0I0V.Name
					'Worst case victim
					FindESLocation(True, True, enumMetric.C0overI0, False)
					Return
				Case mnuWorstCaseESLocationCNIV.Name
					'Worst case victim
					FindESLocation(True, True, enumMetric.CoverNplusI, False)
					Return
				Case mnuWorstCaseESLocationC0N0I0V.Name
					'Worst case victim
					FindESLocation(True, True, enumMetric.C0overN0plusI0, False)
					Return
				Case mnuWorstCaseESLocationINV.Name
					'Worst case victim
					FindESLocation(True, True, enumMetric.IoverN, False)
					Return
				Case mnuWorstCaseESLocationI0N0V.Name
					'Worst case victim
					FindESLocation(True, True, enumMetric.I0overN0, False)
					Return
				Case mnuBestCaseESLocationMarginV.Name
					'best case victim
					FindESLocation(True, False, enumMetric.Margin, False)
					Return
				Case mnuBestCaseESLocationCIV.Name
					'best case victim
					FindESLocation(True, False, enumMetric.CoverI, False)
					Return
				Case mnuBestCaseESLocationC0I0V.Name
					'best case victim
					FindESLocation(True, False, enumMetric.C0overI0, False)
					Return
				Case mnuBestCaseESLocationCNIV.Name
					'best case victim
					FindESLocation(True, False, enumMetric.CoverNplusI, False)
					Return
				Case mnuBestCaseESLocationC0N0I0V.Name
					'best case victim
					FindESLocation(True, False, enumMetric.C0overN0plusI0, False)
					Return
				Case mnuBestCaseESLocationINV.Name
					'best case victim
					FindESLocation(True, False, enumMetric.IoverN, False)
					Return
				Case mnuBestCaseESLocationI0N0V.Name
					'best case victim
					FindESLocation(True, False, enumMetric.I0overN0, False)
					Return

				' This group repeats the victim cases with the last argument True, so the search
				' uses test points. The drop-down handler enables these items only when the victim
				' test point list has entries.
				Case mnuWorstCaseESLocationTPMarginV.Name
					'Worst case victim
					FindESLocation(True, True, enumMetric.Margin, True)
					Return
				Case mnuWorstCaseESLocationTPCIV.Name
					'Worst case victim
					FindESLocation(True, True, enumMetric.CoverI, True)
					Return
				Case mnuWorstCaseESLocationTPC0I0V.Name
					'Worst case victim
					FindESLocation(True, True, enumMetric.C0overI0, True)
					Return
				Case mnuWorstCaseESLocationTPCNIV.Name
					'Worst case victim
					FindESLocation(True, True, enumMetric.CoverNplusI, True)
					Return
				Case mnuWorstCaseESLocationTPC0N0I0V.Name
					'Worst case victim
					FindESLocation(True, True, enumMetric.C0overN0plusI0, True)
					Return
				Case mnuWorstCaseESLocationTPINV.Name
					'Worst case victim
					FindESLocation(True, True, enumMetric.IoverN, True)
					Return
				Case mnuWorstCaseESLocationTPI0N0V.Name
					'Worst case victim
					FindESLocation(True, True, enumMetric.I0overN0, True)
					Return
				Case mnuBestCaseESLocationTPMarginV.Name
					'best case victim
					FindESLocation(True, False, enumMetric.Margin, True)
					Return
				Case mnuBestCaseESLocationTPCIV.Name
					'best case victim
					FindESLocation(True, False, enumMetric.CoverI, True)
					Return
				Case mnuBestCaseESLocationTPC0I0V.Name
					'best case victim
					FindESLocation(True, False, enumMetric.C0overI0, True)
					Return
				Case mnuBestCaseESLocationTPCNIV.Name
					'best case victim
					FindESLocation(True, False, enumMetric.CoverNplusI, True)
					Return
				Case mnuBestCaseESLocationTPC0N0I0V.Name
					'best case victim
					FindESLocation(True, False, enumMetric.C0overN0plusI0, True)
					Return
				Case mnuBestCaseESLocationTPINV.Name
					'best case victim
					FindESLocation(True, False, enumMetric.IoverN, True)
					Return
				Case mnuBestCaseESLocationTPI0N0V.Name
					'best case victim
					FindESLocation(True, False, enumMetric.I0overN0, True)
					Return

				' Interferer searches pass False as the first argument. Otherwise the pairing of
				' worst/best and metric is the same as for the victim items.
				Case mnuWorstCaseESLocationMarginI.Name
					'Worst case interferer
					FindESLocation(False, True, enumMetric.Margin, False)
					Return
				Case mnuWorstCaseESLocationCII.Name
					'Worst case interferer
					FindESLocation(False, True, enumMetric.CoverI, False)
					Return
				Case mnuWorstCaseESLocationC0I0I.Name
					'Worst case interferer
					FindESLocation(False, True, enumMetric.C0overI0, False)
					Return
				Case mnuWorstCaseESLocationCNII.Name
					'Worst case interferer
					FindESLocation(False, True, enumMetric.CoverNplusI, False)
					Return
				Case mnuWorstCaseESLocationC0N0I0I.Name
					'Worst case interferer
					FindESLocation(False, True, enumMetric.C0overN0plusI0, False)
					Return
				Case mnuWorstCaseESLocationINI.Name
					'Worst case interferer
					FindESLocation(False, True, enumMetric.IoverN, False)
					Return
				Case mnuWorstCaseESLocationI0N0I.Name
					'Worst case interferer
					FindESLocation(False, True, enumMetric.I0overN0, False)
					Return
				Case mnuBestCaseESLocationMarginI.Name
					'best case interferer
					FindESLocation(False, False, enumMetric.Margin, False)
					Return
				Case mnuBestCaseESLocationCII.Name
					'best case interferer
					FindESLocation(False, False, enumMetric.CoverI, False)
					Return
				Case mnuBestCaseESLocationC0I0I.Name
					'best case interferer
					FindESLocation(False, False, enumMetric.C0overI0, False)
					Return
				Case mnuBestCaseESLocationCNII.Name
					'best case interferer
					FindESLocation(False, False, enumMetric.CoverNplusI, False)
					Return
				Case mnuBestCaseESLocationC0N0I0I.Name
					'best case interferer
					FindESLocation(False, False, enumMetric.C0overN0plusI0, False)
					Return
				Case mnuBestCaseESLocationINI.Name
					'best case interferer
					FindESLocation(False, False, enumMetric.IoverN, False)
					Return
				Case mnuBestCaseESLocationI0N0I.Name
					'best case interferer
					FindESLocation(False, False, enumMetric.I0overN0, False)
					Return

				' Interferer test point searches: first argument False, last argument True. These
				' items are enabled only when the interferer test point list is not empty.
				Case mnuWorstCaseESLocationTPMarginI.Name
					'Worst case interferer
					FindESLocation(False, True, enumMetric.Margin, True)
					Return
				Case mnuWorstCaseESLocationTPCII.Name
					'Worst case interferer
					FindESLocation(False, True, enumMetric.CoverI, True)
					Return
				Case mnuWorstCaseESLocationTPC0I0I.Name
					'Worst case interferer
					FindESLocation(False, True, enumMetric.C0overI0, True)
					Return
				Case mnuWorstCaseESLocationTPCNII.Name
					'Worst case interferer
					FindESLocation(False, True, enumMetric.CoverNplusI, True)
					Return
				Case mnuWorstCaseESLocationTPC0N0I0I.Name
					'Worst case interferer
					FindESLocation(False, True, enumMetric.C0overN0plusI0, True)
					Return
				Case mnuWorstCaseESLocationTPINI.Name
					'Worst case interferer
					FindESLocation(False, True, enumMetric.IoverN, True)
					Return
				Case mnuWorstCaseESLocationTPI0N0I.Name
					'Worst case interferer
					FindESLocation(False, True, enumMetric.I0overN0, True)
					Return
				Case mnuBestCaseESLocationTPMarginI.Name
					'best case interferer
					FindESLocation(False, False, enumMetric.Margin, True)
					Return
				Case mnuBestCaseESLocationTPCII.Name
					'best case interferer
					FindESLocation(False, False, enumMetric.CoverI, True)
					Return
				Case mnuBestCaseESLocationTPC0I0I.Name
					'best case interferer
					FindESLocation(False, False, enumMetric.C0overI0, True)
					Return
				Case mnuBestCaseESLocationTPCNII.Name
					'best case interferer
					FindESLocation(False, False, enumMetric.CoverNplusI, True)
					Return
				Case mnuBestCaseESLocationTPC0N0I0I.Name
					'best case interferer
					FindESLocation(False, False, enumMetric.C0overN0plusI0, True)
					Return
				Case mnuBestCaseESLocationTPINI.Name
					'best case interferer
					FindESLocation(False, False, enumMetric.IoverN, True)
					Return
				Case mnuBestCaseESLocationTPI0N0I.Name
					'best case interferer
					FindESLocation(False, False, enumMetric.I0overN0, True)
					Return
				' True selects the victim map and False the interferer map. The item's new Checked
				' state decides whether the map is added or removed.
				Case toolShowMapV.Name
					If toolShowMapV.Checked Then
						AddMap(True)
					Else
						RemoveMap(True)
					End If
					Return
				Case toolShowMapI.Name
					If toolShowMapI.Checked Then
						AddMap(False)
					Else
						RemoveMap(False)
					End If
					Return
				Case mnuReportDefault.Name
					' The default template location comes from REPORT_CIUP. The report is built
					' from the current data and the beam viewer, and it is opened only if
					' ConstructReport returns a non-empty string.
					Dim infFile As FileInfo = REPORT_CIUP
					Dim strReport As String
					If infFile.Exists Then
						strReport = ConstructReport(Me.ParentForm, infFile.FullName, ConstructLocalVariables(objInit.currentData, cBeamDataViewer, Nothing), "", Nothing)
						If strReport <> "" Then
							If TypeOf Me Is frmDock Then
								OpenLink(Me, strReport)
							End If
						End If
					Else
						Dim strExclamation As String = "The default report for a C/I Uplink Analysis was not found. Please contact support to help you solve this issue."
						Dim strMessageCode As String = "frmCI_Uplink.tool_Click.mnuReportDefault.PathNotFound"
						Dim strMessageTitle As String = "Default Report Not Found"
						Dim strError As String = "Error Message: " & strMessageCode & ". Examined Path: " & infFile.FullName
						' When the template is missing, the user sees the message code. Choosing
						' the second button, "Contact Support", opens a support request whose text
						' includes the path that was examined.
						Dim intI As Integer = MessageBox(Me, strMessageCode, strMessageTitle, frmMessage.enumMessage.typExclamation, strExclamation, frmMessage.enumButton.Button1, "Cancel", "Contact Support", "", "", False)
						If intI = frmMessage.enumButton.Button2 Then
							ContactSupport("ZendaDor Support Request", strError)
						End If
					End If
				Case mnuReportCustom.Name
					Dim strInputFile As String = ""
					' The chosen path comes back in strInputFile. If the dialog is cancelled or
					' the file does not exist, nothing happens and no message is shown.
					If OpenFileDialog(strInputFile, Nothing, "C/I Uplink Analysis Template", "Rich Text File (*.rtf)|*.rtf") Then
						Dim infFile As FileInfo = New FileInfo(strInputFile)
						If infFile.Exists Then
							Dim strReport As String = ConstructReport(Me.ParentForm, strInputFile, ConstructLocalVariables(objInit.currentData, cBeamDataViewer, Nothing), "", Nothing)
							If strReport <> "" Then
								If TypeOf Me Is frmDock Then
									OpenLink(Me, strReport)
								End If
							End If
						End If
					End If
			End Select
			Return
		End If
	End Sub


	''' <summary>
	''' Item states are recomputed each time the drop-down opens, so they follow the current data.
	''' Plain search items need a service area whose SA is set. The TP items appear only when test
	''' points are needed, and they are enabled only when the list holds at least one entry. For
	''' example, a vTP whose Data.Count is 0 leaves the victim TP items visible but disabled.
	''' </summary>
	Private Sub toolFindESLocation_DropDownOpening(sender As Object, e As EventArgs) Handles toolFindESLocation.DropDownOpening
		'Update the test point options
		Dim blnNeedTP As Boolean = NeedVictimTestPoints(objInit.currentData)
		Dim blnTP As Boolean = (objInit.currentData.vTP IsNot Nothing AndAlso objInit.currentData.vTP.Data IsNot Nothing _
		   AndAlso objInit.currentData.vTP.Data.Count > 0)
		Dim blnSA As Boolean = (objInit.currentData.vSA IsNot Nothing AndAlso objInit.currentData.vSA.SA IsNot Nothing)
		mnuBestCaseESLocationV.Enabled = blnSA
		mnuWorstCaseESLocationV.Enabled = blnSA
		mnuBestCaseESLocationTPV.Visible = blnNeedTP
		mnuWorstCaseESLocationTPV.Visible = blnNeedTP
		mnuBestCaseESLocationTPV.Enabled = blnTP
		mnuWorstCaseESLocationTPV.Enabled = blnTP

		' The same locals are reused for the interferer side, this time reading iTP and iSA.
		blnNeedTP = NeedInterfererTestPoints(objInit.currentData)
		blnTP = (objInit.currentData.iTP IsNot Nothing AndAlso objInit.currentData.iTP.Data IsNot Nothing _
		   AndAlso objInit.currentData.iTP.Data.Count > 0)
		blnSA = (objInit.currentData.iSA IsNot Nothing AndAlso objInit.currentData.iSA.SA IsNot Nothing)
		mnuBestCaseESLocationI.Enabled = blnSA
		mnuWorstCaseESLocationI.Enabled = blnSA
		mnuBestCaseESLocationTPI.Visible = blnNeedTP
		mnuWorstCaseESLocationTPI.Visible = blnNeedTP
		mnuBestCaseESLocationTPI.Enabled = blnTP
		mnuWorstCaseESLocationTPI.Enabled = blnTP
	End Sub
#End Region

#Region "Control Events"
	''' <summary>
	''' Resets the selected victim property to its default value. strItem is the property name.
	''' strCategory is the parent row's property name, or "" for a top-level property. Both decide
	''' the follow-up work after the reset.
	''' </summary>
	Private Sub mnuVictimReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuVictimReset.Click
		Dim gi As GridItem = pgInputVictim.SelectedGridItem

		Dim strItem As String = gi.PropertyDescriptor.Name
		Dim strCategory As String = ""
		If gi.Parent IsNot Nothing Then
			If gi.Parent.PropertyDescriptor IsNot Nothing Then
				strCategory = gi.Parent.PropertyDescriptor.Name
			End If
		End If

		' prevData is taken before the reset for two reasons: it becomes the undo snapshot, and it
		' supplies the old emission values used below. An undo entry is added only when UndoLabel
		' returns a non-empty label. Any other property is reset without an undo step.
		prevData = objInit.currentData.Clone
		Dim strCmd As String = objInit.currentData.vData.UndoLabel(gi, "Reset")
		If strCmd <> "" Then
			objInit.AddUndoOperation(strCmd, prevData)
		End If

		objInit.currentData.vData.ResetValue(gi)

		' When the reset property sits under Emiss and the power/PSD lock is on, the emission data
		' is adjusted against its pre-reset values for that item. A top-level FreqData reset
		' redraws the frequency plot instead.
		Select Case strCategory
			Case "Emiss"
				If objInit.blnLockPowerPSD Then
					objInit.currentData.vData.Emiss.UpdateLockedPowerPSD(prevData.vData.Emiss, strItem)
				End If
			Case ""
				If strItem = "FreqData" Then
					ShowFreqData(objInit.currentData, freqPlot)
				End If
		End Select

		' The grid and toolbar are always refreshed. The more costly recalculation of results and
		' map runs only when RequiresUpdate says the property affects them.
		pgInputVictim.Refresh()
		UpdateToolbar()
		If objInit.currentData.vData.RequiresUpdate(gi) Then
			UpdateResult(Nothing)
			UpdateMap()
		End If
	End Sub

	''' <summary>
	''' Reset is enabled exactly when ShouldSerializeValue returns False for the selected row. In
	''' that case the caption shows the value Reset would restore. For example, an empty reset
	''' string is shown as "Reset to '(none)'".
	''' </summary>
	Private Sub contextVictim_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles contextVictim.Opening
		Dim gi As GridItem = pgInputVictim.SelectedGridItem
		mnuVictimReset.Enabled = Not objInit.currentData.vData.ShouldSerializeValue(gi)
		If mnuVictimReset.Enabled Then
			Dim strValue As String = objInit.currentData.vData.ResetValueString(gi)
			If strValue = "" Then strValue = "(none)"
			mnuVictimReset.Text = "Reset to '" & strValue & "'"
		Else
			mnuVictimReset.Text = "Reset"
		End If
	End Sub

	''' <summary>
	''' Mirrors the victim reset, but works on iData and the interferer grid. A FreqData reset
	''' redraws the same freqPlot.
	''' </summary>
	Private Sub mnuInterfererReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuInterfererReset.Click
		Dim gi As GridItem = pgInputInterferer.SelectedGridItem

		Dim strItem As String = gi.PropertyDescriptor.Name
		Dim strCategory As String = ""
		If gi.Parent IsNot Nothing Then
			If gi.Parent.PropertyDescriptor IsNot Nothing Then
				strCategory = gi.Parent.PropertyDescriptor.Name
			End If
		End If

		prevData = objInit.currentData.Clone
		Dim strCmd As String = objInit.currentData.iData.UndoLabel(gi, "Reset")
		If strCmd <> "" Then
			objInit.AddUndoOperation(strCmd, prevData)
		End If

		objInit.currentData.iData.ResetValue(gi)
		Select Case strCategory
			Case "Emiss"
				If objInit.blnLockPowerPSD Then
					objInit.currentData.iData.Emiss.UpdateLockedPowerPSD(prevData.iData.Emiss, strItem)
				End If
			Case ""
				If strItem = "FreqData" Then
					ShowFreqData(objInit.currentData, freqPlot)
				End If
		End Select

		pgInputInterferer.Refresh()
		UpdateToolbar()
		If objInit.currentData.iData.RequiresUpdate(gi) Then
			UpdateResult(Nothing)
			UpdateMap()
		End If
	End Sub

	''' <summary>
	''' Mirrors the victim context menu, using iData to decide whether Reset is offered and what its
	''' caption says.
	''' </summary>
	Private Sub contextInterferer_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles contextInterferer.Opening
		Dim gi As GridItem = pgInputInterferer.SelectedGridItem
		mnuInterfererReset.Enabled = Not objInit.currentData.iData.ShouldSerializeValue(gi)
		If mnuInterfererReset.Enabled Then
			Dim strValue As String = objInit.currentData.iData.ResetValueString(gi)
			If strValue = "" Then strValue = "(none)"
			mnuInterfererReset.Text = "Reset to '" & strValue & "'"
		Else
			mnuInterfererReset.Text = "Reset"
		End If
	End Sub

#End Region

#Region "InitObject"

	''' <summary>
	''' Per-window state that can be serialized. The undo/redo calls made on objInit in this form
	''' (AddUndoOperation, PerformUndo, PerformRedo) come through Undo_Redo. Besides the two data
	''' holders, it carries the toggle flags and the saved beam viewer data.
	''' </summary>
	<Serializable()> _
	Public Class InitObject
		Inherits Undo_Redo
		Implements IDisposable

		''' <summary>
		''' Each constructor makes one holder a Clone of the other, so origData and currentData are
		''' always separate instances. The InputDataHolder constructor keeps the caller's object
		''' itself as origData.
		''' </summary>
		Public origData As InputDataHolder
		Public currentData As InputDataHolder
		''' <summary>
		''' By default the power/PSD lock is on and all four panes are shown. Both maps are hidden
		''' and map auto-update is off.
		''' </summary>
		Public blnLockPowerPSD As Boolean = True
		Public blnShowInput As Boolean = True
		Public blnShowResult As Boolean = True
		Public blnShowBeam As Boolean = True
		Public blnShowFreq As Boolean = True
		Public blnShowMapV As Boolean = False
		Public blnShowMapI As Boolean = False
		Public blnMapAutoUpdate As Boolean = False
		Public cBeamData As ctrlBeamDataViewer.SaveData

		Public Sub New()
			currentData = New InputDataHolder
			origData = currentData.Clone
		End Sub

		Public Sub New(ByVal obj As ResultUplink)
			currentData = New InputDataHolder(obj)
			origData = currentData.Clone
		End Sub

		Public Sub New(ByVal obj As InputDataHolder)
			origData = obj
			currentData = obj.Clone
		End Sub

		''' <summary>
		''' disposedValue makes repeated Dispose calls do nothing after the first. Managed disposal
		''' releases both data holders, which is sound because they are distinct objects.
		''' </summary>
		Private disposedValue As Boolean = False        ' To detect redundant calls
		' This code added by Visual Basic to correctly implement the disposable pattern.
		Protected Overridable Sub Dispose(ByVal disposing As Boolean)
			If Not Me.disposedValue Then
				If disposing Then
					origData.Dispose()
					currentData.Dispose()
				End If
			End If
			Me.disposedValue = True
		End Sub

		Public Sub Dispose() Implements IDisposable.Dispose
			Dispose(True)
			GC.SuppressFinalize(Me)
		End Sub
	End Class
#End Region

#Region "Support Classes/Enums"
	<Serializable()> _
	Partial Public Class InputDataHolder
		Implements ICloneable
		Implements IDisposable

		''' <summary>
		''' Fields starting with v hold victim data and fields starting with i hold interferer data.
		''' These are the pairs checked by the victim and interferer test-point and service-area
		''' logic above. Only the victim side has contour data (vCO).
		''' </summary>
		Public vData As gInputDataVictim
		Public vSA As BeamDataObjects.bServiceAreaData
		Public vTP As BeamDataObjects.bEarthStationList
		Public vCO As BeamDataObjects.bContourData
		Public vES As BeamDataObjects.bEarthStationData
		Public iData As gInputDataInterferer
		Public iSA As BeamDataObjects.bServiceAreaData
		Public iTP As BeamDataObjects.bEarthStationList
		Public iES As BeamDataObjects.bEarthStationData
		''' <summary>
		''' objConstraints is the value the constraints dialog edits and replaces when the user
		''' confirms with OK.
		''' </summary>
		Public assData As AssignmentOverlapData
		Public objConstraints As Constraints
		Private disposedValue As Boolean

	End Class
#End Region

End Class
