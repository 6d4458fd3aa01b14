Imports ZendaDor.Antenna_SpaceStation

Namespace BeamDataObjects
''' <summary>
''' The gain contour item's tree-viewer and beam-plot sides: the IBeamDataViewer and IBeamViewer
''' members, cloning for undo, and the edit commands its menus and toolbar call.
''' </summary>
Partial Public Class bContourData

#Region "IBeamDataViewer"

    ''' <summary>
    ''' Remembers the tree viewer and the node. The edit commands later call cBeamDataViewer, and
    ''' UpdateNode and RemoveNode use objNode, so this must run before any of them.
    ''' </summary>
    Public Sub SetNode(ByVal parent As ctrlBeamDataViewer, ByVal node As TreeNode) Implements ctrlBeamDataViewer.IBeamDataViewer.SetNode
        cBeamDataViewer = parent
        objNode = node
    End Sub

    ''' <summary>
    ''' Returns True with a message when the item cannot be used: no contour type chosen, no
    ''' antenna, or an antenna whose Test() returns text. An empty Test() result means no error.
    ''' </summary>
    Public Function IsError(ByRef strErrorText As String, ByRef strButtonText As String, ByRef imgButton As Image) As Boolean Implements ctrlBeamDataViewer.IBeamDataViewer.IsError
        If type = typContour.NoData Then
            strErrorText = "No gain contour data has been chosen for this beam."
            ' No button is offered for NoData; imgButton is not set on any path.
            strButtonText = ""
            Return True
        End If
        Dim ant = Antenna()
        Dim strTest As String = If(ant Is Nothing, "The gain contour data has not been set.", ant.Test())
        If strTest = "" Then Return False
        strErrorText = strTest
        ' The button text matches what ErrorButton does for each type. GIMS regenerates from GIMS
        ' and Simple from Simple, while Custom gets no button because ErrorButton does nothing for
        ' it.
        strButtonText = If(type = typContour.GIMS, "GIMS Settings", If(type = typContour.Simple, "Simple Settings", ""))
        Return True
    End Function

    ''' <summary>
    ''' Takes sender as the viewer for later edits, and redraws only when the regeneration returns
    ''' True.
    ''' </summary>
    Public Sub ErrorButton(ByVal sender As ctrlBeamDataViewer, ByVal node As TreeNode) Implements ctrlBeamDataViewer.IBeamDataViewer.ErrorButton
        cBeamDataViewer = sender
        Dim blnChanged As Boolean = False
        If type = typContour.GIMS Then blnChanged = Antenna_GenerateFromGIMS()
        If type = typContour.Simple Then blnChanged = Antenna_GenerateFromSimple()
        If blnChanged Then sender.RefreshDisplay(False)
    End Sub

    Public Function ToBeamDiagram(ByVal sender As ctrlBeamDataViewer, ByVal node As TreeNode) As ctrlBeamViewer.Diagram Implements ctrlBeamDataViewer.IBeamDataViewer.ToBeamDiagram
        ' NoData has nothing to plot, so no diagram is added for it.
        If type = typContour.NoData Then Return Nothing
        ' An empty DiagramName falls back to the node's name from GlobalRoutines.NodeToName.
        Return New ctrlBeamViewer.Diagram(If(DiagramName = "", GlobalRoutines.NodeToName(node), DiagramName), Me, DiagramColor, DiagramWidth)
    End Function

    Public Function ToAGGSODiagram(ByVal sender As ctrlBeamDataViewer, ByVal node As TreeNode) As ctrlAGGSOViewer.Diagram Implements ctrlBeamDataViewer.IBeamDataViewer.ToAGGSODiagram
        Return Nothing
    End Function

    ''' <summary>
    ''' One method serves both interfaces, so the tree and the plot read the same position.
    ''' </summary>
    Public Function OrbitalPosition() As Single? Implements ctrlBeamDataViewer.IBeamDataViewer.OrbitalPosition, ctrlBeamViewer.IBeamViewer.OrbitalPosition
        Return OrbitalLocation
    End Function

    Public Function CheckChildrenForDiagrams() As Boolean Implements ctrlBeamDataViewer.IBeamDataViewer.CheckChildrenForDiagrams
        Return True
    End Function

    Public Function AllowNodeLabelEdit() As Boolean Implements ctrlBeamDataViewer.IBeamDataViewer.AllowNodeLabelEdit
        ' The node's label cannot be edited in the tree.
        Return False
    End Function

    Public Function ToContextMenu() As ContextMenuStrip Implements ctrlBeamDataViewer.IBeamDataViewer.ToContextMenu
        ConstructMenu()
        Return objMenu
    End Function

    Public Function ToToolBar() As ToolStrip Implements ctrlBeamDataViewer.IBeamDataViewer.ToToolBar
        ConstructToolBar()
        Return objToolBar
    End Function

    ''' <summary>A copy of the data (for undo and copying); node, viewers and menus are not copied.</summary>
    Public Function Clone() As ctrlBeamDataViewer.IBeamDataViewer Implements ctrlBeamDataViewer.IBeamDataViewer.Clone
        ' Serves as the undo snapshot: every edit command passes Me.Clone to AddUndoOperation
        ' before it changes anything.
        Dim obj As New bContourData
        With obj
            .DiagramName = DiagramName
            .DiagramColor = DiagramColor
            .DiagramWidth = DiagramWidth
            .typGain = typGain
            .type = type
            .OrbitalLocation = OrbitalLocation
            .blnCoPolar = blnCoPolar
            ' Each antenna object that is present is given its own Clone rather than the same
            ' reference; a missing one stays Nothing.
            If dCustom IsNot Nothing Then .dCustom = CType(dCustom.Clone, Custom)
            If dGIMS IsNot Nothing Then .dGIMS = CType(dGIMS.Clone, Antenna_SpaceStation.GIMS)
            If _dSimple IsNot Nothing Then .dSimple = CType(_dSimple.Clone, Simple)
            .blnCustomEditable = blnCustomEditable
            .AllowUndoRedo = AllowUndoRedo
            .AllowRemove = AllowRemove
        End With
        Return obj
    End Function

    Public Function ICloneable_Clone() As Object Implements ICloneable.Clone
        Return Clone()
    End Function

    Public Function MoveOrbitalLocationMessage(ByVal node As TreeNode) As ctrlMessageList.Item Implements ctrlBeamDataViewer.IBeamDataViewer.MoveOrbitalLocationMessage
        ' This is only an informational message: MoveOrbitalLocation always keeps the item and
        ' moves its data.
        Return New ctrlMessageList.Item(ctrlMessageList.ItemType.typMessage, "The gain contours are moved with the orbital position.", Me, GlobalRoutines.NodeToName(node))
    End Function

    ''' <summary>The antenna data follow the satellite; a GIMS diagram becomes Custom data when it moves.</summary>
    Public Sub MoveOrbitalLocation(ByVal node As TreeNode, ByVal oldSatPos As Single, ByVal newSatPos As Single, ByRef blnRemove As Boolean) Implements ctrlBeamDataViewer.IBeamDataViewer.MoveOrbitalLocation
        ' The item is kept; its data move with the satellite.
        blnRemove = False
        ' The antenna is taken before OrbitalLocation changes. OrbitalLocation is updated even
        ' when there is no antenna to move.
        Dim ant = Antenna()
        OrbitalLocation = newSatPos
        If ant Is Nothing Then Exit Sub
        ' MoveOrbitalPosition returns the moved diagram. Its type, not the current type, decides
        ' which field receives it.
        Dim moved = ant.MoveOrbitalPosition(newSatPos)
        ' Only a Custom result switches type. A result that is none of the three types is not
        ' stored.
        If TypeOf moved Is Custom Then
            dCustom = CType(moved, Custom)
            type = typContour.Custom
        ElseIf TypeOf moved Is Antenna_SpaceStation.GIMS Then
            dGIMS = CType(moved, Antenna_SpaceStation.GIMS)
        ElseIf TypeOf moved Is Simple Then
            dSimple = CType(moved, Simple)
        End If
        ' The node is refreshed after the data, and possibly the type, have changed.
        UpdateNode(objNode)
    End Sub

    Public Sub DisposeIBeamDataViewer() Implements ctrlBeamDataViewer.IBeamDataViewer.DisposeIBeamDataViewer
        ' Both fields are cleared after disposal. A second call then does nothing, and mnu_Click
        ' rebuilds the toolbar when it next needs it.
        If objMenu IsNot Nothing Then objMenu.Dispose()
        If objToolBar IsNot Nothing Then objToolBar.Dispose()
        objMenu = Nothing
        objToolBar = Nothing
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' disposedValue makes repeat Dispose calls do nothing.
        If Not disposedValue Then
            DisposeIBeamDataViewer()
            DisposeIBeamViewer()
            disposedValue = True
        End If
    End Sub

    ''' <summary>
    ''' Sets undo and redo state, tooltips and the GXT-lookup tick from the current data. The Custom
    ''' edit buttons are enabled only when blnCustomEditable is set and dCustom exists, so a compare
    ''' copy or an item without Custom data cannot be edited from here.
    ''' </summary>
    Private Sub UpdateToolBarItems()
        toolUndo.Enabled = UndoEnabled()
        toolUndo.ToolTipText = UndoText()
        toolRedo.Enabled = RedoEnabled()
        toolRedo.ToolTipText = RedoText()
        toolCustomLookupGXT.Checked = dCustom IsNot Nothing AndAlso dCustom.blnUseGXTGainLookup
        Dim blnEdit As Boolean = blnCustomEditable AndAlso dCustom IsNot Nothing
        For Each t As ToolStripItem In {toolCustomAddBore, toolCustomAddContour, toolCustomAddContourEllipse, toolCustomImportGXT, toolCustomClear, toolCustomPaste}
            t.Enabled = blnEdit
        Next
    End Sub

    ''' <summary>
    ''' The menu counterpart of UpdateToolBarItems, with the same enable rule but no tooltips.
    ''' </summary>
    Private Sub UpdateContextMenuItems()
        mnuUndo.Enabled = UndoEnabled()
        mnuRedo.Enabled = RedoEnabled()
        mnuCustomLookupGXT.Checked = dCustom IsNot Nothing AndAlso dCustom.blnUseGXTGainLookup
        Dim blnEdit As Boolean = blnCustomEditable AndAlso dCustom IsNot Nothing
        For Each m As ToolStripItem In {mnuCustomAddBore, mnuCustomAddContour, mnuCustomAddContourEllipse, mnuCustomImportGXT, mnuCustomClear, mnuCustomPaste}
            m.Enabled = blnEdit
        Next
    End Sub

    ''' <summary>Each menu item does what the toolbar item of the same name does.</summary>
    Private Sub mnu_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Most menu clicks are forwarded to the matching toolbar item, so the toolbar must exist
        ' even when only the menu has been shown.
        If objToolBar Is Nothing Then ConstructToolBar()
        Dim strName As String = DirectCast(sender, ToolStripItem).Name
        ' Roll, pitch and yaw have no toolbar item. They run directly and redraw only when
        ' PointCustom changed the data.
        If strName = mnuCustomRoll.Name OrElse strName = mnuCustomPitch.Name OrElse strName = mnuCustomYaw.Name Then
            If PointCustom(strName) Then cBeamDataViewer.RefreshDisplay(False)
            Exit Sub
        End If
        ' Maps a menu name to a toolbar name by dropping "mnu" and prefixing "tool", with two
        ' renamed items. For example, "mnuCustomClear" becomes "toolCustomClear",
        ' "mnuCustomExportGXT" becomes "toolExportGXT" and "mnuGIMSCustomOpenGIMS" becomes
        ' "toolGIMSOpenGIMS".
        strName = "tool" & strName.Substring(3).Replace("CustomExportGXT", "ExportGXT").Replace("GIMSCustomOpenGIMS", "GIMSOpenGIMS")
        ' Only the toolbar items listed here can be reached; a menu name with no match does
        ' nothing.
        For Each t As ToolStripItem In {toolUndo, toolRedo, toolTypeNone, toolTypeCustom, toolTypeGIMS, toolTypeSimple, toolCompareCustom, toolCompareGIMS,
                                        toolCompareSimple, toolCompareOther, toolImportToCustom, toolExportGXT, toolRemove, toolCustomLookupGXT, toolCustomAddBoreLatLong,
                                        toolCustomAddBoreCapture, toolCustomAddContourFromFile, toolCustomAddContourElev, toolCustomAddContourITURegion1,
                                        toolCustomAddContourITURegion2, toolCustomAddContourITURegion3, toolCustomAddContourCapture, toolCustomAddContourEllipse,
                                        toolCustomImportGXT, toolCustomClear, toolCustomPaste, toolGIMSSettings, toolGIMSOpenGIMS, toolSimpleSettings}
            If t.Name = strName Then
                tool_Click(t, e)
                Exit For
            End If
        Next
    End Sub

