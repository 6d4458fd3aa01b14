' Holds the editable input of a bidirectional C/I form and handles its toolbar, menus and
' property-grid reset commands. InitObject keeps a baseline InputDataHolder, a working copy and
' the form's view flags, and gets its undo/redo stack from Undo_Redo. InputDataHolder bundles
' victim and interferer input with diagram, test-point, location, frequency-overlap and constraint
' objects, built either with placeholder defaults or from a CI.ResultBI. It can also rebuild
' notice/beam/group/emission chains from that input. Editing handlers follow one order: clone the
' working data as the undo snapshot, change the working data, then refresh the grids, results and
' map.
Imports ZendaDor.Coordination
Imports ZendaDor.Coordination.Data
Imports ZendaDor.BeamDataObjects
Imports ZendaDor.Antenna_SpaceStation
Imports ZendaDor.ServiceArea_SpaceStation
Imports ZendaDor.AGGSO_SpaceStation
Imports WinApp = System.Windows.Forms

Partial Public Class frmCI_Bi
    Inherits frmDock
    Implements frmDockInterface

#Region "Init Object"
    ''' <summary>
    ''' Per-form state. origData is the baseline that Reset returns to and currentData is what the
    ''' grids edit. Every constructor makes the two distinct instances through Clone, so editing
    ''' currentData leaves the baseline object alone. Dispose releases both.
    ''' </summary>
    <Serializable()> Public Class InitObject
        Inherits Undo_Redo
        Implements IDisposable

        Public origData, currentData As InputDataHolder
        ''' <summary>
        ''' Mirrors toolLockPowerPSD. When True, resetting a property under Emiss in either grid
        ''' calls UpdateLockedPowerPSD with the pre-reset emission values.
        ''' </summary>
        Public blnLockPowerPSD As Boolean = True
        ''' <summary>
        ''' The show flags store the check state of the matching menu items. tool_Click writes each
        ''' one after calling UpdateDisplay.
        ''' </summary>
        Public blnShowInput As Boolean = True
        Public blnShowResult As Boolean = True
        Public blnShowBeam As Boolean = True
        Public blnShowFreq As Boolean = True
        ''' <summary>
        ''' The map starts hidden and without auto update. blnMapAutoUpdate is rewritten from
        ''' toolMapAutoUpdate on every click of that button.
        ''' </summary>
        Public blnShowMap As Boolean = False
        Public blnMapAutoUpdate As Boolean = False
        Public cBeamData As ctrlBeamDataViewer.SaveData

        Public Sub New()
            Me.currentData = New InputDataHolder
            Me.origData = Me.currentData.Clone
        End Sub
        ''' <summary>
        ''' Working data is built from a computed result and the baseline is a clone of it, so Reset
        ''' restores the result's inputs.
        ''' </summary>
        Public Sub New(ByVal obj As ZendaDor.Coordination.CI.ResultBI)
            Me.currentData = New InputDataHolder(obj)
            Me.origData = Me.currentData.Clone
        End Sub
        ''' <summary>
        ''' The passed holder itself becomes the baseline, and only the working data is a clone. The
        ''' caller's object is therefore owned by this InitObject and is disposed with it.
        ''' </summary>
        Public Sub New(ByVal obj As InputDataHolder)
            Me.origData = obj
            Me.currentData = obj.Clone
        End Sub
#Region "IDisposable Support"
        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            ' disposedValue makes a second Dispose call do nothing, so the holders are never
            ' disposed twice through this object.
            If Not Me.disposedValue Then
                If disposing Then
                    Me.origData.Dispose()
                    Me.currentData.Dispose()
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
    ''' Complete input for one bidirectional run. The v-prefixed fields come from the victim side of
    ''' a result (vData is a gInputDataVictim) and the i-prefixed fields from the interferer side.
    ''' Clone and Dispose treat the b*Data objects as owned by the holder.
    ''' </summary>
    <Serializable()> Public Class InputDataHolder
        Implements ICloneable
        Implements IDisposable

        Public vData As gInputDataVictim
        ''' <summary>
        ''' When built from a result, vGSO, vES and iGSO can stay Nothing, so any consumer of them
        ''' must check first. vSA, vCO and vTP are always assigned by both constructors.
        ''' </summary>
        Public vGSO As bGSOData = Nothing
        Public vSA As bServiceAreaData = Nothing
        Public vTP As bEarthStationList = Nothing
        Public vCO As bContourData = Nothing
        Public vES As bEarthStationData = Nothing

        Public iData As gInputDataInterferer
        Public iGSO As bGSOData = Nothing

        Public assData As CI.AssignmentOverlapData = Nothing
        ''' <summary>
        ''' Nothing means no constraints are applied. The result constructor stores a clone, so
        ''' dialog edits do not reach the result's own constraints.
        ''' </summary>
        Public objConstraints As Constraints = Nothing

        ''' <summary>
        ''' Placeholder input: every diagram is a Simple object at orbital position 0, which lets
        ''' the form open with no result.
        ''' </summary>
        Public Sub New()
            Dim GSO As Single = 0.0
            vData = New gInputDataVictim

            ' The same position value is passed both to each Simple diagram and to its wrapper, so
            ' the two agree.
            vCO = New bContourData(New Antenna_SpaceStation.Simple(GSO, 0, True), GSO, True)
            vSA = New bServiceAreaData(New ServiceArea_SpaceStation.Simple(GSO, "SA", "1", True), GSO, "SA", "1", True)
            vTP = New bEarthStationList("Victim Test Points", New cGroupData, GSO)
            vES = New bEarthStationData("ES Location", New PointF(GSO, 0), bEarthStationData.typES.Specific, GSO)
            ' The images are assigned after construction, so each new bEarthStationData needs them
            ' set again, as the result constructor does.
            vES.image = My.Resources.es_antenna
            vES.selectedImage = My.Resources.es_antenna_large
            vGSO = New bGSOData(New AGGSO_SpaceStation.Simple(GSO, 0, True), GSO, True)

            Dim GSO_I As Single = 0.0
            iData = New gInputDataInterferer

            iGSO = New bGSOData(New AGGSO_SpaceStation.Simple(GSO_I, 0, True), GSO_I, True)
            ' The three overlap frequencies default to the same 3400 to 4200 MHz range, passed as
            ' strings with an explicit MHz unit.
            assData = New CI.AssignmentOverlapData(New Frequency("3400", "4200", Frequency.enumType.MHz), New Frequency("3400", "4200", Frequency.enumType.MHz), New Frequency("3400", "4200", Frequency.enumType.MHz))
            objConstraints = Nothing
        End Sub
        ''' <summary>
        ''' Copies a computed result back into editable form by walking its Parent chains to reach
        ''' the beam diagrams and orbital positions.
        ''' </summary>
        Public Sub New(ByVal obj As CI.ResultBI)
            vData = New gInputDataVictim(obj)

            ' The victim orbital position is read three Parent levels above the emission. The same
            ' value is passed to every victim diagram object so they share one position.
            Dim v_gso As Single = obj.vEmiss.Parent.Parent.Parent.OrbitalPosition.Value

            ' The contour diagram is reached through the victim earth station's parents, while the
            ' orbital position and the AGGSO diagram are reached through the emission's parents.
            Dim cAntennaCO As interfaceSpaceStationAntenna = obj.vES.Parent.Parent.Diagrams.antennaCO
            vCO = New bContourData(cAntennaCO, v_gso, True)

            Dim cServiceArea As interfaceSpaceStationSA = Nothing

            ' There are three cases. With no SANumber, or with a number that FindSA cannot match,
            ' the wrapper gets a Nothing service area named "SA" with number "1". Otherwise it
            ' takes the found area's own name and number. vSA is therefore never Nothing, but
            ' vSA.SA can be, and toolFindESLocation_DropDownOpening checks exactly that.
            If obj.vES.Parent.SANumber.HasValue Then
                cServiceArea = obj.vES.Parent.Parent.Diagrams.FindSA(obj.vES.Parent.SANumber.Value, True)
                If cServiceArea Is Nothing Then
                    Me.vSA = New bServiceAreaData(cServiceArea, v_gso, "SA", "1", True)
                Else
                    Me.vSA = New bServiceAreaData(cServiceArea, v_gso, cServiceArea.SAName, cServiceArea.SANumber, True)
                End If
            Else
                Me.vSA = New bServiceAreaData(cServiceArea, v_gso, "SA", "1", True)
            End If

            ' The test-point list is taken from the victim earth station's parent, at the victim
            ' position.
            vTP = New bEarthStationList("Victim Test Points", obj.vES.Parent, v_gso)

            ' Without a stored location vES stays Nothing, unlike the default constructor, which
            ' always creates one.
            If obj.vESLocation.HasValue Then
                vES = New bEarthStationData("Victim ES Location", obj.vESLocation.Value, bEarthStationData.typES.Specific, v_gso)
                vES.image = My.Resources.es_antenna
                vES.selectedImage = My.Resources.es_antenna_large
            End If

            ' The stored aggsoCO is preferred. Without it, antennaCO is converted with ToAGGSO
            ' using the beam's Gain. If either antennaCO or Gain is missing, vGSO stays Nothing.
            If obj.vEmiss.Parent.Parent.Diagrams.aggsoCO Is Nothing Then
                If obj.vEmiss.Parent.Parent.Diagrams.antennaCO IsNot Nothing AndAlso obj.vEmiss.Parent.Parent.Gain.HasValue Then
                    Dim cAggsoCO As interfaceSpaceStationAGGSO = obj.vEmiss.Parent.Parent.Diagrams.antennaCO.ToAGGSO(obj.vEmiss.Parent.Parent.Gain.Value)
                    vGSO = New bGSOData(cAggsoCO, v_gso, True)
                End If
            Else
                Dim cAggsoCO As interfaceSpaceStationAGGSO = obj.vEmiss.Parent.Parent.Diagrams.aggsoCO
                vGSO = New bGSOData(cAggsoCO, v_gso, True)
            End If

            iData = New gInputDataInterferer(obj)

            ' The interferer uses its own orbital position, read the same way through iEmiss, so
            ' victim and interferer can sit at different positions.
            Dim i_gso As Single = obj.iEmiss.Parent.Parent.Parent.OrbitalPosition.Value
            ' Same fallback on the interferer side. If either antennaCO or Gain is missing,
            ' iGSO stays Nothing.
            If obj.iEmiss.Parent.Parent.Diagrams.aggsoCO Is Nothing Then
                If obj.iEmiss.Parent.Parent.Diagrams.antennaCO IsNot Nothing AndAlso obj.iEmiss.Parent.Parent.Gain.HasValue Then
                    Dim cAggsoCO As interfaceSpaceStationAGGSO = obj.iEmiss.Parent.Parent.Diagrams.antennaCO.ToAGGSO(obj.iEmiss.Parent.Parent.Gain.Value)
                    iGSO = New bGSOData(cAggsoCO, i_gso, True)
                End If
            Else
                Dim cAggsoCO As interfaceSpaceStationAGGSO = obj.iEmiss.Parent.Parent.Diagrams.aggsoCO
                iGSO = New bGSOData(cAggsoCO, i_gso, True)
            End If

            ' This assigns the result's own overlap object, not a clone, so changes made through
            ' assData are seen through obj.freq. Constraints, by contrast, are cloned below.
            assData = obj.freq

            If obj.objConstraints IsNot Nothing Then
                objConstraints = obj.objConstraints.Clone
            End If

        End Sub
        ''' <summary>
        ''' Converts each victim section to its data object and then links them as notice to beam to
        ''' group. The group receives the emission, the associated earth station and a clone of
        ''' FreqData. The ByRef parameters hand every level back to the caller.
        ''' </summary>
        Public Sub ToVData(ByRef vNotice As cNoticeData, ByRef vBeam As cBeamData, ByRef vGroup As cGroupData, ByRef vEmiss As cEmissionData, ByRef vES As cAssociatedEarthStationData)
            vNotice = vData.Notice.ToNoticeData
            vBeam = vData.Beam.ToBeamData
            vGroup = vData.Group.ToGroupData
            vEmiss = vData.Emiss.ToEmissionData
            vES = vData.ES.ToAssociatedEarthStationData

            vNotice.AddBeam(vBeam)
            vBeam.AddGroup(vGroup)
            vGroup.AddEmission(vEmiss)
            vGroup.AddAssociatedEarthStation(vES)
            vGroup.Freq = vData.FreqData.Clone
        End Sub
        ''' <summary>
        ''' Same chain for the interferer, except that there is no associated earth station.
        ''' </summary>
        Public Sub ToIData(ByRef iNotice As cNoticeData, ByRef iBeam As cBeamData, ByRef iGroup As cGroupData, ByRef iEmiss As cEmissionData)
            iNotice = iData.Notice.ToNoticeData
            iBeam = iData.Beam.ToBeamData
            iGroup = iData.Group.ToGroupData
            iEmiss = iData.Emiss.ToEmissionData

            iNotice.AddBeam(iBeam)
            iBeam.AddGroup(iGroup)
            iGroup.AddEmission(iEmiss)
            iGroup.Freq = iData.FreqData.Clone
        End Sub
        ''' <summary>
        ''' Clone starts from a default-constructed holder, so each b*Data field already holds a
        ''' placeholder, which is disposed before the source's clone replaces it. Where a source
        ''' field is Nothing, the copy keeps that placeholder. For example, a holder from a result
        ''' without a victim location has vES Nothing, but its clone has the default "ES Location"
        ''' station.
        ''' </summary>
        Public Function Clone() As InputDataHolder
            Dim obj As New InputDataHolder
            With obj
                If Me.vData IsNot Nothing Then
                    .vData = Me.vData.Clone
                End If
                If Me.vGSO IsNot Nothing Then
                    .vGSO.Dispose()
                    .vGSO = Me.vGSO.Clone
                End If
                If Me.vSA IsNot Nothing Then
                    .vSA.Dispose()
                    .vSA = Me.vSA.Clone
                End If
                If Me.vTP IsNot Nothing Then
                    .vTP.Dispose()
                    .vTP = Me.vTP.Clone
                End If
                If Me.vCO IsNot Nothing Then
                    .vCO.Dispose()
                    .vCO = Me.vCO.Clone
                End If
                If Me.vES IsNot Nothing Then
                    .vES.Dispose()
                    .vES = Me.vES.Clone
                End If

                ' vData, iData, assData and objConstraints are replaced without disposal; only the
                ' b*Data placeholders are disposed first.
                If Me.iData IsNot Nothing Then
                    .iData = Me.iData.Clone
                End If
                If Me.iGSO IsNot Nothing Then
                    .iGSO.Dispose()
                    .iGSO = Me.iGSO.Clone
                End If

                If Me.assData IsNot Nothing Then
                    .assData = Me.assData.Clone
                End If
                If Me.objConstraints IsNot Nothing Then
                    .objConstraints = Me.objConstraints.Clone
                End If
            End With
            Return obj
        End Function
        ''' <summary>
        ''' Explicit ICloneable implementation that returns the typed Clone as Object.
        ''' </summary>
        Function ICloneable_Clone() As Object Implements ICloneable.Clone
            Return Me.Clone
        End Function
#Region "IDisposable Support"
        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            ' Only the b*Data fields that are set are disposed. vData, iData, assData and
            ' objConstraints are left as they are.
            If Not Me.disposedValue Then
                If disposing Then
                    If Me.vGSO IsNot Nothing Then
                        Me.vGSO.Dispose()
                    End If
                    If Me.vSA IsNot Nothing Then
                        Me.vSA.Dispose()
                    End If
                    If Me.vTP IsNot Nothing Then
                        Me.vTP.Dispose()
                    End If
                    If Me.vCO IsNot Nothing Then
                        Me.vCO.Dispose()
                    End If
                    If Me.vES IsNot Nothing Then
                        Me.vES.Dispose()
                    End If
                    If Me.iGSO IsNot Nothing Then
                        Me.iGSO.Dispose()
                    End If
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

#Region "Toolstrip, Menu, Buttons"
    ''' <summary>
    ''' One handler serves every toolbar button, split button and menu item listed. It dispatches
    ''' first on the sender's control type and then on its Name, so each of these controls needs a
    ''' unique Name.
    ''' </summary>
    Private Sub tool_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles toolReset.Click, _
    toolUndo.Click, toolRedo.Click, _
    mnuWorstCaseESLocationMargin.Click, mnuWorstCaseESLocationCI.Click, mnuWorstCaseESLocationC0I0.Click, mnuWorstCaseESLocationCNI.Click, mnuWorstCaseESLocationC0N0I0.Click, mnuWorstCaseESLocationIN.Click, mnuWorstCaseESLocationI0N0.Click, _
    mnuBestCaseESLocationMargin.Click, mnuBestCaseESLocationCI.Click, mnuBestCaseESLocationC0I0.Click, mnuBestCaseESLocationCNI.Click, mnuBestCaseESLocationC0N0I0.Click, mnuBestCaseESLocationIN.Click, mnuBestCaseESLocationI0N0.Click, toolShowMap.Click, toolMapAutoUpdate.Click, toolReport.ButtonClick, mnuReportDefault.Click, mnuReportCustom.Click, _
    mnuWorstCaseESLocationTPMargin.Click, mnuWorstCaseESLocationTPCI.Click, mnuWorstCaseESLocationTPC0I0.Click, mnuWorstCaseESLocationTPCNI.Click, mnuWorstCaseESLocationTPC0N0I0.Click, mnuWorstCaseESLocationTPIN.Click, mnuWorstCaseESLocationTPI0N0.Click, _
    mnuBestCaseESLocationTPMargin.Click, mnuBestCaseESLocationTPCI.Click, mnuBestCaseESLocationTPC0I0.Click, mnuBestCaseESLocationTPCNI.Click, mnuBestCaseESLocationTPC0N0I0.Click, mnuBestCaseESLocationTPIN.Click, mnuBestCaseESLocationTPI0N0.Click, _
    toolLockPowerPSD.Click, mnuShowInput.Click, mnuShowResult.Click, mnuShowBeam.Click, mnuShowFreq.Click, toolConstraints.Click

        If TypeOf sender Is ToolStripButton Then
            Dim tool As ToolStripButton = CType(sender, ToolStripButton)

            Select Case tool.Name
                Case Me.toolReset.Name
                    ' The snapshot is taken and recorded before currentData is overwritten. The
                    ' new working data is a fresh clone of origData, so later edits never touch
                    ' the baseline.
                    Me.prevData = Me.objInit.currentData.Clone
                    Me.AddUndoOperation("Reset to source data", Me.prevData)
                    Me.objInit.currentData = Me.objInit.origData.Clone
                    Me.DisplayData()
                    Me.UpdateMap()
                Case Me.toolUndo.Name
                    ' PerformUndo receives a clone of the current state, which becomes available
                    ' to redo, and returns the earlier one. A result that is not an
                    ' InputDataHolder leaves the data unchanged, but the display and map are still
                    ' refreshed.
                    Dim obj As Object = Me.objInit.PerformUndo(Me.objInit.currentData.Clone)
                    If TypeOf obj Is InputDataHolder Then
                        Me.objInit.currentData = CType(obj, InputDataHolder)
                    End If
                    Me.DisplayData()
                    Me.UpdateMap()
                Case Me.toolRedo.Name
                    Dim obj As Object = Me.objInit.PerformRedo(Me.objInit.currentData.Clone)
                    If TypeOf obj Is InputDataHolder Then
                        Me.objInit.currentData = CType(obj, InputDataHolder)
                    End If
                    Me.DisplayData()
                    Me.UpdateMap()
                Case Me.toolConstraints.Name
                    Using form As New frmCI_Constraints
                        ' The dialog opens on the current constraints in bidirectional mode. Only
                        ' OK stores its Data and recomputes the results and map, and Using
                        ' disposes the dialog on every path.
                        form.Initialize("C/I Bidirectional Calculation", Me.objInit.currentData.objConstraints, Constraint.enumConditionType.BiDirectional)
                        If form.ShowDialog = Windows.Forms.DialogResult.OK Then
                            Me.objInit.currentData.objConstraints = form.Data
                            Me.UpdateResult(Nothing)
                            Me.UpdateMap()
                        End If
                    End Using
                ' This only stores the setting; it is read later when an emission property is
                ' reset.
                Case Me.toolLockPowerPSD.Name
                    Me.objInit.blnLockPowerPSD = Me.toolLockPowerPSD.Checked
                Case Me.toolShowMap.Name
                    ' The button's check state decides whether the map is added or removed.
                    If Me.toolShowMap.Checked Then
                        Me.AddMap()
                    Else
                        Me.RemoveMap()
                    End If
                ' Stores the new setting and then calls UpdateMap, so turning auto update on
                ' refreshes the map straight away.
                Case Me.toolMapAutoUpdate.Name
                    Me.objInit.blnMapAutoUpdate = Me.toolMapAutoUpdate.Checked
                    Me.UpdateMap()
            End Select
        ElseIf TypeOf sender Is ToolStripSplitButton Then
            Dim item As ToolStripSplitButton = CType(sender, ToolStripSplitButton)
            Select Case item.Name
                Case Me.toolReport.Name
                    ' Clicking the main part of the split button re-enters this handler as if the
                    ' default report item had been clicked, with e set to Nothing.
                    Me.tool_Click(Me.mnuReportDefault, Nothing)
            End Select
        ElseIf TypeOf sender Is ToolStripMenuItem Then
            Dim mnu As ToolStripMenuItem = CType(sender, ToolStripMenuItem)

            Select Case mnu.Name
                ' Each show item calls UpdateDisplay first and stores its check state in
                ' InitObject afterwards.
                Case Me.mnuShowInput.Name
                    Me.UpdateDisplay()
                    Me.objInit.blnShowInput = Me.mnuShowInput.Checked
                Case Me.mnuShowResult.Name
                    Me.UpdateDisplay()
                    Me.objInit.blnShowResult = Me.mnuShowResult.Checked
                Case Me.mnuShowBeam.Name
                    Me.UpdateDisplay()
                    Me.objInit.blnShowBeam = Me.mnuShowBeam.Checked
                Case Me.mnuShowFreq.Name
                    Me.UpdateDisplay()
                    Me.objInit.blnShowFreq = Me.mnuShowFreq.Checked
                ' The 28 location items map onto FindESLocation arguments: the first is True for
                ' worst case and False for best case, the second picks one of seven metrics, and
                ' the third is True for the TP menus. For example, mnuBestCaseESLocationTPCI calls
                ' FindESLocation(False, CoverI, True).
                Case Me.mnuWorstCaseESLocationMargin.Name
                    Me.FindESLocation(True, enumMetric.Margin, False)
                Case Me.mnuWorstCaseESLocationCI.Name
                    Me.FindESLocation(True, enumMetric.CoverI, False)
                Case Me.mnuWorstCaseESLocationC0I0.Name
                    Me.FindESLocation(True, enumMetric.C0overI0, False)
                Case Me.mnuWorstCaseESLocationCNI.Name
                    Me.FindESLocation(True, enumMetric.CoverNplusI, False)
                Case Me.mnuWorstCaseESLocationC0N0I0.Name
                    Me.FindESLocation(True, enumMetric.C0overN0plusI0, False)
                Case Me.mnuWorstCaseESLocationIN.Name
                    Me.FindESLocation(True, enumMetric.IoverN, False)
                Case Me.mnuWorstCaseESLocationI0N0.Name
                    Me.FindESLocation(True, enumMetric.I0overN0, False)
                Case Me.mnuWorstCaseESLocationTPMargin.Name
                    Me.FindESLocation(True, enumMetric.Margin, True)
                Case Me.mnuWorstCaseESLocationTPCI.Name
                    Me.FindESLocation(True, enumMetric.CoverI, True)
                Case Me.mnuWorstCaseESLocationTPC0I0.Name
                    Me.FindESLocation(True, enumMetric.C0overI0, True)
                Case Me.mnuWorstCaseESLocationTPCNI.Name
                    Me.FindESLocation(True, enumMetric.CoverNplusI, True)
                Case Me.mnuWorstCaseESLocationTPC0N0I0.Name
                    Me.FindESLocation(True, enumMetric.C0overN0plusI0, True)
                Case Me.mnuWorstCaseESLocationTPIN.Name
                    Me.FindESLocation(True, enumMetric.IoverN, True)
                Case Me.mnuWorstCaseESLocationTPI0N0.Name
                    Me.FindESLocation(True, enumMetric.I0overN0, True)
                Case Me.mnuBestCaseESLocationMargin.Name
                    Me.FindESLocation(False, enumMetric.Margin, False)
                Case Me.mnuBestCaseESLocationCI.Name
                    Me.FindESLocation(False, enumMetric.CoverI, False)
                Case Me.mnuBestCaseESLocationC0I0.Name
                    Me.FindESLocation(False, enumMetric.C0overI0, False)
                Case Me.mnuBestCaseESLocationCNI.Name
                    Me.FindESLocation(False, enumMetric.CoverNplusI, False)
                Case Me.mnuBestCaseESLocationC0N0I0.Name
                    Me.FindESLocation(False, enumMetric.C0overN0plusI0, False)
                Case Me.mnuBestCaseESLocationIN.Name
                    Me.FindESLocation(False, enumMetric.IoverN, False)
                Case Me.mnuBestCaseESLocationI0N0.Name
                    Me.FindESLocation(False, enumMetric.I0overN0, False)
                Case Me.mnuBestCaseESLocationTPMargin.Name
                    Me.FindESLocation(False, enumMetric.Margin, True)
                Case Me.mnuBestCaseESLocationTPCI.Name
                    Me.FindESLocation(False, enumMetric.CoverI, True)
                Case Me.mnuBestCaseESLocationTPC0I0.Name
                    Me.FindESLocation(False, enumMetric.C0overI0, True)
                Case Me.mnuBestCaseESLocationTPCNI.Name
                    Me.FindESLocation(False, enumMetric.CoverNplusI, True)
                Case Me.mnuBestCaseESLocationTPC0N0I0.Name
                    Me.FindESLocation(False, enumMetric.C0overN0plusI0, True)
                Case Me.mnuBestCaseESLocationTPIN.Name
                    Me.FindESLocation(False, enumMetric.IoverN, True)
                Case Me.mnuBestCaseESLocationTPI0N0.Name
                    Me.FindESLocation(False, enumMetric.I0overN0, True)
                Case Me.mnuReportDefault.Name
                    ' The default template is built from the current working data and the beam
                    ' viewer. An empty output path means no report was made, so nothing is opened.
                    Dim fFile As IO.FileInfo = Main.REPORT_CIBI
                    If fFile.Exists Then
                        Dim outputFile As String = Main.ConstructReport(Me.ParentForm, fFile.FullName, Me.ConstructLocalVariables(Me.objInit.currentData, Me.cBeamDataViewer, Nothing), "", Nothing)
                        If outputFile <> "" Then
                            Main.OpenLink(Me, outputFile)
                        End If
                    Else
                        ' When the template is missing, the message offers Cancel and Contact
                        ' Support. Button2 is Contact Support, which sends a support request that
                        ' quotes the message key and the examined path.
                        If Main.MessageBox(Me, "frmCI_Bi.tool_Click.mnuReportDefault.PathNotFound", "Default Report Not Found", frmMessage.enumMessage.typExclamation, "The default report for a C/I Bidirectional Analysis was not found. Please contact support to help you solve this issue.", frmMessage.enumButton.Button1, "Cancel", "Contact Support", "", "", False) = frmMessage.enumButton.Button2 Then
                            Dim subject As String = "ZendaDor Support Request"
                            Dim info As String = "Error Message: frmCI_Bi.tool_Click.mnuReportDefault.PathNotFound. Examined Path: " & fFile.FullName
                            Main.ContactSupport(subject, info)
                        End If
                    End If
                Case Me.mnuReportCustom.Name
                    Dim fTemplate As String = ""
                    ' The template is chosen in a dialog filtered to .rtf. If the dialog is
                    ' cancelled or the file is missing, nothing happens and no message is shown.
                    If Main.OpenFileDialog(fTemplate, Nothing, "C/I Bidirectional Analysis Template", "Rich Text File (*.rtf)|*.rtf") Then
                        Dim fInfo As New System.IO.FileInfo(fTemplate)
                        If fInfo.Exists Then
                            Dim outputFile As String = Main.ConstructReport(Me.ParentForm, fTemplate, Me.ConstructLocalVariables(Me.objInit.currentData, Me.cBeamDataViewer, Nothing), "", Nothing)
                            If outputFile <> "" Then
                                Main.OpenLink(Me, outputFile)
                            End If
                        End If
                    End If
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Menu states are recomputed each time the drop-down opens. Best and worst case items need vSA
    ''' with a non-Nothing SA. The TP submenus are visible when NeedVictimTestPoints says so and
    ''' enabled only when vTP holds at least one entry; with test points needed but a count of 0,
    ''' they show up disabled.
    ''' </summary>
    Private Sub toolFindESLocation_DropDownOpening(sender As Object, e As EventArgs) Handles toolFindESLocation.DropDownOpening
        Dim needsVictimTP As Boolean = Me.NeedVictimTestPoints(Me.objInit.currentData)
        Dim hasVictimTP As Boolean = False
        If Me.objInit.currentData.vTP IsNot Nothing AndAlso Me.objInit.currentData.vTP.Data IsNot Nothing AndAlso Me.objInit.currentData.vTP.Data.Count > 0 Then
            hasVictimTP = True
        End If
        Dim needsSA As Boolean = False
        If Me.objInit.currentData.vSA IsNot Nothing AndAlso Me.objInit.currentData.vSA.SA IsNot Nothing Then
            needsSA = True
        End If
        Me.mnuBestCaseESLocation.Enabled = needsSA
        Me.mnuWorstCaseESLocation.Enabled = needsSA

        Me.mnuBestCaseESLocationTP.Visible = needsVictimTP
        Me.mnuWorstCaseESLocationTP.Visible = needsVictimTP
        Me.mnuBestCaseESLocationTP.Enabled = hasVictimTP
        Me.mnuWorstCaseESLocationTP.Enabled = hasVictimTP
    End Sub

