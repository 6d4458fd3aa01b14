' Records a named path to an Access database file, with a schema key, search criteria and a GUID
' key. Valid checks only that the file exists, and ToAccessDatabase builds a database object on
' that path.
Namespace Reports
<Serializable()> _
Public Class DatabaseTemplate
    Public SchemaKey As String
    Public Name As String
    Public Path As String
    Public objCriteria As SQL.Search.interfaceCriteria
    Public Key As String

    ''' <summary>
    ''' Used by Clone; Name, Path, SchemaKey and criteria stay unset here.
    ''' </summary>
    Sub New()
        GenerateNewKey()
    End Sub
    Sub New(ByVal strSchema As String, ByVal strPath As String, ByVal _objCriteria As SQL.Search.interfaceCriteria)
        Name = "New Database Template"
        SchemaKey = strSchema
        Path = strPath
        objCriteria = _objCriteria
        GenerateNewKey()
    End Sub
    Sub New(ByVal strName As String, ByVal strSchema As String, ByVal strPath As String, ByVal _objCriteria As SQL.Search.interfaceCriteria)
        Name = strName
        SchemaKey = strSchema
        Path = strPath
        objCriteria = _objCriteria
        GenerateNewKey()
    End Sub
    Function ToAccessDatabase() As Database.AccessDatabase
        Return New Database.AccessDatabase(Path)
    End Function
    Sub GenerateNewKey()
        Key = System.Guid.NewGuid.ToString
    End Sub

    ''' <summary>
    ''' The criteria object is shared by reference, not copied. Key is kept, so the clone keeps the
    ''' same identifier.
    ''' </summary>
    Function Clone() As DatabaseTemplate
        Dim objNew As New DatabaseTemplate
        With objNew
            .Name = Me.Name
            .Path = Me.Path
            .SchemaKey = Me.SchemaKey
            If Me.objCriteria IsNot Nothing Then .objCriteria = Me.objCriteria
            .Key = Me.Key
        End With
        Return objNew
    End Function
    ''' <summary>
    ''' Convert to a string representation
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Me.Name
    End Function
    Public Function Valid() As Boolean
        ' In Visual Basic a Nothing string compares equal to "", so an unset Path returns False
        ' without touching the file system.
        If Path = "" OrElse Not New IO.FileInfo(Path).Exists Then Return False
        Return True
    End Function
    Public Shared Function DefaultTemplates() As List(Of DatabaseTemplate)
        Dim lstFreqTemplate As New List(Of DatabaseTemplate)
        Return lstFreqTemplate
    End Function
End Class
End Namespace
