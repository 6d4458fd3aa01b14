Namespace Reports
''' <summary>
''' The networks of the administrations of the admin template whose frequencies overlap the bands of
''' the frequency template, in the orbital arc (GSO) and received by the priority date when given, in
''' order of receipt.
''' </summary>
Public Class PriorityAnalysis
    Inherits AnalysisReport
    ''' <summary>
    ''' Nothing means every administration, as Parameters and SelectNetworks show.
    ''' </summary>
    Public objAdmin As AdminTemplate
    Public dPriority As Date? = Nothing
    Public objArc As Tuple(Of Single, Single) = Nothing

    Protected Overrides ReadOnly Property Title As String
        Get
            Return "Priority Analysis"
        End Get
    End Property

    Protected Overrides Function ShowOptions(ByVal owner As Form) As Boolean
        Using frm As New frmReport_PriorityAnalysis
            frm.Initialize()
            If frm.ShowDialog(owner) <> DialogResult.OK Then Return False
            objDatabase = frm.Database
            objFrequency = frm.Frequency
            objAdmin = frm.Admin
            dPriority = frm.PriorityDate
            objArc = frm.OrbArc
        End Using
        Return True
    End Function

    Protected Overrides Function Parameters() As List(Of String)
        Dim lst As List(Of String) = CommonParameters()
        ' For example, a template named "Europe" with two entries prints "Administrations: Europe
        ' (a, b)", each entry written with its own ToString.
        lst.Add("Administrations: " & If(objAdmin Is Nothing, "all", objAdmin.Name & " (" & String.Join(", ", objAdmin.Data.Select(Function(a) a.ToString).ToArray) & ")"))
        lst.Add(ArcText(objArc))
        lst.Add("Priority date: " & If(dPriority.HasValue, dPriority.Value.ToString("yyyy-MM-dd"), "none"))
        Return lst
    End Function

    Protected Overrides Function SelectNetworks(ByVal lst As List(Of NetworkData)) As List(Of NetworkData)
        ' Names are trimmed so padding in either the template or the network data does not stop a
        ' match.
        Dim setAdmin As New HashSet(Of String)
        If objAdmin IsNot Nothing Then
            For Each obj As AdminTemplate.AdminData In objAdmin.Data
                ' Entries with no Admin are skipped, so a template with none set leaves the set
                ' empty, and then no network is filtered out.
                If obj.Admin IsNot Nothing Then setAdmin.Add(obj.Admin.Name.ToString.Trim)
            Next
        End If
        ' Only GSO ("G") networks must lie in the arc. The priority date is inclusive, and once
        ' one is given, undated networks are dropped. In the ordering, undated networks go last.
        Return lst.Where(Function(n) (setAdmin.Count = 0 OrElse setAdmin.Contains(n.Admin.Trim)) AndAlso (n.NoticeType <> "G" OrElse InArc(n.Longitude, objArc)) AndAlso
                             (Not dPriority.HasValue OrElse (n.DateReceived.HasValue AndAlso n.DateReceived.Value <= dPriority.Value))).OrderBy(Function(n) If(n.DateReceived, Date.MaxValue)).ToList
    End Function
End Class
End Namespace
