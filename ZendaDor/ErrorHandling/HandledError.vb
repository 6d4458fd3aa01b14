' Defines an exception that carries an integer code, a message and an arbitrary data object in
' public fields, alongside the standard exception constructors.
Namespace ErrorHandling
<Serializable()> Public Class HandledError
    Inherits Exception
    ''' <summary>Codes of the errors the ITU web updates raise (the same values the other updates pass as numbers).</summary>
    Public Enum ErrorType
        ITUConnectionError = 0
        URLNotAvailable = 1
    End Enum
    ''' <summary>
    ''' Fills only the public fields and gives the base class no message, so the inherited Message
    ''' property keeps its default text and strMessage holds the caller's text.
    ''' </summary>
    Public Sub New(ByVal _intCode As Integer, ByVal _strMessage As String, ByVal _objData As Object)
        Me.intCode = _intCode
        Me.strMessage = _strMessage
        Me.objData = _objData
    End Sub
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
    Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub
    ''' <summary>
    ''' Restores only the base exception state; the three fields are non-serialized, so after a
    ''' round trip they hold Nothing, Nothing and 0.
    ''' </summary>
    Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
    End Sub
    <NonSerialized()> Public strMessage As String
    <NonSerialized()> Public objData As Object
    <NonSerialized()> Public intCode As Integer
End Class
End Namespace
