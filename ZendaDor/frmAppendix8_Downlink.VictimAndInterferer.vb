' Connects two input-data objects to a property grid: one for the victim and one for the
' interferer. For each edit, selection, undo label, default check and reset on the victim, the
' code reads the name of the grid item's parent row. It then routes the call to the owning Notice,
' Beam, Group or ES object. Top-level FreqData, Freq and Note are handled directly. The interferer
' is built either from defaults or by cloning the notice, beam, group and emission chain of a
' downlink result. Both types store their state through ISerializable under short string keys, and
' the writer and the reading constructor must use the same keys.
Imports System.ComponentModel

Imports ZendaDor.Coordination
Imports ZendaDor.Coordination.Appendix8
Imports ZendaDor.Coordination.Data
Imports ZendaDor.Coordination.Data.gNoticeData

Partial Public Class frmAppendix8_Downlink
    Inherits frmDock
    Implements frmDockInterface

    Partial Public Class gInputDataVictim
        Implements System.Runtime.Serialization.ISerializable

#Region "Data"

#End Region

#Region "Methods"

        ''' <summary>
        ''' Returns True to accept a grid edit. The parent row's property name picks which object
        ''' validates it. Nested rows go to the sub-object's own ValidateUpdate, and top-level rows
        ''' go to this class's ValidateUpdateFreqData, ValidateUpdateFreq or ValidateUpdateNote. Any
        ''' other parent name is rejected.
        ''' </summary>
        Public Function ValidateUpdate(ByVal obj As PropertyValueChangedEventArgs) As Boolean

            ' The parent name stays empty when the parent row has no descriptor. The Case ""
            ' branch treats that as a property of this object itself rather than of a sub-object.
            Dim _strName As String = obj.ChangedItem.PropertyDescriptor.Name
            Dim _strNameParent As String = ""
            If obj.ChangedItem.Parent IsNot Nothing AndAlso obj.ChangedItem.Parent.PropertyDescriptor IsNot Nothing Then
                _strNameParent = obj.ChangedItem.Parent.PropertyDescriptor.Name
            End If
            Dim _objValue As Object = obj.ChangedItem.Value

            Dim _bReturn As Boolean = False

            Select Case _strNameParent
                Case "Notice"
                    ' If the parent row holds something other than the expected type, _bReturn
                    ' stays False and the edit is reported as rejected.
                    If TypeOf obj.ChangedItem.Parent.Value Is gNoticeData Then
                        _bReturn = DirectCast(obj.ChangedItem.Parent.Value, gNoticeData).ValidateUpdate(obj)
                    End If
                Case "Beam"
                    If TypeOf obj.ChangedItem.Parent.Value Is gBeamData Then
                        _bReturn = DirectCast(obj.ChangedItem.Parent.Value, gBeamData).ValidateUpdate(obj)
                    End If
                Case "Group"
                    If TypeOf obj.ChangedItem.Parent.Value Is gGroupData Then
                        _bReturn = DirectCast(obj.ChangedItem.Parent.Value, gGroupData).ValidateUpdate(obj)
                    End If
                Case "ES"
                    If TypeOf obj.ChangedItem.Parent.Value Is gAssociatedEarthStationData Then
                        _bReturn = DirectCast(obj.ChangedItem.Parent.Value, gAssociatedEarthStationData).ValidateUpdate(obj)
                    End If
                Case ""
                    Select Case _strName
                        Case "FreqData"
                            _bReturn = ValidateUpdateFreqData(_objValue)
                        Case "Freq"
                            _bReturn = ValidateUpdateFreq(_objValue)
                        Case "Note"
                            _bReturn = ValidateUpdateNote(_objValue)
                        ' The second button is labelled "Contact Support". Only that choice opens
                        ' a support request, which carries the changed property's name.
                        Case Else
                            If MessageBox(Nothing, "frmAppendix8_Downlink.gInputDataVictim.ValidateUpdate.UnknownValue",
                                          "Unknown Value", frmMessage.enumMessage.typError,
                                          "You have attempted to change a value which is not supported. Please contact support to help you solve this issue.",
                                          frmMessage.enumButton.Button1, "Cancel", "Contact Support", "", "", False) = frmMessage.enumButton.Button2 Then
                                ContactSupport("ZendaDor Support Request", "Error Message: frmAppendix8_Downlink.gInputDataVictim.ValidateUpdate.UnknownValue. Examined Value: '" & obj.ChangedItem.PropertyDescriptor.Name & "'")
                            End If
                            _bReturn = False
                    End Select

                    ' Rollback runs only for top-level properties: the descriptor writes OldValue
                    ' back onto Me. For nested rows, restoring the old value is left to whatever
                    ' the sub-object's ValidateUpdate does.
                    If Not _bReturn Then
                        obj.ChangedItem.PropertyDescriptor.SetValue(Me, obj.OldValue)
                    End If
                ' Any other parent row, such as a property nested one level deeper, gets the same
                ' unknown-value message and is not rolled back here.
                Case Else
                    If MessageBox(Nothing, "frmAppendix8_Downlink.gInputDataVictim.ValidateUpdate.UnknownValue",
                                  "Unknown Value", frmMessage.enumMessage.typError,
                                  "You have attempted to change a value which is not supported. Please contact support to help you solve this issue.",
                                  frmMessage.enumButton.Button1, "Cancel", "Contact Support", "", "", False) = frmMessage.enumButton.Button2 Then
                        ContactSupport("ZendaDor Support Request", "Error Message: frmAppendix8_Downlink.gInputDataVictim.ValidateUpdate.UnknownValue. Examined Value: '" & obj.ChangedItem.PropertyDescriptor.Name & "'")
                    End If
                    _bReturn = False
            End Select

            Return _bReturn

        End Function

        ''' <summary>
        ''' Runs whenever the grid selection changes. Beam, Group and ES each receive the item only
        ''' when it belongs to them; otherwise they receive Nothing, which clears any earlier
        ''' selection state they hold. Notice is not informed.
        ''' </summary>
        Public Sub UpdateSelected(ByVal obj As GridItem)

            If obj IsNot Nothing AndAlso TypeOf obj.Parent.Value Is gBeamData Then
                Beam.UpdateSelected(obj)
            Else
                Beam.UpdateSelected(Nothing)
            End If

            If obj IsNot Nothing AndAlso TypeOf obj.Parent.Value Is gGroupData Then
                Group.UpdateSelected(obj)
            Else
                Group.UpdateSelected(Nothing)
            End If

            If obj IsNot Nothing AndAlso TypeOf obj.Parent.Value Is gAssociatedEarthStationData Then
                ES.UpdateSelected(obj)
            Else
                ES.UpdateSelected(Nothing)
            End If

            ' While the Freq row itself is selected and Freq_Maths has text, that text is shown
            ' for editing. For example, with Freq_Maths "3700+25" the row shows "3700+25". Once
            ' selection moves away, Freq shows Freq_Value.ToString, which is empty when Freq_Value
            ' has no value.
            If obj IsNot Nothing AndAlso obj.PropertyDescriptor IsNot Nothing AndAlso obj.PropertyDescriptor IsNot Nothing AndAlso obj.PropertyDescriptor.Name = "Freq" AndAlso Freq_Maths <> "" Then
                Freq = Freq_Maths
            Else
                Freq = Freq_Value.ToString
            End If

        End Sub

        ''' <summary>
        ''' Reports whether a change to the given grid item needs downstream results recalculated.
        ''' The list is Notice orbital position and its east and west tolerances, Beam gain, Group
        ''' polarisation, ES gain, noise and CoAntenna, and top-level Freq.
        ''' </summary>
        Public Function RequiresUpdate(ByVal obj As GridItem) As Boolean

            Dim _strName As String = obj.PropertyDescriptor.Name
            Dim _strNameParent As String = ""
            If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then
                _strNameParent = obj.Parent.PropertyDescriptor.Name
            End If

            ' Nested properties not listed under their parent fall out of the inner Select and
            ' reach the final Return False.
            Select Case _strNameParent
                Case "Notice"
                    Select Case _strName
                        Case "OrbitalPosition", "LongitudinalToleranceEast", "LongitudinalToleranceWest"
                            Return True
                    End Select
                Case "Beam"
                    Select Case _strName
                        Case "Gain"
                            Return True
                    End Select
                Case "Group"
                    Select Case _strName
                        Case "Polarisation"
                            Return True
                    End Select
                Case "ES"
                    Select Case _strName
                        Case "Gain", "Noise", "CoAntenna"
                            Return True
                    End Select
                Case ""
                    Select Case _strName
                        Case "Freq"
                            Return True
                        Case Else
                            Return False
                    End Select
            End Select

            ' An unknown parent name also ends here, so it never triggers an update.
            Return False

        End Function

        ''' <summary>
        ''' Builds the text for an undo entry from preFix, "Victim" and the display name supplied by
        ''' the owning sub-object's PropertyName. It returns an empty string when no label applies.
        ''' </summary>
        Public Function UndoLabel(ByVal obj As GridItem, ByVal preFix As String) As String

            Dim _strName As String = obj.PropertyDescriptor.Name
            Dim _strNameParent As String = ""
            If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then
                _strNameParent = obj.Parent.PropertyDescriptor.Name
            End If

            Select Case _strNameParent
                Case "Notice"
                    Select Case _strName
                        ' Notice.OrbitalPosition produces no label and ends at Return "".
                        Case "OrbitalPosition"
                            'Do Nothing
                        Case Else
                            If TypeOf obj.Parent.Value Is gNoticeData Then
                                ' For example, preFix "Undo" with a Group row named "Polarisation"
                                ' gives "Undo Victim " followed by
                                ' Group.PropertyName("Polarisation").
                                Return preFix & " Victim " & DirectCast(obj.Parent.Value, gNoticeData).PropertyName(_strName)
                            End If
                    End Select
                Case "Beam"
                    If TypeOf obj.Parent.Value Is gBeamData Then
                        Return preFix & " Victim " & DirectCast(obj.Parent.Value, gBeamData).PropertyName(_strName)
                    End If
                Case "Group"
                    If TypeOf obj.Parent.Value Is gGroupData Then
                        Return preFix & " Victim " & DirectCast(obj.Parent.Value, gGroupData).PropertyName(_strName)
                    End If
                Case "ES"
                    If TypeOf obj.Parent.Value Is gAssociatedEarthStationData Then
                        Return preFix & " Victim " & DirectCast(obj.Parent.Value, gAssociatedEarthStationData).PropertyName(_strName)
                    End If
                Case ""
                    Select Case _strName
                        Case "FreqData"
                            Return preFix & " Victim Frequency Data"
                        Case "Freq"
                            Return preFix & " Analysed Frequency"
                        Case "Note"
                            Return preFix & " Victim Note"
                    End Select
            End Select

            ' Reached for unknown parents, for unlisted top-level names, and when the parent value
            ' is not the expected type.
            Return ""

        End Function

        ''' <summary>
        ''' Asks the row's descriptor whether its current value differs from the default. The
        ''' descriptor must be given the instance that actually owns the property, so nested rows
        ''' pass the matching sub-object and top-level rows pass Me.
        ''' </summary>
        Public Function ShouldSerializeValue(ByVal obj As GridItem) As Boolean

            If obj IsNot Nothing AndAlso obj.PropertyDescriptor IsNot Nothing Then

                Dim _strNameParent As String = ""
                If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then
                    _strNameParent = obj.Parent.PropertyDescriptor.Name
                End If

                Select Case _strNameParent
                    Case "Notice"
                        Return obj.PropertyDescriptor.ShouldSerializeValue(Notice)
                    Case "Beam"
                        Return obj.PropertyDescriptor.ShouldSerializeValue(Beam)
                    Case "Group"
                        Return obj.PropertyDescriptor.ShouldSerializeValue(Group)
                    Case "ES"
                        Return obj.PropertyDescriptor.ShouldSerializeValue(ES)
                    Case ""
                        Return obj.PropertyDescriptor.ShouldSerializeValue(Me)
                End Select

            End If

            ' Reached when obj or its descriptor is Nothing, or when the parent name is unknown.
            ' The value is then treated as needing serialization.
            Return True

        End Function

        ''' <summary>
        ''' Returns the default value as display text, for example for a reset prompt. Nested rows
        ''' ask their sub-object. Top-level defaults go through the same converters the grid uses to
        ''' show the live values.
        ''' </summary>
        Public Function ResetValueString(ByVal obj As GridItem) As String

            Dim _strName As String = obj.PropertyDescriptor.Name
            Dim _strNameParent As String = ""
            If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then
                _strNameParent = obj.Parent.PropertyDescriptor.Name
            End If

            Select Case _strNameParent
                Case "Notice"
                    Return Notice.ResetValueString(obj)
                Case "Beam"
                    Return Beam.ResetValueString(obj)
                Case "Group"
                    Return Group.ResetValueString(obj)
                Case "ES"
                    Return ES.ResetValueString(obj)
                Case ""
                    Select Case _strName
                        Case "FreqData"
                            Return New FrequencyConverter().ConvertToString(FreqData_Default)
                        Case "Freq"
                            ' Freq_Default is nullable, so an empty default yields an empty
                            ' string.
                            Return Freq_Default.ToString
                        Case "Note"
                            Return New NoteConverter().ConvertToString(Note_Default)
                    End Select
            End Select

            Return ""

        End Function

        ''' <summary>
        ''' Resets through the descriptor on the owning instance, which calls the matching Reset
        ''' method by convention. Parent names not listed leave the value unchanged.
        ''' </summary>
        Public Sub ResetValue(ByVal obj As GridItem)

            Dim _strNameParent As String = ""
            If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then
                _strNameParent = obj.Parent.PropertyDescriptor.Name
            End If

            Select Case _strNameParent
                Case "Notice"
                    obj.PropertyDescriptor.ResetValue(Notice)
                Case "Beam"
                    obj.PropertyDescriptor.ResetValue(Beam)
                Case "Group"
                    obj.PropertyDescriptor.ResetValue(Group)
                Case "ES"
                    obj.PropertyDescriptor.ResetValue(ES)
                Case ""
                    obj.PropertyDescriptor.ResetValue(Me)
            End Select

        End Sub

