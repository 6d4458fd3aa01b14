' Builds the context menu and the tool bar that a contour data object shows, choosing their items
' from the diagram's current type and from the AllowUndoRedo and AllowRemove flags. ConstructMenu
' and ConstructToolBar each create their strip and every item once, on the first call, and on
' later calls only clear and refill the strip, so the item objects and their click wiring survive
' every rebuild. Every menu item built here sends its Click to the single handler mnu_Click. After
' each rebuild, UpdateContextMenuItems or UpdateToolBarItems is called to refresh the items just
' placed.
Imports System.IO
Imports System.Xml.Serialization
Imports System.Math
Imports System.Windows.Forms.DataVisualization.Charting

Namespace BeamDataObjects
Partial Public Class bContourData
    Inherits Undo_Redo

    '***MENU ITEM STUFF***
#Region "ContextMenuStrip"

    ''' <summary>
    ''' Call this again whenever type, AllowUndoRedo or AllowRemove changes, because the item list
    ''' is fixed at the moment of the call and nothing here refills it later.
    ''' </summary>
    Private Sub ConstructMenu()
        ' The first call builds every item for every type, not just for the current one, so a
        ' later type change only needs a refill and never needs new items or new handlers.
        If objMenu Is Nothing Then
            ' objMenu stays Nothing until this point, so code that reads it must run after the
            ' first ConstructMenu call.
            objMenu = New ContextMenuStrip()

            ' The common items have to exist before the Select below adds them, and the
            ' type-specific builders that follow only create fields and attach no items to
            ' objMenu.
            ConstructCommonMenu()

            '-Customized options-
            'Custom
            ConstructCustomMenu()
            'GIMS
            ConstructGIMSMenu()
            'Simple
            ConstructSimpleMenu()
        Else
            ' Clearing only detaches the top-level items from the strip; the fields keep their
            ' items, and submenu children stay inside their parents' DropDownItems, so they come
            ' back with their parent when it is re-added. Separators are created new on each pass.
            objMenu.Items.Clear()
        End If

        '-Add items to menu-
        Select Case Me.type
            ' With both flags True the Custom menu holds 24 entries: Undo, Redo, separator, Type,
            ' separator, Lookup, separator, Add Boresight, Add Contour, Ellipse, separator, Pitch,
            ' Roll, Yaw, separator, Clear, Paste, separator, Import GXT, Export GXT, separator,
            ' Compare, separator, Remove.
            Case typContour.Custom
                'Undo/Redo
                If Me.AllowUndoRedo Then objMenu.Items.Add(mnuUndo)
                If Me.AllowUndoRedo Then objMenu.Items.Add(mnuRedo)
                If Me.AllowUndoRedo Then objMenu.Items.Add(New ToolStripSeparator)

                'Type
                objMenu.Items.Add(mnuType)
                objMenu.Items.Add(New ToolStripSeparator)

                'Custom lookup
                objMenu.Items.Add(mnuCustomLookupGXT)

                ' Add Boresight and Add Contour are parents whose choices, such as
                ' latitude/longitude or map capture, sit in their drop-downs, so only the parents
                ' are placed here.
                objMenu.Items.Add(New ToolStripSeparator)

                'Add boresight
                objMenu.Items.Add(mnuCustomAddBore)


                'Add contour
                objMenu.Items.Add(mnuCustomAddContour)

                'Add -3dB contour ellipse
                objMenu.Items.Add(mnuCustomAddContourEllipse)

                ' The pitch, roll and yaw entries exist only in this menu branch; the Custom tool
                ' bar below has no matching items.
                objMenu.Items.Add(New ToolStripSeparator)

                'Pitch
                objMenu.Items.Add(mnuCustomPitch)

                'Roll
                objMenu.Items.Add(mnuCustomRoll)

                'Yaw
                objMenu.Items.Add(mnuCustomYaw)

                objMenu.Items.Add(New ToolStripSeparator)

                'Clear
                objMenu.Items.Add(mnuCustomClear)

                'Paste
                objMenu.Items.Add(mnuCustomPaste)

                objMenu.Items.Add(New ToolStripSeparator)

                'Import GXT
                objMenu.Items.Add(mnuCustomImportGXT)

                'Export GXT
                objMenu.Items.Add(mnuExportGXT)

                'COMPARISON***
                objMenu.Items.Add(New ToolStripSeparator)
                ' The Compare item holds the four choices Custom, GIMS, Simple and Other Beam in
                ' its drop-down, and all four are offered whatever the current type is.
                objMenu.Items.Add(mnuCompare) 'compare

                'Remove
                If Me.AllowRemove Then objMenu.Items.Add(New ToolStripSeparator)
                ' Remove is placed last in every type branch, after its own separator, and both
                ' lines check AllowRemove so that no separator is left at the end of the menu.
                If Me.AllowRemove Then objMenu.Items.Add(mnuRemove)
            ' The GIMS menu shares mnuImportToCustom with the Simple branch and mnuExportGXT with
            ' the Custom and Simple branches; this works because only one branch runs per rebuild
            ' and the strip is cleared first.
            Case typContour.GIMS
                'Undo/Redo
                If Me.AllowUndoRedo Then objMenu.Items.Add(mnuUndo)
                If Me.AllowUndoRedo Then objMenu.Items.Add(mnuRedo)
                If Me.AllowUndoRedo Then objMenu.Items.Add(New ToolStripSeparator)

                'Type
                objMenu.Items.Add(mnuType)
                objMenu.Items.Add(New ToolStripSeparator)

                'GIMS Settings
                objMenu.Items.Add(mnuGIMSSettings)

                'Import GIMS to custom
                objMenu.Items.Add(mnuImportToCustom)
                ' Export GXT and Open In GIMS sit in one group with no separator between them.
                objMenu.Items.Add(New ToolStripSeparator)

                'Export GXT
                objMenu.Items.Add(mnuExportGXT)

                'Open GIMS
                objMenu.Items.Add(mnuGIMSOpenGIMS)

                'COMPARISON***
                objMenu.Items.Add(New ToolStripSeparator)
                objMenu.Items.Add(mnuCompare) 'compare

                'Remove
                If Me.AllowRemove Then objMenu.Items.Add(New ToolStripSeparator)
                If Me.AllowRemove Then objMenu.Items.Add(mnuRemove)
            ' No Data gets the smallest menu: with both flags False it holds only the Type item,
            ' one entry, which lets the user switch to a type that has data.
            Case typContour.NoData
                'Undo/Redo
                If Me.AllowUndoRedo Then objMenu.Items.Add(mnuUndo)
                If Me.AllowUndoRedo Then objMenu.Items.Add(mnuRedo)
                If Me.AllowUndoRedo Then objMenu.Items.Add(New ToolStripSeparator)

                'Type
                objMenu.Items.Add(mnuType)
                'No menu item for the grid because there are no other items

                'Remove
                If Me.AllowRemove Then objMenu.Items.Add(New ToolStripSeparator)
                If Me.AllowRemove Then objMenu.Items.Add(mnuRemove)
            ' For Simple with AllowUndoRedo False and AllowRemove True the result is 10 entries:
            ' Type, separator, Simple Settings, Import to Custom, separator, Export GXT,
            ' separator, Compare, separator, Remove.
            Case typContour.Simple
                'Undo/Redo
                If Me.AllowUndoRedo Then objMenu.Items.Add(mnuUndo)
                If Me.AllowUndoRedo Then objMenu.Items.Add(mnuRedo)
                If Me.AllowUndoRedo Then objMenu.Items.Add(New ToolStripSeparator)

                'Type
                objMenu.Items.Add(mnuType)
                objMenu.Items.Add(New ToolStripSeparator)

                'Simple settings - uniform value
                objMenu.Items.Add(mnuSimpleSettings)

                'Import simple to custom
                objMenu.Items.Add(mnuImportToCustom)
                objMenu.Items.Add(New ToolStripSeparator)

                'Export GXT
                objMenu.Items.Add(mnuExportGXT)
                ' Unlike the Custom and GIMS branches, the separator before Compare is added right
                ' after Export GXT, so the two layouts read alike even though the code differs.
                objMenu.Items.Add(New ToolStripSeparator)

                'COMPARISON***
                objMenu.Items.Add(mnuCompare) 'compare

                'Remove
                If Me.AllowRemove Then objMenu.Items.Add(New ToolStripSeparator)
                If Me.AllowRemove Then objMenu.Items.Add(mnuRemove)
        End Select

        'Others
        Me.UpdateContextMenuItems()
    End Sub

    ''' <summary>
    ''' Builds the items that more than one type uses, plus the Type and Compare drop-downs; it runs
    ''' only on the first ConstructMenu call, so each AddHandler here is made once per item.
    ''' </summary>
    Private Sub ConstructCommonMenu()

        'Undo
        mnuUndo = New ToolStripMenuItem
        ' Each item gets a Name next to its Text; every click reaches the same mnu_Click, so the
        ' items can only be told apart by their identity or by these names.
        With mnuUndo
            .Name = "mnuUndo"
            .Text = "Undo"
            .Image = My.Resources.undo1
            AddHandler .Click, AddressOf mnu_Click
        End With

        'Redo
        mnuRedo = New ToolStripMenuItem
        With mnuRedo
            .Name = "mnuRedo"
            .Text = "Redo"
            .Image = My.Resources.redo1
            AddHandler .Click, AddressOf mnu_Click
        End With

        '-Simple options-
        'Type
        mnuType = New ToolStripMenuItem
        ' The Type item is a parent; its four children, added below, appear in the order Custom
        ' Data, GIMS Data, No Data, Simple Data.
        With mnuType
            .Name = "mnuType"
            .Text = "Gain Contour Diagram Type"
            .Image = My.Resources.gain_contour
            AddHandler .Click, AddressOf mnu_Click
        End With
        'Custom
        mnuTypeCustom = New ToolStripMenuItem
        ' The children are also wired to mnu_Click, so a click on the parent and a click on a
        ' choice both arrive at the same handler.
        With mnuTypeCustom
            .Name = "mnuTypeCustom"
            .Text = "Custom Data"
            AddHandler .Click, AddressOf mnu_Click
        End With
        mnuType.DropDownItems.Add(mnuTypeCustom)
        'GIMS
        mnuTypeGIMS = New ToolStripMenuItem
        With mnuTypeGIMS
            .Name = "mnuTypeGIMS"
            .Text = "GIMS Data"
            AddHandler .Click, AddressOf mnu_Click
        End With
        mnuType.DropDownItems.Add(mnuTypeGIMS)
        'None
        mnuTypeNone = New ToolStripMenuItem
        With mnuTypeNone
            .Name = "mnuTypeNone"
            .Text = "No Data"
            AddHandler .Click, AddressOf mnu_Click
        End With
        mnuType.DropDownItems.Add(mnuTypeNone)
        'Simple
        mnuTypeSimple = New ToolStripMenuItem
        With mnuTypeSimple
            .Name = "mnuTypeSimple"
            .Text = "Simple Data"
            AddHandler .Click, AddressOf mnu_Click
        End With
        mnuType.DropDownItems.Add(mnuTypeSimple)

        'COMPARISON***
        'compare
        mnuCompare = New ToolStripMenuItem
        ' Compare is built here, not in a type-specific builder, because the Custom, GIMS and
        ' Simple branches all place it.
        With mnuCompare
            .Name = "mnuCompare"
            .Text = "Compare"
            .Image = My.Resources.gain_contour_comparison
            AddHandler .Click, AddressOf mnu_Click
        End With
        'compare to custom
        mnuCompareCustom = New ToolStripMenuItem
        With mnuCompareCustom
            .Name = "mnuCompareCustom"
            .Text = "With Custom Data"
            AddHandler .Click, AddressOf mnu_Click
        End With
        ' The comparison choices live only in mnuCompare.DropDownItems, so clearing objMenu.Items
        ' never removes them.
        mnuCompare.DropDownItems.Add(mnuCompareCustom)

        'compare to GIMS
        mnuCompareGIMS = New ToolStripMenuItem
        With mnuCompareGIMS
            .Name = "mnuCompareGIMS"
            .Text = "With GIMS Data"
            AddHandler .Click, AddressOf mnu_Click
        End With
        mnuCompare.DropDownItems.Add(mnuCompareGIMS)
        'compare to simple
        mnuCompareSimple = New ToolStripMenuItem
        With mnuCompareSimple
            .Name = "mnuCompareSimple"
            .Text = "With Simple Data"
            AddHandler .Click, AddressOf mnu_Click
        End With
        mnuCompare.DropDownItems.Add(mnuCompareSimple)
        'compare to other Beam
        mnuCompareOther = New ToolStripMenuItem
        With mnuCompareOther
            .Name = "mnuCompareOther"
            .Text = "With Other Beam..."
            AddHandler .Click, AddressOf mnu_Click
        End With
        mnuCompare.DropDownItems.Add(mnuCompareOther)

        '***
        'Convert to Custom
        mnuImportToCustom = New ToolStripMenuItem
        ' The GIMS and Simple branches both use this one instance of the import item.
        With mnuImportToCustom
            .Name = "mnuImportToCustom"
            .Text = "Import Data to Custom Diagram"
            .Image = My.Resources.send_to
            AddHandler .Click, AddressOf mnu_Click
        End With

        '***
        'Export GXT
        mnuExportGXT = New ToolStripMenuItem
        ' The Name given here is "mnuCustomExportGXT", which differs from the field name
        ' mnuExportGXT; any code that matches on Name has to use the string set here.
        With mnuExportGXT
            .Name = "mnuCustomExportGXT"
            .Text = "Export GXT"
            .Image = My.Resources.document_gxt_export
            AddHandler .Click, AddressOf mnu_Click
        End With

        '***Remove
        mnuRemove = New ToolStripMenuItem
        ' Remove is built whatever AllowRemove says and is only left out when the menu is filled,
        ' so changing the flag and rebuilding is enough to show it.
        With mnuRemove
            .Name = "mnuRemove"
            .Text = "Remove"
            .Image = My.Resources.delete5
            AddHandler .Click, AddressOf mnu_Click
        End With
    End Sub

