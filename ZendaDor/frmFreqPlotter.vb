' Designer-side declarations for a docked window that inherits frmDock and implements
' frmDockInterface: toolbar buttons, menus, a status strip and a layout panel, plus disposal of
' the designer's component container.
Imports System.Threading

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmFreqPlotter
    Inherits frmDock
    Implements frmDockInterface

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base class still releases its own resources even if
        ' disposing the component container throws.
        Try
            ' Managed components are released only on an explicit Dispose; when called with
            ' disposing False, they are left alone, and the check also skips the call when no
            ' container was ever created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents on these control fields lets handler methods attach to their events through
    ''' Handles clauses, and rebinds them if a field is reassigned.
    ''' </summary>
    Friend WithEvents toolDiagramShowMerged As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolDiagramSep2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolDiagramSep3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolDiagramHide As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolDiagramRemove As System.Windows.Forms.ToolStripButton
    Friend WithEvents status As System.Windows.Forms.StatusStrip
    Friend WithEvents statusText As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tableLayout As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblCompatibility As System.Windows.Forms.Label
    Friend WithEvents btnCompatibilityRefresh As System.Windows.Forms.Button
    Friend WithEvents toolOverlap As System.Windows.Forms.ToolStrip
    Friend WithEvents toolOverlapExport As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents toolOverlapExportTXT As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolOverlapExportCSV As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTransponderColour As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolTransponderColour As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolShowHide As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents mnuShowAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHideAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolDiagramCopy As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuDiagramCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuTranspondersExport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTranspondersExportText As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTranspondersExportCSV As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' Declared without WithEvents, so no Handles clause can bind to events of this object.
    ''' </summary>
    Private objInit As InitObject

End Class
