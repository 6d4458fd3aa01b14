' Carries a data object and a message as event arguments; the constructor sets both, and neither
' value is checked.
Option Strict On

Namespace Coordination
<Serializable>
Public Class InterfaceDataEventArgs
    Inherits EventArgs
    Public Property strMessage As String
    Public Property Data As ZendaDor.Coordination.Data.interfaceData


    Public Sub New(ByVal _data As ZendaDor.Coordination.Data.interfaceData, ByVal _strMessage As String)
        Me.Data = _data
        Me.strMessage = _strMessage
    End Sub
End Class
End Namespace
