Imports System.Reflection
Imports ZendaDor
Imports ZendaDor.BeamDataObjects

''' <summary>
''' The beam plot: screen points and map points answer each other in two projections,
''' and a click on a grid point selects it through the beam viewer, whose Remove button takes it
''' out of the grid's data.
''' </summary>
Public Class BeamPlotTests

    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
    Private Const ToRad As Double = Math.PI / 180

    Private Shared Function Member(ByVal obj As Object, ByVal strName As String) As Object
        Return obj.GetType.GetProperty(strName, Flags).GetValue(obj)
    End Function

    ''' <summary>A left click (down and up) at a screen point, as the mouse gives it.</summary>
    Private Shared Sub Click(ByVal plot As ctrlBeamPlot, ByVal pt As PointF)
        Dim e As New MouseEventArgs(MouseButtons.Left, 1, CInt(Math.Round(pt.X)), CInt(Math.Round(pt.Y)), 0)
        GetType(ctrlBeamPlot).GetMethod("OnMouseDown", Flags).Invoke(plot, {e})
        GetType(ctrlBeamPlot).GetMethod("OnMouseUp", Flags).Invoke(plot, {e})
    End Sub

    <Theory>
    <InlineData(ctrlBeamPlot.enumProjectionType.typGeneralPerspective)>
    <InlineData(ctrlBeamPlot.enumProjectionType.typEquidistanstCylindrical)>
    Public Sub Plot_ScreenAndMapPointsRoundTrip(ByVal typ As ctrlBeamPlot.enumProjectionType)
        Using plot As New ctrlBeamPlot With {.Size = New Size(400, 300)}
            plot.ProjectionType = typ
            plot.MasterViewPosition = New PointF(30, 0)
            plot.ResetView()

            ' The middle of the plot shows the view position (degrees there, radians back).
            Dim centre As PointF? = plot.ConvertScreenToValue(New Point(200, 150))
            Assert.Equal(30 * ToRad, centre.Value.X, 3)
            Assert.Equal(0, centre.Value.Y, 3)

            ' 45E 20N is drawn east and north of the middle, and reads back within a pixel.
            Dim geo As New PointF(CSng(45 * ToRad), CSng(20 * ToRad))
            Dim scr As PointF = plot.ConvertValueToScreen(geo).Value
            Assert.True(scr.X > 200 AndAlso scr.Y < 150)
            Dim back As PointF = plot.ConvertScreenToValue(Point.Round(scr)).Value
            Assert.InRange(back.X, geo.X - 0.02, geo.X + 0.02)
            Assert.InRange(back.Y, geo.Y - 0.02, geo.Y + 0.02)

            ' Zoomed in, the same point lies farther from the middle and still reads back.
            plot.Zoom(True)
            Dim scrZoom As PointF = plot.ConvertValueToScreen(geo).Value
            Assert.True(scrZoom.X - 200 > scr.X - 200)
            back = plot.ConvertScreenToValue(Point.Round(scrZoom)).Value
            Assert.InRange(back.X, geo.X - 0.01, geo.X + 0.01)

            ' Off the map there is no value.
            plot.ResetView()
            Assert.Null(plot.ConvertScreenToValue(New Point(0, 0)))
        End Using
    End Sub

    <Fact>
    Public Sub BeamViewer_ClickSelectsGridPointAndRemoveTakesItOutOfTheGrid()
        If Main.ITU_IDWM Is Nothing Then Main.ITU_IDWM = New ITUAPI.IDWM()
        Dim grid As New bGridData
        grid.Data.Add(New bGridData.GridPoint(10, 5))
        grid.Data.Add(New bGridData.GridPoint(20, -5))

        Using frm As New Form With {.Size = New Size(700, 600)}
            Dim viewer As New ctrlBeamViewer With {.Dock = DockStyle.Fill}
            frm.Controls.Add(viewer)
            frm.Show()
            viewer.Initialize()
            viewer.MasterViewPosition = New PointF(15, 0)
            viewer.Data.Add(New ctrlBeamViewer.Diagram("Grid", grid, Color.Black, 1))
            viewer.RefreshPlot(True)

            Dim plot As ctrlBeamPlot = CType(Member(viewer, "plot"), ctrlBeamPlot)
            Dim toolRemove As ToolStripButton = CType(Member(viewer, "toolRemove"), ToolStripButton)
            Dim selected As New List(Of ctrlBeamPlot.pObject)
            Dim removed As New List(Of ctrlBeamPlot.pObject)
            AddHandler plot.SelectedObjectChanged, Sub(s, e) selected.Add(e.obj)
            AddHandler viewer.ObjectRemoved, Sub(s, e) removed.Add(e.obj)

            ' A click on the first grid point selects that point (not the whole set).
            Click(plot, plot.ConvertValueToScreen(New PointF(CSng(10 * ToRad), CSng(5 * ToRad))).Value)
            Dim obj As ctrlBeamPlot.pObject = Assert.Single(selected)
            Assert.Same(grid.Data(0), obj.Data)
            Assert.Same(grid, obj.Parent)
            Assert.True(toolRemove.Enabled)

            ' Remove goes through the plot to the grid, and the viewer reports it; the selection goes.
            toolRemove.PerformClick()
            Assert.Same(obj, Assert.Single(removed))
            Assert.Equal(New PointF(20, -5), Assert.Single(grid.Data).ToPointF)
            Assert.Equal(2, selected.Count)
            Assert.Null(selected(1))
            Assert.False(toolRemove.Enabled)

            ' The other point is selected by a click on it, and a click on empty sea clears it.
            Click(plot, plot.ConvertValueToScreen(New PointF(CSng(20 * ToRad), CSng(-5 * ToRad))).Value)
            Assert.Same(grid.Data(0), selected(2).Data)
            Click(plot, plot.ConvertValueToScreen(New PointF(CSng(-20 * ToRad), CSng(-40 * ToRad))).Value)
            Assert.Equal(4, selected.Count)
            Assert.Null(selected(3))
        End Using
    End Sub

    <Fact>
    Public Sub MapProjections_CutLinesAtTheMapEdgeAndAtHiddenPoints()
        Dim deg = Function(lng As Double, lat As Double) New PointF(CSng(lng * ToRad), CSng(lat * ToRad))
        Dim wholeMap As New RectangleF(-40, 40, 80, 80)
        ' A flat view: a point at 80N is out of it, points on the equator are in it.
        Dim flatView As New RectangleF(-40, 1, 80, 2)
        For Each proj As CoordinateSystem In {New Mercator(0), New EquidistanstCylindrical(0, 0), New CylindicalEqualArea(0, 0), New EquidistantConic(0, 0)}
            ' A line across the 180 degree edge is drawn as two pieces, each once.
            Dim lines As List(Of LineSegment) = proj.ConstructLines({deg(170, 0), deg(175, 0), deg(-175, 0), deg(-170, 0)}.ToList, wholeMap)
            Assert.Equal({2, 2}, lines.Select(Function(l) l.Count))
            ' A lone point before the edge is dropped; the points after the edge are kept.
            lines = proj.ConstructLines({deg(175, 0), deg(-175, 0), deg(-170, 0)}.ToList, wholeMap)
            Assert.Equal(2, Assert.Single(lines).Count)
            ' A lone point before a hidden one is not joined to the points after the gap.
            lines = proj.ConstructLines({deg(0, 0), deg(5, 80), deg(10, 0), deg(15, 0)}.ToList, flatView)
            Assert.Equal(proj.Project(deg(10, 0)), Assert.Single(lines)(0))
            Assert.Equal(2, lines(0).Count)
        Next
    End Sub

    <Fact>
    Public Sub EarthStation_MovedOnAPlotWithoutADataTreeTakesTheNewLocation()
        ' The analysis forms draw their earth station on a beam plot with no data tree behind it.
        Dim es As New bEarthStationData("Victim ES Location", New PointF(10, 5), bEarthStationData.typES.Specific, 10)
        Dim pnt As ctrlBeamPlot.pPoint = CType(Assert.Single(es.ToPObjects(Nothing, Color.Red, 1)), ctrlBeamPlot.pPoint)
        pnt.pt = New PointF(CSng(12 * ToRad), CSng(-3 * ToRad))

        es.UpdateFromBeamPlot(Nothing, pnt)

        Assert.Equal(12, es.Location.X, 3)
        Assert.Equal(-3, es.Location.Y, 3)
    End Sub

End Class
