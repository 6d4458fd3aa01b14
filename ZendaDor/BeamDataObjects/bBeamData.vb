' Represents one satellite beam as a node in the beam data tree and supplies that node's menu,
' toolbar and actions. ToNode or SetNode attaches the object to a TreeNode and a
' ctrlBeamDataViewer, and the menu, toolbar and add/import/edit methods all work through that
' stored node. The first PopulateChildrenNodes call with the retrieve flag set loads diagram nodes
' from the GIMS database, using the nearest data set and notice ancestors of the node. The add
' methods keep the children grouped under header nodes in the order contour, service area, AG/GSO.
' The node reference, viewer and UI items are marked NonSerialized, so after deserialization they
' stay Nothing until SetNode is called and the menu or toolbar is requested again.
Namespace BeamDataObjects
''' <summary>
''' Only Name, Direction, OrbitalLocation and the retrieve flag are serialized state, together with
''' the two Allow flags; everything tied to the tree or the UI is rebuilt on demand.
''' </summary>
<Serializable()> Public Class bBeamData
    Implements ctrlBeamDataViewer.IBeamDataViewer, ICloneable
    Implements IDisposable

    Public Name As String = "NEW BEAM"
    Public Direction As ITUAPI.GIMS.Direction = ITUAPI.GIMS.Direction.Downlink
    ''' <summary>
    ''' When True, this beam's children have not been loaded yet, and PopulateChildrenNodes will
    ''' query GIMS for them once.
    ''' </summary>
    Public blnNeedToRetrieveData As Boolean = False
    ''' <summary>
    ''' Handed to every contour, service area, GSO and earth station object created under this beam,
    ''' and reported through OrbitalPosition.
    ''' </summary>
    Public OrbitalLocation As Single

    ''' <summary>
    ''' These flags only drive the Enabled state of the Edit and Remove menu items and buttons; the
    ''' actions themselves do not check them.
    ''' </summary>
    Public AllowEdit As Boolean = True
    Public AllowRemove As Boolean = True

