' Holds one AG/GSO data entry for a beam-data tree node and gives that node a context menu and a
' toolbar for choosing and editing the data. Custom, GIMS and Simple data can be stored side by
' side, and the type field picks which one AGGSO, export, error checks and the menu layout use.
' Each edit runs in the same order: store an undo snapshot from Me.Clone, call
' OnBeforeObjectChanged on the owning ctrlBeamDataViewer, change the fields, then call
' OnAfterObjectChanged and refresh. Menu clicks are forwarded to the toolbar click handler, so the
' toolbar items must be built before any menu item is used. The tree node and viewer are bound
' through ToNode or SetNode and are left out of serialization.
Imports ZendaDor.AGGSO_SpaceStation

Namespace BeamDataObjects
    ''' <summary>
    ''' Undo_Redo supplies AddUndoOperation, PerformUndo and PerformRedo, which the edit handlers
    ''' below call with Clone snapshots. The IBeamDataViewer members in the IDisposable Support
    ''' region are what the tree viewer calls, and the private members behind them run the dialogs
    ''' and the GIMS link.
    ''' </summary>
    <Serializable()> Public Class bGSOData
        Inherits Undo_Redo
        Implements ctrlBeamDataViewer.IBeamDataViewer, ICloneable, IDisposable

#Region "Declarations"
        ''' <summary>
        ''' Chooses which of dCustom, dGIMS or dSimple is active. Changing it never clears the other
        ''' two, so a switch from Custom to Simple and back to Custom brings the earlier Custom data
        ''' back.
        ''' </summary>
        Public type As typGSO = typGSO.NoData
        Public DiagramName As String
        ''' <summary>
        ''' Used with DiagramName by ToAGGSODiagram. When DiagramName is empty, the diagram is
        ''' labelled with ToString instead.
        ''' </summary>
        Public DiagramColor As Color = Color.Black
        ''' <summary>
        ''' Position this entry belongs to. GXT imports and GIMS picks taken at another position
        ''' must be moved here through Custom data. Clone and UpdateMe write the backing field
        ''' _OrbitalLocation directly.
        ''' </summary>
        Public Property OrbitalLocation As Single = 0
        ''' <summary>
        ''' True means co-polar and False means cross-polar. It picks Polarisation Co or Cross in
        ''' every GIMS call and is passed to each new Custom, GIMS and Simple object.
        ''' </summary>
        Public blnCoPolar As Boolean = True
        Public dGIMS As GIMS = Nothing
        Public dCustom As Custom = Nothing
        ''' <summary>
        ''' Backing field for dSimple. It stays Nothing until the property is first read.
        ''' MoveOrbitalLocation tests this field rather than the property, so a move does not create
        ''' Simple data only to shift it.
        ''' </summary>
        Private _dSimple As Simple = Nothing
        ''' <summary>
        ''' When False, ConstructMenu and ConstructToolBar leave out Undo, Redo and their separator.
        ''' AllowRemove does the same for the Remove item and the separator before it.
        ''' </summary>
        Public AllowUndoRedo As Boolean = True
        Public AllowRemove As Boolean = True

        ''' <summary>
        ''' The viewer, node and every menu and toolbar item below are NonSerialized. After
        ''' deserialization they are Nothing until SetNode or ToNode binds a node and ToContextMenu
        ''' or ToToolBar rebuilds the strips.
        ''' </summary>
        <NonSerialized()> Private cBeamDataViewer As ctrlBeamDataViewer
        <NonSerialized()> Private objNode As TreeNode = Nothing
        <NonSerialized()> Private objMenu As ContextMenuStrip = Nothing
        <NonSerialized()> Private mnuUndo As ToolStripMenuItem
        <NonSerialized()> Private mnuRedo As ToolStripMenuItem
        <NonSerialized()> Private mnuType As ToolStripMenuItem
        <NonSerialized()> Private mnuTypeNone As ToolStripMenuItem
        <NonSerialized()> Private mnuTypeCustom As ToolStripMenuItem
        <NonSerialized()> Private mnuTypeGIMS As ToolStripMenuItem
        <NonSerialized()> Private mnuTypeSimple As ToolStripMenuItem
        <NonSerialized()> Private mnuImportToCustom As ToolStripMenuItem
        <NonSerialized()> Private mnuExportGXT As ToolStripMenuItem
        <NonSerialized()> Private mnuRemove As ToolStripMenuItem
        <NonSerialized()> Private mnuCustomGenerateFromAPL As ToolStripMenuItem
        <NonSerialized()> Private mnuCustomEdit As ToolStripMenuItem
        <NonSerialized()> Private mnuCustomImportGXT As ToolStripMenuItem
        <NonSerialized()> Private mnuGIMSSettings As ToolStripMenuItem
        <NonSerialized()> Private mnuGIMSOpenGIMS As ToolStripMenuItem
        <NonSerialized()> Private mnuSimpleSettings As ToolStripMenuItem

        ''' <summary>
        ''' The tool* fields mirror the mnu* fields one for one. mnu_Click maps each menu item onto
        ''' its tool* counterpart, so any new action needs a matching pair.
        ''' </summary>
        <NonSerialized()> Private objToolBar As ToolStrip = Nothing
        <NonSerialized()> Private toolUndo As ToolStripButton
        <NonSerialized()> Private toolRedo As ToolStripButton
        <NonSerialized()> Private toolType As ToolStripDropDownButton
        <NonSerialized()> Private toolTypeNone As ToolStripMenuItem
        <NonSerialized()> Private toolTypeCustom As ToolStripMenuItem
        <NonSerialized()> Private toolTypeGIMS As ToolStripMenuItem
        <NonSerialized()> Private toolTypeSimple As ToolStripMenuItem
        <NonSerialized()> Private toolImportToCustom As ToolStripButton
        <NonSerialized()> Private toolExportGXT As ToolStripButton
        <NonSerialized()> Private toolRemove As ToolStripButton
        <NonSerialized()> Private toolCustomGenerateFromAPL As ToolStripButton
        <NonSerialized()> Private toolCustomEdit As ToolStripButton
        <NonSerialized()> Private toolCustomImportGXT As ToolStripButton
        <NonSerialized()> Private toolGIMSSettings As ToolStripButton
        <NonSerialized()> Private toolGIMSOpenGIMS As ToolStripButton
        <NonSerialized()> Private toolSimpleSettings As ToolStripButton

        ''' <summary>
        ''' Set by Dispose(Boolean) so that repeated Dispose calls do not dispose the strips a
        ''' second time.
        ''' </summary>
        Private disposedValue As Boolean

        ''' <summary>
        ''' The four data kinds that the type field can hold. NoData is the default and also the
        ''' result for unrecognised data in the constructor.
        ''' </summary>
        Public Enum typGSO
            NoData
            Custom
            GIMS
            Simple
        End Enum
#End Region
#Region "Simple/Custom/GIMS"
        ''' <summary>
        ''' Lazily created accessor for Simple data. Any read through this property, including the
        ''' ones in Clone, UpdateMe and AGGSO, leaves _dSimple non-Nothing afterwards.
        ''' </summary>
        Public Property dSimple As Simple
            Get
                If _dSimple Is Nothing Then
                    ' The new object is built from the current OrbitalLocation and blnCoPolar,
                    ' with 0 as its second argument.
                    _dSimple = New Simple(OrbitalLocation, 0, blnCoPolar)
                End If
                Return _dSimple
            End Get
            Set(ByVal Value As Simple)
                _dSimple = Value
            End Set
        End Property
#End Region
#Region "New"
        ''' <summary>
        ''' Leaves type as NoData and every data field at its declared default. Clone starts from
        ''' this and then copies each field across.
        ''' </summary>
        Public Sub New()

        End Sub
        ''' <summary>
        ''' Wraps existing station data in a new entry at the given orbital location and polarity.
        ''' The concrete type of _data decides both the typGSO value and which field receives the
        ''' data.
        ''' </summary>
        Public Sub New(_data As interfaceSpaceStationAGGSO, _orbitalLocation As Single, Optional _blnCoPolar As Boolean = True)
            OrbitalLocation = _orbitalLocation
            blnCoPolar = _blnCoPolar
            ' Nothing yields an empty NoData entry that still keeps the location and polarity set
            ' just above.
            If _data Is Nothing Then
                type = typGSO.NoData
                Return
            End If
            ' Case GetType(...) compares Type objects for equality, so only the exact classes
            ' listed match. A subclass of any of them falls to Case Else and becomes NoData.
            Select Case _data.GetType
                Case GetType(Ellipses)
                    type = typGSO.Custom
                    ' Ellipses and Ellipse input is converted to Custom by ToCustom with an empty
                    ' string argument, so the entry never holds ellipse objects directly.
                    dCustom = DirectCast(_data, Ellipses).ToCustom("")
                Case GetType(Ellipse)
                    type = typGSO.Custom
                    dCustom = DirectCast(_data, Ellipse).ToCustom("")
                Case GetType(Custom)
                    type = typGSO.Custom
                    ' Custom and GIMS input is stored as given, with no conversion and no check of
                    ' its orbital position against _orbitalLocation.
                    dCustom = _data
                Case GetType(GIMS)
                    type = typGSO.GIMS
                    dGIMS = _data
                Case GetType(Simple)
                    type = typGSO.Simple
                    ' This assignment goes through the dSimple setter, so _dSimple is replaced and
                    ' the lazy default is never built.
                    dSimple = _data
                Case Else
                    type = typGSO.NoData
            End Select
        End Sub
#End Region
#Region "ToX"
        ''' <summary>
        ''' Returns a string representing the GSO Data.
        ''' </summary>
        ''' <returns>String representing the GSO Data.</returns>
        Public Overrides Function ToString() As String
            ' Builds a label from polarity first and then the data kind. For example, blnCoPolar
            ' False with type GIMS gives "X (Cross-Polar) - GIMS". ToNode, UpdateNode and
            ' ToAGGSODiagram all use this text.
            Dim strText As String = ""

            Select Case blnCoPolar
                Case True
                    strText = "C (Co-Polar)"
                Case False
                    strText = "X (Cross-Polar)"
            End Select

            Select Case type
                Case typGSO.Custom
                    strText &= " - Custom"
                Case typGSO.GIMS
                    strText &= " - GIMS"
                Case typGSO.NoData
                    strText &= " - No Data"
                Case typGSO.Simple
                    strText &= " - Simple"
            End Select

            Return strText
        End Function
        ''' <summary>
        ''' Creates the tree node for this entry and remembers both the node and the viewer. Later
        ''' calls to UpdateNode, RemoveNode, ParentForm and the edit handlers depend on these two
        ''' fields.
        ''' </summary>
        Public Function ToNode(ByVal sender As ctrlBeamDataViewer) As TreeNode
            ' This local objNode hides the field of the same name until Me.objNode is assigned
            ' below.
            Dim objNode As New TreeNode(ToString())
            UpdateNode(objNode)

            Me.objNode = objNode
            Me.cBeamDataViewer = sender

            Return objNode
        End Function
        ''' <summary>
        ''' Copies the label, the image keys and a back-reference onto the node. The same node is
        ''' returned, and a Nothing node passes through unchanged.
        ''' </summary>
        Public Function UpdateNode(ByRef obj As TreeNode) As TreeNode
            If Not obj Is Nothing Then
                obj.Text = ToString()
                obj.ImageKey = ToImageKey()
                obj.SelectedImageKey = ToImageKey()
                ' Tag links the node back to this object. RemoveNode reads parent Tags the same
                ' way, and ExportGSODataToGXT reads ancestor Tags when it looks for bNoticeData
                ' and bBeamData.
                obj.Tag = Me
            End If
            Return obj
        End Function
        ''' <summary>
        ''' Applies an undo or redo state onto this instance, so the node and viewer already bound
        ''' here remain valid. Only type, location, polarity and the three data fields are taken
        ''' over; DiagramName, DiagramColor and the Allow flags stay as they are.
        ''' </summary>
        Public Sub UpdateMe(ByVal obj As bGSOData)
            With obj
                Me.type = .type
                ' Writes the auto-property's backing field, which assigns the same value the
                ' property would.
                Me._OrbitalLocation = .OrbitalLocation
                Me.blnCoPolar = .blnCoPolar
                Me.dCustom = .dCustom
                Me.dGIMS = .dGIMS
                ' Reads the source through its dSimple getter, so the target always receives a
                ' Simple object even when the source had none yet.
                Me._dSimple = .dSimple
            End With
            ' Refreshes the node's text and image to match the new type. When no node is bound,
            ' UpdateNode does nothing.
            UpdateNode(objNode)
        End Sub
        ''' <summary>
        ''' Returns the data that belongs to the current type. NoData, or an active field that is
        ''' still empty, gives Nothing. The Simple case goes through the lazy getter, so it always
        ''' has an object.
        ''' </summary>
        Public Function AGGSO() As ZendaDor.AGGSO_SpaceStation.interfaceSpaceStationAGGSO
            Select Case type
                Case typGSO.Custom
                    Return dCustom
                Case typGSO.GIMS
                    Return dGIMS
                Case typGSO.Simple
                    Return dSimple
            End Select
            Return Nothing
        End Function
        ''' <summary>
        ''' Every entry uses the same image key whatever its type, so a type change only alters the
        ''' node text.
        ''' </summary>
        Private Function ToImageKey() As String
            Return "GSO"
        End Function
