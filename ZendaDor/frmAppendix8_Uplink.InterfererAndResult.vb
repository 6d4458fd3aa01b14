' Supports property-grid editing of the interferer inputs and the display of results for an uplink
' calculation. gInputDataInterferer holds five sub-objects (Notice, Beam, Group, Emiss, ES) plus
' frequency data and a note. Each grid handler reads the name of the changed item's parent
' descriptor and routes the request to the matching sub-object; when there is no parent name, the
' handler deals with FreqData or Note itself. The defaults for those two values are kept beside
' them for resets, and all nine values are saved and restored under short keys. gResult wraps a
' calculation result, rounding some figures for display while its report also exposes the
' full-precision values.
Partial Class frmAppendix8_Uplink
    Inherits ZendaDor.frmDock
    Implements ZendaDor.frmDockInterface

    Partial Public Class gInputDataInterferer
        Implements System.Runtime.Serialization.ISerializable

        ''' <summary>
        ''' Builds an independent copy by cloning each sub-object through its own Clone. Frequencies
        ''' are rebuilt from their Data, and the two strings are assigned directly, which is
        ''' harmless because String is immutable. Clone does not call AddEventHandlers, so the copy
        ''' relays no move events until a caller subscribes it.
        ''' </summary>
        Public Function Clone() As gInputDataInterferer
            Dim gInputDataInterferer_Clone As New gInputDataInterferer()
            With gInputDataInterferer_Clone
                .Notice = Notice.Clone()
                .Beam = Beam.Clone()
                .Group = Group.Clone()
                .Emiss = Emiss.Clone()
                .ES = ES.Clone()
                ' Both FreqData and its Data must be present to rebuild it. A Frequencies object
                ' with no Data becomes Nothing in the copy rather than an empty object.
                If (Not (FreqData Is Nothing) AndAlso (Not (FreqData.Data Is Nothing))) Then
                    .FreqData = New Frequencies(FreqData.Data, False, 0L)
                Else
                    .FreqData = Nothing
                End If
                If (Not (FreqData_Default Is Nothing) AndAlso (Not (FreqData_Default.Data Is Nothing))) Then
                    .FreqData_Default = New Frequencies(FreqData_Default.Data, False, 0L)
                Else
                    .FreqData_Default = Nothing
                End If
                .Note = Note
                .Note_Default = Note_Default
            End With
            Return gInputDataInterferer_Clone
        End Function
        ''' <summary>
        ''' Merges the report variables of the sub-objects in a fixed order, passing "I" to each
        ''' one. The first key seen wins, so if Notice and Beam both return the same key, Notice's
        ''' value is kept and Beam's is dropped. FreqData and Note contribute nothing here.
        ''' </summary>
        Public Function ReportVariables() As Dictionary(Of String, String)
            Dim objDic As New Dictionary(Of String, String)
            For Each Item In Notice.ReportVariables("I")
                If Not objDic.ContainsKey(Item.Key) Then objDic.Add(Item.Key, Item.Value)
            Next
            For Each Item In Beam.ReportVariables("I")
                If Not objDic.ContainsKey(Item.Key) Then objDic.Add(Item.Key, Item.Value)
            Next
            For Each Item In Group.ReportVariables("I")
                If Not objDic.ContainsKey(Item.Key) Then objDic.Add(Item.Key, Item.Value)
            Next
            For Each Item In Emiss.ReportVariables("I")
                If Not objDic.ContainsKey(Item.Key) Then objDic.Add(Item.Key, Item.Value)
            Next
            For Each Item In ES.ReportVariables("I")
                If Not objDic.ContainsKey(Item.Key) Then objDic.Add(Item.Key, Item.Value)
            Next
            Return objDic
        End Function
        ''' <summary>
        ''' Returns True only when the change is accepted. Sub-object properties are delegated to
        ''' the parent object's own ValidateUpdate, which then owns any rollback. If the parent
        ''' value has an unexpected type, no Return runs inside the Case, and control reaches the
        ''' final Return False.
        ''' </summary>
        Public Function ValidateUpdate(obj As PropertyValueChangedEventArgs) As Boolean
            Dim Name As String = obj.ChangedItem.PropertyDescriptor.Name
            Dim ControlName As String = ""
            ' Root-level items have no parent descriptor, so ControlName stays empty. The empty
            ' string is the case that marks a property owned directly by this object.
            If (Not (obj.ChangedItem.Parent Is Nothing)) AndAlso (Not (obj.ChangedItem.Parent.PropertyDescriptor Is Nothing)) Then
                ControlName = obj.ChangedItem.Parent.PropertyDescriptor.Name
            End If
            Dim Value As Object = obj.ChangedItem.Value
            Select Case ControlName
                Case "Notice" : If (TypeOf obj.ChangedItem.Parent.Value Is Coordination.Data.gNoticeData) Then Return CType(obj.ChangedItem.Parent.Value, Coordination.Data.gNoticeData).ValidateUpdate(obj)
                Case "Beam" : If (TypeOf obj.ChangedItem.Parent.Value Is Coordination.Data.gBeamData) Then Return CType(obj.ChangedItem.Parent.Value, Coordination.Data.gBeamData).ValidateUpdate(obj)
                Case "Group" : If (TypeOf obj.ChangedItem.Parent.Value Is Coordination.Data.gGroupData) Then Return CType(obj.ChangedItem.Parent.Value, Coordination.Data.gGroupData).ValidateUpdate(obj)
                Case "Emiss" : If (TypeOf obj.ChangedItem.Parent.Value Is Coordination.Data.gEmissionData) Then Return CType(obj.ChangedItem.Parent.Value, Coordination.Data.gEmissionData).ValidateUpdate(obj)
                Case "ES" : If (TypeOf obj.ChangedItem.Parent.Value Is Coordination.Data.gAssociatedEarthStationData) Then Return CType(obj.ChangedItem.Parent.Value, Coordination.Data.gAssociatedEarthStationData).ValidateUpdate(obj)
                ' Reached only for this object's own properties; only FreqData and Note are
                ' recognised here.
                Case ""
                    Dim Valid As Boolean
                    Select Case Name
                        Case "FreqData" : Valid = ValidateUpdateFreqData(Value)
                        Case "Note" : Valid = ValidateUpdateNote(Value)
                        Case Else
                            ' The buttons are labelled "Cancel" and "Contact Support", so Button2
                            ' means the user asked for support. Either way the change is reported
                            ' as invalid.
                            If Main.MessageBox(Nothing, "frmAppendix8_Uplink.gInputDataInterferer.ValidateUpdate.UnknownValue", "Unknown Value", frmMessage.enumMessage.typError, "You have attempted to change a value which is not supported. Please contact support to help you solve this issue.", frmMessage.enumButton.Button1, "Cancel", "Contact Support", "", "", False) = frmMessage.enumButton.Button2 Then
                                Dim Subject As String = "ZendaDor Support Request"
                                Dim MessageBody As String = "Error Message: frmAppendix8_Uplink.gInputDataInterferer.ValidateUpdate.UnknownValue. Examined Value: '" & obj.ChangedItem.PropertyDescriptor.Name & "'"
                                Call Main.ContactSupport(Subject, MessageBody)
                            End If
                            Valid = False
                    End Select
                    ' Writes OldValue back through the descriptor onto Me, so a rejected FreqData
                    ' or Note entry does not stay in the object.
                    If Not Valid Then obj.ChangedItem.PropertyDescriptor.SetValue(Me, obj.OldValue)
                    Return Valid
                Case Else
                    If Main.MessageBox(Nothing, "frmAppendix8_Uplink.gInputDataInterferer.ValidateUpdate.UnknownValue", "Unknown Value", frmMessage.enumMessage.typError, "You have attempted to change a value which is not supported. Please contact support to help you solve this issue.", frmMessage.enumButton.Button1, "Cancel", "Contact Support", "", "", False) = frmMessage.enumButton.Button2 Then
                        Dim Subject As String = "ZendaDor Support Request"
                        Dim MessageBody As String = "Error Message: frmAppendix8_Uplink.gInputDataInterferer.ValidateUpdate.UnknownValue. Examined Value: '" & obj.ChangedItem.PropertyDescriptor.Name & "'"
                        Call Main.ContactSupport(Subject, MessageBody)
                    End If
                    Return False
            End Select
            Return False
        End Function
        ''' <summary>
        ''' Notifies Beam, Group, Emiss and ES. The one whose type matches the parent value receives
        ''' the item, and the others receive Nothing, so at most one of them holds the selection.
        ''' Notice is never notified. A non-null item must have a Parent, because obj.Parent.Value
        ''' is read without a check.
        ''' </summary>
        Public Sub UpdateSelected(obj As GridItem)
            If ((Not obj Is Nothing) AndAlso TypeOf obj.Parent.Value Is Coordination.Data.gBeamData) Then Beam.UpdateSelected(obj) Else Beam.UpdateSelected(Nothing)
            If ((Not obj Is Nothing) AndAlso TypeOf obj.Parent.Value Is Coordination.Data.gGroupData) Then Group.UpdateSelected(obj) Else Group.UpdateSelected(Nothing)
            If ((Not obj Is Nothing) AndAlso TypeOf obj.Parent.Value Is Coordination.Data.gEmissionData) Then Emiss.UpdateSelected(obj) Else Emiss.UpdateSelected(Nothing)
            If ((Not obj Is Nothing) AndAlso TypeOf obj.Parent.Value Is Coordination.Data.gAssociatedEarthStationData) Then ES.UpdateSelected(obj) Else ES.UpdateSelected(Nothing)
        End Sub
        ''' <summary>
        ''' Returns True only for Notice's OrbitalPosition, LongitudinalToleranceEast and
        ''' LongitudinalToleranceWest, Group's Polarisation, Emiss's MaxPSD and ES's CoAntenna.
        ''' Every other item returns False. obj must not be Nothing.
        ''' </summary>
        Public Function RequiresUpdate(obj As GridItem) As Boolean
            Dim Name As String = obj.PropertyDescriptor.Name
            Dim ControlName As String = ""
            If (Not (obj.Parent Is Nothing)) AndAlso (Not (obj.Parent.PropertyDescriptor Is Nothing)) Then
                ControlName = obj.Parent.PropertyDescriptor.Name
            End If
            Select Case ControlName
                Case "Notice" : Select Case Name
                        Case "OrbitalPosition", "LongitudinalToleranceEast", "LongitudinalToleranceWest" : Return True
                    End Select
                Case "Group" : Select Case Name
                        Case "Polarisation" : Return True
                    End Select
                Case "Emiss" : Select Case Name
                        Case "MaxPSD" : Return True
                    End Select
                Case "ES" : Select Case Name
                        Case "CoAntenna" : Return True
                    End Select
                Case ""
                    Select Case Name
                        ' These cases have empty bodies, so FreqData and Note fall through to
                        ' Return False.
                        Case "FreqData"
                        Case "Note"
                    End Select
            End Select
            Return False
        End Function
        ''' <summary>
        ''' Produces text of the form "&lt;preFix&gt; Interferer &lt;display name&gt;", where a
        ''' sub-object supplies the display name through PropertyName. For example, with preFix
        ''' "Undo", a Beam item gives "Undo " &amp; "Interferer " &amp; Beam's name for it.
        ''' Unmatched items give the empty string.
        ''' </summary>
        Public Function UndoLabel(obj As GridItem, preFix As String) As String
            Dim Name As String = obj.PropertyDescriptor.Name
            Dim ControlName As String = ""
            If (Not (obj.Parent Is Nothing)) AndAlso (Not (obj.Parent.PropertyDescriptor Is Nothing)) Then
                ControlName = obj.Parent.PropertyDescriptor.Name
            End If
            Select Case ControlName
                Case "Notice"
                    ' OrbitalPosition is excluded, so for that property the function returns the
                    ' empty string from the end.
                    If (Name <> "OrbitalPosition") AndAlso (TypeOf obj.Parent.Value Is Coordination.Data.gNoticeData) Then Return preFix & " Interferer " & CType(obj.Parent.Value, Coordination.Data.gNoticeData).PropertyName(Name)
                Case "Beam" : If (TypeOf obj.Parent.Value Is Coordination.Data.gBeamData) Then Return preFix & " Interferer " & CType(obj.Parent.Value, Coordination.Data.gBeamData).PropertyName(Name)
                Case "Group" : If (TypeOf obj.Parent.Value Is Coordination.Data.gGroupData) Then Return preFix & " Interferer " & CType(obj.Parent.Value, Coordination.Data.gGroupData).PropertyName(Name)
                Case "Emiss" : If (TypeOf obj.Parent.Value Is Coordination.Data.gEmissionData) Then Return preFix & " Interferer " & CType(obj.Parent.Value, Coordination.Data.gEmissionData).PropertyName(Name)
                Case "ES" : If (TypeOf obj.Parent.Value Is Coordination.Data.gAssociatedEarthStationData) Then Return preFix & " Interferer " & CType(obj.Parent.Value, Coordination.Data.gAssociatedEarthStationData).PropertyName(Name)
                Case ""
                    Select Case Name
                        Case "FreqData" : Return preFix & " Interferer Frequency Data"
                        Case "Note" : Return preFix & " Interferer Note"
                    End Select
            End Select
            Return ""
        End Function
        ''' <summary>
        ''' Asks the item's descriptor whether the value differs from its default, checking it
        ''' against the object that actually owns the property: a sub-object, or Me for top-level
        ''' items. A null item or descriptor returns True.
        ''' </summary>
        Public Function ShouldSerializeValue(obj As GridItem) As Boolean
            If ((Not (obj Is Nothing)) AndAlso (Not (obj.PropertyDescriptor Is Nothing))) Then
                Dim ControlName As String = ""
                If (Not (obj.Parent Is Nothing)) AndAlso (Not (obj.Parent.PropertyDescriptor Is Nothing)) Then
                    ControlName = obj.Parent.PropertyDescriptor.Name
                End If
                ' Items under any unlisted group reach the final Return True.
                Select Case ControlName
                    Case "Notice" : Return obj.PropertyDescriptor.ShouldSerializeValue(Notice)
                    Case "Beam" : Return obj.PropertyDescriptor.ShouldSerializeValue(Beam)
                    Case "Group" : Return obj.PropertyDescriptor.ShouldSerializeValue(Group)
                    Case "Emiss" : Return obj.PropertyDescriptor.ShouldSerializeValue(Emiss)
                    Case "ES" : Return obj.PropertyDescriptor.ShouldSerializeValue(ES)
                    Case ""
                        Return obj.PropertyDescriptor.ShouldSerializeValue(Me)
                End Select
            End If
            Return True
        End Function
        ''' <summary>
        ''' Sub-object items get their text from that sub-object. FreqData formats its default
        ''' through FrequencyConverter, and Note shows Note_Default. Any other item returns the
        ''' empty string.
        ''' </summary>
        Public Function ResetValueString(obj As GridItem) As String
            Dim Name As String = obj.PropertyDescriptor.Name
            Dim ControlName As String = ""
            If (Not (obj.Parent Is Nothing)) AndAlso (Not (obj.Parent.PropertyDescriptor Is Nothing)) Then
                ControlName = obj.Parent.PropertyDescriptor.Name
            End If
            Select Case ControlName
                Case "Notice" : Return Notice.ResetValueString(obj)
                Case "Beam" : Return Beam.ResetValueString(obj)
                Case "Group" : Return Group.ResetValueString(obj)
                Case "Emiss" : Return Emiss.ResetValueString(obj)
                Case "ES" : Return ES.ResetValueString(obj)
                Case ""
                    Select Case Name
                        Case "FreqData" : Return New Coordination.Data.FrequencyConverter().ConvertToString(FreqData_Default)
                        Case "Note" : Return Note_Default.ToString()
                    End Select
            End Select
            Return ""
        End Function
        ''' <summary>
        ''' Resets the property on its owning object, chosen the same way as in
        ''' ShouldSerializeValue. A parent name that matches no case leaves the value unchanged.
        ''' </summary>
        Public Sub ResetValue(obj As GridItem)
            Dim ControlName As String = ""
            If (Not (obj.Parent Is Nothing)) AndAlso (Not (obj.Parent.PropertyDescriptor Is Nothing)) Then
                ControlName = obj.Parent.PropertyDescriptor.Name
            End If
            Select Case ControlName
                Case "Notice" : obj.PropertyDescriptor.ResetValue(Notice) : Exit Sub
                Case "Beam" : obj.PropertyDescriptor.ResetValue(Beam) : Exit Sub
                Case "Group" : obj.PropertyDescriptor.ResetValue(Group) : Exit Sub
                Case "Emiss" : obj.PropertyDescriptor.ResetValue(Emiss) : Exit Sub
                Case "ES" : obj.PropertyDescriptor.ResetValue(ES) : Exit Sub
                Case "" : obj.PropertyDescriptor.ResetValue(Me) : Exit Sub
            End Select
        End Sub
        ''' <summary>
        ''' Subscribes to the Notice instance present at call time. If Notice is replaced, as
        ''' happens through Clone or deserialization, the new instance has no subscription until
        ''' this is called again.
        ''' </summary>
        Public Sub AddEventHandlers()
            AddHandler Notice.MoveOrbitalPositionRoutine, AddressOf MoveOrbitalPositionRoutineLocal
        End Sub
        ''' <summary>
        ''' Must run against the same Notice instance that AddEventHandlers used; otherwise the old
        ''' instance keeps a reference to this object's handler.
        ''' </summary>
        Public Sub RemoveEventHandlers()
            RemoveHandler Notice.MoveOrbitalPositionRoutine, AddressOf MoveOrbitalPositionRoutineLocal
        End Sub
#Region "Constructors"

#Region "INHERITED"

        ''' <summary>
        ''' Source of the FreqData text in ResetValueString. It is saved and restored under key
        ''' "6d".
        ''' </summary>
        Public FreqData_Default As Frequencies

        ''' <summary>
        ''' Source of the Note text in ResetValueString. It is saved and restored under key "7d".
        ''' </summary>
        Private Note_Default As String

