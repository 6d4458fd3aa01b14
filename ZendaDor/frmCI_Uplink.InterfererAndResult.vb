' Holds one interferer's input data for an uplink C/I form, split into five sub-objects (Notice,
' Beam, Group, Emiss, ES) plus top-level frequency data and a note, each with a stored default.
' Property-grid operations (validate, select, undo label, reset, default test) all read the parent
' grid item's descriptor name and send the work to the matching sub-object; an empty parent name
' means one of this object's own top-level properties. Serialization writes and reads the same
' short keys in both directions. The orbital-position move event of the current Notice is
' re-raised from this object only between AddEventHandlers and RemoveEventHandlers, so a replaced
' or deserialized Notice needs AddEventHandlers called again. gResult carries read-only computed
' results for display in the grid.
Imports System.ComponentModel
Imports ZendaDor.Coordination.BeamDefinitions
Imports ZendaDor.Coordination.Data
Imports ZendaDor.Coordination.CI

Partial Public Class frmCI_Uplink
    Inherits frmDock
    Implements frmDockInterface

#Region "Data"

    Partial Public Class gInputDataInterferer
        Implements System.Runtime.Serialization.ISerializable

#Region "Declarations"
        ''' <summary>
        ''' Builds a deep copy: each sub-object uses its own Clone, so Notice, Beam, Group, Emiss
        ''' and ES must all be set, or a NullReferenceException is thrown. Strings are immutable, so
        ''' the notes are shared by reference.
        ''' </summary>
        Public Shadows Function Clone() As gInputDataInterferer
            Clone = New gInputDataInterferer
            With Clone
                .Notice = Me.Notice.Clone
                .Beam = Me.Beam.Clone
                .Group = Me.Group.Clone
                .Emiss = Me.Emiss.Clone
                .ES = Me.ES.Clone
                ' A new Frequencies is built over the source's Data rather than sharing the
                ' Frequencies object. If FreqData or its Data is Nothing, the copy gets Nothing.
                ' The same rule applies to the default on the next line.
                If Me.FreqData IsNot Nothing AndAlso Me.FreqData.Data IsNot Nothing Then .FreqData = New Frequencies(Me.FreqData.Data, False, 0L) Else .FreqData = Nothing
                If Me.FreqData_Default IsNot Nothing AndAlso Me.FreqData_Default.Data IsNot Nothing Then .FreqData_Default = New Frequencies(Me.FreqData_Default.Data, False, 0L) Else .FreqData_Default = Nothing
                .Note = Me.Note
                .Note_Default = Me.Note_Default
            End With
        End Function

        ''' <summary>
        ''' Merges the report variables of the five sub-objects, each asked with the prefix "I", in
        ''' the order Notice, Beam, Group, Emiss, ES. On a duplicate key the first value wins. For
        ''' example, if Notice and Emiss both yield the same key, Notice's value is kept and Emiss's
        ''' is skipped.
        ''' </summary>
        Public Function ReportVariables() As Dictionary(Of String, String)
            ReportVariables = New Dictionary(Of String, String)
            For Each kvp In Me.Notice.ReportVariables("I")
                If Not ReportVariables.ContainsKey(kvp.Key) Then ReportVariables.Add(kvp.Key, kvp.Value)
            Next
            For Each kvp In Me.Beam.ReportVariables("I")
                If Not ReportVariables.ContainsKey(kvp.Key) Then ReportVariables.Add(kvp.Key, kvp.Value)
            Next
            For Each kvp In Me.Group.ReportVariables("I")
                If Not ReportVariables.ContainsKey(kvp.Key) Then ReportVariables.Add(kvp.Key, kvp.Value)
            Next
            For Each kvp In Me.Emiss.ReportVariables("I")
                If Not ReportVariables.ContainsKey(kvp.Key) Then ReportVariables.Add(kvp.Key, kvp.Value)
            Next
            For Each kvp In Me.ES.ReportVariables("I")
                If Not ReportVariables.ContainsKey(kvp.Key) Then ReportVariables.Add(kvp.Key, kvp.Value)
            Next
        End Function

        ''' <summary>
        ''' Returns True only when the change is accepted. Changes inside a sub-object go to that
        ''' sub-object's ValidateUpdate. Top-level FreqData and Note go to their own validators. Any
        ''' other property shows an error dialog and returns False.
        ''' </summary>
        Public Function ValidateUpdate(ByVal obj As PropertyValueChangedEventArgs) As Boolean

            Dim GridItemLabel As String = obj.ChangedItem.PropertyDescriptor.Name
            Dim GridItemParentLabel As String = ""
            ' A top-level property's parent is the grid's category or root item, which has no
            ' PropertyDescriptor, so the parent name stays "" and the top-level branch is taken.
            If obj.ChangedItem.Parent IsNot Nothing AndAlso obj.ChangedItem.Parent.PropertyDescriptor IsNot Nothing Then GridItemParentLabel = obj.ChangedItem.Parent.PropertyDescriptor.Name
            Dim TestValue As Object = obj.ChangedItem.Value

            ValidateUpdate = False
            Select Case GridItemParentLabel
                Case "Notice"
                    ' The TypeOf test keeps the result False if the parent's value is not the
                    ' expected type, rather than failing on the cast.
                    If TypeOf obj.ChangedItem.Parent.Value Is gNoticeData Then ValidateUpdate = CType(obj.ChangedItem.Parent.Value, gNoticeData).ValidateUpdate(obj)
                Case "Beam"
                    If TypeOf obj.ChangedItem.Parent.Value Is gBeamData Then ValidateUpdate = CType(obj.ChangedItem.Parent.Value, gBeamData).ValidateUpdate(obj)
                Case "Group"
                    If TypeOf obj.ChangedItem.Parent.Value Is gGroupData Then ValidateUpdate = CType(obj.ChangedItem.Parent.Value, gGroupData).ValidateUpdate(obj)
                Case "Emiss"
                    If TypeOf obj.ChangedItem.Parent.Value Is gEmissionData Then ValidateUpdate = CType(obj.ChangedItem.Parent.Value, gEmissionData).ValidateUpdate(obj)
                Case "ES"
                    If TypeOf obj.ChangedItem.Parent.Value Is gAssociatedEarthStationData Then ValidateUpdate = CType(obj.ChangedItem.Parent.Value, gAssociatedEarthStationData).ValidateUpdate(obj)
                Case ""
                    Select Case GridItemLabel
                        Case "FreqData" : ValidateUpdate = ValidateUpdateFreqData(TestValue)
                        Case "Note" : ValidateUpdate = ValidateUpdateNote(TestValue)
                        Case Else
                            Dim ErrMessage As String = "You have attempted to change a value which is not supported. Please contact support to help you solve this issue."
                            ' Button2 is the "Contact Support" button. Choosing it sends the
                            ' property name in the support body. Either way the change is
                            ' rejected.
                            If MessageBox(Nothing, "frmCIUplink.gInputDataInterferer.ValidateUpdate.UnknownValue", "Unknown Value", frmMessage.enumMessage.typError, ErrMessage, frmMessage.enumButton.Button1, "Cancel", "Contact Support", "", "", False) = frmMessage.enumButton.Button2 Then
                                Dim Subject As String = "ZendaDor Support Request"
                                Dim Body As String = String.Format("Error Message: frmCIUplink.gInputDataInterferer.ValidateUpdate.UnknownValue. Examined Value: '{0}'", obj.ChangedItem.PropertyDescriptor.Name)
                                ContactSupport(Subject, Body)
                            End If
                            ValidateUpdate = False
                    End Select
                    ' Rejection is rolled back here only for top-level properties, by writing
                    ' OldValue back into this object. Sub-object branches return their own
                    ' ValidateUpdate result with no rollback in this method.
                    If ValidateUpdate = False Then obj.ChangedItem.PropertyDescriptor.SetValue(Me, obj.OldValue)
                ' Reached when the parent is none of the five sub-objects, for example an item
                ' nested one level deeper. The change is rejected, but the old value is not
                ' restored here.
                Case Else
                    Dim ErrMessage As String = "You have attempted to change a value which is not supported. Please contact support to help you solve this issue."
                    If MessageBox(Nothing, "frmCIUplink.gInputDataInterferer.ValidateUpdate.UnknownValue", "Unknown Value", frmMessage.enumMessage.typError, ErrMessage, frmMessage.enumButton.Button1, "Cancel", "Contact Support", "", "", False) = frmMessage.enumButton.Button2 Then
                        Dim Subject As String = "ZendaDor Support Request"
                        Dim Body As String = String.Format("Error Message: frmCIUplink.gInputDataInterferer.ValidateUpdate.UnknownValue. Examined Value: '{0}'", obj.ChangedItem.PropertyDescriptor.Name)
                        ContactSupport(Subject, Body)
                    End If
                    ValidateUpdate = False
            End Select

        End Function

        ''' <summary>
        ''' Gives the selected grid item to the one sub-object that owns it and passes Nothing to
        ''' the other three, so only one of Beam, Group, Emiss and ES holds a selection at a time.
        ''' Notice is not told. A non-Nothing obj must have a Parent, because Parent.Value is read.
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
        ''' Reports whether changing this property needs a recalculation. For example,
        ''' Emiss.MaxPower or Beam.Gain gives True, while Beam properties other than Gain give
        ''' False. Top-level FreqData and Note have empty cases, so they also fall through to False.
        ''' obj and its PropertyDescriptor must be non-Nothing.
        ''' </summary>
        Public Function RequiresUpdate(ByVal obj As GridItem) As Boolean
            Dim GridItemLabel As String = obj.PropertyDescriptor.Name
            Dim GridItemParentLabel As String = ""
            If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then GridItemParentLabel = obj.Parent.PropertyDescriptor.Name
            Select Case GridItemParentLabel
                Case "Notice"
                    Select Case GridItemLabel
                        Case "OrbitalPosition", "LongitudinalToleranceEast", "LongitudinalToleranceWest" : Return True
                    End Select
                Case "Beam"
                    Select Case GridItemLabel
                        Case "Gain" : Return True
                    End Select
                Case "Group"
                    Select Case GridItemLabel
                        Case "RegulatoryDateReceipt" : Return True
                    End Select
                Case "Emiss"
                    Select Case GridItemLabel
                        Case "MaxPower", "MaxPSD", "CN", "NecessaryBW", "EmissionType" : Return True
                    End Select
                Case "ES"
                    Select Case GridItemLabel
                        Case "CoAntenna" : Return True
                    End Select
                Case ""
                    Select Case GridItemLabel
                        Case "FreqData"
                        Case "Note"
                    End Select
            End Select
            Return False
        End Function

        ''' <summary>
        ''' Builds an undo description in the form "{preFix} Interferer {display name}", where the
        ''' display name comes from the owning sub-object's PropertyName. With preFix "Undo" and a
        ''' Beam property whose PropertyName is "Gain", the result is "Undo Interferer Gain".
        ''' Unmatched items return "".
        ''' </summary>
        Public Function UndoLabel(ByVal obj As GridItem, ByVal preFix As String) As String
            Dim GridItemLabel As String = obj.PropertyDescriptor.Name
            Dim GridItemParentLabel As String = ""
            If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then GridItemParentLabel = obj.Parent.PropertyDescriptor.Name
            Select Case GridItemParentLabel
                Case "Notice"
                    Select Case GridItemLabel
                        ' The empty case makes Notice.OrbitalPosition skip the label below and
                        ' return "".
                        Case "OrbitalPosition"
                        Case Else
                            If TypeOf obj.Parent.Value Is gNoticeData Then Return String.Format("{0} Interferer {1}", preFix, CType(obj.Parent.Value, gNoticeData).PropertyName(GridItemLabel))
                    End Select
                Case "Beam"
                    If TypeOf obj.Parent.Value Is gBeamData Then Return String.Format("{0} Interferer {1}", preFix, CType(obj.Parent.Value, gBeamData).PropertyName(GridItemLabel))
                Case "Group"
                    If TypeOf obj.Parent.Value Is gGroupData Then Return String.Format("{0} Interferer {1}", preFix, CType(obj.Parent.Value, gGroupData).PropertyName(GridItemLabel))
                Case "Emiss"
                    If TypeOf obj.Parent.Value Is gEmissionData Then Return String.Format("{0} Interferer {1}", preFix, CType(obj.Parent.Value, gEmissionData).PropertyName(GridItemLabel))
                Case "ES"
                    If TypeOf obj.Parent.Value Is gAssociatedEarthStationData Then Return String.Format("{0} Interferer {1}", preFix, CType(obj.Parent.Value, gAssociatedEarthStationData).PropertyName(GridItemLabel))
                Case ""
                    Select Case GridItemLabel
                        Case "FreqData"
                            Return String.Format("{0} Interferer Frequency Data", preFix)
                        Case "Note"
                            Return String.Format("{0} Interferer Note", preFix)
                    End Select
            End Select
            Return ""
        End Function

        ''' <summary>
        ''' Asks the property descriptor whether the value differs from its default, using the
        ''' owning sub-object, or Me for top-level properties, as the component. A Nothing item, a
        ''' Nothing descriptor or an unknown parent returns True.
        ''' </summary>
        Public Function ShouldSerializeValue(ByVal obj As GridItem) As Boolean
            If obj IsNot Nothing AndAlso obj.PropertyDescriptor IsNot Nothing Then
                Dim GridItemParentLabel As String = ""
                If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then GridItemParentLabel = obj.Parent.PropertyDescriptor.Name
                Select Case GridItemParentLabel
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

        ''' <summary>
        ''' Gives the default value as display text. Sub-object properties use the sub-object's own
        ''' ResetValueString. Top-level FreqData is formatted with FrequencyConverter from
        ''' FreqData_Default. Note_Default must not be Nothing, because ToString is called on it.
        ''' Anything else gives "".
        ''' </summary>
        Public Function ResetValueString(ByVal obj As GridItem) As String
            Dim GridItemLabel As String = obj.PropertyDescriptor.Name
            Dim GridItemParentLabel As String = ""
            If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then GridItemParentLabel = obj.Parent.PropertyDescriptor.Name
            Select Case GridItemParentLabel
                Case "Notice" : Return Me.Notice.ResetValueString(obj)
                Case "Beam" : Return Me.Beam.ResetValueString(obj)
                Case "Group" : Return Me.Group.ResetValueString(obj)
                Case "Emiss" : Return Me.Emiss.ResetValueString(obj)
                Case "ES" : Return Me.ES.ResetValueString(obj)
                Case ""
                    Select Case GridItemLabel
                        Case "FreqData" : Return (New FrequencyConverter).ConvertToString(Me.FreqData_Default)
                        Case "Note" : Return Me.Note_Default.ToString
                    End Select
            End Select
            Return ""
        End Function

        ''' <summary>
        ''' Resets the property to its default through its descriptor, aimed at the component that
        ''' owns it. An unrecognised parent name leaves everything unchanged.
        ''' </summary>
        Public Sub ResetValue(ByVal obj As GridItem)
            Dim GridItemParentLabel As String = ""
            If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then GridItemParentLabel = obj.Parent.PropertyDescriptor.Name
            Select Case GridItemParentLabel
                Case "Notice" : obj.PropertyDescriptor.ResetValue(Me.Notice)
                Case "Beam" : obj.PropertyDescriptor.ResetValue(Me.Beam)
                Case "Group" : obj.PropertyDescriptor.ResetValue(Me.Group)
                Case "Emiss" : obj.PropertyDescriptor.ResetValue(Me.Emiss)
                Case "ES" : obj.PropertyDescriptor.ResetValue(Me.ES)
                Case "" : obj.PropertyDescriptor.ResetValue(Me)
            End Select
        End Sub

        ''' <summary>
        ''' Subscribes to the Notice instance present at call time. If Notice is replaced later, the
        ''' old instance keeps the handler and the new one has none until this runs again.
        ''' </summary>
        Sub AddEventHandlers()
            AddHandler Me.Notice.MoveOrbitalPositionRoutine, AddressOf MoveOrbitalPositionRoutineLocal
        End Sub

        ''' <summary>
        ''' Must be called on the same Notice instance that AddEventHandlers used, or the handler
        ''' stays attached to the old one.
        ''' </summary>
        Sub RemoveEventHandlers()
            RemoveHandler Me.Notice.MoveOrbitalPositionRoutine, AddressOf MoveOrbitalPositionRoutineLocal
        End Sub
#End Region

#Region "Events (2/2)"

        ''' <summary>
        ''' Raises this object's event with Me as sender, so listeners see the interferer rather
        ''' than the inner Notice. Being Overridable, a derived class can intercept the event before
        ''' it is raised.
        ''' </summary>
        Protected Overridable Sub OnMoveOrbitalPositionRoutine(ByVal e As gNoticeData.MoveEventArgs)
            RaiseEvent MoveOrbitalPositionRoutine(Me, e)
        End Sub

        ''' <summary>
        ''' Handler attached to Notice's event. It passes the Notice's MoveEventArgs on unchanged.
        ''' </summary>
        Private Sub MoveOrbitalPositionRoutineLocal(ByVal sender As Object, ByVal e As gNoticeData.MoveEventArgs)
            OnMoveOrbitalPositionRoutine(e)
        End Sub

#End Region

#Region "Serialization"
        ''' <summary>
        ''' Deserialization constructor. The keys must match those in GetObjectData, with "6d" and
        ''' "7d" holding the defaults for keys 6 and 7. Event handlers are not attached here, so
        ''' AddEventHandlers must be called afterwards for move events to be forwarded.
        ''' </summary>
        Protected Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            Me.Notice = DirectCast(info.GetValue("1", GetType(gNoticeData)), gNoticeData)
            Me.Beam = DirectCast(info.GetValue("2", GetType(gBeamData)), gBeamData)
            Me.Group = DirectCast(info.GetValue("3", GetType(gGroupData)), gGroupData)
            Me.Emiss = DirectCast(info.GetValue("4", GetType(gEmissionData)), gEmissionData)
            Me.ES = DirectCast(info.GetValue("5", GetType(gAssociatedEarthStationData)), gAssociatedEarthStationData)
            Me.FreqData = DirectCast(info.GetValue("6", GetType(Frequencies)), Frequencies)
            Me.FreqData_Default = DirectCast(info.GetValue("6d", GetType(Frequencies)), Frequencies)
            Me.Note = DirectCast(info.GetValue("7", GetType(String)), String)
            Me.Note_Default = DirectCast(info.GetValue("7d", GetType(String)), String)
        End Sub
        ''' <summary>
        ''' Writes every field under the keys the deserialization constructor reads. Renaming a key
        ''' here without renaming it there breaks loading of saved data.
        ''' </summary>
        Public Overridable Sub GetObjectData(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
            info.AddValue("1", Me.Notice)
            info.AddValue("2", Me.Beam)
            info.AddValue("3", Me.Group)
            info.AddValue("4", Me.Emiss)
            info.AddValue("5", Me.ES)
            info.AddValue("6", Me.FreqData)
            info.AddValue("6d", Me.FreqData_Default)
            info.AddValue("7", Me.Note)
            info.AddValue("7d", Me.Note_Default)
        End Sub
#End Region

#Region "modExpandableObjectConverter Class"
        ''' <summary>
        ''' Expandable converter that refreshes the object before its child properties are listed.
        ''' Any value implementing gUpdateView has UpdateView called first, so the expanded rows
        ''' reflect its current state.
        ''' </summary>
        Public Class modExpandableObjectConverter
            Inherits ExpandableObjectConverter

            Public Overrides Function GetProperties(ByVal context As ITypeDescriptorContext, ByVal value As Object, ByVal attributes() As Attribute) As PropertyDescriptorCollection
                If TypeOf (value) Is gUpdateView Then
                    CType(value, gUpdateView).UpdateView()
                End If
                Return MyBase.GetProperties(context, value, attributes)
            End Function
        End Class
#End Region

#Region "NoteConverter Class"

        Public Class NoteConverter
            Inherits TypeConverter
            'convert individual notes by only taking the first portion of the note.
            Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As System.Type) As Object
                ' A non-string value, including Nothing, or a non-string target type shows
                ' "(none)".
                If destinationType Is GetType(System.String) AndAlso TypeOf value Is String Then
                    ' Splits only on vbNewLine (CR LF), so a note separated by bare line feeds
                    ' stays one piece. For example, "Line A" & vbNewLine & "Line B" displays as
                    ' "Line A". A note whose first line is empty shows "(none)".
                    Dim ls As List(Of String) = Split(CType(value, String), vbNewLine).ToList
                    If ls Is Nothing OrElse ls.Count = 0 Then
                        Return "(none)"
                    ElseIf ls(0) = "" Then
                        Return "(none)"
                    Else
                        Return ls(0)
                    End If
                Else
                    Return "(none)"
                End If
            End Function

        End Class