#End Region
#Region "Misc Routines"
        ''' <summary>
        ''' Gives the owner window for message boxes. It returns Nothing until a viewer has been
        ''' bound through ToNode or SetNode.
        ''' </summary>
        Private Function ParentForm() As Form
            If cBeamDataViewer Is Nothing Then
                Return Nothing
            Else
                Return cBeamDataViewer.ParentForm
            End If
        End Function
        ''' <summary>
        ''' Removes this entry from the tree. When the parent is a bGSOHeader whose only child is
        ''' this node, the header is removed as well so no empty group is left behind. No undo step
        ''' is recorded.
        ''' </summary>
        Private Sub RemoveNode()
            If Not objNode Is Nothing Then
                ' For example, a bGSOHeader parent with two children keeps the header and drops
                ' only this node. With one child, the header is removed together with the node.
                If Not objNode.Parent Is Nothing AndAlso Not objNode.Parent.Tag Is Nothing AndAlso TypeOf objNode.Parent.Tag Is bGSOHeader AndAlso objNode.Parent.Nodes.Count = 1 Then
                    objNode.Parent.Remove()
                Else
                    objNode.Remove()
                End If
            End If
        End Sub
        ''' <summary>
        ''' Reads a GXT file through the GIMS link into dCustom. It returns True only when dCustom
        ''' was replaced. Only the Custom layout offers this action, so type is left as it is.
        ''' </summary>
        Private Function ImportFromGXT() As Boolean

            Dim strFileName As String = ""
            ' A cancelled file dialog returns Nothing, which this Boolean function hands back as
            ' False.
            If Main.OpenFileDialog(strFileName, , "Import GXT", "GXT File (*.gxt)|*.gxt") = False Then Return Nothing

            Try
                ' The default database is opened before RetrieveGSOData, and the Finally block
                ' below closes it on every path.
                Main.ITU_GIMS.OpenDefaultDB()
                Dim obj As ITUAPI.GIMS.GSO_Data = Main.ITU_GIMS.RetrieveGSOData(strFileName)

                ' The file's sat_pos must equal this entry's position. If it differs, the data can
                ' only be kept after being moved, which the prompt below offers.
                If obj.sat_pos <> OrbitalLocation Then
                    ' Buttons are "No" as Button1 and "Yes" as Button2, so only Button2 converts.
                    ' Any other answer falls through to Return False with nothing changed.
                    Select Case Main.MessageBox(ParentForm, "BeamDataObjects.bGSOAreaData.ImportFromGIMS.WrongOrbitalLocation", "Incorrect Orbital Location", frmMessage.enumMessage.typExclamation, "The GXT diagram you selected is located at a different orbital location." & vbCrLf & vbCrLf & "This diagram must be imported into the Custom data format and then moved to the correct orbital location. This will overwrite any current Custom data." & vbCrLf & vbCrLf & "Do you want to perform this conversion?", frmMessage.enumButton.Button1, "No", "Yes")
                        Case frmMessage.enumButton.Button2
                            ' The snapshot must be taken before dCustom changes so that Undo
                            ' restores the previous data. The viewer is then told before and after
                            ' the change.
                            AddUndoOperation("Import Custom from GXT", Me.Clone)
                            cBeamDataViewer.OnBeforeObjectChanged("Import Custom from GXT", Me)

                            ' Shifts the imported diagram to this entry's position before it is
                            ' wrapped as Custom. For example, a file at one sat_pos is moved to
                            ' OrbitalLocation first.
                            obj.MoveOrbitalLocation(Me.OrbitalLocation)
                            dCustom = New Custom(obj, blnCoPolar)

                            cBeamDataViewer.OnAfterObjectChanged(Me)
                            Return True
                    End Select
                Else
                    AddUndoOperation("Import Custom from GXT", Me.Clone)
                    cBeamDataViewer.OnBeforeObjectChanged("Import Custom from GXT", Me)

                    dCustom = New Custom(obj, blnCoPolar)

                    cBeamDataViewer.OnAfterObjectChanged(Me)
                    Return True
                End If
            Catch ex As ITUAPI.GIMS.GIMSException
                Main.MessageBox(ParentForm, "BeamDataObjects.bGSOData.ImportFromGXT.GIMS", "Unable to Import GSO Data from GXT", frmMessage.enumMessage.typError, "The following error occured trying to import the AG/GSO data from GXT: '" & ex.Message & "'." & vbCrLf & vbCrLf & "It is recommended to run GIMS to ensure it is setup correctly.")
            Finally
                ' Runs after both Return True paths as well as after errors, so the GIMS link is
                ' closed whatever happens.
                Main.ITU_GIMS.Close()
            End Try

            Return False
        End Function
        ''' <summary>
        ''' Shows the stored GIMS diagram in GIMS. Types other than GIMS do nothing here.
        ''' </summary>
        Private Sub OpenInGIMS()
            Select Case type
                Case typGSO.GIMS
                    Dim intDirection As ITUAPI.GIMS.Direction = ITUAPI.GIMS.Direction.Downlink
                    ' Only SHAPEDBEAM Uplink becomes GIMS Uplink; every other direction value is
                    ' sent as Downlink.
                    If dGIMS.Direction = ITUAPI.SHAPEDBEAM.Direction.Uplink Then intDirection = ITUAPI.GIMS.Direction.Uplink

                    Dim intPolarisation As ITUAPI.GIMS.Polarisation = ITUAPI.GIMS.Polarisation.Co
                    If blnCoPolar = False Then intPolarisation = ITUAPI.GIMS.Polarisation.Cross

                    Try
                        ' Opens the database saved with this GIMS entry on the shared link before
                        ' asking for the diagram by notice ID and beam.
                        dGIMS.GIMSDB.Open(Main.ITU_GIMS)
                        Main.ITU_GIMS.ShowDiagram(dGIMS.NoticeID, dGIMS.Beam, intDirection, intPolarisation, Nothing, ITUAPI.GIMS.DiagramType.GSO_DIAG)
                    Catch ex As ITUAPI.GIMS.GIMSException
                        Main.MessageBox(ParentForm, "BeamDataObjects.bGSOData.OpenInGIMS.GIMS", "Unable to Open AG/GSO Data in GIMS", frmMessage.enumMessage.typError, "The following error occured trying to open the AG/GSO data in GIMS: '" & ex.Message & "'." & vbCrLf & vbCrLf & "It is recommended to run GIMS to ensure it is setup correctly.")
                    Finally
                        Main.ITU_GIMS.Close()
                    End Try
            End Select
        End Sub
        ''' <summary>
        ''' Converts the active GIMS or Simple data into Custom data and switches the type to
        ''' Custom. It returns True only after a successful conversion.
        ''' </summary>
        Private Function ImportToCustom() As Boolean
            ' When Custom data already exists, the user is asked first. Button1, labelled "No",
            ' cancels before any conversion is tried.
            If dCustom IsNot Nothing AndAlso Main.MessageBox(ParentForm, "BeamDataObjects.bGSOData.ImportToCustom.ExistingData", _
                                                             "Custom Data Already Exists", _
                                                             frmMessage.enumMessage.typExclamation, "If you import the data to Custom data it will overwrite the existing Custom data." & vbCrLf & vbCrLf & "Are you sure you want to continue?", frmMessage.enumButton.Button1, "No", "Yes") = frmMessage.enumButton.Button1 Then Return False

            Select Case type
                Case typGSO.GIMS
                    Dim strError As String = ""
                    ' ToCustom reports failure through strError. An empty string is treated as
                    ' success, and any text is shown to the user with no change made.
                    Dim objCustom As Custom = dGIMS.ToCustom(strError)
                    If strError = "" Then
                        AddUndoOperation("Import from GIMS to Custom", Me.Clone)
                        cBeamDataViewer.OnBeforeObjectChanged("Import from GIMS to Custom", Me)

                        dCustom = objCustom
                        ' The type switches to Custom here, so the node text is refreshed and the
                        ' toolbar is rebuilt for the Custom item set.
                        type = typGSO.Custom
                        UpdateNode(objNode)
                        ConstructToolBar()

                        cBeamDataViewer.OnAfterObjectChanged(Me)
                        Return True
                    Else
                        Main.MessageBox(ParentForm, "BeamDataObjects.bGSOData.ImportToCustom.GIMS.Error", "Error Occurred Importing AG/GSO data", frmMessage.enumMessage.typError, "ZendaDor was unable to import the GIMS data to Custom data. The following error occurred: " & strError)
                    End If
                Case typGSO.Simple
                    Dim strError As String = ""
                    Dim objCustom As Custom = dSimple.ToCustom(strError)
                    If strError = "" Then
                        AddUndoOperation("Import from Simple to Custom", Me.Clone)
                        cBeamDataViewer.OnBeforeObjectChanged("Import from Simple to Custom", Me)

                        dCustom = objCustom
                        type = typGSO.Custom
                        UpdateNode(objNode)
                        ConstructToolBar()

                        cBeamDataViewer.OnAfterObjectChanged(Me)
                        Return True
                    Else
                        Main.MessageBox(ParentForm, "BeamDataObjects.bGSOData.ImportToCustom.Simple.Error", "Error Occurred Importing AG/GSO data", frmMessage.enumMessage.typError, "ZendaDor was unable to import the Simple data to Custom data. The following error occurred: " & strError)
                    End If
            End Select
            Return False
        End Function
        ''' <summary>
        ''' Writes the active data to a GXT file. Simple and Custom data go through
        ''' ExportGSODataToGXT, and GIMS data is exported by the GIMS link itself. NoData does
        ''' nothing.
        ''' </summary>
        Private Sub ExportToGXT()
            Select Case type
                Case typGSO.Simple
                    Dim strError As String = ""
                    ' Simple data has no GSO_Data of its own, so it is converted to Custom first
                    ' and that Custom's Data is exported. The converted object is not stored.
                    Dim objCustom As Custom = dSimple.ToCustom(strError)
                    If strError = "" Then
                        If Not objCustom Is Nothing AndAlso Not objCustom.Data Is Nothing Then
                            ExportGSODataToGXT(objCustom.Data)
                        Else
                            Main.MessageBox(ParentForm, "BeamDataObjects.bGSOData.ExportToGXT.Simple.NoData", "Unable to Export AG/GSO Data to GXT", frmMessage.enumMessage.typError, "Unable to export simple AG/GSO data to GXT as no data was found.")
                        End If
                    Else
                        Main.MessageBox(ParentForm, "BeamDataObjects.bGSOData.ExportToGXT.Simple.strError", "Unable to Export AG/GSO Data to GXT", frmMessage.enumMessage.typError, "The following error occured trying to export the simple AG/GSO data to GXT: '" & strError & "'.")
                    End If
                Case typGSO.Custom
                    If Not dCustom Is Nothing AndAlso Not dCustom.Data Is Nothing Then
                        ExportGSODataToGXT(dCustom.Data)
                    Else
                        Main.MessageBox(ParentForm, "BeamDataObjects.bGSOData.ExportToGXT.Custom", "Unable to Export AG/GSO Data to GXT", frmMessage.enumMessage.typError, "Unable to export custom AG/GSO data to GXT as no data was found.")
                    End If
                Case typGSO.GIMS
                    Dim strFileName As String = ""
                    ' For GIMS, the file name is asked for here, and DiagExport writes the file
                    ' using the notice fields stored in dGIMS.
                    If Main.SaveFileDialog(strFileName, , "Export to GXT", "GXT File (*.gxt)|*.gxt") Then

                        Dim intDirection As ITUAPI.GIMS.Direction = ITUAPI.GIMS.Direction.Downlink
                        If dGIMS.Direction = ITUAPI.SHAPEDBEAM.Direction.Uplink Then intDirection = ITUAPI.GIMS.Direction.Uplink

                        Dim intPolarisation As ITUAPI.GIMS.Polarisation = ITUAPI.GIMS.Polarisation.Co
                        If blnCoPolar = False Then intPolarisation = ITUAPI.GIMS.Polarisation.Cross

                        Try
                            dGIMS.GIMSDB.Open(Main.ITU_GIMS)
                            ' The direction and polarisation are mapped the same way as in
                            ' OpenInGIMS before this call.
                            Main.ITU_GIMS.DiagExport(dGIMS.NoticeID, dGIMS.Admin, dGIMS.SatelliteNetworkName, dGIMS.NotificationReason, dGIMS.Beam, intDirection, intPolarisation, Nothing, ITUAPI.GIMS.DiagramType.GSO_DIAG, strFileName)
                        Catch ex As ITUAPI.GIMS.GIMSException
                            Main.MessageBox(ParentForm, "BeamDataObjects.bGSOData.ExportToGXT.GIMS", "Unable to Export AG/GSO Data to GXT", frmMessage.enumMessage.typError, "The following error occured trying to export the AG/GSO data to GXT: '" & ex.Message & "'." & vbCrLf & vbCrLf & "It is recommended to run GIMS to ensure it is setup correctly.")
                        Finally
                            Main.ITU_GIMS.Close()
                        End Try

                    End If
            End Select
        End Sub
        ''' <summary>
        ''' Builds GXT text from GSO_Data plus header values taken from the tree and writes it to a
        ''' file the user picks. A cancelled save dialog writes nothing.
        ''' </summary>
        Private Sub ExportGSODataToGXT(ByVal obj As ITUAPI.GIMS.GSO_Data)
            Dim strFileName As String = ""
            If Main.SaveFileDialog(strFileName, , "Export to GXT", "GXT File (*.gxt)|*.gxt") Then
                ' These fixed values are used whenever no bNoticeData or bBeamData ancestor node
                ' is found, for example when the entry has no node bound.
                Dim intNoticeID As Integer = 1
                Dim strAdmin As String = "G"
                Dim strSatelliteName As String = "TEST-SAT"
                Dim strReason As String = "C"

                Dim strBeamName As String = "TEST"
                Dim intDirection As ITUAPI.GIMS.Direction = ITUAPI.GIMS.Direction.Downlink

                ' Header fields come from the nearest ancestor whose Tag is a bNoticeData. The
                ' beam name and direction come the same way from a bBeamData ancestor.
                Dim objNoticeNode As TreeNode = GlobalRoutines.FindParentByType(objNode, GetType(bNoticeData))
                If Not objNoticeNode Is Nothing Then
                    Dim NoticeData As bNoticeData = DirectCast(objNoticeNode.Tag, bNoticeData)
                    intNoticeID = NoticeData.NoticeID
                    strAdmin = NoticeData.Admin
                    strSatelliteName = NoticeData.NetworkName
                    strReason = NoticeData.NotificationReason
                End If

                Dim objBeamNode As TreeNode = GlobalRoutines.FindParentByType(objNode, GetType(bBeamData))
                If Not objBeamNode Is Nothing Then
                    Dim BeamData As bBeamData = DirectCast(objBeamNode.Tag, bBeamData)
                    strBeamName = BeamData.Name
                    intDirection = BeamData.Direction
                End If

                Dim intPolarisation As ITUAPI.GIMS.Polarisation = ITUAPI.GIMS.Polarisation.Co
                If blnCoPolar = False Then intPolarisation = ITUAPI.GIMS.Polarisation.Cross

                ' ConstructGXT returns the whole file as text, and it is written out in one piece.
                Dim strData As String = Main.ITU_GIMS.ConstructGXT(intNoticeID, strAdmin, strSatelliteName, strReason, strBeamName, intDirection, intPolarisation, obj)
                ' StreamWriter opened on a path creates the file or overwrites an existing one,
                ' and Using closes it even if Write throws.
                Using objStream As New System.IO.StreamWriter(strFileName)
                    objStream.Write(strData)
                End Using
            End If
        End Sub
        ''' <summary>
        ''' Edits the Simple gain through a text prompt. It returns True only when the user
        ''' confirms, after recording undo.
        ''' </summary>
        Private Function GSO_GenerateFromSimple() As Boolean
            Using objForm As New frmInputText

                Dim data As Single? = 0
                ' The prompt is pre-filled with the current gain. Reading dSimple creates default
                ' Simple data if none exists yet.
                data = dSimple.Gain
                ' GenerateSimpleValidation checks the entered text before the form accepts it.
                AddHandler objForm.ValidateData, AddressOf GenerateSimpleValidation
                objForm.Initialize("Simple AG/GSO Data", "Gain (dB)", data.ToString, "")

                If objForm.ShowDialog = Windows.Forms.DialogResult.OK Then
                    AddUndoOperation("Change Simple Settings", Me.Clone)
                    cBeamDataViewer.OnBeforeObjectChanged("Change Simple Settings", Me)

                    ' objForm.Data is converted to Single on assignment. The validation handler
                    ' has already checked the value's range.
                    dSimple.Gain = objForm.Data

                    cBeamDataViewer.OnAfterObjectChanged(Me)
                    Return True
                Else
                    RemoveHandler objForm.ValidateData, AddressOf GenerateSimpleValidation
                End If

            End Using
            Return False

        End Function
        ''' <summary>
        ''' Validation for the gain prompt. It clears e.strError first so an earlier message does
        ''' not carry over, and fills it when the input is rejected.
        ''' </summary>
        Private Sub GenerateSimpleValidation(ByVal sender As Object, ByVal e As frmInputText.ValidateEventArgs)
            If TypeOf (sender) Is frmInputText Then
                Dim obj As frmInputText = sender
                e.strError = ""
                Try
                    Dim Data As Single = obj.Data
                    ' The bounds are inclusive: -999 and 999 pass, while 999.5 or -1000 are
                    ' rejected.
                    If Data < -999 OrElse Data > 999 Then
                        e.strError = "The specified gain value must be between -999 and 999"
                        Exit Sub
                    End If
                Catch ex As InvalidCastException
                    e.strError = "Unable to convert '" & obj.Data & "' to numeric data."
                    Exit Sub
                End Try
            End If
        End Sub
        ''' <summary>
        ''' Lets the user pick a GIMS diagram. A match at this position replaces dGIMS, while a pick
        ''' at another position can be converted to Custom and moved here. It returns True whenever
        ''' the dialog was accepted.
        ''' </summary>
        Private Function GSO_GenerateFromGIMS() As Boolean
            Using objForm As New frmGIMSData
                ' The busy cursor covers Initialize, which receives the database and notice
                ' details, and is reset before the modal dialog opens.
                If Not cBeamDataViewer Is Nothing AndAlso Not cBeamDataViewer.ParentForm Is Nothing Then cBeamDataViewer.ParentForm.Cursor = Cursors.AppStarting

                Dim gimsPolarisation As ITUAPI.GIMS.Polarisation = ITUAPI.GIMS.Polarisation.Co
                If blnCoPolar = False Then gimsPolarisation = ITUAPI.GIMS.Polarisation.Cross

                ' An existing GIMS entry pre-fills the form. Otherwise the form starts from a new,
                ' empty GIMSDB.
                If Not dGIMS Is Nothing Then
                    objForm.Initialize(ITUAPI.GIMS.DiagramType.GSO_DIAG, gimsPolarisation, dGIMS.GIMSDB, dGIMS.NoticeID, dGIMS.Admin, dGIMS.SatelliteNetworkName, dGIMS.NotificationReason, dGIMS.Direction, dGIMS.Beam)
                Else
                    objForm.Initialize(ITUAPI.GIMS.DiagramType.GSO_DIAG, gimsPolarisation, New ITUAPI.GIMS.GIMSDB)
                End If

                If Not cBeamDataViewer Is Nothing AndAlso Not cBeamDataViewer.ParentForm Is Nothing Then cBeamDataViewer.ParentForm.Cursor = Cursors.Default
                If objForm.ShowDialog = Windows.Forms.DialogResult.OK Then
                    ' The new GIMS object is built from the form's choices and this entry's
                    ' polarity before its position is checked.
                    Dim newGimsData As GIMS = New GIMS(objForm.dB, objForm.NoticeID, objForm.NetworkName, objForm.Admin, objForm.BeamName, objForm.Direction, objForm.NotificationReason, blnCoPolar)
                    ' For example, a diagram at a different OrbitalPosition than OrbitalLocation
                    ' cannot be stored as GIMS here. It can only become Custom data moved to
                    ' OrbitalLocation.
                    If newGimsData.OrbitalPosition <> OrbitalLocation Then
                        Select Case Main.MessageBox(ParentForm, "BeamDataObjects.bGSOData.GSO_GenerateFromGIMS.WrongOrbitalLocation", "Incorrect Orbital Location", frmMessage.enumMessage.typExclamation, "The GIMS diagram you selected is located at a different orbital location." & vbCrLf & vbCrLf & "This diagram must be imported into the Custom data format and then moved to the correct orbital location. This will overwrite any current Custom data." & vbCrLf & vbCrLf & "Do you want to perform this conversion?", frmMessage.enumButton.Button1, "No", "Yes")
                            Case frmMessage.enumButton.Button2
                                Dim strError As String = ""
                                Dim objCustom As Custom = newGimsData.ToCustom(strError)
                                If strError = "" Then
                                    AddUndoOperation("Import from GIMS to Custom", Me.Clone)
                                    cBeamDataViewer.OnBeforeObjectChanged("Import from GIMS to Custom", Me)
                                    ' MoveOrbitalPosition returns the moved object, so the result
                                    ' is assigned back before it is stored.
                                    objCustom = objCustom.MoveOrbitalPosition(OrbitalLocation)
                                    dCustom = objCustom
                                    type = typGSO.Custom
                                    UpdateNode(objNode)

                                    cBeamDataViewer.OnAfterObjectChanged(Me)
                                Else
                                    Main.MessageBox(ParentForm, "BeamDataObjects.bGSOData.GSO_GenerateFromGIMS.CouldntConvertToCustom", "Error Converting to Custom", frmMessage.enumMessage.typError, "The following error occurred trying to convert the GIMS diagram to a custom diagram: " & strError)
                                End If
                        End Select
                    Else
                        ' Same position: the new GIMS object replaces the old one, and the type is
                        ' left unchanged.
                        AddUndoOperation("Change GIMS Settings", Me.Clone)
                        cBeamDataViewer.OnBeforeObjectChanged("Change GIMS Settings", Me)
                        dGIMS = newGimsData
                        cBeamDataViewer.OnAfterObjectChanged(Me)
                    End If
                    ' True is also returned when the user declined the conversion or it failed, so
                    ' the caller refreshes in those cases too.
                    Return True
                End If
            End Using
            Return False
        End Function
        ''' <summary>
        ''' Lets the user generate GSO data in frmGenerateAGGSO at this orbital location and stores
        ''' it as Custom data.
        ''' </summary>
        Private Function GSO_GenerateFromCustom() As Boolean
            Using objForm As New frmGenerateAGGSO
                objForm.Initialize(OrbitalLocation)
                If objForm.ShowDialog = Windows.Forms.DialogResult.OK Then
                    AddUndoOperation("Generate Custom from APL", Me.Clone)
                    cBeamDataViewer.OnBeforeObjectChanged("Generate Custom from APL", Me)

                    ' When no Custom object exists, one is created from the generated data and
                    ' polarity. Otherwise only its Data is replaced, so the other properties of
                    ' the existing Custom object stay.
                    If dCustom Is Nothing Then
                        dCustom = New Custom(objForm.gsoData, blnCoPolar)
                    Else
                        dCustom.Data = objForm.gsoData
                    End If

                    cBeamDataViewer.OnAfterObjectChanged(Me)
                    Return True
                End If
            End Using
            Return False
        End Function
        ''' <summary>
        ''' Opens the Custom editor and stores its result as dCustom when the user confirms. A
        ''' cancel leaves dCustom as it was.
        ''' </summary>
        Private Function GSO_EditCustom() As Boolean
            Using objForm As New frmAGGSOEdit
                Dim CustomData As Custom = Nothing
                ' The editor is given dCustom.Clone rather than dCustom itself.
                If Not dCustom Is Nothing Then CustomData = dCustom.Clone
                If CustomData Is Nothing Then
                    ' With no Custom data, the editor starts from an empty GSO_Data whose sat_pos
                    ' is this entry's position.
                    Dim obj As ITUAPI.GIMS.GSO_Data = New ITUAPI.GIMS.GSO_Data
                    obj.sat_pos = OrbitalLocation
                    CustomData = New Custom(obj, blnCoPolar)
                End If
                objForm.Initialize(CustomData)
                If objForm.ShowDialog = Windows.Forms.DialogResult.OK Then
                    AddUndoOperation("Edit Custom Data", Me.Clone)
                    cBeamDataViewer.OnBeforeObjectChanged("Edit Custom Data", Me)
                    ' The edited object from the form replaces dCustom entirely.
                    dCustom = objForm.Data
                    cBeamDataViewer.OnAfterObjectChanged(Me)
                    Return True
                End If
            End Using
            Return False
        End Function
