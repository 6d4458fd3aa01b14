Namespace BeamDataObjects
''' <summary>
''' Base of the Calculation forms' maps (bPFDMap, bCIDownlinkMap, ...): the form's own result worked
''' out at every point of a service-area grid, drawn over the beam plot as points coloured from the
''' lowest value (blue) to the highest (red). Each map names its grid and how a value is found.
''' </summary>
<Serializable()> Public MustInherit Class bMapData
    Implements ctrlBeamDataViewer.IBeamDataViewer
    Implements ctrlBeamViewer.IBeamViewer
    Implements ICloneable
    Implements IDisposable

    ''' <summary>
    ''' Serves as the map's text everywhere: ToString returns it for the tree node, ToBeamDiagram
    ''' names the diagram with it, and TextName begins each point's label with it.
    ''' </summary>
    Public Name As String
    ''' <summary>Grid points in degrees, with the value found at each (Nothing where none).</summary>
    Public Points As New List(Of PointF)
    ''' <summary>
    ''' Parallel to Points by index: Values(i) belongs to Points(i), and Nothing marks a grid point
    ''' where no value was found.
    ''' </summary>
    Public Values As New List(Of Single?)
    ''' <summary>
    ''' Holds the message from the last failed GenerateMap, or one left by Calculate through its
    ''' ByRef parameter; IsError appends it to the text it reports.
    ''' </summary>
    Public strError As String = ""

    ''' <summary>
    ''' Not serialized, so after deserialization this and objNode stay Nothing until ToNode or
    ''' SetNode runs; Clone also clears both in the copy.
    ''' </summary>
    <NonSerialized()> Private cBeamDataViewer As ctrlBeamDataViewer
    <NonSerialized()> Private objNode As TreeNode

    Protected Sub New(ByVal _name As String)
        Name = _name
    End Sub

    ''' <summary>The service area whose grid is mapped.</summary>
    Protected MustOverride Function ServiceArea() As bServiceAreaData
    ''' <summary>One value per point, in the order of pts.</summary>
    Protected MustOverride Function Calculate(ByVal pts As List(Of PointF), ByRef strError As String) As List(Of Single?)
    ''' <summary>
    ''' Appended after the rounded value in TextName's point label.
    ''' </summary>
    Protected MustOverride ReadOnly Property Unit As String

    ''' <summary>
    ''' Grids the service area at Options.GridResolution and works out every value. False, with
    ''' strError set, when there is no grid or no value at all.
    ''' </summary>
    Public Function GenerateMap() As Boolean
        strError = ""
        ' Both lists are emptied before any check, so a failed run leaves no stale map: IsError
        ' then reports the error and ToPObjects draws nothing.
        Points = New List(Of PointF)
        Values = New List(Of Single?)
        Dim objSA As bServiceAreaData = ServiceArea()
        If objSA Is Nothing OrElse objSA.SA Is Nothing Then
            strError = "No service area to map."
            Return False
        End If
        ' The grid resolution comes from the shared Options, so the number of points, and with it
        ' the work done by Calculate, follows that setting.
        Dim pts As List(Of PointF) = objSA.SA.Grid(Options.GridResolution, Nothing, True, Threading.CancellationToken.None)
        If pts Is Nothing OrElse pts.Count = 0 Then
            strError = "The service area grid holds no points."
            Return False
        End If
        ' strError is handed over ByRef, so Calculate can leave its own message; the default text
        ' below is used only when Calculate left it empty.
        Dim vals As List(Of Single?) = Calculate(pts, strError)
        ' A list whose entries are all Nothing counts as a failure just like a missing list, so a
        ' map is only kept when at least one point has a value.
        If vals Is Nothing OrElse Not vals.Any(Function(v) v.HasValue) Then
            If strError = "" Then strError = "No value could be calculated on the grid."
            Return False
        End If
        ' The lists are stored only on success, and together, so Points and Values always come
        ' from the same grid.
        Points = pts
        Values = vals
        Return True
    End Function

    Public Overrides Function ToString() As String
        Return Name
    End Function

    ''' <summary>
    ''' Every map subclass gets the same "PFDMAP" image key; Tag points back to this object so the
    ''' viewer can find it from the node.
    ''' </summary>
    Public Function ToNode(ByVal sender As ctrlBeamDataViewer) As TreeNode
        Dim node As New TreeNode(ToString())
        node.ImageKey = "PFDMAP"
        node.SelectedImageKey = "PFDMAP"
        node.Tag = Me
        objNode = node
        cBeamDataViewer = sender
        Return node
    End Function

    Private Function ValueColor(ByVal v As Single, ByVal min As Single, ByVal max As Single) As Color
        ' f is the value's share of the range. With min 10, max 30 and v 25, f = 0.75, giving red
        ' 191 and blue 64 (CInt rounds 63.75). When max equals min, for example with a single
        ' value, f is 0.5 and the colour is purple (128, 0, 128).
        Dim f As Double = If(max > min, (v - min) / (max - min), 0.5)
        Return Color.FromArgb(CInt(255 * f), 0, CInt(255 * (1 - f)))
    End Function

#Region "IBeamDataViewer"
    Public Sub SetNode(ByVal parent As ctrlBeamDataViewer, ByVal node As TreeNode) Implements ctrlBeamDataViewer.IBeamDataViewer.SetNode
        cBeamDataViewer = parent
        objNode = node
    End Sub

    Public Function IsError(ByRef strErrorText As String, ByRef strButtonText As String, ByRef imgButton As Image) As Boolean Implements ctrlBeamDataViewer.IBeamDataViewer.IsError
        ' No value at all, including before the first GenerateMap, is reported as an error;
        ' strError may still be empty, leaving just "No map values. ".
        If Values.Any(Function(v) v.HasValue) Then Return False
        strErrorText = "No map values. " & strError
        strButtonText = "Generate"
        imgButton = My.Resources.gears3
        Return True
    End Function

    Public Sub ErrorButton(ByVal sender As ctrlBeamDataViewer, ByVal node As TreeNode) Implements ctrlBeamDataViewer.IBeamDataViewer.ErrorButton
        ' The display is refreshed only when the map was built; on failure GenerateMap has already
        ' emptied the lists and set strError.
        If GenerateMap() Then sender.RefreshDisplay(False)
    End Sub

    Public Function ToBeamDiagram(ByVal sender As ctrlBeamDataViewer, ByVal node As TreeNode) As ctrlBeamViewer.Diagram Implements ctrlBeamDataViewer.IBeamDataViewer.ToBeamDiagram
        ' The colour given here does not reach the points: ToPObjects colours each pen from its
        ' value and uses only the width.
        Return New ctrlBeamViewer.Diagram(Name, Me, Color.Red, 1.0F)
    End Function

    Public Function ToAGGSODiagram(ByVal sender As ctrlBeamDataViewer, ByVal node As TreeNode) As ctrlAGGSOViewer.Diagram Implements ctrlBeamDataViewer.IBeamDataViewer.ToAGGSODiagram
        Return Nothing
    End Function

    Public Function OrbitalPosition() As Single? Implements ctrlBeamDataViewer.IBeamDataViewer.OrbitalPosition, ctrlBeamViewer.IBeamViewer.OrbitalPosition
        ' Nothing marks the map as not tied to an orbital position.
        Return Nothing
    End Function

    Public Function CheckChildrenForDiagrams() As Boolean Implements ctrlBeamDataViewer.IBeamDataViewer.CheckChildrenForDiagrams
        Return False
    End Function

    Public Function AllowNodeLabelEdit() As Boolean Implements ctrlBeamDataViewer.IBeamDataViewer.AllowNodeLabelEdit
        Return False
    End Function

    Public Function ToContextMenu() As ContextMenuStrip Implements ctrlBeamDataViewer.IBeamDataViewer.ToContextMenu
        Return Nothing
    End Function

    Public Function ToToolBar() As ToolStrip Implements ctrlBeamDataViewer.IBeamDataViewer.ToToolBar
        Return Nothing
    End Function

    ''' <summary>The copy shares Data with this map, as the forms point every map at their current holder.</summary>
    Public Function Clone() As ctrlBeamDataViewer.IBeamDataViewer Implements ctrlBeamDataViewer.IBeamDataViewer.Clone
        ' MemberwiseClone copies every field by reference, subclass fields included. The two lists
        ' are then copied so the maps do not share them, and the viewer and node are cleared so
        ' the copy must be bound again through ToNode or SetNode.
        Dim c As bMapData = CType(MemberwiseClone(), bMapData)
        c.Points = New List(Of PointF)(Points)
        c.Values = New List(Of Single?)(Values)
        c.cBeamDataViewer = Nothing
        c.objNode = Nothing
        Return c
    End Function

    Public Function ICloneable_Clone() As Object Implements ICloneable.Clone
        Return Clone()
    End Function

    Public Function MoveOrbitalLocationMessage(ByVal node As TreeNode) As ctrlMessageList.Item Implements ctrlBeamDataViewer.IBeamDataViewer.MoveOrbitalLocationMessage
        ' Pairs with MoveOrbitalLocation below, which always asks for the map to be removed.
        Return New ctrlMessageList.Item(ctrlMessageList.ItemType.typWarning, "The map will be removed; show it again once the move is done.", Me, GlobalRoutines.NodeToName(node))
    End Function

    Public Sub MoveOrbitalLocation(ByVal node As TreeNode, ByVal oldSatPos As Single, ByVal newSatPos As Single, ByRef blnRemove As Boolean) Implements ctrlBeamDataViewer.IBeamDataViewer.MoveOrbitalLocation
        ' The map is always dropped on a move, because its values were computed for the old
        ' position.
        blnRemove = True
    End Sub

    Public Sub DisposeIBeamDataViewer() Implements ctrlBeamDataViewer.IBeamDataViewer.DisposeIBeamDataViewer
    End Sub
