' Keeps a named, serializable list of earth stations, each a name, a degree location (X longitude,
' Y latitude) and an optional refsitSE value, and shows it in two viewers. The tree data viewer
' gets a node, a context menu and a toolbar for renaming, adding, exporting and removing; each
' context menu click is forwarded by mnu_Click to tool_Click. The plot viewer gets one diamond
' point per station in radians, and the plot's add, move and remove callbacks write changes back
' into Data and refresh the node. When blnShowRefSitSE is set, the Appendix 30B dialog is used and
' changes are wrapped in OnBeforeObjectChanged/OnAfterObjectChanged. UI fields are built lazily,
' so ToNode or SetNode must run before the toolbar or any handler that uses objNode or
' cBeamDataViewer.
Imports ZendaDor.ctrlBeamPlot

Namespace BeamDataObjects

  ''' <summary>
  ''' Only fields not marked NonSerialized are persisted. After deserialization every menu, toolbar
  ''' and viewer link is Nothing until ToNode or SetNode and the lazy builders run again.
  ''' </summary>
  <Serializable()> _
  Public Class bEarthStationList
    Implements ctrlBeamDataViewer.IBeamDataViewer
    Implements ctrlBeamViewer.IBeamViewer
    Implements ICloneable
    Implements IDisposable

    ''' <summary>
    ''' Read by ToBeamDiagram. When it is empty, the list Name is used as the diagram name instead.
    ''' </summary>
    Public Property DiagramName As String = ""
    Public Property DiagramColor As Color = Color.Black

    'Root Data
    Public Name As String = "Earth Stations"
    ''' <summary>
    ''' Child stations in display and export order. The constructors, Clone and UpdateMe pass the
    ''' owning list as each child's parent.
    ''' </summary>
    Public Data As New List(Of bEarthStationChild)
    ''' <summary>
    ''' The group constructor sets this to TestPoint; the other constructors take it as given.
    ''' </summary>
    Public type As bEarthStationData.typES = bEarthStationData.typES.None
    ''' <summary>
    ''' Returned by both OrbitalPosition implementations. MoveOrbitalLocation overwrites it and
    ''' leaves every station location unchanged.
    ''' </summary>
    Public OrbitalLocation As Single = 0
    Public ImageKey As String = "EARTHSTATION"
    ''' <summary>
    ''' Also picks the Appendix 30B dialog, which carries refsitSE. It also wraps add, edit and
    ''' remove in the data viewer's before/after change notifications.
    ''' </summary>
    Public blnShowRefSitSE As Boolean = False   'True if it is the Reference Earth Stations on the Mask, False otherwise
    ''' <summary>
    ''' Set to True by the plot add, move and remove callbacks. Clone and UpdateMe copy it across.
    ''' </summary>
    Public blnModified As Boolean = False
    ''' <summary>
    ''' Gates the enabled state of the Add items, the Editable/Deleteable flags on plot points,
    ''' double-click editing, and whether the plot context menu appears at all.
    ''' </summary>
    Public blnEditable As Boolean = True    'Set to false if the earth stations are read-only
    ''' <summary>
    ''' Read only when the menu and toolbar are first built, so changing it later does not add or
    ''' remove the Remove item or its separators.
    ''' </summary>
    Public AllowRemove As Boolean = True    'Indicates we are allowed to remove the earth station pattern data

    '
    'TreeNode items for beam data viewer control
    '----------------------------------------------------------------------------
    <NonSerialized()> _
    Dim cBeamDataViewer As ctrlBeamDataViewer                       'Pointer back to the beams data viewer

    '=== Treeview Node "context" menu ===
    <NonSerialized()> _
    Dim objNode As TreeNode = Nothing
    <NonSerialized()> _
    Dim objMenu As ContextMenuStrip = Nothing
    <NonSerialized()> _
    Dim mnuRename As ToolStripMenuItem = Nothing
    <NonSerialized()> _
    Dim mnuExport As ToolStripMenuItem = Nothing
    <NonSerialized()> _
    Dim mnuExportTXT As ToolStripMenuItem = Nothing
    <NonSerialized()> _
    Dim mnuExportCSV As ToolStripMenuItem = Nothing
    <NonSerialized()> _
    Dim mnuAdd As ToolStripMenuItem = Nothing
    <NonSerialized()> _
    Dim mnuAddLatLong As ToolStripMenuItem = Nothing
    <NonSerialized()> _
    Dim mnuAddCapture As ToolStripMenuItem = Nothing
    <NonSerialized()> _
    Dim mnuRemove As ToolStripMenuItem = Nothing

    '=== Treeview Node "tool" bar ===
    <NonSerialized()> _
    Dim objToolBar As ToolStrip = Nothing
    <NonSerialized()> _
    Dim objLabelEditTree As TreeView = Nothing
    <NonSerialized()> _
    Dim toolRename As ToolStripButton = Nothing
    <NonSerialized()> _
    Dim toolExport As ToolStripDropDownButton = Nothing
    <NonSerialized()> _
    Dim toolExportTXT As ToolStripMenuItem = Nothing
    <NonSerialized()> _
    Dim toolExportCSV As ToolStripMenuItem = Nothing
    <NonSerialized()> _
    Dim toolAdd As ToolStripDropDownButton = Nothing
    <NonSerialized()> _
    Dim toolAddLatLong As ToolStripMenuItem = Nothing
    <NonSerialized()> _
    Dim toolAddCapture As ToolStripMenuItem = Nothing
    <NonSerialized()> _
    Dim toolRemove As ToolStripButton = Nothing

    '
    'Plot Location Items for beam viewer control
    '----------------------------------------------------------------------------
    <NonSerialized()> _
    Dim cBeamViewer As ctrlBeamViewer
    <NonSerialized()> _
    Dim plotObject As pObject

    '=== Menu for Beam ES objects ===
    <NonSerialized()> _
    Dim objESMenu As ContextMenuStrip = Nothing
    <NonSerialized()> _
    Dim mnuESEdit As ToolStripMenuItem = Nothing
    <NonSerialized()> _
    Dim mnuESRemove As ToolStripMenuItem = Nothing
    <NonSerialized()> _
    Dim mnuESSelectOwner As ToolStripMenuItem = Nothing   'Allows the user to select the owning Beam

    ''' <summary>
    ''' One station record. Its location is held in degrees and converted to radians only when it is
    ''' handed to the plot.
    ''' </summary>
    <Serializable()> _
    Public Class bEarthStationChild
      Public Name As String = "Earth Station"
      ''' <summary>
      ''' X is longitude and Y is latitude, matching the New PointF(frm.Longitude, frm.Latitude)
      ''' writes and the export columns.
      ''' </summary>
      Public Location As PointF
      ''' <summary>
      ''' Nothing means no value. Only the Appendix 30B dialog path and the constructors set it.
      ''' </summary>
      Public refsitSE As Single? = Nothing
      Public parent As bEarthStationList

      ''' <summary>
      ''' Leaves the name "Earth Station", the location (0,0) and parent Nothing. The add paths
      ''' start from this and then fill in the fields.
      ''' </summary>
      Sub New()
      End Sub
      Sub New(_Name As String, _Location As PointF, _parent As bEarthStationList, Optional _refSitSE As Single? = Nothing)
        Name = _Name
        Location = _Location
        parent = _parent
        refsitSE = _refSitSE
      End Sub

      ''' <summary>
      ''' For example, a station named "Test Point1" shows as "Test Point1 (" plus the text from
      ''' PointToLatLong plus ")". The plot's TextName uses this text.
      ''' </summary>
      Overrides Function ToString() As String
        Return Name & " (" & GlobalRoutines.PointToLatLong(Location) & ")"
      End Function
    End Class

    Sub New()
    End Sub
    ''' <summary>
    ''' Builds a TestPoint list from the group's associated earth stations. Only entries that are of
    ''' the TestPoint type and have a location are copied, and each keeps its RefSitSE.
    ''' </summary>
    Sub New(strName As String, group As Coordination.Data.cGroupData, orbPos As Single)
      Name = strName
      type = bEarthStationData.typES.TestPoint
      OrbitalLocation = orbPos

      ' The counter advances only when a station is accepted, so skipped entries leave no gaps.
      ' For example, with three test points where the second has no location, the names are "Test
      ' Point1" and "Test Point2". There is no space before the digit.
      Dim TestPtNbr = 1
      For Each obj In group.AssociatedEarthStations
        If obj.Type = FilingData.AssociatedEarthStationData.typAssociatedEarthStation.TestPoint AndAlso
            obj.Location.HasValue Then
          Dim TestPtName As String = "Test Point" & TestPtNbr.ToString
          Data.Add(New bEarthStationChild(TestPtName, obj.Location.Value, Me, obj.RefSitSE))
          TestPtNbr += 1
        End If
      Next
    End Sub
    ''' <summary>
    ''' Creates an empty list; Data starts with no stations.
    ''' </summary>
    Sub New(strName As String, _type As bEarthStationData.typES, _OrbitalLocation As Single)
      Name = strName
      type = _type
      OrbitalLocation = _OrbitalLocation
    End Sub
    Public Overrides Function ToString() As String
      Return Name
    End Function

    '
    'IBeamDataViewer Interface.  
    '----------------------------------------------------------------------------
    Public Function ToNode(sender As ctrlBeamDataViewer) As TreeNode
      ' UpdateNode fills in the text, the image keys and a Tag pointing back at this object, which
      ' lets the viewer map the node to its data.
      Dim objNode As New TreeNode(ToString)
      UpdateNode(objNode)

      'Keep track of the parent node and tree for later
      Me.objNode = objNode
      ' Storing the viewer is what later lets ParentForm, RefreshDisplay and the change
      ' notifications work. ConstructToolBar reads objNode.TreeView, so this or SetNode must come
      ' first.
      Me.cBeamDataViewer = sender

      Return objNode
    End Function
    ''' <summary>
    ''' Copies another list's content into this instance and keeps this instance's node and UI.
    ''' AllowRemove, DiagramName and DiagramColor are left as they are.
    ''' </summary>
    Public Sub UpdateMe(obj As bEarthStationList)
      Dim src As bEarthStationList = obj

      Name = src.Name
      Me.type = src.type
      Me.OrbitalLocation = src.OrbitalLocation
      Me.ImageKey = src.ImageKey
      ' When the source has no Data list, the current stations are kept rather than cleared.
      If src.Data IsNot Nothing Then
        Me.Data.Clear()
        For Each pt In src.Data
          ' Children are rebuilt with this list as parent, so none of them is shared with the
          ' source.
          Me.Data.Add(New bEarthStationChild(pt.Name, pt.Location, Me, pt.refsitSE))
        Next
      End If
      Me.blnShowRefSitSE = src.blnShowRefSitSE
      Me.blnModified = src.blnModified
      Me.blnEditable = src.blnEditable

      ' objNode must already be set by ToNode or SetNode, because UpdateNode writes to it
      ' directly.
      UpdateNode(objNode)

      src = Nothing
    End Sub
    ''' <summary>
    ''' Rewrites the node's text from Name, sets Tag to this object and sets both image keys. It
    ''' returns the same node so that ToNode can build and fill a node in one step.
    ''' </summary>
    Public Function UpdateNode(ByRef obj As TreeNode) As TreeNode
      obj.Text = ToString()
      obj.Tag = Me
      obj.ImageKey = ToImageKey()
      obj.SelectedImageKey = ToImageKey()

      Return obj
    End Function
    Private Function ToImageKey() As String
      Return ImageKey
    End Function

    ''' <summary>
    ''' Returns Nothing until a data viewer is attached. The dialogs then open with no explicit
    ''' owner.
    ''' </summary>
    Private Function ParentForm() As Form
      ParentForm = If(cBeamDataViewer Is Nothing, Nothing, cBeamDataViewer.ParentForm)
    End Function
    ''' <summary>
    ''' Opens a dialog prefilled from the station. On OK it writes back the name and location
    ''' (longitude to X, latitude to Y), plus refsitSE in Appendix 30B mode, and returns True. On
    ''' Cancel it returns False and changes nothing.
    ''' </summary>
    Private Function EditEarthStationData(obj As bEarthStationChild) As Boolean
      If blnShowRefSitSE Then
        'This means we are editing the Reference Earth Stations from the Mask
        '(eg, the Appendix 30B Decision's Table 5)
        Using frm As New frmEarthStationAP30B
          frm.Initialize(obj.Name, obj.Location, "Edit Appendix 30B Earth Station Data", obj.refsitSE)
          If frm.ShowDialog(ParentForm) = DialogResult.OK Then
            ' Raised only after the dialog is accepted and before any field is written. It is
            ' paired with OnAfterObjectChanged once all three fields are set. The plain branch
            ' raises neither.
            cBeamDataViewer.OnBeforeObjectChanged("Edit Test Point Data", Me)
            obj.Name = frm.ESName
            obj.Location = New PointF(frm.Longitude, frm.Latitude)
            obj.refsitSE = frm.RefSitSE
            cBeamDataViewer.OnAfterObjectChanged(Me)
            Return True
          End If
        End Using
      Else
        Using frm As New frmEarthStation
          frm.Initialize(obj.Name, obj.Location, "Edit Earth Station Data")
          If frm.ShowDialog(ParentForm) = DialogResult.OK Then
            obj.Name = frm.ESName
            obj.Location = New PointF(frm.Longitude, frm.Latitude)
            Return True
          End If

        End Using
      End If
      Return False
    End Function
    ''' <summary>
    ''' Adds a new station through the same dialogs, starting from a blank child. The child is
    ''' appended to Data only on OK, and the True result tells tool_Click to refresh the display.
    ''' </summary>
    Private Function CaptureEarthStation() As Boolean

      If blnShowRefSitSE Then
        'This means we are editing the Reference Earth Stations from the Mask
        '(eg, the Appendix 30B Decision's Table 5)
        Using frm As New frmEarthStationAP30B
          Dim obj As New bEarthStationChild
          frm.Initialize(obj.Name, obj.Location, "Add Appendix 30B Earth Station Data", obj.refsitSE)
          If frm.ShowDialog(ParentForm) = DialogResult.OK Then
            cBeamDataViewer.OnBeforeObjectChanged("Add Test Point Data", Me)
            obj.Name = frm.ESName
            obj.Location = New PointF(frm.Longitude, frm.Latitude)
            obj.refsitSE = frm.RefSitSE
            Data.Add(obj)
            cBeamDataViewer.OnAfterObjectChanged(Me)
            Return True
          End If
        End Using
      Else
        Using frm As New frmEarthStation
          Dim obj As New bEarthStationChild
          frm.Initialize(obj.Name, obj.Location, "Add Earth Station Data")
          If frm.ShowDialog(ParentForm) = DialogResult.OK Then
            obj.Name = frm.ESName
            obj.Location = New PointF(frm.Longitude, frm.Latitude)
            Data.Add(obj)
            Return True
          End If
        End Using
      End If
      Return False
    End Function
    ''' <summary>
    ''' Hands the plot a new diamond point that wraps a blank child. Data is not changed here;
    ''' AddFromBeamPlot is what appends a bEarthStationChild that the plot reports back.
    ''' </summary>
    Private Sub CaptureEarthStationPlot(plot As ctrlBeamPlot)
      Dim obj As New bEarthStationChild

      ' The plot works in radians. The location is converted here, and the callbacks convert back
      ' with PointRadToDeg.
      Dim pnt As New ctrlBeamPlot.pPoint(New Pen(Color.Black),
              pPoint.enumPoint.typDiamond, GlobalRoutines.PointDegToRad(obj.Location), obj, Me)
      plot.CreatePoint(pnt)
    End Sub

    ''' <summary>
    ''' Writes every station as one line of tab-separated (blnToTxt True) or comma-separated text,
    ''' after a header line, and then opens the file when the parent form is a frmDock.
    ''' </summary>
    Private Sub ExportGridData(blnToTxt As Boolean)
      Dim NewFile As System.IO.FileInfo
      If blnToTxt Then
        ' The file name comes from ConstructOutputFileName with a different base name and
        ' extension for each format.
        NewFile = FileOperations.FileOperations.ConstructOutputFileName(
                                               "Earth Station List Output", "txt", True, Nothing)
      Else
        NewFile = FileOperations.FileOperations.ConstructOutputFileName(
                                               "Earth Station List", "csv", True, Nothing)
      End If

      Dim strFile As New List(Of String)

      Dim listofData = Data
      If listofData IsNot Nothing Then

        'Create column headers and create the initial string
        Dim strHeaders As New List(Of String)
        ' The header always has five columns. Rows have only two fields when ITU_IDWM is Nothing,
        ' and have no region field when the region lookup returns 0 or less.
        strHeaders.Add("Latitude")
        strHeaders.Add("Longitude")
        strHeaders.Add("Country")
        strHeaders.Add("Administration")
        strHeaders.Add("ITU Region")
        If blnToTxt Then
          strFile.Add(Join(strHeaders.ToArray, vbTab))
        Else
          strFile.Add(Join(strHeaders.ToArray, ","))
        End If

        'Fill in the list of "points"
        '-----------------------------------------------------
        For Each active In listofData

          Dim strLine As New List(Of String)
          ' Text output uses the current culture and CSV uses the invariant culture, so a CSV
          ' decimal point never clashes with the comma delimiter. For example, 45.5 writes as
          ' "45,5" in a comma-decimal culture for TXT but always as "45.5" in CSV.
          strLine.Add(active.Location.Y.ToString(If(blnToTxt, Globalization.CultureInfo.CurrentCulture, Globalization.CultureInfo.InvariantCulture)))    'latitude
          strLine.Add(active.Location.X.ToString(If(blnToTxt, Globalization.CultureInfo.CurrentCulture, Globalization.CultureInfo.InvariantCulture)))    'longitude
          If (ITU_IDWM IsNot Nothing) Then
            Dim AdminLine As New List(Of String)
            Try
              ' Every IDWM query for this row runs between Lock and UnLock. The Finally block
              ' releases the lock even if a lookup throws.
              ITU_IDWM.Lock()
              ' The lookups take radians, so the degree location is converted first.
              Dim ptB = GlobalRoutines.PointDegToRad(New PointF(active.Location.X, active.Location.Y))
              Dim strCountry = ITU_IDWM.CountryCodeFromPoint(ptB)

              ' A Nothing or empty country code is written as "Sea" with an empty administration
              ' field, which keeps the column count the same as for a land point.
              If strCountry IsNot Nothing AndAlso strCountry <> "" Then
                AdminLine.Add(strCountry)
                AdminLine.Add(ITU_IDWM.CountryCodeToAdministration(strCountry))
              Else
                AdminLine.Add("Sea")
                AdminLine.Add("")
              End If

              Dim nRegion = ITU_IDWM.RegionFromPoint(ptB)
              ' Region 2, for example, is written as "XR2". A result of 0 or less adds no field.
              If nRegion > 0 Then
                AdminLine.Add("XR" & nRegion)
              End If
            Finally
              ITU_IDWM.UnLock()
            End Try
            strLine.AddRange(AdminLine)
          End If

          If blnToTxt Then
            strFile.Add(Join(strLine.ToArray, vbTab))
          Else
            strFile.Add(Join(strLine.ToArray, ","))
          End If
        Next

      End If

      'Write the file, then open it for viewing
      '----------------------------------------------------------------
      Using sw As New System.IO.StreamWriter(NewFile.FullName)
        ' Lines are joined with vbNewLine, so the last line has no trailing newline. StreamWriter
        ' replaces any existing file at that path.
        sw.Write(Join(strFile.ToArray, vbNewLine))
      End Using
      ' The file is opened for viewing only when the owning form is a frmDock; otherwise it is
      ' just written.
      If TypeOf ParentForm() Is frmDock Then
        OpenLink(ParentForm(), NewFile.FullName)
      End If

    End Sub


    ''' <summary>
    ''' Releases the lazily built node menu and toolbar. It also detaches the handler from the
    ''' tree-wide AfterLabelEdit event so the TreeView stops calling into this object.
    ''' </summary>
    Public Sub DisposeIBeamDataViewer() Implements ctrlBeamDataViewer.IBeamDataViewer.DisposeIBeamDataViewer
      'Dispose Node menu
      If objMenu IsNot Nothing Then objMenu.Dispose()
      If mnuRename IsNot Nothing Then mnuRename.Dispose()
      If mnuAdd IsNot Nothing Then mnuAdd.Dispose()
      If mnuAddLatLong IsNot Nothing Then mnuAddLatLong.Dispose()
      If mnuAddCapture IsNot Nothing Then mnuAddCapture.Dispose()
      If mnuRemove IsNot Nothing Then mnuRemove.Dispose()
      'Dispose Node toolbar
      If objToolBar IsNot Nothing Then objToolBar.Dispose()
      If toolRename IsNot Nothing Then toolRename.Dispose()
      If toolAdd IsNot Nothing Then toolAdd.Dispose()
      If toolAddLatLong IsNot Nothing Then toolAddLatLong.Dispose()
      If toolAddCapture IsNot Nothing Then toolAddCapture.Dispose()
      If toolRemove IsNot Nothing Then toolRemove.Dispose()
      ' The handler was attached once in ConstructToolBar, and RemoveHandler with the same
      ' instance method undoes that subscription.
      If objLabelEditTree IsNot Nothing Then
        RemoveHandler objLabelEditTree.AfterLabelEdit, AddressOf nodeAfterLabelEdit
        objLabelEditTree = Nothing
      End If

    End Sub

    '
    'IBeamDataViewer Interface.  Functions from ctrlBeamDataViewer.
    '----------------------------------------------------------------------------
    Public Function AllowNodeLabelEdit() As Boolean Implements ctrlBeamDataViewer.IBeamDataViewer.AllowNodeLabelEdit
      Return True     'Can always rename
    End Function

    ''' <summary>
    ''' Returns True unconditionally.
    ''' </summary>
    Public Function CheckChildrenForDiagrams() As Boolean Implements ctrlBeamDataViewer.IBeamDataViewer.CheckChildrenForDiagrams
      'Check children for diagrams if there are none defined
      Return True
    End Function

    Public Sub ErrorButton(sender As ctrlBeamDataViewer, node As TreeNode) Implements ctrlBeamDataViewer.IBeamDataViewer.ErrorButton
      Return
    End Sub

    ''' <summary>
    ''' This list never reports an error, so ErrorButton has nothing to act on.
    ''' </summary>
    Public Function IsError(ByRef strErrorText As String, ByRef strButtonText As String, ByRef imgButton As Image) As Boolean Implements ctrlBeamDataViewer.IBeamDataViewer.IsError
      Return False
    End Function

    ''' <summary>
    ''' Always returns a value, never Nothing, even though the return type is nullable.
    ''' </summary>
    Public Function OrbitalPosition() As Single? Implements ctrlBeamDataViewer.IBeamDataViewer.OrbitalPosition
      Return OrbitalLocation
    End Function

    ''' <summary>
    ''' Returns Nothing, so this list contributes no AGGSO diagram.
    ''' </summary>
    Public Function ToAGGSODiagram(sender As ctrlBeamDataViewer, node As TreeNode) As ctrlAGGSOViewer.Diagram Implements ctrlBeamDataViewer.IBeamDataViewer.ToAGGSODiagram
      Return Nothing
    End Function

    Public Function ToBeamDiagram(sender As ctrlBeamDataViewer, node As TreeNode) As ctrlBeamViewer.Diagram Implements ctrlBeamDataViewer.IBeamDataViewer.ToBeamDiagram
      Dim strName As String = DiagramName
      If DiagramName = "" Then
        strName = ToString()
      End If
      ' Passing Me makes this object the diagram's IBeamViewer source, so the plot comes back to
      ' ToPObjects and the callbacks below.
      Return New ctrlBeamViewer.Diagram(strName, Me, DiagramColor, 1)
    End Function

    Public Function ToContextMenu() As ContextMenuStrip Implements ctrlBeamDataViewer.IBeamDataViewer.ToContextMenu
      ' The menu is built once. Each call re-applies the enabled state, so a change to blnEditable
      ' shows the next time the menu is requested.
      ConstructMenu()
      Return objMenu
    End Function

    Public Function ToToolBar() As ToolStrip Implements ctrlBeamDataViewer.IBeamDataViewer.ToToolBar
      ' Same pattern as the context menu: built once, with enabled state refreshed on every
      ' request.
      ConstructToolBar()
      Return objToolBar
    End Function

    ''' <summary>
    ''' Attaches to an existing node without rewriting it; this is the alternative to ToNode.
    ''' </summary>
    Public Sub SetNode(parent As ctrlBeamDataViewer, node As TreeNode) Implements ctrlBeamDataViewer.IBeamDataViewer.SetNode
      cBeamDataViewer = parent
      objNode = node
    End Sub


    ''' <summary>
    ''' Deep-copies the data, with each child's parent repointed at the copy, plus every serialized
    ''' setting. UI fields are not copied, so the clone needs ToNode or SetNode before any UI use.
    ''' </summary>
    Public Function Clone() As ctrlBeamDataViewer.IBeamDataViewer Implements ctrlBeamDataViewer.IBeamDataViewer.Clone
      Dim obj As New bEarthStationList
      With obj
        .Name = Name
        If Data IsNot Nothing Then
          For Each pt In Data
            .Data.Add(New bEarthStationChild(pt.Name, pt.Location, obj, pt.refsitSE))
          Next
        End If
        .type = Me.type
        .OrbitalLocation = Me.OrbitalLocation
        .ImageKey = Me.ImageKey
        .blnShowRefSitSE = Me.blnShowRefSitSE
        .blnModified = Me.blnModified
        .blnEditable = Me.blnEditable
        .AllowRemove = Me.AllowRemove
        .DiagramName = Me.DiagramName
        .DiagramColor = Me.DiagramColor
      End With

      Return obj
    End Function
    Function ICloneable_Clone() As Object Implements ICloneable.Clone
      ' Delegates to Clone so both clone entry points return the same kind of copy.
      Return Clone()
    End Function

    Public Sub MoveOrbitalLocation(node As TreeNode, oldSatPos As Single, newSatPos As Single, ByRef blnRemove As Boolean) Implements ctrlBeamDataViewer.IBeamDataViewer.MoveOrbitalLocation
      ' Only the orbital position moves. Setting blnRemove to False keeps the node in the tree.
      OrbitalLocation = newSatPos
      blnRemove = False
    End Sub
    Public Function MoveOrbitalLocationMessage(node As TreeNode) As ctrlMessageList.Item Implements ctrlBeamDataViewer.IBeamDataViewer.MoveOrbitalLocationMessage
      ' Tells the user that the station coordinates stay where they are after an orbital move.
      Return New ctrlMessageList.Item(ctrlMessageList.ItemType.typMessage,
             "Earth station locations are not changed when the orbital position is changed.", Me, GlobalRoutines.NodeToName(node))
    End Function

    Private Sub UpdateToolBarItems()
      ' Only Add depends on blnEditable. Rename, Export and Remove stay enabled.
      toolAdd.Enabled = blnEditable
    End Sub
    Private Sub UpdateContextMenuItems()
      mnuAdd.Enabled = blnEditable
    End Sub

    ''' <summary>
    ''' Builds the node menu once per instance. The order is Rename, separator, Export (TXT, CSV),
    ''' then Add (Lat/Long, Capture), then Remove. The separators before Add and Remove and the
    ''' Remove item itself appear only when AllowRemove is True.
    ''' </summary>
    Private Sub ConstructMenu()
      If objMenu Is Nothing Then
        objMenu = New ContextMenuStrip

        '== Rename menu ==
        mnuRename = New ToolStripMenuItem
        With mnuRename
          .Name = "mnuRename"
          .Text = "Rename"
          .Image = My.Resources.rename
          ' Every item shares mnu_Click, which dispatches by Name.
          AddHandler .Click, AddressOf mnu_Click
        End With
        objMenu.Items.Add(mnuRename)

        objMenu.Items.Add(New ToolStripSeparator)

        'Export Grid Data to Text or CSV file
        mnuExport = New ToolStripMenuItem
        With mnuExport
          .Name = "mnuExport"
          .Text = "Export Data"
          .Image = My.Resources.output_export
          ' mnu_Click has no case for this parent item's Name, so clicking it only opens its
          ' submenu.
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

        If AllowRemove Then
          objMenu.Items.Add(New ToolStripSeparator)
        End If


        '== Add Earth Station menu ==
        mnuAdd = New ToolStripMenuItem
        With mnuAdd
          .Name = "mnuAdd"
          .Text = "Add Earth Station"
          .Image = My.Resources.add1
          AddHandler .Click, AddressOf mnu_Click
        End With
        objMenu.Items.Add(mnuAdd)  'Add this one directly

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
          .Text = "By Capture on Map"
          AddHandler .Click, AddressOf mnu_Click
        End With
        mnuAdd.DropDownItems.Add(mnuAddCapture)

        If AllowRemove Then
          objMenu.Items.Add(New ToolStripSeparator)
        End If

        '== Remove Earth Station menu ==
        mnuRemove = New ToolStripMenuItem
        With mnuRemove
          .Name = "mnuRemove"
          .Text = "Remove"
          .Image = My.Resources.delete5
          AddHandler .Click, AddressOf mnu_Click
        End With
        ' The Remove item is always created so its Name can be matched, but it is shown only when
        ' AllowRemove is True.
        If AllowRemove Then
          objMenu.Items.Add(mnuRemove)
        End If

      End If

      'Update the menu items
      UpdateContextMenuItems()

    End Sub
    ''' <summary>
    ''' Mirrors the node menu as an image-only toolbar. objNode must already be set and placed in a
    ''' TreeView, because its TreeView is read below.
    ''' </summary>
    Private Sub ConstructToolBar()
      If objToolBar Is Nothing Then
        objToolBar = New ToolStrip
        objToolBar.GripStyle = ToolStripGripStyle.Hidden

        'rename
        toolRename = New ToolStripButton
        With toolRename
          .Name = "toolRename"
          .Text = "Rename"
          .DisplayStyle = ToolStripItemDisplayStyle.Image
          .Image = My.Resources.rename
          AddHandler .Click, AddressOf tool_Click
        End With
        objToolBar.Items.Add(toolRename)
        ' The subscription sits inside the build-once block, so it is made only once per instance.
        ' The handler then filters the tree-wide event down to this object's node.
        objLabelEditTree = objNode.TreeView
        AddHandler objLabelEditTree.AfterLabelEdit, AddressOf nodeAfterLabelEdit

        objToolBar.Items.Add(New ToolStripSeparator)

        'Export Grid Data to Text or CSV file
        toolExport = New ToolStripDropDownButton
        With toolExport
          .Name = "toolExport"
          .Text = "Export Data"
          .Image = My.Resources.output_export
          .DisplayStyle = ToolStripItemDisplayStyle.Image
          ' A ToolStripDropDownButton is neither a ToolStripButton nor a ToolStripMenuItem, so
          ' tool_Click ignores clicks on it. The drop-down items do the work.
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

        'add new
        toolAdd = New ToolStripDropDownButton
        With toolAdd
          .Name = "toolAdd"
          .Text = "Add Earth Station"
          .DisplayStyle = ToolStripItemDisplayStyle.Image
          .Image = My.Resources.add1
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
          .Text = "By Capture on Map"
          AddHandler .Click, AddressOf tool_Click
        End With
        toolAdd.DropDownItems.Add(toolAddCapture)

        If AllowRemove Then
          objToolBar.Items.Add(New ToolStripSeparator)
        End If

        'remove
        toolRemove = New ToolStripButton
        With toolRemove
          .Name = "toolRemove"
          .Text = "Remove"
          .Image = My.Resources.delete5
          .DisplayStyle = ToolStripItemDisplayStyle.Image
          AddHandler .Click, AddressOf tool_Click
        End With
        ' The same AllowRemove rule as the menu: the button is created either way but added only
        ' when AllowRemove is True.
        If AllowRemove Then
          objToolBar.Items.Add(toolRemove)
        End If

      End If

      'Update the toolbar items
      UpdateToolBarItems()

    End Sub
    ''' <summary>
    ''' This is the single dispatcher for both UI surfaces. It branches on the sender type and then
    ''' compares by Name, which is why mnu_Click can forward by passing the matching toolbar item.
    ''' </summary>
    Private Sub tool_Click(sender As Object, e As System.EventArgs)
      If TypeOf sender Is ToolStripButton Then

        'toolbar item
        Dim tool As ToolStripButton = sender

        Select Case tool.Name
          Case toolRename.Name
            ' Starts in-place editing of the node label. nodeAfterLabelEdit picks up the result.
            objNode.BeginEdit()
          Case toolRemove.Name
            ' Removes only the tree node; Data and this object are not touched here.
            objNode.Remove()
        End Select

      ElseIf TypeOf sender Is ToolStripMenuItem Then

        'Drop Down
        '---------------------------------------------
        Dim dropdown As ToolStripMenuItem = sender
        Select Case dropdown.Name

          Case toolAddLatLong.Name       'add from the keyboard
            ' Refreshes the display only when the dialog added a station.
            If CaptureEarthStation() Then
              cBeamDataViewer.RefreshDisplay(False)
            End If

          Case toolAddCapture.Name
            ' Uses the plot of the beam viewer reached through the attached data viewer.
            CaptureEarthStationPlot(cBeamDataViewer.beamViewer.plot)

          Case toolExportTXT.Name
            ExportGridData(True)

          Case toolExportCSV.Name
            ExportGridData(False)

        End Select
      End If

    End Sub
    ''' <summary>
    ''' Maps each context menu item to its toolbar twin and calls tool_Click, so both surfaces run
    ''' the same code.
    ''' </summary>
    Private Sub mnu_Click(sender As Object, e As System.EventArgs)

      If TypeOf sender Is ToolStripMenuItem Then

        Dim item As ToolStripMenuItem = sender

        'Menu item
        '---------------------------------------------
        Select Case item.Name
          Case mnuRename.Name
            tool_Click(toolRename, Nothing)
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
    ''' AfterLabelEdit fires for every node in the tree, so only this object's node is handled.
    ''' e.Label is Nothing when the edit was cancelled or left unchanged, and in that case the
    ''' current node text is kept as the Name.
    ''' </summary>
    Private Sub nodeAfterLabelEdit(obj As Object, e As System.Windows.Forms.NodeLabelEditEventArgs)

      If e.Node Is objNode Then
        If e.Label Is Nothing Then
          Name = e.Node.Text
        Else
          Name = e.Label
        End If
        cBeamDataViewer.RefreshDisplay(False)
      End If

    End Sub

    '
    'IBeamViewer Interface.  Functions from ctrlBeamViewer.
    '----------------------------------------------------------------------------
    Public Sub DisposeIBeamViewer() Implements ctrlBeamViewer.IBeamViewer.DisposeIBeamViewer
      'Dispose ES menu
      '------------------------------------------------
      If objESMenu IsNot Nothing Then objESMenu.Dispose()
      ' Releases the plot context menu and its items, which are built lazily in ConstructESMenu.
      If mnuESEdit IsNot Nothing Then mnuESEdit.Dispose()
      If mnuESRemove IsNot Nothing Then mnuESRemove.Dispose()
      If mnuESSelectOwner IsNot Nothing Then mnuESSelectOwner.Dispose()
    End Sub

    ''' <summary>
    ''' The plot calls this after a new point is placed. Only a pPoint carrying a bEarthStationChild
    ''' is taken; it is converted to degrees and appended. Other kinds of objects are ignored.
    ''' </summary>
    Public Sub AddFromBeamPlot(sender As ctrlBeamPlot, pobj As ctrlBeamPlot.pObject) Implements ctrlBeamViewer.IBeamViewer.AddFromBeamPlot
      'This only makes sense if we are editing the ES list for a specific plot.  So make sure that below.

      If TypeOf pobj Is pPoint AndAlso TypeOf pobj.Data Is bEarthStationChild Then

        'With additions, this only makes sense if we are editing the Beam ES list
        If blnShowRefSitSE Then
          cBeamDataViewer.OnBeforeObjectChanged("Add Test Point Data", Me)
        End If

        Dim obj As bEarthStationChild = pobj.Data
        ' The point's radian position overwrites the blank child's (0,0) location before the child
        ' joins Data.
        obj.Location = GlobalRoutines.PointRadToDeg(CType(pobj, pPoint).pt)
        Data.Add(obj)
        ' objNode must be set, because the node text and tag are refreshed directly.
        UpdateNode(objNode)

        If blnShowRefSitSE Then
          cBeamDataViewer.OnAfterObjectChanged(Me)
        End If
        blnModified = True
      End If
    End Sub

    ''' <summary>
    ''' Handles a double-click on a station point. The exact type check excludes subclasses, and it
    ''' returns True only when the edit dialog is accepted and the node has been refreshed.
    ''' </summary>
    Public Function DoubleClicked(sender As ctrlBeamPlot, pobj As pObject) As Boolean Implements ctrlBeamViewer.IBeamViewer.DoubleClicked
      'Editing one of the plots in the beam's as-built service area
      If pobj IsNot Nothing AndAlso blnEditable AndAlso pobj.Data.GetType Is GetType(bEarthStationChild) Then
        If EditEarthStationData(pobj.Data) Then
          If objNode IsNot Nothing Then
            UpdateNode(objNode)
          End If
          Return True
        End If
      End If

      Return False
    End Function

    Public Function IBeamViewer_OrbitalPosition() As Single? Implements ctrlBeamViewer.IBeamViewer.OrbitalPosition
      ' Returns the same value as the data viewer's OrbitalPosition.
      Return OrbitalLocation
    End Function

    ''' <summary>
    ''' Removes the child by reference, since bEarthStationChild does not override Equals. When the
    ''' child is not in Data, Remove returns False and the list is unchanged.
    ''' </summary>
    Public Sub RemoveFromBeamPlot(sender As ctrlBeamPlot, pobj As pObject) Implements ctrlBeamViewer.IBeamViewer.RemoveFromBeamPlot
      If TypeOf pobj Is pPoint AndAlso TypeOf pobj.Data Is bEarthStationChild Then

        'remove target from a plot
        'With removals, we need to make sure we're editing the Beam ES list before removing
        If blnShowRefSitSE Then
          cBeamDataViewer.OnBeforeObjectChanged("Remove Test Point Data", Me)
        End If
        Dim obj As bEarthStationChild = pobj.Data
        Data.Remove(obj)
        UpdateNode(objNode)
        If blnShowRefSitSE Then
          cBeamDataViewer.OnAfterObjectChanged(Me)
        End If
        blnModified = True
      End If

    End Sub
    ''' <summary>
    ''' Key presses on plot objects are ignored.
    ''' </summary>
    Public Sub SendKeys(sender As ctrlBeamViewer, pObj As pObject, e As KeyEventArgs) Implements ctrlBeamViewer.IBeamViewer.SendKeys
    End Sub

    ''' <summary>
    ''' Returns Nothing, so no location text is shown and the object tooltip is left to TextName.
    ''' </summary>
    Public Function TextFromLocation(sender As ctrlBeamPlot, pt As PointF?) As String Implements ctrlBeamViewer.IBeamViewer.TextFromLocation
      'No string needed.  The object tooltip is sufficient
      Return Nothing
    End Function
    Public Function TextName(sender As ctrlBeamPlot, pObj As pObject) As String Implements ctrlBeamViewer.IBeamViewer.TextName
      If TypeOf pObj.Data Is bEarthStationChild Then
        ' The result is the station's ToString: its name plus its latitude/longitude text.
        Return CType(pObj.Data, bEarthStationChild).ToString
      End If
      Return Nothing
    End Function

    ''' <summary>
    ''' Offers the station menu only for editable station points and returns Nothing for anything
    ''' else.
    ''' </summary>
    Public Function ToContextMenu(sender As ctrlBeamViewer, pObj As pObject) As ContextMenuStrip Implements ctrlBeamViewer.IBeamViewer.ToContextMenu
      If pObj IsNot Nothing AndAlso pObj.Data IsNot Nothing AndAlso pObj.Data.GetType Is GetType(bEarthStationChild) AndAlso
          blnEditable Then

        ' mnuES_Click reads these two fields. Each right-click overwrites them, so the menu always
        ' acts on the most recently clicked object.
        cBeamViewer = sender
        plotObject = pObj
        ConstructESMenu()

        Return objESMenu
      Else
        Return Nothing
      End If
    End Function
    Public Function IBeamViewer_ToImageKey() As String Implements ctrlBeamViewer.IBeamViewer.ToImageKey
      Return ToImageKey()
    End Function

    Public Function ToLegend(color As System.Drawing.Color, name As String) As pLegend Implements ctrlBeamViewer.IBeamViewer.ToLegend
      ' Adds a legend entry of the pattern type with the given colour and name.
      Return New pLegend(color, name, pLegend.enumLegend.typPattern)
    End Function

    ''' <summary>
    ''' Creates one diamond pPoint per station, each with its own pen of the given colour and width,
    ''' so styling one point does not affect another.
    ''' </summary>
    Public Function ToPObjects(clsIDWM As ITUAPI.IDWM, color As System.Drawing.Color, width As Single) As List(Of pObject) Implements ctrlBeamViewer.IBeamViewer.ToPObjects
      Dim array As New List(Of pObject)

      'Create the list of pPoint items
      For Each obj In Data
        Dim pen As New Pen(color, width)
        ' The child itself is stored as the point's data. That is the object the callbacks later
        ' cast and update in place.
        Dim pnt As New pPoint(pen, pPoint.enumPoint.typDiamond, GlobalRoutines.PointDegToRad(obj.Location), obj, Me)
        ' Whether a point can be moved or deleted follows blnEditable, so read-only lists give
        ' fixed points.
        pnt.Editable = blnEditable
        pnt.Deleteable = blnEditable
        array.Add(pnt)
      Next
      Return array
    End Function

    Public Function ToScale() As pScale Implements ctrlBeamViewer.IBeamViewer.ToScale
      ' Returns Nothing, so this list supplies no scale.
      Return Nothing
    End Function

    ''' <summary>
    ''' The plot calls this after a point moves. The new radian position is written back in degrees
    ''' into the same child instance held in Data.
    ''' </summary>
    Public Sub UpdateFromBeamPlot(sender As ctrlBeamPlot, pobj As pObject) Implements ctrlBeamViewer.IBeamViewer.UpdateFromBeamPlot
      'update location of an earth station

      If pobj IsNot Nothing AndAlso TypeOf pobj Is pPoint Then
        Dim pnt As pPoint = pobj
        If TypeOf pobj.Data Is bEarthStationChild Then

          'With edits we need to make sure we're editing the Beam ES list
          If blnShowRefSitSE Then
            cBeamDataViewer.OnBeforeObjectChanged("Edit Test Point Data", Me)
          End If
          CType(pobj.Data, bEarthStationChild).Location = GlobalRoutines.PointRadToDeg(pnt.pt)
          UpdateNode(objNode)
          If blnShowRefSitSE Then
            cBeamDataViewer.OnAfterObjectChanged(Me)
          End If
          blnModified = True
        End If
      End If
    End Sub

    Private Sub UpdateESContextMenuItems()
    End Sub
    ''' <summary>
    ''' Builds the plot menu once. Later calls clear it and re-add the same items, so the order
    ''' stays Edit, separator, Remove, separator, Select Owner.
    ''' </summary>
    Private Sub ConstructESMenu()
      If objESMenu Is Nothing Then
        objESMenu = New ContextMenuStrip

        'Menu items
        mnuESEdit = New ToolStripMenuItem
        With mnuESEdit
          .Name = "mnuESEdit"
          .Text = "Edit Data"
          .Image = My.Resources.edit2
          AddHandler .Click, AddressOf mnuES_Click
        End With

        'Remove Earth Station menu
        mnuESRemove = New ToolStripMenuItem
        With mnuESRemove
          .Name = "mnuESRemove"
          .Text = "Remove"
          .Image = My.Resources.delete5
          AddHandler .Click, AddressOf mnuES_Click
        End With
        objESMenu.Items.Add(mnuESRemove)

        'Select owning beam menu
        mnuESSelectOwner = New ToolStripMenuItem
        With mnuESSelectOwner
          .Name = "mnuESSelectOwner"
          .Text = "Select Owner"
          AddHandler .Click, AddressOf mnuES_Click
        End With
      Else
        ' Clearing first stops a second right-click from adding the items again. The separators
        ' are recreated on every call.
        objESMenu.Items.Clear()
      End If

      'Add menu items
      objESMenu.Items.Add(mnuESEdit)
      objESMenu.Items.Add(New ToolStripSeparator)
      objESMenu.Items.Add(mnuESRemove)
      objESMenu.Items.Add(New ToolStripSeparator)
      objESMenu.Items.Add(mnuESSelectOwner)

      'Update the menu items
      UpdateESContextMenuItems()
    End Sub
    Private Sub mnuES_Click(sender As Object, e As System.EventArgs)
      If TypeOf sender Is ToolStripMenuItem Then

        Dim item As ToolStripMenuItem = sender

        'Menu item
        '---------------------------------------------
        Select Case item.Name
          Case mnuESEdit.Name
            ' Edits the last clicked station and then redraws the plot so the point reflects the
            ' new data.
            If EditEarthStationData(plotObject.Data) Then
              If objNode IsNot Nothing Then
                UpdateNode(objNode)
              End If
              cBeamViewer.RefreshPlot(False)
            End If
          Case mnuESRemove.Name
            'remove target from a plot
            cBeamViewer.plot.RemoveItem(plotObject)
          Case mnuESSelectOwner.Name
            ' Passes this list to the viewer as the owner to select.
            cBeamViewer.PerformEventSelectOwner(Me)
        End Select

      End If

    End Sub

    '
    ' IDisposable
    '----------------------------------------------------------------------------
    Private disposedValue As Boolean
    ''' <summary>
    ''' disposedValue makes a second call do nothing. Only managed UI objects are held, so nothing
    ''' is released when disposing is False.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
      If Not disposedValue Then


        If disposing Then
          DisposeIBeamDataViewer()
          DisposeIBeamViewer()

        End If

      End If
      disposedValue = True
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
      ' Runs the managed cleanup of both the tree UI and the plot UI.
      Dispose(True)
      GC.SuppressFinalize(Me)
    End Sub
  End Class

End Namespace
