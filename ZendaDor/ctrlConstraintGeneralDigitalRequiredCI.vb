''' <summary>
''' Follows the same pattern as the EIRP control, but pairs the numeric value with a thermal-noise
''' check box. Data and Initialize map the text and check state to and from a
''' ConstraintDigitalRequiredCI. Edits and toggles raise DataChanged, so a host can read Data again.
''' </summary>
Public Class ctrlConstraintGeneralDigitalRequiredCI
    Implements frmConstraint.iConstraintControl

#Region "Initialize"
    Public Event DataChanged As EventHandler Implements frmConstraint.iConstraintControl.DataChanged

    Public ReadOnly Property Data As Constraint.iCondition Implements frmConstraint.iConstraintControl.Data
        Get
            Dim value As Single
            ' Data is rebuilt on every read. Text that fails to parse falls back to the
            ' parameterless constructor.
            If Single.TryParse(txtValue.Text, value) Then
                Return New Constraint.ConstraintDigitalRequiredCI(value, chkThermalNoise.Checked)
            Else
                Return New Constraint.ConstraintDigitalRequiredCI()
            End If
        End Get
    End Property

    Public Sub Initialize(obj As Constraint.iCondition) Implements frmConstraint.iConstraintControl.Initialize
        ' Objects of any other type leave the fields unchanged.
        If TypeOf obj Is Constraint.ConstraintDigitalRequiredCI Then
            Dim cnstrnt As Constraint.ConstraintDigitalRequiredCI = obj
            txtValue.Text = cnstrnt.Data.ToString()
            chkThermalNoise.Checked = cnstrnt.blnThermalNoise
        End If
    End Sub

    Public Function IsError() As Boolean Implements frmConstraint.iConstraintControl.IsError
        ' Validating here also catches text that was never edited. An empty error string from the
        ' provider means the check passed.
        ValidateData()
        Return (err.GetError(txtValue) <> "")
    End Function

    Private Sub ValidateData()
        Dim value As Single
        If Single.TryParse(txtValue.Text, value) Then
            err.SetError(txtValue, "")
        Else
            err.SetError(txtValue, "Value must be numeric.")
        End If
    End Sub

    Private Sub txtValue_TextChanged(sender As Object, e As EventArgs) Handles txtValue.TextChanged
        ValidateData()
        RaiseEvent DataChanged(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Checking the box switches the unit from dB to %. The number in the box stays the same and is
    ''' not rescaled.
    ''' </summary>
    Private Sub chkDensity_CheckedChanged(sender As Object, e As EventArgs) Handles chkThermalNoise.CheckedChanged
        If chkThermalNoise.Checked Then
            lblValueUnit.Text = "%"

        Else
            lblValueUnit.Text = "dB"

        End If
        RaiseEvent DataChanged(Me, EventArgs.Empty)
    End Sub
#End Region


End Class
