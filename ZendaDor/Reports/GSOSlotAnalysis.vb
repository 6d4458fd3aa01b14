Namespace Reports
''' <summary>
''' The GSO networks in the orbital arc whose frequencies overlap the bands of the frequency
''' template, received by the priority date when one is given, in order of longitude.
''' </summary>
Public Class GSOSlotAnalysis
    Inherits AnalysisReport
    Public dPriority As Date? = Nothing
    Public objArc As Tuple(Of Single, Single) = Nothing

    Protected Overrides ReadOnly Property Title As String
        Get
            Return "GSO Slot Analysis"
        End Get
    End Property

    Protected Overrides Function ShowOptions(ByVal owner As Form) As Boolean
        Using frm As New frmReport_GSOSlotAnalysis
            frm.Initialize()
            If frm.ShowDialog(owner) <> DialogResult.OK Then Return False
            objDatabase = frm.Database
            objFrequency = frm.Frequency
            dPriority = frm.PriorityDate
            objArc = frm.OrbArc
        End Using
        Return True
    End Function

    Protected Overrides Function Parameters() As List(Of String)
        Dim lst As List(Of String) = CommonParameters()
        lst.Add(ArcText(objArc))
        lst.Add("Priority date: " & If(dPriority.HasValue, dPriority.Value.ToString("yyyy-MM-dd"), "none"))
        Return lst
    End Function

    Protected Overrides Function SelectNetworks(ByVal lst As List(Of NetworkData)) As List(Of NetworkData)
        Return lst.Where(Function(n) n.NoticeType = "G" AndAlso InArc(n.Longitude, objArc) AndAlso (Not dPriority.HasValue OrElse (n.DateReceived.HasValue AndAlso n.DateReceived.Value <= dPriority.Value))).OrderBy(Function(n) n.Longitude).ToList
    End Function
End Class
End Namespace
