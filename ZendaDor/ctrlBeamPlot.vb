Imports System.Drawing.Drawing2D

''' <summary>
''' Imported by the TLE analysis form beside ctrlBeamPlot; the plot's enums are nested in the control.
''' </summary>
Public Module ctrlBeamPlotEnums
End Module

''' <summary>
''' Map plot: projects the world map, latitude/longitude lines and the pObjects it is given through
''' a CoordinateSystem chosen by ProjectionType. Geographic points are PointF(longitude, latitude)
''' in radians; ViewPosition and MasterViewPosition are (longitude, latitude) in degrees. viewPort
''' is the visible part of the projected plane, Y being its top edge with y growing upward.
''' The wheel zooms, a drag pans, a click selects (a vertex or a segment of a line too), an editable
''' point or vertex is dragged, and CreatePoint/CreateLine place new objects by clicking.
''' </summary>
Public Class ctrlBeamPlot
    Inherits UserControl

#Region "Plot Objects"

    ''' <summary>
    ''' UpdateProjection maps each value to a CoordinateSystem. typGeneralPerspective is also the
    ''' default case.
    ''' </summary>
    Public Enum enumProjectionType
        typGeneralPerspective
        typEquidistanstCylindrical
        typMercator
        typCylindicalEqualArea
        typOrthographic
        typEquidistantConic
        typHodocentric
    End Enum

    ''' <summary>
    ''' Base of everything drawn. Data is the host's object and Parent its owner (an
    ''' ctrlBeamViewer.IBeamViewer), both handed back in the events.
    ''' </summary>
    Public MustInherit Class pObject
        ''' <summary>
        ''' SelectObjectByData matches Data with Object.Equals and Parent by reference.
        ''' </summary>
        Public Data As Object
        Public Parent As Object
        ''' <summary>
        ''' Editable allows dragging, vertex deletion, segment splitting and the vertex boxes.
        ''' Deleteable governs removing the whole object with DeleteSelectedItem.
        ''' </summary>
        Public Editable As Boolean = True
        Public Deleteable As Boolean = True
        ''' <summary>
        ''' The pen may be Nothing, and drawing then uses Pens.Black.
        ''' </summary>
        Public pen As Pen

        Protected Sub New(ByVal _pen As Pen, ByVal _data As Object, ByVal _parent As Object)
            pen = _pen
            Data = _data
            Parent = _parent
        End Sub
    End Class

    Public Class pPoint
        Inherits pObject
        Public Enum enumPoint
            Point
            Rectangle
            Cross
            CrossCircle
            typDiamond
        End Enum
        ''' <summary>
        ''' pt is (longitude, latitude) in radians. PlaceCreating overwrites it when the point is
        ''' placed by a click.
        ''' </summary>
        Public pt As PointF
        Public style As enumPoint
        ''' <summary>
        ''' When set, image is drawn centred on the point in place of the marker. selectedImage
        ''' replaces it while the point is selected.
        ''' </summary>
        Public image As Image
        Public selectedImage As Image

        Public Sub New(ByVal _pen As Pen, ByVal _style As enumPoint, ByVal _pt As PointF, ByVal _data As Object, ByVal _parent As Object)
            MyBase.New(_pen, _data, _parent)
            style = _style
            pt = _pt
        End Sub
    End Class

    Public Class pLine
        Inherits pObject
        ''' <summary>
        ''' Vertices are in radians. Selection, dragging and deletion find a vertex by its value, so
        ''' equal vertices act as the first one.
        ''' </summary>
        Public pts As List(Of PointF)

        Public Sub New(ByVal _pen As Pen, ByVal _pts As List(Of PointF), ByVal _data As Object, ByVal _parent As Object)
            MyBase.New(_pen, _data, _parent)
            pts = If(_pts, New List(Of PointF))
        End Sub
    End Class

    Public Class pLineSet
        Inherits pObject
        ''' <summary>
        ''' A line set is hit and selected as a whole, with no vertex or segment selection.
        ''' </summary>
        Public lines As List(Of List(Of PointF))

        Public Sub New(ByVal _pen As Pen, ByVal _lines As List(Of List(Of PointF)), ByVal _data As Object, ByVal _parent As Object)
            MyBase.New(_pen, _data, _parent)
            lines = If(_lines, New List(Of List(Of PointF)))
        End Sub
    End Class

    ''' <summary>A group of points drawn together; a click selects the single point hit.</summary>
    Public Class pPointSet
        Inherits pObject
        Public points As List(Of pPoint)

        Public Sub New(ByVal _points As List(Of pPoint), ByVal _data As Object, ByVal _parent As Object)
            ' The set has no pen of its own, so each point is drawn with its own pen.
            MyBase.New(Nothing, _data, _parent)
            points = If(_points, New List(Of pPoint))
        End Sub
    End Class

    Public Class pLegend
        Public Enum enumLegend
            typPattern
            Point
            PointCross
            Grid
        End Enum
        Public color As Color
        Public name As String
        Public style As enumLegend
        ''' <summary>
        ''' When an image is given, DrawLegend draws it in place of the style symbol.
        ''' </summary>
        Public image As Image

        Public Sub New(ByVal _color As Color, ByVal _name As String, ByVal _style As enumLegend)
            color = _color
            name = _name
            style = _style
        End Sub

        Public Sub New(ByVal _color As Color, ByVal _name As String, ByVal _image As Image)
            color = _color
            name = _name
            image = _image
        End Sub
    End Class

    ''' <summary>Scale data handed on by the viewer's data sources (none gives one yet).</summary>
    Public Class pScale
    End Class

    Public Class pObjectEventArgs
        Inherits EventArgs
        Public Property obj As pObject
        Public Sub New(ByVal _obj As pObject)
            obj = _obj
        End Sub
    End Class

    Public Class PointEventArgs
        Inherits EventArgs
        Public Property pt As PointF?
        Public Sub New(ByVal _pt As PointF?)
            pt = _pt
        End Sub
    End Class

    ''' <summary>A line segment from Location to Location + Size, in radians.</summary>
    Public Class RectangleEventArgs
        Inherits EventArgs
        Public Property rect As RectangleF?
        Public Sub New(ByVal _rect As RectangleF?)
            rect = _rect
        End Sub
    End Class

#End Region

