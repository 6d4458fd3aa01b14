' Designer-generated partial declaration of a dockable form built on frmDock that implements
' frmDockInterface. It declares the form's controls: report menus, a table layout, a compatibility
' label with a refresh button, victim and interferer context menus, toolbar buttons and a Show
' drop-down. The constructor builds those controls through InitializeComponent. Dispose releases
' the components container and then hands off to the base form.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmCI_Downlink
    Inherits frmDock
    Implements frmDockInterface

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Controls are declared WithEvents so their event handlers can be bound with Handles clauses.
    ''' </summary>
    Friend WithEvents mnuReportCustom As ToolStripMenuItem
    Friend WithEvents tableLayout As TableLayoutPanel
    Friend WithEvents lblCompatibility As Label
    Friend WithEvents btnCompatibilityRefresh As Button
    ''' <summary>
    ''' The worst-case group here and the best-case group below each hold eight parallel menu items
    ''' with matching name suffixes.
    ''' </summary>
    Friend WithEvents mnuWorstCaseESLocationTP As ToolStripMenuItem
    Friend WithEvents mnuWorstCaseESLocationTPMargin As ToolStripMenuItem
    Friend WithEvents mnuWorstCaseESLocationTPCI As ToolStripMenuItem
    Friend WithEvents mnuWorstCaseESLocationTPC0I0 As ToolStripMenuItem
    Friend WithEvents mnuWorstCaseESLocationTPCNI As ToolStripMenuItem
    Friend WithEvents mnuWorstCaseESLocationTPC0N0I0 As ToolStripMenuItem
    Friend WithEvents mnuWorstCaseESLocationTPIN As ToolStripMenuItem
    Friend WithEvents mnuWorstCaseESLocationTPI0N0 As ToolStripMenuItem
    Friend WithEvents mnuBestCaseESLocationTP As ToolStripMenuItem
    Friend WithEvents mnuBestCaseESLocationTPMargin As ToolStripMenuItem
    Friend WithEvents mnuBestCaseESLocationTPCI As ToolStripMenuItem
    Friend WithEvents mnuBestCaseESLocationTPC0I0 As ToolStripMenuItem
    Friend WithEvents mnuBestCaseESLocationTPCNI As ToolStripMenuItem
    Friend WithEvents mnuBestCaseESLocationTPC0N0I0 As ToolStripMenuItem
    Friend WithEvents mnuBestCaseESLocationTPIN As ToolStripMenuItem
    Friend WithEvents mnuBestCaseESLocationTPI0N0 As ToolStripMenuItem
    ''' <summary>
    ''' The victim and interferer context menus each hold a single reset item.
    ''' </summary>
    Friend WithEvents contextVictim As ContextMenuStrip
    Friend WithEvents mnuVictimReset As ToolStripMenuItem
    Friend WithEvents contextInterferer As ContextMenuStrip
    Friend WithEvents mnuInterfererReset As ToolStripMenuItem
    Friend WithEvents toolLockPowerPSD As ToolStripButton
    Friend WithEvents toolSep6 As ToolStripSeparator
    Friend WithEvents toolConstraints As ToolStripButton
    Friend WithEvents toolSep7 As ToolStripSeparator
    Friend WithEvents toolShow As ToolStripDropDownButton
    Friend WithEvents mnuShowInput As ToolStripMenuItem
    Friend WithEvents mnuShowResult As ToolStripMenuItem
    Friend WithEvents mnuShowBeam As ToolStripMenuItem
    Friend WithEvents mnuShowFreq As ToolStripMenuItem

    Private objInit As InitObject
    Private prevData As InputDataHolder

    ''' <summary>
    ''' The WithEvents controls stay Nothing until InitializeComponent runs, so it must come first.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base Dispose run even if disposing the container throws.
        Try
            ' Managed components are released only on an explicit Dispose, and components may be
            ' Nothing if the designer created none.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