#Region "CustomMenu"

    ''' <summary>
    ''' Builds the items that only the Custom branch places, including two levels of nested
    ''' drop-downs under Add Contour.
    ''' </summary>
    Private Sub ConstructCustomMenu()

        '***
        'Lookup GXT File
        mnuCustomLookupGXT = New ToolStripMenuItem
        With mnuCustomLookupGXT
            .Name = "mnuCustomLookupGXT"
            .Text = "Lookup Gain through GIMS GXT File"
            .Image = My.Resources.lookup_gxt
            AddHandler .Click, AddressOf mnu_Click
        End With

        '***
        'Add Boresite
        mnuCustomAddBore = New ToolStripMenuItem
        ' Add Boresight is a parent whose drop-down holds two choices: entry by latitude/longitude
        ' and capture on the map.
        With mnuCustomAddBore
            .Name = "mnuCustomAddBore"
            .Text = "Add Boresight"
            .Image = My.Resources.add_boresite
            AddHandler .Click, AddressOf mnu_Click
        End With
        'add boresite by latitude and longitude
        mnuCustomAddBoreLatLong = New ToolStripMenuItem
        With mnuCustomAddBoreLatLong
            .Name = "mnuCustomAddBoreLatLong"
            .Text = "By Latitude/Longitude"
            AddHandler .Click, AddressOf mnu_Click
        End With
        mnuCustomAddBore.DropDownItems.Add(mnuCustomAddBoreLatLong)
        'add boresite by capture
        mnuCustomAddBoreCapture = New ToolStripMenuItem
        With mnuCustomAddBoreCapture
            .Name = "mnuCustomAddBoreCapture"
            .Text = "Capture on Map"
            AddHandler .Click, AddressOf mnu_Click
        End With
        mnuCustomAddBore.DropDownItems.Add(mnuCustomAddBoreCapture)

        '***
        'Add Contour
        mnuCustomAddContour = New ToolStripMenuItem
        ' Add Contour gathers four ways to make a contour in its drop-down: import from file, by
        ' elevation, by ITU region and capture on map.
        With mnuCustomAddContour
            .Name = "mnuCustomAddContour"
            .Text = "Add Gain Contour"
            .Image = My.Resources.add_contour
            AddHandler .Click, AddressOf mnu_Click
        End With
        'add contour from file
        mnuCustomAddContourFromFile = New ToolStripMenuItem
        With mnuCustomAddContourFromFile
            .Name = "mnuCustomAddContourFromFile"
            .Text = "Import from File..."
            AddHandler .Click, AddressOf mnu_Click
        End With
        mnuCustomAddContour.DropDownItems.Add(mnuCustomAddContourFromFile)
        'Add contour by elevation
        mnuCustomAddContourElev = New ToolStripMenuItem
        With mnuCustomAddContourElev
            .Name = "mnuCustomAddContourElev"
            .Text = "By Elevation"
            AddHandler .Click, AddressOf mnu_Click
        End With
        mnuCustomAddContour.DropDownItems.Add(mnuCustomAddContourElev)
        'Add contour by ITU region

        mnuCustomAddContourITURegion = New ToolStripMenuItem
        ' By ITU Region is itself a parent, so the three region items are nested two levels under
        ' Add Contour.
        With mnuCustomAddContourITURegion
            .Name = "mnuCustomAddContourITURegion"
            .Text = "By ITU Region"
            AddHandler .Click, AddressOf mnu_Click
        End With
        mnuCustomAddContour.DropDownItems.Add(mnuCustomAddContourITURegion)
        ' Each region item keeps its own field and Name, so the three clicks can be told apart
        ' even though they share one handler.
        mnuCustomAddContourITURegion1 = New ToolStripMenuItem
        With mnuCustomAddContourITURegion1
            .Name = "mnuCustomAddContourITURegion1"
            .Text = "Region 1"
            AddHandler .Click, AddressOf mnu_Click
        End With
        mnuCustomAddContourITURegion.DropDownItems.Add(mnuCustomAddContourITURegion1)
        mnuCustomAddContourITURegion2 = New ToolStripMenuItem
        With mnuCustomAddContourITURegion2
            .Name = "mnuCustomAddContourITURegion2"
            .Text = "Region 2"
            AddHandler .Click, AddressOf mnu_Click
        End With
        mnuCustomAddContourITURegion.DropDownItems.Add(mnuCustomAddContourITURegion2)
        mnuCustomAddContourITURegion3 = New ToolStripMenuItem
        With mnuCustomAddContourITURegion3
            .Name = "mnuCustomAddContourITURegion3"
            .Text = "Region 3"
            AddHandler .Click, AddressOf mnu_Click
        End With
        mnuCustomAddContourITURegion.DropDownItems.Add(mnuCustomAddContourITURegion3)
        'Add contour by capture
        mnuCustomAddContourCapture = New ToolStripMenuItem
        With mnuCustomAddContourCapture
            .Name = "mnuCustomAddContourCapture"
            .Text = "Capture on Map"
            AddHandler .Click, AddressOf mnu_Click
        End With
        mnuCustomAddContour.DropDownItems.Add(mnuCustomAddContourCapture)
        '***
        'Add -3 dB Contour
        mnuCustomAddContourEllipse = New ToolStripMenuItem
        ' The ellipse capture is a top-level item, not a child of Add Contour, so the Custom
        ' branch places it on its own.
        With mnuCustomAddContourEllipse
            .Name = "mnuCustomAddContourEllipse"
            .Text = "Capture -3dB Ellipse"
            .Image = My.Resources.add_co_ellipse
            AddHandler .Click, AddressOf mnu_Click
        End With

        '***
        'Import GXT
        mnuCustomImportGXT = New ToolStripMenuItem
        With mnuCustomImportGXT
            .Name = "mnuCustomImportGXT"
            .Text = "Import GXT"
            .Image = My.Resources.document_gxt_import
            AddHandler .Click, AddressOf mnu_Click
        End With

        'Clear Custom Data
        mnuCustomClear = New ToolStripMenuItem
        With mnuCustomClear
            .Name = "mnuCustomClear"
            .Text = "Clear"
            .Image = My.Resources.clear
            AddHandler .Click, AddressOf mnu_Click
        End With

        'PasteCustomData
        mnuCustomPaste = New ToolStripMenuItem
        With mnuCustomPaste
            .Name = "mnuCustomPaste"
            .Text = "Paste"
            .Image = My.Resources.paste
            AddHandler .Click, AddressOf mnu_Click
        End With

        'Roll
        mnuCustomRoll = New ToolStripMenuItem
        ' Roll, Pitch and Yaw set Image to Nothing, so these three appear without an icon.
        With mnuCustomRoll
            .Name = "mnuCustomRoll"
            .Text = "Roll Satellite (pointing latitude)"
            .Image = Nothing
            AddHandler .Click, AddressOf mnu_Click
        End With

        'Pitch
        mnuCustomPitch = New ToolStripMenuItem
        With mnuCustomPitch
            .Name = "mnuCustomPitch"
            .Text = "Pitch Satellite (pointing longitude)"
            .Image = Nothing
            AddHandler .Click, AddressOf mnu_Click
        End With

        'Yaw
        mnuCustomYaw = New ToolStripMenuItem
        With mnuCustomYaw
            .Name = "mnuCustomYaw"
            .Text = "Yaw Satellite (pointing rotation)"
            .Image = Nothing
            AddHandler .Click, AddressOf mnu_Click
        End With
    End Sub
