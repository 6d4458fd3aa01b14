' Holds one named map point (an earth station, a test point or a beam-pointing position) and lets
' it appear both as a node in a tree data viewer and as a point on a beam plot. On the tree side,
' ToNode or SetNode attaches the viewer and node, and the context menu or toolbar routes edits
' through EditEarthStationData. That method shows a modal dialog and wraps the location change in
' OnBeforeObjectChanged and OnAfterObjectChanged. On the plot side, ToPObjects emits a single
' point in radians, and UpdateFromBeamPlot writes a dragged point back in degrees. All viewer
' links, nodes and menus are non-serialized, built lazily and released by Dispose, so only the
' data fields persist.
Namespace BeamDataObjects
''' <summary>
''' Every UI-related field is marked NonSerialized, so a deserialized instance has no viewer, node
''' or menus until ToNode, SetNode or a menu call attaches them again.
''' </summary>
<Serializable()> Public Class bEarthStationData
    Implements ctrlBeamDataViewer.IBeamDataViewer, ctrlBeamViewer.IBeamViewer, ICloneable, IDisposable

    ''' <summary>
    ''' None and Specific share the same image key. BeamPointing is the only kind that changes
    ''' behaviour elsewhere: it gets its own dialog title, a cross legend and a cross-circle plot
    ''' style.
    ''' </summary>
    Public Enum typES As Integer
        None = 0
        Specific = 1
        TestPoint = 2
        BeamPointing = 3
    End Enum

    Public Name As String
    ''' <summary>
    ''' X is longitude and Y is latitude, both in degrees, as EditEarthStationData builds it. The
    ''' plot works in radians, so it is converted on the way out and back.
    ''' </summary>
    Public Location As PointF
    Public type As typES = typES.None
    ''' <summary>
    ''' When set, the plot point and the legend each get a clone of this image. UpdateMe copies it
    ''' only when the source has one, and never copies selectedImage.
    ''' </summary>
    Public image As Image = Nothing
    Public selectedImage As Image = Nothing
    ''' <summary>
    ''' Both OrbitalPosition implementations report this value. MoveOrbitalLocation overwrites it
    ''' without touching Location.
    ''' </summary>
    Public OrbitalLocation As Single = 0

    ''' <summary>
    ''' Among the methods shown, only PerformMove sets this to True. Clone and UpdateMe carry it
    ''' across.
    ''' </summary>
    Public blnModified As Boolean = False
    ''' <summary>
    ''' Gates the edit menu item and toolbar button, double-click editing, the plot context menu and
    ''' the plot point's Editable flag.
    ''' </summary>
    Public blnEditable As Boolean = True
    ''' <summary>
    ''' Read only when the tree menu and toolbar are first built. Changing it afterwards does not
    ''' add or remove the Remove items that already exist.
    ''' </summary>
    Public AllowRemove As Boolean = True

    ''' <summary>
    ''' An empty DiagramName makes ToBeamDiagram fall back to ToString.
    ''' </summary>
    Public Property DiagramName() As String = ""
    Public Property DiagramColor() As Color = Color.Black

    ''' <summary>
    ''' Used by Clone, which then fills every data field. On its own it leaves Name as Nothing and
    ''' Location at (0,0).
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(strName As String, loc As PointF, _type As typES, _OrbitalLocation As Single)
        Name = strName
        Location = loc
        type = _type
        OrbitalLocation = _OrbitalLocation
    End Sub

    ''' <summary>
    ''' Gives the tree node text and the default diagram name. TextName builds the same string for
    ''' the plot.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Name & " (" & GlobalRoutines.PointToLatLong(Location) & ")"
    End Function

