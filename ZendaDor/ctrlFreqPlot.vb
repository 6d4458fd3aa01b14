Imports System.Drawing.Drawing2D

''' <summary>
''' Frequency plot: each visible diagram is a horizontal band on one frequency axis. Uplink
''' transponders are drawn above the band's centre line and downlink ones below it (Position can
''' force a side); overlaps between two diagrams are shaded from the first band to the second.
''' The wheel zooms, a drag pans and a click selects a transponder, overlap or diagram.
''' </summary>
Public Class ctrlFreqPlot
    Inherits UserControl

#Region "Plot Objects"

    ''' <summary>
    ''' Base of everything the plot can select. Setting a fill colour also switches the fill on.
    ''' </summary>
    <Serializable()> Public MustInherit Class fObject
        ''' <summary>
        ''' Cleared by a click on empty space, by Clear and by LoadData, so any selection event
        ''' handler must accept Nothing here.
        ''' </summary>
        Public Visible As Boolean = True
        Public blnFill As Boolean = False
        Public borderColor As Color = Color.Black
        Private _fill As Color = Color.White
        ''' <summary>
        ''' Reading gives the last colour set, white by default; the Overlap constructor relies on
        ''' the setter to switch its own fill on.
        ''' </summary>
        Public Property brushFillColor As Color
            Get
                Return _fill
            End Get
            Set(value As Color)
                ' Setting any colour, white included, switches the fill on; to hide the fill
                ' again, clear blnFill after setting the colour.
                _fill = value
                blnFill = True
            End Set
        End Property
    End Class

    <Serializable()> Public Class Transponder
        Inherits fObject
        Implements IComparable(Of Transponder)

        Public Enum enumPosition
            Auto
            Up
            Down
        End Enum

        Public Enum enumFreqLabel
            None
            MaxMin
            AssignedBandwidth
        End Enum

        Public Name As String = ""
        Public Data As New Frequency
        ''' <summary>
        ''' Only Downlink places a transponder below the centre line in Auto position; every other
        ''' direction draws above it.
        ''' </summary>
        Public Direction As ITUAPI.GIMS.Direction = ITUAPI.GIMS.Direction.Uplink
        Public Position As enumPosition = enumPosition.Auto
        Public Label As enumFreqLabel = enumFreqLabel.None
        Public blnShowName As Boolean = False
        Public blnShowDirection As Boolean = True

        Public Sub New()
        End Sub

        ''' <summary>
        ''' objFreq is stored as given, not copied, so the transponder and the caller hold the same
        ''' Frequency object.
        ''' </summary>
        Public Sub New(strName As String, objFreq As Frequency, typDirection As ITUAPI.GIMS.Direction)
            Name = strName
            Data = objFreq
            Direction = typDirection
        End Sub

        ''' <summary>True when the transponder is drawn above its diagram's centre line.</summary>
        Public Function IsUp() As Boolean
            ' Up and Down override the direction. In Auto, for example, an Uplink transponder is
            ' drawn above and a Downlink one below.
            Select Case Position
                Case enumPosition.Up
                    Return True
                Case enumPosition.Down
                    Return False
                Case Else
                    Return Not Direction = ITUAPI.GIMS.Direction.Downlink
            End Select
        End Function

        Public Function Clone() As Transponder
            ' MemberwiseClone copies every field, then Data is replaced by the result of
            ' Data.Clone so the clone does not keep this transponder's Frequency reference.
            Dim t As Transponder = DirectCast(MemberwiseClone(), Transponder)
            t.Data = Data.Clone
            Return t
        End Function

        Public Function CompareTo(other As Transponder) As Integer Implements IComparable(Of Transponder).CompareTo
            ' A Nothing transponder sorts before any real one.
            If other Is Nothing Then Return 1
            ' Ties on the frequency are broken by the numeric order of the Direction enum, so
            ' equal ranges keep a fixed up/down order after Merged.Sort.
            Dim i As Integer = Data.CompareTo(other.Data)
            If i = 0 Then i = Direction.CompareTo(other.Direction)
            Return i
        End Function
    End Class

    <Serializable()> Public Class Diagram
        Inherits fObject

        Public Name As String = "New Diagram"
        Public Data As New List(Of Transponder)
        ''' <summary>
        ''' Filled only by GenerateMerge. It keeps its last contents while blnShowMerged is off, so
        ''' it can lag behind edits to Data.
        ''' </summary>
        Public Merged As New List(Of Transponder)
        Public blnShowMerged As Boolean = False
        Public blnShowTitle As Boolean = True

        Public Sub New()
        End Sub

        Public Sub New(strName As String, lst As IEnumerable(Of Transponder))
            Name = strName
            Data = New List(Of Transponder)(lst)
        End Sub

        ''' <summary>The list the plot shows: the merged one while blnShowMerged is set.</summary>
        Public Function Shown() As List(Of Transponder)
            If blnShowMerged Then Return Merged
            Return Data
        End Function

        ''' <summary>
        ''' Joins the overlapping and touching transponders of each direction into one transponder
        ''' per contiguous range.
        ''' </summary>
        Public Sub GenerateMerge()
            ' The list is rebuilt from Data on each call, and the old merged transponders are
            ' dropped.
            Merged = New List(Of Transponder)
            For Each typDir In Data.Select(Function(t) t.Direction).Distinct.ToList
                Dim d = typDir
                ' The local copy d lets each direction's lambda compare against its own value; the
                ' two directions are merged separately, so an uplink and a downlink on the same
                ' range both stay.
                Dim f As New Frequencies(Data.Where(Function(t) t.Direction = d).Select(Function(t) t.Data).ToList, True)
                For Each fr In f.Data
                    ' Merged transponders have no name and the default look, with no fill, Auto
                    ' position and no frequency label.
                    Merged.Add(New Transponder("", fr, d))
                Next
            Next
            ' Sorting by CompareTo puts the merged ranges in frequency order, direction breaking
            ' ties.
            Merged.Sort()
        End Sub

        ''' <summary>The shown, visible transponders' ranges, merged; empty while hidden.</summary>
        Public Function ToFrequencies() As Frequencies
            If Not Visible Then Return New Frequencies
            ' Takes the list the plot is showing, merged or raw, and keeps only the visible
            ' transponders.
            Return New Frequencies(Shown.Where(Function(t) t.Visible).Select(Function(t) t.Data).ToList, True)
        End Function

        Public Function Clone() As Diagram
            Dim d As Diagram = DirectCast(MemberwiseClone(), Diagram)
            ' The lists and their transponders are new objects. Name, flags and colours are copied
            ' by MemberwiseClone.
            d.Data = Data.Select(Function(t) t.Clone).ToList
            d.Merged = Merged.Select(Function(t) t.Clone).ToList
            Return d
        End Function
    End Class

    ''' <summary>An overlap between the diagrams at two positions in Data.</summary>
    <Serializable()> Public Class Overlap
        Inherits fObject

        ''' <summary>
        ''' Both indexes point into the control's whole Data list, hidden diagrams included, not
        ''' into the visible bands. They go stale if diagrams are inserted, removed or reordered.
        ''' </summary>
        Public diagramA As Integer
        Public diagramB As Integer
        Public Data As Frequency

        Public Sub New(indexA As Integer, indexB As Integer, objFreq As Frequency)
            diagramA = indexA
            diagramB = indexB
            Data = objFreq
            borderColor = Color.Red
            ' Going through the property also sets blnFill, although Draw fills every visible
            ' overlap whatever blnFill says.
            brushFillColor = Color.FromArgb(255, 220, 220)
        End Sub
    End Class

#End Region

#Region "Properties"

    ''' <summary>
    ''' The order here sets the order of the bands from top to bottom and the indexes that Overlap
    ''' uses.
    ''' </summary>
    Public Data As New List(Of Diagram)
    Public Overlaps As New List(Of Overlap)
    ''' <summary>The frequency range in view; Nothing fits the view to the data.</summary>
    Public ViewRange As Frequency = Nothing
    ''' <summary>
    ''' Compared by reference in Draw and in the mouse handlers to draw the selected object in blue
    ''' at 2 px.
    ''' </summary>
    Public SelectedObject As fObject = Nothing

    Public Property AllowPan As Boolean = True
    Public Property AllowZoom As Boolean = True
    Public Property AllowSelect As Boolean = True
    Public Property AntiAlias As Boolean = True
    Public Property ShowScale As Boolean = True
    Public Property ShowTitle As Boolean = True
    Public Property Title As String = "Frequency Plot"
    Public Property titleFont As New Font("Microsoft Sans Serif", 10.0!, FontStyle.Bold)
    Public Property diagtitleFont As New Font("Microsoft Sans Serif", 8.0!, FontStyle.Bold)
    Public Property tFont As New Font("Microsoft Sans Serif", 7.0!)
    Public Property sFont As New Font("Microsoft Sans Serif", 7.0!)
    Public Property oFont As New Font("Microsoft Sans Serif", 7.0!)

    Public Event SelectedObjectChanged As EventHandler(Of ctrlFreqPlotViewer.SelectEventArgs)
    Public Event RightClickObject As EventHandler(Of ctrlFreqPlotViewer.RightClickEventArgs)

