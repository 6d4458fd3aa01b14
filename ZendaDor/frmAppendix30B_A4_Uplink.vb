' Declares the designer half of a dockable form that derives from frmDock and implements
' frmDockInterface. It holds the control fields that the designer and the rest of the partial
' class wire together. Input, result, beam and frequency views sit in groups and split containers,
' and a tool strip and context menus drive actions on them. The constructor builds every control
' first, and Dispose frees the components container before it hands off to the base form.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmAppendix30B_A4_Uplink
    Inherits frmDock
    Implements frmDockInterface

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each control is declared WithEvents so that handlers in the partial class can bind to its
    ''' events with Handles clauses. Renaming or removing one of these fields breaks those bindings
    ''' at compile time.
    ''' </summary>
    Friend WithEvents pgInputVictim As System.Windows.Forms.PropertyGrid
    Friend WithEvents groupInterferer As System.Windows.Forms.GroupBox
    Friend WithEvents pgInputInterferer As System.Windows.Forms.PropertyGrid
    Friend WithEvents groupResult As System.Windows.Forms.GroupBox
    Friend WithEvents splitResult As System.Windows.Forms.SplitContainer
    Friend WithEvents tableResultLayout As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblResultCompatibility As System.Windows.Forms.Label
    Friend WithEvents btnResultCompatibilityRefresh As System.Windows.Forms.Button
    Friend WithEvents pgResult As System.Windows.Forms.PropertyGrid
    Friend WithEvents splitRight As System.Windows.Forms.SplitContainer
    ''' <summary>
    ''' These two fields use project control types rather than standard Windows Forms ones, so their
    ''' events and members come from those classes.
    ''' </summary>
    Friend WithEvents cBeamDataViewer As ctrlBeamDataViewer
    Friend WithEvents freqPlot As ctrlFreqPlotViewer
    Friend WithEvents tool As System.Windows.Forms.ToolStrip
    Friend WithEvents toolReset As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolUndo As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolRedo As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolSep2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolShowInput As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolShowResult As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolShowBeam As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolShowFreq As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolSep3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolFindESLocation As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents mnuWorstCaseESLocation As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWorstCaseESLocationTP As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBestCaseESLocation As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBestCaseESLocationTP As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolSep4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolShowMap As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolMapAutoUpdate As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolSep5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolReport As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents mnuReportDefault As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuReportCustom As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tableLayout As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblCompatibility As System.Windows.Forms.Label
    Friend WithEvents btnCompatibilityRefresh As System.Windows.Forms.Button
    Friend WithEvents contextVictim As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuVictimReset As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents contextInterferer As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuInterfererReset As System.Windows.Forms.ToolStripMenuItem

    Private objInit As InitObject
    Private prevData As InputDataHolder

    ''' <summary>
    ''' InitializeComponent must run before any other code touches the WithEvents fields, because
    ''' until then they are Nothing and no Handles bindings are attached.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' components stays Nothing when no container-owned parts were added, so the check
            ' prevents a NullReferenceException. When disposing is False, which is the finalizer
            ' path, managed objects are left alone.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' This call sits in Finally so the base form is disposed even if releasing the
            ' components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
