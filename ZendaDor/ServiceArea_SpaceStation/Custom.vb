' Represents a space-station service area built from a ServiceArea_Data record, which holds
' inclusion regions and exclusion regions. Each region is a discrete point, a polygon of positions
' in degrees, or an IDWM code naming a country or one of the ITU regions XR1 to XR3. The public
' members answer plot, grid, point-in-area and orbital-shift requests. Those that query the map
' take the shared Main.ITU_IDWM lock and release it in a Finally block, so the private helpers
' below assume the lock is already held and work in radians. Derived borders, closed polygons and
' draw outlines are cached on each region object.
Namespace ServiceArea_SpaceStation
<Serializable()> Public Class Custom
    Implements interfaceSpaceStationSA

    ''' <summary>
    ''' Both constructors start co-polar as True; the parameterless one leaves Data as Nothing, so
    ''' it must be assigned before any member that reads Data.sat_pos or the region lists.
    ''' </summary>
    Sub New()
        blnCoPolar = True
    End Sub

    Sub New(_data As ITUAPI.GIMS.ServiceArea_Data)
        blnCoPolar = True
        Data = _data
    End Sub

    ''' <summary>
    ''' Two Custom instances are equal when their co-polar flags match and their Data values are
    ''' equal by Data.Equals, with two Nothing Data values counting as equal. Any other object type
    ''' falls back to Object.Equals, which compares references.
    ''' </summary>
    Public Overrides Function Equals(obj As Object) As Boolean
        If TypeOf obj Is Custom Then
            Dim sa As Custom = DirectCast(obj, Custom)
            If Me.blnCoPolar <> sa.blnCoPolar Then Return False
            If Me.Data IsNot Nothing AndAlso sa.Data IsNot Nothing Then
                If Not Me.Data.Equals(sa.Data) Then Return False
            ElseIf Me.Data IsNot Nothing OrElse sa.Data IsNot Nothing Then
                Return False
            End If
            Return True
        Else
            Return MyBase.Equals(obj)
        End If
    End Function

    ''' <summary>
    ''' Builds the drawable objects for the plot control. Inclusion regions are drawn with the
    ''' caller's pen and exclusion regions with the pen configured in Options. A discrete region
    ''' becomes a single pPoint from its first position. An IDWM-coded region becomes a pLineSet of
    ''' precomputed outlines that can be deleted but not edited. Any other region becomes a pLine
    ''' over its positions, converted to radians. If the IDWM is not installed, IDWM-coded regions
    ''' are skipped without any error.
    ''' </summary>
    Function ToBeamPlotObjects(objParent As Object, color As Color, width As Single, blnEditable As Boolean) As List(Of ctrlBeamPlot.pObject)
        'objParent is either interfacesStation, interfacesCoordinationZone, or interfaceRAS_Protection
        Dim pts As New List(Of ctrlBeamPlot.pObject)()

        ' Orbital longitude is stored in degrees; the IDWM contour routines take radians, e.g. 30
        ' degrees becomes about 0.5236.
        Dim sngSatPos As Single = (Me.Data.sat_pos * System.Math.PI / 180) 'radians

        Dim pen As New Pen(color, width)
        Dim excPen As New Pen(Options.Options.BeamServiceAreaExcColor, Options.Options.BeamServiceAreaExcWidth)

        'set the SA
        If Me.Data.regions IsNot Nothing Then
            For Each Region As ITUAPI.GIMS.Elements.ServiceArea_Region In Me.Data.regions
                If Region.Discrete Then
                    Dim line As New ctrlBeamPlot.pPoint(pen, ctrlBeamPlot.pPoint.enumPoint.Point, Antenna.GlobalRoutines.PtDegToRad(Region.pos(0)), Region, objParent)
                    line.Editable = blnEditable
                    pts.Add(line)
                Else
                    Dim DefinedByIDWM As String = ""
                    ' DefinedByIDWMCode returns the code through its ByRef argument; the code
                    ' decides which outline source is used.
                    If Region.DefinedByIDWMCode(DefinedByIDWM) Then
                        If Main.ITU_IDWM IsNot Nothing Then
                            Try
                                ' The lock is held only while the outline is computed, because
                                ' RetrievePointsToDrawRegion calls into the shared IDWM without
                                ' locking.
                                Main.ITU_IDWM.Lock()
                                Dim lstLines As List(Of List(Of PointF)) = Me.RetrievePointsToDrawRegion(Region, sngSatPos)
                                Dim lines As New ctrlBeamPlot.pLineSet(pen, lstLines, Region, objParent)
                                ' The outline comes from the map database rather than from user
                                ' positions, so only whole-region deletion is offered.
                                lines.Editable = False
                                lines.Deleteable = blnEditable
                                pts.Add(lines)
                            Finally
                                Main.ITU_IDWM.UnLock()
                            End Try
                        End If
                    Else
                        If Region.pos IsNot Nothing Then
                            Dim line As New ctrlBeamPlot.pLine(pen, Antenna.GlobalRoutines.PtsDegToRad(Region.pos.ToList), Region, objParent)
                            line.Editable = blnEditable
                            pts.Add(line)
                        End If
                    End If
                End If
            Next
        End If

        'set the exclusion zone
        If Me.Data.ex_regions IsNot Nothing Then
            For Each Region As ITUAPI.GIMS.Elements.ServiceArea_Region In Me.Data.ex_regions
                If Region.Discrete Then
                    Dim line As New ctrlBeamPlot.pPoint(excPen, ctrlBeamPlot.pPoint.enumPoint.Point, Antenna.GlobalRoutines.PtDegToRad(Region.pos(0)), Region, objParent)
                    line.Editable = blnEditable
                    pts.Add(line)
                Else
                    Dim DefinedByIDWM As String = ""
                    If Region.DefinedByIDWMCode(DefinedByIDWM) Then
                        If Main.ITU_IDWM IsNot Nothing Then
                            Try
                                Main.ITU_IDWM.Lock()
                                Dim lstLines As List(Of List(Of PointF)) = Me.RetrievePointsToDrawRegion(Region, sngSatPos)
                                Dim lines As New ctrlBeamPlot.pLineSet(excPen, lstLines, Region, objParent)
                                lines.Editable = False
                                lines.Deleteable = blnEditable
                                pts.Add(lines)
                            Finally
                                Main.ITU_IDWM.UnLock()
                            End Try
                        End If
                    Else
                        If Region.pos IsNot Nothing Then
                            Dim line As New ctrlBeamPlot.pLine(excPen, Antenna.GlobalRoutines.PtsDegToRad(Region.pos.ToList), Region, objParent)
                            line.Editable = blnEditable
                            line.Deleteable = blnEditable

                            pts.Add(line)
                        End If
                    End If
                End If
            Next
        End If
        Return pts
    End Function

    ''' <summary>
    ''' Holds the region lists and the orbital position in degrees; every geometry member reads it
    ''' without a null check, apart from SAName and SANumber.
    ''' </summary>
    Public Data As ITUAPI.GIMS.ServiceArea_Data

    Private _blnCoPolar As Boolean
    Public Property blnCoPolar As Boolean Implements interfaceSpaceStationSA.blnCoPolar
        Get
            Return _blnCoPolar
        End Get
        Set(value As Boolean)
            _blnCoPolar = value
        End Set
    End Property

    ''' <summary>
    ''' Copies Data through its own Clone and carries the co-polar flag across, so that
    ''' MoveOrbitalPosition can change the copy instead of this instance.
    ''' </summary>
    Public Function Clone() As interfaceSpaceStationSA Implements interfaceSpaceStationSA.Clone
        Dim newD As ITUAPI.GIMS.ServiceArea_Data = Me.Data.Clone

        ' blnCoPolar is carried over from this instance.
        Dim rtn As New Custom(newD)
        rtn.blnCoPolar = Me.blnCoPolar
        Return rtn
    End Function

    Public Function CountriesInside() As List(Of String) Implements interfaceSpaceStationSA.CountriesInside
        Try
            Main.ITU_IDWM.Lock()
            Return Data.CountriesInside(Main.ITU_IDWM)
        Finally
            Main.ITU_IDWM.UnLock()
        End Try
    End Function

    ''' <summary>
    ''' Throws when no IDWM is installed; otherwise returns grid points in degrees covering the
    ''' visible part of the service area, with exclusion regions removed.
    ''' </summary>
    Public Function Grid(resolution As GridResolution, objProgress As IProgress(Of Coordination.ProgressEventArgs), blnIncludeBorder As Boolean, ct As Threading.CancellationToken) As List(Of PointF) Implements interfaceSpaceStationSA.Grid
        If Main.ITU_IDWM Is Nothing Then Throw New ServiceArea_SpaceStationException("ITU IDWM required, but is not installed.")
        Try
            Main.ITU_IDWM.Lock()
            Return Me.GenerateGrid(resolution, objProgress, blnIncludeBorder, ct)
        Finally
            Main.ITU_IDWM.UnLock()
        End Try
    End Function

    ''' <summary>
    ''' Expects a location in degrees. Returns True only when the point lies in some inclusion
    ''' region and in no exclusion region, within the satellite's visibility contour.
    ''' </summary>
    Public Function InsideSA(location As PointF) As Boolean? Implements interfaceSpaceStationSA.InsideSA
        If Main.ITU_IDWM Is Nothing Then Throw New ServiceArea_SpaceStationException("ITU IDWM required, but is not installed.")
        Try
            Main.ITU_IDWM.Lock()
            Return Me.CheckInsideSA(location)
        Finally
            Main.ITU_IDWM.UnLock()
        End Try
    End Function

    ''' <summary>
    ''' Filters the given degree points down to those inside the area, keeping the caller's original
    ''' point values in their original order.
    ''' </summary>
    Public Function lstInsideSA(points As List(Of PointF), objProgress As IProgress(Of Coordination.ProgressEventArgs), ct As Threading.CancellationToken) As List(Of PointF) Implements interfaceSpaceStationSA.lstInsideSA
        If Main.ITU_IDWM Is Nothing Then Throw New ServiceArea_SpaceStationException("ITU IDWM required, but is not installed.")
        Try
            Main.ITU_IDWM.Lock()
            Return Me.CheckInsideSA(points, objProgress, ct)
        Finally
            Main.ITU_IDWM.UnLock()
        End Try
    End Function

    ''' <summary>
    ''' The shift is applied to a clone, so this instance keeps its current position and regions.
    ''' </summary>
    Public Function MoveOrbitalPosition(sngPos As Single) As interfaceSpaceStationSA Implements interfaceSpaceStationSA.MoveOrbitalPosition
        Dim clone As Custom = DirectCast(Me.Clone, Custom)
        clone.PerformMoveOrbitalLocation(sngPos)
        Return clone
    End Function

    Public Function OrbitalPosition() As Single Implements interfaceSpaceStationSA.OrbitalPosition
        Return Me.Data.sat_pos
    End Function


    Public Function Test() As String Implements interfaceSpaceStationSA.Test
        ' An empty string signals that the service area is usable; any other text is a message to
        ' show the user.
        If Main.ITU_IDWM Is Nothing Then Return "ITU IDWM not installed, or not working correctly."
        Return ""
    End Function

    Public Overrides Function ToString() As String Implements interfaceSpaceStationSA.ToString
        Return "Custom Service Area Data"
    End Function

    Public Function SAName() As String Implements interfaceSpaceStationSA.SAName
        If Me.Data Is Nothing Then Return Nothing
        Return Me.Data.Name
    End Function

    Public Function SANumber() As String Implements interfaceSpaceStationSA.SANumber
        If Me.Data Is Nothing Then Return Nothing
        Return Me.Data.Number
    End Function

    Public Function ICloneAble_Clone() As Object Implements ICloneable.Clone
        Return Me.Clone()
    End Function

    ''' <summary>
    ''' Orders service areas by SANumber when both parse as integers, e.g. "12" sorts after "7". A
    ''' numeric number sorts after a non-numeric one, and two non-numeric numbers compare equal.
    ''' </summary>
    Public Function CompareTo(other As interfaceSpaceStationSA) As Integer Implements interfaceSpaceStationSA.CompareTo
        Dim val_this As Integer = 0
        Dim val_other As Integer = 0
        If Integer.TryParse(Me.SANumber, val_this) Then
            If Integer.TryParse(other.SANumber, val_other) Then
                Return val_this.CompareTo(val_other)
            Else
                Return 1
            End If
        ElseIf Integer.TryParse(other.SANumber, val_other) Then
            Return -1
        Else
            Return 0
        End If
    End Function