#Region "Properties and Events"

    ''' <summary>
    ''' ObjectChanged follows a finished drag, a vertex deletion or a segment split. ObjectAdded
    ''' follows a placed point or a finished line. ObjectRemoved follows RemoveItem.
    ''' </summary>
    Public Event ObjectChanged As EventHandler(Of pObjectEventArgs)
    Public Event ObjectAdded As EventHandler(Of pObjectEventArgs)
    Public Event ObjectRemoved As EventHandler(Of pObjectEventArgs)
    ''' <summary>
    ''' Only ChangeSelection raises the three selection events, and each one fires only when its
    ''' part actually changed.
    ''' </summary>
    Public Event SelectedObjectChanged As EventHandler(Of pObjectEventArgs)
    Public Event SelectedObjectDoubleClicked As EventHandler(Of pObjectEventArgs)
    Public Event FinishedEditingLine As EventHandler(Of pObjectEventArgs)
    Public Event SelectedLineSegmentChanged As EventHandler(Of RectangleEventArgs)
    Public Event SelectedPointChanged As EventHandler(Of PointEventArgs)

    Public Property AllowMoveViewPosition As Boolean = True
    Public Property AllowPan As Boolean = True
    Public Property AllowSelect As Boolean = True
    Public Property AllowZoom As Boolean = True
    Public Property AntiAlias As Boolean = True
    Public Property HighQuality As Boolean = True
    ''' <summary>
    ''' Both spacings are in radians: π/9 is a grid every 20°, and zero or less hides that family of
    ''' lines.
    ''' </summary>
    Public Property LAT_SPACING As Double = Math.PI / 9
    Public Property LONG_SPACING As Double = Math.PI / 9
    Public Property legendFont As Font
    Public Property scaleFont As Font
    Public Property PlotBackColor As Color = Color.White
    Public Property SHOW_DATA As Boolean = True
    Public Property SHOW_LAT_LONG As Boolean = True
    Public Property SHOW_LEGEND As Boolean = True
    Public Property SHOW_SCALE As Boolean = True
    Public Property SHOW_WORLD_MAP As Boolean = True

    ''' <summary>Set in code: no selection event is raised (those follow user actions).</summary>
    Public Property SelectedObject As pObject
    ''' <summary>
    ''' SelectedPoint is a vertex of the selected line. SelectedLineSegment stores the segment as
    ''' start point plus (end − start).
    ''' </summary>
    Public Property SelectedPoint As PointF?
    Public Property SelectedLineSegment As RectangleF?

    ''' <summary>Outlines (radians) drawn under everything when SHOW_WORLD_MAP is set.</summary>
    Public WORLD_MAP As List(Of List(Of PointF))
    ''' <summary>
    ''' Clear(True) resets ScaleData, and nothing in this control reads it.
    ''' </summary>
    Public ScaleData As pScale
    ''' <summary>The view position ResetView returns to (degrees).</summary>
    Public Property MasterViewPosition As PointF

    ''' <summary>While set, a left drag pans whatever is under the mouse.</summary>
    Public blnForcePan As Boolean = False
    ''' <summary>While set, a left click moves the view position to the clicked point.</summary>
    Public blnForceMovePosition As Boolean = False

    ''' <summary>
    ''' Objects are drawn in list order and hit-tested in reverse, so the topmost drawn object wins
    ''' a click.
    ''' </summary>
    Private lstObjects As New List(Of pObject)
    Private lstLegend As New List(Of pLegend)
    ''' <summary>
    ''' proj is rebuilt by UpdateProjection whenever the projection type or view position changes.
    ''' Every conversion goes through it.
    ''' </summary>
    Private proj As CoordinateSystem
    Private _ProjectionType As enumProjectionType = enumProjectionType.typGeneralPerspective
    Private _ViewPosition As PointF
    Private _viewPort As RectangleF
    ''' <summary>The point or line being placed by CreatePoint or CreateLine.</summary>
    Private objCreating As pObject

    Private Enum enumDrag
        None
        Pan
        MoveObject
    End Enum
    ''' <summary>
    ''' The drag mode is decided in OnMouseDown, used by OnMouseMove and reset in OnMouseUp.
    ''' </summary>
    Private drag As enumDrag = enumDrag.None
    Private ptMouseDown As Point
    ''' <summary>
    ''' The viewport at mouse down lets panning offset from the start position rather than add up
    ''' per move.
    ''' </summary>
    Private vpMouseDown As RectangleF
    ''' <summary>
    ''' blnMoved becomes true after more than 2 pixels of travel. Until then a release counts as a
    ''' click for placing or moving the view position.
    ''' </summary>
    Private blnMoved As Boolean

    Public Sub New()
        MyBase.New()
        Me.DoubleBuffered = True
        Me.ResizeRedraw = True
        Me.SetStyle(ControlStyles.Selectable, True)
        ' The projection must exist before FullView, which reads proj.MaxViewPort.
        UpdateProjection()
        _viewPort = FullView()
    End Sub

    Public Property ProjectionType As enumProjectionType
        Get
            Return _ProjectionType
        End Get
        Set(ByVal value As enumProjectionType)
            _ProjectionType = value
            UpdateProjection()
            ' The viewport is reset because each projection's plane has different extents.
            _viewPort = FullView()
            Invalidate()
        End Set
    End Property

    ''' <summary>Origin of the projection (degrees).</summary>
    Public Property ViewPosition As PointF
        Get
            Return _ViewPosition
        End Get
        Set(ByVal value As PointF)
            ' Only the projection is rebuilt here; the current zoom rectangle stays as it is.
            _ViewPosition = value
            UpdateProjection()
            Invalidate()
        End Set
    End Property

    Public Property viewPort As RectangleF
        Get
            Return _viewPort
        End Get
        Set(ByVal value As RectangleF)
            _viewPort = value
            Invalidate()
        End Set
    End Property

    Public ReadOnly Property blnCreatingLine As Boolean
        Get
            Return TypeOf objCreating Is pLine
        End Get
    End Property

    Private Sub UpdateProjection()
        ' Degrees are converted to radians, so 90° becomes π/2.
        Dim lng As Single = CSng(_ViewPosition.X * Math.PI / 180)
        Dim lat As Single = CSng(_ViewPosition.Y * Math.PI / 180)
        Select Case _ProjectionType
            ' The cylindrical projections and Mercator take only the longitude. Latitude is either
            ' fixed at 0 or not passed.
            Case enumProjectionType.typEquidistanstCylindrical : proj = New EquidistanstCylindrical(lng, 0)
            Case enumProjectionType.typMercator : proj = New Mercator(lng)
            Case enumProjectionType.typCylindicalEqualArea : proj = New CylindicalEqualArea(lng, 0)
            Case enumProjectionType.typOrthographic : proj = New OrthographicProjection(lng, lat)
            Case enumProjectionType.typEquidistantConic : proj = New EquidistantConic(lng, lat)
            Case enumProjectionType.typHodocentric : proj = New Hodocentric(lng)
            Case Else : proj = New GeneralPerspective(lng, lat)
        End Select
    End Sub

    ''' <summary>The projection's whole map with a 3% margin.</summary>
    Private Function FullView() As RectangleF
        Dim r As RectangleF = proj.MaxViewPort
        Dim dx As Single = r.Width * 0.03F, dy As Single = r.Height * 0.03F
        ' Y is the top edge, so adding dy lifts the top. For example, X -5, Y 3, W 10, H 6 give
        ' -5.3, 3.18, 10.6, 6.36.
        Return New RectangleF(r.X - dx, r.Y + dy, r.Width + 2 * dx, r.Height + 2 * dy)
    End Function

