Namespace BeamDataObjects
''' <summary>
''' Appendix 30B Annex 4 uplink C/I with the interfering earth station over its service area grid (frmAppendix30B_A4_Uplink).
''' </summary>
<Serializable()> Public Class bAppendix30BA4UplinkMap
    Inherits bMapData

    ''' <summary>
    ''' Holds the inputs that every Calculate passes to frmAppendix30B_A4_Uplink.ConstructResults.
    ''' </summary>
    Public Data As frmAppendix30B_A4_Uplink.InputDataHolder

    Public Sub New(ByVal _data As frmAppendix30B_A4_Uplink.InputDataHolder)
        MyBase.New("C/I Map")
        Data = _data
    End Sub

    Protected Overrides Function ServiceArea() As bServiceAreaData
        ' The grid is laid over Data.iSA, the interfering earth station's service area, not over
        ' Data.vSA.
        Return Data.iSA
    End Function

    ''' <summary>
    ''' Gives one CoverI value per result from ConstructResults, in the same order. It returns
    ''' Nothing whenever that call does, and strError carries that call's error text back to the
    ''' caller.
    ''' </summary>
    Protected Overrides Function Calculate(ByVal pts As List(Of PointF), ByRef strError As String) As List(Of Single?)
        ' An uncancellable token, so the calculation always covers every point.
        Dim res = frmAppendix30B_A4_Uplink.ConstructResults(Data, pts, strError, Nothing, Threading.CancellationToken.None)
        If res Is Nothing Then Return Nothing
        ' Without the CType, If would take the type of CoverI and a missing result could become 0
        ' dB.
        Return res.Select(Function(r) If(r Is Nothing, CType(Nothing, Single?), r.CoverI)).ToList
    End Function

    Protected Overrides ReadOnly Property Unit As String
        Get
            Return "dB"
        End Get
    End Property
End Class
End Namespace
