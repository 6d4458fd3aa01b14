' Holds the editable inputs of a PFD downlink analysis window and connects its property grids,
' beam viewer, toolbar and context menus to an undo history. InputDataHolder collects the victim
' and interferer settings, service areas, contour, earth station and beam pointing locations, and
' a PFD limit. It is built either from defaults or from a stored analysis result. InitObject keeps
' the working copy next to a clone of the source data, so Reset can go back to it. Every edit
' handler saves a clone of the state before the change, updates the grid and toolbar, and
' recomputes pointing, the result and the map only when the edit calls for it.
Imports ZendaDor.PFD_Downlink_Limits
Imports ZendaDor.Antenna_SpaceStation
Imports ZendaDor.BeamDataObjects
Imports System.ComponentModel

Partial Public Class frmPFD_Downlink
    Inherits frmDock
    Implements frmDockInterface

#Region "Variables"
#Region "Declarations"
    <Serializable()>
    Partial Public Class InputDataHolder
        Implements ICloneable, IDisposable


        ''' <summary>
        ''' Victim side: grid settings, service area, test point list and a single earth station
        ''' location, all drawn at the victim's orbital position.
        ''' </summary>
        Public vData As gInputDataVictim
        Public vSA As bServiceAreaData = Nothing
        Public vTP As bEarthStationList = Nothing
        Public vES As bEarthStationData = Nothing

        ''' <summary>
        ''' Interferer side: grid settings, antenna contour, service area and an optional beam
        ''' pointing location; iPointing stays Nothing unless a pointing is supplied.
        ''' </summary>
        Public iData As gInputDataInterferer
        Public iCO As bContourData = Nothing
        Public iSA As bServiceAreaData = Nothing
        Public iPointing As bEarthStationData = Nothing
        ''' <summary>
        ''' PFD limit used by the result calculation; the limit dialog replaces it.
        ''' </summary>
        Public limit As interfaceLimit



        ''' <summary>
        ''' Builds a placeholder holder with every object at orbital position 0, an empty test point
        ''' list, an earth station at point (0,0) and a StandardFixed limit built from -115 and
        ''' 1000. iPointing is left Nothing.
        ''' </summary>
        Sub New()
            Dim dblOrbPos As Single = 0
            Me.vData = New gInputDataVictim
            Me.vSA = New bServiceAreaData(New ServiceArea_SpaceStation.Simple(dblOrbPos, "SA", "1", True), dblOrbPos, "SA", "1", True)
            Me.vTP = New bEarthStationList("Victim Test Points", New Coordination.Data.cGroupData(), dblOrbPos)
            Me.vES = New bEarthStationData("Victim ES Location", New PointF(dblOrbPos, 0), bEarthStationData.typES.Specific, dblOrbPos)
            Me.vES.image = My.Resources.es_antenna
            Me.vES.selectedImage = My.Resources.es_antenna_large

            ' The interferer objects use the same orbital position, 0, as the victim ones.
            dblOrbPos = 0
            Me.iData = New gInputDataInterferer()
            Me.iCO = New bContourData(New Simple(dblOrbPos, 0, True), dblOrbPos, True)
            Me.iSA = New bServiceAreaData(New ServiceArea_SpaceStation.Simple(dblOrbPos, "SA", "1", True), dblOrbPos, "SA", "1", True)

            Me.limit = New StandardFixed(-115, 1000)
        End Sub

        ''' <summary>
        ''' Builds the holder from a stored GSO downlink result. With no victim group, the victim's
        ''' orbital position comes from the interferer emission's satellite, the service area is a
        ''' default simple one and the test point list starts empty. With a group, the group's
        ''' satellite gives the position, its service area is looked up by number, and the group
        ''' supplies the test points. vES is created only when the result carries a calculation
        ''' result, so otherwise it stays Nothing.
        ''' </summary>
        Sub New(obj As Coordination.PFD_DownlinkGSO.ResultDownlink)
            If obj.vGroup Is Nothing Then
                ' Three Parent steps up from the interferer emission reach the object that owns
                ' OrbitalPosition, so the victim is placed at the interferer's position.
                Dim dblOrbPos As Single = obj.iEmiss.Parent.Parent.Parent.OrbitalPosition.Value
                Me.vData = New gInputDataVictim(obj)
                Dim sa As New ServiceArea_SpaceStation.Simple(dblOrbPos, "SA", "1", True)
                Me.vSA = New bServiceAreaData(sa, dblOrbPos, sa.SAName(), sa.SANumber(), True)
                If Not obj.Result Is Nothing Then
                    Me.vES = New bEarthStationData("Victim ES Location", obj.Result.esLocation, bEarthStationData.typES.Specific, dblOrbPos)
                    Me.vES.image = My.Resources.es_antenna
                    Me.vES.selectedImage = My.Resources.es_antenna_large
                End If
                Me.vTP = New bEarthStationList("Victim Test Points", New Coordination.Data.cGroupData(), dblOrbPos)
            Else
                Dim dblOrbPos As Single = obj.vGroup.Parent.Parent.OrbitalPosition.Value
                Me.vData = New gInputDataVictim(obj)
                Dim sa As ServiceArea_SpaceStation.interfaceSpaceStationSA = Nothing
                ' A missing SANumber and a failed FindSA lookup end the same way: a
                ' bServiceAreaData holding a Nothing area with the default name "SA" and number
                ' "1". Only a found area supplies its own name and number.
                If obj.vGroup.SANumber.HasValue Then
                    sa = obj.vGroup.Parent.Diagrams.FindSA(obj.vGroup.SANumber.Value, True)
                    If sa Is Nothing Then
                        Me.vSA = New bServiceAreaData(sa, dblOrbPos, "SA", "1", True)
                    Else
                        Me.vSA = New bServiceAreaData(sa, dblOrbPos, sa.SAName(), sa.SANumber(), True)
                    End If
                Else
                    Me.vSA = New bServiceAreaData(sa, dblOrbPos, "SA", "1", True)
                End If
                If Not obj.Result Is Nothing Then
                    Me.vES = New bEarthStationData("Victim ES Location", obj.Result.esLocation, bEarthStationData.typES.Specific, dblOrbPos)
                    Me.vES.image = My.Resources.es_antenna
                    Me.vES.selectedImage = My.Resources.es_antenna_large
                End If
                Me.vTP = New bEarthStationList("Victim Test Points", obj.vGroup, dblOrbPos)
            End If

            Me.iData = New gInputDataInterferer(obj)
            ' Interferer position and antenna are read from the emission's own ancestry, whichever
            ' victim branch ran above; the contour comes from the antennaCO diagram.
            Dim dblOP As Single = obj.iEmiss.Parent.Parent.Parent.OrbitalPosition.Value
            Dim ant As interfaceSpaceStationAntenna = obj.iEmiss.Parent.Parent.Diagrams.antennaCO
            Me.iCO = New bContourData(ant, dblOP, True)
            Dim sa2 As ServiceArea_SpaceStation.interfaceSpaceStationSA = Nothing
            ' Same fallback rule as the victim: name "SA" and number "1" unless the service area
            ' number exists and FindSA returns an area.
            If obj.iEmiss.Parent.SANumber.HasValue Then
                sa2 = obj.iEmiss.Parent.Parent.Diagrams.FindSA(obj.iEmiss.Parent.SANumber.Value, True)
                If sa2 Is Nothing Then
                    Me.iSA = New bServiceAreaData(sa2, dblOP, "SA", "1", True)
                Else
                    Me.iSA = New bServiceAreaData(sa2, dblOP, sa2.SAName(), sa2.SANumber(), True)
                End If
            Else
                Me.iSA = New bServiceAreaData(sa2, dblOP, "SA", "1", True)
            End If

            ' The pointing object is labelled "Int. Beam Pointing".
            ' cBeamDataViewer_AfterObjectChanged matches that exact name to decide whether a
            ' change redraws the map.
            If obj.iPointing.HasValue Then
                If obj.iPointing.HasValue Then
                    Me.iPointing = New bEarthStationData("Int. Beam Pointing", obj.iPointing.Value, bEarthStationData.typES.BeamPointing, dblOP)
                End If
            End If

            ' The limit comes from the result instead of the default StandardFixed.
            Me.limit = obj.limit
        End Sub

        ''' <summary>
        ''' Builds the holder from an Appendix 30 Annex 4 result. Unlike the GSO constructor, it
        ''' reads vGroup with no Nothing check, takes the victim earth station from vESLocation
        ''' (created only when it has a value) and never sets iPointing.
        ''' </summary>
        Sub New(obj As Coordination.Appendix30_Annex4.ResultData)
            Dim dblOrbPos As Single = obj.vGroup.Parent.Parent.OrbitalPosition.Value
            Me.vData = New gInputDataVictim(obj)
            Dim sa As ServiceArea_SpaceStation.interfaceSpaceStationSA = Nothing
            If obj.vGroup.SANumber.HasValue Then
                sa = obj.vGroup.Parent.Diagrams.FindSA(obj.vGroup.SANumber.Value, True)
                If sa Is Nothing Then
                    Me.vSA = New bServiceAreaData(sa, dblOrbPos, "SA", "1", True)
                Else
                    Me.vSA = New bServiceAreaData(sa, dblOrbPos, sa.SAName(), sa.SANumber(), True)
                End If
            Else
                Me.vSA = New bServiceAreaData(sa, dblOrbPos, "SA", "1", True)
            End If
            If obj.vESLocation.HasValue Then
                Me.vES = New bEarthStationData("Victim ES Location", obj.vESLocation.Value, bEarthStationData.typES.Specific, dblOrbPos)
                Me.vES.image = My.Resources.es_antenna
                Me.vES.selectedImage = My.Resources.es_antenna_large
            End If
            Me.vTP = New bEarthStationList("Victim Test Points", obj.vGroup, dblOrbPos)

            ' Interferer position, contour and service area follow the same steps as the GSO
            ' constructor.
            Dim dblOP As Single = obj.iEmiss.Parent.Parent.Parent.OrbitalPosition.Value
            Me.iData = New gInputDataInterferer(obj)
            Dim ant As interfaceSpaceStationAntenna = obj.iEmiss.Parent.Parent.Diagrams.antennaCO
            Me.iCO = New bContourData(ant, dblOP, True)
            Dim sa2 As ServiceArea_SpaceStation.interfaceSpaceStationSA = Nothing
            If obj.iEmiss.Parent.SANumber.HasValue Then
                sa2 = obj.iEmiss.Parent.Parent.Diagrams.FindSA(obj.iEmiss.Parent.SANumber.Value, True)
                If sa2 Is Nothing Then
                    Me.iSA = New bServiceAreaData(sa2, dblOP, "SA", "1", True)
                Else
                    Me.iSA = New bServiceAreaData(sa2, dblOP, sa2.SAName(), sa2.SANumber(), True)
                End If
            Else
                Me.iSA = New bServiceAreaData(sa2, dblOP, "SA", "1", True)
            End If

            Me.limit = obj.Limit
        End Sub

        ''' <summary>
        ''' Builds the holder from an Appendix 30 Annex 1 result in the same way as the Annex 4
        ''' constructor: vGroup is required, vES depends on vESLocation, and iPointing stays
        ''' Nothing.
        ''' </summary>
        Sub New(obj As Coordination.Appendix30_Annex1.ResultData)
            Dim dblOrbPos As Single = obj.vGroup.Parent.Parent.OrbitalPosition.Value
            Me.vData = New gInputDataVictim(obj)
            Dim sa As ServiceArea_SpaceStation.interfaceSpaceStationSA = Nothing
            If obj.vGroup.SANumber.HasValue Then
                sa = obj.vGroup.Parent.Diagrams.FindSA(obj.vGroup.SANumber.Value, True)
                If sa Is Nothing Then
                    Me.vSA = New bServiceAreaData(sa, dblOrbPos, "SA", "1", True)
                Else
                    Me.vSA = New bServiceAreaData(sa, dblOrbPos, sa.SAName(), sa.SANumber(), True)
                End If
            Else
                Me.vSA = New bServiceAreaData(sa, dblOrbPos, "SA", "1", True)
            End If
            If obj.vESLocation.HasValue Then
                Me.vES = New bEarthStationData("Victim ES Location", obj.vESLocation.Value, bEarthStationData.typES.Specific, dblOrbPos)
                Me.vES.image = My.Resources.es_antenna
                Me.vES.selectedImage = My.Resources.es_antenna_large
            End If
            Me.vTP = New bEarthStationList("Victim Test Points", obj.vGroup, dblOrbPos)

            Me.iData = New gInputDataInterferer(obj)
            Dim ant As interfaceSpaceStationAntenna = obj.iEmiss.Parent.Parent.Diagrams.antennaCO
            Dim dblOP As Single = obj.iEmiss.Parent.Parent.Parent.OrbitalPosition.Value
            Me.iCO = New bContourData(ant, dblOP, True)
            ' Same service area fallback as above: default "SA"/"1" unless a numbered area is
            ' found.
            Dim sa2 As ServiceArea_SpaceStation.interfaceSpaceStationSA = Nothing
            If obj.iEmiss.Parent.SANumber.HasValue Then
                sa2 = obj.iEmiss.Parent.Parent.Diagrams.FindSA(obj.iEmiss.Parent.SANumber.Value, True)
                If sa2 Is Nothing Then
                    Me.iSA = New bServiceAreaData(sa2, dblOP, "SA", "1", True)
                Else
                    Me.iSA = New bServiceAreaData(sa2, dblOP, sa2.SAName(), sa2.SANumber(), True)
                End If
            Else
                Me.iSA = New bServiceAreaData(sa2, dblOP, "SA", "1", True)
            End If

            Me.limit = obj.Limit
        End Sub


