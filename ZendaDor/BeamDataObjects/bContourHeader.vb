' A serializable header object sits in the beam data viewer's tree above a group of gain contour
' diagrams, and stores only a display name and an orbital location. ToNode or SetNode must run
' first to bind it to its TreeNode and viewer, and the context menu and toolbar are then built
' lazily around that binding. Each add command is enabled only while no child node of the matching
' polarisation exists, so through these commands a header gets at most one co-polar and one
' cross-polar diagram. Menu clicks are routed into the toolbar handler, which inserts new
' bContourData nodes under the header or removes the header's node. The header supplies no diagram
' of its own and its IsError always returns False.
Namespace BeamDataObjects
<Serializable()> Public Class bContourHeader

    Implements ctrlBeamDataViewer.IBeamDataViewer, ICloneable, IDisposable

    ''' <summary>
    ''' The one-argument constructor keeps this default, and ToString returns it, so it becomes the
    ''' tree node's text.
    ''' </summary>
    Public Name As String = "CO (Gain Contours)"
    ''' <summary>
    ''' OrbitalPosition reports this value and MoveOrbitalLocation overwrites it. New child diagrams
    ''' do not read this field; they take their location from LookupOrbitalLocation applied to the
    ''' bound node.
    ''' </summary>
    Public OrbitalLocation As Single = 0.0!

    ''' <summary>
    ''' None of the UI fields are serialised, so a deserialised or cloned header has none of them
    ''' until ToNode or SetNode rebinds it and the menu or toolbar is rebuilt.
    ''' </summary>
    <NonSerialized()> Private cBeamDataViewer As ctrlBeamDataViewer

    ''' <summary>
    ''' The diagram-existence checks and the click handlers all work on this node's children. While
    ''' it is unset, both checks report that no diagram exists.
    ''' </summary>
    <NonSerialized()> Private objNode As TreeNode = Nothing
    <NonSerialized()> Private objMenu As ContextMenuStrip = Nothing
    <NonSerialized()> Private mnuAddCO As ToolStripMenuItem = Nothing
    <NonSerialized()> Private mnuAddX As ToolStripMenuItem = Nothing
    <NonSerialized()> Private mnuRemove As ToolStripMenuItem = Nothing

    <NonSerialized()> Private objToolBar As ToolStrip = Nothing
    <NonSerialized()> Private toolAddCO As ToolStripButton = Nothing
    <NonSerialized()> Private toolAddX As ToolStripButton = Nothing
    <NonSerialized()> Private toolRemove As ToolStripButton = Nothing

    Sub New(ByVal sngOrbitalLocation As Single)
        OrbitalLocation = sngOrbitalLocation
    End Sub
    Sub New(ByVal strName As String, ByVal sngOrbitalLocation As Single)
        Name = strName
        OrbitalLocation = sngOrbitalLocation
    End Sub

#Region "ToString"
    Overrides Function ToString() As String
        Return Name
    End Function
#End Region

    ''' <summary>
    ''' Each call makes a fresh node and rebinds the header to it. The Tag pointing back at this
    ''' object lets code holding only the node reach the header.
    ''' </summary>
    Function ToNode(ByVal sender As ctrlBeamDataViewer) As TreeNode

        ToNode = New TreeNode(ToString)
        ToNode.Tag = Me
        ToNode.ImageKey = "CONTOUR_HEADING"
        ToNode.SelectedImageKey = "CONTOUR_HEADING"

        objNode = ToNode
        cBeamDataViewer = sender

    End Function

#Region "Diagram Exists"
    ''' <summary>
    ''' Only direct children are scanned, and tags that are not bContourData are skipped. Example:
    ''' children tagged with one cross-polar bContourData and one unrelated object give False.
    ''' </summary>
    Private Function CoPolarDiagramExists() As Boolean

        Dim objChildNode As TreeNode

        If Not objNode Is Nothing AndAlso objNode.Nodes.Count > 0 Then
            For Each objChildNode In objNode.Nodes
                If Not objChildNode.Tag Is Nothing AndAlso TypeOf (objChildNode.Tag) Is bContourData Then
                    If CType(objChildNode.Tag, bContourData).blnCoPolar = True Then Return True
                End If
            Next
        End If

        Return False

    End Function
    ''' <summary>
    ''' Mirrors the co-polar check, but stops at the first child whose blnCoPolar is False.
    ''' </summary>
    Private Function CrossPolarDiagramExists() As Boolean

        Dim objChildNode As TreeNode

        If Not objNode Is Nothing AndAlso objNode.Nodes.Count > 0 Then
            For Each objChildNode In objNode.Nodes
                If Not objChildNode.Tag Is Nothing AndAlso TypeOf (objChildNode.Tag) Is bContourData Then
                    If CType(objChildNode.Tag, bContourData).blnCoPolar = False Then Return True
                End If
            Next
        End If

        Return False

    End Function
