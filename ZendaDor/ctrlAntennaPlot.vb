Imports System.Drawing.Drawing2D

''' <summary>
''' A line plot of gain patterns: each DataSet is a line (and optionally its points) on linear X and
''' Y axes, custom objects such as obscured zones are shaded behind them, with a title and legend.
''' The wheel and ZoomIn/ZoomOut zoom, a drag pans, and resetView shows each axis' whole Range.
''' </summary>
Public Class ctrlAntennaPlot
    Inherits UserControl

    ''' <summary>
    ''' Each DataSet is one curve. Draw joins its points in list order without sorting them, so a
    ''' caller should pass them ordered along X. The pen's colour also fills the point markers.
    ''' </summary>
    Public Class DataSet
        Public Name As String = ""
        Public pen As New Pen(Color.Black, 1.5!)
        Public Data As New List(Of PointF)
        Public blnShowPoints As Boolean = False
    End Class

    <Serializable()> Public Class AntennaCustomObject
        Public Name As String = ""
    End Class

    ''' <summary>An X range (Range.X to Range.Y) that is shaded across the whole plot height.</summary>
    <Serializable()> Public Class ObscuredZone
        Inherits AntennaCustomObject
        ''' <summary>
        ''' Range.X and Range.Y may come in either order, because Draw shades from the smaller
        ''' screen X across the absolute width.
        ''' </summary>
        Public Range As PointF
        Public Sub New(strName As String, ptRange As PointF)
            Name = strName
            Range = ptRange
        End Sub
    End Class

    ''' <summary>Range and View hold (minimum, maximum) as X and Y of a PointF.</summary>
    Public Class Axis
        ''' <summary>
        ''' Range is the extent that resetView restores and that zooming out stops at. View is the
        ''' part now shown. Draw raises View.Y to View.X + 1 whenever it is not above View.X.
        ''' </summary>
        Public Range As New PointF(0, 1)
        Public View As New PointF(0, 1)
        Public Title As String = ""
    End Class

    ''' <summary>
    ''' Data is drawn in list order, so later sets paint over earlier ones. Only sets with a
    ''' non-empty Name get a legend entry.
    ''' </summary>
    Public Data As New List(Of DataSet)
    ''' <summary>
    ''' Draw shades only the ObscuredZone entries here. Other AntennaCustomObject types stay in the
    ''' list but are not drawn.
    ''' </summary>
    Public Custom As New List(Of AntennaCustomObject)
    Public XAxis As New Axis
    Public YAxis As New Axis

    Public Property AllowPan As Boolean = True
    Public Property AllowZoom As Boolean = True
    Public Property AntiAlias As Boolean = True
    Public Property ShowLegend As Boolean = True
    Public Property ShowTitle As Boolean = True
    Public Property Title As String = "Antenna Plot"
    Public Property PlotBackColor As Color = Color.White
    Public Property titleFont As New Font("Microsoft Sans Serif", 10.0!, FontStyle.Bold)
    Public Property legendFont As New Font("Microsoft Sans Serif", 7.0!)

    ''' <summary>
    ''' Draw recomputes rectPlot on every paint. IsInPlot, the value conversions and panning all use
    ''' the layout of the last drawing.
    ''' </summary>
    Private rectPlot As RectangleF
    Private ptDrag As Point? = Nothing

    Public Sub New()
        ' With UserPaint and double buffering, Draw paints every pixel without flicker.
        ' ResizeRedraw is needed because the whole layout depends on the control's size.
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint, True)
        BackColor = Color.White
    End Sub

    Public Sub Clear()
        Data.Clear()
        Custom.Clear()
        Invalidate()
    End Sub

#Region "View"

    Public Function IsInPlot(pt As Point) As Boolean
        Return rectPlot.Contains(pt)
    End Function

    ''' <summary>The (x, y) values under a point of the plot area, Nothing outside it.</summary>
    Public Function ConvertScreenToValue(pt As Point) As PointF?
        ' Outside the plot rectangle no value exists, so callers such as Zoom fall back to another
        ' point.
        If Not IsInPlot(pt) Then Return Nothing
        ' This is linear interpolation across the view. For example, View 0..180 with Left 50,
        ' Width 300 and pt.X 200 gives 0 + 150/300 × 180 = 90. Y is measured up from Bottom
        ' because screen y grows downward.
        Return New PointF(XAxis.View.X + (pt.X - rectPlot.Left) / rectPlot.Width * (XAxis.View.Y - XAxis.View.X),
                          YAxis.View.X + (rectPlot.Bottom - pt.Y) / rectPlot.Height * (YAxis.View.Y - YAxis.View.X))
    End Function

    Private Function ToScreen(v As PointF) As PointF
        ' ToScreen is the inverse of ConvertScreenToValue. Values outside View land outside
        ' rectPlot and are cut off by the clip set in Draw.
        Return New PointF(rectPlot.Left + (v.X - XAxis.View.X) / (XAxis.View.Y - XAxis.View.X) * rectPlot.Width,
                          rectPlot.Bottom - (v.Y - YAxis.View.X) / (YAxis.View.Y - YAxis.View.X) * rectPlot.Height)
    End Function

    ''' <summary>Scales both views by dblFactor around the value at pt, or the view's centre.</summary>
    Private Sub Zoom(dblFactor As Single, pt As Point?)
        Dim c As PointF
        ' A point outside the plot gives Nothing, which makes the zoom centre the middle of the
        ' view.
        Dim v As PointF? = If(pt.HasValue, ConvertScreenToValue(pt.Value), Nothing)
        If v.HasValue Then
            c = v.Value
        Else
            c = New PointF((XAxis.View.X + XAxis.View.Y) / 2, (YAxis.View.X + YAxis.View.Y) / 2)
        End If
        XAxis.View = ZoomAxis(XAxis, c.X, dblFactor)
        YAxis.View = ZoomAxis(YAxis, c.Y, dblFactor)
        Invalidate()
    End Sub

    Private Shared Function ZoomAxis(a As Axis, c As Single, f As Single) As PointF
        ' Each edge moves toward or away from c by factor f, so the value under c stays in place.
        ' For example, View 0..180, c 90 and f 0.5 give 45..135.
        Dim lo As Single = c - (c - a.View.X) * f, hi As Single = c + (a.View.Y - c) * f
        ' Zooming out never goes past the axis range.
        If hi - lo >= a.Range.Y - a.Range.X Then Return a.Range
        Return New PointF(lo, hi)
    End Function

    Public Sub ZoomIn(pt As Point?)
        ' A factor of 0.5 halves the span on both axes. ZoomOut's 2 doubles it, up to the Range
        ' cap.
        Zoom(0.5!, pt)
    End Sub

    Public Sub ZoomOut(pt As Point?)
        Zoom(2.0!, pt)
    End Sub

    Public Sub resetView()
        XAxis.View = XAxis.Range
        YAxis.View = YAxis.Range
        Invalidate()
    End Sub

    Public Sub ToClipBoard()
        Clipboard.SetImage(ToImage(Width, Height))
    End Sub

    Public Function ToImage(intWidth As Integer, intHeight As Integer) As Image
        ' Each side is at least one pixel, because a Bitmap cannot be created with a zero size.
        Dim bmp As New Bitmap(System.Math.Max(1, intWidth), System.Math.Max(1, intHeight))
        Using g As Graphics = Graphics.FromImage(bmp)
            Draw(g, New Rectangle(0, 0, bmp.Width, bmp.Height))
        End Using
        ' Drawing into the bitmap left rectPlot at the image's layout, so a repaint restores the
        ' control's own layout.
        Invalidate()
        Return bmp
    End Function

#End Region

#Region "Drawing"

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        Draw(e.Graphics, ClientRectangle)
    End Sub

    Private Shared Function TickStep(range As Double) As Double
        Dim raw As Double = range / 8
        ' mag is the power of ten at or below raw, so f falls in [1, 10).
        Dim mag As Double = System.Math.Pow(10, System.Math.Floor(System.Math.Log10(raw)))
        Dim f As Double = raw / mag
        ' f is snapped to 1, 2, 5 or 10 times mag, aiming at about eight intervals. For example, a
        ' span of 180 gives raw 22.5, mag 10, f 2.25 and a step of 20.
        Return If(f < 1.5, 1, If(f < 3, 2, If(f < 7, 5, 10))) * mag
    End Function

    Private Sub Draw(g As Graphics, bounds As Rectangle)
        g.Clear(BackColor)
        g.SmoothingMode = If(AntiAlias, SmoothingMode.AntiAlias, SmoothingMode.None)
        ' These guards must run before TickStep and ToScreen, which divide by the view span and
        ' take its logarithm.
        If XAxis.View.Y <= XAxis.View.X Then XAxis.View = New PointF(XAxis.View.X, XAxis.View.X + 1)
        If YAxis.View.Y <= YAxis.View.X Then YAxis.View = New PointF(YAxis.View.X, YAxis.View.X + 1)

        Dim fh As Single = Font.GetHeight(g)
        Dim top As Single = bounds.Top + 6
        If ShowTitle AndAlso Title <> "" Then
            Dim sz = g.MeasureString(Title, titleFont)
            g.DrawString(Title, titleFont, Brushes.Black, bounds.Left + (bounds.Width - sz.Width) / 2, top)
            top += sz.Height + 2
        End If
        Dim lstLegend = Data.Where(Function(d) d.Name <> "").ToList
        Dim legendW As Single = 0
        ' The extra 34 pixels hold the 20-pixel sample line, the gap before the name and the right
        ' margin.
        If ShowLegend AndAlso lstLegend.Count > 0 Then legendW = lstLegend.Max(Function(d) g.MeasureString(d.Name, legendFont).Width) + 34
        Dim sy As Double = TickStep(YAxis.View.Y - YAxis.View.X), sx As Double = TickStep(XAxis.View.Y - XAxis.View.X)
        ' The left margin fits a label as wide as "-000.0", plus room for the rotated Y title when
        ' there is one.
        Dim left As Single = bounds.Left + g.MeasureString("-000.0", Font).Width + If(YAxis.Title <> "", fh + 6, 0)
        Dim bottom As Single = bounds.Bottom - fh - 8 - If(XAxis.Title <> "", fh + 4, 0)
        ' Width and height are kept at one pixel or more so the conversions never divide by zero
        ' on a tiny control.
        rectPlot = New RectangleF(left, top, System.Math.Max(1, bounds.Right - 10 - legendW - left), System.Math.Max(1, bottom - top))

        Using br As New SolidBrush(PlotBackColor)
            g.FillRectangle(br, rectPlot)
        End Using

        ' Grid and tick labels.
        Dim v As Double = System.Math.Ceiling(XAxis.View.X / sx) * sx
        ' The small tolerance keeps the last tick at the view maximum when repeated addition lands
        ' just above it.
        While v <= XAxis.View.Y + sx * 0.000001
            Dim x As Single = ToScreen(New PointF(CSng(v), 0)).X
            g.DrawLine(Pens.Gainsboro, x, rectPlot.Top, x, rectPlot.Bottom)
            ' Rounding to six decimals hides the error that builds up from adding the step again
            ' and again.
            Dim s As String = System.Math.Round(v, 6).ToString
            g.DrawString(s, Font, Brushes.Black, x - g.MeasureString(s, Font).Width / 2, rectPlot.Bottom + 3)
            v += sx
        End While
        v = System.Math.Ceiling(YAxis.View.X / sy) * sy
        While v <= YAxis.View.Y + sy * 0.000001
            Dim y As Single = ToScreen(New PointF(0, CSng(v))).Y
            g.DrawLine(Pens.Gainsboro, rectPlot.Left, y, rectPlot.Right, y)
            Dim s As String = System.Math.Round(v, 6).ToString
            Dim sz = g.MeasureString(s, Font)
            g.DrawString(s, Font, Brushes.Black, rectPlot.Left - sz.Width - 2, y - sz.Height / 2)
            v += sy
        End While
        If XAxis.Title <> "" Then
            Dim sz = g.MeasureString(XAxis.Title, Font)
            g.DrawString(XAxis.Title, Font, Brushes.Black, rectPlot.Left + (rectPlot.Width - sz.Width) / 2, bounds.Bottom - fh - 4)
        End If
        If YAxis.Title <> "" Then
            Dim sz = g.MeasureString(YAxis.Title, Font)
            Dim state = g.Save()
            ' The origin moves to the left edge, lower by half the text length below the plot's
            ' middle. After the rotation the title reads bottom to top, centred on the plot.
            g.TranslateTransform(bounds.Left + 2, rectPlot.Top + (rectPlot.Height + sz.Width) / 2)
            g.RotateTransform(-90)
            g.DrawString(YAxis.Title, Font, Brushes.Black, 0, 0)
            g.Restore(state)
        End If

        ' The old clip is saved so the frame and legend can still be drawn outside the plot
        ' rectangle afterwards.
        Dim clip = g.Clip
        g.SetClip(rectPlot)
        Using br As New HatchBrush(HatchStyle.BackwardDiagonal, Color.Silver, Color.Transparent)
            ' Zones are shaded before the curves so the lines stay on top of the hatch.
            For Each z In Custom.OfType(Of ObscuredZone)
                Dim x1 = ToScreen(New PointF(z.Range.X, 0)).X, x2 = ToScreen(New PointF(z.Range.Y, 0)).X
                g.FillRectangle(br, System.Math.Min(x1, x2), rectPlot.Top, System.Math.Abs(x2 - x1), rectPlot.Height)
                g.DrawString(z.Name, legendFont, Brushes.DimGray, System.Math.Min(x1, x2) + 2, rectPlot.Top + 2)
            Next
        End Using
        For Each ds In Data
            Dim pts = ds.Data.Select(Function(p) ToScreen(p)).ToArray
            ' DrawLines needs at least two points. A one-point set shows only when blnShowPoints
            ' is set.
            If pts.Length > 1 Then g.DrawLines(ds.pen, pts)
            If ds.blnShowPoints Then
                Using br As New SolidBrush(ds.pen.Color)
                    For Each p In pts
                        g.FillEllipse(br, p.X - 2, p.Y - 2, 4, 4)
                    Next
                End Using
            End If
        Next
        g.Clip = clip
        g.DrawRectangle(Pens.Black, rectPlot.X, rectPlot.Y, rectPlot.Width, rectPlot.Height)

        If legendW > 0 Then
            Dim y As Single = rectPlot.Top
            For Each ds In lstLegend
                Dim x As Single = rectPlot.Right + 6
                g.DrawLine(ds.pen, x, y + legendFont.GetHeight(g) / 2, x + 20, y + legendFont.GetHeight(g) / 2)
                g.DrawString(ds.Name, legendFont, Brushes.Black, x + 24, y)
                y += legendFont.GetHeight(g) + 4
            Next
        End If
    End Sub

#End Region

#Region "Mouse"

    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        Focus()
        ' A drag starts only with the left button inside the plot rectangle. OnMouseUp ends it
        ' with any button.
        If e.Button = MouseButtons.Left AndAlso AllowPan AndAlso IsInPlot(e.Location) Then ptDrag = e.Location
    End Sub

    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        If ptDrag.HasValue Then
            ' The pixel offset is converted to value units at the current span, so the content
            ' follows the cursor. Panning is not limited to Range.
            Dim dx As Single = (ptDrag.Value.X - e.X) / rectPlot.Width * (XAxis.View.Y - XAxis.View.X)
            Dim dy As Single = (e.Y - ptDrag.Value.Y) / rectPlot.Height * (YAxis.View.Y - YAxis.View.X)
            XAxis.View = New PointF(XAxis.View.X + dx, XAxis.View.Y + dx)
            YAxis.View = New PointF(YAxis.View.X + dy, YAxis.View.Y + dy)
            ' Storing the new location makes each move step relative to the last one.
            ptDrag = e.Location
            Invalidate()
        End If
    End Sub

    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        ptDrag = Nothing
    End Sub

    Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
        MyBase.OnMouseWheel(e)
        ' One notch uses 0.8 and the other 1.25, which cancel, so in then out returns the same
        ' span unless Range caps it.
        If AllowZoom Then Zoom(If(e.Delta > 0, 0.8!, 1.25!), e.Location)
    End Sub

#End Region

End Class
