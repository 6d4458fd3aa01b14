Public Class ctrlSmoothProgressBar
    Inherits Control

    ''' <summary>
    ''' Ends of the filled segment, in value units; Continuous keeps the start at Minimum, Marquee
    ''' moves both.
    ''' </summary>
    Private valMin As Integer = 0
    Private valMax As Integer = 0
    Private blnMarquee As Boolean = False
    ''' <summary>
    ''' A Windows Forms timer, so Tick runs on the UI thread alongside the property setters.
    ''' </summary>
    WithEvents timer As New Timer
    Public Enum enumProgressStyle As Byte
        Continuous
        Marquee
    End Enum

    ''' <summary>
    ''' In value units, not pixels: the marquee grows until its end reaches this value, then slides.
    ''' </summary>
    Public Property MarqueeSize As Integer = 20

    Private _style As enumProgressStyle
    Public Property Style() As enumProgressStyle
        Get
            Return _style
        End Get
        Set(ByVal value As enumProgressStyle)
            ' Only a change acts; _style starts as Continuous, so assigning Continuous first does
            ' nothing.
            If (Not Me._style = value) Then
                Me._style = value

                Select Case (Me._style)

                    Case enumProgressStyle.Continuous
                        StopMarquee()
                        Invalidate()

                    Case enumProgressStyle.Marquee
                        StartMarquee()
                        Invalidate()

                End Select
            End If
        End Set
    End Property

    Dim barColor As Color = Color.Blue
    Public Property ProgressBarColor() As Color
        Get
            Return barColor
        End Get
        Set(ByVal value As Color)
            barColor = value
            Invalidate()
        End Set
    End Property

    Private _value As Integer
    Public Property Value() As Integer
        Get
            Return _value
        End Get
        Set(ByVal VALUE As Integer)
            _value = value
            ' In Marquee mode this replaces the moving segment, and the next tick continues from
            ' it.
            valMin = min
            valMax = value
            Invalidate()
        End Set
    End Property

    Dim min As Integer = 0
    Public Property Minimum() As Integer
        Get
            Return min
        End Get

        Set(ByVal value As Integer)

            If (value < 0) Then
                min = 0
            Else
                min = value
            End If

            ' Raising Minimum past Maximum moves Maximum up too; neither segment end is left below
            ' Minimum.
            If (value > max) Then
                max = value
            End If

            If (valMin < min) Then
                valMin = min
            End If
            If (valMax < min) Then
                valMax = min
            End If

            Invalidate()

        End Set
    End Property

    Dim max As Integer = 100 'Maximum
    Public Property Maximum() As Integer
        Get
            Return max
        End Get
        Set(ByVal value As Integer)
            ' Lowering Maximum below Minimum drags Minimum down with it.
            If (value < min) Then min = value
            max = value

            If (valMin > max) Then
                valMin = max
            End If

            If (valMax > max) Then
                valMax = max
            End If

            Invalidate()
        End Set
    End Property

    Private _borderstyle As BorderStyle
    Public Property BorderStyle() As BorderStyle
        Get
            Return _borderstyle
        End Get
        Set(ByVal value As BorderStyle)
            _borderstyle = value
            Invalidate()
        End Set
    End Property

