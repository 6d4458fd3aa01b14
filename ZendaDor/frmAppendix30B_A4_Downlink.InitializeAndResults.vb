' Holds the start-up and result logic of a docked form that computes Appendix 30B Annex 4 downlink
' interference between a victim and an interfering satellite network. Initialize checks the init
' object, the licence and the ITU IDWM module, then restores toolbar and splitter state and calls
' DisplayData. DisplayData binds the input property grids, runs UpdateResult and relinks the beam
' map tree through ReInitializeBeamData. The shared ConstructResult and ConstructResults compute
' results for one earth-station location or for a list of points, and ConstructLocalVariables
' turns those results into report variables. SaveData and UpdateLicence pass the same InitObject
' back into Initialize.
Imports System.Threading
Imports WeifenLuo.WinFormsUI.Docking

Partial Public Class frmAppendix30B_A4_Downlink
    Inherits frmDock
    Implements frmDockInterface

    ''' <summary>
    ''' Each failure branch shows its message in splitCompatibility panel 1 and collapses panel 2,
    ''' so the main layout stays hidden until every check passes.
    ''' </summary>
    Public Sub Initialize(ByVal obj As Object) Implements frmDockInterface.Initialize
        If TypeOf obj Is InitObject Then
            objInit = CType(obj, InitObject)

            ' The licence check comes before any module or settings work, so an unlicensed user
            ' never triggers the IDWM lookup.
            If Main.MODULE_AP30B_A4.Available() Then
                'set/get appropriate ITU-IDWM module
                If Main.ITU_IDWM Is Nothing Then
                    ' These four locals are only placeholders for the ITUModules call; their
                    ' values are not read after it.
                    Dim strAPL As String = ""
                    Dim strGIMS As String = ""
                    Dim strSHAPEDBEAM As String = ""
                    Dim strIDWM As String = ""
                    Initialisation.Initialisation.ITUModules(strAPL, strGIMS, strSHAPEDBEAM, strIDWM)
                End If

                ' ITU_IDWM is tested again after the lookup, so a failed or absent install still
                ' ends in the message branch and returns before settings are loaded.
                If Main.ITU_IDWM Is Nothing Then
                    lblCompatibility.Text = "This calculation requires ITU IDWM software to be installed."
                    btnCompatibilityRefresh.Visible = True
                    Me.splitCompatibility.Panel1Collapsed = False
                    Me.splitCompatibility.Panel2Collapsed = True
                    Return
                Else
                    Me.splitCompatibility.Panel2Collapsed = False
                    Me.splitCompatibility.Panel1Collapsed = True
                End If

                'load form settings
                Main.APP_SETTINGS.LoadFormSettings(Me, Me.Name)
                ' Per-form settings from settingsForm are applied after the application-wide ones,
                ' so they take precedence wherever both set the same value.
                If settingsForm IsNot Nothing Then settingsForm.LoadFormSettings(Me, "")

                'setup tooltoggle selections
                toolUseCR355ROP.Checked = objInit.currentData.AssumptionUseCR355ROP
                ' The toolbar toggles are restored from the saved InitObject so that the splitter
                ' layout below can be derived from them.
                toolShowInput.Checked = objInit.blnShowInput
                toolShowResult.Checked = objInit.blnShowResult
                toolShowBeam.Checked = objInit.blnShowBeam
                toolShowFreq.Checked = objInit.blnShowFreq
                toolShowMap.Checked = objInit.blnShowMap
                toolMapAutoUpdate.Checked = objInit.blnMapAutoUpdate

                'splitter settings
                Me.splitMain.Panel1Collapsed = (Not toolShowInput.Checked AndAlso Not toolShowResult.Checked)
                ' Each outer panel collapses only when both of its inner panels are hidden.
                ' Example: input on, result off, beam off, freq off gives splitMain Panel2
                ' collapsed, splitLeft Panel2 collapsed and splitMain still visible.
                Me.splitMain.Panel2Collapsed = (Not toolShowBeam.Checked AndAlso Not toolShowFreq.Checked)
                Me.splitLeft.Panel1Collapsed = Not toolShowInput.Checked
                Me.splitLeft.Panel2Collapsed = Not toolShowResult.Checked
                Me.splitRight.Panel1Collapsed = Not toolShowBeam.Checked
                Me.splitRight.Panel2Collapsed = Not toolShowFreq.Checked

                ' If all four toggles are off, the whole split container is hidden rather than
                ' left as an empty frame.
                Me.splitMain.Visible = (toolShowInput.Checked OrElse _
                                        toolShowResult.Checked OrElse _
                                        toolShowBeam.Checked OrElse _
                                        toolShowFreq.Checked)

                'setup frequency plot data
                ShowFreqData(objInit.currentData, Me.freqPlot)

                'setup beam data
                cBeamDataViewer.Initialize(objInit.cBeamData)

                'display all data
                DisplayData()

                'update status
                IsLocked = False
                ' SaveData reads IsInitialized to decide whether the beam viewer state is worth
                ' capturing.
                IsInitialized = True
            Else
                ' IsLocked is set to True only here. UpdateLicence compares it with the current
                ' licence state to decide whether to rebuild the form.
                lblCompatibility.Text = "You do not have a valid licence to view this Appendix 30B Annex 4 data. " & _
                    "Please check your licence details in the options."
                btnCompatibilityRefresh.Visible = True
                Me.splitCompatibility.Panel1Collapsed = False
                Me.splitCompatibility.Panel2Collapsed = True
                IsLocked = True
            End If
        Else
            ' An invalid init object cannot be rebuilt by a refresh, so the refresh button is
            ' hidden in this branch only.
            lblCompatibility.Text = "The initialization object associated with this database browser was not valid."
            btnCompatibilityRefresh.Visible = False
            Me.splitCompatibility.Panel1Collapsed = False
            Me.splitCompatibility.Panel2Collapsed = True
        End If
    End Sub

    ''' <summary>
    ''' Returns the InitObject with the beam viewer state refreshed. Before a successful Initialize,
    ''' objInit is returned unchanged because the viewer has nothing meaningful to capture.
    ''' </summary>
    Public Function SaveData() As Object Implements frmDockInterface.SaveData
        If IsInitialized Then
            ' A new snapshot replaces the old one, so the saved state reflects the current map
            ' view at the moment of saving.
            objInit.cBeamData = New ctrlBeamDataViewer.SaveData(cBeamDataViewer)
        End If
        Return objInit
    End Function

    ''' <summary>
    ''' Rebuilds the form only when the lock state disagrees with the licence: locked but now
    ''' available, or unlocked but no longer available.
    ''' </summary>
    Public Sub UpdateLicence() Implements frmDockInterface.UpdateLicence
        Dim tmp As Boolean = Main.MODULE_AP30B_A4.Available()
        ' Feeding SaveData back into Initialize keeps the user's inputs and beam view across the
        ' rebuild.
        If IsLocked = tmp Then Initialize(SaveData())
    End Sub

    ''' <summary>
    ''' Construct result from downlink input data object
    ''' </summary>
    ''' <param name="obj">The input data object</param>
    ''' <param name="strError">Any error string</param>
    ''' <param name="cachedData">The cached data test point results</param>
    ''' <returns>Result object</returns>
    ''' <remarks></remarks>
    Public Shared Function ConstructResult(ByVal obj As InputDataHolder, ByRef strError As String, Optional ByRef cachedData As Coordination.Appendix30B_Annex4.DataCache.ResultDownlinkList = Nothing) As Coordination.Appendix30B_Annex4.Result
        'get interference data objects
        Dim vData As Coordination.Data.cNoticeData, vBeamData As Coordination.Data.cBeamData, vGroupData As Coordination.Data.cGroupData
        Dim vEmiss As Coordination.Data.cEmissionData, vAssoc As Coordination.Data.cAssociatedEarthStationData
        ' ToVData fills the five victim objects through ByRef arguments; every check below reads
        ' these locals rather than obj directly.
        obj.ToVData(vData, vBeamData, vGroupData, vEmiss, vAssoc)

        'NOTE: Only update group data for Appendix30B Annex4 - UpdateVData may break other forms (e.g. ARNS/DiversityRefSitSE)
        UpdateGroupWithTestPointData(vGroupData, obj.vTP)

        Dim iData As Coordination.Data.cNoticeData, iBeamData As Coordination.Data.cBeamData, iGroupData As Coordination.Data.cGroupData
        Dim iEmiss As Coordination.Data.cEmissionData
        ' ToIData fills the interferer notice, beam, group and emission objects the same way as
        ' ToVData does for the victim.
        obj.ToIData(iData, iBeamData, iGroupData, iEmiss)

        With obj
            ' The checks run in a fixed order and the first missing item sets strError. Most
            ' branches return Nothing directly; the three outer PSD and antenna checks fall
            ' through to the final Return Nothing.
            If Not .vData.Freq_Value Is Nothing Then
                ' A Nothing separation stops the calculation, because the topocentric off-axis
                ' angle below is derived from it.
                Dim deltaY As Single? = vData.CalculateOrbitalSeparation(iData)
                If Not deltaY Is Nothing Then
                    'check that reference station and earth station location exists
                    If Not .vES Is Nothing Then
                        'check that interferer emission has a psd
                        Dim vtPt As PointF = .vES.Location
                        Dim ciAccepted As Single? = Nothing
                        ' The test-point lookup runs before the remaining data checks; its flag
                        ' decides later whether the stored C/I is used or a grid value is
                        ' computed.
                        Dim blnCISet As Boolean = LookupRefSitSELocationTestPoint(vtPt, obj.vTP, ciAccepted)
                        If Not iEmiss.PSDoverBW Is Nothing Then
                            'check that victim emission has a psd
                            If Not vEmiss.PSDoverBW Is Nothing Then
                                'check that victim earth station has gain values
                                If Not vAssoc.CoAntenna Is Nothing Then
                                    'check that victim beam has maximum gain
                                    If Not vAssoc.CoAntenna.GainMax Is Nothing Then
                                        'check that interferer beam has maximum gain
                                        If Not iBeamData.Gain Is Nothing Then
                                            'check that victim beam has maximum gain
                                            If Not vBeamData.Gain Is Nothing Then
                                                'check that victim noise temperature
                                                If Not vAssoc.Noise Is Nothing Then
                                                    'check that victim satellite pair has a beam
                                                    If Not .iCO Is Nothing AndAlso .iCO.Antenna IsNot Nothing Then
                                                        'check that victim earth station pair has a beam
                                                        If Not .vCO Is Nothing AndAlso .vCO.Antenna IsNot Nothing Then
                                                            'calculate victim and interferer gain
                                                            Dim vGain As Single? = Nothing, iGain As Single?
                                                            ' Gains are read at the victim earth-station
                                                            ' location. An antenna exception and a Nothing gain
                                                            ' both become strError with a Nothing result.
                                                            Try
                                                                vGain = .vCO.Antenna.Gain(Nothing, vtPt, Antenna_SpaceStation.typGain.Wanted)
                                                                If vGain Is Nothing Then
                                                                    strError = "No victim relative satellite gain value found at earth station location."
                                                                    Return Nothing
                                                                End If
                                                            Catch ex As Antenna_SpaceStation.Antenna_SpaceStationException
                                                                strError = ex.Message
                                                                Return Nothing
                                                            End Try
                                                            ' The interfering satellite antenna is evaluated at
                                                            ' the same victim location, using its interferer
                                                            ' gain type.
                                                            Try
                                                                iGain = .iCO.Antenna.Gain(Nothing, vtPt, Antenna_SpaceStation.typGain.Interferer)
                                                                If iGain Is Nothing Then
                                                                    strError = "No interferer relative satellite gain value found at earth station location."
                                                                    Return Nothing
                                                                End If
                                                            Catch ex As Antenna_SpaceStation.Antenna_SpaceStationException
                                                                strError = ex.Message
                                                                Return Nothing
                                                            End Try

                                                            'determine earth station offaxis angle and withdraw offaxis gain
                                                            Dim d1 As Single = Coordination.CommonRoutines.DistanceEStoSat(vData.OrbitalPosition, vtPt) 'oc
                                                            ' d1 runs from the victim satellite to the earth
                                                            ' station and d2 from the interfering satellite to
                                                            ' the same point; both feed the angle and the
                                                            ' losses.
                                                            Dim d2 As Single = Coordination.CommonRoutines.DistanceEStoSat(iData.OrbitalPosition, vtPt) 'od
                                                            ' The off-axis angle seen from the earth station
                                                            ' comes from the two slant ranges and the geocentric
                                                            ' separation deltaY.
                                                            Dim offAxis As Single = Coordination.CommonRoutines.TopocentricAngle(d1, d2, deltaY)

                                                            ' Both free-space losses use the victim frequency,
                                                            ' because the interfering signal is received in the
                                                            ' victim band.
                                                            Dim Lo As Single = Coordination.CommonRoutines.FreeSpaceLoss(.vData.Freq_Value, d1)
                                                            Dim Lod As Single = Coordination.CommonRoutines.FreeSpaceLoss(.vData.Freq_Value, d2)
                                                            ' The caller must pass strError empty, because any
                                                            ' text in it after this lookup, new or left over,
                                                            ' makes the method return Nothing.
                                                            Dim offGain As Single? = Lookup_OffAxisGain(vAssoc, offAxis, strError)
                                                            If strError <> "" Then Return Nothing

                                                            'calculate respective values
                                                            Dim p As Single = Coordination.Appendix30B_Annex4.RetrievePSD(vEmiss), pI As Single = Coordination.Appendix30B_Annex4.RetrievePSD(iEmiss)
                                                            ' The relative gain at the location is added to the
                                                            ' beam's gain. Example: beam gain 30 and relative
                                                            ' gain -3 give Go = 27.
                                                            Dim Go As Single = vBeamData.Gain + vGain
                                                            Dim Tr As Single = vAssoc.Noise
                                                            Dim Gor As Single = vAssoc.CoAntenna.GainMax
                                                            Dim Lo_1 As Single = Lo
                                                            Dim doc As Single = d1
                                                            ' The interferer's gain toward the victim location
                                                            ' is built the same way, from the interfering beam
                                                            ' gain plus its relative gain there.
                                                            Dim Gdr_prim As Single = iBeamData.Gain + iGain
                                                            Dim Gd As Single = offGain
                                                            Dim Lod_1 As Single = Lod
                                                            Dim dod As Single = d2
                                                            Dim EarthSatE As Single = offAxis

                                                            ' The last constructor argument is left empty;
                                                            ' CIAccepted is filled in just below from either the
                                                            ' stored test point or the grid.
                                                            Dim res As New Coordination.Appendix30B_Annex4.Result(p, pI, Go, Tr, Gor, Lo_1, doc, Gdr_prim, Gd, Lod_1, dod, EarthSatE, CType(Nothing, Single?))
                                                            ' A C/I stored on a matching test point takes
                                                            ' priority over the interpolated grid value.
                                                            If blnCISet Then
                                                                res.CIAccepted = ciAccepted
                                                            Else
                                                                ' Test-point results are computed only when first
                                                                ' needed. They are handed back through ByRef
                                                                ' cachedData so later calls for other locations
                                                                ' reuse them.
                                                                If cachedData Is Nothing Then cachedData = CalculateTestPointResults(obj)
                                                                res.CIAccepted = Coordination.Appendix30B_Annex4.CalculateRefSitSE_Grid(cachedData, vtPt, vGroupData, .vData.Freq_Value, iGroupData, res, .AssumptionUseCR355ROP)
                                                            End If

                                                            Return res
                                                        Else
                                                            strError = "Victim Beam Antenna is not defined."
                                                            Return Nothing
                                                        End If
                                                    Else
                                                        strError = "Interferer Beam Antenna is not defined."
                                                        Return Nothing
                                                    End If
                                                Else
                                                    strError = "Victim Earth Station has no Noise Temperature."
                                                    Return Nothing
                                                End If
                                            Else
                                                strError = "Victim Beam has no maximum gain."
                                                Return Nothing
                                            End If
                                        Else
                                            strError = "Interferer Beam has no maximum gain."
                                            Return Nothing
                                        End If
                                    End If
                                End If
                                ' Reached only when the victim earth-station antenna or its
                                ' maximum gain is missing; both cases share this message.
                                strError = "Victim Earth Station has no gain."
                            Else
                                strError = "Victim Emission has no PSD over necessary bandwidth."
                            End If
                        Else
                            strError = "Interferer Emission has no PSD over necessary bandwidth."
                        End If
                    Else
                        strError = "No victim earth station location."
                    End If
                Else
                    strError = "Unable to calculate geocentric orbital separation."
                End If
            Else
                strError = "No frequency value specified."
            End If
        End With
        ' Every failure path that falls through arrives here with strError already set.
        Return Nothing
    End Function
    ''' <summary>
    ''' Construct results from downlink input data object
    ''' </summary>
    ''' <param name="obj">The input data object</param>
    ''' <param name="pts">The locations for which to calculate</param>
    ''' <param name="strError">Any error string</param>
    ''' <returns>A collection of results</returns>
    ''' <remarks></remarks>
    Public Shared Function ConstructResults(ByVal obj As InputDataHolder, ByVal pts As List(Of PointF), ByRef strError As String, ByVal objProgress As IProgress(Of Coordination.ProgressEventArgs), ByVal ct As System.Threading.CancellationToken) As List(Of Coordination.Appendix30B_Annex4.Result)
        ' The list is returned even on failure, so callers must check strError to tell an empty
        ' result from a failed one.
        Dim res As New List(Of Coordination.Appendix30B_Annex4.Result)

        'get interference data objects
        Dim vData As Coordination.Data.cNoticeData, vBeamData As Coordination.Data.cBeamData, vGroupData As Coordination.Data.cGroupData
        Dim vEmiss As Coordination.Data.cEmissionData, vAssoc As Coordination.Data.cAssociatedEarthStationData
        ' The victim and interferer data are prepared once for all points, as in ConstructResult,
        ' but no earth-station location is required because the points are supplied.
        obj.ToVData(vData, vBeamData, vGroupData, vEmiss, vAssoc)

        'NOTE: Only update group data for Appendix30B Annex4 - UpdateVData may break other forms (e.g. ARNS/DiversityRefSitSE)
        UpdateGroupWithTestPointData(vGroupData, obj.vTP)

        Dim iData As Coordination.Data.cNoticeData, iBeamData As Coordination.Data.cBeamData, iGroupData As Coordination.Data.cGroupData
        Dim iEmiss As Coordination.Data.cEmissionData
        obj.ToIData(iData, iBeamData, iGroupData, iEmiss)

        With obj
            ' The check order and messages match ConstructResult, except that each failure returns
            ' the empty list instead of Nothing.
            If Not .vData.Freq_Value Is Nothing Then
                Dim deltaY As Single? = vData.CalculateOrbitalSeparation(iData)
                If Not deltaY Is Nothing Then
                    'check that interferer emission has a psd
                    If Not iEmiss.PSDoverBW Is Nothing Then
                        'check that victim emission has a psd
                        If Not vEmiss.PSDoverBW Is Nothing Then
                            'check that victim earth station has gain values
                            If Not vAssoc.CoAntenna Is Nothing Then
                                'check that victim beam has maximum gain
                                If Not vAssoc.CoAntenna.GainMax Is Nothing Then
                                    'check that interferer beam has maximum gain
                                    If Not iBeamData.Gain Is Nothing Then
                                        'check that victim beam has maximum gain
                                        If Not vBeamData.Gain Is Nothing Then
                                            'check that victim noise temperature
                                            If Not vAssoc.Noise Is Nothing Then
                                                'check that victim satellite pair has a beam
                                                If Not .iCO Is Nothing AndAlso .iCO.Antenna IsNot Nothing Then
                                                    'check that victim earth station pair has a beam
                                                    If Not .vCO Is Nothing AndAlso .vCO.Antenna IsNot Nothing Then
                                                        'calculate victim gain values
                                                        If Not objProgress Is Nothing Then objProgress.Report(New Coordination.ProgressEventArgs(0, "Calculating Victim Gain..."))
                                                        ' Gains for all points are computed in one batch
                                                        ' call, which reports progress and observes the
                                                        ' cancellation token.
                                                        Dim vGain As List(Of Single?) = .vCO.Antenna.lstGain(Nothing, pts, Antenna_SpaceStation.typGain.Wanted, objProgress, ct)

                                                        'calculate interferer gain values
                                                        If Not objProgress Is Nothing Then objProgress.Report(New Coordination.ProgressEventArgs(0, "Calculating Interferer Gain..."))
                                                        Dim iGain As List(Of Single?) = .iCO.Antenna.lstGain(Nothing, pts, Antenna_SpaceStation.typGain.Interferer, objProgress, ct)

                                                        ' Unlike the other failures, a missing gain list
                                                        ' returns Nothing and leaves strError unchanged.
                                                        If vGain Is Nothing OrElse iGain Is Nothing Then Return Nothing

                                                        'construct results
                                                        Dim cachedData As Coordination.Appendix30B_Annex4.DataCache.ResultDownlinkList = CalculateTestPointResults(obj)
                                                        ' The loop assumes each gain list has one entry per
                                                        ' point, so index ctr lines up across pts, vGain and
                                                        ' iGain.
                                                        For ctr As Integer = 0 To pts.Count - 1

                                                            ' A point with either gain missing gets a Nothing
                                                            ' entry, so the result list stays index-aligned with
                                                            ' pts.
                                                            If Not vGain(ctr) Is Nothing AndAlso Not iGain(ctr) Is Nothing Then
                                                                'determine earth station offaxis angle and withdraw offaxis gain
                                                                Dim d1 As Single = Coordination.CommonRoutines.DistanceEStoSat(vData.OrbitalPosition, pts(ctr)) 'oc
                                                                Dim d2 As Single = Coordination.CommonRoutines.DistanceEStoSat(iData.OrbitalPosition, pts(ctr)) 'od
                                                                Dim offAxis As Single = Coordination.CommonRoutines.TopocentricAngle(d1, d2, deltaY)

                                                                Dim Lo As Single = Coordination.CommonRoutines.FreeSpaceLoss(.vData.Freq_Value, d1)
                                                                Dim Lod As Single = Coordination.CommonRoutines.FreeSpaceLoss(.vData.Freq_Value, d2)
                                                                Dim offGain As Single? = Lookup_OffAxisGain(vAssoc, offAxis, strError)
                                                                ' An off-axis lookup error at any point discards the
                                                                ' results already built and returns Nothing.
                                                                If strError <> "" Then Return Nothing

                                                                'calculate respective values
                                                                Dim p As Single = Coordination.Appendix30B_Annex4.RetrievePSD(vEmiss), pI As Single = Coordination.Appendix30B_Annex4.RetrievePSD(iEmiss)
                                                                Dim Go As Single = vBeamData.Gain + vGain(ctr)
                                                                Dim Tr As Single = vAssoc.Noise
                                                                Dim Gor As Single = vAssoc.CoAntenna.GainMax
                                                                Dim Lo_1 As Single = Lo
                                                                Dim doc As Single = d1
                                                                Dim Gdr_prim As Single = iBeamData.Gain + iGain(ctr)
                                                                Dim Gd As Single = offGain
                                                                Dim Lod_1 As Single = Lod
                                                                Dim dod As Single = d2
                                                                Dim EarthSatE As Single = offAxis

                                                                ' Each point repeats the single-location formula of
                                                                ' ConstructResult with its own slant ranges, losses
                                                                ' and gains.
                                                                Dim result As New Coordination.Appendix30B_Annex4.Result(p, pI, Go, Tr, Gor, Lo_1, doc, Gdr_prim, Gd, Lod_1, dod, EarthSatE, CType(Nothing, Single?))
                                                                Dim ciAccepted As Single? = Nothing
                                                                ' The cache built once before the loop serves every
                                                                ' point that has no stored test-point C/I.
                                                                If LookupRefSitSELocationTestPoint(pts(ctr), obj.vTP, ciAccepted) Then result.CIAccepted = ciAccepted Else result.CIAccepted = Coordination.Appendix30B_Annex4.CalculateRefSitSE_Grid(cachedData, pts(ctr), vGroupData, .vData.Freq_Value, iGroupData, result, .AssumptionUseCR355ROP)

                                                                res.Add(result)
                                                            Else
                                                                res.Add(CType(Nothing, Coordination.Appendix30B_Annex4.Result))
                                                            End If

                                                            ' Cancellation is checked after each point and
                                                            ' throws OperationCanceledException, so partial
                                                            ' results are never returned.
                                                            ct.ThrowIfCancellationRequested()
                                                        Next
                                                        Return res
                                                    Else
                                                        strError = "Victim Beam Antenna is not defined."
                                                        Return res
                                                    End If
                                                Else
                                                    strError = "Interferer Beam Antenna is not defined."
                                                    Return res
                                                End If
                                            Else
                                                strError = "Victim Earth Station has no Noise Temperature."
                                                Return res
                                            End If
                                        Else
                                            strError = "Victim Beam has no maximum gain."
                                            Return res
                                        End If
                                    Else
                                        strError = "Interferer Beam has no maximum gain."
                                        Return res
                                    End If
                                End If
                            End If
                            strError = "Victim Earth Station has no gain."
                        Else
                            strError = "Victim Emission has no PSD over necessary bandwidth."
                        End If
                    Else
                        strError = "Interferer Emission has no PSD over necessary bandwidth."
                    End If
                Else
                    strError = "Unable to calculate geocentric orbital separation."
                End If
            Else
                strError = "No frequency value specified."
            End If
        End With
        Return res
    End Function

    ''' <summary>
    ''' Construct local variables from downlink input data object
    ''' </summary>
    ''' <returns>Dictionary of key value pairs</returns>
    ''' <remarks></remarks>
    Public Shared Function ConstructLocalVariables(ByVal obj As InputDataHolder, Optional ByVal cBeamDataViewer As ctrlBeamDataViewer = Nothing, Optional ByVal cFreqPlotViewer As ctrlFreqPlotViewer = Nothing) As Dictionary(Of String, String)
        'construct dictionary containing report variables specific to this form
        ConstructLocalVariables = New Dictionary(Of String, String)

        'add local variable
        ConstructLocalVariables.Add("ESLOCATION", BeamDataObjects.GlobalRoutines.PointToLatLong(obj.vES.Location))
        ' The earth-station location is read first, so obj.vES must be set; X is written as
        ' longitude and Y as latitude, each rounded to two decimals.
        ConstructLocalVariables.Add("ESLOCATIONLONG", Math.Round(obj.vES.Location.X, 2).ToString)
        ConstructLocalVariables.Add("ESLOCATIONLAT", Math.Round(obj.vES.Location.Y, 2).ToString)

        'setup beam data viewer
        Dim blnTempBeamViewer As Boolean = (cBeamDataViewer Is Nothing)
        ' When no viewer is supplied, a temporary one is built from obj and zoomed to fit, then
        ' disposed once its images are taken.
        If cBeamDataViewer Is Nothing Then
            cBeamDataViewer = New ctrlBeamDataViewer
            cBeamDataViewer.Initialize(Nothing)
            InitializeBeamData(obj, cBeamDataViewer)
            cBeamDataViewer.RefreshDisplay(True)
        End If

        'setup bitmap text strings
        ConstructLocalVariables.Add("IMAGE", Main.ToRTFImageString(cBeamDataViewer.beamViewer.ToImage(650, 650), 9750, 9750, True))
        ' The images come in three pixel sizes. The second pair of numbers is always fifteen times
        ' the pixel size (650 gives 9750), so the three variants keep the same proportions.
        ConstructLocalVariables.Add("IMAGESMALL", Main.ToRTFImageString(cBeamDataViewer.beamViewer.ToImage(325, 325), 4875, 4875, True))
        ConstructLocalVariables.Add("IMAGELARGE", Main.ToRTFImageString(cBeamDataViewer.beamViewer.ToImage(1300, 1300), 19500, 19500, True))
        If blnTempBeamViewer Then cBeamDataViewer.Dispose()

        'setup freq plot viewer
        Dim blnTempFreqViewer As Boolean = (cFreqPlotViewer Is Nothing)
        ' The frequency plot follows the same pattern: a temporary viewer is filled from obj when
        ' none is passed, and disposed after imaging.
        If cFreqPlotViewer Is Nothing Then
            cFreqPlotViewer = New ctrlFreqPlotViewer
            ShowFreqData(obj, cFreqPlotViewer)
        End If

        'setup bitmap text strings
        ConstructLocalVariables.Add("FREQPLOT", Main.ToRTFImageString(cFreqPlotViewer.ToImage(650, 300), 9750, 4500, True))
        ' The plot images keep the 650 by 300 shape at half and double scale, again with the
        ' second pair at fifteen times the pixel size.
        ConstructLocalVariables.Add("FREQPLOTSMALL", Main.ToRTFImageString(cFreqPlotViewer.ToImage(325, 200), 4875, 3000, True))
        ConstructLocalVariables.Add("FREQPLOTLARGE", Main.ToRTFImageString(cFreqPlotViewer.ToImage(1300, 600), 19500, 9000, True))
        If blnTempFreqViewer Then cFreqPlotViewer.Dispose()

        'add associated data
        With obj
            ' Keys are merged in order: local images first, then victim, interferer and result
            ' variables. A key already present is kept, so the earlier source wins on duplicates.
            If Not .vData Is Nothing Then
                Dim itemValues As Dictionary(Of String, String) = .vData.ReportVariables()
                For Each itemPair As KeyValuePair(Of String, String) In itemValues
                    If Not ConstructLocalVariables.ContainsKey(itemPair.Key) Then ConstructLocalVariables.Add(itemPair.Key, itemPair.Value)
                Next
            End If
            If Not .iData Is Nothing Then
                Dim itemValues As Dictionary(Of String, String) = .iData.ReportVariables()
                For Each itemPair As KeyValuePair(Of String, String) In itemValues
                    If Not ConstructLocalVariables.ContainsKey(itemPair.Key) Then ConstructLocalVariables.Add(itemPair.Key, itemPair.Value)
                Next
            End If

            'construct result from data
            Dim strError As String = ""
            ' With no frequency no result is attempted; a failed calculation leaves strError set
            ' and only its variables are skipped.
            If Not .vData.Freq_Value Is Nothing Then
                Dim result As New gResult(ConstructResult(obj, strError), .vData.Freq_Value)
                If Not result Is Nothing AndAlso strError = "" Then
                    Dim itemValues As Dictionary(Of String, String) = result.ReportVariables()
                    For Each itemPair As KeyValuePair(Of String, String) In itemValues
                        If Not ConstructLocalVariables.ContainsKey(itemPair.Key) Then ConstructLocalVariables.Add(itemPair.Key, itemPair.Value)
                    Next
                End If
            End If

            ' These three keys are added with Dictionary.Add, which throws on a duplicate, so the
            ' merged sets above must not already use them.
            ConstructLocalVariables.Add("FREQUENCY", .vData.Freq_Value.ToString)
            ConstructLocalVariables.Add("VNOTE", .vData.Note)
            ConstructLocalVariables.Add("INOTE", obj.iData.Note)
            Return ConstructLocalVariables
        End With
    End Function

    'display data and perform required calculations
    Private Sub DisplayData()
        'record previous data
        prevData = objInit.currentData.Clone

        'display data with associated proeprty grids
        objInit.currentData.vData.HideFieldsNotNeeded()
        ' Handlers are removed before being added, so repeated DisplayData calls leave one
        ' subscription rather than stacking duplicates.
        objInit.currentData.vData.RemoveEventHandlers()
        objInit.currentData.vData.AddEventHandlers()
        pgInputVictim.SelectedObject = objInit.currentData.vData
        ' The same remove-then-add pairing keeps exactly one MoveVictimOrbitalPosition handler on
        ' the current victim object.
        RemoveHandler objInit.currentData.vData.MoveOrbitalPositionRoutine, AddressOf MoveVictimOrbitalPosition
        AddHandler objInit.currentData.vData.MoveOrbitalPositionRoutine, AddressOf MoveVictimOrbitalPosition

        ' The interferer object is prepared and bound to its own grid exactly as the victim is
        ' above.
        objInit.currentData.iData.HideFieldsNotNeeded()
        objInit.currentData.iData.RemoveEventHandlers()
        objInit.currentData.iData.AddEventHandlers()
        pgInputInterferer.SelectedObject = objInit.currentData.iData
        RemoveHandler objInit.currentData.iData.MoveOrbitalPositionRoutine, AddressOf MoveInterfererOrbitalPosition
        AddHandler objInit.currentData.iData.MoveOrbitalPositionRoutine, AddressOf MoveInterfererOrbitalPosition

        'refresh compatibility data
        UpdateResult()

        'update toolbar state
        UpdateToolbar()

        'display default beam data
        If ReInitializeBeamData(objInit.currentData, cBeamDataViewer) Then
            ' When the existing tree could be relinked to the current data, only a redraw is
            ' needed and the user's view is kept.
            cBeamDataViewer.RefreshDisplay()
        Else
            ' If relinking fails at any node, the beam data is rebuilt from scratch from the
            ' current inputs.
            InitializeBeamData(objInit.currentData, cBeamDataViewer)
        End If

        'if default beam data not loaded then zoom to fit bounds
        If objInit.cBeamData Is Nothing Then
            ' Without saved viewer state, the map is zoomed to its bounds and that view is stored
            ' at once, so SaveData has a snapshot to return.
            cBeamDataViewer.RefreshDisplay(True)

            objInit.cBeamData = New ctrlBeamDataViewer.SaveData(cBeamDataViewer)
        End If
    End Sub

    'display results
    Private Sub UpdateResult(Optional ByVal result As Coordination.Appendix30B_Annex4.Result = Nothing)
        'calculate result
        Dim strError As String = ""
        If objInit.currentData.vData.Freq_Value Is Nothing Then
            strError = "No frequency value specified."
        ElseIf result Is Nothing Then
            result = ConstructResult(objInit.currentData, strError)
        End If

        'if complete result provided then display results otherwise disable results panel
        If result Is Nothing OrElse strError <> "" Then
            ' A missing result without a message, such as a Nothing returned with no error text,
            ' shows a generic label instead of a blank one.
            If strError = "" Then
                lblResultCompatibility.Text = "No result data"
            Else
                lblResultCompatibility.Text = strError
            End If
            ' Panel 1 holds the message label and Panel 2 the result grid; only one is shown at a
            ' time.
            Me.splitResult.Panel1Collapsed = False
            Me.splitResult.Panel2Collapsed = True
        Else
            Me.splitResult.Panel2Collapsed = False
            Me.splitResult.Panel1Collapsed = True
            ' The grid shows a wrapper that pairs the result with the victim frequency, the same
            ' wrapper ConstructLocalVariables uses for reporting.
            pgResult.SelectedObject = New gResult(result, objInit.currentData.vData.Freq_Value)
        End If
    End Sub

    ''' <summary>
    ''' Find each of the the maps child datasource (bcontourdata) and update it with the currentdata references
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <remarks></remarks>
    Private Function ReInitializeBeamData(ByVal obj As InputDataHolder, ByVal cviewer As ctrlBeamDataViewer) As Boolean
        'check that a treeview exists
        If cviewer.treeData.Nodes.Count > 0 Then
            'find victim earth station pair
            Dim vtSelNode As TreeNode = cviewer.treeData.Nodes.Item(0)
            ' The tree is expected to hold one root whose first child is the victim subtree and
            ' second child the interferer subtree; the root must have child nodes, or the Nodes(0)
            ' access throws.
            Dim vtNode As TreeNode = Nothing
            ' FindChildByType returns the match through its ByRef argument, leaving it Nothing
            ' when no node of that type exists.
            BeamDataObjects.GlobalRoutines.FindChildByType(vtSelNode.Nodes(0), GetType(BeamDataObjects.bContourData), vtNode)
            If vtNode IsNot Nothing AndAlso TypeOf vtNode.Tag Is BeamDataObjects.bContourData Then
                Dim vContour As BeamDataObjects.bContourData = CType(vtNode.Tag, BeamDataObjects.bContourData)
                ' The tree's object takes the current data, then replaces obj's reference, so the
                ' map layer and the inputs share one instance from here on.
                vContour.UpdateMe(obj.vCO)
                obj.vCO = vContour
            Else
                Return False
            End If

            'find victim servicearea data
            Dim vsaNode As TreeNode = Nothing
            BeamDataObjects.GlobalRoutines.FindChildByType(vtSelNode.Nodes(0), GetType(BeamDataObjects.bServiceAreaData), vsaNode)
            If vsaNode IsNot Nothing AndAlso TypeOf vsaNode.Tag Is BeamDataObjects.bServiceAreaData Then
                Dim vServiceArea As BeamDataObjects.bServiceAreaData = CType(vsaNode.Tag, BeamDataObjects.bServiceAreaData)
                vServiceArea.UpdateMe(obj.vSA)
                obj.vSA = vServiceArea
            Else
                Return False
            End If

            'find grid data
            Dim gridNode As TreeNode = Nothing
            ' The grid node is optional; when it is found, its service area is pointed at the
            ' object just swapped in above.
            BeamDataObjects.GlobalRoutines.FindChildByType(vtSelNode.Nodes(0), GetType(BeamDataObjects.bGridData), gridNode)
            If gridNode IsNot Nothing AndAlso TypeOf gridNode.Tag Is BeamDataObjects.bGridData Then
                CType(gridNode.Tag, BeamDataObjects.bGridData).objSA = obj.vSA
            End If

            'find victim earth stations
            Dim vteNode As TreeNode = Nothing
            BeamDataObjects.GlobalRoutines.FindChildByType(vtSelNode.Nodes(0), GetType(BeamDataObjects.bEarthStationList), vteNode)
            If vteNode IsNot Nothing AndAlso TypeOf vteNode.Tag Is BeamDataObjects.bEarthStationList Then
                Dim vTestPoints As BeamDataObjects.bEarthStationList = CType(vteNode.Tag, BeamDataObjects.bEarthStationList)
                vTestPoints.UpdateMe(obj.vTP)
                obj.vTP = vTestPoints
            Else
                Return False
            End If

            'find victim earth station
            Dim veNode As TreeNode = Nothing
            BeamDataObjects.GlobalRoutines.FindChildByType(vtSelNode.Nodes(0), GetType(BeamDataObjects.bEarthStationData), veNode)
            If veNode IsNot Nothing AndAlso TypeOf veNode.Tag Is BeamDataObjects.bEarthStationData Then
                Dim vEarthStation As BeamDataObjects.bEarthStationData = CType(veNode.Tag, BeamDataObjects.bEarthStationData)
                vEarthStation.UpdateMe(obj.vES)
                obj.vES = vEarthStation
            Else
                Return False
            End If

            'find interfering pair
            Dim inNode As TreeNode = Nothing
            ' The interferer contour is searched under the second child of the root, not the
            ' victim subtree.
            BeamDataObjects.GlobalRoutines.FindChildByType(vtSelNode.Nodes(1), GetType(BeamDataObjects.bContourData), inNode)
            If inNode IsNot Nothing AndAlso TypeOf inNode.Tag Is BeamDataObjects.bContourData Then
                Dim iContour As BeamDataObjects.bContourData = CType(inNode.Tag, BeamDataObjects.bContourData)
                iContour.UpdateMe(obj.iCO)
                obj.iCO = iContour
            Else
                Return False
            End If

            'find map node
            Dim mapNode As TreeNode = Nothing, cMapData As BeamDataObjects.bAppendix30BA4DownlinkMap
            ' The map node may sit anywhere under the root. Linking it to obj lets the map read
            ' the same input holder the form edits.
            BeamDataObjects.GlobalRoutines.FindChildByType(vtSelNode, GetType(BeamDataObjects.bAppendix30BA4DownlinkMap), mapNode)
            If mapNode IsNot Nothing AndAlso TypeOf mapNode.Tag Is BeamDataObjects.bAppendix30BA4DownlinkMap Then
                cMapData = CType(mapNode.Tag, BeamDataObjects.bAppendix30BA4DownlinkMap)
                cMapData.Data = obj
            End If
            ' A False return from an earlier step leaves the replacements already made in place;
            ' DisplayData then rebuilds the beam data.
            Return True
        Else
            ' An empty tree means no beam data has been built yet, so the caller must initialize
            ' it.
            Return False
        End If
    End Function
End Class
