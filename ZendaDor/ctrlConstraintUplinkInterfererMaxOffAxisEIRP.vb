''' <summary>
''' Edits one uplink interferer maximum off-axis EIRP constraint for the constraint form. A numeric
''' text box holds the limit, and a check box switches between a total limit in dBW and a density
''' limit in dBW/Hz. Initialize copies a matching condition into the controls, and every edit raises
''' DataChanged. Data builds a new condition from the current control values on each read.
''' </summary>
Public Class ctrlConstraintUplinkInterfererMaxOffAxisEIRP
    Implements frmConstraint.iConstraintControl

    Public Event DataChanged As EventHandler Implements frmConstraint.iConstraintControl.DataChanged


    Public ReadOnly Property Data As Constraint.iCondition Implements frmConstraint.iConstraintControl.Data
        Get
            Dim value As Single
            ' Text that does not parse still returns a condition, from the parameterless
            ' constructor, so reading Data never fails; only IsError reveals that the text is
            ' invalid.
            If Single.TryParse(txtValue.Text, value) Then
                Return New Constraint.ConstraintUplinkInterfererMaxOffAxisEIRP(value, chkDensity.Checked)
            Else
                Return New Constraint.ConstraintUplinkInterfererMaxOffAxisEIRP()
            End If
        End Get
    End Property

    Public Sub Initialize(obj As Constraint.iCondition) Implements frmConstraint.iConstraintControl.Initialize
        ' Conditions of any other type are ignored and leave the controls unchanged.
        If TypeOf obj Is Constraint.ConstraintUplinkInterfererMaxOffAxisEIRP Then
            Dim condition As Constraint.ConstraintUplinkInterfererMaxOffAxisEIRP = obj
            txtValue.Text = condition.Data.ToString()
            chkDensity.Checked = condition.blnDensity
        End If
    End Sub

    Public Function IsError() As Boolean Implements frmConstraint.iConstraintControl.IsError
        ValidateData()
        ' An empty error string means the validation that just ran passed.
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
            lblValue.Text = "Uplink Max Off-Axis EIRP Density Limit:"
            lblValueUnit.Text = "dBW/Hz"
        Else
            lblValue.Text = "Uplink Max Off-Axis EIRP Limit:"
            lblValueUnit.Text = "dBW"
        End If

        RaiseEvent DataChanged(Me, EventArgs.Empty)
    End Sub

    Private Sub txtValue_TextChanged(sender As Object, e As EventArgs) Handles txtValue.TextChanged
        ValidateData()
        RaiseEvent DataChanged(Me, EventArgs.Empty)
    End Sub

End Class