#Region "IDisposable Support"
        Private disposedValue As Boolean  ' To detect redundant calls
#End Region
    End Class

    ''' <summary>
    ''' Session state of one analysis window: the working data, a clone of the starting data that
    ''' Reset restores, display and behaviour toggles, and saved beam viewer state. The undo and
    ''' redo history comes from Undo_Redo.
    ''' </summary>
    <Serializable()>
    Public Class InitObject
        Inherits Undo_Redo
        Implements IDisposable


        Public origData As InputDataHolder
        Public currentData As InputDataHolder
        ''' <summary>
        ''' When True, editing a child of the interferer's Emiss property calls UpdateLockedPowerPSD
        ''' so the related power or PSD value is adjusted along with it.
        ''' </summary>
        Public blnLockPowerPSD As Boolean = True
        Public blnShowInput As Boolean = True
        Public blnShowResult As Boolean = True
        Public blnShowBeam As Boolean = True
        ''' <summary>
        ''' Map display and map auto-update start off; the toolbar buttons change them.
        ''' </summary>
        Public blnShowMap As Boolean = False
        Public blnMapAutoUpdate As Boolean = False
        ''' <summary>
        ''' Tracks whether the interferer beam pointing takes part in the analysis; the
        ''' steerable-beam menu mirrors it each time it opens.
        ''' </summary>
        Public blnUsePointing As Boolean = False
        Public cBeamData As ctrlBeamDataViewer.SaveData

        Sub New()
            ' origData is cloned only after currentData is fully built, so Reset returns to the
            ' state the window started with.
            Me.currentData = New InputDataHolder
            Me.origData = Me.currentData.Clone
        End Sub

        Sub New(obj As Coordination.PFD_DownlinkGSO.ResultDownlink)
            Me.currentData = New InputDataHolder(obj)
            ' Only this constructor sets blnUsePointing from the source; the others leave it
            ' False.
            Me.blnUsePointing = obj.iPointing.HasValue
            Me.origData = Me.currentData.Clone
        End Sub

        Sub New(obj As Coordination.Appendix30_Annex4.ResultData)
            Me.currentData = New InputDataHolder(obj)
            Me.origData = Me.currentData.Clone
        End Sub

        Sub New(obj As Coordination.Appendix30_Annex1.ResultData)
            Me.currentData = New InputDataHolder(obj)
            Me.origData = Me.currentData.Clone
        End Sub

        Sub New(obj As Coordination.Appendix5.Res554Data)
            Me.currentData = New InputDataHolder(obj)
            Me.origData = Me.currentData.Clone
        End Sub

        ''' <summary>
        ''' The given holder becomes currentData itself, not a clone, so later edits also change the
        ''' caller's object. Only origData is a separate clone.
        ''' </summary>
        Sub New(obj As InputDataHolder)
            Me.currentData = obj
            Me.origData = obj.Clone
        End Sub

