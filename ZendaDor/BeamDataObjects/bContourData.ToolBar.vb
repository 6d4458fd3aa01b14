' Builds the toolbar items that a contour beam object offers in the beam data viewer, and routes
' every click on them through one handler. The four Construct methods create the common, custom,
' GIMS and simple item sets, and they wire each item's Click to tool_Click. tool_Click dispatches
' on the sender's Name and calls the object's own undo, editing, import, comparison and export
' routines. Most data-changing actions are followed by a viewer refresh. Type changes also record
' an undo step and rebuild the toolbar, and UpdateToolBarItems runs at the end of every click. The
' handler reads the Name of fields from all four sets, so those sets must exist before clicks
' arrive.
Imports WeifenLuo.WinFormsUI.Docking
Imports System.IO

Namespace BeamDataObjects
Partial Public Class bContourData
    Inherits Undo_Redo

#Region "Toolbars"

    'Common toolbar items
    <NonSerialized()> Private toolTypeNone As ToolStripMenuItem, toolTypeCustom As ToolStripMenuItem, toolTypeGIMS As ToolStripMenuItem, toolTypeSimple As ToolStripMenuItem
    ''' <summary>
    ''' Like the line above, these drop-down entries are NonSerialized, so they are not saved with
    ''' the object and stay Nothing after deserialization until the Construct methods run again.
    ''' </summary>
    <NonSerialized()> Private toolCompareCustom As ToolStripMenuItem, toolCompareGIMS As ToolStripMenuItem, toolCompareSimple As ToolStripMenuItem, toolCompareOther As ToolStripMenuItem

    'Custom toolbar options
    <NonSerialized()> Private toolCustomAddBoreLatLong As ToolStripMenuItem, toolCustomAddBoreCapture As ToolStripMenuItem
    ''' <summary>
    ''' toolCustomAddContourITURegion is only the parent of a submenu; its three numbered children
    ''' carry the region actions.
    ''' </summary>
    <NonSerialized()> Private toolCustomAddContourElev As ToolStripMenuItem, toolCustomAddContourITURegion As ToolStripMenuItem, toolCustomAddContourITURegion1 As ToolStripMenuItem, toolCustomAddContourITURegion2 As ToolStripMenuItem, toolCustomAddContourITURegion3 As ToolStripMenuItem, toolCustomAddContourCapture As ToolStripMenuItem

    'GIMS toolbar options
    <NonSerialized()> Private toolGIMSSettings As ToolStripButton, toolGIMSOpenGIMS As ToolStripButton

    'Simple toolbar options

    Private Sub ConstructCommonToolBar()
        ' Every item gets a Name equal to its field name because tool_Click identifies the clicked
        ' item by Name alone; two items sharing a Name would both run whichever Case comes first.
        toolUndo = New ToolStripButton
        With toolUndo
            .Name = "toolUndo"
            .Text = "Undo"
            .DisplayStyle = ToolStripItemDisplayStyle.Image
            .Image = My.Resources.undo1
            AddHandler .Click, AddressOf tool_Click
        End With
        toolRedo = New ToolStripButton
        With toolRedo
            .Name = "toolRedo"
            .Text = "Redo"
            .DisplayStyle = ToolStripItemDisplayStyle.Image
            .Image = My.Resources.redo1
            AddHandler .Click, AddressOf tool_Click
        End With
        ' toolType and toolCompare are ToolStripDropDownButton, which is neither a ToolStripButton
        ' nor a ToolStripMenuItem, so their own Click falls through both branches of tool_Click
        ' and only reaches UpdateToolBarItems; the real actions sit in their DropDownItems.
        toolType = New ToolStripDropDownButton
        With toolType
            .Name = "toolType"
            .Text = "Gain Contour Diagram Type"
            .DisplayStyle = ToolStripItemDisplayStyle.Image
            .Image = My.Resources.gain_contour
            AddHandler .Click, AddressOf tool_Click
        End With
        ' The order of the Add calls sets the menu order shown to the user: Custom, GIMS, No Data,
        ' then Simple.
        toolTypeCustom = New ToolStripMenuItem
        With toolTypeCustom
            .Name = "toolTypeCustom"
            .Text = "Custom Data"
            AddHandler .Click, AddressOf tool_Click
        End With
        toolType.DropDownItems.Add(toolTypeCustom)
        toolTypeGIMS = New ToolStripMenuItem
        With toolTypeGIMS
            .Name = "toolTypeGIMS"
            .Text = "GIMS Data"
            AddHandler .Click, AddressOf tool_Click
        End With
        toolType.DropDownItems.Add(toolTypeGIMS)
        toolTypeNone = New ToolStripMenuItem
        With toolTypeNone
            .Name = "toolTypeNone"
            .Text = "No Data"
            AddHandler .Click, AddressOf tool_Click
        End With
        toolType.DropDownItems.Add(toolTypeNone)
        toolTypeSimple = New ToolStripMenuItem
        With toolTypeSimple
            .Name = "toolTypeSimple"
            .Text = "Simple Data"
            AddHandler .Click, AddressOf tool_Click
        End With
        toolType.DropDownItems.Add(toolTypeSimple)
        toolCompare = New ToolStripDropDownButton
        With toolCompare
            .Name = "toolCompare"
            .Text = "Compare"
            .DisplayStyle = ToolStripItemDisplayStyle.Image
            .Image = My.Resources.gain_contour_comparison
            AddHandler .Click, AddressOf tool_Click
        End With
        ' Each compare entry passes a different data set as the second argument to CompareBeams,
        ' with the current Antenna() always as the first.
        toolCompareCustom = New ToolStripMenuItem
        With toolCompareCustom
            .Name = "toolCompareCustom"
            .Text = "With Custom Data"
            AddHandler .Click, AddressOf tool_Click
        End With
        toolCompare.DropDownItems.Add(toolCompareCustom)
        toolCompareGIMS = New ToolStripMenuItem
        With toolCompareGIMS
            .Name = "toolCompareGIMS"
            .Text = "With GIMS Data"
            AddHandler .Click, AddressOf tool_Click
        End With
        toolCompare.DropDownItems.Add(toolCompareGIMS)
        toolCompareSimple = New ToolStripMenuItem
        With toolCompareSimple
            .Name = "toolCompareSimple"
            .Text = "With Simple Data"
            AddHandler .Click, AddressOf tool_Click
        End With
        toolCompare.DropDownItems.Add(toolCompareSimple)
        toolCompareOther = New ToolStripMenuItem
        With toolCompareOther
            .Name = "toolCompareOther"
            .Text = "With Other Beam..."
            AddHandler .Click, AddressOf tool_Click
        End With
        toolCompare.DropDownItems.Add(toolCompareOther)
        ' Import, export and remove are plain buttons and are handled in the ToolStripButton
        ' branch of tool_Click.
        toolImportToCustom = New ToolStripButton
        With toolImportToCustom
            .Name = "toolImportToCustom"
            .Text = "Import Data to Custom Diagram"
            .DisplayStyle = ToolStripItemDisplayStyle.Image
            .Image = My.Resources.send_to
            AddHandler .Click, AddressOf tool_Click
        End With
        toolExportGXT = New ToolStripButton
        With toolExportGXT
            .Name = "toolExportGXT"
            .Text = "Export GXT"
            .DisplayStyle = ToolStripItemDisplayStyle.Image
            .Image = My.Resources.document_gxt_export
            AddHandler .Click, AddressOf tool_Click
        End With
        toolRemove = New ToolStripButton
        With toolRemove
            .Name = "toolRemove"
            .Text = "Remove"
            .DisplayStyle = ToolStripItemDisplayStyle.Image
            .Image = My.Resources.delete5
            AddHandler .Click, AddressOf tool_Click
        End With

    End Sub

    ''' <summary>
    ''' Creates the items used while the object holds custom contour data. The set covers the GXT
    ''' gain lookup toggle, boresight and contour additions, ellipse capture, GXT import, clear and
    ''' paste.
    ''' </summary>
    Private Sub ConstructCustomToolBar()
        ' This button works as a toggle: tool_Click flips its Checked state and copies it into
        ' dCustom.blnUseGXTGainLookup.
        toolCustomLookupGXT = New ToolStripButton
        With toolCustomLookupGXT
            .Name = "toolCustomLookupGXT"
            .Text = "Lookup Gain through GIMS GXT File"
            .DisplayStyle = ToolStripItemDisplayStyle.Image
            .Image = My.Resources.lookup_gxt
            AddHandler .Click, AddressOf tool_Click
        End With
        toolCustomAddBore = New ToolStripDropDownButton
        With toolCustomAddBore
            .Name = "toolCustomAddBore"
            .Text = "Add Boresight"
            .DisplayStyle = ToolStripItemDisplayStyle.Image
            .Image = My.Resources.add_boresite
            AddHandler .Click, AddressOf tool_Click
        End With
        ' Both boresight entries are menu items, so they are dispatched in the ToolStripMenuItem
        ' branch of tool_Click.
        toolCustomAddBoreLatLong = New ToolStripMenuItem
        With toolCustomAddBoreLatLong
            .Name = "toolCustomAddBoreLatLong"
            .Text = "By Latitude/Longitude"
            AddHandler .Click, AddressOf tool_Click
        End With
        toolCustomAddBore.DropDownItems.Add(toolCustomAddBoreLatLong)
        toolCustomAddBoreCapture = New ToolStripMenuItem
        With toolCustomAddBoreCapture
            .Name = "toolCustomAddBoreCapture"
            .Text = "Capture on Map"
            AddHandler .Click, AddressOf tool_Click
        End With
        toolCustomAddBore.DropDownItems.Add(toolCustomAddBoreCapture)
        toolCustomAddContour = New ToolStripDropDownButton
        With toolCustomAddContour
            .Name = "toolCustomAddContour"
            .Text = "Add Gain Contour"
            .DisplayStyle = ToolStripItemDisplayStyle.Image
            .Image = My.Resources.add_contour
            AddHandler .Click, AddressOf tool_Click
        End With
        toolCustomAddContourFromFile = New ToolStripMenuItem
        With toolCustomAddContourFromFile
            .Name = "toolCustomAddContourFromFile"
            .Text = "Import from File..."
            AddHandler .Click, AddressOf tool_Click
        End With
        toolCustomAddContour.DropDownItems.Add(toolCustomAddContourFromFile)
        toolCustomAddContourElev = New ToolStripMenuItem
        With toolCustomAddContourElev
            .Name = "toolCustomAddContourElev"
            .Text = "By Elevation"
            AddHandler .Click, AddressOf tool_Click
        End With
        toolCustomAddContour.DropDownItems.Add(toolCustomAddContourElev)
        ' This entry only hosts the three region items added below; a click on it matches no Case
        ' in tool_Click and just updates the toolbar.
        toolCustomAddContourITURegion = New ToolStripMenuItem
        With toolCustomAddContourITURegion
            .Name = "toolCustomAddContourITURegion"
            .Text = "By ITU Region"
            AddHandler .Click, AddressOf tool_Click
        End With
        toolCustomAddContour.DropDownItems.Add(toolCustomAddContourITURegion)
        toolCustomAddContourITURegion1 = New ToolStripMenuItem
        With toolCustomAddContourITURegion1
            .Name = "toolCustomAddContourITURegion1"
            .Text = "Region 1"
            AddHandler .Click, AddressOf tool_Click
        End With
        toolCustomAddContourITURegion.DropDownItems.Add(toolCustomAddContourITURegion1)
        toolCustomAddContourITURegion2 = New ToolStripMenuItem
        With toolCustomAddContourITURegion2
            .Name = "toolCustomAddContourITURegion2"
            .Text = "Region 2"
            AddHandler .Click, AddressOf tool_Click
        End With
        toolCustomAddContourITURegion.DropDownItems.Add(toolCustomAddContourITURegion2)
        toolCustomAddContourITURegion3 = New ToolStripMenuItem
        With toolCustomAddContourITURegion3
            .Name = "toolCustomAddContourITURegion3"
            .Text = "Region 3"
            AddHandler .Click, AddressOf tool_Click
        End With
        toolCustomAddContourITURegion.DropDownItems.Add(toolCustomAddContourITURegion3)
        toolCustomAddContourCapture = New ToolStripMenuItem
        With toolCustomAddContourCapture
            .Name = "toolCustomAddContourCapture"
            .Text = "Capture on Map"
            AddHandler .Click, AddressOf tool_Click
        End With
        toolCustomAddContour.DropDownItems.Add(toolCustomAddContourCapture)
        ' A plain button rather than a contour menu entry, so its Case sits in the ToolStripButton
        ' branch.
        toolCustomAddContourEllipse = New ToolStripButton
        With toolCustomAddContourEllipse
            .Name = "toolCustomAddContourEllipse"
            .Text = "Capture -3dB Ellipse"
            .DisplayStyle = ToolStripItemDisplayStyle.Image
            .Image = My.Resources.add_co_ellipse
            AddHandler .Click, AddressOf tool_Click
        End With
        toolCustomImportGXT = New ToolStripButton
        With toolCustomImportGXT
            .Name = "toolCustomImportGXT"
            .Text = "Import GXT"
            .DisplayStyle = ToolStripItemDisplayStyle.Image
            .Image = My.Resources.document_gxt_import
            AddHandler .Click, AddressOf tool_Click
        End With
        toolCustomClear = New ToolStripButton
        With toolCustomClear
            .Name = "toolCustomClear"
            .Text = "Clear"
            .DisplayStyle = ToolStripItemDisplayStyle.Image
            .Image = My.Resources.clear
            AddHandler .Click, AddressOf tool_Click
        End With
        toolCustomPaste = New ToolStripButton
        With toolCustomPaste
            .Name = "toolCustomPaste"
            .Text = "Paste"
            .DisplayStyle = ToolStripItemDisplayStyle.Image
            .Image = My.Resources.paste
            AddHandler .Click, AddressOf tool_Click
        End With
    End Sub

    ''' <summary>
    ''' Creates the two buttons shown for GIMS-type data: regenerating the antenna from GIMS
    ''' settings and opening the data in GIMS.
    ''' </summary>
    Private Sub ConstructGIMSToolBar()
        toolGIMSSettings = New ToolStripButton
        With toolGIMSSettings
            .Name = "toolGIMSSettings"
            .Text = "GIMS Settings"
            .DisplayStyle = ToolStripItemDisplayStyle.Image
            .Image = My.Resources.gims_options
            AddHandler .Click, AddressOf tool_Click
        End With
        toolGIMSOpenGIMS = New ToolStripButton
        With toolGIMSOpenGIMS
            .Name = "toolGIMSOpenGIMS"
            .Text = "Open In GIMS"
            .DisplayStyle = ToolStripItemDisplayStyle.Image
            .Image = My.Resources.gims_export
            AddHandler .Click, AddressOf tool_Click
        End With
    End Sub

    ''' <summary>
    ''' The simple set has a single button, which regenerates the antenna from the simple settings.
    ''' </summary>
    Private Sub ConstructSimpleToolBar()
        toolSimpleSettings = New ToolStripButton
        With toolSimpleSettings
            .Name = "toolSimpleSettings"
            .Text = "Simple Settings"
            .DisplayStyle = ToolStripItemDisplayStyle.Image
            .Image = My.Resources.gears3
            AddHandler .Click, AddressOf tool_Click
        End With
    End Sub

    ''' <summary>
    ''' Shared Click handler for every item built above. The sender's runtime type picks the button
    ''' or menu branch, then its Name picks the action, and UpdateToolBarItems runs at the end in
    ''' every case.
    ''' </summary>
    Private Sub tool_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' ToolStripButton and ToolStripMenuItem are unrelated classes, so a sender enters at most
        ' one branch. Select Case evaluates its Cases in order, so any field checked before the
        ' match that is still Nothing raises NullReferenceException.
        If TypeOf (sender) Is ToolStripButton Then
            Select Case CType(sender, ToolStripButton).Name
                Case toolUndo.Name
                    ' PerformUndo receives the result of Clone for the current state and its
                    ' return is applied only when it is a bContourData; any other result,
                    ' including Nothing, leaves the object and the viewer untouched.
                    Dim u = PerformUndo(Clone)
                    If TypeOf (u) Is bContourData Then
                        ' The viewer is notified before and after UpdateMe so listeners see the
                        ' change bracketed, and the refresh happens in between, while the new
                        ' values are in place.
                        cBeamDataViewer.OnBeforeObjectChanged("Perform Undo", Me)
                        UpdateMe(CType(u, bContourData))
                        cBeamDataViewer.RefreshDisplay(False)
                        cBeamDataViewer.OnAfterObjectChanged(Me)
                    End If
                Case toolRedo.Name
                    ' Mirrors the undo path with PerformRedo, using the same type check and the
                    ' same notify, update, refresh and notify order.
                    Dim r = PerformRedo(Clone)
                    If TypeOf (r) Is bContourData Then
                        cBeamDataViewer.OnBeforeObjectChanged("Perform Redo", Me)
                        UpdateMe(CType(r, bContourData))
                        cBeamDataViewer.RefreshDisplay(False)
                        cBeamDataViewer.OnAfterObjectChanged(Me)
                    End If
                ' GIMS settings, import to custom and simple settings all refresh the viewer only
                ' when their routine returns True, so a cancelled or failed run leaves the display
                ' as it was.
                Case toolGIMSSettings.Name
                    If Antenna_GenerateFromGIMS() Then
                        cBeamDataViewer.RefreshDisplay(False)
                    End If
                Case toolImportToCustom.Name
                    If ImportToCustom() Then
                        cBeamDataViewer.RefreshDisplay(False)
                    End If
                Case toolSimpleSettings.Name
                    If Antenna_GenerateFromSimple() Then
                        cBeamDataViewer.RefreshDisplay(False)
                    End If
                Case toolCustomLookupGXT.Name
                    ' With no custom data the button's Checked state is not flipped, so the toggle
                    ' cannot drift out of step with dCustom.blnUseGXTGainLookup.
                    If IsNothing(dCustom) = False Then
                        toolCustomLookupGXT.Checked = Not toolCustomLookupGXT.Checked
                        dCustom.blnUseGXTGainLookup = toolCustomLookupGXT.Checked
                    End If
                Case toolCustomAddContourEllipse.Name
                    If CaptureEllipse() Then
                        cBeamDataViewer.RefreshDisplay(False)
                    End If
                Case toolCustomClear.Name
                    ' ClearData has no return value to check, so the viewer is refreshed
                    ' unconditionally.
                    ClearData()
                    cBeamDataViewer.RefreshDisplay(False)
                Case toolCustomPaste.Name
                    ' Paste reads the clipboard format "CODATA" and decides by the stored object's
                    ' type whether it becomes a contour or a boresight; any other type is ignored
                    ' without a refresh.
                    If Clipboard.ContainsData("CODATA") Then
                        Dim o = Clipboard.GetData("CODATA")
                        If TypeOf (o) Is ITUAPI.GIMS.Elements.Contour Then
                            AddContour(CType(o, ITUAPI.GIMS.Elements.Contour))
                            cBeamDataViewer.RefreshDisplay(False)
                        ElseIf TypeOf (o) Is ITUAPI.GIMS.Elements.BoreSite Then
                            AddBoresight(CType(o, ITUAPI.GIMS.Elements.BoreSite))
                            cBeamDataViewer.RefreshDisplay(False)
                        End If
                    End If
                Case toolCustomImportGXT.Name
                    If ImportFromGXT() Then
                        cBeamDataViewer.RefreshDisplay(False)
                    End If
                Case toolExportGXT.Name
                    ' Export, open in GIMS and remove change nothing that needs a refresh here, so
                    ' they just call their routine.
                    ExportToGXT()
                Case toolGIMSOpenGIMS.Name
                    OpenInGIMS()
                Case toolRemove.Name
                    RemoveNode()
            End Select
        ElseIf TypeOf (sender) Is ToolStripMenuItem Then
            Select Case CType(sender, ToolStripMenuItem).Name
                ' Each type change first records an undo step with Clone() while type still holds
                ' the old value, so undoing restores the previous type. It then sets the new type,
                ' updates the tree node and rebuilds the toolbar for the new type.
                Case toolTypeCustom.Name
                    AddUndoOperation("Change type to Custom", Clone())
                    cBeamDataViewer.OnBeforeObjectChanged("Change type to Custom", Me)
                    type = typContour.Custom
                    ' Custom data is created only when none exists, from an empty Contour_Data
                    ' positioned at OrbitalLocation; switching back to Custom later keeps any
                    ' contours already entered.
                    If IsNothing(dCustom) = True Then
                        dCustom = New Antenna_SpaceStation.Custom(New ITUAPI.GIMS.Contour_Data, False, blnCoPolar)
                        dCustom.Data.sat_pos = OrbitalLocation
                    End If
                    UpdateNode(objNode)
                    ConstructToolBar()
                    cBeamDataViewer.OnAfterObjectChanged(Me)
                    If IsNothing(cBeamDataViewer) = False Then
                        cBeamDataViewer.RefreshDisplay(False)
                    End If
                ' GIMS, None and Simple follow the Custom sequence exactly but do not create or
                ' touch any data object.
                Case toolTypeGIMS.Name
                    AddUndoOperation("Change type to GIMS", Clone())
                    cBeamDataViewer.OnBeforeObjectChanged("Change type to GIMS", Me)
                    type = typContour.GIMS
                    UpdateNode(objNode)
                    ConstructToolBar()
                    cBeamDataViewer.OnAfterObjectChanged(Me)
                    If IsNothing(cBeamDataViewer) = False Then
                        cBeamDataViewer.RefreshDisplay(False)
                    End If
                Case toolTypeNone.Name
                    AddUndoOperation("Change type to None", Clone())
                    cBeamDataViewer.OnBeforeObjectChanged("Change type to None", Me)
                    type = typContour.NoData
                    UpdateNode(objNode)
                    ConstructToolBar()
                    cBeamDataViewer.OnAfterObjectChanged(Me)
                    If IsNothing(cBeamDataViewer) = False Then
                        cBeamDataViewer.RefreshDisplay(False)
                    End If
                Case toolTypeSimple.Name
                    AddUndoOperation("Change type to Simple", Clone())
                    cBeamDataViewer.OnBeforeObjectChanged("Change type to Simple", Me)
                    type = typContour.Simple
                    UpdateNode(objNode)
                    ConstructToolBar()
                    cBeamDataViewer.OnAfterObjectChanged(Me)
                    If IsNothing(cBeamDataViewer) = False Then
                        cBeamDataViewer.RefreshDisplay(False)
                    End If
                ' CompareBeams is called with the current antenna and the selected stored data
                ' set; a set that was never created is passed as it stands.
                Case toolCompareCustom.Name
                    CompareBeams(Antenna(), dCustom)
                Case toolCompareGIMS.Name
                    CompareBeams(Antenna(), dGIMS)
                Case toolCompareSimple.Name
                    CompareBeams(Antenna(), dSimple)
                Case toolCompareOther.Name
                    ' The comparison dialog is seeded with a SaveData built from the viewer,
                    ' compares only when closed with OK, and is disposed by Using either way.
                    Using f As New frmBeamCompare
                        f.Initialize(New ctrlBeamDataViewer.SaveData(cBeamDataViewer))
                        If f.ShowDialog = DialogResult.OK Then
                            CompareBeams(Antenna(), f.Antenna)
                        End If
                    End Using
                Case toolCustomAddBoreLatLong.Name
                    ' Entering a boresight by latitude and longitude refreshes only on a True
                    ' result.
                    If CaptureBoreSight() Then
                        cBeamDataViewer.RefreshDisplay(False)
                    End If
                Case toolCustomAddBoreCapture.Name
                    ' Map capture is handed the viewer's plot, and no refresh is done here, unlike
                    ' the other add actions.
                    CaptureBoreSightPlot(cBeamDataViewer.beamViewer.plot)
                Case toolCustomAddContourFromFile.Name
                    If CaptureContourFromFile() Then
                        cBeamDataViewer.RefreshDisplay(False)
                    End If
                Case toolCustomAddContourElev.Name
                    If CaptureContourElevation() Then
                        cBeamDataViewer.RefreshDisplay(False)
                    End If
                Case toolCustomAddContourITURegion1.Name
                    ' Each region item passes its own fixed code string to
                    ' CaptureContourFromITUCode and refreshes only when that returns True.
                    If CaptureContourFromITUCode("XR1") Then
                        cBeamDataViewer.RefreshDisplay(False)
                    End If
                Case toolCustomAddContourITURegion2.Name
                    If CaptureContourFromITUCode("XR2") Then
                        cBeamDataViewer.RefreshDisplay(False)
                    End If
                Case toolCustomAddContourITURegion3.Name
                    If CaptureContourFromITUCode("XR3") Then
                        cBeamDataViewer.RefreshDisplay(False)
                    End If
                Case toolCustomAddContourCapture.Name
                    ' Contour capture on the map, like boresight capture, passes the viewer's plot
                    ' and skips the refresh; UpdateToolBarItems still runs after the Select.
                    CaptureContourPlot(cBeamDataViewer.beamViewer.plot)
            End Select
        End If
        'update the toolbar...
        UpdateToolBarItems()
    End Sub

#End Region
End Class
End Namespace
