''' <summary>
''' Edits the "plus X" variant of the uplink interferer maximum off-axis EIRP constraint. A numeric
''' text box holds the limit, and a density check box chooses dBW or dBW/Hz. Initialize loads a
''' matching condition, and control edits revalidate the text and raise DataChanged. Data reads the
''' controls into a new condition each time, and IsError refreshes the error provider before
''' checking it.
''' </summary>
Public Class ctrlConstraintUplinkInterfererMaxOffAxisEIRPPlusX
    Implements frmConstraint.iConstraintControl

    Public Event DataChanged As EventHandler Implements frmConstraint.iConstraintControl.DataChanged


    Public ReadOnly Property Data As Constraint.iCondition Implements frmConstraint.iConstraintControl.Data
        Get
            Dim value As Single
            ' If parsing fails, the parameterless constructor is used instead of throwing, so
            ' callers rely on IsError to catch bad text.
            If Single.TryParse(txtValue.Text, value) Then
                Return New Constraint.ConstraintUplinkInterfererMaxOffAxisEIRPPlusX(value, chkDensity.Checked)
            Else
                Return New Constraint.ConstraintUplinkInterfererMaxOffAxisEIRPPlusX()
            End If
        End Get
    End Property

    Public Sub Initialize(obj As Constraint.iCondition) Implements frmConstraint.iConstraintControl.Initialize
        If TypeOf obj Is Constraint.ConstraintUplinkInterfererMaxOffAxisEIRPPlusX Then
            Dim condition As Constraint.ConstraintUplinkInterfererMaxOffAxisEIRPPlusX = obj
            txtValue.Text = condition.Data.ToString()
            ' Assigning Checked raises CheckedChanged only when the value actually changes, and
            ' that handler is what swaps the label and unit text.
            chkDensity.Checked = condition.blnDensity
        End If
    End Sub

    Public Function IsError() As Boolean Implements frmConstraint.iConstraintControl.IsError
        ValidateData()
        ' Validation runs again here, so the result matches the current text even if no
        ' TextChanged has fired yet.
        Return err.GetError(txtValue) <> ""
    End Function


    Private Sub ValidateData()
        Dim Value As Single

        If Single.TryParse(txtValue.Text, Value) Then
            err.SetError(txtValue, "")
        Else
            err.SetError(txtValue, "Value must be numeric.")
        End If

    End Sub

    Private Sub chkDensity_CheckedChanged(sender As Object, e As EventArgs) Handles chkDensity.CheckedChanged
        If chkDensity.Checked Then
            lblValue.Text = "Uplink Max Off-Axis EIRP Density + X Limit:"
            lblValueUnit.Text = "dBW/Hz"
        Else
            lblValue.Text = "Uplink Max Off-Axis EIRP + X Limit:"
            lblValueUnit.Text = "dBW"
        End If

        RaiseEvent DataChanged(Me, EventArgs.Empty)
    End Sub

    Private Sub txtValue_TextChanged(sender As Object, e As EventArgs) Handles txtValue.TextChanged
        ' Validation runs before DataChanged is raised, so listeners that call IsError see the new
        ' error state.
        ValidateData()
        RaiseEvent DataChanged(Me, EventArgs.Empty)
    End Sub

End Class