#End Region
#Region " IDisposable Support "
        ''' <summary>
        ''' Dispose of the IBeamDataViewer.  If it is disposed, you will not be able to use the dropdown arrows.
        ''' </summary>
        Public Sub DisposeIBeamDataViewer() Implements ctrlBeamDataViewer.IBeamDataViewer.DisposeIBeamDataViewer
            ' Each strip and item is built lazily, so any of them may still be Nothing here, which
            ' is why each one is checked.
            If Not objMenu Is Nothing Then objMenu.Dispose()
            If Not mnuUndo Is Nothing Then mnuUndo.Dispose()
            If Not mnuRedo Is Nothing Then mnuRedo.Dispose()
            If Not mnuType Is Nothing Then mnuType.Dispose()
            If Not mnuTypeNone Is Nothing Then mnuTypeNone.Dispose()
            If Not mnuTypeCustom Is Nothing Then mnuTypeCustom.Dispose()
            If Not mnuTypeGIMS Is Nothing Then mnuTypeGIMS.Dispose()
            If Not mnuTypeSimple Is Nothing Then mnuTypeSimple.Dispose()
            If Not mnuImportToCustom Is Nothing Then mnuImportToCustom.Dispose()
            If Not mnuExportGXT Is Nothing Then mnuExportGXT.Dispose()
            If Not mnuRemove Is Nothing Then mnuRemove.Dispose()
            If Not mnuCustomGenerateFromAPL Is Nothing Then mnuCustomGenerateFromAPL.Dispose()
            If Not mnuCustomEdit Is Nothing Then mnuCustomEdit.Dispose()
            If Not mnuCustomImportGXT Is Nothing Then mnuCustomImportGXT.Dispose()
            If Not mnuGIMSSettings Is Nothing Then mnuGIMSSettings.Dispose()
            If Not mnuGIMSOpenGIMS Is Nothing Then mnuGIMSOpenGIMS.Dispose()
            If Not mnuSimpleSettings Is Nothing Then mnuSimpleSettings.Dispose()

            ' The toolbar items get the same treatment as the menu items: each existing one is
            ' disposed after its strip.
            If Not objToolBar Is Nothing Then objToolBar.Dispose()
            If Not toolUndo Is Nothing Then toolUndo.Dispose()
            If Not toolRedo Is Nothing Then toolRedo.Dispose()
            If Not toolType Is Nothing Then toolType.Dispose()
            If Not toolTypeNone Is Nothing Then toolTypeNone.Dispose()
            If Not toolTypeCustom Is Nothing Then toolTypeCustom.Dispose()
            If Not toolTypeGIMS Is Nothing Then toolTypeGIMS.Dispose()
            If Not toolTypeSimple Is Nothing Then toolTypeSimple.Dispose()
            If Not toolImportToCustom Is Nothing Then toolImportToCustom.Dispose()
            If Not toolExportGXT Is Nothing Then toolExportGXT.Dispose()
            If Not toolRemove Is Nothing Then toolRemove.Dispose()
            If Not toolCustomGenerateFromAPL Is Nothing Then toolCustomGenerateFromAPL.Dispose()
            If Not toolCustomEdit Is Nothing Then toolCustomEdit.Dispose()
            If Not toolCustomImportGXT Is Nothing Then toolCustomImportGXT.Dispose()
            If Not toolGIMSSettings Is Nothing Then toolGIMSSettings.Dispose()
            If Not toolGIMSOpenGIMS Is Nothing Then toolGIMSOpenGIMS.Dispose()
            If Not toolSimpleSettings Is Nothing Then toolSimpleSettings.Dispose()
        End Sub
        ''' <summary>
        ''' The node text always comes from ToString, so label editing is refused.
        ''' </summary>
        Public Function AllowNodeLabelEdit() As Boolean Implements ctrlBeamDataViewer.IBeamDataViewer.AllowNodeLabelEdit
            Return False
        End Function
        Public Function CheckChildrenForDiagrams() As Boolean Implements ctrlBeamDataViewer.IBeamDataViewer.CheckChildrenForDiagrams
            Return True
        End Function
        ''' <summary>
        ''' Runs the action behind the button that IsError asked the viewer to show. Custom
        ''' generates from APL, and GIMS either re-initialises the GIMS link or opens its settings.
        ''' Other types do nothing.
        ''' </summary>
        Public Sub ErrorButton(sender As ctrlBeamDataViewer, node As System.Windows.Forms.TreeNode) Implements ctrlBeamDataViewer.IBeamDataViewer.ErrorButton
            Select Case type
                Case bGSOData.typGSO.Custom
                    ' Reuses the toolbar handler directly, so the toolbar items must already
                    ' exist.
                    tool_Click(toolCustomGenerateFromAPL, Nothing)
                Case bGSOData.typGSO.GIMS
                    If Main.ITU_GIMS Is Nothing Then
                        Dim strAPL As String = ""
                        Dim strGIMS As String = ""
                        Dim strSHAPEDBEAM As String = ""
                        Dim strIDWM As String = ""
                        ' Asks the initialisation code to set up the ITU modules again. The four
                        ' strings are passed ByRef and are not used afterwards here.
                        Initialisation.Initialisation.ITUModules(strAPL, strGIMS, strSHAPEDBEAM, strIDWM)


                        ' Redraws so that IsError runs again against the reinitialised link.
                        cBeamDataViewer.RefreshDisplay(False)
                    Else
                        tool_Click(toolGIMSSettings, Nothing)
                    End If
            End Select
        End Sub
        ''' <summary>
        ''' Reports whether this entry can be drawn. When it cannot, strErrorText, strButtonText and
        ''' sometimes imgButton describe the problem through ByRef parameters. The checks run in a
        ''' fixed order, and the first failure wins.
        ''' </summary>
        Public Function IsError(ByRef strErrorText As String, ByRef strButtonText As String, ByRef imgButton As System.Drawing.Image) As Boolean Implements ctrlBeamDataViewer.IBeamDataViewer.IsError
            ' The data is read once here and used by both the empty-data check and the Test call
            ' further down.
            Dim aggso As interfaceSpaceStationAGGSO = Me.AGGSO()
            'Check if GIMS, but GIMS is now corrupted / uninstalled
            If type = typGSO.GIMS AndAlso Main.ITU_GIMS Is Nothing Then
                ' The button text "Refresh" pairs with the GIMS branch of ErrorButton, which
                ' reinitialises the link.
                strErrorText = "Link to the ITU GIMS software is missing, or not functioning correctly. In order to specify GIMS AG/GSO data you need to ensure this is working correctly."
                strButtonText = "Refresh"
                Return True
            End If
            'Check if AGGSO data is nothing.
            If aggso Is Nothing Then
                ' The button texts and images set in this block are what ErrorButton acts on when
                ' the user clicks. The Else case leaves the button text empty.
                Select Case type
                    Case typGSO.Simple
                    Case typGSO.Custom
                        strErrorText = "No Custom AG/GSO Data Provided. To generate custom AG/GSO data click on the generate icon in the toolbar, or the button below."
                        imgButton = My.Resources.gears3
                        strButtonText = "Generate"
                    Case typGSO.GIMS
                        strErrorText = "No GIMS AG/GSO Data Provided. To data from GIMS click on the GIMS data icon in the toolbar, or the button below."
                        imgButton = My.Resources.gims_options
                        strButtonText = "Generate"
                    Case Else
                        strErrorText = "No AG/GSO Data Provided. To include AG/GSO data you need to either generate simple AG/GSO data, custom AG/GSO data or import data from GIMS. Please choose the data type from the toolbar above."
                        strButtonText = ""
                End Select
                Return True
            End If

            ' The data's own Test returns an empty string when it is usable. Any other text is
            ' shown inside the error message.
            Dim test As String = aggso.Test
            If test = "" Then
                Return False
            Else
                'If aggso is in error.
                strErrorText = "Unable to retrieve data from AG/GSO data, the following error occured: " & test
                strButtonText = ""
                Return True
            End If
        End Function
        ''' <summary>
        ''' Always has a value here, because the nullable result is filled from OrbitalLocation.
        ''' </summary>
        Public Function OrbitalPosition() As Single? Implements ctrlBeamDataViewer.IBeamDataViewer.OrbitalPosition
            Return OrbitalLocation
        End Function
        ''' <summary>
        ''' Wraps the active data in a diagram for the AG/GSO viewer, using the name and colour
        ''' fields. For NoData the data passed on is Nothing.
        ''' </summary>
        Public Function ToAGGSODiagram(sender As ctrlBeamDataViewer, node As System.Windows.Forms.TreeNode) As ctrlAGGSOViewer.Diagram Implements ctrlBeamDataViewer.IBeamDataViewer.ToAGGSODiagram
            Dim strDiagramName As String = DiagramName
            ' In Visual Basic, a Nothing string compares equal to "", so a DiagramName that was
            ' never set also falls back to ToString.
            If DiagramName = "" Then strDiagramName = ToString()
            Return New ctrlAGGSOViewer.Diagram(strDiagramName, DiagramColor, AGGSO)
        End Function
        Public Function ToBeamDiagram(sender As ctrlBeamDataViewer, node As System.Windows.Forms.TreeNode) As ctrlBeamViewer.Diagram Implements ctrlBeamDataViewer.IBeamDataViewer.ToBeamDiagram
            ' This entry has no beam diagram, so Nothing is returned.
            Return Nothing
        End Function
        ''' <summary>
        ''' The menu is rebuilt on every request so that its items match the current type and the
        ''' Allow flags.
        ''' </summary>
        Public Function ToContextMenu() As System.Windows.Forms.ContextMenuStrip Implements ctrlBeamDataViewer.IBeamDataViewer.ToContextMenu
            ConstructMenu()
            Return objMenu
        End Function
        ''' <summary>
        ''' The toolbar is rebuilt the same way. The type-change and import handlers also call
        ''' ConstructToolBar directly.
        ''' </summary>
        Public Function ToToolBar() As System.Windows.Forms.ToolStrip Implements ctrlBeamDataViewer.IBeamDataViewer.ToToolBar
            ConstructToolBar()
            Return objToolBar
        End Function
        ''' <summary>
        ''' Binds the viewer and node without building a node. This is the path used after
        ''' deserialization, when both fields are Nothing.
        ''' </summary>
        Public Sub SetNode(parent As ctrlBeamDataViewer, node As System.Windows.Forms.TreeNode) Implements ctrlBeamDataViewer.IBeamDataViewer.SetNode
            cBeamDataViewer = parent
            objNode = node
        End Sub
        ''' <summary>
        ''' Builds the snapshot used for undo and redo. GIMS and Custom data are cloned when
        ''' present, and the node, viewer and UI items are not carried over, so the copy is detached
        ''' from the tree.
        ''' </summary>
        Public Function Clone() As ctrlBeamDataViewer.IBeamDataViewer Implements ctrlBeamDataViewer.IBeamDataViewer.Clone
            Dim obj As New bGSOData
            With obj
                .type = Me.type
                .OrbitalLocation = Me._OrbitalLocation
                .blnCoPolar = Me.blnCoPolar
                .DiagramName = Me.DiagramName
                .DiagramColor = Me.DiagramColor
                If Not Me.dGIMS Is Nothing Then .dGIMS = DirectCast(Me.dGIMS.Clone, GIMS)
                If Not Me.dCustom Is Nothing Then .dCustom = DirectCast(Me.dCustom.Clone, Custom)
                ' Reads through the dSimple getter, so both the source and the clone end up with
                ' Simple data even if none existed before.
                .dSimple = DirectCast(Me.dSimple.Clone, Simple)
                .AllowUndoRedo = Me.AllowUndoRedo
                .AllowRemove = Me.AllowRemove
            End With
            Return obj
        End Function
        Public Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
            Return Clone()
        End Function
        ''' <summary>
        ''' Moves this entry to newSatPos. Simple and Custom data are shifted, and GIMS data is
        ''' converted to Custom when it is the active type. blnRemove is always set to False, so the
        ''' viewer keeps the node.
        ''' </summary>
        Public Sub MoveOrbitalLocation(node As System.Windows.Forms.TreeNode, oldSatPos As Single, newSatPos As Single, ByRef blnRemove As Boolean) Implements ctrlBeamDataViewer.IBeamDataViewer.MoveOrbitalLocation
            OrbitalLocation = newSatPos
            If _dSimple IsNot Nothing Then
                ' _dSimple is tested directly so that no default object is created only to be
                ' moved.
                _dSimple = DirectCast(_dSimple.MoveOrbitalPosition(newSatPos), Simple)
            End If
            ' Only an active GIMS entry is converted. If conversion fails, type stays GIMS while
            ' dGIMS is cleared below, and MoveOrbitalLocationMessage warns of exactly this loss.
            If type = typGSO.GIMS Then
                Dim strError As String = ""
                If dGIMS IsNot Nothing Then
                    Dim objCustom As Custom = dGIMS.ToCustom(strError)
                    If strError = "" Then
                        type = typGSO.Custom
                        dCustom = objCustom
                    End If
                End If
            End If
            ' GIMS data is dropped whatever the type, because it cannot be moved to a new
            ' position. An inactive GIMS entry is simply removed.
            If dGIMS IsNot Nothing Then
                dGIMS = Nothing
            End If
            ' This runs after the conversion above, so newly converted GIMS data is moved as well.
            ' Custom data with no Data is left as it is.
            If dCustom IsNot Nothing AndAlso dCustom.Data IsNot Nothing Then
                dCustom = DirectCast(dCustom.MoveOrbitalPosition(newSatPos), Custom)
            End If
            UpdateNode(node)
            blnRemove = False
        End Sub
        ''' <summary>
        ''' Predicts what MoveOrbitalLocation will do to GIMS data so the viewer can warn before
        ''' moving. It returns Nothing when no GIMS data is stored.
        ''' </summary>
        Public Function MoveOrbitalLocationMessage(node As System.Windows.Forms.TreeNode) As ctrlMessageList.Item Implements ctrlBeamDataViewer.IBeamDataViewer.MoveOrbitalLocationMessage
            Dim item As ctrlMessageList.Item
            If dGIMS IsNot Nothing Then
                If type = typGSO.GIMS Then
                    Dim strError As String = ""
                    ' The conversion result is discarded; only strError is used to choose between
                    ' a warning and an error item.
                    dGIMS.ToCustom(strError)
                    If strError = "" Then
                        item = New ctrlMessageList.Item(ctrlMessageList.ItemType.typWarning, "GIMS diagram will be converted to a Custom diagram and then moved, overwriting any currently stored Custom data.", Me, GlobalRoutines.NodeToName(node))
                    Else
                        item = New ctrlMessageList.Item(ctrlMessageList.ItemType.typError, "Error converting GIMS diagram to Custom data: " & strError & ". The GIMS diagram will be lost.", Me, GlobalRoutines.NodeToName(node))
                    End If
                Else
                    ' Inactive GIMS data is only deleted by the move, so a plain warning is
                    ' enough.
                    item = New ctrlMessageList.Item(ctrlMessageList.ItemType.typWarning, "GIMS diagram will be removed.", Me, GlobalRoutines.NodeToName(node))
                End If
            Else
                item = Nothing
            End If
            Return item
        End Function
#End Region
#Region "Construct Menu"
        ''' <summary>
        ''' Sets the check mark on the current type and enables items that depend on
        ''' Main.MODULE_BEAME.Available. It assumes ConstructToolBar has already created every tool*
        ''' item.
        ''' </summary>
        Private Sub UpdateToolBarItems()
            Dim blnBeamEAvailable As Boolean = Main.MODULE_BEAME.Available
            toolTypeCustom.Checked = False
            toolTypeGIMS.Checked = False
            toolTypeNone.Checked = False
            toolTypeSimple.Checked = False
            ' Import to Custom follows the module flag regardless of type, while the Custom edit
            ' items and Custom export are set only in the Custom case.
            toolImportToCustom.Enabled = blnBeamEAvailable

            Select Case type
                Case typGSO.Custom
                    toolTypeCustom.Checked = True

                    toolCustomEdit.Enabled = blnBeamEAvailable
                    toolCustomGenerateFromAPL.Enabled = blnBeamEAvailable
                    toolCustomImportGXT.Enabled = blnBeamEAvailable

                    toolExportGXT.Enabled = blnBeamEAvailable
                Case typGSO.GIMS
                    toolTypeGIMS.Checked = True

                    ' Outside the Custom case, Export to GXT is always enabled.
                    toolExportGXT.Enabled = True
                Case typGSO.NoData
                    toolTypeNone.Checked = True

                    toolExportGXT.Enabled = True
                Case typGSO.Simple
                    toolTypeSimple.Checked = True

                    toolExportGXT.Enabled = True
            End Select
        End Sub
        ''' <summary>
        ''' Does the same as UpdateToolBarItems for the context menu, with the same rules, so the
        ''' two strips agree.
        ''' </summary>
        Private Sub UpdateContextMenuItems()
            Dim blnBeamEAvailable As Boolean = Main.MODULE_BEAME.Available
            mnuTypeCustom.Checked = False
            mnuTypeGIMS.Checked = False
            mnuTypeNone.Checked = False
            mnuTypeSimple.Checked = False
            mnuImportToCustom.Enabled = blnBeamEAvailable

            Select Case type
                Case typGSO.Custom
                    mnuTypeCustom.Checked = True

                    mnuCustomEdit.Enabled = blnBeamEAvailable
                    mnuCustomGenerateFromAPL.Enabled = blnBeamEAvailable
                    mnuCustomImportGXT.Enabled = blnBeamEAvailable

                    mnuExportGXT.Enabled = blnBeamEAvailable
                Case typGSO.GIMS
                    mnuTypeGIMS.Checked = True

                    mnuExportGXT.Enabled = True
                Case typGSO.NoData
                    mnuTypeNone.Checked = True

                    mnuExportGXT.Enabled = True
                Case typGSO.Simple
                    mnuTypeSimple.Checked = True

                    mnuExportGXT.Enabled = True
            End Select
        End Sub
        ''' <summary>
        ''' The items are created once, on the first call. After that, each call clears the strip
        ''' and re-adds the items in the layout for the current type, and then updates checks and
        ''' enabled states.
        ''' </summary>
        Private Sub ConstructMenu()
            If objMenu Is Nothing Then
                objMenu = New ContextMenuStrip
                ConstructCommonMenu()
                ConstructCustomMenu()
                ConstructGIMSMenu()
                ConstructSimpleMenu()
            Else
                ' Items.Clear only detaches the top-level items, so the same items, and the type
                ' entries inside mnuType's drop-down, are added again below without being rebuilt.
                objMenu.Items.Clear()
            End If

            ' Each layout starts with optional Undo and Redo, then the type chooser, then the
            ' type-specific actions, and ends with an optional Remove. New separators are created
            ' on each rebuild.
            Select Case type
                Case typGSO.Custom
                    If AllowUndoRedo Then objMenu.Items.Add(mnuUndo)
                    If AllowUndoRedo Then objMenu.Items.Add(mnuRedo)
                    If AllowUndoRedo Then objMenu.Items.Add(New ToolStripSeparator)

                    objMenu.Items.Add(mnuType)
                    objMenu.Items.Add(New ToolStripSeparator)

                    objMenu.Items.Add(mnuCustomGenerateFromAPL)
                    objMenu.Items.Add(mnuCustomEdit)
                    objMenu.Items.Add(New ToolStripSeparator)

                    objMenu.Items.Add(mnuCustomImportGXT)
                    objMenu.Items.Add(mnuExportGXT)
                    If AllowRemove Then objMenu.Items.Add(New ToolStripSeparator)
                    If AllowRemove Then objMenu.Items.Add(mnuRemove)
                Case typGSO.GIMS
                    If AllowUndoRedo Then objMenu.Items.Add(mnuUndo)
                    If AllowUndoRedo Then objMenu.Items.Add(mnuRedo)
                    If AllowUndoRedo Then objMenu.Items.Add(New ToolStripSeparator)

                    objMenu.Items.Add(mnuType)
                    objMenu.Items.Add(New ToolStripSeparator)

                    objMenu.Items.Add(mnuGIMSSettings)
                    objMenu.Items.Add(mnuImportToCustom)
                    objMenu.Items.Add(New ToolStripSeparator)

                    objMenu.Items.Add(mnuExportGXT)
                    objMenu.Items.Add(mnuGIMSOpenGIMS)
                    If AllowRemove Then objMenu.Items.Add(New ToolStripSeparator)
                    If AllowRemove Then objMenu.Items.Add(mnuRemove)
                Case typGSO.NoData
                    If AllowUndoRedo Then objMenu.Items.Add(mnuUndo)
                    If AllowUndoRedo Then objMenu.Items.Add(mnuRedo)
                    If AllowUndoRedo Then objMenu.Items.Add(New ToolStripSeparator)

                    objMenu.Items.Add(mnuType)
                    If AllowRemove Then objMenu.Items.Add(New ToolStripSeparator)
                    If AllowRemove Then objMenu.Items.Add(mnuRemove)
                Case typGSO.Simple
                    If AllowUndoRedo Then objMenu.Items.Add(mnuUndo)
                    If AllowUndoRedo Then objMenu.Items.Add(mnuRedo)
                    If AllowUndoRedo Then objMenu.Items.Add(New ToolStripSeparator)

                    objMenu.Items.Add(mnuType)
                    objMenu.Items.Add(New ToolStripSeparator)

                    objMenu.Items.Add(mnuSimpleSettings)
                    objMenu.Items.Add(mnuImportToCustom)
                    objMenu.Items.Add(New ToolStripSeparator)

                    objMenu.Items.Add(mnuExportGXT)
                    If AllowRemove Then objMenu.Items.Add(New ToolStripSeparator)
                    If AllowRemove Then objMenu.Items.Add(mnuRemove)
            End Select
            UpdateContextMenuItems()
        End Sub
        ''' <summary>
        ''' Creates the items that every type layout uses and routes all of their clicks to
        ''' mnu_Click.
        ''' </summary>
        Private Sub ConstructCommonMenu()
            mnuUndo = New System.Windows.Forms.ToolStripMenuItem()
            With mnuUndo
                .Name = "mnuUndo"
                .Text = "Undo"
                .Image = My.Resources.undo1
                AddHandler .Click, AddressOf mnu_Click
            End With

            mnuRedo = New System.Windows.Forms.ToolStripMenuItem()
            With mnuRedo
                .Name = "mnuRedo"
                .Text = "Redo"
                .Image = My.Resources.redo1
                AddHandler .Click, AddressOf mnu_Click
            End With

            mnuType = New System.Windows.Forms.ToolStripMenuItem()
            With mnuType
                .Name = "mnuType"
                .Text = "AG/GSO Diagram Type"
                .Image = My.Resources.gso
                ' mnu_Click has no case for mnuType itself, so clicking it only opens its
                ' drop-down.
                AddHandler .Click, AddressOf mnu_Click
            End With

            mnuTypeCustom = New System.Windows.Forms.ToolStripMenuItem()
            With mnuTypeCustom
                .Name = "mnuTypeCustom"
                .Text = "Custom Data"
                AddHandler .Click, AddressOf mnu_Click
            End With
            ' The type choices live inside mnuType's drop-down, which is why ConstructMenu never
            ' adds them to the top level.
            mnuType.DropDownItems.Add(mnuTypeCustom)

            mnuTypeGIMS = New System.Windows.Forms.ToolStripMenuItem()
            With mnuTypeGIMS
                .Name = "mnuTypeGIMS"
                .Text = "GIMS Data"
                AddHandler .Click, AddressOf mnu_Click
            End With
            mnuType.DropDownItems.Add(mnuTypeGIMS)

            mnuTypeNone = New System.Windows.Forms.ToolStripMenuItem()
            With mnuTypeNone
                .Name = "mnuTypeNone"
                .Text = "No Data"
                AddHandler .Click, AddressOf mnu_Click
            End With
            mnuType.DropDownItems.Add(mnuTypeNone)

            mnuTypeSimple = New System.Windows.Forms.ToolStripMenuItem()
            With mnuTypeSimple
                .Name = "mnuTypeSimple"
                .Text = "Simple Data"
                AddHandler .Click, AddressOf mnu_Click
            End With
            mnuType.DropDownItems.Add(mnuTypeSimple)

            mnuImportToCustom = New System.Windows.Forms.ToolStripMenuItem()
            With mnuImportToCustom
                .Name = "mnuImportToCustom"
                .Text = "Import Data to Custom Diagram"
                .Image = My.Resources.send_to
                AddHandler .Click, AddressOf mnu_Click
            End With

            mnuExportGXT = New System.Windows.Forms.ToolStripMenuItem()
            With mnuExportGXT
                .Name = "mnuExportGXT"
                .Text = "Export to GXT"
                .Image = My.Resources.document_gxt_export
                AddHandler .Click, AddressOf mnu_Click
            End With

            mnuRemove = New System.Windows.Forms.ToolStripMenuItem()
            With mnuRemove
                .Name = "mnuRemove"
                .Text = "Remove"
                .Image = My.Resources.delete5
                AddHandler .Click, AddressOf mnu_Click
            End With
        End Sub
        ''' <summary>
        ''' Creates the items used only in the Custom layout.
        ''' </summary>
        Private Sub ConstructCustomMenu()
            mnuCustomGenerateFromAPL = New System.Windows.Forms.ToolStripMenuItem()
            With mnuCustomGenerateFromAPL
                .Name = "mnuCustomGenerateFromAPL"
                .Text = "Generate From APL"
                .Image = My.Resources.gears3
                AddHandler .Click, AddressOf mnu_Click
            End With

            mnuCustomEdit = New System.Windows.Forms.ToolStripMenuItem()
            With mnuCustomEdit
                .Name = "mnuCustomEdit"
                .Text = "Edit"
                .Image = My.Resources.edit2
                AddHandler .Click, AddressOf mnu_Click
            End With

            mnuCustomImportGXT = New System.Windows.Forms.ToolStripMenuItem()
            With mnuCustomImportGXT
                .Name = "mnuCustomImportGXT"
                .Text = "Import from GXT"
                .Image = My.Resources.document_gxt_import
                AddHandler .Click, AddressOf mnu_Click
            End With

        End Sub
        ''' <summary>
        ''' Creates the items used only in the GIMS layout.
        ''' </summary>
        Private Sub ConstructGIMSMenu()
            mnuGIMSSettings = New System.Windows.Forms.ToolStripMenuItem()
            With mnuGIMSSettings
                .Name = "mnuGIMSSettings"
                .Text = "GIMS Settings"
                .Image = My.Resources.gims_options
                AddHandler .Click, AddressOf mnu_Click
            End With

            mnuGIMSOpenGIMS = New System.Windows.Forms.ToolStripMenuItem()
            With mnuGIMSOpenGIMS
                .Name = "mnuGIMSOpenGIMS"
                .Text = "Open in GIMS"
                .Image = My.Resources.gims_export
                AddHandler .Click, AddressOf mnu_Click
            End With

        End Sub
        ''' <summary>
        ''' Creates the single item used only in the Simple layout. It shares its image with
        ''' Generate From APL.
        ''' </summary>
        Private Sub ConstructSimpleMenu()
            mnuSimpleSettings = New System.Windows.Forms.ToolStripMenuItem()
            With mnuSimpleSettings
                .Name = "mnuSimpleSettings"
                .Text = "Simple Settings"
                .Image = My.Resources.gears3
                AddHandler .Click, AddressOf mnu_Click
            End With

        End Sub
#End Region
#Region "Construct ToolBar"
        ''' <summary>
        ''' Does the same as ConstructMenu for the toolbar. The grip is hidden, and the final
        ''' UpdateToolBarItems call applies checks and enabled states for the current type.
        ''' </summary>
        Private Sub ConstructToolBar()
            If objToolBar Is Nothing Then
                objToolBar = New ToolStrip
                objToolBar.GripStyle = ToolStripGripStyle.Hidden
                ConstructCommonToolBar()
                ConstructCustomToolBar()
                ConstructGIMSToolBar()
                ConstructSimpleToolBar()
            Else
                ' Clearing keeps the existing button objects, so their handlers are attached only
                ' once.
                objToolBar.Items.Clear()
            End If
            Select Case type
                Case typGSO.Custom
                    If AllowUndoRedo Then objToolBar.Items.Add(toolUndo)
                    If AllowUndoRedo Then objToolBar.Items.Add(toolRedo)
                    If AllowUndoRedo Then objToolBar.Items.Add(New ToolStripSeparator)

                    objToolBar.Items.Add(toolType)
                    objToolBar.Items.Add(New ToolStripSeparator)

                    objToolBar.Items.Add(toolCustomGenerateFromAPL)
                    objToolBar.Items.Add(toolCustomEdit)
                    objToolBar.Items.Add(New ToolStripSeparator)

                    objToolBar.Items.Add(toolCustomImportGXT)
                    objToolBar.Items.Add(toolExportGXT)
                    If AllowRemove Then objToolBar.Items.Add(New ToolStripSeparator)
                    If AllowRemove Then objToolBar.Items.Add(toolRemove)
                Case typGSO.GIMS
                    If AllowUndoRedo Then objToolBar.Items.Add(toolUndo)
                    If AllowUndoRedo Then objToolBar.Items.Add(toolRedo)
                    If AllowUndoRedo Then objToolBar.Items.Add(New ToolStripSeparator)

                    objToolBar.Items.Add(toolType)
                    objToolBar.Items.Add(New ToolStripSeparator)

                    objToolBar.Items.Add(toolGIMSSettings)
                    objToolBar.Items.Add(toolImportToCustom)
                    objToolBar.Items.Add(New ToolStripSeparator)

                    objToolBar.Items.Add(toolExportGXT)
                    objToolBar.Items.Add(toolGIMSOpenGIMS)
                    If AllowRemove Then objToolBar.Items.Add(New ToolStripSeparator)
                    If AllowRemove Then objToolBar.Items.Add(toolRemove)
                Case typGSO.NoData
                    If AllowUndoRedo Then objToolBar.Items.Add(toolUndo)
                    If AllowUndoRedo Then objToolBar.Items.Add(toolRedo)
                    If AllowUndoRedo Then objToolBar.Items.Add(New ToolStripSeparator)

                    objToolBar.Items.Add(toolType)
                    If AllowRemove Then objToolBar.Items.Add(New ToolStripSeparator)
                    If AllowRemove Then objToolBar.Items.Add(toolRemove)
                Case typGSO.Simple
                    If AllowUndoRedo Then objToolBar.Items.Add(toolUndo)
                    If AllowUndoRedo Then objToolBar.Items.Add(toolRedo)
                    If AllowUndoRedo Then objToolBar.Items.Add(New ToolStripSeparator)

                    objToolBar.Items.Add(toolType)
                    objToolBar.Items.Add(New ToolStripSeparator)

                    objToolBar.Items.Add(toolSimpleSettings)
                    objToolBar.Items.Add(toolImportToCustom)
                    objToolBar.Items.Add(New ToolStripSeparator)

                    objToolBar.Items.Add(toolExportGXT)
                    If AllowRemove Then objToolBar.Items.Add(New ToolStripSeparator)
                    If AllowRemove Then objToolBar.Items.Add(toolRemove)
            End Select

            UpdateToolBarItems()
        End Sub
        ''' <summary>
        ''' Creates the buttons shared by all layouts. Each one shows only its image and routes
        ''' clicks to tool_Click.
        ''' </summary>
        Private Sub ConstructCommonToolBar()

            toolUndo = New System.Windows.Forms.ToolStripButton()
            With toolUndo
                .Name = "toolUndo"
                .Text = "Undo"
                .DisplayStyle = ToolStripItemDisplayStyle.Image
                .Image = My.Resources.undo1
                AddHandler .Click, AddressOf tool_Click
            End With

            toolRedo = New System.Windows.Forms.ToolStripButton()
            With toolRedo
                .Name = "toolRedo"
                .Text = "Redo"
                .DisplayStyle = ToolStripItemDisplayStyle.Image
                .Image = My.Resources.redo1
                AddHandler .Click, AddressOf tool_Click
            End With

            ' A drop-down button holds the four type choices. Its own Click matches neither branch
            ' in tool_Click, so it only refreshes item states.
            toolType = New System.Windows.Forms.ToolStripDropDownButton()
            With toolType
                .Name = "toolType"
                .Text = "AG/GSO Diagram Type"
                .DisplayStyle = ToolStripItemDisplayStyle.Image
                .Image = My.Resources.gso
                AddHandler .Click, AddressOf tool_Click
            End With

            toolTypeCustom = New System.Windows.Forms.ToolStripMenuItem()
            With toolTypeCustom
                .Name = "toolTypeCustom"
                .Text = "Custom Data"
                AddHandler .Click, AddressOf tool_Click
            End With
            toolType.DropDownItems.Add(toolTypeCustom)

            toolTypeGIMS = New System.Windows.Forms.ToolStripMenuItem()
            With toolTypeGIMS
                .Name = "toolTypeGIMS"
                .Text = "GIMS Data"
                AddHandler .Click, AddressOf tool_Click
            End With
            toolType.DropDownItems.Add(toolTypeGIMS)

            toolTypeNone = New System.Windows.Forms.ToolStripMenuItem()
            With toolTypeNone
                .Name = "toolTypeNone"
                .Text = "No Data"
                AddHandler .Click, AddressOf tool_Click
            End With
            toolType.DropDownItems.Add(toolTypeNone)

            toolTypeSimple = New System.Windows.Forms.ToolStripMenuItem()
            With toolTypeSimple
                .Name = "toolTypeSimple"
                .Text = "Simple Data"
                AddHandler .Click, AddressOf tool_Click
            End With
            toolType.DropDownItems.Add(toolTypeSimple)

            toolImportToCustom = New System.Windows.Forms.ToolStripButton()
            With toolImportToCustom
                .Name = "toolImportToCustom"
                .Text = "Import Data to Custom Diagram"
                .DisplayStyle = ToolStripItemDisplayStyle.Image
                .Image = My.Resources.send_to
                AddHandler .Click, AddressOf tool_Click
            End With

            toolExportGXT = New System.Windows.Forms.ToolStripButton()
            With toolExportGXT
                .Name = "toolExportGXT"
                .Text = "Export to GXT"
                .DisplayStyle = ToolStripItemDisplayStyle.Image
                .Image = My.Resources.document_gxt_export
                AddHandler .Click, AddressOf tool_Click
            End With

            toolRemove = New System.Windows.Forms.ToolStripButton()
            With toolRemove
                .Name = "toolRemove"
                .Text = "Remove"
                .DisplayStyle = ToolStripItemDisplayStyle.Image
                .Image = My.Resources.delete5
                AddHandler .Click, AddressOf tool_Click
            End With
        End Sub
        ''' <summary>
        ''' Creates the Custom-only buttons, in the same order as ConstructCustomMenu.
        ''' </summary>
        Private Sub ConstructCustomToolBar()

            toolCustomGenerateFromAPL = New System.Windows.Forms.ToolStripButton()
            With toolCustomGenerateFromAPL
                .Name = "toolCustomGenerateFromAPL"
                .Text = "Generate from APL"
                .DisplayStyle = ToolStripItemDisplayStyle.Image
                .Image = My.Resources.gears3
                AddHandler .Click, AddressOf tool_Click
            End With

            toolCustomEdit = New System.Windows.Forms.ToolStripButton()
            With toolCustomEdit
                .Name = "toolCustomEdit"
                .Text = "Edit"
                .DisplayStyle = ToolStripItemDisplayStyle.Image
                .Image = My.Resources.edit2
                AddHandler .Click, AddressOf tool_Click
            End With

            toolCustomImportGXT = New System.Windows.Forms.ToolStripButton()
            With toolCustomImportGXT
                .Name = "toolCustomImportGXT"
                .Text = "Import from GXT"
                .DisplayStyle = ToolStripItemDisplayStyle.Image
                .Image = My.Resources.document_gxt_import
                AddHandler .Click, AddressOf tool_Click
            End With

        End Sub
        ''' <summary>
        ''' Creates the GIMS-only buttons.
        ''' </summary>
        Private Sub ConstructGIMSToolBar()

            toolGIMSSettings = New System.Windows.Forms.ToolStripButton()
            With toolGIMSSettings
                .Name = "toolGIMSSettings"
                .Text = "GIMS Settings"
                .DisplayStyle = ToolStripItemDisplayStyle.Image
                .Image = My.Resources.gims_options
                AddHandler .Click, AddressOf tool_Click
            End With

            toolGIMSOpenGIMS = New System.Windows.Forms.ToolStripButton()
            With toolGIMSOpenGIMS
                .Name = "toolGIMSOpenGIMS"
                .Text = "Open in GIMS"
                .DisplayStyle = ToolStripItemDisplayStyle.Image
                .Image = My.Resources.gims_export
                AddHandler .Click, AddressOf tool_Click
            End With

        End Sub
        ''' <summary>
        ''' Creates the Simple settings button.
        ''' </summary>
        Private Sub ConstructSimpleToolBar()

            toolSimpleSettings = New System.Windows.Forms.ToolStripButton()
            With toolSimpleSettings
                .Name = "toolSimpleSettings"
                .Text = "Simple Settings"
                .DisplayStyle = ToolStripItemDisplayStyle.Image
                .Image = My.Resources.gears3
                AddHandler .Click, AddressOf tool_Click
            End With

        End Sub
