' Extends the tree view with two features: editing nodes of TreeNodeCombo type through a combo box
' placed over the node, and rearranging nodes by drag and drop, with an optional drag image drawn
' through the comctl32 image-list drag functions. Editing starts in OnBeforeLabelEdit, which hosts
' the combo and wires its events. Enter, focus loss, a closed drop-down or a scroll commits
' through ComboBox_Success; Escape restores through ComboBox_Cancel; both end in HideComboBox. For
' dragging, OnItemDrag starts the drag, PerformDragOver records the target node and arrangement in
' nodeTo and moveMode, and PerformDragDrop reads those two fields to place the node.
Option Explicit On
Imports System.Runtime.InteropServices
Public Class ctrlTreeViewExtended : Inherits TreeView

    ''' <summary>
    ''' Holds the one bitmap built for the current drag; PerformItemDrag clears it and resets its
    ''' size at the start of every drag.
    ''' </summary>
    Dim ilDrag As New ImageList
    ''' <summary>
    ''' The node being edited, or Nothing when no combo box is shown; every combo handler checks it,
    ''' so events that arrive after HideComboBox has run do nothing.
    ''' </summary>
    Dim _currentNode As TreeNodeCombo = Nothing
    ''' <summary>
    ''' Saved when editing starts, together with the index below, so that Escape can put back the
    ''' label and selection the node had before.
    ''' </summary>
    Dim _oldNodeText As String
    Dim _oldNodeSelectedIndex As Integer
    ''' <summary>
    ''' moveMode and nodeTo are written by PerformDragOver on each drag-over and read by
    ''' PerformDragDrop, so a drop acts on the last target and arrangement computed while dragging,
    ''' not on the drop point itself. moveMode starts as Invalid, the enum's zero value.
    ''' </summary>
    Dim moveMode As ArrangeType
    Dim nodeTo As TreeNode
    ''' <summary>
    ''' When False, ValidateDragOver rejects nodes that belong to another TreeView.
    ''' </summary>
    Dim blnAcrossTV As Boolean = False
    ''' <summary>
    ''' Gates the image-list drag calls; when False a drag uses a plain DoDragDrop with no drag
    ''' image.
    ''' </summary>
    Dim blnCursor As Boolean = True
    ''' <summary>
    ''' Image keys that mark a node as a folder; PerformExpandCollapse only touches nodes whose
    ''' ImageKey equals one of them.
    ''' </summary>
    Dim OFOLDER As String = "OFOLDER"
    Dim CFOLDER As String = "CFOLDER"
    ''' <summary>
    ''' Per drop, ValidateDragDrop is raised on every drag-over; then, on the drop,
    ''' BeforePerformDragDrop, PerformingDragDrop (whose handler may supply the node to insert), and
    ''' PerformedDragDrop once the node is in place.
    ''' </summary>
    Public Event ValidateDragDrop As EventHandler(Of ctrlTreeViewExtended.ValidateEventArgs)
    Public Event BeforePerformDragDrop As EventHandler(Of ctrlTreeViewExtended.BeforeEventArgs)
    Public Event PerformingDragDrop As EventHandler(Of PerformingEventArgs)
    Public Event PerformedDragDrop As EventHandler(Of PerformedEventArgs)

    Public Property ShowTransparentCursorImage As Boolean
        Get
            Return blnCursor
        End Get
        Set(value As Boolean)
            blnCursor = value
        End Set
    End Property

    Public Property DragAcrossTreeview As Boolean
        Get
            Return blnAcrossTV
        End Get
        Set(value As Boolean)
            blnAcrossTV = value
        End Set
    End Property

    ''' <summary>
    ''' Changing a key affects only later icon updates; nodes still carrying the old key are no
    ''' longer seen as folders, because PerformExpandCollapse compares against the current values.
    ''' </summary>
    Public Property OpenFolderImage As String
        Get
            Return OFOLDER
        End Get
        Set(value As String)
            OFOLDER = value
        End Set
    End Property

    Public Property ClosedFolderImage As String
        Get
            Return CFOLDER
        End Get
        Set(value As String)
            CFOLDER = value
        End Set
    End Property

    'for drag drop

    Protected Overrides Sub OnBeforeLabelEdit(ByVal e As System.Windows.Forms.NodeLabelEditEventArgs)
        ' The base call runs first, so BeforeLabelEdit subscribers can set CancelEdit; the combo
        ' only takes over when nobody cancelled the edit.
        MyBase.OnBeforeLabelEdit(e)
        'if this was generated not by this event handler, ignore it
        If (TypeOf e.Node Is TreeNodeCombo _
                    AndAlso (e.CancelEdit = False)) Then
            ' Cancels the built-in text editor so that only the combo box appears over the node.
            e.CancelEdit = True

            ' The narrowing assignment succeeds because of the TypeOf test above.
            _currentNode = e.Node

            'add combobox to control
            Me.Controls.Add(_currentNode.ComboBox)

            'set control properties            
            _currentNode.ComboBox.Text = _currentNode.Text
            ' Placed one pixel left and two pixels up from the node's bounds, with a width from
            ' GetWidth so the widest item fits.
            _currentNode.ComboBox.SetBounds(_currentNode.Bounds.X - 1, _
                                                    _currentNode.Bounds.Y - 2, _
                                                    GetWidth(_currentNode.ComboBox), _
                                                    _currentNode.Bounds.Height)

            'add handlers
            AddHandler _currentNode.ComboBox.SelectedValueChanged, AddressOf ComboBox_SelectedValueChanged
            AddHandler _currentNode.ComboBox.DropDownClosed, AddressOf ComboBox_DropDownClosed
            AddHandler _currentNode.ComboBox.LostFocus, AddressOf ComboBox_LostFocus
            AddHandler _currentNode.ComboBox.KeyDown, AddressOf ComboBox_KeyDown
            AddHandler _currentNode.ComboBox.TextChanged, AddressOf ComboBox_TextChanged

            ' Saved before Text is emptied, so ComboBox_Cancel can restore them; the empty label
            ' keeps the node text from showing behind the combo.
            _oldNodeText = _currentNode.Text
            _oldNodeSelectedIndex = _currentNode.ComboBox.SelectedIndex
            _currentNode.Text = ""

            'display combobox
            _currentNode.ComboBox.Show()

            _currentNode.ComboBox.Focus()

            ' For DropDownList the list opens at once; for that style a selection change or a
            ' closed drop-down commits, so one pick ends the edit.
            If _currentNode.ComboBox.DropDownStyle = ComboBoxStyle.DropDownList Then
                _currentNode.ComboBox.DroppedDown = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only DropDownList commits on a selection change; editable styles wait for Enter or focus
    ''' loss, so typing is not cut short.
    ''' </summary>
    Private Sub ComboBox_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If _currentNode IsNot Nothing _
        AndAlso _currentNode.ComboBox.DropDownStyle = ComboBoxStyle.DropDownList Then
            ComboBox_Success()
        End If
    End Sub

    Private Sub ComboBox_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs)
        If _currentNode IsNot Nothing _
          AndAlso _currentNode.ComboBox.DropDownStyle = ComboBoxStyle.DropDownList Then
            ComboBox_Success()
        End If
    End Sub

    Private Sub ComboBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        ComboBox_Success()
    End Sub

    ''' <summary>
    ''' SelectedIndex -1 means the text was typed and is not an item in the list, so the typed text
    ''' becomes the label; otherwise the selected item's ToString is used. AfterLabelEdit is then
    ''' raised with the new label and the combo is torn down.
    ''' </summary>
    Private Sub ComboBox_Success()
        If Not _currentNode Is Nothing Then
            If _currentNode.ComboBox.SelectedIndex = -1 Then
                _currentNode.Text = _currentNode.ComboBox.Text
            Else
                _currentNode.Text = _currentNode.ComboBox.SelectedItem.ToString()
            End If
            MyBase.OnAfterLabelEdit(New System.Windows.Forms.NodeLabelEditEventArgs(_currentNode, _currentNode.Text))
            Me.HideComboBox()
        End If
    End Sub

    Private Sub ComboBox_Cancel()
        If Not _currentNode Is Nothing Then
            _currentNode.Text = _oldNodeText
            ' Restoring the index can raise SelectedValueChanged, which for DropDownList runs
            ' ComboBox_Success and clears _currentNode; the repeated check below then stops a
            ' second AfterLabelEdit.
            _currentNode.ComboBox.SelectedIndex = _oldNodeSelectedIndex

            If Not _currentNode Is Nothing Then
                MyBase.OnAfterLabelEdit(New System.Windows.Forms.NodeLabelEditEventArgs(_currentNode, _currentNode.Text))
            End If

            Me.HideComboBox()
        End If
    End Sub

    ''' <summary>
    ''' Only Enter and Escape are handled; every other key reaches the combo box as usual.
    ''' </summary>
    Private Sub ComboBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = System.Windows.Forms.Keys.Enter Then
            ComboBox_Success()
            Return
        End If

        If e.KeyCode = System.Windows.Forms.Keys.Escape Then
            ComboBox_Cancel()
            Return
        End If
    End Sub

    ''' <summary>
    ''' Resized on every text change, so the box grows as longer text is typed.
    ''' </summary>
    Private Sub ComboBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        CType(sender, ComboBox).Width = GetWidth(CType(sender, ComboBox))
    End Sub

    ''' <summary>
    ''' Measures the current text and every item with the combo's font, keeps the widest, rounds it
    ''' with CInt and adds 30 pixels. Example: text 20.2, items 35.7 and 50.4 gives CInt(50.4) = 50,
    ''' plus 30 = 80. With no items, only the text width counts.
    ''' </summary>
    Private Function GetWidth(ByVal obj As ComboBox) As Integer
        Using gr As Graphics = obj.CreateGraphics()
        'get something to begin with to prevent IF statement in loop
        Dim sz As SizeF = gr.MeasureString(obj.Text, obj.Font)
        For Each txt As Object In obj.Items
            Dim newSz As SizeF = gr.MeasureString(txt.ToString(), obj.Font)

            If newSz.Width > sz.Width Then
                sz.Width = newSz.Width
            End If
        Next

        ' Returning from inside the Using block still disposes the Graphics object.
        Return CInt(sz.Width) + 30
        End Using
    End Function

    ''' <summary>
    ''' Keeps the debugger from stepping into this method, which runs for every window message.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' WM_HSCROLL + WM_VSCROLL => lost focus.
        Select Case m.Msg
            ' Scrolling moves the nodes but not the hosted combo, so a horizontal or vertical
            ' scroll commits the edit; ComboBox_Success does nothing when no edit is open. The
            ' mouse-wheel case falls through with no commit.
            Case WM_HSCROLL
                ComboBox_LostFocus(Nothing, Nothing)
            Case WM_VSCROLL
                ComboBox_LostFocus(Nothing, Nothing)
            Case WM_MOUSEWHEEL
        End Select
        ' The base handler always receives the message, so the scroll itself still takes place.
        MyBase.WndProc(m)
    End Sub

    ''' <summary>
    ''' Handlers are removed before the combo is closed, hidden, removed and focus moved back to the
    ''' tree, so those steps cannot raise DropDownClosed or LostFocus back into ComboBox_Success.
    ''' </summary>
    Private Sub HideComboBox()
        If Not _currentNode Is Nothing Then

            'remove handlers
            RemoveHandler _currentNode.ComboBox.SelectedValueChanged, _
                New EventHandler(AddressOf ComboBox_SelectedValueChanged)
            RemoveHandler _currentNode.ComboBox.DropDownClosed, _
                New EventHandler(AddressOf ComboBox_DropDownClosed)
            RemoveHandler _currentNode.ComboBox.LostFocus, _
                New EventHandler(AddressOf ComboBox_LostFocus)
            RemoveHandler _currentNode.ComboBox.KeyDown, _
                New KeyEventHandler(AddressOf ComboBox_KeyDown)
            RemoveHandler _currentNode.ComboBox.TextChanged, _
                New EventHandler(AddressOf ComboBox_TextChanged)

            If Not _currentNode Is Nothing Then _currentNode.ComboBox.DroppedDown = False

            If Not _currentNode Is Nothing Then _currentNode.ComboBox.Hide()
            If Not _currentNode Is Nothing Then Me.Controls.Remove(_currentNode.ComboBox)
            If Not _currentNode Is Nothing Then _currentNode = Nothing
            Me.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Each On method only raises its event; being Overridable, a subclass can act before or
    ''' instead of the subscribers.
    ''' </summary>
    Protected Overridable Overloads Sub OnValidateDragDrop(ByVal e As ValidateEventArgs)
        RaiseEvent ValidateDragDrop(Me, e)
    End Sub

    Protected Overridable Overloads Sub OnBeforePerformDragDrop(ByVal e As BeforeEventArgs)
        RaiseEvent BeforePerformDragDrop(Me, e)
    End Sub

    Protected Overridable Overloads Sub OnPerformingDragDrop(ByVal e As PerformingEventArgs)
        RaiseEvent PerformingDragDrop(Me, e)
    End Sub

    Protected Overridable Overloads Sub OnPerformedDragDrop(ByVal e As PerformedEventArgs)
        RaiseEvent PerformedDragDrop(Me, e)
    End Sub

    ''' <summary>
    ''' Walks the whole tree depth-first and reapplies the folder icon to every node.
    ''' PerformDragDrop calls it after each move, because the old parent may have lost its last
    ''' child and the new parent may have gained its first.
    ''' </summary>
    Private Sub RefreshIcons(Optional ByVal node As TreeNode = Nothing)
        If node Is Nothing Then
            'perform top level
            For Each child As TreeNode In Me.Nodes
                PerformExpandCollapse(child)
                'traverse children
                RefreshIcons(child)
            Next
        Else
            For Each child As TreeNode In node.Nodes
                PerformExpandCollapse(child)
                RefreshIcons(child)
            Next
        End If
    End Sub
    Protected Overrides Sub OnGiveFeedback(ByVal gfbevent As GiveFeedbackEventArgs)
        MyBase.OnGiveFeedback(gfbevent)
        PerformGiveFeedBack(Me, gfbevent)
    End Sub

    Private Sub PerformGiveFeedBack(ByVal sender As Object, ByVal e As GiveFeedbackEventArgs)
        ' For a Move the default cursors are switched off and the arrow is set, so the image-list
        ' drag image shows instead of the system drag cursor; every other effect keeps the default
        ' cursors.
        If e.Effect = DragDropEffects.Move Then
            ' Set flag for custom cursors.
            e.UseDefaultCursors = False

            Me.Cursor = Cursors.Default
        Else
            e.UseDefaultCursors = True
        End If
    End Sub

    Protected Overrides Sub OnNodeMouseClick(ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs)
        MyBase.OnNodeMouseClick(e)
    End Sub

    ''' <summary>
    ''' Expanding or collapsing a node switches its folder icon.
    ''' </summary>
    Protected Overrides Sub OnAfterExpand(ByVal e As System.Windows.Forms.TreeViewEventArgs)
        MyBase.OnAfterExpand(e)
        PerformExpandCollapse(e.Node)
    End Sub

    Protected Overrides Sub OnAfterCollapse(ByVal e As System.Windows.Forms.TreeViewEventArgs)
        MyBase.OnAfterCollapse(e)
        PerformExpandCollapse(e.Node)
    End Sub

    ''' <summary>
    ''' The open icon is used only when a node is expanded and has children. Example: an expanded
    ''' folder with no children keeps CFOLDER. Nodes with any other key are left alone.
    ''' </summary>
    Private Sub PerformExpandCollapse(ByVal node As TreeNode)
        Select Case node.ImageKey
            Case OFOLDER, CFOLDER
                If node.IsExpanded = True AndAlso node.Nodes.Count > 0 Then
                    node.ImageKey = OFOLDER
                    node.SelectedImageKey = OFOLDER
                Else
                    node.ImageKey = CFOLDER
                    node.SelectedImageKey = CFOLDER
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Raised when the user drops the child node onto a new parent.
    ''' </summary>
    Protected Overrides Sub OnDragDrop(ByVal drgevent As DragEventArgs)
        MyBase.OnDragDrop(drgevent)
        ' The move runs after the base call, so DragDrop subscribers see the tree before the node
        ' moves.
        Me.PerformDragDrop(Me, drgevent)
    End Sub

    Private Sub PerformDragDrop(ByVal sender As Object, ByVal e As DragEventArgs)
        ' Only data stored under the TreeNode or TreeNodeCombo type name is handled; any other
        ' drag data is ignored.
        If e.Data.GetDataPresent(GetType(TreeNode).ToString, False) OrElse e.Data.GetDataPresent(GetType(TreeNodeCombo).ToString, False) Then

            Dim treeDestination As TreeView = CType(sender, TreeView)
            Dim destination As Point = treeDestination.PointToClient(New Point(e.X, e.Y))
            ' A dragged TreeNodeCombo is stored under its own type name, so this lookup returns
            ' Nothing for it and the fallback below fetches it.
            Dim nodeMoving As TreeNode = CType(e.Data.GetData(GetType(TreeNode)), TreeNode)

            If nodeMoving Is Nothing Then nodeMoving = CType(e.Data.GetData(GetType(TreeNodeCombo)), TreeNodeCombo)

            ' Hides the drag image before the tree changes, so it is not left painted over the
            ' redrawn nodes.
            If blnCursor = True Then NativeMethods.DragHelper.ImageList_DragLeave(treeDestination.Handle)

            ' nodeTo is the last node PerformDragOver recorded; dropping a node on itself only
            ' repaints.
            If nodeMoving IsNot nodeTo Then
                OnBeforePerformDragDrop(New BeforeEventArgs(nodeMoving, nodeTo))

                Dim newNode As TreeNode = Nothing

                ' GetMoveStyle returns Into whenever there is no target node, so Above and Below
                ' are only reached with a non-null nodeTo. Each branch raises PerformingDragDrop
                ' and, if the handler leaves newNode as Nothing, builds the node from
                ' TreeNodeData.
                Select Case moveMode
                    Case ArrangeType.Above
                        Dim performingArgs As New PerformingEventArgs(nodeMoving, nodeTo.Parent, nodeTo, moveMode, Nothing)

                        OnPerformingDragDrop(performingArgs)

                        If performingArgs.newNode Is Nothing Then
                            newNode = New TreeNodeData(nodeMoving).ToNode(Nothing)
                        Else
                            newNode = performingArgs.newNode
                        End If

                        ' Inserts at the target's own index, before it. Example: siblings A(0),
                        ' B(1), C(2); dropping C above B inserts at 1, giving A, C', B, C, and
                        ' removing the original C leaves A, C', B.
                        If nodeTo.Parent Is Nothing Then
                            nodeTo.TreeView.Nodes.Insert(nodeTo.Index, newNode)
                        Else
                            nodeTo.Parent.Nodes.Insert(nodeTo.Index, newNode)
                        End If

                    Case ArrangeType.Below
                        Dim performingArgs As New PerformingEventArgs(nodeMoving, nodeTo.Parent, nodeTo, moveMode, Nothing)

                        OnPerformingDragDrop(performingArgs)

                        If performingArgs.newNode Is Nothing Then
                            newNode = New TreeNodeData(nodeMoving).ToNode(Nothing)
                        Else
                            newNode = performingArgs.newNode
                        End If

                        ' Inserts at the target's index plus one. Example: dropping C below B
                        ' inserts at 2, giving A, B, C', C, and removing the original leaves A, B,
                        ' C'.
                        If nodeTo.Parent Is Nothing Then
                            nodeTo.TreeView.Nodes.Insert(nodeTo.Index + 1, newNode)
                        Else
                            nodeTo.Parent.Nodes.Insert(nodeTo.Index + 1, newNode)
                        End If

                    Case ArrangeType.Into
                        ' nodeToParent is passed as Nothing for Into; the new node becomes the
                        ' target's last child, or the last root node when the drop was over empty
                        ' space.
                        Dim performingArgs As New PerformingEventArgs(nodeMoving, Nothing, nodeTo, moveMode, Nothing)

                        OnPerformingDragDrop(performingArgs)

                        If performingArgs.newNode Is Nothing Then
                            newNode = New TreeNodeData(nodeMoving).ToNode(Nothing)
                        Else
                            newNode = performingArgs.newNode
                        End If

                        If nodeTo Is Nothing Then
                            treeDestination.Nodes.Add(newNode)
                        Else
                            nodeTo.Nodes.Add(newNode)
                        End If

                    ' A rejected position moves nothing and raises no PerformedDragDrop; the
                    ' refresh erases the last marker.
                    Case ArrangeType.Invalid
                        treeDestination.Refresh()
                        Return
                End Select

                ' The new node is inserted and selected before the original is removed, so the
                ' index taken from nodeTo is not shifted by the removal.
                If newNode IsNot Nothing Then treeDestination.SelectedNode = newNode
                nodeMoving.Remove()
                ' Only this tree's icons are refreshed, though the removed node may belong to
                ' another tree when dragging across trees.
                Me.RefreshIcons(Nothing)
                Me.OnPerformedDragDrop(New PerformedEventArgs(newNode))
            Else
                treeDestination.Refresh()
            End If
        End If
    End Sub

    Protected Overrides Sub OnDragEnter(ByVal drgevent As DragEventArgs)
        MyBase.OnDragEnter(drgevent)
        Me.PerformDragEnter(Me, drgevent)
    End Sub

    ''' <summary>
    ''' Shows the drag image locked to the tree window, at the drag point offset by the tree's Left
    ''' and Top.
    ''' </summary>
    Private Sub PerformDragEnter(ByVal sender As Object, ByVal e As DragEventArgs)
        Dim treeDestination As TreeView = DirectCast(sender, TreeView)
        NativeMethods.DragHelper.ImageList_DragEnter(treeDestination.Handle, e.X - treeDestination.Left, e.Y - treeDestination.Top)
    End Sub

    Protected Overrides Sub OnDragLeave(ByVal e As EventArgs)
        MyBase.OnDragLeave(e)
        Me.PerformDragLeave(Me, e)
    End Sub

    ''' <summary>
    ''' Hides the drag image and repaints, which removes any marker drawn during drag-over.
    ''' </summary>
    Private Sub PerformDragLeave(ByVal sender As Object, ByVal e As EventArgs)
        Dim treeDestination As TreeView = CType(sender, TreeView)
        If blnCursor = True Then NativeMethods.DragHelper.ImageList_DragLeave(treeDestination.Handle)
        treeDestination.Refresh()
    End Sub

    Protected Overrides Sub OnDragOver(ByVal drgevent As DragEventArgs)
        MyBase.OnDragOver(drgevent)
        Me.PerformDragOver(Me, drgevent)
    End Sub
    ''' <summary>
    ''' Shows the move/copy cursor while dragging and scrolls the treeview, if
    ''' necessary. If tries to drop a node on itself or a child and alters the
    ''' cursor accordingly.
    ''' </summary>
    Private Sub PerformDragOver(ByVal sender As Object, ByVal e As DragEventArgs)
        ' ValidateDragDrop is raised with both permissions True, so a handler can only narrow
        ' them; GetMoveStyle then picks the arrangement from the pointer's height within the node.
        Dim treeDestination As TreeView = CType(sender, TreeView)
        Dim destination As Point = treeDestination.PointToClient(New Point(e.X, e.Y))
        Dim nodeMoving As TreeNode = CType(e.Data.GetData(GetType(TreeNode)), TreeNode)

        If nodeMoving Is Nothing Then nodeMoving = CType(e.Data.GetData(GetType(TreeNodeCombo)), TreeNodeCombo)

        Dim nodeDestination As TreeNode = treeDestination.GetNodeAt(destination)
        Dim validateArgs As New ValidateEventArgs(nodeMoving, nodeDestination, True, True)

        OnValidateDragDrop(validateArgs)

        Dim moveStyle As ArrangeType = GetMoveStyle(nodeMoving, nodeDestination, destination.Y, validateArgs.blnAllowAboveBelow, validateArgs.blnAllowInto)

        If (blnCursor = True) Then
            Dim destinationMouse As Point = Me.PointToClient(New Point(e.X, e.Y))
            NativeMethods.DragHelper.ImageList_DragMove(destinationMouse.X - treeDestination.Left, destinationMouse.Y - treeDestination.Top)
        End If

        ' The drop is allowed only when the chosen arrangement is permitted and ValidateDragOver
        ' accepts the source, tree and target.
        If (((validateArgs.blnAllowAboveBelow = True) _
                        AndAlso ((moveStyle = ArrangeType.Above) _
                        OrElse (moveStyle = ArrangeType.Below))) _
                    OrElse ((validateArgs.blnAllowInto = True) _
                        AndAlso (moveStyle = ArrangeType.Into))) _
                    AndAlso (ValidateDragOver(nodeMoving, treeDestination, nodeDestination, moveStyle)) Then

            e.Effect = DragDropEffects.Move

            If nodeDestination IsNot Nothing Then
                ' Auto-scroll. Example: a 200-pixel-high tree scrolls when Y is above 180 or below
                ' 20. Only the next or previous sibling is brought into view, so nothing scrolls
                ' past the last or first sibling.
                If (destination.Y > (treeDestination.Height * 0.9)) AndAlso (nodeDestination.NextNode IsNot Nothing) Then
                    nodeDestination.NextNode.EnsureVisible()
                ElseIf (destination.Y < (treeDestination.Height * 0.1)) AndAlso (nodeDestination.PrevNode IsNot Nothing) Then
                    nodeDestination.PrevNode.EnsureVisible()
                End If
            End If
        Else
            ' A rejected position is recorded as Invalid so that a drop there does nothing; the
            ' refresh runs only when the mode changes, erasing the old marker.
            moveStyle = ArrangeType.Invalid

            If (moveStyle <> moveMode) Then
                treeDestination.Refresh()
            End If

            e.Effect = DragDropEffects.None
        End If

        If (nodeDestination IsNot Nothing) Then
            ' Markers are redrawn only when the target node or arrangement changes, not on every
            ' drag-over; the new pair is then stored for PerformDragDrop.
            If (((nodeDestination IsNot nodeTo) = True) OrElse (moveStyle <> moveMode)) Then
                Select Case moveStyle
                    Case ArrangeType.Above
                        DrawLeafTopPlaceholders(nodeDestination)

                    Case ArrangeType.Below
                        DrawLeafBottomPlaceholders(nodeDestination)

                    Case ArrangeType.Into
                        DrawAddToFolderPlaceholder(nodeDestination)
                End Select

                nodeTo = nodeDestination
                moveMode = moveStyle
            End If
        Else
            ' Over empty space no marker is drawn; if Into was allowed, a drop appends the node at
            ' the root.
            nodeTo = Nothing
            moveMode = moveStyle
        End If

    End Sub

    ''' <summary>
    ''' Rejects a missing source, a source from another tree when crossing is off, and any target
    ''' that is the source's descendant. The walk climbs from the target through its parents.
    ''' Example: moving A with child B, which holds C; hovering C visits C, B, A, finds A and
    ''' returns False. A target equal to the source passes here and is ignored at drop time.
    ''' </summary>
    Private Function ValidateDragOver(ByVal nodeFrom As TreeNode, _
                ByVal treeDestination As TreeView, _
                ByVal nodeDestination As TreeNode, _
                ByVal curMode As ArrangeType) As Boolean

        Dim nodeParent As TreeNode
        Dim blnFound As Boolean

        If nodeFrom Is Nothing Then
            Return False
        End If
        If blnAcrossTV = False AndAlso nodeFrom.TreeView IsNot treeDestination Then
            Return False
        End If

        If (nodeDestination IsNot Nothing) Then
            'check destination
            'and it's parents
            nodeParent = nodeDestination

            If nodeParent IsNot nodeFrom Then
                blnFound = True

                While nodeParent IsNot Nothing
                    If nodeParent Is nodeFrom Then
                        blnFound = False
                        Exit While
                    End If
                    nodeParent = nodeParent.Parent
                End While

                If blnFound = False Then  'if parent of destination = node moving, no good
                    Return False
                End If
            End If
        End If
        Return True    'it's OK
    End Function

    ''' <summary>
    ''' The nodeTo parameter shadows the field. With both kinds allowed the node is cut into thirds.
    ''' Example: height 18, offset below 6 is Above, above 12 is Below, and 6 to 12 is Into. When
    ''' only Into is allowed it is always Into; otherwise halves choose Above or Below.
    ''' </summary>
    Private Function GetMoveStyle(ByVal nodeFrom As TreeNode, ByVal nodeTo As TreeNode, _
     ByVal Y As Integer, ByVal blnAllowAboveBelow As Boolean, ByVal blnAllowInto As Boolean) As ArrangeType


        If nodeTo Is Nothing Then
            Return ArrangeType.Into
        ElseIf blnAllowInto = True AndAlso blnAllowAboveBelow = True Then
            Dim nodeThird As Integer = Y - nodeTo.Bounds.Top
            If nodeThird < (nodeTo.Bounds.Height / 3) Then
                Return ArrangeType.Above
            ElseIf nodeThird > ((nodeTo.Bounds.Height / 3) * 2) Then
                Return ArrangeType.Below
            Else
                Return ArrangeType.Into
            End If
        ElseIf blnAllowInto = True AndAlso blnAllowAboveBelow = False Then
            Return ArrangeType.Into
        Else
            Dim nodeHalf As Integer = Y - nodeTo.Bounds.Top
            If nodeHalf < (nodeTo.Bounds.Height / 2) Then
                Return ArrangeType.Above
            Else
                Return ArrangeType.Below
            End If
        End If
    End Function

#Region " GUI Handling "
    ''' <summary>
    ''' Initiate a Drag drop process when the user starts
    ''' dragging the treeview
    ''' </summary>
    Protected Overrides Sub OnItemDrag(ByVal e As System.Windows.Forms.ItemDragEventArgs)
        MyBase.OnItemDrag(e)
        Me.PerformItemDrag(Me, e)
    End Sub
    ''' <summary>
    ''' Create the dragged image and initiate the dragdrop
    ''' </summary>
    Private Sub PerformItemDrag(ByVal sender As Object, ByVal e As ItemDragEventArgs)
        ' Selecting the node keeps it highlighted while it is dragged.
        Dim treeNode As TreeNode = CType(e.Item, TreeNode)
        Dim treeSource As TreeView = CType(sender, TreeView)

        treeSource.SelectedNode = treeNode

        If blnCursor = True Then
            ilDrag.Images.Clear()
            ' ImageList only accepts sizes from 1 to 256, so the width is capped there; the bitmap
            ' below is not capped.
            ilDrag.ImageSize = New Size( _
                        Math.Min(treeNode.Bounds.Size.Width + treeSource.Indent, 256), _
                        treeNode.Bounds.Height)

            Dim bmp As New Bitmap(treeNode.Bounds.Width + treeSource.Indent, _
                            treeNode.Bounds.Height)

            Dim gr As Graphics = Graphics.FromImage(bmp)

            ' Draws the node's keyed icon at the left edge, or the first image when the key is
            ' missing, then the label one indent to the right.
            If Not Me.ImageList Is Nothing AndAlso Me.ImageList.Images.Count > 0 Then
                'draw node icon into the bitmap
                If treeSource.ImageList.Images.ContainsKey(treeNode.ImageKey) Then
                    gr.DrawImage(treeSource.ImageList.Images(treeNode.ImageKey), 0, 0)
                Else
                    gr.DrawImage(treeSource.ImageList.Images(0), 0, 0)
                End If
            End If
            'draw node label into bitmap
            Using drawBrush As New SolidBrush(treeSource.ForeColor)
                gr.DrawString(treeNode.Text, treeSource.Font, drawBrush, treeSource.Indent, 1.0F)
            End Using

            ilDrag.Images.Add(bmp)

            ' The hotspot is given as negative offsets from the tree's Left and Top, less 20
            ' pixels each.
            Dim x As Integer = -treeSource.Left - 20
            Dim y As Integer = -treeSource.Top - 20

            ' DoDragDrop blocks until the drop or cancel, so EndDrag runs after the whole drag; if
            ' BeginDrag fails, no drag starts at all.
            If (NativeMethods.DragHelper.ImageList_BeginDrag(ilDrag.Handle, 0, x, y) = True) Then
                treeSource.DoDragDrop(e.Item, DragDropEffects.Move)
                NativeMethods.DragHelper.ImageList_EndDrag()
            End If
        Else
            treeSource.DoDragDrop(e.Item, DragDropEffects.Move)
        End If
    End Sub

    ''' <summary>
    ''' Each placeholder first repaints the tree, which erases the previous marker, and then draws
    ''' straight onto the screen, so any later repaint removes it too.
    ''' </summary>
    Private Sub DrawLeafTopPlaceholders(ByVal NodeOver As TreeNode)
        NodeOver.TreeView.Refresh()
        Using gr As Graphics = NodeOver.TreeView.CreateGraphics, markerPen As New System.Drawing.Pen(Color.Blue, 2)
            gr.DrawLine(markerPen, New System.Drawing.Point((NodeOver.Bounds.Left), NodeOver.Bounds.Top), New System.Drawing.Point(NodeOver.Bounds.Right, NodeOver.Bounds.Top))
        End Using
    End Sub

    Private Sub DrawLeafBottomPlaceholders(ByVal NodeOver As TreeNode)
        NodeOver.TreeView.Refresh()
        Using gr As Graphics = NodeOver.TreeView.CreateGraphics, markerPen As New System.Drawing.Pen(Color.Blue, 2)
            gr.DrawLine(markerPen, New System.Drawing.Point((NodeOver.Bounds.Left), NodeOver.Bounds.Bottom), New System.Drawing.Point(NodeOver.Bounds.Right, NodeOver.Bounds.Bottom))
        End Using
    End Sub

    ''' <summary>
    ''' Draws a small blue triangle at the node's right edge, pointing back at the node. Example:
    ''' Right 100, Y 40, Height 16 gives points (100,48), (104,44) and (104,52).
    ''' </summary>
    Private Sub DrawAddToFolderPlaceholder(ByVal NodeOver As TreeNode)
        NodeOver.TreeView.Refresh()
        Dim gr As Graphics = NodeOver.TreeView.CreateGraphics
        Dim startPoint As Integer = (NodeOver.Bounds.Right + 0)
        Dim stPoints(2) As Point

        stPoints(0) = New Point(startPoint, NodeOver.Bounds.Y + (NodeOver.Bounds.Height / 2))
        stPoints(1) = New Point(startPoint + 4, CInt(NodeOver.Bounds.Y + (NodeOver.Bounds.Height / 2)) - 4)
        stPoints(2) = New Point(startPoint + 4, CInt(NodeOver.Bounds.Y + (NodeOver.Bounds.Height / 2)) + 4)

        gr.FillPolygon(Brushes.Blue, stPoints)
        gr.Dispose()
    End Sub

