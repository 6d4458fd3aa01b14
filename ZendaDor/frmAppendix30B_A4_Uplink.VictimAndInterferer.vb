' Holds the editable input objects for the victim and the interferer of an uplink calculation,
' shown in a property grid. The interferer object wraps notice, beam, group, emission and
' associated earth station data in grid-facing wrappers. It also keeps a frequency list and a
' free-text note, each with a default used for reset and serialization checks. Grid events come in
' through ValidateUpdate, UpdateSelected, RequiresUpdate, UndoLabel and ShouldSerializeValue,
' which route by the name of the item's parent property to the matching wrapper, or handle
' FreqData and Note themselves when there is no parent. The victim part adds custom serialization
' and two type converters used by the grid attributes.
Imports ZendaDor.Coordination.Data
Imports ZendaDor.Coordination.Appendix30B_Annex4

Partial Public Class frmAppendix30B_A4_Uplink
    Inherits frmDock
    Implements frmDockInterface

    Partial Public Class gInputDataVictim
        Implements System.Runtime.Serialization.ISerializable

        'The maths string used to calculate the value.

        Public Overridable Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, _
           ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData


            ' Each member is stored under a short key rather than its name, so any code that reads
            ' this data back must use exactly these keys; the suffixed keys sit beside the base
            ' key of the member they belong to.
            info.AddValue("1", Notice)
            info.AddValue("2", Beam)
            info.AddValue("3", Group)
            info.AddValue("4", Emiss)
            info.AddValue("5", ES)
            info.AddValue("6", FreqData)
            info.AddValue("6d", FreqData_Default)
            info.AddValue("7", Freq_Value)
            info.AddValue("7d", Freq_Default)
            info.AddValue("7m", Freq_Maths)
            info.AddValue("8", Note)
            info.AddValue("8d", Note_Default)

        End Sub

        ''' <summary>
        ''' Named in the grid attributes of the expandable properties below. Before the child
        ''' properties of a value are listed, it calls UpdateView on any value that implements
        ''' gUpdateView, so whatever UpdateView changes is in place when the base converter builds
        ''' the list.
        ''' </summary>
        Public Class modExpandableObjectConverter
            Inherits System.ComponentModel.ExpandableObjectConverter

            Public Overrides Function GetProperties(context As System.ComponentModel.ITypeDescriptorContext, value As Object, attributes() As Attribute) As System.ComponentModel.PropertyDescriptorCollection
                If TypeOf value Is gUpdateView Then
                    CType(value, gUpdateView).UpdateView()
                End If

                Return MyBase.GetProperties(context, value, attributes)
            End Function
        End Class

        ''' <summary>
        ''' Gives the collapsed grid text for the multi-line Note. Only the first line is shown, and
        ''' "(none)" stands in for an empty first line, for a non-string or Nothing value, or for a
        ''' target type other than String.
        ''' </summary>
        Public Class NoteConverter
            Inherits System.ComponentModel.TypeConverter

            Public Overrides Function ConvertTo(context As System.ComponentModel.ITypeDescriptorContext, culture As System.Globalization.CultureInfo, value As Object, destinationType As Type) As Object
                If destinationType Is GetType(String) AndAlso TypeOf value Is String Then
                    ' Splits on CRLF: "Check beam" & vbNewLine & "Recheck gain" gives two items
                    ' and "Check beam" is returned; an empty note splits into one empty item,
                    ' which the test below turns into "(none)".
                    Dim lst As List(Of String) = Split(CType(value, String), vbNewLine).ToList
                    If lst Is Nothing OrElse lst.Count = 0 Then
                        Return "(none)"
                    Else
                        If lst(0) = "" Then
                            Return "(none)"
                        Else
                            Return lst(0)
                        End If
                    End If
                Else
                    Return "(none)"
                End If
            End Function
        End Class

    End Class


    <Serializable()> _
        Partial Public Class gInputDataInterferer
        Implements System.Runtime.Serialization.ISerializable

        ''' <summary>
        ''' Keeps event handlers out of serialization; handlers attached to this object are also not
        ''' attached to a copy made by Clone, since Clone never touches the event.
        ''' </summary>
        <NonSerialized()> _
        Public Event MoveOrbitalPositionRoutine As EventHandler(Of gNoticeData.MoveEventArgs)

        'Notice
        <System.ComponentModel.Category("Interferer Data"), _
   System.ComponentModel.DisplayName("Network Parameters"), _
   System.ComponentModel.Description("Victim Network Parameters."), _
   System.ComponentModel.TypeConverter(GetType(modExpandableObjectConverter))> _
        Public Property Notice As gNoticeData

        'Beam
        <System.ComponentModel.Category("Interferer Data"), _
   System.ComponentModel.DisplayName("Beam Parameters"), _
   System.ComponentModel.Description("Victim Beam Parameters."), _
   System.ComponentModel.TypeConverter(GetType(modExpandableObjectConverter))> _
        Public Property Beam As gBeamData

        'Group
        <System.ComponentModel.Category("Interferer Data"), _
System.ComponentModel.DisplayName("Group Parameters"), _
System.ComponentModel.Description("Group Parameters."), _
System.ComponentModel.TypeConverter(GetType(modExpandableObjectConverter))> _
        Public Property Group As gGroupData

        'Emiss
        <System.ComponentModel.Category("Interferer Data"), _
   System.ComponentModel.DisplayName("Emission Parameters"), _
   System.ComponentModel.Description("Interferer Emission Parameters."), _
   System.ComponentModel.TypeConverter(GetType(modExpandableObjectConverter))> _
        Public Property Emiss As gEmissionData

        'ES
        <System.ComponentModel.Category("Interferer Data"),
   System.ComponentModel.DisplayName("Associated Earth Station Parameters"), _
   System.ComponentModel.Description("Associated Earth Station Parameters."), _
   System.ComponentModel.TypeConverter(GetType(modExpandableObjectConverter))> _
        Public Property ES As gAssociatedEarthStationData

        'FreqData
        <System.ComponentModel.Category("Interferer Data"), _
    System.ComponentModel.DisplayName("Frequency Range"), _
    System.ComponentModel.Description("Frequency data."), _
    System.ComponentModel.Editor(GetType(FrequencyEditor), GetType(System.Drawing.Design.UITypeEditor)), _
    System.ComponentModel.TypeConverter(GetType(FrequencyConverter))> _
        Public Property FreqData As Frequencies
        ''' <summary>
        ''' Baseline for FreqData. ResetFreqData rebuilds from it and ShouldSerializeFreqData
        ''' compares against it, so it is set in both constructors and copied in Clone.
        ''' </summary>
        Public FreqData_Default As Frequencies
        ''' <summary>
        ''' Found by name by the grid's property descriptor, which uses the result to decide how the
        ''' value is shown and whether Reset is offered; equality is whatever Frequencies.Equals
        ''' defines.
        ''' </summary>
        Private Function ShouldSerializeFreqData() As Boolean
            Return FreqData.Equals(FreqData_Default)
        End Function
        ''' <summary>
        ''' Invoked by the grid's Reset command through the same naming pattern; it builds a new
        ''' Frequencies from the default's Data rather than assigning the default object itself,
        ''' with the same constructor arguments Clone uses.
        ''' </summary>
        Private Sub ResetFreqData()
            FreqData = New Frequencies(FreqData_Default.Data, False, 0L)
        End Sub
        ''' <summary>
        ''' Called from ValidateUpdate after the grid has already stored the new value; any value
        ''' that is not a Frequencies shows a warning and returns False, which makes ValidateUpdate
        ''' write the old value back.
        ''' </summary>
        Private Function ValidateUpdateFreqData(ByVal objValue As Object) As Boolean
            If TypeOf objValue Is Frequencies Then
                Return True
            Else
                MessageBox(Nothing, "frmAppendix30B_A4_Uplink.gInputDataInterferer.ValidateUpdateFreqData.UnableToParse", "Invalid Format", frmMessage.enumMessage.typExclamation, "Frequency Data is of an incorrect format.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                Return False
            End If
        End Function

        'Note
        <System.ComponentModel.Category("Interferer Data"), _
         System.ComponentModel.DisplayName("Note"), _
         System.ComponentModel.Description("Note - provides a place to create notes associated with this data."), _
         System.ComponentModel.Editor(GetType(System.ComponentModel.Design.MultilineStringEditor), GetType(System.Drawing.Design.UITypeEditor)), _
         System.ComponentModel.TypeConverter(GetType(NoteConverter))> _
        Public Property Note As String
        ''' <summary>
        ''' Baseline for Note used by ShouldSerializeNote and ResetNote; Clone can copy it although
        ''' it is Private because Clone belongs to the same class.
        ''' </summary>
        Private Note_Default As String
        ''' <summary>
        ''' Same ShouldSerialize/Reset pattern as FreqData, compared with VB string equality, under
        ''' which Nothing and "" count as equal.
        ''' </summary>
        Private Function ShouldSerializeNote() As Boolean
            Return Note = Note_Default
        End Function
        Private Sub ResetNote()
            Note = Note_Default
        End Sub
        ''' <summary>
        ''' Any value is accepted for the note, so an edit to Note is never rolled back.
        ''' </summary>
        Private Function ValidateUpdateNote(ByVal objValue As Object) As Boolean
            Return True
        End Function

        ''' <summary>
        ''' Default state: empty wrapped data objects and a single 3400 to 4200 MHz range, with the
        ''' default list taken from FreqData through Clone so the two start equal; Note and
        ''' Note_Default stay Nothing. Clone builds on this constructor and then overwrites the
        ''' fields it copies.
        ''' </summary>
        Public Sub New()
            Me.Notice = New gNoticeData(New cNoticeData)
            Me.Beam = New gBeamData(New cBeamData)
            Me.Group = New gGroupData(New cGroupData)
            Me.Emiss = New gEmissionData(New cEmissionData)
            Me.ES = New gAssociatedEarthStationData(New cAssociatedEarthStationData)
            Me.FreqData = New Frequencies(New List(Of Frequency) From {New Frequency("3400", "4200", Frequency.enumType.MHz)}, True, 0L)
            Me.FreqData_Default = Me.FreqData.Clone
        End Sub

        ''' <summary>
        ''' Builds the interferer from a calculation result by climbing the parent chain of the
        ''' result's emission. Going by the types they are assigned to, one Parent up is the group,
        ''' two up the beam and three up the notice. Each level goes through Clone, and the beam
        ''' copy has Diagrams set to Nothing before wrapping. FreqData and FreqData_Default are both
        ''' taken from the group copy's Freq by separate Clone calls.
        ''' </summary>
        Public Sub New(ByVal obj As ResultUplink)

            Dim iNotice_Interferer As cNoticeData = obj.iEmiss.Parent.Parent.Parent.Clone
            Dim iBeam_Interferer As cBeamData = obj.iEmiss.Parent.Parent.Clone
            iBeam_Interferer.Diagrams = Nothing
            Dim iGroup_Interferer As cGroupData = obj.iEmiss.Parent.Clone
            Dim iEmiss_Interferer As cEmissionData = obj.iEmiss.Clone
            ' The earth station comes from the result's own iES, not from the emission's parent
            ' chain.
            Dim iES_Interferer As cAssociatedEarthStationData = obj.iES.Clone

            'Notice
            Me.Notice = New gNoticeData(iNotice_Interferer)

            'Beam
            Me.Beam = New gBeamData(iBeam_Interferer)

            'Group
            Me.Group = New gGroupData(iGroup_Interferer)

            'Emiss
            Me.Emiss = New gEmissionData(iEmiss_Interferer)

            'ES
            Me.ES = New gAssociatedEarthStationData(iES_Interferer)

            'FreqData Data
            Me.FreqData = iGroup_Interferer.Freq.Clone

            'FreqData_Default
            Me.FreqData_Default = iGroup_Interferer.Freq.Clone

        End Sub

        ''' <summary>
        ''' Turns off the show flags for fields this interferer view does not use, across all five
        ''' wrappers. It acts only on the wrapper objects held at the time of the call, so wrappers
        ''' assigned later, such as those built by Clone, are not changed by an earlier call.
        ''' </summary>
        Public Sub HideFieldsNotNeeded()
            Notice.showNoticeType = False
            Notice.showLongitudinalToleranceWest = False
            Notice.showLongitudinalToleranceEast = False

            Beam.showDirection = False
            Beam.showDiagrams = False
            Beam.showGain = False
            Beam.showIsSteerable = False

            Group.showNoise = False
            Group.showSANumber = False
            Group.showPolarisationAngle = False
            Group.showPolarisation = False

            Emiss.showMaxPower = False
            Emiss.showMaxPSD = False
            Emiss.showMinPower = False
            Emiss.showMinPSD = False
            Emiss.showEmissionType = False
            Emiss.showNecessaryBW = False
            Emiss.showCN = False

            ES.showESType = False
            ES.showLocation = False
            ES.showRefSitSE = False
            ES.showNoise = False
        End Sub

        ''' <summary>
        ''' Starts from the parameterless constructor, so its defaults are created and then
        ''' overwritten; each wrapper is copied by its own Clone.
        ''' </summary>
        Public Function Clone() As frmAppendix30B_A4_Uplink.gInputDataInterferer
            Dim newObj As New frmAppendix30B_A4_Uplink.gInputDataInterferer

            With newObj
                .Notice = Me.Notice.Clone
                .Beam = Me.Beam.Clone
                .Group = Me.Group.Clone
                .Emiss = Me.Emiss.Clone
                .ES = Me.ES.Clone

                ' FreqData is rebuilt from its Data list with the same arguments ResetFreqData
                ' uses; when either the object or its Data is Nothing the copy gets Nothing
                ' instead of an exception.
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

                ' Strings are immutable, so sharing the reference for Note and Note_Default is
                ' enough.
                .Note = Me.Note
                .Note_Default = Me.Note_Default
            End With

            Return newObj
        End Function

        ''' <summary>
        ''' Merges the report variables of the five wrappers, each asked with prefix "I", in the
        ''' order Notice, Beam, Group, Emiss, ES. On a duplicate key the first value wins: if Notice
        ''' and Beam both return key K, the Notice value is kept and Beam's is skipped instead of
        ''' making Dictionary.Add throw.
        ''' </summary>
        Public Function ReportVariables() As Dictionary(Of String, String)
            Dim lst As New Dictionary(Of String, String)
            For Each kvp In Notice.ReportVariables("I")
                If Not lst.ContainsKey(kvp.Key) Then lst.Add(kvp.Key, kvp.Value)
            Next
            For Each kvp In Beam.ReportVariables("I")
                If Not lst.ContainsKey(kvp.Key) Then lst.Add(kvp.Key, kvp.Value)
            Next
            For Each kvp In Group.ReportVariables("I")
                If Not lst.ContainsKey(kvp.Key) Then lst.Add(kvp.Key, kvp.Value)
            Next
            For Each kvp In Emiss.ReportVariables("I")
                If Not lst.ContainsKey(kvp.Key) Then lst.Add(kvp.Key, kvp.Value)
            Next
            For Each kvp In ES.ReportVariables("I")
                If Not lst.ContainsKey(kvp.Key) Then lst.Add(kvp.Key, kvp.Value)
            Next

            Return lst
        End Function

        ''' <summary>
        ''' Runs after the grid has applied an edit. Routing uses the name of the changed item's
        ''' parent property, so "Notice" means a field inside the Notice wrapper, and an empty name
        ''' means a top-level property of this object. Nested edits go to that wrapper's own
        ''' ValidateUpdate with the full event args; if the parent value is not the expected wrapper
        ''' type, Result stays False.
        ''' </summary>
        Public Function ValidateUpdate(ByVal obj As PropertyValueChangedEventArgs) As Boolean
            Dim Property_Name As String = obj.ChangedItem.PropertyDescriptor.Name
            Dim ParentName As String = ""
            ' A top-level item has no parent descriptor, so ParentName stays "" and the top-level
            ' branch is taken.
            If obj.ChangedItem.Parent IsNot Nothing AndAlso obj.ChangedItem.Parent.PropertyDescriptor IsNot Nothing Then ParentName = obj.ChangedItem.Parent.PropertyDescriptor.Name
            Dim Value As Object = obj.ChangedItem.Value
            Dim Result As Boolean = False
            Select Case ParentName
                Case "Notice" 'Covers Both
                    If TypeOf obj.ChangedItem.Parent.Value Is gNoticeData Then
                        Result = CType(obj.ChangedItem.Parent.Value, gNoticeData).ValidateUpdate(obj)
                    End If
                Case "Beam"
                    If TypeOf obj.ChangedItem.Parent.Value Is gBeamData Then
                        Result = CType(obj.ChangedItem.Parent.Value, gBeamData).ValidateUpdate(obj)
                    End If
                Case "Group"
                    If TypeOf obj.ChangedItem.Parent.Value Is gGroupData Then
                        Result = CType(obj.ChangedItem.Parent.Value, gGroupData).ValidateUpdate(obj)
                    End If
                Case "Emiss" 'Covers Both
                    If TypeOf obj.ChangedItem.Parent.Value Is gEmissionData Then
                        Result = CType(obj.ChangedItem.Parent.Value, gEmissionData).ValidateUpdate(obj)
                    End If
                Case "ES"
                    If TypeOf obj.ChangedItem.Parent.Value Is gAssociatedEarthStationData Then
                        Result = CType(obj.ChangedItem.Parent.Value, gAssociatedEarthStationData).ValidateUpdate(obj)
                    End If
                ' Top-level items: FreqData and Note have their own checks; any other name shows
                ' an error box whose second button sends a support request naming the property.
                Case ""
                    Select Case Property_Name
                        Case "FreqData"
                            Result = ValidateUpdateFreqData(Value)
                        Case "Note"
                            Result = ValidateUpdateNote(Value)
                        Case Else
                            If MessageBox(Nothing, "frmAppendix30B_A4_Uplink.gInputDataInterferer.ValidateUpdate.UnknownValue", "Unknown Value", frmMessage.enumMessage.typError, "You have attempted to change a value which is not supported. Please contact support to help you solve this issue.", frmMessage.enumButton.Button1, "Cancel", "Contact Support", "", "", False) = frmMessage.enumButton.Button2 Then
                                Dim Subject As String = "ZendaDor Support Request"
                                Dim ErrorMessage As String = "Error Message: frmAppendix30B_A4_Uplink.gInputDataInterferer.ValidateUpdate.UnknownValue. Examined Value: '" & obj.ChangedItem.PropertyDescriptor.Name & "'"
                                ContactSupport(Subject, ErrorMessage)
                            End If
                            Result = False
                    End Select

                    ' Only top-level rejections are rolled back in this method, by writing the old
                    ' value straight through the descriptor onto this object; nested rejections
                    ' are not rolled back here.
                    If Not Result Then
                        'Reset Value to Old Value
                        obj.ChangedItem.PropertyDescriptor.SetValue(Me, obj.OldValue)
                    End If
                ' An unrecognised parent name reports the same error and returns False, again with
                ' no rollback in this method.
                Case Else
                    If MessageBox(Nothing, "frmAppendix30B_A4_Uplink.gInputDataInterferer.ValidateUpdate.UnknownValue", "Unknown Value", frmMessage.enumMessage.typError, "You have attempted to change a value which is not supported. Please contact support to help you solve this issue.", frmMessage.enumButton.Button1, "Cancel", "Contact Support", "", "", False) = frmMessage.enumButton.Button2 Then
                        Dim Subject As String = "ZendaDor Support Request"
                        Dim ErrorMessage As String = "Error Message: frmAppendix30B_A4_Uplink.gInputDataInterferer.ValidateUpdate.UnknownValue. Examined Value: '" & obj.ChangedItem.PropertyDescriptor.Name & "'"
                        ContactSupport(Subject, ErrorMessage)
                    End If
                    Result = False
            End Select

            Return Result
        End Function

        ''' <summary>
        ''' Passes the selected grid item to whichever of Beam, Group, Emiss and ES owns it, judged
        ''' by the parent item's value type, and Nothing to the rest. Every one of these four is
        ''' updated on each call and at most one receives the item; Notice is not included.
        ''' </summary>
        Public Sub UpdateSelected(ByVal obj As GridItem)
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
            If obj IsNot Nothing AndAlso TypeOf obj.Parent.Value Is gEmissionData Then
                Me.Emiss.UpdateSelected(obj)
            Else
                Me.Emiss.UpdateSelected(Nothing)
            End If
            If obj IsNot Nothing AndAlso TypeOf obj.Parent.Value Is gAssociatedEarthStationData Then
                Me.ES.UpdateSelected(obj)
            Else
                Me.ES.UpdateSelected(Nothing)
            End If
        End Sub

        ''' <summary>
        ''' Returns True only for Notice.OrbitalPosition, Beam.Gain, Emiss.PSDoverBW or PSDoverNBW,
        ''' and ES.CoAntenna. Every other item, including all of Group and the top-level FreqData
        ''' and Note, falls through to False; the empty cases just list those names without a
        ''' result.
        ''' </summary>
        Public Function RequiresUpdate(ByVal obj As GridItem) As Boolean
            Dim Property_Name As String = obj.PropertyDescriptor.Name
            Dim ParentName As String = ""
            If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then ParentName = obj.Parent.PropertyDescriptor.Name
            Select Case ParentName
                Case "Notice" 'Covers Both
                    Select Case Property_Name
                        Case "OrbitalPosition"
                            Return True
                    End Select
                Case "Beam"
                    Select Case Property_Name
                        Case "Gain"
                            Return True
                    End Select
                Case "Group"
                Case "Emiss" 'Covers Both
                    Select Case Property_Name
                        Case "PSDoverBW", "PSDoverNBW"
                            Return True
                    End Select
                Case "ES"
                    Select Case Property_Name
                        Case "CoAntenna"
                            Return True
                    End Select
                Case ""
                    Select Case Property_Name
                        Case "FreqData"
                        Case "Note"
                    End Select
            End Select

            Return False
        End Function

        ''' <summary>
        ''' Builds a label from preFix, the word "Interferer" and the display name the owning
        ''' wrapper gives for the property; "Undo" on the top-level FreqData gives "Undo Interferer
        ''' Frequency Data". An empty string comes back when nothing matches, and always for
        ''' Notice.OrbitalPosition, whose empty case skips the label.
        ''' </summary>
        Public Function UndoLabel(ByVal obj As GridItem, ByVal preFix As String) As String
            Dim Property_Name As String = obj.PropertyDescriptor.Name
            Dim ParentName As String = ""
            If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then ParentName = obj.Parent.PropertyDescriptor.Name
            Select Case ParentName
                Case "Notice" 'Covers Both
                    Select Case Property_Name
                        Case "OrbitalPosition"
                        Case Else
                            If TypeOf obj.Parent.Value Is gNoticeData Then
                                Return preFix & " Interferer " & CType(obj.Parent.Value, gNoticeData).PropertyName(Property_Name)
                            End If
                    End Select
                Case "Beam"
                    If TypeOf obj.Parent.Value Is gBeamData Then
                        Return preFix & " Interferer " & CType(obj.Parent.Value, gBeamData).PropertyName(Property_Name)
                    End If
                Case "Group"
                    If TypeOf obj.Parent.Value Is gGroupData Then
                        Return preFix & " Interferer " & CType(obj.Parent.Value, gGroupData).PropertyName(Property_Name)
                    End If
                Case "Emiss" 'Covers Both
                    If TypeOf obj.Parent.Value Is gEmissionData Then
                        Return preFix & " Interferer " & CType(obj.Parent.Value, gEmissionData).PropertyName(Property_Name)
                    End If
                Case "ES"
                    If TypeOf obj.Parent.Value Is gAssociatedEarthStationData Then
                        Return preFix & " Interferer " & CType(obj.Parent.Value, gAssociatedEarthStationData).PropertyName(Property_Name)
                    End If
                Case ""
                    Select Case Property_Name
                        Case "FreqData"
                            Return preFix & " Interferer Frequency Data"
                        Case "Note"
                            Return preFix & " Interferer Note"
                    End Select
            End Select
            Return ""
        End Function

        ''' <summary>
        ''' Asks the item's descriptor whether its value should be serialized, judged against the
        ''' object that owns the property. That is the matching wrapper for nested items, or this
        ''' object for top-level ones, which leads to ShouldSerializeFreqData or
        ''' ShouldSerializeNote. A Nothing item, a missing descriptor or an unknown parent name
        ''' returns True.
        ''' </summary>
        Public Function ShouldSerializeValue(ByVal obj As GridItem) As Boolean
            If obj IsNot Nothing AndAlso obj.PropertyDescriptor IsNot Nothing Then
                Dim ParentName As String = ""
                If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then ParentName = obj.Parent.PropertyDescriptor.Name
                Select Case ParentName
                    Case "Notice" 'Covers Both
                        Return obj.PropertyDescriptor.ShouldSerializeValue(Me.Notice)
                    Case "Beam"
                        Return obj.PropertyDescriptor.ShouldSerializeValue(Me.Beam)
                    Case "Group"
                        Return obj.PropertyDescriptor.ShouldSerializeValue(Me.Group)
                    Case "Emiss" 'Covers Both
                        Return obj.PropertyDescriptor.ShouldSerializeValue(Me.Emiss)
                    Case "ES"
                        Return obj.PropertyDescriptor.ShouldSerializeValue(Me.ES)
                    Case ""
                        Return obj.PropertyDescriptor.ShouldSerializeValue(Me)
                End Select
            End If
            Return True
        End Function

    End Class

End Class
