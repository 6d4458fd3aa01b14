' Represents a fixed, read-only label node in the beam data tree, with configurable text and image
' key. It offers no menu, toolbar, renaming, errors or diagrams, and it never binds to a viewer:
' ToNode takes no viewer and SetNode ignores its arguments. Cloning copies its two fields.
Imports Microsoft.VisualBasic.FileIO
Imports System
Imports ZendaDor.ctrlBeamDataViewer

Namespace BeamDataObjects

Public Class bLabelData
	Implements IBeamDataViewer
	Implements ICloneable
	Implements IDisposable

	Public Name As String = "New Label"
	''' <summary>
	''' Image list key used for both the normal and the selected image, so the node's icon stays the
	''' same when it is selected.
	''' </summary>
	Public ImageKey As String = "LABEL"

	Public Sub New()
	End Sub

	Public Sub New(ByVal strName As String, ByVal strImageKey As String)
		Name = strName
		ImageKey = strImageKey
	End Sub

	Public Overrides Function ToString() As String
		Return Name
	End Function

	''' <summary>
	''' Unlike the folder and dataset types, this takes no viewer and stores no node reference; the
	''' Tag still points back to this object.
	''' </summary>
	Public Function ToNode() As TreeNode
		Dim objValueNode As New TreeNode(ToString)
		objValueNode.ImageKey = ImageKey
		objValueNode.SelectedImageKey = ImageKey
		objValueNode.Tag = Me
		Return objValueNode
	End Function

	Public Sub DisposeIBeamDataViewer() Implements IBeamDataViewer.DisposeIBeamDataViewer
	End Sub

	''' <summary>
	''' Reports that label editing is not allowed for this node.
	''' </summary>
	Public Function AllowNodeLabelEdit() As Boolean Implements IBeamDataViewer.AllowNodeLabelEdit
		Return False
	End Function

	Public Function CheckChildrenForDiagrams() As Boolean Implements IBeamDataViewer.CheckChildrenForDiagrams
		Return False
	End Function

	Public Sub ErrorButton(ByVal sender As ctrlBeamDataViewer, ByVal node As TreeNode) Implements IBeamDataViewer.ErrorButton
	End Sub

	Public Function IsError(ByRef strErrorText As String, ByRef strButtonText As String, ByRef imgButton As Image) As Boolean Implements IBeamDataViewer.IsError
		Return False
	End Function

	Public Function OrbitalPosition() As Single? Implements IBeamDataViewer.OrbitalPosition
		Return Nothing
	End Function

	Public Function ToAGGSODiagram(ByVal sender As ctrlBeamDataViewer, ByVal node As TreeNode) As ctrlAGGSOViewer.Diagram Implements IBeamDataViewer.ToAGGSODiagram
		Return Nothing
	End Function

	Public Function ToBeamDiagram(ByVal sender As ctrlBeamDataViewer, ByVal node As TreeNode) As ctrlBeamViewer.Diagram Implements IBeamDataViewer.ToBeamDiagram
		Return Nothing
	End Function

	''' <summary>
	''' With no menu or toolbar, both methods return Nothing, and DisposeIBeamDataViewer has no
	''' controls to release.
	''' </summary>
	Public Function ToContextMenu() As ContextMenuStrip Implements IBeamDataViewer.ToContextMenu
		Return Nothing
	End Function

	Public Function ToToolBar() As ToolStrip Implements IBeamDataViewer.ToToolBar
		Return Nothing
	End Function

	''' <summary>
	''' Ignores its arguments, because this type keeps no node or viewer.
	''' </summary>
	Public Sub SetNode(ByVal parent As ctrlBeamDataViewer, ByVal node As TreeNode) Implements IBeamDataViewer.SetNode
	End Sub

	Public Function Clone() As IBeamDataViewer Implements IBeamDataViewer.Clone
		Return New bLabelData(Name, ImageKey)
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

#Region "IDisposable Support"
	Private disposedValue As Boolean ' To detect redundant calls

	' IDisposable
	Protected Overridable Sub Dispose(disposing As Boolean)
		' With nothing to release, this only records that disposal happened.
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
