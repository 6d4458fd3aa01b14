Namespace BeamDataObjects
''' <summary>
''' Appendix 8 ΔT/T with the interfering earth station over its service area grid (frmAppendix8_Uplink).
''' </summary>
<Serializable()> Public Class bAppendix8UplinkMap
    Inherits bMapData

    ''' <summary>
    ''' Holds the inputs that every Calculate passes to frmAppendix8_Uplink.ConstructResults.
    ''' </summary>
    Public Data As frmAppendix8_Uplink.InputDataHolder

    Public Sub New(ByVal _data As frmAppendix8_Uplink.InputDataHolder)
        MyBase.New("ΔT/T Map")
        Data = _data
    End Sub

    Protected Overrides Function ServiceArea() As bServiceAreaData
        ' The grid is taken from Data.iSA, the interfering earth station's area.
        Return Data.iSA
    End Function

    ''' <summary>
    ''' Each result from ConstructResults becomes its ΔT/T, narrowed by CSng. A Nothing result stays
    ''' empty, and a Nothing list from ConstructResults makes the whole map Nothing.
    ''' </summary>
    Protected Overrides Function Calculate(ByVal pts As List(Of PointF), ByRef strError As String) As List(Of Single?)
        ' CancellationToken.None means the run cannot be stopped part way through.
        Dim res = frmAppendix8_Uplink.ConstructResults(Data, pts, strError, Nothing, Threading.CancellationToken.None)
        If res Is Nothing Then Return Nothing
        Return res.Select(Function(r) If(r Is Nothing, CType(Nothing, Single?), CSng(r.DeltaToverT))).ToList
    End Function

    Protected Overrides ReadOnly Property Unit As String
        Get
            Return "%"
        End Get
    End Property
End Class
End Namespace
