' Declares the designer half of a dockable analysis form that derives from frmDock and implements
' frmDockInterface, holding its menu item, tab pages, split containers, property grids and chart
' tool and status strips. Beside those controls it keeps form-level state: Boolean flags, a UTC
' timestamp, a chart built in code, a list of ItemLineData and a string-keyed table of
' cancellation sources. The constructor builds the designer controls through InitializeComponent.
' Dispose releases the component container before passing disposal on to the base form.
Imports System.Threading
Imports System.Windows.Forms.DataVisualization.Charting

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmAnalysis_TLE
    Inherits frmDock
    Implements frmDockInterface

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets event handlers elsewhere in the class attach to these controls through
    ''' Handles clauses.
    ''' </summary>
    Friend WithEvents mnuImportTLEDateRange As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tabHistoric As System.Windows.Forms.TabPage
    Friend WithEvents splitHistoric As System.Windows.Forms.SplitContainer
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblCompatibilityHistoric As System.Windows.Forms.Label
    Friend WithEvents statusChart As System.Windows.Forms.StatusStrip
    Friend WithEvents statusChartText As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents statusChartLocation As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents toolChart As System.Windows.Forms.ToolStrip
    Friend WithEvents toolChartCopy As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolChartSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolChartLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents toolChartType As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents miniToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents splitResult As System.Windows.Forms.SplitContainer
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblCompatibilityResult As System.Windows.Forms.Label
    Friend WithEvents tabData As System.Windows.Forms.TabControl
    Friend WithEvents pgInput As System.Windows.Forms.PropertyGrid
    Friend WithEvents tabResultsEpoch As System.Windows.Forms.TabPage
    Friend WithEvents splitResultEpoch As System.Windows.Forms.SplitContainer
    Friend WithEvents tableResultLayout As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblResultEpochCompatibility As System.Windows.Forms.Label
    Friend WithEvents pgResultEpoch As System.Windows.Forms.PropertyGrid
    Friend WithEvents tabResultsCustom As System.Windows.Forms.TabPage
    Friend WithEvents splitResultCustom As System.Windows.Forms.SplitContainer
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblResultCustomCompatibility As System.Windows.Forms.Label
    Friend WithEvents pgResultCustom As System.Windows.Forms.PropertyGrid
    Friend WithEvents toolChartSep2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolChartLegendLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents toolChartLegend As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents toolRemoveAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolResetView As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolOrbPosAnalysis As System.Windows.Forms.ToolStripButton

    Private blnClose As Boolean = False
    Private objInit As InitObject
    ''' <summary>
    ''' The value is read from the clock once, when the form instance is created, and is not
    ''' refreshed by this declaration afterwards.
    ''' </summary>
    Private curTimeUTC As Date = Now.ToUniversalTime()  'Track current time (used to do +/-)
    Private blnUpdate As Boolean = False
    Private blnPaused As Boolean = False

    ''' <summary>
    ''' The chart is created by a field initializer, so it already exists when the constructor body
    ''' calls InitializeComponent.
    ''' </summary>
    Private WithEvents ctrlChart As Chart = New Chart()

    Private lstLineData As List(Of ItemLineData) = New List(Of ItemLineData)
    ''' <summary>
    ''' Each key maps to one CancellationTokenSource, so running work filed under a key can be
    ''' cancelled by looking up that key.
    ''' </summary>
    Private dictCT As Dictionary(Of String, CancellationTokenSource) = New Dictionary(Of String, CancellationTokenSource)

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base form is disposed even if disposing the component
        ' container throws.
        Try
            ' When disposing is False, managed objects are skipped, and components stays Nothing
            ' if no component was ever added to it.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
