' Works out a single downlink interference result between a victim and an interfering satellite
' network, and keeps the form's property grids, result panel, frequency plot and beam tree
' consistent with one shared InputDataHolder (objInit.currentData). Initialize checks the licence
' and the ITU_IDWM module, lays out the panels and calls DisplayData. DisplayData binds the
' inputs, wires the orbital-move handlers, shows ConstructResult's output through UpdateResult and
' syncs the tree through ReInitializeBeamData. The Shared ConstructResult and ConstructResults run
' the same validation chain, for one earth station or for a list of points. FindESLocation feeds
' ConstructGridPoints' candidates to ConstructResults and moves the earth station to the highest
' or lowest DeltaToverT. prevData and objInit's undo list record the state before each change.
Imports System.Threading
Imports ZendaDor.BeamDataObjects
Imports ZendaDor.BeamDataObjects.GlobalRoutines
Partial Public Class frmAppendix8_Downlink
    Inherits frmDock
    Implements frmDockInterface

#Region "Load/Unload"
    ''' <summary>
    ''' Has three outcomes. An invalid init object shows a message with the refresh button hidden. A
    ''' missing licence shows a message and sets IsLocked. A licence with ITU_IDWM still unavailable
    ''' shows a message and exits early. Only the full path clears IsLocked and sets IsInitialized,
    ''' so SaveData snapshots the beam viewer only after a complete load.
    ''' </summary>
    Public Sub Initialize(ByVal obj As Object) Implements frmDockInterface.Initialize
        If TypeOf obj Is InitObject Then
            ' objInit is stored before any check, so SaveData can hand it back even when this form
            ' ends up locked or showing a message.
            objInit = obj

            If MODULE_AP8.Available Then
                If ITU_IDWM Is Nothing Then
                    ' The module load is tried with empty arguments. The same test is repeated
                    ' below because this call may still leave ITU_IDWM as Nothing.
                    Call Initialisation.Initialisation.ITUModules("", "", "", "")
                End If

                If ITU_IDWM Is Nothing Then
                    lblCompatibility.Text = "This calculation requires ITU IDWM software to be installed."
                    btnCompatibilityRefresh.Visible = True
                    ' splitCompatibility shows exactly one panel: Panel1 holds the message and
                    ' Panel2 the calculation view.
                    splitCompatibility.Panel1Collapsed = False
                    splitCompatibility.Panel2Collapsed = True
                    Exit Sub
                Else
                    splitCompatibility.Panel2Collapsed = False
                    splitCompatibility.Panel1Collapsed = True
                End If

                ' Load frmMain's settings.
                APP_SETTINGS.LoadFormSettings(Me, Name, False)
                ' Load the options form's settings.
                If Not settingsForm Is Nothing Then settingsForm.LoadFormSettings(Me, "", False)

                ' Display
                toolShowInput.Checked = objInit.blnShowInput
                toolShowResult.Checked = objInit.blnShowResult
                toolShowBeam.Checked = objInit.blnShowBeam
                toolShowFreq.Checked = objInit.blnShowFreq
                toolShowMap.Checked = objInit.blnShowMap
                toolUsePolarisation.Checked = objInit.currentData.blnUsePolarisation
                toolMapAutoUpdate.Checked = objInit.blnMapAutoUpdate
                ' Each outer panel collapses only when both of its inner panels are hidden. For
                ' example, input off and result on keeps splitMain.Panel1 open but collapses
                ' splitLeft.Panel1. The whole split is hidden only when all four toggles are off.
                splitMain.Panel1Collapsed = Not (toolShowInput.Checked OrElse toolShowResult.Checked)
                splitMain.Panel2Collapsed = Not (toolShowBeam.Checked OrElse toolShowFreq.Checked)
                splitLeft.Panel1Collapsed = Not toolShowInput.Checked
                splitLeft.Panel2Collapsed = Not toolShowResult.Checked
                splitRight.Panel1Collapsed = Not toolShowBeam.Checked
                splitRight.Panel2Collapsed = Not toolShowFreq.Checked
                splitMain.Visible = toolShowInput.Checked OrElse toolShowResult.Checked OrElse toolShowBeam.Checked OrElse toolShowFreq.Checked

                ' Display the frequency data.
                Call ShowFreqData(objInit.currentData, freqPlot)

                ' The viewer is restored from the saved beam data before DisplayData, which then
                ' either syncs the restored tree or rebuilds it.
                cBeamDataViewer.Initialize(objInit.cBeamData)

                Call DisplayData()

                ' These flags are set only on the fully initialised path. UpdateLicence compares
                ' IsLocked against licence availability.
                IsLocked = False
                IsInitialized = True
            Else
                lblCompatibility.Text = "You do not have a valid licence to view this Appendix 8 data. Please check your licence details in the options."
                btnCompatibilityRefresh.Visible = True
                splitCompatibility.Panel1Collapsed = False
                splitCompatibility.Panel2Collapsed = True

                IsLocked = True
            End If

        Else
            lblCompatibility.Text = "The initialization object associated with this database browser was not valid."
            btnCompatibilityRefresh.Visible = False
            splitCompatibility.Panel1Collapsed = False
            splitCompatibility.Panel2Collapsed = True
        End If
    End Sub

    ''' <summary>
    ''' Before initialisation the beam data is left as it was, so any earlier snapshot (or Nothing)
    ''' is passed on unchanged.
    ''' </summary>
    Public Function SaveData() As Object Implements frmDockInterface.SaveData
        If IsInitialized Then
            objInit.cBeamData = New ctrlBeamDataViewer.SaveData(cBeamDataViewer)
        End If
        Return objInit
    End Function

    Public Sub UpdateLicence() Implements frmDockInterface.UpdateLicence
        Dim blnValid As Boolean = MODULE_AP8.Available

        ' Equality here means the state no longer matches the licence. Locked (True) with the
        ' module now available (True) re-initialises to unlock. Unlocked (False) with the module
        ' now unavailable (False) re-initialises to lock.
        If IsLocked = blnValid Then
            Call Initialize(SaveData)
        End If
    End Sub