#Region "IBeamDataViewer.Implementation"

    ''' <summary>
    ''' Set by ToNode or by SetNode(parent, node). PerformMove and the edit branch of tool_Click
    ''' call it without a null check, so one of those must run first.
    ''' </summary>
    <NonSerialized()> Private cBeamDataViewer As ctrlBeamDataViewer

    <NonSerialized()> Private objNode As TreeNode = Nothing
    ''' <summary>
    ''' Creates the node from ToString, stamps text, tag and image keys through UpdateNode, and
    ''' remembers both the node and the calling viewer for later edits.
    ''' </summary>
    Public Function ToNode(sender As ctrlBeamDataViewer) As TreeNode
        Dim obj As New TreeNode(ToString)
        UpdateNode(obj)
        objNode = obj
        cBeamDataViewer = sender
        Return obj
    End Function
    ''' <summary>
    ''' Requires an attached viewer and node. The viewer sees the state before and after the move,
    ''' and blnModified is set only once the change has been reported.
    ''' </summary>
    Public Sub PerformMove(pt As PointF)
        cBeamDataViewer.OnBeforeObjectChanged("Edit Earth Station Location", Me)
        Location = pt
        UpdateNode(objNode)
        cBeamDataViewer.OnAfterObjectChanged(Me)
        blnModified = True
    End Sub
    ''' <summary>
    ''' Besides refreshing text, tag and image keys, this rebinds objNode to the node passed in.
    ''' Calling it with another node therefore redirects every later update to that node.
    ''' </summary>
    Public Function UpdateNode(ByRef obj As TreeNode) As TreeNode
        obj.Text = ToString()
        obj.Tag = Me
        obj.ImageKey = ToImageKey()
        obj.SelectedImageKey = ToImageKey()
        objNode = obj
        Return obj
    End Function

    ''' <summary>
    ''' Copies type, name, location, orbital position and flags from obj. It leaves AllowRemove,
    ''' selectedImage and the diagram settings unchanged, keeps the current image when obj has none,
    ''' and needs objNode to be set for the final refresh.
    ''' </summary>
    Public Sub UpdateMe(obj As bEarthStationData)
        With obj
            type = .type
            Name = .Name
            Location = .Location
            If .image IsNot Nothing Then image = .image.Clone
            OrbitalLocation = .OrbitalLocation
            blnModified = .blnModified
            blnEditable = .blnEditable

            UpdateNode(objNode)
        End With
    End Sub

    ''' <summary>
    ''' Rebinds only the node; the attached viewer stays as it was.
    ''' </summary>
    Public Sub SetNode(node As TreeNode)
        objNode = node
    End Sub

    ''' <summary>
    ''' For example, a TestPoint maps to "TESTPOINT". Any unlisted value falls back to
    ''' "EARTHSTATION", like None and Specific.
    ''' </summary>
    Private Function ToImageKey() As String
        Select Case type
            Case bEarthStationData.typES.None : Return "EARTHSTATION"
            Case bEarthStationData.typES.Specific : Return "EARTHSTATION"
            Case bEarthStationData.typES.TestPoint : Return "TESTPOINT"
            Case bEarthStationData.typES.BeamPointing : Return "BEAM_POINTING"
            Case Else : Return "EARTHSTATION"
        End Select
    End Function

    ''' <summary>
    ''' Returns Nothing when no tree viewer is attached, so the dialog then opens without that
    ''' owner.
    ''' </summary>
    Private Function ParentForm() As Form
        If cBeamDataViewer Is Nothing Then Return Nothing
        Return cBeamDataViewer.ParentForm
    End Function
    ''' <summary>
    ''' Seeds the dialog with the current name and location. On OK, only Location is replaced and
    ''' the method returns True; cancelling changes nothing and returns False. Callers are
    ''' responsible for refreshing the node and the display.
    ''' </summary>
    Private Function EditEarthStationData() As Boolean
        Using frm As New frmEarthStation
            Dim strCheckTitle As String = "Edit Earth Station Data"
            If type = typES.BeamPointing Then strCheckTitle = "Edit Beam Pointing"
            frm.Initialize(Name, Location, strCheckTitle)
            If frm.ShowDialog(ParentForm) = Windows.Forms.DialogResult.OK Then
                ' Like ParentForm, the tree viewer is told only when one is attached.
                If cBeamDataViewer IsNot Nothing Then cBeamDataViewer.OnBeforeObjectChanged(strCheckTitle, Me)
                ' The dialog's longitude becomes X and its latitude Y, matching the degree layout
                ' used by ToString and the plot conversions.
                Location = New PointF(frm.Longitude, frm.Latitude)
                If cBeamDataViewer IsNot Nothing Then cBeamDataViewer.OnAfterObjectChanged(Me)
                Return True
            End If
        End Using
        Return False
    End Function

#Region "ToContextMenu"

    ''' <summary>
    ''' Created once by ConstructMenu and reused on every later ToContextMenu call;
    ''' DisposeIBeamDataViewer releases them.
    ''' </summary>
    <NonSerialized()> Private objMenu As System.Windows.Forms.ContextMenuStrip = Nothing
    <NonSerialized()> Private mnuEdit As System.Windows.Forms.ToolStripMenuItem = Nothing
    <NonSerialized()> Private mnuRemove As System.Windows.Forms.ToolStripMenuItem = Nothing

#End Region
#Region "ToToolBar"

    <NonSerialized()> Private objToolBar As System.Windows.Forms.ToolStrip = Nothing
    <NonSerialized()> Private toolEdit As System.Windows.Forms.ToolStripButton = Nothing
    <NonSerialized()> Private toolRemove As System.Windows.Forms.ToolStripButton = Nothing

#End Region
    ''' <summary>
    ''' Disposes whichever of the tree menu and toolbar items were actually built, skipping the ones
    ''' never constructed.
    ''' </summary>
    Public Sub DisposeIBeamDataViewer() Implements ctrlBeamDataViewer.IBeamDataViewer.DisposeIBeamDataViewer
        If objMenu IsNot Nothing Then
            objMenu.Dispose()
        End If
        If mnuEdit IsNot Nothing Then
            mnuEdit.Dispose()
        End If
        If mnuRemove IsNot Nothing Then
            mnuRemove.Dispose()
        End If
        If objToolBar IsNot Nothing Then
            objToolBar.Dispose()
        End If
        If toolEdit IsNot Nothing Then
            toolEdit.Dispose()
        End If
        If toolRemove IsNot Nothing Then
            toolRemove.Dispose()
        End If
    End Sub

    Public Function AllowNodeLabelEdit() As Boolean Implements ctrlBeamDataViewer.IBeamDataViewer.AllowNodeLabelEdit
        Return False
    End Function

    Public Function CheckChildrenForDiagrams() As Boolean Implements ctrlBeamDataViewer.IBeamDataViewer.CheckChildrenForDiagrams
        Return True
    End Function

    Public Sub ErrorButton(sender As ctrlBeamDataViewer, node As TreeNode) Implements ctrlBeamDataViewer.IBeamDataViewer.ErrorButton
    End Sub

    ''' <summary>
    ''' Never reports an error and leaves the ByRef arguments untouched.
    ''' </summary>
    Public Function IsError(ByRef strErrorText As String, ByRef strButtonText As String, ByRef imgButton As Image) As Boolean Implements ctrlBeamDataViewer.IBeamDataViewer.IsError
        Return False
    End Function

    ''' <summary>
    ''' The return type allows no value, but this always returns OrbitalLocation.
    ''' </summary>
    Public Function OrbitalPosition() As Single? Implements ctrlBeamDataViewer.IBeamDataViewer.OrbitalPosition
        Return OrbitalLocation
    End Function

    Public Function ToAGGSODiagram(sender As ctrlBeamDataViewer, node As TreeNode) As ctrlAGGSOViewer.Diagram Implements ctrlBeamDataViewer.IBeamDataViewer.ToAGGSODiagram
        Return Nothing
    End Function

    ''' <summary>
    ''' For example, with DiagramName "" and Name "A", the diagram is titled "A (…)" from ToString.
    ''' It is drawn with DiagramColor.
    ''' </summary>
    Public Function ToBeamDiagram(sender As ctrlBeamDataViewer, node As TreeNode) As ctrlBeamViewer.Diagram Implements ctrlBeamDataViewer.IBeamDataViewer.ToBeamDiagram
        Dim strName As String = DiagramName
        If DiagramName = "" Then
            strName = Me.ToString
        End If
        Return New ctrlBeamViewer.Diagram(strName, Me, DiagramColor, 1.0F)
    End Function

    ''' <summary>
    ''' The menu is built only on the first call, but the Edit item's enabled state is refreshed
    ''' from blnEditable on every call.
    ''' </summary>
    Public Function ToContextMenu() As ContextMenuStrip Implements ctrlBeamDataViewer.IBeamDataViewer.ToContextMenu
        ConstructMenu()
        Return objMenu
    End Function

    Public Function ToToolBar() As ToolStrip Implements ctrlBeamDataViewer.IBeamDataViewer.ToToolBar
        ConstructToolBar()
        Return objToolBar
    End Function

    Public Sub SetNode(parent As ctrlBeamDataViewer, node As TreeNode) Implements ctrlBeamDataViewer.IBeamDataViewer.SetNode
        cBeamDataViewer = parent
        objNode = node
    End Sub

    ''' <summary>
    ''' Copies every data field and clones both images, but leaves the viewer, node and menus empty,
    ''' so the copy is not attached to any tree or plot.
    ''' </summary>
    Public Function Clone() As ctrlBeamDataViewer.IBeamDataViewer Implements ctrlBeamDataViewer.IBeamDataViewer.Clone
        Dim obj As New bEarthStationData
        With obj
            .Name = Name
            .Location = Location
            .type = type
            If image IsNot Nothing Then .image = image.Clone
            If selectedImage IsNot Nothing Then .selectedImage = selectedImage.Clone
            .OrbitalLocation = OrbitalLocation
            .blnModified = blnModified
            .blnEditable = blnEditable
            .AllowRemove = AllowRemove
            .DiagramName = DiagramName
            .DiagramColor = DiagramColor
        End With
        Return obj
    End Function

    Public Function ICloneable_Clone() As Object Implements ICloneable.Clone
        Return Clone()
    End Function

    ''' <summary>
    ''' Accepts any new orbital position and never asks for removal; the ground Location stays put,
    ''' as the message below tells the user.
    ''' </summary>
    Public Sub MoveOrbitalLocation(node As TreeNode, oldSatPos As Single, newSatPos As Single, ByRef blnRemove As Boolean) Implements ctrlBeamDataViewer.IBeamDataViewer.MoveOrbitalLocation
        OrbitalLocation = newSatPos
        blnRemove = False
    End Sub
    Public Function MoveOrbitalLocationMessage(node As TreeNode) As ctrlMessageList.Item Implements ctrlBeamDataViewer.IBeamDataViewer.MoveOrbitalLocationMessage
        Return New ctrlMessageList.Item(ctrlMessageList.ItemType.typMessage, "Earth station location is not changed when the orbital position is changed.", Me, GlobalRoutines.NodeToName(node))
    End Function

    ''' <summary>
    ''' Only the Edit button follows blnEditable; the Remove button stays enabled.
    ''' </summary>
    Private Sub UpdateToolBarItems()
        toolEdit.Enabled = blnEditable
    End Sub
    Private Sub UpdateContextMenuItems()
        mnuEdit.Enabled = blnEditable
    End Sub

    ''' <summary>
    ''' mnuRemove is created even when AllowRemove is False, just not added, so mnu_Click can still
    ''' read its Name. The separator appears only when Remove will follow it.
    ''' </summary>
    Private Sub ConstructMenu()
        If objMenu Is Nothing Then
            objMenu = New System.Windows.Forms.ContextMenuStrip
            mnuEdit = New System.Windows.Forms.ToolStripMenuItem
            With mnuEdit
                .Name = "mnuEdit"
                .Text = "Edit Data"
                .Image = My.Resources.edit2
                AddHandler .Click, AddressOf mnu_Click
            End With
            objMenu.Items.Add(mnuEdit)
            If AllowRemove Then
                objMenu.Items.Add(New System.Windows.Forms.ToolStripSeparator)
            End If
            mnuRemove = New System.Windows.Forms.ToolStripMenuItem
            With mnuRemove
                .Name = "mnuRemove"
                .Text = "Remove"
                .Image = My.Resources.delete5
                AddHandler .Click, AddressOf mnu_Click
            End With
            If AllowRemove Then
                objMenu.Items.Add(mnuRemove)
            End If
        End If
        UpdateContextMenuItems()
    End Sub

    ''' <summary>
    ''' Mirrors ConstructMenu: both buttons always exist, but the separator and the Remove button
    ''' are added only when AllowRemove is True.
    ''' </summary>
    Private Sub ConstructToolBar()
        If objToolBar Is Nothing Then
            objToolBar = New System.Windows.Forms.ToolStrip
            objToolBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
            toolEdit = New System.Windows.Forms.ToolStripButton
            With toolEdit
                .Name = "toolEdit"
                .Text = "Edit Data"
                .DisplayStyle = ToolStripItemDisplayStyle.Image
                .Image = My.Resources.edit2
                AddHandler .Click, AddressOf tool_Click
            End With
            objToolBar.Items.Add(toolEdit)
            If AllowRemove Then
                objToolBar.Items.Add(New System.Windows.Forms.ToolStripSeparator)
            End If
            toolRemove = New System.Windows.Forms.ToolStripButton
            With toolRemove
                .Name = "toolRemove"
                .Text = "Remove"
                .Image = My.Resources.delete5
                .DisplayStyle = ToolStripItemDisplayStyle.Image
                AddHandler .Click, AddressOf tool_Click
            End With
            If AllowRemove Then
                objToolBar.Items.Add(toolRemove)
            End If
        End If
        UpdateToolBarItems()
    End Sub

    ''' <summary>
    ''' Dispatches on the sender's Name. Edit refreshes the node and the tree display only when the
    ''' dialog returns OK; Remove takes objNode out of its tree.
    ''' </summary>
    Private Sub tool_Click(sender As Object, e As System.EventArgs)
        If TypeOf (sender) Is ToolStripButton Then
            Select Case DirectCast(sender, ToolStripButton).Name
                Case toolEdit.Name
                    If EditEarthStationData() Then
                        UpdateNode(objNode)
                        cBeamDataViewer.RefreshDisplay(False)
                        Exit Sub
                    End If
                Case toolRemove.Name
                    objNode.Remove()
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Forwards to tool_Click with the toolbar buttons as senders. Because those buttons come from
    ''' ConstructToolBar, the menu actions take effect only once ToToolBar has been called.
    ''' </summary>
    Private Sub mnu_Click(sender As Object, e As System.EventArgs)
        If TypeOf (sender) Is ToolStripMenuItem Then
            Select Case DirectCast(sender, ToolStripMenuItem).Name
                Case mnuEdit.Name
                    tool_Click(toolEdit, Nothing)
                Case mnuRemove.Name
                    tool_Click(toolRemove, Nothing)
            End Select
        End If
    End Sub

