''' <summary>
''' Edits an uplink interferer maximum-power constraint, with a text box for the limit and a check
''' box that switches it between total power and density. Initialize loads an existing constraint
''' into the controls. Data builds a new constraint from them. IsError revalidates the text before
''' it reports. Each text edit or check change raises DataChanged.
''' </summary>
Public Class ctrlConstraintUplinkInterfererMaxPower
   Implements frmConstraint.iConstraintControl

   Public Event DataChanged As EventHandler Implements frmConstraint.iConstraintControl.DataChanged

   Public Function IsError() As Boolean Implements frmConstraint.iConstraintControl.IsError
      ' Valid means the ErrorProvider message is empty. The text is validated first, so text
      ' that was never edited is checked too.
      ValidateData()
      Return Me.err.GetError(Me.txtValue) <> ""
   End Function

   Public ReadOnly Property Data() As Constraint.iCondition Implements frmConstraint.iConstraintControl.Data
      Get
         Dim f As Single
         ' Text that fails to parse, such as "abc" or an empty box, gives the parameterless
         ' constraint instead of an exception; parsing follows the current culture.
         If Single.TryParse(txtValue.Text, f) Then
            Return New Constraint.ConstraintUplinkInterfererMaxPower(f, Me.chkDensity.Checked)
         Else
            Return New Constraint.ConstraintUplinkInterfererMaxPower()
         End If
      End Get
   End Property

   Public Sub Initialize(ByVal obj As Constraint.iCondition) Implements frmConstraint.iConstraintControl.Initialize
      ' A constraint of any other type is ignored, and the controls keep their current values.
      If TypeOf obj Is Constraint.ConstraintUplinkInterfererMaxPower Then
         With CType(obj, Constraint.ConstraintUplinkInterfererMaxPower)
            ' Changing the text here fires txtValue_TextChanged, which validates it and raises
            ' DataChanged.
            txtValue.Text = .Data.ToString
            chkDensity.Checked = .blnDensity
         End With
      End If
   End Sub

   Private Sub ValidateData()
      Dim s As Single
      If Single.TryParse(txtValue.Text, s) Then
         err.SetError(txtValue, "")
      Else
         err.SetError(txtValue, "Value must be numeric.")
      End If
   End Sub

   Private Sub txtValue_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtValue.TextChanged
      ValidateData()
      ' This is raised after every edit, whether or not the new text parses.
      RaiseEvent DataChanged(Me, EventArgs.Empty)
   End Sub

   Private Sub chkDensity_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDensity.CheckedChanged
      '' Update Caption for check box
      If chkDensity.Checked Then
         lblValue.Text = "Uplink Max Density Limit:"
         lblValueUnit.Text = "dBW/Hz"
      Else
         lblValue.Text = "Uplink Max Power Limit:"
         lblValueUnit.Text = "dBW"
      End If
      RaiseEvent DataChanged(Me, EventArgs.Empty)
   End Sub
End Class
