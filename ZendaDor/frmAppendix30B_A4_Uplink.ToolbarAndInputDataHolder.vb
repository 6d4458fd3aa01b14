Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports ZendaDor.BeamDataObjects
Imports WeifenLuo.WinFormsUI.Docking

Partial Public Class frmAppendix30B_A4_Uplink
    Inherits frmDock
    Implements frmDockInterface

    ''' <summary>
    ''' Handles the toolbar buttons and menu items.
    ''' </summary>
    Private Sub tool_Click(ByVal sender As Object, ByVal e As EventArgs) Handles toolReset.Click, toolUndo.Click, toolRedo.Click, toolShowInput.Click, toolShowResult.Click, toolShowBeam.Click, toolShowFreq.Click, mnuWorstCaseESLocation.Click, mnuWorstCaseESLocationTP.Click, mnuBestCaseESLocation.Click, mnuBestCaseESLocationTP.Click, toolShowMap.Click, toolMapAutoUpdate.Click, toolReport.ButtonClick, mnuReportDefault.Click, mnuReportCustom.Click
        ' A single handler serves every toolbar and menu item, so it dispatches on the sender's
        ' type and then on its Name. Each of these controls needs a distinct Name, or the wrong
        ' case will run.
        If TypeOf sender Is ToolStripButton Then
            Select Case CType(sender, ToolStripButton).Name
                Case toolReset.Name
                    ' The current state is cloned and recorded before it is replaced, so Undo can
                    ' bring back the edits that Reset discards. Taking the clone first means the
                    ' undo entry does not share a reference with the data that is about to change.
                    AddUndoOperation("Reset to source data", objInit.currentData.Clone)
                    objInit.currentData = objInit.origData.Clone
                    DisplayData()
                    UpdateMap()

                Case toolUndo.Name
                    ' A clone of the current state goes into the undo history, so later edits to
                    ' currentData cannot alter what Redo would restore.
                    Dim objData As Object = objInit.PerformUndo(objInit.currentData.Clone)
                    ' currentData is replaced only when an InputDataHolder comes back. Otherwise
                    ' the current data stays as it is, but the view and map are still refreshed.
                    If TypeOf objData Is InputDataHolder Then
                        objInit.currentData = CType(objData, InputDataHolder)
                    End If
                    DisplayData()
                    UpdateMap()

                Case toolRedo.Name
                    ' This mirrors Undo: a clone of the current state is handed over, and the
                    ' result is applied only when it is an InputDataHolder.
                    Dim objData As Object = objInit.PerformRedo(objInit.currentData.Clone)
                    If TypeOf objData Is InputDataHolder Then
                        objInit.currentData = CType(objData, InputDataHolder)
                    End If
                    DisplayData()
                    UpdateMap()

                Case toolShowInput.Name
                    splitLeft.Panel1Collapsed = Not toolShowInput.Checked
                    ' The left side of the main split collapses only when both the input and the
                    ' result panes are hidden.
                    splitMain.Panel1Collapsed = Not toolShowInput.Checked AndAlso Not toolShowResult.Checked
                    ' A SplitContainer cannot have both panels collapsed at once, so when all four
                    ' panes are off, the whole container is hidden instead.
                    splitMain.Visible = toolShowInput.Checked OrElse toolShowResult.Checked OrElse toolShowBeam.Checked OrElse toolShowFreq.Checked
                    objInit.blnShowInput = toolShowInput.Checked

                Case toolShowResult.Name
                    splitLeft.Panel2Collapsed = Not toolShowResult.Checked
                    splitMain.Panel1Collapsed = Not toolShowInput.Checked AndAlso Not toolShowResult.Checked
                    splitMain.Visible = toolShowInput.Checked OrElse toolShowResult.Checked OrElse toolShowBeam.Checked OrElse toolShowFreq.Checked
                    objInit.blnShowResult = toolShowResult.Checked

                Case toolShowBeam.Name
                    splitRight.Panel1Collapsed = Not toolShowBeam.Checked
                    ' The right side of the main split collapses only when both the beam and the
                    ' frequency panes are hidden.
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
                        AddMap()
                    Else
                        RemoveMap()
                    End If

                Case toolMapAutoUpdate.Name
                    ' The map is refreshed right after the flag changes, so it reflects the new
                    ' auto-update setting at once.
                    objInit.blnMapAutoUpdate = toolMapAutoUpdate.Checked
                    UpdateMap()
            End Select

        ElseIf TypeOf sender Is ToolStripSplitButton Then
            Select Case CType(sender, ToolStripSplitButton).Name
                Case toolReport.Name
                    ' Clicking the body of the split button does the same as the default report
                    ' item. The event args are not read there, so Nothing is passed.
                    tool_Click(mnuReportDefault, Nothing)
            End Select

        ElseIf TypeOf sender Is ToolStripMenuItem Then
            Select Case CType(sender, ToolStripMenuItem).Name
                Case mnuWorstCaseESLocation.Name
                    ' The first argument is True for the worst-case items and False for the
                    ' best-case items. The second is False only for the TP items, and the third is
                    ' True for all four.
                    FindESLocation(True, True, True)

                Case mnuWorstCaseESLocationTP.Name
                    FindESLocation(True, False, True)

                Case mnuBestCaseESLocation.Name
                    FindESLocation(False, True, True)

                Case mnuBestCaseESLocationTP.Name
                    FindESLocation(False, False, True)

                Case mnuReportDefault.Name
                    ' The default report template must exist on disk. When it is missing, the user
                    ' can cancel or send a support request that includes the path that was
                    ' checked.
                    Dim fiReport As IO.FileInfo = REPORT_AP30BUP
                    If fiReport.Exists Then
                        Dim strReport As String = ConstructReport(Me.ParentForm, fiReport.FullName, ConstructLocalVariables(objInit.currentData, cBeamDataViewer, Nothing), "", Nothing)
                        ' An empty string from ConstructReport means no report was produced, so
                        ' there is nothing to open.
                        If strReport <> "" AndAlso TypeOf Me Is frmDock Then
                            OpenLink(Me, strReport)
                        End If
                    ElseIf MessageBox(Me, "frmAppendix30B_A4_Uplink.tool_Click.mnuReportDefault.PathNotFound", "Default Report Not Found", frmMessage.enumMessage.typExclamation, _
                                      "The default report for an Appendix30B Annex4 Uplink Analysis was not found. Please contact support to help you solve this issue.", frmMessage.enumButton.Button1, "Cancel", "Contact Support", "", "", False) = frmMessage.enumButton.Button2 Then
                        Dim strSubject As String = "ZendaDor Support Request"
                        Dim strBody As String = "Error Message: frmAppendix30B_A4_Uplink.tool_Click.mnuReportDefault.PathNotFound. Examined Path: " & fiReport.FullName
                        ContactSupport(strSubject, strBody)
                    End If

                Case mnuReportCustom.Name
                    Dim strTemplate As String = ""
                    ' AndAlso stops here when no file is chosen, so a FileInfo is built only for a
                    ' selected path, and the report runs only if that file exists.
                    If OpenFileDialog(strTemplate, Nothing, "Appendix30B Annex 4 Uplink Analysis Template", "Rich Text File (*.rtf)|*.rtf") AndAlso (New IO.FileInfo(strTemplate)).Exists Then
                        Dim strReport As String = ConstructReport(Me.ParentForm, strTemplate, ConstructLocalVariables(objInit.currentData, cBeamDataViewer, Nothing), "", Nothing)
                        If strReport <> "" AndAlso TypeOf Me Is frmDock Then
                            OpenLink(Me, strReport)
                        End If
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Resets the selected victim property to its default value.
    ''' </summary>
    Private Sub mnuVictimReset_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuVictimReset.Click
        ' Top-level properties have no parent descriptor, so strParent stays empty for them.
        Dim objItem As GridItem = pgInputVictim.SelectedGridItem
        Dim strName As String = objItem.PropertyDescriptor.Name
        Dim strParent As String = ""
        If objItem.Parent IsNot Nothing AndAlso objItem.Parent.PropertyDescriptor IsNot Nothing Then
            strParent = objItem.Parent.PropertyDescriptor.Name
        End If

        ' The snapshot is taken before ResetValue, so the undo entry holds the value from before
        ' the reset. An entry is added only when UndoLabel returns a non-empty label.
        prevData = objInit.currentData.Clone
        Dim strLabel As String = objInit.currentData.vData.UndoLabel(objItem, "Reset")
        If strLabel <> "" Then
            objInit.AddUndoOperation(strLabel, prevData)
        End If

        objInit.currentData.vData.ResetValue(objItem)
        ' The frequency plot is redrawn only when the top-level FreqData property is reset, not a
        ' nested property that happens to share the name.
        If strParent = "" AndAlso strName = "FreqData" Then
            ShowFreqData(objInit.currentData, freqPlot)
        End If

        pgInputVictim.Refresh()
        UpdateToolbar()
        ' The result and the map are recomputed only when the reset property affects them, which
        ' avoids a full recalculation for display-only fields.
        If objInit.currentData.vData.RequiresUpdate(objItem) Then
            UpdateResult(Nothing)
            UpdateMap()
        End If
    End Sub

    ''' <summary>
    ''' Sets up the reset menu of the victim grid.
    ''' </summary>
    Private Sub contextVictim_Opening(ByVal sender As Object, ByVal e As CancelEventArgs) Handles contextVictim.Opening
        Dim objItem As GridItem = pgInputVictim.SelectedGridItem
        ' The reset item is enabled exactly when ShouldSerializeValue returns False for the
        ' selected item.
        mnuVictimReset.Enabled = Not objInit.currentData.vData.ShouldSerializeValue(objItem)
        If mnuVictimReset.Enabled Then
            Dim strValue As String = objInit.currentData.vData.ResetValueString(objItem)
            ' An empty default is shown as "(none)", so the menu never reads "Reset to ''".
            If strValue = "" Then
                strValue = "(none)"
            End If
            mnuVictimReset.Text = "Reset to '" & strValue & "'"
        Else
            mnuVictimReset.Text = "Reset"
        End If
    End Sub

    ''' <summary>
    ''' Resets the selected interferer property to its default value.
    ''' </summary>
    Private Sub mnuInterfererReset_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuInterfererReset.Click
        ' This is the same sequence as the victim reset, applied to the interferer grid and iData.
        Dim objItem As GridItem = pgInputInterferer.SelectedGridItem
        Dim strName As String = objItem.PropertyDescriptor.Name
        Dim strParent As String = ""
        If objItem.Parent IsNot Nothing AndAlso objItem.Parent.PropertyDescriptor IsNot Nothing Then
            strParent = objItem.Parent.PropertyDescriptor.Name
        End If

        ' The snapshot is taken before ResetValue, so undo restores the value from before the
        ' reset.
        prevData = objInit.currentData.Clone
        Dim strLabel As String = objInit.currentData.iData.UndoLabel(objItem, "Reset")
        If strLabel <> "" Then
            objInit.AddUndoOperation(strLabel, prevData)
        End If

        objInit.currentData.iData.ResetValue(objItem)
        ' Only the top-level FreqData property triggers a redraw of the frequency plot.
        If strParent = "" AndAlso strName = "FreqData" Then
            ShowFreqData(objInit.currentData, freqPlot)
        End If

        pgInputInterferer.Refresh()
        UpdateToolbar()
        If objInit.currentData.iData.RequiresUpdate(objItem) Then
            UpdateResult(Nothing)
            UpdateMap()
        End If
    End Sub

    ''' <summary>
    ''' Sets up the reset menu of the interferer grid.
    ''' </summary>
    Private Sub contextInterferer_Opening(ByVal sender As Object, ByVal e As CancelEventArgs) Handles contextInterferer.Opening
        Dim objItem As GridItem = pgInputInterferer.SelectedGridItem
        ' The reset item is enabled exactly when ShouldSerializeValue returns False for the
        ' selected item.
        mnuInterfererReset.Enabled = Not objInit.currentData.iData.ShouldSerializeValue(objItem)
        If mnuInterfererReset.Enabled Then
            Dim strValue As String = objInit.currentData.iData.ResetValueString(objItem)
            If strValue = "" Then
                strValue = "(none)"
            End If
            mnuInterfererReset.Text = "Reset to '" & strValue & "'"
        Else
            mnuInterfererReset.Text = "Reset"
        End If
    End Sub

    ''' <summary>
    ''' The initialization object for this form.
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> Public Class InitObject
        Inherits Undo_Redo
        Implements IDisposable

        'the original data that was loaded.
        Public origData As InputDataHolder

        'the current data that is displayed in the boxes
        Public currentData As InputDataHolder

        'flag to show the input frame or not.
        Public blnShowInput As Boolean = True

        'flag to show the result frame or not.
        Public blnShowResult As Boolean = True

        'flag to show the beam graph or not.
        Public blnShowBeam As Boolean = True

        'flag to show the freq graph or not.
        Public blnShowFreq As Boolean = True

        'flag to show the map or not.
        Public blnShowMap As Boolean = False

        'flag if map is automatically updated or not.
        Public blnMapAutoUpdate As Boolean = False

        'contains beam data from beam data viewer
        Public cBeamData As ctrlBeamDataViewer.SaveData

        ''' <summary>
        ''' Creates a new instance of this initialization object with default values.
        ''' </summary>
        Public Sub New()
            ' origData is a clone, so edits to currentData leave the Reset source untouched.
            currentData = New InputDataHolder
            origData = currentData.Clone
        End Sub

        ''' <summary>
        ''' Creates a new instance of this initialization object with values based on the parameters.
        ''' </summary>
        ''' <param name="obj">A result object.</param>
        Public Sub New(ByVal obj As Coordination.Appendix30B_Annex4.ResultUplink)
            currentData = New InputDataHolder(obj)
            ' Both fields are built from the result object, and origData is a separate clone used
            ' as the Reset source.
            origData = currentData.Clone
        End Sub

        ''' <summary>
        ''' Creates a new instance of this initialization object based on an InputDataHolder.
        ''' </summary>
        ''' <param name="obj">The InputDataHolder object to initialize from.</param>
        Public Sub New(ByVal obj As InputDataHolder)
            ' Here origData is the caller's own object, not a copy. Disposing this InitObject
            ' therefore disposes the object that was passed in, and only currentData is
            ' independent.
            origData = obj
            currentData = obj.Clone
        End Sub

