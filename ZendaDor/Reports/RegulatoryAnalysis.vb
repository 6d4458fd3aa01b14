Namespace Reports
''' <summary>
''' The GSO and/or NGSO networks whose frequencies overlap the bands of the frequency template, the
''' GSO ones in the orbital arc, GSO first in order of longitude, then NGSO in order of receipt.
''' </summary>
Public Class RegulatoryAnalysis
    Inherits AnalysisReport
    Public blnGSO As Boolean = True
    Public blnNGSO As Boolean = True
    Public objArc As Tuple(Of Single, Single) = Nothing

    Protected Overrides ReadOnly Property Title As String
        Get
            Return "GSO/NGSO Regulatory Analysis"
        End Get
    End Property

    Protected Overrides Function ShowOptions(ByVal owner As Form) As Boolean
        Using frm As New frmReport_RegulatoryAnalysis
            frm.Initialize()
            If frm.ShowDialog(owner) <> DialogResult.OK Then Return False
            objDatabase = frm.Database
            objFrequency = frm.Frequency
            blnGSO = frm.IncludeGSO
            blnNGSO = frm.IncludeNGSO
            objArc = frm.OrbArc
        End Using
        Return True
    End Function

    Protected Overrides Function Parameters() As List(Of String)
        Dim lst As List(Of String) = CommonParameters()
        lst.Add("Networks: " & If(blnGSO, "GSO ", "") & If(blnNGSO, "NGSO", ""))
        lst.Add(ArcText(objArc))
        Return lst
    End Function

    Protected Overrides Function SelectNetworks(ByVal lst As List(Of NetworkData)) As List(Of NetworkData)
        Dim gso As List(Of NetworkData) = lst.Where(Function(n) blnGSO AndAlso n.NoticeType = "G" AndAlso InArc(n.Longitude, objArc)).OrderBy(Function(n) n.Longitude).ToList
        Dim ngso As List(Of NetworkData) = lst.Where(Function(n) blnNGSO AndAlso n.NoticeType = "N").OrderBy(Function(n) If(n.DateReceived, Date.MaxValue)).ToList
        Return gso.Concat(ngso).ToList
    End Function
End Class
End Namespace
