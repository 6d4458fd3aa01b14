' Edits one downlink victim minimum power condition through a text box that holds the limit and a
' check box that picks a density limit. Initialize loads an existing condition into both controls.
' Data builds a new condition from their current state. IsError reports whether the text fails to
' parse. Every edit to either control raises DataChanged so the host form can read Data again, and
' edits to the text also update the error mark.
Option Strict On
Option Explicit On
Option Infer Off
Public Class ctrlConstraintDownlinkVictimMinEIRP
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
            ' Single.TryParse uses the current culture with float and thousands styles, so "-3.5"
            ' gives -3.5 and "1,000" gives 1000 under an English culture. Empty or non-numeric
            ' text falls through to the parameterless constructor, and the check box state is then
            ' not passed on.
            Dim val As Single
            If Single.TryParse(txtValue.Text, val) Then
                Return New Constraint.ConstraintDownlinkVictimMinEIRP(val, chkDensity.Checked)
            Else
                Return New Constraint.ConstraintDownlinkVictimMinEIRP()
            End If
        End Get
    End Property

    Sub Initialize(ByVal obj As Constraint.iCondition) Implements frmConstraint.iConstraintControl.Initialize
        ' A condition of another type, or Nothing, fails this test and leaves both controls as
        ' they were.
        If TypeOf obj Is Constraint.ConstraintDownlinkVictimMinEIRP Then
            Dim c As Constraint.ConstraintDownlinkVictimMinEIRP = DirectCast(obj, Constraint.ConstraintDownlinkVictimMinEIRP)
            ' Setting Text fires txtValue_TextChanged, so loading also validates the value and
            ' raises DataChanged. ToString and TryParse both use the current culture, so the shown
            ' value parses back.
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

    Private Sub chkDensity_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDensity.CheckedChanged
        ' CheckedChanged fires only when the checked state really changes. If Initialize loads the
        ' state the box already has, the labels are not rewritten here.
        If chkDensity.Checked Then
            lblValue.Text = "Downlink Min EIRP Density Limit:"
            lblValueUnit.Text = "dBW/Hz"
        Else
            lblValue.Text = "Downlink Min EIRP Limit:"
            lblValueUnit.Text = "dBW"
        End If
        RaiseEvent DataChanged(Me, EventArgs.Empty)
    End Sub

    Private Sub txtValue_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtValue.TextChanged
        ValidateData()
        RaiseEvent DataChanged(Me, EventArgs.Empty)
    End Sub
End Class
