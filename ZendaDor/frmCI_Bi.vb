' Declares the designer-built half of a dockable form: the form's fields, its constructor and its
' cleanup. The constructor only calls InitializeComponent, and Dispose releases the designer
' component container before handing off to the base class. The controls include a report split
' button with default and custom entries plus matching worst-case and best-case menu items, a lock
' button, two context menus each with a reset item, a show drop-down with four entries, and a
' constraints button. Two private fields hold an InitObject and an InputDataHolder for use by the
' form's other code.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmCI_Bi
    Inherits frmDock
    Implements frmDockInterface

    ''' <summary>
    ''' Nothing here assigns objInit or prevData, so both stay Nothing until other code sets them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base Dispose still runs if disposing the component
        ' container throws.
        Try
            ' The components container can be Nothing. Its contents are released only on an
            ' explicit Dispose, not when disposing is False.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because these fields are declared WithEvents, methods with Handles clauses stay attached to
    ''' whichever control instance the field currently holds.
    ''' </summary>
    Friend WithEvents toolReport As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents mnuReportDefault As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuReportCustom As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' There are eight worst-case items, and each matches one of the eight best-case items below by
    ''' name suffix.
    ''' </summary>
    Friend WithEvents mnuWorstCaseESLocationTP As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWorstCaseESLocationTPMargin As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWorstCaseESLocationTPCI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWorstCaseESLocationTPC0I0 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWorstCaseESLocationTPCNI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWorstCaseESLocationTPC0N0I0 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWorstCaseESLocationTPIN As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWorstCaseESLocationTPI0N0 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBestCaseESLocationTP As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBestCaseESLocationTPMargin As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBestCaseESLocationTPCI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBestCaseESLocationTPC0I0 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBestCaseESLocationTPCNI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBestCaseESLocationTPC0N0I0 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBestCaseESLocationTPIN As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBestCaseESLocationTPI0N0 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolLockPowerPSD As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolSep6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents contextVictim As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuVictimReset As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents contextInterferer As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuInterfererReset As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolShow As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents mnuShowInput As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuShowResult As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuShowBeam As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuShowFreq As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolSep7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolConstraints As System.Windows.Forms.ToolStripButton

#Region "Different Initialization possibilities"
    Private objInit As InitObject
#End Region

#Region "Variables"
    ''' <summary>
    ''' Nothing in this file sets or reads prevData.
    ''' </summary>
    Private prevData As InputDataHolder
#End Region

End Class
