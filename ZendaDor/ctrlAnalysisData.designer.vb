<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrlAnalysisData
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctrlAnalysisData))
        Me.splitMain = New System.Windows.Forms.SplitContainer()
        Me.tree = New ZendaDor.ctrlTreeViewExtended()
        Me.flowLayoutTop = New System.Windows.Forms.FlowLayoutPanel()
        Me.toolUndoRedo = New System.Windows.Forms.ToolStrip()
        Me.toolUndo = New System.Windows.Forms.ToolStripButton()
        Me.toolRedo = New System.Windows.Forms.ToolStripButton()
        Me.toolSep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolAdd = New System.Windows.Forms.ToolStripButton()
        Me.toolNotice = New System.Windows.Forms.ToolStrip()
        Me.toolNoticeAddBeam = New System.Windows.Forms.ToolStripButton()
        Me.toolNoticeRemove = New System.Windows.Forms.ToolStripButton()
        Me.toolNoticeSep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolNoticeBeamReset = New System.Windows.Forms.ToolStripSplitButton()
        Me.mnuNoticeGIMSREFDB = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuNoticeGIMSDB = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolGroup = New System.Windows.Forms.ToolStrip()
        Me.toolGroupAddEmission = New System.Windows.Forms.ToolStripButton()
        Me.toolGroupAddES = New System.Windows.Forms.ToolStripButton()
        Me.toolGroupRemove = New System.Windows.Forms.ToolStripButton()
        Me.toolBeam = New System.Windows.Forms.ToolStrip()
        Me.toolBeamAddGroup = New System.Windows.Forms.ToolStripButton()
        Me.toolBeamRemove = New System.Windows.Forms.ToolStripButton()
        Me.toolBeamSep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolBeamReset = New System.Windows.Forms.ToolStripSplitButton()
        Me.mnuBeamImportGIMSREFDB = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBeamImportGIMSDB = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolEmission = New System.Windows.Forms.ToolStrip()
        Me.toolEmissionLockPowerPSD = New System.Windows.Forms.ToolStripButton()
        Me.toolEmissionSep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolEmissionRemove = New System.Windows.Forms.ToolStripButton()
        Me.toolEarthStation = New System.Windows.Forms.ToolStrip()
        Me.toolESRemove = New System.Windows.Forms.ToolStripButton()
        Me.toolFrequencies = New System.Windows.Forms.ToolStrip()
        Me.toolFreqClear = New System.Windows.Forms.ToolStripButton()
        Me.il = New System.Windows.Forms.ImageList(Me.components)
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitMain.Panel1.SuspendLayout()
        Me.splitMain.SuspendLayout()
        Me.flowLayoutTop.SuspendLayout()
        Me.toolUndoRedo.SuspendLayout()
        Me.toolNotice.SuspendLayout()
        Me.toolGroup.SuspendLayout()
        Me.toolBeam.SuspendLayout()
        Me.toolEmission.SuspendLayout()
        Me.toolEarthStation.SuspendLayout()
        Me.toolFrequencies.SuspendLayout()
        Me.SuspendLayout()
        '
        'splitMain
        '
        Me.splitMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitMain.Location = New System.Drawing.Point(0, 0)
        Me.splitMain.Name = "splitMain"
        '
        'splitMain.Panel1
        '
        Me.splitMain.Panel1.Controls.Add(Me.tree)
        Me.splitMain.Panel1.Controls.Add(Me.flowLayoutTop)
        Me.splitMain.Size = New System.Drawing.Size(606, 508)
        Me.splitMain.SplitterDistance = 282
        Me.splitMain.TabIndex = 0
        '
        'tree
        '
        Me.tree.ClosedFolderImage = "CFOLDER"
        Me.tree.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tree.DragAcrossTreeview = False
        Me.tree.HideSelection = False
        Me.tree.Location = New System.Drawing.Point(0, 25)
        Me.tree.Name = "tree"
        Me.tree.OpenFolderImage = "OFOLDER"
        Me.tree.ShowTransparentCursorImage = True
        Me.tree.Size = New System.Drawing.Size(282, 483)
        Me.tree.TabIndex = 8
        '
        'flowLayoutTop
        '
        Me.flowLayoutTop.AutoSize = True
        Me.flowLayoutTop.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.flowLayoutTop.Controls.Add(Me.toolUndoRedo)
        Me.flowLayoutTop.Controls.Add(Me.toolNotice)
        Me.flowLayoutTop.Controls.Add(Me.toolGroup)
        Me.flowLayoutTop.Controls.Add(Me.toolBeam)
        Me.flowLayoutTop.Controls.Add(Me.toolEmission)
        Me.flowLayoutTop.Controls.Add(Me.toolEarthStation)
        Me.flowLayoutTop.Controls.Add(Me.toolFrequencies)
        Me.flowLayoutTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.flowLayoutTop.Location = New System.Drawing.Point(0, 0)
        Me.flowLayoutTop.Name = "flowLayoutTop"
        Me.flowLayoutTop.Size = New System.Drawing.Size(282, 25)
        Me.flowLayoutTop.TabIndex = 0
        '
        'toolUndoRedo
        '
        Me.toolUndoRedo.Dock = System.Windows.Forms.DockStyle.None
        Me.toolUndoRedo.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.toolUndoRedo.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolUndo, Me.toolRedo, Me.toolSep1, Me.toolAdd})
        Me.toolUndoRedo.Location = New System.Drawing.Point(0, 0)
        Me.toolUndoRedo.Name = "toolUndoRedo"
        Me.toolUndoRedo.Size = New System.Drawing.Size(78, 25)
        Me.toolUndoRedo.TabIndex = 1
        Me.toolUndoRedo.Text = "ToolStrip1"
        '
        'toolUndo
        '
        Me.toolUndo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolUndo.Image = Global.ZendaDor.My.Resources.Resources.undo1
        Me.toolUndo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolUndo.Name = "toolUndo"
        Me.toolUndo.Size = New System.Drawing.Size(23, 22)
        Me.toolUndo.Text = "Undo"
        '
        'toolRedo
        '
        Me.toolRedo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolRedo.Image = Global.ZendaDor.My.Resources.Resources.redo1
        Me.toolRedo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolRedo.Name = "toolRedo"
        Me.toolRedo.Size = New System.Drawing.Size(23, 22)
        Me.toolRedo.Text = "Redo"
        '
        'toolSep1
        '
        Me.toolSep1.Name = "toolSep1"
        Me.toolSep1.Size = New System.Drawing.Size(6, 25)
        '
        'toolAdd
        '
        Me.toolAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolAdd.Image = Global.ZendaDor.My.Resources.Resources.sat_add
        Me.toolAdd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolAdd.Name = "toolAdd"
        Me.toolAdd.Size = New System.Drawing.Size(23, 22)
        Me.toolAdd.Text = "Add Notice"
        '
        'toolNotice
        '
        Me.toolNotice.Dock = System.Windows.Forms.DockStyle.None
        Me.toolNotice.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.toolNotice.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolNoticeAddBeam, Me.toolNoticeRemove, Me.toolNoticeSep1, Me.toolNoticeBeamReset})
        Me.toolNotice.Location = New System.Drawing.Point(78, 0)
        Me.toolNotice.Name = "toolNotice"
        Me.toolNotice.Size = New System.Drawing.Size(118, 25)
        Me.toolNotice.TabIndex = 2
        Me.toolNotice.Text = "ToolStrip1"
        Me.toolNotice.Visible = False
        '
        'toolNoticeAddBeam
        '
        Me.toolNoticeAddBeam.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolNoticeAddBeam.Image = Global.ZendaDor.My.Resources.Resources.beam_updown_add
        Me.toolNoticeAddBeam.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolNoticeAddBeam.Name = "toolNoticeAddBeam"
        Me.toolNoticeAddBeam.Size = New System.Drawing.Size(23, 22)
        Me.toolNoticeAddBeam.Text = "Add Beam"
        '
        'toolNoticeRemove
        '
        Me.toolNoticeRemove.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolNoticeRemove.Image = Global.ZendaDor.My.Resources.Resources.delete5
        Me.toolNoticeRemove.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolNoticeRemove.Name = "toolNoticeRemove"
        Me.toolNoticeRemove.Size = New System.Drawing.Size(23, 22)
        Me.toolNoticeRemove.Text = "Remove Notice"
        '
        'toolNoticeSep1
        '
        Me.toolNoticeSep1.Name = "toolNoticeSep1"
        Me.toolNoticeSep1.Size = New System.Drawing.Size(6, 25)
        '
        'toolNoticeBeamReset
        '
        Me.toolNoticeBeamReset.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolNoticeBeamReset.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuNoticeGIMSREFDB, Me.mnuNoticeGIMSDB})
        Me.toolNoticeBeamReset.Image = Global.ZendaDor.My.Resources.Resources.gims_import
        Me.toolNoticeBeamReset.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolNoticeBeamReset.Name = "toolNoticeBeamReset"
        Me.toolNoticeBeamReset.Size = New System.Drawing.Size(32, 22)
        Me.toolNoticeBeamReset.Text = "Import Notice Beam Coverage Data from GIMS"
        '
        'mnuNoticeGIMSREFDB
        '
        Me.mnuNoticeGIMSREFDB.Name = "mnuNoticeGIMSREFDB"
        Me.mnuNoticeGIMSREFDB.Size = New System.Drawing.Size(207, 22)
        Me.mnuNoticeGIMSREFDB.Text = "Import from GIMS REFDB"
        '
        'mnuNoticeGIMSDB
        '
        Me.mnuNoticeGIMSDB.Name = "mnuNoticeGIMSDB"
        Me.mnuNoticeGIMSDB.Size = New System.Drawing.Size(207, 22)
        Me.mnuNoticeGIMSDB.Text = "Import from GIMS DB"
        '
        'toolGroup
        '
        Me.toolGroup.Dock = System.Windows.Forms.DockStyle.None
        Me.toolGroup.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.toolGroup.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolGroupAddEmission, Me.toolGroupAddES, Me.toolGroupRemove})
        Me.toolGroup.Location = New System.Drawing.Point(78, 0)
        Me.toolGroup.Name = "toolGroup"
        Me.toolGroup.Size = New System.Drawing.Size(103, 25)
        Me.toolGroup.TabIndex = 4
        Me.toolGroup.Text = "Group"
        Me.toolGroup.Visible = False
        '
        'toolGroupAddEmission
        '
        Me.toolGroupAddEmission.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolGroupAddEmission.Image = Global.ZendaDor.My.Resources.Resources.emission_add
        Me.toolGroupAddEmission.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolGroupAddEmission.Name = "toolGroupAddEmission"
        Me.toolGroupAddEmission.Size = New System.Drawing.Size(23, 22)
        Me.toolGroupAddEmission.Text = "Add Emission"
        '
        'toolGroupAddES
        '
        Me.toolGroupAddES.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolGroupAddES.Image = Global.ZendaDor.My.Resources.Resources.es_antenna_add
        Me.toolGroupAddES.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolGroupAddES.Name = "toolGroupAddES"
        Me.toolGroupAddES.Size = New System.Drawing.Size(23, 22)
        Me.toolGroupAddES.Text = "Add Earth Station"
        '
        'toolGroupRemove
        '
        Me.toolGroupRemove.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolGroupRemove.Image = Global.ZendaDor.My.Resources.Resources.delete5
        Me.toolGroupRemove.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolGroupRemove.Name = "toolGroupRemove"
        Me.toolGroupRemove.Size = New System.Drawing.Size(23, 22)
        Me.toolGroupRemove.Text = "Remove Group"
        '
        'toolBeam
        '
        Me.toolBeam.Dock = System.Windows.Forms.DockStyle.None
        Me.toolBeam.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.toolBeam.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolBeamAddGroup, Me.toolBeamRemove, Me.toolBeamSep1, Me.toolBeamReset})
        Me.toolBeam.Location = New System.Drawing.Point(78, 0)
        Me.toolBeam.Name = "toolBeam"
        Me.toolBeam.Size = New System.Drawing.Size(118, 25)
        Me.toolBeam.TabIndex = 3
        Me.toolBeam.Text = "ToolStrip1"
        Me.toolBeam.Visible = False
        '
        'toolBeamAddGroup
        '
        Me.toolBeamAddGroup.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolBeamAddGroup.Image = Global.ZendaDor.My.Resources.Resources.group_add
        Me.toolBeamAddGroup.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolBeamAddGroup.Name = "toolBeamAddGroup"
        Me.toolBeamAddGroup.Size = New System.Drawing.Size(23, 22)
        Me.toolBeamAddGroup.Text = "Add Group"
        '
        'toolBeamRemove
        '
        Me.toolBeamRemove.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolBeamRemove.Image = Global.ZendaDor.My.Resources.Resources.delete5
        Me.toolBeamRemove.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolBeamRemove.Name = "toolBeamRemove"
        Me.toolBeamRemove.Size = New System.Drawing.Size(23, 22)
        Me.toolBeamRemove.Text = "Remove Beam"
        '
        'toolBeamSep1
        '
        Me.toolBeamSep1.Name = "toolBeamSep1"
        Me.toolBeamSep1.Size = New System.Drawing.Size(6, 25)
        '
        'toolBeamReset
        '
        Me.toolBeamReset.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolBeamReset.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuBeamImportGIMSREFDB, Me.mnuBeamImportGIMSDB})
        Me.toolBeamReset.Image = Global.ZendaDor.My.Resources.Resources.gims_import
        Me.toolBeamReset.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolBeamReset.Name = "toolBeamReset"
        Me.toolBeamReset.Size = New System.Drawing.Size(32, 22)
        Me.toolBeamReset.Text = "Import Beam Coverage Data from GIMS"
        '
        'mnuBeamImportGIMSREFDB
        '
        Me.mnuBeamImportGIMSREFDB.Name = "mnuBeamImportGIMSREFDB"
        Me.mnuBeamImportGIMSREFDB.Size = New System.Drawing.Size(207, 22)
        Me.mnuBeamImportGIMSREFDB.Text = "Import from GIMS REFDB"
        '
        'mnuBeamImportGIMSDB
        '
        Me.mnuBeamImportGIMSDB.Name = "mnuBeamImportGIMSDB"
        Me.mnuBeamImportGIMSDB.Size = New System.Drawing.Size(207, 22)
        Me.mnuBeamImportGIMSDB.Text = "Import from GIMS DB"
        '
        'toolEmission
        '
        Me.toolEmission.Dock = System.Windows.Forms.DockStyle.None
        Me.toolEmission.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.toolEmission.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolEmissionLockPowerPSD, Me.toolEmissionSep1, Me.toolEmissionRemove})
        Me.toolEmission.Location = New System.Drawing.Point(78, 0)
        Me.toolEmission.Name = "toolEmission"
        Me.toolEmission.Size = New System.Drawing.Size(191, 25)
        Me.toolEmission.TabIndex = 5
        Me.toolEmission.Text = "ToolStrip1"
        Me.toolEmission.Visible = False
        '
        'toolEmissionLockPowerPSD
        '
        Me.toolEmissionLockPowerPSD.Checked = True
        Me.toolEmissionLockPowerPSD.CheckOnClick = True
        Me.toolEmissionLockPowerPSD.CheckState = System.Windows.Forms.CheckState.Checked
        Me.toolEmissionLockPowerPSD.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.toolEmissionLockPowerPSD.Image = CType(resources.GetObject("toolEmissionLockPowerPSD.Image"), System.Drawing.Image)
        Me.toolEmissionLockPowerPSD.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolEmissionLockPowerPSD.Name = "toolEmissionLockPowerPSD"
        Me.toolEmissionLockPowerPSD.Size = New System.Drawing.Size(128, 22)
        Me.toolEmissionLockPowerPSD.Text = "Lock Power/PSD Ratio"
        '
        'toolEmissionSep1
        '
        Me.toolEmissionSep1.Name = "toolEmissionSep1"
        Me.toolEmissionSep1.Size = New System.Drawing.Size(6, 25)
        '
        'toolEmissionRemove
        '
        Me.toolEmissionRemove.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolEmissionRemove.Image = Global.ZendaDor.My.Resources.Resources.delete5
        Me.toolEmissionRemove.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolEmissionRemove.Name = "toolEmissionRemove"
        Me.toolEmissionRemove.Size = New System.Drawing.Size(23, 22)
        Me.toolEmissionRemove.Text = "Remove Emission"
        '
        'toolEarthStation
        '
        Me.toolEarthStation.Dock = System.Windows.Forms.DockStyle.None
        Me.toolEarthStation.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.toolEarthStation.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolESRemove})
        Me.toolEarthStation.Location = New System.Drawing.Point(78, 0)
        Me.toolEarthStation.Name = "toolEarthStation"
        Me.toolEarthStation.Size = New System.Drawing.Size(57, 25)
        Me.toolEarthStation.TabIndex = 6
        Me.toolEarthStation.Text = "ToolStrip1"
        Me.toolEarthStation.Visible = False
        '
        'toolESRemove
        '
        Me.toolESRemove.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolESRemove.Image = Global.ZendaDor.My.Resources.Resources.delete5
        Me.toolESRemove.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolESRemove.Name = "toolESRemove"
        Me.toolESRemove.Size = New System.Drawing.Size(23, 22)
        Me.toolESRemove.Text = "Remove Earth Station"
        '
        'toolFrequencies
        '
        Me.toolFrequencies.Dock = System.Windows.Forms.DockStyle.None
        Me.toolFrequencies.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.toolFrequencies.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolFreqClear})
        Me.toolFrequencies.Location = New System.Drawing.Point(78, 0)
        Me.toolFrequencies.Name = "toolFrequencies"
        Me.toolFrequencies.Size = New System.Drawing.Size(57, 25)
        Me.toolFrequencies.TabIndex = 7
        Me.toolFrequencies.Text = "ToolStrip1"
        Me.toolFrequencies.Visible = False
        '
        'toolFreqClear
        '
        Me.toolFreqClear.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolFreqClear.Image = Global.ZendaDor.My.Resources.Resources.clear
        Me.toolFreqClear.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolFreqClear.Name = "toolFreqClear"
        Me.toolFreqClear.Size = New System.Drawing.Size(23, 22)
        Me.toolFreqClear.Text = "Clear Frequencies"
        '
        'il
        '
        Me.il.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.il.ImageSize = New System.Drawing.Size(16, 16)
        Me.il.TransparentColor = System.Drawing.Color.Transparent
        '
        'ctrlAnalysisData
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.splitMain)
        Me.Name = "ctrlAnalysisData"
        Me.Size = New System.Drawing.Size(606, 508)
        Me.splitMain.Panel1.ResumeLayout(False)
        Me.splitMain.Panel1.PerformLayout()
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitMain.ResumeLayout(False)
        Me.flowLayoutTop.ResumeLayout(False)
        Me.flowLayoutTop.PerformLayout()
        Me.toolUndoRedo.ResumeLayout(False)
        Me.toolUndoRedo.PerformLayout()
        Me.toolNotice.ResumeLayout(False)
        Me.toolNotice.PerformLayout()
        Me.toolGroup.ResumeLayout(False)
        Me.toolGroup.PerformLayout()
        Me.toolBeam.ResumeLayout(False)
        Me.toolBeam.PerformLayout()
        Me.toolEmission.ResumeLayout(False)
        Me.toolEmission.PerformLayout()
        Me.toolEarthStation.ResumeLayout(False)
        Me.toolEarthStation.PerformLayout()
        Me.toolFrequencies.ResumeLayout(False)
        Me.toolFrequencies.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents splitMain As System.Windows.Forms.SplitContainer
    Friend WithEvents tree As ctrlTreeViewExtended
    Friend WithEvents flowLayoutTop As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents toolUndoRedo As System.Windows.Forms.ToolStrip
    Friend WithEvents toolUndo As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolRedo As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolNotice As System.Windows.Forms.ToolStrip
    Friend WithEvents toolNoticeAddBeam As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolNoticeRemove As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolBeam As System.Windows.Forms.ToolStrip
    Friend WithEvents toolBeamAddGroup As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolBeamRemove As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolGroup As System.Windows.Forms.ToolStrip
    Friend WithEvents toolGroupRemove As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolGroupAddEmission As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolGroupAddES As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolEmission As System.Windows.Forms.ToolStrip
    Friend WithEvents toolEmissionRemove As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolEarthStation As System.Windows.Forms.ToolStrip
    Friend WithEvents toolESRemove As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolAdd As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolFrequencies As System.Windows.Forms.ToolStrip
    Friend WithEvents toolFreqClear As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolNoticeSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolBeamSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolBeamReset As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents mnuBeamImportGIMSREFDB As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBeamImportGIMSDB As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolNoticeBeamReset As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents mnuNoticeGIMSREFDB As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNoticeGIMSDB As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents il As System.Windows.Forms.ImageList
    Friend WithEvents toolEmissionLockPowerPSD As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolEmissionSep1 As System.Windows.Forms.ToolStripSeparator

End Class