#End Region

    ''' <summary>
    ''' Controls that were never constructed are still Nothing and are skipped, so this can run
    ''' before either ConstructMenu or ConstructToolBar.
    ''' </summary>
    Sub DisposeIBeamDataViewer() Implements ctrlBeamDataViewer.IBeamDataViewer.DisposeIBeamDataViewer

        If Not objMenu Is Nothing Then objMenu.Dispose()
        If Not mnuAddCO Is Nothing Then mnuAddCO.Dispose()
        If Not mnuAddX Is Nothing Then mnuAddX.Dispose()
        If Not mnuRemove Is Nothing Then mnuRemove.Dispose()

        If Not objToolBar Is Nothing Then objToolBar.Dispose()
        If Not toolAddCO Is Nothing Then toolAddCO.Dispose()
        If Not toolAddX Is Nothing Then toolAddX.Dispose()
        If Not toolRemove Is Nothing Then toolRemove.Dispose()

    End Sub

    Function AllowNodeLabelEdit() As Boolean Implements ctrlBeamDataViewer.IBeamDataViewer.AllowNodeLabelEdit
        Return False
    End Function

    Function CheckChildrenForDiagrams() As Boolean Implements ctrlBeamDataViewer.IBeamDataViewer.CheckChildrenForDiagrams
        Return True
    End Function

    ''' <summary>
    ''' The ByRef arguments are left untouched because the header never reports an error, which is
    ''' why ErrorButton has an empty body.
    ''' </summary>
    Function IsError(ByRef strErrorText As String, ByRef strButtonText As String, ByRef imgButton As Image) As Boolean Implements ctrlBeamDataViewer.IBeamDataViewer.IsError

        Return False

    End Function

    Sub ErrorButton(ByVal sender As ctrlBeamDataViewer, ByVal node As TreeNode) Implements ctrlBeamDataViewer.IBeamDataViewer.ErrorButton

    End Sub

    ''' <summary>
    ''' The Single is wrapped in the nullable result, so this member never returns Nothing.
    ''' </summary>
    Function OrbitalPosition() As Single? Implements ctrlBeamDataViewer.IBeamDataViewer.OrbitalPosition
        Return OrbitalLocation
    End Function

    ''' <summary>
    ''' Both diagram conversions return Nothing, so any drawing comes from child nodes rather than
    ''' from the header.
    ''' </summary>
    Function ToAGGSODiagram(ByVal sender As ctrlBeamDataViewer, ByVal node As TreeNode) As ctrlAGGSOViewer.Diagram Implements ctrlBeamDataViewer.IBeamDataViewer.ToAGGSODiagram
        Return Nothing
    End Function

    Function ToBeamDiagram(ByVal sender As ctrlBeamDataViewer, ByVal node As TreeNode) As ctrlBeamViewer.Diagram Implements ctrlBeamDataViewer.IBeamDataViewer.ToBeamDiagram
        Return Nothing
    End Function

    ''' <summary>
    ''' The menu is built only once, but its enabled states are refreshed on every call so they
    ''' match the header's current children.
    ''' </summary>
    Function ToContextMenu() As System.Windows.Forms.ContextMenuStrip Implements ctrlBeamDataViewer.IBeamDataViewer.ToContextMenu

        ConstructMenu()
        Return objMenu

    End Function

    Function ToToolBar() As System.Windows.Forms.ToolStrip Implements ctrlBeamDataViewer.IBeamDataViewer.ToToolBar

        ConstructToolBar()
        Return objToolBar

    End Function

    Sub SetNode(ByVal parent As ctrlBeamDataViewer, ByVal node As System.Windows.Forms.TreeNode) Implements ctrlBeamDataViewer.IBeamDataViewer.SetNode

        cBeamDataViewer = parent
        objNode = node

    End Sub

    ''' <summary>
    ''' Only Name and OrbitalLocation are copied. The clone has no node, viewer or controls until
    ''' ToNode or SetNode binds it.
    ''' </summary>
    Function Clone() As ctrlBeamDataViewer.IBeamDataViewer Implements ctrlBeamDataViewer.IBeamDataViewer.Clone
        Return New bContourHeader(Name, OrbitalLocation)
    End Function
    Public Function ICloneable_Clone() As Object Implements ICloneable.Clone
        Return Clone()
    End Function

    ''' <summary>
    ''' The header always takes the new position and never asks to be removed. Only newSatPos is
    ''' stored.
    ''' </summary>
    Sub MoveOrbitalLocation(ByVal node As TreeNode, ByVal oldSatPos As Single, ByVal newSatPos As Single, ByRef blnRemove As Boolean) Implements ctrlBeamDataViewer.IBeamDataViewer.MoveOrbitalLocation

        OrbitalLocation = newSatPos
        blnRemove = False

    End Sub

    Function MoveOrbitalLocationMessage(ByVal node As TreeNode) As ctrlMessageList.Item Implements ctrlBeamDataViewer.IBeamDataViewer.MoveOrbitalLocationMessage

        Return Nothing

    End Function

    ''' <summary>
    ''' This reads the toolbar buttons directly, so the buttons must already exist; ConstructToolBar
    ''' is the only caller and creates them first.
    ''' </summary>
    Private Sub UpdateToolBarItems()

        toolAddCO.Enabled = Not (CoPolarDiagramExists())
        toolAddX.Enabled = Not (CrossPolarDiagramExists())

    End Sub
    Private Sub UpdateContextMenuItems()

        mnuAddCO.Enabled = Not (CoPolarDiagramExists())
        mnuAddX.Enabled = Not (CrossPolarDiagramExists())

    End Sub

    ''' <summary>
    ''' The Nothing guard means the items, and their Click handlers, are created only once, so
    ''' repeated calls never attach duplicate handlers.
    ''' </summary>
    Private Sub ConstructMenu()

        ' Construct the Heading object's context menu
        '--------------------------------------------
        If objMenu Is Nothing Then

            objMenu = New ContextMenuStrip

            mnuAddCO = New ToolStripMenuItem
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

            ' The separator keeps the destructive Remove item apart from the two add items.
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

        UpdateContextMenuItems()

    End Sub
    Private Sub ConstructToolBar()

        If objToolBar Is Nothing Then

            ' The toolbar mirrors the menu: it has the same three commands, texts and images, and
            ' shares the same enable rules.
            objToolBar = New ToolStrip
            objToolBar.GripStyle = ToolStripGripStyle.Hidden

            toolAddCO = New ToolStripButton
            With toolAddCO
                .Name = "toolAddCO"
                .Text = "Add Co-Polar Gain Contour Diagram"
                ' The buttons show only their images, so the Text set on each button is not drawn
                ' on the toolbar.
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
    ''' Dispatch compares the sender's Name with each button's Name rather than comparing
    ''' references. That is why mnu_Click can pass the toolbar buttons in to run the same actions.
    ''' </summary>
    Private Sub tool_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Respond to a button on the heading header's contextual toolbar

        If TypeOf (sender) Is ToolStripButton Then

            Select Case CType(sender, ToolStripButton).Name

                Case toolAddCO.Name
                    ' Create a new co-polar diagram and insert it as the first diagram under the contour header
                    Dim bNew As New bContourData(Nothing, LookupOrbitalLocation(objNode), True)
                    Dim objNew As TreeNode = bNew.ToNode(cBeamDataViewer)
                    ' Co-polar diagrams are inserted at index 0 and cross-polar ones are appended,
                    ' so when both exist the co-polar diagram is listed first.
                    objNode.Nodes.Insert(0, objNew)
                    ' Selecting the new node and scrolling it into view makes it the current item
                    ' in the tree straight after it is added.
                    objNode.TreeView.SelectedNode = objNew
                    objNew.EnsureVisible()

                Case toolAddX.Name
                    ' Create a new cross-polar diagram and insert it at the end under the contour header
                    Dim bNew As New bContourData(Nothing, LookupOrbitalLocation(objNode), False)
                    Dim objNew As TreeNode = bNew.ToNode(cBeamDataViewer)
                    objNode.Nodes.Add(objNew)
                    objNode.TreeView.SelectedNode = objNew
                    objNew.EnsureVisible()

                Case toolRemove.Name
                    ' Delete the contours node
                    objNode.Remove()

            End Select

        End If

    End Sub
    ''' <summary>
    ''' Each menu item is mapped to the toolbar button with the matching role, and tool_Click is
    ''' called with that button. This keeps a single copy of the add and remove logic.
    ''' </summary>
    Private Sub mnu_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        If TypeOf (sender) Is ToolStripMenuItem Then
            Select Case CType(sender, ToolStripMenuItem).Name

                Case mnuAddCO.Name
                    tool_Click(toolAddCO, Nothing)

                Case mnuAddX.Name
                    tool_Click(toolAddX, Nothing)

                Case mnuRemove.Name
                    tool_Click(toolRemove, Nothing)

            End Select
        End If

    End Sub

#Region "IDisposable Support"
    ''' <summary>
    ''' Set by Dispose(disposing) so that a second call does no further work.
    ''' </summary>
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' The controls are released only on the explicit path where disposing is True. The flag is
        ' set either way, so later calls skip the cleanup.
        If Not Me.disposedValue Then
            If disposing Then
                DisposeIBeamDataViewer()

            End If

        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        ' No finalizer is declared in this class, so suppressing finalization only keeps to the
        ' standard disposable pattern.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
End Namespace
