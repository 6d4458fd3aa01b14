''' <summary>
''' A ctrlFreqPlot with a toolbar (zoom, reset, merge of the selected diagram, copy) and a status
''' bar that shows the frequency under the mouse. The analysis forms and the frequency plotter use
''' this; its events pass on the plot's selection and right clicks.
''' </summary>
Public Class ctrlFreqPlotViewer
    Inherits UserControl

    Public Class SelectEventArgs
        Inherits EventArgs
        ''' <summary>
        ''' Nothing when the click hit empty space outside every band.
        ''' </summary>
        Public obj As Object
        Public Sub New(o As Object)
            obj = o
        End Sub
    End Class

    Public Class RightClickEventArgs
        Inherits EventArgs
        Public obj As Object
        ''' <summary>Screen coordinates of the click, for ContextMenuStrip.Show.</summary>
        Public location As Point
        Public Sub New(o As Object, pt As Point)
            obj = o
            location = pt
        End Sub
    End Class

    ''' <summary>What the viewer saves: its diagrams, overlaps and view.</summary>
    <Serializable()> Public Class PlotData
        ''' <summary>
        ''' The lists are new, but the diagrams and overlaps in them are the plot's own objects, not
        ''' copies.
        ''' </summary>
        Public Diagrams As List(Of ctrlFreqPlot.Diagram)
        Public Overlaps As List(Of ctrlFreqPlot.Overlap)
        Public ViewRange As Frequency
        Public Sub New(objPlot As ctrlFreqPlot)
            Diagrams = New List(Of ctrlFreqPlot.Diagram)(objPlot.Data)
            Overlaps = New List(Of ctrlFreqPlot.Overlap)(objPlot.Overlaps)
            ' The ViewRange reference is shared. Nothing means the loaded plot will fit its view
            ' to the data.
            ViewRange = objPlot.ViewRange
        End Sub
    End Class

    Public WithEvents plot As New ctrlFreqPlot
    Private WithEvents tool As New ToolStrip
    ''' <summary>
    ''' ToolStripButton takes its text, then its image. With the style set to Image only, the text
    ''' shows as the tooltip.
    ''' </summary>
    Private WithEvents toolZoomIn As New ToolStripButton("Zoom In", My.Resources.zoom_in) With {.DisplayStyle = ToolStripItemDisplayStyle.Image}
    Private WithEvents toolZoomOut As New ToolStripButton("Zoom Out", My.Resources.zoom_out) With {.DisplayStyle = ToolStripItemDisplayStyle.Image}
    Private WithEvents toolReset As New ToolStripButton("Reset View", My.Resources.zoom_reset) With {.DisplayStyle = ToolStripItemDisplayStyle.Image}
    ''' <summary>
    ''' Disabled until a diagram is selected, by UpdateButtons.
    ''' </summary>
    Private WithEvents toolMerge As New ToolStripButton("Show Merged Transponders", My.Resources.freq_merge) With {.DisplayStyle = ToolStripItemDisplayStyle.Image, .Enabled = False}
    Private WithEvents toolCopy As New ToolStripButton("Copy to Clipboard", My.Resources.copy) With {.DisplayStyle = ToolStripItemDisplayStyle.Image}
    Private status As New StatusStrip
    Private statusText As New ToolStripStatusLabel With {.Spring = True, .TextAlign = ContentAlignment.MiddleLeft}

    Public Event SelectedObjectChanged As EventHandler(Of SelectEventArgs)
    Public Event RightClickObject As EventHandler(Of RightClickEventArgs)
    Public Event PerformedMerge As EventHandler

    Public Sub New()
        tool.GripStyle = ToolStripGripStyle.Hidden
        tool.Items.AddRange(New ToolStripItem() {toolZoomIn, toolZoomOut, toolReset, New ToolStripSeparator, toolMerge, New ToolStripSeparator, toolCopy})
        status.Items.Add(statusText)
        status.SizingGrip = False
        plot.Dock = DockStyle.Fill
        ' The plot is added first so that, in the reverse docking order, the fill-docked plot
        ' takes the space left by the toolbar at the top and the status bar at the bottom.
        Controls.Add(plot)
        Controls.Add(tool)
        Controls.Add(status)
        Size = New Size(300, 200)
    End Sub

#Region "Properties"

    Public Property AllowSelect As Boolean
        Get
            Return plot.AllowSelect
        End Get
        Set(value As Boolean)
            plot.AllowSelect = value
        End Set
    End Property

    Public Property ShowTitle As Boolean
        Get
            Return plot.ShowTitle
        End Get
        Set(value As Boolean)
            plot.ShowTitle = value
        End Set
    End Property

    Public Property ShowToolBar As Boolean
        Get
            Return tool.Visible
        End Get
        Set(value As Boolean)
            tool.Visible = value
        End Set
    End Property

    Public Property ShowStatusBar As Boolean
        Get
            Return status.Visible
        End Get
        Set(value As Boolean)
            status.Visible = value
        End Set
    End Property

    Public ReadOnly Property Data As List(Of ctrlFreqPlot.Diagram)
        Get
            ' This is the plot's own list. Changes made through it show only after ReDraw or
            ' Invalidate.
            Return plot.Data
        End Get
    End Property

    Public ReadOnly Property Overlaps As List(Of ctrlFreqPlot.Overlap)
        Get
            Return plot.Overlaps
        End Get
    End Property

    Public ReadOnly Property SelectedObject As Object
        Get
            Return plot.SelectedObject
        End Get
    End Property

#End Region

#Region "Methods"

    Public Sub AddData(objDiagram As ctrlFreqPlot.Diagram)
        ' The merge button state is not refreshed here, unlike ReDraw.
        plot.Data.Add(objDiagram)
        plot.Invalidate()
    End Sub

    Public Sub Clear()
        plot.Clear()
        UpdateButtons()
    End Sub

    Public Sub ResetView()
        plot.ResetView()
    End Sub

    Public Sub ReDraw()
        plot.Invalidate()
        UpdateButtons()
    End Sub

    ''' <summary>
    ''' Shadows replaces Invalidate only for calls made through a ctrlFreqPlotViewer reference. A
    ''' call through a Control reference invalidates the viewer but not the plot.
    ''' </summary>
    Public Shadows Sub Invalidate()
        plot.Invalidate()
        MyBase.Invalidate()
    End Sub

    Public Sub LoadData(objData As Object)
        If TypeOf objData Is PlotData Then
            With DirectCast(objData, PlotData)
                ' Copies are taken first: the saved lists may be the plot's own.
                Dim lstD = New List(Of ctrlFreqPlot.Diagram)(.Diagrams)
                Dim lstO = New List(Of ctrlFreqPlot.Overlap)(.Overlaps)
                ' Clear also drops the selection, so the ReDraw below disables the merge button.
                plot.Clear()
                plot.Data.AddRange(lstD)
                plot.Overlaps.AddRange(lstO)
                ' The saved view is restored exactly. A Nothing view fits the plot to the loaded
                ' data.
                plot.ViewRange = .ViewRange
            End With
        End If
        ' The redraw also runs for input that is not PlotData, which leaves the plot's contents
        ' unchanged.
        ReDraw()
    End Sub

    Public Sub ChangeSelectedObject(obj As Object)
        plot.ChangeSelectedObject(obj)
        UpdateButtons()
    End Sub

    Public Function ToImage(intWidth As Integer, intHeight As Integer) As Image
        Return plot.ToImage(intWidth, intHeight)
    End Function

    Private Sub UpdateButtons()
        Dim dia = TryCast(plot.SelectedObject, ctrlFreqPlot.Diagram)
        ' The merge button is enabled only while a diagram is selected, and its checked state
        ' follows that diagram's blnShowMerged.
        toolMerge.Enabled = dia IsNot Nothing
        toolMerge.Checked = dia IsNot Nothing AndAlso dia.blnShowMerged
    End Sub

#End Region

#Region "Event Handlers"

    Private Sub tool_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles tool.ItemClicked
        If e.ClickedItem Is toolZoomIn Then
            ' The buttons zoom around the centre of the view: 0.5 halves the span and 2 doubles
            ' it.
            plot.Zoom(0.5)
        ElseIf e.ClickedItem Is toolZoomOut Then
            plot.Zoom(2)
        ElseIf e.ClickedItem Is toolReset Then
            plot.ResetView()
        ElseIf e.ClickedItem Is toolCopy Then
            ' The image is drawn at the plot's current size, so it matches the screen apart from
            ' the selection highlight.
            Clipboard.SetImage(plot.ToImage(plot.Width, plot.Height))
        ElseIf e.ClickedItem Is toolMerge Then
            Dim dia = TryCast(plot.SelectedObject, ctrlFreqPlot.Diagram)
            If dia IsNot Nothing Then
                dia.blnShowMerged = Not dia.blnShowMerged
                ' The merge is rebuilt each time it is switched on, so it includes edits made to
                ' Data since the last merge. Switching it off keeps the old Merged list.
                If dia.blnShowMerged Then dia.GenerateMerge()
                ReDraw()
                RaiseEvent PerformedMerge(Me, EventArgs.Empty)
            End If
        End If
    End Sub

    Private Sub plot_SelectedObjectChanged(sender As Object, e As SelectEventArgs) Handles plot.SelectedObjectChanged
        UpdateButtons()
        RaiseEvent SelectedObjectChanged(Me, e)
    End Sub

    Private Sub plot_RightClickObject(sender As Object, e As RightClickEventArgs) Handles plot.RightClickObject
        RaiseEvent RightClickObject(Me, e)
    End Sub

    Private Sub plot_MouseMove(sender As Object, e As MouseEventArgs) Handles plot.MouseMove
        ' Updated on every mouse move over the plot, using the layout of the last paint.
        statusText.Text = (plot.ConvertScreenToFrequency(e.X) / 1000000.0).ToString("0.###") & " MHz"
        Dim obj = plot.HitTest(e.Location)
        If TypeOf obj Is ctrlFreqPlot.Transponder Then
            ' A transponder's name and range are shown for a transponder hit, and an overlap's
            ' range for an overlap hit. A band hit adds nothing.
            statusText.Text &= "   " & DirectCast(obj, ctrlFreqPlot.Transponder).Name & " " & DirectCast(obj, ctrlFreqPlot.Transponder).Data.ToString
        ElseIf TypeOf obj Is ctrlFreqPlot.Overlap Then
            statusText.Text &= "   Overlap " & DirectCast(obj, ctrlFreqPlot.Overlap).Data.ToString
        End If
    End Sub

#End Region

End Class
