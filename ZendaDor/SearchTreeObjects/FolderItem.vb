Namespace SearchTreeObjects
    <Serializable()> Public Class FolderItem
        Inherits TreeItem

        Public Name As String = "New Folder"

        Sub New()
            'standard constructor
        End Sub

        Sub New(strName As String)
            'ovveride standard constructor
            Me.Name = strName
        End Sub

        ''' <summary>
        ''' Builds a new FolderItem that carries only the name, then passes it to the base Clone
        ''' overload, whose result is the finished copy.
        ''' </summary>
        Public Overrides Function Clone() As TreeItem
            Dim obj As New FolderItem

            obj.Name = Me.Name

            Return MyBase.Clone(obj)
        End Function

        ''' <summary>
        ''' The folder name is the text shown for the item.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class
End Namespace
