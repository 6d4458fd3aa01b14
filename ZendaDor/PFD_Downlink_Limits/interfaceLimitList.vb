' Contract for an object with a name and description that can clone itself.
Namespace PFD_Downlink_Limits
Public Interface interfaceLimitList
    Property Name As String
    Property Description As String
    Function Clone() As interfaceLimitList
End Interface
End Namespace
