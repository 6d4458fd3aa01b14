''' <summary>
''' Dialog form around an embedded constraints control: Initialize sets the title bar from a
''' caller-supplied prefix and passes the constraints and condition type to that control, and Data
''' reads the result back from it. Stored form settings are loaded each time it is shown.
''' </summary>
Public Class frmCI_Constraints


    '=================================================================================================
    '   PROPERTIES
    '=================================================================================================
    Public ReadOnly Property Data As Constraints
        Get
            ' The value comes straight from the embedded control; the form holds no constraints
            ' field of its own.
            Return Me.ctrlConstraints.Data
        End Get
    End Property

    '=================================================================================================
    '   EVENTS
    '=================================================================================================
    Private Sub frm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        'get previous user settings (if any)

        APP_SETTINGS.LoadFormSettings(Me, Me.Name, False)
    End Sub

    Private Sub frm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        'SAVE STUFF
        If Me.DialogResult = Windows.Forms.DialogResult.OK AndAlso Not e.Cancel Then
            ' Settings are saved only on an OK close that no other handler cancelled, so
            ' dismissing the dialog keeps the earlier saved settings.
            APP_SETTINGS.SaveFormSettings(Me, Me.Name, False, False)
        End If

    End Sub


    '=================================================================================================
    '   METHODS
    '=================================================================================================

    'initialize the control
    Public Sub Initialize(ByVal strTitle As String, obj As Constraints, objConditionType As Constraint.enumConditionType)
        'titlebar

        Me.Text = strTitle & " Constraints"
        'initialize the control
        Me.ctrlConstraints.Initialize(obj, objConditionType, False)
    End Sub
End Class