#Region "Event Handlers"

        ''' <summary>
        ''' Must be paired with RemoveEventHandlers. The subscription is bound to the current Notice
        ''' instance, so assigning a new Notice requires removing the handlers first and adding them
        ''' again afterwards.
        ''' </summary>
        Public Sub AddEventHandlers()

            AddHandler Notice.MoveOrbitalPositionRoutine, AddressOf MoveOrbitalPositionRoutineLocal

        End Sub

        Public Sub RemoveEventHandlers()

            RemoveHandler Notice.MoveOrbitalPositionRoutine, AddressOf MoveOrbitalPositionRoutineLocal

        End Sub

        ''' <summary>
        ''' Overridable so a derived type can observe or change how the move request is raised.
        ''' </summary>
        Protected Overridable Sub OnMoveOrbitalPositionRoutine(ByVal e As MoveEventArgs)
            RaiseEvent MoveOrbitalPositionRoutine(Me, e)
        End Sub

        ''' <summary>
        ''' Relays the Notice's move request with this object as sender. Listeners therefore
        ''' subscribe to the input data rather than to its Notice.
        ''' </summary>
        Private Sub MoveOrbitalPositionRoutineLocal(ByVal sender As Object, ByVal e As MoveEventArgs)
            OnMoveOrbitalPositionRoutine(e)
        End Sub

