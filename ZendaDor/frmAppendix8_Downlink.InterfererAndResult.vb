' Extends the docked downlink form with the editable interferer input and the read-only
' calculation result shown in property grids. gInputDataInterferer holds four sub-objects (Notice,
' Beam, Group, Emiss) plus frequency data and a note. Its grid callbacks (validation, refresh,
' undo labels, reset, serialization checks) route each grid item to the sub-object named by the
' item's parent descriptor, and handle items with no parent category on the interferer itself.
' Custom serialization writes and reads the same short keys. gResult turns a calculation result
' into rounded display properties and a report dictionary holding both displayed and
' full-precision values.
Imports ZendaDor.Coordination
Imports ZendaDor.Coordination.Data
Imports System.Math
Imports System.Reflection
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Runtime.Serialization
Imports SourceGrid
Partial Public Class frmAppendix8_Downlink
    Inherits frmDock


#Region "InputData"



    ''' <summary>Interferers Input Data</summary>
    Partial Public Class gInputDataInterferer
        Implements ISerializable

#Region "Properties"
#End Region
        ''' <summary>
        ''' Clears display flags on the four sub-objects, so the properties those flags govern are
        ''' left out of the interferer's grid; all four sub-objects must already be assigned,
        ''' because each one is dereferenced here.
        ''' </summary>
        Public Sub HideFieldsNotNeeded()
            Notice.showNoticeType = False
            Beam.showDirection = False
            Beam.showDiagrams = False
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
        End Sub
        ''' <summary>
        ''' Sub-objects are copied through their own Clone methods and the frequency sets are
        ''' rebuilt from their Data. The notes are immutable strings, so sharing them does not link
        ''' the two copies. The new object has no event handlers attached; AddEventHandlers must be
        ''' called on it separately.
        ''' </summary>
        Public Function Clone() As gInputDataInterferer
            Dim iObj As New gInputDataInterferer
            With iObj
                .Notice = Notice.Clone
                .Beam = Beam.Clone
                .Group = Group.Clone
                .Emiss = Emiss.Clone
                ' A missing Frequencies object and one whose Data is Nothing are both copied as
                ' Nothing rather than as an empty set.
                If Not FreqData Is Nothing AndAlso Not FreqData.Data Is Nothing Then .FreqData = New Frequencies(FreqData.Data, False, 0) Else .FreqData = Nothing
                If Not FreqData_Default Is Nothing AndAlso Not FreqData_Default.Data Is Nothing Then .FreqData_Default = New Frequencies(FreqData_Default.Data, False, 0) Else .FreqData_Default = Nothing
                .Note = Note
                .Note_Default = Note_Default
            End With
            Return iObj
        End Function

        ''' <summary>
        ''' Merges the report variables of each sub-object, all requested with the prefix "I". On a
        ''' duplicate key the first entry added is kept, so precedence runs Notice, Beam, Group,
        ''' Emiss. For example, if Notice and Beam both return key X, Notice's value is reported.
        ''' </summary>
        Public Function ReportVariables() As Dictionary(Of String, String)
            Dim lstVar As New Dictionary(Of String, String)

            For Each l As KeyValuePair(Of String, String) In Notice.ReportVariables("I")
                If Not lstVar.ContainsKey(l.Key) Then lstVar.Add(l.Key, l.Value)
            Next
            For Each l As KeyValuePair(Of String, String) In Beam.ReportVariables("I")
                If Not lstVar.ContainsKey(l.Key) Then lstVar.Add(l.Key, l.Value)
            Next
            For Each l As KeyValuePair(Of String, String) In Group.ReportVariables("I")
                If Not lstVar.ContainsKey(l.Key) Then lstVar.Add(l.Key, l.Value)
            Next
            For Each l As KeyValuePair(Of String, String) In Emiss.ReportVariables("I")
                If Not lstVar.ContainsKey(l.Key) Then lstVar.Add(l.Key, l.Value)
            Next

            Return lstVar
        End Function


        ''' <summary>
        ''' Returns whether the change in the property grid is accepted. A sub-object category hands
        ''' validation to that sub-object; if the parent value is not of the expected type, valid
        ''' stays False. Only the top-level branch restores the old value itself.
        ''' </summary>
        Public Function ValidateUpdate(ByVal obj As PropertyValueChangedEventArgs) As Boolean
            Dim propName As String = obj.ChangedItem.PropertyDescriptor.Name
            Dim catName As String = ""
            ' A root-level item has no parent descriptor, so catName stays "" and the item is
            ' treated as a property of the interferer itself.
            If obj.ChangedItem.Parent IsNot Nothing AndAlso obj.ChangedItem.Parent.PropertyDescriptor IsNot Nothing Then catName = obj.ChangedItem.Parent.PropertyDescriptor.Name
            Dim propValue As Object = obj.ChangedItem.Value

            Dim valid As Boolean = False
            Select Case catName
                Case "Notice"
                    If TypeOf obj.ChangedItem.Parent.Value Is gNoticeData Then
                        valid = DirectCast(obj.ChangedItem.Parent.Value, gNoticeData).ValidateUpdate(obj)
                    End If
                Case "Beam"
                    If TypeOf obj.ChangedItem.Parent.Value Is gBeamData Then
                        valid = DirectCast(obj.ChangedItem.Parent.Value, gBeamData).ValidateUpdate(obj)
                    End If
                Case "Group"
                    If TypeOf obj.ChangedItem.Parent.Value Is gGroupData Then
                        valid = DirectCast(obj.ChangedItem.Parent.Value, gGroupData).ValidateUpdate(obj)
                    End If
                Case "Emiss"
                    If TypeOf obj.ChangedItem.Parent.Value Is gEmissionData Then
                        valid = DirectCast(obj.ChangedItem.Parent.Value, gEmissionData).ValidateUpdate(obj)
                    End If
                Case ""
                    Select Case propName
                        Case "FreqData"
                            valid = ValidateUpdateFreqData(propValue)
                        Case "Note"
                            valid = ValidateUpdateNote(propValue)
                        Case Else
                            ' A top-level property with no validator is always rejected. The user
                            ' may choose the second button to open a support request that names
                            ' the property.
                            If MessageBox(Nothing, "frmAppendix8_Downlink.gInputDataInterferer.ValidateUpdate.UnknownValue", "Unknown Value", frmMessage.enumMessage.typError, _
                                          "You have attempted to change a value which is not supported. Please contact support to help you solve this issue.", frmMessage.enumButton.Button1, "Cancel", "Contact Support", "", "", False) = frmMessage.enumButton.Button2 Then
                                Dim subject As String = "ZendaDor Support Request"
                                Dim body As String = "Error Message: frmAppendix8_Downlink.gInputDataInterferer.ValidateUpdate.UnknownValue. " & _
                                                     "Examined Value: '" & obj.ChangedItem.PropertyDescriptor.Name & "'"
                                ContactSupport(subject, body)
                            End If
                            valid = False
                    End Select
                    ' A rejected top-level change is undone by writing OldValue back through the
                    ' same descriptor onto this object.
                    If Not valid Then obj.ChangedItem.PropertyDescriptor.SetValue(Me, obj.OldValue)
                ' Any category other than the four sub-objects is rejected. No rollback happens in
                ' this branch.
                Case Else
                    If MessageBox(Nothing, "frmAppendix8_Downlink.gInputDataInterferer.ValidateUpdate.UnknownValue", "Unknown Value", frmMessage.enumMessage.typError, _
                                  "You have attempted to change a value which is not supported. Please contact support to help you solve this issue.", frmMessage.enumButton.Button1, "Cancel", "Contact Support", "", "", False) = frmMessage.enumButton.Button2 Then
                        Dim subject As String = "ZendaDor Support Request"
                        Dim body As String = "Error Message: frmAppendix8_Downlink.gInputDataInterferer.ValidateUpdate.UnknownValue. " & _
                                             "Examined Value: '" & obj.ChangedItem.PropertyDescriptor.Name & "'"
                        ContactSupport(subject, body)
                    End If
                    valid = False
            End Select
            Return valid
        End Function

        ''' <summary>
        ''' Each of the three sub-objects gets the item only when the item's parent value is of its
        ''' type, and Nothing otherwise. This means at most one of them receives the selection and
        ''' the others are cleared. With obj Nothing, all three are cleared. Notice takes no part in
        ''' this.
        ''' </summary>
        Public Sub UpdateSelected(ByVal obj As GridItem)
            If Not obj Is Nothing AndAlso TypeOf obj.Parent.Value Is gBeamData Then Beam.UpdateSelected(obj) Else Beam.UpdateSelected(Nothing) '# Boresight, Gain
            If Not obj Is Nothing AndAlso TypeOf obj.Parent.Value Is gGroupData Then Group.UpdateSelected(obj) Else Group.UpdateSelected(Nothing) '# Polarisation
            If Not obj Is Nothing AndAlso TypeOf obj.Parent.Value Is gEmissionData Then Emiss.UpdateSelected(obj) Else Emiss.UpdateSelected(Nothing) ' # Mask PSD
        End Sub

        ''' <summary>
        ''' Returns True only for Notice OrbitalPosition and the east and west longitudinal
        ''' tolerances, Beam Gain, Group Polarisation and Emiss MaxPSD. For example, editing Beam
        ''' Gain gives True, while any other Beam property gives False. FreqData and Note are listed
        ''' on purpose so that they fall through to False.
        ''' </summary>
        Public Function RequiresUpdate(ByVal obj As GridItem) As Boolean
            Dim propName As String = obj.PropertyDescriptor.Name
            Dim catName As String = ""
            If Not obj.Parent Is Nothing AndAlso Not obj.Parent.PropertyDescriptor Is Nothing Then catName = obj.Parent.PropertyDescriptor.Name

            Select Case catName
                Case "Notice"
                    If propName = "OrbitalPosition" _
                        OrElse propName = "LongitudinalToleranceEast" _
                        OrElse propName = "LongitudinalToleranceWest" Then Return True
                Case "Beam"
                    If propName = "Gain" Then Return True
                Case "Group"
                    If propName = "Polarisation" Then Return True
                Case "Emiss"
                    If propName = "MaxPSD" Then Return True
                Case ""
                    Select Case propName
                        Case "FreqData" ' # No Need
                        Case "Note" ' # No Need
                    End Select
            End Select
            Return False
        End Function

        ''' <summary>
        ''' Builds the undo text as prefix, " Interferer ", then the owning sub-object's name for
        ''' the property. For example, preFix "Change" on the top-level Note gives "Change
        ''' Interferer Note". Notice OrbitalPosition, an unexpected parent type, and unknown items
        ''' all return "".
        ''' </summary>
        Public Function UndoLabel(ByVal obj As GridItem, ByVal preFix As String) As String
            Dim propName As String = obj.PropertyDescriptor.Name
            Dim catName As String = ""
            If Not obj.Parent Is Nothing AndAlso Not obj.Parent.PropertyDescriptor Is Nothing Then catName = obj.Parent.PropertyDescriptor.Name

            Select Case catName
                Case "Notice"
                    If Not propName = "OrbitalPosition" _
                        AndAlso TypeOf obj.Parent.Value Is gNoticeData Then Return preFix & " Interferer " & DirectCast(obj.Parent.Value, gNoticeData).PropertyName(propName)
                Case "Beam"
                    If TypeOf obj.Parent.Value Is gBeamData Then Return preFix & " Interferer " & DirectCast(obj.Parent.Value, gBeamData).PropertyName(propName)
                Case "Group"
                    If TypeOf obj.Parent.Value Is gGroupData Then Return preFix & " Interferer " & DirectCast(obj.Parent.Value, gGroupData).PropertyName(propName)
                Case "Emiss"
                    If TypeOf obj.Parent.Value Is gEmissionData Then Return preFix & " Interferer " & DirectCast(obj.Parent.Value, gEmissionData).PropertyName(propName)
                Case ""
                    Select Case propName
                        Case "FreqData"
                            Return preFix & " Interferer Frequency Data"
                        Case "Note"
                            Return preFix & " Interferer Note"
                    End Select
            End Select
            Return ""
        End Function

        ''' <summary>
        ''' A property descriptor must be evaluated against the object that declares the property,
        ''' so each category passes its own sub-object, and top-level items pass Me. A missing item
        ''' or descriptor, or an unknown category, counts as needing serialization.
        ''' </summary>
        Public Function ShouldSerializeValue(ByVal obj As GridItem) As Boolean
            If Not obj Is Nothing AndAlso Not obj.PropertyDescriptor Is Nothing Then
                Dim catName As String = ""
                If Not obj.Parent Is Nothing AndAlso Not obj.Parent.PropertyDescriptor Is Nothing Then catName = obj.Parent.PropertyDescriptor.Name

                Select Case catName
                    Case "Notice"
                        Return obj.PropertyDescriptor.ShouldSerializeValue(Notice)
                    Case "Beam"
                        Return obj.PropertyDescriptor.ShouldSerializeValue(Beam)
                    Case "Group"
                        Return obj.PropertyDescriptor.ShouldSerializeValue(Group)
                    Case "Emiss"
                        Return obj.PropertyDescriptor.ShouldSerializeValue(Emiss)
                    Case ""
                        Return obj.PropertyDescriptor.ShouldSerializeValue(Me)
                End Select
            End If
            Return True
        End Function

        ''' <summary>
        ''' Returns the default value as display text. Sub-objects supply their own text. FreqData
        ''' formats FreqData_Default through FrequencyConverter, and Note returns Note_Default.
        ''' Unknown items give "".
        ''' </summary>
        Public Function ResetValueString(ByVal obj As GridItem) As String
            Dim propName As String = obj.PropertyDescriptor.Name
            Dim catName As String = ""
            If Not obj.Parent Is Nothing AndAlso Not obj.Parent.PropertyDescriptor Is Nothing Then catName = obj.Parent.PropertyDescriptor.Name

            Select Case catName
                Case "Notice"
                    Return Notice.ResetValueString(obj)
                Case "Beam"
                    Return Beam.ResetValueString(obj)
                Case "Group"
                    Return Group.ResetValueString(obj)
                Case "Emiss"
                    Return Emiss.ResetValueString(obj)
                Case ""
                    Select Case propName
                        Case "FreqData"
                            Dim fc As New FrequencyConverter
                            Return fc.ConvertToString(FreqData_Default)
                        Case "Note"
                            Return Note_Default.ToString
                    End Select
            End Select
            Return ""
        End Function

        ''' <summary>
        ''' Resets through the descriptor on the owning object, the same routing used by
        ''' ShouldSerializeValue. An unknown category leaves everything unchanged.
        ''' </summary>
        Public Sub ResetValue(ByVal obj As GridItem)
            Dim catName As String = ""
            If Not obj.Parent Is Nothing AndAlso Not obj.Parent.PropertyDescriptor Is Nothing Then catName = obj.Parent.PropertyDescriptor.Name

            Select Case catName
                Case "Notice"
                    obj.PropertyDescriptor.ResetValue(Notice)
                Case "Beam"
                    obj.PropertyDescriptor.ResetValue(Beam)
                Case "Group"
                    obj.PropertyDescriptor.ResetValue(Group)
                Case "Emiss"
                    obj.PropertyDescriptor.ResetValue(Emiss)
                Case ""
                    obj.PropertyDescriptor.ResetValue(Me)
            End Select
        End Sub

        ''' <summary>
        ''' Forwards Notice's MoveOrbitalPositionRoutine through this object's own event. The
        ''' handler is tied to the current Notice instance. Add and Remove must see the same
        ''' instance, and a replaced Notice, as after Clone or deserialization, needs
        ''' AddEventHandlers again.
        ''' </summary>
        Public Sub AddEventHandlers()
            AddHandler Notice.MoveOrbitalPositionRoutine, AddressOf MoveOrbitalPositionRoutineLocal
        End Sub
        Public Sub RemoveEventHandlers()
            RemoveHandler Notice.MoveOrbitalPositionRoutine, AddressOf MoveOrbitalPositionRoutineLocal
        End Sub
        ''' <summary>
        ''' Raises the event with the interferer as sender instead of the notice, so listeners can
        ''' tell which interferer moved.
        ''' </summary>
        Protected Overridable Sub OnMoveOrbitalPositionRoutine(ByVal e As gNoticeData.MoveEventArgs)
            RaiseEvent MoveOrbitalPositionRoutine(Me, e)
        End Sub
        Private Sub MoveOrbitalPositionRoutineLocal(ByVal sender As Object, ByVal e As gNoticeData.MoveEventArgs)
            OnMoveOrbitalPositionRoutine(e)
        End Sub
