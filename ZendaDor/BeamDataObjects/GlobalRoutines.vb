' Shared helpers for the beam-data tree view. They register the icon keys that tree nodes use,
' format and convert coordinate points, and copy arrays with one item added or removed. They also
' walk TreeNode hierarchies whose Tag objects carry the beam data. DiagramsToNodes and
' NodesToDiagrams turn a Diagrams_SpaceStation into header nodes with co-polar and cross-polar
' children and back again, with FindChildByType locating each header. PerformMoveOrbitalLocation
' first expands every beam node, then confirms through a form, then lets each node's Tag move
' itself and possibly ask to be removed; ConstructEarthStationList obtains an Access data source,
' queries earth stations or test points of one notice and beam, and turns the rows into list
' children.
Imports System.Windows.Forms
Imports ZendaDor.Database
Imports ZendaDor.SQL
Imports ZendaDor.OutputTreeObjects
Imports System.Drawing
Imports ZendaDor.BeamDataObjects.bBeamData
Imports ZendaDor.BeamDataObjects.ctrlBeamDataViewer
Imports ZendaDor.BeamDataObjects.bContourData
Imports ZendaDor.BeamDataObjects.bServiceAreaData
Imports ZendaDor.BeamDataObjects.bGSOData
Imports ZendaDor.BeamDataObjects.bEarthStationData

