Public Class ctrlConstraintDownlinkInterfererMaxEIRP
    Implements frmConstraint.iConstraintControl

#Region "Member Variables"

#End Region

#Region "Events"
    Public Event DataChanged As System.EventHandler Implements frmConstraint.iConstraintControl.DataChanged
#End Region

#Region "Properties"
    ''' <summary>
    ''' Gets the condition data.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Data() As Constraint.iCondition Implements frmConstraint.iConstraintControl.Data
        Get
            Dim objResult As Constraint.iCondition
            Dim sng As Single

            ' Parsing follows the current culture. Empty or non-numeric text yields the default
            ' constraint, dropping both the typed value and the density choice.
            If Single.TryParse(Me.txtValue.Text, sng) Then
                objResult = New Constraint.ConstraintDownlinkInterfererMaxEIRP(sng, Me.chkDensity.Checked)
            Else
                objResult = New Constraint.ConstraintDownlinkInterfererMaxEIRP
            End If

            Return objResult
        End Get
    End Property
#End Region

#Region "Methods"
    ''' <summary>
    ''' Initializes the controls
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <remarks></remarks>
    Public Sub Initialize(ByVal obj As Constraint.iCondition) Implements frmConstraint.iConstraintControl.Initialize
        ' Other condition types are ignored and the controls keep whatever they showed before.
        If TypeOf (obj) Is Constraint.ConstraintDownlinkInterfererMaxEIRP Then
            Dim objConst As Constraint.ConstraintDownlinkInterfererMaxEIRP = CType(obj, Constraint.ConstraintDownlinkInterfererMaxEIRP)

            ' Setting Text runs validation and raises DataChanged. Setting Checked raises it only
            ' if the value actually changes.
            Me.txtValue.Text = objConst.Data.ToString
            Me.chkDensity.Checked = objConst.blnDensity
        End If
    End Sub
    ''' <summary>
    ''' Return whether the control contains an error
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsError() As Boolean Implements frmConstraint.iConstraintControl.IsError
        ValidateData()
        Return Me.err.GetError(Me.txtValue) <> ""
    End Function

    ''' <summary>
    ''' Validates the data
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ValidateData()
        Dim sng As Single

        If Single.TryParse(Me.txtValue.Text, sng) Then
            Me.err.SetError(Me.txtValue, "")
        Else
            Me.err.SetError(Me.txtValue, "Value must be numeric.")
        End If
    End Sub
#End Region

#Region "Control Events"
    ''' <summary>
    ''' Handle changes to the Density check box
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub chkDensity_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDensity.CheckedChanged
        ' Only the labels change; the entered number is not converted between dBW/Hz and dBW.
        If Me.chkDensity.Checked Then
            Me.lblValue.Text = "Downlink Max EIRP Density Limit:"
            Me.lblValueUnit.Text = "dBW/Hz"
        Else
            Me.lblValue.Text = "Downlink Max EIRP Limit:"
            Me.lblValueUnit.Text = "dBW"
        End If

        RaiseEvent DataChanged(Me, EventArgs.Empty)
    End Sub
    ''' <summary>
    ''' Handles changes in the value text box
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txtValue_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtValue.TextChanged
        ' Validate first so DataChanged listeners that call IsError see the current state.
        ValidateData()
        RaiseEvent DataChanged(Me, EventArgs.Empty)
    End Sub
#End Region

End Class