#End Region

#Region "Serialization"

        ''' <summary>
        ''' Reading constructor for ISerializable. Each key must match one written by GetObjectData,
        ''' and the casts must match the stored types, or deserialization fails.
        ''' </summary>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)

            Notice = DirectCast(info.GetValue("1", GetType(gNoticeData)), gNoticeData)
            Beam = DirectCast(info.GetValue("2", GetType(gBeamData)), gBeamData)
            Group = DirectCast(info.GetValue("3", GetType(gGroupData)), gGroupData)
            ES = DirectCast(info.GetValue("5", GetType(gAssociatedEarthStationData)), gAssociatedEarthStationData)
            FreqData = DirectCast(info.GetValue("6", GetType(Frequencies)), Frequencies)
            FreqData_Default = DirectCast(info.GetValue("6d", GetType(Frequencies)), Frequencies)
            ' The nullable was stored boxed; CType unboxes it back to Nullable(Of Single),
            ' including the no-value case.
            Freq_Value = CType(info.GetValue("7", GetType(Nullable(Of Single))), Nullable(Of Single))
            Freq_Default = CType(info.GetValue("7d", GetType(Nullable(Of Single))), Nullable(Of Single))
            Freq_Maths = DirectCast(info.GetValue("7m", GetType(String)), String)
            ' Freq is not stored. It is rebuilt as the plain value text, so after loading the row
            ' shows the number rather than Freq_Maths until it is selected.
            Freq = Freq_Value.ToString
            Note = DirectCast(info.GetValue("12", GetType(String)), String)
            Note_Default = DirectCast(info.GetValue("12d", GetType(String)), String)

        End Sub

        ''' <summary>
        ''' Writes every persisted member under its short key. A member added here must also be read
        ''' in the constructor above under the same key.
        ''' </summary>
        Public Overridable Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData

            info.AddValue("1", Notice)
            info.AddValue("2", Beam)
            info.AddValue("3", Group)
            info.AddValue("5", ES)
            info.AddValue("6", FreqData)
            info.AddValue("6d", FreqData_Default)
            ' CObj boxes the nullable, so a missing value is stored as Nothing and read back as an
            ' empty Nullable.
            info.AddValue("7", CObj(Freq_Value))
            info.AddValue("7d", CObj(Freq_Default))
            info.AddValue("7m", Freq_Maths)
            info.AddValue("12", Note)
            info.AddValue("12d", Note_Default)

        End Sub

