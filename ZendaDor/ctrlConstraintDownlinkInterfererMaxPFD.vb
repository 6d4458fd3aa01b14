''' <summary>
''' Edits two numbers for a ConstraintDownlinkInterfererMaxPFD: the first text box holds its Data
''' value and the second its ReferenceBW. Initialize copies an existing condition into the boxes.
''' Any edit to either box rechecks both and raises DataChanged. IsError runs the same check and
''' then reads the error provider. Data builds a new condition from the text each time it is read.
''' </summary>
Public Class ctrlConstraintDownlinkInterfererMaxPFD
    Implements frmConstraint.iConstraintControl

    Public Event DataChanged As EventHandler Implements frmConstraint.iConstraintControl.DataChanged

    Public ReadOnly Property Data() As Constraint.iCondition Implements frmConstraint.iConstraintControl.Data
        Get
            Dim d As Single
            Dim d2 As Single
            Dim obj As Constraint.iCondition
            ' Both boxes must parse. If either one fails, the parameterless constructor is used,
            ' so a half-valid entry gives defaults rather than a mix of typed and default values.
            If Single.TryParse(txtValue.Text, d) AndAlso Single.TryParse(txtValue2.Text, d2) Then

                obj = New Constraint.ConstraintDownlinkInterfererMaxPFD(d, d2)
            Else
                obj = New Constraint.ConstraintDownlinkInterfererMaxPFD
            End If

            Return obj
        End Get
    End Property

    Public Sub Initialize(ByVal obj As Constraint.iCondition) Implements frmConstraint.iConstraintControl.Initialize
        ' Any other condition type is ignored, and the boxes keep their current text.
        If TypeOf obj Is Constraint.ConstraintDownlinkInterfererMaxPFD Then

            With DirectCast(obj, Constraint.ConstraintDownlinkInterfererMaxPFD)
                Me.txtValue.Text = .Data.ToString
                Me.txtValue2.Text = .ReferenceBW.ToString
            End With

        End If
    End Sub

    Public Function IsError() As Boolean Implements frmConstraint.iConstraintControl.IsError
        ValidateData()
        ' An empty provider message means no error, so this relies on ValidateData having just set
        ' or cleared both messages.
        Return (err.GetError(txtValue) <> "") OrElse (err.GetError(txtValue2) <> "")
    End Function

    Private Sub ValidateData()
        Dim d As Single
        If Single.TryParse(txtValue.Text, d) Then
            err.SetError(txtValue, "")
        Else
            err.SetError(txtValue, "Value must be numeric.")
        End If

        Dim d2 As Single
        If Single.TryParse(txtValue2.Text, d2) Then
            err.SetError(txtValue2, "")
        Else
            err.SetError(txtValue2, "Value must be numeric.")
        End If
    End Sub

    ''' <summary>
    ''' One handler serves both boxes, so editing either one rechecks both before listeners are
    ''' told.
    ''' </summary>
    Private Sub txtValue_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtValue.TextChanged, txtValue2.TextChanged
        ValidateData()

        RaiseEvent DataChanged(Me, EventArgs.Empty)
    End Sub

End Class