#End Region

#Region "Data"

    ''' <summary>Removes the objects and legends. blnAll also ends any point or line being placed.</summary>
    Public Sub Clear(ByVal blnAll As Boolean)
        lstObjects.Clear()
        lstLegend.Clear()
        ' Ending the creation here first means the selection check below then clears the selection
        ' as well.
        If blnAll Then
            objCreating = Nothing
            Me.Cursor = Cursors.Default
            ScaleData = Nothing
        End If
        ' A line being created keeps the selection.
        If Not blnCreatingLine Then
            SelectedObject = Nothing
            SelectedPoint = Nothing
            SelectedLineSegment = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Nothing lists and Nothing entries are skipped. No repaint happens here, so the caller
    ''' invalidates.
    ''' </summary>
    Public Sub AddData(ByVal lst As List(Of pObject))
        If lst Is Nothing Then Exit Sub
        For Each obj In lst
            If obj IsNot Nothing Then lstObjects.Add(obj)
        Next
    End Sub

    Public Sub AddLegend(ByVal obj As pLegend)
        If obj IsNot Nothing Then lstLegend.Add(obj)
    End Sub

    ''' <summary>The ground seen from a GSO satellite at orbPos (degrees) above elev (degrees).</summary>
    Public Function ElevationContourToPlot(ByVal idwm As ITUAPI.IDWM, ByVal orbPos As Single, ByVal elev As Single, ByVal pen As Pen) As pObject
        ' The orbital position goes to the contour call in radians, while elev is passed on
        ' unchanged.
        Dim pts As List(Of PointF) = idwm.SpaceElevationContour(CSng(orbPos * Math.PI / 180), elev, 0.0F)
        ' The contour is fixed: it cannot be dragged or deleted. With Data Nothing,
        ' SelectObjectByData cannot select it.
        Return New pLine(pen, pts, Nothing, Nothing) With {.Editable = False, .Deleteable = False}
    End Function

    ''' <summary>
    ''' Selects the object (or the point of a point set) holding data and owned by owner, with its
    ''' vertex pt and segment line when it still has them. Nothing clears the selection.
    ''' </summary>
    Public Sub SelectObjectByData(ByVal data As Object, ByVal owner As Object, ByVal pt As PointF?, ByVal line As RectangleF?)
        ' The selection is set directly, so no selection event fires, as for any setting in code.
        SelectedObject = Nothing
        SelectedPoint = Nothing
        SelectedLineSegment = Nothing
        If data Is Nothing Then Exit Sub
        For Each obj In AllObjects()
            ' The first object whose Parent is the same instance and whose Data is equal is
            ' selected.
            If obj.Parent Is owner AndAlso Object.Equals(obj.Data, data) Then
                SelectedObject = obj
                If TypeOf obj Is pLine Then
                    Dim pts = DirectCast(obj, pLine).pts
                    ' A vertex or segment is kept only if the line still holds it exactly, since
                    ' the line may have changed since it was recorded.
                    If pt.HasValue AndAlso pts.Contains(pt.Value) Then SelectedPoint = pt
                    If line.HasValue AndAlso SegmentIndex(pts, line.Value) >= 0 Then SelectedLineSegment = line
                End If
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>The objects with the points of each point set in place of the set.</summary>
    Private Iterator Function AllObjects() As IEnumerable(Of pObject)
        For Each obj In lstObjects
            If TypeOf obj Is pPointSet Then
                For Each p In DirectCast(obj, pPointSet).points
                    Yield p
                Next
            Else
                Yield obj
            End If
        Next
    End Function

    ''' <summary>Removes obj from the plot and raises ObjectRemoved.</summary>
    Public Sub RemoveItem(ByVal obj As pObject)
        If obj Is Nothing Then Exit Sub
        ' A point that is not in the top-level list is looked for inside each point set.
        If Not lstObjects.Remove(obj) Then
            For Each ps In lstObjects.OfType(Of pPointSet)()
                If ps.points.Remove(TryCast(obj, pPoint)) Then Exit For
            Next
        End If
        ' ChangeSelection raises its events before ObjectRemoved, so handlers see the selection
        ' already cleared.
        If SelectedObject Is obj Then ChangeSelection(Nothing, Nothing, Nothing)
        RaiseEvent ObjectRemoved(Me, New pObjectEventArgs(obj))
        Invalidate()
    End Sub

    ''' <summary>Removes the selected vertex of an editable line (keeping two), else the selected object if it may be deleted.</summary>
    Public Sub DeleteSelectedItem()
        Dim obj = SelectedObject
        If obj Is Nothing Then Exit Sub
        If SelectedPoint.HasValue AndAlso obj.Editable AndAlso TypeOf obj Is pLine Then
            Dim l As pLine = DirectCast(obj, pLine)
            ' A line keeps at least two vertices. On a two-vertex line the delete does nothing,
            ' and the line itself is not removed either.
            If l.pts.Count > 2 AndAlso l.pts.Remove(SelectedPoint.Value) Then
                ChangeSelection(obj, Nothing, Nothing)
                RaiseEvent ObjectChanged(Me, New pObjectEventArgs(obj))
                Invalidate()
            End If
        ElseIf obj.Deleteable Then
            RemoveItem(obj)
        End If
    End Sub

    ''' <summary>Inserts a vertex in the middle of the selected segment of an editable line.</summary>
    Public Sub SplitLineSegment()
        Dim l As pLine = TryCast(SelectedObject, pLine)
        If l Is Nothing OrElse Not l.Editable OrElse Not SelectedLineSegment.HasValue Then Exit Sub
        Dim i As Integer = SegmentIndex(l.pts, SelectedLineSegment.Value)
        If i < 0 Then Exit Sub
        ' SegmentIndex returns at most Count − 2, so i + 1 is a valid index.
        Dim a As PointF = l.pts(i), b As PointF = l.pts(i + 1)
        ' The midpoint averages longitude and latitude: (0, 0) and (0.2, 0.1) give (0.1, 0.05).
        Dim mid As New PointF((a.X + b.X) / 2, (a.Y + b.Y) / 2)
        l.pts.Insert(i + 1, mid)
        ' The new vertex becomes the selected point so it can be dragged at once.
        ChangeSelection(l, mid, Nothing)
        RaiseEvent ObjectChanged(Me, New pObjectEventArgs(l))
        Invalidate()
    End Sub

    ''' <summary>The next left click places obj (its pt is set there) and raises ObjectAdded.</summary>
    Public Sub CreatePoint(ByVal obj As pPoint)
        ' The point joins the plot only when clicked. Focus lets Escape reach OnKeyDown to cancel.
        objCreating = obj
        Me.Cursor = Cursors.Cross
        Focus()
    End Sub

    ''' <summary>Each left click adds a vertex to obj until FinishEditingLine (or a double click).</summary>
    Public Sub CreateLine(ByVal obj As pLine)
        objCreating = obj
        Me.Cursor = Cursors.Cross
        ' The line is selected while it is built, so it draws with the selection halo and
        ' Clear(False) keeps it.
        ChangeSelection(obj, Nothing, Nothing)
        Focus()
    End Sub

    ''' <summary>Ends the line being created: with two points or more it is added (ObjectAdded), then FinishedEditingLine.</summary>
    Public Sub FinishEditingLine()
        Dim l As pLine = TryCast(objCreating, pLine)
        If l Is Nothing Then Exit Sub
        objCreating = Nothing
        Me.Cursor = Cursors.Default
        ' A line of fewer than two vertices is dropped, but FinishedEditingLine is raised in both
        ' cases.
        If l.pts.Count > 1 Then
            lstObjects.Add(l)
            ChangeSelection(l, Nothing, Nothing)
            RaiseEvent ObjectAdded(Me, New pObjectEventArgs(l))
        Else
            ChangeSelection(Nothing, Nothing, Nothing)
        End If
        RaiseEvent FinishedEditingLine(Me, New pObjectEventArgs(l))
        Invalidate()
    End Sub

    Private Shared Function SegmentIndex(ByVal pts As List(Of PointF), ByVal seg As RectangleF) As Integer
        For i As Integer = 0 To pts.Count - 2
            ' Matching is by exact equality of the start point and the end − start size.
            If pts(i) = seg.Location AndAlso SegmentOf(pts(i), pts(i + 1)) = seg Then Return i
        Next
        Return -1
    End Function

    Private Shared Function SegmentOf(ByVal a As PointF, ByVal b As PointF) As RectangleF
        ' Size holds the offset to the end point and may be negative.
        Return New RectangleF(a.X, a.Y, b.X - a.X, b.Y - a.Y)
    End Function

