''' <summary>
''' Keeps undo and redo histories of caller-supplied snapshots, each labelled with an action name,
''' in two stacks of ten entries each. AddUndoOperation records a snapshot and empties the redo
''' history. PerformUndo and PerformRedo pop a stored snapshot, push the caller's current snapshot
''' onto the opposite stack under the same label, and return the popped snapshot for the caller to
''' restore. The Enabled and Text methods report whether each step is possible and build its command
''' label.
''' </summary>
<Serializable()> _
Public Class Undo_Redo
    ''' <summary>
    ''' Both stacks are non-serialized, so they are Nothing after deserialization; every other
    ''' method treats that as empty, and AddUndoOperation recreates them.
    ''' </summary>
    <NonSerialized()> _
    Private UNDO_COLLECTION As New LimitedStack(Of UNDO_ITEM)
    <NonSerialized()> _
    Private REDO_COLLECTION As New LimitedStack(Of UNDO_ITEM)
    Private Class UNDO_ITEM
        Public action As String
        Public data As Object
        Public Sub New(ByVal strAction As String, ByVal objClonedData As Object)
            Me.action = strAction
            Me.data = objClonedData
        End Sub
    End Class
    Public Function UndoEnabled() As Boolean
        If UNDO_COLLECTION IsNot Nothing AndAlso UNDO_COLLECTION.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Function UndoText() As String
        If UNDO_COLLECTION IsNot Nothing AndAlso UNDO_COLLECTION.Count > 0 Then
            Return "Undo " & UNDO_COLLECTION.Peek.action
        Else
            Return "Undo"
        End If
    End Function
    Public Function RedoEnabled() As Boolean
        If REDO_COLLECTION IsNot Nothing AndAlso REDO_COLLECTION.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Function RedoText() As String
        If REDO_COLLECTION IsNot Nothing AndAlso REDO_COLLECTION.Count > 0 Then
            Return "Redo " & REDO_COLLECTION.Peek.action
        Else
            Return "Redo"
        End If
    End Function
    Public Function PerformUndo(ByVal objDataCloned As Object) As Object
        If UNDO_COLLECTION IsNot Nothing AndAlso UNDO_COLLECTION.Count > 0 Then
            Dim objUndoFrame As UNDO_ITEM = UNDO_COLLECTION.Pop
            ' For example, after undoing an action named Move, the redo entry is still labelled
            ' Move but holds the state from before the undo, so a redo returns to it.
            REDO_COLLECTION.Push(New UNDO_ITEM(objUndoFrame.action, objDataCloned))
            Return objUndoFrame.data
        Else
            Return Nothing
        End If
    End Function
    Public Function PerformRedo(ByVal objDataCloned As Object) As Object
        If REDO_COLLECTION IsNot Nothing AndAlso REDO_COLLECTION.Count > 0 Then
            Dim objUndoFrame As UNDO_ITEM = REDO_COLLECTION.Pop
            UNDO_COLLECTION.Push(New UNDO_ITEM(objUndoFrame.action, objDataCloned))
            Return objUndoFrame.data
        Else
            Return Nothing
        End If
    End Function
    Public Sub AddUndoOperation(ByVal strType As String, ByVal objDataCloned As Object)
        If UNDO_COLLECTION Is Nothing Then UNDO_COLLECTION = New LimitedStack(Of UNDO_ITEM)
        If REDO_COLLECTION Is Nothing Then REDO_COLLECTION = New LimitedStack(Of UNDO_ITEM)
        UNDO_COLLECTION.Push(New UNDO_ITEM(strType, objDataCloned))
        REDO_COLLECTION.Clear()
    End Sub
End Class
