' Exception thrown by the space-station antenna classes when required data is missing, such as an
' unlinked reference database, an unknown pattern ID or a boresight that is not visible.
Option Explicit On
Option Infer Off
Option Strict On

Namespace Antenna_SpaceStation
<Serializable> Public Class Antenna_SpaceStationException
    Inherits System.Exception

    ' Constructors
    Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
    Sub New(ByVal message As String, ByVal inner As System.Exception)
        MyBase.New(message, inner)
    End Sub
    ''' <summary>
    ''' Lets this Serializable exception be rebuilt from serialized data.
    ''' </summary>
    Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
    End Sub
End Class
End Namespace