#End Region

#Region "GIMSMenu"

    ''' <summary>
    ''' Builds the two items that only the GIMS branch places.
    ''' </summary>
    Private Sub ConstructGIMSMenu()
        'GIMS Settings
        mnuGIMSSettings = New ToolStripMenuItem
        With mnuGIMSSettings
            .Name = "mnuGIMSSettings"
            .Text = "GIMS Settings"
            .Image = My.Resources.gims_options
            AddHandler .Click, AddressOf mnu_Click
        End With

        'Open GIMS
        mnuGIMSOpenGIMS = New ToolStripMenuItem
        With mnuGIMSOpenGIMS
            ' The Name "mnuGIMSCustomOpenGIMS" does not match the field name mnuGIMSOpenGIMS;
            ' lookups by Name have to use this string.
            .Name = "mnuGIMSCustomOpenGIMS"
            .Text = "Open In GIMS"
            .Image = My.Resources.gims_export
            AddHandler .Click, AddressOf mnu_Click
        End With
    End Sub
#End Region

#Region "SimpleMenu"

    ''' <summary>
    ''' Builds the one item that only the Simple branch places.
    ''' </summary>
    Private Sub ConstructSimpleMenu()
        'Simple settings
        mnuSimpleSettings = New ToolStripMenuItem
        With mnuSimpleSettings
            .Name = "mnuSimpleSettings"
            .Text = "Simple Settings"
            .Image = My.Resources.gears3
            AddHandler .Click, AddressOf mnu_Click
        End With
    End Sub