#End Region

#End Region
#Region "Serialization Functions"
        ''' <summary>
        ''' Re-raises the move event with Me as sender, so listeners see the interferer rather than
        ''' its Notice. Derived classes can override it to intercept the event.
        ''' </summary>
        Protected Overridable Sub OnMoveOrbitalPositionRoutine(ByVal e As Coordination.Data.gNoticeData.MoveEventArgs)
            RaiseEvent MoveOrbitalPositionRoutine(Me, e)
        End Sub
        ''' <summary>
        ''' Bridge from Notice's event to this object's event. The original sender is discarded.
        ''' </summary>
        Private Sub MoveOrbitalPositionRoutineLocal(sender As Object, e As Coordination.Data.gNoticeData.MoveEventArgs)
            OnMoveOrbitalPositionRoutine(e)
        End Sub

        ''' <summary>
        ''' Deserialization constructor. The keys must match those written by GetObjectData exactly.
        ''' Assigning GetValue's Object result to typed fields relies on implicit narrowing, which
        ''' compiles only with Option Strict Off. Event handlers are not attached here.
        ''' </summary>
        Protected Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            Notice = info.GetValue("1", GetType(Coordination.Data.gNoticeData))
            Beam = info.GetValue("2", GetType(Coordination.Data.gBeamData))
            Group = info.GetValue("3", GetType(Coordination.Data.gGroupData))
            Emiss = info.GetValue("4", GetType(Coordination.Data.gEmissionData))
            ES = info.GetValue("5", GetType(Coordination.Data.gAssociatedEarthStationData))
            FreqData = info.GetValue("6", GetType(Frequencies))
            FreqData_Default = info.GetValue("6d", GetType(Frequencies))
            Note = info.GetValue("7", GetType(String))
            Note_Default = info.GetValue("7d", GetType(String))
        End Sub
        ''' <summary>
        ''' Writes all nine values under fixed keys, with "6d" and "7d" holding the defaults.
        ''' Renaming any key makes previously stored data unreadable by the constructor above.
        ''' </summary>
        Public Overridable Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
            info.AddValue("1", Notice)
            info.AddValue("2", Beam)
            info.AddValue("3", Group)
            info.AddValue("4", Emiss)
            info.AddValue("5", ES)
            info.AddValue("6", FreqData)
            info.AddValue("6d", FreqData_Default)
            info.AddValue("7", Note)
            info.AddValue("7d", Note_Default)
        End Sub
