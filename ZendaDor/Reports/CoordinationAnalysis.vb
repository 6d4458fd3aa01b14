Namespace Reports
''' <summary>
''' The networks whose frequencies overlap those of the named satellite network in the bands of the
''' frequency template, each marked by whether it was received before (higher priority) or after it.
''' </summary>
Public Class CoordinationAnalysis
    Inherits AnalysisReport
    Public strNetworkName As String = ""

    Protected Overrides ReadOnly Property Title As String
        Get
            Return "Coordination Analysis"
        End Get
    End Property

    Protected Overrides Function ShowOptions(ByVal owner As Form) As Boolean
        Using frm As New frmReport_CoordinationAnalysis
            frm.Initialize()
            ' On cancel the dialog's choices are dropped and the fields keep their earlier values.
            If frm.ShowDialog(owner) <> DialogResult.OK Then Return False
            objDatabase = frm.Database
            objFrequency = frm.Frequency
            strNetworkName = frm.SatelliteNetworkName
        End Using
        Return True
    End Function

    Protected Overrides Function Parameters() As List(Of String)
        Dim lst As List(Of String) = CommonParameters()
        lst.Add("Satellite network: " & strNetworkName)
        Return lst
    End Function

    Protected Overrides Function SelectNetworks(ByVal lst As List(Of NetworkData)) As List(Of NetworkData)
        ' Every entry with exactly the chosen name counts as the network itself; the union of
        ' their bands forms the overlap set, and dOwn is their earliest receipt date, or Nothing
        ' when none has a date.
        Dim own As List(Of NetworkData) = lst.Where(Function(n) n.Name = strNetworkName).ToList
        Dim setBands As New HashSet(Of String)(own.SelectMany(Function(n) n.Bands))
        Dim dOwn As Date? = own.Where(Function(n) n.DateReceived.HasValue).Select(Function(n) n.DateReceived).Min
        Dim result As New List(Of NetworkData)
        For Each obj As NetworkData In lst.Where(Function(n) n.Name <> strNetworkName)
            ' This overwrites Bands on the objects passed in, keeping only shared bands, so the
            ' caller's list is changed.
            obj.Bands = obj.Bands.Where(Function(b) setBands.Contains(b)).ToList
            If obj.Bands.Count = 0 Then Continue For
            ' Equal dates count as after. With either date missing, NoticeType gets no marker.
            If dOwn.HasValue AndAlso obj.DateReceived.HasValue Then obj.NoticeType &= If(obj.DateReceived < dOwn, " (before)", " (after)")
            result.Add(obj)
        Next
        ' Undated networks sort last because they are treated as Date.MaxValue.
        Return result.OrderBy(Function(n) If(n.DateReceived, Date.MaxValue)).ToList
    End Function
End Class
End Namespace