#End Region

#Region "Victim/Interferer Reset"
    ''' <summary>
    ''' Resets the selected victim grid property to its default. The property name and its parent's
    ''' name decide the follow-up work, and the parent name stays "" for top-level properties.
    ''' </summary>
    Private Sub mnuVictimReset_Click(sender As Object, e As EventArgs) Handles mnuVictimReset.Click
        Dim gridItem As WinApp.GridItem = Me.pgInputVictim.SelectedGridItem
        Dim name As String = gridItem.PropertyDescriptor.Name
        Dim parentName As String = ""
        If gridItem.Parent IsNot Nothing AndAlso gridItem.Parent.PropertyDescriptor IsNot Nothing Then
            parentName = gridItem.Parent.PropertyDescriptor.Name
        End If

        ' The snapshot is cloned before ResetValue runs. An undo entry is added only when
        ' UndoLabel returns text, but the reset is applied either way.
        Me.prevData = Me.objInit.currentData.Clone
        Dim eName As String = Me.objInit.currentData.vData.UndoLabel(gridItem, "Reset")
        If eName <> "" Then
            Me.objInit.AddUndoOperation(eName, Me.prevData)
        End If
        Me.objInit.currentData.vData.ResetValue(gridItem)
        ' Under Emiss the current values are already reset, so prevData supplies the old emission
        ' for the locked power/PSD update. A top-level FreqData reset redraws the frequency plot.
        Select Case parentName
            Case "Emiss"
                If Me.objInit.blnLockPowerPSD Then
                    Me.objInit.currentData.vData.Emiss.UpdateLockedPowerPSD(Me.prevData.vData.Emiss, name)
                End If
            Case ""
                If name = "FreqData" Then
                    Me.ShowFreqData(Me.objInit.currentData, Me.freqPlot)
                End If
        End Select
        ' The grid and toolbar are refreshed after every reset. Results and the map are recomputed
        ' only when RequiresUpdate reports that the property affects them.
        Me.pgInputVictim.Refresh()
        Me.UpdateToolbar()
        If Me.objInit.currentData.vData.RequiresUpdate(gridItem) Then
            Me.UpdateResult(Nothing)
            Me.UpdateMap()
        End If
    End Sub
    Private Sub contextVictim_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles contextVictim.Opening
        Dim gridItem As WinApp.GridItem = Me.pgInputVictim.SelectedGridItem

        ' Reset is enabled exactly when ShouldSerializeValue returns False. An empty reset string
        ' is shown as "(none)", which gives the label "Reset to '(none)'".
        Me.mnuVictimReset.Enabled = Not Me.objInit.currentData.vData.ShouldSerializeValue(gridItem)
        If Me.mnuVictimReset.Enabled Then
            Dim val As String = Me.objInit.currentData.vData.ResetValueString(gridItem)
            If val = "" Then val = "(none)"
            Me.mnuVictimReset.Text = "Reset to '" & val & "'"
        Else
            Me.mnuVictimReset.Text = "Reset"
        End If

    End Sub
    ''' <summary>
    ''' Same steps as the victim reset, applied to the interferer grid and iData.
    ''' </summary>
    Private Sub mnuInterfererReset_Click(sender As Object, e As EventArgs) Handles mnuInterfererReset.Click
        Dim gridItem As WinApp.GridItem = Me.pgInputInterferer.SelectedGridItem
        Dim name As String = gridItem.PropertyDescriptor.Name
        Dim parentName As String = ""
        If gridItem.Parent IsNot Nothing AndAlso gridItem.Parent.PropertyDescriptor IsNot Nothing Then
            parentName = gridItem.Parent.PropertyDescriptor.Name
        End If

        ' The snapshot again covers the whole holder, so undoing an interferer reset also restores
        ' the victim side as it was at that moment.
        Me.prevData = Me.objInit.currentData.Clone
        Dim eName As String = Me.objInit.currentData.iData.UndoLabel(gridItem, "Reset")
        If eName <> "" Then
            Me.objInit.AddUndoOperation(eName, Me.prevData)
        End If
        Me.objInit.currentData.iData.ResetValue(gridItem)
        Select Case parentName
            Case "Emiss"
                If Me.objInit.blnLockPowerPSD Then
                    Me.objInit.currentData.iData.Emiss.UpdateLockedPowerPSD(Me.prevData.iData.Emiss, name)
                End If
            Case ""
                If name = "FreqData" Then
                    Me.ShowFreqData(Me.objInit.currentData, Me.freqPlot)
                End If
        End Select
        Me.pgInputInterferer.Refresh()
        Me.UpdateToolbar()
        If Me.objInit.currentData.iData.RequiresUpdate(gridItem) Then
            Me.UpdateResult(Nothing)
            Me.UpdateMap()
        End If
    End Sub
    ''' <summary>
    ''' Same enabling and label rules as the victim context menu, using iData.
    ''' </summary>
    Private Sub contextInterferer_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles contextInterferer.Opening
        Dim gridItem As WinApp.GridItem = Me.pgInputInterferer.SelectedGridItem

        Me.mnuInterfererReset.Enabled = Not Me.objInit.currentData.iData.ShouldSerializeValue(gridItem)
        If Me.mnuInterfererReset.Enabled Then
            Dim val As String = Me.objInit.currentData.iData.ResetValueString(gridItem)
            If val = "" Then val = "(none)"
            Me.mnuInterfererReset.Text = "Reset to '" & val & "'"
        Else
            Me.mnuInterfererReset.Text = "Reset"
        End If

    End Sub
#End Region


End Class
