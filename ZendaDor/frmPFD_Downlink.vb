Imports System.Windows.Forms
Imports System.Windows.Forms.Form
Imports System.ComponentModel
Imports System.Drawing.Drawing2D

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmPFD_Downlink
    Inherits ZendaDor.frmDock
    Implements frmDockInterface

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents mnuShowInput As ToolStripMenuItem
    Friend WithEvents mnuShowResult As ToolStripMenuItem
    Friend WithEvents mnuShowBeam As ToolStripMenuItem

    'Object that holds the equipment and settings used to create the initialization state
    '   Needs to be compared to the current state to determine if changes have been made
    Dim objInit As InitObject

    Dim prevData As InputDataHolder

    ''' <summary>
    ''' Any code that touches the controls has to go after InitializeComponent, because the designer
    ''' fields are still Nothing before it runs.
    ''' </summary>
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure the base class always gets to release the form's controls and
        ' window handle, even if disposing the component container throws.
        Try
            ' When disposing is False the call comes from the finalizer, and other managed objects
            ' must not be touched. The components container can also be Nothing if the designer
            ' never created it.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