#End Region

#End Region

#Region "Shared"

        ''' <summary>
        ''' Expandable converter used for the nested parameter objects.
        ''' </summary>
        Public Class modExpandableObjectConverter
            Inherits ExpandableObjectConverter

            Public Overrides Function GetProperties(context As ITypeDescriptorContext, value As Object, attributes() As Attribute) As PropertyDescriptorCollection

                ' Bring generated data up to date
                If TypeOf (value) Is gUpdateView Then
                    ' Before the grid lists a nested object's properties, any object implementing
                    ' gUpdateView recalculates its derived values. The expanded rows then show
                    ' current figures.
                    DirectCast(value, gUpdateView).UpdateView()
                End If

                Return MyBase.GetProperties(context, value, attributes)

            End Function

        End Class

        ''' <summary>
        ''' Shows a multi-line note in one grid cell by displaying only its first line.
        ''' </summary>
        Public Class NoteConverter
            Inherits TypeConverter

            Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As System.Type) As Object

                If destinationType Is GetType(System.String) AndAlso TypeOf value Is String Then
                    ' Splits on vbNewLine, which is a carriage return plus line feed. A note
                    ' separated only by line feeds is therefore shown whole.
                    Dim _listParsed As List(Of String) = Split(value, vbNewLine).ToList

                    ' For example, "Check gain" & vbNewLine & "Second line" displays "Check gain".
                    ' An empty note splits into one empty entry and displays "(none)".
                    If _listParsed Is Nothing OrElse _listParsed.Count = 0 Then
                        Return "(none)"
                    ElseIf _listParsed(0) = "" Then
                        Return "(none)"
                    Else
                        Return _listParsed(0)
                    End If
                End If

                ' A non-string value, including Nothing, or any other target type also displays
                ' "(none)".
                Return "(none)"

            End Function

        End Class

