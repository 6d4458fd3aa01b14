' Acts as the service-area heading node for one orbital location in a beam-data tree, and supplies
' that node's context menu and toolbar. ToNode or SetNode binds the object to its tree node and
' viewer, and this must happen before any click, because adding and removing work on those fields.
' Menu clicks are forwarded to the toolbar handler, so both routes run the same code. Adding asks
' a dialog for a name and number, then inserts a new service-area child so the numeric order is
' kept. The UI fields are NonSerialized, so only Name and OrbitalLocation survive serialization.
Imports ITUAPI.GIMS

Namespace BeamDataObjects
<Serializable> Public Class bServiceAreaHeader
	Implements ctrlBeamDataViewer.IBeamDataViewer
	Implements System.ICloneable
	Implements IDisposable


	''' <summary>
	''' Used as the tree node label through ToString.
	''' </summary>
	Public Name As String = "SA (Service Areas)"
	''' <summary>
	''' Returned by OrbitalPosition and replaced by MoveOrbitalLocation.
	''' </summary>
	Public OrbitalLocation As Single = 0.0F

	''' <summary>
	''' After deserialization these fields are Nothing until ToNode or SetNode binds the object
	''' again. The menu and toolbar fields are rebuilt lazily on first request.
	''' </summary>
	<NonSerialized()> Private cBeamDataViewer As ctrlBeamDataViewer
	<NonSerialized()> Private objNode As System.Windows.Forms.TreeNode = Nothing
	<NonSerialized()> Private objMenu As System.Windows.Forms.ContextMenuStrip = Nothing
	<NonSerialized()> Private mnuAddSA As System.Windows.Forms.ToolStripMenuItem = Nothing
	<NonSerialized()> Private mnuRemove As System.Windows.Forms.ToolStripMenuItem = Nothing
	<NonSerialized()> Private objToolBar As System.Windows.Forms.ToolStrip = Nothing
	<NonSerialized()> Private toolAddSA As System.Windows.Forms.ToolStripButton = Nothing
	<NonSerialized()> Private toolRemove As System.Windows.Forms.ToolStripButton = Nothing

	Public Sub New(ByVal sngOrbitalLocation As Single)
		MyBase.New
		Me.OrbitalLocation = sngOrbitalLocation
	End Sub

	Public Sub New(ByVal strName As String, ByVal sngOrbitalLocation As Single)
		MyBase.New
		Me.Name = strName
		Me.OrbitalLocation = sngOrbitalLocation
	End Sub

	Public Overrides Function ToString() As String
		Return Me.Name
	End Function

	''' <summary>
	''' Tags the node with Me so viewer code can get from a node back to this object. Calling it
	''' again replaces the stored node and viewer, so later clicks act on the newest node.
	''' </summary>
	Public Function ToNode(ByVal sender As ctrlBeamDataViewer) As System.Windows.Forms.TreeNode
		Dim objNode As New System.Windows.Forms.TreeNode(Me.ToString())
		objNode.Tag = Me
		objNode.ImageKey = "SERVICEAREA_HEADING"
		objNode.SelectedImageKey = "SERVICEAREA_HEADING"
		Me.objNode = objNode
		Me.cBeamDataViewer = sender
		Return objNode
	End Function

	''' <summary>
	''' Numbers are normalized by parsing, so "007" becomes "7". Values like "0", "-3" or "abc" are
	''' skipped, and duplicates are kept. ignoreNode is compared by reference, and Nothing includes
	''' every child.
	''' </summary>
	Public Function RetrieveServiceAreaNumbers(ByVal node As System.Windows.Forms.TreeNode, Optional ByVal ignoreNode As System.Windows.Forms.TreeNode = Nothing) As System.Collections.Generic.List(Of String)
		Dim lstSANum As New System.Collections.Generic.List(Of String)
		For Each itmNode As System.Windows.Forms.TreeNode In node.Nodes
			If ignoreNode Is Nothing OrElse itmNode IsNot ignoreNode Then
				If itmNode.Tag IsNot Nothing AndAlso TypeOf (itmNode.Tag) Is bServiceAreaData Then
					Dim strNumber As String = CType(itmNode.Tag, bServiceAreaData).SANumber
					Dim intNumber As Integer = 0
					If Integer.TryParse(strNumber, intNumber) AndAlso intNumber > 0 Then
						lstSANum.Add(intNumber.ToString())
					End If
				End If
			End If
		Next
		Return lstSANum
	End Function

	''' <summary>
	''' Returns Nothing when no viewer is bound, so the dialog is then shown without an explicit
	''' owner.
	''' </summary>
	Private Function ParentForm() As System.Windows.Forms.Form
		If Me.cBeamDataViewer Is Nothing Then
			Return Nothing
		Else
			Return Me.cBeamDataViewer.ParentForm
		End If
	End Function

	''' <summary>
	''' Returns True only when the dialog is confirmed with OK. The first loop collects the same
	''' positive numbers that RetrieveServiceAreaNumbers(Me.objNode) returns. The dialog receives
	''' them along with a fresh ServiceArea_Data. Needs objNode to be bound.
	''' </summary>
	Private Function AddSA() As Boolean
		Dim lstSA As New System.Collections.Generic.List(Of String)
		For Each itmNode As System.Windows.Forms.TreeNode In Me.objNode.Nodes
			If itmNode.Tag IsNot Nothing AndAlso TypeOf (itmNode.Tag) Is bServiceAreaData Then
				Dim strNumber As String = CType(itmNode.Tag, bServiceAreaData).SANumber
				Dim intNumber As Integer = 0
				If Integer.TryParse(strNumber, intNumber) AndAlso intNumber > 0 Then
					lstSA.Add(intNumber.ToString())
				End If
			End If
		Next

		Using frmDialog As New frmSA()
			frmDialog.Initialize(lstSA, New ServiceArea_Data(), "Add Service Area")

			If frmDialog.ShowDialog(ParentForm()) = System.Windows.Forms.DialogResult.OK Then
				' The orbital location is looked up from the tree node rather than taken from this
				' object's OrbitalLocation field.
				Dim objSABuild As New bServiceAreaData(Nothing, GlobalRoutines.LookupOrbitalLocation(Me.objNode), frmDialog.SAName, frmDialog.Number, True)

				Dim objSANode As System.Windows.Forms.TreeNode = objSABuild.ToNode(Me.cBeamDataViewer)
				Dim objInsertNode As System.Windows.Forms.TreeNode = Nothing
				' Inserts before the first child whose number is greater than the new one. For
				' example, with children 1, 3, 5 and a new 4, the node goes before 5 at index 2. A
				' new 6 finds no match and is appended. Children whose numbers don't parse are
				' passed over. If the dialog's number doesn't parse, the node is appended.
				For Each itmNode As System.Windows.Forms.TreeNode In Me.objNode.Nodes
					If itmNode.Tag IsNot Nothing AndAlso TypeOf (itmNode.Tag) Is bServiceAreaData Then
						Dim strNumber As String = CType(itmNode.Tag, bServiceAreaData).SANumber
						Dim intNumber As Integer = 0
						Dim intNewNumber As Integer = 0
						If Integer.TryParse(strNumber, intNumber) AndAlso Integer.TryParse(frmDialog.Number, intNewNumber) AndAlso intNewNumber < intNumber Then
							objInsertNode = itmNode
							Exit For
						End If
					End If
				Next
				If objInsertNode Is Nothing Then
					Me.objNode.Nodes.Add(objSANode)
				Else
					Me.objNode.Nodes.Insert(objInsertNode.Index, objSANode)
				End If
				' Assumes the header node is still in a TreeView. Selecting the new node and
				' calling EnsureVisible expands parents and scrolls it into view.
				Me.objNode.TreeView.SelectedNode = objSANode
				objSANode.EnsureVisible()

				Return True
			End If
		End Using

		Return False
	End Function

	''' <summary>
	''' Disposes only the menu and toolbar items. The fields keep their references afterwards, so
	''' ConstructMenu and ConstructToolBar see them as non-Nothing and do not build new ones.
	''' </summary>
	Public Sub DisposeIBeamDataViewer() Implements ctrlBeamDataViewer.IBeamDataViewer.DisposeIBeamDataViewer
		If Me.objMenu IsNot Nothing Then
			Me.objMenu.Dispose()
		End If
		If Me.mnuAddSA IsNot Nothing Then
			Me.mnuAddSA.Dispose()
		End If
		If Me.mnuRemove IsNot Nothing Then
			Me.mnuRemove.Dispose()
		End If
		If Me.objToolBar IsNot Nothing Then
			Me.objToolBar.Dispose()
		End If
		If Me.toolAddSA IsNot Nothing Then
			Me.toolAddSA.Dispose()
		End If
		If Me.toolRemove IsNot Nothing Then
			Me.toolRemove.Dispose()
		End If
	End Sub

	Public Function AllowNodeLabelEdit() As Boolean Implements ctrlBeamDataViewer.IBeamDataViewer.AllowNodeLabelEdit
		Return False
	End Function

	Public Function CheckChildrenForDiagrams() As Boolean Implements ctrlBeamDataViewer.IBeamDataViewer.CheckChildrenForDiagrams
		Return True
	End Function

	Public Function IsError(ByRef strErrorText As String, ByRef strButtonText As String, ByRef imgButton As System.Drawing.Image) As Boolean Implements ctrlBeamDataViewer.IBeamDataViewer.IsError
		Return False
	End Function

	Public Sub ErrorButton(ByVal sender As ctrlBeamDataViewer, ByVal node As System.Windows.Forms.TreeNode) Implements ctrlBeamDataViewer.IBeamDataViewer.ErrorButton
	End Sub

	Public Function OrbitalPosition() As Single? Implements ctrlBeamDataViewer.IBeamDataViewer.OrbitalPosition
		Return Me.OrbitalLocation
	End Function

	''' <summary>
	''' The header produces no diagrams of its own, and both diagram methods return Nothing.
	''' </summary>
	Public Function ToAGGSODiagram(ByVal sender As ctrlBeamDataViewer, ByVal node As System.Windows.Forms.TreeNode) As ctrlAGGSOViewer.Diagram Implements ctrlBeamDataViewer.IBeamDataViewer.ToAGGSODiagram
		Return Nothing
	End Function
	Public Function ToBeamDiagram(ByVal sender As ctrlBeamDataViewer, ByVal node As System.Windows.Forms.TreeNode) As ctrlBeamViewer.Diagram Implements ctrlBeamDataViewer.IBeamDataViewer.ToBeamDiagram
		Return Nothing
	End Function
	Public Function ToContextMenu() As System.Windows.Forms.ContextMenuStrip Implements ctrlBeamDataViewer.IBeamDataViewer.ToContextMenu
		Me.ConstructMenu()
		Return Me.objMenu
	End Function

	Public Function ToToolBar() As System.Windows.Forms.ToolStrip Implements ctrlBeamDataViewer.IBeamDataViewer.ToToolBar
		Me.ConstructToolBar()
		Return Me.objToolBar
	End Function

	Public Sub SetNode(ByVal parent As ctrlBeamDataViewer, ByVal node As System.Windows.Forms.TreeNode) Implements ctrlBeamDataViewer.IBeamDataViewer.SetNode
		Me.cBeamDataViewer = parent
		Me.objNode = node
	End Sub

	''' <summary>
	''' Copies only Name and OrbitalLocation. The clone is unbound and needs ToNode or SetNode
	''' before its menu or toolbar commands can work.
	''' </summary>
	Public Function Clone() As ctrlBeamDataViewer.IBeamDataViewer Implements ctrlBeamDataViewer.IBeamDataViewer.Clone
		Return New bServiceAreaHeader(Me.Name, Me.OrbitalLocation)
	End Function

	Public Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
		Return Me.Clone
	End Function

	''' <summary>
	''' Takes the new position and always sets blnRemove to False, so the header is kept after a
	''' move. The node and oldSatPos are not used.
	''' </summary>
	Public Sub MoveOrbitalLocation(ByVal node As System.Windows.Forms.TreeNode, ByVal oldSatPos As Single, ByVal newSatPos As Single, ByRef blnRemove As Boolean) Implements ctrlBeamDataViewer.IBeamDataViewer.MoveOrbitalLocation
		Me.OrbitalLocation = newSatPos
		blnRemove = False
	End Sub

	Public Function MoveOrbitalLocationMessage(ByVal node As System.Windows.Forms.TreeNode) As ctrlMessageList.Item Implements ctrlBeamDataViewer.IBeamDataViewer.MoveOrbitalLocationMessage
		Return Nothing
	End Function

	Private Sub UpdateToolBarItems()
	End Sub

	Private Sub UpdateContextMenuItems()
	End Sub

	''' <summary>
	''' Builds the menu once and reuses the same items on every later call. Both items share
	''' mnu_Click, which tells them apart by their Name.
	''' </summary>
	Private Sub ConstructMenu()
		If Me.objMenu Is Nothing Then
			Me.objMenu = New System.Windows.Forms.ContextMenuStrip()

			Me.mnuAddSA = New System.Windows.Forms.ToolStripMenuItem()
			With Me.mnuAddSA
				.Name = "mnuAddSA"
				.Text = "Add Service Area Diagram"
				.Image = My.Resources.add_sa
				AddHandler .Click, AddressOf Me.mnu_Click
			End With
			Me.objMenu.Items.Add(Me.mnuAddSA)
			Me.objMenu.Items.Add(New System.Windows.Forms.ToolStripSeparator())

			Me.mnuRemove = New System.Windows.Forms.ToolStripMenuItem()
			With Me.mnuRemove
				.Name = "mnuRemove"
				.Text = "Remove"
				.Image = My.Resources.delete5
				AddHandler .Click, AddressOf Me.mnu_Click
			End With
			Me.objMenu.Items.Add(Me.mnuRemove)
		End If
		Me.UpdateContextMenuItems()
	End Sub

	''' <summary>
	''' Builds the toolbar once, like ConstructMenu. The buttons' Name values are what tool_Click
	''' compares against, so renaming them changes the dispatch.
	''' </summary>
	Private Sub ConstructToolBar()
		If Me.objToolBar Is Nothing Then
			Me.objToolBar = New System.Windows.Forms.ToolStrip()
			Me.objToolBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden

			Me.toolAddSA = New System.Windows.Forms.ToolStripButton()
			With Me.toolAddSA
				.Name = "toolAddSA"
				.Text = "Add Service Area Diagram"
				.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
				.Image = My.Resources.add_sa
				AddHandler .Click, AddressOf Me.tool_Click
			End With
			Me.objToolBar.Items.Add(Me.toolAddSA)
			Me.objToolBar.Items.Add(New System.Windows.Forms.ToolStripSeparator())

			Me.toolRemove = New System.Windows.Forms.ToolStripButton()
			With Me.toolRemove
				.Name = "toolRemove"
				.Text = "Remove"
				.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
				.Image = My.Resources.delete5
				AddHandler .Click, AddressOf Me.tool_Click
			End With
			Me.objToolBar.Items.Add(Me.toolRemove)
		End If
		Me.UpdateToolBarItems()
	End Sub

	''' <summary>
	''' Add refreshes the viewer only when AddSA returns True, so a cancelled dialog leaves the
	''' display alone. Remove detaches the header node, with its children, straight away without
	''' asking.
	''' </summary>
	Private Sub tool_Click(ByVal sender As Object, ByVal e As System.EventArgs)
		If TypeOf (sender) Is System.Windows.Forms.ToolStripButton Then
			Dim strName As String = CType(sender, System.Windows.Forms.ToolStripButton).Name
			If strName = Me.toolAddSA.Name Then
				If Me.AddSA() Then Me.cBeamDataViewer.RefreshDisplay(False)
			ElseIf strName = Me.toolRemove.Name Then
				Me.objNode.Remove()
			End If
		End If
	End Sub

	''' <summary>
	''' ConstructToolBar runs first so toolAddSA and toolRemove are not Nothing when the click is
	''' forwarded, even if the toolbar was never shown.
	''' </summary>
	Private Sub mnu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
		If TypeOf (sender) Is System.Windows.Forms.ToolStripMenuItem Then
			Dim strName As String = CType(sender, System.Windows.Forms.ToolStripMenuItem).Name
			Me.ConstructToolBar()
			If strName = Me.mnuAddSA.Name Then
				Me.tool_Click(Me.toolAddSA, Nothing)
			ElseIf strName = Me.mnuRemove.Name Then
				Me.tool_Click(Me.toolRemove, Nothing)
			End If
		End If
	End Sub

#Region "IDisposable Support"
	''' <summary>
	''' Set by the first Dispose call, so later calls skip the cleanup.
	''' </summary>
	Private disposedValue As Boolean ' To detect redundant calls

	' IDisposable
	Protected Overridable Sub Dispose(disposing As Boolean)
		' disposedValue becomes True even when disposing is False, so a later Dispose(True) will
		' not release the UI items.
		If Not Me.disposedValue Then
			If disposing Then
				Me.DisposeIBeamDataViewer()
			End If
		End If
		Me.disposedValue = True
	End Sub

	Public Sub Dispose() Implements IDisposable.Dispose
		Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub
#End Region

End Class
End Namespace
