' A user control that shows frequency results grouped by category, with a status panel and a
' tree-and-plot panel in one split container. UpdateData stores a dictionary and builds a tree
' with an "ALL" node plus one child per key. Selecting any node plots that node's downlink and
' uplink frequencies. The Show methods collapse the split to the status label for empty, loading,
' progress and message states. The Cancel button cancels the token source passed to the
' two-argument ShowLoading, so that call must come first.
Imports PRILATRO.NET.BR.FreqResult
Imports System.Threading

Public Class ctrlFreqResultByCategory

    ''' <summary>
    ''' Frequency Result name
    ''' </summary>
    Public Property Category As String
        Get
            ' Backed by the groupTree caption, so reading it returns whatever that control
            ' currently shows.
            Return groupTree.Text
        End Get
        Set(value As String)
            groupTree.Text = value
        End Set
    End Property
    ''' <summary>
    ''' Keys become the child node labels under "ALL"; UpdateData replaces this reference with the
    ''' caller's dictionary.
    ''' </summary>
    Public Data As New Dictionary(Of String, FreqResultData)

    Public Sub ShowNoItem()

        ctrlProgress.Visible = False
        lblCompatibility.Text = "No item selected."

        btnCompatibilityRefresh.Visible = False

        splitCompatibility.Panel1Collapsed = False
        splitCompatibility.Panel2Collapsed = True
    End Sub

    Public Sub ShowNoData()

        ctrlProgress.Visible = False
        lblCompatibility.Text = "Double click on an item to show the details for that item."

        btnCompatibilityRefresh.Visible = False

        splitCompatibility.Panel1Collapsed = False
        splitCompatibility.Panel2Collapsed = True
    End Sub

    Public Sub ShowLoading()
        ' Unlike the overload below, this hides the progress bar and the button, so the load
        ' cannot be cancelled.
        ctrlProgress.Visible = False
        lblCompatibility.Text = "Updating data please wait..."

        btnCompatibilityRefresh.Visible = False

        splitCompatibility.Panel1Collapsed = False
        splitCompatibility.Panel2Collapsed = True
    End Sub

    ''' <summary>
    ''' Set only by ShowLoading(_cs) and used by the button's click handler.
    ''' </summary>
    Private cs As CancellationTokenSource
    Public Sub ShowLoading(_cs As CancellationTokenSource)
        cs = _cs
        ctrlProgress.Visible = True
        lblCompatibility.Text = "Updating data please wait..."

        ' The refresh button doubles as Cancel here; every other status method hides it.
        btnCompatibilityRefresh.Text = "Cancel"
        btnCompatibilityRefresh.Visible = True

        splitCompatibility.Panel1Collapsed = False
        splitCompatibility.Panel2Collapsed = True
    End Sub

    Public Sub ShowProgress(intProgress As Integer, strProgressText As String)

        ' An empty text keeps the current label, so the bar can advance without changing the
        ' message.
        If strProgressText <> "" Then
            lblCompatibility.Text = strProgressText
        End If

        ctrlProgress.Value = intProgress
    End Sub

    Public Sub ShowMessage(strMessage As String)
        ctrlProgress.Visible = False
        lblCompatibility.Text = strMessage

        btnCompatibilityRefresh.Visible = False

        splitCompatibility.Panel1Collapsed = False
        splitCompatibility.Panel2Collapsed = True
    End Sub

    <Serializable()> Public Class FreqResultData
        Public freqUp As Frequencies
        Public freqDn As Frequencies

        Sub New(_freqUp As Frequencies, _freqDn As Frequencies)
            freqUp = _freqUp
            freqDn = _freqDn
        End Sub

        Function Clone() As FreqResultData
            ' Clones both frequency sets instead of sharing the original references.
            Return New FreqResultData(freqUp.Clone, freqDn.Clone)
        End Function
    End Class

    Public Sub UpdateData(_data As Dictionary(Of String, FreqResultData))

        ' Assigned before the check, so a Nothing or empty dictionary still replaces the previous
        ' data.
        Me.Data = _data

        If Data Is Nothing OrElse Data.Count = 0 Then

            ctrlProgress.Visible = False
            lblCompatibility.Text = "No Frequency results found."

            btnCompatibilityRefresh.Visible = False

            splitCompatibility.Panel1Collapsed = False
            splitCompatibility.Panel2Collapsed = True
        Else
            DisplayData()


            ' Panel1 holds the status label; collapsing it reveals the tree and plot.
            splitCompatibility.Panel1Collapsed = True
            splitCompatibility.Panel2Collapsed = False
        End If
    End Sub

    Private Sub DisplayData()
        If Data.Count > 0 Then

            tree.Nodes.Clear()

            Dim root = tree.Nodes.Add("ALL")

            ' Starts from two empty sets and unions each category into them, so "ALL" carries the
            ' combined frequencies.
            Dim mainFreq As New FreqResultData(New Frequencies, New Frequencies)

            For Each Pair In Data
                root.Nodes.Add(Pair.Key).Tag = Pair.Value

                mainFreq.freqDn = mainFreq.freqDn.Union(Pair.Value.freqDn)
                mainFreq.freqUp = mainFreq.freqUp.Union(Pair.Value.freqUp)
            Next

            root.Tag = mainFreq

            root.ExpandAll()

            ' Selecting the root raises AfterSelect, so the combined plot appears without a click.
            tree.SelectedNode = root
            root.EnsureVisible()

        End If
    End Sub

    Private Sub tree_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles tree.AfterSelect

        ' Cleared first, so a node without FreqResultData leaves an empty plot.
        freqPlot.Clear()

        If e.Node IsNot Nothing AndAlso e.Node.Tag IsNot Nothing AndAlso TypeOf e.Node.Tag Is FreqResultData Then
            Dim mainFreq As FreqResultData = CType(e.Node.Tag, FreqResultData)

            Dim T As New List(Of ctrlFreqPlot.Transponder)

            For Each F In mainFreq.freqDn.Data
                T.Add(New ctrlFreqPlot.Transponder("", F, ITUAPI.GIMS.Direction.Downlink))
            Next

            For Each F In mainFreq.freqUp.Data
                T.Add(New ctrlFreqPlot.Transponder("", F, ITUAPI.GIMS.Direction.Uplink))
            Next

            ' Downlinks and uplinks share one list, so sorting orders them together before
            ' drawing.
            T.Sort()

            Dim D = New ctrlFreqPlot.Diagram("Frequencies Applicable", T)
            D.blnShowTitle = False
            freqPlot.AddData(D)

            freqPlot.ResetView()
        End If
    End Sub

    Private Sub btnCompatibilityRefresh_Click(sender As Object, e As EventArgs) Handles btnCompatibilityRefresh.Click
        ' Only signals the token; the panel keeps its loading state until another Show method
        ' runs.
        cs.Cancel()
    End Sub

End Class
