#Region "Imports"

Imports System.Windows.Forms

#End Region


'-------------------------------------------------------------------------------------------------------------------------------------------------
<Serializable()>
Public Class TreeNodeCombo
    Inherits TreeNode
    Implements IDisposable

    ''' <summary>
    ''' Each instance creates its own ComboBox, which Dispose(True) releases.
    ''' </summary>
    Private _comboBox As New ComboBox

    Public Property ComboBox() As ComboBox
        Get
            Return _comboBox
        End Get
        Set(value As ComboBox)
            ' The previous ComboBox is not disposed when it is replaced.
            _comboBox = value
        End Set
    End Property

    ' Empy Constructor
    Public Sub New()
        MyBase.New()
    End Sub

    ' Constructors
    Public Sub New(ByVal text As String)
        MyBase.New(text)
    End Sub

    Public Sub New(ByVal text As String, ByVal inTreeNode() As TreeNode)
        MyBase.New(text, inTreeNode)
    End Sub

    ''' <summary>
    ''' Deserialization constructor that TreeNode serialization requires.
    ''' </summary>
    Protected Sub New(ByVal inSerializationInfo As System.Runtime.Serialization.SerializationInfo, ByVal inContext As Runtime.Serialization.StreamingContext)
        MyBase.New(inSerializationInfo, inContext)
    End Sub

    Public Sub New(ByVal text As String, ByVal imageIndex As Int32, ByVal selectedImageIndex As Int32)
        MyBase.New(text, imageIndex, selectedImageIndex)
    End Sub

    Public Sub New(ByVal text As String, ByVal imageIndex As Int32, ByVal selectedImageIndex As Int32, ByVal children() As TreeNode)
        MyBase.New(text, imageIndex, selectedImageIndex, children)
    End Sub

    ' Serialization methods.
    <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)>
    Protected Overrides Sub Serialize(ByVal si As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        ' Only base TreeNode state is written. The ComboBox is not part of the serialized
        ' data.
        MyBase.Serialize(si, context)
    End Sub

    ' IDisposable
    Private disposedValue As Boolean

    ''' <summary>
    ''' disposedValue makes repeated calls no-ops. The ComboBox is released only on the
    ''' disposing path.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' dispose managed state (managed objects)
                If _comboBox IsNot Nothing Then _comboBox.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in 'Dispose(disposing As Boolean)' method
        Dispose(disposing:=True)
        GC.SuppressFinalize(Me)
    End Sub
End Class

'-------------------------------------------------------------------------------------------------------------------------------------------------
<Serializable()>
Public Class TreeViewData
    ''' <summary>
    ''' Holds the top-level nodes only. Each TreeNodeData carries its own descendants.
    ''' </summary>
    Public Nodes As New List(Of TreeNodeData) ' This needs to be the first node only. As we want it to start there.

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Returns all the Selected Nodes and Tag
    ''' </summary>
    ''' <param name="tv">Takes the treeview element (tv) as parameter and fills it with this class</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal tv As TreeView)
        ' An empty tree leaves Nodes as an empty list.
        If tv.Nodes.Count <> 0 Then     ' Not Empy
            For Each node As TreeNode In tv.Nodes  ' The main or highest level nodes

                Nodes.Add(New TreeNodeData(node))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Populates the treeview with the values from this class
    ''' </summary>
    ''' <param name="tv">The treeview to populate</param>
    ''' <remarks></remarks>
    Public Sub PopulateTree(ByVal tv As TreeView)
        ' When there is nothing to restore, tv is left as it is and its nodes are not cleared.
        If Nodes IsNot Nothing AndAlso Nodes.Count <> 0 Then
            Dim selNode As TreeNode = Nothing
            tv.BeginUpdate()
            tv.Nodes.Clear()
            For Each nodeD As TreeNodeData In Nodes
                ' selNode is passed ByRef down the whole subtree and ends up as the last
                ' selected node found.
                tv.Nodes.Add(nodeD.ToNode(selNode))
            Next
            If selNode IsNot Nothing Then
                tv.SelectedNode = selNode
                tv.SelectedNode.EnsureVisible()
            End If
            tv.EndUpdate()
        End If
    End Sub
End Class

'-------------------------------------------------------------------------------------------------------------------------------------------------
<Serializable()>
Public Class TreeNodeData
    Public Text As String
    Public ImageKey As String
    Public SelectedImageKey As String
    Public Expanded As Boolean
    Public Tag As Object
    Public Nodes As List(Of TreeNodeData)
    Public cmb As ComboBoxData = Nothing

    ' If the node is selected
    Public isSelected As Boolean = False

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Snapshot of a node and all its descendants, taken recursively.
    ''' </summary>
    Public Sub New(ByVal node As TreeNode)
        With node ' objTreeNode
            ' Basic Properties
            Text = .Text
            ImageKey = .ImageKey
            SelectedImageKey = .SelectedImageKey
            Expanded = .IsExpanded

            ' Copy the serializable custom data.
            If (.Tag IsNot Nothing AndAlso .Tag.[GetType]().IsSerializable()) Then
                If (TypeOf .Tag Is ICloneable) Then
                    Tag = CType(.Tag, ICloneable).Clone()
                Else
                    Tag = .Tag
                End If
            End If

            If node.IsSelected Then
                isSelected = True
            End If

            ' A leaf leaves Nodes as Nothing rather than an empty list. ConstructTreeNode
            ' checks for Nothing.
            If node.Nodes.Count <> 0 Then     ' Not Empy
                Nodes = New List(Of TreeNodeData)

                For Each n As TreeNode In .Nodes  ' The main or highest level nodes
                    Nodes.Add(New TreeNodeData(n))
                Next
            End If

            ' A non-Nothing cmb is what makes ToNode rebuild a TreeNodeCombo.
            If TypeOf node Is TreeNodeCombo Then
                cmb = New ComboBoxData(DirectCast(node, TreeNodeCombo).ComboBox)
            Else
                cmb = Nothing
            End If
        End With
    End Sub

    ''' <summary>
    ''' Returns the node as required
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ToNode(Optional ByRef selNode As TreeNode = Nothing) As TreeNode
        ' The node type is chosen only by whether combo data was saved.
        If cmb Is Nothing Then
            Return ConstructTreeNode(selNode)
        Else
            Return ConstructTreeNodeCombo(selNode)
        End If
    End Function

    Private Function ConstructTreeNode(ByRef selNode As TreeNode) As TreeNode
        Dim rNode As New TreeNode
        With rNode
            .Text = Text
            .ImageKey = ImageKey
            .SelectedImageKey = SelectedImageKey
            .Tag = Tag
            If Expanded = True Then .Expand()
            ' The parent is recorded before its children, so a selected descendant overrides
            ' it. The last selected node in pre-order wins.
            If isSelected = True Then selNode = rNode
        End With

        If Nodes IsNot Nothing AndAlso Nodes.Count > 0 Then
            For Each itm In Nodes
                rNode.Nodes.Add(itm.ToNode(selNode))
            Next
        End If

        Return rNode
    End Function

    Private Function ConstructTreeNodeCombo(ByRef selNode As TreeNode) As TreeNodeCombo
        Dim rNode As New TreeNodeCombo
        With rNode
            .Text = Text
            .ImageKey = ImageKey
            .SelectedImageKey = SelectedImageKey
            .Tag = Tag
            If Expanded = True Then .Expand()
            If isSelected = True Then selNode = rNode
        End With

        If Nodes IsNot Nothing AndAlso Nodes.Count > 0 Then
            For Each itm In Nodes
                rNode.Nodes.Add(itm.ToNode(selNode))
            Next
        End If

        ' This replaces the ComboBox that the TreeNodeCombo constructor created.
        If cmb IsNot Nothing Then
            rNode.ComboBox.Dispose()
            rNode.ComboBox = cmb.ToComboBox
        End If

        Return rNode
    End Function