#End Region

    End Class

        <Serializable> Public Partial Class gResult
            ''' <summary>
            ''' Each result property below is marked ReadOnly, so the grid shows it but does not let
            ''' the user edit it. Its converter lets it expand into its child values.
            ''' </summary>
            Private _C As frmCI_Uplink.gResult.gC
            <System.ComponentModel.Category("Result"), System.ComponentModel.DisplayName("C"), System.ComponentModel.Description("C (dB)."), System.ComponentModel.TypeConverter(GetType(frmCI_Uplink.gResult.gExpandableObjectConverter)), System.ComponentModel.ReadOnly(True)> Public Property C() As frmCI_Uplink.gResult.gC
                Get
                    Return _C
                End Get
                Set(ByVal Value As frmCI_Uplink.gResult.gC)
                    _C = Value
                End Set
            End Property
            Private _I As frmCI_Uplink.gResult.gI
            <System.ComponentModel.Category("Result"), System.ComponentModel.DisplayName("I"), System.ComponentModel.Description("I (dB)."), System.ComponentModel.TypeConverter(GetType(frmCI_Uplink.gResult.gExpandableObjectConverter)), System.ComponentModel.ReadOnly(True)> Public Property I() As frmCI_Uplink.gResult.gI
                Get
                    Return _I
                End Get
                Set(ByVal Value As frmCI_Uplink.gResult.gI)
                    _I = Value
                End Set
            End Property
            Private _CI As frmCI_Uplink.gResult.gCI
            <System.ComponentModel.Category("Result"), System.ComponentModel.DisplayName("C/I"), System.ComponentModel.Description("C/I (dB)."), System.ComponentModel.TypeConverter(GetType(frmCI_Uplink.gResult.gExpandableObjectConverter)), System.ComponentModel.ReadOnly(True)> Public Property CI() As frmCI_Uplink.gResult.gCI
                Get
                    Return _CI
                End Get
                Set(ByVal Value As frmCI_Uplink.gResult.gCI)
                    _CI = Value
                End Set
            End Property
            Private _CN As frmCI_Uplink.gResult.gCN
            <System.ComponentModel.Category("Result"), System.ComponentModel.DisplayName("C/N"), System.ComponentModel.Description("C/N (dB)."), System.ComponentModel.TypeConverter(GetType(frmCI_Uplink.gResult.gExpandableObjectConverter)), System.ComponentModel.ReadOnly(True)> Public Property CN() As frmCI_Uplink.gResult.gCN
                Get
                    Return _CN
                End Get
                Set(ByVal Value As frmCI_Uplink.gResult.gCN)
                    _CN = Value
                End Set
            End Property
            Private _Margin As frmCI_Uplink.gResult.gMargin
            <System.ComponentModel.Category("Result"), System.ComponentModel.DisplayName("Margin"), System.ComponentModel.Description("Margin (dB)."), System.ComponentModel.TypeConverter(GetType(frmCI_Uplink.gResult.gExpandableObjectConverter)), System.ComponentModel.ReadOnly(True)> Public Property Margin() As frmCI_Uplink.gResult.gMargin
                Get
                    Return _Margin
                End Get
                Set(ByVal Value As frmCI_Uplink.gResult.gMargin)
                    _Margin = Value
                End Set
            End Property
            Private _C0I0 As frmCI_Uplink.gResult.gC0I0
            <System.ComponentModel.Category("Result"), System.ComponentModel.DisplayName("Co/Io"), System.ComponentModel.Description("Co/Io (dB)."), System.ComponentModel.TypeConverter(GetType(frmCI_Uplink.gResult.gExpandableObjectConverter)), System.ComponentModel.ReadOnly(True)> Public Property C0I0() As frmCI_Uplink.gResult.gC0I0
                Get
                    Return _C0I0
                End Get
                Set(ByVal Value As frmCI_Uplink.gResult.gC0I0)
                    _C0I0 = Value
                End Set
            End Property
            Private _CNI As frmCI_Uplink.gResult.gCNI
            <System.ComponentModel.Category("Result"), System.ComponentModel.DisplayName("C/(N+I)"), System.ComponentModel.Description("C/(N+I) (dB)."), System.ComponentModel.TypeConverter(GetType(frmCI_Uplink.gResult.gExpandableObjectConverter)), System.ComponentModel.ReadOnly(True)> Public Property CNI() As frmCI_Uplink.gResult.gCNI
                Get
                    Return _CNI
                End Get
                Set(ByVal Value As frmCI_Uplink.gResult.gCNI)
                    _CNI = Value
                End Set
            End Property
            ''' <summary>
            ''' These three fields have no property wrappers, so the property grid does not show
            ''' them.
            ''' </summary>
            Private _C0N0I0 As frmCI_Uplink.gResult.gC0N0I0
            Private _INValue As frmCI_Uplink.gResult.gIN
            Private _I0N0 As frmCI_Uplink.gResult.gI0N0

            ''' <summary>
            ''' A public field rather than a property, so the property grid does not list it.
            ''' </summary>
            Public result As ZendaDor.Coordination.CI.Result

        End Class
#End Region

End Class
