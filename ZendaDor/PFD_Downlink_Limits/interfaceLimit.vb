' Contract for a named PFD downlink limit that can be switched on or off and is checked for a pair
' of cGroupData, vGroup and iGroup, against a PFD_DownlinkGSO.Result. It gives the reference
' bandwidth, the PFD and the limit inside that bandwidth, their Delta and a pass verdict, and it
' can name the region where it applies.
Imports ZendaDor.Coordination
Imports ZendaDor.Coordination.Data

Namespace PFD_Downlink_Limits
Public Interface interfaceLimit
    Property Name As String
    Property Description As String
    Property blnEnabled As Boolean

    Function ReferenceBandwidth(vGroup As cGroupData, iGroup As cGroupData, objResult As PFD_DownlinkGSO.Result) As Double
    Function PFDInsideReferenceBandwidth(vGroup As cGroupData, iGroup As cGroupData, objResult As PFD_DownlinkGSO.Result) As Double
    Function PFDLimitInsideReferenceBandwidth(vGroup As cGroupData, iGroup As cGroupData, objResult As PFD_DownlinkGSO.Result) As Double
    Function Delta(vGroup As cGroupData, iGroup As cGroupData, objResult As PFD_DownlinkGSO.Result) As Double
    Function Pass(vGroup As cGroupData, iGroup As cGroupData, objResult As PFD_DownlinkGSO.Result) As Boolean

    ''' <summary>
    ''' The overloads go from the group pair alone, to a point, to a result; strMessage is ByRef so
    ''' a reason comes back with the Boolean.
    ''' </summary>
    Function CanApply(vGroup As cGroupData, iGroup As cGroupData, ByRef strMessage As String) As Boolean
    Function CanApply(vGroup As cGroupData, iGroup As cGroupData, pt As PointF, ByRef strMessage As String) As Boolean
    Function CanApply(vGroup As cGroupData, iGroup As cGroupData, objResult As PFD_DownlinkGSO.Result, ByRef strMessage As String) As Boolean

    Function ApplicableRegion(iGroup As cGroupData, ByRef strMessage As String) As ServiceArea_SpaceStation.interfaceSpaceStationSA

    Function Clone() As interfaceLimit

    Function RequireVictim() As Boolean
    Function AllowArticle21SteerableMethod() As Boolean

    ''' <summary>
    ''' This is the limit prerequistie to be applied first if apply.
    ''' </summary>
    Function SortOrder() As Integer
End Interface

End Namespace
