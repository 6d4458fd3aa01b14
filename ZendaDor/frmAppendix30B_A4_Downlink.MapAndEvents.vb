' Builds the beam data tree, places the victim earth station at the best or worst degradation
' point, keeps the optional earth station map and frequency plot in step with edits, and records
' undo snapshots. Tree positions are shared by index: InitializeBeamData makes Nodes(0) the Beam
' Data folder, with the victim folder at Nodes(0).Nodes(0) and the interferer folder at
' Nodes(0).Nodes(1). The prevData field holds a clone taken after the last change, which edit
' handlers push as the undo state before cloning afresh. Most edits end with UpdateResult(Nothing)
' and UpdateMap.
Imports ZendaDor.Antenna_EarthStation
Imports ZendaDor.BeamDataObjects
Imports ZendaDor.BeamDataObjects.GlobalRoutines
Imports ZendaDor.Coordination.Appendix30B_Annex4
Imports ZendaDor.Coordination.Data

Partial Public Class frmAppendix30B_A4_Downlink
    Inherits frmDock
    Implements frmDockInterface 'makes it easier to locate interface functions 

    ''' <summary>
    ''' Scans the candidate earth station positions, picks the one with the largest degradation
    ''' (blnWorstCase) or the smallest, moves the victim earth station there and shows that result.
    ''' Nothing is searched, and no message is shown, when the interferer notice has no orbital
    ''' position value.
    ''' </summary>
    Private Sub FindESLocation(ByVal blnWorstCase As Boolean, ByVal blnIncludeGrid As Boolean, ByVal blnIncludeTP As Boolean)
        Me.Cursor = Cursors.WaitCursor

        Dim objData As InputDataHolder
        Dim strError As String = ""

        objData = objInit.currentData
        If objData.iData.Notice.OrbitalPosition_Value.HasValue Then
            'Find search grid points, everywhere earth station could be placed within victim service area, plus existing victim test points
            Dim lstGrid As List(Of PointF) = Me.ConstructGridPoints(objInit.currentData, blnIncludeGrid, blnIncludeTP)

            ' An empty grid skips the search and is reported through the error message at the end
            ' of the method, not through the not found messages.
            If lstGrid.Count > 0 Then
                ' Results are paired with grid points by index, so lstResults(i) is treated as the
                ' result for lstGrid(i); a Nothing list becomes an empty one, which ends in the
                ' not found message.
                Dim lstResults As List(Of Result) = ConstructResults(objInit.currentData, lstGrid, strError, Nothing, Nothing)
                If lstResults Is Nothing Then lstResults = New List(Of Result)

                'find the worst case result
                Dim vWorstDegradation As Double?
                vWorstDegradation = Nothing
                Dim vWorstIndex As Integer?
                vWorstIndex = Nothing
                ' Comparisons are strict, so on ties the earliest index wins. Example:
                ' degradations 1.2, 3.5, 3.5, 0.4 give index 1 for the worst case and index 3 for
                ' the best case. Nothing entries are skipped, so a list holding only Nothing
                ' leaves vWorstIndex empty.
                For i As Integer = 0 To lstResults.Count - 1
                    If lstResults(i) IsNot Nothing Then
                        Dim vDegradation As Double = ResultDownlink.DegradationLookup(lstResults(i))
                        Dim blnBetter As Boolean?

                        If blnWorstCase Then
                            'look for the worst case degradation (bigger)
                            If vWorstDegradation Is Nothing OrElse vDegradation > vWorstDegradation = True Then
                                vWorstIndex = i
                                vWorstDegradation = vDegradation
                            End If
                        Else
                            'look for the best case degradation (smaller)
                            If vWorstDegradation Is Nothing OrElse vDegradation < vWorstDegradation = True Then
                                vWorstIndex = i
                                vWorstDegradation = vDegradation
                            End If
                        End If
                    End If
                Next i

                ' The count check means the index is only used when a matching grid point exists,
                ' even if the result list is longer than the grid.
                If vWorstIndex IsNot Nothing AndAlso lstGrid.Count > vWorstIndex Then
                    Me.Cursor = Cursors.Default

                    Dim GridPoint As PointF = lstGrid(vWorstIndex.Value)

                    ' Moving the earth station and then calling UpdateResult keeps the shown
                    ' location and the shown result for the same grid point.
                    objData.vES.PerformMove(GridPoint)
                    UpdateResult(lstResults(vWorstIndex.Value))
                    Me.cBeamDataViewer.RefreshDisplay(False)
                ElseIf blnWorstCase Then 'the worst case earth station location was not found
                    Main.MessageBox(Me, "frmAppendix30B_A4_Downlink.FindESLocation.WorstLocationNotFound", "Error Finding Worst Case Location", frmMessage.enumMessage.typError, "No worst case earth station location was found.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                Else
                    'the best case earth station location was not found
                    Main.MessageBox(Me, "frmAppendix30B_A4_Downlink.FindESLocation.BestLocationNotFound", "Error Finding Best Case Location", frmMessage.enumMessage.typError, "No best case earth station location was found.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                End If
            Else
                strError = "No visible points found within service area for beam " & objData.iData.Beam.BeamName & "."
            End If
        End If
        objData = Nothing

        ' The message wording follows blnWorstCase, with the text in strError quoted inside it.
        If strError <> "" Then
            If blnWorstCase Then
                Main.MessageBox(Me, "frmAppendix30B_A4_Downlink.FindESLocation.WorstError", "Error Finding Worst Case Location", frmMessage.enumMessage.typError, "The following error occurred trying to find the worst case earth station location: '" & strError & "'", frmMessage.enumButton.Button1, "OK", "", "", "", False)
            Else
                Main.MessageBox(Me, "frmAppendix30B_A4_Downlink.FindESLocation.BestError", "Error Finding Best Case Location", frmMessage.enumMessage.typError, "The following error occurred trying to find the best case earth station location: '" & strError & "'", frmMessage.enumButton.Button1, "OK", "", "", "", False)
            End If
        End If

        ' Reset on every path, including the not found branches that skip the earlier reset.
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Moves the victim satellite: the victim folder Nodes(0).Nodes(0) is moved from the parsed old
    ''' position to e.newSatPos, and e.blnFailed tells the caller whether the move happened.
    ''' </summary>
    Private Sub MoveVictimOrbitalPosition(ByVal sender As Object, ByVal e As gNoticeData.MoveEventArgs)
        Dim vOldPosition As Single

        If Single.TryParse(e.oldSatPos, vOldPosition) Then
            ' Snapshot taken before the move so the undo entry restores the pre-move data; it is
            ' pushed only when the move succeeds.
            Me.prevData = objInit.currentData.Clone

            If PerformMoveOrbitalLocation(Me, cBeamDataViewer.treeData.Nodes(0).Nodes(0), vOldPosition, e.newSatPos) Then
                Me.AddUndoOperation("Move Victim Orbital Position", Me.prevData)
                Me.cBeamDataViewer.RefreshDisplay(False)
                e.blnFailed = False
            Else
                e.blnFailed = True
            End If
        Else
            'Old Position must be invalid (Unassigned).
            e.blnFailed = True
        End If
    End Sub

    ''' <summary>
    ''' Same flow as MoveVictimOrbitalPosition, but acts on the interferer folder Nodes(0).Nodes(1)
    ''' and labels its undo entry for the interferer.
    ''' </summary>
    Private Sub MoveInterfererOrbitalPosition(ByVal sender As Object, ByVal e As gNoticeData.MoveEventArgs)

        'OrbitalPosition can be valid or invalid (unassigned).
        Dim vOldPosition As Single

        If Single.TryParse(e.oldSatPos, vOldPosition) Then

            Me.prevData = objInit.currentData.Clone

            If PerformMoveOrbitalLocation(Me, cBeamDataViewer.treeData.Nodes(0).Nodes(1), vOldPosition, e.newSatPos) Then
                Me.AddUndoOperation("Move Interferer Orbital Position", Me.prevData)
                Me.cBeamDataViewer.RefreshDisplay(False)
                e.blnFailed = False
            Else
                e.blnFailed = True
            End If
        Else
            'Old Position must be invalid (Unassigned).
            e.blnFailed = True
        End If
    End Sub

    ''' <summary>
    ''' Pushes a further clone of obj, so later changes to prevData cannot alter the stored undo
    ''' state, then refreshes the undo and redo buttons.
    ''' </summary>
    Private Sub AddUndoOperation(ByVal strChange As String, ByVal obj As InputDataHolder)
        objInit.AddUndoOperation(strChange, obj.Clone)
        Me.UpdateToolbar()
    End Sub

    ''' <summary>
    ''' Regenerates an existing map in place, searching the whole Beam Data tree for it; with auto
    ''' update off or no map node nothing happens. The display is refreshed only when GenerateMap
    ''' reports success.
    ''' </summary>
    Private Sub UpdateMap()
        'if an ES map object exists it should be regenerated
        If Me.toolMapAutoUpdate.Checked Then
            Dim objMapNode As TreeNode = Nothing
            FindChildByType(Me.cBeamDataViewer.treeData.Nodes(0), GetType(bAppendix30BA4DownlinkMap), objMapNode)
            If objMapNode IsNot Nothing Then
                Dim objMap As bAppendix30BA4DownlinkMap = CType(objMapNode.Tag, bAppendix30BA4DownlinkMap)
                If objMap.GenerateMap Then
                    Me.cBeamDataViewer.RefreshDisplay(False)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Replaces any map with one generated from the current data and attaches it beneath the victim
    ''' service area node, selecting and scrolling to it. If generation fails the Show Map button is
    ''' unchecked, and blnShowMap is then set to match that button on every path.
    ''' </summary>
    Private Sub AddMap()
        'remove the existing es map
        Me.RemoveMap()

        'add a new map
        Dim obj As New BeamDataObjects.bAppendix30BA4DownlinkMap(objInit.currentData)
        If obj.GenerateMap Then
            Dim objMapNode As TreeNode = obj.ToNode(Me.cBeamDataViewer)

            'find where to add the service area
            Dim objNode As TreeNode = Nothing
            FindChildByType(Me.cBeamDataViewer.treeData.Nodes(0).Nodes(0), GetType(bServiceAreaData), objNode)

            ' If no service area node exists under the victim folder, the generated map is not
            ' added to the tree.
            If objNode IsNot Nothing Then
                objNode.Nodes.Add(objMapNode)
                objMapNode.TreeView.SelectedNode = objMapNode
                objMapNode.EnsureVisible()
            End If
        Else
            toolShowMap.Checked = False
        End If
        objInit.blnShowMap = toolShowMap.Checked
    End Sub

    ''' <summary>
    ''' Looks for the map only under the victim folder, where AddMap puts it, and refreshes the
    ''' display only if one was removed. blnShowMap is synced to the button even when no map was
    ''' found.
    ''' </summary>
    Private Sub RemoveMap()
        Dim objMapNode As TreeNode = Nothing
        FindChildByType(Me.cBeamDataViewer.treeData.Nodes(0).Nodes(0), GetType(bAppendix30BA4DownlinkMap), objMapNode)
        If objMapNode IsNot Nothing Then
            objMapNode.Remove()
            Me.cBeamDataViewer.RefreshDisplay(False)
        End If
        objInit.blnShowMap = toolShowMap.Checked
    End Sub

    ''' <summary>
    ''' Builds the candidate earth station positions: the victim grid, then any victim test points
    ''' not already in it. A grid node in the tree takes precedence; otherwise the grid is generated
    ''' from the victim service area at the option resolution; with neither, the list starts empty.
    ''' </summary>
    Private Function ConstructGridPoints(ByVal obj As InputDataHolder, ByVal blnIncludeGrid As Boolean, ByVal blnIncludeTP As Boolean) As List(Of PointF)
        Dim lstGrid As New List(Of PointF)

        'find all of the points for which we want to find the best and worst case results
        Dim objNode As TreeNode
        'include the victim interference grid points
        If blnIncludeGrid Then
            objNode = Nothing
            FindChildByType(Me.cBeamDataViewer.treeData.Nodes(0), GetType(bGridData), objNode)
            If objNode Is Nothing Then
                If obj.vSA IsNot Nothing Then
                    lstGrid = obj.vSA.SA.Grid(Options.Options.GridResolution, Nothing, True, Nothing)
                End If
            Else
                lstGrid = (CType(objNode.Tag, bGridData)).ToListOfPointF()
            End If
        End If

        If blnIncludeTP AndAlso obj.vTP IsNot Nothing Then
            'include the victim test points in the grid
            For Each objP As bEarthStationList.bEarthStationChild In obj.vTP.Data
                ' Duplicates are dropped by exact PointF equality. Example: a three point grid
                ' plus one test point on a grid point and one elsewhere gives four candidates.
                ' Keeping the grid first matters because FindESLocation maps results back by
                ' index.
                If Not lstGrid.Contains(objP.Location) Then
                    lstGrid.Add(objP.Location)
                End If
            Next
        End If

        Return lstGrid
    End Function

    ''' <summary>
    ''' Passes the selected property grid item, or Nothing to clear it, to the victim data, then
    ''' refreshes the grid while keeping that item selected.
    ''' </summary>
    Private Sub UpdateSelectedVictim(ByVal obj As GridItem)
        objInit.currentData.vData.UpdateSelected(obj)
        Me.pgInputVictim.RefreshKeepSelection(obj)
    End Sub

    Private Sub UpdateSelectedInterferer(ByVal obj As GridItem)
        objInit.currentData.iData.UpdateSelected(obj)
        Me.pgInputInterferer.RefreshKeepSelection(obj)
    End Sub

    ''' <summary>
    ''' Rebuilds the viewer tree as Beam Data with Victim Data (gain contour, service area with test
    ''' points and ES location beneath it) and Interferer Data (gain contour). The order of the Add
    ''' calls fixes the child indexes used by the orbital moves, AddMap and RemoveMap, so reordering
    ''' them breaks those lookups.
    ''' </summary>
    Private Shared Sub InitializeBeamData(ByVal obj As InputDataHolder, ByVal cViewer As ctrlBeamDataViewer)
        Dim objTreeNodes As New List(Of TreeNode)
        Dim objContourNode As TreeNode

        'Beam Data
        Dim objBeamData As New bFolderData("Beam Data")
        Dim objBeamDataNode As TreeNode = objBeamData.ToNode(cViewer)

        'Victim Data
        Dim objVictimData As New bFolderData("Victim Data")
        Dim objVictimDataNode As TreeNode = objVictimData.ToNode(cViewer)

        'Victim Gain Contour
        obj.vCO.AllowUndoRedo = False
        obj.vCO.AllowRemove = False
        obj.vCO.DiagramName = "Victim Gain Contour"
        obj.vCO.DiagramColor = Color.DarkGreen
        objContourNode = obj.vCO.ToNode(cViewer)
        objVictimDataNode.Nodes.Add(objContourNode)

        'Victim Service Area
        obj.vSA.AllowUndoRedo = False
        obj.vSA.AllowRemove = False
        obj.vSA.DiagramName = "Victim Service Area"
        obj.vSA.DiagramColor = Color.Green
        Dim objVSANode As TreeNode = obj.vSA.ToNode(cViewer)
        objVictimDataNode.Nodes.Add(objVSANode)

        'Victim Test Points
        If obj.vTP IsNot Nothing Then
            obj.vTP.AllowRemove = False
            obj.vTP.DiagramName = "Victim Test Points"
            Dim objVTPNode As TreeNode = obj.vTP.ToNode(cViewer)
            objVSANode.Nodes.Add(objVTPNode)
        End If

        'Victim ES Location
        If obj.vES IsNot Nothing Then
            obj.vES.AllowRemove = False
            obj.vES.DiagramName = "Victim ES Location"
            Dim objESLocation As TreeNode = obj.vES.ToNode(cViewer)
            objVSANode.Nodes.Add(objESLocation)
        End If

        'Interferer Data
        Dim objInterfererData As New bFolderData("Interferer Data")
        Dim objInterfererDataNode As TreeNode = objInterfererData.ToNode(cViewer)

        'Interferer Gain Contour
        obj.iCO.AllowUndoRedo = False
        obj.iCO.AllowRemove = False
        obj.iCO.DiagramName = "Interferer Gain Contour"
        obj.iCO.DiagramColor = Color.Red
        objContourNode = obj.iCO.ToNode(cViewer)
        objInterfererDataNode.Nodes.Add(objContourNode)

        'assemble beam data
        objBeamDataNode.Nodes.Add(objVictimDataNode)
        objBeamDataNode.Nodes.Add(objInterfererDataNode)
        objBeamDataNode.ExpandAll()
        objTreeNodes.Add(objBeamDataNode)

        ' Clearing first means repeated calls replace the tree instead of adding to it; the Beam
        ' Data node is then selected.
        cViewer.treeData.Nodes.Clear()
        If objTreeNodes.Count > 0 Then
            cViewer.treeData.Nodes.AddRange(objTreeNodes.ToArray)
            cViewer.treeData.SelectedNode = cViewer.treeData.Nodes(0)
        End If
    End Sub

    ''' <summary>
    ''' Redraws the frequency plot as two diagrams, victim first and interferer second, filling the
    ''' frequency in the current assignment (assData) pinkish and the rest light grey. The diagrams
    ''' become indexes 0 and 1, which the overlap below and freqPlot_SelectedObjectChanged depend
    ''' on.
    ''' </summary>
    Private Shared Sub ShowFreqData(ByVal obj As InputDataHolder, ByVal cFreqPlotViewer As ctrlFreqPlotViewer)
        cFreqPlotViewer.Clear()

        Dim lstTrans As New List(Of ctrlFreqPlot.Transponder)
        Dim objTrans As ctrlFreqPlot.Transponder

        For Each objFreq As Frequency In obj.vData.FreqData.Data
            objTrans = New ctrlFreqPlot.Transponder

            objTrans.Direction = ITUAPI.GIMS.Direction.Downlink
            objTrans.Data = objFreq

            ' Compared against the victim side of the assignment; without an assignment every
            ' transponder gets the grey fill.
            If obj.assData IsNot Nothing AndAlso objFreq.Equals(obj.assData.vFreq) Then
                objTrans.brushFillColor = Color.FromArgb(&HFF, &HAA, &HAA)
            Else
                objTrans.brushFillColor = Color.FromArgb(&HDC, &HDC, &HDC)
            End If

            lstTrans.Add(objTrans)
        Next

        'add the interferer and victim transponders
        Dim objDiag As New ctrlFreqPlot.Diagram("Victim Frequency Data", lstTrans)
        Dim objList2 As New List(Of ctrlFreqPlot.Transponder)

        For Each objFreq As Frequency In obj.iData.FreqData.Data
            objTrans = New ctrlFreqPlot.Transponder
            objTrans.Direction = ITUAPI.GIMS.Direction.Downlink

            objTrans.Data = objFreq
            If obj.assData IsNot Nothing AndAlso objFreq.Equals(obj.assData.iFreq) Then
                objTrans.brushFillColor = Color.FromArgb(&HFF, &HAA, &HAA)
            Else
                objTrans.brushFillColor = Color.FromArgb(&HDC, &HDC, &HDC)
            End If

            objList2.Add(objTrans)
        Next
        Dim objDiag2 As New ctrlFreqPlot.Diagram("Interferer Frequency Data", objList2)

        cFreqPlotViewer.AddData(objDiag)
        cFreqPlotViewer.AddData(objDiag2)

        If obj.assData IsNot Nothing AndAlso obj.assData.overlap IsNot Nothing Then
            ' The overlap band is drawn between diagram 0 and diagram 1, and only when an
            ' assignment with an overlap exists.
            cFreqPlotViewer.Overlaps.Add(New ctrlFreqPlot.Overlap(0, 1, obj.assData.overlap))
        End If

        cFreqPlotViewer.ResetView()
    End Sub

    ''' <summary>
    ''' Returns the gain of es.CoAntenna at offaxisAngle, or Nothing. Nothing with strError
    ''' unchanged means there is no antenna; Nothing with strError set means the gain call raised
    ''' one of the two handled exception types. Any other exception reaches the caller.
    ''' </summary>
    Private Shared Function Lookup_OffAxisGain(ByVal es As cAssociatedEarthStationData, ByVal offaxisAngle As Single, ByRef strError As String) As Single?
        Dim vOffAxisGain As Single?

        If es.CoAntenna IsNot Nothing Then
            Try
                vOffAxisGain = es.CoAntenna.Gain(offaxisAngle)
            Catch ex As ITUAPI.APL.APLException
                strError = "Unable to retrieve earth station off axis gain, error code: " & ex.Message & "."
            Catch ex As Antenna_EarthStationException
                strError = "Unable to retrieve earth station off axis gain, error code: " & ex.Message & "."
            End Try
        End If

        Return vOffAxisGain
    End Function

    ''' <summary>
    ''' Computes one downlink result per victim test point by moving the earth station of a clone to
    ''' each point in turn, so the live data is left untouched. Points whose calculation sets an
    ''' error are left out.
    ''' </summary>
    Private Shared Function CalculateTestPointResults(ByVal obj As InputDataHolder) As DataCache.ResultDownlinkList
        Dim objTPResults As New DataCache.ResultDownlinkList
        Dim objData As InputDataHolder = obj.Clone

        If objData.vTP IsNot Nothing AndAlso objData.vTP.Data IsNot Nothing Then
            Dim strError As String = ""
            ' Requires vES to be set and vData.Freq_Value to have a value, since both are
            ' dereferenced for every test point.
            For i As Integer = 0 To objData.vTP.Data.Count - 1
                'find the test point result
                objData.vES.Location = objData.vTP.Data(i).Location
                ' Reset each pass so one failed point does not cause every later point to be
                ' dropped.
                strError = ""
                Dim objTPResult As Result = ConstructResult(objData, strError, Nothing)

                If strError = "" Then
                    ' Keyed by group, 1-based test point number and frequency; a skipped point
                    ' leaves a gap, e.g. if point 2 of 3 fails, numbers 1 and 3 are stored.
                    objTPResults.Add(objData.vData.Group.GroupID_Value, i + 1, objData.vData.Freq_Value.Value, objTPResult)
                End If
            Next
        End If

        Return objTPResults
    End Function

    ''' <summary>
    ''' Finds the first test point whose location equals pt exactly and returns True with its
    ''' refsitSE in refSitSETP; otherwise returns False with refSitSETP as Nothing, including when
    ''' objTPs or its data is Nothing.
    ''' </summary>
    Private Shared Function LookupRefSitSELocationTestPoint(ByVal pt As PointF, ByVal objTPs As bEarthStationList, ByRef refSitSETP As Single?) As Boolean
        refSitSETP = Nothing
        If objTPs IsNot Nothing AndAlso objTPs.Data IsNot Nothing Then
            For Each obj As bEarthStationList.bEarthStationChild In objTPs.Data
                If obj.Location = pt Then
                    refSitSETP = obj.refsitSE
                    Return True
                End If
            Next
        End If

        Return False
    End Function

#Region "Update Group With Test Point Data"
    ''' <summary>
    ''' Replaces the group's associated earth stations with one per test point, in list order,
    ''' copying each location and RefSitSE. An empty list leaves the group with none; obj.Data is
    ''' read without a null check.
    ''' </summary>
    Private Shared Sub UpdateGroupWithTestPointData(ByVal vGroup As cGroupData, ByVal obj As bEarthStationList)
        'set up the associated earth stations as the test points
        vGroup.AssociatedEarthStations.Clear()

        If obj.Data.Count > 0 Then
            For i As Integer = 0 To obj.Data.Count - 1
                Dim objChild As bEarthStationList.bEarthStationChild = obj.Data.Item(i)
                Dim vAssoc As New cAssociatedEarthStationData

                vAssoc.Location = objChild.Location
                vAssoc.RefSitSE = objChild.refsitSE

                vGroup.AssociatedEarthStations.Add(vAssoc)
            Next
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Clears the selected item on both data objects so no selection is held after the form closes.
    ''' </summary>
    Private Sub frm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Me.UpdateSelectedVictim(Nothing)
        Me.UpdateSelectedInterferer(Nothing)
    End Sub

    ''' <summary>
    ''' Entering, leaving and selection changes keep the victim data's selected item in step with
    ''' the grid; leaving passes Nothing to clear it.
    ''' </summary>
    Private Sub pgInputVictim_Enter(sender As Object, e As EventArgs) Handles pgInputVictim.Enter
        UpdateSelectedVictim(Me.pgInputVictim.SelectedGridItem)
    End Sub

    Private Sub pgInputVictim_Leave(sender As Object, e As EventArgs) Handles pgInputVictim.Leave
        UpdateSelectedVictim(Nothing)
    End Sub

    Private Sub pgInputVictim_SelectedGridItemChanged(sender As Object, e As SelectedGridItemChangedEventArgs) Handles pgInputVictim.SelectedGridItemChanged
        UpdateSelectedVictim(Me.pgInputVictim.SelectedGridItem)
    End Sub

    ''' <summary>
    ''' Applies a victim property edit. The grid has already changed the value when this event
    ''' fires, so prevData, cloned after the previous change, is the state pushed to undo; prevData
    ''' is then cloned again as the baseline for the next edit.
    ''' </summary>
    Private Sub pgInputVictim_PropertyValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) Handles pgInputVictim.PropertyValueChanged
        If TypeOf (sender) Is PropertyGrid AndAlso TypeOf (CType(sender, PropertyGrid).SelectedObject) Is gInputDataVictim Then
            Dim vSender As gInputDataVictim = CType(CType(sender, PropertyGrid).SelectedObject, gInputDataVictim)
            If vSender.ValidateUpdate(e) Then
                'add undo operation for value change items
                Dim strUndo As String = vSender.UndoLabel(e.ChangedItem, "Modify")

                ' An empty undo label means the change is not recorded.
                If strUndo <> "" Then
                    Me.objInit.AddUndoOperation(strUndo, Me.prevData)
                End If

                'If value was a Bandwidth then update FreqData list
                Dim strPropertyName As String = e.ChangedItem.PropertyDescriptor.Name
                Dim strParentName As String = ""
                If e.ChangedItem.Parent IsNot Nothing AndAlso e.ChangedItem.Parent.PropertyDescriptor IsNot Nothing Then
                    strParentName = e.ChangedItem.Parent.PropertyDescriptor.Name
                End If

                'need to refresh the frequency plot as well
                If strParentName <> "Notice" AndAlso strParentName <> "Emiss" Then
                    ' The plot is redrawn only when the edited item is the top-level FreqData
                    ' property itself, not one of its children.
                    If strParentName = "" AndAlso strPropertyName = "FreqData" Then
                        'show the frequency data
                        ShowFreqData(objInit.currentData, freqPlot)
                    End If
                End If

                Me.prevData = objInit.currentData.Clone

                Me.pgInputVictim.Refresh()

                'update toolbar
                Me.UpdateToolbar()

                ' Only changes that RequiresUpdate flags clear the shown result and regenerate the
                ' map.
                If vSender.RequiresUpdate(e.ChangedItem) Then
                    'if the target changed, then the test point data is now invalid and will generate an error if used, so remove it.
                    Me.UpdateResult(Nothing)
                    Me.UpdateMap()
                End If
            End If
        End If
    End Sub

    Private Sub pgInputInterferer_Enter(sender As Object, e As EventArgs) Handles pgInputInterferer.Enter
        UpdateSelectedInterferer(Me.pgInputInterferer.SelectedGridItem)
    End Sub

    Private Sub pgInputInterferer_Leave(sender As Object, e As EventArgs) Handles pgInputVictim.Leave, pgInputInterferer.Leave
        UpdateSelectedInterferer(Nothing)
    End Sub

    Private Sub pgInputInterferer_SelectedGridItemChanged(sender As Object, e As SelectedGridItemChangedEventArgs) Handles pgInputInterferer.SelectedGridItemChanged
        UpdateSelectedInterferer(Me.pgInputInterferer.SelectedGridItem)
    End Sub

    ''' <summary>
    ''' Interferer counterpart of pgInputVictim_PropertyValueChanged, with the same undo, plot and
    ''' update steps, acting only when the grid holds a gInputDataInterferer.
    ''' </summary>
    Private Sub pgInputInterferer_PropertyValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) Handles pgInputInterferer.PropertyValueChanged
        If TypeOf (sender) Is PropertyGrid AndAlso TypeOf (CType(sender, PropertyGrid).SelectedObject) Is gInputDataInterferer Then
            Dim vSender As gInputDataInterferer = CType(CType(sender, PropertyGrid).SelectedObject, gInputDataInterferer)
            If vSender.ValidateUpdate(e) Then
                'add undo operation for value change items
                Dim strUndo As String = vSender.UndoLabel(e.ChangedItem, "Modify")

                If strUndo <> "" Then
                    Me.objInit.AddUndoOperation(strUndo, Me.prevData)
                End If

                'If value was a Bandwidth then update FreqData list
                Dim strPropertyName As String = e.ChangedItem.PropertyDescriptor.Name
                Dim strParentName As String = ""
                If e.ChangedItem.Parent IsNot Nothing AndAlso e.ChangedItem.Parent.PropertyDescriptor IsNot Nothing Then
                    strParentName = e.ChangedItem.Parent.PropertyDescriptor.Name
                End If

                'need to refresh the frequency plot as well
                If strParentName <> "Emiss" Then
                    If strParentName = "" AndAlso strPropertyName = "FreqData" Then
                        'show the frequency data
                        ShowFreqData(objInit.currentData, freqPlot)
                    End If
                End If

                Me.prevData = objInit.currentData.Clone

                Me.pgInputInterferer.Refresh()

                'update toolbar
                Me.UpdateToolbar()

                If vSender.RequiresUpdate(e.ChangedItem) Then
                    'if the target changed, then the test point data is now invalid and will generate an error if used, so remove it.
                    Me.UpdateResult(Nothing)
                    Me.UpdateMap()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Records the state just before the viewer changes an object, with e.strChange as the undo
    ''' label.
    ''' </summary>
    Private Sub cBeamDataViewer_BeforeObjectChanged(sender As Object, e As ctrlBeamDataViewer.BeforeEventArgs) Handles cBeamDataViewer.BeforeObjectChanged
        Me.prevData = objInit.currentData.Clone
        Me.AddUndoOperation(e.strChange, Me.prevData)
    End Sub

    ''' <summary>
    ''' Ignored until the form is initialized. Any object change clears the result; a change to the
    ''' map object itself turns the map flags off, and a change to a contour or service area
    ''' regenerates the map.
    ''' </summary>
    Private Sub cBeamDataViewer_AfterObjectChanged(sender As Object, e As ctrlBeamDataViewer.AfterEventArgs) Handles cBeamDataViewer.AfterObjectChanged
        If IsInitialized Then
            Me.prevData = objInit.currentData.Clone
            'updates of the map and the window can be very intensive, don't refresh map if being initialized.
            If TypeOf (e.obj) Is bAppendix30BA4DownlinkMap Then
                Me.toolShowMap.Checked = False
                objInit.blnShowMap = False
            End If

            Me.UpdateResult(Nothing)

            'if a contour changed or if a service area changed, the map needs to be regenerated (if shown)
            If TypeOf (e.obj) Is bContourData OrElse TypeOf (e.obj) Is bServiceAreaData Then
                Me.UpdateMap()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Turns a click in the frequency plot into a new analysed victim frequency. A transponder
    ''' picks the largest overlap between it and the other side's frequencies; an overlap band picks
    ''' that band. A transponder with no overlap, or an empty selection, changes nothing.
    ''' </summary>
    Private Sub freqPlot_SelectedObjectChanged(sender As Object, e As ctrlFreqPlotViewer.SelectEventArgs) Handles freqPlot.SelectedObjectChanged
        Dim vFreq As Single? = Nothing
        Dim vBW As Single? = Nothing
        Dim objOverlapData As AssignmentOverlapData = Nothing

        'get the selected frequency information
        If e.obj IsNot Nothing Then
            Select Case e.obj.GetType
                Case GetType(ctrlFreqPlot.Transponder)
                    Dim objTrans As ctrlFreqPlot.Transponder = CType(e.obj, ctrlFreqPlot.Transponder)
                    ' Data(0) is the victim diagram and Data(1) the interferer diagram, as
                    ' ShowFreqData adds them, so each branch compares against the opposite side's
                    ' frequencies.
                    If Me.freqPlot.Data(0).Data.Contains(objTrans) Then
                        Dim lstOverlaps As New List(Of AssignmentOverlapData)
                        For Each objFreq As Frequency In objInit.currentData.iData.FreqData.Data
                            If objTrans.Data.IsOverlap(objFreq) Then
                                Dim objOverlap As Frequency = objTrans.Data.Intersect(objFreq)
                                ' The victim frequency is passed first in both branches, so the
                                ' assignment keeps the same victim then interferer order.
                                lstOverlaps.Add(New AssignmentOverlapData(objTrans.Data, objFreq, objOverlap))
                            End If
                        Next

                        If lstOverlaps.Count > 0 Then
                            'sort on overlap bandwidth size, then take the largest
                            lstOverlaps.Sort(New AssignmentOverlapData.FreqOverlapDataSorterByBW)
                            objOverlapData = lstOverlaps(0)
                            ' The overlap's assigned frequency, in MHz, becomes the analysed
                            ' victim frequency.
                            vFreq = lstOverlaps(0).overlap.Assigned(Frequency.enumType.MHz)
                            vBW = lstOverlaps(0).overlap.Bandwidth(Frequency.enumType.kHz)
                        End If
                    ElseIf Me.freqPlot.Data(1).Data.Contains(objTrans) Then
                        Dim lstOverlaps As New List(Of AssignmentOverlapData)
                        For Each objFreq As Frequency In objInit.currentData.vData.FreqData.Data
                            If objTrans.Data.IsOverlap(objFreq) Then
                                Dim objOverlap As Frequency = objTrans.Data.Intersect(objFreq)
                                lstOverlaps.Add(New AssignmentOverlapData(objFreq, objTrans.Data, objOverlap))
                            End If
                        Next

                        If lstOverlaps.Count > 0 Then
                            'sort on overlap bandwidth size, then take the largest
                            lstOverlaps.Sort(New AssignmentOverlapData.FreqOverlapDataSorterByBW)
                            objOverlapData = lstOverlaps(0)
                            vFreq = lstOverlaps(0).overlap.Assigned(Frequency.enumType.MHz)
                            vBW = lstOverlaps(0).overlap.Bandwidth(Frequency.enumType.kHz)
                        End If
                    End If
                ' Selecting an overlap band sets the frequency but keeps the current assignment,
                ' since objOverlapData stays Nothing.
                Case GetType(ctrlFreqPlot.Overlap)
                    Dim objOver As ctrlFreqPlot.Overlap = CType(e.obj, ctrlFreqPlot.Overlap)
                    vFreq = objOver.Data.Assigned(Frequency.enumType.MHz)
                    vBW = objOver.Data.Bandwidth(Frequency.enumType.kHz)
            End Select
        End If

        If vFreq IsNot Nothing Then
            ' Undo is pushed with a snapshot taken before Freq and assData change; the clone after
            ' the changes becomes the baseline for the next edit.
            Me.prevData = objInit.currentData.Clone
            Me.objInit.AddUndoOperation("Modify Analysed Frequency", Me.prevData)

            ' The text and numeric forms of the frequency are both set from the same value.
            objInit.currentData.vData.Freq = vFreq.ToString
            objInit.currentData.vData.Freq_Value = vFreq

            If objOverlapData IsNot Nothing Then objInit.currentData.assData = objOverlapData
            Me.prevData = objInit.currentData.Clone

            Me.pgInputVictim.Refresh()
            Me.UpdateToolbar()

            ' The plot is rebuilt so the new assignment is highlighted.
            ShowFreqData(objInit.currentData, freqPlot)

            Me.UpdateResult(Nothing)
            Me.UpdateMap()
        End If
    End Sub

#Region "Initialize/Revert (Compatibility)"
    ''' <summary>
    ''' Reruns Initialize with the same objInit, rebuilding the form from its current data.
    ''' </summary>
    Private Sub btnCompatibilityRefresh_Click(sender As Object, e As EventArgs) Handles btnCompatibilityRefresh.Click
        Initialize(Me.objInit)
    End Sub
#End Region

#Region "Toolbar"
    ''' <summary>
    ''' Mirrors undo and redo availability and labels from objInit; called after each undo push so
    ''' the buttons stay current.
    ''' </summary>
    Private Sub UpdateToolbar()
        Me.toolUndo.Enabled = objInit.UndoEnabled
        Me.toolUndo.Text = objInit.UndoText
        Me.toolRedo.Enabled = objInit.RedoEnabled
        Me.toolRedo.Text = objInit.RedoText
    End Sub
#End Region

End Class