#End Region

#Region "View"

    Public Sub ResetView()
        ' The field is set without the property so the projection is rebuilt before FullView reads
        ' it. The single Invalidate below covers both.
        _ViewPosition = MasterViewPosition
        UpdateProjection()
        _viewPort = FullView()
        Invalidate()
    End Sub

    Public Sub Zoom(ByVal blnIn As Boolean)
        ' The zoom is centred on the control's middle. A factor below 1 shrinks the viewport and
        ' so enlarges the map.
        ZoomAt(New Point(ClientSize.Width \ 2, ClientSize.Height \ 2), If(blnIn, 1 / 1.5F, 1.5F))
    End Sub

    ''' <summary>Scales the viewport by factor keeping the projected point under pt in place.</summary>
    Private Sub ZoomAt(ByVal pt As Point, ByVal factor As Single)
        Dim p As PointF = ScreenToProjected(pt, ClientSize)
        Dim vp As RectangleF = _viewPort
        ' The distance from p to each edge is scaled. For example, X 0, W 10, p.X 4 and factor 0.5
        ' give X 2, W 5, so p stays 40 % across.
        vp.X = p.X - (p.X - vp.X) * factor
        ' The sign is reversed because Y is the top edge and projected y grows upward.
        vp.Y = p.Y + (vp.Y - p.Y) * factor
        vp.Width *= factor
        vp.Height *= factor
        ' The assignment goes through the property so the plot repaints.
        viewPort = vp
    End Sub

    ''' <summary>Pixels per projected unit for a drawing of size sz.</summary>
    Private Function PlotScale(ByVal sz As Size) As Single
        ' A scale of 1 avoids dividing by zero for an empty viewport or drawing size.
        If _viewPort.Width <= 0 OrElse _viewPort.Height <= 0 OrElse sz.Width <= 0 OrElse sz.Height <= 0 Then Return 1
        ' The smaller ratio keeps the whole viewport visible at equal X and Y scale. The extra
        ' room on the other axis is shared on both sides.
        Return Math.Min(sz.Width / _viewPort.Width, sz.Height / _viewPort.Height)
    End Function

    Private Function ProjectedToScreen(ByVal p As PointF, ByVal sz As Size) As PointF
        Dim s As Single = PlotScale(sz)
        ' The viewport centre (X + W/2, Y − H/2) maps to the drawing centre. The y term is
        ' subtracted because screen y grows downward.
        Return New PointF(sz.Width / 2.0F + (p.X - (_viewPort.X + _viewPort.Width / 2)) * s,
                          sz.Height / 2.0F - (p.Y - (_viewPort.Y - _viewPort.Height / 2)) * s)
    End Function

    Private Function ScreenToProjected(ByVal p As PointF, ByVal sz As Size) As PointF
        Dim s As Single = PlotScale(sz)
        ' This is the exact inverse of ProjectedToScreen for the same size.
        Return New PointF((p.X - sz.Width / 2.0F) / s + _viewPort.X + _viewPort.Width / 2,
                          _viewPort.Y - _viewPort.Height / 2 - (p.Y - sz.Height / 2.0F) / s)
    End Function

    ''' <summary>The geographic point (radians) under a screen point, Nothing off the map.</summary>
    Public Function ConvertScreenToValue(ByVal pt As Point) As PointF?
        Dim p As PointF = ScreenToProjected(pt, ClientSize)
        Dim max As RectangleF = proj.MaxViewPort
        ' Points outside the projection's whole rectangle are off the map, before any inverse is
        ' tried.
        If p.X < max.X OrElse p.X > max.X + max.Width OrElse p.Y > max.Y OrElse p.Y < max.Y - max.Height Then Return Nothing
        ' The projections' inverse formulas divide by the distance from the centre, the origin.
        If p.IsEmpty Then Return proj.Origin
        Dim g As PointF = proj.DeProject(p)
        ' A NaN from DeProject is taken as off the map.
        If Single.IsNaN(g.X) OrElse Single.IsNaN(g.Y) Then Return Nothing
        Return g
    End Function

    ''' <summary>The screen point of a geographic point (radians), Nothing where it is hidden.</summary>
    Public Function ConvertValueToScreen(ByVal pt As PointF) As PointF?
        Return ValueToScreen(pt, ClientSize)
    End Function

    Private Function ValueToScreen(ByVal pt As PointF, ByVal sz As Size) As PointF?
        Dim blnVisible As Boolean
        ' Project reports through blnVisible whether the point can be seen. A hidden point has no
        ' screen position.
        Dim p As PointF = proj.Project(pt, blnVisible)
        If Not blnVisible Then Return Nothing
        Return ProjectedToScreen(p, sz)
    End Function