#Region "Support functions"

#Region "Grid"


    ''' <summary>
    ''' Builds the grid in radians region by region and converts it back to degrees only at the end.
    ''' Points falling inside any exclusion region are dropped. An area with no inclusion regions
    ''' yields an empty list. Progress is reported once per inclusion region, e.g. 4 regions report
    ''' 0, 25, 50 and 75.
    ''' </summary>
    Private Function GenerateGrid(resolution As GridResolution, objProgress As IProgress(Of Coordination.ProgressEventArgs), blnIncludeBorder As Boolean, ct As Threading.CancellationToken) As List(Of PointF)

        Dim sngSatPos As Single = (Me.Data.sat_pos * System.Math.PI / 180) 'radians

        'perform calculations, 
        'References:
        'R&PC Final Acts WRC-03 Geneva, 2004 Annex I to Chapter five - ANNEX II to this Chapter

        Dim visibleRegion As List(Of PointF) = Main.ITU_IDWM.SpaceElevationContour(sngSatPos, 0.0F, 0.0F) 'this doesn't change for a service area best to calculate outside of the loop

        ' Each resolution sets a floor and a ceiling on point spacing and a divisor of the window
        ' extent. For example, Medium on an extent of 3000 gives 3000 / 20 = 150, which is then
        ' clamped into the range 150 to 1000.
        Dim MinimumDistanceBetweenPoints As Single, MaximumDistanceBetweenPoints As Single, delta As Single
        Select Case resolution
            Case GridResolution.VeryHigh
                MinimumDistanceBetweenPoints = 50
                MaximumDistanceBetweenPoints = 250
                delta = 100
            Case GridResolution.High
                MinimumDistanceBetweenPoints = 100
                MaximumDistanceBetweenPoints = 500
                delta = 50
            Case GridResolution.Medium
                MinimumDistanceBetweenPoints = 150
                MaximumDistanceBetweenPoints = 1000
                delta = 20
            Case GridResolution.Low
                MinimumDistanceBetweenPoints = 200
                MaximumDistanceBetweenPoints = 1500
                delta = 10
        End Select

        Dim dAct As Date = Now
        Dim grid As New List(Of PointF) 'to store the points

        ' Exclusion filtering only runs once inclusion grids exist, and it reuses the same
        ' visibility contour as the inclusion checks.
        If Me.Data IsNot Nothing AndAlso Me.Data.regions IsNot Nothing AndAlso Me.Data.regions.Count > 0 Then
            Dim intCount As Integer = Me.Data.regions.Count
            Dim intItem As Integer = 0
            For Each Region As ITUAPI.GIMS.Elements.ServiceArea_Region In Me.Data.regions
                If objProgress IsNot Nothing Then objProgress.Report(New Coordination.ProgressEventArgs(CInt((100 * intItem) / intCount), ""))
                grid.AddRange(Me.GenerateGridRegion(Region, visibleRegion, MinimumDistanceBetweenPoints, MaximumDistanceBetweenPoints, delta, blnIncludeBorder, ct))
                intItem += 1
                ct.ThrowIfCancellationRequested()
            Next
            ' With no exclusion regions, the grid needs no second pass.
            If Me.Data.ex_regions Is Nothing OrElse Me.Data.ex_regions.Count = 0 Then
                Return Antenna.GlobalRoutines.PtsRadToDeg(grid)
            End If

            Dim newGrid As New List(Of PointF)
            For Each pt As PointF In grid
                Dim blnInside As Boolean = False
                For Each Region As ITUAPI.GIMS.Elements.ServiceArea_Region In Me.Data.ex_regions
                    If Me.CheckInsideRegion(Region, visibleRegion, pt) Then
                        blnInside = True
                        Exit For
                    Else
                        ct.ThrowIfCancellationRequested()
                    End If
                Next
                If Not blnInside Then newGrid.Add(pt)
            Next

            Return Antenna.GlobalRoutines.PtsRadToDeg(newGrid)
        Else
            Return New List(Of PointF)
        End If
    End Function

    ''' <summary>
    ''' Function finds all the points to delaunary triangluate for the specific region
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GenerateGridRegion(obj As ITUAPI.GIMS.Elements.ServiceArea_Region, visibleRegion As List(Of PointF), minDistanceBetweenPoints As Single, maxDistanceBetweenPoints As Single, resolution As Single, blnIncludeBorder As Boolean, ct As System.Threading.CancellationToken) As List(Of PointF)
        ' Chooses one of three grid strategies. The XR codes grid the whole visible window and
        ' then keep the points in the matching ITU region. Other IDWM codes grid each closed
        ' country polygon separately. Plain polygons grid their own bounding window. The IDWM
        ' branches always add border points, while the polygon branch adds them only when
        ' blnIncludeBorder is set.
        Dim grid As New List(Of PointF) 'to store the points

        Dim DefinedByIDWM As String = ""
        If obj.DefinedByIDWMCode(DefinedByIDWM) Then

            If DefinedByIDWM = "XR1" OrElse DefinedByIDWM = "XR2" OrElse DefinedByIDWM = "XR3" Then
                'For these - could get ITU regions 2, 3 and 4 if the window region is equal to the coordination region. 

                Dim Region As Integer = 1
                ' XR1, XR2 and XR3 map to the integers 1, 2 and 3, which RegionFromPoint is
                ' compared against.
                If DefinedByIDWM = "XR2" Then
                    Region = 2
                ElseIf DefinedByIDWM = "XR3" Then
                    Region = 3
                End If

                Dim rectBounds As List(Of PointF)
                ' When a window is defined, the first two positions are its lower-left and
                ' upper-right corners in degrees; otherwise the country's own window is taken from
                ' the IDWM.
                If obj.IsWindowDefined Then
                    rectBounds = New List(Of PointF) From {
                        Antenna.GlobalRoutines.PtDegToRad(obj.pos(0)),
                        Antenna.GlobalRoutines.PtDegToRad(obj.pos(1))
                  }
                Else
                    rectBounds = Main.ITU_IDWM.RetrieveCountryWindow(DefinedByIDWM)
                End If

                ' The starting window spans the whole visibility contour, because an ITU region
                ' can cover most of the visible Earth.
                Dim windexy As List(Of PointF) = Main.ITU_IDWM.CalculateWindowForPoints(visibleRegion)
                'now need to create the grid, and remove any pts outside of expected region
                Dim dum As List(Of PointF) = Me.GenerateGridWindow(windexy(0), windexy(1), minDistanceBetweenPoints, maxDistanceBetweenPoints, resolution, ct)

                dum = RemovePointsNotInsideWindow(rectBounds, dum)
                dum = Me.RemovePointsNotInsideITURegion(Region, dum)
                dum = Me.RemovePointsNotInsideContour(visibleRegion, dum)

                'now calculate the border of that country
                Dim border As New List(Of PointF)
                Dim lineSegments As List(Of ITUAPI.IDWM.LineSegment) = Me.RetrieveCountrySegmentsRegion(obj, DefinedByIDWM)
                For Each seg As ITUAPI.IDWM.LineSegment In lineSegments
                    border.AddRange(seg.Points)
                Next
                border = RemovePointsNotInsideWindow(rectBounds, border) 'remove points not inside the window
                border = RemovePointsNotInsideContour(visibleRegion, border) 'remove points not inside visible contour
                ' Border points are thinned so that no two lie closer than the minimum spacing,
                ' and earlier points win.
                border = RemoveCloseGridPoints(border, minDistanceBetweenPoints) 'remove points too close to other points

                If border.Count > 0 Then grid.AddRange(border)
                If dum.Count > 0 Then grid.AddRange(dum)
            Else
                'now need to calculate the general form of the 
                Dim polyBorders As List(Of List(Of PointF)) = Me.RetrieveClosedCountrySegmentsRegion(obj, DefinedByIDWM)

                Dim rectBounds As List(Of PointF)
                If obj.IsWindowDefined Then
                    rectBounds = New List(Of PointF) From {
                        Antenna.GlobalRoutines.PtDegToRad(obj.pos(0)),
                        Antenna.GlobalRoutines.PtDegToRad(obj.pos(1))
                  }
                Else
                    rectBounds = Main.ITU_IDWM.RetrieveCountryWindow(DefinedByIDWM)
                End If

                If polyBorders IsNot Nothing Then
                    Dim country As New List(Of PointF)
                    Dim border As New List(Of PointF)

                    For Each reg As List(Of PointF) In polyBorders 'for each individual polygon in the country
                        'now need to create the grid, and remove any pts outside of expected region

                        Dim windexy As List(Of PointF) = Main.ITU_IDWM.CalculateWindowForPoints(reg)
                        ' Each polygon gets its own grid window, so a country made of scattered
                        ' islands is not gridded over the open sea between them.
                        country = Me.GenerateGridWindow(windexy(0), windexy(1), minDistanceBetweenPoints, maxDistanceBetweenPoints, resolution, ct)
                        country = RemovePointsNotInsideWindow(rectBounds, country)
                        country = RemovePointsNotInsideContour(reg, country)
                        country = RemovePointsNotInsideContour(visibleRegion, country)

                        'now calculate the border of that country
                        border.AddRange(reg)
                        border = RemovePointsNotInsideWindow(rectBounds, border) 'remove points not inside the window
                        border = RemovePointsNotInsideContour(visibleRegion, border) 'remove points not inside visible contour

                        ' A polygon smaller than the grid spacing can lose every grid point, so an
                        ' interior point from Geometry.PointInPolygon stands in to keep the
                        ' polygon represented.
                        If country.Count = 0 Then
                            Dim geo As New Geometry
                            Dim center As PointF? = geo.PointInPolygon(reg)
                            If center.HasValue Then country.Add(center.Value)
                            country = RemovePointsNotInsideWindow(rectBounds, country)
                            country = RemovePointsNotInsideContour(reg, country)
                            country = RemovePointsNotInsideContour(visibleRegion, country)
                        End If
                        ' Compared against the points already in the grid, so that points from
                        ' neighbouring polygons keep the minimum spacing.
                        country = RemoveCloseAdditionalGridPoints(country, grid, minDistanceBetweenPoints) 'remove points too close to other points


                        If country.Count > 0 Then grid.AddRange(country)
                    Next

                    border = RemoveCloseGridPoints(border, minDistanceBetweenPoints) 'remove points too close to other points
                    If border.Count > 0 Then grid.AddRange(border)
                End If

            End If
        Else

            ' The user positions are normalised in degrees first and then converted to radians for
            ' the IDWM calls.
            Dim full As List(Of PointF) = Antenna.GlobalRoutines.CorrectPoints(obj.pos.ToList)
            full = Antenna.GlobalRoutines.PtsDegToRad(full)
            Dim rectBounds As List(Of PointF) = Main.ITU_IDWM.CalculateWindowForPoints(full)

            Dim country As New List(Of PointF)

            'now need to create the grid, and remove any pts outside of expected region
            country = Me.GenerateGridWindow(rectBounds(0), rectBounds(1), minDistanceBetweenPoints, maxDistanceBetweenPoints, resolution, ct)
            country = RemovePointsNotInsideContour(full, country)
            country = RemovePointsNotInsideContour(visibleRegion, country)

            If blnIncludeBorder Then
                ' The polygon vertices themselves serve as border points, filtered for visibility
                ' and thinned.
                Dim b As List(Of PointF) = full
                b = RemovePointsNotInsideContour(visibleRegion, b) 'remove points not inside visible contour

                b = RemoveCloseGridPoints(b, minDistanceBetweenPoints) 'remove points too close to other points
                If b.Count > 0 Then grid.AddRange(b)
            End If

            If country.Count > 0 Then grid.AddRange(country)
        End If

        Return grid
    End Function

    ''' <summary>
    ''' grid points covering the rectangular window, which completely covers the Region
    ''' </summary>
    ''' <param name="LL"></param>
    ''' <param name="UR"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GenerateGridWindow(LL As PointF, UR As PointF, minDistanceBetweenPoints As Single, maxDistanceBetweenPoints As Single, resolution As Single, ct As System.Threading.CancellationToken) As List(Of PointF)
        'using the LL and UR specifications, determine the grid splits for that rectangular range

        Dim grid As New List(Of PointF) 'to store the points

        Dim pt_top As PointF = New PointF(LL.X, UR.Y)
        Dim pt_left As PointF = LL
        Dim pt_bottom As PointF = LL
        Dim pt_right As PointF = New PointF(UR.X, LL.Y)

        ' Measured between (LL.X, UR.Y) and LL, which share X, so this is the north-south extent;
        ' its spacing is reused for the east-west rows.
        Dim sngWidth As Single = Main.ITU_IDWM.CalculateDistanceBetweenPoints(pt_top, pt_left) 'width
        Dim sngD1 As Single = Math.Min(Math.Max(minDistanceBetweenPoints, sngWidth / resolution), maxDistanceBetweenPoints)

        Dim lstY As New List(Of PointF) 'y interval points
        If sngWidth < sngD1 * 2 Then
            lstY.Add(New PointF(pt_top.X, (pt_top.Y + pt_bottom.Y) / 2))
        Else
            lstY = Main.ITU_IDWM.CalculateCoordinateLine(pt_top, pt_bottom, CInt(sngWidth / sngD1) + 1)
        End If

        For Each ptY As PointF In lstY
            Dim pt_yleft As PointF = New PointF(pt_top.X, ptY.Y)
            Dim pt_yright As PointF = New PointF(pt_right.X, ptY.Y)

            ' Each row's length is measured on its own, so rows on the same window can receive
            ' different numbers of points.
            Dim sngWidthX As Single = Main.ITU_IDWM.CalculateDistanceBetweenPoints(pt_yleft, pt_yright)
            'this line is the width of the LL/UR

            Dim lstX As New List(Of PointF)
            If sngWidthX < sngD1 * 2 Then
                lstX.Add(New PointF((pt_top.X + pt_right.X) / 2, ptY.Y))
            Else
                lstX = Main.ITU_IDWM.CalculateCoordinateLine(pt_yleft, pt_yright, CInt(sngWidthX / sngD1) + 1)
            End If

            For Each pt As PointF In lstX
                grid.Add(pt)
            Next
            ct.ThrowIfCancellationRequested()
        Next

        Return grid
    End Function

    ''' <summary>
    ''' A window is exactly two points, lower-left and upper-right; any other count never contains a
    ''' point. When UR.X is less than LL.X, the window crosses the antimeridian. For example, LL.X =
    ''' 3 and UR.X = -3 radians accept X = 3.1 through the pt.X &gt;= LL.X test. Latitude never
    ''' wraps.
    ''' </summary>
    Private Function PointInsideWindow(window As List(Of PointF), pt As PointF) As Boolean
        'could add the ability to use longitude to calculate inside window

        If window.Count = 2 Then
            Dim LL As PointF = window.Item(0)
            Dim UR As PointF = window.Item(1)

            If (pt.X >= LL.X AndAlso pt.X <= UR.X) OrElse (UR.X < LL.X AndAlso (pt.X >= LL.X OrElse pt.X <= UR.X)) Then
                If pt.Y >= LL.Y AndAlso pt.Y <= UR.Y Then
                    Return True
                End If
            End If
        End If

        Return False
    End Function

    Private Function RemovePointsNotInsideWindow(window As List(Of PointF), grid As List(Of PointF)) As List(Of PointF)
        Dim rtn As New List(Of PointF)

        For Each pt As PointF In grid
            If PointInsideWindow(window, pt) Then
                rtn.Add(pt)
            End If
        Next

        Return rtn
    End Function

    Private Function RemovePointsNotInsideITURegion(region As Integer, grid As List(Of PointF)) As List(Of PointF)
        Dim rtn As New List(Of PointF)

        For Each pt As PointF In grid
            ' RegionFromPoint gives the ITU region number for a point in radians, compared with
            ' the 1 to 3 derived from the XR code.
            Dim CalcReg As Integer = Main.ITU_IDWM.RegionFromPoint(pt)
            If CalcReg = region Then
                rtn.Add(pt)
            End If
        Next

        Return rtn
    End Function
    Private Function RemovePointsNotInsideContour(cont As List(Of PointF), grid As List(Of PointF)) As List(Of PointF)
        Dim rtn As New List(Of PointF)

        'get the contour that is visible around the earth
        For Each pt As PointF In grid
            ' cont is a closed contour in radians, either the visibility contour or a region
            ' polygon.
            If Main.ITU_IDWM.CalculatePointInsideContour(pt, cont) Then
                rtn.Add(pt)
            End If
        Next

        Return rtn
    End Function

    ''' <summary>
    ''' Works on a copy so the caller's list is left unchanged. Each kept point i removes every
    ''' later point closer than the minimum. The inner loop walks downward so RemoveAt does not
    ''' shift indices still to be visited. Once i passes the shrunken count, the inner loop is empty
    ''' and nothing is read out of range.
    ''' </summary>
    Private Function RemoveCloseGridPoints(pts As List(Of PointF), minDistanceBetweenPoints As Single) As List(Of PointF)
        Dim rtn As New List(Of PointF)
        For Each pt As PointF In pts
            rtn.Add(pt)
        Next

        For i As Integer = 0 To rtn.Count - 1
            For j As Integer = rtn.Count - 1 To i + 1 Step -1
                Dim dist As Single = Main.ITU_IDWM.CalculateDistanceBetweenPoints(rtn.Item(i), rtn.Item(j))
                If dist < minDistanceBetweenPoints Then
                    rtn.RemoveAt(j)
                End If
            Next
        Next

        Return rtn
    End Function

    ''' <summary>
    ''' Keeps a new point only when it is at least the minimum distance from every existing point;
    ''' the new points are not checked against each other.
    ''' </summary>
    Private Function RemoveCloseAdditionalGridPoints(newPts As List(Of PointF), existingPts As List(Of PointF), minDistanceBetweenPoints As Single) As List(Of PointF)
        Dim rtn As New List(Of PointF)

        For Each newPt As PointF In newPts
            Dim blnTooClose As Boolean = False
            For Each existingpt As PointF In existingPts
                Dim dist As Single = Main.ITU_IDWM.CalculateDistanceBetweenPoints(newPt, existingpt)
                If dist < minDistanceBetweenPoints Then
                    blnTooClose = True
                    Exit For
                End If
            Next

            If blnTooClose = False Then rtn.Add(newPt)
        Next

        Return rtn
    End Function

    ''' <summary>
    ''' Is a given location inside of the service area
    ''' </summary>
    ''' <param name="lst">Points (in degrees, East Positive, West Negative)</param>
    ''' <returns></returns>
    ''' <remarks>This function doesn't check if POINT is visible to the satellite AND the earth. This function only checks to see if the point is within the regions of the service area and not insdie any exclusion zones</remarks>
    Private Function CheckInsideSA(lst As List(Of PointF), objProgress As IProgress(Of Coordination.ProgressEventArgs), ct As System.Threading.CancellationToken) As List(Of PointF)
        Dim rtn As New List(Of PointF)

        Dim sngSatPos As Single = (Me.Data.sat_pos * System.Math.PI / 180) 'radians
        Dim visibleRegion As List(Of PointF) = Main.ITU_IDWM.SpaceElevationContour(sngSatPos, 0.0F, 0.0F) 'this doesn't change for a service area best to calculate outside of the loop

        If lst.Count > 0 Then
            Dim intCount As Integer = lst.Count
            ' Progress is reported about every 1%. For example, 1000 points give a step of 10, and
            ' fewer than 100 points give a step of 1.
            Dim intDiv As Integer = Math.Max(1, CInt(lst.Count / 100))
            For i As Integer = 0 To lst.Count - 1
                If objProgress IsNot Nothing Then
                    If i Mod intDiv = 0 Then
                        objProgress.Report(New Coordination.ProgressEventArgs(CInt((100 * i) / intCount), ""))
                    End If
                End If
                ' The visibility contour is passed in, so it is computed once per call rather than
                ' once per point.
                If Me.CheckInsideSA(lst.Item(i), visibleRegion) Then
                    rtn.Add(lst.Item(i))
                End If
                ct.ThrowIfCancellationRequested()
            Next
        End If

        Return rtn
    End Function

    ''' <summary>
    ''' When called alone, it computes the visibility contour itself. The point arrives in degrees
    ''' and is converted once here. Inclusion stops at the first matching region, and a match in any
    ''' exclusion region then forces False.
    ''' </summary>
    Private Function CheckInsideSA(pt As PointF, Optional visibleRegion As List(Of PointF) = Nothing) As Boolean

        If visibleRegion Is Nothing Then
            Dim sngSatPos As Single = (Me.Data.sat_pos * System.Math.PI / 180) 'radians
            visibleRegion = Main.ITU_IDWM.SpaceElevationContour(sngSatPos, 0.0F, 0.0F) 'this doesn't change for a service area best to calculate outside of the loop
        End If
        Dim blnInside As Boolean = False
        pt = Antenna.GlobalRoutines.PtDegToRad(pt)

        If Me.Data.regions IsNot Nothing Then
            For Each Region As ITUAPI.GIMS.Elements.ServiceArea_Region In Me.Data.regions
                If Me.CheckInsideRegion(Region, visibleRegion, pt) Then
                    blnInside = True
                    Exit For
                End If
            Next
        End If
        If Me.Data.ex_regions IsNot Nothing Then
            For Each Region As ITUAPI.GIMS.Elements.ServiceArea_Region In Me.Data.ex_regions
                If Me.CheckInsideRegion(Region, visibleRegion, pt) Then
                    blnInside = False
                    Exit For
                End If
            Next
        End If

        Return blnInside
    End Function

    ''' <summary>
    ''' Expects pt in radians. IDWM regions first check the optional window and visibility cheaply.
    ''' XR codes then compare the ITU region number, and country codes test each cached closed
    ''' polygon. Plain polygons must be visible and lie inside their positions converted to radians.
    ''' A region with no positions is never inside.
    ''' </summary>
    Private Function CheckInsideRegion(obj As ITUAPI.GIMS.Elements.ServiceArea_Region, visibleRegion As List(Of PointF), pt As PointF) As Boolean
        'returns if the space station service area inside or not
        Dim DefinedByIDWM As String = ""
        If obj.DefinedByIDWMCode(DefinedByIDWM) Then
            'first determine if possibly inside
            If (obj.IsWindowDefined = False OrElse Me.PointInsideWindow(Antenna.GlobalRoutines.PtsDegToRad(obj.pos.ToList), pt)) AndAlso Main.ITU_IDWM.CalculatePointInsideContour(pt, visibleRegion) Then 'point possibly inside
                If DefinedByIDWM = "XR1" OrElse DefinedByIDWM = "XR2" OrElse DefinedByIDWM = "XR3" Then
                    'For these - could get ITU regions 2, 3 and 4 if the window region is equal to the coordination region. 

                    'we need to establish which region it is in
                    Dim intReg As Integer = Main.ITU_IDWM.RegionFromPoint(pt)

                    If DefinedByIDWM = "XR1" Then
                        If intReg = 1 Then Return True Else Return False
                    ElseIf DefinedByIDWM = "XR2" Then
                        If intReg = 2 Then Return True Else Return False
                    ElseIf DefinedByIDWM = "XR3" Then
                        If intReg = 3 Then Return True Else Return False
                    End If
                Else
                    Dim polyBorders As List(Of List(Of PointF)) = Me.RetrieveClosedCountrySegmentsRegion(obj, DefinedByIDWM)
                    If polyBorders IsNot Nothing Then
                        For Each polyBorder As List(Of PointF) In polyBorders
                            If Main.ITU_IDWM.CalculatePointInsideContour(pt, polyBorder) Then Return True
                        Next
                    End If
                End If
            End If
        Else
            'first determine if possibly inside
            If Main.ITU_IDWM.CalculatePointInsideContour(pt, visibleRegion) AndAlso obj.pos IsNot Nothing AndAlso obj.pos.Count > 0 Then
                ' The polygon is converted from degrees on every call because plain polygons are
                ' not cached here.
                Return Main.ITU_IDWM.CalculatePointInsideContour(pt, Antenna.GlobalRoutines.PtsDegToRad(obj.pos.ToList).ToList)
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' Shifts every region's positions by the change in longitude and only afterwards stores the
    ''' new sat_pos, because each region's shift needs the old value.
    ''' </summary>
    Private Sub PerformMoveOrbitalLocation(degSatPos As Single)

        'move each of the points
        If Me.Data.regions IsNot Nothing AndAlso Me.Data.regions.Count > 0 Then
            For Each Region As ITUAPI.GIMS.Elements.ServiceArea_Region In Me.Data.regions
                PerformMoveOrbitalLocationRegion(Region, Data.sat_pos, degSatPos)
            Next
        End If
        If Me.Data.ex_regions IsNot Nothing AndAlso Me.Data.ex_regions.Count > 0 Then
            For Each Region As ITUAPI.GIMS.Elements.ServiceArea_Region In Me.Data.ex_regions
                PerformMoveOrbitalLocationRegion(Region, Data.sat_pos, degSatPos)
            Next
        End If

        'update the sat position
        Data.sat_pos = degSatPos
    End Sub

    Private Sub PerformMoveOrbitalLocationRegion(obj As ITUAPI.GIMS.Elements.ServiceArea_Region, oldSatPos As Single, newSatPos As Single)
        If obj.pos IsNot Nothing AndAlso obj.pos.Count > 0 Then
            ' ClearCache is called before the positions change, so later lookups do not reuse
            ' outlines derived from the old positions.
            obj.ClearCache()
            For i As Integer = 0 To obj.pos.Count - 1
                obj.pos(i) = MovePoint(oldSatPos, newSatPos, obj.pos(i))
            Next
        End If
    End Sub

    Private Function MovePoint(oldSatPos As Single, newSatPos As Single, pt As PointF) As PointF
        ' The point moves by the same amount as the satellite. For example, sat_pos 10 moving to
        ' 30 takes X = -5 to 15 before CorrectPoint is applied.
        pt.X -= oldSatPos 'correct rotation
        pt.X += newSatPos 'add new value
        Return Antenna.GlobalRoutines.CorrectPoint(pt)
    End Function

    ''' <summary>
    ''' return the satellite segments associated to the region
    ''' </summary>
    ''' <returns></returns>
    Private Function RetrieveCountrySegmentsRegion(obj As ITUAPI.GIMS.Elements.ServiceArea_Region, ctryCode As String) As List(Of ITUAPI.IDWM.LineSegment)
        ' Country segments are fetched from the IDWM once per region object and kept sorted in
        ' descending order.
        If obj.cachedCountryCodeSegments Is Nothing Then 'then refill
            obj.cachedCountryCodeSegments = Main.ITU_IDWM.RetrieveCountrySegments(ctryCode)
            obj.cachedCountryCodeSegments.Sort()
            obj.cachedCountryCodeSegments.Reverse()
        End If
        Return obj.cachedCountryCodeSegments
    End Function
    ''' <summary>
    ''' Turns the country segments into closed polygons. Segments that are already closed are taken
    ''' as they are. The rest are chained by appending any segment whose first point equals the
    ''' current chain's last point, and a chain is taken once it closes. A pass over the list that
    ''' joins nothing throws rather than looping forever. The polygons are cached on the region.
    ''' </summary>
    Private Function RetrieveClosedCountrySegmentsRegion(obj As ITUAPI.GIMS.Elements.ServiceArea_Region, ctryCode As String) As List(Of List(Of PointF))

        If obj.cachedClosedCountrySegments Is Nothing Then

            Dim lines As List(Of ITUAPI.IDWM.LineSegment) = RetrieveCountrySegmentsRegion(obj, ctryCode)

            Dim polyBorders As New List(Of List(Of PointF))
            ' The loop walks backward so that removing item i leaves the indices still to be
            ' visited unchanged.
            For i As Integer = lines.Count - 1 To 0 Step -1
                If lines.Item(i).IsClosed Then
                    polyBorders.Add(lines.Item(i).Points)
                    lines.Remove(lines.Item(i))
                End If
            Next

            'now we sort through the other ones.
            Do While lines.Count <> 0
                Dim cnt As Integer = lines.Count


                Dim itm As ITUAPI.IDWM.LineSegment = lines.Item(0)
                ' lines(0) is the chain being built; candidates are scanned from the end, and the
                ' chain stops growing as soon as it closes.
                For i As Integer = lines.Count - 1 To 1 Step -1
                    If ITUAPI.IDWM.LineSegment.EqualPoints(lines.Item(i).Points.First, itm.Points.Last) Then
                        For Each pt As PointF In lines.Item(i).Points
                            itm.Points.Add(pt)
                        Next
                        lines.Remove(lines.Item(i))

                        If itm.IsClosed Then
                            ' A clone of the closed chain's points is stored, so later changes to
                            ' the segment do not alter the stored polygon.
                            polyBorders.Add(itm.Clone.Points)
                            lines.Remove(itm)
                            'this is a polyBorders Item, or at least should be
                            Exit For
                        End If
                    End If
                Next

                If lines.Count = cnt Then
                    Throw New ServiceArea_SpaceStationException("Unable to close country contours")
                End If
            Loop

            obj.cachedClosedCountrySegments = polyBorders
        End If

        Return obj.cachedClosedCountrySegments
    End Function

    ''' <summary>
    ''' Computes the outline of an IDWM region once and caches it. The country lines are clipped to
    ''' the visibility contour, splitting each line into visible runs and adding crossing points
    ''' where exactly one is found. The arcs of the contour that fall inside the region are then
    ''' added, so the drawn shape is closed along the edge of visibility. Plain regions cache their
    ''' own polygon instead.
    ''' </summary>
    Private Function RetrievePointsToDrawRegion(obj As ITUAPI.GIMS.Elements.ServiceArea_Region, sngSatPosRad As Single) As List(Of List(Of PointF))
        'return the points to draw depending on the obj passed
        'returns in degrees, whereas everywhere else uses radians. 

        If obj.cachedPointsToDraw Is Nothing Then
            Dim retLst As New List(Of List(Of PointF))
            Dim DefinedByIDWM As String = ""
            If obj.DefinedByIDWMCode(DefinedByIDWM) Then
                Dim lines As List(Of ITUAPI.IDWM.LineSegment)
                If obj.IsWindowDefined Then
                    lines = Main.ITU_IDWM.RetrieveCountrySegments(DefinedByIDWM, Antenna.GlobalRoutines.PtDegToRad(obj.pos(0)), Antenna.GlobalRoutines.PtDegToRad(obj.pos(1)))
                Else
                    lines = Main.ITU_IDWM.RetrieveCountrySegments(DefinedByIDWM)
                End If

                'this is not expected to be over the landsat window
                For Each Line As ITUAPI.IDWM.LineSegment In lines
                    retLst.Add(Line.Points)
                Next

                Dim satContour As List(Of PointF) = Main.ITU_IDWM.SpaceElevationContour(sngSatPosRad, 0.0F, 0.0F) 'calculate satellite contour

                'now remove parts of the contour that aren't in the main area
                Dim newPts As List(Of List(Of PointF)) = New List(Of List(Of PointF))
                For Each sngL As List(Of PointF) In retLst
                    Dim tmp As New List(Of PointF)


                    ' prevState is Nothing at the first point, so no crossing is searched before
                    ' there is a previous point to form a segment.
                    Dim prevP As Nullable(Of PointF) = Nothing
                    Dim prevState As Nullable(Of Boolean) = Nothing
                    For Each pt As PointF In sngL
                        If Main.ITU_IDWM.CalculatePointInsideContour(pt, satContour) Then 'pt is visible
                            If prevState.HasValue AndAlso prevState.Value = False Then
                                'start of line, previous point was not visible
                                Dim tmp2 As List(Of PointF) = New List(Of PointF)
                                ' Entering visibility: the crossing with the contour starts the
                                ' new run, so the drawn line reaches the edge.
                                If Main.ITU_IDWM.CalculateLineCross(New List(Of PointF) From {prevP.Value, pt}, satContour, tmp2) Then
                                    If tmp2.Count = 1 Then tmp.Add(tmp2.Item(0))
                                End If
                            End If
                            tmp.Add(pt)
                            prevState = True
                        Else 'not visible
                            If prevState.HasValue AndAlso prevState.Value = True Then
                                'end of line. add a point if it was at the end of a line
                                Dim tmp2 As List(Of PointF) = New List(Of PointF)
                                ' Leaving visibility: the crossing ends the run, and a copy of the
                                ' run is stored because tmp is cleared and reused.
                                If Main.ITU_IDWM.CalculateLineCross(New List(Of PointF) From {prevP.Value, pt}, satContour, tmp2) Then
                                    If tmp2.Count = 1 Then tmp.Add(tmp2.Item(0))
                                End If
                                If tmp.Count > 0 Then
                                    Dim tmp3 As New List(Of PointF)
                                    tmp3.AddRange(tmp)
                                    newPts.Add(tmp3) 'create a new line
                                End If
                                tmp.Clear()
                            End If
                            prevState = False
                        End If
                        prevP = pt
                    Next
                    ' A line that ends while still visible would otherwise be dropped.
                    If tmp.Count > 0 Then
                        Dim tmp3 As New List(Of PointF)
                        tmp3.AddRange(tmp)
                        newPts.Add(tmp3) 'create a new line
                    End If
                Next

                Dim coReg As New List(Of PointF) 'actual points to draw
                Dim insideState As Nullable(Of Boolean) = Nothing
                Dim prevPt As Nullable(Of PointF) = Nothing
                ' Walks the visibility contour itself; each stretch that lies inside the region
                ' becomes one line, capped where it crosses a country line.
                For Each sngPos As PointF In satContour
                    If Me.CheckInsideRegion(obj, satContour, sngPos) Then
                        If insideState.HasValue AndAlso insideState.Value = False Then
                            'crossed the border, 
                            Dim tmp As New List(Of PointF)
                            For Each objPg As List(Of PointF) In retLst
                                If Main.ITU_IDWM.CalculateLineCross(New List(Of PointF) From {prevPt.Value, sngPos}, objPg, tmp) AndAlso tmp.Count = 1 Then
                                    coReg.Add(tmp.Item(0))
                                    Exit For
                                End If
                            Next
                        End If
                        coReg.Add(sngPos)
                        insideState = True
                    Else 'not inside
                        If insideState.HasValue AndAlso insideState.Value = True Then

                            Dim tmp As New List(Of PointF)
                            For Each objPg As List(Of PointF) In retLst
                                If Main.ITU_IDWM.CalculateLineCross(New List(Of PointF) From {prevPt.Value, sngPos}, objPg, tmp) AndAlso tmp.Count = 1 Then
                                    coReg.Add(tmp.Item(0))
                                    Exit For
                                End If
                            Next

                            If coReg.Count > 0 Then
                                Dim tmp2 As New List(Of PointF)
                                tmp2.AddRange(coReg)
                                newPts.Add(tmp2) 'create a new line
                            End If
                            coReg.Clear()
                        End If
                        insideState = False
                    End If
                    prevPt = sngPos
                Next
                ' A stretch still open when the contour ends is stored as its own line.
                If coReg.Count > 0 Then
                    Dim tmp2 As New List(Of PointF)
                    tmp2.AddRange(coReg)
                    newPts.Add(tmp2) 'create a new line
                End If

                obj.cachedPointsToDraw = newPts
            Else
                ' Plain polygons are drawn from their own positions converted to radians, with no
                ' visibility clipping.
                retLst.Add(Antenna.GlobalRoutines.PtsDegToRad(obj.pos.ToList))
                obj.cachedPointsToDraw = retLst
            End If
        End If

        Return obj.cachedPointsToDraw
    End Function

#End Region

#End Region
End Class
End Namespace
