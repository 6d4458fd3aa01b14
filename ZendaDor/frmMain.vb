' Partial main window class that keeps form-level state and opens data files named on the command
' line. PerformCommandLineArguments treats each argument as a path and loads existing files ending
' in ".scdata" through Main.LoadFromSerialization. When the loaded object is a frmDock.Data, that
' object is shown inside this form's dockPanel. RefreshButtons gives outside callers a way to run
' UpdateButtons.
Imports System.Collections.ObjectModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Private dictDataLoad As New Dictionary(Of String, Object)
    Private blnClose As Boolean = False
    ''' <summary>
    ''' This is an instance field rather than a Const, so its value of 10 can be changed at run
    ''' time.
    ''' </summary>
    Private MAX_DATABASE_ITEMS As Integer = 10

    Private blnInitializing As Boolean = True
    ' The tab the user last picked, in whichever group: under Mono DockPanelSuite's active document
    ' stays on one group.
    Private objSelectedContent As WeifenLuo.WinFormsUI.Docking.IDockContent

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' These items are declared WithEvents, so handlers with Handles clauses attach to them
    ''' automatically.
    ''' </summary>
    Friend WithEvents mnuToolsSep2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuOptions As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolSep4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolHelp As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolAntennaPlotter As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolBeamPlotter As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolFrequencyPlotter As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolReports As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents toolIFICProcessing As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolSep3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolOptions As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuReportRegulatoryAnalysis As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBrowseSNL As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBrowseSNLB As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBrowseSNLC As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBrowseSNLSUS As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBrowseSNLBIU As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBrowseSNLRes40 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuReportCoordinationAnalysis As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBrowseArt5WRC12 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBrowseArt5WRC15 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBrowseArt5WRC19 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBrowseArt5WRC23 As System.Windows.Forms.ToolStripMenuItem

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Arguments that are not existing files, or that have any other extension, are skipped without
    ''' any message.
    ''' </summary>
    Public Sub PerformCommandLineArguments(ByVal cmdLine As ReadOnlyCollection(Of String))

        If cmdLine.Count > 0 Then
            For Each fileName As String In cmdLine
                Dim f As New System.IO.FileInfo(fileName)
                If f.Exists Then
                    ' The extension keeps its leading dot: "plot.scdata" gives ".scdata". Under
                    ' the default Option Compare Binary, ".SCDATA" would not match.
                    Dim ext As String = f.Extension
                    Select Case ext
                        Case ".scdata"
                            ' The loaded object is checked by type. Anything that is not
                            ' frmDock.Data, including Nothing, is dropped.
                            Dim o As Object = Main.LoadFromSerialization(f.FullName, Nothing)
                            If TypeOf o Is frmDock.Data Then
                                ' Passing dockPanel makes the loaded data open docked inside this
                                ' main window.
                                DirectCast(o, frmDock.Data).ShowForm(dockPanel)
                            End If
                    End Select
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' This public entry point lets other code make the form run UpdateButtons.
    ''' </summary>
    Public Sub RefreshButtons()
        UpdateButtons()
    End Sub

End Class
