' Supplies property-grid behaviour for the victim and interferer inputs of the uplink C/I form.
' For the victim, a selected grid item is mapped to the sub-object that owns it by the name of its
' parent property (Notice, Beam, Group, Emiss, ES, or empty for top-level). That mapping drives
' undo captions, default-value text, serialization checks and resets. The victim also re-raises
' its notice's orbital-move event from itself, and stores its fields through ISerializable under
' fixed string keys that its reading constructor mirrors. The interferer declares its grid-visible
' sub-objects and inputs with converters and editors, builds them from defaults or from cloned
' parts of an uplink result, and turns off selected fields.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports ZendaDor.Coordination.Data

Partial Public Class frmCI_Uplink
    Inherits frmDock
    Implements frmDockInterface

    ''' <summary>
    ''' A container class to provide the UI interface to create an interference Uplink search based
    ''' on a given Victim and a given Emission and Beam.
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public Class gInputDataVictim
        Implements ISerializable 'Implementing the interface states that we will provide the implementation code for how this object is serialized

#Region "Data"
#End Region 'Data

#Region "Display"
        ''' <summary>
        ''' Provides meaningful names for Undo/Redo operations
        ''' </summary>
        ''' <param name="obj"></param>
        ''' <param name="preFix"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function UndoLabel(ByVal obj As System.Windows.Forms.GridItem, ByVal preFix As String) As String
            ' Builds the undo/redo caption for an edit to the grid item. The name of the item's
            ' parent property picks the sub-object that owns the edited property, and that
            ' sub-object's PropertyName supplies the readable name. For example, with prefix
            ' "Undo", an item "Power" under the "Emiss" parent gives "Undo Victim " followed by
            ' the emission's name for "Power", while a top-level "Freq" gives "Undo Analysed
            ' Frequency". An empty string is returned when nothing matches. obj and its
            ' PropertyDescriptor must be set, since they are read without a check.
            Dim strLabel As String = ""
            Dim strPropertyName As String = obj.PropertyDescriptor.Name
            Dim strParentName As String = ""

            ' When the parent grid item has no property descriptor, strParentName stays empty and
            ' the item is treated as a top-level property of this object.
            If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then
                strParentName = obj.Parent.PropertyDescriptor.Name
            End If

            Select Case strParentName
                Case "Notice"
                    Select Case strPropertyName
                        ' An "OrbitalPosition" edit under Notice gets no caption, so the result
                        ' stays empty.
                        Case "OrbitalPosition"
                        Case Else
                            ' The type test guards the cast; if the parent's value is not the
                            ' expected data type, the caption stays empty. The same pattern
                            ' repeats for each sub-object below.
                            If TypeOf obj.Parent.Value Is Coordination.Data.gNoticeData Then
                                strLabel = preFix & " Victim " & DirectCast(obj.Parent.Value, Coordination.Data.gNoticeData).PropertyName(strPropertyName)
                            End If
                    End Select
                Case "Beam"
                    If TypeOf obj.Parent.Value Is Coordination.Data.gBeamData Then
                        strLabel = preFix & " Victim " & DirectCast(obj.Parent.Value, Coordination.Data.gBeamData).PropertyName(strPropertyName)
                    End If
                Case "Group"
                    If TypeOf obj.Parent.Value Is Coordination.Data.gGroupData Then
                        strLabel = preFix & " Victim " & DirectCast(obj.Parent.Value, Coordination.Data.gGroupData).PropertyName(strPropertyName)
                    End If
                Case "Emiss"
                    If TypeOf obj.Parent.Value Is Coordination.Data.gEmissionData Then
                        strLabel = preFix & " Victim " & DirectCast(obj.Parent.Value, Coordination.Data.gEmissionData).PropertyName(strPropertyName)
                    End If
                Case "ES"
                    If TypeOf obj.Parent.Value Is Coordination.Data.gAssociatedEarthStationData Then
                        strLabel = preFix & " Victim " & DirectCast(obj.Parent.Value, Coordination.Data.gAssociatedEarthStationData).PropertyName(strPropertyName)
                    End If
                ' Top-level properties have fixed captions; any other name leaves the result
                ' empty.
                Case ""
                    Select Case strPropertyName
                        Case "FreqData" : strLabel = preFix & " Victim Frequency Data"
                        Case "Freq" : strLabel = preFix & " Analysed Frequency"
                        Case "OverlapBW" : strLabel = preFix & " Analysed Overlap Bandwidth"
                        Case "AdditionalIsolation" : strLabel = preFix & " Additional Isolation"
                        Case "BWAdjustmentFactor" : strLabel = preFix & " Provided Bandwidth Adjustment Factor"
                        Case "RequiredCI" : strLabel = preFix & " Provided Required C/I"
                        Case "Note" : strLabel = preFix & " Victim Note"
                    End Select
            End Select

            Return strLabel
        End Function

        Public Shadows Function ShouldSerializeValue(ByVal obj As System.Windows.Forms.GridItem) As Boolean
            ' Answers whether a property differs from its default by asking the item's
            ' PropertyDescriptor about the sub-object that owns the property rather than about
            ' this container, because the descriptor belongs to that sub-object's type. A null
            ' item or descriptor, or an unrecognised parent name, answers True, so the value is
            ' treated as changed.
            If Not obj Is Nothing AndAlso Not obj.PropertyDescriptor Is Nothing Then
                Dim strParentName As String = ""
                If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then
                    strParentName = obj.Parent.PropertyDescriptor.Name
                End If
                Select Case strParentName
                    Case "Notice"
                        Return obj.PropertyDescriptor.ShouldSerializeValue(Me.Notice)
                    Case "Beam"
                        Return obj.PropertyDescriptor.ShouldSerializeValue(Me.Beam)
                    Case "Group"
                        Return obj.PropertyDescriptor.ShouldSerializeValue(Me.Group)
                    Case "Emiss"
                        Return obj.PropertyDescriptor.ShouldSerializeValue(Me.Emiss)
                    Case "ES"
                        Return obj.PropertyDescriptor.ShouldSerializeValue(Me.ES)
                    ' On the top level the descriptor belongs to this class, so Me is the
                    ' component passed.
                    Case "" 'Top level parent
                        Return obj.PropertyDescriptor.ShouldSerializeValue(Me)
                    Case Else
                        Return True
                End Select
            Else
                Return True
            End If
        End Function

        ''' <summary>
        ''' Returns default values as a string for display purposes only.
        ''' </summary>
        ''' <param name="obj"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function ResetValueString(ByVal obj As System.Windows.Forms.GridItem) As String
            ' Returns a default value as text for display. Sub-object properties are delegated to
            ' that sub-object's own ResetValueString; top-level properties format the stored
            ' _Default fields. A Nullable default with no value gives an empty string through
            ' ToString, and unknown names give "". Like UndoLabel, it reads obj.PropertyDescriptor
            ' without a null check.
            Dim strPropertyName As String = obj.PropertyDescriptor.Name
            Dim strParentName As String = ""
            If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then
                strParentName = obj.Parent.PropertyDescriptor.Name
            End If
            Select Case strParentName
                Case "Notice" : Return Me.Notice.ResetValueString(obj)
                Case "Beam" : Return Me.Beam.ResetValueString(obj)
                Case "Group" : Return Me.Group.ResetValueString(obj)
                Case "Emiss" : Return Me.Emiss.ResetValueString(obj)
                Case "ES" : Return Me.ES.ResetValueString(obj)
                Case ""
                    Select Case strPropertyName
                        ' The frequency default is formatted with the same converter the grid cell
                        ' uses, so the text matches what the grid shows.
                        Case "FreqData" : Return (New Coordination.Data.FrequencyConverter).ConvertToString(Me.FreqData_Default)
                        Case "Freq" : Return Me.Freq_Default.ToString
                        Case "OverlapBW" : Return Me.OverlapBW_Default.ToString
                        Case "AdditionalIsolation" : Return Me.AdditionalIsolation_Default.ToString
                        Case "BWAdjustmentFactor" : Return Me.BWAdjustmentFactor_Default.ToString
                        Case "RequiredCI" : Return Me.RequiredCI_Default.ToString
                        ' The note default is shown as its first line, or "(none)", through
                        ' NoteConverter below.
                        Case "Note" : Return (New NoteConverter).ConvertToString(Me.Note_Default)
                        Case Else
                            Return ""
                    End Select
                Case Else
                    Return ""
            End Select
        End Function
        ''' <summary>
        ''' Resets a property to its default by handing the owning sub-object, or Me for a top-level
        ''' property, to the item's PropertyDescriptor. With an unrecognised parent name nothing
        ''' happens.
        ''' </summary>
        Public Shadows Sub ResetValue(ByVal obj As System.Windows.Forms.GridItem)
            Dim strParentName As String = ""
            If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then
                strParentName = obj.Parent.PropertyDescriptor.Name
            End If
            Select Case strParentName
                Case "Notice" : obj.PropertyDescriptor.ResetValue(Me.Notice)
                Case "Beam" : obj.PropertyDescriptor.ResetValue(Me.Beam)
                Case "Group" : obj.PropertyDescriptor.ResetValue(Me.Group)
                Case "Emiss" : obj.PropertyDescriptor.ResetValue(Me.Emiss)
                Case "ES" : obj.PropertyDescriptor.ResetValue(Me.ES)
                Case ""
                    obj.PropertyDescriptor.ResetValue(Me)
            End Select
        End Sub
        ''' <summary>
        ''' Subscribes to the notice's orbital-move event so that it is re-raised from this
        ''' container. The subscription is tied to the current Notice instance: after Notice is
        ''' replaced, including after deserialization, which restores no subscriptions, this has to
        ''' be called again. RemoveEventHandlers has to run before the old Notice is dropped, or
        ''' that notice keeps a reference to this object and keeps forwarding.
        ''' </summary>
        Public Sub AddEventHandlers()
            AddHandler Notice.MoveOrbitalPositionRoutine, AddressOf MoveOrbitalPositionRoutineLocal
        End Sub
        ''' <summary>
        ''' RemoveHandler acts on whatever Notice refers to now, so this only detaches the handler
        ''' when it runs before Notice is reassigned.
        ''' </summary>
        Public Sub RemoveEventHandlers()
            RemoveHandler Notice.MoveOrbitalPositionRoutine, AddressOf MoveOrbitalPositionRoutineLocal
        End Sub
        ''' <summary>
        ''' Raises the container's event with Me as sender, so listeners see the container rather
        ''' than the notice; a subclass can override this to intercept the move.
        ''' </summary>
        Protected Overridable Sub OnMoveOrbitalPositionRoutine(ByVal e As Coordination.Data.gNoticeData.MoveEventArgs)
            RaiseEvent MoveOrbitalPositionRoutine(Me, e)
        End Sub
        ''' <summary>
        ''' Bridges the notice's event to this object's event. The original sender is dropped and e
        ''' is passed through unchanged.
        ''' </summary>
        Private Sub MoveOrbitalPositionRoutineLocal(sender As Object, e As Coordination.Data.gNoticeData.MoveEventArgs)
            OnMoveOrbitalPositionRoutine(e)
        End Sub

        Public Class modExpandableObjectConverter : Inherits ExpandableObjectConverter
            ''' <summary>
            ''' Used as the TypeConverter of expandable sub-object properties. When the grid expands
            ''' one, a value implementing gUpdateView is refreshed first so the listed properties
            ''' reflect its current state, then the standard expandable property list is returned.
            ''' Other values go straight to the base.
            ''' </summary>
            Public Overrides Function GetProperties(context As System.ComponentModel.ITypeDescriptorContext, value As Object, attributes() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection
                'Before return the properties we need to force an updated view of them
                If TypeOf value Is Coordination.Data.gUpdateView Then DirectCast(value, Coordination.Data.gUpdateView).UpdateView()
                Return MyBase.GetProperties(context, value, attributes)
            End Function
        End Class

        Public Class NoteConverter : Inherits TypeConverter
            ''' <summary>
            ''' Shows a multi-line note in a single grid cell as its first line. For "Check link"
            ''' &amp; vbCrLf &amp; "more", the cell reads "Check link". An empty note, a note whose
            ''' first line is blank, a Nothing value (the TypeOf test fails) or a non-string target
            ''' type all give "(none)". Only vbCrLf separates lines here.
            ''' </summary>
            Public Overrides Function ConvertTo(context As System.ComponentModel.ITypeDescriptorContext, culture As System.Globalization.CultureInfo, value As Object, destinationType As System.Type) As Object
                If destinationType Is GetType(String) AndAlso TypeOf value Is String Then
                    Dim lstLines As List(Of String) = Split(DirectCast(value, String), vbCrLf).ToList
                    If lstLines Is Nothing OrElse lstLines.Count = 0 Then
                        Return "(none)"
                    ElseIf lstLines(0) = "" Then
                        Return "(none)"
                    Else
                        Return lstLines(0)
                    End If
                Else
                    Return "(none)"
                End If
            End Function
        End Class

#End Region 'Display

#Region "Serialization"
        ''' <summary>
        ''' Deserialization constructor. Each field is read back under the same key and type that
        ''' GetObjectData wrote, and the two methods must stay in step. GetValue throws when a key
        ''' is absent, so renaming or dropping a key stops previously saved data from loading. No
        ''' event subscriptions are restored here.
        ''' </summary>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            Me.Notice = DirectCast(info.GetValue("1", GetType(Coordination.Data.gNoticeData)), Coordination.Data.gNoticeData)
            Me.Beam = DirectCast(info.GetValue("2", GetType(Coordination.Data.gBeamData)), Coordination.Data.gBeamData)
            Me.Group = DirectCast(info.GetValue("3", GetType(Coordination.Data.gGroupData)), Coordination.Data.gGroupData)
            Me.Emiss = DirectCast(info.GetValue("4", GetType(Coordination.Data.gEmissionData)), Coordination.Data.gEmissionData)
            Me.ES = DirectCast(info.GetValue("5", GetType(Coordination.Data.gAssociatedEarthStationData)), Coordination.Data.gAssociatedEarthStationData)

            Me.FreqData = DirectCast(info.GetValue("6", GetType(Frequencies)), Frequencies)
            Me.FreqData_Default = DirectCast(info.GetValue("6d", GetType(Frequencies)), Frequencies)

            ' Each numeric input is stored as three parts: the Nullable value, its default and a
            ' "_Maths" string. The display string is then rebuilt from the value.
            Me.Freq_Value = DirectCast(info.GetValue("7", GetType(System.Nullable(Of Single))), System.Nullable(Of Single))
            Me.Freq_Default = DirectCast(info.GetValue("7d", GetType(System.Nullable(Of Single))), System.Nullable(Of Single))
            Me.Freq_Maths = DirectCast(info.GetValue("7m", GetType(String)), String)
            ' Nullable ToString gives "" when there is no value, so Freq shows blank. A value of
            ' 3.5 shows as "3.5", formatted with the current culture.
            Me.Freq = Me.Freq_Value.ToString

            Me.OverlapBW_Value = DirectCast(info.GetValue("8", GetType(System.Nullable(Of Single))), System.Nullable(Of Single))
            Me.OverlapBW_Default = DirectCast(info.GetValue("8d", GetType(System.Nullable(Of Single))), System.Nullable(Of Single))
            Me.OverlapBW_Maths = DirectCast(info.GetValue("8m", GetType(String)), String)
            Me.OverlapBW = Me.OverlapBW_Value.ToString

            Me.AdditionalIsolation_Value = DirectCast(info.GetValue("9", GetType(System.Nullable(Of Single))), System.Nullable(Of Single))
            Me.AdditionalIsolation_Default = DirectCast(info.GetValue("9d", GetType(System.Nullable(Of Single))), System.Nullable(Of Single))
            Me.AdditionalIsolation_Maths = DirectCast(info.GetValue("9m", GetType(String)), String)
            Me.AdditionalIsolation = Me.AdditionalIsolation_Value.ToString

            Me.BWAdjustmentFactor_Value = DirectCast(info.GetValue("10", GetType(System.Nullable(Of Single))), System.Nullable(Of Single))
            Me.BWAdjustmentFactor_Default = DirectCast(info.GetValue("10d", GetType(System.Nullable(Of Single))), System.Nullable(Of Single))
            Me.BWAdjustmentFactor_Maths = DirectCast(info.GetValue("10m", GetType(String)), String)
            Me.BWAdjustmentFactor = Me.BWAdjustmentFactor_Value.ToString

            Me.RequiredCI_Value = DirectCast(info.GetValue("11", GetType(System.Nullable(Of Single))), System.Nullable(Of Single))
            Me.RequiredCI_Default = DirectCast(info.GetValue("11d", GetType(System.Nullable(Of Single))), System.Nullable(Of Single))
            Me.RequiredCI_Maths = DirectCast(info.GetValue("11m", GetType(String)), String)
            Me.RequiredCI = Me.RequiredCI_Value.ToString

            Me.Note = DirectCast(info.GetValue("12", GetType(String)), String)
            Me.Note_Default = DirectCast(info.GetValue("12d", GetType(String)), String)
        End Sub
        ''' <summary>
        ''' Writes the fields under short keys. "1" to "5" hold the sub-objects, "6" to "12" hold
        ''' the frequency data, numeric inputs and note, with suffix "d" for defaults and "m" for
        ''' the maths text. Only the _Value backing fields of the numeric inputs are written; their
        ''' display strings are rebuilt on load. A new field needs a key here and a matching read in
        ''' the constructor above.
        ''' </summary>
        Public Overridable Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            info.AddValue("1", Me.Notice)
            info.AddValue("2", Me.Beam)
            info.AddValue("3", Me.Group)
            info.AddValue("4", Me.Emiss)
            info.AddValue("5", Me.ES)

            info.AddValue("6", Me.FreqData)
            info.AddValue("6d", Me.FreqData_Default)

            info.AddValue("7", Me.Freq_Value)
            info.AddValue("7d", Me.Freq_Default)
            info.AddValue("7m", Me.Freq_Maths)
            info.AddValue("8", Me.OverlapBW_Value)
            info.AddValue("8d", Me.OverlapBW_Default)
            info.AddValue("8m", Me.OverlapBW_Maths)
            info.AddValue("9", Me.AdditionalIsolation_Value)
            info.AddValue("9d", Me.AdditionalIsolation_Default)
            info.AddValue("9m", Me.AdditionalIsolation_Maths)
            info.AddValue("10", Me.BWAdjustmentFactor_Value)
            info.AddValue("10d", Me.BWAdjustmentFactor_Default)
            info.AddValue("10m", Me.BWAdjustmentFactor_Maths)
            info.AddValue("11", Me.RequiredCI_Value)
            info.AddValue("11d", Me.RequiredCI_Default)
            info.AddValue("11m", Me.RequiredCI_Maths)

            info.AddValue("12", Me.Note)
            info.AddValue("12d", Me.Note_Default)
        End Sub
#End Region 'Serialization

    End Class

    ''' <summary>
    ''' A container class to provide the UI interface to create an interference CIUplink search based
    ''' on a given Victim and a given Emission and Beam.
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Partial Public Class gInputDataInterferer
        Implements ISerializable 'Implementing the interface states that we will provide the implementation code for how this object is serialized

        ''' <summary>
        ''' Marked NonSerialized so subscribers are not stored with the object; listeners have to
        ''' subscribe again after loading.
        ''' </summary>
        <NonSerialized()> Public Event MoveOrbitalPositionRoutine As EventHandler(Of Coordination.Data.gNoticeData.MoveEventArgs)

#Region "Data"
        ''' <summary>
        ''' Expands in the grid through modExpandableObjectConverter, which refreshes the notice's
        ''' view before listing its properties. The sub-object properties below share the
        ''' "Interferer Data" category and expand the same way.
        ''' </summary>
        <Category("Interferer Data"), _
         DisplayName("Network Parameters"), _
         Description("Victim Network Parameters."), _
         TypeConverter(GetType(modExpandableObjectConverter))> _
        Public Property Notice As Coordination.Data.gNoticeData

        <Category("Interferer Data"), _
         DisplayName("Beam Parameters"), _
         Description("Victim Beam Parameters."), _
         TypeConverter(GetType(modExpandableObjectConverter))> _
        Public Property Beam As Coordination.Data.gBeamData

        <Category("Interferer Data"), _
         DisplayName("Group Parameters"), _
         Description("Group Parameters."), _
         TypeConverter(GetType(modExpandableObjectConverter))> _
        Public Property Group As Coordination.Data.gGroupData
        <Category("Interferer Data"), _
         DisplayName("Emission Parameters"), _
         Description("Interferer Emission Parameters."), _
         TypeConverter(GetType(modExpandableObjectConverter))> _
        Public Property Emiss As Coordination.Data.gEmissionData

        <Category("Interferer Data"), _
         DisplayName("Associated Earth Station Parameters"), _
         Description("Associated Earth Station Parameters."), _
         TypeConverter(GetType(modExpandableObjectConverter))> _
        Public Property ES As Coordination.Data.gAssociatedEarthStationData

        ''' <summary>
        ''' Edited with FrequencyEditor and shown as text by FrequencyConverter. Its reset value is
        ''' FreqData_Default.
        ''' </summary>
        <Category("Interferer Data"), _
         DisplayName("Frequency Range"), _
         Description("Frequency data."), _
         Editor(GetType(FrequencyEditor), GetType(Drawing.Design.UITypeEditor)), _
         TypeConverter(GetType(FrequencyConverter))> _
        Public Property FreqData As Frequencies
        ''' <summary>
        ''' Reset target for FreqData. Both constructors set it from a separate Clone call rather
        ''' than sharing the FreqData reference.
        ''' </summary>
        Public FreqData_Default As Frequencies
        ''' <summary>
        ''' The grid's reflection-based property descriptor finds ShouldSerializeFreqData and
        ''' ResetFreqData by name, so these names must follow the property's name.
        ''' </summary>
        Private Function ShouldSerializeFreqData() As Boolean
            Return Me.FreqData.Equals(FreqData_Default)
        End Function
        ''' <summary>
        ''' Builds a new Frequencies from the default's Data instead of assigning FreqData_Default
        ''' itself, so FreqData and FreqData_Default stay different instances.
        ''' </summary>
        Private Sub ResetFreqData()
            Me.FreqData = New Frequencies(FreqData_Default.Data, False, 0)
        End Sub
        ''' <summary>
        ''' Accepts only a Frequencies instance. Anything else, including Nothing, shows an
        ''' exclamation message with a single OK button and returns False.
        ''' </summary>
        Private Function ValidateUpdateFreqData(ByVal objValue As Object) As Boolean
            If TypeOf objValue Is Frequencies Then
                Return True
            Else
                MessageBox(Nothing, "frmCIUplink.gInputDataInterferer.ValidateUpdateFreqData.UnableToParse", "Invalid Format", frmMessage.enumMessage.typExclamation, "Frequency Data is of an incorrect format.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                Return False 'Bad Format
            End If
        End Function

        ''' <summary>
        ''' The multiline editor lets the note span several lines, while NoteConverter shows only
        ''' the first line in the cell.
        ''' </summary>
        <Category("Interferer Data"), _
         DisplayName("Note"), _
         Description("Note - provides a place to create notes associated with this data."), _
         Editor(GetType(System.ComponentModel.Design.MultilineStringEditor), GetType(Drawing.Design.UITypeEditor)), _
         TypeConverter(GetType(NoteConverter))> _
        Public Property Note As String
        ''' <summary>
        ''' Neither constructor here sets this, so on an instance built by them ResetNote sets Note
        ''' to Nothing.
        ''' </summary>
        Private Note_Default As String
        Private Function ShouldSerializeNote() As Boolean
            Return Me.Note = Me.Note_Default
        End Function
        Private Sub ResetNote()
            Me.Note = Me.Note_Default
        End Sub
        ''' <summary>
        ''' Any value is accepted for the note.
        ''' </summary>
        Private Function ValidateUpdateNote(ByVal objValue As Object) As Boolean
            Return True
        End Function
#End Region 'Data


#Region "Constructor"
        ''' <summary>
        ''' Default instance: each sub-object wraps a newly constructed data object, and the
        ''' frequency range starts as a single 3400–4200 MHz band.
        ''' </summary>
        Public Sub New()
            'Create data objects with default values
            Me.Notice = New Coordination.Data.gNoticeData(New Coordination.Data.cNoticeData)
            Me.Beam = New Coordination.Data.gBeamData(New Coordination.Data.cBeamData)
            Me.Group = New Coordination.Data.gGroupData(New Coordination.Data.cGroupData)
            Me.Emiss = New Coordination.Data.gEmissionData(New Coordination.Data.cEmissionData)
            Me.ES = New Coordination.Data.gAssociatedEarthStationData(New Coordination.Data.cAssociatedEarthStationData)
            Me.FreqData = New Frequencies(New List(Of Frequency)(New Frequency() {New Frequency("3400", "4200", Frequency.enumType.MHz)}), True, 0)
            ' The default is set from FreqData.Clone instead of sharing the FreqData reference, so
            ' reset does not depend on the object being edited.
            Me.FreqData_Default = Me.FreqData.Clone
        End Sub
        ''' <summary>
        ''' Builds the interferer input from an uplink result. The group, beam and notice are
        ''' reached by walking up from the result's interfering emission: the group is its Parent,
        ''' the beam is the group's Parent, and the notice is the beam's Parent, as the declared
        ''' types of the clones show. Each part is cloned before being wrapped, so the wrappers hold
        ''' the clones rather than the result's own objects.
        ''' </summary>
        Public Sub New(ByVal obj As Coordination.CI.ResultUplink)
            'Create clones of the interferer objects
            Dim CloneNotice As cNoticeData = obj.iEmiss.Parent.Parent.Parent.Clone
            ' The beam clone has its Diagrams cleared; HideFieldsNotNeeded also turns off
            ' showDiagrams for this form.
            Dim CloneBeam As cBeamData = obj.iEmiss.Parent.Parent.Clone : CloneBeam.Diagrams = Nothing
            Dim CloneGroup As cGroupData = obj.iEmiss.Parent.Clone
            Dim CloneEmiss As cEmissionData = obj.iEmiss.Clone
            Dim CloneES As cAssociatedEarthStationData = obj.iES.Clone
            'Create full owning objects with specified values.
            Me.Notice = New Coordination.Data.gNoticeData(CloneNotice)
            Me.Beam = New Coordination.Data.gBeamData(CloneBeam)
            Me.Group = New Coordination.Data.gGroupData(CloneGroup)
            Me.Emiss = New Coordination.Data.gEmissionData(CloneEmiss)
            Me.ES = New Coordination.Data.gAssociatedEarthStationData(CloneES)
            'Set the defaults
            Me.FreqData = CloneGroup.Freq.Clone
            ' The property and its default come from two separate Clone calls on the group's
            ' frequency data, so they are different objects, and reset returns to the result's
            ' frequencies.
            Me.FreqData_Default = CloneGroup.Freq.Clone
        End Sub

        ''' <summary>
        ''' Turns off selected show flags on each sub-object so those fields are left out of this
        ''' form's grid. The flags are set on the current sub-object instances, so this has to run
        ''' after the constructors assign them and again if any sub-object is replaced.
        ''' </summary>
        Public Sub HideFieldsNotNeeded()
            'Notice
            Me.Notice.showNoticeType = False
            'Beam
            Me.Beam.showDirection = False
            Me.Beam.showDiagrams = False
            Me.Beam.showGain = False
            Me.Beam.showIsSteerable = False
            'Group
            Me.Group.showNoise = False
            Me.Group.showSANumber = False
            'Emission
            Me.Emiss.showPSDoverBW = False
            Me.Emiss.showPSDoverNBW = False
            Me.Emiss.showCN = False
            'Associated ES
            Me.ES.showESType = False
            Me.ES.showLocation = False
            Me.ES.showRefSitSE = False
        End Sub
#End Region 'Constructor


    End Class

End Class
