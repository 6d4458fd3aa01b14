''' <summary>
''' Draws a ring-shaped progress indicator: a light gradient track, a blue gradient arc sweeping
''' Value out of Maximum from the top, a centre disc and a centred percentage label. The setters
''' keep Maximum at least 1 and Value at or below Maximum, then call Invalidate so OnPaint redraws.
''' OnPaint builds each frame in an off-screen bitmap and copies it to the control with one
''' DrawImage call.
''' </summary>
Public Class ctrlProgressCircular

    Private _Maximum As Long = 100L
    Private _Value As Long
    Private _Thickness As Integer = 20

    Public Sub New()
        Width = 100
        Height = 100
        ' Overrides the field default of 20, so a new control starts with a 10-pixel ring on a 100
        ' by 100 area.
        Thickness = 10
    End Sub

    Public Property Maximum As Long
        Get
            Return _Maximum
        End Get
        Set
            ' Inside this setter Value is the implicit new value, not the property; raising it to
            ' 1 keeps OnPaint's divisions by _Maximum away from zero.
            If Value < 1 Then Value = 1
            _Maximum = Value
            If _Value > _Maximum Then _Value = _Maximum
            Invalidate()
        End Set
    End Property

    Public Property Value As Long
        Get
            Return _Value
        End Get
        Set
            If Value > _Maximum Then Value = _Maximum
            _Value = Value
            Invalidate()
        End Set
    End Property

    Public Property Thickness As Integer
        Get
            Return _Thickness
        End Get
        Set
            _Thickness = Value
            Invalidate()
        End Set
    End Property

    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Using bmp As New Bitmap(Width, Height)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
                g.Clear(Color.Transparent)

                Using pb1 As New Drawing2D.LinearGradientBrush(ClientRectangle, Color.White, Color.LightGray, Drawing2D.LinearGradientMode.Vertical)
                    Using pen1 As New Pen(pb1, Thickness)
                        ' The pen stroke is centred on the arc path, so insetting by half the
                        ' thickness keeps it inside: width 100 and thickness 10 give a path box of
                        ' 5,5,89,89.
                        g.DrawArc(pen1, CInt(Thickness / 2), CInt(Thickness / 2), Width - Thickness - 1, Height - Thickness - 1, 0, 360)
                    End Using
                End Using

                Using pb2 As New Drawing2D.LinearGradientBrush(ClientRectangle, Color.Blue, Color.FromArgb(30, 22, 86), Drawing2D.LinearGradientMode.Vertical)
                    Using pen2 As New Pen(pb2, Thickness)
                        pen2.StartCap = Drawing2D.LineCap.Flat
                        pen2.EndCap = Drawing2D.LineCap.Flat
                        ' Sweep runs clockwise from the top (-90 degrees): Maximum 100 and Value
                        ' 25 give 360 / 100 * 25 = 90 degrees, a quarter ring.
                        g.DrawArc(pen2, CInt(Thickness / 2), CInt(Thickness / 2), Width - Thickness - 1, Height - Thickness - 1, -90, CInt(360 / _Maximum * _Value))
                    End Using
                End Using

                Using pb3 As New Drawing2D.LinearGradientBrush(ClientRectangle, Color.LightGray, Color.White, Drawing2D.LinearGradientMode.Vertical)
                    ' Fills the hole inside the ring, whose inner edge lies one thickness from the
                    ' border.
                    g.FillEllipse(pb3, Thickness, Thickness, Width - Thickness * 2 - 1, Height - Thickness * 2 - 1)
                End Using

                ' Same ratio as a percentage, stored in the control's Text: Maximum 200 and Value
                ' 50 give 25%.
                Text = CInt(100 / _Maximum * _Value) & "%"
                Dim textSize As SizeF = g.MeasureString(Text, Font)
                Dim textLocation As New PointF(Width \ 2 - textSize.Width / 2, Height \ 2 - textSize.Height / 2)
                Dim textValueSize As SizeF = g.MeasureString(CStr(CInt(100 / _Maximum * _Value)), Font)
                Using sb As New SolidBrush(Color.FromArgb(30, 22, 86))
                    g.DrawString(Text, Font, sb, textLocation)
                End Using

                g.DrawEllipse(Pens.Black, 0, 0, Width - 1, Height - 1)
                g.DrawEllipse(Pens.Black, Thickness, Thickness, Width - Thickness * 2 - 1, Height - Thickness * 2 - 1)

                e.Graphics.DrawImage(bmp, 0, 0)
            End Using
        End Using
    End Sub
End Class
