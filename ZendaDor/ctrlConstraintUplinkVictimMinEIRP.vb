''' <summary>
''' Edits an uplink victim minimum-EIRP constraint, with a numeric limit and a check box that marks
''' it as a density. Initialize copies a matching constraint into the controls. Data rebuilds a
''' constraint from the current text and flag. Validation runs on every text change and again in
''' IsError, and edits raise DataChanged.
''' </summary>
Public Class ctrlConstraintUplinkVictimMinEIRP
   Implements frmConstraint.iConstraintControl

   Public Event DataChanged As EventHandler Implements frmConstraint.iConstraintControl.DataChanged

   Public Function IsError() As Boolean Implements frmConstraint.iConstraintControl.IsError
      ValidateData()
      ' An empty ErrorProvider message means the value is valid.
      Return Me.err.GetError(Me.txtValue) <> ""
   End Function

   Public ReadOnly Property Data() As Constraint.iCondition Implements frmConstraint.iConstraintControl.Data
      Get
         Dim f As Single
         ' A failed parse, for example "12dB", falls back to the parameterless constraint.
         If Single.TryParse(txtValue.Text, f) Then
            Return New Constraint.ConstraintUplinkVictimMinEIRP(f, Me.chkDensity.Checked)
         Else
            Return New Constraint.ConstraintUplinkVictimMinEIRP()
         End If
      End Get
   End Property

   Public Sub Initialize(ByVal obj As Constraint.iCondition) Implements frmConstraint.iConstraintControl.Initialize
      ' Conditions of other types leave the control untouched.
      If TypeOf obj Is Constraint.ConstraintUplinkVictimMinEIRP Then
         With CType(obj, Constraint.ConstraintUplinkVictimMinEIRP)
            txtValue.Text = .Data.ToString
            ' CheckedChanged fires only when the value actually changes, so the captions refresh
            ' only in that case.
            chkDensity.Checked = .blnDensity
         End With
      End If
   End Sub

   Private Sub ValidateData()
      Dim s As Single
      ' For example, "-3.5" parses and clears the message, while blank text sets it.
      If Single.TryParse(txtValue.Text, s) Then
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
      '' Update Caption for check box
      If chkDensity.Checked Then
         lblValue.Text = "Uplink Min EIRP Density Limit:"
         lblValueUnit.Text = "dBW/Hz"
      Else
         lblValue.Text = "Uplink Min EIRP Limit:"
         lblValueUnit.Text = "dBW"
      End If
      ' This is raised after the captions are updated, for flag changes as well as text edits.
      RaiseEvent DataChanged(Me, EventArgs.Empty)

   End Sub
End Class
