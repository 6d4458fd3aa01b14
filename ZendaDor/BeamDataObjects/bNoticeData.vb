Namespace BeamDataObjects
''' <summary>
''' Holds one notice's data and shows it as a node in the beam data viewer, with its own context
''' menu and toolbar. Only the public fields are serialized. The node, the viewer and every menu and
''' toolbar item are NonSerialized, so after deserializing or cloning they stay Nothing until ToNode
''' or SetNode attaches the object to a tree again.
''' </summary>
<Serializable()> Public Class bNoticeData
    Implements ctrlBeamDataViewer.IBeamDataViewer, ICloneable, IDisposable
#Region "Properties"
    ''' <summary>
    ''' EditNotice gathers the NoticeID of every sibling notice except this one and passes that list
    ''' to frmAddNotice.Initialize together with this object.
    ''' </summary>
    Public NoticeID As Integer = 1
    Public Admin As String = ""
    ''' <summary>
    ''' NetworkName, NoticeID and NotificationReason make up ToString, so the node text only shows a
    ''' change after UpdateNode runs.
    ''' </summary>
    Public NetworkName As String = "New Network"
    Public NotificationReason As String = "C"
    ''' <summary>
    ''' AddBeam copies this value into each new beam, OrbitalPosition returns it, and EditNotice
    ''' overwrites it only when the orbital move succeeds.
    ''' </summary>
    Public OrbitalLocation As Single = 0

    ''' <summary>
    ''' Specifies if the user is allowed to add Beam Databeams to this Notice
    ''' </summary>
    Public AllowAddBeam As Boolean = True

    ''' <summary>
    ''' Specifies if the user is allowed to edit parameter of this Notice
    ''' </summary>
    Public AllowEdit As Boolean = True

    ''' <summary>
    ''' Specifies if the user is allowed to remove Beam Databeams from this Notice
    ''' </summary>
    Public AllowRemove As Boolean = True
#End Region
#Region "IBeamDataViewer"
    ''' <summary>
    ''' The tree node this notice is bound to, set by ToNode or SetNode. Every toolbar and menu
    ''' action works on this node rather than on a node passed in by the caller.
    ''' </summary>
    <NonSerialized()> Private objNode As TreeNode = Nothing
    ''' <summary>
    ''' The menu and toolbar items are built once and kept, so that their Enabled states can be
    ''' refreshed on each request and DisposeIBeamDataViewer can release them.
    ''' </summary>
    <NonSerialized()> Private objMenu As ContextMenuStrip = Nothing
    <NonSerialized()> Private mnuAddBeam As ToolStripMenuItem = Nothing
    <NonSerialized()> Private mnuEditNotice As ToolStripMenuItem = Nothing
    <NonSerialized()> Private mnuMove As ToolStripMenuItem = Nothing
    <NonSerialized()> Private mnuExportGIMS As ToolStripMenuItem = Nothing
    <NonSerialized()> Private mnuRemove As ToolStripMenuItem = Nothing
    <NonSerialized()> Private objToolBar As ToolStrip = Nothing
    <NonSerialized()> Private toolAddBeam As ToolStripButton = Nothing
    <NonSerialized()> Private toolEditNotice As ToolStripButton = Nothing
    <NonSerialized()> Private toolMove As ToolStripButton = Nothing
    <NonSerialized()> Private toolExportGIMS As ToolStripButton = Nothing
    <NonSerialized()> Private toolRemove As ToolStripButton = Nothing

#Region "Constructor"
    ''' <summary>
    ''' Default constructor
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' The parameters map one to one onto the five data fields. Clone uses this constructor, so the
    ''' Allow flags fall back to their True defaults.
    ''' </summary>
    Public Sub New(intNoticeID As Integer, strAdmin As String, strNetworkName As String, strNtfRsn As String, sngOrbitalPosition As Single)
        NoticeID = intNoticeID
        Admin = strAdmin
        NetworkName = strNetworkName
        NotificationReason = strNtfRsn
        OrbitalLocation = sngOrbitalPosition
    End Sub

#End Region

    ''' <summary>
    ''' The owning viewer supplies ParentForm as the owner of dialogs, is handed on to new beam
    ''' nodes, and is told to refresh after a move.
    ''' </summary>
    <NonSerialized()> Private cBeamDataViewer As ctrlBeamDataViewer

    Public Overrides Function ToString() As String
        ' With the defaults this gives "1, New Network, C".
        Return NoticeID & ", " & NetworkName & ", " & NotificationReason
    End Function

    ''' <summary>
    ''' Builds a node, fills it through UpdateNode, and then binds both the node and the viewer, so
    ''' later menu actions act on this node.
    ''' </summary>
    Public Function ToNode(sender As ctrlBeamDataViewer) As Windows.Forms.TreeNode
        Dim objReturn As New TreeNode(ToString)
        UpdateNode(objReturn)

        objNode = objReturn
        cBeamDataViewer = sender
        Return objReturn
    End Function

    ''' <summary>
    ''' Setting Tag to Me is what lets RetrieveBeamKeys, EditNotice and the export check find the
    ''' data objects by testing each node's Tag type.
    ''' </summary>
    Public Function UpdateNode(ByRef obj As TreeNode) As Windows.Forms.TreeNode
        obj.Text = ToString()
        obj.ImageKey = "CFOLDER"
        obj.SelectedImageKey = "CFOLDER"
        obj.Tag = Me

        Return obj
    End Function

    ''' <summary>
    ''' Returns the ToKey of each child whose Tag is a bBeamData and skips untagged children and
    ''' other kinds of children. The result is an empty list when there are no beam children.
    ''' </summary>
    Public Function RetrieveBeamKeys(node As TreeNode, Optional ignoreNode As TreeNode = Nothing) As List(Of String)
        Dim objReturn As New List(Of String)
        For Each objNode As TreeNode In node.Nodes
            ' The skip uses reference identity, so only that exact node is left out, not another
            ' node with the same text.
            If ignoreNode IsNot Nothing AndAlso ignoreNode Is objNode Then Continue For

            If objNode.Tag IsNot Nothing AndAlso TypeOf (objNode.Tag) Is bBeamData Then
                objReturn.Add(DirectCast(objNode.Tag, bBeamData).ToKey)
            End If
        Next
        Return objReturn
    End Function

    ''' <summary>
    ''' Collects the keys of the existing beams in the same way as RetrieveBeamKeys and gives them
    ''' to the dialog with a new bBeamData. It returns the new node on OK and Nothing when the
    ''' dialog is cancelled.
    ''' </summary>
    Private Function AddBeam(node As TreeNode) As TreeNode
        Using dialog As New frmAddBeam
            Dim objBeamData As New bBeamData
            Dim lstBeamKeys As New List(Of String)
            For Each objChild As TreeNode In node.Nodes
                If objChild.Tag IsNot Nothing AndAlso TypeOf (objChild.Tag) Is bBeamData Then
                    lstBeamKeys.Add(DirectCast(objChild.Tag, bBeamData).ToKey)
                End If
            Next

            dialog.Initialize(lstBeamKeys, objBeamData)
            If dialog.ShowDialog = DialogResult.OK Then
                'Set beamdata
                objBeamData.OrbitalLocation = OrbitalLocation
                objBeamData.Direction = dialog.Direction
                objBeamData.Name = dialog.BeamName

                ' The new beam node shares this notice's viewer.
                Dim objBeamNode As TreeNode = objBeamData.ToNode(cBeamDataViewer)
                node.Nodes.Add(objBeamNode)
                node.TreeView.SelectedNode = objBeamNode
                objBeamNode.EnsureVisible()
                Return objBeamNode
            End If
        End Using
        Return Nothing
    End Function

    ''' <summary>
    ''' Needs node.Parent to be set, because the IDs of the sibling notices are read from the
    ''' parent's children. It returns True on OK and False on cancel.
    ''' </summary>
    Private Function EditNotice(node As TreeNode) As Boolean
        Using dialog As New frmAddNotice
            Dim lstNoticeIDs As New List(Of Integer)
            For Each objNode As TreeNode In node.Parent.Nodes
                If objNode IsNot node Then
                    If objNode.Tag IsNot Nothing AndAlso TypeOf (objNode.Tag) Is bNoticeData Then
                        lstNoticeIDs.Add(DirectCast(objNode.Tag, bNoticeData).NoticeID)
                    End If
                End If
            Next
            dialog.Initialize(lstNoticeIDs, Me)
            If dialog.ShowDialog = DialogResult.OK Then
                'Update data and node
                Dim blnSuccess As Boolean = True
                ' The orbital move runs before any field is assigned, and its result only decides
                ' the location. For example, editing 10.5 to 12 with a failed move still saves the
                ' new ID, admin, name and reason, but OrbitalLocation stays 10.5.
                If Me.OrbitalPosition <> dialog.OrbitalLocation Then blnSuccess = GlobalRoutines.PerformMoveOrbitalLocation(ParentForm(), objNode, Me.OrbitalLocation, dialog.OrbitalLocation)

                Me.NoticeID = dialog.NoticeID
                Me.Admin = dialog.Admin
                Me.NetworkName = dialog.NetworkName
                Me.NotificationReason = dialog.NotificationReason
                If blnSuccess Then Me.OrbitalLocation = dialog.OrbitalLocation
                ' Refreshes the node text so that it shows the new ID, name and reason.
                UpdateNode(node)

                Return True
            End If
        End Using

        Return False
    End Function


    ''' <summary>
    ''' Returns Nothing when no viewer is bound yet, and callers then pass Nothing as the dialog
    ''' owner.
    ''' </summary>
    Private Function ParentForm() As Form
        If cBeamDataViewer Is Nothing Then
            Return Nothing
        Else
            Return cBeamDataViewer.ParentForm
        End If
    End Function

    ''' <summary>
    ''' Returns True when the dialog confirms the same position, the result of
    ''' GlobalRoutines.PerformMoveOrbitalLocation when the position differs, and False on cancel. It
    ''' does not assign OrbitalLocation itself.
    ''' </summary>
    Private Function MoveOrbitalLocation(node As TreeNode) As Boolean
        Using dialog As New frmSatellitePosition
            dialog.Initialize(OrbitalLocation)
            If dialog.ShowDialog(ParentForm) = DialogResult.OK Then
                If dialog.Position <> OrbitalLocation Then
                    Return GlobalRoutines.PerformMoveOrbitalLocation(ParentForm, objNode, OrbitalLocation, dialog.Position)
                Else
                    'Nothing changed
                    Return True
                End If
            End If
        End Using

        Return False
    End Function

    ''' <summary>
    ''' Disposes every menu and toolbar item but leaves the fields set. Because ConstructMenu and
    ''' ConstructToolBar only build items when their field is Nothing, they will not build new items
    ''' after this.
    ''' </summary>
    Public Sub DisposeIBeamDataViewer() Implements ctrlBeamDataViewer.IBeamDataViewer.DisposeIBeamDataViewer
        If objMenu IsNot Nothing Then objMenu.Dispose()
        If mnuAddBeam IsNot Nothing Then mnuAddBeam.Dispose()
        If mnuEditNotice IsNot Nothing Then mnuEditNotice.Dispose()
        If mnuMove IsNot Nothing Then mnuMove.Dispose()
        If mnuExportGIMS IsNot Nothing Then mnuExportGIMS.Dispose()
        If mnuRemove IsNot Nothing Then mnuRemove.Dispose()
        If objToolBar IsNot Nothing Then objToolBar.Dispose()
        If toolAddBeam IsNot Nothing Then toolAddBeam.Dispose()
        If toolEditNotice IsNot Nothing Then toolEditNotice.Dispose()
        If toolMove IsNot Nothing Then toolMove.Dispose()
        If toolExportGIMS IsNot Nothing Then toolExportGIMS.Dispose()
        If toolRemove IsNot Nothing Then toolRemove.Dispose()
    End Sub

    ''' <summary>
    ''' Node text always comes from ToString. Changes go through the Edit Notice dialog, never
    ''' through in-place label editing.
    ''' </summary>
    Public Function AllowNodeLabelEdit() As Boolean Implements ctrlBeamDataViewer.IBeamDataViewer.AllowNodeLabelEdit
        Return False
    End Function

    Public Function CheckChildrenForDiagrams() As Boolean Implements ctrlBeamDataViewer.IBeamDataViewer.CheckChildrenForDiagrams
        Return False
    End Function

    ''' <summary>
    ''' Always False, and the ByRef outputs are left as the caller passed them.
    ''' </summary>
    Public Function IsError(ByRef strErrorText As String, ByRef strButtonText As String, ByRef imgButton As Image) As Boolean Implements ctrlBeamDataViewer.IBeamDataViewer.IsError
        'Class does not have any errors
        Return False
    End Function

    Public Sub ErrorButton(sender As ctrlBeamDataViewer, node As TreeNode) Implements ctrlBeamDataViewer.IBeamDataViewer.ErrorButton
        'Class does not have any errors
    End Sub

    ''' <summary>
    ''' Never returns Nothing, because it wraps the non-nullable OrbitalLocation.
    ''' </summary>
    Public Function OrbitalPosition() As Single? Implements ctrlBeamDataViewer.IBeamDataViewer.OrbitalPosition
        Return Me.OrbitalLocation
    End Function

    Public Function ToAGGSODiagram(sender As ctrlBeamDataViewer, node As TreeNode) As ctrlAGGSOViewer.Diagram Implements ctrlBeamDataViewer.IBeamDataViewer.ToAGGSODiagram
        'A notice can not return a AGGSO diagram
        Return Nothing
    End Function

    Public Function ToBeamDiagram(sender As ctrlBeamDataViewer, node As TreeNode) As ctrlBeamViewer.Diagram Implements ctrlBeamDataViewer.IBeamDataViewer.ToBeamDiagram
        'A notice can not return a beam diagram
        Return Nothing
    End Function

    ''' <summary>
    ''' The menu is built on the first call, and every call re-applies the Enabled states from the
    ''' current flags and parent node.
    ''' </summary>
    Public Function ToContextMenu() As Windows.Forms.ContextMenuStrip Implements ctrlBeamDataViewer.IBeamDataViewer.ToContextMenu
        ConstructMenu()

        Return objMenu
    End Function

    Public Function ToToolBar() As Windows.Forms.ToolStrip Implements ctrlBeamDataViewer.IBeamDataViewer.ToToolBar
        ConstructToolBar()

        Return objToolBar
    End Function

    ''' <summary>
    ''' Rebinds the viewer and the node. A clone needs this before its menu actions can work,
    ''' because Clone leaves both Nothing.
    ''' </summary>
    Public Sub SetNode(parent As ctrlBeamDataViewer, node As Windows.Forms.TreeNode) Implements ctrlBeamDataViewer.IBeamDataViewer.SetNode
        cBeamDataViewer = parent
        objNode = node
    End Sub

    ''' <summary>
    ''' Copies only the five data fields. The Allow flags, the node and the viewer are not carried
    ''' over.
    ''' </summary>
    Public Function Clone() As ctrlBeamDataViewer.IBeamDataViewer Implements ctrlBeamDataViewer.IBeamDataViewer.Clone
        Return New bNoticeData(NoticeID, Admin, NetworkName, NotificationReason, OrbitalLocation)
    End Function

    Public Function ICloneable_Clone() As Object Implements ICloneable.Clone
        Return Me.Clone
    End Function

    ''' <summary>
    ''' Applies the new position directly and sets blnRemove to False so the notice stays in the
    ''' tree. The node and the old position are not used.
    ''' </summary>
    Public Sub MoveOrbitalLocation(node As TreeNode, oldSatPos As Single, newSatPos As Single, ByRef blnRemove As Boolean) Implements ctrlBeamDataViewer.IBeamDataViewer.MoveOrbitalLocation
        OrbitalLocation = newSatPos
        blnRemove = False

    End Sub

    ''' <summary>
    ''' A notice has no message to add to the move report.
    ''' </summary>
    Public Function MoveOrbitalLocationMessage(node As System.Windows.Forms.TreeNode) As ctrlMessageList.Item Implements ctrlBeamDataViewer.IBeamDataViewer.MoveOrbitalLocationMessage
        Return Nothing
    End Function

    ''' <summary>
    ''' Must run after ConstructToolBar has created the buttons. The Move button follows AllowEdit
    ''' because moving changes a notice parameter.
    ''' </summary>
    Private Sub UpdateToolBarItems()
        toolAddBeam.Enabled = AllowAddBeam
        toolEditNotice.Enabled = AllowEdit
        toolMove.Enabled = AllowEdit
        ' Export is enabled only when Main.ITU_GIMS is set and the parent node's Tag is a
        ' bDataSetData. A notice with no parent, or under any other kind of node, gets a disabled
        ' button.
        toolExportGIMS.Enabled = Main.ITU_GIMS IsNot Nothing AndAlso objNode IsNot Nothing AndAlso objNode.Parent IsNot Nothing AndAlso objNode.Parent.Tag IsNot Nothing AndAlso TypeOf (objNode.Parent.Tag) Is bDataSetData
        toolRemove.Enabled = AllowRemove
    End Sub

    ''' <summary>
    ''' Uses the same rules as UpdateToolBarItems, so the menu and the toolbar always agree.
    ''' </summary>
    Private Sub UpdateContextMenuItems()
        mnuAddBeam.Enabled = AllowAddBeam
        mnuEditNotice.Enabled = AllowEdit
        mnuMove.Enabled = AllowEdit
        mnuExportGIMS.Enabled = Main.ITU_GIMS IsNot Nothing AndAlso objNode IsNot Nothing AndAlso objNode.Parent IsNot Nothing AndAlso objNode.Parent.Tag IsNot Nothing AndAlso TypeOf (objNode.Parent.Tag) Is bDataSetData
        mnuRemove.Enabled = AllowRemove
    End Sub

    ''' <summary>
    ''' The Name strings set here are what mnu_Click matches on, so each must stay unique within the
    ''' menu.
    ''' </summary>
    Private Sub ConstructMenu()
        If objMenu Is Nothing Then
            objMenu = New ContextMenuStrip()
            mnuAddBeam = New ToolStripMenuItem
            With mnuAddBeam
                .Name = "mnuAddBeam"
                .Text = "Add Beam"
                .Image = My.Resources.add1
                AddHandler .Click, AddressOf mnu_Click
            End With
            objMenu.Items.Add(mnuAddBeam)

            mnuEditNotice = New ToolStripMenuItem
            With mnuEditNotice
                .Name = "mnuEditNotice"
                .Text = "Edit Notice"
                .Image = My.Resources.edit2
                AddHandler .Click, AddressOf mnu_Click
            End With
            objMenu.Items.Add(mnuEditNotice)

            mnuMove = New ToolStripMenuItem
            With mnuMove
                .Name = "mnuMove"
                .Text = "Move Orbital Location"
                .Image = My.Resources.globe
                AddHandler .Click, AddressOf mnu_Click
            End With
            objMenu.Items.Add(mnuMove)

            ' Separators set the export entry and the remove entry apart from the editing entries.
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

        UpdateContextMenuItems()
    End Sub

    ''' <summary>
    ''' The buttons are image-only, but Text is still set because a ToolStripButton shows it as the
    ''' tooltip by default.
    ''' </summary>
    Private Sub ConstructToolBar()
        If objToolBar Is Nothing Then
            objToolBar = New ToolStrip()
            objToolBar.GripStyle = ToolStripGripStyle.Hidden

            toolAddBeam = New ToolStripButton
            With toolAddBeam
                .Name = "toolAddBeam"
                .Text = "Add Beam"
                .DisplayStyle = ToolStripItemDisplayStyle.Image
                .Image = My.Resources.add1
                AddHandler .Click, AddressOf tool_Click
            End With
            objToolBar.Items.Add(toolAddBeam)

            toolEditNotice = New ToolStripButton
            With toolEditNotice
                .Name = "toolEditNotice"
                .Text = "Edit Notice"
                .DisplayStyle = ToolStripItemDisplayStyle.Image
                .Image = My.Resources.edit2
                AddHandler .Click, AddressOf tool_Click
            End With
            objToolBar.Items.Add(toolEditNotice)

            toolMove = New ToolStripButton
            With toolMove
                .Name = "toolMove"
                .Text = "Move Orbital Location"
                .DisplayStyle = ToolStripItemDisplayStyle.Image
                .Image = My.Resources.globe
                AddHandler .Click, AddressOf tool_Click
            End With
            objToolBar.Items.Add(toolMove)

            objToolBar.Items.Add(New ToolStripSeparator())

            toolExportGIMS = New ToolStripButton
            With toolExportGIMS
                .Name = "toolExportGIMS"
                .Text = "Export to GIMS DB"
                .DisplayStyle = ToolStripItemDisplayStyle.Image
                .Image = My.Resources.database_export
                AddHandler .Click, AddressOf tool_Click
            End With
            objToolBar.Items.Add(toolExportGIMS)

            objToolBar.Items.Add(New ToolStripSeparator())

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
    ''' Dispatches on the button Name. Menu clicks arrive here through mnu_Click with the toolbar
    ''' button fields, so they only take effect once ConstructToolBar has created those buttons.
    ''' </summary>
    Private Sub tool_Click(sender As Object, e As EventArgs)
        If TypeOf (sender) Is ToolStripButton Then
            Select Case DirectCast(sender, ToolStripButton).Name
                Case toolAddBeam.Name
                    AddBeam(objNode)
                Case toolEditNotice.Name
                    EditNotice(objNode)
                Case toolMove.Name
                    If MoveOrbitalLocation(objNode) Then
                        ' Refreshes the viewer only when MoveOrbitalLocation reports success,
                        ' which includes the case where the position was unchanged.
                        cBeamDataViewer.RefreshDisplay(False)
                    End If
                Case toolExportGIMS.Name
                    ' Exports the bound notice node, using the viewer's form as the dialog owner.
                    GlobalRoutines.ExportToGIMSDB(ParentForm(), objNode)
                Case toolRemove.Name
                    ' Detaches the node from its tree. This object and its menu items are not
                    ' disposed here.
                    objNode.Remove()
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Every menu entry forwards to the matching toolbar button, so each action is handled in one
    ''' place, in tool_Click.
    ''' </summary>
    Private Sub mnu_Click(sender As Object, e As EventArgs)
        If TypeOf (sender) Is ToolStripMenuItem Then
            Select Case DirectCast(sender, ToolStripMenuItem).Name
                Case mnuAddBeam.Name
                    tool_Click(toolAddBeam, Nothing)
                Case mnuEditNotice.Name
                    tool_Click(toolEditNotice, Nothing)
                Case mnuMove.Name
                    tool_Click(toolMove, Nothing)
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
    ''' Set after the first Dispose call, so that later calls do not release the items again.
    ''' </summary>
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Items are only disposed on the explicit Dispose path (disposing True), not from a
        ' finalizer path.
        If Not Me.disposedValue Then
            If disposing Then
                DisposeIBeamDataViewer()
            End If
        End If
        ' Set on every call, including calls with disposing False.
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        ' No finalizer is declared in this class. SuppressFinalize still keeps any finalizer from
        ' running once Dispose has been called.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
End Namespace
