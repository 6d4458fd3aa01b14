' Represents a plain folder node in the beam data tree that holds only a name and can be renamed
' in place. ToNode or SetNode must run first to record the node and viewer. ToToolBar then builds
' the single Rename button and subscribes to the tree's AfterLabelEdit event, so edited text flows
' back into Name. The context menu's Rename entry builds the toolbar if needed and forwards to the
' toolbar handler.
Imports Microsoft.VisualBasic.FileIO
Imports System
Imports ZendaDor.ctrlBeamDataViewer

Namespace BeamDataObjects

''' <summary>
''' Only Name is serialized; the view fields are Nothing after loading until ToNode or SetNode binds
''' the object again.
''' </summary>
<Serializable()>
Public Class bFolderData
	Implements IBeamDataViewer
	Implements ICloneable
	Implements IDisposable

	Public Name As String = "New Folder"

	<NonSerialized()> Private cBeamDataViewer As ctrlBeamDataViewer
	<NonSerialized()> Private objNode As TreeNode = Nothing
	<NonSerialized()> Private objMenu As ContextMenuStrip = Nothing
	<NonSerialized()> Private mnuRename As ToolStripMenuItem = Nothing
	<NonSerialized()> Private objToolBar As ToolStrip = Nothing
	<NonSerialized()> Private toolRename As ToolStripButton = Nothing
	''' <summary>
	''' The TreeView whose AfterLabelEdit event is subscribed, kept so DisposeIBeamDataViewer can
	''' remove the handler.
	''' </summary>
	<NonSerialized()> Private objTreeView As TreeView = Nothing

	Public Sub New()
	End Sub

	Public Sub New(ByVal strName As String)
		Name = strName
	End Sub

	Public Overrides Function ToString() As String
		Return Name
	End Function

	''' <summary>
	''' Creates a node whose Tag points back here, and stores the node and the viewer for later
	''' rename actions.
	''' </summary>
	Public Function ToNode(ByVal sender As ctrlBeamDataViewer) As TreeNode
		Dim objValueNode As New TreeNode(ToString)
		objValueNode.ImageKey = "CFOLDER"
		objValueNode.SelectedImageKey = "CFOLDER"
		objValueNode.Tag = Me
		objNode = objValueNode
		cBeamDataViewer = sender
		Return objValueNode
	End Function

	''' <summary>
	''' Unsubscribes from label edits first, then disposes whichever controls were built.
	''' </summary>
	Public Sub DisposeIBeamDataViewer() Implements IBeamDataViewer.DisposeIBeamDataViewer
		If (objTreeView IsNot Nothing) Then
			RemoveHandler objTreeView.AfterLabelEdit, AddressOf Me.nodeAfterLabelEdit
			objTreeView = Nothing
		End If
		If (toolRename IsNot Nothing) Then toolRename.Dispose()
		If (objToolBar IsNot Nothing) Then objToolBar.Dispose()
		If (objMenu IsNot Nothing) Then objMenu.Dispose()
		If (mnuRename IsNot Nothing) Then mnuRename.Dispose()
	End Sub

	''' <summary>
	''' Returns True, unlike the dataset and label types.
	''' </summary>
	Public Function CheckChildrenForDiagrams() As Boolean Implements IBeamDataViewer.CheckChildrenForDiagrams
		Return True
	End Function

	Public Function AllowNodeLabelEdit() As Boolean Implements IBeamDataViewer.AllowNodeLabelEdit
		Return True
	End Function

	Public Function IsError(ByRef strErrorText As String, ByRef strButtonText As String, ByRef imgButton As Image) As Boolean Implements IBeamDataViewer.IsError
		Return False
	End Function

	Public Sub ErrorButton(ByVal sender As ctrlBeamDataViewer, ByVal node As TreeNode) Implements IBeamDataViewer.ErrorButton
	End Sub

	Public Function OrbitalPosition() As Single? Implements IBeamDataViewer.OrbitalPosition
		Return Nothing
	End Function

	Public Function ToAGGSODiagram(ByVal sender As ctrlBeamDataViewer, ByVal node As TreeNode) As ctrlAGGSOViewer.Diagram Implements IBeamDataViewer.ToAGGSODiagram
		Return Nothing
	End Function

	Public Function ToBeamDiagram(ByVal sender As ctrlBeamDataViewer, ByVal node As TreeNode) As ctrlBeamViewer.Diagram Implements IBeamDataViewer.ToBeamDiagram
		Return Nothing
	End Function

	Public Function ToContextMenu() As ContextMenuStrip Implements IBeamDataViewer.ToContextMenu
		ConstructMenu()
		Return objMenu
	End Function

	Public Function ToToolBar() As ToolStrip Implements IBeamDataViewer.ToToolBar
		ConstructToolBar()
		Return objToolBar
	End Function

	Public Sub SetNode(ByVal parent As ctrlBeamDataViewer, ByVal node As TreeNode) Implements IBeamDataViewer.SetNode
		cBeamDataViewer = parent
		objNode = node
	End Sub

	''' <summary>
	''' Copies only the name; the clone has no node, viewer or controls until ToNode or SetNode
	''' binds it.
	''' </summary>
	Public Function Clone() As IBeamDataViewer Implements IBeamDataViewer.Clone
		Return New bFolderData(Name)
	End Function

	Public Function ICloneable_Clone() As Object Implements ICloneable.Clone
		Return Clone()
	End Function

	Public Sub MoveOrbitalLocation(ByVal node As TreeNode, ByVal oldSatPos As Single, ByVal newSatPos As Single, ByRef blnRemove As Boolean) Implements IBeamDataViewer.MoveOrbitalLocation
		blnRemove = False
	End Sub

	Public Function MoveOrbitalLocationMessage(ByVal node As TreeNode) As ctrlMessageList.Item Implements IBeamDataViewer.MoveOrbitalLocationMessage
		Return Nothing
	End Function

	''' <summary>
	''' Empty, because the only action, Rename, is never disabled.
	''' </summary>
	Private Sub UpdateToolBarItems()
	End Sub

	Private Sub UpdateContextMenuItems()
	End Sub

	Private Sub ConstructMenu()
		If (objMenu Is Nothing) Then
			objMenu = New ContextMenuStrip

			mnuRename = New ToolStripMenuItem
			With mnuRename
				.Name = "mnuRename"
				.Text = "Rename"
				.Image = My.Resources.rename
				AddHandler .Click, AddressOf Me.mnu_Click
			End With
			objMenu.Items.Add(mnuRename)
		End If
		UpdateContextMenuItems()
	End Sub

	Private Sub ConstructToolBar()
		If (objToolBar Is Nothing) Then
			objToolBar = New ToolStrip
			objToolBar.GripStyle = ToolStripGripStyle.Hidden

			toolRename = New ToolStripButton
			With toolRename
				.Name = "toolRename"
				.Text = "Rename"
				.DisplayStyle = ToolStripItemDisplayStyle.Image
				.Image = My.Resources.rename
				AddHandler .Click, AddressOf Me.tool_Click
				objToolBar.Items.Add(toolRename)
			End With
			' Because the subscription happens here, Name follows renames only after the toolbar
			' exists; objNode must be set and be in a TreeView. mnu_Click may call this method
			' repeatedly, and the Nothing check above prevents a second subscription.
			objTreeView = objNode.TreeView
			AddHandler objTreeView.AfterLabelEdit, AddressOf Me.nodeAfterLabelEdit
		End If
		UpdateToolBarItems()
	End Sub

	Private Sub tool_Click(ByVal sender As Object, ByVal e As EventArgs)
		If (TypeOf sender Is ToolStripButton) Then
			If (DirectCast(sender, ToolStripButton).Name = toolRename.Name) Then
				objNode.BeginEdit()
			End If
		End If
	End Sub

	Private Sub mnu_Click(ByVal sender As Object, ByVal e As EventArgs)
		If (TypeOf sender Is ToolStripMenuItem) Then
			If (DirectCast(sender, ToolStripMenuItem).Name = mnuRename.Name) Then
				' This forwards to the toolbar handler, which matches by button name. The
				' toolbar is built first so toolRename exists and the label edit handler is attached.
				ConstructToolBar()
				tool_Click(toolRename, Nothing)
			End If
		End If
	End Sub

	''' <summary>
	''' Ignores edits to other nodes in the same tree; a Nothing label from a cancelled edit keeps
	''' the node's existing text.
	''' </summary>
	Private Sub nodeAfterLabelEdit(ByVal sender As Object, ByVal e As NodeLabelEditEventArgs)
		If (e.Node Is objNode) Then
			If (e.Label Is Nothing) Then
				Name = e.Node.Text
			Else
				Name = e.Label
			End If
		End If
	End Sub

#Region "IDisposable Support"
	Private disposedValue As Boolean ' To detect redundant calls

	' IDisposable
	Protected Overridable Sub Dispose(disposing As Boolean)
		' Cleanup runs once; the flag stops later calls from unsubscribing or disposing again.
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
		GC.SuppressFinalize(Me)
	End Sub
#End Region

End Class

End Namespace
