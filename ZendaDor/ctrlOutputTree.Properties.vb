' Exposes the control's events and wraps its state for the host: the selected node passes through
' to the inner tree, the two display flags read and write toolbar check items, and the root node
' comes from a stored field.
Partial Public Class ctrlOutputTree
    Inherits System.Windows.Forms.UserControl

    Public Event AddSearch As EventHandler(Of SearchEventArgs)
    Public Event PerformSearch As EventHandler(Of PerformSearchEventArgs)
    Public Event SNLBDataSummary As EventHandler(Of CriteriaEventArgs)
    Public Event SNLCDataSummary As EventHandler(Of CriteriaEventArgs)
    Public Event SNLBIUDataSummary As EventHandler(Of CriteriaEventArgs)

    Public Property SelectedNode() As TreeNode
        Get
            ' Reads and writes go straight to the inner tree, so setting this also changes its
            ' visible selection.
            Return tree.SelectedNode
        End Get
        Set(ByVal value As TreeNode)
            tree.SelectedNode = value
        End Set
    End Property

    Public Property ShowLabels() As Boolean
        Get
            ' Keeps no separate field, so this property and the toolbar check item cannot
            ' disagree.
            Return toolEditShowLabels.Checked
        End Get
        Set(ByVal value As Boolean)
            toolEditShowLabels.Checked = value
        End Set
    End Property

    Public Property ShowSearchOutputLongForm() As Boolean
        Get
            Return toolEditShowLongForm.Checked
        End Get
        Set(ByVal value As Boolean)
            toolEditShowLongForm.Checked = value
        End Set
    End Property

    Public ReadOnly Property RootNode() As TreeNode
        Get
            ' Returns the stored field rather than querying the tree's nodes.
            Return _rootNode
        End Get
    End Property

End Class
