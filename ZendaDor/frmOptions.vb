' Declares part of a dockable options form built on frmDock: WithEvents controls grouped by name
' prefix (SNLBIU, SNLSUS, SNLRes40, plus ITU buttons), and a separate CancellationTokenSource for
' each group.
Imports System.ComponentModel
Imports System.Threading
Imports System.Windows.Forms.DataVisualization
Imports System.Windows.Forms.DataVisualization.Charting

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmOptions
    Inherits frmDock
    Implements frmDockInterface

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handlers attach to these controls through Handles clauses, and Friend makes
    ''' them reachable from the rest of the assembly.
    ''' </summary>
    Friend WithEvents btnSNLBIUSupport As Button
    Friend WithEvents btnSNLBIUImport As Button
    Friend WithEvents lblSNLBIUProgress As Label
    Friend WithEvents btnUpdateSNLBIU As Button
    ''' <summary>
    ''' SNLSUS and SNLRes40 each pair import, update and support buttons with a progress label, a
    ''' finished label and a circular marquee control.
    ''' </summary>
    Friend WithEvents progSNLSUS As ctrlProgressCircularMarquee
    Friend WithEvents lblSNLSUSFinished As Label
    Friend WithEvents btnSNLSUSSupport As Button
    Friend WithEvents lblSNLSUSProgress As Label
    Friend WithEvents btnSNLSUSImport As Button
    Friend WithEvents btnUpdateSNLSUS As Button
    Friend WithEvents btnITUSNLSUS As Button
    Friend WithEvents btnITUSNLBIU As Button
    Friend WithEvents btnITUSNLC As Button
    Friend WithEvents btnITUSNLRes40 As Button
    Friend WithEvents progSNLRes40 As ctrlProgressCircularMarquee
    Friend WithEvents lblSNLRes40Finished As Label
    Friend WithEvents btnSNLRes40Support As Button
    Friend WithEvents lblSNLRes40Progress As Label
    Friend WithEvents btnSNLRes40Import As Button
    Friend WithEvents btnUpdateSNLRes40 As Button

    ''' <summary>
    ''' A cancelled CancellationTokenSource stays cancelled, so restarting a group needs a fresh
    ''' source; separate sources let one group be cancelled without touching the others.
    ''' </summary>
    Private csSNLB As CancellationTokenSource
    Private csSNLC As CancellationTokenSource
    Private csSNLBIU As CancellationTokenSource
    Private csSNLSUS As CancellationTokenSource
    Private csSNLRes40 As CancellationTokenSource
    Private csUCS As CancellationTokenSource
    Private csSpaceTrack As CancellationTokenSource

End Class
