''' <summary>
''' Gain against off-axis angle for each earth-station antenna in Data, on a ctrlAntennaPlot with a
''' zoom/copy toolbar and a status bar that reads each antenna's gain under the mouse. Call
''' RefreshPlot after changing Data.
''' </summary>
Public Class ctrlAntennaPlotViewer
    Inherits UserControl

    ''' <summary>One plotted antenna: its legend name, line colour and the antenna itself.</summary>
    <Serializable()> Public Class DiagramES
        ''' <summary>
        ''' The legend entry uses Name, and an empty Name is left out of the legend by
        ''' ctrlAntennaPlot.
        ''' </summary>
        Public Name As String
        Public Color As Color
        ''' <summary>
        ''' Data supplies the gain curve through lstGain, and the cursor readout through Gain.
        ''' </summary>
        Public Data As Antenna_EarthStation.interfaceEarthStationAntenna

        Public Sub New(ByVal _Name As String, ByVal _color As Color, ByVal _data As Antenna_EarthStation.interfaceEarthStationAntenna)
            Name = _Name
            Color = _color
            Data = _data
        End Sub

        Public Overrides Function ToString() As String
            Return If(Name = "", "(none)", Name)
        End Function
    End Class

    ''' <summary>
    ''' Changes to this list take effect only when RefreshPlot runs.
    ''' </summary>
    Public Data As New List(Of DiagramES)

    ''' <summary>
    ''' The plot is public so a host can reach it. Its MouseMove and MouseLeave are handled here for
    ''' the status text.
    ''' </summary>
    Public WithEvents plot As New ctrlAntennaPlot With {.Dock = DockStyle.Fill, .Title = "Earth Station Antenna Gain"}
    Private WithEvents tool As New ToolStrip With {.GripStyle = ToolStripGripStyle.Hidden}
    Private toolZoomIn As New ToolStripButton("Zoom In", My.Resources.zoom_in) With {.DisplayStyle = ToolStripItemDisplayStyle.Image}
    Private toolZoomOut As New ToolStripButton("Zoom Out", My.Resources.zoom_out) With {.DisplayStyle = ToolStripItemDisplayStyle.Image}
    Private toolResetView As New ToolStripButton("Reset View", My.Resources.zoom_reset) With {.DisplayStyle = ToolStripItemDisplayStyle.Image}
    Private toolClipboard As New ToolStripButton("Copy to Clipboard", My.Resources.copy) With {.DisplayStyle = ToolStripItemDisplayStyle.Image}
    Private status As New StatusStrip With {.SizingGrip = False}
    Private statusPos As New ToolStripStatusLabel With {.Spring = True, .TextAlign = ContentAlignment.MiddleLeft}

    Public Sub New()
        tool.Items.AddRange(New ToolStripItem() {toolZoomIn, toolZoomOut, toolResetView, New ToolStripSeparator, toolClipboard})
        status.Items.Add(statusPos)
        Controls.Add(plot)
        Controls.Add(tool)
        Controls.Add(status)
        plot.XAxis.Title = "Off-axis Angle (°)"
        plot.YAxis.Title = "Gain (dBi)"
        ' The X axis is fixed at 0–180°, the upper bound also passed to lstGain.
        plot.XAxis.Range = New PointF(0, 180)
        plot.XAxis.View = plot.XAxis.Range
        Size = New Size(400, 300)
    End Sub

    ''' <summary>
    ''' Rebuilds the curves from Data. An antenna whose gains fail or are empty is left out and its
    ''' error is shown in the status bar; the Y axis is fitted to the rest with a 10 % margin.
    ''' </summary>
    Public Sub RefreshPlot()
        plot.Data.Clear()
        Dim lstErr As New List(Of String)
        For Each d In Data
            Try
                ' Any exception from an antenna goes to lstErr, so one failing antenna still
                ' leaves the others plotted.
                Dim lst = d.Data.lstGain(Nothing, Nothing, 0.01, 180, 100)
                If lst Is Nothing OrElse lst.Count = 0 Then Continue For
                ' The list is sorted before plotting because ctrlAntennaPlot joins points in list
                ' order.
                lst.Sort()
                Dim ds As New ctrlAntennaPlot.DataSet With {.Name = d.Name}
                ds.pen.Color = d.Color
                ds.Data = lst.Select(Function(g) New PointF(g.angle, g.gain)).ToList
                plot.Data.Add(ds)
            Catch ex As Exception
                lstErr.Add(d.Name & ": " & ex.Message)
            End Try
        Next
        Dim pts = plot.Data.SelectMany(Function(ds) ds.Data).ToList
        If pts.Count > 0 Then
            Dim minY As Single = pts.Min(Function(p) p.Y), maxY As Single = pts.Max(Function(p) p.Y)
            ' A flat set of curves gets a spread of 1 so the range is not zero. All gains at 10
            ' give 9.9..10.1, while gains -10..40 give -15..45.
            Dim diff As Single = If(maxY - minY = 0, 1, maxY - minY)
            plot.YAxis.Range = New PointF(minY - diff * 0.1!, maxY + diff * 0.1!)
        End If
        ' A single curve needs no legend to tell it apart.
        plot.ShowLegend = plot.Data.Count > 1
        ' An empty error list clears any old message.
        statusPos.Text = Join(lstErr.ToArray, " / ")
        ' Without resetView the old View would stay, and new curves could fall outside it.
        plot.resetView()
    End Sub

    Private Sub tool_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles tool.ItemClicked
        If e.ClickedItem Is toolZoomIn Then
            plot.ZoomIn(Nothing)
        ElseIf e.ClickedItem Is toolZoomOut Then
            plot.ZoomOut(Nothing)
        ElseIf e.ClickedItem Is toolResetView Then
            plot.resetView()
        ElseIf e.ClickedItem Is toolClipboard Then
            plot.ToClipBoard()
        End If
    End Sub

    Private Sub plot_MouseMove(sender As Object, e As MouseEventArgs) Handles plot.MouseMove
        Dim pos As PointF? = plot.ConvertScreenToValue(e.Location)
        If pos Is Nothing OrElse Data.Count = 0 Then Return
        Dim lstStr As New List(Of String)
        For Each d In Data
            Try
                ' Every antenna in Data is read, including one that RefreshPlot left out. A
                ' failure is shown inline in the same list.
                Dim gain As Single? = d.Data.Gain(pos.Value.X)
                lstStr.Add(d.Name & ": " & If(gain.HasValue, System.Math.Round(gain.Value, 2) & " dBi", "(none)"))
            Catch ex As Exception
                lstStr.Add(d.Name & ": " & ex.Message)
            End Try
        Next
        ' The cursor angle leads the text, then one reading per antenna, separated by slashes.
        statusPos.Text = System.Math.Round(pos.Value.X, 2) & "°: " & Join(lstStr.ToArray, " / ")
    End Sub

    Private Sub plot_MouseLeave(sender As Object, e As EventArgs) Handles plot.MouseLeave
        statusPos.Text = ""
    End Sub

End Class
