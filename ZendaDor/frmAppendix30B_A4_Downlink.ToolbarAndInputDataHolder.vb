' Drives the toolbar, context menus and undo-aware editing for an Appendix 30B Annex 4 downlink
' analysis window, and defines the objects that hold its state. Toolbar clicks all go through one
' handler that dispatches on the sender's type and name. Handlers change `objInit.currentData`,
' record undo entries, and then refresh the grids, results and map. `InitObject` pairs the
' original and current `InputDataHolder` with the panel visibility flags. `InputDataHolder`
' bundles the victim and interferer grid inputs, the beam display objects and the frequency
' overlap data, and it can be cloned deeply for undo and reset.
Imports System.Runtime.Serialization
Imports System.ComponentModel
Imports System.Drawing.Design
Imports WeifenLuo.WinFormsUI.Docking
Imports System.IO

Partial Public Class frmAppendix30B_A4_Downlink
    Inherits ZendaDor.frmDock
    Implements frmDockInterface

    ''' <summary>
    ''' One handler serves every toolbar button, the report split button and the menu items. It
    ''' first branches on the sender's control type, then on its `Name`, so two controls can share a
    ''' name only if they have different types.
    ''' </summary>
    Private Sub tool_Click(sender As Object, e As EventArgs) Handles toolReset.Click, toolUndo.Click, toolRedo.Click, toolShowInput.Click, toolShowResult.Click, toolShowBeam.Click, toolShowFreq.Click, toolUseCR355ROP.Click, mnuWorstCaseESLocation.Click, mnuWorstCaseESLocationTP.Click, mnuBestCaseESLocation.Click, mnuBestCaseESLocationTP.Click, toolShowMap.Click, toolMapAutoUpdate.Click, toolReport.ButtonClick, mnuReportDefault.Click, mnuReportCustom.Click

        If TypeOf sender Is ToolStripButton Then

            Select Case CType(sender, ToolStripButton).Name
                Case toolReset.Name
                    ' The current state is cloned into the undo history before being overwritten.
                    ' A copy of `origData` is used rather than the object itself, so later edits
                    ' leave the source snapshot unchanged and a second reset still works.
                    AddUndoOperation("Reset to source data", objInit.currentData.Clone())
                    objInit.currentData = objInit.origData.Clone()
                    DisplayData()
                    UpdateMap()

                Case toolUndo.Name
                    ' A clone of the current state is handed to the undo stack. The result
                    ' replaces the current data only when it is an `InputDataHolder`; otherwise
                    ' the data stays as it was, but the display and map are still refreshed.
                    Dim objUndo As Object = objInit.PerformUndo(objInit.currentData.Clone())
                    If TypeOf objUndo Is frmAppendix30B_A4_Downlink.InputDataHolder Then
                        objInit.currentData = CType(objUndo, frmAppendix30B_A4_Downlink.InputDataHolder)
                    End If
                    DisplayData()
                    UpdateMap()

                Case toolRedo.Name
                    ' Mirrors undo. The current state is cloned and handed over, and the returned
                    ' object is accepted only if it is an `InputDataHolder`.
                    Dim objRedo As Object = objInit.PerformRedo(objInit.currentData.Clone())
                    If TypeOf objRedo Is frmAppendix30B_A4_Downlink.InputDataHolder Then
                        objInit.currentData = CType(objRedo, frmAppendix30B_A4_Downlink.InputDataHolder)
                    End If
                    DisplayData()
                    UpdateMap()

                Case toolShowInput.Name
                    ' Panel visibility is a two-level layout. The left split shows input and
                    ' result, the right split shows beam and frequency, and `splitMain` holds both
                    ' sides. For example, with input off and result on, the left `Panel1`
                    ' collapses but `splitMain.Panel1` stays, because result still needs it. The
                    ' whole `splitMain` is hidden only when all four toggles are off.
                    splitLeft.Panel1Collapsed = Not toolShowInput.Checked
                    splitMain.Panel1Collapsed = Not toolShowInput.Checked AndAlso Not toolShowResult.Checked
                    splitMain.Visible = toolShowInput.Checked OrElse toolShowResult.Checked OrElse toolShowBeam.Checked OrElse toolShowFreq.Checked
                    ' The flag is stored in `objInit` so the chosen layout travels with the
                    ' serialised init object.
                    objInit.blnShowInput = toolShowInput.Checked

                Case toolShowResult.Name
                    splitLeft.Panel2Collapsed = Not toolShowResult.Checked
                    splitMain.Panel1Collapsed = Not toolShowInput.Checked AndAlso Not toolShowResult.Checked
                    splitMain.Visible = toolShowInput.Checked OrElse toolShowResult.Checked OrElse toolShowBeam.Checked OrElse toolShowFreq.Checked
                    objInit.blnShowResult = toolShowResult.Checked

                Case toolShowBeam.Name
                    splitRight.Panel1Collapsed = Not toolShowBeam.Checked
                    splitMain.Panel2Collapsed = Not toolShowBeam.Checked AndAlso Not toolShowFreq.Checked
                    splitMain.Visible = toolShowInput.Checked OrElse toolShowResult.Checked OrElse toolShowBeam.Checked OrElse toolShowFreq.Checked
                    objInit.blnShowBeam = toolShowBeam.Checked

                Case toolShowFreq.Name
                    splitRight.Panel2Collapsed = Not toolShowFreq.Checked
                    splitMain.Panel2Collapsed = Not toolShowBeam.Checked AndAlso Not toolShowFreq.Checked
                    splitMain.Visible = toolShowInput.Checked OrElse toolShowResult.Checked OrElse toolShowBeam.Checked OrElse toolShowFreq.Checked
                    objInit.blnShowFreq = toolShowFreq.Checked

                Case toolShowMap.Name
                    If toolShowMap.Checked Then
                        ' Checking the button adds the map and unchecking removes it. No flag is
                        ' stored here.
                        AddMap()
                    Else
                        RemoveMap()
                    End If

                Case toolMapAutoUpdate.Name
                    objInit.blnMapAutoUpdate = toolMapAutoUpdate.Checked
                    ' The map is refreshed right away so that turning auto-update on takes effect
                    ' without waiting for the next edit.
                    UpdateMap()

                Case toolUseCR355ROP.Name
                    ' The assumption belongs to the input data, so it is copied and undone with
                    ' it. Results are recomputed before the map, so the map draws the new outcome.
                    objInit.currentData.AssumptionUseCR355ROP = toolUseCR355ROP.Checked
                    UpdateResult(Nothing)
                    UpdateMap()

            End Select

        ElseIf TypeOf sender Is ToolStripSplitButton Then

            If CType(sender, ToolStripSplitButton).Name = toolReport.Name Then
                ' Clicking the main face of the report split button re-enters this handler as if
                ' the default report item had been chosen. `e` is passed as `Nothing` because the
                ' handler never reads it.
                tool_Click(mnuReportDefault, Nothing)
            End If

        ElseIf TypeOf sender Is ToolStripMenuItem Then

            Select Case CType(sender, ToolStripMenuItem).Name
                Case mnuWorstCaseESLocation.Name
                    ' The four earth-station search items differ only in the first two flags. The
                    ' first is True for the worst-case items and False for the best-case ones. The
                    ' second is False for the TP variants. The third flag is True in every case.
                    FindESLocation(True, True, True)

                Case mnuWorstCaseESLocationTP.Name
                    FindESLocation(True, False, True)

                Case mnuBestCaseESLocation.Name
                    FindESLocation(False, True, True)

                Case mnuBestCaseESLocationTP.Name
                    FindESLocation(False, False, True)

                Case mnuReportDefault.Name
                    Dim fiReport As FileInfo = Main.REPORT_AP30BDOWN
                    If fiReport.Exists Then
                        ' The report is built only when the default template file exists. The
                        ' result is opened only when the builder returns a non-empty string.
                        Dim strReport As String = Main.ConstructReport(Me.ParentForm, fiReport.FullName, ConstructLocalVariables(objInit.currentData, cBeamDataViewer, Nothing), "", Nothing)
                        If strReport <> "" AndAlso TypeOf Me Is frmDock Then
                            Main.OpenLink(Me, strReport)
                        End If
                    ElseIf Main.MessageBox(Me, "frmAppendix30B_A4_Downlink.tool_Click.mnuReportDefault.PathNotFound", "Default Report Not Found", frmMessage.enumMessage.typExclamation, "The default report for an Appendix30B Annex4 Downlink Analysis was not found. Please contact support to help you solve this issue.", frmMessage.enumButton.Button1, "Cancel", "Contact Support", "", "", False) = frmMessage.enumButton.Button2 Then
                        Dim strSubject As String = "ZendaDor Support Request"
                        ' The body carries the same message key as the dialog plus the full path
                        ' that was checked, so support can see which location was expected.
                        Dim strBody As String = "Error Message: frmAppendix30B_A4_Downlink.tool_Click.mnuReportDefault.PathNotFound. Examined Path: " & fiReport.FullName
                        Main.ContactSupport(strSubject, strBody)
                    End If

                Case mnuReportCustom.Name
                    Dim strPath As String = ""
                    ' `strPath` is filled by the dialog call. The report is built only when the
                    ' dialog returns True and the chosen file exists; cancelling does nothing.
                    If Main.OpenFileDialog(strPath, Nothing, "Appendix30B Annex 4 Downlink Analysis Template", "Rich Text File (*.rtf)|*.rtf") AndAlso (New FileInfo(strPath)).Exists Then
                        Dim strCustomReport As String = Main.ConstructReport(Me.ParentForm, strPath, ConstructLocalVariables(objInit.currentData, cBeamDataViewer, Nothing), "", Nothing)
                        If strCustomReport <> "" AndAlso TypeOf Me Is frmDock Then
                            Main.OpenLink(Me, strCustomReport)
                        End If
                    End If

            End Select

        End If

    End Sub

    ''' <summary>
    ''' Resets the selected victim grid property to its default. It records an undo entry first,
    ''' then refreshes only the views that the reset affects.
    ''' </summary>
    Private Sub mnuVictimReset_Click(sender As Object, e As EventArgs) Handles mnuVictimReset.Click

        Dim gi As GridItem = pgInputVictim.SelectedGridItem
        Dim strName As String = gi.PropertyDescriptor.Name
        Dim strParent As String = ""
        ' The parent name stays empty for a top-level property. A nested property under a parent
        ' descriptor gets that parent's name, which keeps a nested `FreqData` from triggering the
        ' plot redraw below.
        If gi.Parent IsNot Nothing AndAlso gi.Parent.PropertyDescriptor IsNot Nothing Then
            strParent = gi.Parent.PropertyDescriptor.Name
        End If

        ' `prevData` is a form-level snapshot taken before the reset, so the undo entry holds the
        ' state before the change.
        prevData = objInit.currentData.Clone()
        Dim strUndo As String = objInit.currentData.vData.UndoLabel(gi, "Reset")
        ' An empty label means this item produces no undo entry, but the value is still reset
        ' below.
        If strUndo <> "" Then
            objInit.AddUndoOperation(strUndo, prevData)
        End If

        objInit.currentData.vData.ResetValue(gi)

        ' Only the top-level frequency range feeds the frequency plot, so only its reset redraws
        ' the plot.
        If strParent = "" AndAlso strName = "FreqData" Then
            ShowFreqData(objInit.currentData, freqPlot)
        End If

        pgInputVictim.Refresh()
        UpdateToolbar()

        ' Results and map are recomputed only when the victim data reports that this property
        ' affects them. Purely descriptive fields then skip the costly update.
        If objInit.currentData.vData.RequiresUpdate(gi) Then
            UpdateResult(Nothing)
            UpdateMap()
        End If

    End Sub

    ''' <summary>
    ''' Builds the reset menu entry just before the context menu opens, based on the property
    ''' selected at that moment.
    ''' </summary>
    Private Sub contextVictim_Opening(sender As Object, e As CancelEventArgs) Handles contextVictim.Opening

        Dim gi As GridItem = pgInputVictim.SelectedGridItem
        ' The item is enabled exactly when `ShouldSerializeValue` returns False for the selected
        ' item.
        mnuVictimReset.Enabled = Not objInit.currentData.vData.ShouldSerializeValue(gi)
        If mnuVictimReset.Enabled Then
            Dim strValue As String = objInit.currentData.vData.ResetValueString(gi)
            If strValue = "" Then
                ' An empty reset value is shown as "(none)" so the caption never reads as blank
                ' quotes.
                strValue = "(none)"
            End If
            mnuVictimReset.Text = "Reset to '" & strValue & "'"
        Else
            mnuVictimReset.Text = "Reset"
        End If

    End Sub

    ''' <summary>
    ''' Interferer counterpart of the victim reset. It follows the same steps against `iData` and
    ''' `pgInputInterferer`.
    ''' </summary>
    Private Sub mnuInterfererReset_Click(sender As Object, e As EventArgs) Handles mnuInterfererReset.Click

        Dim gi As GridItem = pgInputInterferer.SelectedGridItem
        Dim strName As String = gi.PropertyDescriptor.Name
        Dim strParent As String = ""
        If gi.Parent IsNot Nothing AndAlso gi.Parent.PropertyDescriptor IsNot Nothing Then
            strParent = gi.Parent.PropertyDescriptor.Name
        End If

        prevData = objInit.currentData.Clone()
        Dim strUndo As String = objInit.currentData.iData.UndoLabel(gi, "Reset")
        If strUndo <> "" Then
            objInit.AddUndoOperation(strUndo, prevData)
        End If

        objInit.currentData.iData.ResetValue(gi)

        ' The interferer's top-level `FreqData` also redraws the shared `freqPlot`.
        If strParent = "" AndAlso strName = "FreqData" Then
            ShowFreqData(objInit.currentData, freqPlot)
        End If

        pgInputInterferer.Refresh()
        UpdateToolbar()

        ' As with the victim, results and map are recomputed only when the interferer data says
        ' this property requires it.
        If objInit.currentData.iData.RequiresUpdate(gi) Then
            UpdateResult(Nothing)
            UpdateMap()
        End If

    End Sub

    ''' <summary>
    ''' Interferer counterpart of the victim menu opening: it enables the entry and shows the reset
    ''' value in its caption.
    ''' </summary>
    Private Sub contextInterferer_Opening(sender As Object, e As CancelEventArgs) Handles contextInterferer.Opening

        Dim gi As GridItem = pgInputInterferer.SelectedGridItem
        mnuInterfererReset.Enabled = Not objInit.currentData.iData.ShouldSerializeValue(gi)
        If mnuInterfererReset.Enabled Then
            Dim strValue As String = objInit.currentData.iData.ResetValueString(gi)
            If strValue = "" Then
                strValue = "(none)"
            End If
            mnuInterfererReset.Text = "Reset to '" & strValue & "'"
        Else
            mnuInterfererReset.Text = "Reset"
        End If

    End Sub

#Region "INIT Objects"

    ''' <summary>
    ''' Serialisable session state for the window. It holds the source snapshot, the working copy
    ''' and the view flags, and it inherits the undo and redo history from `Undo_Redo`.
    ''' </summary>
    <Serializable()> Public Class InitObject
        Inherits Undo_Redo
        Implements IDisposable

        ''' <summary>
        ''' Snapshot that Reset copies back from. Every constructor sets it to a clone, so it never
        ''' shares an object with `currentData`.
        ''' </summary>
        Public origData As InputDataHolder

        Public currentData As InputDataHolder

        ''' <summary>
        ''' The four panel flags start True, so a new analysis opens with every panel visible. The
        ''' map and its auto-update start off.
        ''' </summary>
        Public blnShowInput As Boolean = True
        Public blnShowResult As Boolean = True
        Public blnShowBeam As Boolean = True
        Public blnShowFreq As Boolean = True
        Public blnShowMap As Boolean = False
        Public blnMapAutoUpdate As Boolean = False

        Public cBeamData As ctrlBeamDataViewer.SaveData

        Public Sub New()

            currentData = New InputDataHolder()
            origData = currentData.Clone()

        End Sub

        Public Sub New(ByVal obj As Coordination.Appendix30B_Annex4.ResultDownlink)

            ' Builds the working data from a stored downlink result, then keeps an independent
            ' clone of it as the reset point.
            currentData = New InputDataHolder(obj)
            origData = currentData.Clone()

        End Sub

        Public Sub New(ByVal obj As frmAppendix30B_A4_Downlink.InputDataHolder)

            ' The supplied holder itself becomes the working data, not a copy. Only `origData` is
            ' cloned from it.
            currentData = obj
            origData = obj.Clone()

        End Sub

#Region "IDisposable Support"
        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            ' Both holders are disposed on the first call only. `disposedValue` makes any later
            ' call do nothing.
            If Not Me.disposedValue Then
                If disposing Then
                    origData.Dispose()
                    currentData.Dispose()
                End If
            End If
            Me.disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class

    ''' <summary>
    ''' One full input state for the analysis. It holds the grid-editable victim and interferer
    ''' data, the beam display objects drawn on the map, and the assignment frequency overlap. It is
    ''' deep-cloned for undo, redo and reset.
    ''' </summary>
    <Serializable()> Public Class InputDataHolder
        Implements ICloneable, IDisposable

        Public vData As gInputDataVictim

        Public vSA As BeamDataObjects.bServiceAreaData = Nothing
        Public vCO As BeamDataObjects.bContourData = Nothing
        Public vES As BeamDataObjects.bEarthStationData = Nothing
        ''' <summary>
        ''' Victim test point list. It is created together with the other victim display objects.
        ''' </summary>
        Public vTP As BeamDataObjects.bEarthStationList = Nothing

        Public iData As gInputDataInterferer

        Public iCO As BeamDataObjects.bContourData = Nothing

        Public assData As Coordination.Appendix30B_Annex4.AssignmentOverlapData = Nothing

        ''' <summary>
        ''' Initialised to True, but every constructor overwrites it: the default constructor from
        ''' the options, the result constructor from the result.
        ''' </summary>
        Public AssumptionUseCR355ROP As Boolean = True


        Public Sub New()

            vData = New gInputDataVictim()

            ' Default state uses zeroed placeholder antenna and service-area objects at longitude
            ' 0. This gives the map something valid to hold before real data is loaded.
            vCO = New BeamDataObjects.bContourData(New Antenna_SpaceStation.Simple(0, 0, True), 0, True)
            vSA = New BeamDataObjects.bServiceAreaData(New ServiceArea_SpaceStation.Simple(0, "SA", "1", True), 0, "SA", "1", True)
            vES = New BeamDataObjects.bEarthStationData("Victim ES Location", New PointF(0, 0), BeamDataObjects.bEarthStationData.typES.Specific, 0)
            vES.image = My.Resources.es_antenna
            vES.selectedImage = My.Resources.es_antenna_large
            vTP = New BeamDataObjects.bEarthStationList("Victim Test Points", New Coordination.Data.cGroupData(), 0)
            ' The default test list gets a single point at (0, 0) that refers back to its own
            ' list.
            vTP.Data.Add(New BeamDataObjects.bEarthStationList.bEarthStationChild("Test Point 1", New PointF(0, 0), vTP, Nothing))
            vTP.blnShowRefSitSE = True

            iData = New gInputDataInterferer()

            iCO = New BeamDataObjects.bContourData(New Antenna_SpaceStation.Simple(0, 0, True), 0, True)

            ' All three overlap frequencies default to the same 3400–4200 MHz band.
            assData = New Coordination.Appendix30B_Annex4.AssignmentOverlapData(New Frequency("3400", "4200", Frequency.enumType.MHz), New Frequency("3400", "4200", Frequency.enumType.MHz), New Frequency("3400", "4200", Frequency.enumType.MHz))

            AssumptionUseCR355ROP = Options.Options.AnalysisAP30B_A4UseCR355ROP

        End Sub

        ''' <summary>
        ''' Rebuilds the input state from a stored downlink result. It locates the victim and
        ''' interferer space stations by walking up the parent chain from the earth station and
        ''' emission records.
        ''' </summary>
        Public Sub New(ByVal obj As Coordination.Appendix30B_Annex4.ResultDownlink)

            ' The victim longitude is the orbital position of the space station three parent
            ' levels above the earth station.
            Dim dVictimLongitude As Single = obj.vES.Parent.Parent.Parent.OrbitalPosition.Value

            vData = New gInputDataVictim(obj)

            Dim refSADef As ServiceArea_SpaceStation.interfaceSpaceStationSA = Nothing

            ' The victim service area is looked up by number only when the parent has one. If
            ' there is no number, or the lookup finds nothing, the area is built from a null
            ' definition with the fallback name "SA" and number "1".
            If obj.vES.Parent.SANumber.HasValue = True Then
                refSADef = obj.vES.Parent.Parent.Diagrams.FindSA(obj.vES.Parent.SANumber.Value, True)
                If refSADef Is Nothing Then
                    vSA = New BeamDataObjects.bServiceAreaData(refSADef, dVictimLongitude, "SA", "1", True)
                Else
                    vSA = New BeamDataObjects.bServiceAreaData(refSADef, dVictimLongitude, refSADef.SAName(), refSADef.SANumber(), True)
                End If
            Else
                vSA = New BeamDataObjects.bServiceAreaData(refSADef, dVictimLongitude, "SA", "1", True)
            End If

            Dim refANT As Antenna_SpaceStation.interfaceSpaceStationAntenna = obj.vES.Parent.Parent.Diagrams.antennaCO
            vCO = New BeamDataObjects.bContourData(refANT, dVictimLongitude, True)

            iData = New gInputDataInterferer(obj)

            ' The interferer longitude and contour antenna come from the interfering emission's
            ' ancestors, in the same way as the victim's.
            Dim dIntLongitude As Single = obj.iEmiss.Parent.Parent.Parent.OrbitalPosition.Value
            Dim refIntANT As Antenna_SpaceStation.interfaceSpaceStationAntenna = obj.iEmiss.Parent.Parent.Diagrams.antennaCO
            iCO = New BeamDataObjects.bContourData(refIntANT, dIntLongitude, True)

            ' `vES` is assigned only when the result has a stored earth station location.
            ' Otherwise it stays `Nothing`, and `Clone` and `Dispose` both skip it.
            If obj.vESLocation.HasValue = True Then
                vES = New BeamDataObjects.bEarthStationData("Victim ES Location", obj.vESLocation.Value, BeamDataObjects.bEarthStationData.typES.Specific, dVictimLongitude)
                vES.image = My.Resources.es_antenna
                vES.selectedImage = My.Resources.es_antenna_large
            End If

            Dim grp As Coordination.Data.cGroupData = obj.vEmiss.Parent
            ' Test points are built from the group that owns the victim emission.
            vTP = New BeamDataObjects.bEarthStationList("Victim Test Points", grp, dVictimLongitude)
            vTP.blnShowRefSitSE = True

            ' The overlap data object from the result is assigned directly, without cloning.
            assData = obj.freq

            AssumptionUseCR355ROP = obj.AssumptionUseCR355ROP

        End Sub

        ''' <summary>
        ''' Converts the editable victim grid data into data-layer objects and links them into one
        ''' hierarchy: notice to beam to group, with the group holding both the emission and the
        ''' associated earth station. Results are returned through the `ByRef` parameters.
        ''' </summary>
        Public Sub ToVData(ByRef vNotice As Coordination.Data.cNoticeData, ByRef vBeam As Coordination.Data.cBeamData, ByRef vGroup As Coordination.Data.cGroupData, ByRef vEmiss As Coordination.Data.cEmissionData, ByRef vES As Coordination.Data.cAssociatedEarthStationData)

            vNotice = vData.Notice.ToNoticeData()
            vBeam = vData.Beam.ToBeamData()
            vGroup = vData.Group.ToGroupData()
            vEmiss = vData.Emiss.ToEmissionData()
            vES = vData.ES.ToAssociatedEarthStationData()

            vNotice.AddBeam(vBeam)
            vBeam.AddGroup(vGroup)
            vGroup.AddEmission(vEmiss)
            vGroup.AddAssociatedEarthStation(vES)

        End Sub

        Public Sub ToIData(ByRef iNotice As Coordination.Data.cNoticeData, ByRef iBeam As Coordination.Data.cBeamData, ByRef iGroup As Coordination.Data.cGroupData, ByRef iEmiss As Coordination.Data.cEmissionData)

            ' Same conversion and linking for the interferer. It stops at the emission because the
            ' interferer has no associated earth station.
            iNotice = iData.Notice.ToNoticeData()
            iBeam = iData.Beam.ToBeamData()
            iGroup = iData.Group.ToGroupData()
            iEmiss = iData.Emiss.ToEmissionData()

            iNotice.AddBeam(iBeam)
            iBeam.AddGroup(iGroup)
            iGroup.AddEmission(iEmiss)

        End Sub

        ''' <summary>
        ''' Deep copy. The parameterless constructor first builds fresh default display objects.
        ''' Each one that the source actually has is disposed and replaced by a clone of the
        ''' source's object. Where the source holds `Nothing`, the clone keeps the default object
        ''' instead.
        ''' </summary>
        Public Function Clone() As InputDataHolder
            Dim retObject As New InputDataHolder()
            With retObject
                If Me.vData IsNot Nothing Then .vData = Me.vData.Clone()

                If vSA IsNot Nothing Then .vSA.Dispose() : .vSA = vSA.Clone()
                If vCO IsNot Nothing Then .vCO.Dispose() : .vCO = vCO.Clone()
                If vES IsNot Nothing Then .vES.Dispose() : .vES = vES.Clone()
                If vTP IsNot Nothing Then .vTP.Dispose() : .vTP = vTP.Clone()

                If Me.iData IsNot Nothing Then .iData = Me.iData.Clone()

                If iCO IsNot Nothing Then .iCO.Dispose() : .iCO = iCO.Clone()

                ' `assData` is cloned without a null check, so every holder passed here is
                ' expected to have overlap data.
                .assData = assData.Clone()

                ' Copied last so the value read from the options by the parameterless constructor
                ' is replaced by the source's setting.
                .AssumptionUseCR355ROP = Me.AssumptionUseCR355ROP

            End With
            Return retObject
        End Function

        ''' <summary>
        ''' Exposes the typed `Clone` through `ICloneable`, so callers holding only the interface
        ''' still get a full deep copy.
        ''' </summary>
        Public Function ICloneable_Clone() As Object Implements ICloneable.Clone
            Return Clone()
        End Function

#Region "IDisposable Support"
        Private disposedValue As Boolean ' To detect redundant calls

        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    ' Only the five beam display objects are disposed. The grid data and overlap
                    ' data are left alone.
                    If Not vSA Is Nothing Then vSA.Dispose()
                    If Not vTP Is Nothing Then vTP.Dispose()
                    If Not vCO Is Nothing Then vCO.Dispose()
                    If Not vES Is Nothing Then vES.Dispose()
                    If Not iCO Is Nothing Then iCO.Dispose()
                End If
            End If
            Me.disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class
#End Region

#Region "INPUT Objects"

    <Serializable()> Partial Public Class gInputDataVictim
        Implements ISerializable

        ''' <summary>
        ''' `NonSerialized` so that handlers attached to this event are not carried into the
        ''' serialised data.
        ''' </summary>
        <NonSerialized()> Public Event MoveOrbitalPositionRoutine As EventHandler(Of Coordination.Data.gNoticeData.MoveEventArgs)

        ''' <summary>
        ''' This category attribute and those below group the sub-objects in the property grid. The
        ''' expandable converter lets each one be opened in place.
        ''' </summary>
        <Category("Victim Data")> _
        <DisplayName("Network Parameters")> _
        <Description("Victim Network Parameters.")> _
        <TypeConverter(GetType(modExpandableObjectConverter))>
        Public Property Notice As Coordination.Data.gNoticeData

        <Category("Victim Data")> _
        <DisplayName("Beam Parameters")> _
        <Description("Victim Beam Parameters.")> _
        <TypeConverter(GetType(modExpandableObjectConverter))>
        Public Property Beam As Coordination.Data.gBeamData

        <Category("Victim Data")> _
        <DisplayName("Group Parameters")> _
        <Description("Group Parameters.")> _
        <TypeConverter(GetType(modExpandableObjectConverter))>
        Public Property Group As Coordination.Data.gGroupData

        <Category("Victim Data")> _
        <DisplayName("Emission Parameters")> _
        <Description("Emission Parameters.")> _
        <TypeConverter(GetType(modExpandableObjectConverter))>
        Public Property Emiss As Coordination.Data.gEmissionData

        <Category("Victim Data")> _
        <DisplayName("Associated Earth Station Parameters")> _
        <Description("Associated Earth Station Parameters.")> _
        <TypeConverter(GetType(modExpandableObjectConverter))>
        Public Property ES As Coordination.Data.gAssociatedEarthStationData

        ''' <summary>
        ''' Edited through a custom frequency converter and drop-down editor rather than as plain
        ''' text.
        ''' </summary>
        <Category("Victim Data")>
        <DisplayName("Frequency Range")>
        <Description("Frequency data.")>
        <TypeConverter(GetType(Coordination.Data.FrequencyConverter))>
        <Editor(GetType(Coordination.Data.FrequencyEditor), GetType(UITypeEditor))>
        Public Property FreqData As Frequencies
        ''' <summary>
        ''' Kept as the reference value for the reset and serialisation checks.
        ''' </summary>
        Private FreqData_Default As Frequencies
