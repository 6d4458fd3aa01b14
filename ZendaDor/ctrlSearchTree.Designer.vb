<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrlSearchTree
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctrlSearchTree))
        Me.toolA = New System.Windows.Forms.ToolStrip()
        Me.toolUndo = New System.Windows.Forms.ToolStripButton()
        Me.toolRedo = New System.Windows.Forms.ToolStripButton()
        Me.toolASep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolApply = New System.Windows.Forms.ToolStripButton()
        Me.toolApplyAll = New System.Windows.Forms.ToolStripButton()
        Me.toolASep6 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolAdd = New System.Windows.Forms.ToolStripSplitButton()
        Me.toolAddSearch = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolAddFolder = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolEdit = New System.Windows.Forms.ToolStripButton()
        Me.toolRename = New System.Windows.Forms.ToolStripButton()
        Me.toolCopy = New System.Windows.Forms.ToolStripButton()
        Me.toolASep2 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolRemove = New System.Windows.Forms.ToolStripButton()
        Me.toolASep3 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolImport = New System.Windows.Forms.ToolStripButton()
        Me.toolExport = New System.Windows.Forms.ToolStripButton()
        Me.toolASep4 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolFavourite = New System.Windows.Forms.ToolStripButton()
        Me.toolUserGenerated = New System.Windows.Forms.ToolStripButton()
        Me.toolClearSearchedData = New System.Windows.Forms.ToolStripButton()
        Me.toolLoadFromFile = New System.Windows.Forms.ToolStripButton()
        Me.toolVersion = New System.Windows.Forms.ToolStripButton()
        Me.toolASep5 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolProperties = New System.Windows.Forms.ToolStripButton()
        Me.toolB = New System.Windows.Forms.ToolStrip()
        Me.toolLabelSearch = New System.Windows.Forms.ToolStripLabel()
        Me.toolFilter = New System.Windows.Forms.ToolStripComboBox()
        Me.toolFavourites = New System.Windows.Forms.ToolStripButton()
        Me.flowLayoutTop = New System.Windows.Forms.FlowLayoutPanel()
        Me.context = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuUndo = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRedo = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuApplySearch = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuApplySearchAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSep6 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuAdd = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAddSearch = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAddFolder = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRename = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSep2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuRemove = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSep3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuImport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSep4 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuFavourite = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSep5 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuProperties = New System.Windows.Forms.ToolStripMenuItem()
        Me.pnlUpdate = New System.Windows.Forms.Panel()
        Me.btnUpdate = New System.Windows.Forms.Button()
        Me.tree = New ZendaDor.ctrlTreeViewExtendedFilterable()
        Me.toolA.SuspendLayout
        Me.toolB.SuspendLayout
        Me.flowLayoutTop.SuspendLayout
        Me.context.SuspendLayout
        Me.pnlUpdate.SuspendLayout
        Me.SuspendLayout
        '
        'toolA
        '
        Me.toolA.Dock = System.Windows.Forms.DockStyle.None
        Me.toolA.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.toolA.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolUndo, Me.toolRedo, Me.toolASep1, Me.toolApply, Me.toolApplyAll, Me.toolASep6, Me.toolAdd, Me.toolEdit, Me.toolRename, Me.toolCopy, Me.toolASep2, Me.toolRemove, Me.toolASep3, Me.toolImport, Me.toolExport, Me.toolASep4, Me.toolFavourite, Me.toolUserGenerated, Me.toolClearSearchedData, Me.toolLoadFromFile, Me.toolVersion, Me.toolASep5, Me.toolProperties})
        Me.toolA.Location = New System.Drawing.Point(0, 0)
        Me.toolA.Name = "toolA"
        Me.toolA.Padding = New System.Windows.Forms.Padding(0, 0, 2, 0)
        Me.toolA.Size = New System.Drawing.Size(551, 32)
        Me.toolA.TabIndex = 0
        Me.toolA.Tag = ""
        '
        'toolUndo
        '
        Me.toolUndo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolUndo.Enabled = false
        Me.toolUndo.Image = My.Resources.Resources.undo1
        Me.toolUndo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolUndo.Name = "toolUndo"
        Me.toolUndo.Size = New System.Drawing.Size(28, 29)
        Me.toolUndo.Tag = "undo1"
        Me.toolUndo.Text = "Undo"
        '
        'toolRedo
        '
        Me.toolRedo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolRedo.Enabled = false
        Me.toolRedo.Image = My.Resources.Resources.redo1
        Me.toolRedo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolRedo.Name = "toolRedo"
        Me.toolRedo.Size = New System.Drawing.Size(28, 29)
        Me.toolRedo.Tag = "redo1"
        Me.toolRedo.Text = "Redo"
        '
        'toolASep1
        '
        Me.toolASep1.Name = "toolASep1"
        Me.toolASep1.Size = New System.Drawing.Size(6, 32)
        '
        'toolApply
        '
        Me.toolApply.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolApply.Image = My.Resources.Resources.search
        Me.toolApply.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolApply.Name = "toolApply"
        Me.toolApply.Size = New System.Drawing.Size(28, 29)
        Me.toolApply.Text = "Apply Search"
        '
        'toolApplyAll
        '
        Me.toolApplyAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolApplyAll.Image = My.Resources.Resources.search_all
        Me.toolApplyAll.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolApplyAll.Name = "toolApplyAll"
        Me.toolApplyAll.Size = New System.Drawing.Size(28, 29)
        Me.toolApplyAll.Text = "Apply Search to Children"
        '
        'toolASep6
        '
        Me.toolASep6.Name = "toolASep6"
        Me.toolASep6.Size = New System.Drawing.Size(6, 32)
        '
        'toolAdd
        '
        Me.toolAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolAdd.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolAddSearch, Me.toolAddFolder})
        Me.toolAdd.Image = My.Resources.Resources.add1
        Me.toolAdd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolAdd.Name = "toolAdd"
        Me.toolAdd.Size = New System.Drawing.Size(45, 29)
        Me.toolAdd.Tag = "COPY2"
        Me.toolAdd.Text = "Add"
        '
        'toolAddSearch
        '
        Me.toolAddSearch.Image = My.Resources.Resources.search_new
        Me.toolAddSearch.Name = "toolAddSearch"
        Me.toolAddSearch.Size = New System.Drawing.Size(148, 30)
        Me.toolAddSearch.Text = "Search"
        '
        'toolAddFolder
        '
        Me.toolAddFolder.Image = My.Resources.Resources.folder_new
        Me.toolAddFolder.Name = "toolAddFolder"
        Me.toolAddFolder.Size = New System.Drawing.Size(148, 30)
        Me.toolAddFolder.Text = "Folder"
        '
        'toolEdit
        '
        Me.toolEdit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolEdit.Enabled = false
        Me.toolEdit.Image = My.Resources.Resources.edit2
        Me.toolEdit.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolEdit.Name = "toolEdit"
        Me.toolEdit.Size = New System.Drawing.Size(28, 29)
        Me.toolEdit.Text = "Edit"
        '
        'toolRename
        '
        Me.toolRename.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolRename.Enabled = false
        Me.toolRename.Image = My.Resources.Resources.rename
        Me.toolRename.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolRename.Name = "toolRename"
        Me.toolRename.Size = New System.Drawing.Size(28, 29)
        Me.toolRename.Tag = "rename"
        Me.toolRename.Text = "Rename"
        '
        'toolCopy
        '
        Me.toolCopy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolCopy.Enabled = false
        Me.toolCopy.Image = My.Resources.Resources.copy
        Me.toolCopy.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolCopy.Name = "toolCopy"
        Me.toolCopy.Size = New System.Drawing.Size(28, 29)
        Me.toolCopy.Tag = "copy"
        Me.toolCopy.Text = "Copy"
        '
        'toolASep2
        '
        Me.toolASep2.Name = "toolASep2"
        Me.toolASep2.Size = New System.Drawing.Size(6, 32)
        '
        'toolRemove
        '
        Me.toolRemove.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolRemove.Enabled = false
        Me.toolRemove.Image = My.Resources.Resources.delete5
        Me.toolRemove.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolRemove.Name = "toolRemove"
        Me.toolRemove.Size = New System.Drawing.Size(28, 29)
        Me.toolRemove.Tag = "delete5"
        Me.toolRemove.Text = "Remove"
        '
        'toolASep3
        '
        Me.toolASep3.Name = "toolASep3"
        Me.toolASep3.Size = New System.Drawing.Size(6, 32)
        '
        'toolImport
        '
        Me.toolImport.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolImport.Image = My.Resources.Resources.search_import
        Me.toolImport.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolImport.Name = "toolImport"
        Me.toolImport.Size = New System.Drawing.Size(28, 29)
        Me.toolImport.Text = "Import"
        '
        'toolExport
        '
        Me.toolExport.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolExport.Image = My.Resources.Resources.search_export
        Me.toolExport.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolExport.Name = "toolExport"
        Me.toolExport.Size = New System.Drawing.Size(28, 29)
        Me.toolExport.Text = "Export"
        '
        'toolASep4
        '
        Me.toolASep4.Name = "toolASep4"
        Me.toolASep4.Size = New System.Drawing.Size(6, 32)
        '
        'toolFavourite
        '
        Me.toolFavourite.CheckOnClick = true
        Me.toolFavourite.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolFavourite.Enabled = false
        Me.toolFavourite.Image = My.Resources.Resources.search_add_favourite
        Me.toolFavourite.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolFavourite.Name = "toolFavourite"
        Me.toolFavourite.Size = New System.Drawing.Size(28, 29)
        Me.toolFavourite.Text = "Favourite"
        '
        'toolUserGenerated
        '
        Me.toolUserGenerated.CheckOnClick = true
        Me.toolUserGenerated.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolUserGenerated.Enabled = false
        Me.toolUserGenerated.Image = My.Resources.Resources.search_ug
        Me.toolUserGenerated.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolUserGenerated.Name = "toolUserGenerated"
        Me.toolUserGenerated.Size = New System.Drawing.Size(28, 29)
        Me.toolUserGenerated.Text = "User Generated"
        Me.toolUserGenerated.Visible = false
        '
        'toolClearSearchedData
        '
        Me.toolClearSearchedData.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolClearSearchedData.Image = My.Resources.Resources.clear
        Me.toolClearSearchedData.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolClearSearchedData.Name = "toolClearSearchedData"
        Me.toolClearSearchedData.Size = New System.Drawing.Size(28, 29)
        Me.toolClearSearchedData.Text = "Clear Last Run Time and Counter"
        '
        'toolLoadFromFile
        '
        Me.toolLoadFromFile.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolLoadFromFile.Image = My.Resources.Resources.tab_open
        Me.toolLoadFromFile.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolLoadFromFile.Name = "toolLoadFromFile"
        Me.toolLoadFromFile.Size = New System.Drawing.Size(28, 29)
        Me.toolLoadFromFile.Text = "Load From File"
        '
        'toolVersion
        '
        Me.toolVersion.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.toolVersion.Image = CType(resources.GetObject("toolVersion.Image"),System.Drawing.Image)
        Me.toolVersion.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolVersion.Name = "toolVersion"
        Me.toolVersion.Size = New System.Drawing.Size(74, 29)
        Me.toolVersion.Text = "Version"
        '
        'toolASep5
        '
        Me.toolASep5.Name = "toolASep5"
        Me.toolASep5.Size = New System.Drawing.Size(6, 32)
        '
        'toolProperties
        '
        Me.toolProperties.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolProperties.Image = My.Resources.Resources.properties
        Me.toolProperties.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolProperties.Name = "toolProperties"
        Me.toolProperties.Size = New System.Drawing.Size(28, 29)
        Me.toolProperties.Text = "Properties"
        '
        'toolB
        '
        Me.toolB.Dock = System.Windows.Forms.DockStyle.None
        Me.toolB.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.toolB.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolLabelSearch, Me.toolFilter, Me.toolFavourites})
        Me.toolB.Location = New System.Drawing.Point(0, 32)
        Me.toolB.Name = "toolB"
        Me.toolB.Padding = New System.Windows.Forms.Padding(0, 0, 2, 0)
        Me.toolB.Size = New System.Drawing.Size(604, 33)
        Me.toolB.TabIndex = 1
        '
        'toolLabelSearch
        '
        Me.toolLabelSearch.Image = My.Resources.Resources.search
        Me.toolLabelSearch.Name = "toolLabelSearch"
        Me.toolLabelSearch.Size = New System.Drawing.Size(92, 30)
        Me.toolLabelSearch.Text = "Search:"
        '
        'toolFilter
        '
        Me.toolFilter.Name = "toolFilter"
        Me.toolFilter.Overflow = System.Windows.Forms.ToolStripItemOverflow.Never
        Me.toolFilter.Size = New System.Drawing.Size(298, 33)
        '
        'toolFavourites
        '
        Me.toolFavourites.CheckOnClick = true
        Me.toolFavourites.Image = My.Resources.Resources.search_favourite
        Me.toolFavourites.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolFavourites.Name = "toolFavourites"
        Me.toolFavourites.Size = New System.Drawing.Size(162, 30)
        Me.toolFavourites.Text = "Favourites Only"
        '
        'flowLayoutTop
        '
        Me.flowLayoutTop.AutoSize = true
        Me.flowLayoutTop.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.flowLayoutTop.Controls.Add(Me.toolA)
        Me.flowLayoutTop.Controls.Add(Me.toolB)
        Me.flowLayoutTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.flowLayoutTop.Location = New System.Drawing.Point(0, 0)
        Me.flowLayoutTop.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.flowLayoutTop.Name = "flowLayoutTop"
        Me.flowLayoutTop.Size = New System.Drawing.Size(1118, 65)
        Me.flowLayoutTop.TabIndex = 0
        '
        'context
        '
        Me.context.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuUndo, Me.mnuRedo, Me.mnuSep1, Me.mnuApplySearch, Me.mnuApplySearchAll, Me.mnuSep6, Me.mnuAdd, Me.mnuEdit, Me.mnuRename, Me.mnuCopy, Me.mnuSep2, Me.mnuRemove, Me.mnuSep3, Me.mnuImport, Me.mnuExport, Me.mnuSep4, Me.mnuFavourite, Me.mnuSep5, Me.mnuProperties})
        Me.context.Name = "context"
        Me.context.Size = New System.Drawing.Size(289, 430)
        '
        'mnuUndo
        '
        Me.mnuUndo.Image = My.Resources.Resources.undo1
        Me.mnuUndo.Name = "mnuUndo"
        Me.mnuUndo.Size = New System.Drawing.Size(288, 30)
        Me.mnuUndo.Text = "Undo"
        '
        'mnuRedo
        '
        Me.mnuRedo.Image = My.Resources.Resources.redo1
        Me.mnuRedo.Name = "mnuRedo"
        Me.mnuRedo.Size = New System.Drawing.Size(288, 30)
        Me.mnuRedo.Text = "Redo"
        '
        'mnuSep1
        '
        Me.mnuSep1.Name = "mnuSep1"
        Me.mnuSep1.Size = New System.Drawing.Size(285, 6)
        '
        'mnuApplySearch
        '
        Me.mnuApplySearch.Image = My.Resources.Resources.search
        Me.mnuApplySearch.Name = "mnuApplySearch"
        Me.mnuApplySearch.Size = New System.Drawing.Size(288, 30)
        Me.mnuApplySearch.Text = "Apply Search"
        '
        'mnuApplySearchAll
        '
        Me.mnuApplySearchAll.Image = My.Resources.Resources.search_all
        Me.mnuApplySearchAll.Name = "mnuApplySearchAll"
        Me.mnuApplySearchAll.Size = New System.Drawing.Size(288, 30)
        Me.mnuApplySearchAll.Text = "Apply Search to Children"
        '
        'mnuSep6
        '
        Me.mnuSep6.Name = "mnuSep6"
        Me.mnuSep6.Size = New System.Drawing.Size(285, 6)
        '
        'mnuAdd
        '
        Me.mnuAdd.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAddSearch, Me.mnuAddFolder})
        Me.mnuAdd.Image = My.Resources.Resources.add1
        Me.mnuAdd.Name = "mnuAdd"
        Me.mnuAdd.Size = New System.Drawing.Size(288, 30)
        Me.mnuAdd.Text = "Add"
        '
        'mnuAddSearch
        '
        Me.mnuAddSearch.Image = My.Resources.Resources.search_new
        Me.mnuAddSearch.Name = "mnuAddSearch"
        Me.mnuAddSearch.Size = New System.Drawing.Size(148, 30)
        Me.mnuAddSearch.Text = "Search"
        '
        'mnuAddFolder
        '
        Me.mnuAddFolder.Image = My.Resources.Resources.folder_new
        Me.mnuAddFolder.Name = "mnuAddFolder"
        Me.mnuAddFolder.Size = New System.Drawing.Size(148, 30)
        Me.mnuAddFolder.Text = "Folder"
        '
        'mnuEdit
        '
        Me.mnuEdit.Image = My.Resources.Resources.edit2
        Me.mnuEdit.Name = "mnuEdit"
        Me.mnuEdit.Size = New System.Drawing.Size(288, 30)
        Me.mnuEdit.Text = "Edit"
        '
        'mnuRename
        '
        Me.mnuRename.Image = My.Resources.Resources.rename
        Me.mnuRename.Name = "mnuRename"
        Me.mnuRename.Size = New System.Drawing.Size(288, 30)
        Me.mnuRename.Text = "Rename"
        '
        'mnuCopy
        '
        Me.mnuCopy.Image = My.Resources.Resources.copy
        Me.mnuCopy.Name = "mnuCopy"
        Me.mnuCopy.Size = New System.Drawing.Size(288, 30)
        Me.mnuCopy.Text = "Copy"
        '
        'mnuSep2
        '
        Me.mnuSep2.Name = "mnuSep2"
        Me.mnuSep2.Size = New System.Drawing.Size(285, 6)
        '
        'mnuRemove
        '
        Me.mnuRemove.Image = My.Resources.Resources.delete5
        Me.mnuRemove.Name = "mnuRemove"
        Me.mnuRemove.Size = New System.Drawing.Size(288, 30)
        Me.mnuRemove.Text = "Remove"
        '
        'mnuSep3
        '
        Me.mnuSep3.Name = "mnuSep3"
        Me.mnuSep3.Size = New System.Drawing.Size(285, 6)
        '
        'mnuImport
        '
        Me.mnuImport.Image = My.Resources.Resources.search_import
        Me.mnuImport.Name = "mnuImport"
        Me.mnuImport.Size = New System.Drawing.Size(288, 30)
        Me.mnuImport.Text = "Import Searches"
        '
        'mnuExport
        '
        Me.mnuExport.Image = My.Resources.Resources.search_export
        Me.mnuExport.Name = "mnuExport"
        Me.mnuExport.Size = New System.Drawing.Size(288, 30)
        Me.mnuExport.Text = "Export Searches"
        '
        'mnuSep4
        '
        Me.mnuSep4.Name = "mnuSep4"
        Me.mnuSep4.Size = New System.Drawing.Size(285, 6)
        '
        'mnuFavourite
        '
        Me.mnuFavourite.Image = My.Resources.Resources.search_add_favourite
        Me.mnuFavourite.Name = "mnuFavourite"
        Me.mnuFavourite.Size = New System.Drawing.Size(288, 30)
        Me.mnuFavourite.Text = "Favourite"
        '
        'mnuSep5
        '
        Me.mnuSep5.Name = "mnuSep5"
        Me.mnuSep5.Size = New System.Drawing.Size(285, 6)
        '
        'mnuProperties
        '
        Me.mnuProperties.Image = My.Resources.Resources.properties
        Me.mnuProperties.Name = "mnuProperties"
        Me.mnuProperties.Size = New System.Drawing.Size(288, 30)
        Me.mnuProperties.Text = "Properties"
        '
        'pnlUpdate
        '
        Me.pnlUpdate.BackColor = System.Drawing.Color.FromArgb(CType(CType(255,Byte),Integer), CType(CType(255,Byte),Integer), CType(CType(192,Byte),Integer))
        Me.pnlUpdate.Controls.Add(Me.btnUpdate)
        Me.pnlUpdate.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlUpdate.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.pnlUpdate.Location = New System.Drawing.Point(0, 65)
        Me.pnlUpdate.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.pnlUpdate.Name = "pnlUpdate"
        Me.pnlUpdate.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.pnlUpdate.Size = New System.Drawing.Size(1118, 46)
        Me.pnlUpdate.TabIndex = 4
        Me.pnlUpdate.Visible = false
        '
        'btnUpdate
        '
        Me.btnUpdate.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnUpdate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnUpdate.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.btnUpdate.Location = New System.Drawing.Point(4, 5)
        Me.btnUpdate.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New System.Drawing.Size(1110, 36)
        Me.btnUpdate.TabIndex = 1
        Me.btnUpdate.Text = "A newer version of the search tree is available. Please update by clicking here."
        Me.btnUpdate.UseVisualStyleBackColor = true
        '
        'tree
        '
        Me.tree._data = Nothing
        Me.tree.AllowDrop = true
        Me.tree.ClosedFolderImage = "CFOLDER"
        Me.tree.Data = Nothing
        Me.tree.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tree.DragAcrossTreeview = false
        Me.tree.HideSelection = false
        Me.tree.LabelEdit = true
        Me.tree.Location = New System.Drawing.Point(0, 111)
        Me.tree.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.tree.Name = "tree"
        Me.tree.OpenFolderImage = "OFOLDER"
        Me.tree.ShowTransparentCursorImage = true
        Me.tree.Size = New System.Drawing.Size(1118, 600)
        Me.tree.TabIndex = 5
        '
        'ctrlSearchTree
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9!, 20!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.tree)
        Me.Controls.Add(Me.pnlUpdate)
        Me.Controls.Add(Me.flowLayoutTop)
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "ctrlSearchTree"
        Me.Size = New System.Drawing.Size(1118, 711)
        Me.toolA.ResumeLayout(false)
        Me.toolA.PerformLayout
        Me.toolB.ResumeLayout(false)
        Me.toolB.PerformLayout
        Me.flowLayoutTop.ResumeLayout(false)
        Me.flowLayoutTop.PerformLayout
        Me.context.ResumeLayout(false)
        Me.pnlUpdate.ResumeLayout(false)
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
    Friend WithEvents toolA As System.Windows.Forms.ToolStrip
    Friend WithEvents toolAdd As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents toolAddSearch As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolAddFolder As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolEdit As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolRename As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolRemove As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolCopy As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolASep3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolImport As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolExport As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolASep4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolFavourite As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolUserGenerated As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolB As System.Windows.Forms.ToolStrip
    Friend WithEvents toolLabelSearch As System.Windows.Forms.ToolStripLabel
    Friend WithEvents toolFilter As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents toolUndo As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolRedo As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolASep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents flowLayoutTop As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents context As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuUndo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRedo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuAdd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAddSearch As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAddFolder As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRename As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRemove As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSep2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuImport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSep3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFavourite As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolASep2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuSep4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolFavourites As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolProperties As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuSep5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuProperties As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolClearSearchedData As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolASep5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolLoadFromFile As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuApplySearch As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSep6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolApply As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolApplyAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolASep6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuApplySearchAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolVersion As System.Windows.Forms.ToolStripButton
    Friend WithEvents pnlUpdate As System.Windows.Forms.Panel
    Friend WithEvents tree As ctrlTreeViewExtendedFilterable
    Friend WithEvents btnUpdate As System.Windows.Forms.Button

End Class