#End Region

#Region "IBeamViewer"
    Public Function ToImageKey() As String Implements ctrlBeamViewer.IBeamViewer.ToImageKey
        Return "PFDMAP"
    End Function

    Public Function ToLegend(ByVal color As Color, ByVal name As String) As ctrlBeamPlot.pLegend Implements ctrlBeamViewer.IBeamViewer.ToLegend
        Return New ctrlBeamPlot.pLegend(color, name, ctrlBeamPlot.pLegend.enumLegend.Grid)
    End Function

    Public Function ToScale() As ctrlBeamPlot.pScale Implements ctrlBeamViewer.IBeamViewer.ToScale
        Return Nothing
    End Function

    ''' <summary>One point per value found, its pen coloured by where the value lies between the lowest and highest.</summary>
    Public Function ToPObjects(ByVal clsIDWM As ITUAPI.IDWM, ByVal color As Color, ByVal width As Single) As List(Of ctrlBeamPlot.pObject) Implements ctrlBeamViewer.IBeamViewer.ToPObjects
        Dim lst As New List(Of ctrlBeamPlot.pObject)
        ' The colour range is taken only from the points that have a value; points with Nothing
        ' neither shift it nor get drawn.
        Dim found = Values.Where(Function(v) v.HasValue).Select(Function(v) v.Value).ToList
        If found.Count = 0 Then Return lst
        Dim min As Single = found.Min, max As Single = found.Max
        Dim lstpts As New List(Of ctrlBeamPlot.pPoint)
        ' Iterating up to the shorter list's length keeps the loop in range if Points and Values
        ' ever differ in length.
        For i As Integer = 0 To Math.Min(Points.Count, Values.Count) - 1
            If Values(i).HasValue Then
                ' Points are stored in degrees and converted to radians for the plot, and the pen
                ' is three times the diagram width. The index i is kept as the point's Data so
                ' TextName can find its value again.
                Dim p As New ctrlBeamPlot.pPoint(New Pen(ValueColor(Values(i).Value, min, max), width * 3), ctrlBeamPlot.pPoint.enumPoint.Rectangle, GlobalRoutines.PointDegToRad(Points(i)), i, Me)
                p.Editable = False
                p.Deleteable = False
                lstpts.Add(p)
            End If
        Next
        ' All drawn points go into one point set owned by this map.
        lst.Add(New ctrlBeamPlot.pPointSet(lstpts, Nothing, Me))
        Return lst
    End Function

    Public Function TextName(ByVal sender As ctrlBeamPlot, ByVal pObj As ctrlBeamPlot.pObject) As String Implements ctrlBeamViewer.IBeamViewer.TextName
        If pObj IsNot Nothing AndAlso TypeOf pObj.Data Is Integer Then
            Dim i As Integer = CInt(pObj.Data)
            ' Only points that have a value are drawn, so Values(i).Value is present here.
            ' Rounding to two places turns 12.3456 into 12.35.
            Return Name & ": " & Math.Round(Values(i).Value, 2) & " " & Unit & " (" & GlobalRoutines.PointToLatLong(Points(i)) & ")"
        End If
        Return Name
    End Function

    Public Function TextFromLocation(ByVal sender As ctrlBeamPlot, ByVal pt As PointF?) As String Implements ctrlBeamViewer.IBeamViewer.TextFromLocation
        Return Nothing
    End Function

    Public Function DoubleClicked(ByVal sender As ctrlBeamPlot, ByVal pobj As ctrlBeamPlot.pObject) As Boolean Implements ctrlBeamViewer.IBeamViewer.DoubleClicked
        Return False
    End Function

    Public Sub UpdateFromBeamPlot(ByVal sender As ctrlBeamPlot, ByVal pobj As ctrlBeamPlot.pObject) Implements ctrlBeamViewer.IBeamViewer.UpdateFromBeamPlot
    End Sub

    Public Sub AddFromBeamPlot(ByVal sender As ctrlBeamPlot, ByVal pobj As ctrlBeamPlot.pObject) Implements ctrlBeamViewer.IBeamViewer.AddFromBeamPlot
    End Sub

    Public Sub RemoveFromBeamPlot(ByVal sender As ctrlBeamPlot, ByVal pobj As ctrlBeamPlot.pObject) Implements ctrlBeamViewer.IBeamViewer.RemoveFromBeamPlot
    End Sub

    Public Function ToContextMenu(ByVal sender As ctrlBeamViewer, ByVal pObj As ctrlBeamPlot.pObject) As ContextMenuStrip Implements ctrlBeamViewer.IBeamViewer.ToContextMenu
        Return Nothing
    End Function

    Public Sub SendKeys(ByVal sender As ctrlBeamViewer, ByVal pObj As ctrlBeamPlot.pObject, ByVal e As KeyEventArgs) Implements ctrlBeamViewer.IBeamViewer.SendKeys
    End Sub

    Public Sub DisposeIBeamViewer() Implements ctrlBeamViewer.IBeamViewer.DisposeIBeamViewer
    End Sub
#End Region

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub

End Class
End Namespace