#End Region

#Region " EventArgs "


    ''' <summary>
    ''' Handlers of ValidateDragDrop clear blnAllowAboveBelow or blnAllowInto to restrict where the
    ''' node may go; PerformDragOver reads both back after the event.
    ''' </summary>
    Public Class ValidateEventArgs : Inherits EventArgs

        Private _nodeFrom As TreeNode
        Public Property nodeFrom() As TreeNode
            Get
                Return _nodeFrom
            End Get
            Set(ByVal value As TreeNode)
                _nodeFrom = value
            End Set
        End Property


        Private _nodeTo As TreeNode
        Public Property nodeTo() As TreeNode
            Get
                Return _nodeTo
            End Get
            Set(ByVal value As TreeNode)
                _nodeTo = value
            End Set
        End Property


        Private _blnAllowAboveBelow As Boolean
        Public Property blnAllowAboveBelow() As Boolean
            Get
                Return _blnAllowAboveBelow
            End Get
            Set(ByVal value As Boolean)
                _blnAllowAboveBelow = value
            End Set
        End Property


        Private _blnAllowInto As Boolean
        Public Property blnAllowInto() As Boolean
            Get
                Return _blnAllowInto
            End Get
            Set(ByVal value As Boolean)
                _blnAllowInto = value
            End Set
        End Property


        ''' <summary>
        ''' The parameters shadow the private fields, so each assignment sets the property from the
        ''' parameter.
        ''' </summary>
        Public Sub New(ByVal _nodeFrom As TreeNode, ByVal _nodeTo As TreeNode, ByVal _blnAllowAboveBelow As Boolean, ByVal _blnAllowInto As Boolean)

            MyBase.new()
            nodeFrom = _nodeFrom
            nodeTo = _nodeTo
            blnAllowAboveBelow = _blnAllowAboveBelow
            blnAllowInto = _blnAllowInto

        End Sub
    End Class

    ''' <summary>
    ''' Raised once per drop, before PerformingDragDrop; nothing is read back from it afterwards.
    ''' </summary>
    Public Class BeforeEventArgs : Inherits EventArgs

        Private _nodeFrom As TreeNode
        Public Property nodeFrom() As TreeNode
            Get
                Return _nodeFrom
            End Get
            Set(ByVal value As TreeNode)
                _nodeFrom = value
            End Set
        End Property


        Private _nodeTo As TreeNode
        Public Property nodeTo() As TreeNode
            Get
                Return _nodeTo
            End Get
            Set(ByVal value As TreeNode)
                _nodeTo = value
            End Set
        End Property

        Public Sub New(ByVal _nodeFrom As TreeNode, ByVal _nodeTo As TreeNode)

            MyBase.new()
            nodeFrom = _nodeFrom
            nodeTo = _nodeTo

        End Sub
    End Class

    ''' <summary>
    ''' newNode is the only value read back after the event; nodeToParent is the target's parent for
    ''' Above and Below and Nothing for Into.
    ''' </summary>
    Public Class PerformingEventArgs : Inherits EventArgs

        Private _nodeFrom As TreeNode
        Public Property nodeFrom() As TreeNode
            Get
                Return _nodeFrom
            End Get
            Set(ByVal value As TreeNode)
                _nodeFrom = value
            End Set
        End Property


        Private _nodeToParent As TreeNode
        Public Property nodeToParent() As TreeNode
            Get
                Return _nodeToParent
            End Get
            Set(ByVal value As TreeNode)
                _nodeToParent = value
            End Set
        End Property


        Private _nodeTo As TreeNode
        Public Property nodeTo() As TreeNode
            Get
                Return _nodeTo
            End Get
            Set(ByVal value As TreeNode)
                _nodeTo = value
            End Set
        End Property


        Private _moveMode As ArrangeType
        Public Property moveMode() As ArrangeType
            Get
                Return _moveMode
            End Get
            Set(ByVal value As ArrangeType)
                _moveMode = value
            End Set
        End Property


        Private _newNode As TreeNode
        Public Property newNode() As TreeNode
            Get
                Return _newNode
            End Get
            Set(ByVal value As TreeNode)
                _newNode = value
            End Set
        End Property


        Public Sub New(ByVal _nodeFrom As TreeNode, ByVal _nodeToParent As TreeNode, ByVal _nodeTo As TreeNode, _
           ByVal _moveMode As ArrangeType, ByVal _newNode As TreeNode)

            MyBase.new()
            nodeFrom = _nodeFrom
            nodeToParent = _nodeToParent
            nodeTo = _nodeTo
            moveMode = _moveMode
            newNode = _newNode

        End Sub
    End Class

    ''' <summary>
    ''' nodeTo carries the node that was inserted by the drop.
    ''' </summary>
    Public Class PerformedEventArgs : Inherits EventArgs

        Private _nodeTo As TreeNode
        Public Property nodeTo() As TreeNode
            Get
                Return _nodeTo
            End Get
            Set(ByVal value As TreeNode)
                _nodeTo = value
            End Set
        End Property

        Public Sub New(ByVal _nodeTo As TreeNode)

            MyBase.new()
            nodeTo = _nodeTo
        End Sub
    End Class



