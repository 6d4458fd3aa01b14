' Carries a progress percentage and a status message as event arguments, stored exactly as the
' constructor receives them, with any integer accepted.
Option Strict On

Namespace Coordination
<Serializable>
Public Class ProgressEventArgs
    Inherits EventArgs
    Public Property intPercent As Integer
    Public Property strMessage As String
    Public Sub New(ByVal _intPercent As Integer, ByVal _strMessage As String)
        Me.intPercent = _intPercent
        Me.strMessage = _strMessage
    End Sub
End Class
End Namespace