#End Region

#Region "Edit Commands"

    ''' <summary>
    ''' Re-points the Custom diagram by an angle (degrees) asked for: roll shifts every bore sight
    ''' and contour point in latitude, pitch in longitude, and yaw turns them about the first bore
    ''' sight (or the first contour point).
    ''' </summary>
    Private Function PointCustom(ByVal strMenu As String) As Boolean
        ' There is nothing to re-point without Custom data.
        If dCustom Is Nothing OrElse dCustom.Data Is Nothing Then Return False
        ' Any name other than the roll or pitch item is treated as yaw.
        Dim strTitle As String = If(strMenu = mnuCustomRoll.Name, "Roll", If(strMenu = mnuCustomPitch.Name, "Pitch", "Yaw"))
        Dim dblAngle As Double
        ' A cancelled box returns an empty string, which fails TryParse. A zero angle is refused
        ' as well, so neither records an undo step. The angle is parsed in the current culture.
        If Not Double.TryParse(InputBox(strTitle & " angle (degrees):", strTitle & " Satellite", "0"), dblAngle) OrElse dblAngle = 0 Then Return False
        Dim pts As New List(Of PointF)
        If dCustom.Data.bore IsNot Nothing Then pts.AddRange(dCustom.Data.bore.Select(Function(b) b.pos))
        ' Contours without points are skipped, so they neither give the yaw centre nor get moved.
        If dCustom.Data.cont IsNot Nothing Then pts.AddRange(dCustom.Data.cont.Where(Function(c) c.pos IsNot Nothing).SelectMany(Function(c) c.pos))
        ' With no bore sights and no contour points, nothing changes and no undo step is recorded.
        If pts.Count = 0 Then Return False
        Dim centre As PointF = pts(0)
        ' Sine and cosine are worked out once, outside the per-point function.
        Dim sinA As Double = Math.Sin(dblAngle * Math.PI / 180), cosA As Double = Math.Cos(dblAngle * Math.PI / 180)
        Dim move As Func(Of PointF, PointF) =
            Function(p)
                ' Roll and pitch add the angle in degrees straight to latitude (Y) or longitude
                ' (X). For example, a roll of 5 moves (10, 40) to (10, 45).
                If strTitle = "Roll" Then Return New PointF(p.X, CSng(p.Y + dblAngle))
                If strTitle = "Pitch" Then Return New PointF(CSng(p.X + dblAngle), p.Y)
                ' Yaw rotates anticlockwise in the longitude-latitude plane about centre. With
                ' centre (10, 0), an angle of 90 and the point (11, 0), dx = 1 and dy = 0 give (10
                ' + 1·0 − 0·1, 0 + 1·1 + 0·0) = (10, 1).
                Dim dx As Double = p.X - centre.X, dy As Double = p.Y - centre.Y
                Return New PointF(CSng(centre.X + dx * cosA - dy * sinA), CSng(centre.Y + dx * sinA + dy * cosA))
            End Function
        ' The snapshot is taken before any point moves, and the viewer is told before and after
        ' the change; every edit command uses this same bracket.
        AddUndoOperation(strTitle & " Satellite", Me.Clone)
        cBeamDataViewer.OnBeforeObjectChanged(strTitle & " Satellite", Me)
        If dCustom.Data.bore IsNot Nothing Then
            For Each b In dCustom.Data.bore
                b.pos = move(b.pos)
            Next
        End If
        If dCustom.Data.cont IsNot Nothing Then
            For Each c In dCustom.Data.cont.Where(Function(x) x.pos IsNot Nothing)
                ' Each contour gets a new point array built from its old one.
                c.pos = c.pos.Select(move).ToArray
            Next
        End If
        cBeamDataViewer.OnAfterObjectChanged(Me)
        Return True
    End Function

    Private Function GainDialog(ByVal strTitle As String, ByRef sngGain As Single) As Boolean
        ' Shows frmContour with the current gain. sngGain changes only on OK, and Using disposes
        ' the form on every return path.
        Using f As New frmContour
            f.Initialize(sngGain, strTitle)
            If f.ShowDialog(ParentForm) <> DialogResult.OK Then Return False
            sngGain = f.Gain
            Return True
        End Using
    End Function

    ''' <summary>Adds contour lines (degrees) as Custom contours with one undo step.</summary>
    Private Sub AddContours(ByVal strChange As String, ByVal sngGain As Single, ByVal lines As List(Of List(Of PointF)))
        ' Needs dCustom with Data. Every line gets the same gain, and all of them share one undo
        ' step, so one Undo removes them together. An empty list still records an undo step.
        AddUndoOperation(strChange, Me.Clone)
        cBeamDataViewer.OnBeforeObjectChanged(strChange, Me)
        For Each line In lines
            ' AddToArray returns an array holding the new contour, which replaces
            ' dCustom.Data.cont.
            dCustom.Data.cont = AddToArray(Of ITUAPI.GIMS.Elements.Contour)(dCustom.Data.cont, New ITUAPI.GIMS.Elements.Contour With {.gain = sngGain, .pos = line.ToArray})
        Next
        cBeamDataViewer.OnAfterObjectChanged(Me)
    End Sub

    Private Sub AddBoresight(ByVal obj As ITUAPI.GIMS.Elements.BoreSite)
        ' Needs dCustom with Data; the BoreSite object passed in is stored itself.
        AddUndoOperation("Add Custom Bore Sight", Me.Clone)
        cBeamDataViewer.OnBeforeObjectChanged("Add Custom Bore Sight", Me)
        dCustom.Data.bore = AddToArray(Of ITUAPI.GIMS.Elements.BoreSite)(dCustom.Data.bore, obj)
        cBeamDataViewer.OnAfterObjectChanged(Me)
    End Sub

    ''' <summary>Replaces the Custom data with the current GIMS or Simple diagram.</summary>
    Private Function ImportToCustom() As Boolean
        Dim strError As String = ""
        Dim objCustom As Custom = Nothing
        ' Only GIMS with data, or Simple, is converted. For Custom or NoData, objCustom stays
        ' Nothing and the error message is shown.
        If type = typContour.GIMS AndAlso dGIMS IsNot Nothing Then objCustom = dGIMS.ToCustom(strError, False)
        If type = typContour.Simple Then objCustom = dSimple.ToCustom(strError)
        ' A non-empty strError counts as failure even when a Custom object came back.
        If strError <> "" OrElse objCustom Is Nothing Then
            Main.MessageBox(ParentForm, "BeamDataObjects.bContourData.ImportToCustom", "Unable to Import to Custom", frmMessage.enumMessage.typError, "The diagram could not be converted to custom data. " & strError)
            Return False
        End If
        ' The snapshot is taken before the switch, so Undo restores the previous type and data.
        AddUndoOperation("Import to Custom", Me.Clone)
        cBeamDataViewer.OnBeforeObjectChanged("Import to Custom", Me)
        ' A Clone of the conversion is stored and the type becomes Custom. dGIMS and dSimple are
        ' left in their fields.
        dCustom = CType(objCustom.Clone, Custom)
        type = typContour.Custom
        UpdateNode(objNode)
        ' The toolbar is constructed again after the type change.
        ConstructToolBar()
        cBeamDataViewer.OnAfterObjectChanged(Me)
        Return True
    End Function

    ''' <summary>A bore sight typed in: its location, then its gain.</summary>
    Private Function CaptureBoreSight() As Boolean
        Using f As New frmGridPoint
            ' The form opens at longitude OrbitalLocation and latitude 0, the point under the
            ' satellite.
            f.Initialize(New PointF(OrbitalLocation, 0), "Add Bore Sight")
            If f.ShowDialog(ParentForm) <> DialogResult.OK Then Return False
            Dim sngGain As Single = 0
            ' The gain is asked for after the location; cancelling either dialog adds nothing.
            If Not GainDialog("Bore Sight Gain", sngGain) Then Return False
            ' Bore sight positions are (longitude, latitude) in degrees, X then Y.
            AddBoresight(New ITUAPI.GIMS.Elements.BoreSite(sngGain, New PointF(f.Longitude, f.Latitude)))
            Return True
        End Using
    End Function

    ''' <summary>A bore sight placed by clicking on the plot; AddFromBeamPlot stores it.</summary>
    Private Sub CaptureBoreSightPlot(ByVal plot As ctrlBeamPlot)
        Dim sngGain As Single = 0
        ' Only the gain is asked for here. The plot places the point, owned by Me, and
        ' AddFromBeamPlot later writes its position in degrees from where it ends up.
        If Not GainDialog("Bore Sight Gain", sngGain) Then Exit Sub
        plot.CreatePoint(New ctrlBeamPlot.pPoint(New Pen(DiagramColor, DiagramWidth), ctrlBeamPlot.pPoint.enumPoint.Rectangle, New PointF(0, 0), New ITUAPI.GIMS.Elements.BoreSite(sngGain, New PointF(0, 0)), Me))
    End Sub

    ''' <summary>A contour drawn point by point on the plot; AddFromBeamPlot stores it.</summary>
    Private Sub CaptureContourPlot(ByVal plot As ctrlBeamPlot)
        Dim sngGain As Single = 0
        ' Only the gain travels with the line: AddFromBeamPlot builds a new Contour from it and
        ' from the drawn points.
        If Not GainDialog("Contour Gain", sngGain) Then Exit Sub
        plot.CreateLine(New ctrlBeamPlot.pLine(New Pen(DiagramColor, DiagramWidth), New List(Of PointF), New ITUAPI.GIMS.Elements.Contour With {.gain = sngGain}, Me))
    End Sub

    ''' <summary>A contour read from a text file of "longitude latitude" lines in degrees.</summary>
    Private Function CaptureContourFromFile() As Boolean
        Dim strFile As String = ""
        If Not Main.OpenFileDialog(strFile, , "Add Contour from File", "Text File (*.txt;*.csv)|*.txt;*.csv|All Files (*.*)|*.*") Then Return False
        Dim pts As New List(Of PointF)
        For Each strLine In IO.File.ReadAllLines(strFile)
            ' Space, tab, comma and semicolon all separate fields, and empty entries are dropped.
            ' So "12.5, -3.25" and "12.5;-3.25" both give (12.5, -3.25).
            Dim f = strLine.Split({" "c, vbTab(0), ","c, ";"c}, StringSplitOptions.RemoveEmptyEntries)
            Dim x As Single, y As Single
            ' Numbers are parsed in the invariant culture, so the decimal mark is always '.'. A
            ' line whose first two fields are not both numbers, such as a header, is skipped, and
            ' any further fields are ignored.
            If f.Length >= 2 AndAlso Single.TryParse(f(0), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, x) AndAlso
               Single.TryParse(f(1), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, y) Then pts.Add(New PointF(x, y))
        Next
        ' A contour needs at least two points.
        If pts.Count < 2 Then
            Main.MessageBox(ParentForm, "BeamDataObjects.bContourData.CaptureContourFromFile", "Unable to Add Contour", frmMessage.enumMessage.typError, "No 'longitude latitude' points were found in the file.")
            Return False
        End If
        Dim sngGain As Single = 0
        ' The gain is asked for only after the file has given enough points.
        If Not GainDialog("Contour Gain", sngGain) Then Return False
        AddContours("Add Custom Contour from File", sngGain, New List(Of List(Of PointF)) From {pts})
        Return True
    End Function

    ''' <summary>The contour of the ground that sees the satellite above a given elevation.</summary>
    Private Function CaptureContourElevation() As Boolean
        Using f As New frmContourElevation
            ' The form returns the elevation and the gain; the Contour passed to it is not kept.
            f.Initialize(New ITUAPI.GIMS.Elements.Contour, "Add Elevation Contour")
            If f.ShowDialog(ParentForm) <> DialogResult.OK Then Return False
            Dim pts As List(Of PointF)
            Try
                ' Lock and UnLock bracket the shared Main.ITU_IDWM, and Finally releases it even
                ' when the contour call throws.
                Main.ITU_IDWM.Lock()
                ' The orbital position goes in as radians. The returned points are in radians and
                ' are turned into degrees before they are stored.
                pts = Main.ITU_IDWM.SpaceElevationContour(CSng(OrbitalLocation * Math.PI / 180), f.Elevation, 0.0F)
            Finally
                Main.ITU_IDWM.UnLock()
            End Try
            AddContours("Add Custom Elevation Contour", f.Gain, New List(Of List(Of PointF)) From {PointsRadToDeg(pts.ToArray)})
            Return True
        End Using
    End Function

    ''' <summary>Contours along the visible borders of a country or ITU region (strCode, e.g. "XR1").</summary>
    Private Function CaptureContourFromITUCode(ByVal strCode As String) As Boolean
        Dim sngGain As Single = 0
        ' The gain is asked for before anything changes, so cancelling leaves the data and the
        ' undo history untouched.
        If Not GainDialog("Contour Gain (" & strCode & ")", sngGain) Then Return False
        ' The snapshot and the before-change call come before AddContourByITUCode adds to
        ' dCustom.Data, which must therefore exist.
        AddUndoOperation("Add Custom Contour " & strCode, Me.Clone)
        cBeamDataViewer.OnBeforeObjectChanged("Add Custom Contour " & strCode, Me)
        Try
            Main.ITU_IDWM.Lock()
            AddContourByITUCode(Main.ITU_IDWM, dCustom.Data, New ITUAPI.GIMS.Elements.Contour With {.gain = sngGain}, strCode)
        Finally
            Main.ITU_IDWM.UnLock()
        End Try
        cBeamDataViewer.OnAfterObjectChanged(Me)
        Return True
    End Function

    ''' <summary>
    ''' The parts of lines (radians) seen from the satellite at satPos (degrees), each part a line
    ''' of its own.
    ''' </summary>
    Private Function FilterContourByEdgeOfEarth(ByVal clsIDWM As ITUAPI.IDWM, ByVal satPos As Single, ByVal lines As List(Of List(Of PointF))) As List(Of List(Of PointF))
        ' The region that sees the satellite at 0 elevation, in radians, is the test area for
        ' every point.
        Dim visible As List(Of PointF) = clsIDWM.SpaceElevationContour(CSng(satPos * Math.PI / 180), 0.0F, 0.0F)
        Dim result As New List(Of List(Of PointF))
        For Each line In lines
            Dim part As New List(Of PointF)
            For Each pt In line
                ' Runs of consecutive visible points become separate lines. A line A B C D E with
                ' only C hidden gives [A, B] and [D, E].
                If clsIDWM.CalculatePointInsideContour(pt, visible) Then
                    part.Add(pt)
                Else
                    ' A run of one point is dropped because it cannot form a line; the same check
                    ' closes the last run after the loop.
                    If part.Count > 1 Then result.Add(part)
                    part = New List(Of PointF)
                End If
            Next
            If part.Count > 1 Then result.Add(part)
        Next
        Return result
    End Function

    ''' <summary>An elliptical beam typed in is an ellipse diagram, which only GIMS data holds.</summary>
    Private Function CaptureEllipse() As Boolean
        ' No data change is made; False reports that.
        Main.MessageBox(ParentForm, "BeamDataObjects.bContourData.CaptureEllipse", "Add Ellipse", frmMessage.enumMessage.typInformation, "Elliptical beams are read from GIMS: choose the GIMS type for this beam, or import the GIMS diagram to Custom.")
        Return False
    End Function

    ''' <summary>GIMS reads GXT files: a GXT diagram is imported through the GIMS type.</summary>
    Private Function ImportFromGXT() As Boolean
        Main.MessageBox(ParentForm, "BeamDataObjects.bContourData.ImportFromGXT", "Import GXT", frmMessage.enumMessage.typInformation, "Gain contours are imported from GXT through GIMS: choose the GIMS type for this beam, then import it to Custom.")
        Return False
    End Function

    ''' <summary>A GIMS diagram is exported by GIMS; Custom and Simple data are written as GXT text.</summary>
    Private Sub ExportToGXT()
        Dim strFile As String = ""
        ' A cancelled save dialog leaves before GIMS is touched.
        If Not Main.SaveFileDialog(strFile, , "Export to GXT", "GXT File (*.gxt)|*.gxt") Then Exit Sub
        Try
            If type = typContour.GIMS AndAlso dGIMS IsNot Nothing Then
                ' GIMS data are exported by opening the item's GIMS database on Main.ITU_GIMS and
                ' letting DiagExport write the diagram to strFile.
                dGIMS.GIMSDB.Open(Main.ITU_GIMS)
                Main.ITU_GIMS.DiagExport(dGIMS.NoticeID, dGIMS.Admin, dGIMS.SatelliteNetworkName, dGIMS.NotificationReason, dGIMS.Beam, GIMSDirection(), GIMSPolarisation(), Nothing, ITUAPI.GIMS.DiagramType.CO_DIAG, strFile)
            Else
                Dim strError As String = ""
                ' Simple data are converted first; any other type uses dCustom as it is.
                Dim objCustom As Custom = If(type = typContour.Simple, dSimple.ToCustom(strError), dCustom)
                ' Missing data are raised as a GIMSException, so they reach the same message as
                ' export errors.
                If objCustom Is Nothing OrElse objCustom.Data Is Nothing Then Throw New ITUAPI.GIMS.GIMSException("No gain contour data. " & strError)
                ' Custom and Simple data are always written with the Downlink direction and this
                ' item's polarisation. WriteAllText replaces any existing file.
                IO.File.WriteAllText(strFile, Main.ITU_GIMS.ConstructGXT(1, "G", "TEST", "C", "TST", ITUAPI.GIMS.Direction.Downlink, GIMSPolarisation(), objCustom.Data, Nothing))
            End If
        Catch ex As ITUAPI.GIMS.GIMSException
            ' Only GIMSException is caught here; other exceptions, such as file errors, propagate
            ' after Finally runs.
            Main.MessageBox(ParentForm, "BeamDataObjects.bContourData.ExportToGXT.GIMS", "Unable to Export to GXT", frmMessage.enumMessage.typError, "The following error occurred trying to export the diagram to GXT: '" & ex.Message & "'.")
        Finally
            ' Close runs on every path, including the branch that never opened a GIMS database.
            Main.ITU_GIMS.Close()
        End Try
    End Sub

    Private Sub OpenInGIMS()
        ' Only a GIMS item with data can be shown in GIMS.
        If type <> typContour.GIMS OrElse dGIMS Is Nothing Then Exit Sub
        Try
            ' Follows the same open, act and close pattern as ExportToGXT, with errors shown as a
            ' message.
            dGIMS.GIMSDB.Open(Main.ITU_GIMS)
            Main.ITU_GIMS.ShowDiagram(dGIMS.NoticeID, dGIMS.Beam, GIMSDirection(), GIMSPolarisation(), Nothing, ITUAPI.GIMS.DiagramType.CO_DIAG)
        Catch ex As ITUAPI.GIMS.GIMSException
            Main.MessageBox(ParentForm, "BeamDataObjects.bContourData.OpenInGIMS", "Unable to Open in GIMS", frmMessage.enumMessage.typError, "The following error occurred trying to open the diagram in GIMS: '" & ex.Message & "'.")
        Finally
            Main.ITU_GIMS.Close()
        End Try
    End Sub

    Private Function GIMSDirection() As ITUAPI.GIMS.Direction
        ' Needs dGIMS; any direction other than Uplink becomes Downlink.
        Return If(dGIMS.Direction = ITUAPI.SHAPEDBEAM.Direction.Uplink, ITUAPI.GIMS.Direction.Uplink, ITUAPI.GIMS.Direction.Downlink)
    End Function

    Private Function GIMSPolarisation() As ITUAPI.GIMS.Polarisation
        Return If(blnCoPolar, ITUAPI.GIMS.Polarisation.Co, ITUAPI.GIMS.Polarisation.Cross)
    End Function

    Private Sub RemoveNode()
        If objNode IsNot Nothing Then objNode.Remove()
    End Sub

    ''' <summary>Shows the two antennas' contours on one beam plot in a window of their own.</summary>
    Private Sub CompareBeams(ByVal objA As interfaceSpaceStationAntenna, ByVal objB As interfaceSpaceStationAntenna)
        ' Both antennas must exist; otherwise no window opens.
        If objA Is Nothing OrElse objB Is Nothing Then
            Main.MessageBox(ParentForm, "BeamDataObjects.bContourData.CompareBeams", "Compare Beams", frmMessage.enumMessage.typExclamation, "Both diagrams must hold data to be compared.")
            Exit Sub
        End If
        ' A modeless window owned by ParentForm; it stays open after this method returns.
        Dim frm As New Form With {.Text = "Compare Beams", .Size = New Size(700, 600), .StartPosition = FormStartPosition.CenterParent}
        Dim viewer As New ctrlBeamViewer With {.Dock = DockStyle.Fill}
        frm.Controls.Add(viewer)
        viewer.Initialize()
        ' The view centres on the point under this item's satellite.
        viewer.MasterViewPosition = New PointF(OrbitalLocation, 0)
        ' Each antenna is wrapped in a new bContourData at this item's orbital location and
        ' polarisation, with Custom editing off. A is drawn in red and B in blue, each with width
        ' 1.
        viewer.Data.Add(New ctrlBeamViewer.Diagram(objA.ToString, New bContourData(objA, OrbitalLocation, blnCoPolar) With {.blnCustomEditable = False}, Color.Red, 1))
        viewer.Data.Add(New ctrlBeamViewer.Diagram(objB.ToString, New bContourData(objB, OrbitalLocation, blnCoPolar) With {.blnCustomEditable = False}, Color.Blue, 1))
        viewer.RefreshPlot(True)
        frm.Show(ParentForm)
    End Sub

#End Region

#Region "IBeamViewer"

    Public Function ToLegend(ByVal color As Color, ByVal name As String) As ctrlBeamPlot.pLegend Implements ctrlBeamViewer.IBeamViewer.ToLegend
        Return New ctrlBeamPlot.pLegend(color, name, ctrlBeamPlot.pLegend.enumLegend.typPattern)
    End Function

    Public Function ToScale() As ctrlBeamPlot.pScale Implements ctrlBeamViewer.IBeamViewer.ToScale
        ' No scale is supplied for gain contours.
        Return Nothing
    End Function

    ''' <summary>Custom data are drawn (editable when allowed); GIMS and Simple data through their Custom form, read-only.</summary>
    Public Function ToPObjects(ByVal clsIDWM As ITUAPI.IDWM, ByVal color As Color, ByVal width As Single) As List(Of ctrlBeamPlot.pObject) Implements ctrlBeamViewer.IBeamViewer.ToPObjects
        ' NoData falls through to an empty list.
        Select Case type
            Case typContour.Custom
                Return ToPObjectsCustom(dCustom, color, width)
            Case typContour.GIMS, typContour.Simple
                Dim strError As String = ""
                ' Errors in strError are not reported, and a GIMS item without dGIMS passes
                ' Nothing on to ToPObjectsCustom.
                Dim objCustom As Custom = If(type = typContour.GIMS, If(dGIMS Is Nothing, Nothing, dGIMS.ToCustom(strError)), dSimple.ToCustom(strError))
                Dim lst = ToPObjectsCustom(objCustom, color, width)
                For Each obj In lst
                    ' The converted objects are display-only, so the plot can neither edit nor
                    ' delete GIMS or Simple data.
                    obj.Editable = False
                    obj.Deleteable = False
                Next
                Return lst
        End Select
        Return New List(Of ctrlBeamPlot.pObject)
    End Function

    Public Function TextName(ByVal sender As ctrlBeamPlot, ByVal pObj As ctrlBeamPlot.pObject) As String Implements ctrlBeamViewer.IBeamViewer.TextName
        If pObj Is Nothing Then Return ""
        If TypeOf pObj.Data Is ITUAPI.GIMS.Elements.BoreSite Then
            Dim b = CType(pObj.Data, ITUAPI.GIMS.Elements.BoreSite)
            ' A bore sight shows its gain in dB and its position as latitude and longitude.
            Return "Bore Sight: " & b.gain & " dB (" & PointToLatLong(b.pos) & ")"
        ElseIf TypeOf pObj.Data Is ITUAPI.GIMS.Elements.Contour Then
            Return "Contour: " & CType(pObj.Data, ITUAPI.GIMS.Elements.Contour).gain & " dB"
        End If
        ' Anything else is named by this item's ToString.
        Return ToString()
    End Function

    Public Function TextFromLocation(ByVal sender As ctrlBeamPlot, ByVal pt As PointF?) As String Implements ctrlBeamViewer.IBeamViewer.TextFromLocation
        Return ConvertScreentoText(pt)
    End Function

    Public Function DoubleClicked(ByVal sender As ctrlBeamPlot, ByVal pobj As ctrlBeamPlot.pObject) As Boolean Implements ctrlBeamViewer.IBeamViewer.DoubleClicked
        ' Only an editable contour of Custom data opens the editor, and EditContourData's result
        ' is returned.
        If pobj IsNot Nothing AndAlso pobj.Editable AndAlso type = typContour.Custom AndAlso TypeOf pobj.Data Is ITUAPI.GIMS.Elements.Contour Then
            Return EditContourData(CType(pobj.Data, ITUAPI.GIMS.Elements.Contour))
        End If
        Return False
    End Function

    ''' <summary>A bore sight moved or a contour reshaped on the plot is written back (in degrees).</summary>
    Public Sub UpdateFromBeamPlot(ByVal sender As ctrlBeamPlot, ByVal pobj As ctrlBeamPlot.pObject) Implements ctrlBeamViewer.IBeamViewer.UpdateFromBeamPlot
        ' Only Custom data are written back.
        If pobj Is Nothing OrElse type <> typContour.Custom Then Exit Sub
        If TypeOf pobj Is ctrlBeamPlot.pPoint AndAlso TypeOf pobj.Data Is ITUAPI.GIMS.Elements.BoreSite Then
            AddUndoOperation("Move Bore Sight", Me.Clone)
            cBeamDataViewer.OnBeforeObjectChanged("Move Bore Sight", Me)
            ' Plot positions are in radians; the position is stored in degrees on the BoreSite
            ' held by pobj.Data, after the undo snapshot.
            CType(pobj.Data, ITUAPI.GIMS.Elements.BoreSite).pos = PointRadToDeg(CType(pobj, ctrlBeamPlot.pPoint).pt)
            cBeamDataViewer.OnAfterObjectChanged(Me)
        ElseIf TypeOf pobj Is ctrlBeamPlot.pLine AndAlso TypeOf pobj.Data Is ITUAPI.GIMS.Elements.Contour Then
            AddUndoOperation("Edit Contour", Me.Clone)
            cBeamDataViewer.OnBeforeObjectChanged("Edit Contour", Me)
            ' The reshaped line's points, converted to degrees, replace the contour's pos array.
            CType(pobj.Data, ITUAPI.GIMS.Elements.Contour).pos = PointsRadToDeg(CType(pobj, ctrlBeamPlot.pLine).pts.ToArray).ToArray
            cBeamDataViewer.OnAfterObjectChanged(Me)
        End If
    End Sub

    ''' <summary>Stores a bore sight or contour placed with CaptureBoreSightPlot or CaptureContourPlot.</summary>
    Public Sub AddFromBeamPlot(ByVal sender As ctrlBeamPlot, ByVal pobj As ctrlBeamPlot.pObject) Implements ctrlBeamViewer.IBeamViewer.AddFromBeamPlot
        ' Needs dCustom; unlike UpdateFromBeamPlot, it does not check the type.
        If pobj Is Nothing OrElse dCustom Is Nothing Then Exit Sub
        If TypeOf pobj Is ctrlBeamPlot.pPoint AndAlso TypeOf pobj.Data Is ITUAPI.GIMS.Elements.BoreSite Then
            Dim b = CType(pobj.Data, ITUAPI.GIMS.Elements.BoreSite)
            ' The BoreSite made by CaptureBoreSightPlot gets its final position and is stored
            ' itself.
            b.pos = PointRadToDeg(CType(pobj, ctrlBeamPlot.pPoint).pt)
            AddBoresight(b)
        ElseIf TypeOf pobj Is ctrlBeamPlot.pLine AndAlso TypeOf pobj.Data Is ITUAPI.GIMS.Elements.Contour Then
            Dim c = CType(pobj.Data, ITUAPI.GIMS.Elements.Contour)
            ' A new Contour with the captured gain and the drawn points in degrees is stored
            ' through AddContours, with one undo step.
            AddContours("Add Custom Contour", c.gain, New List(Of List(Of PointF)) From {PointsRadToDeg(CType(pobj, ctrlBeamPlot.pLine).pts.ToArray)})
        End If
    End Sub

    Public Sub RemoveFromBeamPlot(ByVal sender As ctrlBeamPlot, ByVal pobj As ctrlBeamPlot.pObject) Implements ctrlBeamViewer.IBeamViewer.RemoveFromBeamPlot
        ' Removal works only on Custom data, and each kind of object gets its own undo step.
        If pobj Is Nothing OrElse type <> typContour.Custom OrElse dCustom Is Nothing Then Exit Sub
        If TypeOf pobj.Data Is ITUAPI.GIMS.Elements.BoreSite Then
            AddUndoOperation("Remove Bore Sight", Me.Clone)
            cBeamDataViewer.OnBeforeObjectChanged("Remove Bore Sight", Me)
            dCustom.Data.bore = RemoveFromArray(Of ITUAPI.GIMS.Elements.BoreSite)(dCustom.Data.bore, CType(pobj.Data, ITUAPI.GIMS.Elements.BoreSite))
            cBeamDataViewer.OnAfterObjectChanged(Me)
        ElseIf TypeOf pobj.Data Is ITUAPI.GIMS.Elements.Contour Then
            AddUndoOperation("Remove Contour", Me.Clone)
            cBeamDataViewer.OnBeforeObjectChanged("Remove Contour", Me)
            dCustom.Data.cont = RemoveFromArray(Of ITUAPI.GIMS.Elements.Contour)(dCustom.Data.cont, CType(pobj.Data, ITUAPI.GIMS.Elements.Contour))
            cBeamDataViewer.OnAfterObjectChanged(Me)
        End If
    End Sub

    ''' <summary>Edit, copy, remove and select-owner for a Custom bore sight or contour.</summary>
    Public Function ToContextMenu(ByVal sender As ctrlBeamViewer, ByVal pObj As ctrlBeamPlot.pObject) As ContextMenuStrip Implements ctrlBeamViewer.IBeamViewer.ToContextMenu
        ' No menu is given for data that are not Custom. The viewer and the object are remembered
        ' for mnuPlot_Click.
        If pObj Is Nothing OrElse type <> typContour.Custom Then Return Nothing
        cBeamViewer = sender
        plotObject = pObj
        If TypeOf pObj.Data Is ITUAPI.GIMS.Elements.BoreSite Then
            ' Each menu is built once and reused; DisposeIBeamViewer clears it, so the next call
            ' builds it again.
            If objBoreSightMenu Is Nothing Then
                objBoreSightMenu = New ContextMenuStrip
                mnuBoreCopy = PlotMenuItem(objBoreSightMenu, "mnuBoreCopy", "Copy")
                mnuBoreRemove = PlotMenuItem(objBoreSightMenu, "mnuBoreRemove", "Remove")
                mnuBoreSelectOwner = PlotMenuItem(objBoreSightMenu, "mnuBoreSelectOwner", "Select Owner")
            End If
            ' The enabled states follow the object clicked each time the menu is asked for.
            mnuBoreRemove.Enabled = pObj.Deleteable
            Return objBoreSightMenu
        ElseIf TypeOf pObj.Data Is ITUAPI.GIMS.Elements.Contour Then
            If objCOMenu Is Nothing Then
                objCOMenu = New ContextMenuStrip
                mnuCOEdit = PlotMenuItem(objCOMenu, "mnuCOEdit", "Edit Data")
                mnuCOCopy = PlotMenuItem(objCOMenu, "mnuCOCopy", "Copy")
                mnuCORemove = PlotMenuItem(objCOMenu, "mnuCORemove", "Remove")
                mnuCOSelectOwner = PlotMenuItem(objCOMenu, "mnuCOSelectOwner", "Select Owner")
            End If
            mnuCOEdit.Enabled = pObj.Editable
            mnuCORemove.Enabled = pObj.Deleteable
            Return objCOMenu
        End If
        Return Nothing
    End Function

    Private Function PlotMenuItem(ByVal mnu As ContextMenuStrip, ByVal strName As String, ByVal strText As String) As ToolStripMenuItem
        Dim item As New ToolStripMenuItem(strText) With {.Name = strName}
        ' Every item shares mnuPlot_Click, which picks the action by the item's Name.
        AddHandler item.Click, AddressOf mnuPlot_Click
        mnu.Items.Add(item)
        Return item
    End Function

    Private Sub mnuPlot_Click(ByVal sender As Object, ByVal e As EventArgs)
        Select Case DirectCast(sender, ToolStripMenuItem).Name
            Case "mnuCOEdit"
                ' Acts on plotObject from the last ToContextMenu call, and redraws only when the
                ' edit returns True.
                If EditContourData(CType(plotObject.Data, ITUAPI.GIMS.Elements.Contour)) Then cBeamViewer.RefreshPlot(False)
            Case "mnuBoreCopy", "mnuCOCopy"
                ' The data object goes on the clipboard under the "CODATA" format.
                Clipboard.SetData("CODATA", plotObject.Data)
            Case "mnuBoreRemove", "mnuCORemove"
                ' Removal goes through the plot, as the Delete key does in SendKeys.
                cBeamViewer.plot.RemoveItem(plotObject)
            Case "mnuBoreSelectOwner", "mnuCOSelectOwner"
                cBeamViewer.PerformEventSelectOwner(Me)
        End Select
    End Sub

    Public Sub SendKeys(ByVal sender As ctrlBeamViewer, ByVal pObj As ctrlBeamPlot.pObject, ByVal e As KeyEventArgs) Implements ctrlBeamViewer.IBeamViewer.SendKeys
        ' Delete removes only objects marked deletable, so the display-only GIMS and Simple
        ' objects stay.
        If e.KeyCode = Keys.Delete AndAlso pObj IsNot Nothing AndAlso pObj.Deleteable Then sender.plot.RemoveItem(pObj)
    End Sub

    Public Sub DisposeIBeamViewer() Implements ctrlBeamViewer.IBeamViewer.DisposeIBeamViewer
        ' The menus are cleared after disposal, so ToContextMenu builds them again.
        If objBoreSightMenu IsNot Nothing Then objBoreSightMenu.Dispose()
        If objCOMenu IsNot Nothing Then objCOMenu.Dispose()
        objBoreSightMenu = Nothing
        objCOMenu = Nothing
    End Sub

#End Region

End Class
End Namespace
