' Hosts the Appendix 8 uplink comparison of a victim and an interferer satellite network inside a
' dockable form: it shows the inputs, builds interference results and keeps the beam and map
' display in step with the inputs. Initialize checks the init object, the licence and the ITU IDWM
' library, then restores the layout and calls DisplayData. DisplayData binds the property grids,
' calls UpdateResult and either reuses or rebuilds the beam viewer tree. ConstructResult handles
' one earth station location, and ConstructResults handles many points for the worst and best case
' searches. The shared objInit, prevData and the viewer tree tie these routines together.
Imports System.Math
Imports System.Threading
Imports ZendaDor.Coordination
Imports ZendaDor.Coordination.Appendix8
Imports ZendaDor.Coordination.Data
Imports ZendaDor.BeamDataObjects
Imports WeifenLuo.WinFormsUI.Docking
Partial Public Class frmAppendix8_Uplink
    Inherits frmDock
    Implements frmDockInterface

    ''' <summary>
    ''' Shows the message panel (Panel1 of splitCompatibility) in place of the working panel
    ''' (Panel2) when the init object is of the wrong type, the module is unlicensed or the IDWM
    ''' library cannot be loaded. IsInitialized is set only on the full success path, and SaveData
    ''' depends on it.
    ''' </summary>
    Public Sub Initialize(ByVal obj As Object) Implements frmDockInterface.Initialize
        If TypeOf obj Is InitObject Then
            objInit = obj
            ' Only the licensed path can reach DisplayData. The unlicensed path sets IsLocked to
            ' True, which UpdateLicence later compares against the licence state.
            If MODULE_AP8.Available Then
                'Check if ITU Ap8 module exists... Either no licence, or the required library is not installed
                If ITU_IDWM Is Nothing Then
                    'Code to Initialisation Control
                    Dim strAPL As String = ""
                    Dim strGIMS As String = ""
                    Dim strSHAPEDBEAM As String = ""
                    Dim strIDWM As String = ""

                    ' Tries to load the ITU modules once through ByRef string slots. ITU_IDWM is
                    ' then checked again because loading can still leave it as Nothing.
                    Initialisation.ITUModules(strAPL, strGIMS, strSHAPEDBEAM, strIDWM)
                End If

                If ITU_IDWM Is Nothing Then
                    lblCompatibility.Text = "This calculation requires ITU IDWM software to be installed."
                    btnCompatibilityRefresh.Visible = True
                    Me.splitCompatibility.Panel1Collapsed = False
                    Me.splitCompatibility.Panel2Collapsed = True
                Else
                    Me.splitCompatibility.Panel2Collapsed = False
                    Me.splitCompatibility.Panel1Collapsed = True
                    '========================================================================
                    APP_SETTINGS.LoadFormSettings(Me, Me.Name, False)
                    ' Settings from the settings form are applied after the application-wide form
                    ' settings, so they take precedence where both set the same thing.
                    If Not Me.settingsForm Is Nothing Then
                        settingsForm.LoadFormSettings(Me, "", False)
                    End If
                    toolShowInput.Checked = objInit.blnShowInput
                    toolShowResult.Checked = objInit.blnShowResult
                    toolShowBeam.Checked = objInit.blnShowBeam
                    toolShowFreq.Checked = objInit.blnShowFreq
                    toolShowMap.Checked = objInit.blnShowMap
                    toolUsePolarisation.Checked = objInit.currentData.blnUsePolarisation
                    toolMapAutoUpdate.Checked = objInit.blnMapAutoUpdate
                    ' Each split panel is collapsed when none of its tools is checked. For
                    ' example, with only Show Input checked, splitMain.Panel2 and splitLeft.Panel2
                    ' collapse, splitRight does not matter, and splitMain stays visible.
                    Me.splitMain.Panel1Collapsed = Not (toolShowInput.Checked OrElse toolShowResult.Checked)
                    Me.splitMain.Panel2Collapsed = Not (toolShowBeam.Checked OrElse toolShowFreq.Checked)
                    Me.splitLeft.Panel1Collapsed = Not toolShowInput.Checked
                    Me.splitLeft.Panel2Collapsed = Not toolShowResult.Checked
                    Me.splitRight.Panel1Collapsed = Not toolShowBeam.Checked
                    Me.splitRight.Panel2Collapsed = Not toolShowFreq.Checked
                    Me.splitMain.Visible = (toolShowInput.Checked OrElse toolShowResult.Checked OrElse toolShowBeam.Checked OrElse toolShowFreq.Checked)

                    ' The frequency plot and the saved beam viewer state are restored before
                    ' DisplayData, so that ReInitializeBeamData can find and reuse the restored
                    ' tree nodes.
                    ShowFreqData(objInit.currentData, Me.freqPlot)

                    cBeamDataViewer.Initialize(objInit.cBeamData)
                    '========================================================================

                    'Display current data
                    DisplayData()

                    'Unlock Form
                    IsLocked = False
                    IsInitialized = True
                End If
            Else
                lblCompatibility.Text = "You do not have a valid licence to view this Appendix 8 data. Please check your licence details in the options."
                btnCompatibilityRefresh.Visible = True
                Me.splitCompatibility.Panel1Collapsed = False
                Me.splitCompatibility.Panel2Collapsed = True
                IsLocked = True
            End If
        Else
            lblCompatibility.Text = "The initialization object associated with this database browser was not valid."
            btnCompatibilityRefresh.Visible = False
            Me.splitCompatibility.Panel1Collapsed = False
            Me.splitCompatibility.Panel2Collapsed = True
        End If
    End Sub
    Public Function SaveData() As Object Implements frmDockInterface.SaveData
        If IsInitialized Then
            ' Snapshots the beam viewer's state into objInit only after a successful Initialize.
            ' Otherwise the viewer may hold no tree, and the previous snapshot is kept.
            objInit.cBeamData = New ctrlBeamDataViewer.SaveData(Me.cBeamDataViewer)
        End If
        ' Returns objInit itself, so the caller gets the same object that Initialize would accept
        ' back.
        Return objInit
    End Function

    Public Sub UpdateLicence() Implements frmDockInterface.UpdateLicence
        Dim licenced As Boolean = MODULE_AP8.Available
        ' Rebuilds the form only when the lock state disagrees with the licence. If the form is
        ' locked but now licensed, it unlocks. If it is unlocked but no longer licensed, it shows
        ' the licence message and locks.
        If IsLocked = licenced Then
            Initialize(SaveData)
        End If
    End Sub

    'References uses BeamDataObjects 3.0.0 and FilingData 1.0.0
    Public Shared Function ConstructResult(ByVal obj As InputDataHolder, ByRef strError As String) As Appendix8.Result
        ' ToVData and ToIData fill these Nothing locals through ByRef arguments with the victim
        ' and interferer objects taken from the input holder.
        Dim vNotice As cNoticeData = Nothing
        Dim vBeam As cBeamData = Nothing
        Dim vGroup As cGroupData = Nothing
        obj.ToVData(vNotice, vBeam, vGroup)

        Dim iNotice As cNoticeData = Nothing
        Dim iBeam As cBeamData = Nothing
        Dim iGroup As cGroupData = Nothing
        Dim iEmission As cEmissionData = Nothing
        Dim iAES As cAssociatedEarthStationData = Nothing
        obj.ToIData(iNotice, iBeam, iGroup, iEmission, iAES)

        'Construct Extra Parameters
        Dim ppol As Single = 1
        ' The polarisation isolation factor stays at 1 unless polarisation is enabled, so the same
        ' Result constructor serves both cases.
        If obj.blnUsePolarisation Then
            ppol = AP8_PolarisationIsolation(vGroup, iGroup)
        End If

        With obj
            ' The checks below run in a fixed order, and each one stops at the first missing
            ' input. Exit Function returns Nothing, and strError carries the reason for
            ' UpdateResult to display.
            If .vData.Freq_Value Is Nothing Then
                strError = "No frequency value specified."
                Exit Function
            End If

            ' The geocentric separation between the two orbital positions is needed later for the
            ' topocentric angle. A Nothing value means the two notices could not be related.
            Dim fGCAngle As Single? = vNotice.CalculateGeoCentricAngle(iNotice)
            If fGCAngle Is Nothing Then
                strError = "Unable to calculate geocentric orbital separation."
                Exit Function
            End If

            If .iES Is Nothing Then
                strError = "No interferer earth station location."
                Exit Function
            End If
            ' The location of the interferer earth station is the single point at which the victim
            ' receive gain and both path distances are evaluated.
            Dim ptPosition As PointF = .iES.Location

            If iEmission.MaxPSD Is Nothing Then
                strError = "Interferer Emission has no maximum PSD."
                Exit Function
            End If

            If iAES.CoAntenna Is Nothing Then
                strError = "Interferer Earth Station has no gain."
                Exit Function
            End If

            ' This maximum gain is only checked for presence here; it is not passed into the
            ' Result.
            Dim fIaztGainReference As Single? = iAES.CoAntenna.GainMax
            If fIaztGainReference Is Nothing Then
                strError = "Interferer Earth Station has no gain."
                Exit Function
            End If

            If vBeam.Gain Is Nothing Then
                strError = "Victim Beam has no maximum gain."
                Exit Function
            End If
            If vGroup.Noise Is Nothing Then
                strError = "Victim Group has no Noise Temperature."
                Exit Function
            End If

            If .vCO Is Nothing OrElse .vCO.Antenna Is Nothing Then
                strError = "Victim Beam Antenna is not defined."
                Exit Function
            End If

            Dim fVaztGainreceiving As Single? = Nothing
            Try
                ' The gain is evaluated in Wanted mode at the interferer earth station location.
                ' Only Antenna_SpaceStationException is turned into an error message; any other
                ' exception reaches the caller.
                Dim Antenna As Antenna_SpaceStation.interfaceSpaceStationAntenna = .vCO.Antenna
                fVaztGainreceiving = Antenna.Gain(Nothing, ptPosition, Antenna_SpaceStation.typGain.Wanted)
                If fVaztGainreceiving Is Nothing Then
                    strError = "No victim relative satellite gain value found at victim earth station location."
                    Exit Function
                End If
            Catch ex As Antenna_SpaceStation.Antenna_SpaceStationException
                strError = ex.Message
                Exit Function
            End Try

            ' The victim satellite position is reached through the group's grandparent, while the
            ' interferer satellite position is reached through the emission's great-grandparent,
            ' following each object's own hierarchy.
            Dim fd_es_sat As Single = AP8_DistanceEStoSat(vGroup.Parent.Parent.OrbitalPosition, ptPosition)
            Dim fd_es_iSat As Single = AP8_DistanceEStoSat(iEmission.Parent.Parent.Parent.OrbitalPosition, ptPosition)
            ' The topocentric angle combines the two slant ranges with the geocentric separation.
            ' Free space loss uses only the path to the victim satellite at the victim frequency.
            Dim fTopocentricAngle As Single = AP8_TopocentricAngle(fd_es_sat, fd_es_iSat, fGCAngle)
            Dim fFreeSpaceLoss As Single = AP8_FreeSpaceLoss(.vData.Freq_Value, fd_es_sat)

            ' The receive gain is the beam's maximum gain plus the relative gain at the location.
            ' Retrieve_OffAxisGain gets a fresh DataCache and may write to strError, so a Result
            ' can be returned together with an error text.
            Return New Result(iEmission.MaxPSD,
                                Retrieve_OffAxisGain(New DataCache, iAES, fTopocentricAngle, .AssumptionUseESInterpolation, strError),
                                vBeam.Gain + fVaztGainreceiving,
                                fTopocentricAngle,
                                fFreeSpaceLoss,
                                fd_es_sat,
                                vGroup.Noise,
                                ppol,
                                False)
        End With
    End Function

    'References uses BeamDataObjects 3.0.0 and FilingData 1.0.0
    Public Shared Function ConstructResults(ByVal obj As InputDataHolder, ByVal pts As List(Of PointF), ByRef strError As String, ByVal objProgress As IProgress(Of ProgressEventArgs), ct As CancellationToken) As List(Of Appendix8.Result)
        ' Returns a list parallel to pts. An entry is Nothing wherever no victim gain exists at
        ' that point. The list is empty when a required input is missing, and then strError says
        ' why.
        Dim res As New List(Of Appendix8.Result)
        Dim vNotice As cNoticeData = Nothing
        Dim vBeam As cBeamData = Nothing
        Dim vGroup As cGroupData = Nothing
        obj.ToVData(vNotice, vBeam, vGroup)

        Dim iNotice As cNoticeData = Nothing
        Dim iBeam As cBeamData = Nothing
        Dim iGroup As cGroupData = Nothing
        Dim iEmission As cEmissionData = Nothing
        Dim iAES As cAssociatedEarthStationData = Nothing
        obj.ToIData(iNotice, iBeam, iGroup, iEmission, iAES)

        'Construct Extra Parameters
        Dim ppol As Single = 1
        If obj.blnUsePolarisation Then
            ppol = AP8_PolarisationIsolation(vGroup, iGroup)
        End If

        ' This runs the same validation as ConstructResult, except for the interferer earth
        ' station check, because the caller supplies the points.
        With obj
            If .vData.Freq_Value Is Nothing Then
                strError = "No frequency value specified."
                Return res
            End If

            Dim fGCAngle As Single? = vNotice.CalculateGeoCentricAngle(iNotice)
            If fGCAngle Is Nothing Then
                strError = "Unable to calculate geocentric orbital separation."
                Return res
            End If

            If iEmission.MaxPSD Is Nothing Then
                strError = "Interferer Emission has no maximum PSD."
                Return res
            End If

            If iAES.CoAntenna Is Nothing Then
                strError = "Interferer Earth Station has no gain."
                Return res
            End If

            Dim fIaztGainReference As Single? = iAES.CoAntenna.GainMax
            If fIaztGainReference Is Nothing Then
                strError = "Interferer Earth Station has no gain."
                Return res
            End If

            If vBeam.Gain Is Nothing Then
                strError = "Victim Beam has no maximum gain."
                Return res
            End If
            If vGroup.Noise Is Nothing Then
                strError = "Victim Group has no Noise Temperature."
                Return res
            End If

            If .vCO Is Nothing OrElse .vCO.Antenna Is Nothing Then
                strError = "Victim Beam Antenna is not defined."
                Return res
            End If

            If objProgress IsNot Nothing Then objProgress.Report(New ProgressEventArgs(0, "Calculating Victim Gain..."))

            ' The victim antenna gains for all points are computed in one call, which also reports
            ' progress and observes cancellation. Progress is reported at 0 before the call and at
            ' 100 after it.
            Dim lstFVaztGainreceiving As List(Of Single?) = .vCO.Antenna.lstGain(Nothing, pts, Antenna_SpaceStation.typGain.Wanted, objProgress, ct)

            If objProgress IsNot Nothing Then objProgress.Report(New ProgressEventArgs(100, "Calculating ΔT/T..."))

            ' A Nothing gain list returns an empty result list without setting strError.
            If lstFVaztGainreceiving Is Nothing Then
                Return res
            End If

            ' One DataCache is shared across every point, so later off-axis gain lookups can reuse
            ' values cached by earlier ones.
            Dim indexCache As New DataCache
            For k As Integer = 0 To pts.Count - 1
                If Not lstFVaztGainreceiving(k) Is Nothing Then
                    Dim fd_es_sat As Single = AP8_DistanceEStoSat(vGroup.Parent.Parent.OrbitalPosition, pts(k))
                    Dim fd_es_iSat As Single = AP8_DistanceEStoSat(iEmission.Parent.Parent.Parent.OrbitalPosition, pts(k))
                    Dim fTopocentricAngle As Single = AP8_TopocentricAngle(fd_es_sat, fd_es_iSat, fGCAngle)
                    Dim fFreeSpaceLoss As Single = AP8_FreeSpaceLoss(.vData.Freq_Value, fd_es_sat)

                    Dim rs As New Appendix8.Result(iEmission.MaxPSD,
                                        Retrieve_OffAxisGain(indexCache, iAES, fTopocentricAngle, .AssumptionUseESInterpolation, strError),
                                        vBeam.Gain + lstFVaztGainreceiving(k),
                                        fTopocentricAngle,
                                        fFreeSpaceLoss,
                                        fd_es_sat,
                                        vGroup.Noise,
                                        ppol,
                                        False)
                    res.Add(rs)
                Else
                    res.Add(Nothing)
                End If
                ' Cancellation is checked after each point has been added. When callers pass
                ' Nothing for the token, VB supplies the default CancellationToken, which never
                ' cancels.
                ct.ThrowIfCancellationRequested()
            Next k
        End With

        Return res
    End Function

    ''' <summary>
    ''' Builds the key/value pairs used to fill a report template. Keys are added first come, first
    ''' kept: location, images, victim inputs, interferer inputs, then result values. A later
    ''' duplicate key is skipped rather than overwriting an earlier one.
    ''' </summary>
    Public Shared Function ConstructLocalVariables(ByVal obj As InputDataHolder, Optional ByVal cBeamDataViewer As ctrlBeamDataViewer = Nothing, Optional ByVal cFreqPlotViewer As ctrlFreqPlotViewer = Nothing) As Dictionary(Of String, String)
        Dim vars As New Dictionary(Of String, String)

        'Add the interferer earth station location
        vars.Add("ESLOCATION", GlobalRoutines.PointToLatLong(obj.iES.Location))
        ' Longitude and latitude are taken from the X and Y of the location and rounded to 2
        ' decimal places.
        vars.Add("ESLOCATIONLONG", Math.Round(obj.iES.Location.X, 2).ToString)
        vars.Add("ESLOCATIONLAT", Math.Round(obj.iES.Location.Y, 2).ToString)

        'Add Beam Image
        Dim blnOwnBeamViewer As Boolean = False
        ' When no viewer is supplied, a temporary one is built from obj and disposed after
        ' rendering. A viewer supplied by the caller is never disposed here.
        If cBeamDataViewer Is Nothing Then
            cBeamDataViewer = New ctrlBeamDataViewer
            blnOwnBeamViewer = True
            cBeamDataViewer.Initialize(Nothing)
            InitializeBeamData(obj, cBeamDataViewer)
            cBeamDataViewer.RefreshDisplay(True)
        End If
        ' All three beam images use a ratio of 15 twips per pixel: 650 becomes 9750, 325 becomes
        ' 4875 and 1300 becomes 19500.
        vars.Add("IMAGE", ToRTFImageString(cBeamDataViewer.beamViewer.ToImage(650, 650), 9750, 9750, True)) '9750, 9750 are 15cm x 15cm in twips (twentieths of points) 650 is 10cm internal resolution
        vars.Add("IMAGESMALL", ToRTFImageString(cBeamDataViewer.beamViewer.ToImage(325, 325), 4875, 4875, True)) '4875, 4875 are 7.5cm x 7.5cm in twips (twentieths of points) 325 is 5cm internal resolution
        vars.Add("IMAGELARGE", ToRTFImageString(cBeamDataViewer.beamViewer.ToImage(1300, 1300), 19500, 19500, True)) '19500, 19500 are 30cm x 30cm in twips (twentieths of points) 1300 is 20cm internal resolution
        If blnOwnBeamViewer Then cBeamDataViewer.Dispose()

        'Add Frequency Plot
        Dim blnOwnFreqPlot As Boolean = False
        If cFreqPlotViewer Is Nothing Then
            cFreqPlotViewer = New ctrlFreqPlotViewer
            blnOwnFreqPlot = True
            ShowFreqData(obj, cFreqPlotViewer)
        End If
        ' The frequency plots keep the same ratio of 15 twips per pixel on both axes. For example,
        ' 650 by 300 pixels maps to 9750 by 4500 twips.
        vars.Add("FREQPLOT", ToRTFImageString(cFreqPlotViewer.ToImage(650, 300), 9750, 4500, True)) '9750 is 15cm internal resolution 4500 is 7cm
        vars.Add("FREQPLOTSMALL", ToRTFImageString(cFreqPlotViewer.ToImage(325, 200), 4875, 3000, True)) '325 is 5cm internal resolution 3000 is 4.67cm
        vars.Add("FREQPLOTLARGE", ToRTFImageString(cFreqPlotViewer.ToImage(1300, 600), 19500, 9000, True)) '1300 is 20cm internal resolution 9000 is 14cm
        If blnOwnFreqPlot Then cFreqPlotViewer.Dispose()

        'Add input data items
        If Not obj.vData Is Nothing Then
            Dim dict As Dictionary(Of String, String) = obj.vData.ReportVariables
            For Each kvp As KeyValuePair(Of String, String) In dict
                If Not vars.ContainsKey(kvp.Key) Then vars.Add(kvp.Key, kvp.Value)
            Next kvp
        End If
        If Not obj.iData Is Nothing Then
            Dim dict As Dictionary(Of String, String) = obj.iData.ReportVariables
            For Each kvp As KeyValuePair(Of String, String) In dict
                If Not vars.ContainsKey(kvp.Key) Then vars.Add(kvp.Key, kvp.Value)
            Next kvp
        End If

        'Add result values
        Dim strError As String = ""

        'Construct Result
        If obj.vData.Freq_Value IsNot Nothing Then
            ' The result values are added only when ConstructResult left no error text, so a
            ' partial result never fills the report.
            Dim resultData As New gResult(ConstructResult(obj, strError), obj.vData.Freq_Value.Value)
            If Not resultData Is Nothing AndAlso strError = "" Then
                Dim dict As Dictionary(Of String, String) = resultData.ReportVariables
                For Each kvp As KeyValuePair(Of String, String) In dict
                    If Not vars.ContainsKey(kvp.Key) Then vars.Add(kvp.Key, kvp.Value)
                Next kvp
            End If
        End If

        ' The frequency and both notes are added without a ContainsKey check, so these keys must
        ' not already have come from the earlier dictionaries.
        vars.Add("FREQUENCY", obj.vData.Freq_Value.ToString)
        vars.Add("VNOTE", obj.vData.Note)
        vars.Add("INOTE", obj.iData.Note)
        Return vars
    End Function

    ''' <summary>
    ''' Keeps prevData as the baseline that the move handlers use before they record an undo step.
    ''' </summary>
    Private Sub DisplayData()

        'Update current and undo list
        prevData = objInit.currentData.Clone

        'Update the grid
        'NOTE: We need to wrap each data object in a grid to view only particular parameters

        objInit.currentData.vData.HideFieldsNotNeeded()
        ' Removing and then adding the handlers keeps each one subscribed exactly once, however
        ' many times DisplayData runs on the same data objects.
        objInit.currentData.vData.RemoveEventHandlers()
        objInit.currentData.vData.AddEventHandlers()
        pgInputVictim.SelectedObject = objInit.currentData.vData
        RemoveHandler objInit.currentData.vData.MoveOrbitalPositionRoutine, AddressOf MoveVictimOrbitalPosition
        AddHandler objInit.currentData.vData.MoveOrbitalPositionRoutine, AddressOf MoveVictimOrbitalPosition

        objInit.currentData.iData.HideFieldsNotNeeded()
        objInit.currentData.iData.RemoveEventHandlers()
        objInit.currentData.iData.AddEventHandlers()
        pgInputInterferer.SelectedObject = objInit.currentData.iData
        RemoveHandler objInit.currentData.iData.MoveOrbitalPositionRoutine, AddressOf MoveInterfererOrbitalPosition
        AddHandler objInit.currentData.iData.MoveOrbitalPositionRoutine, AddressOf MoveInterfererOrbitalPosition

        ' The result is refreshed before the beam viewer is touched, so the result panel reflects
        ' the inputs even if the tree must be rebuilt.
        UpdateResult()

        UpdateToolbar()

        'Update beam data viewer
        'Record contents of dataviewer list in case users prefers it
        If ReInitializeBeamData(objInit.currentData, Me.cBeamDataViewer) Then
            cBeamDataViewer.RefreshDisplay(False)
        Else
            'The Routine below also handles the interferer test points
            InitializeBeamData(objInit.currentData, Me.cBeamDataViewer)
        End If
        ' When no viewer state was saved yet, the newly built tree becomes the baseline that
        ' SaveData would otherwise capture.
        If objInit.cBeamData Is Nothing Then
            cBeamDataViewer.RefreshDisplay(True)
            objInit.cBeamData = New ctrlBeamDataViewer.SaveData(Me.cBeamDataViewer)
        End If
    End Sub

    ''' <summary>
    ''' A caller that already holds a computed result, such as FindESLocation, passes it in to skip
    ''' recalculation. A missing frequency always takes precedence and shows its own message.
    ''' </summary>
    Private Sub UpdateResult(Optional ByVal objResult As Appendix8.Result = Nothing)
        'Construct Result
        Dim strError As String = ""

        If objInit.currentData.vData.Freq_Value Is Nothing Then
            strError = "No frequency value specified."
        ElseIf objResult Is Nothing Then
            objResult = ConstructResult(objInit.currentData, strError)
        End If

        ' A Nothing result with an empty error, for example from an earlier step that left no
        ' reason, shows "No result data".
        If objResult Is Nothing OrElse strError <> "" Then
            If strError = "" Then
                Me.lblResultCompatibility.Text = "No result data"
            Else
                Me.lblResultCompatibility.Text = strError
            End If
            Me.splitResult.Panel1Collapsed = False
            Me.splitResult.Panel2Collapsed = True
            Exit Sub
        End If

        Me.splitResult.Panel2Collapsed = False
        Me.splitResult.Panel1Collapsed = True
        ' The result is shown in the property grid through a gResult wrapper together with the
        ' victim frequency.
        Me.pgResult.SelectedObject = New gResult(objResult, objInit.currentData.vData.Freq_Value)
    End Sub

    Private Sub UpdateMap()
        ' The map is regenerated only when auto update is on. The viewer is redrawn only if
        ' GenerateMap reports True.
        If toolMapAutoUpdate.Checked Then
            'Search for child data points
            Dim mapnode As TreeNode = Nothing
            GlobalRoutines.FindChildByType(cBeamDataViewer.treeData.Nodes(0), GetType(bAppendix8UplinkMap), mapnode)
            If mapnode IsNot Nothing AndAlso DirectCast(mapnode.Tag, bAppendix8UplinkMap).GenerateMap() Then
                cBeamDataViewer.RefreshDisplay(False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns False when any required node is missing, which makes the caller rebuild the tree.
    ''' Required nodes are the service area, the earth station, the victim contour and, when needed,
    ''' the interferer test point list. Nodes handled before a failure have already been updated.
    ''' </summary>
    Private Function ReInitializeBeamData(ByVal obj As InputDataHolder, ByVal cviewer As ctrlBeamDataViewer) As Boolean
        If cviewer.treeData.Nodes.Count > 0 Then

            Dim node As TreeNode = cviewer.treeData.Nodes(0)

            'Service area 
            Dim SANode As TreeNode = Nothing
            GlobalRoutines.FindChildByType(node, GetType(bServiceAreaData), SANode)
            If Not SANode Is Nothing AndAlso TypeOf SANode.Tag Is bServiceAreaData Then
                ' The node's object takes the new data and then replaces obj.iSA, so the tree and
                ' the input holder refer to the same instance afterwards. The same pattern is used
                ' for the test points, the earth station and the contour.
                Dim bas As bServiceAreaData = SANode.Tag
                bas.UpdateMe(obj.iSA)
                obj.iSA = bas
            Else
                Return False
            End If

            'Interferer Test points
            Dim TPListnode As TreeNode = Nothing
            GlobalRoutines.FindChildByType(node, GetType(bEarthStationList), TPListnode)
            If Not TPListnode Is Nothing AndAlso TypeOf TPListnode.Tag Is bEarthStationList Then
                ' A test point node that the current plan no longer needs is removed from the
                ' tree. A missing node that is needed forces a rebuild.
                If NeedInterfererTestPoints(obj) Then
                    Dim bas As bEarthStationList = TPListnode.Tag
                    bas.UpdateMe(obj.iTP)
                    obj.iTP = bas
                Else
                    TPListnode.Remove()
                End If
            ElseIf NeedInterfererTestPoints(obj) Then
                Return False
            End If

            'Interferer Earth station data
            Dim IESNode As TreeNode = Nothing
            GlobalRoutines.FindChildByType(node, GetType(bEarthStationData), IESNode)
            If Not IESNode Is Nothing AndAlso TypeOf IESNode.Tag Is bEarthStationData Then
                Dim bas As bEarthStationData = IESNode.Tag
                bas.UpdateMe(obj.iES)
                obj.iES = bas
            Else
                Return False
            End If

            'Victim beam Data
            Dim vCONode As TreeNode = Nothing
            GlobalRoutines.FindChildByType(node, GetType(bContourData), vCONode)
            If Not vCONode Is Nothing AndAlso TypeOf vCONode.Tag Is bContourData Then
                Dim bc As bContourData = vCONode.Tag
                bc.UpdateMe(obj.vCO)
                obj.vCO = bc
            Else
                Return False
            End If

            'GridData
            Dim gridnode As TreeNode = Nothing
            GlobalRoutines.FindChildByType(node, GetType(bGridData), gridnode)
            ' The grid and map nodes are optional. When present, they are pointed at the current
            ' service area and the current input holder.
            If Not gridnode Is Nothing AndAlso TypeOf gridnode.Tag Is bGridData Then
                Dim bg As bGridData = gridnode.Tag
                bg.objSA = obj.iSA
            End If

            'Appendix 8 uplink Data
            Dim mapnode As TreeNode = Nothing
            GlobalRoutines.FindChildByType(node, GetType(bAppendix8UplinkMap), mapnode)
            If Not mapnode Is Nothing AndAlso TypeOf mapnode.Tag Is bAppendix8UplinkMap Then
                Dim ap8 As bAppendix8UplinkMap = mapnode.Tag
                ap8.Data = obj
            End If
        Else
            Return False
        End If

        Return True

    End Function

#Region "Move Orbital Position"
    ''' <summary>
    ''' Reports failure through e.blnFailed when the old position is not a valid Single or the move
    ''' fails. The victim is assumed to be the first child of the tree's root node.
    ''' </summary>
    Private Sub MoveVictimOrbitalPosition(ByVal sender As Object, ByVal e As Coordination.Data.gNoticeData.MoveEventArgs)
        Dim oldSatPos As Single
        If Single.TryParse(e.oldSatPos, oldSatPos) Then
            ' The state before the move is cloned first and recorded as an undo step only if the
            ' move succeeds.
            prevData = objInit.currentData.Clone

            If GlobalRoutines.PerformMoveOrbitalLocation(Me, cBeamDataViewer.treeData.Nodes(0).Nodes(0), oldSatPos, e.newSatPos) Then
                'Update undo list
                AddUndoOperation("Move Victim Orbital Position", prevData)

                'Refresh beam display
                cBeamDataViewer.RefreshDisplay(False)

                e.blnFailed = False
            Else
                e.blnFailed = True
            End If
        Else
            e.blnFailed = True
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the victim handler, but acts on the second child of the root node, which is assumed
    ''' to hold the interferer.
    ''' </summary>
    Private Sub MoveInterfererOrbitalPosition(ByVal sender As Object, ByVal e As Coordination.Data.gNoticeData.MoveEventArgs)
        Dim oldSatPos As Single
        If Single.TryParse(e.oldSatPos, oldSatPos) Then
            prevData = objInit.currentData.Clone

            If GlobalRoutines.PerformMoveOrbitalLocation(Me, cBeamDataViewer.treeData.Nodes(0).Nodes(1), oldSatPos, e.newSatPos) Then
                'Update undo list
                AddUndoOperation("Move Interferer Orbital Position", prevData)

                'Refresh beam display
                cBeamDataViewer.RefreshDisplay(False)

                e.blnFailed = False
            Else
                e.blnFailed = True
            End If
        Else
            e.blnFailed = True
        End If
    End Sub
#End Region

#Region "Undo/Redo"
    Private Sub AddUndoOperation(ByVal strChange As String, ByVal obj As InputDataHolder)
        ' Passes a Clone of obj rather than obj itself, then refreshes the toolbar so the undo and
        ' redo buttons reflect the new list.
        objInit.AddUndoOperation(strChange, obj.Clone)
        UpdateToolbar()
    End Sub
#End Region

    ''' <summary>
    ''' Tests candidate earth station points and moves the interferer earth station to the one with
    ''' the highest (worst case) or lowest (best case) ΔT/T. With blnTPOnly set, only the interferer
    ''' test points are tried. Nothing happens when the interferer orbital position is unset.
    ''' </summary>
    Private Sub FindESLocation(ByVal blnWorstCase As Boolean, ByVal blnTPOnly As Boolean)
        Cursor = Cursors.WaitCursor
        Dim strError As String = ""
        With objInit.currentData
            'Check if interference exists for the worst case calculation
            If Not .iData.Notice.OrbitalPosition_Value Is Nothing Then
                Dim pts As List(Of PointF) = ConstructGridPoints(objInit.currentData, blnTPOnly)

                If pts.Count = 0 Then
                    'There are no points in the list
                    strError = "No visible points found within service area for beam " & .iData.Beam.BeamName & "."
                Else
                    'Now find the worst or the best case position
                    Dim results As List(Of Result) = ConstructResults(objInit.currentData, pts, strError, Nothing, Nothing)
                    Dim deltaTToT As Double? = Nothing
                    Dim intWorst As Integer? = Nothing
                    For k As Integer = 0 To results.Count - 1
                        If Not results(k) Is Nothing Then
                            Dim d As Double = results(k).DeltaToverT
                            If blnWorstCase Then
                                'The worst places to be are p.f.d. maxima and free space loss minima
                                If d > deltaTToT OrElse deltaTToT Is Nothing Then
                                    intWorst = k
                                    deltaTToT = d
                                End If
                            Else
                                'The best places to be are p.f.d. minima and free space loss maxima
                                If d < deltaTToT OrElse deltaTToT Is Nothing Then
                                    intWorst = k
                                    deltaTToT = d
                                End If
                            End If
                        End If
                    Next k
                    ' The index maps back to pts because ConstructResults returns one entry per
                    ' point in the same order.
                    If Not intWorst Is Nothing AndAlso pts.Count > intWorst Then
                        Cursor = Cursors.Default
                        Dim pt As PointF = pts(intWorst)
                        'Move the interferer station
                        .iES.PerformMove(pt)
                        UpdateResult(results(intWorst))
                        cBeamDataViewer.RefreshDisplay(False)
                    ElseIf blnWorstCase Then
                        Main.MessageBox(Me, "frmAppendix8_Uplink.FindESLocation.WorstLocationNotFound",
                                        "Error Finding Worst Case Location", frmMessage.enumMessage.typError,
                                        "No worst case earth station location was found.",
                                        frmMessage.enumButton.Button1, "OK", "", "", "", False)
                    Else
                        Main.MessageBox(Me, "frmAppendix8_Uplink.FindESLocation.BestLocationNotFound",
                                        "Error Finding Best Case Location", frmMessage.enumMessage.typError,
                                        "No best case earth station location was found.",
                                        frmMessage.enumButton.Button1, "OK", "", "", "", False)
                    End If
                End If
            End If
        End With
        ' Any error text from ConstructResults or ConstructGridPoints is reported here, separately
        ' from the not-found messages above.
        If strError <> "" Then
            If blnWorstCase Then
                Main.MessageBox(Me, "frmAppendix8_Uplink.FindESLocation.WorstError",
                                "Error Finding Worst Case Location", frmMessage.enumMessage.typError,
                                        "The following error occurred trying to find the worst case earth station location: '" & strError & "'",
                                        frmMessage.enumButton.Button1, "OK", "", "", "", False)
            Else
                Main.MessageBox(Me, "frmAppendix8_Uplink.FindESLocation.BestError",
                                "Error Finding Best Case Location", frmMessage.enumMessage.typError,
                                        "The following error occurred trying to find the best case earth station location: '" & strError & "'",
                                        frmMessage.enumButton.Button1, "OK", "", "", "", False)
            End If
        End If
        Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Uses the points of an existing grid node when there is one; otherwise it grids the service
    ''' area at Options.GridResolution. The current earth station location is then appended.
    ''' </summary>
    Private Function ConstructGridPoints(ByVal obj As InputDataHolder, ByVal blnTPOnly As Boolean) As List(Of PointF)
        Dim pts As New List(Of PointF)

        If Not blnTPOnly Then
            'Find the grid x test points
            Dim lg As TreeNode = Nothing
            GlobalRoutines.FindChildByType(cBeamDataViewer.treeData.Nodes(0), GetType(bGridData), lg)
            If lg Is Nothing Then
                If Not obj.iSA Is Nothing Then
                    pts = obj.iSA.SA.Grid(Options.GridResolution, Nothing, True, Nothing)
                End If
            Else
                pts = DirectCast(lg.Tag, bGridData).ToListOfPointF
            End If

            'Add the current ES point
            If Not obj.iData.ES.Location_Value Is Nothing Then
                pts.Add(obj.iData.ES.Location_Value)
            End If
        End If

        'Add additional test points
        If NeedInterfererTestPoints(obj) Then
            'Add interferer test points
            For Each pt As bEarthStationList.bEarthStationChild In obj.iTP.Data
                ' Test points are added only when not already in the list, using exact PointF
                ' equality. Grid points and the current earth station location are not checked for
                ' duplicates against each other.
                If Not pts.Contains(pt.Location) Then pts.Add(pt.Location)
            Next
        End If

        Return pts
    End Function

    Private Sub UpdateInterfererTestPoints()

        ' Adds or removes the test point data to match the interferer plan, using the same rule as
        ' ReInitializeBeamData and ConstructGridPoints.
        If NeedInterfererTestPoints(objInit.currentData) Then
            AddInterfererTestPoints()
        Else
            RemoveInterfererTestPoints()
        End If
    End Sub

    Private Function NeedInterfererTestPoints(ByVal obj As InputDataHolder) As Boolean
        'Interferer test points are needed if the scenario is bse or fss transmit and fss or bss receive
        Select Case obj.iData.Notice.PlanID
            ' Only these four plan IDs need interferer test points; every other plan returns
            ' False.
            Case FilingData.NoticeData.typPlanID.AP30, FilingData.NoticeData.typPlanID.AP30A, FilingData.NoticeData.typPlanID.AP30_A_R2, FilingData.NoticeData.typPlanID.AP30B
                Return True
            Case Else
                Return False
        End Select
    End Function

End Class
