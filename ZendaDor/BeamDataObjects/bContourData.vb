' Holds one beam gain contour diagram for a space station antenna and presents it in a tree viewer
' and a plot viewer. The type field chooses which of the Custom, GIMS or Simple data sets is
' active, and Antenna() returns that set. ToNode binds the object to a tree node and a
' ctrlBeamDataViewer, and later edits refresh that node and notify that viewer. Dialog and paste
' edits follow a fixed order: record an undo snapshot from Clone, call OnBeforeObjectChanged,
' change the data, then call OnAfterObjectChanged. Menu, toolbar and viewer fields are
' NonSerialized, so serialization keeps only the diagram data and settings.
Imports ZendaDor.Antenna_SpaceStation

Namespace BeamDataObjects
<Serializable()>
Partial Public Class bContourData
    Inherits Undo_Redo
    Implements ctrlBeamDataViewer.IBeamDataViewer, ctrlBeamViewer.IBeamViewer, ICloneable, IDisposable

    Public DiagramName As String = ""
    ''' <summary>
    ''' Colour and width are read from the options when the object is created. They are serialized
    ''' with the object, so later option changes do not affect diagrams that already exist.
    ''' </summary>
    Public DiagramColor As Drawing.Color = ZendaDor.Options.Options.BeamGainContourColor
    Public DiagramWidth As Single = ZendaDor.Options.Options.BeamGainContourWidth
    ''' <summary>
    ''' Passed to Antenna.Gain when the hover text is built, so it decides which gain the readout
    ''' reports.
    ''' </summary>
    Public typGain As ZendaDor.Antenna_SpaceStation.typGain = ZendaDor.Antenna_SpaceStation.typGain.Interferer
    ''' <summary>
    ''' Selects which data field Antenna() returns. The other data fields can still hold data while
    ''' they are not selected.
    ''' </summary>
    Public type As typContour = typContour.NoData
    ''' <summary>
    ''' Backing field for OrbitalLocation. UpdateMe writes it directly and bypasses the property.
    ''' </summary>
    Private _OrbitalLocation As Single = 0
    ''' <summary>
    ''' Drives the label prefix, the GIMS polarisation requested in the dialog, and the polarity
    ''' given to a lazily created Simple.
    ''' </summary>
    Public blnCoPolar As Boolean = True
    Public dCustom As ZendaDor.Antenna_SpaceStation.Custom = Nothing
    Public dGIMS As ZendaDor.Antenna_SpaceStation.GIMS = Nothing
    ''' <summary>
    ''' Created on first read through the dSimple property, so it should be read through that
    ''' property and not through this field.
    ''' </summary>
    Private _dSimple As ZendaDor.Antenna_SpaceStation.Simple = Nothing
    ''' <summary>
    ''' Combined with module availability in ToPObjectsCustom. Custom points are editable only when
    ''' both are True.
    ''' </summary>
    Public blnCustomEditable As Boolean = True
    Public AllowUndoRedo As Boolean = True
    Public AllowRemove As Boolean = True

    ''' <summary>
    ''' Set by ToNode. The edit methods call it without a null check, so ToNode must run before any
    ''' edit.
    ''' </summary>
    <NonSerialized()> Private cBeamDataViewer As ctrlBeamDataViewer
    ''' <summary>
    ''' The tree node last created by ToNode. UpdateMe and the GIMS-to-Custom conversion refresh its
    ''' text and image.
    ''' </summary>
    <NonSerialized()> Private objNode As TreeNode = Nothing

    'Normal Menu Objects
    <NonSerialized()> Private objMenu As ContextMenuStrip = Nothing
    ''' <summary>
    ''' Context menu items for the tree node. They are not serialized, so a deserialized object has
    ''' them all as Nothing.
    ''' </summary>
    <NonSerialized()> Private mnuUndo As ToolStripMenuItem
    <NonSerialized()> Private mnuRedo As ToolStripMenuItem
    <NonSerialized()> Private mnuType As ToolStripMenuItem
    <NonSerialized()> Private mnuTypeNone As ToolStripMenuItem
    <NonSerialized()> Private mnuTypeCustom As ToolStripMenuItem
    <NonSerialized()> Private mnuTypeGIMS As ToolStripMenuItem
    <NonSerialized()> Private mnuTypeSimple As ToolStripMenuItem
    <NonSerialized()> Private mnuImportToCustom As ToolStripMenuItem
    <NonSerialized()> Private mnuExportGXT As ToolStripMenuItem

    <NonSerialized()> Private mnuCompare As ToolStripMenuItem
    <NonSerialized()> Private mnuCompareCustom As ToolStripMenuItem
    <NonSerialized()> Private mnuCompareGIMS As ToolStripMenuItem
    <NonSerialized()> Private mnuCompareSimple As ToolStripMenuItem
    <NonSerialized()> Private mnuCompareOther As ToolStripMenuItem

    <NonSerialized()> Private mnuRemove As ToolStripMenuItem

    <NonSerialized()> Private mnuCustomLookupGXT As ToolStripMenuItem
    <NonSerialized()> Private mnuCustomAddBore As ToolStripMenuItem
    <NonSerialized()> Private mnuCustomAddBoreLatLong As ToolStripMenuItem
    <NonSerialized()> Private mnuCustomAddBoreCapture As ToolStripMenuItem

    <NonSerialized()> Private mnuCustomAddContour As ToolStripMenuItem
    <NonSerialized()> Private mnuCustomAddContourElev As ToolStripMenuItem
    <NonSerialized()> Private mnuCustomAddContourITURegion As ToolStripMenuItem
    <NonSerialized()> Private mnuCustomAddContourITURegion1 As ToolStripMenuItem
    <NonSerialized()> Private mnuCustomAddContourITURegion2 As ToolStripMenuItem
    <NonSerialized()> Private mnuCustomAddContourITURegion3 As ToolStripMenuItem
    <NonSerialized()> Private mnuCustomAddContourCapture As ToolStripMenuItem
    <NonSerialized()> Private mnuCustomAddContourEllipse As ToolStripMenuItem
    <NonSerialized()> Private mnuCustomAddContourFromFile As ToolStripMenuItem
    <NonSerialized()> Private mnuCustomImportGXT As ToolStripMenuItem
    <NonSerialized()> Private mnuCustomClear As ToolStripMenuItem
    <NonSerialized()> Private mnuCustomPaste As ToolStripMenuItem
    <NonSerialized()> Private mnuCustomRoll As ToolStripMenuItem
    <NonSerialized()> Private mnuCustomPitch As ToolStripMenuItem
    <NonSerialized()> Private mnuCustomYaw As ToolStripMenuItem

    <NonSerialized()> Private mnuGIMSSettings As ToolStripMenuItem
    <NonSerialized()> Private mnuGIMSOpenGIMS As ToolStripMenuItem

    <NonSerialized()> Private mnuSimpleSettings As ToolStripMenuItem

    'Toolbar Version not serialized

    <NonSerialized()> Private objToolBar As ToolStrip
    ''' <summary>
    ''' Toolbar counterparts of the context menu items, also excluded from serialization.
    ''' </summary>
    <NonSerialized()> Private toolUndo As ToolStripButton
    <NonSerialized()> Private toolRedo As ToolStripButton
    <NonSerialized()> Private toolType As ToolStripDropDownButton
    <NonSerialized()> Private toolImportToCustom As ToolStripButton
    <NonSerialized()> Private toolExportGXT As ToolStripButton

    <NonSerialized()> Private toolCompare As ToolStripDropDownButton

    <NonSerialized()> Private toolRemove As ToolStripButton

    <NonSerialized()> Private toolCustomLookupGXT As ToolStripButton

    <NonSerialized()> Private toolCustomAddBore As ToolStripDropDownButton

    <NonSerialized()> Private toolCustomAddContour As ToolStripDropDownButton
    <NonSerialized()> Private toolCustomAddContourEllipse As ToolStripButton
    <NonSerialized()> Private toolCustomAddContourFromFile As ToolStripMenuItem
    <NonSerialized()> Private toolCustomImportGXT As ToolStripButton
    <NonSerialized()> Private toolCustomClear As ToolStripButton
    <NonSerialized()> Private toolCustomPaste As ToolStripButton


    <NonSerialized()> Private toolSimpleSettings As ToolStripButton

    'Plot Viewer
    <NonSerialized()> Private cBeamViewer As ctrlBeamViewer
    ''' <summary>
    ''' The plot object currently shown in the beam viewer.
    ''' </summary>
    <NonSerialized()> Private plotObject As ctrlBeamPlot.pObject

    ''' <summary>
    ''' Separate context menus for bore sight points and for contour lines on the plot.
    ''' </summary>
    <NonSerialized()> Private objBoreSightMenu As ContextMenuStrip = Nothing 'used for bore sights
    <NonSerialized()> Private mnuBoreEdit As ToolStripMenuItem
    <NonSerialized()> Private mnuBoreCut As ToolStripMenuItem
    <NonSerialized()> Private mnuBoreCopy As ToolStripMenuItem
    <NonSerialized()> Private mnuBoreRemove As ToolStripMenuItem
    <NonSerialized()> Private mnuBoreSelectOwner As ToolStripMenuItem

    <NonSerialized()> Private objCOMenu As ContextMenuStrip = Nothing   'used for contours
    <NonSerialized()> Private mnuCOClose As ToolStripMenuItem 'the plot viewer close w/ context menu
    <NonSerialized()> Private mnuCOCloseHorizon As ToolStripMenuItem 'the horizon close w/ context menu
    <NonSerialized()> Private mnuCOEdit As ToolStripMenuItem
    <NonSerialized()> Private mnuCOAdd As ToolStripMenuItem
    <NonSerialized()> Private mnuCOAddCoarse As ToolStripMenuItem
    <NonSerialized()> Private mnuCOAddMedium As ToolStripMenuItem
    <NonSerialized()> Private mnuCOAddFine As ToolStripMenuItem
    <NonSerialized()> Private mnuCORemovePoints As ToolStripMenuItem
    <NonSerialized()> Private mnuCORemoveCoarse As ToolStripMenuItem
    <NonSerialized()> Private mnuCORemoveMedium As ToolStripMenuItem
    <NonSerialized()> Private mnuCORemoveFine As ToolStripMenuItem
    <NonSerialized()> Private mnuCOGenerate As ToolStripMenuItem
    <NonSerialized()> Private mnuCOCut As ToolStripMenuItem
    <NonSerialized()> Private mnuCOCopy As ToolStripMenuItem
    <NonSerialized()> Private mnuCORemove As ToolStripMenuItem
    <NonSerialized()> Private mnuCOSelectOwner As ToolStripMenuItem

    Private disposedValue As Boolean

    Public Property OrbitalLocation() As Single
        Get
            Return _OrbitalLocation
        End Get
        Set(ByVal value As Single)
            _OrbitalLocation = value
        End Set
    End Property

    Public Property dSimple() As Antenna_SpaceStation.Simple
        Get
            ' Lazy creation uses the current OrbitalLocation, a gain of 0 and blnCoPolar. Later
            ' changes to OrbitalLocation do not reach an existing instance. Any read, even by
            ' Antenna() or ToString, makes this field non-Nothing.
            If _dSimple Is Nothing Then
                _dSimple = New Antenna_SpaceStation.Simple(OrbitalLocation, 0, blnCoPolar)
            End If
            Return _dSimple
        End Get
        Set(ByVal value As Antenna_SpaceStation.Simple)
            ' Assigning Nothing is allowed; the next read creates a fresh default Simple.
            _dSimple = value
        End Set
    End Property

    'Constructor
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Stores the location and polarity, then infers type from the runtime class of _data and keeps
    ''' _data in the matching field.
    ''' </summary>
    Public Sub New(ByVal _data As interfaceSpaceStationAntenna, ByVal _orbitalLocation As Single, Optional ByVal _blnCoPolar As Boolean = True)
        ' Set before the Select so that any Simple created lazily later uses this location.
        Me.OrbitalLocation = _orbitalLocation
        Me.blnCoPolar = _blnCoPolar

        ' No antenna data gives an empty NoData diagram. The data fields stay Nothing.
        If _data Is Nothing Then
            'remove data
            Me.type = typContour.NoData
            Exit Sub
        End If

        ' Compares exact runtime types. A class derived from Custom, GIMS or Simple matches no
        ' Case and becomes NoData.
        Select Case _data.GetType

            Case GetType(ZendaDor.Antenna_SpaceStation.Custom)
                Me.type = typContour.Custom
                Me.dCustom = _data
            Case GetType(ZendaDor.Antenna_SpaceStation.GIMS)
                Me.type = typContour.GIMS
                Me.dGIMS = _data
            Case GetType(ZendaDor.Antenna_SpaceStation.Simple)
                Me.type = typContour.Simple
                Me.dSimple = _data
            Case Else
                Me.type = typContour.NoData
        End Select
    End Sub

    ''' <summary>
    ''' Copies only type, location, polarity and the three data fields from obj. The name, colour,
    ''' width, typGain, flags, viewer and node of Me are kept. Afterwards the tree node is refreshed
    ''' so its label matches the new type.
    ''' </summary>
    Public Sub UpdateMe(ByVal obj As bContourData)
        With obj
            Me.type = .type
            Me._OrbitalLocation = .OrbitalLocation
            Me.blnCoPolar = .blnCoPolar
            Me.dCustom = .dCustom
            Me.dGIMS = .dGIMS
            ' Reads obj's dSimple property, not its field, so this lazily creates a Simple on obj
            ' and Me never ends up with Nothing here.
            Me._dSimple = .dSimple
            Me.UpdateNode(Me.objNode)
        End With
    End Sub

    ''' <summary>
    ''' Builds the tree label from polarity then type. For example, blnCoPolar False with type GIMS
    ''' gives "X (Cross-Polar) - GIMS". An unlisted type adds no suffix.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim blnCO As Boolean = True
        Dim strText As String = ""
        ' blnCO is a fixed True, so this Select is a plain True/False test on blnCoPolar.
        Select Case Me.blnCoPolar
            Case blnCO
                strText = "C (Co-Polar)"
            Case Else
                strText = "X (Cross-Polar)"
        End Select
        Select Case Me.type
            Case typContour.Custom
                strText = strText & " - Custom"
            Case typContour.GIMS
                strText = strText & " - GIMS"
            Case typContour.NoData
                strText = strText & " - No Data"
            Case typContour.Simple
                strText = strText & " - Simple"
            Case Else
        End Select
        Return strText
    End Function
    ''' <summary>
    ''' Creates a new node and remembers both it and the viewer. A second call rebinds the object to
    ''' the newer node and viewer.
    ''' </summary>
    Public Overloads Function ToNode(ByVal sender As ctrlBeamDataViewer) As TreeNode
        Dim obj As New TreeNode(ToString())
        Me.UpdateNode(obj)
        Me.objNode = obj
        Me.cBeamDataViewer = sender
        Return obj
    End Function
    ''' <summary>
    ''' Accepts Nothing and returns it unchanged. Tag = Me is what lets a node be mapped back to
    ''' this object.
    ''' </summary>
    Public Overloads Function UpdateNode(ByRef obj As TreeNode) As TreeNode
        If obj IsNot Nothing Then
            obj.Text = ToString()
            obj.ImageKey = ToImageKey()
            obj.SelectedImageKey = ToImageKey()
            obj.Tag = Me
        End If
        Return obj
    End Function
    ''' <summary>
    ''' Returns the data set chosen by type. For Simple it goes through the lazy property, so that
    ''' case never returns Nothing.
    ''' </summary>
    Public Function Antenna() As interfaceSpaceStationAntenna
        Select Case Me.type
            Case typContour.Custom
                Return Me.dCustom
            Case typContour.GIMS
                Return Me.dGIMS
            Case typContour.Simple
                Return Me.dSimple
            Case Else
                Return Nothing
        End Select
    End Function
    ''' <summary>
    ''' Every contour object uses the same image key, whatever its type or polarity.
    ''' </summary>
    Private Function ToImageKey() As String Implements ctrlBeamViewer.IBeamViewer.ToImageKey
        Return "CONTOUR"
    End Function

    ''' <summary>
    ''' Turns Custom data into plot objects, with degree positions converted to radians. CA and CO
    ''' diagrams give bore points and contour lines that may be editable. CB and CF diagrams give
    ''' read-only centre points and ellipse outlines. Any other contour type gives an empty list.
    ''' </summary>
    Private Function ToPObjectsCustom(ByVal Data As Antenna_SpaceStation.Custom, ByVal color As Drawing.Color, ByVal width As Single) As List(Of ctrlBeamPlot.pObject)
        Dim blnEditable As Boolean = Main.MODULE_BEAME.Available And Me.blnCustomEditable
        Dim list As New List(Of ctrlBeamPlot.pObject)

        ' Returns before the pen is created, so an empty result here allocates nothing.
        If Data Is Nothing Then Return list
        If Data.Data Is Nothing Then Return list
        ' One pen is shared by every plot object built here and is disposed below only if no
        ' object took it.
        Dim pen As New Drawing.Pen(color, width)

        Select Case Data.Data.typ
            ' For these types only bore points get Deleteable. Contour lines are set Editable but
            ' their Deleteable flag is not set here.
            Case ITUAPI.GIMS.contourType.CA, ITUAPI.GIMS.contourType.CO
                'total and box contour
                If Data.Data.bore IsNot Nothing Then
                    For Each obj In Data.Data.bore
                        With obj
                            Dim p As New ctrlBeamPlot.pPoint(pen, ctrlBeamPlot.pPoint.enumPoint.Rectangle, PointDegToRad(.pos), obj, Me)
                            p.Editable = blnEditable
                            p.Deleteable = blnEditable
                            list.Add(p)
                        End With
                    Next
                End If
                If Data.Data.cont IsNot Nothing Then
                    For Each obj In Data.Data.cont
                        With obj
                            ' Contours with no position array are skipped instead of producing an
                            ' empty line.
                            If .pos IsNot Nothing Then
                                Dim l As New ctrlBeamPlot.pLine(pen, PointsDegToRad(.pos), obj, Me)
                                l.Editable = blnEditable

                                list.Add(l)
                            End If
                        End With
                    Next
                End If
            ' Bore points in CB diagrams are always read-only, whatever blnEditable is.
            Case ITUAPI.GIMS.contourType.CB
                If Data.Data.bore IsNot Nothing Then
                    For Each obj In Data.Data.bore
                        With obj
                            Dim p As New ctrlBeamPlot.pPoint(pen, ctrlBeamPlot.pPoint.enumPoint.Rectangle, PointDegToRad(.pos), obj, Me)
                            p.Editable = False
                            p.Deleteable = False
                            list.Add(p)
                        End With
                    Next
                End If
                If Data.Data.ellipses IsNot Nothing Then
                    Try
                        ' The IDWM lock is held for the whole ellipse loop. The Finally block
                        ' releases it even if SpaceEllipseContour throws part way through.
                        ITU_IDWM.Lock()
                        For Each obj In Data.Data.ellipses
                            With obj
                                'do center point
                                Dim p As New ctrlBeamPlot.pPoint(pen, ctrlBeamPlot.pPoint.enumPoint.Rectangle, PointDegToRad(.centre), obj, Me)
                                p.Editable = False
                                p.Deleteable = False
                                list.Add(p)
                                'do ellipse path
                                Dim ellipse As List(Of System.Drawing.PointF) = ITU_IDWM.SpaceEllipseContour(Data.Data.sat_pos * System.Math.PI / 180, PointDegToRad(.centre), .major, .minor, .orientation, 0)
                                Dim l As New ctrlBeamPlot.pLine(pen, ellipse, obj, Me)
                                l.Editable = False
                                l.Deleteable = False
                                list.Add(l)

                            End With
                        Next
                    Finally
                        ITU_IDWM.UnLock()
                    End Try
                End If
            Case ITUAPI.GIMS.contourType.CF
                ' CF holds a single ellipse, not an array, and is drawn with the same centre point
                ' plus outline pattern as CB.
                If Data.Data.ellipse IsNot Nothing Then
                    Try
                        ITU_IDWM.Lock()
                        With Data.Data.ellipse
                            'do center point
                            Dim p As New ctrlBeamPlot.pPoint(pen, ctrlBeamPlot.pPoint.enumPoint.Rectangle, PointDegToRad(.centre), Data.Data.ellipse, Me)
                            p.Editable = False
                            p.Deleteable = False
                            list.Add(p)
                            'do ellipse path
                            Dim ellipse As List(Of System.Drawing.PointF) = ITU_IDWM.SpaceEllipseContour(Data.Data.sat_pos * System.Math.PI / 180, PointDegToRad(.centre), .major, .minor, .orientation, 0)
                            Dim l As New ctrlBeamPlot.pLine(pen, ellipse, Data.Data.ellipse, Me)
                            l.Editable = False
                            l.Deleteable = False
                            list.Add(l)

                        End With
                    Finally
                        ITU_IDWM.UnLock()
                    End Try
                End If
        End Select

        ' When nothing was added, no plot object owns the pen, so it is disposed here. Otherwise
        ' it stays alive with the plot objects.
        If list.Count = 0 Then pen.Dispose()
        Return list
    End Function

    ''' <summary>
    ''' Turns a plot position in radians into a gain readout. For example, a co-polar gain of
    ''' 12.3456 gives "Co-Polar Gain: 12.35 dB". It returns an empty string when there is no point,
    ''' no antenna or no gain value. An exception from Gain becomes message text instead of being
    ''' rethrown.
    ''' </summary>
    Private Function ConvertScreentoText(ByVal pt As Drawing.PointF?) As String
        Dim blnCO As Boolean = True
        If pt.HasValue Then
            If Not Me.Antenna Is Nothing Then
                Dim p As Drawing.PointF = PointRadToDeg(pt.Value)
                Try
                    Dim Gain As Single? = Me.Antenna.Gain(Nothing, p, Me.typGain)
                    If Gain.HasValue Then
                        Select Case Me.blnCoPolar
                            Case blnCO
                                Return "Co-Polar Gain: " & Math.Round(Gain.Value, 2) & " dB"
                            Case Else
                                Return "Cross-Polar Gain: " & Math.Round(Gain.Value, 2) & " dB"
                        End Select
                    End If
                Catch Ex As System.Exception
                    Return "Error Retrieving Gain: " & Ex.Message
                End Try
            End If
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Returns True whenever the dialog ends with OK, including when the user declines the
    ''' conversion or the conversion fails. It returns False only when the dialog is cancelled.
    ''' </summary>
    Private Function Antenna_GenerateFromGIMS() As Boolean
        Using myForm As New frmGIMSData
            ' Shows a busy cursor while the dialog is initialised, since Initialize may query the
            ' data source. The cursor is restored before the dialog is shown.
            If Me.cBeamDataViewer IsNot Nothing Then If Me.cBeamDataViewer.ParentForm IsNot Nothing Then Me.cBeamDataViewer.ParentForm.Cursor = Cursors.AppStarting

            Dim typ As ITUAPI.GIMS.Polarisation = ITUAPI.GIMS.Polarisation.Co
            If Me.blnCoPolar = False Then typ = ITUAPI.GIMS.Polarisation.Cross

            ' Existing GIMS settings prefill the dialog. Without them, a new GIMSDB on the web
            ' service data source is used.
            If Me.dGIMS IsNot Nothing Then
                myForm.Initialize(ITUAPI.GIMS.DiagramType.HorizontalGain, typ, Me.dGIMS.GIMSDB, Me.dGIMS.NoticeID, Me.dGIMS.Admin, Me.dGIMS.SatelliteNetworkName, Me.dGIMS.NotificationReason, Me.dGIMS.Direction, Me.dGIMS.Beam, Nothing)
            Else
                myForm.Initialize(ITUAPI.GIMS.DiagramType.HorizontalGain, typ, New ITUAPI.GIMS.GIMSDB(ITUAPI.GIMS.GIMSDB.enumDataSource.WebService))
            End If

            If Me.cBeamDataViewer IsNot Nothing Then If Me.cBeamDataViewer.ParentForm IsNot Nothing Then Me.cBeamDataViewer.ParentForm.Cursor = Cursors.Default

            If myForm.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim gims As New Antenna_SpaceStation.GIMS(myForm.dB, myForm.NoticeID, myForm.NetworkName, myForm.Admin, myForm.BeamName, myForm.Direction, myForm.NotificationReason, True)

                ' This is an exact Single comparison. On a mismatch the user is asked, and any
                ' answer other than Button2 ("Yes") returns True with nothing changed.
                If gims.OrbitalPosition <> Me.OrbitalLocation Then
                    'we need to convert this diagram to a Custom data format
                    If Main.MessageBox(Me.ParentForm, "BeamDataObjects.bContourData.Antenna_GenerateFromGIMS.WrongOrbitalLocation", _
                                      "Incorrect Orbital Location", frmMessage.enumMessage.typExclamation, _
                                      "The GIMS diagram you selected is located at a different orbital location." & vbCrLf & vbCrLf & _
                                      "This diagram must be imported into the Custom data format and then moved to the correct orbital location. This will overwrite any current Custom data." & vbCrLf & vbCrLf & _
                                      "Do you want to perform this conversion?", frmMessage.enumButton.Button1, "No", "Yes", , , False) <> frmMessage.enumButton.Button2 Then Return True

                    Dim e As String = ""
                    ' ToCustom reports failure through e. An empty string means the conversion
                    ' succeeded.
                    Dim custom As Antenna_SpaceStation.Custom = gims.ToCustom(e, False)
                    If e = "" Then
                        ' The undo snapshot is taken before any field changes, so undo restores
                        ' the pre-import state.
                        Me.AddUndoOperation("Import from GIMS to Custom", Me.Clone)
                        Me.cBeamDataViewer.OnBeforeObjectChanged("Import from GIMS to Custom", Me)

                        ' The moved diagram comes back as the return value and replaces the local
                        ' variable.
                        custom = custom.MoveOrbitalPosition(Me.OrbitalLocation)

                        Me.dCustom = custom
                        ' type switches to Custom while dGIMS is left as it was, so that older
                        ' GIMS data stays stored but inactive.
                        Me.type = typContour.Custom

                        ' Refreshes the node so the label now ends in "- Custom".
                        Me.UpdateNode(Me.objNode)

                        Me.cBeamDataViewer.OnAfterObjectChanged(Me)
                    Else
                        Main.MessageBox(Me.ParentForm, "BeamDataObjects.bContourData.Antenna_GenerateFromGIMS.CouldntConvertToCustom", _
                                      "Error Converting to Custom", frmMessage.enumMessage.typError, _
                                      "The following error occurred trying to convert the GIMS diagram to a custom diagram: " & e, _
                                      frmMessage.enumButton.Button1, "OK")
                    End If
                Else
                    'update current GIMS information
                    Me.AddUndoOperation("Change GIMS Settings", Me.Clone)
                    Me.cBeamDataViewer.OnBeforeObjectChanged("Change GIMS Settings", Me)
                    ' type is not changed here. The new GIMS data becomes what Antenna() returns
                    ' only if type is already GIMS.
                    Me.dGIMS = gims

                    Me.cBeamDataViewer.OnAfterObjectChanged(Me)
                End If

                Return True
            End If
        End Using

        Return False
    End Function
    ''' <summary>
    ''' Edits the relative gain of the Simple data. Reading dSimple creates a default Simple first
    ''' if none exists. Returns True only when the dialog ends with OK.
    ''' </summary>
    Private Function Antenna_GenerateFromSimple() As Boolean

        Using myForm As New ZendaDor.frmContour
            myForm.Initialize(Me.dSimple.relGain, "Simple Gain Contour")

            If myForm.ShowDialog = Windows.Forms.DialogResult.OK Then
                Me.AddUndoOperation("Change Simple Settings", Me.Clone)
                Me.cBeamDataViewer.OnBeforeObjectChanged("Change Simple Settings", Me)
                ' The existing Simple is changed in place, after the undo snapshot and the
                ' before-change notification.
                Me.dSimple.relGain = myForm.Gain

                Me.cBeamDataViewer.OnAfterObjectChanged(Me)

                Return True
            End If
        End Using

        Return False
    End Function

    ''' <summary>
    ''' Gives Nothing when the object is not bound to a viewer. MessageBox receives that value as
    ''' its owner.
    ''' </summary>
    Private Function ParentForm() As Windows.Forms.Form
        If Me.cBeamDataViewer Is Nothing Then
            Return Nothing
        Else
            Return Me.cBeamDataViewer.ParentForm
        End If
    End Function

    ''' <summary>
    ''' Expects dCustom and its Data to exist. The clear is recorded as one undoable step.
    ''' </summary>
    Private Sub ClearData()
        AddUndoOperation("Clear Custom Data", Me.Clone)
        Me.cBeamDataViewer.OnBeforeObjectChanged("Clear Custom Data", Me)

        Me.dCustom.Data.ClearData()

        Me.cBeamDataViewer.OnAfterObjectChanged(Me)
    End Sub
    Private Sub AddContour(ByVal objContour As ITUAPI.GIMS.Elements.Contour)
        AddUndoOperation("Paste Custom Contour", Me.Clone)
        Me.cBeamDataViewer.OnBeforeObjectChanged("Paste Custom Contour", Me)

        ' AddToArray returns a new array with objContour appended, and that array replaces cont.
        Me.dCustom.Data.cont = AddToArray(Of ITUAPI.GIMS.Elements.Contour)(Me.dCustom.Data.cont, objContour)

        Me.cBeamDataViewer.OnAfterObjectChanged(Me)
    End Sub
    ''' <summary>
    ''' Changes only the gain of obj, in place. Returns True when the dialog ends with OK and False
    ''' when it is cancelled.
    ''' </summary>
    Private Function EditContourData(ByVal obj As ITUAPI.GIMS.Elements.Contour) As Boolean
        Using myForm As New frmContour
            myForm.Initialize(obj, "Edit Contour")
            If myForm.ShowDialog = Windows.Forms.DialogResult.OK Then
                Me.AddUndoOperation("Edit Custom Contour", Me.Clone)
                Me.cBeamDataViewer.OnBeforeObjectChanged("Edit Custom Contour", Me)

                obj.gain = myForm.Gain

                Me.cBeamDataViewer.OnAfterObjectChanged(Me)

                Return True
            End If
        End Using

        Return False
    End Function
    ''' <summary>
    ''' Builds contours from a country's border. The country's line segments are collected and
    ''' filtered against the edge of the Earth as seen from obj.sat_pos. Each remaining line is
    ''' appended as a Custom contour with objContour's gain. It records no undo step and sends no
    ''' viewer notification itself.
    ''' </summary>
    Private Sub AddContourByITUCode(ByVal clsIDWM As ITUAPI.IDWM, ByVal obj As ITUAPI.GIMS.Contour_Data, ByVal objContour As ITUAPI.GIMS.Elements.Contour, ByVal strCode As String)

        'gets all edges for the given country code and adds data to contour list
        Dim retPoints = New List(Of List(Of PointF))()
        Dim objList As List(Of ITUAPI.IDWM.LineSegment) = clsIDWM.RetrieveCountrySegments(strCode)
        For Each obj2 As ITUAPI.IDWM.LineSegment In objList
            retPoints.Add(obj2.Points)
        Next
        ' Only the lines returned by the edge-of-Earth filter for this satellite position are
        ' turned into contours.
        Dim lines As List(Of List(Of PointF)) = FilterContourByEdgeOfEarth(clsIDWM, obj.sat_pos, retPoints)

        For Each line As List(Of PointF) In lines
            Dim tempContour As New ITUAPI.GIMS.Elements.Contour

            tempContour.gain = objContour.gain
            ' Segment points are converted from radians to degrees, the unit in which Custom
            ' contour positions are stored and from which ToPObjectsCustom converts back.
            tempContour.pos = PointsRadToDeg(line.ToArray).ToArray

            ' Each filtered line becomes its own contour. For example, a country whose filtered
            ' border gives three lines adds three contours that all share the same gain.
            Me.dCustom.Data.cont = AddToArray(Of ITUAPI.GIMS.Elements.Contour)(Me.dCustom.Data.cont, tempContour)
        Next
    End Sub
End Class
End Namespace
