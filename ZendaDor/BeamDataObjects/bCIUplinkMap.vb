Namespace BeamDataObjects
''' <summary>
''' Uplink C/I over the victim (blnVictim) or the interferer earth stations' service area grid (frmCI_Uplink).
''' </summary>
<Serializable()> Public Class bCIUplinkMap
    Inherits bMapData

    Public Data As frmCI_Uplink.InputDataHolder
    ''' <summary>
    ''' Chooses which side the map is computed for: True uses Data.vSA and
    ''' ConstructResults_VictimES, False uses Data.iSA and ConstructResults_InterfererES.
    ''' </summary>
    Public blnVictim As Boolean
    Public Sub New(ByVal _data As frmCI_Uplink.InputDataHolder, ByVal _blnVictim As Boolean)
        MyBase.New("C/I Map")
        Data = _data
        blnVictim = _blnVictim
    End Sub

    Protected Overrides Function ServiceArea() As bServiceAreaData
        ' ServiceArea and Calculate read the same flag, so the grid points always come from the
        ' area of the side being computed.
        Return If(blnVictim, Data.vSA, Data.iSA)
    End Function

    Protected Overrides Function Calculate(ByVal pts As List(Of PointF), ByRef strError As String) As List(Of Single?)
        ' Only the chosen variant runs; both variants take the same arguments and an uncancellable
        ' token.
        Dim res = If(blnVictim, frmCI_Uplink.ConstructResults_VictimES(Data, pts, strError, Nothing, Threading.CancellationToken.None), frmCI_Uplink.ConstructResults_InterfererES(Data, pts, strError, Nothing, Threading.CancellationToken.None))
        If res Is Nothing Then Return Nothing
        ' Each result becomes its CoverI, with a Nothing result left empty rather than zero. When
        ' the chosen variant returns Nothing, the whole map is Nothing.
        Return res.Select(Function(r) If(r Is Nothing, CType(Nothing, Single?), r.CoverI)).ToList
    End Function

    Protected Overrides ReadOnly Property Unit As String
        Get
            Return "dB"
        End Get
    End Property
End Class
End Namespace