#Region "IDisposable Support"
        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            ' disposedValue makes repeated Dispose calls do nothing. Both holders are released
            ' only on an explicit Dispose, not from a finalizer.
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
    ''' Holds data for intermediate result for ITU Rule.
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> Public Class InputDataHolder
        Implements ICloneable
        Implements IDisposable

        ''' <summary>
        ''' The items specific to victim.
        ''' </summary>
        ''' <remarks></remarks>
        Public vData As gInputDataVictim

        ''' <summary>
        ''' Contour defining the amplitude bounds of victim antenna.
        ''' </summary>
        ''' <remarks></remarks>
        Public vCO As bContourData = Nothing

        ''' <summary>
        ''' Location for the Victim ES Location.
        ''' </summary>
        ''' <remarks></remarks>
        Public vES As bEarthStationData = Nothing

        ''' <summary>
        ''' Victim test point.
        ''' </summary>
        ''' <remarks></remarks>
        Public vTP As bEarthStationList = Nothing

        ''' <summary>
        ''' The items specific to the interferer.
        ''' </summary>
        ''' <remarks></remarks>
        Public iData As gInputDataInterferer

        ''' <summary>
        ''' Service Area defining the amplitude bounds of interferer.
        ''' </summary>
        ''' <remarks></remarks>
        Public iSA As bServiceAreaData = Nothing

        ''' <summary>
        ''' Interferer or Unwanted ES Location (The interferer ES that will be checked against the test-points from the Victim ES)
        ''' </summary>
        ''' <remarks></remarks>
        Public iES As bEarthStationData = Nothing

        ''' <summary>
        ''' Interferer test points.
        ''' </summary>
        ''' <remarks></remarks>
        Public iTP As bEarthStationList = Nothing

        ''' <summary>
        ''' Assignment / Overlap Data
        ''' </summary>
        ''' <remarks></remarks>
        Public assData As Coordination.Appendix30B_Annex4.AssignmentOverlapData = Nothing

        ''' <summary>
        ''' Creates an instance with blank data.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            vData = New gInputDataVictim

            ' The default victim orbital position is zero, and that zero is also used as the
            ' longitude for every default location below.
            Dim sngVictimOrbitalPosition As Single = 0

            'set victim CO
            vCO = New bContourData(New Antenna_SpaceStation.Simple(sngVictimOrbitalPosition, 0, True), sngVictimOrbitalPosition, True)

            'set victim ES Location
            vES = New bEarthStationData("Victim ES Location", New PointF(sngVictimOrbitalPosition, 0), bEarthStationData.typES.Specific, sngVictimOrbitalPosition)
            vES.image = My.Resources.es_antenna_v
            vES.selectedImage = My.Resources.es_antenna_large_v

            'set victim test points
            vTP = New bEarthStationList("Victim Test Points", New Coordination.Data.cGroupData, sngVictimOrbitalPosition)
            ' One placeholder test point is added, so a new list is never empty.
            vTP.Data.Add(New bEarthStationList.bEarthStationChild("Test Point 1", New PointF(sngVictimOrbitalPosition, 0), vTP, Nothing))
            vTP.Name = "Victim Test Points"
            vTP.blnShowRefSitSE = True

            'create a new instance of the input data holder
            Dim sngInterfererOrbitalPosition As Single = 0

            ' The interferer defaults mirror the victim's, with every position at zero.
            iData = New gInputDataInterferer

            'set interferer SA
            iSA = New bServiceAreaData(New ServiceArea_SpaceStation.Simple(sngInterfererOrbitalPosition, "SA", "1", True), sngInterfererOrbitalPosition, "SA", "1", True)

            'set interferer ES Location
            iES = New bEarthStationData("Interferer ES Location", New PointF(sngInterfererOrbitalPosition, 0), bEarthStationData.typES.Specific, sngInterfererOrbitalPosition)
            iES.image = My.Resources.es_antenna_i
            iES.selectedImage = My.Resources.es_antenna_large_i

            'set interferer test points
            iTP = New bEarthStationList("Victim Test Points", New Coordination.Data.cGroupData, sngInterfererOrbitalPosition)
            ' One placeholder interferer test point is added, so the list is never empty.
            iTP.Data.Add(New bEarthStationList.bEarthStationChild("Test Point 1", New PointF(sngInterfererOrbitalPosition, 0), iTP, Nothing))
            iTP.Name = "Interferer Test Points"
            ' Only the victim test points show the reference situation; the interferer list keeps
            ' it off.
            iTP.blnShowRefSitSE = False

            'set frequency
            assData = New Coordination.Appendix30B_Annex4.AssignmentOverlapData(New Frequency("3400", "4200", Frequency.enumType.MHz), New Frequency("3400", "4200", Frequency.enumType.MHz), New Frequency("3400", "4200", Frequency.enumType.MHz))
        End Sub

        ''' <summary>
        ''' Creates an instance based on a given result object.
        ''' </summary>
        ''' <param name="obj">the result object.</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal obj As Coordination.Appendix30B_Annex4.ResultUplink)
            'create a new instance of the input data holder
            vData = New gInputDataVictim(obj)

            'set victim OrbitalPosition
            Dim sngVictimOrbitalPosition As Single = obj.vES.Parent.Parent.Parent.OrbitalPosition.Value

            'set victim ES Location
            If obj.vESLocation.HasValue Then
                ' vES is created only when the result carries a victim location; otherwise it
                ' stays Nothing. Clone and Dispose both check for Nothing.
                vES = New bEarthStationData("Victim ES Location", obj.vESLocation.Value, bEarthStationData.typES.Specific, sngVictimOrbitalPosition)
                vES.image = My.Resources.es_antenna_v
                vES.selectedImage = My.Resources.es_antenna_large_v
            End If

            'set victim test points
            vTP = New bEarthStationList("Victim Test Points", obj.vEmiss.Parent, sngVictimOrbitalPosition)
            vTP.blnShowRefSitSE = True

            'create a contour
            Dim objAntenna As Antenna_SpaceStation.interfaceSpaceStationAntenna = obj.vES.Parent.Parent.Diagrams.antennaCO
            ' The contour uses the CO antenna from the diagrams two Parent levels above the victim
            ' earth station.
            vCO = New bContourData(objAntenna, sngVictimOrbitalPosition, True)

            'create a new instance of the input data holder
            iData = New gInputDataInterferer(obj)

            'set interferer OrbitalPosition
            Dim sngInterfererOrbitalPosition As Single = obj.iES.Parent.Parent.Parent.OrbitalPosition.Value

            'set interferer SA
            Dim objSA As ServiceArea_SpaceStation.interfaceSpaceStationSA = Nothing
            If obj.iES.Parent.SANumber.HasValue Then
                ' The service area is looked up by the group's SA number, and its own name and
                ' number are used for the display object.
                objSA = obj.iES.Parent.Parent.Diagrams.FindSA(obj.iES.Parent.SANumber.Value, True)
                If objSA Is Nothing Then
                    iSA = New bServiceAreaData(objSA, sngInterfererOrbitalPosition, "SA", "1", True)
                Else
                    iSA = New bServiceAreaData(objSA, sngInterfererOrbitalPosition, objSA.SAName, objSA.SANumber, True)
                End If
            Else
                ' Without an SA number, objSA stays Nothing, and the placeholder name "SA" and
                ' number "1" are used.
                iSA = New bServiceAreaData(objSA, sngInterfererOrbitalPosition, "SA", "1", True)
            End If

            'set interferer ES Location
            If obj.iESLocation.HasValue Then
                ' iES is created only when the result carries an interferer location; otherwise it
                ' stays Nothing.
                iES = New bEarthStationData("Interferer ES Location", obj.iESLocation.Value, bEarthStationData.typES.Specific, sngInterfererOrbitalPosition)
                iES.image = My.Resources.es_antenna_i
                iES.selectedImage = My.Resources.es_antenna_large_i
            End If

            'set interferer test points
            iTP = New bEarthStationList("Interferer Test Points", obj.iEmiss.Parent, sngInterfererOrbitalPosition)
            iTP.blnShowRefSitSE = False

            'set frequency
            assData = obj.freq
        End Sub

        ''' <summary>
        ''' Puts the vdata into their respective classes.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub ToVData(ByRef vNotice As Coordination.Data.cNoticeData, ByRef vBeam As Coordination.Data.cBeamData, ByRef vGroup As Coordination.Data.cGroupData, ByRef vEmiss As Coordination.Data.cEmissionData, ByRef vES As Coordination.Data.cAssociatedEarthStationData)
            ' Each part is converted to a new data object before any linking happens. The ByRef
            ' parameters replace whatever objects the caller passed in.
            vNotice = vData.Notice.ToNoticeData
            vBeam = vData.Beam.ToBeamData
            vGroup = vData.Group.ToGroupData
            vEmiss = vData.Emiss.ToEmissionData
            vES = vData.ES.ToAssociatedEarthStationData

            ' The links build the hierarchy notice, then beam, then group, and the group holds
            ' both the emission and the earth station. Callers get all five objects already
            ' connected.
            vNotice.AddBeam(vBeam)
            vBeam.AddGroup(vGroup)
            vGroup.AddEmission(vEmiss)
            vGroup.AddAssociatedEarthStation(vES)
        End Sub

        ''' <summary>
        ''' Puts the idata into their respective classes.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub ToIData(ByRef iNotice As Coordination.Data.cNoticeData, ByRef iBeam As Coordination.Data.cBeamData, ByRef iGroup As Coordination.Data.cGroupData, ByRef iEmiss As Coordination.Data.cEmissionData, ByRef iES As Coordination.Data.cAssociatedEarthStationData)
            ' This is the same conversion and linking as ToVData, applied to the interferer data.
            iNotice = iData.Notice.ToNoticeData
            iBeam = iData.Beam.ToBeamData
            iGroup = iData.Group.ToGroupData
            iEmiss = iData.Emiss.ToEmissionData
            iES = iData.ES.ToAssociatedEarthStationData

            iNotice.AddBeam(iBeam)
            iBeam.AddGroup(iGroup)
            iGroup.AddEmission(iEmiss)
            iGroup.AddAssociatedEarthStation(iES)
        End Sub

        Public Function Clone() As InputDataHolder
            ' Clone starts from the parameterless constructor, so every field is first filled with
            ' its default placeholder. A field that is Nothing in the source keeps that
            ' placeholder in the copy and does not become Nothing.
            Dim x As New InputDataHolder
            With x

                'copy the vdata
                If Not Me.vData Is Nothing Then .vData = Me.vData.Clone()

                'copy CO data
                If Not Me.vCO Is Nothing Then .vCO.Dispose() : .vCO = Me.vCO.Clone

                'copy victim ES Location
                If Not Me.vES Is Nothing Then .vES.Dispose() : .vES = Me.vES.Clone

                'copy victim test points
                If Not Me.vTP Is Nothing Then .vTP.Dispose() : .vTP = Me.vTP.Clone

                'copy the idata
                If Not Me.iData Is Nothing Then .iData = Me.iData.Clone()

                'copy SA
                If Not Me.iSA Is Nothing Then .iSA.Dispose() : .iSA = Me.iSA.Clone

                'copy interferer ES Location
                If Not Me.iES Is Nothing Then .iES.Dispose() : .iES = Me.iES.Clone

                'copy interferer test points
                If Not Me.iTP Is Nothing Then .iTP.Dispose() : .iTP = Me.iTP.Clone

                'copy the frequency data
                If Not Me.assData Is Nothing Then .assData = Me.assData.Clone()
            End With
            Return x
        End Function

        ''' <summary>
        ''' The ICloneable entry point returns the typed Clone as Object.
        ''' </summary>
        Public Function ICloneable_Clone() As Object Implements ICloneable.Clone
            Return Me.Clone
        End Function

