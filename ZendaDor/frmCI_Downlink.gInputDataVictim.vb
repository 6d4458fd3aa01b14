' Supports editing a victim's input set in a property grid. It deep-copies the set, validates
' edits, and swaps the shown text between stored expressions and values. It also reports which
' edits need recalculation, builds undo labels, and supplies serialization and reset defaults.
' Each grid-facing method identifies a row by its property name and by the name of its parent row.
' Rows under Notice, Beam, Group, Emiss or ES go to that sub-object, and root rows (empty parent
' name) are handled here. Root numeric fields come in groups of four (the shown string, _Default,
' _Maths and _Value), which UpdateSelected and ResetValueString read together.
Imports System.Runtime.Serialization
Imports ZendaDor.Coordination.Data

Partial Public Class frmCI_Downlink
    Inherits frmDock
    Implements frmDockInterface

    Partial Public Class gInputDataVictim
        Implements ISerializable

        ''' <summary>
        ''' Produces a copy in which the five sub-objects are each duplicated through their own
        ''' Clone, so edits to them on the copy do not reach this instance. Expects all five to be
        ''' set, since Clone is called on each without a null check.
        ''' </summary>
        Public Function Clone() As gInputDataVictim
            Clone = New gInputDataVictim
            With Clone
                'Make New References
                .Notice = Me.Notice.Clone
                .Beam = Me.Beam.Clone
                .Group = Me.Group.Clone
                .Emiss = Me.Emiss.Clone
                .ES = Me.ES.Clone

                ' FreqData is rebuilt from its Data through the Frequencies constructor rather
                ' than shared. When either FreqData or its Data is Nothing, the copy gets Nothing,
                ' so a Frequencies object without Data is not carried over.
                If Me.FreqData IsNot Nothing AndAlso Me.FreqData.Data IsNot Nothing Then
                    .FreqData = New Frequencies(Me.FreqData.Data, False, 0L)
                Else
                    .FreqData = Nothing
                End If
                If Me.FreqData_Default IsNot Nothing AndAlso Me.FreqData_Default.Data IsNot Nothing Then
                    .FreqData_Default = New Frequencies(Me.FreqData_Default.Data, False, 0L)
                Else
                    .FreqData_Default = Nothing
                End If
                ' The four fields of each numeric input are copied as a set, so UpdateSelected and
                ' ResetValueString on the copy find the same shown string, default, stored
                ' expression and value.
                .Freq = Me.Freq
                .Freq_Default = Me.Freq_Default
                .Freq_Maths = Me.Freq_Maths
                .Freq_Value = Me.Freq_Value
                .OverlapBW = Me.OverlapBW
                .OverlapBW_Default = Me.OverlapBW_Default
                .OverlapBW_Maths = Me.OverlapBW_Maths
                .OverlapBW_Value = Me.OverlapBW_Value
                .AdditionalIsolation = Me.AdditionalIsolation
                .AdditionalIsolation_Default = Me.AdditionalIsolation_Default
                .AdditionalIsolation_Maths = Me.AdditionalIsolation_Maths
                .AdditionalIsolation_Value = Me.AdditionalIsolation_Value
                .BWAdjustmentFactor = Me.BWAdjustmentFactor
                .BWAdjustmentFactor_Default = Me.BWAdjustmentFactor_Default
                .BWAdjustmentFactor_Maths = Me.BWAdjustmentFactor_Maths
                .BWAdjustmentFactor_Value = Me.BWAdjustmentFactor_Value
                .RequiredCI = Me.RequiredCI
                .RequiredCI_Default = Me.RequiredCI_Default
                .RequiredCI_Maths = Me.RequiredCI_Maths
                .RequiredCI_Value = Me.RequiredCI_Value
                .Note = Me.Note
                .Note_Default = Me.Note_Default
            End With
        End Function

        ''' <summary>
        ''' Called after the grid has already written the new value, and returns True to keep it.
        ''' The row is routed by its parent's property name, so a row for Beam's Gain is handed to
        ''' the Beam object's own ValidateUpdate.
        ''' </summary>
        Public Function ValidateUpdate(ByVal obj As PropertyValueChangedEventArgs) As Boolean
            Dim myName As String = obj.ChangedItem.PropertyDescriptor.Name
            Dim myParentName As String = ""
            ' Root rows have no parent descriptor, which leaves myParentName empty and selects the
            ' root case below.
            If obj.ChangedItem.Parent IsNot Nothing AndAlso obj.ChangedItem.Parent.PropertyDescriptor IsNot Nothing Then myParentName = obj.ChangedItem.Parent.PropertyDescriptor.Name
            Dim myValue As Object = obj.ChangedItem.Value
            ValidateUpdate = False

            Select Case myParentName
                Case "Notice"
                    ' The TypeOf check guards the cast. If the parent value is some other type,
                    ' the result stays False.
                    If TypeOf (obj.ChangedItem.Parent.Value) Is gNoticeData Then ValidateUpdate = DirectCast(obj.ChangedItem.Parent.Value, gNoticeData).ValidateUpdate(obj)
                Case "Beam"
                    If TypeOf (obj.ChangedItem.Parent.Value) Is gBeamData Then ValidateUpdate = DirectCast(obj.ChangedItem.Parent.Value, gBeamData).ValidateUpdate(obj)
                Case "Group"
                    If TypeOf (obj.ChangedItem.Parent.Value) Is gGroupData Then ValidateUpdate = DirectCast(obj.ChangedItem.Parent.Value, gGroupData).ValidateUpdate(obj)
                Case "Emiss"
                    If TypeOf (obj.ChangedItem.Parent.Value) Is gEmissionData Then ValidateUpdate = DirectCast(obj.ChangedItem.Parent.Value, gEmissionData).ValidateUpdate(obj)
                Case "ES"
                    If TypeOf (obj.ChangedItem.Parent.Value) Is gAssociatedEarthStationData Then ValidateUpdate = DirectCast(obj.ChangedItem.Parent.Value, gAssociatedEarthStationData).ValidateUpdate(obj)
                Case ""
                    ' Each root property has its own validator, which receives the new value. Any
                    ' unlisted name leads to the error dialog.
                    Select Case myName
                        Case "FreqData" : ValidateUpdate = ValidateUpdateFreqData(myValue)
                        Case "Freq" : ValidateUpdate = ValidateUpdateFreq(myValue)
                        Case "OverlapBW" : ValidateUpdate = ValidateUpdateOverlapBW(myValue)
                        Case "AdditionalIsolation" : ValidateUpdate = ValidateUpdateAdditionalIsolation(myValue)
                        Case "BWAdjustmentFactor" : ValidateUpdate = ValidateUpdateBWAdjustmentFactor(myValue)
                        Case "RequiredCI" : ValidateUpdate = ValidateUpdateRequiredCI(myValue)
                        Case "Note" : ValidateUpdate = ValidateUpdateNote(myValue)
                        Case Else
                            ' Button2 is the dialog's second button, "Contact Support", and
                            ' choosing it opens a support request that names the property.
                            ' "Cancel" only closes the dialog, and either way the edit is
                            ' rejected.
                            If Main.MessageBox(Nothing, "frmCIDownlink.gInputDataVictim.ValidateUpdate.UnknownValue", "Unknown Value", frmMessage.enumMessage.typError, "You have attempted to change a value which is not supported. Please contact support to help you solve this issue.", frmMessage.enumButton.Button1, "Cancel", "Contact Support", "", "", False) = frmMessage.enumButton.Button2 Then
                                Dim mySubject As String = "ZendaDor Support Request"
                                Dim myBody As String = "Error Message: frmCIDownlink.gInputDataVictim.ValidateUpdate.UnknownValue. Examined Value: '" & obj.ChangedItem.PropertyDescriptor.Name & "'"
                                Main.ContactSupport(mySubject, myBody)
                            End If
                            ValidateUpdate = False
                    End Select

                    ' A rejected root edit is undone by writing OldValue back through the
                    ' descriptor onto this object. Edits under the five sub-objects are not
                    ' written back at this point; only their verdict is returned.
                    If ValidateUpdate = False Then
                        obj.ChangedItem.PropertyDescriptor.SetValue(Me, obj.OldValue)
                    End If
                ' A parent name outside the five known sub-objects is reported like an unknown
                ' root property. It is rejected without writing the old value back.
                Case Else
                    If Main.MessageBox(Nothing, "frmCIDownlink.gInputDataVictim.ValidateUpdate.UnknownValue", "Unknown Value", frmMessage.enumMessage.typError, "You have attempted to change a value which is not supported. Please contact support to help you solve this issue.", frmMessage.enumButton.Button1, "Cancel", "Contact Support", "", "", False) = frmMessage.enumButton.Button2 Then
                        Dim mySubject As String = "ZendaDor Support Request"
                        Dim myBody As String = "Error Message: frmCIDownlink.gInputDataVictim.ValidateUpdate.UnknownValue. Examined Value: '" & obj.ChangedItem.PropertyDescriptor.Name & "'"
                        Main.ContactSupport(mySubject, myBody)
                    End If
                    ValidateUpdate = False
                    Exit Function
            End Select
        End Function

        ''' <summary>
        ''' Refreshes what the grid shows when the selection changes. Each sub-object gets the row
        ''' only when the row belongs to it and Nothing otherwise, so a sub-object that lost the
        ''' selection still updates its own display. Passing Nothing clears the selection
        ''' everywhere.
        ''' </summary>
        Public Sub UpdateSelected(ByVal obj As GridItem)
            If obj IsNot Nothing AndAlso TypeOf (obj.Parent.Value) Is gBeamData Then
                Me.Beam.UpdateSelected(obj)
            Else
                Me.Beam.UpdateSelected(Nothing)
            End If
            If obj IsNot Nothing AndAlso TypeOf (obj.Parent.Value) Is gGroupData Then
                Me.Group.UpdateSelected(obj)
            Else
                Me.Group.UpdateSelected(Nothing)
            End If
            If obj IsNot Nothing AndAlso TypeOf (obj.Parent.Value) Is gEmissionData Then
                Me.Emiss.UpdateSelected(obj)
            Else
                Me.Emiss.UpdateSelected(Nothing)
            End If
            If obj IsNot Nothing AndAlso TypeOf (obj.Parent.Value) Is gAssociatedEarthStationData Then
                Me.ES.UpdateSelected(obj)
            Else
                Me.ES.UpdateSelected(Nothing)
            End If

            ' The selected root field shows its stored expression so it can be edited, and every
            ' other field shows its value. For example, with Freq_Maths holding text and the Freq
            ' row selected, Freq shows that text; selecting another row sets Freq to
            ' Freq_Value.ToString. An empty Freq_Maths always gives the value string.
            If obj IsNot Nothing AndAlso obj.PropertyDescriptor IsNot Nothing AndAlso obj.PropertyDescriptor.Name = "Freq" AndAlso Freq_Maths <> "" Then
                Freq = Freq_Maths
            Else
                Freq = Freq_Value.ToString
            End If

            ' Same rule for OverlapBW: the expression while its row is selected and non-empty,
            ' otherwise the value as text.
            If obj IsNot Nothing AndAlso obj.PropertyDescriptor IsNot Nothing AndAlso obj.PropertyDescriptor.Name = "OverlapBW" AndAlso OverlapBW_Maths <> "" Then
                OverlapBW = OverlapBW_Maths
            Else
                OverlapBW = OverlapBW_Value.ToString
            End If

            ' Same rule for AdditionalIsolation.
            If obj IsNot Nothing AndAlso obj.PropertyDescriptor IsNot Nothing AndAlso obj.PropertyDescriptor.Name = "AdditionalIsolation" AndAlso AdditionalIsolation_Maths <> "" Then
                AdditionalIsolation = AdditionalIsolation_Maths
            Else
                AdditionalIsolation = AdditionalIsolation_Value.ToString
            End If

            ' Same rule for BWAdjustmentFactor.
            If obj IsNot Nothing AndAlso obj.PropertyDescriptor IsNot Nothing AndAlso obj.PropertyDescriptor.Name = "BWAdjustmentFactor" AndAlso BWAdjustmentFactor_Maths <> "" Then
                BWAdjustmentFactor = BWAdjustmentFactor_Maths
            Else
                BWAdjustmentFactor = BWAdjustmentFactor_Value.ToString
            End If

            ' Same rule for RequiredCI, the last of the five numeric fields. Note has no _Maths or
            ' _Value and is not touched here.
            If obj IsNot Nothing AndAlso obj.PropertyDescriptor IsNot Nothing AndAlso obj.PropertyDescriptor.Name = "RequiredCI" AndAlso RequiredCI_Maths <> "" Then
                RequiredCI = RequiredCI_Maths
            Else
                RequiredCI = RequiredCI_Value.ToString
            End If
        End Sub

        ''' <summary>Returns true if a field should be updated or false if nothing has to happen.</summary>
        Public Function RequiresUpdate(ByVal obj As GridItem) As Boolean
            ' Expects obj and its PropertyDescriptor to be set, as the name is read without a
            ' check. Only the names listed below return True, and any other row falls through to
            ' False.
            Dim myName As String = obj.PropertyDescriptor.Name
            Dim myParentName As String = ""
            If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then
                myParentName = obj.Parent.PropertyDescriptor.Name
            End If

            Select Case myParentName
                Case "Notice"
                    Select Case myName
                        ' Within each sub-object, only the fields named in its case count as
                        ' needing an update. Any other field of that sub-object reaches the final
                        ' Return False.
                        Case "OrbitalPosition", "LongitudinalToleranceEast", "LongitudinalToleranceWest" : Return True
                    End Select
                Case "Beam"
                    Select Case myName
                        Case "Gain" : Return True
                    End Select
                Case "Group"
                    Select Case myName
                        Case "RegulatoryDateReceipt" : Return True
                    End Select
                Case "Emiss"
                    Select Case myName
                        Case "MaxPower", "MinPower", "MaxPSD", "MinPSD", "CN", "NecessaryBW", "EmissionType" : Return True
                    End Select
                Case "ES"
                    Select Case myName
                        Case "Noise", "CoAntenna" : Return True
                    End Select
                Case ""
                    Select Case myName
                        ' FreqData and Note edits need no update, so they return False explicitly.
                        ' This gives the same result as falling through.
                        Case "FreqData" : Return False
                        Case "Freq" : Return True
                        Case "OverlapBW" : Return True
                        Case "AdditionalIsolation" : Return True
                        Case "BWAdjustmentFactor" : Return True
                        Case "RequiredCI" : Return True
                        Case "Note" : Return False
                    End Select
            End Select

            ' Reached for unknown parent names and for names not listed under their parent.
            Return False
        End Function

        ''' <summary>Returns a generic label of a field where you can add a string 'preFix' that will be put in front of the label such as 'Edit' or 'Reset'.</summary>
        Public Function UndoLabel(ByVal obj As GridItem, ByVal preFix As String) As String
            ' Builds the undo text as preFix followed by the field's label. For example, preFix
            ' "Reset" on the root Freq row gives "Reset Analysed Frequency". On a Beam row, the
            ' text is preFix, " Victim " and the label from the Beam object's PropertyName.
            Dim myName As String = obj.PropertyDescriptor.Name
            Dim myParentName As String = ""
            If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then
                myParentName = obj.Parent.PropertyDescriptor.Name
            End If

            Select Case myParentName
                Case "Notice"
                    ' OrbitalPosition under Notice gets no label and ends at the empty-string
                    ' return. The same happens for any row whose parent value fails its type
                    ' check, or whose root name is not listed.
                    If myName <> "OrbitalPosition" AndAlso TypeOf (obj.Parent.Value) Is gNoticeData Then Return preFix & " Victim " & DirectCast(obj.Parent.Value, gNoticeData).PropertyName(myName)
                Case "Beam" : If TypeOf (obj.Parent.Value) Is gBeamData Then Return preFix & " Victim " & DirectCast(obj.Parent.Value, gBeamData).PropertyName(myName)
                Case "Group" : If TypeOf (obj.Parent.Value) Is gGroupData Then Return preFix & " Victim " & DirectCast(obj.Parent.Value, gGroupData).PropertyName(myName)
                Case "Emiss" : If TypeOf (obj.Parent.Value) Is gEmissionData Then Return preFix & " Victim " & DirectCast(obj.Parent.Value, gEmissionData).PropertyName(myName)
                Case "ES" : If TypeOf (obj.Parent.Value) Is gAssociatedEarthStationData Then Return preFix & " Victim " & DirectCast(obj.Parent.Value, gAssociatedEarthStationData).PropertyName(myName)
                Case ""
                    Select Case myName
                        Case "FreqData" : Return preFix & " Victim Frequency Data"
                        Case "Freq" : Return preFix & " Analysed Frequency"
                        Case "OverlapBW" : Return preFix & " Analysed Overlap Bandwidth"
                        Case "AdditionalIsolation" : Return preFix & " Additional Isolation"
                        Case "BWAdjustmentFactor" : Return preFix & " Provided Bandwidth Adjustment Factor"
                        Case "RequiredCI" : Return preFix & " Provided Required C/I"
                        Case "Note" : Return preFix & " Victim Note"
                    End Select
            End Select
            Return ""
        End Function

        ''' <summary>Returns true if a field should be saved to a xml file and false if not.</summary>
        Public Function ShouldSerializeValue(ByVal obj As GridItem) As Boolean
            'Return True if item should be serialized.
            'Return False if item should be reset to its default value.
            If obj IsNot Nothing AndAlso obj.PropertyDescriptor IsNot Nothing Then
                ' A missing row or descriptor skips this block and returns True, so the value is
                ' kept rather than reset.
                Dim myParentName As String = ""
                If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then myParentName = obj.Parent.PropertyDescriptor.Name
                ' Each sub-object row asks the descriptor about the sub-object that owns the
                ' property rather than about this object, since the descriptor belongs to a member
                ' of that sub-object. An unknown parent name falls through to True.
                Select Case myParentName
                    Case "Notice" : Return obj.PropertyDescriptor.ShouldSerializeValue(Me.Notice)
                    Case "Beam" : Return obj.PropertyDescriptor.ShouldSerializeValue(Me.Beam)
                    Case "Group" : Return obj.PropertyDescriptor.ShouldSerializeValue(Me.Group)
                    Case "Emiss" : Return obj.PropertyDescriptor.ShouldSerializeValue(Me.Emiss)
                    Case "ES" : Return obj.PropertyDescriptor.ShouldSerializeValue(Me.ES)
                    Case "" : Return obj.PropertyDescriptor.ShouldSerializeValue(Me)
                End Select
            End If
            Return True
        End Function

        ''' <summary>Returns a string used to show the default value or defines the behaviour of a reset option (e.g. create a new instance of a sub-module and copy its DefaultValue).</summary>
        Public Function ResetValueString(ByVal obj As GridItem) As String
            ' Same precondition on obj as RequiresUpdate. Sub-object rows get their default text
            ' from that sub-object, and root rows return their _Default field as a string.
            Dim myName As String = obj.PropertyDescriptor.Name
            Dim myParentName As String = ""
            If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then
                myParentName = obj.Parent.PropertyDescriptor.Name
            End If

            Select Case myParentName
                Case "Notice" : Return Me.Notice.ResetValueString(obj)
                Case "Beam" : Return Me.Beam.ResetValueString(obj)
                Case "Group" : Return Me.Group.ResetValueString(obj)
                Case "Emiss" : Return Me.Emiss.ResetValueString(obj)
                Case "ES" : Return Me.ES.ResetValueString(obj)
                Case ""
                    Select Case myName
                        ' The FreqData and Note defaults are objects, so they are turned into text
                        ' through their converters instead of ToString.
                        Case "FreqData" : Return New FrequencyConverter().ConvertToString(Me.FreqData_Default)
                        Case "Freq" : Return Me.Freq_Default.ToString
                        Case "OverlapBW" : Return Me.OverlapBW_Default.ToString
                        Case "AdditionalIsolation" : Return Me.AdditionalIsolation_Default.ToString
                        Case "BWAdjustmentFactor" : Return Me.BWAdjustmentFactor_Default.ToString
                        Case "RequiredCI" : Return Me.RequiredCI_Default.ToString
                        Case "Note" : Return New NoteConverter().ConvertToString(Me.Note_Default)
                    End Select
            End Select
            ' An unknown parent name, or a root name not listed above, gives an empty string.
            Return ""
        End Function

    End Class

End Class
