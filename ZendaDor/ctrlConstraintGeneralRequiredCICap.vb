''' <summary>
''' Edits one numeric value for a required CI cap condition through a text box. Data parses the text
''' and builds a new condition, falling back to the parameterless constructor when the text is not
''' numeric. Initialize fills the box only from a condition of this same type and ignores any other
''' kind. Each edit re-runs validation, which sets or clears the error-provider message, and then
''' raises DataChanged. IsError validates again and reports whether a message is present.
''' </summary>
Public Class ctrlConstraintGeneralRequiredCICap
    Implements frmConstraint.iConstraintControl

    Public Event DataChanged As EventHandler Implements frmConstraint.iConstraintControl.DataChanged

    ReadOnly Property Data() As Constraint.iCondition Implements frmConstraint.iConstraintControl.Data
        Get
            ' create new condition
            Dim sngValue As Single

            If Single.TryParse(txtValue.Text, sngValue) Then
                Return New Constraint.ConstraintRequiredCICap(sngValue)
            Else
                ' Text that does not parse still yields a condition, so Data never returns
                ' Nothing; only IsError reveals that the input was bad.
                Return New Constraint.ConstraintRequiredCICap
            End If
        End Get
    End Property

    Public Sub Initialize(ByVal obj As Constraint.iCondition) Implements frmConstraint.iConstraintControl.Initialize
        If TypeOf obj Is Constraint.ConstraintRequiredCICap Then
            With DirectCast(obj, Constraint.ConstraintRequiredCICap)
                txtValue.Text = .Data.ToString
            End With
        End If
    End Sub

    Public Function IsError() As Boolean Implements frmConstraint.iConstraintControl.IsError
        ValidateData()
        ' The error provider holds an empty string after a successful parse, so any other text
        ' means the value failed to parse.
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


End Class
