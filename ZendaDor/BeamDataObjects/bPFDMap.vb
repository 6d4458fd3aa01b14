Namespace BeamDataObjects
''' <summary>
''' Downlink PFD of the interfering satellite over the victim service area grid (frmPFD_Downlink).
''' </summary>
<Serializable()> Public Class bPFDMap
    Inherits bMapData

    ''' <summary>
    ''' Data supplies both the inputs passed to ConstructResults and, through its vSA, the service
    ''' area that ServiceArea returns.
    ''' </summary>
    Public Data As frmPFD_Downlink.InputDataHolder
    Public blnUsePointing As Boolean
    Public Sub New(ByVal _data As frmPFD_Downlink.InputDataHolder, ByVal _blnUsePointing As Boolean)
        MyBase.New("PFD Map")
        Data = _data
        blnUsePointing = _blnUsePointing
    End Sub

    Protected Overrides Function ServiceArea() As bServiceAreaData
        Return Data.vSA
    End Function

    Protected Overrides Function Calculate(ByVal pts As List(Of PointF), ByRef strError As String) As List(Of Single?)
        ' Any message is left in strError by ConstructResults. CancellationToken.None means this
        ' calculation cannot be cancelled.
        Dim res = frmPFD_Downlink.ConstructResults(Data, pts, blnUsePointing, strError, Nothing, Threading.CancellationToken.None)
        If res Is Nothing Then Return Nothing
        ' Each result is mapped in place: a result of Nothing stays Nothing, and any other result
        ' gives its PFD as a Single. The output therefore keeps the length and order of the
        ' results from ConstructResults.
        Return res.Select(Function(r) If(r Is Nothing, CType(Nothing, Single?), CSng(r.PFD))).ToList
    End Function

    Protected Overrides ReadOnly Property Unit As String
        Get
            Return "dB(W/m²)"
        End Get
    End Property
End Class
End Namespace