#End Region

#Region " API's "
    ''' <summary>
    ''' Win32 image-list drag calls: BeginDrag creates the drag image from image 0 with a hotspot,
    ''' DragEnter locks a window and shows it, DragMove moves it, DragLeave hides it and EndDrag
    ''' ends the drag.
    ''' </summary>
    Private NotInheritable Class NativeMethods

        Public Class DragHelper
            <DllImport("comctl32.dll", CharSet:=CharSet.Ansi, SetLastError:=True, _
                ExactSpelling:=True)> _
            Public Shared Function InitCommonControls() As Boolean
            End Function

            <DllImport("comctl32.dll", CharSet:=CharSet.Auto, SetLastError:=True)> _
            Public Shared Function ImageList_BeginDrag(ByVal himlTrack As IntPtr, ByVal iTrack As Integer, ByVal dxHotspot As Integer, ByVal dyHotspot As Integer) As Boolean
            End Function

            <DllImport("comctl32.dll", CharSet:=CharSet.Auto, SetLastError:=True)> _
            Public Shared Function ImageList_DragMove(ByVal x As Integer, ByVal y As Integer) As Boolean
            End Function

            <DllImport("comctl32.dll", CharSet:=CharSet.Auto, SetLastError:=True)> _
            Public Shared Sub ImageList_EndDrag()
            End Sub

            <DllImport("comctl32.dll", CharSet:=CharSet.Auto, SetLastError:=True)> _
            Public Shared Function ImageList_DragEnter(ByVal hwndLock As IntPtr, ByVal x As Integer, ByVal y As Integer) As Boolean
            End Function

            <DllImport("comctl32.dll", CharSet:=CharSet.Auto, SetLastError:=True)> _
            Public Shared Function ImageList_DragLeave(ByVal hwndLock As IntPtr) As Boolean
            End Function

            <DllImport("comctl32.dll", CharSet:=CharSet.Auto, SetLastError:=True)> _
            Public Shared Function ImageList_DragShowNolock(ByVal fShow As Boolean) As Boolean
            End Function


            Public Shared Sub brc()
                InitCommonControls()
            End Sub
        End Class
    End Class
    ' window messages
    Private Const WM_HSCROLL As Integer = &H114
    Private Const WM_VSCROLL As Integer = &H115
    Private Const WM_MOUSEWHEEL As Integer = &H20A

#End Region

    ''' <summary>
    ''' Invalid makes a drop do nothing; Above and Below insert the node as a sibling of the target;
    ''' Into adds it as the target's last child, or as a root node when there is no target.
    ''' </summary>
    Public Enum ArrangeType
        Invalid = 0
        Above = 1
        Below = 2
        Into = 3
    End Enum

End Class