#End Region

#Region "Results"
    ''' <summary>
    ''' Evaluates the victim earth station's own location. Every failure returns Nothing and puts
    ''' the reason in strError, checked in a fixed order: frequency, geocentric angle, earth
    ''' station, PSD, victim antenna and peak gain, interferer peak gain, noise, interferer antenna.
    ''' The interferer gain passed to Result is the beam peak gain plus the gain found at the point;
    ''' for example 30 + (-4) = 26.
    ''' </summary>
    Public Shared Function ConstructResult(obj As InputDataHolder, ByRef strError As String) As Coordination.Appendix8.Result
        ' Convert to data objects.
        Dim vNotice As Coordination.Data.cNoticeData = Nothing, vBeam As Coordination.Data.cBeamData = Nothing, vGroup As Coordination.Data.cGroupData = Nothing, vES As Coordination.Data.cAssociatedEarthStationData = Nothing
        ' ToVData fills the converted victim objects. The local vES comes from this conversion and
        ' supplies antenna and noise data, while the holder's .vES below supplies the location.
        Call obj.ToVData(vNotice, vBeam, vGroup, vES)
        Dim iNotice As Coordination.Data.cNoticeData = Nothing, iBeam As Coordination.Data.cBeamData = Nothing, iGroup As Coordination.Data.cGroupData = Nothing, iEmiss As Coordination.Data.cEmissionData = Nothing
        Call obj.ToIData(iNotice, iBeam, iGroup, iEmiss)

        ' With polarisation switched off, a value of 1 is passed to Result. Otherwise the value
        ' comes from the two groups' polarisation.
        Dim dbPolarisation As Single = 1
        If obj.blnUsePolarisation = True Then
            dbPolarisation = Coordination.Appendix8.AP8_PolarisationIsolation(vGroup, iGroup)
        End If

        With obj
            If .vData.Freq_Value Is Nothing Then
                strError = "No frequency value specified."
                Return Nothing
            End If

            ' The geocentric separation between the two orbital positions feeds the topocentric
            ' angle below. Without it no result can be formed.
            Dim nAngle As Single? = vNotice.CalculateGeoCentricAngle(iNotice)
            If nAngle Is Nothing Then
                strError = "Unable to calculate geocentric orbital separation."
                Return Nothing
            End If

            If .vES Is Nothing Then
                strError = "No victim earth station location."
                Return Nothing
            Else
                ' Get location of the victim earth station.
                Dim pt As PointF = .vES.Location

                ' Get the interference mask.
                If iEmiss.MaxPSD Is Nothing Then
                    strError = "Interferer Emission has no maximum PSD."
                    Return Nothing
                End If

                ' Get co-polar and cross-polar peak gains of the victim earth station.
                If vES.CoAntenna Is Nothing Then
                    strError = "Victim Earth Station has no gain."
                    Return Nothing
                End If
                Dim nVictimMainPeak As Single? = vES.CoAntenna.GainMax
                If nVictimMainPeak Is Nothing Then
                    strError = "Victim Earth Station has no maximum gain."
                    Return Nothing
                End If

                ' Get the peak gain of the interfering satellite.
                If iBeam.Gain Is Nothing Then
                    strError = "Interferer Beam has no maximum gain."
                    Return Nothing
                End If

                If vES.Noise Is Nothing Then
                    strError = "Victim Earth Station has no Noise Temperature."
                    Return Nothing
                End If

                ' Calculate Interferer Gain.
                Dim nInterfererGain As Single?
                If .iCO Is Nothing OrElse .iCO.Antenna() Is Nothing Then
                    strError = "Interferer Beam Antenna is not defined."
                    Return Nothing
                End If
                Try
                    ' Gain of the interfering contour antenna at the earth station point. An
                    ' antenna exception becomes strError rather than propagating to the form.
                    nInterfererGain = .iCO.Antenna.Gain(Nothing, pt, Antenna_SpaceStation.typGain.Interferer)
                    If nInterfererGain Is Nothing Then
                        strError = "No interferer relative satellite gain value found at earth station location."
                        Return Nothing
                    End If

                Catch asx As Antenna_SpaceStation.Antenna_SpaceStationException
                    strError = asx.Message
                    Return Nothing
                End Try

                ' Distances from the point to the victim and to the interfering satellite.
                ' Together with the geocentric angle they give the off-axis angle seen from the
                ' earth station.
                Dim dist As Single = Coordination.Appendix8.AP8_DistanceEStoSat(vNotice.OrbitalPosition, pt)
                Dim iDist As Single = Coordination.Appendix8.AP8_DistanceEStoSat(iNotice.OrbitalPosition, pt)

                Dim dbOffAngle As Single = Coordination.Appendix8.AP8_TopocentricAngle(dist, iDist, nAngle)
                ' A new cache is made for this single evaluation. Retrieve_OffAxisGain reports
                ' failure only through strError, so callers must pass strError in empty or a valid
                ' gain would be treated as an error.
                Dim dbVictimSecondaryGain As Single? = Retrieve_OffAxisGain(New Coordination.Appendix8.DataCache, vES, dbOffAngle, .AssumptionUseESInterpolation, strError)
                If strError <> "" Then
                    Return Nothing
                End If

                ' Calculate transmission loss.
                Dim dbFSL As Single = Coordination.Appendix8.AP8_FreeSpaceLoss(.vData.Freq_Value, iDist)

                ' Return result.
                Return New Coordination.Appendix8.Result(iEmiss.MaxPSD.Value, iBeam.Gain.Value + nInterfererGain.Value, dbVictimSecondaryGain.Value, dbOffAngle, dbFSL, iDist, CSng(vES.Noise.Value), dbPolarisation, False)
            End If
        End With
    End Function

    ''' <summary>
    ''' Same validation as ConstructResult, done once for all points. Return values differ by case:
    ''' an empty list with strError set on a validation failure; Nothing when the gain list is
    ''' Nothing or an off-axis lookup fails; otherwise a list aligned index for index with pts,
    ''' holding Nothing where no interferer gain was found. There is no earth-station-location check
    ''' here, because locations come from pts.
    ''' </summary>
    Public Shared Function ConstructResults(obj As InputDataHolder, pts As List(Of PointF), ByRef strError As String, objProgress As IProgress(Of Coordination.ProgressEventArgs), ct As CancellationToken) As List(Of Coordination.Appendix8.Result)
        Dim lst As New List(Of Coordination.Appendix8.Result)
        ' Convert to data objects.
        Dim vNotice As Coordination.Data.cNoticeData = Nothing, vBeam As Coordination.Data.cBeamData = Nothing, vGroup As Coordination.Data.cGroupData = Nothing, vES As Coordination.Data.cAssociatedEarthStationData = Nothing
        Call obj.ToVData(vNotice, vBeam, vGroup, vES)
        Dim iNotice As Coordination.Data.cNoticeData = Nothing, iBeam As Coordination.Data.cBeamData = Nothing, iGroup As Coordination.Data.cGroupData = Nothing, iEmiss As Coordination.Data.cEmissionData = Nothing
        Call obj.ToIData(iNotice, iBeam, iGroup, iEmiss)

        Dim dbPolarisation As Single = 1
        If obj.blnUsePolarisation = True Then
            dbPolarisation = Coordination.Appendix8.AP8_PolarisationIsolation(vGroup, iGroup)
        End If

        With obj
            If .vData.Freq_Value Is Nothing Then
                strError = "No frequency value specified."
                Return lst
            End If

            Dim nAngle As Single? = vNotice.CalculateGeoCentricAngle(iNotice)
            If nAngle Is Nothing Then
                strError = "Unable to calculate geocentric orbital separation."
                Return lst
            End If

            ' Get the interference mask.
            If iEmiss.MaxPSD Is Nothing Then
                strError = "Interferer Emission has no maximum PSD."
                Return lst
            End If

            ' Get co-polar and cross-polar peak gains of the victim earth station.
            If vES.CoAntenna Is Nothing Then
                strError = "Victim Earth Station has no gain."
                Return lst
            End If
            Dim nVictimMainPeak As Single? = vES.CoAntenna.GainMax
            If nVictimMainPeak Is Nothing Then
                strError = "Victim Earth Station has no maximum gain."
                Return lst
            End If

            ' Get the peak gain of the interfering satellite.
            If iBeam.Gain Is Nothing Then
                strError = "Interferer Beam has no maximum gain."
                Return lst
            End If

            If vES.Noise Is Nothing Then
                strError = "Victim Earth Station has no Noise Temperature."
                Return lst
            End If

            ' Calculate Interferer Gain.
            If .iCO Is Nothing OrElse .iCO.Antenna() Is Nothing Then
                strError = "Interferer Beam Antenna is not defined."
                Return lst
            End If
            ' Progress goes to 0 before the gain pass, which also receives objProgress and ct. It
            ' goes to 100 after, with the label switching to the ΔT/T stage.
            If Not objProgress Is Nothing Then
                objProgress.Report(New Coordination.ProgressEventArgs(0, "Calculating Interferer Gain..."))
            End If
            Dim iGains As List(Of Single?) = .iCO.Antenna.lstGain(Nothing, pts, Antenna_SpaceStation.typGain.Interferer, objProgress, ct)    ' Interferer Gain.
            If Not objProgress Is Nothing Then
                objProgress.Report(New Coordination.ProgressEventArgs(100, "Calculating ΔT/T..."))
            End If
            ' Nothing from lstGain is returned as Nothing without setting strError. Callers must
            ' treat it separately from an empty list.
            If iGains Is Nothing Then
                Return Nothing
            End If

            ' One cache is shared across every point in the loop, unlike the single-point method,
            ' which creates one per call.
            Dim objDataCache As New Coordination.Appendix8.DataCache
            For i As Integer = 0 To pts.Count - 1
                ' Indexing by i assumes iGains has at least pts.Count entries.
                Dim nIGain As Single? = iGains.Item(i)
                If Not nIGain Is Nothing Then

                    Dim dist As Single = Coordination.Appendix8.AP8_DistanceEStoSat(vNotice.OrbitalPosition, pts.Item(i))
                    Dim iDist As Single = Coordination.Appendix8.AP8_DistanceEStoSat(iNotice.OrbitalPosition, pts.Item(i))

                    Dim dbOffAngle As Single = Coordination.Appendix8.AP8_TopocentricAngle(dist, iDist, nAngle)
                    Dim dbVictimSecondaryGain As Single? = Retrieve_OffAxisGain(objDataCache, vES, dbOffAngle, .AssumptionUseESInterpolation, strError)
                    If strError <> "" Then
                        Return Nothing
                    End If

                    ' Calculate transmission loss.
                    Dim dbFSL As Single = Coordination.Appendix8.AP8_FreeSpaceLoss(.vData.Freq_Value, iDist)

                    Dim res As New Coordination.Appendix8.Result(iEmiss.MaxPSD.Value, iBeam.Gain.Value + nIGain.Value, dbVictimSecondaryGain, dbOffAngle, dbFSL, iDist, vES.Noise.Value, dbPolarisation, False)
                    lst.Add(res)
                Else
                    ' A Nothing placeholder keeps result i matched to pts(i). FindESLocation
                    ' relies on this to map the chosen result back to its point.
                    lst.Add(Nothing)
                End If

                ' Checked after every point and throws OperationCanceledException on cancel. A
                ' Nothing token converts to a default CancellationToken, which never cancels.
                ct.ThrowIfCancellationRequested()

            Next
        End With

        Return lst
    End Function

    ''' <summary>
    ''' Builds the placeholder-to-text map for a report. Later sources (victim data, interferer
    ''' data, result) add only keys not already present, so earlier entries win. The three final
    ''' keys use Add, which throws on duplicates, so no earlier source may supply them. Viewers
    ''' passed in are used as they are and left to the caller.
    ''' </summary>
    Public Shared Function ConstructLocalVariables(obj As InputDataHolder, Optional cBeamDataViewer As ctrlBeamDataViewer = Nothing, Optional cFreqPlotViewer As ctrlFreqPlotViewer = Nothing) As Dictionary(Of String, String)
        Dim objVariables As New Dictionary(Of String, String)

        ' Add Victim Earth Station location data.
        objVariables.Add("ESLOCATION", GlobalRoutines.PointToLatLong(obj.vES.Location))
        objVariables.Add("ESLOCATIONLONG", Math.Round(obj.vES.Location.X, 2).ToString)  ' Longitude.
        objVariables.Add("ESLOCATIONLAT", Math.Round(obj.vES.Location.Y, 2).ToString)   ' Latitude.

        ' Without a supplied viewer, a temporary one is built from obj, refreshed fully, used for
        ' the images and disposed here.
        Dim blnOwnBeamViewer As Boolean = False
        If cBeamDataViewer Is Nothing Then
            cBeamDataViewer = New ctrlBeamDataViewer
            blnOwnBeamViewer = True
            cBeamDataViewer.Initialize(Nothing)
            Call InitializeBeamData(obj, cBeamDataViewer)
            cBeamDataViewer.RefreshDisplay(True)
        End If
        ' Each image is rendered at a pixel size and passed a second size 15 times larger. For
        ' example, 650 → 9750, 325 → 4875 and 1300 → 19500; the frequency plot keeps the same
        ' ratio (300 → 4500).
        objVariables.Add("IMAGE", ToRTFImageString(cBeamDataViewer.beamViewer.ToImage(650, 650), 9750, 9750, True))
        objVariables.Add("IMAGESMALL", ToRTFImageString(cBeamDataViewer.beamViewer.ToImage(325, 325), 4875, 4875, True))
        objVariables.Add("IMAGELARGE", ToRTFImageString(cBeamDataViewer.beamViewer.ToImage(1300, 1300), 19500, 19500, True))
        If blnOwnBeamViewer Then cBeamDataViewer.Dispose()

        ' Add the frequency plot variable.
        Dim blnOwnFreqPlot As Boolean = False
        If cFreqPlotViewer Is Nothing Then
            cFreqPlotViewer = New ctrlFreqPlotViewer
            blnOwnFreqPlot = True
            Call ShowFreqData(obj, cFreqPlotViewer)
        End If
        objVariables.Add("FREQPLOT", ToRTFImageString(cFreqPlotViewer.ToImage(650, 300), 9750, 4500, True))
        objVariables.Add("FREQPLOTSMALL", ToRTFImageString(cFreqPlotViewer.ToImage(325, 200), 4875, 3000, True))
        objVariables.Add("FREQPLOTLARGE", ToRTFImageString(cFreqPlotViewer.ToImage(1300, 600), 19500, 9000, True))
        If blnOwnFreqPlot Then cFreqPlotViewer.Dispose()

        ' Retrieve the values from the enumerations.
        With obj
            ' Victim variables are added before interferer ones, so on a shared key the victim
            ' value is kept.
            If Not .vData Is Nothing Then
                Dim noticeVariables As Dictionary(Of String, String) = .vData.ReportVariables
                For Each kvp As KeyValuePair(Of String, String) In noticeVariables
                    If Not objVariables.ContainsKey(kvp.Key) Then
                        objVariables.Add(kvp.Key, kvp.Value)
                    End If
                Next
            End If
        End With

        With obj
            If Not .iData Is Nothing Then
                Dim noticeVariables As Dictionary(Of String, String) = .iData.ReportVariables
                For Each kvp As KeyValuePair(Of String, String) In noticeVariables
                    If Not objVariables.ContainsKey(kvp.Key) Then
                        objVariables.Add(kvp.Key, kvp.Value)
                    End If
                Next
            End If
        End With

        Dim strError As String = ""
        With obj
            If Not .vData.Freq_Value Is Nothing Then
                ' A New expression never yields Nothing, so whether result variables are added
                ' depends only on strError staying empty after ConstructResult.
                Dim objResult As New gResult(ConstructResult(obj, strError), .vData.Freq_Value.Value)
                If objResult Is Nothing = False AndAlso strError = "" Then
                    Dim resultVariables As Dictionary(Of String, String) = objResult.ReportVariables
                    For Each kvp As KeyValuePair(Of String, String) In resultVariables
                        If Not objVariables.ContainsKey(kvp.Key) Then
                            objVariables.Add(kvp.Key, kvp.Value)
                        End If
                    Next
                End If
            End If
        End With

        ' Add the RR variables.
        objVariables.Add("FREQUENCY", obj.vData.Freq_Value.ToString)
        objVariables.Add("VNOTE", obj.vData.Note)
        objVariables.Add("INOTE", obj.iData.Note)

        Return objVariables
    End Function

#End Region

#Region "Display"
    ''' <summary>
    ''' prevData is snapshotted first, as the baseline for undo. Handlers are removed before being
    ''' added so repeated calls leave one subscription each; RemoveHandler without a prior
    ''' AddHandler does nothing. After the result and toolbar update, the existing beam tree is
    ''' synced. If any required node is missing, the tree is rebuilt from the current data instead.
    ''' </summary>
    Private Sub DisplayData()
        prevData = objInit.currentData.Clone

        Call objInit.currentData.vData.HideFieldsNotNeeded()
        Call objInit.currentData.vData.RemoveEventHandlers()
        Call objInit.currentData.vData.AddEventHandlers()   ' Updates the location of the orbital position if it is locked and the orbital position is updated.
        ' The grid is bound to the derived data object, so the grid shows that object's fields.
        pgInputVictim.SelectedObject = objInit.currentData.vData  ' Need to set the selectedobject to the geostationary data, so only it is displayed and not the inherited class (notice data).
        ' Need to add this handler after the property grid has been updated so that the notice values are not updated.
        RemoveHandler objInit.currentData.vData.MoveOrbitalPositionRoutine, AddressOf MoveVictimOrbitalPosition
        AddHandler objInit.currentData.vData.MoveOrbitalPositionRoutine, AddressOf MoveVictimOrbitalPosition

        Call objInit.currentData.iData.HideFieldsNotNeeded()
        Call objInit.currentData.iData.RemoveEventHandlers()
        Call objInit.currentData.iData.AddEventHandlers()   ' Updates the location of the orbital position if it is locked and the orbital position is updated.
        pgInputInterferer.SelectedObject = objInit.currentData.iData  ' Need to set the selectedobject to the geostationary data, so only it is displayed and not the inherited class (notice data).
        ' Need to add this handler after the property grid has been updated so that the notice values are not updated.
        RemoveHandler objInit.currentData.iData.MoveOrbitalPositionRoutine, AddressOf MoveInterfererOrbitalPosition
        AddHandler objInit.currentData.iData.MoveOrbitalPositionRoutine, AddressOf MoveInterfererOrbitalPosition

        ' Display the results.
        Call UpdateResult()

        ' Toolbar.
        Call UpdateToolbar()

        ' Set flag to true if the beam has been modified by the imported data.
        If ReInitializeBeamData(objInit.currentData, cBeamDataViewer) Then
            ' Sync succeeded, so a partial refresh is enough.
            Call cBeamDataViewer.RefreshDisplay(False)
        Else
            ' Sync failed (empty tree or a required node missing), so the tree is rebuilt from the
            ' holder.
            Call InitializeBeamData(objInit.currentData, cBeamDataViewer)
        End If

        ' Add the beam data.
        If objInit.cBeamData Is Nothing Then
            ' On first display there is no saved beam data, so a full refresh is done and its
            ' state is saved for the next SaveData.
            Call cBeamDataViewer.RefreshDisplay(True)

            ' Save this data.
            objInit.cBeamData = New ctrlBeamDataViewer.SaveData(cBeamDataViewer)
        End If
    End Sub
    ''' <summary>
    ''' A result computed elsewhere (FindESLocation) can be passed in to avoid recomputing. The
    ''' frequency check still runs first, so a missing frequency shows its message even when a
    ''' result is supplied.
    ''' </summary>
    Private Sub UpdateResult(Optional ByVal result As Coordination.Appendix8.Result = Nothing)
        ' Set this equal to the default RR6 results.
        Dim strError As String = ""
        If objInit.currentData.vData.Freq_Value Is Nothing Then
            strError = "No frequency value specified."
        ElseIf result Is Nothing Then
            ' strError starts empty here, as ConstructResult's off-axis step requires.
            result = ConstructResult(objInit.currentData, strError)
        End If

        If result Is Nothing OrElse strError <> "" Then
            If strError = "" Then
                lblResultCompatibility.Text = "No result data"
            Else
                lblResultCompatibility.Text = strError
            End If
            splitResult.Panel1Collapsed = False
            splitResult.Panel2Collapsed = True
        Else
            splitResult.Panel2Collapsed = False
            splitResult.Panel1Collapsed = True

            ' Cast as an extended object.
            pgResult.SelectedObject = New gResult(result, objInit.currentData.vData.Freq_Value.Value)
        End If
    End Sub
    ''' <summary>
    ''' Refreshes the beam viewer only when auto-update is on, a map node exists and its GenerateMap
    ''' returns True.
    ''' </summary>
    Private Sub UpdateMap()
        If toolMapAutoUpdate.Checked Then
            ' Need to see if we need to update the map automatically.
            Dim objMapNode As TreeNode = Nothing
            FindChildByType(cBeamDataViewer.treeData.Nodes(0), GetType(bAppendix8DownlinkMap), objMapNode)

            If Not objMapNode Is Nothing Then
                If DirectCast(objMapNode.Tag, bAppendix8DownlinkMap).GenerateMap = True Then
                    Call cBeamDataViewer.RefreshDisplay(False)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Pushes the holder's current victim and interferer data into the matching tree nodes. After
    ''' each update, the holder points to the node's object, so both share one instance. Returns
    ''' False for an empty tree, a missing service area, earth station or contour node, or test
    ''' points needed with no node. Nodes handled before the failing one have already been updated
    ''' by then. Grid and map nodes are optional.
    ''' </summary>
    Private Function ReInitializeBeamData(obj As InputDataHolder, ByVal cviewer As ctrlBeamDataViewer) As Boolean
        ' This is so the correct earth station data is taken into account when generating beams
        If cviewer.treeData.Nodes.Count > 0 Then
            Dim objRootNode As TreeNode = cviewer.treeData.Nodes(0)

            ' Service area grid data.
            Dim objSANode As TreeNode = Nothing
            FindChildByType(objRootNode, GetType(bServiceAreaData), objSANode)
            If objSANode IsNot Nothing AndAlso TypeOf objSANode.Tag Is bServiceAreaData Then
                ' Update the SA data to include the new ES data.
                With (DirectCast(objSANode.Tag, bServiceAreaData))
                    Call .UpdateMe(obj.vSA)
                    ' From here on, the holder and the tree node share the same service area
                    ' object. The grid step below relies on this.
                    obj.vSA = DirectCast(objSANode.Tag, bServiceAreaData)
                End With
            Else
                Return False
            End If

            ' ES test points data.
            Dim objESTestPointsNode As TreeNode = Nothing
            FindChildByType(objRootNode, GetType(bEarthStationList), objESTestPointsNode)
            If objESTestPointsNode IsNot Nothing AndAlso TypeOf objESTestPointsNode.Tag Is bEarthStationList Then
                ' When test points are no longer needed, their node is removed from the tree
                ' rather than updated.
                If NeedVictimTestPoints(obj) Then
                    ' Update the test point characteristics.
                    With (DirectCast(objESTestPointsNode.Tag, bEarthStationList))
                        Call .UpdateMe(obj.vTP)
                        obj.vTP = DirectCast(objESTestPointsNode.Tag, bEarthStationList)
                    End With
                Else
                    ' Remove the test points.
                    Call objESTestPointsNode.Remove()
                End If
            Else
                If NeedVictimTestPoints(obj) Then
                    Return False
                End If
            End If

            ' ES data directly.
            Dim objESNode As TreeNode = Nothing
            FindChildByType(objRootNode, GetType(bEarthStationData), objESNode)
            If objESNode IsNot Nothing AndAlso TypeOf objESNode.Tag Is bEarthStationData Then
                With (DirectCast(objESNode.Tag, bEarthStationData))
                    Call .UpdateMe(obj.vES)
                    obj.vES = DirectCast(objESNode.Tag, bEarthStationData)
                End With
            Else
                Return False
            End If

            ' Interferer Contour Data.
            Dim objIConNode As TreeNode = Nothing
            FindChildByType(objRootNode, GetType(bContourData), objIConNode)
            If Not objIConNode Is Nothing AndAlso TypeOf objIConNode.Tag Is bContourData Then
                With (DirectCast(objIConNode.Tag, bContourData))
                    Call .UpdateMe(obj.iCO)
                    obj.iCO = DirectCast(objIConNode.Tag, bContourData)
                End With
            Else
                Return False
            End If

            ' Map data.
            Dim objSAGrid As TreeNode = Nothing
            FindChildByType(objRootNode, GetType(bGridData), objSAGrid)
            ' The grid is given the service area just synced above, so its points follow the
            ' latest area.
            If Not objSAGrid Is Nothing AndAlso TypeOf objSAGrid.Tag Is bGridData Then
                ' Need to update the SA so that we use the latest data.
                DirectCast(objSAGrid.Tag, bGridData).objSA = obj.vSA
            End If

            ' Update the map data, as the polarisation could have changed.
            Dim objMapNode As TreeNode = Nothing
            FindChildByType(objRootNode, GetType(bAppendix8DownlinkMap), objMapNode)
            If Not objMapNode Is Nothing AndAlso TypeOf objMapNode.Tag Is bAppendix8DownlinkMap Then
                ' The map receives the whole holder so it reflects settings such as polarisation.
                DirectCast(objMapNode.Tag, bAppendix8DownlinkMap).Data = obj
            End If
        Else
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Raised by the victim data when its orbital position moves. The old position arrives as text,
    ''' and a parse failure marks the move failed with nothing changed. The victim branch is taken
    ''' as the root's first child (index 0). The undo entry uses the state captured before the move
    ''' and is added only when the child nodes move successfully. e.blnFailed reports the outcome
    ''' back to the sender.
    ''' </summary>
    Private Sub MoveVictimOrbitalPosition(ByVal sender As Object, e As Coordination.Data.gNoticeData.MoveEventArgs)
        Dim dblPrevPos As Single
        If Single.TryParse(e.oldSatPos, dblPrevPos) Then
            ' Initialize an undo object.
            prevData = objInit.currentData.Clone

            ' Move all relevant child nodes.
            If PerformMoveOrbitalLocation(Me, cBeamDataViewer.treeData.Nodes(0).Nodes(0), dblPrevPos, e.newSatPos) Then
                Call AddUndoOperation("Move Victim Orbital Position", prevData)

                ' Refresh the full data.
                Call cBeamDataViewer.RefreshDisplay(False)

                e.blnFailed = False
            Else
                e.blnFailed = True
            End If
        Else
            e.blnFailed = True
        End If
    End Sub
    ''' <summary>
    ''' Interferer counterpart of the victim handler. It relies on the interferer branch being the
    ''' root's second child (index 1).
    ''' </summary>
    Private Sub MoveInterfererOrbitalPosition(ByVal sender As Object, e As Coordination.Data.gNoticeData.MoveEventArgs)
        Dim dblPrevPos As Single
        If Single.TryParse(e.oldSatPos, dblPrevPos) Then
            ' Initialize an undo object.
            prevData = objInit.currentData.Clone

            ' Move all relevant child nodes.
            If PerformMoveOrbitalLocation(Me, cBeamDataViewer.treeData.Nodes(0).Nodes(1), dblPrevPos, e.newSatPos) Then
                Call AddUndoOperation("Move Interferer Orbital Position", prevData)

                ' Refresh the full data.
                Call cBeamDataViewer.RefreshDisplay(False)

                e.blnFailed = False
            Else
                e.blnFailed = True
            End If
        Else
            e.blnFailed = True
        End If
    End Sub

    ''' <summary>
    ''' Does nothing without an interferer orbital position. The worst case takes the highest
    ''' DeltaToverT and the best case the lowest. The strict comparison keeps the first index on
    ''' ties; for example, values 2.1, Nothing, 3.4, 3.4 pick index 2 for worst and index 0 for
    ''' best. An empty result list with strError set shows both the not-found message and the error
    ''' message.
    ''' </summary>
    Private Sub FindESLocation(ByVal blnWorstCase As Boolean, blnTPonly As Boolean)
        Me.Cursor = Cursors.WaitCursor

        Dim strError As String = ""

        ' Convert the data structures.
        With objInit.currentData
            If Not .iData.Notice.OrbitalPosition_Value Is Nothing Then

                ' blnTPonly limits candidates to victim test points. The service area grid and
                ' current location are then left out.
                Dim objPtList As List(Of PointF) = ConstructGridPoints(objInit.currentData, blnTPonly)
                If objPtList.Count = 0 Then
                    strError = "No visible points found within service area for beam " & .vData.Beam.BeamName & "."
                Else
                    ' Send to the function.
                    Dim objRes As List(Of Coordination.Appendix8.Result) = ConstructResults(objInit.currentData, objPtList, strError, Nothing, Nothing)
                    ' A Nothing result becomes an empty list, so the search loop runs zero times
                    ' and the not-found message is shown.
                    If objRes Is Nothing Then objRes = New List(Of Coordination.Appendix8.Result)

                    ' Find the best/worst case.
                    Dim dblComp As Double? = Nothing
                    Dim nIndex As Integer? = Nothing
                    For i As Integer = 0 To objRes.Count - 1
                        If Not objRes.Item(i) Is Nothing Then
                            Dim dblVal As Double = objRes.Item(i).DeltaToverT

                            If blnWorstCase Then
                                ' We need to find the highest.
                                ' See if it is higher than the current highest value.
                                If dblComp Is Nothing OrElse dblVal > dblComp Then
                                    nIndex = i
                                    dblComp = dblVal
                                End If
                            Else
                                ' We need to find the lowest.
                                ' See if it is lower than the current lowest value.
                                If dblComp Is Nothing OrElse dblVal < dblComp Then
                                    nIndex = i
                                    dblComp = dblVal
                                End If
                            End If
                        End If
                    Next

                    ' The count check guards the lookup into objPtList. Because results align with
                    ' points, the index chosen among results is also the point's index.
                    If Not nIndex Is Nothing AndAlso objPtList.Count > nIndex Then
                        Me.Cursor = Cursors.Default

                        ' Best earth station location found!
                        ' Copy this into the current data and update the locations.
                        Dim pt As PointF = objPtList.Item(nIndex)

                        ' Update the beam data.
                        .vES.PerformMove(pt)

                        ' ES coordinates have been moved, so now update the results.
                        Call UpdateResult(objRes(nIndex))

                        ' Refresh the display.
                        Call cBeamDataViewer.RefreshDisplay(False)
                    Else
                        If blnWorstCase Then
                            Call MessageBox(Me, "frmAppendix8_Downlink.FindESLocation.WorstLocationNotFound", "Error Finding Worst Case Location", frmMessage.enumMessage.typError, "No worst case earth station location was found.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                        Else
                            Call MessageBox(Me, "frmAppendix8_Downlink.FindESLocation.BestLocationNotFound", "Error Finding Best Case Location", frmMessage.enumMessage.typError, "No best case earth station location was found.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                        End If
                    End If
                End If
            End If
        End With

        ' Display an error if necessary.
        If strError <> "" Then
            If blnWorstCase Then
                Call MessageBox(Me, "frmAppendix8_Downlink.FindESLocation.WorstError", "Error Finding Worst Case Location", frmMessage.enumMessage.typError, "The following error occurred trying to find the worst case earth station location: '" & strError & "'", frmMessage.enumButton.Button1, "OK", "", "", "", False)
            Else
                Call MessageBox(Me, "frmAppendix8_Downlink.FindESLocation.BestError", "Error Finding Best Case Location", frmMessage.enumMessage.typError, "The following error occurred trying to find the best case earth station location: '" & strError & "'", frmMessage.enumButton.Button1, "OK", "", "", "", False)
            End If
        End If

        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Without blnTPonly, points come from the tree's grid node if present, else from the service
    ''' area grid at the option resolution, else none. The current earth station location is then
    ''' appended without a duplicate check. Test points are added only if not already present,
    ''' compared by exact PointF equality.
    ''' </summary>
    Private Function ConstructGridPoints(ByVal obj As InputDataHolder, blnTPonly As Boolean) As List(Of PointF)
        Dim objPtList As New List(Of PointF)

        If Not blnTPonly Then
            Dim objGridNode As TreeNode = Nothing
            FindChildByType(cBeamDataViewer.treeData.Nodes(0), GetType(bGridData), objGridNode)

            If objGridNode Is Nothing Then
                If Not obj.vSA Is Nothing Then
                    objPtList = obj.vSA.SA.Grid(Options.Options.GridResolution, Nothing, True, Nothing)
                End If
            Else
                objPtList = DirectCast(objGridNode.Tag, bGridData).ToListOfPointF
            End If

            ' Also need to add the existing point too.
            If obj.vData.ES.Location_Value Is Nothing = False Then
                objPtList.Add(obj.vData.ES.Location_Value)
            End If
        End If

        If NeedVictimTestPoints(obj) Then
            ' Add all test points to check.
            For Each objNext As bEarthStationList.bEarthStationChild In obj.vTP.Data
                If objPtList.Contains(objNext.Location) = False Then objPtList.Add(objNext.Location)
            Next
        End If

        Return objPtList
    End Function

    ''' <summary>
    ''' Stores a clone of the given state (the pre-change snapshot from its callers) and refreshes
    ''' the toolbar so the new undo entry is reflected.
    ''' </summary>
    Private Sub AddUndoOperation(ByVal strChange As String, obj As InputDataHolder)
        ' Add an undo operation.
        objInit.AddUndoOperation(strChange, obj.Clone)
        Call UpdateToolbar()
    End Sub

#End Region

#Region "Help Routines"

    ''' <summary>
    ''' Keeps the victim test points matching NeedVictimTestPoints: they are added when needed and
    ''' removed otherwise.
    ''' </summary>
    Private Sub UpdateVictimTestPoints()
        ' Check if we need to reduce the amount of points/points needed to search for.
        If NeedVictimTestPoints(objInit.currentData) Then
            ' Generate the required test points.
            Call AddVictimTestPoints()
        Else
            ' Remove the victim test points.
            Call RemoveVictimTestPoints()
        End If

    End Sub

#End Region


End Class
