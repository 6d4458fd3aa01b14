''' <summary>
''' Form for performing an Uplink Coordination
''' </summary>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmCI_Uplink
    Inherits frmDock
    Implements frmDockInterface

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declared WithEvents so that handler methods elsewhere in this partial class can attach to
    ''' their events with Handles clauses; each field stays Nothing until the designer
    ''' initialization creates the item.
    ''' </summary>
    Friend WithEvents mnuWorstCaseESLocationTPCII As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWorstCaseESLocationTPC0I0I As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWorstCaseESLocationTPCNII As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWorstCaseESLocationTPC0N0I0I As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWorstCaseESLocationTPINI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWorstCaseESLocationTPI0N0I As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBestCaseESLocationTPI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBestCaseESLocationTPMarginI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBestCaseESLocationTPCII As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBestCaseESLocationTPC0I0I As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBestCaseESLocationTPCNII As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBestCaseESLocationTPC0N0I0I As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBestCaseESLocationTPINI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBestCaseESLocationTPI0N0I As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolSep6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolLockPowerPSD As System.Windows.Forms.ToolStripButton
    Friend WithEvents contextVictim As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuVictimReset As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents contextInterferer As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuInterfererReset As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolShow As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents mnuShowInput As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuShowResult As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuShowBeam As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuShowFreq As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolConstraints As System.Windows.Forms.ToolStripButton

    Private objInit As InitObject
    Private prevData As InputDataHolder

    ''' <summary>
    ''' InitializeComponent must run before any control field is used, because every WithEvents
    ''' field above is Nothing until it does; code added to this constructor belongs after the call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes sure the base form's disposal still runs even if disposing the
        ' component container throws.
        Try
            ' Managed components are released only on an explicit Dispose call, where disposing is
            ' True. From the finalizer, disposing is False and other managed objects may already
            ' be finalized, so they are left alone. The null check covers a form whose designer
            ' code never created the container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Runs on both the explicit and the finalizer path, so the base form always gets its
            ' own cleanup.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
