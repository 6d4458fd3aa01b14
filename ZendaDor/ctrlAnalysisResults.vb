''' <summary>
''' Results of an analysis form, listed by network pair and by group pair. The analysis forms fill
''' it through UpdateData; SaveData keeps the rows with the tab. Each analysis names its value column
''' and which way the worst value lies (ctrlAppendix8Results, ctrlCIResults, ...).
''' </summary>
Public Class ctrlAnalysisResults

    <Serializable()> Public Class Row
        Public Victim As String = ""
        Public VictimGroup As String = ""
        Public Interferer As String = ""
        Public InterfererGroup As String = ""
        Public Frequency As String = ""
        Public Value As Double? = Nothing
        Public Pass As Boolean? = Nothing
        ''' <summary>What the value was worked out from, e.g. the PFD limit with the PFD and the limit.</summary>
        Public Detail As String = ""

        Public Sub New()
        End Sub

        ''' <summary>One result between a victim group and an interferer group.</summary>
        Public Sub New(ByVal vGroup As cGroupData, ByVal iGroup As cGroupData, ByVal objFreq As Object, ByVal dblValue As Double?, ByVal blnPass As Boolean?)
            If vGroup IsNot Nothing Then
                Victim = vGroup.Parent.Parent.ToString
                VictimGroup = vGroup.Parent.ToString & " / " & vGroup.ToString
            End If
            If iGroup IsNot Nothing Then
                Interferer = iGroup.Parent.Parent.ToString
                InterfererGroup = iGroup.Parent.ToString & " / " & iGroup.ToString
            End If
            If objFreq IsNot Nothing Then Frequency = objFreq.ToString
            Value = dblValue
            Pass = blnPass
        End Sub
    End Class

    <Serializable()> Public Class SaveData
        Public Rows As New List(Of Row)

        Public Sub New()
        End Sub

        Public Sub New(ByVal _rows As List(Of Row))
            Rows = _rows
        End Sub
    End Class

    Public Rows As New List(Of Row)

    ''' <summary>Heading of the value column.</summary>
    Protected Overridable ReadOnly Property ValueName As String
        Get
            Return "Value"
        End Get
    End Property

    ''' <summary>True when a larger value is the worse one.</summary>
    Protected Overridable ReadOnly Property HigherIsWorse As Boolean
        Get
            Return True
        End Get
    End Property

    Public Function Save() As SaveData
        Return New SaveData(New List(Of Row)(Rows))
    End Function

    Public Sub Initialize(ByVal obj As SaveData)
        If obj Is Nothing Then obj = New SaveData
        UpdateData(obj.Rows)
    End Sub

    Public Sub ShowMessage(ByVal strMessage As String)
        lblMessage.Text = strMessage
    End Sub

    Public Sub UpdateData(ByVal lst As List(Of Row))
        Rows = If(lst, New List(Of Row))

        lvGroup.BeginUpdate()
        lvGroup.Items.Clear()
        lvGroup.Columns.Clear()
        For Each strCol As String In {"Victim", "Victim Beam / Group", "Interferer", "Interferer Beam / Group", "Frequency", ValueName, "Status", "Detail"}
            lvGroup.Columns.Add(strCol, If(strCol = "Detail", 420, 120))
        Next
        For Each r As Row In Rows
            lvGroup.Items.Add(New ListViewItem({r.Victim, r.VictimGroup, r.Interferer, r.InterfererGroup, r.Frequency, ValueToString(r.Value), PassToString(r.Pass), r.Detail}))
        Next
        lvGroup.EndUpdate()

        'One line for each victim / interferer network pair, with its worst group result
        lvNetwork.BeginUpdate()
        lvNetwork.Items.Clear()
        lvNetwork.Columns.Clear()
        For Each strCol As String In {"Victim", "Interferer", "Results", "Failed", "Worst " & ValueName}
            lvNetwork.Columns.Add(strCol, 120)
        Next
        For Each pair In Rows.GroupBy(Function(r) r.Victim & vbTab & r.Interferer)
            Dim worst As Double? = Nothing
            For Each r As Row In pair
                If r.Value.HasValue AndAlso (Not worst.HasValue OrElse (HigherIsWorse AndAlso r.Value > worst) OrElse (Not HigherIsWorse AndAlso r.Value < worst)) Then worst = r.Value
            Next
            Dim intFailed As Integer = pair.Count(Function(r) r.Pass.HasValue AndAlso Not r.Pass.Value)
            lvNetwork.Items.Add(New ListViewItem({pair.First.Victim, pair.First.Interferer, pair.Count.ToString, intFailed.ToString, ValueToString(worst)}))
        Next
        lvNetwork.EndUpdate()

        ShowMessage(Rows.Count & " result(s).")
    End Sub

    Private Shared Function ValueToString(ByVal dbl As Double?) As String
        If dbl.HasValue Then Return dbl.Value.ToString("0.00")
        Return ""
    End Function

    Private Shared Function PassToString(ByVal bln As Boolean?) As String
        If Not bln.HasValue Then Return ""
        Return If(bln.Value, "Pass", "Fail")
    End Function
End Class
