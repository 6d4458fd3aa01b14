' Keeps a list of longitude/latitude grid points generated from an associated service area at a
' chosen resolution, and shows it both as a tree node in the beam data viewer and as cross markers
' on the beam plot. Generation runs through objSA.SA.Grid, and each returned PointF becomes a
' GridPoint in Data. The plot is handed those same GridPoint instances, so dragging, editing,
' adding or removing a marker changes Data directly and sets blnModified. The node's context menu
' and toolbar are built on first request, and each menu command is forwarded to the toolbar
' handler. Export writes one row per point, adding country, administration and region from the
' shared IDWM object while it is locked.
Imports SourceGrid
Imports ZendaDor.FileOperations
Imports ZendaDor.Antenna

Namespace BeamDataObjects
''' <summary>
''' Serializable data object: the UI references below are marked NonSerialized, so only Name, Data,
''' objSA, resolution, the two flags and DiagramName survive serialization. A deserialized or cloned
''' instance has no node, viewer or menus until ToNode or SetNode and the menu builders run again.
''' </summary>
<Serializable()> Public Class bGridData
    Implements ctrlBeamDataViewer.IBeamDataViewer
    Implements ctrlBeamViewer.IBeamViewer
    Implements ICloneable
    Implements IDisposable

    ''' <summary>
    ''' Name used for the beam diagram; when left empty, ToBeamDiagram falls back to Name through
    ''' ToString.
    ''' </summary>
    Public Property DiagramName As String = ""
    ''' <summary>
    ''' Shown as the tree node's text through ToString, and replaced when the user renames the node
    ''' (nodeAfterLabelEdit).
    ''' </summary>
    Public Name As String
    ''' <summary>
    ''' Points in degrees, with longitude as X and latitude as Y. The same GridPoint objects are
    ''' attached to the plot markers, so changes made through the plot or the edit dialog show up
    ''' here without copying.
    ''' </summary>
    Public Data As List(Of GridPoint)
    ''' <summary>
    ''' Source of regeneration and of the orbital position. When it or its SA is Nothing, no grid
    ''' can be generated, moved or placed in orbit.
    ''' </summary>
    Public objSA As bServiceAreaData
    ''' <summary>
    ''' Resolution passed to objSA.SA.Grid. The resolution menu items and toolbar items are checked
    ''' from this value.
    ''' </summary>
    Public resolution As ServiceArea_SpaceStation.GridResolution
    ''' <summary>
    ''' Set by each edit, add or remove made through the plot or the dialogs, and cleared after
    ''' generation. When it is set, GenerateGrid asks before it discards the points.
    ''' </summary>
    Public blnModified As Boolean
    ''' <summary>
    ''' Controls whether plot markers can be edited or deleted, whether a double-click opens the
    ''' edit dialog, and whether the point context menu is offered.
    ''' </summary>
    Public blnEditable As Boolean

    Public Sub New()
        ' Just for the Data Object Manager
        Name = "Service Area Grid"
        ' The parameterless constructor leaves objSA as Nothing, so this instance starts with an
        ' empty grid that cannot be generated, and IsError reports that.
        Data = New List(Of GridPoint)
        resolution = ServiceArea_SpaceStation.GridResolution.Medium
        blnModified = False
        blnEditable = True
    End Sub

    Public Sub New(ByVal _objSA As bServiceAreaData, ByVal _resolution As ServiceArea_SpaceStation.GridResolution, ct As Threading.CancellationToken)
        Name = "Service Area Grid"
        Data = New List(Of GridPoint)
        ' Same defaults as the parameterless constructor, so the fields have values before the
        ' arguments override them below.
        resolution = ServiceArea_SpaceStation.GridResolution.Medium
        blnModified = False
        blnEditable = True

        ' A named service area gives its grid a matching name; for example, a DiagramName of
        ' "North" becomes "North Grid". An empty DiagramName keeps the default name.
        If _objSA.DiagramName <> "" Then Name = _objSA.DiagramName & " Grid"
        objSA = _objSA
        resolution = _resolution
        If objSA IsNot Nothing AndAlso objSA.SA IsNot Nothing Then
            ' The grid is generated at once, at the requested resolution, with ct passed through,
            ' so the caller can cancel a long generation.
            Data = PointListToGridPointList(objSA.SA.Grid(resolution, Nothing, True, ct))
        Else
            Data = New List(Of GridPoint)
        End If
        ' A freshly generated grid counts as unmodified, so regenerating it later needs no
        ' confirmation.
        blnModified = False

    End Sub

    ''' <summary>
    ''' Used as the tree node text, and by ToBeamDiagram as the fallback diagram name.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Name
    End Function