#End Region
#Region "Click"
        ''' <summary>
        ''' Central dispatcher for every action. Buttons are matched by Name against the tool*
        ''' fields, and type choices by Name against the drop-down items. After any click,
        ''' UpdateToolBarItems runs.
        ''' </summary>
        Private Sub tool_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            ' ToolStripDropDownButton derives from neither ToolStripButton nor ToolStripMenuItem,
            ' so clicking toolType falls through both branches.
            If TypeOf (sender) Is ToolStripButton Then
                Select Case DirectCast(sender, ToolStripButton).Name
                    Case toolUndo.Name
                        ' The current state is passed in as a snapshot. The result is applied only
                        ' when it is a bGSOData, so an empty history changes nothing.
                        Dim obj As Object = PerformUndo(Me.Clone)
                        If TypeOf (obj) Is bGSOData Then
                            cBeamDataViewer.OnBeforeObjectChanged("Perform Undo", Me)
                            ' Copies the restored fields into this instance instead of replacing
                            ' it, so the node and viewer bindings survive the undo.
                            UpdateMe(DirectCast(obj, bGSOData))
                            cBeamDataViewer.RefreshDisplay(False)
                            cBeamDataViewer.OnAfterObjectChanged(Me)
                        End If
                    Case toolRedo.Name
                        Dim obj As Object = PerformRedo(Me.Clone)
                        If TypeOf (obj) Is bGSOData Then
                            cBeamDataViewer.OnBeforeObjectChanged("Perform Redo", Me)
                            UpdateMe(DirectCast(obj, bGSOData))
                            cBeamDataViewer.RefreshDisplay(False)
                            cBeamDataViewer.OnAfterObjectChanged(Me)
                        End If
                    ' Each edit helper returns True only when something may have changed, and only
                    ' then is the viewer redrawn.
                    Case toolCustomGenerateFromAPL.Name
                        If GSO_GenerateFromCustom() Then cBeamDataViewer.RefreshDisplay(False)
                    Case toolCustomEdit.Name
                        If GSO_EditCustom() Then cBeamDataViewer.RefreshDisplay(False)
                    Case toolCustomImportGXT.Name
                        If ImportFromGXT() Then cBeamDataViewer.RefreshDisplay(False)
                    Case toolGIMSSettings.Name
                        If GSO_GenerateFromGIMS() Then cBeamDataViewer.RefreshDisplay(False)
                    Case toolImportToCustom.Name
                        If ImportToCustom() Then cBeamDataViewer.RefreshDisplay(False)
                    Case toolGIMSOpenGIMS.Name
                        OpenInGIMS()
                    Case toolSimpleSettings.Name
                        If GSO_GenerateFromSimple() Then cBeamDataViewer.RefreshDisplay(False)
                    Case toolExportGXT.Name
                        ExportToGXT()
                    Case toolRemove.Name
                        ' Remove detaches the node directly, without an undo step or viewer
                        ' notification.
                        RemoveNode()
                End Select
            ElseIf TypeOf (sender) Is ToolStripMenuItem Then
                Select Case DirectCast(sender, ToolStripMenuItem).Name
                    ' Switching type keeps all stored data. The snapshot allows undo, the node
                    ' label is refreshed, and the toolbar is rebuilt for the new layout.
                    Case toolTypeCustom.Name
                        AddUndoOperation("Change type to Custom", Me.Clone)
                        cBeamDataViewer.OnBeforeObjectChanged("Change type to Custom", Me)
                        type = typGSO.Custom
                        UpdateNode(objNode)
                        ConstructToolBar()
                        cBeamDataViewer.OnAfterObjectChanged(Me)
                        ' This is the only call in these branches that checks for a bound viewer;
                        ' the calls above assume one.
                        If Not cBeamDataViewer Is Nothing Then cBeamDataViewer.RefreshDisplay(False)
                    Case toolTypeGIMS.Name
                        AddUndoOperation("Change type to GIMS", Me.Clone)
                        cBeamDataViewer.OnBeforeObjectChanged("Change type to GIMS", Me)
                        type = typGSO.GIMS
                        UpdateNode(objNode)
                        ConstructToolBar()
                        cBeamDataViewer.OnAfterObjectChanged(Me)
                        If Not cBeamDataViewer Is Nothing Then cBeamDataViewer.RefreshDisplay(False)
                    Case toolTypeNone.Name
                        AddUndoOperation("Change type to None", Me.Clone)
                        cBeamDataViewer.OnBeforeObjectChanged("Change type to None", Me)
                        type = typGSO.NoData
                        UpdateNode(objNode)
                        ConstructToolBar()
                        cBeamDataViewer.OnAfterObjectChanged(Me)
                        If Not cBeamDataViewer Is Nothing Then cBeamDataViewer.RefreshDisplay(False)
                    Case toolTypeSimple.Name
                        AddUndoOperation("Change type to Simple", Me.Clone)
                        cBeamDataViewer.OnBeforeObjectChanged("Change type to Simple", Me)
                        type = typGSO.Simple
                        UpdateNode(objNode)
                        ConstructToolBar()
                        cBeamDataViewer.OnAfterObjectChanged(Me)
                        If Not cBeamDataViewer Is Nothing Then cBeamDataViewer.RefreshDisplay(False)
                End Select
            End If
            UpdateToolBarItems()
        End Sub
        ''' <summary>
        ''' Forwards each context menu item to the toolbar item with the matching role, so every
        ''' action runs through tool_Click once. Because of this, the toolbar must be built before
        ''' the menu is clicked.
        ''' </summary>
        Private Sub mnu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            If TypeOf (sender) Is ToolStripMenuItem Then
                Select Case DirectCast(sender, ToolStripMenuItem).Name
                    Case mnuUndo.Name
                        tool_Click(toolUndo, Nothing)
                    Case mnuRedo.Name
                        tool_Click(toolRedo, Nothing)
                    Case mnuTypeCustom.Name
                        tool_Click(toolTypeCustom, Nothing)
                    Case mnuTypeGIMS.Name
                        tool_Click(toolTypeGIMS, Nothing)
                    Case mnuTypeNone.Name
                        tool_Click(toolTypeNone, Nothing)
                    Case mnuTypeSimple.Name
                        tool_Click(toolTypeSimple, Nothing)
                    Case mnuImportToCustom.Name
                        tool_Click(toolImportToCustom, Nothing)
                    Case mnuExportGXT.Name
                        tool_Click(toolExportGXT, Nothing)
                    Case mnuRemove.Name
                        tool_Click(toolRemove, Nothing)
                    Case mnuCustomGenerateFromAPL.Name
                        tool_Click(toolCustomGenerateFromAPL, Nothing)
                    Case mnuCustomEdit.Name
                        tool_Click(toolCustomEdit, Nothing)
                    Case mnuCustomImportGXT.Name
                        tool_Click(toolCustomImportGXT, Nothing)
                    Case mnuGIMSSettings.Name
                        tool_Click(toolGIMSSettings, Nothing)
                    Case mnuGIMSOpenGIMS.Name
                        tool_Click(toolGIMSOpenGIMS, Nothing)
                    Case mnuSimpleSettings.Name
                        tool_Click(toolSimpleSettings, Nothing)
                End Select
            End If
        End Sub
#End Region

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            ' Managed cleanup happens only when called through Dispose(), and only the first time.
            ' Each call marks the object as disposed.
            If Not Me.disposedValue Then
                If disposing Then
                    DisposeIBeamDataViewer()
                End If
            End If
            Me.disposedValue = True
        End Sub

#Region " IDisposable Support "
        ' Do not change or add Overridable to these methods.
        ' Put cleanup code in Dispose(disposing As Boolean).
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Calls the overridable worker with True and removes this object from finalization,
            ' following the standard IDisposable pattern.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class

End Namespace
