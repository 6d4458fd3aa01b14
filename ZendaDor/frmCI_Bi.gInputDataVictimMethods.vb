' Routes property-grid work on the victim input data (validation, selection, undo labels, resets
' and serialization checks) by the name of the edited item's parent property. The names are
' Notice, Beam, Group, Emiss, ES, or empty for the class's own top-level properties. Child items
' are handed to the matching child data object, and top-level items go to per-property methods or
' fixed cases here. UpdateSelected switches the numeric text properties between their stored maths
' text and their numeric value. While AddEventHandlers is in effect, the Notice object's
' MoveOrbitalPositionRoutine event is re-raised as this class's own event, so each
' AddEventHandlers call needs a matching RemoveEventHandlers on the same Notice instance.
Partial Public Class frmCI_Bi
    Inherits frmDock
    Implements frmDockInterface

    Partial Public Class gInputDataVictim
        Implements Runtime.Serialization.ISerializable

        ''' <summary>
        ''' Returns True when the edit is accepted. A child edit is accepted only if the parent
        ''' row's value has the expected data type and that object's own ValidateUpdate agrees; on a
        ''' type mismatch isOK stays False. This method restores the old value itself only for
        ''' top-level properties.
        ''' </summary>
        Public Overloads Function ValidateUpdate(ByVal obj As PropertyValueChangedEventArgs) As Boolean

            Dim PropertyName As String = obj.ChangedItem.PropertyDescriptor.Name
            Dim ParentName As String = ""
            ' A top-level row has no parent descriptor, for example when its parent is a category
            ' row, so ParentName stays empty and the row is handled as a property of this class.
            If obj.ChangedItem.Parent IsNot Nothing AndAlso obj.ChangedItem.Parent.PropertyDescriptor IsNot Nothing Then ParentName = obj.ChangedItem.Parent.PropertyDescriptor.Name

            ' The new value is passed on as Object; each per-property ValidateUpdate method
            ' decides what types and ranges it accepts.
            Dim Value As Object = obj.ChangedItem.Value

            Dim isOK As Boolean = False
            Select Case ParentName
                Case "Notice"
                    If TypeOf (obj.ChangedItem.Parent.Value) Is Coordination.Data.gNoticeData Then
                        isOK = DirectCast(obj.ChangedItem.Parent.Value, Coordination.Data.gNoticeData).ValidateUpdate(obj)
                    End If
                Case "Beam"
                    If TypeOf (obj.ChangedItem.Parent.Value) Is Coordination.Data.gBeamData Then
                        isOK = DirectCast(obj.ChangedItem.Parent.Value, Coordination.Data.gBeamData).ValidateUpdate(obj)
                    End If
                Case "Group"
                    If TypeOf (obj.ChangedItem.Parent.Value) Is Coordination.Data.gGroupData Then
                        isOK = DirectCast(obj.ChangedItem.Parent.Value, Coordination.Data.gGroupData).ValidateUpdate(obj)
                    End If
                Case "Emiss"
                    If TypeOf (obj.ChangedItem.Parent.Value) Is Coordination.Data.gEmissionData Then
                        isOK = DirectCast(obj.ChangedItem.Parent.Value, Coordination.Data.gEmissionData).ValidateUpdate(obj)
                    End If
                Case "ES"
                    If TypeOf (obj.ChangedItem.Parent.Value) Is Coordination.Data.gAssociatedEarthStationData Then
                        isOK = DirectCast(obj.ChangedItem.Parent.Value, Coordination.Data.gAssociatedEarthStationData).ValidateUpdate(obj)
                    End If
                ' Top-level properties: each known name has its own validator, and the result
                ' decides whether the edit is rolled back below.
                Case ""
                    Select Case PropertyName
                        Case "FreqData" : isOK = ValidateUpdateFreqData(Value)
                        Case "Freq" : isOK = ValidateUpdateFreq(Value)
                        Case "OverlapBW" : isOK = ValidateUpdateOverlapBW(Value)
                        Case "AdditionalIsolation" : isOK = ValidateUpdateAdditionalIsolation(Value)
                        Case "BWAdjustmentFactor" : isOK = ValidateUpdateBWAdjustmentFactor(Value)
                        Case "RequiredCI" : isOK = ValidateUpdateRequiredCI(Value)
                        Case "Note" : isOK = ValidateUpdateNote(Value)
                        ' An unrecognised property name is always rejected. The message offers
                        ' Cancel or Contact Support, and only Button2 (Contact Support) sends a
                        ' request naming the property.
                        Case Else
                            If MessageBox(Nothing, "frmCIBI.gInputDataVictim.ValidateUpdate.UnknownValue", "Unknown Value", frmMessage.enumMessage.typError,
                                      "You have attempted to change a value which is not supported. Please contact support to help you solve this issue.", frmMessage.enumButton.Button1, "Cancel", "Contact Support", "", "", False) = frmMessage.enumButton.Button2 Then
                                Dim strSubject As String = "ZendaDor Support Request"
                                Dim strBody As String = "Error Message: frmCIBI.gInputDataVictim.ValidateUpdate.UnknownValue. Examined Value: '" & obj.ChangedItem.PropertyDescriptor.Name & "'"

                                ContactSupport(strSubject, strBody)
                            End If
                            isOK = False
                    End Select

                    ' The rollback writes obj.OldValue back through the descriptor onto Me. It
                    ' runs for failed validators and for unknown names alike.
                    If isOK = False Then
                        obj.ChangedItem.PropertyDescriptor.SetValue(Me, obj.OldValue)
                    End If
                ' An unknown parent name shows the same message and returns False, but this branch
                ' writes no old value back.
                Case Else
                    If MessageBox(Nothing, "frmCIBI.gInputDataVictim.ValidateUpdate.UnknownValue", "Unknown Value", frmMessage.enumMessage.typError,
                                  "You have attempted to change a value which is not supported. Please contact support to help you solve this issue.", frmMessage.enumButton.Button1, "Cancel", "Contact Support", "", "", False) = frmMessage.enumButton.Button2 Then
                        Dim strSubject As String = "ZendaDor Support Request"
                        Dim strBody As String = "Error Message: frmCIBI.gInputDataVictim.ValidateUpdate.UnknownValue. Examined Value: '" & obj.ChangedItem.PropertyDescriptor.Name & "'"

                        ContactSupport(strSubject, strBody)
                    End If
                    isOK = False
            End Select

            Return isOK

        End Function

        ''' <summary>
        ''' Tells each child whether the selected row belongs to it. A child whose type matches the
        ''' row's parent value gets the item, and every other child gets Nothing, so earlier
        ''' selections are cleared. A Nothing argument clears all four.
        ''' </summary>
        Public Sub UpdateSelected(obj As GridItem)
            If obj IsNot Nothing AndAlso TypeOf (obj.Parent.Value) Is Coordination.Data.gBeamData Then
                Beam.UpdateSelected(obj)
            Else
                Beam.UpdateSelected(Nothing)
            End If

            If obj IsNot Nothing AndAlso TypeOf (obj.Parent.Value) Is Coordination.Data.gGroupData Then
                Group.UpdateSelected(obj)
            Else
                Group.UpdateSelected(Nothing)
            End If

            If obj IsNot Nothing AndAlso TypeOf (obj.Parent.Value) Is Coordination.Data.gEmissionData Then
                Emiss.UpdateSelected(obj)
            Else
                Emiss.UpdateSelected(Nothing)
            End If

            If obj IsNot Nothing AndAlso TypeOf (obj.Parent.Value) Is Coordination.Data.gAssociatedEarthStationData Then
                ES.UpdateSelected(obj)
            Else
                ES.UpdateSelected(Nothing)
            End If

            ' The selected Freq row shows its maths text for editing when there is any. Every
            ' other case shows the formatted number. For example, if Freq_Maths holds some
            ' expression text, selecting Freq puts that text in Freq, and selecting any other row
            ' puts Freq_Value.ToString into Freq.
            If obj IsNot Nothing AndAlso obj.PropertyDescriptor IsNot Nothing AndAlso obj.PropertyDescriptor.Name = "Freq" AndAlso Freq_Maths <> "" Then
                Freq = Freq_Maths
            Else
                Freq = Freq_Value.ToString
            End If

            ' Same switch for OverlapBW: maths text only while its own row is selected and the
            ' text is non-empty.
            If obj IsNot Nothing AndAlso obj.PropertyDescriptor IsNot Nothing AndAlso obj.PropertyDescriptor.Name = "OverlapBW" AndAlso OverlapBW_Maths <> "" Then
                OverlapBW = OverlapBW_Maths
            Else
                OverlapBW = OverlapBW_Value.ToString
            End If

            ' Same switch for AdditionalIsolation.
            If obj IsNot Nothing AndAlso obj.PropertyDescriptor IsNot Nothing AndAlso obj.PropertyDescriptor.Name = "AdditionalIsolation" AndAlso AdditionalIsolation_Maths <> "" Then
                AdditionalIsolation = AdditionalIsolation_Maths
            Else
                AdditionalIsolation = AdditionalIsolation_Value.ToString
            End If

            ' Same switch for BWAdjustmentFactor.
            If obj IsNot Nothing AndAlso obj.PropertyDescriptor IsNot Nothing AndAlso obj.PropertyDescriptor.Name = "BWAdjustmentFactor" AndAlso BWAdjustmentFactor_Maths <> "" Then
                BWAdjustmentFactor = BWAdjustmentFactor_Maths
            Else
                BWAdjustmentFactor = BWAdjustmentFactor_Value.ToString
            End If

            ' Same switch for RequiredCI.
            If obj IsNot Nothing AndAlso obj.PropertyDescriptor IsNot Nothing AndAlso obj.PropertyDescriptor.Name = "RequiredCI" AndAlso RequiredCI_Maths <> "" Then
                RequiredCI = RequiredCI_Maths
            Else
                RequiredCI = RequiredCI_Value.ToString
            End If

        End Sub
        ''' <summary>
        ''' Reports whether an edit to this row needs a follow-up update by the caller.
        ''' obj.PropertyDescriptor is read without a check, so obj must be a property row. A row
        ''' that matches no listed parent/property pair falls through to False.
        ''' </summary>
        Public Function RequiresUpdate(obj As GridItem) As Boolean
            Dim PropertyName As String = obj.PropertyDescriptor.Name
            Dim ParentName As String = ""
            If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then ParentName = obj.Parent.PropertyDescriptor.Name

            Select Case ParentName
                Case "Notice"
                    Select Case PropertyName
                        ' Only these three Notice properties report True; other Notice properties
                        ' return False.
                        Case "OrbitalPosition", "LongitudinalToleranceEast", "LongitudinalToleranceWest"
                            Return True
                    End Select
                Case "Beam"
                    Select Case PropertyName
                        Case "Gain"
                            Return True
                    End Select
                Case "Group"
                    Select Case PropertyName
                        Case "RegulatoryDateReceipt"
                            Return True
                    End Select
                Case "Emiss"
                    Select Case PropertyName
                        ' Any of these emission figures reports True; other emission properties do
                        ' not.
                        Case "MaxPower", "MinPower", "MaxPSD", "MinPSD", "CN", "NecessaryBW", "EmissionType"
                            Return True
                    End Select
                Case "ES"
                    Select Case PropertyName
                        Case "Noise", "CoAntenna"
                            Return True
                    End Select
                Case ""
                    Select Case PropertyName
                        ' FreqData and Note have empty cases, so they fall through to the final
                        ' Return False, just like an unknown name.
                        Case "FreqData"
                        Case "Freq" : Return True
                        Case "OverlapBW" : Return True
                        Case "AdditionalIsolation" : Return True
                        Case "BWAdjustmentFactor" : Return True
                        Case "RequiredCI" : Return True
                        Case "Note"
                    End Select
            End Select

            Return False

        End Function

        ''' <summary>
        ''' Builds the text for an undo entry, such as preFix &amp; " Victim " &amp; display name.
        ''' For example, with preFix "Undo" and the Beam row "Gain", the result is "Undo Victim "
        ''' followed by what gBeamData.PropertyName("Gain") returns. An empty string means no label
        ''' was found.
        ''' </summary>
        Public Function UndoLabel(obj As GridItem, preFix As String) As String
            Dim PropertyName As String = obj.PropertyDescriptor.Name
            Dim ParentName As String = ""
            If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then ParentName = obj.Parent.PropertyDescriptor.Name

            Select Case ParentName
                Case "Notice"
                    Select Case PropertyName
                        ' OrbitalPosition under Notice matches this empty case, so it gets no
                        ' label and the method returns "".
                        Case "OrbitalPosition"
                        Case Else
                            ' The type check guards the DirectCast; if the parent value is another
                            ' type, nothing is returned here and the method ends with "".
                            If TypeOf (obj.Parent.Value) Is Coordination.Data.gNoticeData Then
                                Return preFix & " Victim " & DirectCast(obj.Parent.Value, Coordination.Data.gNoticeData).PropertyName(PropertyName)
                            End If
                    End Select
                Case "Beam"
                    If TypeOf (obj.Parent.Value) Is Coordination.Data.gBeamData Then
                        Return preFix & " Victim " & DirectCast(obj.Parent.Value, Coordination.Data.gBeamData).PropertyName(PropertyName)
                    End If
                Case "Group"
                    If TypeOf (obj.Parent.Value) Is Coordination.Data.gGroupData Then
                        Return preFix & " Victim " & DirectCast(obj.Parent.Value, Coordination.Data.gGroupData).PropertyName(PropertyName)
                    End If
                Case "Emiss"
                    If TypeOf (obj.Parent.Value) Is Coordination.Data.gEmissionData Then
                        Return preFix & " Victim " & DirectCast(obj.Parent.Value, Coordination.Data.gEmissionData).PropertyName(PropertyName)
                    End If
                Case "ES"
                    If TypeOf (obj.Parent.Value) Is Coordination.Data.gAssociatedEarthStationData Then
                        Return preFix & " Victim " & DirectCast(obj.Parent.Value, Coordination.Data.gAssociatedEarthStationData).PropertyName(PropertyName)
                    End If
                Case ""
                    ' Top-level properties use fixed labels. Several of them omit the word Victim.
                    Select Case PropertyName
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

        ''' <summary>
        ''' The descriptor is asked about the object that owns the property (the child for child
        ''' rows, Me for top-level rows), because a descriptor must be given an instance of its own
        ''' component type. If obj or its descriptor is missing, or the parent name is unknown, the
        ''' result defaults to True.
        ''' </summary>
        Public Function ShouldSerializeValue(obj As GridItem) As Boolean
            If obj IsNot Nothing AndAlso obj.PropertyDescriptor IsNot Nothing Then
                Dim ParentName As String = ""
                If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then ParentName = obj.Parent.PropertyDescriptor.Name
                Select Case ParentName
                    Case "Notice" : Return obj.PropertyDescriptor.ShouldSerializeValue(Notice)
                    Case "Beam" : Return obj.PropertyDescriptor.ShouldSerializeValue(Beam)
                    Case "Group" : Return obj.PropertyDescriptor.ShouldSerializeValue(Group)
                    Case "Emiss" : Return obj.PropertyDescriptor.ShouldSerializeValue(Emiss)
                    Case "ES" : Return obj.PropertyDescriptor.ShouldSerializeValue(ES)
                    Case "" : Return obj.PropertyDescriptor.ShouldSerializeValue(Me)
                End Select
            End If
            Return True
        End Function

        ''' <summary>
        ''' Returns the default value as display text. Child rows delegate to the child's own
        ''' ResetValueString. Top-level FreqData and Note are formatted with their type converters,
        ''' and the numeric properties use ToString. Anything unmatched gives "".
        ''' </summary>
        Public Function ResetValueString(obj As GridItem) As String
            Dim PropertyName As String = obj.PropertyDescriptor.Name
            Dim ParentName As String = ""
            If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then ParentName = obj.Parent.PropertyDescriptor.Name

            Select Case ParentName
                Case "Notice" : Return Notice.ResetValueString(obj)
                Case "Beam" : Return Beam.ResetValueString(obj)
                Case "Group" : Return Group.ResetValueString(obj)
                Case "Emiss" : Return Emiss.ResetValueString(obj)
                Case "ES" : Return ES.ResetValueString(obj)
                Case ""
                    Select Case PropertyName
                        Case "FreqData" : Return New Coordination.Data.FrequencyConverter().ConvertToString(FreqData_Default)
                        Case "Freq" : Return Freq_Default.ToString
                        Case "OverlapBW" : Return OverlapBW_Default.ToString
                        Case "AdditionalIsolation" : Return AdditionalIsolation_Default.ToString
                        Case "BWAdjustmentFactor" : Return BWAdjustmentFactor_Default.ToString
                        Case "RequiredCI" : Return RequiredCI_Default.ToString
                        Case "Note" : Return New NoteConverter().ConvertToString(Note_Default)
                    End Select
            End Select

            Return ""
        End Function
        ''' <summary>
        ''' Resets the property on its owning object, chosen by parent name in the same way as
        ''' ShouldSerializeValue. An unknown parent name leaves the value unchanged.
        ''' </summary>
        Public Sub ResetValue(obj As GridItem)
            Dim ParentName As String = ""
            If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then ParentName = obj.Parent.PropertyDescriptor.Name
            Select Case ParentName
                Case "Notice" : obj.PropertyDescriptor.ResetValue(Notice)
                Case "Beam" : obj.PropertyDescriptor.ResetValue(Beam)
                Case "Group" : obj.PropertyDescriptor.ResetValue(Group)
                Case "Emiss" : obj.PropertyDescriptor.ResetValue(Emiss)
                Case "ES" : obj.PropertyDescriptor.ResetValue(ES)
                Case "" : obj.PropertyDescriptor.ResetValue(Me)
            End Select
        End Sub

        ''' <summary>
        ''' Each call adds another handler, so two calls without a RemoveEventHandlers in between
        ''' would forward every Notice event twice.
        ''' </summary>
        Public Sub AddEventHandlers()
            AddHandler Notice.MoveOrbitalPositionRoutine, AddressOf MoveOrbitalPositionRoutineLocal
        End Sub

        ''' <summary>
        ''' Removes the handler from the Notice instance current at this call. If Notice was
        ''' replaced after AddEventHandlers, the handler stays attached to the earlier object.
        ''' </summary>
        Public Sub RemoveEventHandlers()
            RemoveHandler Notice.MoveOrbitalPositionRoutine, AddressOf MoveOrbitalPositionRoutineLocal
        End Sub

        ''' <summary>
        ''' Overridable so a derived class can act on the move before or instead of raising the
        ''' event; e is passed through unchanged.
        ''' </summary>
        Protected Overridable Sub OnMoveOrbitalPositionRoutine(ByVal e As Coordination.Data.gNoticeData.MoveEventArgs)
            RaiseEvent MoveOrbitalPositionRoutine(Me, e)
        End Sub

        ''' <summary>
        ''' Forwards the Notice event so listeners receive this victim object as the sender instead
        ''' of the Notice object.
        ''' </summary>
        Private Sub MoveOrbitalPositionRoutineLocal(ByVal sender As Object, ByVal e As Coordination.Data.gNoticeData.MoveEventArgs)
            OnMoveOrbitalPositionRoutine(e)
        End Sub

    End Class

End Class
