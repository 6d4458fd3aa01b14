' Exception type thrown by the earth station antenna code for missing parameters and unknown
' antenna types; each constructor only forwards its arguments to Exception, including the
' serialization constructor.
Imports System.Runtime.Serialization

Namespace Antenna_EarthStation

    <Serializable()> _
    Public Class Antenna_EarthStationException

        Inherits Exception

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub

        Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

    End Class

End Namespace
