Imports System.Threading

Partial Public Class frmFreqPlotter
    Inherits frmDock

    <Serializable()> Public Class ProgressEventArgs
        Inherits EventArgs
        Public Property strKey As String
        Public Property strMessage As String
        Public Sub New(ByVal _strKey As String, ByVal _strMessage As String)
            strKey = _strKey
            strMessage = _strMessage
        End Sub
    End Class

    ''' <summary>
    ''' The saved state of a frequency plotter: its tree, the plot's diagrams and overlaps, the
    ''' overlap pairs and whether the data pane is shown. One object graph, so the tree tags, the
    ''' plot and the pairs still share their diagrams after a reload.
    ''' </summary>
    <Serializable()> Public Class InitObject
        Public TreeData As TreeViewData = Nothing
        Public Data As ctrlFreqPlotViewer.PlotData = Nothing
        Public Overlaps As List(Of OverlapData) = Nothing
        Public ShowData As Boolean = True

        Public Sub New()
        End Sub

        Public Sub New(ByVal objTree As TreeViewData, ByVal objPlot As ctrlFreqPlotViewer, ByVal lstOverlaps As List(Of OverlapData), ByVal blnShowData As Boolean)
            TreeData = objTree
            Data = New ctrlFreqPlotViewer.PlotData(objPlot.plot)
            Overlaps = lstOverlaps
            ShowData = blnShowData
        End Sub
    End Class

    ''' <summary>
    ''' Queries the frequencies of a data source in the background and adds them as a new diagram:
    ''' E (emission) rows as downlink and R (reception) rows as uplink, in MHz.
    ''' </summary>
    Private Async Sub AddData(ByVal strName As String, ByVal objDataSource As OutputTreeObjects.DataSourceItem, ByVal objCriteria As SQL.Search.interfaceCriteria)
        Dim strKey As String = Guid.NewGuid.ToString
        Dim cts As New CancellationTokenSource
        dictCT.Add(strKey, cts)
        Dim objProgress As New Progress(Of ProgressEventArgs)(Sub(e) If e.strMessage <> "" Then statusText.Text = e.strMessage)
        Try
            Dim dt As DataTable = Await Task.Run(Function() AddData(strKey, strName, objDataSource, objCriteria, objProgress, cts.Token))
            If blnClose Then Return
            Dim lst As New List(Of ctrlFreqPlot.Transponder)
            For Each row As DataRow In dt.Rows
                If IsDBNull(row("Freq Min")) OrElse IsDBNull(row("Freq Max")) Then Continue For
                Dim objT As New ctrlFreqPlot.Transponder("", New Frequency(CLng(CDbl(row("Freq Min")) * 1000000.0), CLng(CDbl(row("Freq Max")) * 1000000.0)), ITUAPI.GIMS.Direction.Uplink)
                If row("Direction").ToString.Trim.ToUpper = "E" Then objT.Direction = ITUAPI.GIMS.Direction.Downlink
                lst.Add(objT)
            Next
            lst = lst.Distinct(New TransponderComparer).ToList
            lst.Sort()
            Dim objDiagram As New ctrlFreqPlot.Diagram(strName, lst)
            plot.AddData(objDiagram)
            Dim node As TreeNode = DiagramToNode(objDiagram)
            tree.Nodes(0).Nodes.Add(node)
            tree.Nodes(0).Expand()
            GenerateOverlaps()
            plot.ResetView()
            statusText.Text = strName & ": " & lst.Count & " transponder(s) added."
        Catch ex As OperationCanceledException
            statusText.Text = "Cancelled."
        Catch ex As Exception
            statusText.Text = "Error retrieving " & strName & " data: " & ex.Message
        Finally
            dictCT.Remove(strKey)
        End Try
    End Sub

    ''' <summary>Rows repeat a range once per assignment; equal range and direction count once.</summary>
    Private Class TransponderComparer
        Implements IEqualityComparer(Of ctrlFreqPlot.Transponder)
        Public Overloads Function Equals(x As ctrlFreqPlot.Transponder, y As ctrlFreqPlot.Transponder) As Boolean Implements IEqualityComparer(Of ctrlFreqPlot.Transponder).Equals
            Return x.CompareTo(y) = 0
        End Function
        Public Overloads Function GetHashCode(obj As ctrlFreqPlot.Transponder) As Integer Implements IEqualityComparer(Of ctrlFreqPlot.Transponder).GetHashCode
            Return obj.Data.Min.GetHashCode Xor obj.Data.Max.GetHashCode
        End Function
    End Class

End Class
