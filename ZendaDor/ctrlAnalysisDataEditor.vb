' Shows one gNoticeData, gBeamData, gGroupData, gEmissionData or gAssociatedEarthStationData
' object in a property grid, lets the user edit or reset its properties, and announces each
' accepted change through PropertyValueChanged with an undo label. An Initialize overload must run
' first; it puts the object in Data and binds it to the grid. Grid edits pass through the object's
' ValidateUpdate before the change is raised. The context menu resets the selected property, with
' a caption built from ResetValueString. Events raised by notice and beam objects are re-raised by
' this control with itself as sender.
Imports System.ComponentModel

Public Class ctrlAnalysisDataEditor

    ''' <summary>
    ''' The object being edited, typed as Object so any of the five data kinds can be stored. Every
    ''' handler below inspects its runtime type to pick the matching branch.
    ''' </summary>
    Public Data As Object
    Public Event PropertyValueChanged As EventHandler(Of ctrlAnalysisData.ChangedEventArgs)
    Public Event MoveOrbitalPositionRoutine As EventHandler(Of Coordination.Data.gNoticeData.MoveEventArgs)
    Public Event RequestNoticeData As EventHandler(Of Coordination.Data.gBeamData.RequestNoticeEventArgs)

    ''' <summary>
    ''' When False, grid edits are rolled back to their old value and the user is told the data
    ''' cannot be edited. Reset through the context menu does not check this flag.
    ''' </summary>
    Public blnEditable As Boolean = True
    ''' <summary>
    ''' Only the gEmissionData overload of Initialize sets this. Only the emission branches read it,
    ''' to decide whether UpdateLockedPowerPSD runs after an edit or reset.
    ''' </summary>
    Public blnLockPowerPSD As Boolean = True

    ''' <summary>
    ''' Binds the result of obj.Clone rather than obj itself. It also subscribes to that object's
    ''' MoveOrbitalPositionRoutine so the event can be forwarded to listeners of this control.
    ''' </summary>
    Public Sub Initialize(ByVal strTitle As String, ByVal obj As Coordination.Data.gNoticeData)
        Me.group.Text = strTitle
        Me.Data = obj.Clone
        AddHandler DirectCast(Me.Data, Coordination.Data.gNoticeData).MoveOrbitalPositionRoutine, AddressOf MoveOrbitalPositionRoutineLocal

        Me.pg.SelectedObject = Me.Data
    End Sub

    ''' <summary>
    ''' Binds the clone of a beam and hooks its RequestNoticeData event, so the owner of this
    ''' control can answer requests for notice data.
    ''' </summary>
    Public Sub Initialize(ByVal strTitle As String, ByVal obj As Coordination.Data.gBeamData)
        Me.group.Text = strTitle
        Me.Data = obj.Clone
        AddHandler DirectCast(Me.Data, Coordination.Data.gBeamData).RequestNoticeData, AddressOf RequestNoticeDataLocal
        Me.pg.SelectedObject = Me.Data

    End Sub

    Public Sub Initialize(ByVal strTitle As String, ByVal obj As Coordination.Data.gGroupData)
        Me.group.Text = strTitle
        Me.Data = obj.Clone
        Me.pg.SelectedObject = Me.Data
    End Sub

    ''' <summary>
    ''' Besides binding the clone, this stores the power/PSD lock flag that the edit and reset
    ''' handlers use for emissions.
    ''' </summary>
    Public Sub Initialize(ByVal strTitle As String, ByVal obj As Coordination.Data.gEmissionData, ByVal _blnLockPowerPSD As Boolean)
        Me.group.Text = strTitle
        Me.Data = obj.Clone
        Me.blnLockPowerPSD = _blnLockPowerPSD
        Me.pg.SelectedObject = Me.Data
    End Sub

    Public Sub Initialize(ByVal strTitle As String, ByVal obj As Coordination.Data.gAssociatedEarthStationData)
        Me.group.Text = strTitle
        ' Unlike the other overloads, this keeps the passed object itself, so grid edits act
        ' directly on the caller's instance.
        Me.Data = obj
        Me.pg.SelectedObject = Me.Data
    End Sub

    ''' <summary>
    ''' Raised after a validated edit or a reset. The ChangedEventArgs carry Data and the action
    ''' text, for example "Modify " followed by the display name from PropertyName.
    ''' </summary>
    Protected Overridable Sub OnPropertyValueChanged(ByVal e As ctrlAnalysisData.ChangedEventArgs)
        RaiseEvent PropertyValueChanged(Me, e)
    End Sub

    Protected Overridable Sub OnRequestNoticeData(ByVal e As Coordination.Data.gBeamData.RequestNoticeEventArgs)
        RaiseEvent RequestNoticeData(Me, e)
    End Sub

    Protected Overridable Sub OnMoveOrbitalPositionRoutine(ByVal e As Coordination.Data.gNoticeData.MoveEventArgs)
        RaiseEvent MoveOrbitalPositionRoutine(Me, e)
    End Sub


    ''' <summary>
    ''' Called whenever the grid selection changes. It lets the data object react to the newly
    ''' selected item, then refreshes the grid while keeping that item selected. A gNoticeData gets
    ''' only the refresh, with no UpdateSelected call.
    ''' </summary>
    Private Sub UpdateSelected(obj As GridItem)
        If Me.Data IsNot Nothing Then
            ' These checks use TypeOf, which also matches subclasses, whereas the edit and reset
            ' handlers compare exact types.
            If TypeOf (Me.Data) Is Coordination.Data.gBeamData Then
                DirectCast(Me.Data, Coordination.Data.gBeamData).UpdateSelected(obj)
            End If
            If TypeOf (Me.Data) Is Coordination.Data.gGroupData Then
                DirectCast(Me.Data, Coordination.Data.gGroupData).UpdateSelected(obj)
            End If
            If TypeOf (Me.Data) Is Coordination.Data.gEmissionData Then
                DirectCast(Me.Data, Coordination.Data.gEmissionData).UpdateSelected(obj)
            End If
            If TypeOf (Me.Data) Is Coordination.Data.gAssociatedEarthStationData Then
                DirectCast(Me.Data, Coordination.Data.gAssociatedEarthStationData).UpdateSelected(obj)
            End If
            Me.pg.RefreshKeepSelection(obj)
        End If
    End Sub

    ''' <summary>
    ''' Re-raises the beam's request with this control as sender. Listeners therefore subscribe once
    ''' to the control rather than to each cloned data object.
    ''' </summary>
    Private Sub RequestNoticeDataLocal(ByVal sender As Object, ByVal e As Coordination.Data.gBeamData.RequestNoticeEventArgs)
        OnRequestNoticeData(e)
    End Sub

    Private Sub MoveOrbitalPositionRoutineLocal(ByVal sender As Object, ByVal e As Coordination.Data.gNoticeData.MoveEventArgs)
        OnMoveOrbitalPositionRoutine(e)
    End Sub

    Private Sub pg_SelectedGridItemChanged(sender As Object, e As System.Windows.Forms.SelectedGridItemChangedEventArgs) Handles pg.SelectedGridItemChanged
        Call UpdateSelected(Me.pg.SelectedGridItem)
    End Sub

    ''' <summary>
    ''' By the time this handler runs, the grid has already written the new value into the selected
    ''' object. The branches below only validate the change and announce it.
    ''' </summary>
    Private Sub pg_PropertyValueChanged(ByVal s As Object, ByVal e As PropertyValueChangedEventArgs) Handles pg.PropertyValueChanged

        If Me.blnEditable = True Then


            If Me.pg.SelectedObject IsNot Nothing Then
                ' The internal property name, used both to look up the display name for the undo
                ' label and to single out OrbitalPosition.
                Dim strPropName As String = e.ChangedItem.PropertyDescriptor.Name
                Dim objType As Type = Me.pg.SelectedObject.GetType

                ' Exact type equality is used, so an instance of a subclass of these types matches
                ' no branch. In that case nothing is raised, and the grid is only refreshed.
                If objType = GetType(Coordination.Data.gNoticeData) Then
                    'data of notice
                    Dim obj As Coordination.Data.gNoticeData = CType(Me.pg.SelectedObject, Coordination.Data.gNoticeData)
                    Dim strAction As String = "Modify " & obj.PropertyName(strPropName)
                    ' The change is announced only when ValidateUpdate returns True. Otherwise no
                    ' PropertyValueChanged event is raised for this edit.
                    If obj.ValidateUpdate(e) Then
                        'In case of the property 'OrbitalPosition', the satellite graph is responsible for declaring the Undo/Redo event:
                        If strPropName = "OrbitalPosition" Then strAction = ""
                        OnPropertyValueChanged(New ctrlAnalysisData.ChangedEventArgs(Me.Data, strAction))
                    End If
                ElseIf objType = GetType(Coordination.Data.gBeamData) Then
                    'data of beam
                    Dim obj As Coordination.Data.gBeamData = CType(Me.pg.SelectedObject, Coordination.Data.gBeamData)
                    Dim strAction As String = "Modify " & obj.PropertyName(strPropName)
                    If obj.ValidateUpdate(e) Then
                        OnPropertyValueChanged(New ctrlAnalysisData.ChangedEventArgs(Me.Data, strAction))
                    End If
                ElseIf objType = GetType(Coordination.Data.gGroupData) Then
                    'data of group
                    Dim obj As Coordination.Data.gGroupData = CType(Me.pg.SelectedObject, Coordination.Data.gGroupData)
                    Dim strAction As String = "Modify " & obj.PropertyName(strPropName)
                    If obj.ValidateUpdate(e) Then
                        OnPropertyValueChanged(New ctrlAnalysisData.ChangedEventArgs(Me.Data, strAction))
                    End If
                ElseIf objType = GetType(Coordination.Data.gEmissionData) Then
                    Dim obj As Coordination.Data.gEmissionData = CType(Me.pg.SelectedObject, Coordination.Data.gEmissionData)
                    ' The snapshot is taken before ValidateUpdate runs. UpdateLockedPowerPSD
                    ' therefore receives the object's state from before validation, together with
                    ' the name of the changed property.
                    Dim oldValue As Coordination.Data.gEmissionData = obj.Clone
                    Dim strAction As String = "Modify " & obj.PropertyName(strPropName)
                    If obj.ValidateUpdate(e) Then
                        If blnLockPowerPSD = True Then obj.UpdateLockedPowerPSD(oldValue, strPropName)
                        OnPropertyValueChanged(New ctrlAnalysisData.ChangedEventArgs(Me.Data, strAction))

                    End If

                ElseIf objType = GetType(Coordination.Data.gAssociatedEarthStationData) Then
                    'data of associated earth station
                    Dim obj As Coordination.Data.gAssociatedEarthStationData = CType(Me.pg.SelectedObject, Coordination.Data.gAssociatedEarthStationData)
                    Dim strAction As String = "Modify " & obj.PropertyName(strPropName)
                    If obj.ValidateUpdate(e) Then
                        OnPropertyValueChanged(New ctrlAnalysisData.ChangedEventArgs(Me.Data, strAction))


                    End If
                End If

                ' Redraws the grid so that values changed by ValidateUpdate or
                ' UpdateLockedPowerPSD are shown.
                Me.pg.Refresh()

            End If
        Else
            ' Undoes the edit by writing e.OldValue back through the same property descriptor. The
            ' warning is shown only after that.
            e.ChangedItem.PropertyDescriptor.SetValue(Me.pg.SelectedObject, e.OldValue)
            Call Main.MessageBox(ParentForm, "ctrlAnalysisDataEditor.CannotEdit", "Cannot Edit Data", frmMessage.enumMessage.typExclamation, "The data is not editable.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Resets the selected property to its default through PropertyDescriptor.ResetValue, then
    ''' raises PropertyValueChanged with a "Reset " label. For OrbitalPosition the label is empty,
    ''' as on edit.
    ''' </summary>
    Private Sub mnuReset_Click(sender As Object, e As EventArgs) Handles mnuReset.Click
        Dim objItem As GridItem = Me.pg.SelectedGridItem
        ' This relies on context_Opening, which disables the menu item when no item or no property
        ' descriptor is selected.
        Dim strPropName As String = objItem.PropertyDescriptor.Name


        If Me.Data IsNot Nothing Then

            Dim objType As Type = Me.Data.GetType()
            If objType = GetType(Coordination.Data.gNoticeData) Then
                'object is a notice
                Dim obj As Coordination.Data.gNoticeData = CType(Me.Data, Coordination.Data.gNoticeData)
                Dim strAction As String = "Reset " & obj.PropertyName(strPropName)
                objItem.PropertyDescriptor.ResetValue(obj)
                'In case of the property 'OrbitalPosition', the pg is responsible for declaring the Undo/Redo event:
                If strPropName = "OrbitalPosition" Then strAction = ""
                OnPropertyValueChanged(New ctrlAnalysisData.ChangedEventArgs(Me.Data, strAction))
            ElseIf objType = GetType(Coordination.Data.gBeamData) Then
                'object is a beam
                Dim obj As Coordination.Data.gBeamData = CType(Me.Data, Coordination.Data.gBeamData)
                Dim strAction As String = "Reset " & obj.PropertyName(strPropName)
                objItem.PropertyDescriptor.ResetValue(obj)
                OnPropertyValueChanged(New ctrlAnalysisData.ChangedEventArgs(Me.Data, strAction))
            ElseIf objType = GetType(Coordination.Data.gGroupData) Then
                'object is a group
                Dim obj As Coordination.Data.gGroupData = CType(Me.Data, Coordination.Data.gGroupData)
                Dim strAction As String = "Reset " & obj.PropertyName(strPropName)
                objItem.PropertyDescriptor.ResetValue(obj)
                OnPropertyValueChanged(New ctrlAnalysisData.ChangedEventArgs(Me.Data, strAction))
            ElseIf objType = GetType(Coordination.Data.gEmissionData) Then 'object is a Emission 
                Dim obj As Coordination.Data.gEmissionData = CType(Me.Data, Coordination.Data.gEmissionData)
                ' As on edit, the state is captured before the reset, so UpdateLockedPowerPSD can
                ' compare against it.
                Dim oldvalue As Coordination.Data.gEmissionData = obj.Clone
                Dim strAction As String = "Reset " & obj.PropertyName(strPropName)
                objItem.PropertyDescriptor.ResetValue(obj)
                If blnLockPowerPSD = True Then obj.UpdateLockedPowerPSD(oldvalue, strPropName)
                OnPropertyValueChanged(New ctrlAnalysisData.ChangedEventArgs(Me.Data, strAction))
            ElseIf objType = GetType(Coordination.Data.gAssociatedEarthStationData) Then

                'object is an associated earth station
                Dim obj As Coordination.Data.gAssociatedEarthStationData = CType(Me.Data, Coordination.Data.gAssociatedEarthStationData)
                Dim strAction As String = "Reset " & obj.PropertyName(strPropName)
                objItem.PropertyDescriptor.ResetValue(obj)
                OnPropertyValueChanged(New ctrlAnalysisData.ChangedEventArgs(Me.Data, strAction))


            End If
        End If
        ' Runs even when Data is Nothing or no branch matched, so the grid always redraws after a
        ' reset.
        Me.pg.Refresh()

    End Sub

    ''' <summary>
    ''' Sets the reset item's caption and enabled state for the currently selected grid item each
    ''' time the menu opens.
    ''' </summary>
    Private Sub context_Opening(sender As Object, e As CancelEventArgs) Handles context.Opening
        Dim obj As GridItem = Me.pg.SelectedGridItem
        Dim strValue As String = ""
        Dim blnCanReset As Boolean = False
        ' With no selection, or with a category row that has no descriptor, the item is shown as
        ' plain "Reset" and disabled.
        If obj Is Nothing OrElse obj.PropertyDescriptor Is Nothing Then
            Me.mnuReset.Text = "Reset"
            Me.mnuReset.Enabled = False
            Exit Sub
        End If

        Dim objType As Type = Me.Data.GetType
        If objType = GetType(Coordination.Data.gNoticeData) Then
            'object is a notice
            Dim o As Coordination.Data.gNoticeData = CType(Me.Data, Coordination.Data.gNoticeData)
            strValue = o.ResetValueString(obj)
            ' The item can be reset only when ShouldSerializeValue returns False for the current
            ' object. strValue is the text from ResetValueString for the selected item.
            blnCanReset = Not obj.PropertyDescriptor.ShouldSerializeValue(o)
        ElseIf objType = GetType(Coordination.Data.gBeamData) Then
            'object is a beam
            Dim o As Coordination.Data.gBeamData = CType(Me.Data, Coordination.Data.gBeamData)
            strValue = o.ResetValueString(obj)
            blnCanReset = Not obj.PropertyDescriptor.ShouldSerializeValue(o)
        ElseIf objType = GetType(Coordination.Data.gGroupData) Then
            'object is a group
            Dim o As Coordination.Data.gGroupData = CType(Me.Data, Coordination.Data.gGroupData)
            strValue = o.ResetValueString(obj)
            blnCanReset = Not obj.PropertyDescriptor.ShouldSerializeValue(o)
        ElseIf objType = GetType(Coordination.Data.gEmissionData) Then
            'object is an emission
            Dim o As Coordination.Data.gEmissionData = CType(Me.Data, Coordination.Data.gEmissionData)
            strValue = o.ResetValueString(obj)
            blnCanReset = Not obj.PropertyDescriptor.ShouldSerializeValue(o)
        ElseIf objType = GetType(Coordination.Data.gAssociatedEarthStationData) Then
            'object is an associated earth station
            Dim o As Coordination.Data.gAssociatedEarthStationData = CType(Me.Data, Coordination.Data.gAssociatedEarthStationData)
            strValue = o.ResetValueString(obj)
            blnCanReset = Not obj.PropertyDescriptor.ShouldSerializeValue(o)

        End If

        ' For example, if ResetValueString returns "", the caption becomes "Reset to '(none)'". If
        ' it returns "0", the caption is "Reset to '0'". A type that matches no branch leaves
        ' blnCanReset False.
        If blnCanReset = True Then
            If strValue = "" Then strValue = "(none)"
            Me.mnuReset.Text = "Reset to '" & strValue & "'"
        Else
            Me.mnuReset.Text = "Reset"
        End If
        Me.mnuReset.Enabled = blnCanReset

    End Sub
End Class
