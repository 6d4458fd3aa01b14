' Supplies the property-grid handling for the victim and interferer input objects of the uplink
' form. A grid edit is routed by the name of the parent row. Rows under Notice, Beam or Group go
' to those sub-objects. Top-level rows have an empty parent name, and the victim class handles
' them itself for validation, undo labels, reset text and serialization checks. Both classes
' persist through ISerializable under short string keys, and the victim re-raises its Notice
' object's orbital-position event as its own. The interferer builds its sub-objects either with
' defaults or by cloning a result case's emission, its parent chain and earth station, and it can
' switch off grid fields it does not use.
Imports ZendaDor.Coordination.Data
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing.Design
Imports System.Runtime.Serialization
Imports ZendaDor.Coordination.Appendix8
Imports WeifenLuo.WinFormsUI.Docking

Partial Public Class frmAppendix8_Uplink
    Inherits frmDock
    Implements frmDockInterface

    Partial Public Class gInputDataVictim
        Implements ISerializable

        ''' <summary>
        ''' Called after a property grid change and returns whether the new value is accepted. The
        ''' parent row name decides who validates: for Notice, Beam or Group, the matching
        ''' sub-object's ValidateUpdate receives the full event args. That happens only if the
        ''' parent value has the expected type; otherwise the result stays False.
        ''' </summary>
        Public Function ValidateUpdate(ByVal obj As System.Windows.Forms.PropertyValueChangedEventArgs) As Boolean
            Dim strProperty As String = obj.ChangedItem.PropertyDescriptor.Name
            Dim strParent As String = ""

            ' Top-level rows have no parent descriptor, so strParent stays empty and the "" branch
            ' below is selected.
            If obj.ChangedItem.Parent IsNot Nothing AndAlso obj.ChangedItem.Parent.PropertyDescriptor IsNot Nothing Then
                strParent = obj.ChangedItem.Parent.PropertyDescriptor.Name
            End If
            Dim objValue As Object = obj.ChangedItem.Value
            Dim blnAllow As Boolean = False
            Select Case strParent
                Case "Notice"
                    If TypeOf obj.ChangedItem.Parent.Value Is gNoticeData Then
                        blnAllow = DirectCast(obj.ChangedItem.Parent.Value, gNoticeData).ValidateUpdate(obj)
                    End If
                Case "Beam"
                    If TypeOf obj.ChangedItem.Parent.Value Is gBeamData Then
                        blnAllow = DirectCast(obj.ChangedItem.Parent.Value, gBeamData).ValidateUpdate(obj)
                    End If
                Case "Group"
                    If TypeOf obj.ChangedItem.Parent.Value Is gGroupData Then
                        blnAllow = DirectCast(obj.ChangedItem.Parent.Value, gGroupData).ValidateUpdate(obj)
                    End If
                ' Top-level properties of this class, each checked by its own ValidateUpdate
                ' helper, which receives only the new value.
                Case ""
                    Select Case strProperty
                        Case "FreqData"
                            blnAllow = ValidateUpdateFreqData(objValue)
                        Case "Freq"
                            blnAllow = ValidateUpdateFreq(objValue)
                        Case "Note"
                            blnAllow = ValidateUpdateNote(objValue)
                        ' Any other top-level property name is rejected; choosing the second
                        ' button opens a support request that names the property.
                        Case Else
                            If Main.MessageBox(Nothing, "frmAppendix8_Uplink.gInputDataVictim.ValidateUpdate.UnknownValue", "Unknown Value", frmMessage.enumMessage.typError, "You have attempted to change a value which is not supported. Please contact support to help you solve this issue.", frmMessage.enumButton.Button1, "Cancel", "Contact Support", "", "", False) = frmMessage.enumButton.Button2 Then
                                Main.ContactSupport("ZendaDor Support Request", "Error Message: frmAppendix8_Uplink.gInputDataVictim.ValidateUpdate.UnknownValue. Examined Value: '" & obj.ChangedItem.PropertyDescriptor.Name & "'")
                            End If
                            blnAllow = False
                    End Select

                    ' A rejected top-level edit is undone here by writing the old value back
                    ' through the descriptor; this method does not do that for the Notice, Beam
                    ' and Group branches.
                    If blnAllow = False Then
                        obj.ChangedItem.PropertyDescriptor.SetValue(Me, obj.OldValue)
                    End If
                ' A parent name other than the three sub-objects is treated like an unknown
                ' property and rejected.
                Case Else
                    If Main.MessageBox(Nothing, "frmAppendix8_Uplink.gInputDataVictim.ValidateUpdate.UnknownValue", "Unknown Value", frmMessage.enumMessage.typError, "You have attempted to change a value which is not supported. Please contact support to help you solve this issue.", frmMessage.enumButton.Button1, "Cancel", "Contact Support", "", "", False) = frmMessage.enumButton.Button2 Then
                        Main.ContactSupport("ZendaDor Support Request", "Error Message: frmAppendix8_Uplink.gInputDataVictim.ValidateUpdate.UnknownValue. Examined Value: '" & obj.ChangedItem.PropertyDescriptor.Name & "'")
                    End If
                    blnAllow = False
            End Select
            Return blnAllow
        End Function

        ''' <summary>
        ''' Passes the selected grid item to Beam or Group only when that sub-object owns the row
        ''' and passes Nothing to the other, so at most one of them receives the item. It then sets
        ''' the Freq text: a stored maths expression is shown only while the Freq row itself is
        ''' selected, and the numeric value is shown in every other case.
        ''' </summary>
        Public Sub UpdateSelected(ByVal obj As System.Windows.Forms.GridItem)
            If obj IsNot Nothing AndAlso TypeOf obj.Parent.Value Is gBeamData Then
                Me.Beam.UpdateSelected(obj)
            Else
                Me.Beam.UpdateSelected(Nothing)
            End If

            If obj IsNot Nothing AndAlso TypeOf obj.Parent.Value Is gGroupData Then
                Me.Group.UpdateSelected(obj)
            Else
                Me.Group.UpdateSelected(Nothing)
            End If

            ' Example: with Freq_Maths "3400+100" and the Freq row selected, Freq shows that text;
            ' selecting any other row shows Freq_Value as text, which is an empty string when the
            ' nullable holds no value.
            If obj IsNot Nothing AndAlso obj.PropertyDescriptor IsNot Nothing AndAlso obj.PropertyDescriptor.Name = "Freq" AndAlso Me.Freq_Maths <> "" Then
                Me.Freq = Me.Freq_Maths
            Else
                Me.Freq = Me.Freq_Value.ToString
            End If
        End Sub

        ''' <summary>
        ''' Returns True only for the rows listed below: orbital position and both longitudinal
        ''' tolerances under Notice, Gain under Beam, Noise and Polarisation under Group, and
        ''' top-level Freq. Every other row gives False.
        ''' </summary>
        Public Function RequiresUpdate(ByVal obj As System.Windows.Forms.GridItem) As Boolean
            Dim strProperty As String = obj.PropertyDescriptor.Name
            Dim strParent As String = ""

            If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then
                strParent = obj.Parent.PropertyDescriptor.Name
            End If

            Select Case strParent
                Case "Notice"
                    Select Case strProperty
                        Case "OrbitalPosition", "LongitudinalToleranceEast", "LongitudinalToleranceWest"
                            Return True
                    End Select
                Case "Beam"
                    Select Case strProperty
                        Case "Gain"
                            Return True
                    End Select
                Case "Group"
                    Select Case strProperty
                        Case "Noise", "Polarisation"
                            Return True
                    End Select
                Case ""
                    Select Case strProperty
                        ' FreqData and Note have empty cases, so they reach the final Return
                        ' False.
                        Case "FreqData"
                        Case "Freq"
                            Return True
                        Case "Note"
                    End Select
            End Select

            Return False
        End Function

        ''' <summary>
        ''' Builds the text for an undo entry, starting with the prefix. For example, preFix "Undo"
        ''' on Beam's Gain row gives "Undo Victim " followed by whatever gBeamData.PropertyName
        ''' returns for "Gain". Returns an empty string when no label applies or the parent value
        ''' has an unexpected type.
        ''' </summary>
        Public Function UndoLabel(ByVal obj As System.Windows.Forms.GridItem, ByVal preFix As String) As String
            Dim strProperty As String = obj.PropertyDescriptor.Name
            Dim strParent As String = ""
            If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then
                strParent = obj.Parent.PropertyDescriptor.Name
            End If
            Select Case strParent
                Case "Notice"
                    Select Case strProperty
                        ' Orbital position gets no label, so it falls through to the empty-string
                        ' return.
                        Case "OrbitalPosition"
                        Case Else
                            If TypeOf obj.Parent.Value Is gNoticeData Then
                                Return preFix & " Victim " & DirectCast(obj.Parent.Value, gNoticeData).PropertyName(strProperty)
                            End If
                    End Select
                Case "Beam"
                    If TypeOf obj.Parent.Value Is gBeamData Then
                        Return preFix & " Victim " & DirectCast(obj.Parent.Value, gBeamData).PropertyName(strProperty)
                    End If
                Case "Group"
                    If TypeOf obj.Parent.Value Is gGroupData Then
                        Return preFix & " Victim " & DirectCast(obj.Parent.Value, gGroupData).PropertyName(strProperty)
                    End If
                Case ""
                    Select Case strProperty
                        Case "FreqData"
                            Return preFix & " Victim Frequency Data"
                        Case "Freq"
                            Return preFix & " Analysed Frequency"
                        Case "Note"
                            Return preFix & " Victim Note"
                    End Select
            End Select
            Return ""
        End Function

        ''' <summary>
        ''' Asks the descriptor whether the value should be serialized, passing the object that owns
        ''' the row, so that owner's ShouldSerialize method or default rules decide. With no item,
        ''' no descriptor or an unrecognised parent name, it returns True.
        ''' </summary>
        Public Function ShouldSerializeValue(ByVal obj As System.Windows.Forms.GridItem) As Boolean
            If obj IsNot Nothing AndAlso obj.PropertyDescriptor IsNot Nothing Then
                Dim strParent As String = ""
                If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then
                    strParent = obj.Parent.PropertyDescriptor.Name
                End If
                Select Case strParent
                    Case "Notice"
                        Return obj.PropertyDescriptor.ShouldSerializeValue(Notice)
                    Case "Beam"
                        Return obj.PropertyDescriptor.ShouldSerializeValue(Beam)
                    Case "Group"
                        Return obj.PropertyDescriptor.ShouldSerializeValue(Group)
                    Case ""
                        Return obj.PropertyDescriptor.ShouldSerializeValue(Me)
                End Select
            End If

            Return True
        End Function

        ''' <summary>
        ''' Returns the default value as display text. Sub-object rows get their text from the
        ''' sub-object, and top-level FreqData and Note use the same converters as their grid rows,
        ''' so the text matches what the row would show after a reset.
        ''' </summary>
        Public Function ResetValueString(ByVal obj As System.Windows.Forms.GridItem) As String
            Dim strProperty As String = obj.PropertyDescriptor.Name
            Dim strParent As String = ""
            If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then
                strParent = obj.Parent.PropertyDescriptor.Name
            End If
            Select Case strParent
                Case "Notice"
                    Return Me.Notice.ResetValueString(obj)
                Case "Beam"
                    Return Me.Beam.ResetValueString(obj)
                Case "Group"
                    Return Me.Group.ResetValueString(obj)
                Case ""
                    Select Case strProperty
                        Case "FreqData"
                            Return (New ZendaDor.Coordination.Data.FrequencyConverter).ConvertToString(Me.FreqData_Default)
                        Case "Freq"
                            Return Me.Freq_Default.ToString
                        Case "Note"
                            ' NoteConverter keeps only the first line, so a multi-line default
                            ' note is described by its first line or by "(none)".
                            Return (New gInputDataVictim.NoteConverter).ConvertToString(Me.Note_Default)
                    End Select
            End Select
            Return ""
        End Function

        ''' <summary>
        ''' Resets the selected row on the object that owns it. The descriptor's ResetValue looks
        ''' for a Reset method named after the property on that owner, the pattern ResetNote and
        ''' ResetFreqData follow below. An unrecognised parent name does nothing.
        ''' </summary>
        Public Sub ResetValue(ByVal obj As System.Windows.Forms.GridItem)
            Dim strParent As String = ""
            If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then
                strParent = obj.Parent.PropertyDescriptor.Name
            End If
            Select Case strParent
                Case "Notice"
                    obj.PropertyDescriptor.ResetValue(Me.Notice)
                Case "Beam"
                    obj.PropertyDescriptor.ResetValue(Me.Beam)
                Case "Group"
                    obj.PropertyDescriptor.ResetValue(Me.Group)
                Case ""
                    obj.PropertyDescriptor.ResetValue(Me)
            End Select
        End Sub

        ''' <summary>
        ''' Forwards Notice's orbital-position event through this object. The handler is bound to
        ''' the Notice instance present at the call, so this must run again after Notice is
        ''' replaced, for example after deserialization. Calling it twice without removing the
        ''' handler subscribes twice.
        ''' </summary>
        Sub AddEventHandlers()
            AddHandler Notice.MoveOrbitalPositionRoutine, AddressOf MoveOrbitalPositionRoutineLocal
        End Sub

        ''' <summary>
        ''' Detaches the same handler. Call it before replacing or discarding Notice so that the old
        ''' Notice no longer references this object.
        ''' </summary>
        Sub RemoveEventHandlers()
            RemoveHandler Notice.MoveOrbitalPositionRoutine, AddressOf MoveOrbitalPositionRoutineLocal
        End Sub

        ''' <summary>
        ''' Re-raises the event with this object as sender, so listeners see the victim data rather
        ''' than its Notice; derived classes can override it to intercept the event.
        ''' </summary>
        Protected Overridable Sub OnMoveOrbitalPositionRoutine(ByVal e As Coordination.Data.gNoticeData.MoveEventArgs)
            RaiseEvent MoveOrbitalPositionRoutine(Me, e)
        End Sub

        Private Sub MoveOrbitalPositionRoutineLocal(ByVal sender As Object, ByVal e As Coordination.Data.gNoticeData.MoveEventArgs)
            OnMoveOrbitalPositionRoutine(e)
        End Sub

        ''' <summary>
        ''' Constructor for deserializing
        ''' </summary>
        ''' <param name="info"></param>
        ''' <param name="context"></param>
        ''' <remarks></remarks>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)

            ' Each key must match the one GetObjectData writes; changing a key or its type leaves
            ' previously saved data unreadable.
            Me.Notice = info.GetValue("1", GetType(gNoticeData))
            Me.Beam = info.GetValue("2", GetType(gBeamData))
            Me.Group = info.GetValue("3", GetType(gGroupData))

            Me.FreqData = info.GetValue("6", GetType(Frequencies))
            Me.FreqData_Default = info.GetValue("6d", GetType(Frequencies))

            ' Freq text is not stored but rebuilt from the nullable value, so the saved maths
            ' expression reappears in Freq only when UpdateSelected selects the Freq row.
            Me.Freq_Value = info.GetValue("7", GetType(Nullable(Of Single)))
            Me.Freq_Default = info.GetValue("7d", GetType(Nullable(Of Single)))
            Me.Freq_Maths = info.GetValue("7m", GetType(String))
            Me.Freq = Me.Freq_Value.ToString

            Me.Note = info.GetValue("12", GetType(String))
            Me.Note_Default = info.GetValue("12d", GetType(String))

        End Sub
        ''' <summary>
        ''' Writes each field under the key the deserializing constructor reads, so the two must
        ''' change together. Event subscriptions and the Freq display text are not written.
        ''' </summary>
        Public Overridable Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
            info.AddValue("1", Notice)
            info.AddValue("2", Beam)
            info.AddValue("3", Group)

            info.AddValue("6", FreqData)
            info.AddValue("6d", FreqData_Default)

            info.AddValue("7", Freq_Value)
            info.AddValue("7d", Freq_Default)
            info.AddValue("7m", Freq_Maths)

            info.AddValue("12", Note)
            info.AddValue("12d", Note_Default)

        End Sub

        ''' <summary>
        ''' Calls UpdateView on any value implementing gUpdateView before the base converter
        ''' collects its properties, so each expansion of the row works from freshly updated state.
        ''' </summary>
        Public Class modExpandableObjectConverter
            Inherits ExpandableObjectConverter
            Public Overrides Function GetProperties(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal value As Object, ByVal attributes() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection
                If TypeOf value Is gUpdateView Then
                    DirectCast(value, gUpdateView).UpdateView()
                End If
                Return MyBase.GetProperties(context, value, attributes)
            End Function
        End Class

        ''' <summary>
        ''' Shows a multi-line note in a single grid cell as its first line only.
        ''' </summary>
        Public Class NoteConverter
            Inherits System.ComponentModel.TypeConverter

            ''' <summary>
            ''' Example: "Check power" &amp; vbNewLine &amp; "second line" gives "Check power". An
            ''' empty note, a note starting with a blank line, a non-string value or a target type
            ''' other than String all give "(none)".
            ''' </summary>
            Public Overloads Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As System.Type) As Object
                If Object.ReferenceEquals(destinationType, GetType(String)) AndAlso TypeOf value Is String Then
                    Dim lst As List(Of String) = Split(value, vbNewLine).ToList
                    If lst Is Nothing OrElse lst.Count = 0 Then
                        Return "(none)"
                    Else
                        If lst(0) = "" Then
                            Return "(none)"
                        Else
                            Return lst(0)
                        End If
                    End If
                End If
                Return "(none)"
            End Function
        End Class

    End Class

    <Serializable()> _
    Partial Public Class gInputDataInterferer
        Implements ISerializable

        ''' <summary>
        ''' The event's backing field is excluded from serialization, so subscribers are not saved
        ''' with the data and must subscribe again after loading.
        ''' </summary>
        <NonSerialized()> Public Event MoveOrbitalPositionRoutine As EventHandler(Of Coordination.Data.gNoticeData.MoveEventArgs)

