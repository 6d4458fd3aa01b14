Namespace SearchTreeObjects
    <Serializable()> Public Class SearchItem
        Inherits TreeItem

        Public Name As String = "New Search"
        Public DefaultName As String = "-"
        ''' <summary>
        ''' Run statistics: counter and lastRun are copied by Clone and reset by
        ''' ClearPersistentData.
        ''' </summary>
        Public counter As Int64 = 0
        Public lastRun As DateTime = DateTime.MinValue
        Public Favourite As Boolean = True
        Public UserGenerated As Boolean = True
        Public Data As New SQL.Search

        Sub New()
            'standard constructor
        End Sub

        ''' <summary>
        ''' Name, DefaultName and the first output expression are set here; the other fields keep
        ''' their defaults.
        ''' </summary>
        Sub New(strName As String, strDefaultName As String, obj As SQL.Search.SQLExpression)
            'ovveride standard constructor
            Me.Name = strName
            Me.DefaultName = strDefaultName
            Me.Data.Output.Add(obj)
        End Sub

        ''' <summary>
        ''' Stores a clone of the passed search rather than the caller's object, while Name and
        ''' DefaultName keep their default values.
        ''' </summary>
        Sub New(objSearch As SQL.Search, blnFavourite As Boolean, blnUserGenerated As Boolean)
            Me.Data = objSearch.Clone
            Me.Favourite = blnFavourite
            Me.UserGenerated = blnUserGenerated
        End Sub

        Public Function ContainsPrompt() As Boolean
            Return Data IsNot Nothing AndAlso Data.ContainsPrompt
        End Function
        Public Function ContainsLongText(objSchema As SQL.Schema) As Boolean
            Return Data IsNot Nothing AndAlso Data.ContainsLongText(objSchema)
        End Function
        ''' <summary>
        ''' A missing Data counts as valid; otherwise Data.Validate decides and can add messages to
        ''' lstError.
        ''' </summary>
        Public Function Validate(ByRef lstError As List(Of String)) As Boolean
            If Data Is Nothing Then
                Return True
            Else
                Return Data.Validate(lstError)
            End If
        End Function
        ''' <summary>
        ''' Clears only the run history and default name; Name, Favourite and Data are left as they
        ''' are.
        ''' </summary>
        Public Sub ClearPersistentData()
            DefaultName = ""
            counter = 0
            lastRun = DateTime.MinValue
            UserGenerated = True
        End Sub

        ''' <summary>
        ''' Copies every field, including a cloned Data, into a new item, then hands it to the base
        ''' Clone overload for the rest of the copy.
        ''' </summary>
        Public Overrides Function Clone() As TreeItem
            Dim obj As New SearchItem

            obj.Name = Me.Name
            obj.DefaultName = Me.DefaultName
            obj.counter = Me.counter
            obj.lastRun = Me.lastRun
            obj.Favourite = Me.Favourite
            obj.UserGenerated = Me.UserGenerated
            obj.Data = Me.Data.Clone

            Return MyBase.Clone(obj)
        End Function

        Public Overrides Function ToString() As String
            Return Name
        End Function

        ''' <summary>
        ''' Red when the search has criteria. With no criteria, blue when there are at least two
        ''' output expressions and the base colour otherwise, so a search with no criteria and one
        ''' output column keeps the default colour.
        ''' </summary>
        Public Overrides Function ForeColor() As Color
            If Data Is Nothing Then
                Return MyBase.ForeColor
            ElseIf Data.Criteria Is Nothing Then
                If Data.Output.Count < 2 Then
                    Return MyBase.ForeColor
                Else
                    Return Color.Blue
                End If
            Else
                Return Color.Red
            End If
        End Function

        ''' <summary>
        ''' Favourites share one image key; other items use their type name, so the tree's image
        ''' list needs entries under both keys.
        ''' </summary>
        Public Overrides Function ImageKey() As String
            If Favourite Then
                Return "FAVOURITE"
            Else
                Return Me.GetType.ToString
            End If
        End Function
        Public Overrides Function SelectedImageKey() As String
            If Favourite Then
                Return "FAVOURITE"
            Else
                Return Me.GetType.ToString
            End If
        End Function

    End Class
End Namespace