#Region "Sub and Functions"
    ''' <summary>
    ''' Repaints only the strip between the old and new end, assuming the start stays put. Example:
    ''' 150 px wide, end moving from 75 to 90 px invalidates X 75, width 15.
    ''' </summary>
    Private Sub UpdateValue(ByVal intVal As Integer)

        'Make a note of the previous ValueMax.
        Dim prevValueMax As Integer = valMax

        'Find out what the percentage done should be... check min and max.
        If intVal < min Then
            valMax = min
        ElseIf intVal > max Then
            valMax = max
        Else
            valMax = intVal
        End If

        'Get the control Rectangles for current and previous ValueMax, using the same ValueMin for both.
        Dim newRec As Rectangle = Me.CalculateRectangle(valMin, valMax)
        Dim prevRec As Rectangle = Me.CalculateRectangle(valMin, prevValueMax)

        'Work out which rectangle is larger - that will be the area of the control that will 
        'need to be updated... store coordinates in upRec;
        Dim upRec As New Rectangle

        If newRec.Width > prevRec.Width Then
            'If current width is greater than the previous, then part of the bar needs adding...
            'Coordinates start from the width of the prevRec.
            upRec.X = prevRec.Size.Width 'Starts from the width of the previous rectangle.
            upRec.Width = newRec.Width - prevRec.Width 'New width, minus the old width.

        Else
            'If the current width is less than the previous, then part of the bar needs removing...
            'Coordinates start from the width of newRec.
            upRec.X = newRec.Size.Width 'Starts from the width of the current rectangle.
            upRec.Width = prevRec.Width - newRec.Width 'Old width, minus new width.

            If (upRec.Width <> 0) Then upRec = upRec 'This doesn't actually do anything!?

        End If
        upRec.Height = Me.Height 'Height of upRec needs to be the same as that of the control.

        Me.Invalidate(upRec) 'Now update the control, but only update the width required for the bar.
    End Sub

    Private Sub UpdateValue(ByVal intMin As Integer, ByVal intMax As Integer)

        'Make a note of the previous Values.
        Dim prevValueMin As Integer = valMin
        Dim prevValueMax As Integer = valMax

        'Find out what the percentage done should be... check min and max.
        If intMin < min Then
            valMin = min
        ElseIf intMin > max Then
            valMin = max
        Else
            valMin = intMin
        End If

        If intMax < min Then
            valMax = min
        ElseIf intMax > max Then
            valMax = max
        Else
            valMax = intMax
        End If

        'Get the control Rectangles for current and previous values
        Dim newRec As Rectangle = Me.CalculateRectangle(valMin, valMax)
        Dim prevRec As Rectangle = Me.CalculateRectangle(prevValueMin, prevValueMax)

        Dim upRec As New Rectangle

        ' Union of the old and new segments, across the full control height.
        upRec.X = Math.Min(prevRec.X, newRec.X)
        Dim intWidth As Integer = Math.Max(prevRec.X + prevRec.Width, newRec.X + newRec.Width)
        upRec.Width = intWidth - upRec.X


        upRec.Height = Me.Height 'Height of upRec needs to be the same as that of the control.

        Me.Invalidate(upRec) 'Now update the control, but only update the width required for the bar.
    End Sub

    Private Function CalculateRectangle(ByVal intMin As Integer, ByVal intMax As Integer) As Rectangle
        'Calculate the percentages of where the start of the bar is,
        'and of where the end of the bar is.
        Dim dblPercentageStart As Double
        Dim dblPercentageEnd As Double

        ' Integer division with / yields a Double fraction of the range. Example: min 0, max 100,
        ' width 150, segment 20..50 gives X 30 and width CInt(75) - 30 = 45.
        If (max = min) Then Return Rectangle.Empty
        dblPercentageStart = (intMin - min) / (max - min)
        dblPercentageEnd = (intMax - min) / (max - min)

        Dim rec As Rectangle = Me.ClientRectangle 'The current client rectangle.
        rec.X = rec.Width * dblPercentageStart 'Set the X coordinate to the same percentage across the control. 
        'Set the width from where X now is, but remember to take away X to compensate for its new position.
        rec.Width = CInt(rec.Width * dblPercentageEnd) - rec.X

        Return rec
    End Function

    Private Sub StartMarquee()
        ' The segment is reset only when the marquee was not already running.
        If (Not Me.blnMarquee) Then
            Me.valMin = min
            Me.valMax = min + MarqueeSize
        End If

        Me.blnMarquee = True
        timer.Interval = 25
        timer.Start()
    End Sub

    Private Sub StopMarquee()
        ' Leaves an empty 0..0 segment, so Continuous draws nothing until Value is set.
        If (Me.blnMarquee) Then
            Me.valMin = 0
            Me.valMax = 0
        End If

        Me.blnMarquee = False
        timer.Stop()
    End Sub

#End Region

#Region "DrawBorder"
    'Draw a border on the control, also seen at runtime.
    Private Sub DrawBorder(ByVal g As Graphics)
        Dim penDark As Pen 'First pen to draw the darker edges.
        Dim penLight As Pen 'Second pen to draw the lighter edges.
        ' Stock pen width is 1, so edges sit at Width - 1 and Height - 1, the last pixels inside
        ' the client area.
        Dim size As Integer = CType(Pens.White.Width, Integer)

        If Me.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D Then
            penDark = New Pen(SystemColors.ControlDark, 1)
            penLight = New Pen(SystemColors.ControlLightLight, 1)
        Else
            ' Stock pens are shared process-wide and must not be disposed.
            penDark = Pens.Black
            penLight = Pens.Black
        End If

        Dim rect As Rectangle = Me.ClientRectangle 'Reserve the ClientRectangle.
        'Top.
        g.DrawLine(penDark, New Point(rect.Left, rect.Top), New Point(rect.Width - size, rect.Top))
        'Left.
        g.DrawLine(penDark, New Point(rect.Left, rect.Top), New Point(rect.Left, rect.Height - size))
        'Bottom.
        g.DrawLine(penLight, New Point(rect.Left, rect.Height - size), New Point(rect.Width - size, rect.Height - size))
        'Right.
        g.DrawLine(penLight, New Point(rect.Width - size, rect.Top), New Point(rect.Width - size, rect.Height - size))

        If Me.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D Then
            penDark.Dispose()
            penLight.Dispose()
        End If
    End Sub
#End Region

#Region "OnResize"
    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        MyBase.OnResize(e)
        Invalidate()
    End Sub
#End Region

#Region "OnPaint"
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Using barBrush As New SolidBrush(barColor)
            Dim rec As Rectangle = CalculateRectangle(valMin, valMax)
            e.Graphics.FillRectangle(barBrush, rec)
        End Using

        If (Not Me.BorderStyle = BorderStyle.None) Then
            Me.DrawBorder(e.Graphics)
        End If
    End Sub
#End Region

#Region "OnTick"
    Private Sub timer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timer.Tick
        ' Invalidate only queues a repaint, so OnPaint draws the segment after the increments
        ' below.
        UpdateValue(valMin, valMax)

        If (valMax < MarqueeSize AndAlso valMax < max) Then
            valMax += 1
        Else
            valMin += 1
            valMax += 1
        End If

        ' Once the start passes Maximum, restart at Minimum one unit wide; until then the end may
        ' run past Maximum, off the right edge.
        If (valMin > max) Then
            valMin = min
            valMax = min + 1
        End If
    End Sub
#End Region

    Public Sub New()
        MyBase.New()

        InitializeComponent()
        ' Double buffering with all painting in WM_PAINT keeps the 25 ms marquee repaints from
        ' flickering.
        Me.SetStyle(ControlStyles.DoubleBuffer Or _
                   ControlStyles.UserPaint Or _
                   ControlStyles.AllPaintingInWmPaint, True)


    End Sub

End Class
