' Represents a heading node with the image key GSO_HEADING in the beam data viewer's tree, and it
' carries no data of its own. Most interface members return fixed values. ToNode or SetNode
' records the tree node and the viewer that own this object. ToContextMenu and ToToolBar build
' their Remove item once and reuse it; both Remove paths delete the recorded node. The UI fields
' are not serialized, so only Name survives serialization, and Dispose releases the controls that
' were built.
Namespace BeamDataObjects
    <Serializable>
    Public Class bGSOHeader
        Implements ctrlBeamDataViewer.IBeamDataViewer, ICloneable, IDisposable


        ''' <summary>
        ''' Used as the node text through ToString, and it is the only state that Clone carries
        ''' over.
        ''' </summary>
        Public Name As String = "AG/GSO (Gain towards the GSO)"

        ''' <summary>
        ''' These UI references are skipped by serialization, so after deserialization they stay
        ''' Nothing until ToNode, SetNode or the menu and toolbar builders set them again.
        ''' </summary>
        <NonSerialized> Private cBeamDataViewer As ctrlBeamDataViewer
        <NonSerialized> Private objNode As TreeNode = Nothing
        <NonSerialized> Private objMenu As ContextMenuStrip = Nothing
        <NonSerialized> Private mnuRemove As ToolStripMenuItem = Nothing
        <NonSerialized> Private objToolBar As ToolStrip = Nothing
        <NonSerialized> Private toolRemove As ToolStripButton = Nothing

        Public Sub New()
        End Sub

        Public Sub New(ByVal strName As String)
            Name = strName
        End Sub

        Public Overrides Function ToString() As String
            Return Name
        End Function

        ''' <summary>
        ''' Builds a fresh node on each call and tags it with Me so the viewer can map the node back
        ''' to this object; the node stored here is replaced, so Remove acts on the node created
        ''' most recently.
        ''' </summary>
        Public Function ToNode(sender As ctrlBeamDataViewer) As TreeNode
            Dim objNode As New TreeNode(ToString())
            objNode.Tag = Me
            objNode.ImageKey = "GSO_HEADING"
            objNode.SelectedImageKey = "GSO_HEADING"
            ' Me is required because the local variable shadows the field of the same name.
            Me.objNode = objNode
            cBeamDataViewer = sender

            Return objNode
        End Function

#Region " Dispose "
        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Public Sub DisposeIBeamDataViewer() Implements ctrlBeamDataViewer.IBeamDataViewer.DisposeIBeamDataViewer
            ' Each control is created only when the menu or toolbar is first requested, hence the
            ' Nothing checks; the tree node and the viewer are not disposed here.
            If objMenu IsNot Nothing Then objMenu.Dispose()
            If mnuRemove IsNot Nothing Then mnuRemove.Dispose()
            If objToolBar IsNot Nothing Then objToolBar.Dispose()
            If toolRemove IsNot Nothing Then toolRemove.Dispose()
        End Sub

        ' IDisposable
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            ' The flag makes repeated Dispose calls harmless, because the controls are released at
            ' most once.
            If Not Me.disposedValue Then
                If disposing Then
                    DisposeIBeamDataViewer()
                    'Free other state (managed objects).
                End If

                'Free your own state (unmanaged objects).
                'Set large fields to null.
            End If
            Me.disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region


        ''' <summary>
        ''' Returns False, so the heading's label is fixed.
        ''' </summary>
        Public Function AllowNodeLabelEdit() As Boolean Implements ctrlBeamDataViewer.IBeamDataViewer.AllowNodeLabelEdit
            Return False
        End Function

        Public Function CheckChildrenForDiagrams() As Boolean Implements ctrlBeamDataViewer.IBeamDataViewer.CheckChildrenForDiagrams
            Return True
        End Function

        Public Function IsError(ByRef strErrorText As String, ByRef strButtonText As String, ByRef imgButton As System.Drawing.Image) As Boolean Implements ctrlBeamDataViewer.IBeamDataViewer.IsError
            Return False
        End Function

        Public Sub ErrorButton(sender As ctrlBeamDataViewer, node As TreeNode) Implements ctrlBeamDataViewer.IBeamDataViewer.ErrorButton

        End Sub

        ''' <summary>
        ''' Nothing is returned instead of a number, so this heading has no orbital position rather
        ''' than a position of 0.
        ''' </summary>
        Public Function OrbitalPosition() As Single? Implements ctrlBeamDataViewer.IBeamDataViewer.OrbitalPosition
            Return Nothing
        End Function

        Public Function ToAGGSODiagram(sender As ctrlBeamDataViewer, node As TreeNode) As ctrlAGGSOViewer.Diagram Implements ctrlBeamDataViewer.IBeamDataViewer.ToAGGSODiagram
            Return Nothing
        End Function

        Public Function ToBeamDiagram(sender As ctrlBeamDataViewer, node As TreeNode) As ctrlBeamViewer.Diagram Implements ctrlBeamDataViewer.IBeamDataViewer.ToBeamDiagram
            Return Nothing
        End Function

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


        Public Function Clone() As ctrlBeamDataViewer.IBeamDataViewer Implements ctrlBeamDataViewer.IBeamDataViewer.Clone
            ' Copies only Name; the clone has no node, viewer, menu or toolbar until ToNode or
            ' SetNode is called on it.
            Return New bGSOHeader(Me.Name)
        End Function

        Public Function ICloneable_Clone() As Object Implements ICloneable.Clone
            Return Clone()
        End Function

        ''' <summary>
        ''' Ignores the positions and node and always tells the caller to keep this heading.
        ''' </summary>
        Public Sub MoveOrbitalLocation(node As TreeNode, oldSatPos As Single, newSatPos As Single, ByRef blnRemove As Boolean) Implements ctrlBeamDataViewer.IBeamDataViewer.MoveOrbitalLocation
            blnRemove = False
        End Sub

        Public Function MoveOrbitalLocationMessage(node As TreeNode) As ctrlMessageList.Item Implements ctrlBeamDataViewer.IBeamDataViewer.MoveOrbitalLocationMessage
            Return Nothing
        End Function


#Region " Toolbar "
        Private Sub UpdateToolBarItems()
        End Sub

#End Region


#Region " Context Menu "

        Private Sub UpdateContextMenuItems()
        End Sub


#End Region


        Private Sub ConstructMenu()
            ' Builds the menu only once, so the Click handler is attached a single time; later
            ' calls just run the refresh hook.
            If objMenu Is Nothing Then
                objMenu = New ContextMenuStrip

                mnuRemove = New ToolStripMenuItem()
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
                objToolBar = New ToolStrip
                ' Hiding the grip keeps the toolbar from being dragged by the user.
                objToolBar.GripStyle = ToolStripGripStyle.Hidden

                toolRemove = New ToolStripButton()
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

        Private Sub tool_Click(sender As Object, e As EventArgs)
            If TypeOf sender Is ToolStripButton Then
                ' Matches the button by Name rather than by reference.
                If DirectCast(sender, ToolStripButton).Name = toolRemove.Name Then
                    ' Detaches the recorded node from its tree, so ToNode or SetNode must have run
                    ' first.
                    objNode.Remove()
                End If
            End If
        End Sub

        Private Sub mnu_Click(sender As Object, e As EventArgs)
            If TypeOf sender Is ToolStripMenuItem Then
                ' Hands the click to the toolbar handler with toolRemove as sender, so the menu
                ' and the toolbar share one removal path.
                If DirectCast(sender, ToolStripMenuItem).Name = mnuRemove.Name Then
                    tool_Click(toolRemove, Nothing)
                End If
            End If
        End Sub

    End Class
End Namespace