#End Region

#End Region

    '***TOOL BAR STUFF***
#Region "ToolStrip"

    ''' <summary>
    ''' Fills the tool bar in the same way ConstructMenu fills the menu, but with a separate set of
    ''' tool items; this matters because a tool strip item can belong to only one strip's Items at a
    ''' time.
    ''' </summary>
    Private Sub ConstructToolBar()
        ' As with the menu, all tool items are created only on the first call, and later calls
        ' just clear the strip and refill it by type.
        If objToolBar Is Nothing Then
            objToolBar = New ToolStrip
            ' The grip is hidden so the strip cannot be dragged by its handle.
            objToolBar.GripStyle = ToolStripGripStyle.Hidden

            ' The order is the same as in ConstructMenu: common items first, then the
            ' type-specific builders, all before the Select that places them.
            ConstructCommonToolBar()

            '-Customized options-
            'Custom
            ConstructCustomToolBar()
            'GIMS
            ConstructGIMSToolBar()
            'Simple
            ConstructSimpleToolBar()
        Else
            ' Only the top-level tool items are detached here; the objects held in the tool fields
            ' are kept and reused in the refill below.
            objToolBar.Items.Clear()
        End If

        '-Add items to menu-
        Select Case Me.type
            ' The Custom tool bar matches the Custom menu without Pitch, Roll and Yaw, so with
            ' both flags True it holds 20 entries.
            Case typContour.Custom
                'Undo/Redo
                If Me.AllowUndoRedo Then objToolBar.Items.Add(toolUndo)
                If Me.AllowUndoRedo Then objToolBar.Items.Add(toolRedo)
                If Me.AllowUndoRedo Then objToolBar.Items.Add(New ToolStripSeparator)

                'Type
                objToolBar.Items.Add(toolType)
                objToolBar.Items.Add(New ToolStripSeparator)

                'Custom lookup
                objToolBar.Items.Add(toolCustomLookupGXT)
                objToolBar.Items.Add(New ToolStripSeparator)

                'Add boresight
                objToolBar.Items.Add(toolCustomAddBore)


                'Add contour
                objToolBar.Items.Add(toolCustomAddContour)
                'add -3dB contour
                objToolBar.Items.Add(toolCustomAddContourEllipse)

                objToolBar.Items.Add(New ToolStripSeparator)

                'Clear
                objToolBar.Items.Add(toolCustomClear)

                'Paste
                objToolBar.Items.Add(toolCustomPaste)

                objToolBar.Items.Add(New ToolStripSeparator)

                'Import GXT
                objToolBar.Items.Add(toolCustomImportGXT)

                'Export GXT
                objToolBar.Items.Add(toolExportGXT)

                'Compare
                objToolBar.Items.Add(New ToolStripSeparator)
                objToolBar.Items.Add(toolCompare) 'compare

                'Remove
                If Me.AllowRemove Then objToolBar.Items.Add(New ToolStripSeparator)
                If Me.AllowRemove Then objToolBar.Items.Add(toolRemove)
            ' As in the menu, the GIMS tool bar shares toolImportToCustom with Simple and
            ' toolExportGXT with Custom and Simple.
            Case typContour.GIMS
                'Undo/Redo
                If Me.AllowUndoRedo Then objToolBar.Items.Add(toolUndo)
                If Me.AllowUndoRedo Then objToolBar.Items.Add(toolRedo)
                If Me.AllowUndoRedo Then objToolBar.Items.Add(New ToolStripSeparator)

                'Type
                objToolBar.Items.Add(toolType)
                objToolBar.Items.Add(New ToolStripSeparator)

                'GIMS Settings
                objToolBar.Items.Add(toolGIMSSettings)

                'Import GIMS to custom
                objToolBar.Items.Add(toolImportToCustom)
                objToolBar.Items.Add(New ToolStripSeparator)

                'Export GXT / Open GIMS
                objToolBar.Items.Add(toolExportGXT)
                ' Open GIMS follows Export GXT with no separator, the same grouping as the GIMS
                ' menu.
                objToolBar.Items.Add(toolGIMSOpenGIMS)

                'Compare
                objToolBar.Items.Add(New ToolStripSeparator)
                objToolBar.Items.Add(toolCompare)

                'Remove
                If Me.AllowRemove Then objToolBar.Items.Add(New ToolStripSeparator)
                If Me.AllowRemove Then objToolBar.Items.Add(toolRemove)
            ' With both flags False the No Data tool bar holds just the Type item.
            Case typContour.NoData
                'Undo/Redo
                If Me.AllowUndoRedo Then objToolBar.Items.Add(toolUndo)
                If Me.AllowUndoRedo Then objToolBar.Items.Add(toolRedo)
                If Me.AllowUndoRedo Then objToolBar.Items.Add(New ToolStripSeparator)

                'Type - only menu item for the grid because there are no other items
                objToolBar.Items.Add(toolType)

                'Remove
                If Me.AllowRemove Then objToolBar.Items.Add(New ToolStripSeparator)
                If Me.AllowRemove Then objToolBar.Items.Add(toolRemove)
            ' The Simple tool bar repeats the Simple menu layout one for one, separators included.
            Case typContour.Simple
                'Undo/Redo
                If Me.AllowUndoRedo Then objToolBar.Items.Add(toolUndo)
                If Me.AllowUndoRedo Then objToolBar.Items.Add(toolRedo)
                If Me.AllowUndoRedo Then objToolBar.Items.Add(New ToolStripSeparator)

                'Type
                objToolBar.Items.Add(toolType)
                objToolBar.Items.Add(New ToolStripSeparator)

                'Simple settings - uniform value
                objToolBar.Items.Add(toolSimpleSettings)

                'Import simple to custom
                objToolBar.Items.Add(toolImportToCustom)
                objToolBar.Items.Add(New ToolStripSeparator)

                'Export GXT
                objToolBar.Items.Add(toolExportGXT)
                ' This separator, like the one at the matching point in the menu, is what places
                ' Compare in its own group.
                objToolBar.Items.Add(New ToolStripSeparator)

                'Compare
                objToolBar.Items.Add(toolCompare) 'compare

                'Remove
                If Me.AllowRemove Then objToolBar.Items.Add(New ToolStripSeparator)
                If Me.AllowRemove Then objToolBar.Items.Add(toolRemove)
        End Select

        'Others
        Me.UpdateToolBarItems()
    End Sub

#End Region

End Class

End Namespace