#End Region

#Region "Drawing"

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        ' The plot is drawn before the base call so Paint handlers draw on top of it.
        DrawPlot(e.Graphics, ClientSize)
        MyBase.OnPaint(e)
    End Sub

    Public Function ToImage(ByVal width As Integer, ByVal height As Integer) As Image
        ' Each side is at least one pixel because a Bitmap cannot have a zero size.
        Dim bmp As New Bitmap(Math.Max(width, 1), Math.Max(height, 1))
        Using g As Graphics = Graphics.FromImage(bmp)
            DrawPlot(g, bmp.Size)
        End Using
        Return bmp
    End Function

    Public Sub ToClipBoard()
        Clipboard.SetImage(ToImage(ClientSize.Width, ClientSize.Height))
    End Sub

    Private Sub DrawPlot(ByVal g As Graphics, ByVal sz As Size)
        g.SmoothingMode = If(AntiAlias, SmoothingMode.AntiAlias, SmoothingMode.None)
        If HighQuality Then
            g.CompositingQuality = CompositingQuality.HighQuality
            g.InterpolationMode = InterpolationMode.HighQualityBicubic
        End If
        g.Clear(PlotBackColor)

        ' The edge of the map: the earth's disc or the projection's rectangle.
        Using edge As New Pen(Color.DarkGray, 1)
            Dim r As RectangleF = proj.MaxViewPort
            Dim a As PointF = ProjectedToScreen(r.Location, sz)
            ' MaxViewPort's Y is its top edge, so Y − Height is the bottom. a and b are the screen
            ' corners of the map.
            Dim b As PointF = ProjectedToScreen(New PointF(r.Right, r.Y - r.Height), sz)
            Dim rect As RectangleF = RectangleF.FromLTRB(a.X, a.Y, b.X, b.Y)
            Select Case _ProjectionType
                ' Disc projections get an ellipse, the conic projection gets no edge, and every
                ' other projection gets a rectangle.
                Case enumProjectionType.typGeneralPerspective, enumProjectionType.typOrthographic, enumProjectionType.typHodocentric
                    g.DrawEllipse(edge, rect)
                Case enumProjectionType.typEquidistantConic
                Case Else
                    g.DrawRectangle(edge, rect.X, rect.Y, rect.Width, rect.Height)
            End Select
        End Using

        If SHOW_WORLD_MAP AndAlso WORLD_MAP IsNot Nothing Then
            Using pen As New Pen(Color.Gray, 1)
                For Each line In WORLD_MAP
                    DrawGeoLine(g, sz, pen, line)
                Next
            End Using
        End If

        If SHOW_LAT_LONG Then
            Using pen As New Pen(Color.LightGray, 1) With {.DashStyle = DashStyle.Dot}
                ' Grid lines are sampled every 2° (π/90).
                Dim d As Double = Math.PI / 90
                If LAT_SPACING > 0 Then
                    ' Parallels run from one spacing above the south pole to below the north pole.
                    ' At 20° that is -70° to 70°, eight lines.
                    For lat As Double = -Math.PI / 2 + LAT_SPACING To Math.PI / 2 - LAT_SPACING / 2 Step LAT_SPACING
                        Dim pts As New List(Of PointF)
                        ' Sampling runs from -180° to 180° inclusive, and the half-step tolerance
                        ' keeps the last sample despite rounding.
                        For lng As Double = -Math.PI To Math.PI + d / 2 Step d
                            pts.Add(New PointF(CSng(lng), CSng(lat)))
                        Next
                        DrawGeoLine(g, sz, pen, pts)
                    Next
                End If
                If LONG_SPACING > 0 Then
                    ' The limit stops before 180° so that meridian does not repeat -180°. At 20°
                    ' spacing this gives eighteen meridians.
                    For lng As Double = -Math.PI To Math.PI - LONG_SPACING / 2 Step LONG_SPACING
                        Dim pts As New List(Of PointF)
                        ' Each meridian runs from -88° to 88°, leaving out the poles.
                        For lat As Double = -Math.PI / 2 + d To Math.PI / 2 - d / 2 Step d
                            pts.Add(New PointF(CSng(lng), CSng(lat)))
                        Next
                        DrawGeoLine(g, sz, pen, pts)
                    Next
                End If
            End Using
        End If

        If SHOW_DATA Then
            For Each obj In lstObjects
                DrawObject(g, sz, obj)
            Next
        End If
        ' The object being placed is drawn last and even when SHOW_DATA is off, so it stays
        ' visible while it is built.
        If objCreating IsNot Nothing Then DrawObject(g, sz, objCreating)

        If SHOW_LEGEND AndAlso lstLegend.Count > 0 Then DrawLegend(g, sz)
    End Sub

    Private Sub DrawGeoLine(ByVal g As Graphics, ByVal sz As Size, ByVal pen As Pen, ByVal pts As List(Of PointF))
        If pts Is Nothing OrElse pts.Count < 2 Then Exit Sub
        ' The projection returns the line as pieces in projected coordinates within the viewport.
        ' Pieces of one point are skipped.
        For Each seg In proj.ConstructLines(pts, _viewPort)
            If seg.Count > 1 Then g.DrawLines(pen, seg.Select(Function(p) ProjectedToScreen(p, sz)).ToArray)
        Next
    End Sub

    Private Sub DrawObject(ByVal g As Graphics, ByVal sz As Size, ByVal obj As pObject)
        Dim blnSelected As Boolean = obj Is SelectedObject
        Dim pen As Pen = If(obj.pen, Pens.Black)
        If TypeOf obj Is pPoint Then
            DrawPoint(g, sz, DirectCast(obj, pPoint), blnSelected)
        ElseIf TypeOf obj Is pPointSet Then
            For Each p In DirectCast(obj, pPointSet).points
                ' Each point is highlighted on its own, because the selection holds a point of the
                ' set rather than the set.
                DrawPoint(g, sz, p, p Is SelectedObject)
            Next
        ElseIf TypeOf obj Is pLineSet Then
            For Each l In DirectCast(obj, pLineSet).lines
                ' The wide translucent halo is drawn first so the line itself stays on top.
                If blnSelected Then DrawGeoLine(g, sz, SelectionPen(pen), l)
                DrawGeoLine(g, sz, pen, l)
            Next
        ElseIf TypeOf obj Is pLine Then
            Dim l As pLine = DirectCast(obj, pLine)
            If blnSelected Then DrawGeoLine(g, sz, SelectionPen(pen), l.pts)
            DrawGeoLine(g, sz, pen, l.pts)
            ' Vertex boxes and the segment highlight appear only for an editable selected line.
            If blnSelected AndAlso l.Editable Then
                If SelectedLineSegment.HasValue Then
                    Dim seg As RectangleF = SelectedLineSegment.Value
                    Using p As New Pen(Color.Orange, pen.Width + 2)
                        ' The segment's end is Location + Size, which RectangleF gives as (Right,
                        ' Bottom).
                        DrawGeoLine(g, sz, p, New List(Of PointF) From {seg.Location, New PointF(seg.Right, seg.Bottom)})
                    End Using
                End If
                For Each v In l.pts
                    Dim s As PointF? = ValueToScreen(v, sz)
                    If s.HasValue Then
                        Dim r As New RectangleF(s.Value.X - 3, s.Value.Y - 3, 6, 6)
                        ' The selected vertex is found by exact value and filled orange.
                        If SelectedPoint.HasValue AndAlso SelectedPoint.Value = v Then g.FillRectangle(Brushes.Orange, r)
                        g.DrawRectangle(Pens.Black, r.X, r.Y, r.Width, r.Height)
                    End If
                Next
            End If
        End If
    End Sub

    Private Shared Function SelectionPen(ByVal pen As Pen) As Pen
        ' The halo is translucent (alpha 90) and 4 pixels wider than the line.
        Return New Pen(Color.FromArgb(90, Color.Orange), pen.Width + 4)
    End Function

    Private Sub DrawPoint(ByVal g As Graphics, ByVal sz As Size, ByVal obj As pPoint, ByVal blnSelected As Boolean)
        Dim s As PointF? = ValueToScreen(obj.pt, sz)
        If Not s.HasValue Then Exit Sub
        Dim img As Image = If(blnSelected AndAlso obj.selectedImage IsNot Nothing, obj.selectedImage, obj.image)
        If img IsNot Nothing Then
            g.DrawImage(img, s.Value.X - img.Width / 2.0F, s.Value.Y - img.Height / 2.0F, img.Width, img.Height)
        Else
            ' Markers have a radius of 4 pixels.
            DrawMarker(g, If(obj.pen, Pens.Black), obj.style, s.Value, 4)
        End If
        If blnSelected Then
            Using p As New Pen(Color.Orange, 1) With {.DashStyle = DashStyle.Dash}
                ' The dashed 16-pixel box marks a selected point whatever its marker or image.
                g.DrawRectangle(p, s.Value.X - 8, s.Value.Y - 8, 16, 16)
            End Using
        End If
    End Sub

    Private Shared Sub DrawMarker(ByVal g As Graphics, ByVal pen As Pen, ByVal style As pPoint.enumPoint, ByVal c As PointF, ByVal r As Single)
        Select Case style
            Case pPoint.enumPoint.Point
                Using b As New SolidBrush(pen.Color)
                    g.FillEllipse(b, c.X - r, c.Y - r, 2 * r, 2 * r)
                End Using
            Case pPoint.enumPoint.Rectangle
                g.DrawRectangle(pen, c.X - r, c.Y - r, 2 * r, 2 * r)
            Case pPoint.enumPoint.Cross
                g.DrawLine(pen, c.X - r, c.Y, c.X + r, c.Y)
                g.DrawLine(pen, c.X, c.Y - r, c.X, c.Y + r)
            Case pPoint.enumPoint.CrossCircle
                g.DrawEllipse(pen, c.X - r, c.Y - r, 2 * r, 2 * r)
                ' The cross arms extend 2 pixels beyond the circle.
                g.DrawLine(pen, c.X - r - 2, c.Y, c.X + r + 2, c.Y)
                g.DrawLine(pen, c.X, c.Y - r - 2, c.X, c.Y + r + 2)
            Case pPoint.enumPoint.typDiamond
                g.DrawPolygon(pen, {New PointF(c.X, c.Y - r - 1), New PointF(c.X + r + 1, c.Y), New PointF(c.X, c.Y + r + 1), New PointF(c.X - r - 1, c.Y)})
        End Select
    End Sub

    Private Sub DrawLegend(ByVal g As Graphics, ByVal sz As Size)
        Dim fnt As Font = If(legendFont, Me.Font)
        ' Each row is at least 14 pixels high, even with a small font.
        Dim rowH As Single = Math.Max(fnt.GetHeight(g), 12) + 2
        Dim textW As Single = lstLegend.Max(Function(l) g.MeasureString(l.name, fnt).Width)
        ' The box sits 6 pixels from the top right. Its width is the longest name plus 34 pixels
        ' for the symbol column.
        Dim box As New RectangleF(sz.Width - textW - 40, 6, textW + 34, rowH * lstLegend.Count + 6)
        Using b As New SolidBrush(Color.FromArgb(220, PlotBackColor))
            g.FillRectangle(b, box)
        End Using
        g.DrawRectangle(Pens.DarkGray, box.X, box.Y, box.Width, box.Height)
        For i As Integer = 0 To lstLegend.Count - 1
            Dim l As pLegend = lstLegend(i)
            ' c is the centre of the symbol column in row i.
            Dim c As New PointF(box.X + 14, box.Y + 3 + rowH * i + rowH / 2)
            Using pen As New Pen(l.color, 2)
                If l.image IsNot Nothing Then
                    g.DrawImage(l.image, c.X - 8, c.Y - 8, 16, 16)
                Else
                    Select Case l.style
                        Case pLegend.enumLegend.Point : DrawMarker(g, pen, pPoint.enumPoint.Point, c, 3)
                        Case pLegend.enumLegend.PointCross : DrawMarker(g, pen, pPoint.enumPoint.CrossCircle, c, 3)
                        Case pLegend.enumLegend.Grid
                            DrawMarker(g, pen, pPoint.enumPoint.Cross, New PointF(c.X - 4, c.Y), 2)
                            DrawMarker(g, pen, pPoint.enumPoint.Cross, New PointF(c.X + 4, c.Y), 2)
                        ' typPattern, and any style not listed, draws a short line.
                        Case Else : g.DrawLine(pen, c.X - 8, c.Y, c.X + 8, c.Y)
                    End Select
                End If
            End Using
            Using b As New SolidBrush(ForeColor)
                g.DrawString(l.name, fnt, b, box.X + 26, c.Y - fnt.GetHeight(g) / 2)
            End Using
        Next
    End Sub

#End Region

#Region "Mouse and Keys"

    ''' <summary>
    ''' The object under the screen point, last drawn first; a point set gives the point hit. For a
    ''' line, vertex and segment return the vertex or the segment hit.
    ''' </summary>
    Private Function HitTest(ByVal pt As Point, ByRef vertex As PointF?, ByRef segment As RectangleF?) As pObject
        vertex = Nothing
        segment = Nothing
        Dim sz As Size = ClientSize
        ' Testing runs in reverse of the drawing order, so the object painted on top is hit first.
        For i As Integer = lstObjects.Count - 1 To 0 Step -1
            Dim obj As pObject = lstObjects(i)
            If TypeOf obj Is pPoint Then
                ' A point is hit within a 6-pixel square box around it.
                If NearPoint(DirectCast(obj, pPoint).pt, pt, sz, 6) Then Return obj
            ElseIf TypeOf obj Is pPointSet Then
                For Each p In DirectCast(obj, pPointSet).points
                    If NearPoint(p.pt, pt, sz, 6) Then Return p
                Next
            ElseIf TypeOf obj Is pLine Then
                Dim pts = DirectCast(obj, pLine).pts
                ' Vertices are tested before segments, with a 5-pixel box, so a click near a
                ' vertex selects the vertex rather than a neighbouring segment.
                For Each v In pts
                    If NearPoint(v, pt, sz, 5) Then
                        vertex = v
                        Return obj
                    End If
                Next
                For k As Integer = 0 To pts.Count - 2
                    If NearSegment(pts(k), pts(k + 1), pt, sz) Then
                        segment = SegmentOf(pts(k), pts(k + 1))
                        Return obj
                    End If
                Next
            ElseIf TypeOf obj Is pLineSet Then
                For Each l In DirectCast(obj, pLineSet).lines
                    For k As Integer = 0 To l.Count - 2
                        ' A line set returns no vertex or segment, only the set.
                        If NearSegment(l(k), l(k + 1), pt, sz) Then Return obj
                    Next
                Next
            End If
        Next
        Return Nothing
    End Function

    Private Function NearPoint(ByVal geo As PointF, ByVal pt As Point, ByVal sz As Size, ByVal tol As Single) As Boolean
        Dim s As PointF? = ValueToScreen(geo, sz)
        Return s.HasValue AndAlso Math.Abs(s.Value.X - pt.X) <= tol AndAlso Math.Abs(s.Value.Y - pt.Y) <= tol
    End Function

    Private Function NearSegment(ByVal a As PointF, ByVal b As PointF, ByVal pt As Point, ByVal sz As Size) As Boolean
        Dim sa As PointF? = ValueToScreen(a, sz), sb As PointF? = ValueToScreen(b, sz)
        If Not sa.HasValue OrElse Not sb.HasValue Then Return False
        Dim dx As Double = sb.Value.X - sa.Value.X, dy As Double = sb.Value.Y - sa.Value.Y
        ' A segment across the edge of a cylindrical map is not drawn, so it is not hit either.
        If Math.Abs(dx) > PlotScale(sz) * proj.MaxViewPort.Width / 2 Then Return False
        ' Beyond half the map's width in pixels, a segment counts as crossing the map's edge.
        Dim len2 As Double = dx * dx + dy * dy
        ' t is the projection of the click onto the segment, clamped to 0..1 so the nearest point
        ' lies on the segment. A zero-length segment uses its start.
        Dim t As Double = If(len2 = 0, 0, Math.Max(0, Math.Min(1, ((pt.X - sa.Value.X) * dx + (pt.Y - sa.Value.Y) * dy) / len2)))
        Dim ex As Double = sa.Value.X + t * dx - pt.X, ey As Double = sa.Value.Y + t * dy - pt.Y
        ' The click hits when it lies within 4 pixels (4² = 16) of the segment.
        Return ex * ex + ey * ey <= 16
    End Function

    ''' <summary>Changes the selection as the user did, raising an event for each part that changed.</summary>
    Private Sub ChangeSelection(ByVal obj As pObject, ByVal pt As PointF?, ByVal segment As RectangleF?)
        ' Changes are worked out before assigning: the object by reference, the point and segment
        ' by value.
        Dim blnObj As Boolean = obj IsNot SelectedObject
        Dim blnPt As Boolean = Not Nullable.Equals(pt, SelectedPoint)
        Dim blnSeg As Boolean = Not Nullable.Equals(segment, SelectedLineSegment)
        SelectedObject = obj
        SelectedPoint = pt
        SelectedLineSegment = segment
        ' Events fire only after all three parts are set, so handlers see a consistent selection.
        If blnObj Then RaiseEvent SelectedObjectChanged(Me, New pObjectEventArgs(obj))
        If blnPt Then RaiseEvent SelectedPointChanged(Me, New PointEventArgs(pt))
        If blnSeg Then RaiseEvent SelectedLineSegmentChanged(Me, New RectangleEventArgs(segment))
        Invalidate()
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        Focus()
        ptMouseDown = e.Location
        vpMouseDown = _viewPort
        blnMoved = False
        drag = enumDrag.None
        ' While placing an object or moving the view position, mouse down neither selects nor
        ' drags. OnMouseUp handles the click.
        If objCreating Is Nothing AndAlso Not (blnForceMovePosition AndAlso AllowMoveViewPosition) Then
            If e.Button = MouseButtons.Left AndAlso blnForcePan Then
                drag = enumDrag.Pan
            ElseIf e.Button = MouseButtons.Left OrElse e.Button = MouseButtons.Right Then
                If AllowSelect Then
                    Dim vertex As PointF?, segment As RectangleF?
                    Dim hit As pObject = HitTest(e.Location, vertex, segment)
                    ChangeSelection(hit, vertex, segment)
                    ' Dragging starts only on an editable point or a hit vertex. A segment or line
                    ' set is only selected, and then the view pans.
                    If e.Button = MouseButtons.Left AndAlso hit IsNot Nothing AndAlso hit.Editable AndAlso (TypeOf hit Is pPoint OrElse vertex.HasValue) Then drag = enumDrag.MoveObject
                End If
                ' A left press on empty space, or on something that cannot be dragged, pans the
                ' view.
                If e.Button = MouseButtons.Left AndAlso drag = enumDrag.None AndAlso AllowPan Then drag = enumDrag.Pan
            ElseIf e.Button = MouseButtons.Middle AndAlso AllowPan Then
                drag = enumDrag.Pan
            End If
        End If
        MyBase.OnMouseDown(e)
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        If drag <> enumDrag.None AndAlso e.Button <> MouseButtons.None Then
            If Math.Abs(e.X - ptMouseDown.X) + Math.Abs(e.Y - ptMouseDown.Y) > 2 Then blnMoved = True
            If drag = enumDrag.Pan Then
                Dim s As Single = PlotScale(ClientSize)
                Dim vp As RectangleF = vpMouseDown
                ' The view is offset from the start viewport by the whole travel, converted to
                ' projected units. y is added because projected y grows upward.
                vp.X -= (e.X - ptMouseDown.X) / s
                vp.Y += (e.Y - ptMouseDown.Y) / s
                viewPort = vp
            ElseIf blnMoved Then
                ' Moving waits for blnMoved so a plain click does not nudge the object. Positions
                ' off the map are ignored.
                Dim g As PointF? = ConvertScreenToValue(e.Location)
                If g.HasValue Then
                    If TypeOf SelectedObject Is pPoint Then
                        DirectCast(SelectedObject, pPoint).pt = g.Value
                    ElseIf TypeOf SelectedObject Is pLine AndAlso SelectedPoint.HasValue Then
                        Dim pts = DirectCast(SelectedObject, pLine).pts
                        ' The vertex is found by value, and SelectedPoint is updated so the next
                        ' move finds it again.
                        Dim i As Integer = pts.IndexOf(SelectedPoint.Value)
                        If i >= 0 Then pts(i) = g.Value
                        SelectedPoint = g
                    End If
                    Invalidate()
                End If
            End If
        End If
        MyBase.OnMouseMove(e)
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        ' Only a left release without movement counts as a click.
        If e.Button = MouseButtons.Left AndAlso Not blnMoved Then
            Dim g As PointF? = ConvertScreenToValue(e.Location)
            If objCreating IsNot Nothing Then
                If g.HasValue Then PlaceCreating(g.Value)
            ElseIf blnForceMovePosition AndAlso AllowMoveViewPosition Then
                ' The click is converted to degrees, and the property rebuilds the projection
                ' around it. The viewport is kept.
                If g.HasValue Then ViewPosition = New PointF(CSng(g.Value.X * 180 / Math.PI), CSng(g.Value.Y * 180 / Math.PI))
            End If
        ElseIf drag = enumDrag.MoveObject AndAlso blnMoved AndAlso SelectedObject IsNot Nothing Then
            ' ObjectChanged is raised once at release rather than on every move.
            RaiseEvent ObjectChanged(Me, New pObjectEventArgs(SelectedObject))
        End If
        drag = enumDrag.None
        MyBase.OnMouseUp(e)
    End Sub

    Private Sub PlaceCreating(ByVal g As PointF)
        ' A point is placed by one click and ends the creation. A line only gains a vertex and
        ' stays in creation.
        If TypeOf objCreating Is pPoint Then
            Dim p As pPoint = DirectCast(objCreating, pPoint)
            objCreating = Nothing
            Me.Cursor = Cursors.Default
            p.pt = g
            lstObjects.Add(p)
            ChangeSelection(p, Nothing, Nothing)
            RaiseEvent ObjectAdded(Me, New pObjectEventArgs(p))
        Else
            DirectCast(objCreating, pLine).pts.Add(g)
            Invalidate()
        End If
    End Sub

    Protected Overrides Sub OnMouseDoubleClick(ByVal e As MouseEventArgs)
        ' The first click of a double click has already added its vertex in OnMouseUp.
        If blnCreatingLine Then
            FinishEditingLine()
        ElseIf e.Button = MouseButtons.Left AndAlso SelectedObject IsNot Nothing AndAlso objCreating Is Nothing Then
            RaiseEvent SelectedObjectDoubleClicked(Me, New pObjectEventArgs(SelectedObject))
        End If
        MyBase.OnMouseDoubleClick(e)
    End Sub

    Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
        ' The wheel zooms around the cursor by 1.25 per notch.
        If AllowZoom AndAlso e.Delta <> 0 Then ZoomAt(e.Location, If(e.Delta > 0, 1 / 1.25F, 1.25F))
        MyBase.OnMouseWheel(e)
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        ' The base runs first so KeyDown handlers can set Handled and stop the default keys.
        MyBase.OnKeyDown(e)
        If e.Handled Then Exit Sub
        Select Case e.KeyCode
            Case Keys.Delete
                DeleteSelectedItem()
            Case Keys.Enter
                ' Enter does nothing unless a line is being created, since FinishEditingLine then
                ' exits.
                FinishEditingLine()
            Case Keys.Escape
                ' Escape keeps a line being built (if it has two vertices or more) but cancels a
                ' point that is not yet placed.
                If blnCreatingLine Then
                    FinishEditingLine()
                ElseIf objCreating IsNot Nothing Then
                    objCreating = Nothing
                    Me.Cursor = Cursors.Default
                    Invalidate()
                End If
        End Select
    End Sub

#End Region

End Class
