Namespace Reports
''' <summary>
''' The reports of Tools > Reports (CoordinationAnalysis, GSOSlotAnalysis, PriorityAnalysis,
''' RegulatoryAnalysis). Each asks for its options in its frmReport_* dialog, reads the coordination
''' filings (ntf_rsn "C") of the database template with their frequencies, keeps the networks whose
''' assignments overlap a band of the frequency template in the same direction and that pass its own
''' rules, and writes them through Main.ConstructReport into the template Report Templates\Analysis
''' Report.rtf, which is then opened.
''' </summary>
Public MustInherit Class AnalysisReport
    Public objDatabase As DatabaseTemplate
    Public objFrequency As FrequencyTemplate

    ''' <summary>One filing with the template bands its frequencies overlap.</summary>
    Public Class NetworkData
        Public NoticeID As Integer
        Public Admin As String = ""
        Public Name As String = ""
        Public NoticeType As String = ""
        Public DateReceived As Date?
        Public Longitude As Double?
        Public Bands As New List(Of String)

        Public Function ToLine() As String
            Return String.Join(" | ", {Name, Admin, NoticeID.ToString, NoticeType, If(Longitude.HasValue, Longitude.Value.ToString("0.00"), ""),
                                      If(DateReceived.HasValue, DateReceived.Value.ToString("yyyy-MM-dd"), ""), String.Join(", ", Bands.ToArray)})
        End Function
    End Class

    Protected MustOverride ReadOnly Property Title As String
    ''' <summary>Shows the report's dialog and keeps its choices; False when cancelled.</summary>
    Protected MustOverride Function ShowOptions(ByVal owner As Form) As Boolean
    Protected MustOverride Function Parameters() As List(Of String)
    ''' <summary>The networks of the report, in report order.</summary>
    Protected MustOverride Function SelectNetworks(ByVal lst As List(Of NetworkData)) As List(Of NetworkData)

    Public Sub RunReport(ByVal owner As Form, ByVal dockPanel As WeifenLuo.WinFormsUI.Docking.DockPanel)
        If Not ShowOptions(owner) Then Exit Sub
        owner.Cursor = Cursors.WaitCursor
        Dim strFile As String = ""
        Try
            strFile = CreateReport(owner)
        Finally
            owner.Cursor = Cursors.Default
        End Try
        If strFile <> "" Then OpenLink(dockPanel, strFile)
    End Sub

    ''' <summary>Writes the report file for the options set and returns its path ("" when none was written).</summary>
    Public Function CreateReport(ByVal owner As Form) As String
        Dim lstLines As New List(Of String)
        Dim lst As List(Of NetworkData) = SelectNetworks(RetrieveNetworks())
        lstLines.Add("Network | Adm. | Notice ID | Type | Longitude | Date of Receipt | Overlapping Bands")
        For Each obj As NetworkData In lst
            lstLines.Add(obj.ToLine)
        Next
        lstLines.Add(lst.Count & " network(s).")

        Dim vars As New Dictionary(Of String, String)
        vars.Add("TITLE", ToRTF(Title))
        vars.Add("DATE", ToRTF(Now.ToString("yyyy-MM-dd HH:mm")))
        vars.Add("PARAMETERS", String.Join("\par ", Parameters.Select(Function(s) ToRTF(s)).ToArray))
        vars.Add("RESULTS", String.Join("\par ", lstLines.Select(Function(s) ToRTF(s)).ToArray))
        Return ConstructReport(owner, ReportTemplate.FullName, vars, Title, Nothing)
    End Function

    Public Shared ReadOnly Property ReportTemplate As IO.FileInfo
        Get
            Return New IO.FileInfo(IO.Path.Combine(IO.Path.GetDirectoryName(GetType(AnalysisReport).Assembly.Location), "Report Templates", "Analysis Report.rtf"))
        End Get
    End Property

    Private Shared Function ToRTF(ByVal str As String) As String
        Return If(str, "").Replace("\", "\\").Replace("{", "\{").Replace("}", "\}")
    End Function

    ''' <summary>
    ''' The coordination filings of the database template (and its own criteria), each with the bands
    ''' of the frequency template that its assignments overlap in the same direction: emission (E) is
    ''' the downlink, reception (R) the uplink. Filings that overlap no band are left out.
    ''' </summary>
    Protected Function RetrieveNetworks() As List(Of NetworkData)
        Dim search As New SQL.Search
        For Each strField As String In {"[com_el].[ntc_id]", "[com_el].[adm]", "[com_el].[sat_name]", "[com_el].[ntc_type]", "[com_el].[d_rcv]", "[com_el].[long_nom]", "[freq].[emi_rcp]", "[freq].[freq_min]", "[freq].[freq_max]"}
            search.Output.Add(New SQL.Search.SQLExpression("", strField, SQL.Search.typExpression.typString))
        Next
        Dim criteria As New SQL.Search.SQLLogical
        criteria.Type = SQL.Search.SQLLogical.typLogical.typAND
        criteria.Children.Add(New SQL.Search.SQLCriteria(
               New SQL.Search.SQLExpression("", "[com_el].[ntf_rsn]", SQL.Search.typExpression.typString),
               SQL.Search.SQLCriteria.typCompOperator.equals,
               New SQL.Search.SQLValue("C", SQL.Search.typExpression.typString)))
        If objDatabase.objCriteria IsNot Nothing Then criteria.Children.Add(objDatabase.objCriteria)
        search.Criteria = criteria

        Dim table As DataTable = objDatabase.ToAccessDatabase().PerformQuery(search.ToSQL(SCHEMAS(objDatabase.SchemaKey)))
        Dim dict As New Dictionary(Of Integer, NetworkData)
        For Each row As DataRow In table.Rows
            If IsDBNull(row("ntc_id")) OrElse IsDBNull(row("freq_min")) OrElse IsDBNull(row("freq_max")) OrElse IsDBNull(row("emi_rcp")) Then Continue For
            Dim intID As Integer = CInt(row("ntc_id"))
            Dim obj As NetworkData = Nothing
            If Not dict.TryGetValue(intID, obj) Then
                obj = New NetworkData With {.NoticeID = intID, .Admin = NullString(row("adm")), .Name = NullString(row("sat_name")), .NoticeType = NullString(row("ntc_type"))}
                If Not IsDBNull(row("d_rcv")) Then obj.DateReceived = CDate(row("d_rcv"))
                If Not IsDBNull(row("long_nom")) Then obj.Longitude = CDbl(row("long_nom"))
                dict.Add(intID, obj)
            End If
            Dim eDir As FilingData.BeamData.typEmissionDirection = If(NullString(row("emi_rcp")).Trim.ToUpper = "R", FilingData.BeamData.typEmissionDirection.Uplink, FilingData.BeamData.typEmissionDirection.Downlink)
            Dim objFreq As New ZendaDor.Frequency(CLng(CDbl(row("freq_min")) * 1000000.0), CLng(CDbl(row("freq_max")) * 1000000.0))
            For Each band In objFrequency.Data
                Dim strBand As String = band.Item2.ToString & " " & band.Item1.ToString
                If band.Item2 = eDir AndAlso band.Item1.IsOverlap(objFreq) AndAlso Not obj.Bands.Contains(strBand) Then obj.Bands.Add(strBand)
            Next
        Next
        Return dict.Values.Where(Function(n) n.Bands.Count > 0).ToList
    End Function

    Private Shared Function NullString(ByVal obj As Object) As String
        If IsDBNull(obj) OrElse obj Is Nothing Then Return ""
        Return obj.ToString
    End Function

    ''' <summary>True when the longitude lies in the arc from sngStart eastwards to sngStop (an arc may cross 180°).</summary>
    Protected Shared Function InArc(ByVal dblLongitude As Double?, ByVal arc As Tuple(Of Single, Single)) As Boolean
        If arc Is Nothing Then Return True
        If Not dblLongitude.HasValue Then Return False
        If arc.Item1 <= arc.Item2 Then Return dblLongitude.Value >= arc.Item1 AndAlso dblLongitude.Value <= arc.Item2
        Return dblLongitude.Value >= arc.Item1 OrElse dblLongitude.Value <= arc.Item2
    End Function

    Protected Function CommonParameters() As List(Of String)
        Return New List(Of String) From {"Database: " & objDatabase.Name & " (" & objDatabase.Path & ")", "Frequency template: " & objFrequency.Name}
    End Function

    Protected Shared Function ArcText(ByVal arc As Tuple(Of Single, Single)) As String
        If arc Is Nothing Then Return "Orbital arc: all"
        Return "Orbital arc: " & arc.Item1 & "° to " & arc.Item2 & "°"
    End Function
End Class
End Namespace
