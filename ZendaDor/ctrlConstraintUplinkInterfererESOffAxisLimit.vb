''' <summary>
''' Edits an uplink interferer ES off-axis limit, made of a numeric value plus a Fixed checkbox.
''' Data passes both the parsed value and the checkbox state to the condition's constructor.
''' Initialize copies the condition's Data and blnFixed back into the controls. Editing the text
''' re-runs validation and raises DataChanged. Toggling the checkbox switches the unit label between
''' a fixed dBi figure and a -25log(phi) dBi form, and also raises DataChanged. Only the text box is
''' validated, so IsError depends on the text alone.
''' </summary>
Public Class ctrlConstraintUplinkInterfererESOffAxisLimit
    Implements frmConstraint.iConstraintControl

    Public Event DataChanged As EventHandler Implements frmConstraint.iConstraintControl.DataChanged

    ReadOnly Property Data() As Constraint.iCondition Implements frmConstraint.iConstraintControl.Data
        Get
            ' create new condition
            Dim sngValue As Single

            If Single.TryParse(txtValue.Text, sngValue) Then
                Return New Constraint.ConstraintUplinkInterfererESOffAxisLimit(sngValue, chkFixed.Checked)
            Else
                ' When the text does not parse, the checkbox state is dropped as well, because the
                ' parameterless constructor receives neither value.
                Return New Constraint.ConstraintUplinkInterfererESOffAxisLimit()
            End If
        End Get
    End Property

    Public Sub Initialize(ByVal obj As Constraint.iCondition) Implements frmConstraint.iConstraintControl.Initialize
        If TypeOf obj Is Constraint.ConstraintUplinkInterfererESOffAxisLimit Then
            With DirectCast(obj, Constraint.ConstraintUplinkInterfererESOffAxisLimit)
                txtValue.Text = .Data.ToString
                ' Assigning a different value here fires CheckedChanged, which brings the unit
                ' label into line with the loaded condition and raises DataChanged.
                chkFixed.Checked = .blnFixed
            End With
        End If
    End Sub

    Public Function IsError() As Boolean Implements frmConstraint.iConstraintControl.IsError
        ValidateData()
        Return (err.GetError(txtValue) <> "")
    End Function

    Private Sub ValidateData()
        Dim sngValue As Single
        If Single.TryParse(txtValue.Text, sngValue) Then
            err.SetError(txtValue, "")
        Else
            err.SetError(txtValue, "Value must be numeric.")
        End If
    End Sub

    Private Sub txtValue_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtValue.TextChanged
        ValidateData()
        RaiseEvent DataChanged(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' The handler's name refers to a density checkbox, but its Handles clause attaches it to
    ''' chkFixed.
    ''' </summary>
    Private Sub chkDensity_CheckedChanged(sender As Object, e As EventArgs) Handles chkFixed.CheckedChanged
        If chkFixed.Checked Then
            lblValueUnit.Text = "dBi"
        Else
            lblValueUnit.Text = "-25log(phi) dBi"
        End If
        RaiseEvent DataChanged(Me, EventArgs.Empty)
    End Sub
End Class
