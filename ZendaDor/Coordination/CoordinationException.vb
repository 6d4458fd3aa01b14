' Coordination-specific exception that carries a message and an optional inner exception.
Option Strict On

Namespace Coordination
    <Serializable()> Public Class CoordinationException
        Inherits System.Exception
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub
        ''' <summary>
        ''' Deserialization constructor, so the Serializable exception can be rebuilt.
        ''' </summary>
        Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
            ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.new(info, context)
        End Sub
    End Class
End Namespace
