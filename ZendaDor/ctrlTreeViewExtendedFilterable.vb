#Region "Imports"

Imports System.Windows.Forms
Imports SourceGrid

#End Region


''' <summary>
''' Tree view that draws a TreeData copy and hides each item that a PerformFilter handler marks
''' as filtered.
''' </summary>
Public Class ctrlTreeViewExtendedFilterable
       Inherits ctrlTreeViewExtended

#Region "Event Classes"

       ''' <summary>
       ''' Raised once for each item on every DrawTree, children before their parent. Setting
       ''' e.obj.IsFiltered to True hides that item.
       ''' </summary>
       Public Event PerformFilter As EventHandler(Of FilterEventArgs)

       ''' <summary>
       ''' obj is the live item from _data, not a copy. blnVisibleChildren is True when at least
       ''' one descendant stayed visible. blnFilter is only a snapshot: FilterRec reads back
       ''' obj.IsFiltered and ignores blnFilter.
       ''' </summary>
       Public Class FilterEventArgs
           Inherits EventArgs

           Public Property obj As TreeItem

           Public Property blnVisibleChildren As Boolean
           Public Property blnFilter As Boolean

           Public Sub New(_obj As TreeItem, _blnVisibleChildren As Boolean, _blnFilter As Boolean)
               obj = _obj
               blnVisibleChildren = _blnVisibleChildren
               blnFilter = _blnFilter
           End Sub
       End Class

#End Region

       Public Sub New()
       End Sub

       ''' <summary>
       ''' Assigning here stores the caller's instance directly, without the clone that the Data
       ''' setter makes.
       ''' </summary>
       Public Property _data As TreeData

       ''' <summary>
       ''' Only specifies the data class. Does not draw
       ''' </summary>
       ''' <value></value>
       ''' <returns></returns>
       ''' <remarks></remarks>
       Public Property Data As TreeData
           Get
               Return _data
           End Get
           Set(value As TreeData)
               If value Is Nothing Then
                   _data = Nothing
               Else
                   ' Filter, selection and move flags are written to this copy. The caller's
                   ' object is never touched.
                   _data = value.Clone()
               End If
           End Set
       End Property

       ''' <summary>
       ''' Visual Update & Filter
       ''' </summary>
       ''' <remarks></remarks>
       Public Sub DrawTree()
           ' With no data, nothing is cleared or redrawn and the current nodes stay.
           If _data IsNot Nothing Then
               ' Filtering must run before ToTree, because ToNode returns Nothing for filtered
               ' items.
               For Each node In _data.Children
                   FilterRec(node)
               Next

               ' ToTree clears every node and rebuilds the tree. The selection is restored from
               ' the IsSelected flags.
               _data.ToTree(Me)

               If SelectedNode IsNot Nothing Then SelectedNode.EnsureVisible()
           End If
       End Sub

       Protected Overridable Sub OnPerformFilter(e As FilterEventArgs)
           RaiseEvent PerformFilter(Me, e)
       End Sub

       ''' <summary>
       ''' Items are matched by reference against node tags, so an item from the caller's original
       ''' TreeData never matches the cloned data. When nothing is passed, only the first root is
       ''' scrolled into view.
       ''' </summary>
       Private Sub SelectNode(selData As TreeItem)
           If selData IsNot Nothing Then
               For Each node As TreeNode In Me.Nodes
                   Dim n = FindDataRec(node, selData)
                   If n IsNot Nothing Then
                       Me.SelectedNode = n
                       Me.SelectedNode.EnsureVisible()
                       Return
                   End If
               Next
           ElseIf Me.Nodes.Count > 0 Then
               Me.Nodes(0).EnsureVisible()
           End If
       End Sub

       ''' <summary>
       ''' Depth-first search that returns the first node whose Tag is the same object.
       ''' </summary>
       Private Function FindDataRec(curNode As System.Windows.Forms.TreeNode, data As TreeItem) As System.Windows.Forms.TreeNode
           If curNode.Tag Is data Then
               Return curNode
           Else
               For Each node As TreeNode In curNode.Nodes
                   Dim n = FindDataRec(node, data)
                   If n IsNot Nothing Then
                       Return n
                   End If
               Next
               Return Nothing
           End If
       End Function

       ''' <summary>
       ''' My method to recursively iterate over each datam, regardless of how many children
       ''' </summary>
       ''' <param name="obj"></param>
       ''' <remarks></remarks>
       Private Function FilterRec(obj As TreeItem) As Boolean
           ' Updated: https://stackoverflow.com/questions/3098743/help-with-treeview-event

           Dim blnRev As Boolean = False
           ' Reset before the children are visited, so an item stays hidden only if a handler
           ' marks it again on this pass.
           obj.IsFiltered = False

           ' Children go first so that blnRev is known before the parent's event is raised.
           For Each item In obj.Children
               If FilterRec(item) Then
                   blnRev = True
               End If
           Next

           ' For each item, raise the filter event
           ' Depth of children will be eliminated by above for loop
           Dim ev As New FilterEventArgs(obj, blnRev, obj.IsFiltered)
           OnPerformFilter(ev)

           ' Take obj, blnRev & blnFilter
           ' From obj, can change (some change in event)

           If ev.obj.IsFiltered = True Then   ' If remains filtered (same as before)
               ' A filtered item still reports visible descendants to its parent. Its own node is
               ' not created, though, so those descendants are not drawn either.
               Return blnRev                   ' If children should be displayed (blnRev == true) or not
           Else
               ' A visible item makes its parent's blnVisibleChildren True.
               Return True                     ' Node not filtered regardless
           End If
       End Function

       ''' <summary>
       ''' My method to store if this obj is selected
       ''' </summary>
       ''' <remarks></remarks>
       Private Sub TreeViewExtended_AfterSelect(sender As Object, e As System.Windows.Forms.TreeViewEventArgs) Handles MyBase.AfterSelect
           ' Updated: https://stackoverflow.com/questions/3098743/help-with-treeview-event

           ' Keeps track of selected data object
           If TypeOf e.Node.Tag Is TreeItem Then
               ' Clear all
               For Each itm In _data.Children
                   ' _data must be set whenever a node tagged with a TreeItem can be selected.
                   ' Clearing every flag, including those on filtered items, leaves at most one
                   ' item marked.
                   RecClearSelected(itm)
               Next
               ' ToNodes reads this flag to reselect the item after the next DrawTree.
               DirectCast(e.Node.Tag, TreeItem).IsSelected = e.Node.IsSelected
           End If
       End Sub

       Private Sub RecClearSelected(item As TreeItem)
           item.IsSelected = False
           For Each i In item.Children
               RecClearSelected(i)
           Next
       End Sub

       ''' <summary>
       ''' When we have a performing event, maniuplate the objects
       ''' </summary>
       ''' <param name="sender"></param>
       ''' <param name="e"></param>
       ''' <remarks></remarks>
       Private Sub TreeViewExtendedFilterable_PerformingDragDrop(ByVal sender As Object, ByVal e As PerformingEventArgs) Handles MyBase.PerformingDragDrop
           ' A node whose Tag is not a TreeItem maps to Nothing, which TreeData treats as its
           ' root list.
           Dim objFromParent As TreeItem = Nothing  ' From
           Dim objFrom As TreeItem = Nothing
           Dim objToParent As TreeItem = Nothing    ' To
           Dim objTo As TreeItem = Nothing

           If e.nodeFrom.Parent IsNot Nothing AndAlso TypeOf e.nodeFrom.Parent.Tag Is TreeItem Then
               objFromParent = DirectCast(e.nodeFrom.Parent.Tag, TreeItem)
           End If
           If e.nodeFrom IsNot Nothing AndAlso TypeOf e.nodeFrom.Tag Is TreeItem Then
               objFrom = DirectCast(e.nodeFrom.Tag, TreeItem)
           End If
           ' Without a target parent, InsertItem works on the root list of _data.
           If e.nodeToParent IsNot Nothing AndAlso TypeOf e.nodeToParent.Tag Is TreeItem Then
               objToParent = DirectCast(e.nodeToParent.Tag, TreeItem)
           End If
           If e.nodeTo IsNot Nothing AndAlso TypeOf e.nodeTo.Tag Is TreeItem Then
               objTo = DirectCast(e.nodeTo.Tag, TreeItem)
           End If

           ' This inserts a clone at the target and then removes objFrom. The returned item is
           ' the clone.
           Dim obj = _data.UpdateMove(objFromParent, objFrom, objToParent, objTo, e.moveMode)

           ' The node is built from the clone, so its Tag is the item that is now in _data.
           e.newNode = obj.ToNodes(Nothing)
       End Sub
   End Class