#End Region

    ''' <summary>
    ''' Rebuilt by each Draw in drawing order, then read back to front by HitTest. It only matches
    ''' the screen after the last paint.
    ''' </summary>
    Private lstHit As New List(Of KeyValuePair(Of RectangleF, fObject))
    ''' <summary>
    ''' Set by Draw and used by ToX, ConvertScreenToFrequency and panning. It stays empty until the
    ''' first paint.
    ''' </summary>
    Private rectPlot As RectangleF
    ''' <summary>
    ''' dblMin and dblMax are the drawn range in Hz. ComputeRange sets them before each draw and
    ''' each zoom.
    ''' </summary>
    Private dblMin As Double = 0
    Private dblMax As Double = 1
    ''' <summary>
    ''' Holds the last mouse position while the left button is down. Nothing means no press is in
    ''' progress, so mouse moves do not pan.
    ''' </summary>
    Private ptDown As Point? = Nothing
    Private blnDragged As Boolean = False

    Public Sub New()
        ' Double buffering avoids flicker while panning, and ResizeRedraw repaints the whole plot
        ' when the control is resized, because the bands scale with the height.
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint, True)
        BackColor = Color.White
    End Sub

    Public Sub Clear()
        Data.Clear()
        Overlaps.Clear()
        ' Clears the selection without raising SelectedObjectChanged.
        SelectedObject = Nothing
        Invalidate()
    End Sub

    Public Sub ChangeSelectedObject(obj As Object)
        ' Anything that is not an fObject, Nothing included, clears the selection. No event is
        ' raised.
        SelectedObject = TryCast(obj, fObject)
        Invalidate()
    End Sub