#End Region
#Region "IBeamViewer.Implementation"

    ''' <summary>
    ''' Recorded by the plot-side ToContextMenu just before its menu is returned, and used by
    ''' mnuES_Click.
    ''' </summary>
    <NonSerialized()> Private cBeamViewer As ctrlBeamViewer
    <NonSerialized()> Private plotObject As ctrlBeamPlot.pObject

    ''' <summary>
    ''' Disposes whichever plot menu items ConstructESMenu has built.
    ''' </summary>
    Public Sub DisposeIBeamViewer() Implements ctrlBeamViewer.IBeamViewer.DisposeIBeamViewer
        If objESMenu IsNot Nothing Then
            objESMenu.Dispose()
        End If
        If mnuESEdit IsNot Nothing Then
            mnuESEdit.Dispose()
        End If
        If mnuESSelectOwner IsNot Nothing Then
            mnuESSelectOwner.Dispose()
        End If
    End Sub

    Public Sub AddFromBeamPlot(sender As ctrlBeamPlot, pobj As ctrlBeamPlot.pObject) Implements ctrlBeamViewer.IBeamViewer.AddFromBeamPlot
    End Sub
    ''' <summary>
    ''' Returns True only when pobj is given, this object is editable, pobj's data is exactly this
    ''' type (not a subclass), and the dialog returns OK. The edit applies to this instance, not to
    ''' pobj.Data.
    ''' </summary>
    Public Function DoubleClicked(ByVal sender As ctrlBeamPlot, ByVal pobj As ctrlBeamPlot.pObject) As Boolean Implements ctrlBeamViewer.IBeamViewer.DoubleClicked
        If pobj Is Nothing Then
            Return False
        ElseIf blnEditable = False Then
            Return False
        ElseIf pobj.Data.GetType Is GetType(bEarthStationData) Then
            If EditEarthStationData() Then
                If objNode IsNot Nothing Then UpdateNode(objNode)
                Return True
            End If
        End If
        Return False
    End Function
    Public Function IBeamViewer_OrbitalPosition() As Single? Implements ctrlBeamViewer.IBeamViewer.OrbitalPosition
        Return OrbitalLocation
    End Function

    Public Sub RemoveFromBeamPlot(sender As ctrlBeamPlot, pobj As ctrlBeamPlot.pObject) Implements ctrlBeamViewer.IBeamViewer.RemoveFromBeamPlot
    End Sub

    Public Sub SendKeys(sender As ctrlBeamViewer, pObj As ctrlBeamPlot.pObject, e As KeyEventArgs) Implements ctrlBeamViewer.IBeamViewer.SendKeys
    End Sub

    Public Function TextFromLocation(sender As ctrlBeamPlot, pt As PointF?) As String Implements ctrlBeamViewer.IBeamViewer.TextFromLocation
        Return Nothing
    End Function

    Public Function TextName(sender As ctrlBeamPlot, pObj As ctrlBeamPlot.pObject) As String Implements ctrlBeamViewer.IBeamViewer.TextName
        Return Name & " (" & GlobalRoutines.PointToLatLong(Location) & ")"
    End Function

    ''' <summary>
    ''' Returns Nothing unless pObj carries data of exactly this type and the object is editable. In
    ''' that case it stores sender and pObj so the menu handlers know which plot to refresh.
    ''' </summary>
    Public Function ToContextMenu(sender As ctrlBeamViewer, pObj As ctrlBeamPlot.pObject) As ContextMenuStrip Implements ctrlBeamViewer.IBeamViewer.ToContextMenu
        If pObj IsNot Nothing Then
            If pObj.Data IsNot Nothing Then
                If pObj.Data.GetType Is GetType(bEarthStationData) Then
                    If blnEditable Then
                        cBeamViewer = sender
                        plotObject = pObj
                        ConstructESMenu()
                        Return objESMenu
                    End If
                End If
            End If
        End If
        Return Nothing
    End Function

    Public Function IBeamViewer_ToImageKey() As String Implements ctrlBeamViewer.IBeamViewer.ToImageKey
        Return ToImageKey()
    End Function

    ''' <summary>
    ''' A stored image takes priority as the legend symbol. Without one, BeamPointing gets a cross
    ''' point and every other type a plain point.
    ''' </summary>
    Public Function ToLegend(color As Color, name As String) As ctrlBeamPlot.pLegend Implements ctrlBeamViewer.IBeamViewer.ToLegend
        If image Is Nothing Then
            If type = typES.BeamPointing Then
                Return New ctrlBeamPlot.pLegend(color, name, ctrlBeamPlot.pLegend.enumLegend.PointCross)
            Else
                Return New ctrlBeamPlot.pLegend(color, name, ctrlBeamPlot.pLegend.enumLegend.Point)
            End If
        Else
            Return New ctrlBeamPlot.pLegend(color, name, CType(image.Clone, Image))
        End If
    End Function

    ''' <summary>
    ''' Always yields a list with a single point located at Location converted to radians, with this
    ''' object as its data. The point inherits editability from blnEditable and can never be deleted
    ''' from the plot.
    ''' </summary>
    Public Function ToPObjects(clsIDWM As ITUAPI.IDWM, color As Color, width As Single) As List(Of ctrlBeamPlot.pObject) Implements ctrlBeamViewer.IBeamViewer.ToPObjects
        Dim li As New List(Of ctrlBeamPlot.pObject)
        Dim pen As New Pen(color, width)
        Dim obj As New ctrlBeamPlot.pPoint(pen,
                                           ctrlBeamPlot.pPoint.enumPoint.Point,
                                           GlobalRoutines.PointDegToRad(Location),
                                           Me, Me)
        If type = typES.BeamPointing Then
            obj.style = ctrlBeamPlot.pPoint.enumPoint.CrossCircle
        End If
        If image IsNot Nothing Then
            obj.image = image.Clone
        End If
        If selectedImage IsNot Nothing Then
            obj.selectedImage = selectedImage.Clone
        End If
        obj.Editable = blnEditable
        obj.Deleteable = False
        li.Add(obj)
        Return li
    End Function

    Public Function ToScale() As ctrlBeamPlot.pScale Implements ctrlBeamViewer.IBeamViewer.ToScale
        Return Nothing
    End Function

    ''' <summary>
    ''' Acts only on a pPoint carrying data of this type. It converts the point back from radians,
    ''' the reverse of ToPObjects, then refreshes the node when one is attached.
    ''' </summary>
    Public Sub UpdateFromBeamPlot(sender As ctrlBeamPlot, pobj As ctrlBeamPlot.pObject) Implements ctrlBeamViewer.IBeamViewer.UpdateFromBeamPlot
        If pobj Is Nothing Then Exit Sub
        If TypeOf (pobj) Is ctrlBeamPlot.pPoint Then
            Dim p As ctrlBeamPlot.pPoint = DirectCast(pobj, ctrlBeamPlot.pPoint)
            If TypeOf pobj.Data Is bEarthStationData Then
                ' The change is reported to the tree viewer, not to cBeamViewer, and only
                ' when a tree viewer is attached.
                If cBeamDataViewer IsNot Nothing Then cBeamDataViewer.OnBeforeObjectChanged("Edit Earth Station Location", Me)
                Location = GlobalRoutines.PointRadToDeg(p.pt)
                If objNode IsNot Nothing Then UpdateNode(objNode)
                If cBeamDataViewer IsNot Nothing Then cBeamDataViewer.OnAfterObjectChanged(Me)
            End If
        End If
    End Sub
    Private Sub UpdateESContextMenuItems()
    End Sub

    ''' <summary>
    ''' The items are created once. On later calls the strip is cleared and refilled in the same
    ''' order with a new separator, so repeated opening never duplicates entries.
    ''' </summary>
    Private Sub ConstructESMenu()
        If objESMenu Is Nothing Then
            objESMenu = New System.Windows.Forms.ContextMenuStrip
            mnuESEdit = New System.Windows.Forms.ToolStripMenuItem
            With mnuESEdit
                .Name = "mnuESEdit"
                .Text = "Edit Data"
                .Image = My.Resources.edit2
                AddHandler .Click, AddressOf mnuES_Click
            End With
            mnuESSelectOwner = New System.Windows.Forms.ToolStripMenuItem
            With mnuESSelectOwner
                .Name = "mnuESSelectOwner"
                .Text = "Select Owner"
                AddHandler .Click, AddressOf mnuES_Click
            End With
        Else
            objESMenu.Items.Clear()
        End If
        objESMenu.Items.Add(mnuESEdit)
        objESMenu.Items.Add(New System.Windows.Forms.ToolStripSeparator)
        objESMenu.Items.Add(mnuESSelectOwner)
        UpdateESContextMenuItems()
    End Sub

    ''' <summary>
    ''' Relies on cBeamViewer having been stored by ToContextMenu. Edit refreshes the plot only
    ''' after an accepted dialog, while Select Owner passes this object to the viewer.
    ''' </summary>
    Private Sub mnuES_Click(sender As Object, e As System.EventArgs)
        If TypeOf (sender) Is ToolStripMenuItem Then
            Select Case DirectCast(sender, ToolStripMenuItem).Name
                Case mnuESEdit.Name
                    If EditEarthStationData() Then
                        If objNode IsNot Nothing Then
                            UpdateNode(objNode)
                        End If
                        cBeamViewer.RefreshPlot(False)
                    End If
                Case mnuESSelectOwner.Name
                    cBeamViewer.PerformEventSelectOwner(Me)
            End Select
        End If
    End Sub

    <NonSerialized()> Private objESMenu As System.Windows.Forms.ContextMenuStrip = Nothing
    <NonSerialized()> Private mnuESEdit As System.Windows.Forms.ToolStripMenuItem = Nothing
    <NonSerialized()> Private mnuESSelectOwner As System.Windows.Forms.ToolStripMenuItem = Nothing

#End Region
#Region "IDisposable Support"

    Private disposedValue As Boolean

    ''' <summary>
    ''' Both sets of UI items are released only on the first call with disposing True. The flag is
    ''' set even when disposing is False, so a later call does nothing.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)

        If Not Me.disposedValue Then

            If disposing Then

                DisposeIBeamDataViewer()
                DisposeIBeamViewer()

            End If

        End If

        Me.disposedValue = True

    End Sub
    ''' <summary>
    ''' Suppresses finalization after releasing the managed UI items.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub


#End Region

End Class
End Namespace
