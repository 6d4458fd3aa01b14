' A user control that edits an uplink victim minimum power constraint through a numeric text box
' and a density check box. Initialize fills both controls from a constraint of the matching type,
' and Data builds a fresh constraint from them. Each edit revalidates the text, sets or clears the
' message on err, and raises DataChanged. IsError re-runs the same validation and reports whether
' a message remains.
Imports System.Windows.Forms

''' <summary>
''' Summary description for ctrlConstraintUplinkVictimMinPower.
''' </summary>
Public Class ctrlConstraintUplinkVictimMinPower
    Inherits System.Windows.Forms.UserControl
    Implements frmConstraint.iConstraintControl

#Region "Private Variables"


#End Region

#Region "Properties"

    Public Event DataChanged As EventHandler Implements frmConstraint.iConstraintControl.DataChanged

    Public ReadOnly Property Data() As Constraint.iCondition Implements frmConstraint.iConstraintControl.Data
        Get

            Dim sngValue As Single

            ' Parsing follows the current culture, so "12.5" yields 12.5; text such as "abc" falls
            ' back to the default constraint instead of failing.
            If Single.TryParse(txtValue.Text, sngValue) = True Then

                Return New Constraint.ConstraintUplinkVictimMinPower(sngValue, chkDensity.Checked)

            Else
                'Uses the default value
                Return New Constraint.ConstraintUplinkVictimMinPower()

            End If

        End Get
    End Property

#End Region

#Region "Public Functions"

    Public Sub Initialize(ByVal obj As Constraint.iCondition) Implements frmConstraint.iConstraintControl.Initialize

        ' A constraint of any other type is ignored, leaving the controls as they were.
        If TypeOf obj Is Constraint.ConstraintUplinkVictimMinPower Then

            Dim objConstraint As Constraint.ConstraintUplinkVictimMinPower
            objConstraint = obj

            txtValue.Text = objConstraint.Data.ToString
            chkDensity.Checked = objConstraint.blnDensity

        End If

    End Sub

    Public Function IsError() As Boolean Implements frmConstraint.iConstraintControl.IsError

        Call ValidateData()
        ' An empty message means valid. Validating first makes the result match the current text
        ' even if TextChanged never fired.
        If err.GetError(txtValue) <> "" Then
            Return True
        Else
            Return False
        End If

    End Function

#End Region

#Region "Private Functions"

    Private Sub ValidateData()

        Dim sngValue As Single

        If Single.TryParse(txtValue.Text, sngValue) = True Then
            err.SetError(txtValue, "")
        Else
            err.SetError(txtValue, "Value must be numeric.")
        End If

    End Sub

#End Region

    Private Sub txtValue_TextChanged(sender As Object, e As EventArgs) Handles txtValue.TextChanged

        Call ValidateData()
        RaiseEvent DataChanged(Me, EventArgs.Empty)

    End Sub

    Private Sub chkDensity_CheckedChanged(sender As Object, e As EventArgs) Handles chkDensity.CheckedChanged

        ' Only the label and unit change; the number in txtValue is not converted.
        If chkDensity.Checked Then
            lblValue.Text = "Uplink Min Density Limit:"
            lblValueUnit.Text = "dBW/Hz"
        Else
            lblValue.Text = "Uplink Min Power Limit:"
            lblValueUnit.Text = "dBW"
        End If

        RaiseEvent DataChanged(Me, EventArgs.Empty)

    End Sub

End Class
