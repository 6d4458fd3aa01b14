Namespace BeamDataObjects
''' <summary>
''' Bidirectional C/I at victim earth stations over the victim service area grid (frmCI_Bi).
''' </summary>
<Serializable()> Public Class bCIBIMap
    Inherits bMapData

    ''' <summary>
    ''' Holds the inputs that every Calculate passes to frmCI_Bi.ConstructResults.
    ''' </summary>
    Public Data As frmCI_Bi.InputDataHolder

    Public Sub New(ByVal _data As frmCI_Bi.InputDataHolder)
        MyBase.New("C/I Map")
        Data = _data
    End Sub

    Protected Overrides Function ServiceArea() As bServiceAreaData
        ' The map is computed over the grid of Data.vSA.
        Return Data.vSA
    End Function

    ''' <summary>
    ''' Gives the CoverI of each result from ConstructResults, in the same order. The map is Nothing
    ''' when that call returns Nothing, and strError holds its error text.
    ''' </summary>
    Protected Overrides Function Calculate(ByVal pts As List(Of PointF), ByRef strError As String) As List(Of Single?)
        Dim res = frmCI_Bi.ConstructResults(Data, pts, strError, Nothing, Threading.CancellationToken.None)
        If res Is Nothing Then Return Nothing
        ' The typed Nothing keeps empty results empty instead of turning them into 0 dB.
        Return res.Select(Function(r) If(r Is Nothing, CType(Nothing, Single?), r.CoverI)).ToList
    End Function

    Protected Overrides ReadOnly Property Unit As String
        Get
            Return "dB"
        End Get
    End Property
End Class
End Namespace