#End Region
        ''' <summary>
        ''' Before the base converter lists child properties, gives any gUpdateView value a chance
        ''' to run UpdateView, so the expanded rows are built from its refreshed state.
        ''' </summary>
        Public Class modExpandableObjectConverter
            Inherits System.ComponentModel.ExpandableObjectConverter

            Public Overrides Function GetProperties(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal value As Object, ByVal attributes() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection
                If TypeOf value Is Coordination.Data.gUpdateView Then CType(value, Coordination.Data.gUpdateView).UpdateView()
                Return MyBase.GetProperties(context, value, attributes)
            End Function
        End Class
        ''' <summary>
        ''' Displays only the first line of a note in the grid. For example, "Line A" &amp; vbCrLf
        ''' &amp; "Line B" shows "Line A". An empty string, a non-string value or a destination
        ''' other than String shows "(none)".
        ''' </summary>
        Public Class NoteConverter
            Inherits System.ComponentModel.TypeConverter

            Public Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As System.Type) As Object
                If (destinationType Is GetType(System.String) AndAlso TypeOf value Is String) Then
                    ' Splits only on CR+LF. Text separated by a bare LF stays in one piece and is
                    ' shown whole. Splitting an empty string yields a single empty element, which
                    ' the next branch turns into "(none)".
                    Dim Note As List(Of String) = Split(CStr(value), vbCrLf).ToList()
                    If (Note Is Nothing OrElse Note.Count = 0) Then
                        Return "(none)"
                    ElseIf Note(0) = "" Then
                        Return "(none)"
                    Else
                        Return Note(0)
                    End If
                Else
                    Return "(none)"
                End If
            End Function
        End Class
    End Class
    <Serializable()> Partial Public Class gResult

        ''' <summary>
        ''' Retains the raw result so ReportVariables can report full-precision values next to the
        ''' rounded properties.
        ''' </summary>
        Private result As Coordination.Appendix8.Result

        ''' <summary>
        ''' Expandable breakdown of ΔT, built from the raw result and the frequency passed to the
        ''' constructor.
        ''' </summary>
        <System.ComponentModel.Category("Result")>
        <System.ComponentModel.DisplayName("ΔT")>
        <System.ComponentModel.Description("Calculated ΔT (K).")>
        <System.ComponentModel.[ReadOnly](True)>
        <System.ComponentModel.TypeConverter(GetType(gExpandableObjectConverter))>
        Public Property DeltaT As gDeltaT

        <System.ComponentModel.Category("Result")>
        <System.ComponentModel.[ReadOnly](True)>
        <System.ComponentModel.DisplayName("Noise Temperature")>
        <System.ComponentModel.Description("Noise Temperature (K).")>
        Public Property T As Single

        <System.ComponentModel.Category("Result")>
        <System.ComponentModel.[ReadOnly](True)>
        <System.ComponentModel.DisplayName("ΔT/T")>
        <System.ComponentModel.Description("Calculated ΔT/T (%).")>
        Public Property DToverT As Single

        ' ///////////////////////////////////////////////////////////////////
        ' //// Constructor
        ' ///////////////////////////////////////////////////////////////////
        Public Sub New()
        End Sub
        ''' <summary>
        ''' Rounds T and ΔT/T to two decimals for display. For example, 290.456 becomes 290.46.
        ''' Math.Round uses banker's rounding at midpoints, so 0.125 becomes 0.12. Only this
        ''' constructor sets result; the parameterless one leaves it Nothing, and ReportVariables
        ''' needs it.
        ''' </summary>
        Public Sub New(_obj As Coordination.Appendix8.Result, freq As Single)
            Me.result = _obj
            Me.DeltaT = New gDeltaT(_obj, freq)
            Me.T = CSng(Math.Round(Me.result.T, 2))
            Me.DToverT = CSng(Math.Round(Me.result.DeltaToverT, 2))
        End Sub

        ''' <summary>
        ''' Keys without the FULL suffix hold the displayed or rounded values, while FULL keys hold
        ''' raw result fields. DELTATDBFULL converts the raw ΔT to dB: a ΔT of 100 gives 10 ×
        ''' log10(100) = 20. A raw ΔT of 0 gives negative infinity, and a negative ΔT gives NaN.
        ''' EIRPDFULL adds iPSD and iTransmitGain, so -50 and 40 give -10. Numbers are formatted
        ''' with the current culture.
        ''' </summary>
        Public Function ReportVariables() As Dictionary(Of String, String)
            Dim objDic As New Dictionary(Of String, String) From {
                {"DELTAT", DeltaT.ToString()},
                {"DELTATFULL", result.DeltaT.ToString()},
                {"DELTATDB", DeltaT.DeltaT.ToString()},
                {"DELTATDBFULL", (10 * Math.Log10(result.DeltaT)).ToString()},
                {"DELTATOVERT", DToverT.ToString()},
                {"DELTATOVERTFULL", result.DeltaToverT.ToString()},
                {"EIRPD", DeltaT.TransmitEIRPd.ToString()},
                {"EIRPDFULL", (result.iPSD + result.iTransmitGain).ToString()},
                {"TRANSMITGAIN", DeltaT.TransmitEIRPd.TransmitGain.ToString()},
                {"TRANSMITGAINFULL", result.iTransmitGain.ToString()},
                {"FSL", DeltaT.FSL.ToString()},
                {"FSLFULL", result.FSL.ToString()},
                {"PATHLENGTH", DeltaT.FSL.PathLength.ToString()},
                {"PATHLENGTHFULL", result.PathLength.ToString()},
                {"RECEIVEGAIN", DeltaT.ReceiveGain.ToString()},
                {"RECEIVEGAINFULL", result.vReceiveGain.ToString()},
                {"TOPOANGLE", DeltaT.TransmitEIRPd.TransmitGain.TopocentricAngle.ToString()},
                {"TOPOANGLEFULL", result.topoAngle.ToString()},
                {"POLISO", DeltaT.PolIsolation.ToString()},
                {"POLISOFACTOR", result.polIsolation.ToString()},
                {"K", DeltaT.k.ToString()}
            }
            Return objDic
        End Function

        ''' <summary>
        ''' Reports String as an acceptable source type and leaves every other source type to the
        ''' base converter.
        ''' </summary>
        Public Class gExpandableObjectConverter
            Inherits System.ComponentModel.ExpandableObjectConverter

            Public Overrides Function CanConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal sourceType As System.Type) As Boolean
                If sourceType Is GetType(String) Then
                    Return True
                End If
                Return MyBase.CanConvertFrom(context, sourceType)
            End Function
        End Class

        <Serializable()> Partial Public Class gDeltaT

            ''' <summary>
            ''' Raw calculation result kept alongside the display properties of the ΔT breakdown.
            ''' </summary>
            Private result As Coordination.Appendix8.Result

            ''' <summary>
            ''' Read-only and expandable through gExpandableObjectConverter. Its TransmitGain child,
            ''' and that child's TopocentricAngle, feed the TRANSMITGAIN and TOPOANGLE report
            ''' entries.
            ''' </summary>
            <System.ComponentModel.DisplayName("Transmit EIRPd")>
            <System.ComponentModel.[ReadOnly](True)>
            <System.ComponentModel.Description("Uplink EIRP Density (dBW/Hz).")>
            <System.ComponentModel.TypeConverter(GetType(gExpandableObjectConverter))>
            Public Property TransmitEIRPd As dEIRPd

            ''' <summary>
            ''' Displayed value behind the RECEIVEGAIN report key. The unrounded counterpart comes
            ''' from the result's vReceiveGain.
            ''' </summary>
            <System.ComponentModel.DisplayName("Receive Gain")>
            <System.ComponentModel.[ReadOnly](True)>
            <System.ComponentModel.Description("Victim Satellite Gain at Earth Station Location (dB).")>
            Public Property ReceiveGain As Single
        End Class
    End Class


End Class
