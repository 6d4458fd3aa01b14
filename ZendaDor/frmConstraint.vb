''' <summary>
''' Edits one Constraint in a dialog. Initialize sets _Data from a clone of the given constraint, or
''' from a new one whose condition is a ConstraintDownlinkInterfererMaxEIRP. DisplayData then picks
''' an editor control by the condition's exact runtime type and hosts it in pnlData, and the
''' editor's DataChanged event keeps the OK button in step with its IsError result. Reading Data
''' copies the edited condition and, when shown, the scope back into _Data. Initialize must run
''' before Data is read, because _Data starts as Nothing.
''' </summary>
Public Class frmConstraint
    ''' <summary>
    ''' Every hosted editor implements this contract: Initialize loads a condition, Data returns the
    ''' edited condition, IsError decides whether OK is enabled, and DataChanged lets the form
    ''' recheck IsError after each edit.
    ''' </summary>
    Public Interface iConstraintControl
        Sub Initialize(ByVal obj As Constraint.iCondition)
        ReadOnly Property Data() As Constraint.iCondition
        Function IsError() As Boolean
        Event DataChanged As EventHandler
    End Interface

#Region "Local variable(s)"
    ''' <summary>
    ''' Working constraint, set from obj.Clone in Initialize and refreshed from the controls each
    ''' time Data is read.
    ''' </summary>
    Private _Data As Constraint
    ''' <summary>
    ''' Defaults to True, but the split panel only changes when the ShowScope property is set.
    ''' </summary>
    Private _showScope As Boolean = True
    ''' <summary>
    ''' Editor chosen by DisplayData. It stays Nothing when the condition type matches no branch.
    ''' </summary>
    Private objControl As System.Windows.Forms.Control
#End Region

#Region "Propertie(s)"
    ''' <summary>
    ''' The getter rebuilds _Data from the controls on each read. The condition is replaced only
    ''' when an editor is hosted. The scope comes from ctrlScope when shown and is set to Nothing
    ''' when hidden, so a hidden scope is cleared rather than kept.
    ''' </summary>
    Public Property Data() As Constraint
        Get
            If TypeOf objControl Is iConstraintControl Then
                Dim obj As iConstraintControl = CType(objControl, iConstraintControl)
                _Data.objCondition = obj.Data
            End If
            If Me.ShowScope = True Then
                _Data.objScope = Me.ctrlScope.Data
            Else
                _Data.objScope = Nothing
            End If
            Return _Data
        End Get
        Set(ByVal value As Constraint)
            _Data = value
        End Set
    End Property

    Public Property ShowScope() As Boolean
        Get
            Return _showScope
        End Get
        Set(ByVal value As Boolean)
            _showScope = value
            ' Collapses the split's second panel whenever the scope is hidden.
            Me.split.Panel2Collapsed = Not (_showScope)
        End Set
    End Property
#End Region

#Region "Public Sub and Function"
    Public Sub Initialize(ByVal obj As Constraint, Optional ByVal blnShowScope As Boolean = True)
        ' A Nothing argument yields a default constraint with a concrete condition, so DisplayData
        ' has a type to match.
        If obj Is Nothing Then
            obj = New Constraint
            obj.objCondition = New Constraint.ConstraintDownlinkInterfererMaxEIRP
        End If
        _Data = obj.Clone
        Me.ShowScope = blnShowScope
        Me.DisplayData()
        ' The scope editor is initialized only when visible. When hidden it is left untouched, and
        ' Data returns a Nothing scope anyway.
        If Me.ShowScope = True Then
            Me.ctrlScope.Initialize(obj.objScope)
        End If
    End Sub
#End Region

