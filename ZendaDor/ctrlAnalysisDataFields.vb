''' <summary>
''' Shows the data fields available for a data type as a two-level tree and reports which item the
''' user picks. Initialize loads the image list and builds the tree: one folder node per data
''' category, each holding field nodes, and every node's Tag carries its folder or field item. Any
''' selection, whether made by the user or during the build, goes through tree_AfterSelect, which
''' raises SelectedObjectChanged with that Tag.
''' </summary>
Public Class ctrlAnalysisDataFields

#Region "Events"
    <Serializable()> Public Class ObjectEventArgs : Inherits EventArgs
        Public Property obj() As Object
        Public Sub New(ByVal _obj As Object)
            obj = _obj
        End Sub
    End Class
    Public Event SelectedObjectChanged As EventHandler(Of ObjectEventArgs)

#End Region

#Region "Properties"
    ''' <summary>
    ''' Returns a cFolderItem for a category folder, a cDataFieldItem for a field, or Nothing when
    ''' no node is selected.
    ''' </summary>
    Public ReadOnly Property SelectedObject() As Object
        Get
            If tree.SelectedNode Is Nothing Then
                Return Nothing
            Else
                Return tree.SelectedNode.Tag
            End If
        End Get
    End Property

#End Region

#Region "Public Methods"
    Public Sub Initialize(ByVal typData As Coordination.Data.cDataType)
        ' These keys must match the image names added to il below, because nodes look up their
        ' images by key.
        tree.ClosedFolderImage = "CFOLDER"
        tree.OpenFolderImage = "OFOLDER"
        il.Images.Add("CFOLDER", My.Resources.folder_closed2)
        il.Images.Add("OFOLDER", My.Resources.folder_open2)
        il.Images.Add("FIELD", My.Resources.search)
        tree.ImageList = il
        AddSearchListToTree(typData)

    End Sub
#End Region

#Region "Private Methods"

    Protected Overridable Sub OnSelectedObjectChanged(ByVal e As ObjectEventArgs)
        RaiseEvent SelectedObjectChanged(Me, e)
    End Sub

    ''' <summary>
    ''' Clears the tree first, so repeated calls replace the folders rather than append to them.
    ''' BeginUpdate and EndUpdate batch the changes into one redraw.
    ''' </summary>
    Private Sub AddSearchListToTree(ByVal typData As Coordination.Data.cDataType)
        tree.Nodes.Clear()
        tree.BeginUpdate()
        Dim noticeFolder As New Coordination.Data.cFolderItem("Notice Data")
        Dim noticeTree As TreeNode = tree.Nodes.Add("", noticeFolder.ToString, "CFOLDER", "CFOLDER")
        noticeTree.Tag = noticeFolder
        ' pre-select so we get the fields properly displayed
        tree.SelectedNode = noticeTree
        ' The selection above has already raised SelectedObjectChanged with the Notice Data
        ' folder, before any of its fields were added.
        AddChildren(noticeTree, Coordination.Data.cDataFieldItem.NoticeFields(typData))

        Dim beamFolder As New Coordination.Data.cFolderItem("Beam Data")
        Dim beamTree As TreeNode = tree.Nodes.Add("", beamFolder.ToString, "CFOLDER", "CFOLDER")
        beamTree.Tag = beamFolder
        AddChildren(beamTree, Coordination.Data.cDataFieldItem.BeamFields(typData))

        Dim groupFolder As New Coordination.Data.cFolderItem("Group Data")
        Dim groupTree As TreeNode = tree.Nodes.Add("", groupFolder.ToString, "CFOLDER", "CFOLDER")
        groupTree.Tag = groupFolder
        AddChildren(groupTree, Coordination.Data.cDataFieldItem.GroupFields(typData))

        Dim ESFolder As New Coordination.Data.cFolderItem("Associated Earth Station Data")
        Dim ESTree As TreeNode = tree.Nodes.Add("", ESFolder.ToString, "CFOLDER", "CFOLDER")
        ESTree.Tag = ESFolder
        AddChildren(ESTree, Coordination.Data.cDataFieldItem.ESFields(typData))


        Dim emissFolder As New Coordination.Data.cFolderItem("Emission Data")
        Dim emissTree As TreeNode = tree.Nodes.Add("", emissFolder.ToString, "CFOLDER", "CFOLDER")
        emissTree.Tag = emissFolder
        AddChildren(emissTree, Coordination.Data.cDataFieldItem.EmissFields(typData))

        Dim freqFolder As New Coordination.Data.cFolderItem("Frequency Data")
        Dim freqTree As TreeNode = tree.Nodes.Add("", freqFolder.ToString, "CFOLDER", "CFOLDER")
        freqTree.Tag = freqFolder
        ' Unlike the other categories, frequency fields do not depend on typData.
        AddChildren(freqTree, Coordination.Data.cDataFieldItem.FrequencyFields())

        Dim otherList As List(Of Coordination.Data.cDataFieldItem) = Coordination.Data.cDataFieldItem.OtherFields(typData)
        ' Other Data is the only folder left out when it has no fields.
        If otherList.Count > 0 Then
            Dim miscFolder As New Coordination.Data.cFolderItem("Other Data")
            Dim miscTree As TreeNode = tree.Nodes.Add("", miscFolder.ToString, "CFOLDER", "CFOLDER")
            miscTree.Tag = miscFolder
            AddChildren(miscTree, otherList)
        End If

        tree.ExpandAll()
        ' Scrolls back to the Notice Data folder, which is still selected after everything is
        ' expanded.
        tree.SelectedNode.EnsureVisible()
        tree.EndUpdate()
    End Sub

    ''' <summary>
    ''' Adds one leaf per field in list order, labelled by ToString and tagged with the field item
    ''' so that SelectedObject can return it.
    ''' </summary>
    Private Sub AddChildren(ByVal parent As TreeNode, ByVal lst As List(Of Coordination.Data.cDataFieldItem))
        Dim newNode As TreeNode
        For Each f As Coordination.Data.cDataFieldItem In lst
            newNode = parent.Nodes.Add("", f.ToString, "FIELD", "FIELD")
            newNode.Tag = f
        Next
    End Sub

    ''' <summary>
    ''' This handler runs for user clicks and for programmatic selection alike.
    ''' </summary>
    Private Sub tree_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tree.AfterSelect
        OnSelectedObjectChanged(New ObjectEventArgs(SelectedObject))
    End Sub


#End Region

End Class
