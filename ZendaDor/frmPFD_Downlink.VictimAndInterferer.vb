' Holds the property-grid data for the victim and interferer sides of the downlink PFD form.
' gInputDataVictim routes the grid's serialize-check and reset requests to its Notice, Beam or
' Group sub-object, or to itself, by reading the name of the grid item's parent property. It also
' re-raises Notice's orbital-move event as its own, and it stores its members under short keys
' through ISerializable. gInputDataInterferer wraps copies of notice, beam, group and emission
' data together with a frequency range and a note, each with a default value. It builds these from
' several coordination result types, clones them, merges their report variables, and validates
' grid edits by passing each one to the sub-object that owns the edited property.
Imports System.ComponentModel
Imports ZendaDor.Coordination
Imports ZendaDor.Coordination.Data
Partial Public Class frmPFD_Downlink
    Inherits frmDock
    Implements frmDockInterface
#Region "Input Data"
    Partial Public Class gInputDataVictim
        Implements Runtime.Serialization.ISerializable
        '---------------------------------------------------------------------------------------------------------------------------
        'Implementing Display and Reset values.
        'would be based upon.  In other words, when FreqData is reset to
        'default - we use the default Data to automatically
        'create a FreqData and set it to default - although we will clone the first, and not use the original
        'Default Values.
        Public Function ShouldSerializeValue(ByVal obj As System.Windows.Forms.GridItem) As Boolean

            ' Grid items with no property descriptor, such as category rows, count as unchanged,
            ' so the grid never shows them as modified.
            If obj Is Nothing OrElse obj.PropertyDescriptor Is Nothing Then Return False
            'get the name of the property with the following that will determine most descendent parents
            Dim MostDescendentParentName As String = ""
            ' The If branch is left empty on purpose. A top-level property's parent is a category
            ' row with no descriptor, so the name stays "" and the property is looked up on Me.
            If obj.Parent Is Nothing OrElse obj.Parent.PropertyDescriptor Is Nothing Then
            Else
                MostDescendentParentName = obj.Parent.PropertyDescriptor.Name
            End If
            ' A descriptor belongs to the type that declares the property, so it must be evaluated
            ' against that object. For example, an item under the expanded "Beam" row gets parent
            ' name "Beam" and is checked against Beam rather than Me. Any other parent name
            ' returns False.
            Select Case MostDescendentParentName
                Case "Notice"
                    Return obj.PropertyDescriptor.ShouldSerializeValue(Notice)
                Case "Beam"
                    Return obj.PropertyDescriptor.ShouldSerializeValue(Beam)
                Case "Group"
                    Return obj.PropertyDescriptor.ShouldSerializeValue(Group)
                Case ""
                    Return obj.PropertyDescriptor.ShouldSerializeValue(Me)
                Case Else
                    Return False
            End Select

        End Function
        ''' <summary>
        ''' Produces the text shown for a property's default value. Nested properties are delegated
        ''' to the owning sub-object's own ResetValueString. Top-level defaults are formatted with
        ''' the same converters the grid uses, so the text matches how the live value is displayed.
        ''' </summary>
        Public Function ResetValueString(ByVal obj As System.Windows.Forms.GridItem) As String

            Dim StartName As String = obj.PropertyDescriptor.Name
            Dim MostDescendentParentName As String = ""
            If obj.Parent Is Nothing OrElse obj.Parent.PropertyDescriptor Is Nothing Then
            Else
                MostDescendentParentName = obj.Parent.PropertyDescriptor.Name
            End If
            Select Case MostDescendentParentName
                Case "Notice"
                    Return Notice.ResetValueString(obj)
                Case "Beam"
                    Return Beam.ResetValueString(obj)
                Case "Group"
                    Return Group.ResetValueString(obj)
                Case ""
                    Select Case StartName
                        Case "FreqData"
                            ' FrequencyConverter formats the stored default range. For Note,
                            ' NoteConverter shows only the first line of the default, or "(none)".
                            Return (New FrequencyConverter).ConvertToString(FreqData_Default)
                        Case "Note"
                            Return (New NoteConverter).ConvertToString(Note_Default)
                    End Select
            End Select
            ' Reached for top-level property names other than FreqData and Note, and for parent
            ' names not listed above.
            Return ""
        End Function
        ''' <summary>
        ''' Applies the descriptor's own reset to whichever object owns the property. The routing is
        ''' the same as in ShouldSerializeValue, and an unrecognised parent name changes nothing.
        ''' </summary>
        Public Sub ResetValue(ByVal obj As System.Windows.Forms.GridItem)

            Dim MostDescendentParentName As String = ""
            If obj.Parent Is Nothing OrElse obj.Parent.PropertyDescriptor Is Nothing Then
            Else
                MostDescendentParentName = obj.Parent.PropertyDescriptor.Name
            End If
            Select Case MostDescendentParentName
                Case "Notice"
                    obj.PropertyDescriptor.ResetValue(Notice)
                Case "Beam"
                    obj.PropertyDescriptor.ResetValue(Beam)
                Case "Group"
                    obj.PropertyDescriptor.ResetValue(Group)
                Case "" 'Caused by the sub-objects not having parents defined.
                    obj.PropertyDescriptor.ResetValue(Me)
                Case Else

            End Select

        End Sub
        ''' <summary>
        ''' Forwards Notice's move event through this object. It must be paired with
        ''' RemoveEventHandlers on the same Notice instance. If Notice is replaced in between, the
        ''' handler stays attached to the old instance. Calling it twice subscribes twice, so the
        ''' event is then raised twice.
        ''' </summary>
        Public Sub AddEventHandlers()

            AddHandler Notice.MoveOrbitalPositionRoutine, AddressOf MoveOrbitalPositionRoutineLocal

        End Sub

        Public Sub RemoveEventHandlers()

            RemoveHandler Notice.MoveOrbitalPositionRoutine, AddressOf MoveOrbitalPositionRoutineLocal

        End Sub

        ''' <summary>
        ''' Overridable raise point, so a derived class can intercept the event. Listeners receive
        ''' this object as the sender, not Notice.
        ''' </summary>
        Protected Overridable Sub OnMoveOrbitalPositionRoutine(ByVal e As gNoticeData.MoveEventArgs)
            RaiseEvent MoveOrbitalPositionRoutine(Me, e)
        End Sub

        ''' <summary>
        ''' Relays the event unchanged. Only the sender differs from the one Notice used.
        ''' </summary>
        Private Sub MoveOrbitalPositionRoutineLocal(ByVal sender As Object, ByVal e As gNoticeData.MoveEventArgs)

            OnMoveOrbitalPositionRoutine(e)

        End Sub
        '---------------------------------------------------------------------------------------------------------------------------
        'Serialization Code
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)

            'Get data for this class
            Notice = CType(info.GetValue("1", GetType(gNoticeData)), gNoticeData)
            ' Each entry is read by the key that GetObjectData used. Renaming a key on one side
            ' without the other breaks loading of saved data.
            Beam = CType(info.GetValue("2", GetType(gBeamData)), gBeamData)
            Group = CType(info.GetValue("3", GetType(gGroupData)), gGroupData)
            Note = DirectCast(info.GetValue("4", GetType(String)), String)
            Note_Default = DirectCast(info.GetValue("4d", GetType(String)), String)
            ' The frequency entries are read inside Try. If the stored data has no "5" or "5d"
            ' key, GetValue throws SerializationException, and loading then continues with both
            ' values set to Nothing instead of failing.
            Try
                FreqData = CType(info.GetValue("5", GetType(Frequencies)), Frequencies)
                FreqData_Default = CType(info.GetValue("5d", GetType(Frequencies)), Frequencies)
            Catch ex As System.Runtime.Serialization.SerializationException
                FreqData = Nothing
                FreqData_Default = Nothing
            End Try

        End Sub
        ''' <summary>
        ''' Writes the same keys the serialization constructor reads. Values are looked up by key,
        ''' so the order of the AddValue calls does not matter.
        ''' </summary>
        Public Overridable Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData

            info.AddValue("1", Notice)
            info.AddValue("2", Beam)
            info.AddValue("3", Group)
            'ITU-R SM.1448-0, adding FRREQ
            info.AddValue("5", FreqData)
            info.AddValue("5d", FreqData_Default)
            info.AddValue("4", Note)
            info.AddValue("4d", Note_Default)

        End Sub
        '---------------------------------------------------------------------------------------------------------------------------

        Public Class modExpandableObjectConverter
            Inherits System.ComponentModel.ExpandableObjectConverter

            ''' <summary>
            ''' Each time the grid expands a sub-object, an object implementing gUpdateView gets an
            ''' UpdateView call before its properties are listed. The property list is then taken
            ''' from the base converter as usual.
            ''' </summary>
            Public Overloads Overrides Function GetProperties(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal value As Object, ByVal attributes() As Attribute) As System.ComponentModel.PropertyDescriptorCollection

                If TypeOf value Is gUpdateView Then CType(value, gUpdateView).UpdateView()
                Return MyBase.GetProperties(context, value, attributes)

            End Function

        End Class
        Public Class NoteConverter

            Inherits System.ComponentModel.TypeConverter

            ''' <summary>
            ''' Displays only the first line of a multi-line note. For example, "Line A" &amp;
            ''' vbCrLf &amp; "Line B" shows as "Line A". An empty string splits into one empty
            ''' element and shows "(none)". Nothing, or a value that is not a string, also shows
            ''' "(none)".
            ''' </summary>
            Public Overloads Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As System.Type) As Object

                If destinationType Is GetType(String) AndAlso TypeOf value Is String Then

                    'return the value as an array
                    Dim Found() As String = Split(DirectCast(value, String), vbCrLf)
                    Dim FoundList As List(Of String) = Found.ToList
                    If FoundList Is Nothing OrElse FoundList.Count = 0 Then
                        Return "(none)"
                    ElseIf FoundList(0) = "" Then
                        Return "(none)"
                    Else
                        Return FoundList(0)
                    End If

                Else

                    Return "(none)"

                End If

            End Function 'ConvertTo

        End Class

    End Class

    <Serializable()> _
    Partial Public Class gInputDataInterferer
        Implements Runtime.Serialization.ISerializable
        '---------------------------------------------------------------------------------------------------------------------------
        <System.NonSerialized()> _
        Public Event MoveOrbitalPositionRoutine As EventHandler(Of gNoticeData.MoveEventArgs)

        ''' <summary>
        ''' Backing fields for the grid properties below. Notice, Beam, Group and Emiss are the
        ''' g-wrappers built around c-data objects in the constructors.
        ''' </summary>
        Private _Notice As gNoticeData
        Private _Beam As gBeamData
        Private _Group As gGroupData
        Private _Emiss As gEmissionData
        Private _FreqData As Frequencies
        ''' <summary>
        ''' Set in every constructor and copied separately by Clone. ResetFreqData and
        ''' ShouldSerializeFreqData both depend on it being non-Nothing.
        ''' </summary>
        Public FreqData_Default As Frequencies  'Since this is a class, then nothing wrong with direct access within the class, will not
        'access this variable - only FreqData.Data, which the FreqData
        'would be based upon.  In other words, when FreqData is reset to
        'default - we use the default Data to automatically
        'create a FreqData and set it to default - although we will clone the first, and not use the original
        'Default Values.
        Private _Note As String
        ''' <summary>
        ''' Private, yet Clone can still assign it on the new instance, because access is checked
        ''' per class and not per object.
        ''' </summary>
        Private Note_Default As String

        ''' <summary>
        ''' The property name is what ValidateUpdate and UpdateSelected meet as a parent name
        ''' ("Notice", "Beam", "Group", "Emiss"), so renaming a property breaks that routing. The
        ''' expandable converter lets the grid open the sub-object's own properties.
        ''' </summary>
        <CategoryAttribute("Interferer Data"), _
        DisplayNameAttribute("Network Parameters"), _
        DescriptionAttribute("Victim Network Parameters."), _
        TypeConverterAttribute(GetType(modExpandableObjectConverter))> _
        Public Property Notice() As gNoticeData
            Get

                Return _Notice

            End Get
            Set(ByVal Value As gNoticeData)

                _Notice = Value

            End Set
        End Property

        <CategoryAttribute("Interferer Data"), _
        DisplayNameAttribute("Beam Parameters"), _
        DescriptionAttribute("Victim Beam Parameters."), _
        TypeConverterAttribute(GetType(modExpandableObjectConverter))> _
        Public Property Beam() As gBeamData
            Get

                Return _Beam

            End Get
            Set(ByVal Value As gBeamData)

                _Beam = Value

            End Set
        End Property

        <CategoryAttribute("Interferer Data"), _
        DisplayNameAttribute("Group Parameters"), _
        DescriptionAttribute("Group Parameters."), _
        TypeConverterAttribute(GetType(modExpandableObjectConverter))> _
        Public Property Group() As gGroupData
            Get

                Return _Group

            End Get
            Set(ByVal Value As gGroupData)

                _Group = Value

            End Set
        End Property
        <CategoryAttribute("Interferer Data"), _
        DisplayNameAttribute("Emission Parameters"), _
        DescriptionAttribute("Interferer Emission Parameters."), _
        TypeConverterAttribute(GetType(modExpandableObjectConverter))> _
        Public Property Emiss() As gEmissionData
            Get

                Return _Emiss

            End Get
            Set(ByVal Value As gEmissionData)

                _Emiss = Value

            End Set
        End Property

        ''' <summary>
        ''' The frequency range gets its own drop-down editor and is displayed as text through
        ''' FrequencyConverter.
        ''' </summary>
        <CategoryAttribute("Interferer Data"), _
        DisplayNameAttribute("Frequency Range"), _
        DescriptionAttribute("Frequency data."), _
        EditorAttribute(GetType(FrequencyEditor), GetType(System.Drawing.Design.UITypeEditor)), _
        TypeConverterAttribute(GetType(FrequencyConverter))> _
        Public Property FreqData() As Frequencies
            Get

                Return _FreqData

            End Get
            Set(ByVal Value As Frequencies)

                _FreqData = Value

            End Set
        End Property
        ''' <summary>
        ''' The component model finds this by its name for the FreqData property. FreqData must not
        ''' be Nothing here, because Equals is called on it.
        ''' </summary>
        Private Function ShouldSerializeFreqData() As Boolean

            'Compare to default value
            Return FreqData.Equals(FreqData_Default)

        End Function

        ''' <summary>
        ''' Builds a new Frequencies from the default's Data, so after a reset FreqData is not the
        ''' same object as FreqData_Default.
        ''' </summary>
        Private Sub ResetFreqData()

            FreqData = New Frequencies(FreqData_Default.Data, False, 0)

        End Sub

        ''' <summary>
        ''' Any Frequencies value is accepted. Anything else shows an exclamation message and
        ''' returns False, and ValidateUpdate then writes the old value back.
        ''' </summary>
        Private Function ValidateUpdateFreqData(ByVal objValue As Object) As Boolean

            If TypeOf objValue Is Frequencies Then
                Return True
            Else
                'Did not recognize the result...
                Call MessageBox(Nothing, _
                                                "frmCIDownlink.gInputDataInterferer.ValidateUpdateFreqData.UnableToParse", _
                                                "Invalid Format", _
                                                frmMessage.enumMessage.typExclamation, _
                                                "Frequency Data is of an incorrect format.", _
                                                frmMessage.enumButton.Button1, _
                                                "OK", _
                                                "", _
                                                "", _
                                                "", _
                                                False)

                Return False

            End If

        End Function

        <CategoryAttribute("Interferer Data"), _
        DisplayNameAttribute("Note"), _
        DescriptionAttribute("Note - provides a place to create notes associated with this data."), _
        EditorAttribute(GetType(System.ComponentModel.Design.MultilineStringEditor), GetType(System.Drawing.Design.UITypeEditor)), _
        TypeConverterAttribute(GetType(NoteConverter))> _
        Public Property Note() As String
            Get

                Return _Note

            End Get
            Set(ByVal Value As String)

                _Note = Value

            End Set
        End Property
        ''' <summary>
        ''' Found by name for the Note property. It compares the string values with the default's.
        ''' </summary>
        Private Function ShouldSerializeNote() As Boolean

            'Compare to default value
            Return Note = Note_Default

        End Function

        ''' <summary>
        ''' Strings are immutable, so sharing the default string here is harmless.
        ''' </summary>
        Private Sub ResetNote()

            Note = Note_Default

        End Sub

        ''' <summary>
        ''' Every note text is accepted, so edits to Note are never rolled back.
        ''' </summary>
        Private Function ValidateUpdateNote(ByVal objValue As Object) As Boolean

            Return True

        End Function
        '---------------------------------------------------------------------------------------------------------------------------

#Region "Constructors"
        ''' <summary>
        ''' Builds empty wrapped data and a single 3400–4200 MHz range. The default is a clone, so
        ''' later edits to FreqData leave FreqData_Default unchanged.
        ''' </summary>
        Sub New()
            'Set intial values
            Notice = New gNoticeData(New cNoticeData)
            Beam = New gBeamData(New cBeamData)
            Group = New gGroupData(New cGroupData)
            Emiss = New gEmissionData(New cEmissionData)

            FreqData = New Frequencies(New List(Of Frequency) From _
                                   {New Frequency("3400", "4200", Frequency.enumType.MHz)}, _
                                   True)
            FreqData_Default = FreqData.Clone

        End Sub
        ''' <summary>
        ''' Walks up from the emission through Parent: its group, then the beam, then the notice.
        ''' Each level is cloned so grid edits do not change the result objects. The beam copy has
        ''' its Diagrams cleared. FreqData and its default are two separate clones of the group's
        ''' Freq.
        ''' </summary>
        Public Sub New(ByVal obj As Coordination.PFD_DownlinkGSO.ResultDownlink)

            Dim tr_notice As cNoticeData = obj.iEmiss.Parent.Parent.Parent.Clone
            Dim tr_Beam As cBeamData = obj.iEmiss.Parent.Parent.Clone
            tr_Beam.Diagrams = Nothing
            Dim tr_group As cGroupData = obj.iEmiss.Parent.Clone
            Dim tr_Emiss As cEmissionData = obj.iEmiss.Clone

            Notice = New gNoticeData(tr_notice)
            Beam = New gBeamData(tr_Beam)
            Group = New gGroupData(tr_group)
            Emiss = New gEmissionData(tr_Emiss)

            FreqData = tr_group.Freq.Clone
            FreqData_Default = tr_group.Freq.Clone

        End Sub
        ''' <summary>
        ''' Same construction as the ResultDownlink overload. All four overloads repeat these steps
        ''' and have to be changed together.
        ''' </summary>
        Public Sub New(ByVal obj As Coordination.Appendix30_Annex4.ResultData)

            Dim tr_notice As cNoticeData = obj.iEmiss.Parent.Parent.Parent.Clone
            Dim tr_Beam As cBeamData = obj.iEmiss.Parent.Parent.Clone
            tr_Beam.Diagrams = Nothing
            Dim tr_group As cGroupData = obj.iEmiss.Parent.Clone
            Dim tr_Emiss As cEmissionData = obj.iEmiss.Clone

            Notice = New gNoticeData(tr_notice)
            Beam = New gBeamData(tr_Beam)
            Group = New gGroupData(tr_group)
            Emiss = New gEmissionData(tr_Emiss)

            FreqData = tr_group.Freq.Clone
            FreqData_Default = tr_group.Freq.Clone

        End Sub
        ''' <summary>
        ''' Same construction as the ResultDownlink overload, applied to this result type.
        ''' </summary>
        Public Sub New(ByVal obj As Coordination.Appendix30_Annex1.ResultData)

            Dim tr_notice As cNoticeData = obj.iEmiss.Parent.Parent.Parent.Clone
            Dim tr_Beam As cBeamData = obj.iEmiss.Parent.Parent.Clone
            tr_Beam.Diagrams = Nothing
            Dim tr_group As cGroupData = obj.iEmiss.Parent.Clone
            Dim tr_Emiss As cEmissionData = obj.iEmiss.Clone

            Notice = New gNoticeData(tr_notice)
            Beam = New gBeamData(tr_Beam)
            Group = New gGroupData(tr_group)
            Emiss = New gEmissionData(tr_Emiss)

            FreqData = tr_group.Freq.Clone
            FreqData_Default = tr_group.Freq.Clone

        End Sub
        ''' <summary>
        ''' Same construction as the ResultDownlink overload, applied to this result type.
        ''' </summary>
        Public Sub New(ByVal obj As Coordination.Appendix5.Res554Data)

            Dim tr_notice As cNoticeData = obj.iEmiss.Parent.Parent.Parent.Clone
            Dim tr_Beam As cBeamData = obj.iEmiss.Parent.Parent.Clone
            tr_Beam.Diagrams = Nothing
            Dim tr_group As cGroupData = obj.iEmiss.Parent.Clone
            Dim tr_Emiss As cEmissionData = obj.iEmiss.Clone

            Notice = New gNoticeData(tr_notice)
            Beam = New gBeamData(tr_Beam)
            Group = New gGroupData(tr_group)
            Emiss = New gEmissionData(tr_Emiss)

            FreqData = tr_group.Freq.Clone
            FreqData_Default = tr_group.Freq.Clone

        End Sub
#End Region
        ''' <summary>
        ''' Switches off display flags on all four sub-objects. Nothing in this class switches them
        ''' back on.
        ''' </summary>
        Public Sub HideFieldsNotNeeded()

            Notice.showNoticeType = False
            Beam.showDirection = False
            Beam.showDiagrams = False
            Group.showNoise = False
            Group.showPolarisation = False
            Group.showPolarisationAngle = False
            Group.showSANumber = False
            Emiss.showPSDoverBW = False
            Emiss.showPSDoverNBW = False
            Emiss.showCN = False

        End Sub

        ''' <summary>
        ''' Starts from the parameterless constructor, which builds its own defaults including the
        ''' 3400–4200 MHz range, then overwrites every member. Frequency values are rebuilt from
        ''' their Data, and a Nothing value stays Nothing. Event subscribers are not copied.
        ''' </summary>
        Public Function Clone() As gInputDataInterferer

            Dim NewData As New gInputDataInterferer()
            With NewData

                .Notice = Notice.Clone
                .Beam = Beam.Clone
                .Group = Group.Clone
                .Emiss = Emiss.Clone
                If Not FreqData Is Nothing AndAlso Not FreqData.Data Is Nothing Then
                    .FreqData = New Frequencies(FreqData.Data, False)
                Else
                    .FreqData = Nothing
                End If
                If Not FreqData_Default Is Nothing AndAlso Not FreqData_Default.Data Is Nothing Then
                    .FreqData_Default = New Frequencies(FreqData_Default.Data, False)
                Else
                    .FreqData_Default = Nothing
                End If
                .Note = Note
                .Note_Default = Note_Default

            End With
            Return NewData

        End Function

        ''' <summary>
        ''' Merges the report variables of Notice, Beam, Group and Emiss in that order, each queried
        ''' with prefix "I". On a duplicate key the first value wins: if Notice and Group both
        ''' return key K, Notice's value is kept.
        ''' </summary>
        Public Function ReportVariables() As Dictionary(Of String, String)

            Dim myDic As New Dictionary(Of String, String)
            For Each obj In Notice.ReportVariables("I")
                If myDic.ContainsKey(obj.Key) = False Then myDic.Add(obj.Key, obj.Value)
            Next
            For Each obj In Beam.ReportVariables("I")
                If myDic.ContainsKey(obj.Key) = False Then myDic.Add(obj.Key, obj.Value)
            Next
            For Each obj In Group.ReportVariables("I")
                If myDic.ContainsKey(obj.Key) = False Then myDic.Add(obj.Key, obj.Value)
            Next
            For Each obj In Emiss.ReportVariables("I")
                If myDic.ContainsKey(obj.Key) = False Then myDic.Add(obj.Key, obj.Value)
            Next
            Return myDic

        End Function

        ''' <summary>
        ''' Runs after the grid has already written the new value. The change is passed to the
        ''' sub-object that owns it, chosen by parent name and checked by the parent value's type.
        ''' If that type check fails, the result stays False, but this method rolls nothing back for
        ''' nested properties.
        ''' </summary>
        Public Function ValidateUpdate(ByVal obj As PropertyValueChangedEventArgs) As Boolean

            Dim PropertyName As String = obj.ChangedItem.PropertyDescriptor.Name
            Dim MostDescendentParentName As String = ""
            If obj.ChangedItem.Parent Is Nothing OrElse obj.ChangedItem.Parent.PropertyDescriptor Is Nothing Then
            Else
                MostDescendentParentName = obj.ChangedItem.Parent.PropertyDescriptor.Name
            End If
            ' Holds the new value the grid has already applied, not the old one.
            Dim ObjValue As Object = obj.ChangedItem.Value
            Dim UpdateResult As Boolean = False

            Select Case MostDescendentParentName
                Case "Notice"
                    If TypeOf obj.ChangedItem.Parent.Value Is gNoticeData Then
                        UpdateResult = CType(obj.ChangedItem.Parent.Value, gNoticeData).ValidateUpdate(obj)
                    End If
                Case "Beam"
                    If TypeOf obj.ChangedItem.Parent.Value Is gBeamData Then
                        UpdateResult = CType(obj.ChangedItem.Parent.Value, gBeamData).ValidateUpdate(obj)
                    End If
                Case "Group"
                    If TypeOf obj.ChangedItem.Parent.Value Is gGroupData Then
                        UpdateResult = CType(obj.ChangedItem.Parent.Value, gGroupData).ValidateUpdate(obj)
                    End If
                Case "Emiss"
                    If TypeOf obj.ChangedItem.Parent.Value Is gEmissionData Then
                        UpdateResult = CType(obj.ChangedItem.Parent.Value, gEmissionData).ValidateUpdate(obj)
                    End If
                Case "" 'Caused by the sub-objects not having parents defined.
                    Select Case PropertyName
                        Case "FreqData"
                            UpdateResult = ValidateUpdateFreqData(ObjValue)
                        Case "Note"
                            UpdateResult = ValidateUpdateNote(ObjValue)
                        ' Any other top-level property is reported to the user, who can choose to
                        ' contact support. The False result then triggers the rollback below.
                        Case Else
                            If MessageBox(Nothing, _
                                          "frmPFD_Downlink.gInputDataInterferer.ValidateUpdate.UnknownValue", _
                                          "Unknown Value", _
                                          frmMessage.enumMessage.typError, _
                                          "You have attempted to change a value which is not supported. Please contact support to help you solve this issue.", _
                                          frmMessage.enumButton.Button1, _
                                          "Cancel", _
                                          "Contact Support", _
                                          "", _
                                          "", _
                                          False) = frmMessage.enumButton.Button2 Then

                                Call ContactSupport("ZendaDor Support Request", "Error Message: frmPFD_Downlink.gInputDataInterferer.ValidateUpdate.UnknownValue. Examined Value: '" & obj.ChangedItem.PropertyDescriptor.Name & "'")
                            End If
                            ' Forcing False means SetValue(Me, OldValue) restores the previous
                            ' value. For example, a FreqData edit that is not a Frequencies
                            ' reverts to the range it had before.
                            UpdateResult = False
                    End Select

                    'Reset Value if not updated.
                    If UpdateResult = False Then obj.ChangedItem.PropertyDescriptor.SetValue(Me, obj.OldValue)
                ' Any parent name not listed above is reported the same way. The method returns
                ' False but writes no old value back.
                Case Else
                    If MessageBox(Nothing, _
                                  "frmPFD_Downlink.gInputDataInterferer.ValidateUpdate.UnknownValue", _
                                  "Unknown Value", _
                                  frmMessage.enumMessage.typError, _
                                  "You have attempted to change a value which is not supported. Please contact support to help you solve this issue.", _
                                  frmMessage.enumButton.Button1, _
                                  "Cancel", _
                                  "Contact Support", _
                                  "", _
                                  "", _
                                  False) = frmMessage.enumButton.Button2 Then

                        Call ContactSupport("ZendaDor Support Request", "Error Message: frmPFD_Downlink.gInputDataInterferer.ValidateUpdate.UnknownValue. Examined Value: '" & obj.ChangedItem.PropertyDescriptor.Name & "'")

                    End If
                    UpdateResult = False

            End Select

            ' True only when the owning sub-object or the top-level validator accepted the change.
            Return UpdateResult


        End Function

        ''' <summary>
        ''' Gives the selected grid item to whichever of Beam, Group or Emiss owns it, and gives
        ''' Nothing to the other two. For example, selecting a Group child sends it to Group, while
        ''' Beam and Emiss receive Nothing. Notice is never told about the selection.
        ''' </summary>
        Public Sub UpdateSelected(ByVal obj As System.Windows.Forms.GridItem)

            If Not obj Is Nothing AndAlso TypeOf obj.Parent.Value Is gBeamData Then
                Beam.UpdateSelected(obj)
            Else
                Beam.UpdateSelected(Nothing)
            End If
            If Not obj Is Nothing AndAlso TypeOf obj.Parent.Value Is gGroupData Then
                Group.UpdateSelected(obj)
            Else
                Group.UpdateSelected(Nothing)
            End If
            If Not obj Is Nothing AndAlso TypeOf obj.Parent.Value Is gEmissionData Then
                Emiss.UpdateSelected(obj)
            Else
                Emiss.UpdateSelected(Nothing)
            End If

        End Sub

    End Class

#End Region

End Class