#Region "IDisposable Support"
        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            ' Both holders are disposed at most once. disposedValue is set even when disposing is
            ' False, so a later Dispose(True) no longer releases them.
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
#End Region
#End Region
#Region "Datagrids"
#Region "Uplink"
    Private Sub pgInputInterferer_SelectedGridItemChanged(sender As Object, e As SelectedGridItemChangedEventArgs) Handles pgInputInterferer.SelectedGridItemChanged
        ' Passes the newly selected interferer grid row on so selection-dependent display can
        ' follow it.
        UpdateSelectedInterferer(Me.pgInputInterferer.SelectedGridItem)
    End Sub

    ''' <summary>
    ''' Runs after the grid has already stored the new value. prevData still holds the state cloned
    ''' after the previous change, so it is what goes onto the undo stack and what the power/PSD
    ''' lock compares against. If ValidateUpdate rejects the edit, nothing happens, not even a new
    ''' baseline.
    ''' </summary>
    Private Sub pgInputInterferer_PropertyValueChanged(s As Object, e As PropertyValueChangedEventArgs) Handles pgInputInterferer.PropertyValueChanged
        If TypeOf s Is PropertyGrid AndAlso TypeOf CType(s, PropertyGrid).SelectedObject Is gInputDataInterferer Then
            Dim gIn As gInputDataInterferer = CType(CType(s, PropertyGrid).SelectedObject, gInputDataInterferer)
            If gIn.ValidateUpdate(e) Then
                Dim strMsg As String = gIn.UndoLabel(e.ChangedItem, "Modify")
                If strMsg <> "" Then objInit.AddUndoOperation(strMsg, prevData)

                Dim strPropertyName As String = e.ChangedItem.PropertyDescriptor.Name
                Dim parentPropertyName As String = ""
                If e.ChangedItem.Parent IsNot Nothing AndAlso e.ChangedItem.Parent.PropertyDescriptor IsNot Nothing Then
                    parentPropertyName = e.ChangedItem.Parent.PropertyDescriptor.Name
                End If

                ' Only direct children of the Emiss property count. The previous emission and the
                ' changed property name let UpdateLockedPowerPSD work out which value to adjust.
                If parentPropertyName = "Emiss" AndAlso objInit.blnLockPowerPSD Then objInit.currentData.iData.Emiss.UpdateLockedPowerPSD(prevData.iData.Emiss, strPropertyName)

                ' prevData is re-cloned only after the lock adjustment, so the next edit's undo
                ' entry includes that adjustment.
                prevData = objInit.currentData.Clone
                Me.pgInputInterferer.Refresh()
                UpdateToolbar()

                ' Edits that RequiresUpdate does not flag stop at the grid and toolbar refresh.
                ' Flagged edits recompute pointing, the result and the map.
                If gIn.RequiresUpdate(e.ChangedItem) Then
                    UpdatePointing()
                    UpdateResult(Nothing)
                    UpdateMap(True)
                End If
            End If
        End If
    End Sub