#Region "Private Sub and Function"
    Private Sub DisplayData()
        ' Types are compared exactly, so a subclass of a listed condition matches no branch. A
        ' Nothing condition makes GetType throw.
        Dim objType As Type = _Data.objCondition.GetType
        If objType Is GetType(Constraint.ConstraintDownlinkInterfererMaxEIRP) Then
            objControl = New ctrlConstraintDownlinkInterfererMaxEIRP()
        ElseIf objType Is GetType(Constraint.ConstraintDownlinkInterfererMaxEIRPTowardGSO) Then
            objControl = New ctrlConstraintDownlinkInterfererMaxEIRPTowardGSO()
        ElseIf objType Is GetType(Constraint.ConstraintDownlinkInterfererMaxPower) Then
            objControl = New ctrlConstraintDownlinkInterfererMaxPower()
        ElseIf objType Is GetType(Constraint.ConstraintDownlinkInterfererMaxPFD) Then
            objControl = New ctrlConstraintDownlinkInterfererMaxPFD()
        ElseIf objType Is GetType(Constraint.ConstraintDownlinkVictimESOffAxisLimit) Then
            objControl = New ctrlConstraintDownlinkVictimESOffAxisLimit()
        ElseIf objType Is GetType(Constraint.ConstraintDownlinkVictimMinEIRP) Then
            objControl = New ctrlConstraintDownlinkVictimMinEIRP()
        ElseIf objType Is GetType(Constraint.ConstraintDownlinkVictimMinPower) Then
            objControl = New ctrlConstraintDownlinkVictimMinPower()
        ElseIf objType Is GetType(Constraint.ConstraintDownlinkVictimMinPFD) Then
            objControl = New ctrlConstraintDownlinkVictimMinPFD()
        ElseIf objType Is GetType(Constraint.ConstraintUplinkInterfererESOffAxisLimit) Then
            objControl = New ctrlConstraintUplinkInterfererESOffAxisLimit()
        ElseIf objType Is GetType(Constraint.ConstraintUplinkInterfererMaxOffAxisEIRP) Then
            objControl = New ctrlConstraintUplinkInterfererMaxOffAxisEIRP()
        ElseIf objType Is GetType(Constraint.ConstraintUplinkInterfererMaxOffAxisEIRPPlusX) Then
            objControl = New ctrlConstraintUplinkInterfererMaxOffAxisEIRPPlusX()
        ElseIf objType Is GetType(Constraint.ConstraintUplinkInterfererMaxPower) Then
            objControl = New ctrlConstraintUplinkInterfererMaxPower()
        ElseIf objType Is GetType(Constraint.ConstraintUplinkVictimMinEIRP) Then
            objControl = New ctrlConstraintUplinkVictimMinEIRP()
        ElseIf objType Is GetType(Constraint.ConstraintUplinkVictimMinPower) Then
            objControl = New ctrlConstraintUplinkVictimMinPower()
        ElseIf objType Is GetType(Constraint.ConstraintRequiredCICap) Then
            objControl = New ctrlConstraintGeneralRequiredCICap()
        ElseIf objType Is GetType(Constraint.ConstraintDigitalRequiredCI) Then
            objControl = New ctrlConstraintGeneralDigitalRequiredCI()
        End If

        ' TypeOf on Nothing is False, so an unmatched type adds no editor and leaves OK in its
        ' designer state.
        If TypeOf objControl Is iConstraintControl Then
            Dim myUC As iConstraintControl = CType(objControl, iConstraintControl)
            myUC.Initialize(_Data.objCondition)
            ' OK starts out reflecting whether the loaded condition is already in error, before
            ' any edit.
            btnOK.Enabled = Not myUC.IsError
            ' A handler is attached each time DisplayData runs.
            AddHandler myUC.DataChanged, AddressOf DataChanged
            objControl.Dock = DockStyle.Fill
            pnlData.Controls.Add(objControl)
            objControl.Visible = True
        End If
    End Sub
#End Region

#Region "Events Handler"
    Private Sub frm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Application settings
        APP_SETTINGS.LoadFormSettings(Me, Me.Name, False)
    End Sub

    Private Sub frm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Layout is saved only when the form closes with OK and no earlier handler has cancelled
        ' the close.
        If (Me.DialogResult = Windows.Forms.DialogResult.OK) AndAlso (e.Cancel = False) Then
            ' Application settings
            APP_SETTINGS.SaveFormSettings(Me, Me.Name, False, False)
        End If
    End Sub

    Private Sub DataChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Runs on every editor change. For example, an edit that makes IsError True disables OK
        ' until a later edit clears it.
        If TypeOf objControl Is iConstraintControl Then
            Dim myUC As iConstraintControl = CType(objControl, iConstraintControl)
            btnOK.Enabled = Not myUC.IsError
        End If
    End Sub
#End Region
End Class