#Region "Properties"

        ''' <summary>
        ''' Holds the Notice Object
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Category("Interferer Data"), _
        DisplayName("Network Parameters"), _
        Description("Victim Network Parameters."), _
        TypeConverter(GetType(modExpandableObjectConverter))> _
        Public Property Notice As gNoticeData

        ''' <summary>
        ''' The Beam Object
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Category("Interferer Data"), _
        DisplayName("Beam Parameters"), _
        Description("Victim Beam Parameters."), _
        TypeConverter(GetType(modExpandableObjectConverter))> _
        Public Property Beam As gBeamData

        ''' <summary>
        ''' The Group Object
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Category("Interferer Data"), _
        DisplayName("Group Parameters"), _
        Description("Group Parameters."), _
        TypeConverter(GetType(modExpandableObjectConverter))> _
        Public Property Group As gGroupData

        ''' <summary>
        ''' The Emission Object
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Category("Interferer Data"), _
        DisplayName("Emission Parameters"), _
        Description("Interferer Emission Parameters."), _
        TypeConverter(GetType(modExpandableObjectConverter))> _
        Public Property Emiss As gEmissionData

        ''' <summary>
        ''' The ES Object
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Category("Interferer Data"), _
        DisplayName("Associated Earth Station Parameters"), _
        Description("Associated Earth Station Parameters."), _
        TypeConverter(GetType(modExpandableObjectConverter))> _
        Public Property ES As gAssociatedEarthStationData

        ''' <summary>
        ''' The FreqData Object
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Category("Interferer Data"), _
        DisplayName("Frequency Range"), _
        Description("Frequency data."), _
        Editor(GetType(FrequencyEditor), GetType(System.Drawing.Design.UITypeEditor)), _
        TypeConverter(GetType(FrequencyConverter))> _
        Public Property FreqData As Frequencies

        ''' <summary>
        ''' Compares the current frequency data with the stored default through Frequencies.Equals;
        ''' the property descriptor finds this method by its name.
        ''' </summary>
        Private Function ShouldSerializeFreqData() As Boolean
            Return Me.FreqData.Equals(Me.FreqData_Default)
        End Function
        Private Sub ResetFreqData()
            ' Builds a new Frequencies from the default's Data instead of assigning the default
            ' object, so FreqData and FreqData_Default stay separate instances.
            Me.FreqData = New Frequencies(Me.FreqData_Default.Data, False, 0)
        End Sub

        ''' <summary>
        ''' Accepts any value of type Frequencies; any other value shows a warning box and returns
        ''' False.
        ''' </summary>
        Private Function ValidateUpdateFreqData(ByVal objValue As Object) As Boolean
            If TypeOf objValue Is Frequencies Then
                Return True
            Else
                Main.MessageBox(Nothing, "frmAppendix8_Uplink.gInputDataInterferer.ValidateUpdateFreqData.UnableToParse", "Invalid Format", frmMessage.enumMessage.typExclamation, "Frequency Data is of an incorrect format.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                Return False
            End If
        End Function

        ''' <summary>
        ''' Notes associated with this data
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Category("Interferer Data"), _
                         DisplayName("Note"), _
                         Description("Note - provides a place to create notes associated with this data."), _
                         Editor(GetType(MultilineStringEditor), GetType(UITypeEditor)), _
                         TypeConverter(GetType(NoteConverter))> _
        Public Property Note As String

        ''' <summary>
        ''' Uses VB string equality, under which Nothing and an empty string count as equal.
        ''' </summary>
        Private Function ShouldSerializeNote() As Boolean
            Return Me.Note = Me.Note_Default
        End Function
        Private Sub ResetNote()
            Me.Note = Me.Note_Default
        End Sub

        ''' <summary>
        ''' Every note text is accepted.
        ''' </summary>
        Private Function ValidateUpdateNote(ByVal objValue As Object) As Boolean
            Return True
        End Function

#End Region

        ''' <summary>
        ''' Empty Constructor
        ''' </summary>
        ''' <remarks></remarks>
        Sub New()
            ' Each sub-object wraps a new, default-constructed data object.
            Me.Notice = New gNoticeData(New cNoticeData)
            Me.Beam = New gBeamData(New cBeamData)
            Me.Group = New gGroupData(New cGroupData)
            Me.Emiss = New gEmissionData(New cEmissionData)
            Me.ES = New gAssociatedEarthStationData(New cAssociatedEarthStationData)

            ' The default is a single range from 3400 to 4200 MHz, and FreqData_Default is taken
            ' by Clone so the two are separate instances.
            Me.FreqData = New Frequencies(New List(Of Frequency) From {New Frequency("3400", "4200", Frequency.enumType.MHz)}, True, 0)
            Me.FreqData_Default = Me.FreqData.Clone

        End Sub

        ''' <summary>
        ''' Constructor from a result case
        ''' </summary>
        ''' <remarks></remarks>
        Sub New(ByVal obj As ResultCaseI_Uplink)
            ' The emission's Parent chain runs group, beam, notice, so three Parent steps reach
            ' the notice. Each level is taken by Clone rather than by holding the result case's
            ' own objects.
            Dim cNotice As cNoticeData = obj.iEmiss.Parent.Parent.Parent.Clone
            Dim tmpBeam As cBeamData = obj.iEmiss.Parent.Parent.Clone
            ' Diagrams are cleared on the cloned beam only.
            tmpBeam.Diagrams = Nothing
            Dim tmpGroup As cGroupData = obj.iEmiss.Parent.Clone
            Dim tmpEmiss As cEmissionData = obj.iEmiss.Clone
            Dim tmpES As cAssociatedEarthStationData = obj.iES.Clone
            Me.Notice = New gNoticeData(cNotice)
            Me.Beam = New gBeamData(tmpBeam)
            Me.Group = New gGroupData(tmpGroup)
            Me.Emiss = New gEmissionData(tmpEmiss)
            Me.ES = New gAssociatedEarthStationData(tmpES)

            ' Two separate Clone calls give current and default frequency data that start equal
            ' but are distinct objects.
            Me.FreqData = tmpGroup.Freq.Clone
            Me.FreqData_Default = tmpGroup.Freq.Clone

        End Sub
        ''' <summary>
        ''' Hides the fields that are not needed
        ''' </summary>
        ''' <remarks></remarks>
        Sub HideFieldsNotNeeded()
            ' Writes show flags on every sub-object, so it must run after they are assigned and
            ' again if any of them is replaced.
            Notice.showNoticeType = False

            Beam.showDirection = False
            Beam.showDiagrams = False
            Beam.showGain = False
            Beam.showIsSteerable = False

            Group.showNoise = False
            Group.showSANumber = False
            Group.showPolarisationAngle = False

            Emiss.showPSDoverBW = False
            Emiss.showPSDoverNBW = False
            Emiss.showCN = False
            Emiss.showNecessaryBW = False
            Emiss.showMaxPower = False
            Emiss.showMinPower = False
            Emiss.showEmissionType = False

            ES.showESType = False
            ES.showLocation = False
            ES.showRefSitSE = False
        End Sub

    End Class

End Class
