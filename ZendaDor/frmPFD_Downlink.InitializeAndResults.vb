' Drives the docked PFD downlink (GSO) calculation view. It loads an init object into property
' grids and a beam-data tree, computes the interferer's gain toward victim earth-station points,
' and turns inputs and results into report keywords. Initialize gates everything on the init
' object's type, the PFD licence and ITU IDWM being loaded, and only then calls DisplayData.
' DisplayData binds the grids, rebuilds or reuses the beam tree, then runs UpdatePointing and
' UpdateResult. The tree layout is shared state: root Nodes(0) holds the victim branch at child 0
' and the interferer branch at child 1. The move handlers, ReInitializeBeamData and UpdateMap all
' index into it.
Imports ZendaDor.BeamDataObjects
Imports ZendaDor.Coordination.Data
Imports ZendaDor.Coordination
Imports ZendaDor.Antenna_SpaceStation
Imports ZendaDor.Initialisation
Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Drawing2D
Imports System.Threading

Partial Public Class frmPFD_Downlink
    Inherits ZendaDor.frmDock
    Implements frmDockInterface

#Region "Initialization Functions"

    ''' <summary>
    ''' Shows one of three outcomes through splitCompatibility: Panel1 holds the message label and
    ''' Panel2 holds the working view. Only the fully successful path sets IsInitialized.
    ''' </summary>
    Public Sub Initialize(ByVal obj As Object) Implements frmDockInterface.Initialize
        If TypeOf obj Is InitObject Then
            Me.objInit = CType(obj, InitObject)

            ' The licence check comes first, so without a licence IDWM is never probed.
            If MODULE_PFD.Available Then
                'display defaults from init structure
                If ITU_IDWM Is Nothing Then
                    Dim strAPL As String = ""
                    Dim strGIMS As String = ""
                    Dim strSHAPEDBEAM As String = ""
                    Dim strIDWM As String = ""
                    ' ITUModules is given four empty strings and is expected to load the ITU
                    ' modules. The Nothing test below is repeated because this call may still
                    ' leave ITU_IDWM unset.
                    ITUModules(strAPL, strGIMS, strSHAPEDBEAM, strIDWM)
                End If

                ' Reached when IDWM is still missing after the load attempt. IsLocked is left
                ' untouched here, so UpdateLicence's comparison ignores this case.
                If ITU_IDWM Is Nothing Then
                    Me.lblCompatibility.Text = "This calculation requires ITU IDWM software to be installed."

                    Me.btnCompatibilityRefresh.Visible = True
                    Me.splitCompatibility.Panel1Collapsed = False
                    Me.splitCompatibility.Panel2Collapsed = True
                Else
                    Me.splitCompatibility.Panel2Collapsed = False
                    Me.splitCompatibility.Panel1Collapsed = True

                    ' Whatever the settings loads leave on the toggle controls below, the
                    ' following assignments overwrite them from objInit's flags.
                    APP_SETTINGS.LoadFormSettings(Me, Me.Name, False)

                    If settingsForm IsNot Nothing Then settingsForm.LoadFormSettings(Me, "", False)

                    toolLockPowerPSD.Checked = objInit.blnLockPowerPSD
                    mnuShowInput.Checked = objInit.blnShowInput
                    mnuShowResult.Checked = objInit.blnShowResult
                    mnuShowBeam.Checked = objInit.blnShowBeam

                    toolShowMap.Checked = objInit.blnShowMap
                    toolMapAutoUpdate.Checked = objInit.blnMapAutoUpdate
                    mnuUseBeamPointing.Checked = objInit.blnUsePointing
                    ' Runs after the toggles are set, so the layout reflects the init object's
                    ' show/hide choices before the beam viewer is filled.
                    UpdateDisplay()

                    'Initialize beam data
                    cBeamDataViewer.Initialize(objInit.cBeamData)

                    'display defaults from init structure
                    DisplayData()

                    ' Unlocking here lets UpdateLicence detect a later licence loss, because
                    ' IsLocked then equals False while Available becomes False.
                    Me.IsLocked = False
                    ' Once this is set, SaveData snapshots the beam viewer into objInit instead of
                    ' returning the stale saved copy.
                    Me.IsInitialized = True
                End If
            Else
                Me.lblCompatibility.Text = "You do not have a valid licence to view this PFD (downlink) data. Please check your licence details in the options."

                Me.btnCompatibilityRefresh.Visible = True
                Me.splitCompatibility.Panel1Collapsed = False
                Me.splitCompatibility.Panel2Collapsed = True

                ' Marked locked so that UpdateLicence re-runs Initialize when the licence later
                ' becomes available.
                Me.IsLocked = True
            End If
        Else
            Me.lblCompatibility.Text = "The initialization object associated with this database browser was not valid."

            ' The refresh button is hidden only in this branch; in the licence and IDWM cases it
            ' stays visible.
            Me.btnCompatibilityRefresh.Visible = False
            Me.splitCompatibility.Panel1Collapsed = False
            Me.splitCompatibility.Panel2Collapsed = True
        End If
    End Sub

    Private Sub DisplayData()
        ' Takes a baseline copy of the inputs before any edit. The move handlers re-clone it just
        ' before each move to record an undo point.
        prevData = objInit.currentData.Clone

        'display defaults from init structure
        objInit.currentData.vData.HideFieldsNotNeeded()
        ' Handlers are removed before being added, so calling DisplayData again never leaves the
        ' same object subscribed twice.
        objInit.currentData.vData.RemoveEventHandlers()
        objInit.currentData.vData.AddEventHandlers()
        Me.pgInputVictim.SelectedObject = objInit.currentData.vData
        ' The same remove-then-add pattern keeps exactly one MoveVictimOrbitalPosition
        ' subscription per victim data object.
        RemoveHandler objInit.currentData.vData.MoveOrbitalPositionRoutine, AddressOf MoveVictimOrbitalPosition
        AddHandler objInit.currentData.vData.MoveOrbitalPositionRoutine, AddressOf MoveVictimOrbitalPosition

        objInit.currentData.iData.HideFieldsNotNeeded()
        objInit.currentData.iData.RemoveEventHandlers()
        objInit.currentData.iData.AddEventHandlers()
        Me.pgInputInterferer.SelectedObject = objInit.currentData.iData
        RemoveHandler objInit.currentData.iData.MoveOrbitalPositionRoutine, AddressOf MoveInterfererOrbitalPosition
        AddHandler objInit.currentData.iData.MoveOrbitalPositionRoutine, AddressOf MoveInterfererOrbitalPosition

        'Initialize beam data
        If ReInitializeBeamData(objInit.currentData, Me.cBeamDataViewer) Then
            Me.cBeamDataViewer.RefreshDisplay(False)
        Else
            InitializeBeamData(objInit.currentData, Me.cBeamDataViewer)
        End If

        ' With no saved viewer state, the display is refreshed with True and its state captured at
        ' once, so objInit always carries beam data after DisplayData.
        If objInit.cBeamData Is Nothing Then
            Me.cBeamDataViewer.RefreshDisplay(True)
            objInit.cBeamData = New ctrlBeamDataViewer.SaveData(Me.cBeamDataViewer)
        End If

        ' Must follow beam-data setup, because it adds or removes the pointing node in the tree
        ' that was just built.
        UpdatePointing()

        ' Passing Nothing makes UpdateResult compute a fresh result from objInit.currentData.
        UpdateResult(Nothing)

        UpdateToolbar()
    End Sub

    ''' <summary>
    ''' Keeps the steerable-pointing menu, objInit.blnUsePointing and the pointing tree node
    ''' consistent with whether the interferer notice, beam and limit allow Article 21 steerability.
    ''' </summary>
    Private Sub UpdatePointing()
        'update the availability of the menu item
        toolSteerableBeamPointing.Enabled = AllowArticle21Steerability(objInit.currentData.iData.Notice.ToNoticeData, objInit.currentData.iData.Beam.ToBeamData, objInit.currentData.limit)

        ' When steerability is not allowed, the user's choice is overridden and the node removed.
        ' When allowed but unchecked, no node is removed here; ReInitializeBeamData handles that
        ' on the next rebuild.
        If Not toolSteerableBeamPointing.Enabled Then
            mnuUseBeamPointing.Checked = False
            objInit.blnUsePointing = False

            Me.RemoveBeamPointing(True)
        Else
            objInit.blnUsePointing = mnuUseBeamPointing.Checked

            If objInit.blnUsePointing Then
                Me.AddBeamPointing(True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Update the result display
    ''' </summary>
    Private Sub UpdateResult(Optional ByVal result As Coordination.PFD_DownlinkGSO.Result = Nothing)
        Dim strError As String = ""

        ' A caller can pass a precomputed result; otherwise it is built from the current inputs
        ' with the current pointing flag.
        If result Is Nothing Then result = ConstructResult(objInit.currentData, objInit.blnUsePointing, strError)

        ' Any error text forces the message panel, even if a result object exists. "No result
        ' data" covers a Nothing result with no error text.
        If result Is Nothing OrElse strError <> "" Then
            If strError = "" Then
                Me.lblResultCompatibility.Text = "No result data"
            Else
                Me.lblResultCompatibility.Text = strError
            End If

            Me.splitResult.Panel1Collapsed = False
            Me.splitResult.Panel2Collapsed = True
        Else
            Me.splitResult.Panel2Collapsed = False
            Me.splitResult.Panel1Collapsed = True

            'update victim class
            Dim vData As cGroupData = Nothing
            ' Only the group output is used here, so fresh placeholder notice and beam objects are
            ' passed. Freq is then copied from the victim's FreqData.
            objInit.currentData.ToVData(New cNoticeData, New cBeamData, vData)
            vData.Freq = objInit.currentData.vData.FreqData

            'update interferer class
            Dim iData As cGroupData = Nothing
            objInit.currentData.ToIData(New cNoticeData, New cBeamData, iData, New cEmissionData)
            iData.Freq = objInit.currentData.iData.FreqData

            ' The grid shows a gResult that combines both groups, the computed result and the
            ' limit from the input data.
            Me.pgResult.SelectedObject = New gResult(vData, iData, result, objInit.currentData.limit)
        End If
    End Sub

    ''' <summary>
    ''' Update the map.
    ''' </summary>
    ''' <param name="blnUpdateDisplay">If true then update display as well as generating the map.</param>
    Private Sub UpdateMap(Optional ByVal blnUpdateDisplay As Boolean = True)
        ' Locates the PFD map node anywhere under the root and pushes the current pointing flag
        ' into it before any regeneration.
        Dim tmp As TreeNode = Nothing

        FindChildByType(cBeamDataViewer.treeData.Nodes(0), GetType(bPFDMap), tmp)

        If tmp IsNot Nothing Then
            Dim bMap As bPFDMap = CType(tmp.Tag, bPFDMap)
            bMap.blnUsePointing = objInit.blnUsePointing

            ' AndAlso means GenerateMap is only called when auto-update is checked. The viewer
            ' refreshes only if generation reports True and the caller asked for it.
            If toolMapAutoUpdate.Checked AndAlso bMap.GenerateMap Then
                If blnUpdateDisplay Then cBeamDataViewer.RefreshDisplay(False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Re-links an already built beam tree to a new InputDataHolder. Each required node's object is
    ''' updated from the holder and then replaces the holder's reference, so the tree and the holder
    ''' share one instance afterwards. It returns False at the first missing required node, and
    ''' updates already made by then are kept. Required nodes are the victim service area and earth
    ''' station, the interferer contour and service area, plus test points when NeedVictimTestPoints
    ''' says so.
    ''' </summary>
    Private Function ReInitializeBeamData(ByVal obj As InputDataHolder, ByVal cviewer As ctrlBeamDataViewer) As Boolean
        If cviewer.treeData.Nodes.Count > 0 Then
            Dim tmp As TreeNode = cviewer.treeData.Nodes(0)

            'find victim service area data...
            Dim tmpVSA As TreeNode = Nothing
            FindChildByType(tmp.Nodes(0), GetType(bServiceAreaData), tmpVSA)
            If tmpVSA IsNot Nothing AndAlso TypeOf tmpVSA.Tag Is bServiceAreaData Then
                Dim bVSA As bServiceAreaData = CType(tmpVSA.Tag, bServiceAreaData)
                bVSA.UpdateMe(obj.vSA)
                obj.vSA = bVSA
            Else
                Return False
            End If

            'find victim Test Points.  Not always required for PFD downlink.
            Dim tmpTP As TreeNode = Nothing
            ' Test points are searched from the root rather than the victim branch.
            FindChildByType(tmp, GetType(bEarthStationList), tmpTP)
            If tmpTP IsNot Nothing AndAlso TypeOf tmpTP.Tag Is bEarthStationList Then
                ' A test-point node that exists but is no longer needed is removed from the tree
                ' instead of failing. One that is needed but absent fails the rebuild below.
                If NeedVictimTestPoints(obj) Then
                    Dim bTP As bEarthStationList = CType(tmpTP.Tag, bEarthStationList)
                    bTP.UpdateMe(obj.vTP)
                    obj.vTP = bTP
                Else
                    tmpTP.Remove()
                End If
            ElseIf NeedVictimTestPoints(obj) Then
                Return False
            End If

            'find victim earthstation data...
            Dim tmpVES As TreeNode = Nothing
            FindChildByType(tmp.Nodes(0), GetType(bEarthStationData), tmpVES)
            If tmpVES IsNot Nothing AndAlso TypeOf tmpVES.Tag Is bEarthStationData Then
                Dim bVES As bEarthStationData = CType(tmpVES.Tag, bEarthStationData)
                bVES.UpdateMe(obj.vES)
                obj.vES = bVES
            Else
                Return False
            End If

            'find interferer beam data...
            Dim tmpIBD As TreeNode = Nothing
            FindChildByType(tmp.Nodes(1), GetType(bContourData), tmpIBD)
            If tmpIBD IsNot Nothing AndAlso TypeOf tmpIBD.Tag Is bContourData Then
                Dim bIBD As bContourData = CType(tmpIBD.Tag, bContourData)
                bIBD.UpdateMe(obj.iCO)
                obj.iCO = bIBD
            Else
                Return False
            End If

            'find interferer service area data...
            Dim tmpISA As TreeNode = Nothing
            FindChildByType(tmp.Nodes(1), GetType(bServiceAreaData), tmpISA)
            If tmpISA IsNot Nothing AndAlso TypeOf tmpISA.Tag Is bServiceAreaData Then
                Dim bISA As bServiceAreaData = CType(tmpISA.Tag, bServiceAreaData)
                bISA.UpdateMe(obj.iSA)
                obj.iSA = bISA
            Else
                Return False
            End If

            ' Pointing is synchronised from the menu state, with False passed, before the optional
            ' grid and map nodes are re-linked.
            If mnuUseBeamPointing.Checked Then
                AddBeamPointing(False)
            Else
                RemoveBeamPointing(False)
            End If

            'find grid data...
            Dim tmpGD As TreeNode = Nothing
            ' Grid and PFD map nodes are optional. When present they are wired to the holder's
            ' victim service area and to the holder itself, and a missing one does not fail the
            ' rebuild.
            FindChildByType(tmp, GetType(bGridData), tmpGD)
            If tmpGD IsNot Nothing AndAlso TypeOf tmpGD.Tag Is bGridData Then
                Dim bGD As bGridData = CType(tmpGD.Tag, bGridData)
                bGD.objSA = obj.vSA
            End If

            'find PFD Map...
            Dim tmpPFDMap As TreeNode = Nothing
            FindChildByType(tmp, GetType(bPFDMap), tmpPFDMap)
            If tmpPFDMap IsNot Nothing AndAlso TypeOf tmpPFDMap.Tag Is bPFDMap Then
                Dim bMapNode As bPFDMap = CType(tmpPFDMap.Tag, bPFDMap)
                bMapNode.Data = obj
            End If
        Else
            ' An empty tree cannot be reused, so the caller falls back to InitializeBeamData.
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Re-initializes only on a mismatch. For example, a licence granted while locked gives
    ''' IsLocked True and Available True, so Initialize runs again with the data from SaveData.
    ''' </summary>
    Public Sub UpdateLicence() Implements frmDockInterface.UpdateLicence
        'only change the display if the locked status of the form is different to the availability of the module
        If Me.IsLocked = MODULE_PFD.Available Then Me.Initialize(Me.SaveData)
    End Sub

    Public Function SaveData() As Object Implements frmDockInterface.SaveData
        ' Before initialization the viewer holds nothing worth saving, so objInit is returned with
        ' its earlier cBeamData.
        If Me.IsInitialized Then
            objInit.cBeamData = New ctrlBeamDataViewer.SaveData(cBeamDataViewer)
        End If

        'Send out the object
        Return objInit
    End Function
#End Region

#Region "Movement Functions"
    ''' <summary>
    ''' Handles a victim notice's orbital-position move. If no service-area node is found under the
    ''' root, e.blnFailed is left unchanged.
    ''' </summary>
    Private Sub MoveVictimOrbitalPosition(ByVal sender As Object, ByVal e As Coordination.Data.gNoticeData.MoveEventArgs)
        Dim tmpVSA As TreeNode = Nothing
        FindChildByType(cBeamDataViewer.treeData.Nodes(0), GetType(bServiceAreaData), tmpVSA)

        If tmpVSA IsNot Nothing Then

            Dim dblPos As Single
            ' The old position arrives as text and must parse as a Single; otherwise the move is
            ' reported as failed without touching the tree.
            If Single.TryParse(e.oldSatPos, dblPos) Then
                ' Re-cloned just before the move, so the undo entry restores the state that
                ' existed immediately before this move.
                prevData = objInit.currentData.Clone

                ' Acts on the victim branch, Nodes(0).Nodes(0), and records undo and refreshes
                ' only when the move succeeds.
                If PerformMoveOrbitalLocation(Me, cBeamDataViewer.treeData.Nodes(0).Nodes(0), dblPos, e.newSatPos) Then
                    AddUndoOperation("Move Victim Orbital Position", prevData)
                    cBeamDataViewer.RefreshDisplay(False)

                    e.blnFailed = False
                Else
                    e.blnFailed = True
                End If
            Else
                e.blnFailed = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the victim handler but locates a contour node and moves the interferer branch,
    ''' Nodes(0).Nodes(1).
    ''' </summary>
    Private Sub MoveInterfererOrbitalPosition(ByVal sender As Object, ByVal e As Coordination.Data.gNoticeData.MoveEventArgs)
        Dim tmpIBD As TreeNode = Nothing
        FindChildByType(cBeamDataViewer.treeData.Nodes(0), GetType(bContourData), tmpIBD)

        If tmpIBD IsNot Nothing Then
            Dim dblPos As Single
            If Single.TryParse(e.oldSatPos, dblPos) Then
                prevData = objInit.currentData.Clone

                If PerformMoveOrbitalLocation(Me, cBeamDataViewer.treeData.Nodes(0).Nodes(1), dblPos, e.newSatPos) Then
                    AddUndoOperation("Move Interferer Orbital Position", prevData)
                    cBeamDataViewer.RefreshDisplay(False)

                    e.blnFailed = False
                Else
                    e.blnFailed = True
                End If
            Else
                e.blnFailed = True
            End If
        End If
    End Sub
#End Region

#Region "Calculation Functions"
    ''' <summary>
    ''' Construct the results for the specified inputs.
    ''' </summary>
    Public Shared Function ConstructResult(ByVal obj As InputDataHolder, ByVal blnUsePointing As Boolean, ByRef strError As String) As Coordination.PFD_DownlinkGSO.Result
        'update victim class
        Dim vData_notice As cNoticeData = Nothing
        ' ToVData fills these through its output arguments. The victim outputs are not needed
        ' below except that the call is made.
        Dim vData_beam As cBeamData = Nothing
        Dim vData As cGroupData = Nothing
        obj.ToVData(vData_notice, vData_beam, vData)

        'update interferer class
        Dim iData_notice As cNoticeData = Nothing
        Dim iData_beam As cBeamData = Nothing
        Dim iData As cGroupData = Nothing
        Dim iData_nd As cEmissionData = Nothing
        ' ToIData also fills the interferer emission data, which supplies MaxPSD, necessary
        ' bandwidth and MaxPower for the result.
        obj.ToIData(iData_notice, iData_beam, iData, iData_nd)

        With obj
            ' The checks run in a fixed order: victim location, maximum PSD, necessary bandwidth,
            ' beam gain, antenna. Only the first missing item is reported in strError.
            If Not .vES Is Nothing Then
                Dim pt As PointF = .vES.Location

                If iData_nd.MaxPSD.HasValue Then
                    If iData_nd.NecessaryBandwidth.HasValue Then
                        If iData_beam.Gain.HasValue Then
                            If Not .iCO Is Nothing AndAlso Not .iCO.Antenna Is Nothing Then
                                Dim rel_gain As Single? = Nothing
                                Dim EIRP As Double

                                'retrieve satellite support gain
                                If Not .iCO Is Nothing AndAlso Not .iCO.Antenna Is Nothing Then rel_gain = .iCO.Antenna.Gain(Nothing, pt, typGain.Interferer)

                                If Not rel_gain.HasValue Then
                                    strError = "No relative satellite gain value found at earth station location."
                                    Return Nothing
                                End If

                                ' With steerable pointing, a default Article 21 antenna aimed at
                                ' the pointing boresight gives an absolute gain, and the lower
                                ' relative gain wins. For example, with maximum gain 40, contour
                                ' relative gain -3 and absolute gain 35, the minimum of -3 and
                                ' 35-40=-5 is -5.
                                If blnUsePointing Then
                                    Dim adef As New Article21SteerableDefault
                                    adef.OrbitalLocation = iData_notice.OrbitalPosition.Value
                                    adef.boresight = .iPointing.Location

                                    Dim absolute_gain As New Nullable(Of Single)
                                    absolute_gain = adef.Gain(iData_beam.Gain.Value, pt, typGain.Interferer)

                                    If absolute_gain.HasValue Then
                                        rel_gain = Math.Min(rel_gain.Value, absolute_gain.Value - iData_beam.Gain.Value)
                                    End If
                                End If

                                ' Maximum beam gain plus relative gain. In the example above this
                                ' gives 40 + (-5) = 35, which is passed to the result as EIRP.
                                EIRP = iData_beam.Gain.Value + rel_gain.Value

                                'construct the result...
                                Return New Coordination.PFD_DownlinkGSO.Result(pt, iData_notice.OrbitalPosition.Value, EIRP, iData_nd.MaxPower, iData_nd.MaxPSD.Value, iData_nd.NecessaryBandwidth.Value)
                            Else
                                strError = "Interferer Beam Antenna is not defined."
                            End If
                        Else
                            strError = "Interferer Beam has no maximum gain."
                        End If
                    Else
                        strError = "Interferer Emission has no necessary bandwidth."
                    End If
                Else
                    strError = "Interferer Emission has no maximum PSD."
                End If
            Else
                strError = "No victim earth station location."
            End If
        End With

        ' Every failure branch falls through to here with strError set, so callers test both the
        ' return value and strError.
        Return Nothing
    End Function


    ''' <summary>
    ''' Construct results for the specified inputs.
    ''' </summary>
    Public Shared Function ConstructResults(ByVal obj As InputDataHolder, ByVal pts As List(Of PointF), ByVal blnUsePointing As Boolean, ByRef strError As String, ByVal objProgress As IProgress(Of ProgressEventArgs), ct As System.Threading.CancellationToken) As List(Of Coordination.PFD_DownlinkGSO.Result)
        ' Point-list counterpart of ConstructResult. The returned list lines up index by index
        ' with pts, holding Nothing where no gain exists at a point. Missing inputs give an empty
        ' list plus strError, while a Nothing gain list returns Nothing with strError unchanged.
        Dim res As New List(Of Coordination.PFD_DownlinkGSO.Result)

        'update victim class
        Dim vData_notice As cNoticeData = Nothing
        Dim vData_beam As cBeamData = Nothing
        Dim vData As cGroupData = Nothing
        obj.ToVData(vData_notice, vData_beam, vData)

        'update interferer class
        Dim iData_notice As cNoticeData = Nothing
        Dim iData_beam As cBeamData = Nothing
        Dim iData As cGroupData = Nothing
        Dim iData_nd As cEmissionData = Nothing
        obj.ToIData(iData_notice, iData_beam, iData, iData_nd)

        With obj
            ' There is no victim earth-station check here, because the evaluation points come from
            ' pts.
            If iData_nd.MaxPSD.HasValue Then
                If iData_nd.NecessaryBandwidth.HasValue Then
                    If iData_beam.Gain.HasValue Then
                        If Not obj.iCO Is Nothing AndAlso Not obj.iCO.Antenna Is Nothing Then
                            ' Progress is reported at 0 before and 100 after the gain pass.
                            ' lstGain receives the same progress sink and token, so it may report
                            ' between those two values.
                            If Not objProgress Is Nothing Then objProgress.Report(New ProgressEventArgs(0, "Calculating Interferer Gain..."))

                            Dim rel_gains As List(Of Single?) = obj.iCO.Antenna.lstGain(Nothing, pts, typGain.Interferer, objProgress, ct)

                            If Not objProgress Is Nothing Then objProgress.Report(New ProgressEventArgs(100, "Calculating PFD..."))

                            ' Assumes lstGain returns either Nothing or one entry per point in
                            ' pts, since the loops below index rel_gains by the point index.
                            If rel_gains Is Nothing Then
                                Return Nothing
                            End If

                            If blnUsePointing Then
                                Dim adef As New Article21SteerableDefault
                                adef.OrbitalLocation = iData_notice.OrbitalPosition.Value
                                adef.boresight = .iPointing.Location

                                ' Applies the same minimum-gain rule as ConstructResult, one point
                                ' at a time, reusing a single steerable antenna.
                                For i As Integer = 0 To pts.Count - 1
                                    If rel_gains(i).HasValue Then
                                        Dim rel_gain As Single = rel_gains(i).Value
                                        Dim absolute_gain As New Nullable(Of Single)
                                        absolute_gain = adef.Gain(iData_beam.Gain.Value, pts(i), typGain.Interferer)

                                        If absolute_gain.HasValue Then
                                            rel_gain = Math.Min(rel_gain, absolute_gain.Value - iData_beam.Gain.Value)
                                        End If

                                        Dim EIRP As Double = iData_beam.Gain.Value + rel_gain
                                        Dim interfer As New Coordination.PFD_DownlinkGSO.Result(pts(i), iData_notice.OrbitalPosition.Value, EIRP, iData_nd.MaxPower, iData_nd.MaxPSD.Value, iData_nd.NecessaryBandwidth.Value)
                                        res.Add(interfer)
                                    Else
                                        res.Add(Nothing)
                                    End If

                                    ' Checked after each point. Cancellation throws out of the
                                    ' method, and the partial list is discarded.
                                    ct.ThrowIfCancellationRequested()
                                Next
                            Else
                                ' Without pointing, the value is simply maximum gain plus the
                                ' contour's relative gain at each point.
                                For i As Integer = 0 To pts.Count - 1
                                    If rel_gains(i).HasValue Then
                                        Dim EIRP As Double = iData_beam.Gain.Value + rel_gains(i).Value
                                        Dim interfer As New Coordination.PFD_DownlinkGSO.Result(pts(i), iData_notice.OrbitalPosition.Value, EIRP, iData_nd.MaxPower, iData_nd.MaxPSD.Value, iData_nd.NecessaryBandwidth.Value)

                                        'construct the result...
                                        res.Add(interfer)
                                    Else
                                        res.Add(Nothing)
                                    End If

                                    ct.ThrowIfCancellationRequested()
                                Next
                            End If
                        Else
                            strError = "Interferer Beam Antenna is not defined."
                        End If
                    Else
                        strError = "Interferer Beam has no maximum gain."
                    End If
                Else
                    strError = "Interferer Emission has no necessary bandwidth."
                End If
            Else
                strError = "Interferer Emission has no maximum PSD."
            End If
        End With

        Return res
    End Function
#End Region

#Region "Construct Local Variables"
    Public Shared Function ConstructLocalVariables(ByVal obj As InputDataHolder, Optional ByVal blnUsePointing As Boolean = False, Optional ByVal cBeamDataViewer As ctrlBeamDataViewer = Nothing) As Dictionary(Of String, String)
        ' Builds report keywords from the inputs and the computed result. It requires obj.vES,
        ' obj.vData and obj.iData to be set, since they are read without checks.
        Dim res As New Dictionary(Of String, String)

        'add variables about victim earth station location
        res.Add("ESLOCATION", PointToLatLong(obj.vES.Location))
        ' Longitude is the point's X and latitude its Y, each rounded to two decimals; for
        ' example, X = 12.3456 gives "12.35".
        res.Add("ESLOCATIONLONG", Math.Round(CDbl(obj.vES.Location.X), 2).ToString)
        res.Add("ESLOCATIONLAT", Math.Round(CDbl(obj.vES.Location.Y), 2).ToString)

        Dim blnOwnBeamViewer As Boolean = False
        ' Without a supplied viewer, a temporary one is created and populated from the inputs only
        ' for rendering the images, then disposed.
        If cBeamDataViewer Is Nothing Then
            cBeamDataViewer = New ctrlBeamDataViewer
            blnOwnBeamViewer = True
            cBeamDataViewer.Initialize(Nothing)
            InitializeBeamData(obj, cBeamDataViewer)
            cBeamDataViewer.RefreshDisplay(True)
        End If

        ' Each image passes a second size of 15 times its pixel size, for example 650 × 15 = 9750
        ' and 325 × 15 = 4875.
        res.Add("IMAGE", ToRTFImageString(cBeamDataViewer.beamViewer.ToImage(650, 650), 9750, 9750, True))
        res.Add("IMAGESMALL", ToRTFImageString(cBeamDataViewer.beamViewer.ToImage(325, 325), 4875, 4875, True))
        res.Add("IMAGELARGE", ToRTFImageString(cBeamDataViewer.beamViewer.ToImage(1300, 1300), 19500, 19500, True))
        If blnOwnBeamViewer Then cBeamDataViewer.Dispose()

        'add Victim variables
        If obj.vData IsNot Nothing Then
            For Each newMapping In obj.vData.ReportVariables()
                ' The first writer of a key wins: keys already added, such as ESLOCATION, are
                ' kept, and the victim's keys take precedence over the interferer's.
                If Not res.ContainsKey(newMapping.Key) Then res.Add(newMapping.Key, newMapping.Value)
            Next
        End If

        'add interferer variables
        If obj.iData IsNot Nothing Then
            For Each newMapping In obj.iData.ReportVariables()
                If Not res.ContainsKey(newMapping.Key) Then res.Add(newMapping.Key, newMapping.Value)
            Next
        End If

        'add result variables
        Dim strError As String = ""

        Dim vData As cGroupData = Nothing
        obj.ToVData(New cNoticeData, New cBeamData, vData)
        vData.Freq = obj.vData.FreqData

        Dim iData As cGroupData = Nothing
        obj.ToIData(New cNoticeData, New cBeamData, iData, New cEmissionData)
        iData.Freq = obj.iData.FreqData

        ' The gResult is built even when ConstructResult returns Nothing. Since New never yields
        ' Nothing, the check below effectively depends on strError alone.
        Dim result As New gResult(vData, iData, ConstructResult(obj, blnUsePointing, strError), obj.limit)

        If Not result Is Nothing AndAlso strError = "" Then
            For Each newMapping In result.ReportVariables()
                If Not res.ContainsKey(newMapping.Key) Then res.Add(newMapping.Key, newMapping.Value)
            Next
        End If

        'add notes
        res.Add("VNOTE", obj.vData.Note)
        res.Add("INOTE", obj.iData.Note)

        Return res
    End Function
#End Region

End Class
