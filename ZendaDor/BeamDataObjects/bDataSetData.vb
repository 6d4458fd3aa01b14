' Represents a dataset as a node in the beam data tree: it keeps a name, search criteria, a data
' source and a GIMS database reference. From that node the user can add networks beneath it,
' rename it, point it at another GIMS database, export it or remove it. ToNode or SetNode must run
' first, because they record the viewer control and the tree node that every later action works
' on. ToContextMenu and ToToolBar each build their controls once and route clicks by item name to
' tool_Click, which the menu handler reuses by passing it the matching toolbar button. A handler
' on the tree's AfterLabelEdit event copies edited node text back into Name until DetachLabelEdit
' removes it.
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO
Imports System
Imports ZendaDor.ctrlBeamDataViewer
Imports ZendaDor.SQL.Search
Imports ITUAPI.GIMS

Namespace BeamDataObjects

''' <summary>
''' Only the four public fields below are serialized; every field marked NonSerialized is view state
''' that comes back as Nothing after deserialization and is rebuilt through ToNode or SetNode and
''' the menu and toolbar construction.
''' </summary>
<Serializable()>
Public Class bDataSetData
	Implements IBeamDataViewer
	Implements ICloneable
	Implements IDisposable

	''' <summary>
	''' Shown as the node text through ToString, and overwritten by nodeAfterLabelEdit when the user
	''' renames the node.
	''' </summary>
	Public Name As String = "New Dataset"
	Public objCriteria As interfaceCriteria = Nothing
	Public objDataSource As OutputTreeObjects.DataSourceItem = Nothing
	Public objGIMSDB As GIMSDB = Nothing

	''' <summary>
	''' The viewer control that owns the tree, recorded by ToNode or SetNode; ParentForm and new
	''' notice nodes depend on it.
	''' </summary>
	<NonSerialized()> Private cBeamDataViewer As ctrlBeamDataViewer
	''' <summary>
	''' The tree node representing this dataset; add network, rename, export and remove all act on
	''' it.
	''' </summary>
	<NonSerialized()> Private objNode As TreeNode = Nothing
	<NonSerialized()> Private objMenu As ContextMenuStrip = Nothing
	<NonSerialized()> Private mnuAddNotice As ToolStripMenuItem = Nothing
	<NonSerialized()> Private mnuEditDataset As ToolStripMenuItem = Nothing
	<NonSerialized()> Private mnuRename As ToolStripMenuItem = Nothing
	<NonSerialized()> Private mnuExportGIMS As ToolStripMenuItem = Nothing
	<NonSerialized()> Private mnuRemove As ToolStripMenuItem = Nothing
	<NonSerialized()> Private objToolBar As ToolStrip = Nothing
	<NonSerialized()> Private toolAddNotice As ToolStripButton = Nothing
	<NonSerialized()> Private toolEditDataset As ToolStripButton = Nothing
	<NonSerialized()> Private toolRename As ToolStripButton = Nothing
	<NonSerialized()> Private toolExportGIMS As ToolStripButton = Nothing
	<NonSerialized()> Private toolRemove As ToolStripButton = Nothing
	''' <summary>
	''' Holds the TreeView whose AfterLabelEdit event was subscribed, so the handler can still be
	''' removed after the node has left the tree and its TreeView property is Nothing.
	''' </summary>
	<NonSerialized()> Private objLabelEditTree As TreeView = Nothing

	''' <summary>
	''' Parameterless form used by Clone; the database starts in the LOADING state rather than as
	''' Nothing.
	''' </summary>
	Public Sub New()
		objGIMSDB = New GIMSDB(GIMSDB.enumDataSource.LOADING)
	End Sub

	''' <summary>
	''' Builds a dataset from search criteria and a data source; as with the parameterless form, the
	''' GIMS database starts in the LOADING state.
	''' </summary>
	Public Sub New(ByVal strName As String, ByVal _objCriteria As interfaceCriteria, ByVal objDS As OutputTreeObjects.DataSourceItem)
		Name = strName
		objCriteria = _objCriteria
		objDataSource = objDS
		objGIMSDB = New GIMSDB(GIMSDB.enumDataSource.LOADING)
	End Sub

	''' <summary>
	''' Builds a dataset tied directly to a GIMS database path, with no criteria or data source.
	''' </summary>
	Public Sub New(ByVal strName As String, ByVal strGIMSPath As String)
		Name = strName
		objCriteria = Nothing
		objDataSource = Nothing
		objGIMSDB = New GIMSDB(strGIMSPath)
	End Sub

	''' <summary>
	''' Same as the path-only form, but it also passes a database name to GIMSDB.
	''' </summary>
	Public Sub New(ByVal strName As String, ByVal strGIMSDBName As String, ByVal strGIMSDBPath As String)
		Name = strName
		objCriteria = Nothing
		objDataSource = Nothing
		objGIMSDB = New GIMSDB(strGIMSDBName, strGIMSDBPath)
	End Sub

	Public Overrides Function ToString() As String
		Return Name
	End Function

	''' <summary>
	''' Creates the tree node and binds this object to it in both directions: Tag points back here,
	''' and objNode and cBeamDataViewer are stored for later menu and toolbar actions. Calling it
	''' again rebinds the object to the newest node.
	''' </summary>
	Public Function ToNode(ByVal sender As ctrlBeamDataViewer) As TreeNode
		Dim objValueNode As New TreeNode(ToString)
		objValueNode.ImageKey = "DATASET"
		objValueNode.SelectedImageKey = "DATASET"
		objValueNode.Tag = Me
		cBeamDataViewer = sender
		objNode = objValueNode
		Return objValueNode
	End Function

	''' <summary>
	''' Shows the add-network dialog for the given dataset node. On OK it appends a child notice
	''' node, selects it, scrolls it into view and returns it; any other result adds nothing and
	''' returns Nothing.
	''' </summary>
	Private Function AddNotice(ByVal node As TreeNode) As TreeNode
		Using objAddNoticeForm As New frmAddNotice
			Dim newNotice As New bNoticeData
			Dim lstNoticeIDs As New List(Of Integer)
			' Gathers the IDs of notices already under this dataset for the dialog; children whose
			' Tag is not a bNoticeData are skipped, so the list can be empty.
			For Each objChildNode As TreeNode In node.Nodes
				If objChildNode.Tag IsNot Nothing AndAlso TypeOf objChildNode.Tag Is bNoticeData Then
					Dim objNoticeData As bNoticeData = DirectCast(objChildNode.Tag, bNoticeData)
					lstNoticeIDs.Add(objNoticeData.NoticeID)
				End If
			Next

			objAddNoticeForm.Initialize(lstNoticeIDs, newNotice)
			If (objAddNoticeForm.ShowDialog() = DialogResult.OK) Then
				newNotice.NoticeID = objAddNoticeForm.NoticeID
				newNotice.Admin = objAddNoticeForm.Admin
				newNotice.NotificationReason = objAddNoticeForm.NotificationReason
				newNotice.NetworkName = objAddNoticeForm.NetworkName
				newNotice.OrbitalLocation = objAddNoticeForm.OrbitalLocation
				' The new notice node is bound to the same viewer control as this dataset.
				Dim objTreeNode As TreeNode = newNotice.ToNode(cBeamDataViewer)
				node.Nodes.Add(objTreeNode)
				node.TreeView.SelectedNode = objTreeNode
				objTreeNode.EnsureVisible()
				Return objTreeNode
			End If
		End Using
		Return Nothing
	End Function

	''' <summary>
	''' Owner form for message boxes; Nothing until ToNode or SetNode has recorded a viewer.
	''' </summary>
	Private Function ParentForm() As Form
		If cBeamDataViewer Is Nothing Then Return Nothing
		Return cBeamDataViewer.ParentForm
	End Function

	''' <summary>
	''' Removes the label edit subscription first so the tree stops calling into this object, then
	''' disposes whichever menu and toolbar controls were built; controls never built are still
	''' Nothing and are skipped.
	''' </summary>
	Public Sub DisposeIBeamDataViewer() Implements IBeamDataViewer.DisposeIBeamDataViewer
		DetachLabelEdit()
		If (objMenu IsNot Nothing) Then objMenu.Dispose()
		If (mnuAddNotice IsNot Nothing) Then mnuAddNotice.Dispose()
		If (mnuEditDataset IsNot Nothing) Then mnuEditDataset.Dispose()
		If (mnuRename IsNot Nothing) Then mnuRename.Dispose()
		If (mnuExportGIMS IsNot Nothing) Then mnuExportGIMS.Dispose()
		If (mnuRemove IsNot Nothing) Then mnuRemove.Dispose()
		If (objToolBar IsNot Nothing) Then objToolBar.Dispose()
		If (toolAddNotice IsNot Nothing) Then toolAddNotice.Dispose()
		If (toolEditDataset IsNot Nothing) Then toolEditDataset.Dispose()
		If (toolRename IsNot Nothing) Then toolRename.Dispose()
		If (toolExportGIMS IsNot Nothing) Then toolExportGIMS.Dispose()
		If (toolRemove IsNot Nothing) Then toolRemove.Dispose()
	End Sub

	Public Function AllowNodeLabelEdit() As Boolean Implements IBeamDataViewer.AllowNodeLabelEdit
		Return True
	End Function

	''' <summary>
	''' Returns False, whereas bFolderData returns True.
	''' </summary>
	Public Function CheckChildrenForDiagrams() As Boolean Implements IBeamDataViewer.CheckChildrenForDiagrams
		Return False
	End Function

	''' <summary>
	''' A dataset never reports an error, so the ByRef outputs are left untouched and ErrorButton
	''' has nothing to do.
	''' </summary>
	Public Function IsError(ByRef strErrorText As String, ByRef strButtonText As String, ByRef imgButton As Image) As Boolean Implements IBeamDataViewer.IsError
		Return False
	End Function

	Public Sub ErrorButton(ByVal sender As ctrlBeamDataViewer, ByVal node As TreeNode) Implements IBeamDataViewer.ErrorButton
	End Sub

	''' <summary>
	''' Datasets have no orbital position and produce no diagrams, so this and the two diagram
	''' methods return Nothing.
	''' </summary>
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
	''' Builds the menu on the first call and reuses it afterwards; item enablement is refreshed on
	''' every call.
	''' </summary>
	Public Function ToContextMenu() As ContextMenuStrip Implements IBeamDataViewer.ToContextMenu
		ConstructMenu()
		Return objMenu
	End Function

	Public Function ToToolBar() As ToolStrip Implements IBeamDataViewer.ToToolBar
		ConstructToolBar()
		Return objToolBar
	End Function

	''' <summary>
	''' Records the viewer and node without creating a node, giving the same binding that ToNode
	''' sets up.
	''' </summary>
	Public Sub SetNode(ByVal parent As ctrlBeamDataViewer, ByVal node As TreeNode) Implements IBeamDataViewer.SetNode
		cBeamDataViewer = parent
		objNode = node
	End Sub

	''' <summary>
	''' Copies the data fields through each member's own Clone; node, viewer, menu and toolbar are
	''' not copied, so the copy needs ToNode or SetNode before use. If objGIMSDB is Nothing here,
	''' the copy keeps the LOADING database from its parameterless constructor instead of Nothing.
	''' </summary>
	Public Function Clone() As IBeamDataViewer Implements IBeamDataViewer.Clone
		Dim objOut As New bDataSetData
		With objOut
			'Name
			.Name = Name

			'Criteria
			If objCriteria IsNot Nothing Then
				.objCriteria = objCriteria.Clone
			End If

			'DataSource
			If objDataSource IsNot Nothing Then
				.objDataSource = DirectCast(objDataSource.Clone, OutputTreeObjects.DataSourceItem)
			End If

			'GIMSDB
			If objGIMSDB IsNot Nothing Then
				.objGIMSDB = objGIMSDB.Clone
			End If
		End With
		Return objOut
	End Function

	Public Function ICloneable_Clone() As Object Implements ICloneable.Clone
		Return Clone()
	End Function

	''' <summary>
	''' Moving an orbital location never asks for this node to be removed.
	''' </summary>
	Public Sub MoveOrbitalLocation(ByVal node As TreeNode, ByVal oldSatPos As Single, ByVal newSatPos As Single, ByRef blnRemove As Boolean) Implements IBeamDataViewer.MoveOrbitalLocation
		blnRemove = False
	End Sub

	Public Function MoveOrbitalLocationMessage(ByVal node As TreeNode) As ctrlMessageList.Item Implements IBeamDataViewer.MoveOrbitalLocationMessage
		Return Nothing
	End Function

	''' <summary>
	''' Edit and export both need the GIMS application object, so they are disabled while
	''' Main.ITU_GIMS is Nothing; nothing here ever disables Add, Rename or Remove.
	''' </summary>
	Private Sub UpdateToolBarItems()
		toolExportGIMS.Enabled = (Main.ITU_GIMS IsNot Nothing)
		toolEditDataset.Enabled = (Main.ITU_GIMS IsNot Nothing)
	End Sub

	Private Sub UpdateContextMenuItems()
		mnuExportGIMS.Enabled = (Main.ITU_GIMS IsNot Nothing)
		mnuEditDataset.Enabled = (Main.ITU_GIMS IsNot Nothing)
	End Sub

	''' <summary>
	''' The build runs once per instance. Each item gets a Name that mnu_Click compares to choose
	''' its action, so changing an item's Name changes dispatch.
	''' </summary>
	Private Sub ConstructMenu()
		If (objMenu Is Nothing) Then
			objMenu = New ContextMenuStrip

			mnuAddNotice = New ToolStripMenuItem
			With mnuAddNotice
				.Name = "mnuAddNotice"
				.Text = "Add Network"
				.Image = My.Resources.add1
				AddHandler .Click, AddressOf Me.mnu_Click
			End With
			objMenu.Items.Add(mnuAddNotice)

			mnuEditDataset = New ToolStripMenuItem
			With mnuEditDataset
				.Name = "mnuEditDataset"
				.Text = "Edit Dataset"
				.Image = My.Resources.edit2
				AddHandler .Click, AddressOf Me.mnu_Click
			End With
			objMenu.Items.Add(mnuEditDataset)

			mnuRename = New ToolStripMenuItem
			With mnuRename
				.Name = "mnuRename"
				.Text = "Rename"
				.Image = My.Resources.rename
				AddHandler .Click, AddressOf Me.mnu_Click
			End With
			objMenu.Items.Add(mnuRename)
			objMenu.Items.Add(New ToolStripSeparator)

			mnuExportGIMS = New ToolStripMenuItem
			With mnuExportGIMS
				.Name = "mnuExportGIMS"
				.Text = "Export to GIMS DB"
				.Image = My.Resources.database_export
				AddHandler .Click, AddressOf Me.mnu_Click
			End With
			objMenu.Items.Add(mnuExportGIMS)
			objMenu.Items.Add(New ToolStripSeparator)

			mnuRemove = New ToolStripMenuItem
			With mnuRemove
				.Name = "mnuRemove"
				.Text = "Remove"
				.Image = My.Resources.delete5
				AddHandler .Click, AddressOf Me.mnu_Click
			End With
			objMenu.Items.Add(mnuRemove)
		End If
		' Placed outside the build block, so the availability of Main.ITU_GIMS is checked again
		' each time the menu is requested.
		UpdateContextMenuItems()
	End Sub

	''' <summary>
	''' Like ConstructMenu, it builds the toolbar once and refreshes enablement on every call.
	''' </summary>
	Private Sub ConstructToolBar()
		If (objToolBar Is Nothing) Then
			objToolBar = New ToolStrip
			objToolBar.GripStyle = ToolStripGripStyle.Hidden

			toolAddNotice = New ToolStripButton
			With toolAddNotice
				.Name = "toolAddNotice"
				.Text = "Add Network"
				.DisplayStyle = ToolStripItemDisplayStyle.Image
				.Image = My.Resources.add1
				AddHandler .Click, AddressOf Me.tool_Click
			End With
			objToolBar.Items.Add(toolAddNotice)

			toolEditDataset = New ToolStripButton
			With toolEditDataset
				.Name = "toolEditDataset"
				.Text = "Edit Dataset"
				.DisplayStyle = ToolStripItemDisplayStyle.Image
				.Image = My.Resources.edit2
				AddHandler .Click, AddressOf Me.tool_Click
			End With
			objToolBar.Items.Add(toolEditDataset)

			toolRename = New ToolStripButton
			With toolRename
				.Name = "toolRename"
				.Text = "Rename"
				.DisplayStyle = ToolStripItemDisplayStyle.Image
				.Image = My.Resources.rename
				AddHandler .Click, AddressOf Me.tool_Click
			End With
			objToolBar.Items.Add(toolRename)
			' Subscribes to label edits for the whole tree, once per instance, so that
			' nodeAfterLabelEdit can update Name. objNode must already be set and be in a TreeView
			' at this point.
			objLabelEditTree = objNode.TreeView
			AddHandler objLabelEditTree.AfterLabelEdit, AddressOf Me.nodeAfterLabelEdit

			objToolBar.Items.Add(New ToolStripSeparator)

			toolExportGIMS = New ToolStripButton
			With toolExportGIMS
				.Name = "toolExportGIMS"
				.Text = "Export to GIMS DB"
				.DisplayStyle = ToolStripItemDisplayStyle.Image
				.Image = My.Resources.database_export
				AddHandler .Click, AddressOf Me.tool_Click
				objToolBar.Items.Add(toolExportGIMS)
			End With

			objToolBar.Items.Add(New ToolStripSeparator)

			toolRemove = New ToolStripButton
			With toolRemove
				.Name = "toolRemove"
				.Text = "Remove"
				.DisplayStyle = ToolStripItemDisplayStyle.Image
				.Image = My.Resources.delete5
				AddHandler .Click, AddressOf Me.tool_Click
			End With
			objToolBar.Items.Add(toolRemove)

		End If
		UpdateToolBarItems()
	End Sub

	''' <summary>
	''' Dispatches on the sender's Name, which must equal one of the toolbar button names; mnu_Click
	''' relies on this by passing the buttons themselves.
	''' </summary>
	Private Sub tool_Click(ByVal sender As Object, ByVal e As EventArgs)
		If (TypeOf sender Is ToolStripButton) Then
			Dim strName As String = DirectCast(sender, ToolStripButton).Name
			If (strName = toolAddNotice.Name) Then
				AddNotice(objNode)
			ElseIf (strName = toolEditDataset.Name) Then
				' Lets the user pick another GIMS database: the application object is opened and
				' asked to open a database by container. When that returns True, objGIMSDB is
				' replaced with a database built from strDBPath; a False result leaves objGIMSDB
				' unchanged.
				If (Main.ITU_GIMS IsNot Nothing) Then
					Dim strDBPath As String = ""
					Try
						Main.ITU_GIMS.Open()
						If (Main.ITU_GIMS.OpenDBByContainer(strDBPath)) Then
							objGIMSDB = New GIMSDB(strDBPath)
						End If
					Catch ex As GIMSDatabaseException
						Main.MessageBox(ParentForm, "BeamDataObjects.bDataSetData.tool_Click.toolEditDataSet.Error", "Error Occurred Opening Database", frmMessage.enumMessage.typError,
						                "The following error occurred trying to open the database you selected: '" & ex.Message & "'." & vbNewLine & vbNewLine &
						                "Please check that the database can be opened successfully in GIMS.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
					Finally
						' Runs on success, on a False result and on an error, so the GIMS
						' application object is closed in every case.
						Main.ITU_GIMS.Close()
					End Try
				End If
			ElseIf (strName = toolRename.Name) Then
				' Starts an in-place edit; the new text reaches Name through nodeAfterLabelEdit.
				objNode.BeginEdit()
			ElseIf (strName = toolExportGIMS.Name) Then
				GlobalRoutines.ExportToGIMSDB(ParentForm, objNode)
			ElseIf (strName = toolRemove.Name) Then
				' The label edit handler is detached before the node is removed, so the tree no
				' longer holds a reference to this object's handler.
				DetachLabelEdit()
				objNode.Remove()
			End If
		End If
	End Sub

	''' <summary>
	''' Maps each menu item to the toolbar button with the same action and reuses tool_Click, so
	''' each action is written only once.
	''' </summary>
	Private Sub mnu_Click(ByVal sender As Object, ByVal e As EventArgs)
		If (TypeOf sender Is ToolStripMenuItem) Then
			Dim strName As String = DirectCast(sender, ToolStripMenuItem).Name
			If (strName = mnuAddNotice.Name) Then
				tool_Click(toolAddNotice, Nothing)
			ElseIf (strName = mnuEditDataset.Name) Then
				tool_Click(toolEditDataset, Nothing)
			ElseIf (strName = mnuRename.Name) Then
				tool_Click(toolRename, Nothing)
			ElseIf (strName = mnuExportGIMS.Name) Then
				tool_Click(toolExportGIMS, Nothing)
			ElseIf (strName = mnuRemove.Name) Then
				tool_Click(toolRemove, Nothing)
			End If
		End If
	End Sub

	Private Sub DetachLabelEdit()
		If (objLabelEditTree IsNot Nothing) Then
			RemoveHandler objLabelEditTree.AfterLabelEdit, AddressOf Me.nodeAfterLabelEdit
			objLabelEditTree = Nothing
		End If
	End Sub

	''' <summary>
	''' The handler is attached to the whole TreeView, so edits of other nodes are ignored. WinForms
	''' gives a Nothing label when the edit is cancelled, and in that case the node's current text
	''' is kept as Name.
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
		' Only the first call releases the view controls, and only when disposing is True; the
		' flag is set either way, so later calls skip the cleanup.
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
