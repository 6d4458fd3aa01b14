' Holds the editable input state of a downlink C/I analysis form and connects its toolbar,
' frequency plot and property-grid context menus to that state. InitObject keeps an original
' snapshot and a current working InputDataHolder, plus display flags, and inherits undo/redo
' support. InputDataHolder bundles the victim and interferer inputs, their beam overlays, the
' chosen frequency overlap and optional constraints. Editing handlers follow one order: clone
' currentData into prevData, register an undo step, change currentData, then refresh the grids,
' toolbar, result and map. Reset replaces currentData with a clone of origData, so these handlers
' only ever read origData.
Imports ZendaDor.GlobalDataHolder
Imports ZendaDor.Coordination

Imports SourceGrid.Cells
Imports SourceGrid.Cells.Editors
Imports SourceGrid.Cells.Views
Imports SourceGrid.Selection
Imports SourceGrid.Cells.Controllers
Imports SourceGrid

Partial Public Class frmCI_Downlink
    Inherits frmDock

#Region "Inner Classes"

    ''' <summary>
    ''' Per-form session state that is serializable; the Undo_Redo base supplies AddUndoOperation,
    ''' PerformUndo/PerformRedo and the toolbar text and enabled state used by UpdateToolbar.
    ''' </summary>
    <Serializable()> _
    Public Class InitObject
        Inherits Undo_Redo
        Implements IDisposable

        ''' <summary>
        ''' Snapshot taken once at construction by cloning. Reset copies from it, so edits to
        ''' currentData never reach it.
        ''' </summary>
        Public origData As InputDataHolder
        Public currentData As InputDataHolder
        ''' <summary>
        ''' When set, resetting a property under Emiss also calls UpdateLockedPowerPSD with the
        ''' pre-reset emission, so the linked power/PSD value is adjusted too.
        ''' </summary>
        Public blnLockPowerPSD As Boolean = True
        ''' <summary>
        ''' The four Show flags mirror the mnuShow* check marks. tool_Click stores them after
        ''' UpdateDisplay has already run.
        ''' </summary>
        Public blnShowInput As Boolean = True
        Public blnShowResult As Boolean = True
        Public blnShowBeam As Boolean = True
        Public blnShowFreq As Boolean = True
        Public blnShowMap As Boolean = False
        ''' <summary>
        ''' Copied from the toolMapAutoUpdate check state just before UpdateMap is called.
        ''' </summary>
        Public blnMapAutoUpdate As Boolean = False
        Public cBeamData As ctrlBeamDataViewer.SaveData

#Region "IDisposable Support"
        Private disposedValue As Boolean ' To detect redundant calls
#End Region

        ''' <summary>
        ''' Builds default inputs and takes the original snapshot as a clone, so the two holders are
        ''' separate objects from the start.
        ''' </summary>
        Public Sub New()
            currentData = New InputDataHolder
            origData = currentData.Clone
        End Sub

        Public Sub New(ByVal obj As CI.ResultDownlink)
            currentData = New InputDataHolder(obj)
            origData = currentData.Clone
        End Sub

        ''' <summary>
        ''' The passed holder becomes the working copy by reference, not a copy. Only origData is
        ''' cloned, and Dispose later disposes the caller's object.
        ''' </summary>
        Public Sub New(ByVal obj As InputDataHolder)
            currentData = obj
            origData = obj.Clone
        End Sub

#Region "IDisposable Support"
        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            ' Standard dispose pattern. The flag is set even on the finalizer path (disposing
            ' False), so any later call does nothing.
            If Not disposedValue Then
                If disposing Then
                    origData.Dispose()
                    currentData.Dispose()
                End If
            End If
            disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            ' No finalizer is declared here, so this only affects one that a base type might
            ' define.
            GC.SuppressFinalize(Me)
        End Sub
#End Region
    End Class

    <Serializable()> _
    Partial Public Class InputDataHolder
        Implements ICloneable, IDisposable

        ''' <summary>
        ''' Victim-side property-grid model. ToVData turns it into Coordination data objects.
        ''' </summary>
        Public vData As gInputDataVictim
        ''' <summary>
        ''' Victim overlays for the map and beam viewer: service area, test-point list, contour and
        ''' a specific earth-station location. vES can stay Nothing when built from a result without
        ''' a location.
        ''' </summary>
        Public vSA As BeamDataObjects.bServiceAreaData = Nothing
        Public vTP As BeamDataObjects.bEarthStationList = Nothing
        Public vCO As BeamDataObjects.bContourData = Nothing
        Public vES As BeamDataObjects.bEarthStationData = Nothing
        ''' <summary>
        ''' Interferer-side property-grid model and its contour overlay. No interferer service area
        ''' or earth station is kept.
        ''' </summary>
        Public iData As gInputDataInterferer
        Public iCO As BeamDataObjects.bContourData = Nothing
        ''' <summary>
        ''' The victim/interferer assignment pair and their intersection that the analysis uses.
        ''' freqPlot_SelectedObjectChanged replaces it when a transponder is clicked.
        ''' </summary>
        Public assData As CI.AssignmentOverlapData = Nothing
        ''' <summary>
        ''' Nothing means no constraints. The constraints dialog receives it as is and stores
        ''' whatever it returns.
        ''' </summary>
        Public objConstraints As Constraints
        Public AssumptionUseESInterpolation As Boolean = True

#Region "IDisposable Support"
        Private disposedValue As Boolean ' To detect redundant calls

#End Region

        ''' <summary>
        ''' Placeholder inputs for a blank analysis. Every overlay is built at orbital position 0
        ''' from simple antenna and service-area models, and all three assignment-overlap
        ''' frequencies are the same 3400–4200 MHz band.
        ''' </summary>
        Public Sub New()
            Dim fZero As Single = 0

            vData = New gInputDataVictim
            vCO = New BeamDataObjects.bContourData(New Antenna_SpaceStation.Simple(fZero, 0, True), fZero, True)
            vSA = New BeamDataObjects.bServiceAreaData(New ServiceArea_SpaceStation.Simple(fZero, "SA", "1", True), fZero, "SA", "1", True)
            vTP = New BeamDataObjects.bEarthStationList("Victim Test Points", New Coordination.Data.cGroupData, fZero)
            vES = New BeamDataObjects.bEarthStationData("ES Location", New PointF(fZero, 0), BeamDataObjects.bEarthStationData.typES.Specific, fZero)
            vES.image = My.Resources.es_antenna
            vES.selectedImage = My.Resources.es_antenna_large

            ' A separate zero for the interferer side. It has the same value as fZero.
            Dim fZero2 As Single = 0
            iData = New gInputDataInterferer
            iCO = New BeamDataObjects.bContourData(New Antenna_SpaceStation.Simple(fZero2, 0, True), fZero2, True)
            assData = New CI.AssignmentOverlapData(New Frequency("3400", "4200", Frequency.enumType.MHz), New Frequency("3400", "4200", Frequency.enumType.MHz), New Frequency("3400", "4200", Frequency.enumType.MHz))
            objConstraints = Nothing
        End Sub

        ''' <summary>
        ''' Rebuilds inputs from a finished downlink result by walking up from the victim earth
        ''' station: its parent holds the SA number, the next level up holds the diagrams (contour
        ''' antenna, service areas), and the level above that holds the orbital position used for
        ''' every victim overlay.
        ''' </summary>
        Public Sub New(ByVal obj As CI.ResultDownlink)
            vData = New gInputDataVictim(obj)
            Dim fVictimOrbit As Single = obj.vES.Parent.Parent.Parent.OrbitalPosition.Value

            Dim objCOAntenna As Antenna_SpaceStation.interfaceSpaceStationAntenna = obj.vES.Parent.Parent.Diagrams.antennaCO
            vCO = New BeamDataObjects.bContourData(objCOAntenna, fVictimOrbit, True)

            Dim objVSA As ServiceArea_SpaceStation.interfaceSpaceStationSA = Nothing
            ' With an SA number, the service area is looked up in the diagrams. If the lookup or
            ' the number is missing, a service-area overlay is still created with a Nothing SA and
            ' the default name "SA" / number "1".
            If obj.vES.Parent.SANumber.HasValue Then
                objVSA = obj.vES.Parent.Parent.Diagrams.FindSA(obj.vES.Parent.SANumber.Value, True)
                If objVSA Is Nothing Then
                    vSA = New BeamDataObjects.bServiceAreaData(objVSA, fVictimOrbit, "SA", "1", True)
                Else
                    vSA = New BeamDataObjects.bServiceAreaData(objVSA, fVictimOrbit, objVSA.SAName, objVSA.SANumber, True)
                End If
            Else
                vSA = New BeamDataObjects.bServiceAreaData(objVSA, fVictimOrbit, "SA", "1", True) ' Resets to a new, default Service Area
            End If

            ' Without a stored location, vES keeps its Nothing initializer, so code using vES must
            ' allow for a missing location.
            If obj.vESLocation.HasValue Then
                vES = New BeamDataObjects.bEarthStationData("Victim ES Location", obj.vESLocation.Value, BeamDataObjects.bEarthStationData.typES.Specific, fVictimOrbit)
                vES.image = My.Resources.es_antenna
                vES.selectedImage = My.Resources.es_antenna_large
            End If

            ' Test points come from the victim's group (the earth station's direct parent) at the
            ' victim orbit.
            vTP = New BeamDataObjects.bEarthStationList("Victim Test Points", obj.vES.Parent, fVictimOrbit)

            iData = New gInputDataInterferer(obj)
            ' Same walk as the victim side, starting from the interfering emission: two levels up
            ' for the antenna, three for the orbital position.
            Dim objICOAntenna As Antenna_SpaceStation.interfaceSpaceStationAntenna = obj.iEmiss.Parent.Parent.Diagrams.antennaCO
            Dim fInterfererOrbit As Single = obj.iEmiss.Parent.Parent.Parent.OrbitalPosition.Value
            iCO = New BeamDataObjects.bContourData(objICOAntenna, fInterfererOrbit, True)

            ' Shares the result's overlap object instead of copying it.
            assData = obj.freq

            ' Cloned so that editing constraints in the form does not change the source result.
            ' Without constraints the field keeps its declared Nothing.
            If obj.objConstraints IsNot Nothing Then objConstraints = obj.objConstraints.Clone
            AssumptionUseESInterpolation = obj.AssumptionUseESInterpolation
        End Sub

        ''' <summary>
        ''' Converts the victim inputs into a linked Coordination hierarchy for the caller: notice →
        ''' beam → group, with the emission and earth station attached to the group. Any values
        ''' passed in the ByRef parameters are replaced.
        ''' </summary>
        Public Sub ToVData(ByRef vNotice As Coordination.Data.cNoticeData, ByRef vBeam As Coordination.Data.cBeamData,
                             ByRef vGroup As Coordination.Data.cGroupData, ByRef vEmiss As Coordination.Data.cEmissionData, ByRef vES As Coordination.Data.cAssociatedEarthStationData)
            vNotice = vData.Notice.ToNoticeData
            vBeam = vData.Beam.ToBeamData
            vGroup = vData.Group.ToGroupData
            vEmiss = vData.Emiss.ToEmissionData
            vES = vData.ES.ToAssociatedEarthStationData

            ' Links are added only after all five objects are built, so every parent receives the
            ' newly converted child.
            vNotice.AddBeam(vBeam)
            vBeam.AddGroup(vGroup)
            vGroup.AddEmission(vEmiss)
            vGroup.AddAssociatedEarthStation(vES)
            ' The group gets a clone of the victim frequency list, so later grid edits do not
            ' change the exported group.
            vGroup.Freq = vData.FreqData.Clone
        End Sub

    End Class

#End Region

    ''' <summary>
    ''' Turns a click in the frequency plot into a new analysed frequency. The result is the
    ''' overlap's value in MHz and its bandwidth in kHz; for example, a 3700–3710 MHz overlap gives
    ''' a bandwidth of 10000 kHz. A click on nothing, or on anything other than a transponder or an
    ''' overlap, changes nothing.
    ''' </summary>
    Private Sub freqPlot_SelectedObjectChanged(sender As Object, e As ctrlFreqPlotViewer.SelectEventArgs) Handles freqPlot.SelectedObjectChanged
        Dim outputAnalyzedFreq As Single? = Nothing
        Dim outputAnalyzedFreqBW As Single? = Nothing
        Dim assData As CI.AssignmentOverlapData = Nothing
        If e.obj IsNot Nothing Then
            Select Case e.obj.GetType
                Case GetType(ctrlFreqPlot.Transponder)
                    Dim t As ctrlFreqPlot.Transponder = e.obj
                    ' A transponder in plot series 0 is intersected with each interferer
                    ' assignment, and one in series 1 with each victim assignment. The
                    ' overlap-data arguments swap between the branches, so the victim-list
                    ' frequency keeps the same slot.
                    If freqPlot.Data()(0).Data.Contains(t) Then
                        Dim out As New List(Of CI.AssignmentOverlapData)
                        For Each freq As Frequency In objInit.currentData.iData.FreqData.Data
                            If t.Data.IsOverlap(freq) Then
                                Dim f As Frequency = t.Data.Intersect(freq)
                                out.Add(New CI.AssignmentOverlapData(t.Data, freq, f))
                            End If
                        Next

                        ' Only overlapping pairs are collected. The first entry after sorting with
                        ' the bandwidth sorter wins, and with no overlap the outputs stay Nothing
                        ' and nothing is changed.
                        If out.Count > 0 Then
                            out.Sort(New CI.AssignmentOverlapData.FreqOverlapDataSorterByBW)
                            assData = out(0)
                            outputAnalyzedFreq = Convert.ToSingle(out(0).overlap(Frequency.enumType.MHz))
                            outputAnalyzedFreqBW = Convert.ToSingle(out(0).overlap.Bandwidth(Frequency.enumType.kHz))
                        End If
                    ElseIf freqPlot.Data()(1).Data.Contains(t) Then
                        Dim out As New List(Of CI.AssignmentOverlapData)
                        For Each freq As Frequency In objInit.currentData.vData.FreqData.Data
                            If t.Data.IsOverlap(freq) Then
                                Dim f As Frequency = t.Data.Intersect(freq)
                                out.Add(New CI.AssignmentOverlapData(freq, t.Data, f))
                            End If
                        Next

                        If out.Count > 0 Then
                            out.Sort(New CI.AssignmentOverlapData.FreqOverlapDataSorterByBW)
                            assData = out(0)
                            outputAnalyzedFreq = Convert.ToSingle(out(0).overlap(Frequency.enumType.MHz))
                            outputAnalyzedFreqBW = Convert.ToSingle(out(0).overlap.Bandwidth(Frequency.enumType.kHz))
                        End If
                    End If
                ' A clicked overlap sets only the frequency and bandwidth. assData stays Nothing
                ' here, so the current assignment pair is kept.
                Case GetType(ctrlFreqPlot.Overlap)
                    Dim o As ctrlFreqPlot.Overlap = e.obj
                    outputAnalyzedFreq = Convert.ToSingle(o.Data(Frequency.enumType.MHz))
                    outputAnalyzedFreqBW = Convert.ToSingle(o.Data.Bandwidth(Frequency.enumType.kHz))
            End Select
        End If

        ' The frequency and bandwidth are always set together on every path above, so a frequency
        ' value means a bandwidth value exists too.
        If outputAnalyzedFreq.HasValue Then
            ' Found a valid frequency -> put it into the analysed frequency parameter
            prevData = objInit.currentData.Clone
            objInit.AddUndoOperation("Modify Analysed Frequency", prevData)

            ' The text and numeric fields are written as a pair so the property grid and the
            ' calculations agree.
            objInit.currentData.vData.Freq = outputAnalyzedFreq.Value.ToString
            objInit.currentData.vData.Freq_Value = outputAnalyzedFreq.Value
            objInit.currentData.vData.OverlapBW = outputAnalyzedFreqBW.Value.ToString
            objInit.currentData.vData.OverlapBW_Value = outputAnalyzedFreqBW.Value
            If assData IsNot Nothing Then objInit.currentData.assData = assData ' Assign the selected assignmet
            pgInputVictim.Refresh()

            ' Update the frequency plot and the map
            ShowFreqData(objInit.currentData, freqPlot)
            ' prevData is taken again after the edit, so the next change records this new state as
            ' its baseline.
            prevData = objInit.currentData.Clone
            UpdateToolbar()
            UpdateResult(Nothing)
            UpdateMap()
        End If
    End Sub

    ''' <summary>
    ''' Re-runs full initialization from the current session object, recomputing everything from its
    ''' stored state.
    ''' </summary>
    Private Sub btnCompatibilityRefresh_Click(sender As Object, e As EventArgs) Handles btnCompatibilityRefresh.Click
        Initialize(objInit)
    End Sub

#Region "DropDown Event Handlers"

    ''' <summary>
    ''' Mirrors the Undo_Redo state, including the descriptive operation text, onto the two toolbar
    ''' buttons.
    ''' </summary>
    Private Sub UpdateToolbar()
        toolUndo.Enabled = objInit.UndoEnabled
        toolUndo.Text = objInit.UndoText
        toolRedo.Enabled = objInit.RedoEnabled
        toolRedo.Text = objInit.RedoText
    End Sub

    ''' <summary>
    ''' Single dispatcher for the toolbar and its menus. It branches on the sender's control type
    ''' and then matches the control Name, so a new item needs both a Handles entry and a Case in
    ''' the matching type branch.
    ''' </summary>
    Private Sub tool_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolReset.Click, toolUndo.Click, toolRedo.Click, mnuWorstCaseESLocationMargin.Click, mnuWorstCaseESLocationCI.Click, mnuWorstCaseESLocationC0I0.Click, mnuWorstCaseESLocationCNI.Click, mnuWorstCaseESLocationC0N0I0.Click, mnuWorstCaseESLocationIN.Click, mnuWorstCaseESLocationI0N0.Click, mnuBestCaseESLocationMargin.Click, mnuBestCaseESLocationCI.Click, mnuBestCaseESLocationC0I0.Click, mnuBestCaseESLocationCNI.Click, mnuBestCaseESLocationC0N0I0.Click, mnuBestCaseESLocationIN.Click, mnuBestCaseESLocationI0N0.Click, toolShowMap.Click, toolMapAutoUpdate.Click, toolReport.ButtonClick, mnuReportDefault.Click, mnuReportCustom.Click, mnuWorstCaseESLocationTPMargin.Click, mnuWorstCaseESLocationTPCI.Click, mnuWorstCaseESLocationTPC0I0.Click, mnuWorstCaseESLocationTPCNI.Click, mnuWorstCaseESLocationTPC0N0I0.Click, mnuWorstCaseESLocationTPIN.Click, mnuWorstCaseESLocationTPI0N0.Click, mnuBestCaseESLocationTPMargin.Click, mnuBestCaseESLocationTPCI.Click, mnuBestCaseESLocationTPC0I0.Click, mnuBestCaseESLocationTPCNI.Click, mnuBestCaseESLocationTPC0N0I0.Click, mnuBestCaseESLocationTPIN.Click, mnuBestCaseESLocationTPI0N0.Click, toolLockPowerPSD.Click, toolConstraints.Click, mnuShowInput.Click, mnuShowResult.Click, mnuShowBeam.Click, mnuShowFreq.Click
        If TypeOf sender Is ToolStripButton Then
            Select Case DirectCast(sender, ToolStripButton).Name

                ' The current state is pushed as an undo step first, so a reset can itself be
                ' undone. A clone of origData is then installed, keeping the snapshot unchanged.
                Case toolReset.Name
                    prevData = objInit.currentData.Clone
                    AddUndoOperation("Reset to source data", prevData)
                    objInit.currentData = objInit.origData.Clone
                    DisplayData()
                    UpdateMap()
                    ShowFreqData(objInit.currentData, freqPlot) ' Initialize the frequency plot

                Case toolUndo.Name
                    ' The current state is passed as a clone, presumably to become the redo entry.
                    ' The returned object is used only if it is an InputDataHolder; otherwise
                    ' currentData stays as it was and the display is still refreshed.
                    Dim obj = objInit.PerformUndo(objInit.currentData.Clone)
                    If TypeOf obj Is InputDataHolder Then objInit.currentData = obj
                    DisplayData()
                    UpdateMap()

                Case toolRedo.Name
                    Dim obj = objInit.PerformRedo(objInit.currentData.Clone)
                    If TypeOf obj Is InputDataHolder Then objInit.currentData = obj
                    DisplayData()
                    UpdateMap()

                Case toolLockPowerPSD.Name
                    objInit.blnLockPowerPSD = toolLockPowerPSD.Checked

                ' The dialog edits a copy of the constraints. Only OK writes frm.Data back and
                ' recomputes the result and map, and Using disposes the dialog on every path.
                Case toolConstraints.Name
                    Using frm As New frmCI_Constraints
                        frm.Initialize("C/I Downlink Calculation", objInit.currentData.objConstraints, Constraint.enumConditionType.Downlink)
                        If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
                            objInit.currentData.objConstraints = frm.Data
                            UpdateResult(Nothing)
                            UpdateMap()
                        End If
                    End Using

                ' The map panel is added or removed to match the button's new check state.
                Case toolShowMap.Name
                    If toolShowMap.Checked Then
                        AddMap()
                    Else
                        RemoveMap()
                    End If

                Case toolMapAutoUpdate.Name
                    objInit.blnMapAutoUpdate = toolMapAutoUpdate.Checked
                    UpdateMap()

            End Select

        ElseIf TypeOf sender Is ToolStripSplitButton Then
            Select Case DirectCast(sender, ToolStripSplitButton).Name


                ' Clicking the main part of the split button runs the same path as the
                ' default-report menu item.
                Case toolReport.Name
                    tool_Click(mnuReportDefault, Nothing)

            End Select

        ElseIf TypeOf sender Is ToolStripMenuItem Then
            Select Case DirectCast(sender, ToolStripMenuItem).Name

                ' UpdateDisplay runs before the matching objInit flag is stored, so it sees the
                ' old flag value.
                Case mnuShowInput.Name
                    UpdateDisplay()
                    objInit.blnShowInput = mnuShowInput.Checked
                Case mnuShowResult.Name
                    UpdateDisplay()
                    objInit.blnShowResult = mnuShowResult.Checked
                Case mnuShowBeam.Name
                    UpdateDisplay()
                    objInit.blnShowBeam = mnuShowBeam.Checked
                Case mnuShowFreq.Name
                    UpdateDisplay()
                    objInit.blnShowFreq = mnuShowFreq.Checked

                ' FindESLocation arguments: the first is True for the worst-case menus and False
                ' for best-case. The metric comes from the menu item. The last is True only for
                ' the TP variants, which search the victim test points.
                Case mnuWorstCaseESLocationMargin.Name
                    FindESLocation(True, enumMetric.Margin, False)
                Case mnuWorstCaseESLocationCI.Name
                    FindESLocation(True, enumMetric.CoverI, False)
                Case mnuWorstCaseESLocationC0I0.Name
                    FindESLocation(True, enumMetric.C0overI0, False)
                Case mnuWorstCaseESLocationCNI.Name
                    FindESLocation(True, enumMetric.CoverNplusI, False)
                Case mnuWorstCaseESLocationC0N0I0.Name
                    FindESLocation(True, enumMetric.C0overN0plusI0, False)
                Case mnuWorstCaseESLocationIN.Name
                    FindESLocation(True, enumMetric.IoverN, False)
                Case mnuWorstCaseESLocationI0N0.Name
                    FindESLocation(True, enumMetric.I0overN0, False)

                Case mnuWorstCaseESLocationTPMargin.Name
                    FindESLocation(True, enumMetric.Margin, True)
                Case mnuWorstCaseESLocationTPCI.Name
                    FindESLocation(True, enumMetric.CoverI, True)
                Case mnuWorstCaseESLocationTPC0I0.Name
                    FindESLocation(True, enumMetric.C0overI0, True)
                Case mnuWorstCaseESLocationTPCNI.Name
                    FindESLocation(True, enumMetric.CoverNplusI, True)
                Case mnuWorstCaseESLocationTPC0N0I0.Name
                    FindESLocation(True, enumMetric.C0overN0plusI0, True)
                Case mnuWorstCaseESLocationTPIN.Name
                    FindESLocation(True, enumMetric.IoverN, True)
                Case mnuWorstCaseESLocationTPI0N0.Name
                    FindESLocation(True, enumMetric.I0overN0, True)

                Case mnuBestCaseESLocationMargin.Name
                    FindESLocation(False, enumMetric.Margin, False)
                Case mnuBestCaseESLocationCI.Name
                    FindESLocation(False, enumMetric.CoverI, False)
                Case mnuBestCaseESLocationC0I0.Name
                    FindESLocation(False, enumMetric.C0overI0, False)
                Case mnuBestCaseESLocationCNI.Name
                    FindESLocation(False, enumMetric.CoverNplusI, False)
                Case mnuBestCaseESLocationC0N0I0.Name
                    FindESLocation(False, enumMetric.C0overN0plusI0, False)
                Case mnuBestCaseESLocationIN.Name
                    FindESLocation(False, enumMetric.IoverN, False)
                Case mnuBestCaseESLocationI0N0.Name
                    FindESLocation(False, enumMetric.I0overN0, False)

                Case mnuBestCaseESLocationTPMargin.Name
                    FindESLocation(False, enumMetric.Margin, True)
                Case mnuBestCaseESLocationTPCI.Name
                    FindESLocation(False, enumMetric.CoverI, True)
                Case mnuBestCaseESLocationTPC0I0.Name
                    FindESLocation(False, enumMetric.C0overI0, True)
                Case mnuBestCaseESLocationTPCNI.Name
                    FindESLocation(False, enumMetric.CoverNplusI, True)
                Case mnuBestCaseESLocationTPC0N0I0.Name
                    FindESLocation(False, enumMetric.C0overN0plusI0, True)
                Case mnuBestCaseESLocationTPIN.Name
                    FindESLocation(False, enumMetric.IoverN, True)
                Case mnuBestCaseESLocationTPI0N0.Name
                    FindESLocation(False, enumMetric.I0overN0, True)

                ' The built-in template path is checked first. The report is opened only when
                ' ConstructReport returns a non-empty path.
                Case mnuReportDefault.Name
                    Dim objFI As IO.FileInfo = REPORT_CIDOWN
                    If objFI.Exists Then
                        Dim strFilePath As String = ConstructReport(ParentForm, objFI.FullName, ConstructLocalVariables(objInit.currentData, cBeamDataViewer, freqPlot), "", Nothing)
                        If strFilePath <> "" AndAlso TypeOf Me Is frmDock Then OpenLink(Me, strFilePath)
                    Else
                        ' Button2 ("Contact Support") starts a support request that includes the
                        ' examined template path. Cancel does nothing.
                        If MessageBox(Me, "frmCI_Downlink.tool_Click.mnuReportDefault.PathNotFound",
                                          "Default Report Not Found", frmMessage.enumMessage.typExclamation,
                                          "The default report for a C/I Downlink Analysis was not found. Please contact support to help you solve this issue.", frmMessage.enumButton.Button1,
                                          "Cancel", "Contact Support", "", "", False) = frmMessage.enumButton.Button2 Then
                            Dim strTitle As String = "ZendaDor Support Request"
                            Dim strErrorMessage As String = "Error Message: frmCI_Downlink.tool_Click.mnuReportDefault.PathNotFound. Examined Path: " & objFI.FullName
                            ContactSupport(strTitle, strErrorMessage)
                        End If
                    End If
                ' The user picks an RTF template. If the dialog is cancelled or the chosen file
                ' does not exist, nothing happens.
                Case mnuReportCustom.Name
                    Dim strTemplateFile As String = ""
                    If OpenFileDialog(strTemplateFile, Nothing, "C/I Downlink Analysis Template", "Rich Text File (*.rtf)|*.rtf") Then
                        Dim objFI As New IO.FileInfo(strTemplateFile)
                        If objFI.Exists Then
                            Dim strFilePath As String = ConstructReport(ParentForm, strTemplateFile, ConstructLocalVariables(objInit.currentData, cBeamDataViewer, freqPlot), "", Nothing)
                            If strFilePath <> "" AndAlso TypeOf Me Is frmDock Then OpenLink(Me, strFilePath)
                        End If
                    End If
            End Select

        End If
    End Sub

    ''' <summary>
    ''' Sets up the ES-location submenus each time they open. Both searches need a service area. The
    ''' test-point variants are shown only when NeedVictimTestPoints says so, and enabled only when
    ''' at least one test point exists.
    ''' </summary>
    Private Sub toolFindESLocation_DropDownOpening(sender As Object, e As EventArgs) Handles toolFindESLocation.DropDownOpening
        Dim blnNeedTP As Boolean = NeedVictimTestPoints(objInit.currentData)
        Dim blnTP As Boolean = False
        If objInit.currentData.vTP IsNot Nothing AndAlso
            objInit.currentData.vTP.Data IsNot Nothing AndAlso
            objInit.currentData.vTP.Data.Count > 0 Then
            blnTP = True
        End If
        Dim blnSA As Boolean = False
        If objInit.currentData.vSA IsNot Nothing AndAlso
            objInit.currentData.vSA.SA IsNot Nothing Then
            blnSA = True
        End If
        mnuBestCaseESLocation.Enabled = blnSA
        mnuWorstCaseESLocation.Enabled = blnSA
        mnuBestCaseESLocationTP.Visible = blnNeedTP
        mnuWorstCaseESLocationTP.Visible = blnNeedTP
        mnuBestCaseESLocationTP.Enabled = blnTP
        mnuWorstCaseESLocationTP.Enabled = blnTP
    End Sub

    ''' <summary>
    ''' Resets the selected victim grid property to its default. The parent property's name decides
    ''' follow-up work: Emiss children may adjust locked power/PSD, and the top-level FreqData
    ''' redraws the plot.
    ''' </summary>
    Private Sub mnuVictimReset_Click(sender As Object, e As EventArgs) Handles mnuVictimReset.Click
        Dim item As GridItem = pgInputVictim.SelectedGridItem
        Dim strProperty As String = item.PropertyDescriptor.Name
        Dim strParent As String = ""
        If item.Parent IsNot Nothing AndAlso item.Parent.PropertyDescriptor IsNot Nothing Then
            strParent = item.Parent.PropertyDescriptor.Name
        End If
        prevData = objInit.currentData.Clone
        Dim strUndo As String = objInit.currentData.vData.UndoLabel(item, "Reset")
        ' The undo step is recorded only when UndoLabel returns text, but the reset below always
        ' runs.
        If strUndo <> "" Then objInit.AddUndoOperation(strUndo, prevData)
        objInit.currentData.vData.ResetValue(item)
        Select Case strParent
            Case "Emiss"
                ' Uses the pre-reset emission from prevData, so the linked value is derived from
                ' the change just made.
                If objInit.blnLockPowerPSD Then objInit.currentData.vData.Emiss.UpdateLockedPowerPSD(prevData.vData.Emiss, strProperty)
            Case ""
                If strProperty = "FreqData" Then ShowFreqData(objInit.currentData, freqPlot)
        End Select
        pgInputVictim.Refresh()
        UpdateToolbar()
        ' Result and map are recomputed only for properties the model marks as affecting the
        ' calculation. The grid and toolbar are refreshed in every case.
        If objInit.currentData.vData.RequiresUpdate(item) Then
            UpdateResult(Nothing)
            UpdateMap()
        End If
    End Sub

    ''' <summary>
    ''' Reset is enabled exactly when ShouldSerializeValue is False for the selected item. An empty
    ''' reset string is shown as "(none)", giving "Reset to '(none)'".
    ''' </summary>
    Private Sub contextVictim_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles contextVictim.Opening
        Dim item As GridItem = pgInputVictim.SelectedGridItem
        mnuVictimReset.Enabled = Not objInit.currentData.vData.ShouldSerializeValue(item)
        If mnuVictimReset.Enabled Then
            Dim strValue As String = objInit.currentData.vData.ResetValueString(item)
            If strValue = "" Then strValue = "(none)"
            mnuVictimReset.Text = "Reset to '" & strValue & "'"
        Else
            mnuVictimReset.Text = "Reset"
        End If
    End Sub

    ''' <summary>
    ''' Interferer counterpart of mnuVictimReset_Click: same steps and order, applied to iData and
    ''' pgInputInterferer.
    ''' </summary>
    Private Sub mnuInterfererReset_Click(sender As Object, e As EventArgs) Handles mnuInterfererReset.Click
        Dim item As GridItem = pgInputInterferer.SelectedGridItem
        Dim strProperty As String = item.PropertyDescriptor.Name
        Dim strParent As String = ""
        If item.Parent IsNot Nothing AndAlso item.Parent.PropertyDescriptor IsNot Nothing Then
            strParent = item.Parent.PropertyDescriptor.Name
        End If
        prevData = objInit.currentData.Clone
        Dim strUndo As String = objInit.currentData.iData.UndoLabel(item, "Reset")
        If strUndo <> "" Then objInit.AddUndoOperation(strUndo, prevData)
        objInit.currentData.iData.ResetValue(item)
        Select Case strParent
            Case "Emiss"
                ' prevData.iData.Emiss holds the interferer emission as it was before ResetValue
                ' ran.
                If objInit.blnLockPowerPSD Then objInit.currentData.iData.Emiss.UpdateLockedPowerPSD(prevData.iData.Emiss, strProperty)
            Case ""
                If strProperty = "FreqData" Then ShowFreqData(objInit.currentData, freqPlot)
        End Select
        pgInputInterferer.Refresh()
        UpdateToolbar()
        If objInit.currentData.iData.RequiresUpdate(item) Then
            UpdateResult(Nothing)
            UpdateMap()
        End If
    End Sub

    ''' <summary>
    ''' Interferer counterpart of contextVictim_Opening, using iData's default and reset-value
    ''' rules.
    ''' </summary>
    Private Sub contextInterferer_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles contextInterferer.Opening
        Dim item As GridItem = pgInputInterferer.SelectedGridItem
        mnuInterfererReset.Enabled = Not objInit.currentData.iData.ShouldSerializeValue(item)
        If mnuInterfererReset.Enabled Then
            Dim strValue As String = objInit.currentData.iData.ResetValueString(item)
            If strValue = "" Then strValue = "(none)"
            mnuInterfererReset.Text = "Reset to '" & strValue & "'"
        Else
            mnuInterfererReset.Text = "Reset"
        End If
    End Sub

#End Region


End Class
