' Edits one downlink victim minimum power condition through a text box that holds the limit and a
' check box that switches it to a density limit. Initialize copies a stored condition into the
' controls, and Data builds a new one from them. The error provider on the text box is the only
' error state that IsError reads. Typing into the text box or toggling the check box raises
' DataChanged, and typing also validates the text again.
Option Strict On
Option Explicit On
Option Infer Off
Public Class ctrlConstraintDownlinkVictimMinPower
    Implements frmConstraint.iConstraintControl

    '************************************************************
    'DataChanged Event is fired when this control's data is changed
    'either by this control or any other reason
    '************************************************************
    Event DataChanged As EventHandler Implements frmConstraint.iConstraintControl.DataChanged

    '************************************************************
    'Data returns a Constraint.iCondition object that contains this 
    'condition's data specified by the user
    '************************************************************
    ReadOnly Property Data() As Constraint.iCondition Implements frmConstraint.iConstraintControl.Data
        Get
            ' With the default number styles, text such as "12.5" or "-1e2" parses. Anything that
            ' fails to parse, including an empty box, yields the parameterless constructor and
            ' drops the check box state.
            Dim val As Single
            If Single.TryParse(txtValue.Text, val) Then
                Return New Constraint.ConstraintDownlinkVictimMinPower(val, chkDensity.Checked)
            Else
                Return New Constraint.ConstraintDownlinkVictimMinPower()
            End If
        End Get
    End Property

    Sub Initialize(ByVal obj As Constraint.iCondition) Implements frmConstraint.iConstraintControl.Initialize
        ' TypeOf is False for Nothing and for other condition types, so those inputs are ignored
        ' without any error.
        If TypeOf obj Is Constraint.ConstraintDownlinkVictimMinPower Then
            Dim c As Constraint.ConstraintDownlinkVictimMinPower = DirectCast(obj, Constraint.ConstraintDownlinkVictimMinPower)
            ' Setting Text runs txtValue_TextChanged, which validates the text and raises
            ' DataChanged. Loading a condition therefore notifies listeners just as typing does.
            txtValue.Text = c.Data.ToString()
            chkDensity.Checked = c.blnDensity
        End If
    End Sub

    ''' <summary>
    ''' This validates the current text first, so text that was never edited is checked too.
    ''' </summary>
    Function IsError() As Boolean Implements frmConstraint.iConstraintControl.IsError
        ValidateData()
        Return err.GetError(txtValue) <> ""
    End Function

    Private Sub ValidateData()
        Dim val As Single
        If Single.TryParse(txtValue.Text, val) Then
            err.SetError(txtValue, "")
        Else
            err.SetError(txtValue, "Value must be numeric.")
        End If
    End Sub

    Private Sub txtValue_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtValue.TextChanged
        ValidateData()
        RaiseEvent DataChanged(Me, EventArgs.Empty)
    End Sub

    Private Sub chkDensity_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDensity.CheckedChanged
        ' The label and unit follow the check box, so checking it shows dBW/Hz and clearing it
        ' shows dBW. Because the event fires only on a real change, the labels keep their
        ' design-time text until the first toggle.
        If chkDensity.Checked Then
            lblValue.Text = "Downlink Min Density Limit:"
            lblValueUnit.Text = "dBW/Hz"
        Else
            lblValue.Text = "Downlink Min Power Limit:"
            lblValueUnit.Text = "dBW"
        End If
        RaiseEvent DataChanged(Me, EventArgs.Empty)
    End Sub
End Class