#Disable Warning IDE1006 ' Naming Styles
        Private Function ShouldSerializeFreqData() As Boolean
#Enable Warning IDE1006 ' Naming Styles
            ' Returns True when the current value equals the stored default, and this result
            ' drives the reset menu's enabled state.
            Return Me.FreqData.Equals(FreqData_Default)
        End Function
        Private Sub ResetFreqData()
            ' Reset builds a new `Frequencies` from the default's data instead of assigning the
            ' default object. The property and the default therefore never share one instance.
            Me.FreqData = New Frequencies(FreqData_Default.Data, False, 0L)
        End Sub
        Private Function ValidateUpdateFreqData(objValue As Object) As Boolean

            ' Only a `Frequencies` instance is accepted. Anything else shows a format message and
            ' returns False so the caller can reject the edit.
            If TypeOf objValue Is Frequencies Then
                ValidateUpdateFreqData = True
            Else
                Main.MessageBox(Nothing, "frmAppendix30B_A4_Downlink.gInputDataVictim.ValidateUpdateFreqData.UnableToParse", "Invalid Format", frmMessage.enumMessage.typExclamation, "Frequency Data is of an incorrect format.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                ValidateUpdateFreqData = False
            End If

        End Function

        <Category("Victim Data")> _
        <DisplayName("Analysis Frequency")> _
        <Description("Frequency data.")> _
        Public Property Freq As String
        ''' <summary>
        ''' Nullable, so the default may be "no value". Comparisons and resets use its string form.
        ''' </summary>
        Private Freq_Default As System.Nullable(Of Single)
        Private Function ShouldSerializeFreq() As Boolean
            ' Compares the displayed text with the default's text, not the parsed number.
            Return (Me.Freq = Freq_Default.ToString)
        End Function
        Private Sub ResetFreq()
            ' Reset restores all three related fields together: the text, the cleared `Freq_Maths`
            ' and the parsed value. This keeps them from disagreeing after a reset.
            Me.Freq = Freq_Default.ToString()
            Me.Freq_Maths = ""
            Me.Freq_Value = Freq_Default
        End Sub
        Private Freq_Maths As String
        ''' <summary>
        ''' Parsed numeric form of `Freq`, kept beside the text and restored to the default on
        ''' reset.
        ''' </summary>
        Public Freq_Value As System.Nullable(Of Single)

        Private Note_Default As String

    End Class

#End Region

End Class