#End Region
    Private Sub cBeamDataViewer_BeforeObjectChanged(sender As Object, e As ctrlBeamDataViewer.BeforeEventArgs) Handles cBeamDataViewer.BeforeObjectChanged
        ' The viewer raises this before changing its object, so the clone still holds the
        ' unchanged state; it becomes both the undo entry and the new prevData baseline.
        prevData = objInit.currentData.Clone
        AddUndoOperation(e.strChange, prevData)
    End Sub

    Private Sub cBeamDataViewer_AfterObjectChanged(sender As Object, e As ctrlBeamDataViewer.AfterEventArgs) Handles cBeamDataViewer.AfterObjectChanged
        ' Ignored during initialization so that loading the viewer creates no recalculation.
        If Not Me.IsInitialized Then Exit Sub
        ' Editing the PFD map object turns the map display off, in both the toolbar check state
        ' and the saved flag.
        If TypeOf e.obj Is bPFDMap Then
            Me.toolShowMap.Checked = False
            objInit.blnShowMap = False
        End If
        UpdateResult(Nothing)
        ' The result is always recomputed, but the map is redrawn only for contour, service area
        ' or interferer pointing changes. The victim earth station, named "Victim ES Location",
        ' does not redraw it here.
        If TypeOf e.obj Is bContourData OrElse TypeOf e.obj Is bServiceAreaData Then
            UpdateMap(True)
        End If
        If TypeOf e.obj Is bEarthStationData Then
            If CType(e.obj, bEarthStationData).DiagramName = "Int. Beam Pointing" Then UpdateMap(True)
        End If
    End Sub