#Region "View"

    ''' <summary>The range drawn, in Hz: ViewRange, or every shown transponder padded by 5 %.</summary>
    Private Sub ComputeRange()
        ' A saved range is used only when it is non-empty. Otherwise the range fits the data, so a
        ' zero-width ViewRange acts like Nothing.
        If ViewRange IsNot Nothing AndAlso ViewRange.Max > ViewRange.Min Then
            dblMin = ViewRange.Min
            dblMax = ViewRange.Max
            Return
        End If
        Dim lst = Data.Where(Function(d) d.Visible).SelectMany(Function(d) d.Shown).Where(Function(t) t.Visible AndAlso t.Data IsNot Nothing).ToList
        ' With nothing to show, a default range of 0 to 1 GHz keeps the scale drawable.
        If lst.Count = 0 Then
            dblMin = 0
            dblMax = 1000000000.0
        Else
            dblMin = lst.Min(Function(t) t.Data.Min)
            dblMax = lst.Max(Function(t) t.Data.Max)
            ' Example: transponders from 10 to 20 MHz give a 0.5 MHz pad, so the view runs from
            ' 9.5 to 20.5 MHz. A single point frequency still gets the 1 kHz minimum pad.
            Dim pad As Double = System.Math.Max((dblMax - dblMin) * 0.05, 1000.0)
            ' The lower edge is clamped at 0 Hz, so near zero the padding ends up only on the
            ' right.
            dblMin = System.Math.Max(0, dblMin - pad)
            dblMax += pad
        End If
    End Sub

    Private Function ToX(f As Double) As Single
        ' A linear map from frequency to pixels. With a range of 0 to 100 MHz, Left 10 and Width
        ' 200, a frequency of 50 MHz lands at x = 110.
        Return CSng(rectPlot.Left + (f - dblMin) / (dblMax - dblMin) * rectPlot.Width)
    End Function

    ''' <summary>The frequency in Hz under a horizontal position on the control.</summary>
    Public Function ConvertScreenToFrequency(x As Integer) As Double
        ' The inverse of ToX. The width floor of 1 avoids dividing by zero before the first paint,
        ' when rectPlot is still empty.
        Return dblMin + (x - rectPlot.Left) / System.Math.Max(1, rectPlot.Width) * (dblMax - dblMin)
    End Function

    ''' <summary>Zooms by factor (below 1 zooms in) around the frequency at x, or the centre.</summary>
    Public Sub Zoom(dblFactor As Double, Optional x As Integer? = Nothing)
        ComputeRange()
        ' Example: with a range of 0 to 100 MHz, the mouse at 20 MHz and a factor of 0.5, the new
        ' range is 10 to 60 MHz, so 20 MHz stays under the mouse.
        Dim c As Double = If(x.HasValue, ConvertScreenToFrequency(x.Value), (dblMin + dblMax) / 2)
        ' When the clamp at 0 Hz applies, the zoom is no longer centred on c.
        Dim lo As Double = System.Math.Max(0, c - (c - dblMin) * dblFactor)
        Dim hi As Double = c + (dblMax - c) * dblFactor
        ' Zooming in stops once the span would be under 1 Hz.
        If hi - lo < 1 Then Return
        ' The bounds are rounded to whole hertz.
        ViewRange = New Frequency(CLng(lo), CLng(hi))
        Invalidate()
    End Sub

    Public Sub ResetView()
        ViewRange = Nothing
        Invalidate()
    End Sub

#End Region

#Region "Drawing"

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        Draw(e.Graphics, ClientRectangle, True)
    End Sub

    Public Function ToImage(intWidth As Integer, intHeight As Integer) As Image
        ' A width or height of 0 is raised to 1, because a Bitmap needs positive dimensions.
        Dim bmp As New Bitmap(System.Math.Max(1, intWidth), System.Math.Max(1, intHeight))
        Using g As Graphics = Graphics.FromImage(bmp)
            Draw(g, New Rectangle(0, 0, bmp.Width, bmp.Height), False)
        End Using
        ' The screen layout is restored for hit testing.
        Invalidate()
        Return bmp
    End Function

    Private Sub Draw(g As Graphics, bounds As Rectangle, blnScreen As Boolean)
        g.Clear(BackColor)
        ' The AntiAlias property switches both shape smoothing and text antialiasing.
        g.SmoothingMode = If(AntiAlias, SmoothingMode.AntiAlias, SmoothingMode.None)
        g.TextRenderingHint = If(AntiAlias, Drawing.Text.TextRenderingHint.AntiAlias, Drawing.Text.TextRenderingHint.SystemDefault)
        lstHit.Clear()
        ' The range is recomputed on every draw, so a ViewRange of Nothing follows the data as it
        ' changes.
        ComputeRange()

        Dim top As Single = bounds.Top + 4
        If ShowTitle AndAlso Title <> "" Then
            Dim sz = g.MeasureString(Title, titleFont)
            g.DrawString(Title, titleFont, Brushes.Black, bounds.Left + (bounds.Width - sz.Width) / 2, top)
            top += sz.Height + 2
        End If
        Dim bottom As Single = bounds.Bottom - 4
        ' Room is kept under the plot for the tick marks and the labels of the scale.
        If ShowScale Then bottom -= sFont.GetHeight(g) + 8
        rectPlot = New RectangleF(bounds.Left + 10, top, System.Math.Max(1, bounds.Width - 20), System.Math.Max(1, bottom - top))

        Dim lstVisible = Data.Where(Function(d) d.Visible).ToList
        ' Each visible diagram gets an equal share of the height. Hidden diagrams take no band at
        ' all.
        Dim bandH As Single = If(lstVisible.Count > 0, rectPlot.Height / lstVisible.Count, rectPlot.Height)
        Dim dictBand As New Dictionary(Of Diagram, RectangleF)
        For i As Integer = 0 To lstVisible.Count - 1
            dictBand(lstVisible(i)) = New RectangleF(rectPlot.Left, rectPlot.Top + i * bandH, rectPlot.Width, bandH)
        Next

        Dim clip = g.Clip
        ' Bands, overlaps and transponders are clipped to the plot area, so ranges partly outside
        ' the view are cut at its edges.
        g.SetClip(rectPlot)

        ' Overlaps lie under the transponders, from band A to band B.
        For Each ov In Overlaps
            ' Overlaps with no range or with indexes outside Data are skipped, not reported.
            If ov.Data Is Nothing OrElse ov.diagramA < 0 OrElse ov.diagramB < 0 OrElse ov.diagramA >= Data.Count OrElse ov.diagramB >= Data.Count Then Continue For
            Dim a = Data(ov.diagramA), b = Data(ov.diagramB)
            If Not (ov.Visible AndAlso dictBand.ContainsKey(a) AndAlso dictBand.ContainsKey(b)) Then Continue For
            ' The overlap spans every band from the higher of its two diagrams to the lower one,
            ' whichever order A and B are in.
            Dim y1 = System.Math.Min(dictBand(a).Top, dictBand(b).Top), y2 = System.Math.Max(dictBand(a).Bottom, dictBand(b).Bottom)
            Dim r As New RectangleF(ToX(ov.Data.Min), y1, System.Math.Max(1, ToX(ov.Data.Max) - ToX(ov.Data.Min)), y2 - y1)
            ' An alpha of 140 keeps the bands underneath visible through the shading.
            Using br As New SolidBrush(Color.FromArgb(140, ov.brushFillColor))
                g.FillRectangle(br, r)
            End Using
            Using p As New Pen(If(ov Is SelectedObject, Color.Blue, ov.borderColor), If(ov Is SelectedObject, 2, 1)) With {.DashStyle = DashStyle.Dash}
                g.DrawRectangle(p, r.X, r.Y, r.Width, r.Height)
            End Using
            ' Overlaps go into the hit list before any transponder, so a transponder on top of an
            ' overlap wins in HitTest.
            lstHit.Add(New KeyValuePair(Of RectangleF, fObject)(r, ov))
        Next

        For Each d In lstVisible
            Dim band = dictBand(d)
            ' Bands are inserted at the front, so HitTest reaches them only after every
            ' transponder and overlap.
            lstHit.Insert(0, New KeyValuePair(Of RectangleF, fObject)(band, d))
            If d Is SelectedObject Then
                Using br As New SolidBrush(Color.FromArgb(30, Color.Blue))
                    g.FillRectangle(br, band)
                End Using
            End If
            Dim yTop As Single = band.Top + 2
            If d.blnShowTitle Then
                g.DrawString(d.Name, diagtitleFont, Brushes.Black, band.Left + 2, yTop)
                yTop += diagtitleFont.GetHeight(g) + 1
            End If
            Dim mid As Single = (yTop + band.Bottom) / 2
            ' Example: if 84 px of the band are left under the title and the label font is 11 px
            ' high, h = 84 / 2 - 11 - 2 = 29. That leaves room for a label beyond each box. The
            ' result is kept between 4 and 40 px.
            Dim h As Single = System.Math.Max(4, System.Math.Min((band.Bottom - yTop) / 2 - tFont.GetHeight(g) - 2, 40))
            g.DrawLine(Pens.Gray, band.Left, mid, band.Right, mid)
            For Each t In d.Shown
                If Not t.Visible OrElse t.Data Is Nothing Then Continue For
                Dim x1 = ToX(t.Data.Min), x2 = ToX(t.Data.Max)
                ' Up boxes sit on top of the centre line and down boxes hang under it, so the two
                ' directions never cover each other.
                Dim r As New RectangleF(x1, If(t.IsUp, mid - h, mid), System.Math.Max(1, x2 - x1), h)
                If t.blnFill Then
                    Using br As New SolidBrush(t.brushFillColor)
                        g.FillRectangle(br, r)
                    End Using
                End If
                Using p As New Pen(If(t Is SelectedObject, Color.Blue, t.borderColor), If(t Is SelectedObject, 2, 1))
                    g.DrawRectangle(p, r.X, r.Y, r.Width, r.Height)
                End Using
                If t.blnShowDirection AndAlso r.Width > 8 Then
                    ' A small arrow shows the direction: up for the uplink, down for the downlink.
                    ' It sits at the left edge when the name takes the centre.
                    Dim cx = If(t.blnShowName AndAlso t.Name <> "", r.Left + 6, r.Left + r.Width / 2), cy = r.Top + r.Height / 2
                    ' A negative a puts the tip at cy - 4, pointing up, for every non-downlink
                    ' direction. Downlinks get the tip at cy + 4.
                    Dim a As Single = If(t.Direction = ITUAPI.GIMS.Direction.Downlink, 4, -4)
                    g.DrawLine(Pens.DimGray, cx, cy - a, cx, cy + a)
                    ' The two barbs go from a quarter of the way along the shaft to the tip.
                    g.DrawLine(Pens.DimGray, cx - 3, cy + a * 0.25!, cx, cy + a)
                    g.DrawLine(Pens.DimGray, cx + 3, cy + a * 0.25!, cx, cy + a)
                End If
                If t.blnShowName AndAlso t.Name <> "" Then
                    Dim sz = g.MeasureString(t.Name, tFont)
                    g.DrawString(t.Name, tFont, Brushes.Black, r.Left + (r.Width - sz.Width) / 2, r.Top + (r.Height - sz.Height) / 2)
                End If
                ' Labels go on the side away from the centre line: above an up box and below a
                ' down box.
                Dim yLabel As Single = If(t.IsUp, r.Top - tFont.GetHeight(g), r.Bottom)
                Select Case t.Label
                    Case Transponder.enumFreqLabel.MaxMin
                        g.DrawString(t.Data.Minimum(Frequency.enumType.MHz).ToString("0.###"), tFont, Brushes.DimGray, r.Left, yLabel)
                        Dim s As String = t.Data.Maximum(Frequency.enumType.MHz).ToString("0.###")
                        ' The maximum is right-aligned to the box edge, so on a narrow box it can
                        ' overlap the minimum.
                        g.DrawString(s, tFont, Brushes.DimGray, r.Right - g.MeasureString(s, tFont).Width, yLabel)
                    Case Transponder.enumFreqLabel.AssignedBandwidth
                        Dim s As String = t.Data.Assigned(Frequency.enumType.MHz).ToString("0.###") & " MHz / " & t.Data.Bandwidth(Frequency.enumType.kHz).ToString("0.###") & " kHz"
                        g.DrawString(s, tFont, Brushes.DimGray, r.Left + (r.Width - g.MeasureString(s, tFont).Width) / 2, yLabel)
                End Select
                lstHit.Add(New KeyValuePair(Of RectangleF, fObject)(r, t))
            Next
            g.DrawLine(Pens.LightGray, band.Left, band.Bottom - 1, band.Right, band.Bottom - 1)
        Next
        ' The caller's clip is restored so the frame and the scale below can draw outside the plot
        ' area.
        g.Clip = clip
        g.DrawRectangle(Pens.Black, rectPlot.X, rectPlot.Y, rectPlot.Width, rectPlot.Height)

        If ShowScale Then
            ' Tick step of 1, 2 or 5 times a power of ten, about 8 ticks across, labelled in MHz.
            Dim raw As Double = (dblMax - dblMin) / 8
            ' mag is the power of ten just below raw, so f falls between 1 and 10.
            Dim mag As Double = System.Math.Pow(10, System.Math.Floor(System.Math.Log10(raw)))
            Dim f As Double = raw / mag
            ' Example: a 40 MHz span gives raw = 5 MHz, mag = 1 MHz and f = 5, which picks a 5 MHz
            ' step. An 11 MHz span gives f = 1.375, which picks a 1 MHz step.
            Dim stp As Double = If(f < 1.5, 1, If(f < 3, 2, If(f < 7, 5, 10))) * mag
            ' The first tick is the first multiple of the step at or above the left edge of the
            ' view.
            Dim v As Double = System.Math.Ceiling(dblMin / stp) * stp
            While v <= dblMax
                Dim x = ToX(v)
                g.DrawLine(Pens.Black, x, rectPlot.Bottom, x, rectPlot.Bottom + 4)
                Dim s As String = (v / 1000000.0).ToString("0.######")
                Dim sz = g.MeasureString(s, sFont)
                g.DrawString(s, sFont, Brushes.Black, x - sz.Width / 2, rectPlot.Bottom + 4)
                v += stp
            End While
            g.DrawString("MHz", sFont, Brushes.Black, rectPlot.Right - g.MeasureString("MHz", sFont).Width, rectPlot.Bottom + 4 + sFont.GetHeight(g) - 1)
        End If
    End Sub

#End Region

#Region "Mouse"

    ''' <summary>The topmost object under a point: a transponder, else an overlap, else a diagram.</summary>
    Public Function HitTest(pt As Point) As fObject
        ' Reading from the end gives the reverse of the drawing order: transponders, then
        ' overlaps, then bands, each later-drawn item before an earlier one.
        For i As Integer = lstHit.Count - 1 To 0 Step -1
            If lstHit(i).Key.Contains(pt) Then Return lstHit(i).Value
        Next
        Return Nothing
    End Function

    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        ' Focus is taken so the control gets the mouse wheel events that drive zooming.
        Focus()
        If e.Button = MouseButtons.Left Then
            ptDown = e.Location
            blnDragged = False
        End If
    End Sub

    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        ' A move of more than 3 px from the press starts a drag. After that, every move pans,
        ' however small.
        If ptDown.HasValue AndAlso AllowPan AndAlso (blnDragged OrElse System.Math.Abs(e.X - ptDown.Value.X) > 3) Then
            ' The view moves with the mouse, so the frequency under it stays put.
            Dim df As Double = (ptDown.Value.X - e.X) / System.Math.Max(1, rectPlot.Width) * (dblMax - dblMin)
            Dim lo As Double = System.Math.Max(0, dblMin + df)
            ' The span is kept, and the left edge is clamped at 0 Hz, so at zero the view stops
            ' instead of shrinking.
            ViewRange = New Frequency(CLng(lo), CLng(lo + dblMax - dblMin))
            ' ptDown moves with the mouse, so each step pans only by the distance since the last
            ' move.
            ptDown = e.Location
            blnDragged = True
            Invalidate()
        End If
    End Sub

    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        ' A left press that turned into a drag does not change the selection when released.
        If e.Button = MouseButtons.Left AndAlso ptDown.HasValue AndAlso Not blnDragged AndAlso AllowSelect Then
            Dim obj = HitTest(e.Location)
            If obj IsNot SelectedObject Then
                SelectedObject = obj
                Invalidate()
                RaiseEvent SelectedObjectChanged(Me, New ctrlFreqPlotViewer.SelectEventArgs(obj))
            End If
        ElseIf e.Button = MouseButtons.Right AndAlso AllowSelect Then
            Dim obj = HitTest(e.Location)
            If obj IsNot SelectedObject Then
                SelectedObject = obj
                Invalidate()
                RaiseEvent SelectedObjectChanged(Me, New ctrlFreqPlotViewer.SelectEventArgs(obj))
            End If
            ' The right-click event is raised even when the selection did not change or nothing
            ' was hit. The point is converted to screen coordinates for a context menu.
            RaiseEvent RightClickObject(Me, New ctrlFreqPlotViewer.RightClickEventArgs(obj, PointToScreen(e.Location)))
        End If
        ' Any button release ends a press, so a later move with no button down does not pan.
        ptDown = Nothing
    End Sub

    Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
        MyBase.OnMouseWheel(e)
        ' 0.8 × 1.25 = 1, so one notch in and one notch out restore the span, apart from rounding
        ' and the clamp at 0 Hz.
        If AllowZoom Then Zoom(If(e.Delta > 0, 0.8, 1.25), e.X)
    End Sub

#End Region

End Class