#End Region

    End Class

    <Serializable()> _
    Partial Public Class gInputDataInterferer
        Implements System.Runtime.Serialization.ISerializable

        ''' <summary>
        ''' Its delegate field is marked not to be serialized, so form-side subscribers never become
        ''' part of the saved input data.
        ''' </summary>
        <NonSerialized()> _
        Public Event MoveOrbitalPositionRoutine As EventHandler(Of MoveEventArgs)

#Region "Constructors"

        ''' <summary>
        ''' Builds the interferer from fresh default parameter objects and one default frequency
        ''' band.
        ''' </summary>
        Public Sub New()

            'Set Default Values

            Notice = New gNoticeData(New cNoticeData())
            Beam = New gBeamData(New cBeamData())
            Group = New gGroupData(New cGroupData())
            Emiss = New gEmissionData(New cEmissionData())

            ' The default range is a single 3400 to 4200 MHz band, created with the constructor
            ' arguments True and 0.
            FreqData = New Frequencies(New List(Of Frequency) From {New Frequency("3400", "4200", Frequency.enumType.MHz)}, True, 0)
            ' The default is taken through Clone rather than by sharing the FreqData reference,
            ' since ShouldSerializeFreqData and ResetFreqData compare against it.
            FreqData_Default = FreqData.Clone

        End Sub

        ''' <summary>
        ''' Builds the interferer from a downlink result by walking up from its emission. Parent is
        ''' the group, two levels up is the beam, and three levels up is the notice; each is cloned
        ''' before being wrapped.
        ''' </summary>
        Public Sub New(ByVal obj As ResultCaseI_Downlink)
            Dim _cNotice As cNoticeData = obj.iEmiss.Parent.Parent.Parent.Clone
            Dim _cBeam As cBeamData = obj.iEmiss.Parent.Parent.Clone
            ' Diagrams is cleared only on the cloned beam, so the interferer's beam carries no
            ' diagram data.
            _cBeam.Diagrams = Nothing

            Dim _cGroup As cGroupData = obj.iEmiss.Parent.Clone
            Dim _cEmmis As cEmissionData = obj.iEmiss.Clone

            Notice = New gNoticeData(_cNotice)
            Beam = New gBeamData(_cBeam)
            Group = New gGroupData(_cGroup)
            Emiss = New gEmissionData(_cEmmis)

            ' Current and default frequency data are cloned separately from the group's Freq, so
            ' both start equal but are not the same reference.
            FreqData = _cGroup.Freq.Clone
            FreqData_Default = _cGroup.Freq.Clone

        End Sub

#End Region

#Region "Data"

        ''' <summary>
        ''' The four nested parameter objects use modExpandableObjectConverter, so they appear as
        ''' expandable rows and refresh through gUpdateView when opened.
        ''' </summary>
        <Category("Interferer Data")>
        <DisplayName("Network Parameters")>
        <Description("Victim Network Parameters.")>
        <TypeConverter(GetType(modExpandableObjectConverter))>
        Public Property Notice As gNoticeData

        <Category("Interferer Data")>
        <DisplayName("Beam Parameters")>
        <Description("Victim Beam Parameters.")>
        <TypeConverter(GetType(modExpandableObjectConverter))>
        Public Property Beam As gBeamData

        <Category("Interferer Data")>
        <DisplayName("Group Parameters")>
        <Description("Group Parameters.")>
        <TypeConverter(GetType(modExpandableObjectConverter))>
        Public Property Group As gGroupData

        <Category("Interferer Data")>
        <DisplayName("Emission Parameters")>
        <Description("Interferer Emission Parameters.")>
        <TypeConverter(GetType(modExpandableObjectConverter))>
        Public Property Emiss As gEmissionData

        ''' <summary>
        ''' Edited with FrequencyEditor and displayed through FrequencyConverter, which also
        ''' supplies the default text in ResetValueString.
        ''' </summary>
        <Category("Interferer Data")>
        <DisplayName("Frequency Range")>
        <Description("Frequency data.")>
        <Editor(GetType(FrequencyEditor), GetType(System.Drawing.Design.UITypeEditor))>
        <TypeConverter(GetType(FrequencyConverter))>
        Public Property FreqData As Frequencies

        ''' <summary>
        ''' This is a field, not a property, so the property grid does not list it.
        ''' </summary>
        Public FreqData_Default As Frequencies

        ''' <summary>
        ''' Edited in a multi-line text box; in the grid cell NoteConverter shows only the first
        ''' line.
        ''' </summary>
        <Category("Interferer Data")>
        <DisplayName("Note")>
        <Description("Note - provides a place to create notes associated with this data.")>
        <TypeConverter(GetType(NoteConverter))>
        <Editor(GetType(System.ComponentModel.Design.MultilineStringEditor), GetType(System.Drawing.Design.UITypeEditor))>
        Public Property Note As String

        ''' <summary>
        ''' Default for Note, used by ShouldSerializeNote and ResetNote.
        ''' </summary>
        Private Note_Default As String

#End Region

#Region "Methods"

#Region "Base"

#Region "Shared"

        ''' <summary>
        ''' Called when the <see cref="Note"/> property is changed
        ''' </summary>
        ''' <returns>True, if the <see cref="Note"/> should be serialized</returns>
        ''' <remarks></remarks>
        Private Function ShouldSerializeNote() As Boolean

            ' Located by name through the ShouldSerialize naming convention of
            ' System.ComponentModel. The result controls whether the grid treats Note as changed
            ' from its default.
            Return Note = Note_Default

        End Function

        ''' <summary>
        ''' Called when the property should be assigned it's default value
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub ResetNote()

            ' Called through the Reset naming convention when the grid resets Note.
            Note = Note_Default

        End Sub

        ''' <summary>
        ''' Called to update a property within the property grid
        ''' </summary>
        ''' <param name="objValue">Proposed value of the property</param>
        ''' <returns>True, if the update value is accepted</returns>
        ''' <remarks></remarks>
        Private Function ValidateUpdateNote(ByVal objValue As Object) As Boolean

            ' Any note text is accepted.
            Return True

        End Function