#End Region

    Private Sub btnCompatibilityRefresh_Click(sender As Object, e As EventArgs) Handles btnCompatibilityRefresh.Click
        ' Re-runs full initialization with the same session state, so current data, flags and
        ' history are kept.
        Me.Initialize(objInit)
    End Sub

    ''' <summary>
    ''' Shows the undo and redo availability and labels in the toolbar; call it after any change to
    ''' the history.
    ''' </summary>
    Private Sub UpdateToolbar()
        Me.toolUndo.Enabled = objInit.UndoEnabled
        Me.toolUndo.Text = objInit.UndoText
        Me.toolRedo.Enabled = objInit.RedoEnabled
        Me.toolRedo.Text = objInit.RedoText
    End Sub

#Region "Toolbar"
    ''' <summary>
    ''' One handler serves many toolbar items and menu entries. It branches first on the control
    ''' type and then on Name, so a new item must also be added to the Handles list and to the
    ''' matching Select block.
    ''' </summary>
    Private Sub tool_Click(sender As Object, e As EventArgs) Handles toolReset.Click, toolUndo.Click, toolRedo.Click, mnuWorstCaseESLocation.Click, mnuBestCaseESLocation.Click, toolShowMap.Click, toolMapAutoUpdate.Click, toolReport.ButtonClick, mnuReportDefault.Click, mnuReportCustom.Click, toolLimit.Click, mnuWorstCaseESLocationTP.Click, mnuBestCaseESLocationTP.Click, mnuUseBeamPointing.Click, mnuWorstCaseBeamPointing.Click, mnuBestCaseBeamPointing.Click, mnuShowInput.Click, mnuShowResult.Click, mnuShowBeam.Click
        If TypeOf sender Is ToolStripButton Then
            Select Case CType(sender, ToolStripButton).Name
                Case toolReset.Name
                    ' The current state goes onto the undo stack first, and currentData then gets
                    ' a clone of origData, so origData stays unchanged for later resets.
                    AddUndoOperation("Reset to source data", objInit.currentData.Clone)
                    objInit.currentData = objInit.origData.Clone

                    ' The pointing menu check follows whether the restored data has a pointing
                    ' object; blnUsePointing is not changed here.
                    Me.mnuUseBeamPointing.Checked = (objInit.currentData.iPointing IsNot Nothing)

                    DisplayData()
                    UpdateMap(True)
                Case Me.toolUndo.Name
                    'perform undo
                    Dim obj As Object = objInit.PerformUndo(objInit.currentData.Clone)
                    If TypeOf obj Is InputDataHolder Then objInit.currentData = obj
                    DisplayData()
                    UpdateMap(True)
                Case Me.toolRedo.Name
                    'perform Redo
                    Dim obj As Object = objInit.PerformRedo(objInit.currentData.Clone)
                    If TypeOf obj Is InputDataHolder Then objInit.currentData = obj
                    DisplayData()
                    UpdateMap(True)
                Case Me.toolLockPowerPSD.Name
                    objInit.blnLockPowerPSD = Me.toolLockPowerPSD.Checked
                Case Me.toolShowMap.Name
                    If Me.toolShowMap.Checked Then
                        AddMap()
                    Else
                        RemoveMap()
                    End If
                Case Me.toolMapAutoUpdate.Name
                    objInit.blnMapAutoUpdate = Me.toolMapAutoUpdate.Checked
                    UpdateMap(True)
                ' ToVDataForLimit and ToIDataForLimit receive locals that start as Nothing. Only
                ' the two group objects are passed to the dialog, together with the current limit.
                Case Me.toolLimit.Name
                    Using f As New frmPFDDownlinkLimit()
                        Dim vNoticeData As Coordination.Data.cNoticeData = Nothing
                        Dim vBeamData As Coordination.Data.cBeamData = Nothing
                        Dim vGroupData As Coordination.Data.cGroupData = Nothing
                        objInit.currentData.ToVDataForLimit(vNoticeData, vBeamData, vGroupData)
                        Dim iNoticeData As Coordination.Data.cNoticeData = Nothing
                        Dim iBeamData As Coordination.Data.cBeamData = Nothing
                        Dim iGroupData As Coordination.Data.cGroupData = Nothing
                        Dim iEmissData As Coordination.Data.cEmissionData = Nothing
                        objInit.currentData.ToIDataForLimit(iNoticeData, iBeamData, iGroupData, iEmissData)

                        f.Initialize(objInit.currentData.limit, vGroupData, iGroupData)
                        ' Cancel leaves data and history untouched. OK pushes the old state before
                        ' replacing the limit, then recomputes everything that depends on the
                        ' limit.
                        If f.ShowDialog() = Windows.Forms.DialogResult.OK Then
                            AddUndoOperation("Change PFD Limit", objInit.currentData.Clone)
                            objInit.currentData.limit = f.Data
                            UpdatePointing()
                            UpdateResult(Nothing)
                            UpdateMap(True)
                        End If
                    End Using
            End Select
        ElseIf TypeOf sender Is ToolStripSplitButton Then
            ' Clicking the main part of the split button acts like choosing the default report
            ' entry.
            If CType(sender, ToolStripSplitButton).Name = toolReport.Name Then tool_Click(mnuReportDefault, Nothing)
        ElseIf TypeOf sender Is ToolStripMenuItem Then
            Select Case CType(sender, ToolStripMenuItem).Name
                Case mnuShowInput.Name
                    UpdateDisplay()
                    objInit.blnShowInput = mnuShowInput.Checked
                Case mnuShowResult.Name
                    UpdateDisplay()
                    objInit.blnShowResult = mnuShowResult.Checked
                Case mnuShowBeam.Name
                    UpdateDisplay()
                    objInit.blnShowBeam = mnuShowBeam.Checked
                ' The first argument is True for worst case and False for best case; the second is
                ' True for the variants that search the victim test points.
                Case Me.mnuWorstCaseESLocation.Name
                    FindESLocation(True, False)
                Case Me.mnuWorstCaseESLocationTP.Name
                    FindESLocation(True, True)

                Case Me.mnuBestCaseESLocation.Name
                    FindESLocation(False, False)
                Case Me.mnuBestCaseESLocationTP.Name
                    FindESLocation(False, True)
                ' Adds or removes the pointing object to match the new check state, then
                ' recomputes the result and the map.
                Case Me.mnuUseBeamPointing.Name
                    objInit.blnUsePointing = Me.mnuUseBeamPointing.Checked
                    If Me.mnuUseBeamPointing.Checked Then
                        AddBeamPointing(True)
                    Else
                        RemoveBeamPointing(True)
                    End If
                    UpdateResult(Nothing)
                    UpdateMap(True)
                Case Me.mnuBestCaseBeamPointing.Name
                    ' Best and worst pointing searches first switch pointing on if it is off, so
                    ' FindPointingLocation has a pointing object to move. The first argument is
                    ' False for best case and True for worst case.
                    If Not Me.mnuUseBeamPointing.Checked Then
                        Me.mnuUseBeamPointing.Checked = True
                        objInit.blnUsePointing = True
                        AddBeamPointing(True)
                        UpdateResult(Nothing)
                        UpdateMap(True)
                    End If
                    FindPointingLocation(False, False)
                Case Me.mnuWorstCaseBeamPointing.Name
                    If Not Me.mnuUseBeamPointing.Checked Then
                        Me.mnuUseBeamPointing.Checked = True
                        objInit.blnUsePointing = True
                        AddBeamPointing(True)
                        UpdateResult(Nothing)
                        UpdateMap(True)
                    End If
                    FindPointingLocation(True, False)
                Case Me.mnuReportDefault.Name
                    ' Builds the report from the default template file, filling it with variables
                    ' from the current data, the pointing flag and the beam viewer. The output is
                    ' opened only when a file name comes back.
                    Dim f As System.IO.FileInfo = Main.REPORT_PFD
                    If f.Exists Then
                        Dim NewFilename As String = Main.ConstructReport(MyBase.ParentForm, f.FullName, frmPFD_Downlink.ConstructLocalVariables(objInit.currentData, objInit.blnUsePointing, Me.cBeamDataViewer), "", Nothing)
                        If NewFilename <> "" AndAlso TypeOf Me Is frmDock Then Main.OpenLink(Me, NewFilename)
                    Else
                        ' If the template is missing, the message offers Cancel or Contact
                        ' Support. Only the second button sends a support request, which includes
                        ' the path that was checked.
                        If Main.MessageBox(Me, "frmPFD_Downlink.tool_Click.mnuReportDefault.PathNotFound", "Default Report Not Found", frmMessage.enumMessage.typExclamation, "The default report for a PFD Downlink Analysis was not found. Please contact support to help you solve this issue.", frmMessage.enumButton.Button1, "Cancel", "Contact Support", "", "", False) = frmMessage.enumButton.Button2 Then
                            Dim strSubject As String = "ZendaDor Support Request"
                            Dim strBody As String = "Error Message: frmPFD_Downlink.tool_Click.mnuReportDefault.PathNotFound. Examined Path: " & f.FullName
                            Main.ContactSupport(strSubject, strBody)
                        End If
                    End If
                Case Me.mnuReportCustom.Name
                    Dim strFilePath As String = ""
                    ' Lets the user pick an RTF template. Nothing happens if the dialog is
                    ' cancelled or the chosen file does not exist.
                    If Main.OpenFileDialog(strFilePath, Nothing, "PFD Downlink Analysis Template", "Rich Text File (*.rtf)|*.rtf") Then
                        Dim f As New System.IO.FileInfo(strFilePath)
                        If f.Exists Then
                            Dim NewFilename As String = Main.ConstructReport(MyBase.ParentForm, strFilePath, frmPFD_Downlink.ConstructLocalVariables(objInit.currentData, objInit.blnUsePointing, Me.cBeamDataViewer), "", Nothing)
                            If NewFilename <> "" AndAlso TypeOf Me Is frmDock Then Main.OpenLink(Me, NewFilename)
                        End If
                    End If
            End Select
        End If
    End Sub

    Private Sub toolFindESLocation_DropDownOpening(sender As Object, e As EventArgs) Handles toolFindESLocation.DropDownOpening
        'find out relevant data
        Dim blnVictimTestPoints As Boolean = NeedVictimTestPoints(objInit.currentData)
        Dim blnHasVictimTestPoints As Boolean = (objInit.currentData.vTP IsNot Nothing AndAlso objInit.currentData.vTP.Data IsNot Nothing AndAlso objInit.currentData.vTP.Data.Count > 0)
        ' The service area searches need both the vSA object and its SA. The test point variants
        ' are shown only when NeedVictimTestPoints allows them and enabled only when at least one
        ' test point exists.
        Dim blnHasVictimServiceArea As Boolean = (objInit.currentData.vSA IsNot Nothing AndAlso objInit.currentData.vSA.SA IsNot Nothing)

        Me.mnuBestCaseESLocation.Enabled = blnHasVictimServiceArea
        Me.mnuWorstCaseESLocation.Enabled = blnHasVictimServiceArea

        Me.mnuBestCaseESLocationTP.Visible = blnVictimTestPoints
        Me.mnuWorstCaseESLocationTP.Visible = blnVictimTestPoints
        Me.mnuBestCaseESLocationTP.Enabled = blnHasVictimTestPoints
        Me.mnuWorstCaseESLocationTP.Enabled = blnHasVictimTestPoints
    End Sub

    Private Sub toolSteerableBeamPointing_DropDownOpening(sender As Object, e As EventArgs) Handles toolSteerableBeamPointing.DropDownOpening
        ' The check mark is taken from the stored flag each time the menu opens, because other
        ' handlers set the flag without opening the menu.
        Me.mnuUseBeamPointing.Checked = objInit.blnUsePointing
    End Sub

#End Region

#Region "Contextmenu"
    ''' <summary>
    ''' Resets the selected victim property to its default. The clone is taken before ResetValue
    ''' because the value has not changed yet. Unlike an interferer edit, this path never touches
    ''' the power/PSD lock or the pointing.
    ''' </summary>
    Private Sub mnuVictimReset_Click(sender As Object, e As EventArgs) Handles mnuVictimReset.Click
        Dim objItem As GridItem = pgInputVictim.SelectedGridItem
        Dim strPropertyName As String = objItem.PropertyDescriptor.Name
        Dim parentPropertyName As String = ""
        If objItem.Parent IsNot Nothing AndAlso objItem.Parent.PropertyDescriptor IsNot Nothing Then parentPropertyName = objItem.Parent.PropertyDescriptor.Name

        prevData = objInit.currentData.Clone
        Dim strMsg As String = objInit.currentData.vData.UndoLabel(objItem, "Reset")
        If strMsg <> "" Then objInit.AddUndoOperation(strMsg, prevData)

        objInit.currentData.vData.ResetValue(objItem)

        Me.pgInputVictim.Refresh()
        UpdateToolbar()

        ' As with grid edits, the result and map are recomputed only for properties that
        ' RequiresUpdate flags.
        If objInit.currentData.vData.RequiresUpdate(objItem) Then
            UpdateResult(Nothing)
            UpdateMap(True)
        End If
    End Sub

    Private Sub contextVictim_Opening(sender As Object, e As CancelEventArgs) Handles contextVictim.Opening
        Dim objItem As GridItem = pgInputVictim.SelectedGridItem
        ' The menu's enabled state comes from ShouldSerializeValue. Its text shows the value a
        ' reset would restore, with "(none)" for an empty string.
        Me.mnuVictimReset.Enabled = Not objInit.currentData.vData.ShouldSerializeValue(objItem)
        If Me.mnuVictimReset.Enabled Then
            Dim strValue As String = objInit.currentData.vData.ResetValueString(objItem)
            If strValue = "" Then strValue = "(none)"
            Me.mnuVictimReset.Text = "Reset to '" & strValue & "'"
        Else
            Me.mnuVictimReset.Text = "Reset"
        End If
    End Sub

    ''' <summary>
    ''' Interferer version of the reset. Because prevData is cloned before the reset,
    ''' UpdateLockedPowerPSD can compare against the emission as it was before.
    ''' </summary>
    Private Sub mnuInterfererReset_Click(sender As Object, e As EventArgs) Handles mnuInterfererReset.Click
        Dim objItem As GridItem = pgInputInterferer.SelectedGridItem
        Dim strPropertyName As String = objItem.PropertyDescriptor.Name
        Dim parentPropertyName As String = ""
        If objItem.Parent IsNot Nothing AndAlso objItem.Parent.PropertyDescriptor IsNot Nothing Then parentPropertyName = objItem.Parent.PropertyDescriptor.Name

        prevData = objInit.currentData.Clone
        Dim strMsg As String = objInit.currentData.iData.UndoLabel(objItem, "Reset")
        If strMsg <> "" Then objInit.AddUndoOperation(strMsg, prevData)

        objInit.currentData.iData.ResetValue(objItem)

        If parentPropertyName = "Emiss" AndAlso objInit.blnLockPowerPSD Then objInit.currentData.iData.Emiss.UpdateLockedPowerPSD(prevData.iData.Emiss, strPropertyName)

        Me.pgInputInterferer.Refresh()
        UpdateToolbar()

        If objInit.currentData.iData.RequiresUpdate(objItem) Then
            UpdateResult(Nothing)
            UpdateMap(True)
        End If
    End Sub

    ''' <summary>
    ''' Mirrors contextVictim_Opening for the interferer grid and its reset entry.
    ''' </summary>
    Private Sub contextInterferer_Opening(sender As Object, e As CancelEventArgs) Handles contextInterferer.Opening
        Dim objItem As GridItem = pgInputInterferer.SelectedGridItem
        Me.mnuInterfererReset.Enabled = Not objInit.currentData.iData.ShouldSerializeValue(objItem)
        If Me.mnuInterfererReset.Enabled Then
            Dim strValue As String = objInit.currentData.iData.ResetValueString(objItem)
            If strValue = "" Then strValue = "(none)"
            Me.mnuInterfererReset.Text = "Reset to '" & strValue & "'"
        Else
            Me.mnuInterfererReset.Text = "Reset"
        End If
    End Sub
#End Region

End Class
