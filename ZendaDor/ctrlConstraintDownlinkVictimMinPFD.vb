''' <summary>
''' A Windows Forms control that edits a power-flux-density value and a reference bandwidth, and
''' turns them into a downlink victim minimum-PFD condition. Initialize fills both boxes from an
''' existing condition. One shared handler revalidates both boxes after any edit and raises
''' DataChanged. The host is expected to check IsError before reading Data.
''' </summary>
Public Class ctrlConstraintDownlinkVictimMinPFD
    Implements frmConstraint.iConstraintControl
    Public Event DataChanged As System.EventHandler Implements frmConstraint.iConstraintControl.DataChanged

    Public ReadOnly Property Data() As Constraint.iCondition Implements frmConstraint.iConstraintControl.Data
        Get
            Dim tmpPFDPower As Single
            Dim tmpReferenceBandwidth As Single

            ' Both fields must parse. If either fails, for example a valid value with an empty
            ' bandwidth, a constructor-default condition is returned and both inputs are dropped.
            If Single.TryParse(txtValue.Text, tmpPFDPower) AndAlso Single.TryParse(txtValue2.Text, tmpReferenceBandwidth) Then
                Return New Constraint.ConstraintDownlinkVictimMinPFD(tmpPFDPower, tmpReferenceBandwidth)
            Else
                Return New Constraint.ConstraintDownlinkVictimMinPFD
            End If
        End Get
    End Property

    Public Sub Initialize(ByVal obj As Constraint.iCondition) Implements frmConstraint.iConstraintControl.Initialize
        ' A condition of another type, or Nothing, leaves the boxes as they are.
        If TypeOf obj Is Constraint.ConstraintDownlinkVictimMinPFD Then
            With CType(obj, Constraint.ConstraintDownlinkVictimMinPFD)
                ' This assignment fires the shared handler while txtValue2 still holds its old
                ' text. An error can show briefly until the next line runs.
                txtValue.Text = .Data.ToString
                txtValue2.Text = .ReferenceBW.ToString
            End With
        End If
    End Sub

    ''' <summary>
    ''' This validates the current text first, so text that was never edited is checked too.
    ''' </summary>
    Public Function IsError() As Boolean Implements frmConstraint.iConstraintControl.IsError
        ValidateData()
        ' An error on either box makes the whole control invalid.
        Return err.GetError(txtValue) <> "" OrElse err.GetError(txtValue2) <> ""
    End Function

    ''' <summary>
    ''' Each box is checked on its own, so both can show an error at the same time.
    ''' </summary>
    Private Sub ValidateData()
        Dim tmpVal As Single
        If Single.TryParse(txtValue.Text, tmpVal) Then
            err.SetError(txtValue, "")
        Else
            err.SetError(txtValue, "Value must be numeric.")
        End If

        Dim tmpRef As Single
        If Single.TryParse(txtValue2.Text, tmpRef) Then
            err.SetError(txtValue2, "")
        Else
            err.SetError(txtValue2, "Value must be numeric.")
        End If
    End Sub

    ''' <summary>
    ''' Editing either box revalidates both and notifies listeners once per edit.
    ''' </summary>
    Private Sub txtValue_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtValue.TextChanged, txtValue2.TextChanged
        ValidateData()
        RaiseEvent DataChanged(Me, System.EventArgs.Empty)
    End Sub
End Class