#End Region

#End Region

#Region "Freq Data"

#Region "Shared"

        ''' <summary>
        ''' Called when the <see cref="FreqData"/> property is changed
        ''' </summary>
        ''' <returns>True, if the <see cref="FreqData"/> should be serialized</returns>
        ''' <remarks></remarks>
        Private Function ShouldSerializeFreqData() As Boolean

            ' Found by name for FreqData. The comparison relies on how Frequencies defines Equals
            ' against the stored default.
            Return FreqData.Equals(FreqData_Default)

        End Function

        ''' <summary>
        ''' Called when the property should be assigned it's default value
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub ResetFreqData()

            ' Builds a new Frequencies from the default's Data, using the arguments False and 0.
            ' This keeps FreqData from becoming the same reference as FreqData_Default.
            FreqData = New Frequencies(FreqData_Default.Data, False, 0)

        End Sub

        ''' <summary>
        ''' Called to update a property within the property grid
        ''' </summary>
        ''' <param name="objValue">Proposed value of the property</param>
        ''' <returns>True, if the update value is accepted</returns>
        ''' <remarks></remarks>
        Private Function ValidateUpdateFreqData(ByVal objValue As Object) As Boolean

            ' Only an actual Frequencies instance is accepted; text or any other object type
            ' fails.
            If TypeOf objValue Is Frequencies Then
                Return True
            End If

            ' The user is told the format is wrong, and the False result tells the caller to
            ' reject the edit.
            MessageBox(Nothing, "frmAppendix8_Downlink.gInputDataInterferer.ValidateUpdateFreqData.UnableToParse",
                       "Invalid Format", frmMessage.enumMessage.typExclamation,
                       "Frequency Data is of an incorrect format.",
                       frmMessage.enumButton.Button1, "OK", "", "", "", False)

            Return False

        End Function

#End Region

#End Region

#End Region

    End Class

End Class
