<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmAppendix30B_A4_Downlink
    Inherits ZendaDor.frmDock
    Implements ZendaDor.frmDockInterface

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Private objInit As InitObject
    Private prevData As InputDataHolder

    ''' <summary>
    ''' InitializeComponent must run before any other member touches the controls, because until
    ''' then every control field is Nothing.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure the base class still cleans up even if disposing the component
        ' list throws.
        Try
            ' When disposing is False, the call comes from the finalizer, and managed objects must
            ' not be touched. The components container can also be Nothing if the designer created
            ' nothing that needs it.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base Dispose runs last so that this class finishes its own cleanup before the
            ' base class releases the window handle.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
