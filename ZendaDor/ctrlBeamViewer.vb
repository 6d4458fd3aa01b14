''' <summary>
''' A user control that draws a list of Diagram entries on an embedded ctrlBeamPlot and keeps that
''' plot and its data sources in step. Each Diagram wraps an IBeamViewer together with a colour and
''' width. RefreshPlot rebuilds every plot object from Data while Main.ITU_IDWM is locked. Plot
''' events for an object are passed back to the IBeamViewer held in that object's Parent, and only
''' then raised again as this control's own events. Toolbar handlers do nothing until Initialize has
''' finished, and SaveData captures and reapplies the plot's view settings. The status bar shows
''' what lies under the mouse, and a timer scrolls text that is too long to fit.
''' </summary>
Public Class ctrlBeamViewer

    ''' <summary>
    ''' Contract a data source implements so the viewer can draw it and hand user actions back to
    ''' it; callbacks are routed to a source only when a plot object's Parent is that source.
    ''' </summary>
    Public Interface IBeamViewer
        Function ToImageKey() As String
        Function ToLegend(ByVal color As Color, ByVal name As String) As ctrlBeamPlot.pLegend
        Function ToScale() As ctrlBeamPlot.pScale
        ''' <summary>
        ''' Called once per diagram on every RefreshPlot while Main.ITU_IDWM is locked; returning
        ''' Nothing or an empty list adds no objects.
        ''' </summary>
        Function ToPObjects(ByVal clsIDWM As ITUAPI.IDWM, ByVal color As Color, ByVal width As Single) As List(Of ctrlBeamPlot.pObject)
        ''' <summary>
        ''' When this has a value, RefreshPlot also draws a zero-elevation contour for that position
        ''' using VisibleEarthColour.
        ''' </summary>
        Function OrbitalPosition() As Single?
        Function TextName(ByVal sender As ctrlBeamPlot, ByVal pObj As ctrlBeamPlot.pObject) As String
        Function TextFromLocation(ByVal sender As ctrlBeamPlot, ByVal pt As PointF?) As String
        ''' <summary>
        ''' Returning True makes the viewer rebuild the plot, keeping the current view, and raise
        ''' ObjectChanged.
        ''' </summary>
        Function DoubleClicked(ByVal sender As ctrlBeamPlot, ByVal pobj As ctrlBeamPlot.pObject) As Boolean
        Sub UpdateFromBeamPlot(ByVal sender As ctrlBeamPlot, ByVal pobj As ctrlBeamPlot.pObject)
        Sub AddFromBeamPlot(ByVal sender As ctrlBeamPlot, ByVal pobj As ctrlBeamPlot.pObject)
        Sub RemoveFromBeamPlot(ByVal sender As ctrlBeamPlot, ByVal pobj As ctrlBeamPlot.pObject)
        Function ToContextMenu(ByVal sender As ctrlBeamViewer, ByVal pObj As ctrlBeamPlot.pObject) As ContextMenuStrip
        Sub SendKeys(ByVal sender As ctrlBeamViewer, ByVal pObj As ctrlBeamPlot.pObject, ByVal e As System.Windows.Forms.KeyEventArgs)
        Sub DisposeIBeamViewer()
    End Interface

    ''' <summary>
    ''' Snapshot of the plot's projection, view and rendering flags; it is serializable so it can be
    ''' stored and later reapplied through SetDisplay or Initialize.
    ''' </summary>
    <Serializable()> Public Class SaveData
        ''' <summary>
        ''' The nullable view fields stay Nothing in a default instance, so SetDisplay leaves the
        ''' plot's current values in place for them.
        ''' </summary>
        Public MasterViewPosition As PointF? = Nothing
        Public ViewPosition As PointF? = Nothing
        Public ViewPort As RectangleF? = Nothing
        Public ViewType As ctrlBeamPlot.enumProjectionType = ctrlBeamPlot.enumProjectionType.typGeneralPerspective
        Public blnAA As Boolean = True
        Public blnHQ As Boolean = True
        Public blnShowLegend As Boolean = True

        Public Sub New()
        End Sub

        Public Sub New(ByVal obj As ctrlBeamViewer)
            Me.MasterViewPosition = obj.plot.MasterViewPosition
            Me.ViewPosition = obj.plot.ViewPosition
            Me.ViewPort = obj.plot.viewPort
            Me.ViewType = obj.plot.ProjectionType

            Me.blnAA = obj.plot.AntiAlias
            Me.blnHQ = obj.plot.HighQuality
            Me.blnShowLegend = obj.plot.SHOW_LEGEND
        End Sub

        ''' <summary>
        ''' Only view fields that hold a value overwrite the plot, but the projection and the three
        ''' rendering flags are always written; the toolbar is not touched here, which is why
        ''' Initialize reads the plot back into the toolbar afterwards.
        ''' </summary>
        Public Sub SetDisplay(ByVal obj As ctrlBeamViewer)
            obj.plot.ProjectionType = Me.ViewType

            If Me.MasterViewPosition.HasValue = True Then obj.plot.MasterViewPosition = Me.MasterViewPosition.Value
            If Me.ViewPosition.HasValue = True Then obj.plot.ViewPosition = Me.ViewPosition.Value
            If Me.ViewPort.HasValue = True Then obj.plot.viewPort = Me.ViewPort.Value

            obj.plot.AntiAlias = Me.blnAA
            obj.plot.HighQuality = Me.blnHQ
            obj.plot.SHOW_LEGEND = Me.blnShowLegend
        End Sub

        ''' <summary>
        ''' Every field is a value type, nullable value or enum, so the copy shares no state with
        ''' the original.
        ''' </summary>
        Public Function Clone() As SaveData
            Return New SaveData With {.MasterViewPosition = MasterViewPosition, .ViewPosition = ViewPosition, .ViewPort = ViewPort, .ViewType = ViewType, .blnAA = blnAA, .blnHQ = blnHQ, .blnShowLegend = blnShowLegend}
        End Function

    End Class

    ''' <summary>
    ''' One entry in Data, pairing a display name, colour and line width with the IBeamViewer that
    ''' produces its plot objects.
    ''' </summary>
    <Serializable()> Public Class Diagram
        Implements IEquatable(Of Diagram)

        Public Name As String
        Public Color As Color
        Public Width As Single
        Public Data As IBeamViewer

        Public Sub New(ByVal strName As String, ByVal _data As IBeamViewer, ByVal _color As Color, ByVal _width As Single)
            Me.Name = strName
            Me.Data = _data
            Me.Color = _color
            Me.Width = _width
        End Sub

        ''' <summary>
        ''' Uses the source's image key for both the normal and the selected state, and stores the
        ''' Diagram in Tag so a selected node leads back to its entry.
        ''' </summary>
        Public Function ToNode() As TreeNode
            Dim oNode = New TreeNode(ToString) With {.ImageKey = Data.ToImageKey}
            oNode.SelectedImageKey = oNode.ImageKey
            oNode.Tag = Me
            Return oNode
        End Function

        ''' <summary>
        ''' Passes this entry's colour and name so the legend matches the lines drawn from
        ''' ToPObjects.
        ''' </summary>
        Public Function ToLegend() As ctrlBeamPlot.pLegend
            Return Me.Data.ToLegend(Me.Color, Me.Name)
        End Function

        Public Function ToScale() As ctrlBeamPlot.pScale
            Return Me.Data.ToScale
        End Function

        Public Overrides Function ToString() As String
            Return Me.Name
        End Function

        ''' <summary>
        ''' Equality depends only on the identity of the Data reference: two Diagrams with different
        ''' names, colours or widths but the same IBeamViewer instance are equal, so List lookups
        ''' such as Contains or Remove match by source.
        ''' </summary>
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            If TypeOf obj Is Diagram Then
                If Me.Data Is DirectCast(obj, Diagram).Data Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Same rule for the typed path; other must not be Nothing, because its Data is read
        ''' directly.
        ''' </summary>
        Public Function Iequatable_Equals(ByVal other As Diagram) As Boolean Implements IEquatable(Of Diagram).Equals
            Return Me.Data Is other.Data
        End Function

    End Class

    ''' <summary>
    ''' Drawn in list order by RefreshPlot; changing the list has no visible effect until
    ''' RefreshPlot runs again.
    ''' </summary>
    Public Data As New List(Of Diagram)

    Public Property MasterViewPosition() As PointF
        Get
            Return Me.plot.MasterViewPosition
        End Get
        Set(ByVal value As PointF)
            Me.plot.MasterViewPosition = value
        End Set
    End Property

    ''' <summary>
    ''' Pen colour for the visibility contour, read afresh on each RefreshPlot.
    ''' </summary>
    Public Property VisibleEarthColour() As Color = Color.Blue

    ''' <summary>
    ''' These three are raised only after the owning IBeamViewer has been told of the change, so
    ''' listeners see an updated source.
    ''' </summary>
    Public Event ObjectChanged As EventHandler(Of ctrlBeamPlot.pObjectEventArgs)
    Public Event ObjectAdded As EventHandler(Of ctrlBeamPlot.pObjectEventArgs)
    Public Event ObjectRemoved As EventHandler(Of ctrlBeamPlot.pObjectEventArgs)
    Public Class ViewerEventArgs
        Inherits EventArgs
        Public Property obj As IBeamViewer
        Public Sub New(ByVal _obj As IBeamViewer)
            Me.obj = _obj
        End Sub
    End Class
    ''' <summary>
    ''' Raised only through PerformEventSelectOwner, which lets a data source ask the host to select
    ''' it.
    ''' </summary>
    Public Event SelectOwner As EventHandler(Of ViewerEventArgs)

    ''' <summary>
    ''' Starts True, so toolbar events that fire before or during Initialize, such as
    ''' toolView.SelectedIndexChanged, are not written back to the plot.
    ''' </summary>
    Private blnInitializing As Boolean = True

    ''' <summary>
    ''' State shared by plot_MouseMove and timer_Tick for scrolling: the full text, the current
    ''' start offset and how many characters fit in the label.
    ''' </summary>
    Private statusText As String = ""
    Private statusTimerCounter As Integer = 0
    Private statusNumChars As Integer = 0

    ''' <summary>
    ''' Must be called before the toolbar has any effect; it sets the map and fonts, applies the
    ''' optional settings, then mirrors the plot's state into the toolbar.
    ''' </summary>
    Public Sub Initialize(Optional ByVal obj As SaveData = Nothing)
        blnInitializing = True

        Me.plot.WORLD_MAP = Main.WORLD_MAP
        Me.plot.legendFont = Me.Font
        Me.plot.scaleFont = Me.Font

        If obj Is Nothing = False Then obj.SetDisplay(Me)

        ' These indices match the text mapping in tool_Click only if the combo lists Satellite
        ' View, Plate Carree, Mercator and Lambert in that order.
        Select Case Me.plot.ProjectionType
            Case ctrlBeamPlot.enumProjectionType.typCylindicalEqualArea : Me.toolView.SelectedIndex = 3
            Case ctrlBeamPlot.enumProjectionType.typEquidistanstCylindrical : Me.toolView.SelectedIndex = 1
            Case ctrlBeamPlot.enumProjectionType.typGeneralPerspective : Me.toolView.SelectedIndex = 0
            Case ctrlBeamPlot.enumProjectionType.typMercator : Me.toolView.SelectedIndex = 2
            Case Else
                ' SetDisplay has already written the settings to the plot by this point, and
                ' blnInitializing stays True after the throw, so toolbar events are then ignored.
                Throw (New Exception("Chosen projection type is not compatible with this control."))
        End Select
        Me.toolLegend.Checked = Me.plot.SHOW_LEGEND
        Me.toolAA.Checked = Me.plot.AntiAlias
        Me.toolHQ.Checked = Me.plot.HighQuality

        blnInitializing = False 'end of initialization.
    End Sub

    ''' <summary>
    ''' Unlike RefreshPlot, passes True to plot.Clear, and the Data list is emptied as well.
    ''' </summary>
    Public Sub Clear()
        Me.Data.Clear()
        Me.plot.Clear(True)
        Me.plot.Invalidate()
    End Sub

    Public Function ToImage(ByVal width As Integer, ByVal height As Integer) As Image
        Return Me.plot.ToImage(width, height)
    End Function

    Public Sub RefreshPlot(Optional ByVal blnResetView As Boolean = False)
        ' The selection is captured as its data, owner, point and segment because the plot's
        ' objects are about to be replaced; SelectObjectByData later finds the new objects by
        ' these values.
        Dim SelectedData As Object = Nothing
        Dim SelectedOwner As Object = Nothing
        Dim SelectedPoint As PointF? = Nothing
        Dim SelectedLine As RectangleF? = Nothing
        If Not Me.plot.SelectedObject Is Nothing Then
            SelectedData = Me.plot.SelectedObject.Data
            SelectedOwner = Me.plot.SelectedObject.Parent
            SelectedPoint = Me.plot.SelectedPoint
            SelectedLine = Me.plot.SelectedLineSegment
        End If

        Me.plot.Clear(False)
        ' Reset so that no stale scale remains if no diagram supplies one; when several do, the
        ' last one in Data wins.
        Me.plot.ScaleData = Nothing
        Dim pObjects As List(Of ctrlBeamPlot.pObject) = New List(Of ctrlBeamPlot.pObject)
        Dim pVisibilityPen As New Pen(VisibleEarthColour, 2)

        Try
            ' One lock covers every contour and ToPObjects call, and the Finally block releases it
            ' even if a data source throws.
            Main.ITU_IDWM.Lock()
            For Each item In Me.Data
                Dim orbPos As Single? = item.Data.OrbitalPosition
                ' Each contour goes to the front of the list, ahead of all diagram objects, so
                ' with two orbital positions the second contour ends up before the first.
                If orbPos.HasValue Then pObjects.Insert(0, Me.plot.ElevationContourToPlot(Main.ITU_IDWM, orbPos.Value, 0, pVisibilityPen))

                Dim poList = item.Data.ToPObjects(Main.ITU_IDWM, item.Color, item.Width)
                If Not poList Is Nothing AndAlso poList.Count > 0 Then pObjects.AddRange(poList)

                ' ToLegend is called twice, and each call goes back to the data source.
                If Not item.ToLegend Is Nothing Then Me.plot.AddLegend(item.ToLegend)

                Dim scale = item.ToScale
                If Not scale Is Nothing Then Me.plot.ScaleData = scale
            Next
        Finally
            Main.ITU_IDWM.UnLock()
        End Try

        ' All objects are handed to the plot in one call, after the lock has been released.
        Me.plot.AddData(pObjects)

        ' Selection is not restored while a line is being created.
        If Me.plot.blnCreatingLine = False Then Me.plot.SelectObjectByData(SelectedData, SelectedOwner, SelectedPoint, SelectedLine)

        If blnResetView = True Then
            Me.plot.ResetView()
        Else
            Me.plot.Invalidate()
        End If

        UpdateButtons()
    End Sub

    Public Sub PerformEventSelectOwner(ByVal obj As IBeamViewer)
        OnSelectOwner(New ViewerEventArgs(obj))
    End Sub

    Protected Overridable Sub OnObjectChanged(ByVal e As ctrlBeamPlot.pObjectEventArgs)
        RaiseEvent ObjectChanged(Me, e)
    End Sub

    Protected Overridable Sub OnObjectAdded(ByVal e As ctrlBeamPlot.pObjectEventArgs)
        RaiseEvent ObjectAdded(Me, e)
    End Sub

    Protected Overridable Sub OnObjectRemoved(ByVal e As ctrlBeamPlot.pObjectEventArgs)
        RaiseEvent ObjectRemoved(Me, e)
    End Sub

    Protected Overridable Sub OnSelectOwner(ByVal e As ViewerEventArgs)
        RaiseEvent SelectOwner(Me, e)
    End Sub

    ''' <summary>
    ''' The first two assignments are overwritten below. Remove is enabled only for a deletable
    ''' selected object, Add Point only when a line segment is selected, and End Editing only while
    ''' a line is being created.
    ''' </summary>
    Private Sub UpdateButtons()
        Me.toolAddPoint.Enabled = False
        Me.toolRemove.Enabled = False

        Me.toolRemove.Enabled = Not Me.plot.SelectedObject Is Nothing AndAlso Me.plot.SelectedObject.Deleteable
        Me.toolAddPoint.Enabled = Not Me.plot.SelectedLineSegment Is Nothing
        Me.toolEndEditing.Enabled = Me.plot.blnCreatingLine
    End Sub

    ''' <summary>
    ''' The point is in radians, converted by PtRadToDeg. The result joins parts with " / ": the
    ''' lat/long, then either the country code and its administration or "Sea", and then "XR" plus
    ''' the region when it is positive. Nothing gives "(none)", and the map parts are skipped when
    ''' Main.ITU_IDWM is Nothing.
    ''' </summary>
    Private Function ConvertScreenToGeographicalArea(ByVal pt As PointF?) As String
        If pt Is Nothing = False Then
            Dim data As New List(Of String)
            data.Add("(" & BeamDataObjects.GlobalRoutines.PointToLatLong(PtRadToDeg(pt.Value)) & ")")

            If Not Main.ITU_IDWM Is Nothing Then
                Try
                    Main.ITU_IDWM.Lock()

                    Dim cid As String = Main.ITU_IDWM.CountryCodeFromPoint(pt.Value)
                    ' A Nothing or empty country code is reported as sea.
                    If cid Is Nothing = False AndAlso cid <> "" Then
                        data.Add(cid)
                        data.Add(Main.ITU_IDWM.CountryCodeToAdministration(cid))
                    Else
                        data.Add("Sea")
                    End If

                    Dim xr As Integer = Main.ITU_IDWM.RegionFromPoint(pt.Value)
                    If xr > 0 Then data.Add("XR" & xr)
                Finally
                    Main.ITU_IDWM.UnLock()
                End Try
            End If

            Return Join(data.ToArray, " / ")
        Else
            Return "(none)"
        End If
    End Function

    ''' <summary>
    ''' Radians to degrees on both axes; for example X = π/2 gives 90 and Y = -π/4 gives -45.
    ''' </summary>
    Private Function PtRadToDeg(ByVal pt As PointF) As PointF
        Return New PointF(pt.X / Math.PI * 180, pt.Y / Math.PI * 180)
    End Function

    ''' <summary>
    ''' Changes the label only when the sender is a ctrlBeamPlot, and blanks it when the object has
    ''' no IBeamViewer parent.
    ''' </summary>
    Private Sub UpdateStatusBar(ByVal sender As Object, ByVal obj As ctrlBeamPlot.pObject)
        If TypeOf sender Is ctrlBeamPlot Then
            If Not obj Is Nothing AndAlso Not obj.Parent Is Nothing AndAlso TypeOf obj.Parent Is IBeamViewer Then
                Me.statusLabel.Text = DirectCast(obj.Parent, IBeamViewer).TextName(DirectCast(sender, ctrlBeamPlot), obj)
            Else
                Me.statusLabel.Text = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' The menu is added to components so it is disposed with the control; pt must already be in
    ''' screen coordinates.
    ''' </summary>
    Private Sub DisplayContextMenu(ByVal pobj As ctrlBeamPlot.pObject, ByVal pt As Point)
        If Not pobj Is Nothing AndAlso Not pobj.Parent Is Nothing AndAlso TypeOf pobj.Parent Is IBeamViewer Then
            Dim mnu = DirectCast(pobj.Parent, IBeamViewer).ToContextMenu(Me, pobj)
            If Not mnu Is Nothing Then
                Me.components.Add(mnu)
                mnu.Show(pt)
            End If
        End If
    End Sub

    ''' <summary>
    ''' A single handler for every toolbar item, which tells buttons apart by Name; UpdateButtons
    ''' runs even while initializing.
    ''' </summary>
    Private Sub tool_Click(sender As Object, e As System.EventArgs) Handles toolView.SelectedIndexChanged, _
            toolLegend.Click, toolHQ.Click, toolAA.Click, toolClipboard.Click, _
            toolZoomOut.Click, toolZoomIn.Click, toolResetView.Click, _
            toolRemove.Click, toolAddPoint.Click, toolEndEditing.Click, _
            toolMovePosition.Click, toolPan.Click

        If blnInitializing = False Then
            If TypeOf sender Is ToolStripButton Then
                Select Case DirectCast(sender, ToolStripButton).Name
                    Case Me.toolZoomIn.Name
                        Me.plot.Zoom(True)
                    Case Me.toolZoomOut.Name
                        Me.plot.Zoom(False)
                    Case Me.toolResetView.Name
                        Me.plot.ResetView()
                    Case Me.toolClipboard.Name
                        Me.plot.ToClipBoard()
                    Case Me.toolAddPoint.Name
                        Me.plot.SplitLineSegment()
                    Case Me.toolRemove.Name
                        Me.plot.DeleteSelectedItem()
                    Case Me.toolLegend.Name
                        Me.plot.SHOW_LEGEND = Me.toolLegend.Checked
                        Me.plot.Invalidate()
                    Case Me.toolAA.Name
                        Me.plot.AntiAlias = Me.toolAA.Checked
                        Me.plot.Invalidate()
                    Case Me.toolHQ.Name
                        Me.plot.HighQuality = Me.toolHQ.Checked
                        Me.plot.Invalidate()
                    Case Me.toolEndEditing.Name
                        If Me.plot.blnCreatingLine = True Then Me.plot.FinishEditingLine()
                    Case Me.toolPan.Name
                        ' Pan and Move Position act as mutually exclusive toggles: turning one on
                        ' clears the other, and both plot flags are set again from the checks.
                        Me.toolPan.Checked = Not Me.toolPan.Checked
                        Me.plot.blnForcePan = Me.toolPan.Checked
                        If Me.toolMovePosition.Checked Then Me.toolMovePosition.Checked = False
                        Me.plot.blnForceMovePosition = Me.toolMovePosition.Checked
                    Case Me.toolMovePosition.Name
                        Me.toolMovePosition.Checked = Not Me.toolMovePosition.Checked
                        Me.plot.blnForceMovePosition = Me.toolMovePosition.Checked
                        If Me.toolPan.Checked Then Me.toolPan.Checked = False
                        Me.plot.blnForcePan = Me.toolPan.Checked
                End Select
            ElseIf TypeOf sender Is ToolStripComboBox AndAlso DirectCast(sender, ToolStripComboBox).Name = Me.toolView.Name Then
                ' The projection is chosen by item text, so text that matches no case leaves the
                ' projection unchanged.
                Select Case Me.toolView.Items(Me.toolView.SelectedIndex).ToString
                    Case "Satellite View" : Me.plot.ProjectionType = ctrlBeamPlot.enumProjectionType.typGeneralPerspective
                    Case "Plate Carree" : Me.plot.ProjectionType = ctrlBeamPlot.enumProjectionType.typEquidistanstCylindrical
                    Case "Mercator" : Me.plot.ProjectionType = ctrlBeamPlot.enumProjectionType.typMercator
                    Case "Lambert" : Me.plot.ProjectionType = ctrlBeamPlot.enumProjectionType.typCylindicalEqualArea
                End Select
            End If
        End If
        UpdateButtons()
    End Sub

    ''' <summary>
    ''' Keys go to the owning source only when a whole object is selected, not a point or line
    ''' segment; SuppressKeyPress then stops the key from producing a KeyPress.
    ''' </summary>
    Private Sub plot_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles plot.KeyDown
        If Me.plot.SelectedPoint Is Nothing Then
            If Me.plot.SelectedLineSegment Is Nothing Then
                Dim pObj = Me.plot.SelectedObject
                If Not pObj Is Nothing Then
                    If Not pObj.Parent Is Nothing AndAlso TypeOf pObj.Parent Is IBeamViewer Then
                        DirectCast(pObj.Parent, IBeamViewer).SendKeys(Me, pObj, e)
                        e.SuppressKeyPress = True
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stops any scrolling and blanks both location labels.
    ''' </summary>
    Private Sub plot_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles plot.MouseLeave
        Me.timer.Stop()
        Me.statusGeographical.Text = ""
        Me.statusLabelLocation.Text = ""
        UpdateButtons()
    End Sub

    ''' <summary>
    ''' Works only when no mouse button is held, so dragging does not update the status bar; each
    ''' diagram may add text for the point, and empty results are skipped.
    ''' </summary>
    Private Sub plot_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles plot.MouseMove

        If e.Button = Windows.Forms.MouseButtons.None Then
            Dim pt As PointF? = Me.plot.ConvertScreenToValue(e.Location)
            Me.statusGeographical.Text = Me.ConvertScreenToGeographicalArea(pt)

            Dim txtstr As New List(Of String)
            For Each item In Me.Data
                Dim text = item.Data.TextFromLocation(Me.plot, pt)
                If text <> "" Then txtstr.Add(text)
            Next

            Me.statusLabelLocation.Text = Join(txtstr.ToArray, " / ")

            '----begin--if status text is too long-------
            Dim sz As SizeF = TextRenderer.MeasureText(Me.statusLabelLocation.Text, status.Font)
            ' Finds the smallest start offset whose suffix fits the label and stores that suffix's
            ' length. For example, with 50 characters where the suffix from offset 12 fits first,
            ' statusNumChars is 38. If not even the last character fits, the previous value is
            ' kept.
            If sz.Width > Me.statusLabelLocation.Width Then
                For z = 0 To Me.statusLabelLocation.Text.Length - 1
                    Dim sz1 As SizeF = TextRenderer.MeasureText(Me.statusLabelLocation.Text.Substring(z, Me.statusLabelLocation.Text.Length - z), status.Font)
                    If sz1.Width > Me.statusLabelLocation.Width = False Then
                        Me.statusNumChars = Me.statusLabelLocation.Text.Length - z
                        Exit For
                    End If
                Next
                Me.statusText = Me.statusLabelLocation.Text
                ' Every mouse move with overlong text restarts scrolling from the beginning.
                Me.statusTimerCounter = 0
                timer.Start()
            Else
                timer.Stop()
            End If
            '----end--if status text is too long-------


        End If
    End Sub

    ''' <summary>
    ''' The menu opens on right-button release for the object the plot has selected, but not while a
    ''' line is being created.
    ''' </summary>
    Private Sub plot_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles plot.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Right Then
            If Me.plot.blnCreatingLine = False Then
                Dim pobj = Me.plot.SelectedObject
                If Not pobj Is Nothing Then
                    Me.DisplayContextMenu(pobj, Me.plot.PointToScreen(e.Location))
                End If
            End If
        End If
    End Sub

    Private Sub plot_FinishedEditingLine(ByVal sender As Object, ByVal e As ctrlBeamPlot.pObjectEventArgs) Handles plot.FinishedEditingLine
        UpdateButtons()
    End Sub

    ''' <summary>
    ''' The source is updated first, then the status bar and buttons, and only then is ObjectChanged
    ''' raised.
    ''' </summary>
    Private Sub plot_ObjectChanged(ByVal sender As Object, ByVal e As ctrlBeamPlot.pObjectEventArgs) Handles plot.ObjectChanged
        If TypeOf e.obj.Parent Is IBeamViewer Then
            DirectCast(e.obj.Parent, IBeamViewer).UpdateFromBeamPlot(Me.plot, e.obj)
        End If

        UpdateStatusBar(sender, e.obj)
        UpdateButtons()
        OnObjectChanged(e)
    End Sub

    Private Sub plot_ObjectAdded(ByVal sender As Object, ByVal e As ctrlBeamPlot.pObjectEventArgs) Handles plot.ObjectAdded
        If TypeOf e.obj.Parent Is IBeamViewer Then
            DirectCast(e.obj.Parent, IBeamViewer).AddFromBeamPlot(Me.plot, e.obj)
        End If

        UpdateStatusBar(sender, e.obj)
        UpdateButtons()
        OnObjectAdded(e)
    End Sub

    ''' <summary>
    ''' Unlike add and change, removal does not update the status bar.
    ''' </summary>
    Private Sub plot_ObjectRemoved(ByVal sender As Object, ByVal e As ctrlBeamPlot.pObjectEventArgs) Handles plot.ObjectRemoved
        If TypeOf e.obj.Parent Is IBeamViewer Then
            DirectCast(e.obj.Parent, IBeamViewer).RemoveFromBeamPlot(Me.plot, e.obj)
        End If

        UpdateButtons()
        OnObjectRemoved(e)
    End Sub

    Private Sub plot_SelectedObjectChanged(ByVal sender As Object, ByVal e As ctrlBeamPlot.pObjectEventArgs) Handles plot.SelectedObjectChanged
        UpdateStatusBar(sender, e.obj)
        UpdateButtons()
    End Sub

    Private Sub plot_SelectedLineSegmentChanged(ByVal sender As Object, ByVal e As ctrlBeamPlot.RectangleEventArgs) Handles plot.SelectedLineSegmentChanged
        UpdateButtons()
    End Sub

    Private Sub plot_SelectedPointChanged(ByVal sender As Object, ByVal e As ctrlBeamPlot.PointEventArgs) Handles plot.SelectedPointChanged
        UpdateButtons()
    End Sub

    ''' <summary>
    ''' The plot is rebuilt only when the source reports a change, and the current view is kept.
    ''' </summary>
    Private Sub plot_SelectedObjectDoubleClicked(ByVal sender As Object, ByVal e As ctrlBeamPlot.pObjectEventArgs) Handles plot.SelectedObjectDoubleClicked
        If TypeOf sender Is ctrlBeamPlot Then
            If e.obj Is Nothing = False AndAlso e.obj.Parent Is Nothing = False AndAlso TypeOf e.obj.Parent Is IBeamViewer Then
                If DirectCast(e.obj.Parent, IBeamViewer).DoubleClicked(DirectCast(sender, ctrlBeamPlot), e.obj) = True Then
                    Me.RefreshPlot(False)
                    OnObjectChanged(e)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Moves the visible window one character per tick at 100 ms. With 50 characters and 38 shown,
    ''' offsets 0 to 12 are displayed, then the counter returns to 0 and the interval becomes 2000
    ''' ms. The next tick shows the start again and switches back to 100 ms.
    ''' </summary>
    Private Sub timer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles timer.Tick
        If timer.Interval = 2000 Then timer.Interval = 100
        ' Math.Min keeps the substring within the end of the text.
        Dim text As String = statusText.Substring(statusTimerCounter, Math.Min(Me.statusNumChars, statusText.Length - statusTimerCounter))
        Me.statusLabelLocation.Text = text
        ' Forces an immediate repaint so each step is visible.
        status.Refresh()
        statusTimerCounter += 1
        If statusTimerCounter > statusText.Length - statusNumChars Then
            timer.Interval = 2000
            statusTimerCounter = 0
        End If
    End Sub



End Class
