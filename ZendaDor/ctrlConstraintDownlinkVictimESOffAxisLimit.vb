''' <summary>
''' Edits one numeric value and a fixed flag for a ConstraintDownlinkVictimESOffAxisLimit.
''' Initialize fills the text box and check box from an existing condition, and Data builds a new
''' condition from them on each read. Only the text box is validated, and the error provider holds
''' the result for IsError. The check box switches the unit label between a plain dBi value and the
''' -25log(phi) form.
''' </summary>
Public Class ctrlConstraintDownlinkVictimESOffAxisLimit
    Implements frmConstraint.iConstraintControl

    Public Event DataChanged As EventHandler Implements frmConstraint.iConstraintControl.DataChanged

    Public ReadOnly Property Data() As Constraint.iCondition Implements frmConstraint.iConstraintControl.Data
        Get
            Dim d As Single
            Dim obj As Constraint.iCondition
            ' When the text does not parse, the parameterless constructor is used, so the check
            ' box state is dropped as well.
            If Single.TryParse(txtValue.Text, d) Then

                obj = New Constraint.ConstraintDownlinkVictimESOffAxisLimit(d, chkFixed.Checked)
            Else
                obj = New Constraint.ConstraintDownlinkVictimESOffAxisLimit
            End If

            Return obj
        End Get
    End Property

    Public Sub Initialize(ByVal obj As Constraint.iCondition) Implements frmConstraint.iConstraintControl.Initialize
        If TypeOf obj Is Constraint.ConstraintDownlinkVictimESOffAxisLimit Then

            With DirectCast(obj, Constraint.ConstraintDownlinkVictimESOffAxisLimit)
                Me.txtValue.Text = .Data.ToString
                ' When this changes the checked state, CheckedChanged fires, so the unit label
                ' follows the loaded flag.
                chkFixed.Checked = .blnFixed
            End With

        End If
    End Sub

    Public Function IsError() As Boolean Implements frmConstraint.iConstraintControl.IsError
        ValidateData()
        ' The check box cannot be in error, so only the text box's message is consulted.
        Return (err.GetError(txtValue) <> "")
    End Function

    Private Sub ValidateData()
        Dim d As Single
        If Single.TryParse(txtValue.Text, d) Then
            err.SetError(txtValue, "")
        Else
            err.SetError(txtValue, "Value must be numeric.")
        End If

    End Sub

    Private Sub txtValue_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtValue.TextChanged
        ' A "Value must be numeric." message is shown beside the box while it is being typed in,
        ' not only when IsError is called.
        ValidateData()

        RaiseEvent DataChanged(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' show appropriate dBi unit depending on whether fixed value is used or not
    ''' </summary>
    Private Sub chkDensity_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkFixed.CheckedChanged
        If chkFixed.Checked Then
            lblValueUnit.Text = "dBi"
        Else
            ' Unchecked, the entered number is labelled as part of a -25log(phi) dBi expression
            ' rather than as a standalone gain.
            lblValueUnit.Text = "-25log(phi) dBi"
        End If
    End Sub

End Class
