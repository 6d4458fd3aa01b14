''' <summary>
''' Lets the user edit a constraint through one numeric text box and a density check box, behind the
''' iConstraintControl interface. Initialize copies a constraint of the matching type into both
''' fields. Each read of Data builds a new constraint from the current text and check state, so the
''' control keeps no constraint of its own. Text edits revalidate through the error provider. Both
''' text edits and check box toggles raise DataChanged so a host can read Data again.
''' </summary>
Public Class ctrlConstraintDownlinkInterfererMaxEIRPTowardGSO
    Implements frmConstraint.iConstraintControl

#Region "Initialize"
    Public Event DataChanged As EventHandler Implements frmConstraint.iConstraintControl.DataChanged

    Public ReadOnly Property Data As Constraint.iCondition Implements frmConstraint.iConstraintControl.Data
        Get
            Dim value As Single
            ' Unparsable text, empty text included, gives the parameterless constraint instead of
            ' throwing.
            If Single.TryParse(txtValue.Text, value) Then
                Return New Constraint.ConstraintDownlinkInterfererMaxEIRPTowardGSO(value, chkDensity.Checked)
            Else
                Return New Constraint.ConstraintDownlinkInterfererMaxEIRPTowardGSO()
            End If
        End Get
    End Property

    Public Sub Initialize(obj As Constraint.iCondition) Implements frmConstraint.iConstraintControl.Initialize
        ' Any other type, or Nothing, is ignored and leaves the fields as they were.
        If TypeOf obj Is Constraint.ConstraintDownlinkInterfererMaxEIRPTowardGSO Then
            Dim cnstrnt As Constraint.ConstraintDownlinkInterfererMaxEIRPTowardGSO = obj
            ' When this changes the text, txtValue_TextChanged runs, which validates and raises
            ' DataChanged.
            txtValue.Text = cnstrnt.Data.ToString()
            chkDensity.Checked = cnstrnt.blnDensity

        End If
    End Sub

    ''' <summary>
    ''' This validates the current text first, so text that was never edited is checked too.
    ''' </summary>
    Public Function IsError() As Boolean Implements frmConstraint.iConstraintControl.IsError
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

    ''' <summary>
    ''' Only the captions and unit change here; the typed number is not converted between dBW and
    ''' dBW/Hz.
    ''' </summary>
    Private Sub chkDensity_CheckedChanged(sender As Object, e As EventArgs) Handles chkDensity.CheckedChanged
        If chkDensity.Checked Then
            lblValue.Text = "Downlink Max EIRP Density Toward GSO Limit:"
            lblValueUnit.Text = "dBW/Hz"

        Else
            lblValue.Text = "Downlink Max EIRP Toward GSO Limit:"
            lblValueUnit.Text = "dBW"

        End If
        RaiseEvent DataChanged(Me, EventArgs.Empty)
    End Sub

    Private Sub txtValue_TextChanged(sender As Object, e As EventArgs) Handles txtValue.TextChanged
        ValidateData()
        RaiseEvent DataChanged(Me, EventArgs.Empty)
    End Sub
#End Region


End Class