#Region "constructors"
    Public Sub New()

    End Sub
    ''' <summary>
    ''' blnGotData says whether the data is already present, so the stored flag is its inverse:
    ''' passing True means no GIMS lookup will be made.
    ''' </summary>
    Public Sub New(ByVal strName As String, ByVal eDir As ITUAPI.GIMS.Direction, ByVal _OrbitalLocation As Single, ByVal blnGotData As Boolean)
        Name = strName
        Direction = eDir
        OrbitalLocation = _OrbitalLocation
        blnNeedToRetrieveData = Not (blnGotData)
    End Sub
    ''' <summary>
    ''' The node text is the beam name, so UpdateNode must be called after Name changes for the tree
    ''' to show it.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Name
    End Function
#End Region

#Region "IBeamDataViewer members"
    ''' <summary>
    ''' Builds a key from a direction prefix and the name, for example Uplink with name "B1" gives
    ''' "R,B1" and Downlink gives "E,B1".
    ''' </summary>
    Public Function ToKey() As String
        Select Case Direction
            Case ITUAPI.GIMS.Direction.Uplink
                Return "R," & Name
            Case ITUAPI.GIMS.Direction.Downlink
                Return "E," & Name
            Case Else
                ' Only the two GIMS directions are valid here; any other value stops key building
                ' with an exception.
                Throw New Exception("Unknown direction")
        End Select
    End Function

    ''' <summary>
    ''' The tree node this beam currently belongs to; it is set by ToNode or SetNode and used by
    ''' every menu and toolbar action.
    ''' </summary>
    <NonSerialized()> Private objNode As TreeNode = Nothing
    ''' <summary>
    ''' Creates a fresh node, binds this object to it through UpdateNode and remembers both the node
    ''' and the viewer for later actions.
    ''' </summary>
    Public Function ToNode(ByVal sender As ctrlBeamDataViewer) As TreeNode
        Dim objTreeNode As New TreeNode(Me.ToString)
        ' The placeholder child gives the node something to expand before the real data exists;
        ' PopulateChildrenNodes clears it when loading.
        If blnNeedToRetrieveData Then objTreeNode.Nodes.Add(New bLabelData("loading beam data...", "NODATA").ToNode)
        UpdateNode(objTreeNode)
        objNode = objTreeNode
        cBeamDataViewer = sender
        Return objTreeNode
    End Function

    ''' <summary>
    ''' Sets text, icons and Tag; for a direction other than Uplink or Downlink the existing image
    ''' keys are left as they were.
    ''' </summary>
    Public Function UpdateNode(ByRef obj As TreeNode) As TreeNode
        obj.Text = ToString
        Select Case Direction
            Case ITUAPI.GIMS.Direction.Uplink
                obj.ImageKey = "BEAMUP"
                obj.SelectedImageKey = "BEAMUP"
            Case ITUAPI.GIMS.Direction.Downlink
                obj.ImageKey = "BEAMDOWN"
                obj.SelectedImageKey = "BEAMDOWN"
        End Select
        ' The Tag link is how tree code and the Find helpers get from a node back to its beam
        ' object.
        obj.Tag = Me
        Return obj
    End Function

    ''' <summary>
    ''' Loads the beam's diagrams from GIMS into node once, replacing whatever children it had with
    ''' the results or with a single explanatory label.
    ''' </summary>
    Public Sub PopulateChildrenNodes(ByVal node As TreeNode)

        If blnNeedToRetrieveData Then  'Added sanity check.
            If ParentForm() IsNot Nothing Then ParentForm.Cursor = Cursors.WaitCursor
            ' The flag is cleared before the lookup, so a failed or empty result is not retried;
            ' the label that explains the failure stays as the child.
            blnNeedToRetrieveData = False

            ' The node must already be in a TreeView, because BeginUpdate and EndUpdate are called
            ' on it to batch the child changes.
            node.TreeView.BeginUpdate()

            ' Without a GIMS connection no query is attempted, and the user sees a label instead
            ' of diagrams.
            If ITU_GIMS Is Nothing Then
                node.Nodes.Clear()
                node.Nodes.Add(New bLabelData("Link to GIMS API not working, so no beam data can be found", "NODATA").ToNode)
            Else
                ' The database comes from the data set ancestor and the notice identity from the
                ' notice ancestor; both must exist for the query to run.
                Dim objDataSetNode As TreeNode = FindParentByType(node, GetType(bDataSetData))
                Dim objNoticeNode As TreeNode = FindParentByType(node, GetType(bNoticeData))
                If objDataSetNode IsNot Nothing AndAlso objNoticeNode IsNot Nothing Then
                    Dim objData As bDataSetData = objDataSetNode.Tag
                    Dim objNoticeData As bNoticeData = objNoticeNode.Tag
                    Try
                        ' The query is keyed by the notice's ID, administration, network name,
                        ' notification reason and orbital location plus this beam's name and
                        ' direction.
                        Dim gims_beam As New Diagrams_SpaceStation(objData.objGIMSDB, objNoticeData.NoticeID, objNoticeData.Admin, objNoticeData.NetworkName, objNoticeData.NotificationReason, Name, Direction, objNoticeData.OrbitalLocation)
                        Dim lstNodes As List(Of TreeNode) = DiagramsToNodes(cBeamDataViewer, gims_beam)

                        ' Children are cleared only after the query and conversion have succeeded,
                        ' so the placeholder remains until the new nodes are ready.
                        node.Nodes.Clear()
                        If lstNodes.Count = 0 Then
                            node.Nodes.Add(New bLabelData("No beam data found", "NODATA").ToNode)
                        Else
                            node.Nodes.AddRange(lstNodes.ToArray)
                        End If
                    Catch ex As ITUAPI.GIMS.GIMSException
                        ' Only GIMS errors are caught here; the message is shown as a label node
                        ' in place of the diagrams.
                        node.Nodes.Clear()
                        node.Nodes.Add(New bLabelData("Error communicating with GIMS: " & ex.Message, "NODATA").ToNode)
                    End Try
                Else
                    node.Nodes.Clear()
                    node.Nodes.Add(New bLabelData("No GIMS DB or Notice Data found associated with this beam.", "NODATA").ToNode)
                End If
            End If

            ' The wait cursor set above is restored here; ParentForm returns Nothing when no
            ' viewer is attached, so the cursor is then left alone.
            node.TreeView.EndUpdate()
            If ParentForm() IsNot Nothing Then ParentForm.Cursor = Cursors.Arrow

        End If
    End Sub
    ''' <summary>
    ''' Maps the GIMS direction onto the shaped beam enum; any value other than Downlink becomes
    ''' Uplink.
    ''' </summary>
    Private Function DirectionSHAPED() As ITUAPI.SHAPEDBEAM.Direction
        If Direction = ITUAPI.GIMS.Direction.Downlink Then
            Return ITUAPI.SHAPEDBEAM.Direction.Downlink
        Else
            Return ITUAPI.SHAPEDBEAM.Direction.Uplink
        End If
    End Function
    ''' <summary>
    ''' The viewer that owns the tree; it supplies the parent form for dialogs and cursors and is
    ''' passed on to child objects' ToNode.
    ''' </summary>
    <NonSerialized()> Private cBeamDataViewer As ctrlBeamDataViewer
    Private Function ParentForm() As Form
        If cBeamDataViewer Is Nothing Then
            Return Nothing
        Else
            Return cBeamDataViewer.ParentForm
        End If
    End Function

    ''' <summary>
    ''' Returns the existing co-polar contour node if there is one anywhere under node, otherwise
    ''' creates it under the contour header and selects it.
    ''' </summary>
    Private Function AddContourCONode(ByVal node As TreeNode) As TreeNode
        ' The search is recursive, so a co-polar contour at any depth counts as existing and no
        ' second one is made.
        Dim TN As TreeNode = FindContourDataNode(node, True)
        If TN Is Nothing Then
            Dim objContour As New bContourData(Nothing, OrbitalLocation, True)
            TN = objContour.ToNode(cBeamDataViewer)

            'see if we already have the contour diagram header node
            Dim TNHeader As TreeNode = Nothing
            ' TNHeader is tested right after the call, so it acts as the output of the search and
            ' stays Nothing when no contour header child exists.
            FindChildByType(node, GetType(bContourHeader), TNHeader)
            If TNHeader Is Nothing Then
                'didn't find this node, so create a new node
                Dim objHeader As New bContourHeader(OrbitalLocation)
                TNHeader = objHeader.ToNode(cBeamDataViewer)
                ' A lone label child is only a status message such as "No beam data found", so it
                ' is replaced rather than kept beside the header.
                If node.Nodes.Count = 0 Then
                    node.Nodes.Add(TNHeader)
                ElseIf node.Nodes.Count = 1 AndAlso TypeOf node.Nodes(0).Tag Is bLabelData Then
                    node.Nodes.Clear()
                    node.Nodes.Add(TNHeader)
                Else
                    node.Nodes.Insert(0, TNHeader)
                End If
            End If
            ' Co-polar goes to index 0 and cross-polar (in AddContourXNode) is appended, so
            ' co-polar always sits above cross-polar in the header.
            If TNHeader.Nodes.Count = 0 Then
                TNHeader.Nodes.Add(TN) 'first contour data node
            Else
                TNHeader.Nodes.Insert(0, TN) 'put it first, so that when you view the GIMS DB, Co-polar data gets entered in first.
            End If
        End If
        ' Selecting and scrolling need the node to be in a tree; a node created under a detached
        ' parent is returned without selection.
        If TN.TreeView IsNot Nothing Then
            TN.TreeView.SelectedNode = TN
            TN.EnsureVisible()
        End If
        Return TN
    End Function
    ''' <summary>
    ''' Same steps as AddContourCONode for the cross-polar contour, except the new contour is
    ''' appended at the end of the header.
    ''' </summary>
    Private Function AddContourXNode(ByVal node As TreeNode) As TreeNode
        Dim TN As TreeNode = FindContourDataNode(node, False)
        If TN Is Nothing Then
            Dim objContour As New bContourData(Nothing, OrbitalLocation, False)
            TN = objContour.ToNode(cBeamDataViewer)

            'see if we already have the contour diagram header node
            Dim TNHeader As TreeNode = Nothing
            FindChildByType(node, GetType(bContourHeader), TNHeader)
            If TNHeader Is Nothing Then
                'didn't find this node, so create a new node
                Dim objHeader As New bContourHeader(OrbitalLocation)
                TNHeader = objHeader.ToNode(cBeamDataViewer)
                If node.Nodes.Count = 0 Then
                    node.Nodes.Add(TNHeader)
                ElseIf node.Nodes.Count = 1 AndAlso TypeOf node.Nodes(0).Tag Is bLabelData Then
                    node.Nodes.Clear()
                    node.Nodes.Add(TNHeader)
                Else
                    node.Nodes.Insert(0, TNHeader)
                End If
            End If
            ' Appending keeps any co-polar contour, which is inserted at index 0, ahead of this
            ' one.
            TNHeader.Nodes.Add(TN)
        End If
        If TN.TreeView IsNot Nothing Then
            TN.TreeView.SelectedNode = TN
            TN.EnsureVisible()
        End If
        Return TN
    End Function
    ''' <summary>
    ''' Depth-first search from node itself down through all descendants; returns the first contour
    ''' whose polarisation flag equals blnCoPolar, or Nothing.
    ''' </summary>
    Private Function FindContourDataNode(ByVal node As TreeNode, ByVal blnCoPolar As Boolean) As TreeNode
        If node IsNot Nothing Then
            ' A contour with the other polarisation does not stop the search; its children are
            ' still searched below.
            If node.Tag IsNot Nothing AndAlso TypeOf node.Tag Is bContourData Then
                Dim objData As bContourData = CType(node.Tag, bContourData)
                If objData.blnCoPolar = blnCoPolar Then Return node
            End If
            If node.Nodes.Count > 0 Then
                For Each SubNode As TreeNode In node.Nodes
                    Dim TN As TreeNode = FindContourDataNode(SubNode, blnCoPolar)
                    If TN IsNot Nothing Then Return TN
                Next
            End If
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Asks the user for a service area name and number, then adds it under the service area header
    ''' in numeric order; returns False if the dialog is cancelled.
    ''' </summary>
    Private Function AddServiceAreaNode(ByVal node As TreeNode) As Boolean
        'see if we already have the service area header node
        Dim TNHeader As TreeNode = Nothing
        FindChildByType(node, GetType(bServiceAreaHeader), TNHeader)

        ' Stays empty when there is no header yet, so the dialog is given no existing numbers to
        ' compare against.
        Dim lstServiceAreaNumbers As New List(Of String)

        'if they already exist, ensure the default contour/service area does not conflict with any other
        If TNHeader IsNot Nothing AndAlso TypeOf TNHeader.Tag Is bServiceAreaHeader Then
            ' The numbers already used under this header are gathered so the dialog can check the
            ' new one against them.
            Dim objHeader As bServiceAreaHeader = TNHeader.Tag
            lstServiceAreaNumbers = objHeader.RetrieveServiceAreaNumbers(TNHeader, Nothing)
        End If
        ' Using disposes the dialog on both the OK and the cancel path, including the early Return
        ' True inside it.
        Using frm As New frmSA
            frm.Initialize(lstServiceAreaNumbers, New ITUAPI.GIMS.ServiceArea_Data, "Add Service Area")
            If frm.ShowDialog(ParentForm) = DialogResult.OK Then
                ' frm.Number is kept as a string; it is parsed as an integer only when choosing
                ' the insertion position below.
                Dim objSA As New bServiceAreaData(Nothing, OrbitalLocation, frm.SAName, frm.Number, True)
                Dim TNData As TreeNode = objSA.ToNode(cBeamDataViewer)

                If TNHeader Is Nothing Then
                    'didn't find this node, so create a new node
                    Dim objHeader As New bServiceAreaHeader(OrbitalLocation)
                    TNHeader = objHeader.ToNode(cBeamDataViewer)
                    If node.Nodes.Count = 0 Then
                        node.Nodes.Add(TNHeader)
                    ElseIf node.Nodes.Count = 1 AndAlso TypeOf node.Nodes(0).Tag Is bLabelData Then
                        node.Nodes.Clear()
                        node.Nodes.Add(TNHeader)
                    Else
                        'put the new service area header after the last polar contour diagram header node
                        Dim TNCoPolar As TreeNode = Nothing
                        FindChildByType(node, GetType(bContourHeader), TNCoPolar)
                        If TNCoPolar Is Nothing Then
                            node.Nodes.Insert(0, TNHeader)
                        Else
                            ' The header is placed directly after the contour header, so the group
                            ' order is contour, service area, then GSO.
                            node.Nodes.Insert(TNCoPolar.Index + 1, TNHeader)
                        End If
                    End If
                End If
                ' An empty header simply takes the new node; otherwise the loop below picks a
                ' position.
                If TNHeader.Nodes.Count = 0 Then
                    TNHeader.Nodes.Add(TNData)
                Else
                    'put the new service area data in number order, not alphabetical order!
                    Dim objClosestSA As TreeNode = Nothing
                    ' Finds the first existing area whose number is greater than the new one. For
                    ' example, with 1, 3, 5 already present and 4 added, 5 is found and 4 is
                    ' inserted before it.
                    For Each TNSub As TreeNode In TNHeader.Nodes
                        If TNSub.Tag IsNot Nothing AndAlso TypeOf TNSub.Tag Is bServiceAreaData Then
                            Dim objSAData As bServiceAreaData = TNSub.Tag
                            Dim intSub As Integer = 0
                            Dim intNew As Integer = 0
                            ' Entries whose number, or a new number, does not parse as an integer
                            ' are passed over, so the new node is then appended at the end.
                            If Integer.TryParse(objSAData.SANumber, intSub) AndAlso Integer.TryParse(frm.Number, intNew) Then
                                If intNew < intSub Then
                                    objClosestSA = TNSub
                                    Exit For
                                End If
                            End If
                        End If
                    Next
                    'for each service area per beam, find the existing service area data node. if (new service area number < existing number) then insert before 
                    If objClosestSA Is Nothing Then
                        TNHeader.Nodes.Add(TNData)
                    Else
                        ' Inserting at the found node's index pushes it and all later nodes down
                        ' by one.
                        TNHeader.Nodes.Insert(objClosestSA.Index, TNData)
                    End If
                End If
                ' TNData reaches a TreeView only through node, so this assumes the beam node
                ' itself is in a tree.
                TNData.TreeView.SelectedNode = TNData
                TNData.EnsureVisible()
                Return True
            End If
        End Using
        ' Reached only when the dialog is not closed with OK; nothing has been added to the tree.
        Return False
    End Function
    ''' <summary>
    ''' Opens the beam dialog for the stored objNode, which is used in place of the node argument,
    ''' and applies the chosen direction and name on OK.
    ''' </summary>
    Private Function EditData(ByVal node As TreeNode) As Boolean
        Dim lstReturn As New List(Of String)
        ' Editing is offered only when the beam sits directly under a notice node, because that
        ' notice supplies the beam keys for the dialog.
        If objNode.Parent IsNot Nothing AndAlso objNode.Parent.Tag IsNot Nothing AndAlso TypeOf objNode.Parent.Tag Is bNoticeData Then
            lstReturn = CType(objNode.Parent.Tag, bNoticeData).RetrieveBeamKeys(objNode.Parent, objNode)
            Using frm As New frmAddBeam
                frm.Initialize(lstReturn, Me)
                ' On OK the node is refreshed, so both its text and its direction icon follow the
                ' edit.
                If frm.ShowDialog = DialogResult.OK Then
                    Direction = frm.Direction
                    Name = frm.BeamName
                    Me.UpdateNode(objNode)
                    Return True
                End If
            End Using
        End If
        Return False
    End Function
    ''' <summary>
    ''' Builds either a test point list (blnTP True) or a specific earth station list for this beam
    ''' and adds it under the beam node.
    ''' </summary>
    Private Function ConstructEarthStations(ByVal blnTP As Boolean) As Boolean
        Dim objDataSetNode As TreeNode = FindParentByType(objNode, GetType(bDataSetData))
        Dim objNoticeNode As TreeNode = FindParentByType(objNode, GetType(bNoticeData))
        ' A notice ancestor is required for its ID; the data set ancestor is optional and, when
        ' absent, Nothing is passed as the data source.
        If objNoticeNode IsNot Nothing Then
            Dim objNotice As bNoticeData = objNoticeNode.Tag
            Dim objData As OutputTreeObjects.DataSourceItem = Nothing
            If objDataSetNode IsNot Nothing Then
                objData = CType(objDataSetNode.Tag, bDataSetData).objDataSource
            End If
            Dim objES As bEarthStationList = Nothing
            If blnTP Then
                objES = ConstructEarthStationList(ParentForm(), "Test Points", Me.OrbitalLocation, objNotice.NoticeID,
                                                  Direction, Name, bEarthStationData.typES.TestPoint, Nothing, objData)
            Else
                objES = ConstructEarthStationList(ParentForm(), "Specific Earth Stations", Me.OrbitalLocation, objNotice.NoticeID,
                                                  Direction, Name, bEarthStationData.typES.Specific, Nothing, objData)
            End If
            ' A Nothing result means no list was built, and the tree is left unchanged.
            If objES IsNot Nothing Then
                Dim TN As TreeNode = objES.ToNode(cBeamDataViewer)
                Me.objNode.Nodes.Add(TN)
                Me.objNode.TreeView.SelectedNode = TN
                TN.EnsureVisible()
                Return True
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Reads name, latitude and longitude lines from a text or CSV file into a new specific earth
    ''' station list and adds it under the beam if at least one line parsed.
    ''' </summary>
    Private Function ConstructEarthStationsFromFile(ByVal blnTP As Boolean) As Boolean

        ' The list is created before the file dialog, but it only reaches the tree when the import
        ' yields at least one station.
        Dim objES As New bEarthStationList("Specific Earth Stations", bEarthStationData.typES.Specific, Me.OrbitalLocation)
        objES.ImageKey = "EARTHSTATION"

        Dim lst As New List(Of bEarthStationList.bEarthStationChild)

        Dim strFilename As String = ""
        ' Nothing happens when the user cancels the dialog: lst stays empty and the method returns
        ' False.
        If Main.OpenFileDialog(strFilename, Nothing, "Import Earth Stations From File", "Text or CSV File|*.txt;*.csv") Then
            Try
                Using objReader As New IO.StreamReader(strFilename)
                    Dim strContents As String = objReader.ReadToEnd
                    ' Each piece is trimmed below, so line-break characters left around a piece do
                    ' not affect parsing.
                    Dim lstLines As List(Of String) = strContents.Split(vbCrLf).ToList

                    Dim lngLine As Integer = 1
                    Dim lngErrors As Integer = 0
                    For Each line As String In lstLines
                        line = line.Trim
                        'ignore empty lines or lines starting with the apostraphe symbol
                        If line.Length Then
                            ' A line whose first character is an apostrophe is a comment and is
                            ' skipped without counting as an error.
                            If line.Substring(0, 1) <> "'" Then
                                'should be in the form 'name, lat, long
                                Dim lstVars As List(Of String) = line.Split(System.Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator).ToList
                                ' Extra fields after the third are ignored; fewer than three
                                ' counts the line as an error.
                                If lstVars.Count >= 3 Then
                                    Dim strName As String = lstVars(0)
                                    Dim strLat As String = lstVars(1)
                                    Dim strLong As String = lstVars(2)
                                    Dim y As Single = Nothing
                                    Dim x As Single = Nothing
                                    ' Parsing also uses the current culture. For "Site
                                    ' A,12.5,-3.25" with a comma separator, y = 12.5 (latitude)
                                    ' and x = -3.25 (longitude).
                                    If Single.TryParse(strLat, y) AndAlso Single.TryParse(strLong, x) Then
                                        ' The point is stored as (longitude, latitude), that is, x
                                        ' then y.
                                        lst.Add(New bEarthStationList.bEarthStationChild(strName, New PointF(x, y), objES, Nothing))
                                    Else
                                        lngErrors += 1
                                    End If
                                Else
                                    lngErrors += 1
                                End If
                            End If
                        End If
                        lngLine += 1
                    Next

                    ' Lines with errors are skipped, not fatal; the user is told how many there
                    ' were and the valid lines are still imported.
                    If lngErrors > 0 Then
                        Main.MessageBox(Nothing, "BeamDataObjects.ConstructEarthStationsFromFile.ErrorImporting", _
                                        "Errors Importing Specific Earth Stations From File", _
                                        frmMessage.enumMessage.typExclamation, _
                                        lngErrors.ToString & " line(s) were skipped in the import file due to errors." & vbCrLf & vbCrLf & _
                                        "Possible errors include: not including all required data items on a line, or incorrectly specifying the latitude/longitude value." _
                                    , frmMessage.enumButton.Button1, "OK", "", "", "", False)
                    End If
                End Using
            Catch ex As System.IO.IOException
                ' A read failure is reported, and any stations parsed before it are still added
                ' below.
                Main.MessageBox(Nothing, "BeamDataObjects.ConstructEarthStationsFromFile.IOException", "Error", _
                                frmMessage.enumMessage.typError, _
                                "The following error occurred: " & ex.Message _
                                , frmMessage.enumButton.Button1, "OK", "", "", "", False)
            End Try
        End If
        ' A nonzero count is treated as True, so an empty import adds no node.
        If lst.Count Then
            objES.Data.AddRange(lst)

            If objES IsNot Nothing Then
                Dim TN As TreeNode = objES.ToNode(cBeamDataViewer)
                Me.objNode.Nodes.Add(TN)
                Me.objNode.TreeView.SelectedNode = TN
                TN.EnsureVisible()
                Return True
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Adds a new AG/GSO header with one GSO data node under the beam, places the header after the
    ''' contour and service area headers, and selects the new data node.
    ''' </summary>
    Private Function AddAGGSONode(ByVal node As TreeNode) As TreeNode
        Dim objHeader As New bGSOHeader
        Dim TN As TreeNode = objHeader.ToNode(cBeamDataViewer)

        ' Unlike the contour and service area methods, this does not look for an existing GSO
        ' header; each call adds another header.
        If node.Nodes.Count = 0 Then
            node.Nodes.Add(TN)
        ElseIf node.Nodes.Count = 1 AndAlso TypeOf node.Nodes(0).Tag Is bLabelData Then
            node.Nodes.Clear()
            node.Nodes.Add(TN)
        Else
            'put the new GSO header after the last contour/service area diagram header node
            Dim TNContour As TreeNode = Nothing
            FindChildByType(node, GetType(bContourHeader), TNContour)
            Dim tnServiceArea As TreeNode = Nothing
            FindChildByType(node, GetType(bServiceAreaHeader), tnServiceArea)
            ' The position is after the service area header if there is one, else after the
            ' contour header, else at the top.
            If tnServiceArea Is Nothing Then
                If TNContour Is Nothing Then
                    node.Nodes.Insert(0, TN)
                Else
                    node.Nodes.Insert(TNContour.Index + 1, TN)
                End If
            Else
                node.Nodes.Insert(tnServiceArea.Index + 1, TN)
            End If
        End If

        'create a new GSO node
        Dim objGSO As New bGSOData(Nothing, OrbitalLocation, True)
        ' The new GSO data node is the one returned, not its header.
        Dim TN2 As TreeNode = objGSO.ToNode(cBeamDataViewer)
        'add GSO node
        TN.Nodes.Add(TN2)
        ' Needs node to be in a TreeView, because TN2.TreeView is used directly without a check.
        TN2.TreeView.SelectedNode = TN2
        TN2.EnsureVisible()
        Return TN2
    End Function
#End Region

#Region "Dispose"
    ''' <summary>
    ''' The menu and toolbar items are created lazily by ConstructMenu and ConstructToolBar and are
    ''' released in DisposeIBeamDataViewer.
    ''' </summary>
    <NonSerialized()> Private objMenu As ContextMenuStrip = Nothing 'Contains the menu actions for this node
    <NonSerialized()> Private mnuAddCO As ToolStripMenuItem = Nothing
    <NonSerialized()> Private mnuAddX As ToolStripMenuItem = Nothing
    <NonSerialized()> Private mnuAddSA As ToolStripMenuItem = Nothing
    <NonSerialized()> Private mnuAddGSO As ToolStripMenuItem = Nothing
    <NonSerialized()> Private mnuClear As ToolStripMenuItem = Nothing
    <NonSerialized()> Private mnuEditBeam As ToolStripMenuItem = Nothing
    <NonSerialized()> Private mnuImportES As ToolStripMenuItem = Nothing
    <NonSerialized()> Private mnuImportSpecific As ToolStripMenuItem = Nothing
    <NonSerialized()> Private mnuImportSpecificFromFile As ToolStripMenuItem = Nothing
    <NonSerialized()> Private mnuImportTP As ToolStripMenuItem = Nothing
    <NonSerialized()> Private mnuExportGIMS As ToolStripMenuItem = Nothing
    <NonSerialized()> Private mnuRemove As ToolStripMenuItem = Nothing
    <NonSerialized()> Private objToolBar As ToolStrip = Nothing 'contains the actions for this node
    <NonSerialized()> Private toolAddCO As ToolStripButton = Nothing
    <NonSerialized()> Private toolAddX As ToolStripButton = Nothing
    <NonSerialized()> Private toolAddSA As ToolStripButton = Nothing
    <NonSerialized()> Private toolAddGSO As ToolStripButton = Nothing
    <NonSerialized()> Private toolClear As ToolStripButton = Nothing
    <NonSerialized()> Private toolEditBeam As ToolStripButton = Nothing
    <NonSerialized()> Private toolImportES As ToolStripDropDownButton = Nothing
    <NonSerialized()> Private toolImportSpecific As ToolStripMenuItem
    <NonSerialized()> Private toolImportSpecificFromFile As ToolStripMenuItem
    <NonSerialized()> Private toolImportTP As ToolStripMenuItem = Nothing
    <NonSerialized()> Private toolExportGIMS As ToolStripButton = Nothing
    <NonSerialized()> Private toolRemove As ToolStripButton = Nothing
    ''' <summary>
    ''' Releases the menu, the toolbar and their items when they have been created; fields that are
    ''' still Nothing are skipped.
    ''' </summary>
    Public Sub DisposeIBeamDataViewer() Implements ctrlBeamDataViewer.IBeamDataViewer.DisposeIBeamDataViewer
        If objMenu IsNot Nothing Then objMenu.Dispose()
        If mnuAddCO IsNot Nothing Then mnuAddCO.Dispose()
        If mnuAddX IsNot Nothing Then mnuAddX.Dispose()
        If mnuAddSA IsNot Nothing Then mnuAddSA.Dispose()
        If mnuAddGSO IsNot Nothing Then mnuAddGSO.Dispose()
        If mnuClear IsNot Nothing Then mnuClear.Dispose()
        If mnuEditBeam IsNot Nothing Then mnuEditBeam.Dispose()
        If mnuImportES IsNot Nothing Then mnuImportES.Dispose()
        If mnuImportSpecific IsNot Nothing Then mnuImportSpecific.Dispose()
        If mnuImportTP IsNot Nothing Then mnuImportTP.Dispose()
        If mnuExportGIMS IsNot Nothing Then mnuExportGIMS.Dispose()
        If mnuRemove IsNot Nothing Then mnuRemove.Dispose()
        If objToolBar IsNot Nothing Then objToolBar.Dispose()
        If toolAddCO IsNot Nothing Then toolAddCO.Dispose()
        If toolAddX IsNot Nothing Then toolAddX.Dispose()
        If toolAddSA IsNot Nothing Then toolAddSA.Dispose()
        If toolAddGSO IsNot Nothing Then toolAddGSO.Dispose()
        If toolClear IsNot Nothing Then toolClear.Dispose()
        If toolEditBeam IsNot Nothing Then toolEditBeam.Dispose()
        If toolImportES IsNot Nothing Then toolImportES.Dispose()
        If toolImportSpecific IsNot Nothing Then toolImportSpecific.Dispose()
        If toolImportTP IsNot Nothing Then toolImportTP.Dispose()
        If toolExportGIMS IsNot Nothing Then toolExportGIMS.Dispose()
        If toolRemove IsNot Nothing Then toolRemove.Dispose()
    End Sub
#End Region

#Region "IDiagramData implementations"
    ''' <summary>
    ''' Beam nodes cannot be renamed in place; the name changes only through the Edit Beam dialog.
    ''' </summary>
    Public Function AllowNodeLabelEdit() As Boolean Implements ctrlBeamDataViewer.IBeamDataViewer.AllowNodeLabelEdit
        Return False
    End Function
    ''' <summary>
    ''' Returning True asks the viewer to look at this node's children for diagrams, because the
    ''' beam itself supplies none (ToBeamDiagram and ToAGGSODiagram return Nothing).
    ''' </summary>
    Public Function CheckChildrenForDiagrams() As Boolean Implements ctrlBeamDataViewer.IBeamDataViewer.CheckChildrenForDiagrams
        Return True
    End Function
    Public Function IsError(ByRef strErrorText As String, ByRef strButtonText As String, ByRef imgButton As Image) As Boolean Implements ctrlBeamDataViewer.IBeamDataViewer.IsError
        Return False
    End Function
    Public Sub ErrorButton(ByVal sender As ctrlBeamDataViewer, ByVal node As TreeNode) Implements ctrlBeamDataViewer.IBeamDataViewer.ErrorButton
        'return nothing
    End Sub
    ''' <summary>
    ''' OrbitalLocation is always set, so this never returns a null value.
    ''' </summary>
    Public Function OrbitalPosition() As Single? Implements ctrlBeamDataViewer.IBeamDataViewer.OrbitalPosition
        Return OrbitalLocation
    End Function
    Public Function ToAGGSODiagram(ByVal sender As ctrlBeamDataViewer, ByVal node As TreeNode) As ctrlAGGSOViewer.Diagram Implements ctrlBeamDataViewer.IBeamDataViewer.ToAGGSODiagram
        Return Nothing
    End Function
    Public Function ToBeamDiagram(ByVal sender As ctrlBeamDataViewer, ByVal node As TreeNode) As ctrlBeamViewer.Diagram Implements ctrlBeamDataViewer.IBeamDataViewer.ToBeamDiagram
        Return Nothing
    End Function
    ''' <summary>
    ''' Builds the menu on first use and refreshes item Enabled states on every call, so the states
    ''' match the tree at that moment.
    ''' </summary>
    Public Function ToContextMenu() As System.Windows.Forms.ContextMenuStrip Implements ctrlBeamDataViewer.IBeamDataViewer.ToContextMenu
        ConstructMenu()
        Return objMenu
    End Function
    ''' <summary>
    ''' Same pattern as ToContextMenu: built once, with its Enabled states refreshed on every
    ''' request.
    ''' </summary>
    Public Function ToToolBar() As System.Windows.Forms.ToolStrip Implements ctrlBeamDataViewer.IBeamDataViewer.ToToolBar
        ConstructToolBar()
        Return objToolBar
    End Function
    ''' <summary>
    ''' Re-attaches this object to a node and viewer, which is needed after deserialization or
    ''' cloning because those references are not serialized.
    ''' </summary>
    Public Sub SetNode(ByVal parent As ctrlBeamDataViewer, ByVal node As TreeNode) Implements ctrlBeamDataViewer.IBeamDataViewer.SetNode
        cBeamDataViewer = parent
        objNode = node
    End Sub
    ''' <summary>
    ''' The clone gets new node, viewer and UI fields, and AllowEdit and AllowRemove go back to
    ''' True.
    ''' </summary>
    Public Function Clone() As ctrlBeamDataViewer.IBeamDataViewer Implements ctrlBeamDataViewer.IBeamDataViewer.Clone
        ' The flag is inverted here and inverted again by the constructor, so the clone keeps the
        ' same retrieve flag as the original.
        Return New bBeamData(Name, Direction, OrbitalLocation, Not (blnNeedToRetrieveData))
    End Function
    Public Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
        Return Me.Clone
    End Function
    ''' <summary>
    ''' The beam just takes the new position and always stays in the tree; child objects keep their
    ''' own positions.
    ''' </summary>
    Public Sub MoveOrbitalLocation(ByVal node As TreeNode, ByVal oldSatPos As Single, ByVal newSatPos As Single, ByRef blnRemove As Boolean) Implements ctrlBeamDataViewer.IBeamDataViewer.MoveOrbitalLocation
        OrbitalLocation = newSatPos
        blnRemove = False
    End Sub
    Public Function MoveOrbitalLocationMessage(ByVal node As TreeNode) As ctrlMessageList.Item Implements ctrlBeamDataViewer.IBeamDataViewer.MoveOrbitalLocationMessage
        Return Nothing
    End Function
#End Region

#Region "menus & toolbars"
    ''' <summary>
    ''' Add buttons are enabled only while their diagram type is missing under the beam; Export
    ''' needs a live GIMS link and a notice parent whose own parent is a data set.
    ''' </summary>
    Private Sub UpdateToolBarItems()
        toolEditBeam.Enabled = AllowEdit
        ' The contour checks search the whole subtree, so a contour anywhere below the beam
        ' disables its button.
        toolAddCO.Enabled = FindContourDataNode(objNode, True) Is Nothing
        toolAddX.Enabled = FindContourDataNode(objNode, False) Is Nothing
        Dim objGSONode As TreeNode = Nothing
        ' GSO data is looked for with FindChildByType, not with the recursive contour search.
        FindChildByType(objNode, GetType(bGSOData), objGSONode)
        toolAddGSO.Enabled = objGSONode Is Nothing
        ' The checks run in order and stop at the first failure, so the Parent and Tag
        ' dereferences are reached only when the earlier parts hold.
        toolExportGIMS.Enabled = ITU_GIMS IsNot Nothing _
                AndAlso objNode IsNot Nothing _
                AndAlso objNode.Parent IsNot Nothing _
                AndAlso objNode.Parent.Tag IsNot Nothing _
                AndAlso TypeOf objNode.Parent.Tag Is bNoticeData _
                AndAlso objNode.Parent.Parent IsNot Nothing _
                AndAlso objNode.Parent.Parent.Tag IsNot Nothing _
                AndAlso TypeOf objNode.Parent.Parent.Tag Is bDataSetData
        toolRemove.Enabled = AllowRemove
    End Sub
    ''' <summary>
    ''' Mirrors UpdateToolBarItems for the context menu, with the same rules for each item.
    ''' </summary>
    Private Sub UpdateContextMenuItems()
        mnuEditBeam.Enabled = AllowEdit
        mnuAddCO.Enabled = FindContourDataNode(objNode, True) Is Nothing
        mnuAddX.Enabled = FindContourDataNode(objNode, False) Is Nothing
        Dim objGSONode As TreeNode = Nothing
        FindChildByType(objNode, GetType(bGSOData), objGSONode)
        mnuAddGSO.Enabled = objGSONode Is Nothing
        mnuExportGIMS.Enabled = ITU_GIMS IsNot Nothing _
                AndAlso objNode IsNot Nothing _
                AndAlso objNode.Parent IsNot Nothing _
                AndAlso objNode.Parent.Tag IsNot Nothing _
                AndAlso TypeOf objNode.Parent.Tag Is bNoticeData _
                AndAlso objNode.Parent.Parent IsNot Nothing _
                AndAlso objNode.Parent.Parent.Tag IsNot Nothing _
                AndAlso TypeOf objNode.Parent.Parent.Tag Is bDataSetData
        mnuRemove.Enabled = AllowRemove
    End Sub
    ''' <summary>
    ''' Builds the context menu once; every item routes its click to mnu_Click, which dispatches by
    ''' item Name.
    ''' </summary>
    Private Sub ConstructMenu()
        ' Because the menu is reused after the first call, only the Enabled states refresh on
        ' later calls.
        If objMenu Is Nothing Then
            objMenu = New ContextMenuStrip
            mnuAddCO = New ToolStripMenuItem
            ' The Name strings set here are the keys mnu_Click uses in its Select Case, so they
            ' must stay unique within the menu.
            With mnuAddCO
                .Name = "mnuAddCO"
                .Text = "Add Co-Polar Gain Contour Diagram"
                .Image = My.Resources.add_co
                AddHandler .Click, AddressOf mnu_Click
            End With
            objMenu.Items.Add(mnuAddCO)
            mnuAddX = New ToolStripMenuItem
            With mnuAddX
                .Name = "mnuAddX"
                .Text = "Add Cross-Polar Gain Contour Diagram"
                .Image = My.Resources.add_x
                AddHandler .Click, AddressOf mnu_Click
            End With
            objMenu.Items.Add(mnuAddX)
            mnuAddSA = New ToolStripMenuItem
            With mnuAddSA
                .Name = "mnuAddSA"
                .Text = "Add Service Area Diagram"
                .Image = My.Resources.add_sa
                AddHandler .Click, AddressOf mnu_Click
            End With
            objMenu.Items.Add(mnuAddSA)
            mnuAddGSO = New ToolStripMenuItem
            With mnuAddGSO
                .Name = "mnuAddGSO"
                .Text = "Add AG/GSO Diagram"
                .Image = My.Resources.add_gso
                AddHandler .Click, AddressOf mnu_Click
            End With
            objMenu.Items.Add(mnuAddGSO)
            mnuClear = New ToolStripMenuItem
            With mnuClear
                .Name = "mnuClear"
                .Text = "Clear Diagrams"
                .Image = My.Resources.clear
                AddHandler .Click, AddressOf mnu_Click
            End With
            objMenu.Items.Add(mnuClear)
            objMenu.Items.Add(New ToolStripSeparator)
            mnuEditBeam = New ToolStripMenuItem
            With mnuEditBeam
                .Name = "mnuEditBeam"
                .Text = "Edit Beam Data"
                .Image = My.Resources.globe
                AddHandler .Click, AddressOf mnu_Click
            End With
            objMenu.Items.Add(mnuEditBeam)
            objMenu.Items.Add(New ToolStripSeparator)
            mnuImportES = New System.Windows.Forms.ToolStripMenuItem
            With mnuImportES
                .Name = "mnuImportES"
                .Text = "Import Earth Station Locations"
                .Image = My.Resources.es_antenna
                AddHandler .Click, AddressOf mnu_Click
            End With
            objMenu.Items.Add(mnuImportES)
            mnuImportSpecific = New ToolStripMenuItem
            With mnuImportSpecific
                .Name = "mnuImportSpecific"
                .Text = "Specific Earth Stations"
                .Image = My.Resources.es_antenna
                AddHandler .Click, AddressOf mnu_Click
            End With
            mnuImportES.DropDownItems.Add(mnuImportSpecific)
            mnuImportSpecificFromFile = New ToolStripMenuItem
            With mnuImportSpecificFromFile
                .Name = "mnuImportSpecificFromFile"
                .Text = "Specific Earth Stations (From File)"
                .Image = My.Resources.es_antenna
                AddHandler .Click, AddressOf mnu_Click
            End With
            mnuImportES.DropDownItems.Add(mnuImportSpecificFromFile)
            mnuImportTP = New ToolStripMenuItem
            With mnuImportTP
                .Name = "mnuImportTP"
                .Text = "Test Points"
                .Image = My.Resources.test_points
                AddHandler .Click, AddressOf mnu_Click
            End With
            mnuImportES.DropDownItems.Add(mnuImportTP)
            objMenu.Items.Add(New ToolStripSeparator)
            mnuExportGIMS = New ToolStripMenuItem
            With mnuExportGIMS
                .Name = "mnuExportGIMS"
                .Text = "Export to GIMS DB"
                .Image = My.Resources.database_export
                AddHandler .Click, AddressOf mnu_Click
            End With
            objMenu.Items.Add(mnuExportGIMS)
            objMenu.Items.Add(New ToolStripSeparator)
            mnuRemove = New ToolStripMenuItem
            With mnuRemove
                .Name = "mnuRemove"
                .Text = "Remove"
                .Image = My.Resources.delete5
                AddHandler .Click, AddressOf mnu_Click
            End With
            objMenu.Items.Add(mnuRemove)
        End If
        ' Runs on every call, including the first, so a new menu starts with correct Enabled
        ' states.
        UpdateContextMenuItems()
    End Sub
    ''' <summary>
    ''' Builds the toolbar once; buttons and drop-down items all route their clicks to tool_Click,
    ''' which dispatches by Name.
    ''' </summary>
    Private Sub ConstructToolBar()
        If objToolBar Is Nothing Then
            objToolBar = New ToolStrip
            objToolBar.GripStyle = ToolStripGripStyle.Hidden
            toolAddCO = New ToolStripButton
            With toolAddCO
                .Name = "toolAddCO"
                .Text = "Add Co-Polar Gain Contour Diagram"
                .DisplayStyle = ToolStripItemDisplayStyle.Image
                .Image = My.Resources.add_co
                AddHandler .Click, AddressOf tool_Click
            End With
            objToolBar.Items.Add(toolAddCO)
            toolAddX = New ToolStripButton
            With toolAddX
                .Name = "toolAddX"
                .Text = "Add Cross-Polar Gain Contour Diagram"
                .DisplayStyle = ToolStripItemDisplayStyle.Image
                .Image = My.Resources.add_x
                AddHandler .Click, AddressOf tool_Click
            End With
            objToolBar.Items.Add(toolAddX)
            toolAddSA = New ToolStripButton
            With toolAddSA
                .Name = "toolAddSA"
                .Text = "Add Service Area Diagram"
                .DisplayStyle = ToolStripItemDisplayStyle.Image
                .Image = My.Resources.add_sa
                AddHandler .Click, AddressOf tool_Click
            End With
            objToolBar.Items.Add(toolAddSA)
            toolAddGSO = New ToolStripButton
            With toolAddGSO
                .Name = "toolAddGSO"
                .Text = "Add AG/GSO Diagram"
                .DisplayStyle = ToolStripItemDisplayStyle.Image
                .Image = My.Resources.add_gso
                AddHandler .Click, AddressOf tool_Click
            End With
            objToolBar.Items.Add(toolAddGSO)
            toolClear = New ToolStripButton
            With toolClear
                .Name = "toolClear"
                .Text = "Clear Diagrams"
                .DisplayStyle = ToolStripItemDisplayStyle.Image
                .Image = My.Resources.clear
                AddHandler .Click, AddressOf tool_Click
            End With
            objToolBar.Items.Add(toolClear)
            objToolBar.Items.Add(New ToolStripSeparator)
            toolEditBeam = New ToolStripButton
            With toolEditBeam
                .Name = "toolEditBeam"
                .Text = "Edit Beam Data"
                .DisplayStyle = ToolStripItemDisplayStyle.Image
                .Image = My.Resources.edit2
                AddHandler .Click, AddressOf tool_Click
            End With
            objToolBar.Items.Add(toolEditBeam)
            objToolBar.Items.Add(New ToolStripSeparator)
            ' The drop-down button matches neither branch of tool_Click, so clicking it only opens
            ' its three items.
            toolImportES = New ToolStripDropDownButton
            With toolImportES
                .Name = "toolImportES"
                .Text = "Import Earth Station Locations"
                .DisplayStyle = ToolStripItemDisplayStyle.Image
                .Image = My.Resources.es_antenna
                AddHandler .Click, AddressOf tool_Click
            End With
            objToolBar.Items.Add(toolImportES)
            toolImportSpecific = New ToolStripMenuItem
            With toolImportSpecific
                ' These drop-down items share their Name strings with the matching menu items, so
                ' mnu_Click and tool_Click compare the same keys.
                .Name = "mnuImportSpecific"
                .Text = "Specific Earth Stations"
                .Image = My.Resources.es_antenna
                AddHandler .Click, AddressOf tool_Click
            End With
            toolImportES.DropDownItems.Add(toolImportSpecific)
            toolImportSpecificFromFile = New ToolStripMenuItem
            With toolImportSpecificFromFile
                .Name = "mnuImportSpecificFromFile"
                .Text = "Specific Earth Stations (From File)"
                .Image = My.Resources.es_antenna
                AddHandler .Click, AddressOf tool_Click
            End With
            toolImportES.DropDownItems.Add(toolImportSpecificFromFile)
            toolImportTP = New ToolStripMenuItem
            With toolImportTP
                .Name = "mnuImportTP"
                .Text = "Test Points"
                .Image = My.Resources.test_points
                AddHandler .Click, AddressOf tool_Click
            End With
            toolImportES.DropDownItems.Add(toolImportTP)
            objToolBar.Items.Add(New ToolStripSeparator)
            toolExportGIMS = New ToolStripButton
            With toolExportGIMS
                .Name = "toolExportGIMS"
                .Text = "Export to GIMS DB"
                .DisplayStyle = ToolStripItemDisplayStyle.Image
                .Image = My.Resources.database_export
                AddHandler .Click, AddressOf tool_Click
            End With
            objToolBar.Items.Add(toolExportGIMS)
            objToolBar.Items.Add(New ToolStripSeparator)
            toolRemove = New ToolStripButton
            With toolRemove
                .Name = "toolRemove"
                .Text = "Remove"
                .DisplayStyle = ToolStripItemDisplayStyle.Image
                .Image = My.Resources.delete5
                AddHandler .Click, AddressOf tool_Click
            End With
            objToolBar.Items.Add(toolRemove)
        End If
        UpdateToolBarItems()
    End Sub
    ''' <summary>
    ''' Carries out every action by the Name of the clicked item; buttons and drop-down menu items
    ''' are handled in separate branches because their types differ.
    ''' </summary>
    Private Sub tool_Click(ByVal sender As Object, ByVal e As EventArgs)
        If TypeOf sender Is ToolStripButton Then
            ' Each case compares against the toolbar fields, so the toolbar must already have been
            ' built by ConstructToolBar.
            Select Case CType(sender, ToolStripButton).Name
                Case toolAddCO.Name
                    AddContourCONode(objNode)
                Case toolAddX.Name
                    AddContourXNode(objNode)
                Case toolAddSA.Name
                    AddServiceAreaNode(objNode)
                Case toolAddGSO.Name
                    AddAGGSONode(objNode)
                Case toolClear.Name
                    ' Clearing replaces all diagrams and earth station lists under the beam with a
                    ' single label, then re-enables the add buttons whose diagrams are gone.
                    objNode.Nodes.Clear()
                    Dim objData As New bLabelData("No beam data found", "NODATA")
                    Dim TN As TreeNode = objData.ToNode
                    objNode.Nodes.Add(TN)
                    UpdateToolBarItems()
                Case toolEditBeam.Name
                    EditData(objNode)
                Case toolExportGIMS.Name
                    ExportToGIMSDB(ParentForm, objNode)
                Case toolRemove.Name
                    ' Removes the beam node from its parent; this object is not disposed here.
                    objNode.Remove()
            End Select
        ElseIf TypeOf sender Is ToolStripMenuItem Then
            ' Import actions refresh the viewer display only when something was actually added.
            Select Case CType(sender, ToolStripMenuItem).Name
                Case toolImportSpecific.Name
                    ' A False result means nothing was added, so no refresh is needed.
                    If ConstructEarthStations(False) Then cBeamDataViewer.RefreshDisplay(False)
                Case toolImportSpecificFromFile.Name
                    If ConstructEarthStationsFromFile(False) Then cBeamDataViewer.RefreshDisplay(False)
                Case toolImportTP.Name
                    If ConstructEarthStations(True) Then cBeamDataViewer.RefreshDisplay(False)
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Each menu item forwards to tool_Click with its toolbar counterpart, so both paths share one
    ''' set of actions, which depends on the toolbar items already existing.
    ''' </summary>
    Private Sub mnu_Click(ByVal sender As Object, ByVal e As EventArgs)
        If TypeOf sender Is ToolStripMenuItem Then
            ' Name values are unique across these items, so each case matches exactly one menu
            ' item.
            Select Case CType(sender, ToolStripMenuItem).Name
                Case mnuAddCO.Name
                    tool_Click(toolAddCO, Nothing)
                Case mnuAddX.Name
                    tool_Click(toolAddX, Nothing)
                Case mnuAddSA.Name
                    tool_Click(toolAddSA, Nothing)
                Case mnuAddGSO.Name
                    tool_Click(toolAddGSO, Nothing)
                Case mnuClear.Name
                    tool_Click(toolClear, Nothing)
                Case mnuEditBeam.Name
                    tool_Click(toolEditBeam, Nothing)
                Case mnuImportSpecific.Name
                    tool_Click(toolImportSpecific, Nothing)
                Case mnuImportSpecificFromFile.Name
                    tool_Click(toolImportSpecificFromFile, Nothing)
                Case mnuImportTP.Name
                    tool_Click(toolImportTP, Nothing)
                Case mnuExportGIMS.Name
                    tool_Click(toolExportGIMS, Nothing)
                Case mnuRemove.Name
                    tool_Click(toolRemove, Nothing)
            End Select
        End If
    End Sub
#End Region

#Region "IDisposable Support"
    ''' <summary>
    ''' Set after the first Dispose call so that later calls do nothing.
    ''' </summary>
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' UI objects are disposed only on an explicit Dispose call (disposing True), not from a
        ' finalizer path.
        If Not Me.disposedValue Then
            If disposing Then
                Me.DisposeIBeamDataViewer()
            End If
        End If
        ' Set even when disposing is False, so a later explicit Dispose will not release the UI
        ' items.
        Me.disposedValue = True
    End Sub

    ''' <summary>
    ''' There is no finalizer here; SuppressFinalize follows the standard IDisposable pattern for
    ''' derived types.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
End Namespace
