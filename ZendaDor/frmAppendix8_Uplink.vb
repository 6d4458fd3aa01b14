<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmAppendix8_Uplink
    Inherits frmDock
    Implements frmDockInterface

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'input data container of satellite center or backward compatibel window
    Private objInit As InitObject
    'internally stores the last valid data
    Private prevData As InputDataHolder

    ''' <summary>
    ''' InitializeComponent must run before any control field is touched. Until then every
    ''' WithEvents field below is Nothing.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try block keeps a failure here from skipping the base cleanup.
        Try
            ' Components are released only on an explicit Dispose, not from the finalizer. The
            ' container stays Nothing when the designer added no component that needs one, hence
            ' the check.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Runs in Finally so the base form and its controls are still released even when
            ' disposing the component container throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
