''' <summary>
''' A Windows Forms control that edits one number and a density checkbox, and turns them into a
''' downlink interferer maximum-power condition. Initialize loads an existing condition into the
''' fields. Each text edit revalidates the number through the err provider and raises DataChanged.
''' The host calls IsError before it reads Data.
''' </summary>
Public Class ctrlConstraintDownlinkInterfererMaxPower
    Implements frmConstraint.iConstraintControl
    Public Event DataChanged As System.EventHandler Implements frmConstraint.iConstraintControl.DataChanged

    Public ReadOnly Property Data() As Constraint.iCondition Implements frmConstraint.iConstraintControl.Data
        Get
            Dim tmp As Single

            ' If parsing fails, Data does not throw. It returns a constructor-default condition,
            ' so for text such as "12a" the typed input is discarded.
            If Single.TryParse(txtValue.Text, tmp) Then
                Return New Constraint.ConstraintDownlinkInterfererMaxPower(tmp, chkDensity.Checked)
            Else
                Return New Constraint.ConstraintDownlinkInterfererMaxPower
            End If
        End Get
    End Property

    Public Sub Initialize(ByVal obj As Constraint.iCondition) Implements frmConstraint.iConstraintControl.Initialize
        ' A condition of another type, or Nothing, leaves the fields unchanged.
        If TypeOf obj Is Constraint.ConstraintDownlinkInterfererMaxPower Then
            With CType(obj, Constraint.ConstraintDownlinkInterfererMaxPower)
                ' This assignment raises TextChanged, so loading already validates the value and
                ' fires DataChanged.
                txtValue.Text = .Data.ToString
                chkDensity.Checked = .blnDensity
            End With
        End If
    End Sub

    Public Function IsError() As Boolean Implements frmConstraint.iConstraintControl.IsError
        ' The value is revalidated here so that text that was never edited is still checked.
        ValidateData()
        ' An empty error string means the value is valid.
        Return err.GetError(txtValue) <> ""
    End Function

    Private Sub ValidateData()
        Dim tmpVal As Single
        If Single.TryParse(txtValue.Text, tmpVal) Then
            err.SetError(txtValue, "")
        Else
            err.SetError(txtValue, "Value must be numeric.")
        End If
    End Sub

    Private Sub txtValue_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtValue.TextChanged
        ValidateData()
        RaiseEvent DataChanged(Me, System.EventArgs.Empty)
    End Sub

    Private Sub chkDensity_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDensity.CheckedChanged
        ' Only the captions change. The number stays as typed and is read in the new unit.
        If chkDensity.Checked Then
            lblValue.Text = "Downlink Max Density Limit:"
            lblValueUnit.Text = "dBW/Hz"
        Else
            lblValue.Text = "Downlink Max Power Limit:"
            lblValueUnit.Text = "dBW"
        End If
    End Sub
End Class