#Region "IDisposable Support"
        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            ' Only the test point lists, contour, service area and earth station objects are
            ' disposed here, and each is checked for Nothing first.
            If Not Me.disposedValue Then
                If disposing Then
                    'do for vData
                    If (Not vTP Is Nothing) Then
                        vTP.Dispose()
                    End If
                    If (Not vCO Is Nothing) Then
                        vCO.Dispose()
                    End If
                    If (Not vES Is Nothing) Then
                        vES.Dispose()
                    End If

                    'do for iData
                    If (Not iSA Is Nothing) Then
                        iSA.Dispose()
                    End If
                    If (Not iTP Is Nothing) Then
                        iTP.Dispose()
                    End If
                    If (Not iES Is Nothing) Then
                        iES.Dispose()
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

    ''' <summary>
    ''' A data grid object specific to victim
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> Partial Public Class gInputDataVictim
        Implements Runtime.Serialization.ISerializable

        ''' <summary>
        ''' the notice itself
        ''' </summary>
        ''' <value>the notice itself</value>
        ''' <returns>the notice itself</returns>
        ''' <remarks></remarks>
        <Category("Victim Data")> _
        <DisplayName("Network Parameters")> _
        <Description("Victim Network Parameters.")> _
        <TypeConverter(GetType(modExpandableObjectConverter))> _
        Public Property Notice() As Coordination.Data.gNoticeData

        ''' <summary>
        ''' Event raised when orbital position is changed and data needs to be moved
        ''' </summary>
        ''' <remarks></remarks>
        <NonSerialized()> _
        Public Event MoveOrbitalPositionRoutine As EventHandler(Of Coordination.Data.gNoticeData.MoveEventArgs)

        ''' <summary>
        ''' the beam itself
        ''' </summary>
        ''' <value>the beam itself</value>
        ''' <returns>the beam itself</returns>
        ''' <remarks></remarks>
        <Category("Victim Data")> _
        <DisplayName("Beam Parameters")> _
        <Description("Victim Beam Parameters.")> _
        <TypeConverter(GetType(modExpandableObjectConverter))> _
        Public Property Beam() As Coordination.Data.gBeamData

        ''' <summary>
        ''' the group itself
        ''' </summary>
        ''' <value>the group itself</value>
        ''' <returns>the group itself</returns>
        ''' <remarks></remarks>
        <Category("Victim Data")> _
        <DisplayName("Group Parameters")> _
        <Description("Group Parameters.")> _
        <TypeConverter(GetType(modExpandableObjectConverter))> _
        Public Property Group() As Coordination.Data.gGroupData

        ''' <summary>
        ''' the emission itself
        ''' </summary>
        ''' <value>the emission itself</value>
        ''' <returns>the emission itself</returns>
        ''' <remarks></remarks>
        <Category("Victim Data")> _
        <DisplayName("Emission Parameters")> _
        <Description("Emission Parameters.")> _
        <TypeConverter(GetType(modExpandableObjectConverter))> _
        Public Property Emiss() As Coordination.Data.gEmissionData

        ''' <summary>
        ''' the earth station itself
        ''' </summary>
        ''' <value>the earth station itself</value>
        ''' <returns>the earth station itself</returns>
        ''' <remarks></remarks>
        <Category("Victim Data")> _
        <DisplayName("Associated Earth Station Parameters")> _
        <Description("Associated Earth Station Parameters.")> _
        <TypeConverter(GetType(modExpandableObjectConverter))> _
        Public Property ES() As Coordination.Data.gAssociatedEarthStationData