#Region "Serialization"
        ''' <summary>
        ''' Deserialization constructor. The keys must match GetObjectData exactly; renaming a key
        ''' stops data written earlier from loading. Event handlers are not attached here.
        ''' </summary>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            Notice = info.GetValue("1", GetType(gNoticeData))
            Beam = info.GetValue("2", GetType(gBeamData))
            Group = info.GetValue("3", GetType(gGroupData))
            Emiss = info.GetValue("4", GetType(gEmissionData))
            FreqData = info.GetValue("5", GetType(Frequencies))
            FreqData_Default = info.GetValue("5d", GetType(Frequencies))

            Note = DirectCast(info.GetValue("6", GetType(String)), String)
            Note_Default = DirectCast(info.GetValue("6d", GetType(String)), String)
        End Sub
        ''' <summary>
        ''' Writes every field under a short key. The default frequency set and default note use the
        ''' "d" suffix next to their current-value keys.
        ''' </summary>
        Public Overridable Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            info.AddValue("1", Notice)
            info.AddValue("2", Beam)
            info.AddValue("3", Group)
            info.AddValue("4", Emiss)
            info.AddValue("5", FreqData)
            info.AddValue("5d", FreqData_Default)

            info.AddValue("6", Note)
            info.AddValue("6d", Note_Default)
        End Sub

        ''' <summary>
        ''' Each time the grid asks for the child properties of a gUpdateView, UpdateView is called
        ''' first, so the expanded properties reflect the object's current state.
        ''' </summary>
        Public Class modExpandableObjectConverter
            Inherits ExpandableObjectConverter
            Public Overrides Function GetProperties(context As System.ComponentModel.ITypeDescriptorContext, value As Object, attributes() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection
                If TypeOf value Is gUpdateView Then CType(value, gUpdateView).UpdateView()
                Return MyBase.GetProperties(context, value, attributes)
            End Function
        End Class

        ''' <summary>
        ''' Shows only the first line of a multi-line note in the grid cell. For example, "Line one"
        ''' &amp; vbCrLf &amp; "Line two" displays as "Line one". A non-string or Nothing value
        ''' shows "(none)".
        ''' </summary>
        Public Class NoteConverter
            Inherits TypeConverter
            Public Overrides Function ConvertTo(context As System.ComponentModel.ITypeDescriptorContext, culture As System.Globalization.CultureInfo, value As Object, destinationType As System.Type) As Object
                If destinationType Is GetType(String) AndAlso TypeOf value Is String Then
                    Dim splitValue As List(Of String) = Split(DirectCast(value, String), vbCrLf).ToList
                    If splitValue Is Nothing OrElse splitValue.Count = 0 Then Return "(none)"
                    ' Splitting an empty string gives one empty element, so an empty note shows
                    ' "(none)". A note that starts with a line break, such as vbCrLf & "text",
                    ' also shows "(none)".
                    If splitValue.Item(0) = "" Then Return "(none)"
                    Return splitValue.Item(0)
                End If
                Return "(none)"
            End Function
        End Class


#End Region
    End Class




#End Region


    <Serializable()> Partial Public Class gResult


#Region "Properties"
        ''' <summary>
        ''' Every result property is read-only and for display only. ΔT expands in the grid through
        ''' gExpandableObjectConverter to show its parts.
        ''' </summary>
        <System.ComponentModel.Category("Result"), DisplayName("ΔT"), Description("Calculated ΔT (K)."), [ReadOnly](True), TypeConverter(GetType(gExpandableObjectConverter))> Public Property DeltaT As gDeltaT
        <System.ComponentModel.Category("Result"), [ReadOnly](True), DisplayName("Noise Temperature"), Description("Noise Temperature (K).")> Public Property T As Single
        <System.ComponentModel.Category("Result"), [ReadOnly](True), DisplayName("ΔT/T"), Description("Calculated ΔT/T (%).")> Public Property DToverT As Single
        ''' <summary>
        ''' Keeps the unrounded result so ReportVariables can emit its full-precision values.
        ''' </summary>
        Private result As Coordination.Appendix8.Result
#End Region
        ''' <summary>
        ''' Parameterless constructor; every property keeps its default value and no result is
        ''' stored.
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Rounds T and ΔT/T to two decimals for display, so 123.456 becomes 123.46. Math.Round by
        ''' default rounds exact midpoints to the even digit.
        ''' </summary>
        Public Sub New(ByVal _obj As Coordination.Appendix8.Result, ByVal freq As Single)
            result = _obj
            DeltaT = New gDeltaT(_obj, freq)
            T = Round(result.T, 2)
            DToverT = Round(result.DeltaToverT, 2)
        End Sub

        ''' <summary>
        ''' Each variable pairs the displayed text taken from the DeltaT object tree with a FULL
        ''' value computed from the raw result. DELTATDBFULL converts linear ΔT to dB: a ΔT of 100
        ''' gives 10 × log10(100) = 20. A ΔT of 0 gives negative infinity, and a negative ΔT gives
        ''' NaN. EIRPDFULL adds PSD and transmit gain, since values in dB add: for example, -40 plus
        ''' 30 gives -10. Keys in this initializer must stay unique, because a duplicate throws
        ''' while the dictionary is built.
        ''' </summary>
        Public Function ReportVariables() As Dictionary(Of String, String)
            Return New Dictionary(Of String, String) From {{"DELTAT", DeltaT.ToString},
                                                           {"DELTATFULL", result.DeltaT.ToString},
                                                           {"DELTATDB", DeltaT.DeltaT.ToString},
                                                           {"DELTATDBFULL", (10 * Math.Log10(result.DeltaT)).ToString},
                                                           {"DELTATOVERT", DToverT.ToString},
                                                           {"DELTATOVERTFULL", result.DeltaToverT.ToString},
                                                           {"EIRPD", DeltaT.TransmitEIRPd.ToString},
                                                           {"EIRPDFULL", (result.iPSD + result.iTransmitGain).ToString},
                                                           {"TRANSMITGAIN", DeltaT.TransmitEIRPd.TransmitGain.ToString},
                                                           {"TRANSMITGAINFULL", result.iTransmitGain.ToString},
                                                           {"FSL", DeltaT.FSL.ToString},
                                                           {"FSLFULL", result.FSL.ToString},
                                                           {"PATHLENGTH", DeltaT.FSL.PathLength.ToString},
                                                           {"PATHLENGTHFULL", result.PathLength.ToString},
                                                           {"RECEIVEGAIN", DeltaT.ReceiveGain.ToString},
                                                           {"RECEIVEGAINFULL", result.vReceiveGain.ToString},
                                                           {"TOPOANGLE", DeltaT.ReceiveGain.TopocentricAngle.ToString},
                                                           {"TOPOANGLEFULL", result.topoAngle.ToString},
                                                           {"POLISO", DeltaT.PolIsolation.ToString},
                                                           {"POLISOFACTOR", result.polIsolation.ToString},
                                                           {"K", DeltaT.k.ToString}}
        End Function

#Region "Converter"
        ''' <summary>
        ''' Widens CanConvertFrom so String counts as a valid source type; the conversion itself is
        ''' left to the base ExpandableObjectConverter.
        ''' </summary>
        Public Class gExpandableObjectConverter
            Inherits ExpandableObjectConverter
            Public Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, ByVal sourceType As Type) As Boolean
                If sourceType Is GetType(String) Then
                    Return True
                Else
                    Return MyBase.CanConvertFrom(context, sourceType)
                End If
            End Function
        End Class
#End Region
        <Serializable()> Partial Public Class gDeltaT
#Region "Properties"
            ''' <summary>
            ''' The ΔT breakdown shows transmit EIRP density, receive gain and free-space loss as
            ''' expandable read-only nodes, while polarisation isolation and k are plain values.
            ''' </summary>
            <System.ComponentModel.DisplayName("Transmit EIRPd"), [ReadOnly](True), System.ComponentModel.Description("Downlink EIRP Density (dBW/Hz)."), TypeConverter(GetType(gExpandableObjectConverter))> Public Property TransmitEIRPd As gDeltaT.dEIRPd
            <System.ComponentModel.DisplayName("Receive Gain"), [ReadOnly](True), System.ComponentModel.Description("Victim Off-Axis Earth Station Gain (dB)."), TypeConverter(GetType(gExpandableObjectConverter))> Public Property ReceiveGain As gDeltaT.dReceiveGain
            <System.ComponentModel.DisplayName("Free-Space Path Loss"), [ReadOnly](True), System.ComponentModel.Description("Free-Space Path Loss (dB)."), TypeConverter(GetType(gExpandableObjectConverter))> Public Property FSL As gDeltaT.dFSL
            <System.ComponentModel.DisplayName("Polarisation Isolation"), [ReadOnly](True), System.ComponentModel.Description("The Polarisation Isolation Factor.")> Public Property PolIsolation As Single
            <System.ComponentModel.DisplayName("k"), [ReadOnly](True), System.ComponentModel.Description("The Boltzmann constant.")> Public Property k As Single
            Private result As Coordination.Appendix8.Result
#End Region

        End Class
    End Class

End Class