#Region "IBeamDataViewer"
    <NonSerialized()> Private cBeamDataViewer As ctrlBeamDataViewer
    <NonSerialized()> Private objNode As TreeNode = Nothing
    <NonSerialized()> Private objMenu As ContextMenuStrip = Nothing
    <NonSerialized()> Private mnuRename As ToolStripMenuItem = Nothing
    <NonSerialized()> Private mnuRefresh As ToolStripMenuItem = Nothing
    <NonSerialized()> Private mnuResolution As ToolStripMenuItem = Nothing
    <NonSerialized()> Private mnuResolutionLow As ToolStripMenuItem = Nothing
    <NonSerialized()> Private mnuResolutionMedium As ToolStripMenuItem = Nothing
    <NonSerialized()> Private mnuResolutionHigh As ToolStripMenuItem = Nothing
    <NonSerialized()> Private mnuResolutionVeryHigh As ToolStripMenuItem = Nothing
    <NonSerialized()> Private mnuExport As ToolStripMenuItem = Nothing
    <NonSerialized()> Private mnuExportTXT As ToolStripMenuItem = Nothing
    <NonSerialized()> Private mnuExportCSV As ToolStripMenuItem = Nothing
    <NonSerialized()> Private mnuAdd As ToolStripMenuItem = Nothing
    <NonSerialized()> Private mnuAddLatLong As ToolStripMenuItem = Nothing
    <NonSerialized()> Private mnuAddCapture As ToolStripMenuItem = Nothing
    <NonSerialized()> Private mnuRemove As ToolStripMenuItem = Nothing
    <NonSerialized()> Private objToolBar As ToolStrip = Nothing
    <NonSerialized()> Private toolRename As ToolStripButton = Nothing
    <NonSerialized()> Private toolRefresh As ToolStripButton = Nothing
    <NonSerialized()> Private toolResolution As ToolStripDropDownButton = Nothing
    <NonSerialized()> Private toolResolutionLow As ToolStripMenuItem = Nothing
    <NonSerialized()> Private toolResolutionMedium As ToolStripMenuItem = Nothing
    <NonSerialized()> Private toolResolutionHigh As ToolStripMenuItem = Nothing
    <NonSerialized()> Private toolResolutionVeryHigh As ToolStripMenuItem = Nothing
    <NonSerialized()> Private toolExport As ToolStripDropDownButton = Nothing
    <NonSerialized()> Private toolExportTXT As ToolStripMenuItem = Nothing
    <NonSerialized()> Private toolExportCSV As ToolStripMenuItem = Nothing
    <NonSerialized()> Private toolAdd As ToolStripDropDownButton = Nothing
    <NonSerialized()> Private toolAddLatLong As ToolStripMenuItem = Nothing
    <NonSerialized()> Private toolAddCapture As ToolStripMenuItem = Nothing
    <NonSerialized()> Private toolRemove As ToolStripButton = Nothing
    <NonSerialized()> Private objTreeView As TreeView = Nothing

    ''' <summary>
    ''' Creates the tree node and remembers both the node and the viewer. ConstructToolBar,
    ''' tool_Click and nodeAfterLabelEdit later rely on objNode and cBeamDataViewer being set this
    ''' way, or through SetNode.
    ''' </summary>
    Public Function ToNode(sender As ctrlBeamDataViewer) As TreeNode
        Dim node As New TreeNode(ToString())
        UpdateNode(node)

        objNode = node
        cBeamDataViewer = sender

        Return node
    End Function

    ''' <summary>
    ''' Refreshes the text and icon of an existing node. Setting Tag to Me lets the viewer map a
    ''' node back to this object. A Nothing node is returned unchanged.
    ''' </summary>
    Public Function UpdateNode(ByRef obj As TreeNode) As TreeNode
        If obj IsNot Nothing Then
            obj.Text = ToString()
            obj.ImageKey = ToImageKey()
            obj.SelectedImageKey = ToImageKey()
            obj.Tag = Me
        End If
        Return obj
    End Function

    ''' <summary>
    ''' Converts Data to PointF values in degrees, with X as longitude and Y as latitude, keeping
    ''' the list order.
    ''' </summary>
    Public Function ToListOfPointF() As List(Of PointF)
        Dim lst As New List(Of PointF)
        For Each pt In Data
            lst.Add(pt.ToPointF)
        Next
        Return lst
    End Function

    ''' <summary>
    ''' One grid location in degrees. Equality compares both coordinates exactly, and List.Contains
    ''' and List.Remove on Data use this comparison.
    ''' </summary>
    <Serializable()> Public Class GridPoint
        Implements IEquatable(Of GridPoint)

        Public Longitude As Single
        Public Latitude As Single

        Public Sub New()
        End Sub

        Public Sub New(ByVal lng As Single, ByVal lat As Single)
            Longitude = lng
            Latitude = lat
        End Sub

        Public Sub New(ByVal pt As PointF)
            Longitude = pt.X
            Latitude = pt.Y
        End Sub

        ''' <summary>
        ''' Shifts the longitude by the change in orbital position and then passes it through
        ''' CorrectLongitude. For example, moving from 10 to 30 turns a longitude of 5 into 25
        ''' before the correction. Latitude is left unchanged.
        ''' </summary>
        Public Sub Move(ByVal fromSatPos As Single, ByVal toSatPos As Single)
            Longitude -= fromSatPos
            Longitude += toSatPos
            Longitude = ZendaDor.Antenna.GlobalRoutines.CorrectLongitude(Longitude)
        End Sub

        Public Function ToPointF() As PointF
            Return New PointF(Longitude, Latitude)
        End Function

        ''' <summary>
        ''' Exact Single comparison: 10.0 and 10.00001 count as different points, so only identical
        ''' coordinates are treated as duplicates by AddFromBeamPlot and matched by
        ''' RemoveFromBeamPlot.
        ''' </summary>
        Public Overloads Function Equals(ByVal other As GridPoint) As Boolean Implements IEquatable(Of GridPoint).Equals
            Return Longitude = other.Longitude AndAlso Latitude = other.Latitude
        End Function
    End Class

    ''' <summary>
    ''' Builds one GridPoint for each PointF, in order, mapping X to longitude and Y to latitude.
    ''' </summary>
    Private Function PointListToGridPointList(ByVal lst As List(Of PointF)) As List(Of GridPoint)
        Dim grlst As New List(Of GridPoint)
        For Each p In lst
            grlst.Add(New GridPoint(p))
        Next
        Return grlst
    End Function

    ''' <summary>
    ''' Image key used both for the tree node icon and for IBeamViewer.ToImageKey.
    ''' </summary>
    Private Function ToImageKey() As String
        Return "GRID"
    End Function

    ''' <summary>
    ''' Returns Nothing until a viewer has been attached. Callers check for this before changing the
    ''' cursor, and dialogs shown with a Nothing owner simply have no owner window.
    ''' </summary>
    Private Function ParentForm() As Form
        If cBeamDataViewer Is Nothing Then
            Return Nothing
        Else
            Return cBeamDataViewer.ParentForm
        End If
    End Function

    ''' <summary>
    ''' Replaces Data with a fresh grid from the service area. It returns True only when generation
    ''' ran. It returns False when there is no service area, when SA.Test reports a problem (any
    ''' non-empty string), or when the user declines to discard edits. Callers refresh the display
    ''' only on True.
    ''' </summary>
    Private Function GenerateGrid(ct As Threading.CancellationToken) As Boolean
        If objSA IsNot Nothing AndAlso objSA.SA IsNot Nothing AndAlso objSA.SA.Test = "" Then
            Dim blnGen As Boolean = True
            ' The dialog's first button is "No" and its second is "Yes", so generation goes ahead
            ' only when Button2 comes back.
            If blnModified Then blnGen = Main.MessageBox(ParentForm, "bGridData.GenerateGrid.blnModified", "Grid Modified", frmMessage.enumMessage.typExclamation, "The grid has been modified, if you re-generate the grid your changes will be lost." & vbCrLf & vbCrLf & "Are you sure you want to proceed?", frmMessage.enumButton.Button1, "No", "Yes", "", "", False) = frmMessage.enumButton.Button2
            If blnGen Then
                Try
                    ' Wait cursor during generation; the Finally block restores it whether or not
                    ' Grid throws.
                    If ParentForm() IsNot Nothing Then ParentForm.Cursor = Cursors.WaitCursor
                    Data = PointListToGridPointList(objSA.SA.Grid(resolution, Nothing, True, ct))
                Catch ex As Exception
                    ' The exception is passed on after the cursor is reset. Data is assigned only
                    ' after Grid returns, so a failure keeps the old points and leaves blnModified
                    ' as it was.
                    Throw
                Finally
                    If ParentForm() IsNot Nothing Then ParentForm.Cursor = Cursors.Default
                End Try
                ' New points replace any user edits, so the grid counts as unmodified again.
                blnModified = False
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Edits the given GridPoint in place through the dialog. Because it is the same object held in
    ''' Data and on the plot, the list changes without any lookup. It returns True only when the
    ''' dialog closes with OK.
    ''' </summary>
    Private Function EditGridPointData(ByVal obj As GridPoint) As Boolean
        Using f As New frmGridPoint
            f.Initialize(obj.ToPointF, "Edit Grid Point")
            If f.ShowDialog(ParentForm()) = DialogResult.OK Then
                obj.Longitude = f.Longitude
                obj.Latitude = f.Latitude
                blnModified = True
                Return True
            End If
        End Using
        Return False
    End Function

    ''' <summary>
    ''' Places a new cross marker at 0,0 on the plot and hands it to plot.CreatePoint. The marker
    ''' carries a fresh GridPoint and Me as its owner. This method adds nothing to Data itself.
    ''' </summary>
    Private Sub CaptureGridPointPlot(ByVal plot As ctrlBeamPlot)
        Dim obj As New GridPoint(0, 0)
        Dim pnt As New ctrlBeamPlot.pPoint(New Pen(Color.DarkGray, 1), ctrlBeamPlot.pPoint.enumPoint.Cross, GlobalRoutines.PointDegToRad(obj.ToPointF), obj, Me)
        plot.CreatePoint(pnt)
    End Sub

    ''' <summary>
    ''' Adds a point typed into the dialog. It returns True after OK even when AddFromBeamPlot skips
    ''' the point because Data already holds one with identical coordinates.
    ''' </summary>
    Private Function CaptureGridPoint() As Boolean
        Dim obj As New GridPoint(0, 0)
        Using f As New frmGridPoint()
            f.Initialize(obj.ToPointF, "Add Grid Point")
            If f.ShowDialog(ParentForm()) = DialogResult.OK Then
                obj.Longitude = f.Longitude
                obj.Latitude = f.Latitude
                ' The marker is built in radians because AddFromBeamPlot converts the marker
                ' position back to degrees before it creates the GridPoint it stores.
                Dim pnt As New ctrlBeamPlot.pPoint(New Pen(Color.DarkGray, 1), ctrlBeamPlot.pPoint.enumPoint.Cross, GlobalRoutines.PointDegToRad(obj.ToPointF), obj, Me)
                AddFromBeamPlot(Nothing, pnt)
                Return True
            End If
        End Using
        Return False
    End Function

    ''' <summary>
    ''' Writes the points to a tab-separated text file or a comma-separated CSV file, then opens the
    ''' file when the parent form is a frmDock.
    ''' </summary>
    Private Sub ExportGridData(ByVal blnToTxt As Boolean)
        Dim objFile As IO.FileInfo
        If blnToTxt Then
            ' The output file name comes from FileOperations, with the given extension. The file
            ' is only written further down.
            objFile = FileOperations.FileOperations.ConstructOutputFileName("Grid Output", "txt", True, Nothing)
        Else
            objFile = FileOperations.FileOperations.ConstructOutputFileName("Grid Output", "csv", True, Nothing)
        End If

        Dim output As New List(Of String)

        ' When Data is Nothing, output stays empty and an empty file is still written.
        If Data IsNot Nothing Then
            ' Heading
            Dim lstHeading As New List(Of String)
            lstHeading.Add("Latitude")
            lstHeading.Add("Longitude")
            lstHeading.Add("Country")
            lstHeading.Add("Administration")
            lstHeading.Add("ITU Region")
            If blnToTxt Then
                output.Add(Join(lstHeading.ToArray, vbTab))
            Else
                output.Add(Join(lstHeading.ToArray, ","))
            End If

            For Each grPt In Data
                Dim lstData As New List(Of String)
                ' Latitude comes before longitude in the export, the reverse of GridPoint and
                ' PointF order. Text output uses the current culture's format, CSV the invariant one.
                lstData.Add(grPt.Latitude.ToString(If(blnToTxt, Globalization.CultureInfo.CurrentCulture, Globalization.CultureInfo.InvariantCulture)))
                lstData.Add(grPt.Longitude.ToString(If(blnToTxt, Globalization.CultureInfo.CurrentCulture, Globalization.CultureInfo.InvariantCulture)))

                ' When IDWM is available, each row gets country, administration and, when known,
                ' region. Without it, rows hold only latitude and longitude, although the heading
                ' lists five columns.
                If Main.ITU_IDWM IsNot Nothing Then
                    Dim lst As List(Of String) = New List(Of String)
                    Try
                        ' The IDWM object is shared, so the lookups for each point run under its
                        ' lock. The Finally block releases the lock even if a lookup throws.
                        Main.ITU_IDWM.Lock()
                        Dim pt As PointF = GlobalRoutines.PointDegToRad(New PointF(grPt.Longitude, grPt.Latitude))
                        ' Check Sea
                        Dim str As String = Main.ITU_IDWM.CountryCodeFromPoint(pt)
                        ' A missing or empty country code is exported as "Sea" with an empty
                        ' administration column.
                        If str IsNot Nothing AndAlso str <> "" Then
                            lst.Add(str)
                            lst.Add(Main.ITU_IDWM.CountryCodeToAdministration(str))
                        Else
                            lst.Add("Sea")
                            lst.Add("")
                        End If

                        ' Check ITU Region
                        Dim intRegion As Integer = Main.ITU_IDWM.RegionFromPoint(pt)
                        ' A region only appears for positive values, for example 2 becomes "XR2".
                        ' Otherwise the row ends after the administration column.
                        If intRegion > 0 Then lst.Add("XR" & CStr(intRegion))
                    Finally
                        Main.ITU_IDWM.UnLock()
                    End Try
                    ' The lookup columns go after latitude and longitude, in the heading's order.
                    lstData.AddRange(lst)
                End If

                If blnToTxt Then
                    output.Add(Join(lstData.ToArray, vbTab))
                Else
                    output.Add(Join(lstData.ToArray, ","))
                End If
            Next
        End If

        ' Lines are joined with CRLF, so the last row has no trailing line break. StreamWriter
        ' overwrites any existing file at this path.
        Using fs As New IO.StreamWriter(objFile.FullName)
            fs.Write(Join(output.ToArray, vbCrLf))
        End Using

        ' Only a frmDock parent can open the file through Main.OpenLink. With any other parent, or
        ' none, the file is written but not opened.
        If TypeOf (ParentForm()) Is frmDock Then
            Main.OpenLink(CType(ParentForm(), frmDock), objFile.FullName)
        End If
    End Sub

    ''' <summary>
    ''' Disposes whichever menu and toolbar items were created, and unhooks the TreeView label-edit
    ''' handler so the TreeView no longer calls into this object. Of these fields, only objTreeView
    ''' is cleared.
    ''' </summary>
    Public Sub DisposeIBeamDataViewer() Implements ctrlBeamDataViewer.IBeamDataViewer.DisposeIBeamDataViewer
        If objMenu IsNot Nothing Then objMenu.Dispose()
        If mnuRename IsNot Nothing Then mnuRename.Dispose()
        If mnuRefresh IsNot Nothing Then mnuRefresh.Dispose()
        If mnuResolution IsNot Nothing Then mnuResolution.Dispose()
        If mnuResolutionLow IsNot Nothing Then mnuResolutionLow.Dispose()
        If mnuResolutionMedium IsNot Nothing Then mnuResolutionMedium.Dispose()
        If mnuResolutionHigh IsNot Nothing Then mnuResolutionHigh.Dispose()
        If mnuResolutionVeryHigh IsNot Nothing Then mnuResolutionVeryHigh.Dispose()
        If mnuAdd IsNot Nothing Then mnuAdd.Dispose()
        If mnuAddLatLong IsNot Nothing Then mnuAddLatLong.Dispose()
        If mnuAddCapture IsNot Nothing Then mnuAddCapture.Dispose()
        If mnuRemove IsNot Nothing Then mnuRemove.Dispose()
        If objToolBar IsNot Nothing Then objToolBar.Dispose()
        If toolRename IsNot Nothing Then toolRename.Dispose()
        If toolRefresh IsNot Nothing Then toolRefresh.Dispose()
        If toolResolution IsNot Nothing Then toolResolution.Dispose()
        If toolResolutionLow IsNot Nothing Then toolResolutionLow.Dispose()
        If toolResolutionMedium IsNot Nothing Then toolResolutionMedium.Dispose()
        If toolResolutionHigh IsNot Nothing Then toolResolutionHigh.Dispose()
        If toolResolutionVeryHigh IsNot Nothing Then toolResolutionVeryHigh.Dispose()
        If toolAdd IsNot Nothing Then toolAdd.Dispose()
        If toolAddLatLong IsNot Nothing Then toolAddLatLong.Dispose()
        If toolAddCapture IsNot Nothing Then toolAddCapture.Dispose()
        If toolRemove IsNot Nothing Then toolRemove.Dispose()
        If objTreeView IsNot Nothing Then
            RemoveHandler objTreeView.AfterLabelEdit, AddressOf nodeAfterLabelEdit
            objTreeView = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Renaming is always allowed. The new text comes back through nodeAfterLabelEdit, which is
    ''' hooked when the toolbar is built.
    ''' </summary>
    Public Function AllowNodeLabelEdit() As Boolean Implements ctrlBeamDataViewer.IBeamDataViewer.AllowNodeLabelEdit
        Return True
    End Function

    Public Function CheckChildrenForDiagrams() As Boolean Implements ctrlBeamDataViewer.IBeamDataViewer.CheckChildrenForDiagrams
        Return True
    End Function

    ''' <summary>
    ''' Handles the "Generate" button that IsError offers. Passing Nothing gives GenerateGrid a
    ''' default CancellationToken, which can never be cancelled, so generation runs to completion.
    ''' </summary>
    Public Sub ErrorButton(sender As ctrlBeamDataViewer, node As TreeNode) Implements ctrlBeamDataViewer.IBeamDataViewer.ErrorButton
        If GenerateGrid(Nothing) Then
            cBeamDataViewer.RefreshDisplay(False)
        End If
    End Sub

    ''' <summary>
    ''' Reports a problem both when Data is Nothing and when it is empty. It offers a "Generate"
    ''' button and image only when a service area exists and its Test returns an empty string.
    ''' Otherwise the button text is cleared and imgButton is left untouched. It returns False when
    ''' Data has at least one point.
    ''' </summary>
    Public Function IsError(ByRef strErrorText As String, ByRef strButtonText As String, ByRef imgButton As Image) As Boolean Implements ctrlBeamDataViewer.IBeamDataViewer.IsError
        If Data Is Nothing Then
            If objSA Is Nothing OrElse objSA.SA Is Nothing Then
                strErrorText = "No Grid Data found. There is also no associated Service Area Data, so no grid can be generated."
                strButtonText = ""
            Else
                Dim str As String = objSA.SA.Test()
                If str = "" Then
                    strErrorText = "No Grid Data found. Please click the button below to generate the grid based on the defined associated service area."
                    imgButton = My.Resources.gears3
                    strButtonText = "Generate"
                Else
                    strErrorText = "No Grid Data found, and unable to retrieve data from service area, the following error occured: " & str
                    strButtonText = ""
                End If
            End If
            ' Any Nothing Data is an error, whatever the service area state.
            Return True
        Else
            If Data.Count = 0 Then
                If objSA Is Nothing OrElse objSA.SA Is Nothing Then
                    strErrorText = "Grid contains no points. There is also no associated Service Area Data, so no grid can be generated."
                    strButtonText = ""
                Else
                    Dim str As String = objSA.SA.Test()
                    If str = "" Then
                        strErrorText = "Grid contains no points. If you believe this is an error, please click the button below to re-generate the grid based on the defined associated service area."
                        imgButton = My.Resources.gears3
                        strButtonText = "Generate"
                    Else
                        strErrorText = "Grid contains no points, and unable to retrieve data from service area, the following error occured: " & str
                        strButtonText = ""
                    End If
                End If
                ' An empty grid is an error. With one or more points, the function falls through
                ' to False.
                Return True
            End If
        End If
        Return False
    End Function

#End Region

#Region "IBeamViewer"
    ''' <summary>
    ''' Plot viewer and clicked marker, captured by ToContextMenu and read by mnuGrid_Click when a
    ''' point menu item is chosen.
    ''' </summary>
    <NonSerialized()> Private cBeamViewer As ctrlBeamViewer
    <NonSerialized()> Private plotObject As ctrlBeamPlot.pObject
    <NonSerialized()> Private objGridMenu As ContextMenuStrip = Nothing
    <NonSerialized()> Private mnuGridEdit As ToolStripMenuItem = Nothing
    <NonSerialized()> Private mnuGridRemove As ToolStripMenuItem = Nothing
    <NonSerialized()> Private mnuGridSelectOwner As ToolStripMenuItem = Nothing

    ''' <summary>
    ''' Nothing when there is no service area; otherwise the service area's orbital position, shared
    ''' by both interfaces.
    ''' </summary>
    Public Function OrbitalPosition() As Single? Implements ctrlBeamDataViewer.IBeamDataViewer.OrbitalPosition
        If objSA Is Nothing OrElse objSA.SA Is Nothing Then
            Return Nothing
        Else
            Return objSA.SA.OrbitalPosition
        End If
    End Function

    ''' <summary>
    ''' This object supplies no AGGSO diagram.
    ''' </summary>
    Public Function ToAGGSODiagram(sender As ctrlBeamDataViewer, node As TreeNode) As ctrlAGGSOViewer.Diagram Implements ctrlBeamDataViewer.IBeamDataViewer.ToAGGSODiagram
        Return Nothing
    End Function

    ''' <summary>
    ''' The local variable hides the DiagramName property. An empty DiagramName falls back to Name.
    ''' The grid is drawn in dark gray at width 1.
    ''' </summary>
    Public Function ToBeamDiagram(sender As ctrlBeamDataViewer, node As TreeNode) As ctrlBeamViewer.Diagram Implements ctrlBeamDataViewer.IBeamDataViewer.ToBeamDiagram
        Dim DiagramName As String = Me.DiagramName
        If Me.DiagramName = "" Then DiagramName = Me.ToString
        Return New ctrlBeamViewer.Diagram(DiagramName, Me, Color.DarkGray, 1.0F)
    End Function

    ''' <summary>
    ''' Builds the menu on first call, then returns the same instance with its resolution checks
    ''' refreshed.
    ''' </summary>
    Public Function ToContextMenu() As ContextMenuStrip Implements ctrlBeamDataViewer.IBeamDataViewer.ToContextMenu
        ConstructMenu()
        Return objMenu
    End Function

    ''' <summary>
    ''' Builds the toolbar on first call. ConstructToolBar reads objNode.TreeView, so a node must
    ''' have been set through ToNode or SetNode before this is called.
    ''' </summary>
    Public Function ToToolBar() As ToolStrip Implements ctrlBeamDataViewer.IBeamDataViewer.ToToolBar
        ConstructToolBar()
        Return objToolBar
    End Function

    ''' <summary>
    ''' Rebinds the viewer and node after they change. Both may be Nothing, and ParentForm then
    ''' returns Nothing.
    ''' </summary>
    Public Sub SetNode(ByVal parent As ctrlBeamDataViewer, ByVal node As TreeNode) Implements ctrlBeamDataViewer.IBeamDataViewer.SetNode
        'Can be null!
        cBeamDataViewer = parent
        objNode = node
    End Sub

#End Region

#Region "ICloneable"
    ''' <summary>
    ''' Builds a new instance through the parameterless constructor, whose empty list receives
    ''' copies of every point, so edits to the clone never reach this object's points. UI state is
    ''' not copied, and the clone starts without a node or menus.
    ''' </summary>
    Public Function Clone() As ctrlBeamDataViewer.IBeamDataViewer Implements ctrlBeamDataViewer.IBeamDataViewer.Clone
        Dim c As New bGridData
        With c
            .Name = Name
            'Deep copy everything!
            If Data IsNot Nothing Then
                For Each pt In Data
                    .Data.Add(New GridPoint(pt.Longitude, pt.Latitude))
                Next
            End If
            If objSA IsNot Nothing Then
                ' The service area is cloned as well, so regenerating the clone uses its own copy.
                .objSA = CType(objSA.Clone(), bServiceAreaData)
            End If
            .resolution = resolution
            .blnModified = blnModified
            .blnEditable = blnEditable
        End With
        Return c
    End Function

    ''' <summary>
    ''' The ICloneable entry point uses the typed Clone above.
    ''' </summary>
    Public Function ICloneable_Clone() As Object Implements ICloneable.Clone
        Return Clone()
    End Function

    ''' <summary>
    ''' Shifts every point by the orbital move, but only when a service area is attached; otherwise
    ''' Data is left as is. blnRemove is always set False, so the node is kept after the move.
    ''' </summary>
    Public Sub MoveOrbitalLocation(ByVal node As TreeNode, ByVal oldSatPos As Single, ByVal newSatPos As Single, ByRef blnRemove As Boolean) Implements ctrlBeamDataViewer.IBeamDataViewer.MoveOrbitalLocation
        If objSA IsNot Nothing AndAlso objSA.SA IsNot Nothing Then
            For Each ob In Data
                ob.Move(oldSatPos, newSatPos)
            Next
        End If
        blnRemove = False
    End Sub
    ''' <summary>
    ''' Both cases return a warning. Without a service area, the points stay where they are. With
    ''' one, they move as plain coordinates and may need regenerating.
    ''' </summary>
    Public Function MoveOrbitalLocationMessage(node As TreeNode) As ctrlMessageList.Item Implements ctrlBeamDataViewer.IBeamDataViewer.MoveOrbitalLocationMessage
        If objSA Is Nothing OrElse objSA.SA Is Nothing Then
            Return New ctrlMessageList.Item(ctrlMessageList.ItemType.typWarning, "Grid has no associated service area. Therefore the grid will not be moved.", Me, GlobalRoutines.NodeToName(node))
        Else
            Return New ctrlMessageList.Item(ctrlMessageList.ItemType.typWarning, "Grid points will be moved even if they were generated through service areas defined as country codes, or ITU Regions. Therefore please re-generate the grid if necessary after the move.", Me, GlobalRoutines.NodeToName(node))
        End If
    End Function

#End Region


    ''' <summary>
    ''' Checks the toolbar item that matches the current resolution and clears the rest. If
    ''' resolution holds a value outside these four, nothing is checked.
    ''' </summary>
    Private Sub UpdateToolBarItems()
        toolResolutionLow.Checked = resolution = ServiceArea_SpaceStation.GridResolution.Low
        toolResolutionMedium.Checked = resolution = ServiceArea_SpaceStation.GridResolution.Medium
        toolResolutionHigh.Checked = resolution = ServiceArea_SpaceStation.GridResolution.High
        toolResolutionVeryHigh.Checked = resolution = ServiceArea_SpaceStation.GridResolution.VeryHigh
    End Sub

    Private Sub UpdateContextMenuItems()
        mnuResolutionLow.Checked = resolution = ServiceArea_SpaceStation.GridResolution.Low
        mnuResolutionMedium.Checked = resolution = ServiceArea_SpaceStation.GridResolution.Medium
        mnuResolutionHigh.Checked = resolution = ServiceArea_SpaceStation.GridResolution.High
        mnuResolutionVeryHigh.Checked = resolution = ServiceArea_SpaceStation.GridResolution.VeryHigh
    End Sub


    ''' <summary>
    ''' Builds the node context menu once; later calls only refresh the checks. Every item routes to
    ''' mnu_Click, which forwards to tool_Click.
    ''' </summary>
    Private Sub ConstructMenu()
        If objMenu Is Nothing Then
            ' Need to create the objects
            objMenu = New ContextMenuStrip

            mnuRename = New ToolStripMenuItem
            With mnuRename
                .Name = "mnuRename"
                .Text = "Rename"
                .Image = My.Resources.rename
                AddHandler .Click, AddressOf mnu_Click
            End With
            objMenu.Items.Add(mnuRename)

            mnuRefresh = New ToolStripMenuItem
            With mnuRefresh
                .Name = "mnuRefresh"
                .Text = "Refresh"
                .Image = My.Resources.refresh
                AddHandler .Click, AddressOf mnu_Click
            End With
            objMenu.Items.Add(mnuRefresh)

            objMenu.Items.Add(New ToolStripSeparator)

            mnuResolution = New ToolStripMenuItem
            With mnuResolution
                .Name = "mnuResolution"
                .Text = "Resolution"
                .Image = My.Resources.resolution
                ' mnu_Click has no Case for the parent item names, so clicking Resolution, Export
                ' or Add itself runs no command.
                AddHandler .Click, AddressOf mnu_Click
            End With
            objMenu.Items.Add(mnuResolution)

            mnuResolutionLow = New ToolStripMenuItem
            With mnuResolutionLow
                .Name = "mnuResolutionLow"
                .Text = "Low"
                AddHandler .Click, AddressOf mnu_Click
            End With
            mnuResolution.DropDownItems.Add(mnuResolutionLow)

            mnuResolutionMedium = New ToolStripMenuItem
            With mnuResolutionMedium
                .Name = "mnuResolutionMedium"
                .Text = "Medium"
                AddHandler .Click, AddressOf mnu_Click
            End With
            mnuResolution.DropDownItems.Add(mnuResolutionMedium)

            mnuResolutionHigh = New ToolStripMenuItem
            With mnuResolutionHigh
                .Name = "mnuResolutionHigh"
                .Text = "High"
                AddHandler .Click, AddressOf mnu_Click
            End With
            mnuResolution.DropDownItems.Add(mnuResolutionHigh)

            mnuResolutionVeryHigh = New ToolStripMenuItem
            With mnuResolutionVeryHigh
                .Name = "mnuResolutionVeryHigh"
                .Text = "Very High"
                AddHandler .Click, AddressOf mnu_Click
            End With
            mnuResolution.DropDownItems.Add(mnuResolutionVeryHigh)

            objMenu.Items.Add(New ToolStripSeparator)

            mnuExport = New ToolStripMenuItem
            With mnuExport
                .Name = "mnuExport"
                .Text = "Export Data"
                .Image = My.Resources.output_export
                AddHandler .Click, AddressOf mnu_Click
            End With
            objMenu.Items.Add(mnuExport)

            mnuExportTXT = New ToolStripMenuItem
            With mnuExportTXT
                .Name = "mnuExportTXT"
                .Text = "To Text File"
                .Image = FileOperations.FileOperations.ImageTXT
                AddHandler .Click, AddressOf mnu_Click
            End With
            mnuExport.DropDownItems.Add(mnuExportTXT)

            mnuExportCSV = New ToolStripMenuItem
            With mnuExportCSV
                .Name = "mnuExportCSV"
                .Text = "To CSV File"
                .Image = FileOperations.FileOperations.ImageCSV
                AddHandler .Click, AddressOf mnu_Click
            End With
            mnuExport.DropDownItems.Add(mnuExportCSV)

            objMenu.Items.Add(New ToolStripSeparator)

            mnuAdd = New ToolStripMenuItem
            With mnuAdd
                .Name = "mnuAdd"
                .Text = "Add Point"
                .Image = My.Resources.add_gridpoint
                AddHandler .Click, AddressOf mnu_Click
            End With
            objMenu.Items.Add(mnuAdd)

            mnuAddLatLong = New ToolStripMenuItem
            With mnuAddLatLong
                .Name = "mnuAddLatLong"
                .Text = "By Latitude/Longitude"
                AddHandler .Click, AddressOf mnu_Click
            End With
            mnuAdd.DropDownItems.Add(mnuAddLatLong)

            mnuAddCapture = New ToolStripMenuItem
            With mnuAddCapture
                .Name = "mnuAddCapture"
                .Text = "Capture on Map"
                AddHandler .Click, AddressOf mnu_Click
            End With
            mnuAdd.DropDownItems.Add(mnuAddCapture)

            objMenu.Items.Add(New ToolStripSeparator)

            mnuRemove = New ToolStripMenuItem
            With mnuRemove
                .Name = "mnuRemove"
                .Text = "Remove"
                .Image = My.Resources.delete5
                AddHandler .Click, AddressOf mnu_Click
            End With
            objMenu.Items.Add(mnuRemove)
        End If

        UpdateContextMenuItems()
    End Sub


    ''' <summary>
    ''' Builds the toolbar once, then refreshes the resolution checks on each call. Buttons and menu
    ''' items share tool_Click, which tells them apart by Name.
    ''' </summary>
    Private Sub ConstructToolBar()
        If objToolBar Is Nothing Then
            objToolBar = New ToolStrip
            objToolBar.GripStyle = ToolStripGripStyle.Hidden

            toolRename = New ToolStripButton
            With toolRename
                .Name = "toolRename"
                .Text = "Rename"
                .DisplayStyle = ToolStripItemDisplayStyle.Image
                .Image = My.Resources.rename
                AddHandler .Click, AddressOf tool_Click
            End With
            objToolBar.Items.Add(toolRename)

            ' Hooks label edits on the whole TreeView, not just this node, which is why
            ' nodeAfterLabelEdit filters on objNode. DisposeIBeamDataViewer removes the hook.
            objTreeView = objNode.TreeView
            AddHandler objTreeView.AfterLabelEdit, AddressOf nodeAfterLabelEdit

            toolRefresh = New ToolStripButton
            With toolRefresh
                .Name = "toolRefresh"
                .Text = "Refresh"
                .DisplayStyle = ToolStripItemDisplayStyle.Image
                .Image = My.Resources.refresh
                AddHandler .Click, AddressOf tool_Click
            End With
            objToolBar.Items.Add(toolRefresh)

            objToolBar.Items.Add(New ToolStripSeparator)

            toolResolution = New ToolStripDropDownButton
            With toolResolution
                .Name = "toolResolution"
                .Text = "Resolution"
                .Image = My.Resources.resolution
                .DisplayStyle = ToolStripItemDisplayStyle.Image
                ' A ToolStripDropDownButton is neither a ToolStripButton nor a ToolStripMenuItem,
                ' so tool_Click ignores clicks on the drop-down parents.
                AddHandler .Click, AddressOf tool_Click
            End With
            objToolBar.Items.Add(toolResolution)

            toolResolutionLow = New ToolStripMenuItem
            With toolResolutionLow
                .Name = "toolResolutionLow"
                .Text = "Low"
                AddHandler .Click, AddressOf tool_Click
            End With
            toolResolution.DropDownItems.Add(toolResolutionLow)

            toolResolutionMedium = New ToolStripMenuItem
            With toolResolutionMedium
                .Name = "toolResolutionMedium"
                .Text = "Medium"
                AddHandler .Click, AddressOf tool_Click
            End With
            toolResolution.DropDownItems.Add(toolResolutionMedium)

            toolResolutionHigh = New ToolStripMenuItem
            With toolResolutionHigh
                .Name = "toolResolutionHigh"
                .Text = "High"
                AddHandler .Click, AddressOf tool_Click
            End With
            toolResolution.DropDownItems.Add(toolResolutionHigh)

            toolResolutionVeryHigh = New ToolStripMenuItem
            With toolResolutionVeryHigh
                .Name = "toolResolutionVeryHigh"
                .Text = "Very High"
                AddHandler .Click, AddressOf tool_Click
            End With
            toolResolution.DropDownItems.Add(toolResolutionVeryHigh)

            objToolBar.Items.Add(New ToolStripSeparator)

            toolExport = New ToolStripDropDownButton
            With toolExport
                .Name = "toolExport"
                .Text = "Export Data"
                .Image = My.Resources.output_export
                .DisplayStyle = ToolStripItemDisplayStyle.Image
                AddHandler .Click, AddressOf tool_Click
            End With
            objToolBar.Items.Add(toolExport)

            toolExportTXT = New ToolStripMenuItem
            With toolExportTXT
                .Name = "toolExportTXT"
                .Text = "To Text File"
                .Image = FileOperations.FileOperations.ImageTXT
                AddHandler .Click, AddressOf tool_Click
            End With
            toolExport.DropDownItems.Add(toolExportTXT)

            toolExportCSV = New ToolStripMenuItem
            With toolExportCSV
                .Name = "toolExportCSV"
                .Text = "To CSV File"
                .Image = FileOperations.FileOperations.ImageCSV
                AddHandler .Click, AddressOf tool_Click
            End With
            toolExport.DropDownItems.Add(toolExportCSV)

            objToolBar.Items.Add(New ToolStripSeparator)

            toolAdd = New ToolStripDropDownButton
            With toolAdd
                .Name = "toolAdd"
                .Text = "Add Point"
                .Image = My.Resources.add_gridpoint
                .DisplayStyle = ToolStripItemDisplayStyle.Image
                AddHandler .Click, AddressOf tool_Click
            End With
            objToolBar.Items.Add(toolAdd)

            toolAddLatLong = New ToolStripMenuItem
            With toolAddLatLong
                .Name = "toolAddLatLong"
                .Text = "By Latitude/Longitude"
                AddHandler .Click, AddressOf tool_Click
            End With
            toolAdd.DropDownItems.Add(toolAddLatLong)

            toolAddCapture = New ToolStripMenuItem
            With toolAddCapture
                .Name = "toolAddCapture"
                .Text = "Capture on Map"
                AddHandler .Click, AddressOf tool_Click
            End With
            toolAdd.DropDownItems.Add(toolAddCapture)

            objToolBar.Items.Add(New ToolStripSeparator)

            toolRemove = New ToolStripButton
            With toolRemove
                .Name = "toolRemove"
                .Text = "Remove"
                .Image = My.Resources.delete5
                .DisplayStyle = ToolStripItemDisplayStyle.Image
                AddHandler .Click, AddressOf tool_Click
            End With
            objToolBar.Items.Add(toolRemove)

        End If

        UpdateToolBarItems()

    End Sub
    ''' <summary>
    ''' Dispatches toolbar commands by the clicked item's Name. Plain buttons (rename, refresh,
    ''' remove) and drop-down menu items are handled in separate branches. mnu_Click also calls this
    ''' with the toolbar items as the sender, so those items must exist.
    ''' </summary>
    Private Sub tool_Click(sender As Object, e As EventArgs)
        If TypeOf (sender) Is ToolStripButton Then
            Select Case CType(sender, ToolStripButton).Name
                Case toolRename.Name
                    ' Starts in-place editing. The result arrives through nodeAfterLabelEdit.
                    objNode.BeginEdit()
                Case toolRefresh.Name
                    If GenerateGrid(Nothing) Then
                        cBeamDataViewer.RefreshDisplay(False)
                    End If

                Case toolRemove.Name
                    ' Removes only the tree node. Data and the grid object are left as they are
                    ' here.
                    objNode.Remove()

            End Select

        ElseIf TypeOf (sender) Is ToolStripMenuItem Then
            Select Case CType(sender, ToolStripMenuItem).Name
                Case toolResolutionLow.Name
                    ' Each resolution item does work only when the value changes. The new
                    ' resolution is stored before regenerating, and stays stored even if
                    ' GenerateGrid returns False.
                    If resolution <> ServiceArea_SpaceStation.GridResolution.Low Then
                        resolution = ServiceArea_SpaceStation.GridResolution.Low
                        If GenerateGrid(Nothing) Then
                            cBeamDataViewer.RefreshDisplay(False)
                        End If
                    End If
                Case toolResolutionMedium.Name
                    If resolution <> ServiceArea_SpaceStation.GridResolution.Medium Then
                        resolution = ServiceArea_SpaceStation.GridResolution.Medium
                        If GenerateGrid(Nothing) Then
                            cBeamDataViewer.RefreshDisplay(False)
                        End If
                    End If
                Case toolResolutionHigh.Name
                    If resolution <> ServiceArea_SpaceStation.GridResolution.High Then
                        resolution = ServiceArea_SpaceStation.GridResolution.High
                        If GenerateGrid(Nothing) Then
                            cBeamDataViewer.RefreshDisplay(False)
                        End If
                    End If
                Case toolResolutionVeryHigh.Name
                    If resolution <> ServiceArea_SpaceStation.GridResolution.VeryHigh Then
                        resolution = ServiceArea_SpaceStation.GridResolution.VeryHigh
                        If GenerateGrid(Nothing) Then
                            cBeamDataViewer.RefreshDisplay(False)
                        End If
                    End If

                Case toolAddLatLong.Name
                    ' Refreshes the viewer only when a point was confirmed in the dialog.
                    If CaptureGridPoint() Then cBeamDataViewer.RefreshDisplay(False)
                Case toolAddCapture.Name
                    ' Places a marker on the viewer's own plot, which must be available through
                    ' cBeamDataViewer.beamViewer.
                    CaptureGridPointPlot(cBeamDataViewer.beamViewer.plot)
                Case toolExportTXT.Name
                    ExportGridData(True)
                Case toolExportCSV.Name
                    ExportGridData(False)

            End Select
        End If
    End Sub

    ''' <summary>
    ''' Maps each context menu item to its toolbar counterpart and runs tool_Click, so both entry
    ''' points share one implementation. Because each Case reads a toolbar item's Name,
    ''' ConstructToolBar must have run before the menu is used.
    ''' </summary>
    Private Sub mnu_Click(sender As Object, e As EventArgs)
        If TypeOf (sender) Is ToolStripMenuItem Then
            Select Case CType(sender, ToolStripMenuItem).Name
                Case mnuRename.Name
                    tool_Click(toolRename, Nothing)
                Case mnuRefresh.Name
                    tool_Click(toolRefresh, Nothing)
                Case mnuResolutionLow.Name
                    tool_Click(toolResolutionLow, Nothing)
                Case mnuResolutionMedium.Name
                    tool_Click(toolResolutionMedium, Nothing)
                Case mnuResolutionHigh.Name
                    tool_Click(toolResolutionHigh, Nothing)
                Case mnuResolutionVeryHigh.Name
                    tool_Click(toolResolutionVeryHigh, Nothing)

                Case mnuAddLatLong.Name
                    tool_Click(toolAddLatLong, Nothing)
                Case mnuAddCapture.Name
                    tool_Click(toolAddCapture, Nothing)
                Case mnuRemove.Name
                    tool_Click(toolRemove, Nothing)

                Case mnuExportCSV.Name
                    tool_Click(toolExportCSV, Nothing)
                Case mnuExportTXT.Name
                    tool_Click(toolExportTXT, Nothing)

            End Select
        End If
    End Sub

    ''' <summary>
    ''' Fires for any node in the TreeView. Only edits to this object's node update Name. A Nothing
    ''' label means the edit was cancelled, so the node's existing text is kept as the name.
    ''' </summary>
    Private Sub nodeAfterLabelEdit(sender As Object, e As NodeLabelEditEventArgs)
        If e.Node Is objNode Then
            If e.Label Is Nothing Then
                Name = e.Node.Text
            Else
                Name = e.Label
            End If
            ' Redraws so the new name reaches the viewer's display.
            cBeamDataViewer.RefreshDisplay(False)
        End If
    End Sub

#Region "IBeamViewer"
    ''' <summary>
    ''' Disposes the point context menu and its items if they were created.
    ''' </summary>
    Public Sub DisposeIBeamViewer() Implements ctrlBeamViewer.IBeamViewer.DisposeIBeamViewer
        If objGridMenu IsNot Nothing Then objGridMenu.Dispose()
        If mnuGridEdit IsNot Nothing Then mnuGridEdit.Dispose()
        If mnuGridRemove IsNot Nothing Then mnuGridRemove.Dispose()
        If mnuGridSelectOwner IsNot Nothing Then mnuGridSelectOwner.Dispose()
    End Sub

    ''' <summary>
    ''' Accepts only markers whose exact type is pPoint, so subclasses are ignored. The marker
    ''' position is converted from radians back to degrees before it is stored.
    ''' </summary>
    Public Sub AddFromBeamPlot(sender As ctrlBeamPlot, pobj As ctrlBeamPlot.pObject) Implements ctrlBeamViewer.IBeamViewer.AddFromBeamPlot
        If pobj.GetType() Is GetType(ctrlBeamPlot.pPoint) Then
            Dim coord As PointF = GlobalRoutines.PointRadToDeg(CType(pobj, ctrlBeamPlot.pPoint).pt)
            Dim pnt As New GridPoint(coord)
            ' Duplicates are skipped, using GridPoint's exact coordinate equality. In that case
            ' the marker keeps its existing Data and blnModified is not set.
            If Not Data.Contains(pnt) Then
                Data.Add(pnt)
                ' Links the marker to the stored point, so later drags, edits and removals act on
                ' this same instance in Data.
                pobj.Data = pnt
                blnModified = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the edit dialog only for editable grids and for markers whose Data is exactly a
    ''' GridPoint. Returns whether the point changed.
    ''' </summary>
    Public Function DoubleClicked(sender As ctrlBeamPlot, pobj As ctrlBeamPlot.pObject) As Boolean Implements ctrlBeamViewer.IBeamViewer.DoubleClicked
        If pobj IsNot Nothing AndAlso blnEditable AndAlso pobj.Data.GetType() Is GetType(GridPoint) Then
            Return EditGridPointData(pobj.Data)
        End If
        Return False
    End Function

    Public Function IBeamViewer_OrbitalPosition() As Single? Implements ctrlBeamViewer.IBeamViewer.OrbitalPosition
        Return OrbitalPosition()
    End Function

    ''' <summary>
    ''' List.Remove uses GridPoint equality, so it removes the first point with the same
    ''' coordinates, not necessarily the very same instance.
    ''' </summary>
    Public Sub RemoveFromBeamPlot(sender As ctrlBeamPlot, pobj As ctrlBeamPlot.pObject) Implements ctrlBeamViewer.IBeamViewer.RemoveFromBeamPlot
        If pobj.GetType() Is GetType(ctrlBeamPlot.pPoint) Then

            If TypeOf (pobj.Data) Is GridPoint Then
                Data.Remove(pobj.Data)
                blnModified = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' No location text is offered for this grid.
    ''' </summary>
    Public Function TextFromLocation(sender As ctrlBeamPlot, pt As PointF?) As String Implements ctrlBeamViewer.IBeamViewer.TextFromLocation
        Return Nothing
    End Function

    ''' <summary>
    ''' Labels a grid marker with its coordinates, formatted by PointToLatLong. Any other object
    ''' gets an empty string.
    ''' </summary>
    Public Function TextName(sender As ctrlBeamPlot, pObj As ctrlBeamPlot.pObject) As String Implements ctrlBeamViewer.IBeamViewer.TextName
        If TypeOf (pObj) Is ctrlBeamPlot.pPoint Then
            Dim pt As ctrlBeamPlot.pPoint = pObj
            If TypeOf (pt.Data) Is GridPoint Then
                Return "Grid Point: (" & GlobalRoutines.PointToLatLong(CType(pt.Data, GridPoint).ToPointF) & ")"
            End If
        End If
        Return ""
    End Function

    Public Function IBeamViewer_ToImageKey() As String Implements ctrlBeamViewer.IBeamViewer.ToImageKey
        Return ToImageKey()
    End Function

    ''' <summary>
    ''' The legend entry uses the Grid symbol with the given color and name.
    ''' </summary>
    Public Function ToLegend(ByVal color As System.Drawing.Color, ByVal name As String) As ctrlBeamPlot.pLegend Implements ctrlBeamViewer.IBeamViewer.ToLegend
        Return New ctrlBeamPlot.pLegend(color, name, ctrlBeamPlot.pLegend.enumLegend.Grid)
    End Function

    ''' <summary>
    ''' Turns each GridPoint into a cross marker at its position in radians, with the live GridPoint
    ''' as its data and Me as its owner. This lets the plot call back into AddFromBeamPlot,
    ''' UpdateFromBeamPlot and RemoveFromBeamPlot.
    ''' </summary>
    Public Function ToPObjects(clsIDWM As ITUAPI.IDWM, ByVal color As Color, ByVal width As Single) As List(Of ctrlBeamPlot.pObject) Implements ctrlBeamViewer.IBeamViewer.ToPObjects
        Dim lstpObjects As New List(Of ctrlBeamPlot.pObject)

        'Point Set (to control the handles)
        Dim pn As New Pen(color, width)
        Dim lstpts As New List(Of ctrlBeamPlot.pPoint)

        ' One pen is shared by every marker. Editing and deleting follow blnEditable for every
        ' point alike.
        For Each pt In Data
            Dim objpt As New ctrlBeamPlot.pPoint(pn, ctrlBeamPlot.pPoint.enumPoint.Cross, GlobalRoutines.PointDegToRad(pt.ToPointF), pt, Me)
            objpt.Editable = blnEditable
            objpt.Deleteable = blnEditable
            lstpts.Add(objpt)
        Next

        ' All markers are wrapped in a single pPointSet, so the plot receives one object in the
        ' list even when Data is empty.
        lstpObjects.Add(New ctrlBeamPlot.pPointSet(lstpts, Nothing, Me))

        Return lstpObjects
    End Function

    ''' <summary>
    ''' No scale is drawn for grids.
    ''' </summary>
    Public Function ToScale() As ctrlBeamPlot.pScale Implements ctrlBeamViewer.IBeamViewer.ToScale
        Return Nothing
    End Function

    ''' <summary>
    ''' Copies a dragged marker's position back into its GridPoint in degrees. The point is updated
    ''' in place, so Data changes without any lookup.
    ''' </summary>
    Public Sub UpdateFromBeamPlot(sender As ctrlBeamPlot, pobj As ctrlBeamPlot.pObject) Implements ctrlBeamViewer.IBeamViewer.UpdateFromBeamPlot
        If pobj.GetType() Is GetType(ctrlBeamPlot.pPoint) Then
            Dim pt As ctrlBeamPlot.pPoint = pobj
            If TypeOf (pobj.Data) Is GridPoint Then
                Dim pnt As GridPoint = pobj.Data
                Dim coord As PointF = GlobalRoutines.PointRadToDeg(pt.pt)
                pnt.Longitude = coord.X
                pnt.Latitude = coord.Y
                blnModified = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Offers the point menu only for GridPoint markers on editable grids, and returns Nothing
    ''' otherwise. The viewer and marker are kept for mnuGrid_Click.
    ''' </summary>
    Public Function ToContextMenu(sender As ctrlBeamViewer, pobj As ctrlBeamPlot.pObject) As ContextMenuStrip Implements ctrlBeamViewer.IBeamViewer.ToContextMenu
        If pobj IsNot Nothing AndAlso pobj.Data IsNot Nothing AndAlso pobj.Data.GetType Is GetType(GridPoint) AndAlso blnEditable Then
            'Grid Points 
            cBeamViewer = sender
            plotObject = pobj
            ConstructGridMenu()
            Return objGridMenu
        End If
        Return Nothing
    End Function

    Public Sub SendKeys(sender As ctrlBeamViewer, pObj As ctrlBeamPlot.pObject, e As KeyEventArgs) Implements ctrlBeamViewer.IBeamViewer.SendKeys
    End Sub

    Private Sub UpdateGridContextMenuItems()

    End Sub


    ''' <summary>
    ''' The menu items are created once, but the strip is cleared and refilled on each call, with
    ''' new separators each time.
    ''' </summary>
    Private Sub ConstructGridMenu()
        If objGridMenu Is Nothing Then
            objGridMenu = New ContextMenuStrip

            mnuGridEdit = New ToolStripMenuItem
            With mnuGridEdit
                .Name = "mnuGridEdit"
                .Text = "Edit Data"
                .Image = My.Resources.edit2
                AddHandler .Click, AddressOf mnuGrid_Click
            End With

            mnuGridRemove = New ToolStripMenuItem
            With mnuGridRemove
                .Name = "mnuGridRemove"
                .Text = "Remove"
                .Image = My.Resources.delete5
                AddHandler .Click, AddressOf mnuGrid_Click
            End With

            mnuGridSelectOwner = New ToolStripMenuItem
            With mnuGridSelectOwner
                .Name = "mnuGridSelectOwner"
                .Text = "Select Owner"
                AddHandler .Click, AddressOf mnuGrid_Click
            End With
        Else
            ' Clearing the strip detaches the items without disposing them, so the same items are
            ' added back below.
            objGridMenu.Items.Clear()
        End If

        objGridMenu.Items.Add(mnuGridEdit)
        objGridMenu.Items.Add(New ToolStripSeparator)

        objGridMenu.Items.Add(mnuGridRemove)
        objGridMenu.Items.Add(New ToolStripSeparator)

        objGridMenu.Items.Add(mnuGridSelectOwner)

        UpdateGridContextMenuItems()
    End Sub

    ''' <summary>
    ''' Acts on the marker captured by ToContextMenu. Its Data was checked there to be a GridPoint.
    ''' </summary>
    Private Sub mnuGrid_Click(sender As Object, e As EventArgs)
        Dim pnt As GridPoint = plotObject.Data

        If TypeOf (sender) Is ToolStripMenuItem Then
            Select Case CType(sender, ToolStripMenuItem).Name
                Case mnuGridEdit.Name
                    ' Redraws the plot only when the dialog was confirmed. The point is already
                    ' updated in Data.
                    If EditGridPointData(pnt) Then cBeamViewer.RefreshPlot(False)
                Case mnuGridRemove.Name
                    ' Removal goes through the plot, which is expected to report back through
                    ' RemoveFromBeamPlot, where Data and blnModified are updated.
                    cBeamViewer.plot.RemoveItem(plotObject)
                Case mnuGridSelectOwner.Name
                    ' Asks the viewer to select the data object that owns this point, which is
                    ' this grid.
                    cBeamViewer.PerformEventSelectOwner(Me)
            End Select
        End If
    End Sub
#End Region

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' The UI resources are released only on an explicit Dispose. Repeated calls do nothing
        ' once disposedValue is set.
        If Not Me.disposedValue Then
            If disposing Then
                DisposeIBeamDataViewer()
                DisposeIBeamViewer()
            End If
        End If
        ' Marked as disposed even when called with disposing False, so a later explicit Dispose
        ' skips the cleanup.
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
End Namespace
