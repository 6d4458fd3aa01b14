' Holds the input records for the victim and interferer networks that the C/I form shows in a
' property grid. The victim part saves and restores its fields through numbered serialization
' keys. The interferer part wraps notice, beam, group and emission data together with a frequency
' range and a note. When the grid selects or edits an item, the form sends it to the interferer,
' which uses the name of the item's parent property to decide whether a wrapper or the interferer
' itself handles it. Each default field is kept as a separate object, so reset and serialize
' checks compare against a baseline that edits do not change.
Imports System.ComponentModel
Imports ZendaDor.Coordination.Data

Partial Public Class frmCI_Bi
    Inherits frmDock
    Implements frmDockInterface

    Partial Public Class gInputDataVictim
        Implements System.Runtime.Serialization.ISerializable

        ''' <summary>
        ''' Deserialization constructor that the formatter calls. Every key read here must match a
        ''' key written in GetObjectData; a key that is missing makes GetValue throw. Keys ending in
        ''' "d" hold defaults and keys ending in "m" hold strings, so each value can be restored
        ''' together with its baseline and its text.
        ''' </summary>
        Protected Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            MyBase.New
            Notice = info.GetValue("1", GetType(gNoticeData))
            Beam = info.GetValue("2", GetType(gBeamData))
            Group = info.GetValue("3", GetType(gGroupData))
            Emiss = info.GetValue("4", GetType(gEmissionData))
            ES = info.GetValue("5", GetType(gAssociatedEarthStationData))
            FreqData = info.GetValue("6", GetType(Frequencies))
            FreqData_Default = info.GetValue("6d", GetType(Frequencies))
            Freq_Value = info.GetValue("7", GetType(System.Nullable(Of Single)))
            Freq_Default = info.GetValue("7d", GetType(System.Nullable(Of Single)))
            Freq_Maths = info.GetValue("7m", GetType(String))
            ' The display string is rebuilt from the restored number. A Nullable with no value
            ' gives an empty string from ToString, so an unset value shows as a blank field
            ' instead of throwing.
            Freq = Freq_Value.ToString
            OverlapBW_Value = info.GetValue("8", GetType(System.Nullable(Of Single)))
            OverlapBW_Default = info.GetValue("8d", GetType(System.Nullable(Of Single)))
            OverlapBW_Maths = info.GetValue("8m", GetType(String))
            OverlapBW = OverlapBW_Value.ToString
            AdditionalIsolation_Value = info.GetValue("9", GetType(System.Nullable(Of Single)))
            AdditionalIsolation_Default = info.GetValue("9d", GetType(System.Nullable(Of Single)))
            AdditionalIsolation_Maths = info.GetValue("9m", GetType(String))
            AdditionalIsolation = AdditionalIsolation_Value.ToString
            BWAdjustmentFactor_Value = info.GetValue("10", GetType(System.Nullable(Of Single)))
            BWAdjustmentFactor_Default = info.GetValue("10d", GetType(System.Nullable(Of Single)))
            BWAdjustmentFactor_Maths = info.GetValue("10m", GetType(String))
            BWAdjustmentFactor = BWAdjustmentFactor_Value.ToString
            RequiredCI_Value = info.GetValue("11", GetType(System.Nullable(Of Single)))
            RequiredCI_Default = info.GetValue("11d", GetType(System.Nullable(Of Single)))
            RequiredCI_Maths = info.GetValue("11m", GetType(String))
            RequiredCI = RequiredCI_Value.ToString
            Note = info.GetValue("12", GetType(String))
            Note_Default = info.GetValue("12d", GetType(String))
        End Sub

        ''' <summary>
        ''' Writes the same keys that the deserialization constructor reads. A key added or renamed
        ''' here must be changed there too, or saved data can no longer be loaded. The display
        ''' strings such as Freq are not stored, because they are derived again on load.
        ''' </summary>
        Public Overridable Sub GetObjectData(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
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
            info.AddValue("8", OverlapBW_Value)
            info.AddValue("8d", OverlapBW_Default)
            info.AddValue("8m", OverlapBW_Maths)
            info.AddValue("9", AdditionalIsolation_Value)
            info.AddValue("9d", AdditionalIsolation_Default)
            info.AddValue("9m", AdditionalIsolation_Maths)
            info.AddValue("10", BWAdjustmentFactor_Value)
            info.AddValue("10d", BWAdjustmentFactor_Default)
            info.AddValue("10m", BWAdjustmentFactor_Maths)
            info.AddValue("11", RequiredCI_Value)
            info.AddValue("11d", RequiredCI_Default)
            info.AddValue("11m", RequiredCI_Maths)
            info.AddValue("12", Note)
            info.AddValue("12d", Note_Default)
        End Sub

        ''' <summary>
        ''' Lets the property grid expand a nested data object. Before the grid lists the child
        ''' properties, it refreshes any object that implements gUpdateView, so changes made since
        ''' the last listing are applied when the node is expanded.
        ''' </summary>
        Public Class modExpandableObjectConverter
            Inherits System.ComponentModel.ExpandableObjectConverter

            Public Overrides Function GetProperties(context As System.ComponentModel.ITypeDescriptorContext, value As Object, attributes As System.Attribute()) As System.ComponentModel.PropertyDescriptorCollection
                If TypeOf value Is gUpdateView Then CType(value, gUpdateView).UpdateView()
                Return MyBase.GetProperties(context, value, attributes)
            End Function
        End Class
        ''' <summary>
        ''' Shows only the first line of a multiline note in the grid cell.
        ''' </summary>
        Public Class NoteConverter
            Inherits System.ComponentModel.TypeConverter

            ''' <summary>
            ''' Any value that is not a string, and any target type other than String, gives
            ''' "(none)". For example, "Check link\r\nRetest" shows "Check link", while "" or
            ''' "\r\nText" shows "(none)" because the first line is empty.
            ''' </summary>
            Public Overrides Function ConvertTo(context As System.ComponentModel.ITypeDescriptorContext, culture As System.Globalization.CultureInfo, value As Object, destinationType As System.Type) As Object
                If destinationType Is GetType(System.String) AndAlso TypeOf value Is String Then
                    Dim lst As List(Of String) = Split(CType(value, String), vbNewLine).ToList
                    If lst Is Nothing OrElse lst.Count = 0 Then
                        Return "(none)"
                    ElseIf lst(0) = "" Then
                        Return "(none)"
                    Else
                        Return lst(0)
                    End If
                End If
                Return "(none)"
            End Function
        End Class
    End Class
    <Serializable()> _
    Partial Public Class gInputDataInterferer
        Implements System.Runtime.Serialization.ISerializable

        ''' <summary>
        ''' The attribute keeps subscribed handlers out of the serialized state, so that only the
        ''' data is saved.
        ''' </summary>
        <NonSerialized()> _
        Public Event MoveOrbitalPositionRoutine As EventHandler(Of gNoticeData.MoveEventArgs)

        ''' <summary>
        ''' Each of the four wrapper properties uses the expandable converter, so its fields appear
        ''' as a group that can be opened in the grid. ValidateUpdate, RequiresUpdate, UndoLabel and
        ''' ShouldSerializeValue match on the property names Notice, Beam, Group and Emiss, so
        ''' renaming one of them breaks that dispatch.
        ''' </summary>
        <Category("Interferer Data"), _
         DisplayName("Network Parameters"), _
         Description("Victim Network Parameters."), _
         TypeConverter(GetType(modExpandableObjectConverter))> _
        Public Property Notice As gNoticeData
            Get
                Return _Notice
            End Get
            Set(value As gNoticeData)
                _Notice = value
            End Set
        End Property
        Private _Notice As gNoticeData

        <Category("Interferer Data"), _
         DisplayName("Beam Parameters"), _
         Description("Victim Beam Parameters."), _
         TypeConverter(GetType(modExpandableObjectConverter))> _
        Public Property Beam As gBeamData
            Get
                Return _Beam
            End Get
            Set(value As gBeamData)
                _Beam = value
            End Set
        End Property
        Private _Beam As gBeamData

        <Category("Interferer Data"), _
         DisplayName("Group Parameters"), _
         Description("Group Parameters."), _
         TypeConverter(GetType(modExpandableObjectConverter))> _
        Public Property Group As gGroupData
            Get
                Return _Group
            End Get
            Set(value As gGroupData)
                _Group = value
            End Set
        End Property
        Private _Group As gGroupData

        <Category("Interferer Data"), _
         DisplayName("Emission Parameters"), _
         Description("Interferer Emission Parameters."), _
         TypeConverter(GetType(modExpandableObjectConverter))> _
        Public Property Emiss As gEmissionData
            Get
                Return _Emiss
            End Get
            Set(value As gEmissionData)
                _Emiss = value
            End Set
        End Property
        Private _Emiss As gEmissionData

        ''' <summary>
        ''' Uses the custom frequency editor and converter from the data library to edit and display
        ''' the list of ranges.
        ''' </summary>
        <Category("Interferer Data"), _
         DisplayName("Frequency Range"), _
         Description("Frequency data."), _
         Editor(GetType(ZendaDor.Coordination.Data.FrequencyEditor), GetType(System.Drawing.Design.UITypeEditor)), _
         TypeConverter(GetType(ZendaDor.Coordination.Data.FrequencyConverter))> _
        Public Property FreqData As Frequencies
            Get
                Return _FreqData
            End Get
            Set(value As Frequencies)
                _FreqData = value
            End Set
        End Property

        Private _FreqData As Frequencies
        ''' <summary>
        ''' Baseline range used by the reset and serialize checks. Both constructors set it to a
        ''' different object from FreqData, so editing the current range does not change it.
        ''' </summary>
        Public FreqData_Default As Frequencies

        ''' <summary>
        ''' Found by name by the component model and called through ShouldSerializeValue. It returns
        ''' True when the current range equals the default. Object.Equals treats two Nothing values
        ''' as equal, and otherwise uses the Equals of Frequencies.
        ''' </summary>
        Private Function ShouldSerializeFreqData() As Boolean
            Return Object.Equals(FreqData, FreqData_Default)
        End Function

        ''' <summary>
        ''' Builds a new Frequencies from the default's Data instead of sharing the default object.
        ''' It needs FreqData_Default to be set; if it is Nothing, reading its Data throws.
        ''' </summary>
        Private Sub ResetFreqData()
            FreqData = New Frequencies(FreqData_Default.Data, False, 0)
        End Sub

        ''' <summary>
        ''' Only a Frequencies instance is accepted. Nothing or any other type shows the format
        ''' message and returns False, and ValidateUpdate then puts the old value back.
        ''' </summary>
        Private Function ValidateUpdateFreqData(ByVal objValue As Object) As Boolean

            If TypeOf objValue Is Frequencies Then
                Return True
            Else
                MessageBox(Nothing, "frmCIBI.gInputDataInterferer.ValidateUpdateFreqData.UnableToParse", "Invalid Format", frmMessage.enumMessage.typExclamation, "Frequency Data is of an incorrect format.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                Return False

            End If
        End Function

        <Category("Interferer Data"), _
         DisplayName("Note"), _
         Description("Note - provides a place to create notes associated with this data."), _
         Editor(GetType(System.ComponentModel.Design.MultilineStringEditor), GetType(System.Drawing.Design.UITypeEditor)), _
         TypeConverter(GetType(NoteConverter))> _
        Public Property Note As String
            Get
                Return _Note
            End Get
            Set(value As String)
                _Note = value
            End Set
        End Property
        Private _Note As String
        ''' <summary>
        ''' Baseline note. It is private, but Clone can still set it on the copy because the copy is
        ''' the same class.
        ''' </summary>
        Private Note_Default As String
        ''' <summary>
        ''' Same pattern as ShouldSerializeFreqData. It uses string equality, so Nothing and an
        ''' empty string compare as equal in VB.
        ''' </summary>
        Private Function ShouldSerializeNote() As Boolean
            Return (Note = Note_Default)
        End Function

        Private Sub ResetNote()
            Note = Note_Default
        End Sub

        ''' <summary>
        ''' Every note is accepted, so a note edit is never reverted.
        ''' </summary>
        Private Function ValidateUpdateNote(ByVal objValue As Object) As Boolean
            Return True
        End Function


        ''' <summary>
        ''' Starts with empty data objects and one default range of 3400 to 4200 MHz. The default is
        ''' a clone, so it stays separate from the working range.
        ''' </summary>
        Sub New()
            'init
            MyBase.New
            Notice = New gNoticeData(New ZendaDor.Coordination.Data.cNoticeData)
            Beam = New gBeamData(New ZendaDor.Coordination.Data.cBeamData)
            Group = New gGroupData(New ZendaDor.Coordination.Data.cGroupData)
            Emiss = New gEmissionData(New ZendaDor.Coordination.Data.cEmissionData)
            FreqData = New Frequencies(New List(Of Frequency) From {New Frequency("3400", "4200", Frequency.enumType.MHz)}, True, 0)
            FreqData_Default = FreqData.Clone


        End Sub

        ''' <summary>
        ''' Builds the interferer from a result by walking up from its emission: the emission's
        ''' parent is the group, the group's parent is the beam, and the beam's parent is the
        ''' notice. Each level is cloned so that edits here do not reach the result.
        ''' </summary>
        Sub New(ByVal obj As ZendaDor.Coordination.CI.ResultBI)
            'init
            MyBase.New
            Dim mNotice As ZendaDor.Coordination.Data.cNoticeData = obj.iEmiss.Parent.Parent.Parent.Clone
            Dim mBeam As ZendaDor.Coordination.Data.cBeamData = obj.iEmiss.Parent.Parent.Clone
            ' Beam diagrams are removed from the copy and are not carried into the grid data.
            mBeam.Diagrams = Nothing
            Dim mGroup As ZendaDor.Coordination.Data.cGroupData = obj.iEmiss.Parent.Clone
            Dim mEmiss As ZendaDor.Coordination.Data.cEmissionData = obj.iEmiss.Clone

            Notice = New gNoticeData(mNotice)
            Beam = New gBeamData(mBeam)
            Group = New gGroupData(mGroup)
            Emiss = New gEmissionData(mEmiss)
            ' The group's frequency list is cloned twice, so the working range and the default
            ' start equal but are separate objects.
            FreqData = mGroup.Freq.Clone
            FreqData_Default = mGroup.Freq.Clone
        End Sub

        ''' <summary>
        ''' Clears display flags on the wrappers to hide fields that this form does not use. The
        ''' Notice wrapper, for example, only has its notice type hidden.
        ''' </summary>
        Sub HideFieldsNotNeeded()
            Notice.showNoticeType = False
            Beam.showDirection = False
            Beam.showDiagrams = False
            Beam.showGain = False
            Beam.showIsSteerable = False

            Group.showNoise = False
            Group.showSANumber = False

            Emiss.showPSDoverBW = False
            Emiss.showPSDoverNBW = False
            Emiss.showCN = False
        End Sub


        ''' <summary>
        ''' Copies into a new instance. Its constructor first builds fresh defaults, and this block
        ''' then replaces all of them. Notice, Beam, Group and Emiss must be set, because their
        ''' Clone is called without a null check.
        ''' </summary>
        Public Function Clone() As frmCI_Bi.gInputDataInterferer

            'create new
            Dim obj As frmCI_Bi.gInputDataInterferer = New frmCI_Bi.gInputDataInterferer


            'set values
            With obj
                .Notice = Notice.Clone
                .Beam = Beam.Clone
                .Group = Group.Clone
                .Emiss = Emiss.Clone
                ' A missing range, or a range without Data, stays Nothing in the copy. Otherwise a
                ' new Frequencies is built from the same Data, as in ResetFreqData.
                If FreqData IsNot Nothing Then
                    If FreqData.Data IsNot Nothing Then
                        .FreqData = New Frequencies(FreqData.Data, False, 0)
                    Else
                        .FreqData = Nothing
                    End If
                Else
                    .FreqData = Nothing
                End If

                If FreqData_Default IsNot Nothing Then
                    If FreqData_Default.Data IsNot Nothing Then
                        .FreqData_Default = New Frequencies(FreqData_Default.Data, False, 0)
                    Else
                        .FreqData_Default = Nothing
                    End If
                Else
                    .FreqData_Default = Nothing
                End If

                .Note = Note
                .Note_Default = Note_Default

            End With

            'return
            Return obj
        End Function
        ''' <summary>
        ''' Collects the report variables of the four parts into one dictionary, passing "I" to each
        ''' part. Parts are read in the order notice, beam, group, emission. If two parts give the
        ''' same key, the first value is kept and later duplicates are skipped, so Add never throws.
        ''' </summary>
        Public Function ReportVariables() As Dictionary(Of String, String)
            Dim rtn As New Dictionary(Of String, String)

            'get interferer notice variables
            For Each rVar As KeyValuePair(Of String, String) In Notice.ReportVariables("I")
                If rtn.ContainsKey(rVar.Key) = False Then rtn.Add(rVar.Key, rVar.Value)
            Next

            'get interferer beam variables
            For Each rVar As KeyValuePair(Of String, String) In Beam.ReportVariables("I")
                If rtn.ContainsKey(rVar.Key) = False Then rtn.Add(rVar.Key, rVar.Value)
            Next

            For Each rVar As KeyValuePair(Of String, String) In Group.ReportVariables("I")
                If rtn.ContainsKey(rVar.Key) = False Then rtn.Add(rVar.Key, rVar.Value)
            Next

            For Each rVar As KeyValuePair(Of String, String) In Emiss.ReportVariables("I")
                If rtn.ContainsKey(rVar.Key) = False Then rtn.Add(rVar.Key, rVar.Value)
            Next

            Return rtn
        End Function
        ''' <summary>
        ''' Called after the grid changes a value. The parent property name decides who validates
        ''' it. Edits inside Notice, Beam, Group or Emiss go to that wrapper's own ValidateUpdate,
        ''' and any undo is left to the wrapper. Top-level edits are checked here. The result tells
        ''' the caller whether the change was accepted.
        ''' </summary>
        Public Function ValidateUpdate(ByVal obj As PropertyValueChangedEventArgs) As Boolean
            Dim PropertyName As String = obj.ChangedItem.PropertyDescriptor.Name
            Dim ParentPropertyName As String = ""
            If obj.ChangedItem.Parent IsNot Nothing AndAlso obj.ChangedItem.Parent.PropertyDescriptor IsNot Nothing Then ParentPropertyName = obj.ChangedItem.Parent.PropertyDescriptor.Name
            Dim newValue As Object = obj.ChangedItem.Value
            Dim rtn As Boolean = False

            Select Case ParentPropertyName
                Case "Notice"
                    ' If the parent's value is not the expected wrapper type, rtn stays False and
                    ' no message is shown.
                    If TypeOf obj.ChangedItem.Parent.Value Is gNoticeData Then
                        rtn = CType(obj.ChangedItem.Parent.Value, gNoticeData).ValidateUpdate(obj)
                    End If
                Case "Beam"
                    If TypeOf obj.ChangedItem.Parent.Value Is gBeamData Then
                        rtn = CType(obj.ChangedItem.Parent.Value, gBeamData).ValidateUpdate(obj)
                    End If
                Case "Group"
                    If TypeOf obj.ChangedItem.Parent.Value Is gGroupData Then
                        rtn = CType(obj.ChangedItem.Parent.Value, gGroupData).ValidateUpdate(obj)
                    End If
                Case "Emiss"
                    If TypeOf obj.ChangedItem.Parent.Value Is gEmissionData Then
                        rtn = CType(obj.ChangedItem.Parent.Value, gEmissionData).ValidateUpdate(obj)
                    End If
                ' An empty parent name means the item is a direct property of this object.
                Case ""
                    Select Case PropertyName
                        Case "FreqData"
                            rtn = ValidateUpdateFreqData(newValue)
                        Case "Note"
                            rtn = ValidateUpdateNote(newValue)
                        Case Else
                            ' Choosing the second button sends a support request naming the
                            ' property.
                            If MessageBox(Nothing, "frmCIBI.gInputDataInterferer.ValidateUpdate.UnknownValue", "Unknown Value", frmMessage.enumMessage.typError, "You have attempted to change a value which is not supported. Please contact support to help you solve this issue.", frmMessage.enumButton.Button1, "Cancel", "Contact Support", "", "", False) = frmMessage.enumButton.Button2 Then
                                Dim stSubject As String = "ZendaDor Support Request"
                                Dim stBody As String = "Error Message: frmCIBI.gInputDataInterferer.ValidateUpdate.UnknownValue. Examined Value: '" & obj.ChangedItem.PropertyDescriptor.Name & "'"
                                Call ContactSupport(stSubject, stBody)
                            End If
                            rtn = False
                    End Select

                    ' For top-level properties only, a rejected value is written back through its
                    ' descriptor. For example, an invalid FreqData brings back OldValue.
                    If rtn = False Then
                        obj.ChangedItem.PropertyDescriptor.SetValue(Me, obj.OldValue)
                    End If
                ' Any other parent name, such as an item nested deeper, is rejected with the
                ' message and is not reverted here.
                Case Else
                    If MessageBox(Nothing, "frmCIBI.gInputDataInterferer.ValidateUpdate.UnknownValue", "Unknown Value", frmMessage.enumMessage.typError, "You have attempted to change a value which is not supported. Please contact support to help you solve this issue.", frmMessage.enumButton.Button1, "Cancel", "Contact Support", "", "", False) = frmMessage.enumButton.Button2 Then
                        Dim stSubject As String = "ZendaDor Support Request"
                        Dim stBody As String = "Error Message: frmCIBI.gInputDataInterferer.ValidateUpdate.UnknownValue. Examined Value: '" & obj.ChangedItem.PropertyDescriptor.Name & "'"
                        Call ContactSupport(stSubject, stBody)
                    End If
                    rtn = False
            End Select

            Return rtn
        End Function
        ''' <summary>
        ''' Gives the selected grid item to the Beam, Group or Emission wrapper whose value is the
        ''' item's parent. The other two wrappers get Nothing, so only one wrapper is marked as
        ''' selected at a time. A non-null item is expected to have a parent.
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
        End Sub
        ''' <summary>
        ''' Tells the caller whether editing this item needs a wider update. True is returned only
        ''' for orbital position and the two longitudinal tolerances under Notice, the regulatory
        ''' receipt date under Group, and max power, max PSD, necessary bandwidth and emission type
        ''' under Emiss. Every other item returns False, including all Beam items and top-level
        ''' items. obj must not be Nothing.
        ''' </summary>
        Public Function RequiresUpdate(ByVal obj As System.Windows.Forms.GridItem) As Boolean
            Dim PropertyName As String = obj.PropertyDescriptor.Name
            Dim ParentPropertyName As String = ""
            If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then ParentPropertyName = obj.Parent.PropertyDescriptor.Name

            Select Case ParentPropertyName
                Case "Notice"
                    Select Case PropertyName
                        Case "OrbitalPosition", "LongitudinalToleranceEast", "LongitudinalToleranceWest"
                            Return True
                        Case Else
                            Return False
                    End Select
                Case "Beam"
                    Return False
                Case "Group"
                    Select Case PropertyName
                        Case "RegulatoryDateReceipt"
                            Return True
                        Case Else
                            Return False
                    End Select
                Case "Emiss"
                    Select Case PropertyName
                        Case "MaxPower", "MaxPSD", "NecessaryBW", "EmissionType"
                            Return True
                        Case Else
                            Return False
                    End Select

                Case Else
                    Select Case PropertyName
                        Case "FreqData", "Note"
                            Return False
                        Case Else
                            Return False
                    End Select
            End Select
        End Function
        ''' <summary>
        ''' Builds the undo text from preFix, the word "Interferer" and the display name that the
        ''' owning wrapper gives. For example, preFix "Undo" with the top-level Note gives "Undo
        ''' Interferer Note".
        ''' </summary>
        Public Function UndoLabel(ByVal obj As System.Windows.Forms.GridItem, ByVal preFix As String) As String
            Dim PropertyName As String = obj.PropertyDescriptor.Name
            Dim ParentPropertyName As String = ""
            If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then ParentPropertyName = obj.Parent.PropertyDescriptor.Name

            Select Case ParentPropertyName
                Case "Notice"
                    ' An orbital position edit under Notice gets no label and falls through to an
                    ' empty string.
                    If Not PropertyName = "OrbitalPosition" AndAlso TypeOf obj.Parent.Value Is gNoticeData Then
                        Return preFix & " Interferer " & CType(obj.Parent.Value, gNoticeData).PropertyName(PropertyName)
                    End If
                Case "Beam"
                    If TypeOf obj.Parent.Value Is gBeamData Then
                        Return preFix & " Interferer " & CType(obj.Parent.Value, gBeamData).PropertyName(PropertyName)
                    End If
                Case "Group"
                    If TypeOf obj.Parent.Value Is gGroupData Then
                        Return preFix & " Interferer " & CType(obj.Parent.Value, gGroupData).PropertyName(PropertyName)
                    End If
                Case "Emiss"
                    If TypeOf obj.Parent.Value Is gEmissionData Then
                        Return preFix & " Interferer " & CType(obj.Parent.Value, gEmissionData).PropertyName(PropertyName)
                    End If
                Case ""
                    Select Case PropertyName
                        Case "FreqData"
                            Return preFix & " Interferer Frequency Data"
                        Case "Note"
                            Return preFix & " Interferer Note"
                        Case Else
                            Return ""
                    End Select
            End Select
            ' An empty string is returned when no label applies, such as an unknown name or a
            ' wrapper of the wrong type.
            Return ""
        End Function
        ''' <summary>
        ''' Asks the item's descriptor whether its value differs from the default, using the object
        ''' that owns the property: a wrapper for nested items, or this object for top-level ones.
        ''' The descriptor calls methods such as ShouldSerializeFreqData. A null item, or a deeper
        ''' parent name, gives True.
        ''' </summary>
        Public Function ShouldSerializeValue(ByVal obj As GridItem) As Boolean
            If obj IsNot Nothing AndAlso obj.PropertyDescriptor IsNot Nothing Then
                Dim ParentPropertyName As String = ""
                If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then ParentPropertyName = obj.Parent.PropertyDescriptor.Name
                Select Case ParentPropertyName
                    Case "Notice"
                        Return obj.PropertyDescriptor.ShouldSerializeValue(Me.Notice)
                    Case "Beam"
                        Return obj.PropertyDescriptor.ShouldSerializeValue(Me.Beam)
                    Case "Group"
                        Return obj.PropertyDescriptor.ShouldSerializeValue(Me.Group)
                    Case "Emiss"
                        Return obj.PropertyDescriptor.ShouldSerializeValue(Me.Emiss)
                    Case ""
                        Return obj.PropertyDescriptor.ShouldSerializeValue(Me)
                End Select
            End If
            Return True
        End Function
    End Class
End Class