End Class

' The Tree itself
' The Tree Data & Tree Nodes inherit from this tree item
' The following acts as a Base Class
' Each object type creates an object from this one
' The conversation routines are also stored here

'-------------------------------------------------------------------------------------------------------------------------------------------------
''' <summary>
''' Represents the tree data (Most basic: Where all other tree data objects inherit)
''' </summary>
''' <remarks></remarks>
<Serializable()>
Public Class TreeItem
    Implements ICloneable

    ''' <summary>
    ''' If the nodes are expanded by default
    ''' </summary>
    ''' <remarks></remarks>
    Public IsExpanded As Boolean = False

    ''' <summary>
    ''' If the node is hidden
    ''' </summary>
    ''' <remarks></remarks>
    Public IsFiltered As Boolean = False

    ''' <summary>
    ''' If the node is selected
    ''' </summary>
    ''' <remarks></remarks>
    Public IsSelected As Boolean = False

    ''' <summary>
    ''' If the Node has Children
    ''' </summary>
    ''' <remarks></remarks>
    Public Children As New List(Of TreeItem)

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Returns a node based on the data
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ToNode(Optional ByRef selNode As TreeNode = Nothing) As TreeNode
        ' Callers must handle Nothing for filtered items.
        If IsFiltered Then      ' Is filtered
            Return Nothing      ' Abort
        Else
            ' The node text comes from ToString, so subclasses override ToString to set the
            ' label.
            Dim rNode As New TreeNode(ToString)
            With rNode
                ' Node tags point to the live item. FindDataRec and the drag handler depend on
                ' this.
                .Tag = Me   ' default
                .ImageKey = ImageKey()
                .SelectedImageKey = SelectedImageKey()

                .ForeColor = ForeColor()
                ' Set Selected Node
                If IsSelected = True Then selNode = rNode
            End With

            Return rNode
        End If
    End Function

    ''' <summary>
    ''' Updates text, tag and image keys in place. Colour, children and expansion are left
    ''' unchanged.
    ''' </summary>
    Public Function EditNode(node As TreeNode) As TreeNode

        node.Text = ToString()
        node.Tag = Me   ' default
        node.ImageKey = ImageKey()
        node.SelectedImageKey = SelectedImageKey()
        Return node
    End Function

    Public Function ToNodes(Optional ByRef selNode As TreeNode = Nothing) As TreeNode
        Dim rNode As TreeNode
        ' Called without selNode; this item's selection is recorded after its children.
        rNode = ToNode()

        ' Because selection is recorded after the children, a selected parent takes precedence
        ' over a selected descendant.
        If rNode IsNot Nothing Then

            For Each child As TreeItem In Children
                ' The first call builds the child subtree only to test it for Nothing. The
                ' second call builds the subtree that is added and reports selection.
                If child.ToNodes IsNot Nothing Then
                    rNode.Nodes.Add(child.ToNodes(selNode))
                End If
            Next

            ' Set Selected Node
            If IsSelected = True Then selNode = rNode
            ' Expansion is applied after the children are added.
            If IsExpanded = True Then rNode.Expand()
        End If

        Return rNode
    End Function

    ''' <summary>
    ''' Always creates a base TreeItem. Subclasses must override Clone to keep their type and
    ''' fields. Children go through their own overridable Clone.
    ''' </summary>
    Public Overridable Function Clone() As TreeItem
        Dim obj As New TreeItem
        With obj
            .IsExpanded = IsExpanded
            .IsFiltered = IsFiltered
            .IsSelected = IsSelected

            For Each child In Children
                .Children.Add(child.Clone)
            Next
        End With
        Return obj
    End Function

    ''' <summary>
    ''' Copies the flags into obj and appends cloned children to the children obj already has.
    ''' obj should start with no children, or they end up duplicated.
    ''' </summary>
    Public Overridable Function Clone(obj As TreeItem) As TreeItem
        With obj
            .IsExpanded = IsExpanded
            .IsFiltered = IsFiltered
            .IsSelected = IsSelected

            For Each child In Children
                .Children.Add(child.Clone)
            Next
        End With
        Return obj
    End Function

    Public Overridable Function ForeColor() As Color
        Return Color.Black
    End Function

    ''' <summary>
    ''' Set this value to the key of the imagelist
    ''' to display images for nodes of this type
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Function ImageKey() As String
        ' The key is the full type name, including the namespace, so image list keys must use
        ' that same form.
        Return Me.[GetType].ToString()
    End Function

    ''' <summary>
    ''' Set this value to the key of the imagelist 
    ''' to display images for selected nodes of this 
    ''' type 
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Function SelectedImageKey() As String
        Return Me.[GetType].ToString()
    End Function

    ''' <summary>
    ''' Routes the interface call to the overridable Clone, so subclass overrides also apply
    ''' through ICloneable.
    ''' </summary>
    Public Function Clone_ICloneable() As Object Implements ICloneable.Clone
        Return Clone()
    End Function
End Class

'-----------------------------------------------------------------------------------------------------------------
<Serializable()>
Public Class TreeData
    ''' <summary>
    ''' Similar to TreeItem
    ''' This overwrites the ToTree Methods
    ''' </summary>
    ''' <remarks></remarks>

    Public Children As New List(Of TreeItem)

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Does a deep Clone of the data and returns it
    ''' Only clones the Type of the tree. It will set it to the TreeData Type
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Clone() As TreeData
        ' The result is always a plain TreeData. Each child is cloned through its own Clone.
        Dim obj As New TreeData

        For Each child In Children
            obj.Children.Add(child.Clone)
        Next

        Return obj
    End Function

    ''' <summary>
    ''' Sets the data of the tree to the node
    ''' </summary>
    ''' <param name="tree">The treeview to fill</param>
    ''' <remarks></remarks>
    Public Sub ToTree(tree As TreeView)

        Dim selNode As TreeNode = Nothing

        tree.BeginUpdate()
        ' Every existing node is removed before the data is redrawn.
        tree.Nodes.Clear()

        For Each child In Children
            Try
                Dim node = child.ToNodes(selNode)
                ' Roots that are filtered produce Nothing and are skipped.
                If node IsNot Nothing Then
                    tree.Nodes.Add(node)
                End If
            Catch ex As Exception
                Throw
            End Try
        Next

        If selNode IsNot Nothing Then
            tree.SelectedNode = selNode
        End If

        tree.EndUpdate()
    End Sub

    ''' <summary>
    ''' Inserts an item before / After or Into the desired item
    ''' </summary>
    ''' <param name="objNew">New Object (copy). Already cloned</param>
    ''' <param name="objToParent">Parent of objTo (Will usually be Nothing in tree data class)</param>
    ''' <param name="objTo">Will eventually become parent of objNew</param>
    ''' <param name="moveType">Above/Below objTo on the same level; Into objTo as a child</param>
    ''' <remarks></remarks>
    Public Sub InsertItem(objNew As TreeItem, objToParent As TreeItem, objTo As TreeItem, moveType As ctrlTreeViewExtended.ArrangeType)

        ' A Nothing objToParent means the root list. Example: with objTo at index 2, Above
        ' inserts at 2 and pushes objTo to 3, while Below inserts at 3. If objTo is not in the
        ' list, IndexOf returns -1: Below then inserts at 0 and Above throws
        ' ArgumentOutOfRangeException.
        Select Case moveType
            Case ctrlTreeViewExtended.ArrangeType.Above
                If objToParent Is Nothing Then
                    Dim _indexTo As Integer = Children.IndexOf(objTo)
                    Children.Insert(_indexTo, objNew)
                Else
                    Dim _indexTo As Integer = objToParent.Children.IndexOf(objTo)
                    objToParent.Children.Insert(_indexTo, objNew)
                End If
            Case ctrlTreeViewExtended.ArrangeType.Below
                If objToParent Is Nothing Then
                    Dim _indexTo As Integer = Children.IndexOf(objTo) + 1
                    Children.Insert(_indexTo, objNew)
                Else
                    Dim _indexTo As Integer = objToParent.Children.IndexOf(objTo) + 1
                    objToParent.Children.Insert(_indexTo, objNew)
                End If
            Case ctrlTreeViewExtended.ArrangeType.Into
                ' Into with no target appends at the end of the root list.
                If objTo Is Nothing Then
                    Children.Add(objNew)
                Else
                    objTo.Children.Add(objNew)
                End If
            ' For any other value, no item is inserted.
            Case Else

        End Select
    End Sub

    ''' <summary>
    ''' Takes the object & moves it to the desired location
    ''' </summary>
    ''' <param name="objFromParent">Old Root Object (to remove from) (will usually be nothing)</param>
    ''' <param name="objFrom">Object to move</param>
    ''' <param name="objToParent">Object to add to (Root) (will usually be nothing)</param>
    ''' <param name="objTo">Object to add left/below/into</param>
    ''' <param name="moveType">How to insert the object</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function UpdateMove(objFromParent As TreeItem, objFrom As TreeItem, objToParent As TreeItem, objTo As TreeItem,
                                moveType As ctrlTreeViewExtended.ArrangeType) As TreeItem
        ' Returns the node to add

        ' 2 step process: 
        ' 1) Add New
        ' 2) Remove From Current

        ' Should only CLONE. Does NOT Add to treeview

        ' Why use arrange type?
        ' Multiple Selected Nodes to shift
        ' Inserting Should be before in first
        ' Inseting Should be after in latest

        ' Add New -------------------------------------------------------------------------------------------

        Dim newObj = objFrom.Clone()

        ' Insert Before or After or Into Object
        InsertItem(newObj, objToParent, objTo, moveType)

        ' Remove -------------------------------------------------------------------------------------------
        RemoveItem(objFromParent, objFrom)

        ' objFrom is detached at this point, so nodes must be built from this clone.
        Return newObj
    End Function


    ''' <summary>
    ''' Removes items from parent
    ''' </summary>
    ''' <param name="objParent"></param>
    ''' <param name="obj"></param>
    ''' <remarks></remarks>
    Public Sub RemoveItem(objParent As TreeItem, obj As TreeItem)
        ' Removal matches obj itself, not the clone that UpdateMove inserted just before.
        ' Example: moving A Below C in roots [A, B, C] first gives [A, B, C, A'] and then [B,
        ' C, A']. If obj is absent, nothing changes.
        If objParent Is Nothing Then
            Children.Remove(obj)
        Else
            objParent.Children.Remove(obj)
        End If
    End Sub
End Class