Namespace BeamDataObjects
Public Module GlobalRoutines

    ''' <summary>
    ''' Registers every icon under a string key, and tree nodes pick their icon by that key. The
    ''' keys set as ImageKey in LookupEarthStationList ("EARTHSTATION", "TESTPOINT") must stay in
    ''' step with the names here. Clearing first lets the same ImageList be filled again without a
    ''' duplicate-key clash.
    ''' </summary>
    Public Sub FillImageList(ByVal il As ImageList)
        il.ColorDepth = ColorDepth.Depth32Bit
        il.Images.Clear()

        il.Images.Add("DATASET", My.Resources.database2)
        il.Images.Add("OFOLDER", My.Resources.folder_open2)
        il.Images.Add("CFOLDER", My.Resources.folder_closed2)
        il.Images.Add("BEAMUP", My.Resources.beam_up)
        il.Images.Add("BEAMDOWN", My.Resources.beam_down)
        il.Images.Add("CONTOUR_HEADING", My.Resources.window_co)
        il.Images.Add("CONTOUR", My.Resources.gain_contour)
        il.Images.Add("SERVICEAREA_HEADING", My.Resources.window_sa)
        il.Images.Add("SERVICEAREA", My.Resources.servicearea)
        il.Images.Add("GSO_HEADING", My.Resources.window_gso)
        il.Images.Add("GSO", My.Resources.gso)
        il.Images.Add("NODATA", My.Resources.delete5)
        il.Images.Add("OVERLAPPING", My.Resources.overlapping)
        il.Images.Add("EARTHSTATION", My.Resources.es_antenna)
        il.Images.Add("TESTPOINT", My.Resources.test_points)
        il.Images.Add("GRID", My.Resources.grid)
        ' Several different keys share the same beam bitmap, so each can still be looked up by its
        ' own name.
        il.Images.Add("PFD", My.Resources.beam)
        il.Images.Add("AP8 DOWN", My.Resources.beam)
        il.Images.Add("AP8 UP", My.Resources.beam)
        il.Images.Add("AP30B A4 DOWN", My.Resources.beam)
        il.Images.Add("BEAMCOMPARISON", My.Resources.gain_contour_comparison)
        il.Images.Add("PFDMAP", My.Resources.map)
        il.Images.Add("BEAM_POINTING", My.Resources.beam_pointing)
    End Sub

    ''' <summary>
    ''' Treats X as longitude and Y as latitude and writes longitude first. For example (-12.345,
    ''' 51.5) gives "12.35W, 51.5N". Only the sign chooses the hemisphere letter, so zero counts as
    ''' E or N.
    ''' </summary>
    Public Function PointToLatLong(ByVal pt As PointF) As String
        Dim strLatLongString As String

        ' The absolute value is rounded to two decimals before formatting, so the hemisphere
        ' letter alone carries the sign.
        strLatLongString = Math.Round(Math.Abs(pt.X), 2).ToString
        If pt.X < 0 Then
            strLatLongString &= "W"
        Else
            strLatLongString &= "E"
        End If

        strLatLongString &= ", "

        strLatLongString &= Math.Round(Math.Abs(pt.Y), 2).ToString
        If pt.Y < 0 Then
            strLatLongString &= "S"
        Else
            strLatLongString &= "N"
        End If

        Return strLatLongString
    End Function

    ''' <summary>
    ''' Converts both coordinates by the factor pi/180, so 180 degrees becomes pi and 90 becomes
    ''' pi/2.
    ''' </summary>
    Public Function PointDegToRad(ByVal pt As PointF) As PointF
        Return New PointF(pt.X * Math.PI / 180, pt.Y * Math.PI / 180)
    End Function

    ''' <summary>
    ''' Returns a new List rather than an array and leaves the input points unchanged.
    ''' </summary>
    Public Function PointsDegToRad(ByVal pts() As PointF) As List(Of PointF)
        Dim lReturn As New List(Of PointF)
        For I As Integer = 0 To pts.Count - 1
            lReturn.Add(PointDegToRad(pts(I)))
        Next
        Return lReturn
    End Function

    ''' <summary>
    ''' Inverse of PointDegToRad: multiplies both coordinates by 180/pi, so pi comes back as 180.
    ''' </summary>
    Public Function PointRadToDeg(ByVal pt As PointF) As PointF
        Return New PointF(pt.X / Math.PI * 180, pt.Y / Math.PI * 180)
    End Function

    Public Function PointsRadToDeg(ByVal pts() As PointF) As List(Of PointF)
        Dim lReturn As New List(Of PointF)
        For I As Integer = 0 To pts.Count - 1
            lReturn.Add(PointRadToDeg(pts(I)))
        Next
        Return lReturn
    End Function

    ''' <summary>
    ''' Always builds a new array and leaves the passed one unchanged. A Nothing or empty input
    ''' counts as empty, so AddToArray(Nothing, x) gives a one-element array. For example {1,2} plus
    ''' 3 gives {1,2,3}.
    ''' </summary>
    Public Function AddToArray(Of T)(ByVal arr() As T, ByVal addItem As T) As T()
        Dim lst As New List(Of T)
        ' ToList copies the elements, so adding to lst cannot touch arr.
        If arr IsNot Nothing AndAlso arr.Count > 0 Then lst = arr.ToList
        lst.Add(addItem)

        Return lst.ToArray
    End Function

    ''' <summary>
    ''' Returns a new array without the first element equal to removeItem under default equality.
    ''' {1,2,1} minus 1 gives {2,1}. Input that is Nothing or holds no match gives a copy, or an
    ''' empty array.
    ''' </summary>
    Public Function RemoveFromArray(Of T)(ByVal arr() As T, ByVal removeItem As T) As T()
        Dim lst As New List(Of T)
        If arr IsNot Nothing AndAlso arr.Count > 0 Then lst = arr.ToList

        If lst.Contains(removeItem) Then lst.Remove(removeItem)

        Return lst.ToArray
    End Function

    ''' <summary>
    ''' Climbs from the given node toward the root and returns the first OrbitalPosition that has a
    ''' value. The node itself is checked first. When no node on the path supplies one, the default
    ''' Single 0 is returned.
    ''' </summary>
    Public Function LookupOrbitalLocation(ByVal node As TreeNode) As Single
        Dim objNode As TreeNode = node
        Dim objOrbLoc As Single

        Do While objNode IsNot Nothing
            ' Nodes whose Tag is not an IBeamDataViewer, or whose position is empty, are skipped,
            ' and the walk carries on upward.
            If objNode IsNot Nothing AndAlso objNode.Tag IsNot Nothing AndAlso TypeOf objNode.Tag Is ctrlBeamDataViewer.IBeamDataViewer Then
                Dim fpos = DirectCast(objNode.Tag, ctrlBeamDataViewer.IBeamDataViewer).OrbitalPosition
                If fpos.HasValue Then
                    objOrbLoc = fpos.Value
                    Exit Do
                End If
            End If

            objNode = objNode.Parent
        Loop

        Return objOrbLoc
    End Function

    ''' <summary>
    ''' Depth-first search that leaves the first match in ret. The node itself is tested before its
    ''' children. The Type must match exactly, so subclasses do not count. Callers must pass ret as
    ''' Nothing, because a ret that is already set makes the call do nothing.
    ''' </summary>
    Public Sub FindChildByType(ByVal node As TreeNode, ByVal objType As Type, ByRef ret As TreeNode)
        ' A node without a Tag is neither matched nor searched beneath.
        If ret Is Nothing AndAlso node.Tag IsNot Nothing Then
            If Object.ReferenceEquals(node.Tag.GetType, objType) Then
                ret = node
            Else
                For Each child As TreeNode In node.Nodes
                    FindChildByType(child, objType, ret)
                    ' Stops scanning siblings once a deeper call has set ret, so the first match
                    ' in tree order wins.
                    If ret IsNot Nothing Then Exit For
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checks only ancestors and not the node itself, using the same exact-type rule as
    ''' FindChildByType. Returns Nothing when the root is passed without a match.
    ''' </summary>
    Public Function FindParentByType(ByVal node As TreeNode, ByVal objType As Type) As TreeNode
        Dim objNext As TreeNode = node.Parent
        Do While objNext IsNot Nothing
            If objNext.Tag IsNot Nothing Then
                If Object.ReferenceEquals(objNext.Tag.GetType, objType) Then
                    Return objNext
                End If
            End If

            objNext = objNext.Parent
        Loop

        Return Nothing
    End Function

    ''' <summary>
    ''' Builds a path label from the root downward, e.g. "Dataset / Beam / Contour". RecNodeToName
    ''' collects the labels leaf first, hence the Reverse. The path stops at the first ancestor
    ''' whose Tag is not an IBeamDataViewer, and a node without such a Tag gives "".
    ''' </summary>
    Public Function NodeToName(ByVal node As TreeNode) As String
        Dim lst As New List(Of String)
        RecNodeToName(node, lst)

        lst.Reverse()
        If lst.Count > 0 Then
            Return Join(lst.ToArray, " / ")
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Builds up to three header nodes, in this order: contours, service areas, GSO. Each header
    ''' holds a co-polar and/or a cross-polar child, with True passed for co-polar. A header is made
    ''' only when at least one of its parts is present. A Nothing obj leaves every flag False and so
    ''' returns an empty list.
    ''' </summary>
    Public Function DiagramsToNodes(ByVal sender As ctrlBeamDataViewer, ByVal obj As Diagrams_SpaceStation) As List(Of TreeNode)
        Dim blnAntennaCO As Boolean = False
        Dim blnSACO As Boolean = False
        Dim blnAGGSOCO As Boolean = False
        Dim blnAntennaX As Boolean = False
        Dim blnSAX As Boolean = False
        Dim blnAGGSOX As Boolean = False

        Dim lst As New List(Of TreeNode)
        If obj IsNot Nothing Then
            blnAntennaCO = obj.antennaCO IsNot Nothing
            ' Service areas also need a non-empty list, while the other parts only need to be
            ' non-Nothing.
            blnSACO = obj.saCO IsNot Nothing AndAlso obj.saCO.Count > 0
            blnAGGSOCO = obj.aggsoCO IsNot Nothing
            blnAntennaX = obj.antennaX IsNot Nothing
            blnSAX = obj.saX IsNot Nothing AndAlso obj.saX.Count > 0
            blnAGGSOX = obj.aggsoX IsNot Nothing
        End If

        Dim nodeParent As TreeNode
        If blnAntennaCO OrElse blnAntennaX Then
            Dim objParent As New bContourHeader(obj.orbitalLocation)
            nodeParent = objParent.ToNode(sender)

            If blnAntennaCO Then
                Dim objCO As New bContourData(obj.antennaCO, obj.orbitalLocation, True)
                Dim nodeCO As TreeNode = objCO.ToNode(sender)
                nodeParent.Nodes.Add(nodeCO)
            End If

            If blnAntennaX Then
                Dim objX As New bContourData(obj.antennaX, obj.orbitalLocation, False)
                Dim nodeX As TreeNode = objX.ToNode(sender)
                nodeParent.Nodes.Add(nodeX)
            End If

            lst.Add(nodeParent)
        End If

        If blnSACO OrElse blnSAX Then
            Dim objParent As New bServiceAreaHeader(obj.orbitalLocation)
            nodeParent = objParent.ToNode(sender)

            If blnSACO Then
                ' One child node per service area, labelled with its own name and number, all
                ' under a single service-area header.
                For Each sa As ServiceArea_SpaceStation.interfaceSpaceStationSA In obj.saCO
                    Dim objSA As New bServiceAreaData(sa, obj.orbitalLocation, sa.SAName, sa.SANumber, True)
                    Dim nodeSA As TreeNode = objSA.ToNode(sender)
                    nodeParent.Nodes.Add(nodeSA)
                Next
            End If

            If blnSAX Then
                For Each sa As ServiceArea_SpaceStation.interfaceSpaceStationSA In obj.saX
                    Dim objSA As New bServiceAreaData(sa, obj.orbitalLocation, sa.SAName, sa.SANumber, False)
                    Dim nodeSA As TreeNode = objSA.ToNode(sender)
                    nodeParent.Nodes.Add(nodeSA)
                Next
            End If

            lst.Add(nodeParent)
        End If

        If blnAGGSOCO OrElse blnAGGSOX Then
            Dim objParent As New bGSOHeader()
            nodeParent = objParent.ToNode(sender)

            If blnAGGSOCO Then
                Dim objAGGSO As New bGSOData(obj.aggsoCO, obj.orbitalLocation, True)
                Dim nodeAGGSO As TreeNode = objAGGSO.ToNode(sender)
                nodeParent.Nodes.Add(nodeAGGSO)
            End If

            If blnAGGSOX Then
                Dim objAGGSO As New bGSOData(obj.aggsoX, obj.orbitalLocation, False)
                Dim nodeAGGSO As TreeNode = objAGGSO.ToNode(sender)
                nodeParent.Nodes.Add(nodeAGGSO)
            End If

            lst.Add(nodeParent)
        End If

        Return lst
    End Function

    ''' <summary>
    ''' Inverse of DiagramsToNodes, reading back whatever header nodes sit under nodeParent. A
    ''' header can be nodeParent itself. Only the first header of each type in depth-first order is
    ''' used. Parts with no matching child stay unset.
    ''' </summary>
    Public Function NodesToDiagrams(ByVal nodeParent As TreeNode, ByVal orbPos As Single) As Diagrams_SpaceStation
        Dim obj As New Diagrams_SpaceStation

        Dim temp As Type
        Dim nodeCO As TreeNode = Nothing
        temp = GetType(bContourHeader)
        ' nodeCO must start as Nothing, because FindChildByType does nothing when its ByRef result
        ' is already set; the same holds for nodeSA and nodeGSO below.
        FindChildByType(nodeParent, temp, nodeCO)
        If nodeCO IsNot Nothing Then
            For Each node As TreeNode In nodeCO.Nodes
                If TypeOf node.Tag Is bContourData Then
                    Dim objContourData As bContourData = DirectCast(node.Tag, bContourData)
                    ' With several contour children of the same polarisation, the last one read
                    ' overwrites the earlier ones.
                    If objContourData.blnCoPolar Then
                        obj.antennaCO = objContourData.Antenna
                    Else
                        obj.antennaX = objContourData.Antenna
                    End If
                End If
            Next
        End If

        Dim nodeSA As TreeNode = Nothing
        temp = GetType(bServiceAreaHeader)
        FindChildByType(nodeParent, temp, nodeSA)
        If nodeSA IsNot Nothing Then
            For Each node As TreeNode In nodeSA.Nodes
                If TypeOf node.Tag Is bServiceAreaData Then
                    Dim objSAData As bServiceAreaData = DirectCast(node.Tag, bServiceAreaData)
                    If objSAData.blnCoPolar Then
                        ' The lists are created lazily, so a tree without service areas of one
                        ' polarisation leaves that list Nothing rather than empty.
                        If obj.saCO Is Nothing Then obj.saCO = New List(Of ServiceArea_SpaceStation.interfaceSpaceStationSA)
                        obj.saCO.Add(objSAData.SA)
                    Else
                        If obj.saX Is Nothing Then obj.saX = New List(Of ServiceArea_SpaceStation.interfaceSpaceStationSA)
                        obj.saX.Add(objSAData.SA)
                    End If
                End If
            Next
        End If

        Dim nodeGSO As TreeNode = Nothing
        temp = GetType(bGSOHeader)
        FindChildByType(nodeParent, temp, nodeGSO)
        If nodeGSO IsNot Nothing Then
            For Each node As TreeNode In nodeGSO.Nodes
                If TypeOf node.Tag Is bGSOData Then
                    Dim objAGGSOData As bGSOData = DirectCast(node.Tag, bGSOData)
                    If objAGGSOData.blnCoPolar Then
                        obj.aggsoCO = objAGGSOData.AGGSO
                    Else
                        obj.aggsoX = objAGGSOData.AGGSO
                    End If
                End If
            Next
        End If

        ' The orbital location comes from the caller, not from the tree.
        obj.orbitalLocation = orbPos
        Return obj
    End Function

    ''' <summary>
    ''' Adds the node's label and then recurses to its parent. Recursion stops at the root or at the
    ''' first node whose Tag is not an IBeamDataViewer, and that node's label is not added.
    ''' </summary>
    Private Sub RecNodeToName(ByVal node As TreeNode, ByVal lst As List(Of String))
        If node.Tag IsNot Nothing AndAlso TypeOf node.Tag Is ctrlBeamDataViewer.IBeamDataViewer Then
            lst.Add(DirectCast(node.Tag, ctrlBeamDataViewer.IBeamDataViewer).ToString)
            If node.Parent IsNot Nothing Then RecNodeToName(node.Parent, lst)
        End If
    End Sub

    ''' <summary>
    ''' Returns True as soon as the export form has been shown, whatever the user does in it. It
    ''' returns False only when no target file is chosen.
    ''' </summary>
    Public Function ExportToGIMSDB(ByVal parentForm As Form, ByVal node As TreeNode) As Boolean
        Dim strFilename As String = ""
        If SaveFileDialog(strFilename, Nothing, "Export to New GIMS DB", "GIMS Database File (*.mdb)|*.mdb") Then
            Using objForm As New frmExportToGIMS()
                objForm.Initialize(node, strFilename)
                objForm.ShowDialog(parentForm)
                Return True
            End Using
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Three ordered steps. First every beam node below node fills its children so that the form
    ''' and the move see the whole subtree. Then the form confirms the move. Then RetPerformMove
    ''' applies it. Returns False only when the dialog is not accepted.
    ''' </summary>
    Public Function PerformMoveOrbitalLocation(ByVal parentForm As Form, ByVal node As TreeNode, ByVal oldSatPos As Single, ByVal newSatPos As Single) As Boolean
        Try
            ' The wait cursor is reset in Finally, so an exception from the population step is
            ' rethrown without leaving the cursor stuck.
            If parentForm IsNot Nothing Then parentForm.Cursor = Cursors.WaitCursor
            RetPopulateBeamChildren(node)
        Catch ex As Exception
            Throw
        Finally
            If parentForm IsNot Nothing Then parentForm.Cursor = Cursors.Default
        End Try

        Using objForm As New frmMoveOrbitalPosition()
            objForm.Initialize(node)
            ' When the form's Pass is True, OrElse short-circuits and the move runs without ever
            ' showing the dialog.
            If objForm.Pass OrElse objForm.ShowDialog(parentForm) = DialogResult.OK Then
                RetPerformMove(node, oldSatPos, newSatPos)
                Return True
            Else
                Return False
            End If
        End Using
    End Function

    ''' <summary>
    ''' Visits the whole subtree and asks each node whose Tag is bBeamData to add its children. The
    ''' children are enumerated after population, so nodes just added are visited too.
    ''' </summary>
    Private Sub RetPopulateBeamChildren(ByVal node As TreeNode)
        If node.Tag IsNot Nothing AndAlso TypeOf node.Tag Is bBeamData Then
            DirectCast(node.Tag, bBeamData).PopulateChildrenNodes(node)
        End If

        For Each child As TreeNode In node.Nodes
            RetPopulateBeamChildren(child)
        Next
    End Sub

    ''' <summary>
    ''' Each node's Tag moves itself from oldSatPos to newSatPos and can ask, through the ByRef
    ''' flag, to be deleted. A deleted node is removed together with its subtree, and its children
    ''' are not visited.
    ''' </summary>
    Private Sub RetPerformMove(ByVal node As TreeNode, ByVal oldSatPos As Single, ByVal newSatPos As Single)
        Dim blnDeleteRequested As Boolean = False
        If node.Tag IsNot Nothing AndAlso TypeOf node.Tag Is ctrlBeamDataViewer.IBeamDataViewer Then
            DirectCast(node.Tag, ctrlBeamDataViewer.IBeamDataViewer).MoveOrbitalLocation(node, oldSatPos, newSatPos, blnDeleteRequested)
        End If

        If blnDeleteRequested Then
            node.Remove()
        Else
            ' Iterates over a copied list because child calls may remove nodes, and changing
            ' node.Nodes while enumerating it directly would break the loop.
            For Each child As TreeNode In node.Nodes.Cast(Of TreeNode)().ToList()
                RetPerformMove(child, oldSatPos, newSatPos)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns Nothing in three cases: the user cancels the file dialog, the chosen database fails
    ''' validation, or the query finds no located stations. For the last case a message matching
    ''' esType is shown first. A supplied objDS skips the file prompt entirely.
    ''' </summary>
    Public Function ConstructEarthStationList(ByVal parentForm As Form, ByVal strName As String, ByVal OrbitalLocation As Single, ByVal NoticeID As Integer, ByVal Direction As ITUAPI.GIMS.Direction, ByVal BeamName As String, ByVal esType As bEarthStationData.typES, Optional ByVal SANumber As Integer? = Nothing, Optional ByVal objDS As DataSourceItem = Nothing) As bEarthStationList
        If objDS Is Nothing Then
            Dim strFilename As String = ""
            If OpenFileDialog(strFilename, Nothing, "ITU Database", "ITU Database File (*.mdb)|*.mdb") Then
                Dim strDescription As String = ""
                If ValidateSRSDatabase(parentForm, strFilename, strDescription, False) Then
                    objDS = New DataSourceItem("ITU Database", New AccessDatabase(strFilename), strDescription)
                End If
            End If
        End If

        If objDS IsNot Nothing Then
            Dim objList As bEarthStationList = LookupEarthStationList(objDS, strName, OrbitalLocation, NoticeID, Direction, BeamName, esType, SANumber)
            ' Rows without coordinates are dropped in LookupEarthStationList, so a query that
            ' returns only such rows also lands here.
            If objList.Data.Count = 0 Then
                Select Case esType
                    Case bEarthStationData.typES.None
                        MessageBox(parentForm, "BeamDataObjects.GlobalRoutines.ConstructEarthStationList.None", "Lookup Earth Stations", frmMessage.enumMessage.typInformation, "No associated earth stations were found.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                    Case bEarthStationData.typES.Specific
                        MessageBox(parentForm, "BeamDataObjects.GlobalRoutines.ConstructEarthStationList.Specific", "Lookup Specific Earth Stations", frmMessage.enumMessage.typInformation, "No associated specific earth stations were found.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                    Case bEarthStationData.typES.TestPoint
                        MessageBox(parentForm, "BeamDataObjects.GlobalRoutines.ConstructEarthStationList.TestPoint", "Lookup Test Points", frmMessage.enumMessage.typInformation, "No associated test points were found.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                End Select

                Return Nothing
            Else
                Return objList
            End If
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Runs the search against the data source, using the schema registered for its key, and turns
    ''' each row into a child of a new list. Rows whose longitude or latitude is null are skipped.
    ''' </summary>
    Private Function LookupEarthStationList(ByVal objDS As DataSourceItem, ByVal strName As String, ByVal OrbitalLocation As Single, ByVal NoticeID As Integer, ByVal Direction As ITUAPI.GIMS.Direction, ByVal BeamName As String, ByVal esType As bEarthStationData.typES, Optional ByVal SANumber As Integer? = Nothing) As bEarthStationList
        Dim objList As New bEarthStationList(strName, esType, OrbitalLocation)

        ' These keys must match names registered in FillImageList.
        Select Case esType
            Case bEarthStationData.typES.None
                objList.ImageKey = "EARTHSTATION"
            Case bEarthStationData.typES.Specific
                objList.ImageKey = "EARTHSTATION"
            Case bEarthStationData.typES.TestPoint
                objList.ImageKey = "TESTPOINT"
        End Select

        Dim dt As DataTable = AccessDatabase.PerformQuery(ConstructTestPointSearch(NoticeID, Direction, BeamName, esType, SANumber).ToSQL(Main.SCHEMAS(objDS.SCHEMAKEY)), objDS.Data.ToArray)
        Dim lstNoticeIDs As New List(Of Integer)
        For Each row As DataRow In dt.Rows
            Dim strES As String = row.Field(Of String)("stn_name")
            Dim fLong As Single? = row.Field(Of Single?)("long_dec")
            Dim fLat As Single? = row.Field(Of Single?)("lat_dec")

            If fLong.HasValue AndAlso fLat.HasValue Then
                Dim strChildName As String = ""
                ' The point is built longitude-first as X, the same order PointToLatLong expects.
                Dim pt As New PointF(fLong.Value, fLat.Value)

                Select Case esType
                    Case bEarthStationData.typES.TestPoint
                        ' Test points are named by sequence number rather than station name, e.g.
                        ' seq_no 3 gives "Test Point 3". seq_no is only selected for test points,
                        ' so only that branch reads it.
                        Dim sSeqNo As Short = row.Field(Of Short)("seq_no")
                        strChildName = "Test Point " & sSeqNo.ToString
                    Case Else
                        strChildName = strES
                End Select

                Dim objChild As New bEarthStationList.bEarthStationChild(strChildName, pt, objList, Nothing)
                objList.Data.Add(objChild)
            End If

        Next

        Return objList
    End Function

    ''' <summary>
    ''' Builds the output columns and an AND of criteria: notice ID, beam direction, beam name,
    ''' optional service-area number, and station type. Every criterion added narrows the result.
    ''' </summary>
    Private Function ConstructTestPointSearch(ByVal NoticeID As Integer, ByVal Direction As ITUAPI.GIMS.Direction, ByVal BeamName As String, ByVal esType As bEarthStationData.typES, ByVal SANumber As Integer?) As Search
        Dim sch As New Search

        Select Case esType
            Case bEarthStationData.typES.TestPoint
                ' seq_no is selected only for test points, the one case where
                ' LookupEarthStationList reads it.
                sch.Output.Add(New Search.SQLExpression("SEQ_NO", "[e_as_stn].[seq_no]", Search.typExpression.typInteger))
            Case bEarthStationData.typES.None
            Case bEarthStationData.typES.Specific
        End Select

        sch.Output.Add(New Search.SQLExpression("NAME", "[e_as_stn].[stn_name]", Search.typExpression.typString))
        sch.Output.Add(New Search.SQLExpression("LONG", "[e_as_stn].[long_dec]", Search.typExpression.typNumeric))
        sch.Output.Add(New Search.SQLExpression("LAT", "[e_as_stn].[lat_dec]", Search.typExpression.typNumeric))

        Dim objLogical As New Search.SQLLogical
        objLogical.Type = Search.SQLLogical.typLogical.typAND
        objLogical.Children.Add(New Search.SQLCriteria(New Search.SQLExpression("NOTICE ID", "[notice].[ntc_id]", Search.typExpression.typInteger), Search.SQLCriteria.typCompOperator.equals, New Search.SQLValue(NoticeID, Search.typExpression.typInteger)))

        ' Uplink maps to emi_rcp "R" and Downlink to "E". Any other Direction adds no direction
        ' filter.
        Select Case Direction
            Case ITUAPI.GIMS.Direction.Uplink
                objLogical.Children.Add(New Search.SQLCriteria(New Search.SQLExpression("BEAM_DIRECTION", "[s_beam].[emi_rcp]", Search.typExpression.typString), Search.SQLCriteria.typCompOperator.equals, New Search.SQLValue("R", Search.typExpression.typString)))
            Case ITUAPI.GIMS.Direction.Downlink
                objLogical.Children.Add(New Search.SQLCriteria(New Search.SQLExpression("BEAM_DIRECTION", "[s_beam].[emi_rcp]", Search.typExpression.typString), Search.SQLCriteria.typCompOperator.equals, New Search.SQLValue("E", Search.typExpression.typString)))
        End Select

        objLogical.Children.Add(New Search.SQLCriteria(New Search.SQLExpression("BEAM_NAME", "[s_beam].[beam_name]", Search.typExpression.typString), Search.SQLCriteria.typCompOperator.equals, New Search.SQLValue(BeamName, Search.typExpression.typString)))

        ' The area-number filter applies only when a service area is given, so a beam-wide lookup
        ' covers all its areas.
        If SANumber.HasValue Then
            objLogical.Children.Add(New Search.SQLCriteria(New Search.SQLExpression("SA_NUMBER", "[grp].[area_no]", Search.typExpression.typInteger), Search.SQLCriteria.typCompOperator.equals, New Search.SQLValue(SANumber, Search.typExpression.typInteger)))
        End If

        ' Specific adds stn_type "S" and TestPoint adds "P". None adds no type filter and so
        ' returns stations of every type.
        Select Case esType
            Case bEarthStationData.typES.Specific
                objLogical.Children.Add(New Search.SQLCriteria(New Search.SQLExpression("ES TYPE", "[e_as_stn].[stn_type]", Search.typExpression.typString), Search.SQLCriteria.typCompOperator.equals, New Search.SQLValue("S", Search.typExpression.typString)))
            Case bEarthStationData.typES.TestPoint
                objLogical.Children.Add(New Search.SQLCriteria(New Search.SQLExpression("ES TYPE", "[e_as_stn].[stn_type]", Search.typExpression.typString), Search.SQLCriteria.typCompOperator.equals, New Search.SQLValue("P", Search.typExpression.typString)))
            Case bEarthStationData.typES.None
        End Select


        sch.Criteria = objLogical

        Return sch
    End Function

End Module
End Namespace