#Region "Frequency Data"
        ''' <summary>
        ''' the frequency itself
        ''' </summary>
        ''' <value>the frequency itself</value>
        ''' <returns>the frequency itself</returns>
        ''' <remarks></remarks>
        <Category("Victim Data")> _
        <DisplayName("Frequency Range")> _
        <Description("Frequency data.")> _
        <TypeConverter(GetType(Coordination.Data.FrequencyConverter))> _
        <Editor(GetType(Coordination.Data.FrequencyEditor), GetType(System.Drawing.Design.UITypeEditor))> _
        Public Property FreqData() As Frequencies

        Private FreqData_Default As Frequencies

        ''' <summary>
        ''' The property grid finds ShouldSerializeFreqData and ResetFreqData by name through
        ''' reflection. Renaming either one, or the property, removes the grid's reset support for
        ''' it.
        ''' </summary>
        Private Function ShouldSerializeFreqData() As Boolean
            Return Me.FreqData.Equals(FreqData_Default)
        End Function

        Private Sub ResetFreqData()
            ' A new Frequencies is built from the default's Data rather than assigning
            ' FreqData_Default itself, so the property and the default are not the same reference.
            Me.FreqData = New Frequencies(FreqData_Default.Data, False, 0)
        End Sub

        ''' <summary>
        ''' Values that are not Frequencies are rejected with a message to the user, and False is
        ''' returned so the update is refused.
        ''' </summary>
        Private Function ValidateUpdateFreqData(ByVal objValue As Object) As Boolean
            If TypeOf objValue Is Frequencies Then
                Return True
            Else
                MessageBox(Nothing, "frmAppendix30B_A4_Uplink.gInputDataVictim.ValidateUpdateFreqData.UnableToParse", "Invalid Format", frmMessage.enumMessage.typExclamation, _
                           "Frequency Data is of an incorrect format.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                Return False
            End If
        End Function
#End Region

        ''' <summary>
        ''' Represents the analysis frequency.
        ''' </summary>
        ''' <remarks></remarks>
        <Category("Victim Data")> _
        <DisplayName("Analysis Frequency")> _
        <Description("Frequency data.")> _
        Public Property Freq() As String

        Private Freq_Default As Nullable(Of Single)

        Private Function ShouldSerializeFreq() As Boolean
            ' The string is compared with the default's ToString. When Freq_Default has no value,
            ' ToString gives an empty string, so an empty Freq then counts as the default.
            Return (Me.Freq = Freq_Default.ToString)
        End Function

        'represents the math operations of freq. needed because ps.set_value cannot handle unequal number of values being passed.
        Private Freq_Maths As String
        ''' <summary>
        ''' The parsed number is kept apart from the display string Freq. It is Nothing when there
        ''' is no numeric value.
        ''' </summary>
        Public Freq_Value As Nullable(Of Single)

        Private Note_Default As String

    End Class

End Class
