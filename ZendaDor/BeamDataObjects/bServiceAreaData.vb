Imports ZendaDor.ServiceArea_SpaceStation

Namespace BeamDataObjects
''' <summary>
''' One space station service area in the beam data tree and on the beam plot; the sibling of
''' bContourData. The area is held as Simple, Custom or GIMS data and type says which one SA returns.
''' The viewer, node and menu fields are not serialized.
''' </summary>
<Serializable()>
Public Class bServiceAreaData
    Implements ctrlBeamDataViewer.IBeamDataViewer, ctrlBeamViewer.IBeamViewer, ICloneable, IDisposable

    ''' <summary>
    ''' type selects which one of dSimple, dCustom and dGIMS is live. SA, ToString, ToCustom and
    ''' MoveOrbitalLocationMessage all switch on it.
    ''' </summary>
    Public Enum typSA
        NoData
        Custom
        GIMS
        Simple
    End Enum

    Public DiagramName As String = ""
    ''' <summary>
    ''' The colour and width defaults are read from the options when the object is created, so later
    ''' option changes do not reach existing objects.
    ''' </summary>
    Public DiagramColor As Drawing.Color = ZendaDor.Options.Options.BeamServiceAreaIncColor
    Public DiagramWidth As Single = ZendaDor.Options.Options.BeamServiceAreaIncWidth
    ''' <summary>
    ''' type starts as NoData. A parameterless object therefore shows "(No Data)" and SA gives
    ''' Nothing until the fields are set, for example by UpdateMe.
    ''' </summary>
    Public type As typSA = typSA.NoData
    Public OrbitalLocation As Single = 0
    Public SAName As String = "SA"
    Public SANumber As String = "1"
    Public blnCoPolar As Boolean = True
    Public dSimple As ServiceArea_SpaceStation.Simple = Nothing
    Public dCustom As ServiceArea_SpaceStation.Custom = Nothing
    Public dGIMS As ServiceArea_SpaceStation.GIMS = Nothing
    ''' <summary>
    ''' AllowRemove decides whether ToContextMenu offers a menu at all. The two flags above it are
    ''' carried over by Clone.
    ''' </summary>
    Public blnCustomEditable As Boolean = True
    Public AllowUndoRedo As Boolean = True
    Public AllowRemove As Boolean = True

    ''' <summary>
    ''' These references are set by ToNode or SetNode. Being NonSerialized, they are Nothing after
    ''' deserialization until one of those runs again, and until then UpdateMe and a Remove click
    ''' leave the tree untouched.
    ''' </summary>
    <NonSerialized()> Private cBeamDataViewer As ctrlBeamDataViewer
    <NonSerialized()> Private objNode As TreeNode = Nothing
    <NonSerialized()> Private objMenu As ContextMenuStrip = Nothing
    <NonSerialized()> Private mnuRemove As ToolStripMenuItem = Nothing

    ''' <summary>
    ''' The parameterless constructor leaves every field at its initializer, giving a NoData area
    ''' named "SA" with number "1". Clone starts from this state.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' sa may be Nothing, which gives a NoData service area that still carries its position, name
    ''' and number.
    ''' </summary>
    Public Sub New(ByVal sa As interfaceSpaceStationSA, ByVal orbitalLocation As Single, ByVal SAName As String, ByVal SANumber As String, ByVal blnCoPolar As Boolean)
        Me.OrbitalLocation = orbitalLocation
        Me.SAName = SAName
        Me.SANumber = SANumber
        Me.blnCoPolar = blnCoPolar
        ' SetSA picks type from the runtime class of sa. Nothing, or an object of any other class,
        ' leaves type as NoData.
        SetSA(sa)
    End Sub

    ''' <summary>
    ''' The service area data of the current type, or Nothing for NoData.
    ''' </summary>
    Public ReadOnly Property SA As interfaceSpaceStationSA
        Get
            Select Case type
                Case typSA.Custom : Return dCustom
                Case typSA.GIMS : Return dGIMS
                Case typSA.Simple : Return dSimple
                Case Else : Return Nothing
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Only the field matching the new type is assigned. The fields of the other types keep
    ''' whatever objects they held, but SA and ToString ignore them because they switch on type.
    ''' With an unrecognised or Nothing argument, only type changes, to NoData.
    ''' </summary>
    Private Sub SetSA(ByVal sa As interfaceSpaceStationSA)
        If TypeOf sa Is ServiceArea_SpaceStation.Custom Then
            type = typSA.Custom : dCustom = sa
        ElseIf TypeOf sa Is ServiceArea_SpaceStation.GIMS Then
            type = typSA.GIMS : dGIMS = sa
        ElseIf TypeOf sa Is ServiceArea_SpaceStation.Simple Then
            type = typSA.Simple : dSimple = sa
        Else
            type = typSA.NoData
        End If
    End Sub

    ''' <summary>
    ''' Takes the data, position, polarisation, name and number of obj. Colour, width and the edit
    ''' and remove flags stay as they are.
    ''' </summary>
    Public Sub UpdateMe(ByVal obj As bServiceAreaData)
        ' Unlike Clone, which calls Clone on each data object, this assigns the data fields of obj
        ' directly. The inactive data fields are taken over too.
        With obj
            Me.type = .type
            Me.OrbitalLocation = .OrbitalLocation
            Me.blnCoPolar = .blnCoPolar
            Me.SAName = .SAName
            Me.SANumber = .SANumber
            Me.dSimple = .dSimple
            Me.dCustom = .dCustom
            Me.dGIMS = .dGIMS
        End With
        ' This refreshes the label and keys of the recorded tree node. Before ToNode or SetNode
        ' has run, objNode is Nothing and this step does nothing.
        UpdateNode(objNode)
    End Sub

    Public Overrides Function ToString() As String
        ' Example: SANumber "2", SAName "Europe" and type GIMS give "2 - Europe (GIMS)".
        Dim strText As String = SANumber & " - " & SAName
        Select Case type
            Case typSA.Custom : strText &= " (Custom)"
            Case typSA.GIMS : strText &= " (GIMS)"
            Case typSA.Simple : strText &= " (Simple)"
            Case Else : strText &= " (No Data)"
        End Select
        Return strText
    End Function

    ''' <summary>
    ''' Both the node and the sender are recorded, so that a later Remove click can delete this node
    ''' and refresh that viewer.
    ''' </summary>
    Public Function ToNode(ByVal sender As ctrlBeamDataViewer) As TreeNode
        Dim node As New TreeNode(ToString())
        UpdateNode(node)
        objNode = node
        cBeamDataViewer = sender
        Return node
    End Function

    ''' <summary>
    ''' obj is ByRef but never reassigned, so the same node is returned, or Nothing when Nothing is
    ''' passed. Its Tag is set to this object, linking the node back to it.
    ''' </summary>
    Public Function UpdateNode(ByRef obj As TreeNode) As TreeNode
        If obj IsNot Nothing Then
            obj.Text = ToString()
            obj.ImageKey = ToImageKey()
            obj.SelectedImageKey = ToImageKey()
            obj.Tag = Me
        End If
        Return obj
    End Function

    Private Function ToImageKey() As String Implements ctrlBeamViewer.IBeamViewer.ToImageKey
        Return "SERVICEAREA"
    End Function

    ''' <summary>
    ''' The area as Custom data for drawing; Simple and GIMS data are converted. Nothing when there
    ''' is no data or the conversion fails.
    ''' </summary>
    Private Function ToCustom() As ServiceArea_SpaceStation.Custom
        ' Any conversion message written to strError goes no further than this method. For Custom,
        ' dCustom itself is returned. Simple data is converted using SAName and SANumber.
        Dim strError As String = ""
        Select Case type
            Case typSA.Custom : Return dCustom
            ' When the GIMS or Simple data field is Nothing, its Case does not return, and control
            ' reaches the final Return Nothing.
            Case typSA.GIMS : If dGIMS IsNot Nothing Then Return dGIMS.ToCustom(strError)
            Case typSA.Simple : If dSimple IsNot Nothing Then Return dSimple.ToCustom(SAName, SANumber, strError)
        End Select
        Return Nothing
    End Function

#Region "IBeamDataViewer"
    Public Sub SetNode(ByVal parent As ctrlBeamDataViewer, ByVal node As TreeNode) Implements ctrlBeamDataViewer.IBeamDataViewer.SetNode
        cBeamDataViewer = parent
        objNode = node
    End Sub

    ''' <summary>
    ''' strButtonText is always cleared and imgButton is never assigned. strErrorText is written
    ''' only when True is returned.
    ''' </summary>
    Public Function IsError(ByRef strErrorText As String, ByRef strButtonText As String, ByRef imgButton As Image) As Boolean Implements ctrlBeamDataViewer.IBeamDataViewer.IsError
        strButtonText = ""
        If SA Is Nothing Then
            strErrorText = "No service area data found."
            Return True
        End If
        ' Test returns text that is read as an error message; an empty string means the data is
        ' usable.
        Dim str As String = SA.Test()
        If str <> "" Then
            strErrorText = "Unable to retrieve the service area data, the following error occured: " & str
            Return True
        End If
        Return False
    End Function

    Public Sub ErrorButton(ByVal sender As ctrlBeamDataViewer, ByVal node As TreeNode) Implements ctrlBeamDataViewer.IBeamDataViewer.ErrorButton
    End Sub

    Public Function ToBeamDiagram(ByVal sender As ctrlBeamDataViewer, ByVal node As TreeNode) As ctrlBeamViewer.Diagram Implements ctrlBeamDataViewer.IBeamDataViewer.ToBeamDiagram
        Dim strName As String = DiagramName
        ' An empty DiagramName falls back to ToString. With the defaults and Simple data this
        ' gives "1 - SA (Simple)".
        If strName = "" Then strName = ToString()
        Return New ctrlBeamViewer.Diagram(strName, Me, DiagramColor, DiagramWidth)
    End Function

    Public Function ToAGGSODiagram(ByVal sender As ctrlBeamDataViewer, ByVal node As TreeNode) As ctrlAGGSOViewer.Diagram Implements ctrlBeamDataViewer.IBeamDataViewer.ToAGGSODiagram
        Return Nothing
    End Function

    Public Function OrbitalPosition() As Single? Implements ctrlBeamDataViewer.IBeamDataViewer.OrbitalPosition, ctrlBeamViewer.IBeamViewer.OrbitalPosition
        ' This always returns a value and never Nothing, since OrbitalLocation is a plain Single
        ' that defaults to 0.
        Return OrbitalLocation
    End Function

    Public Function CheckChildrenForDiagrams() As Boolean Implements ctrlBeamDataViewer.IBeamDataViewer.CheckChildrenForDiagrams
        Return False
    End Function

    Public Function AllowNodeLabelEdit() As Boolean Implements ctrlBeamDataViewer.IBeamDataViewer.AllowNodeLabelEdit
        Return False
    End Function

    ''' <summary>
    ''' The only action is Remove, offered while AllowRemove is set.
    ''' </summary>
    Public Function ToContextMenu() As ContextMenuStrip Implements ctrlBeamDataViewer.IBeamDataViewer.ToContextMenu
        ' When AllowRemove is False, no menu is returned, but a menu built earlier is kept and
        ' returned again once the flag is set.
        If Not AllowRemove Then Return Nothing
        ' The menu and its item are built once and reused on later calls. After
        ' DisposeIBeamDataViewer resets the fields, the next call builds a fresh pair.
        If objMenu Is Nothing Then
            objMenu = New ContextMenuStrip
            mnuRemove = New ToolStripMenuItem With {.Name = "mnuRemove", .Text = "Remove", .Image = My.Resources.delete5}
            AddHandler mnuRemove.Click, AddressOf mnuRemove_Click
            objMenu.Items.Add(mnuRemove)
        End If
        Return objMenu
    End Function

    Private Sub mnuRemove_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Remove only takes the node out of the tree and refreshes the viewer; the data of this
        ' object is left as it is. With no node or viewer recorded, the click does nothing.
        If objNode IsNot Nothing Then objNode.Remove()
        If cBeamDataViewer IsNot Nothing Then cBeamDataViewer.RefreshDisplay(False)
    End Sub

    Public Function ToToolBar() As ToolStrip Implements ctrlBeamDataViewer.IBeamDataViewer.ToToolBar
        Return Nothing
    End Function

    ''' <summary>
    ''' The data is copied, so edits to the clone leave this object untouched. The clone has no
    ''' viewer, node or menu until ToNode or SetNode.
    ''' </summary>
    Public Function Clone() As ctrlBeamDataViewer.IBeamDataViewer Implements ctrlBeamDataViewer.IBeamDataViewer.Clone
        ' Each data object is cloned only when it is not Nothing, so the clone holds Nothing
        ' wherever this object does. The inactive data objects are cloned as well.
        Dim c As New bServiceAreaData
        With c
            .DiagramName = DiagramName
            .DiagramColor = DiagramColor
            .DiagramWidth = DiagramWidth
            .type = type
            .OrbitalLocation = OrbitalLocation
            .SAName = SAName
            .SANumber = SANumber
            .blnCoPolar = blnCoPolar
            If dSimple IsNot Nothing Then .dSimple = dSimple.Clone
            If dCustom IsNot Nothing Then .dCustom = dCustom.Clone
            If dGIMS IsNot Nothing Then .dGIMS = dGIMS.Clone
            .blnCustomEditable = blnCustomEditable
            .AllowUndoRedo = AllowUndoRedo
            .AllowRemove = AllowRemove
        End With
        Return c
    End Function

    Public Function ICloneable_Clone() As Object Implements ICloneable.Clone
        Return Clone()
    End Function

    Public Function MoveOrbitalLocationMessage(ByVal node As TreeNode) As ctrlMessageList.Item Implements ctrlBeamDataViewer.IBeamDataViewer.MoveOrbitalLocationMessage
        ' Only a GIMS area produces a warning before a move. Every other type, including NoData,
        ' returns Nothing.
        If type = typSA.GIMS Then
            Return New ctrlMessageList.Item(ctrlMessageList.ItemType.typWarning, "The GIMS service area will be converted into a custom service area to be moved.", Me, GlobalRoutines.NodeToName(node))
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' A GIMS area becomes Custom once moved. An area that cannot be moved asks to be removed.
    ''' </summary>
    Public Sub MoveOrbitalLocation(ByVal node As TreeNode, ByVal oldSatPos As Single, ByVal newSatPos As Single, ByRef blnRemove As Boolean) Implements ctrlBeamDataViewer.IBeamDataViewer.MoveOrbitalLocation
        ' OrbitalLocation takes the new position even when there is no data or the move fails;
        ' oldSatPos is not used. blnRemove is reset first, so an earlier value from the caller is
        ' never passed back.
        OrbitalLocation = newSatPos
        blnRemove = False
        If SA IsNot Nothing Then
            ' SetSA picks the new type from the class of the moved object, so a result of another
            ' class switches type. A NoData area moves nothing and keeps blnRemove False.
            Dim moved As interfaceSpaceStationSA = SA.MoveOrbitalPosition(newSatPos)
            If moved Is Nothing Then
                blnRemove = True
            Else
                SetSA(moved)
                UpdateNode(objNode)
            End If
        End If
    End Sub

    Public Sub DisposeIBeamDataViewer() Implements ctrlBeamDataViewer.IBeamDataViewer.DisposeIBeamDataViewer
        ' Both fields are set to Nothing after disposal. ToContextMenu then builds a new menu on
        ' its next call, and a second dispose finds nothing to release.
        If mnuRemove IsNot Nothing Then mnuRemove.Dispose()
        If objMenu IsNot Nothing Then objMenu.Dispose()
        mnuRemove = Nothing
        objMenu = Nothing
    End Sub
#End Region

#Region "IBeamViewer"
    Public Function ToLegend(ByVal color As Drawing.Color, ByVal name As String) As ctrlBeamPlot.pLegend Implements ctrlBeamViewer.IBeamViewer.ToLegend
        ' The legend uses the colour and name passed in, not DiagramColor or DiagramName, and is
        ' drawn as a pattern entry.
        Return New ctrlBeamPlot.pLegend(color, name, ctrlBeamPlot.pLegend.enumLegend.typPattern)
    End Function

    Public Function ToScale() As ctrlBeamPlot.pScale Implements ctrlBeamViewer.IBeamViewer.ToScale
        Return Nothing
    End Function

    ''' <summary>
    ''' The regions of the area, drawn read-only.
    ''' </summary>
    Public Function ToPObjects(ByVal clsIDWM As ITUAPI.IDWM, ByVal color As Drawing.Color, ByVal width As Single) As List(Of ctrlBeamPlot.pObject) Implements ctrlBeamViewer.IBeamViewer.ToPObjects
        ' clsIDWM is not used; drawing always goes through Custom data. No data, a failed
        ' conversion or Custom data with no Data each give an empty list rather than Nothing.
        Dim objCustom As ServiceArea_SpaceStation.Custom = ToCustom()
        If objCustom Is Nothing OrElse objCustom.Data Is Nothing Then Return New List(Of ctrlBeamPlot.pObject)
        Return objCustom.ToBeamPlotObjects(Me, color, width, False)
    End Function

    Public Function TextName(ByVal sender As ctrlBeamPlot, ByVal pObj As ctrlBeamPlot.pObject) As String Implements ctrlBeamViewer.IBeamViewer.TextName
        Return ToString()
    End Function

    Public Function TextFromLocation(ByVal sender As ctrlBeamPlot, ByVal pt As PointF?) As String Implements ctrlBeamViewer.IBeamViewer.TextFromLocation
        Return Nothing
    End Function

    Public Function DoubleClicked(ByVal sender As ctrlBeamPlot, ByVal pobj As ctrlBeamPlot.pObject) As Boolean Implements ctrlBeamViewer.IBeamViewer.DoubleClicked
        Return False
    End Function

    Public Sub UpdateFromBeamPlot(ByVal sender As ctrlBeamPlot, ByVal pobj As ctrlBeamPlot.pObject) Implements ctrlBeamViewer.IBeamViewer.UpdateFromBeamPlot
    End Sub

    Public Sub AddFromBeamPlot(ByVal sender As ctrlBeamPlot, ByVal pobj As ctrlBeamPlot.pObject) Implements ctrlBeamViewer.IBeamViewer.AddFromBeamPlot
    End Sub

    Public Sub RemoveFromBeamPlot(ByVal sender As ctrlBeamPlot, ByVal pobj As ctrlBeamPlot.pObject) Implements ctrlBeamViewer.IBeamViewer.RemoveFromBeamPlot
    End Sub

    Public Function IBeamViewer_ToContextMenu(ByVal sender As ctrlBeamViewer, ByVal pObj As ctrlBeamPlot.pObject) As ContextMenuStrip Implements ctrlBeamViewer.IBeamViewer.ToContextMenu
        Return Nothing
    End Function

    Public Sub SendKeys(ByVal sender As ctrlBeamViewer, ByVal pObj As ctrlBeamPlot.pObject, ByVal e As KeyEventArgs) Implements ctrlBeamViewer.IBeamViewer.SendKeys
    End Sub

    Public Sub DisposeIBeamViewer() Implements ctrlBeamViewer.IBeamViewer.DisposeIBeamViewer
    End Sub
#End Region

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Only the menu objects are released here. The node and viewer references are kept.
        DisposeIBeamDataViewer()
        GC.SuppressFinalize(Me)
    End Sub
End Class

''' <summary>
''' Which of its data a bContourData uses.
''' </summary>
Public Enum typContour
    NoData
    Custom
    GIMS
    Simple
End Enum
End Namespace
