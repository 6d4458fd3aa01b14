' Animates a busy spinner of tick marks (spokes) around the control's centre.
' CalculateSpokesPoints builds spoke endpoints relative to the origin from the current size and
' Rotation, and sets the pen width and the alpha step per spoke; it reruns on resize and when
' Rotation changes. While ProgressStart has the timer enabled, each tick moves AngleStart by one
' spoke's angle and invalidates. OnPaint then moves the origin to the centre, rotates by
' AngleStart and draws the spokes from opaque to faint.
Imports System.ComponentModel

Public Class ctrlProgressCircularMarquee

    Private Const DEFAULT_INTERVAL As Integer = 60
    Private Const MINIMUM_INNER_RADIUS As Integer = 4
    Private Const MINIMUM_OUTER_RADIUS As Integer = 8
    Private Const DEFAULT_TICK_WIDTH As Integer = 2
    Private ReadOnly DEFAULT_TICK_COLOR As Color = Color.FromArgb(58, 58, 58)
    Private ReadOnly MINIMUM_CONTROL_SIZE As New Size(20, 20)
    Private Const MINIMUM_PEN_WIDTH As Integer = 2
    ''' <summary>
    ''' Radius fractions of the smaller side; 0.3125 keeps the outer tips well inside the half-side
    ''' distance to the edge.
    ''' </summary>
    Private Const INNER_RADIUS_FACTOR As Double = 0.175F
    Private Const OUTER_RADIUS_FACTOR As Double = 0.3125

    Public Enum Direction As Byte
        ''' <summary>
        ''' Draw tick marks starting from start angle in clockwise direction
        ''' </summary>
        Clockwise

        ''' <summary>
        ''' Draw tick marks starting from start angle in anti-clockwise direction
        ''' </summary>
        AntiClockwise
    End Enum

    Private Structure Spoke
        Public ptStart, ptEnd As PointF
        Public Sub New(ByVal _ptStart As PointF, ByVal _ptEnd As PointF)
            ptStart = _ptStart
            ptEnd = _ptEnd
        End Sub
    End Structure

    Private pen As Pen = Nothing
    Private centrePt As New PointF
    Private WithEvents timer As Timer = Nothing
    Private spokes As List(Of Spoke)
    Private alphaLowerLimit As Integer = 0
    Private angleIncrement As Double
    Private alphaChange As Integer
    Private innerRadius As Integer
    Private outerRadius As Integer
    Private spokesCount As Integer

    Private _interval As Integer = DEFAULT_INTERVAL
    Public Property Interval As Integer
        Get
            Return _interval
        End Get
        Set(value As Integer)
            ' Non-positive values fall back to 60 ms; a new interval reaches the timer only at the
            ' next ProgressStart.
            If value > 0 Then
                _interval = value
            Else
                _interval = DEFAULT_INTERVAL
            End If
        End Set
    End Property

    Private _tickColor As Color = DEFAULT_TICK_COLOR
    Public Property TickColor As Color
        Get
            Return _tickColor
        End Get
        Set(value As Color)
            ' No Invalidate here; OnPaint reads TickColor for every spoke, so the new colour shows
            ' at the next repaint.
            _tickColor = value
        End Set
    End Property

    Private _rotation As Direction = Direction.Clockwise
    Public Property Rotation As Direction
        Get
            Return _rotation
        End Get
        Set(value As Direction)
            _rotation = value
            ' Spoke layout order depends on the direction, so the points are rebuilt.
            CalculateSpokesPoints()
        End Set
    End Property

    Private _angleStart As Double = 270
    ''' <summary>
    ''' Degree from which to start drawing from. Default is 270
    ''' </summary>
    ''' <returns></returns>
    Public Property AngleStart As Double
        Get
            Return _angleStart
        End Get
        Set(value As Double)
            _angleStart = value
        End Set
    End Property

    Private counter As Integer = 0

    Private Sub timer_Tick(sender As Object, e As EventArgs) Handles timer.Tick
        Select Case Rotation
            Case Direction.Clockwise
                ' With 12 spokes the step is 30 degrees, so each tick shifts the pattern by
                ' exactly one spoke; reaching 360 resets to 0, the same orientation.
                AngleStart += angleIncrement
                If AngleStart >= 360 Then
                    AngleStart = 0
                End If
            Case Direction.AntiClockwise
                AngleStart -= angleIncrement
                ' The anticlockwise side wraps at -360 back to 0 in the same way.
                If AngleStart <= -360 Then
                    AngleStart = 0
                End If
        End Select

        Me.Invalidate()

    End Sub

    Public Sub New()
        Me.DoubleBuffered = True

        InitializeComponent()

        Me.BackColor = Color.Transparent
        Me.MinimumSize = MINIMUM_CONTROL_SIZE

        '1 -> almost level with background colour 
        '255 -> most intense color
        '15 is default
        alphaLowerLimit = 15

        '12 is default
        spokesCount = 12

        'pen for drawing
        pen = New Pen(TickColor, MINIMUM_PEN_WIDTH)
        pen.EndCap = System.Drawing.Drawing2D.LineCap.Round
        pen.StartCap = System.Drawing.Drawing2D.LineCap.Round

        ' Must run after the pen exists, because it sets pen.Width from the control size.
        CalculateSpokesPoints()

        timer = New Timer
        timer.Interval = _interval
    End Sub

    Private Sub ctrlProgressCircularMarquee_Disposed(sender As Object, e As EventArgs) Handles MyBase.Disposed
        If timer IsNot Nothing Then
            timer.Dispose()
        End If
    End Sub

    Public Sub ProgressStart()
        If timer IsNot Nothing Then
            timer.Interval = _interval
            timer.Enabled = True
        End If
    End Sub

    Public Sub ProgressStop()
        If timer IsNot Nothing Then
            timer.Enabled = False
        End If
    End Sub

    Private Sub CalculateSpokesPoints()
        spokes = New List(Of Spoke)

        ' Defaults: 12 spokes give 30 degrees each, and CInt((255 - 15) / 12) = 20 alpha per
        ' spoke.
        angleIncrement = 360 / spokesCount
        alphaChange = CInt((255 - alphaLowerLimit) / spokesCount)

        Dim minSize As Integer = Math.Min(Me.Width, Me.Height)
        ' Spoke points are relative to the origin; OnPaint translates to this centre before
        ' drawing.
        centrePt = New PointF(Me.Width / 2, Me.Height / 2)

        ' Pen width and radii follow the smaller side. A side of 80 gives pen 5, inner radius 14 and outer
        ' radius 25.
        pen.Width = Math.Max(CInt(minSize / 15), MINIMUM_PEN_WIDTH)

        innerRadius = Math.Max(CInt(minSize * INNER_RADIUS_FACTOR), MINIMUM_INNER_RADIUS)
        outerRadius = Math.Max(CInt(minSize * OUTER_RADIUS_FACTOR), MINIMUM_OUTER_RADIUS)

        Dim angle As Double = 0

        For i As Integer = 0 To spokesCount - 1
            'calculating inner point of a tick mark
            Dim p1 As New PointF(innerRadius * Math.Cos(DegToRad(angle)), innerRadius * Math.Sin(DegToRad(angle)))

            'calculating outer point of a tick mark
            Dim p2 As New PointF(outerRadius * Math.Cos(DegToRad(angle)), outerRadius * Math.Sin(DegToRad(angle)))

            spokes.Add(New Spoke(p1, p2))

            ' Clockwise lays the spokes out at 0, -30, -60 degrees and so on, against the screen
            ' rotation, so fainter spokes trail behind the brightest one as AngleStart increases;
            ' anticlockwise mirrors this.
            If Rotation = Direction.Clockwise Then
                angle -= angleIncrement
            Else
                angle += angleIncrement
            End If
        Next

    End Sub

    Private Function DegToRad(ByVal angle As Double) As Double
        Return angle * (Math.PI / 180)
    End Function

    ''' <summary>
    ''' Radii, pen width and centre all follow the size, so they are recomputed before the base
    ''' raises the event.
    ''' </summary>
    Protected Overrides Sub OnClientSizeChanged(e As EventArgs)
        CalculateSpokesPoints()

        MyBase.OnClientSizeChanged(e)
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        e.Graphics.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.HighQuality


        ' Both steps are prepended, so each point is first rotated by AngleStart about the origin
        ' and then moved to the centre.
        e.Graphics.TranslateTransform(centrePt.X, centrePt.Y, System.Drawing.Drawing2D.MatrixOrder.Prepend)
        e.Graphics.RotateTransform(CSng(AngleStart), Drawing2D.MatrixOrder.Prepend)

        ' Spoke 0 is fully opaque and each later one is alphaChange fainter: with the defaults
        ' 255, 235 and so on down to 35.
        Dim alpha As Integer = 255
        For i As Integer = 0 To spokesCount - 1
            pen.Color = Color.FromArgb(alpha, TickColor)

            e.Graphics.DrawLine(pen, spokes(i).ptStart, spokes(i).ptEnd)

            alpha -= alphaChange
            ' Below the floor the fade restarts near opaque; with the defaults the last alpha
            ' computed is 15, so this branch is not reached.
            If alpha < alphaLowerLimit Then
                alpha = 255 - alphaChange
            End If
        Next

        'undoing the current transform
        e.Graphics.TranslateTransform(-centrePt.X, -centrePt.Y, System.Drawing.Drawing2D.MatrixOrder.Append)
        ' The inverse translation and then the inverse rotation are appended, reversing the order
        ' in which the two prepended steps act on each point.
        e.Graphics.RotateTransform(-CSng(AngleStart), Drawing2D.MatrixOrder.Append)

        MyBase.OnPaint(e)
    End Sub

    ''' <summary>
    ''' Repeats OnPaint's spoke drawing on a supplied Graphics object, without calling the base
    ''' paint.
    ''' </summary>
    Private Sub Draw(g As Graphics)
        g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
        g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality


        g.TranslateTransform(centrePt.X, centrePt.Y, System.Drawing.Drawing2D.MatrixOrder.Prepend)
        g.RotateTransform(CSng(AngleStart), Drawing2D.MatrixOrder.Prepend)

        Dim alpha As Integer = 255
        For i As Integer = 0 To spokesCount - 1
            pen.Color = Color.FromArgb(alpha, TickColor)

            g.DrawLine(pen, spokes(i).ptStart, spokes(i).ptEnd)

            alpha -= alphaChange
            If alpha < alphaLowerLimit Then
                alpha = 255 - alphaChange
            End If
        Next

        'undoing the current transform
        g.RotateTransform(-CSng(AngleStart), Drawing2D.MatrixOrder.Append)
        g.TranslateTransform(-centrePt.X, -centrePt.Y, System.Drawing.Drawing2D.MatrixOrder.Append)
    End Sub

End Class
