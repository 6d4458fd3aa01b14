' Supplies the victim and interferer input objects that the downlink C/I form edits in a
' PropertyGrid. Each object holds notice, beam, group and emission wrappers, plus top-level
' frequency and note values. The victim also holds an earth station wrapper. Grid calls are routed
' to the right wrapper by the name of the changed item's parent property: "Notice", "Beam",
' "Group", "Emiss", "ES", or an empty name for top-level values. The victim is persisted through
' ISerializable with short string keys that its deserialization constructor and GetObjectData must
' keep identical. The victim re-raises its notice's orbital-position move event as its own, which
' needs AddEventHandlers before use and RemoveEventHandlers afterwards.
Imports ZendaDor.Coordination_UserControl
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Runtime.Serialization

Partial Public Class frmCI_Downlink
    Inherits frmDock
    Implements frmDockInterface

    Partial Public Class gInputDataVictim
        Implements ISerializable

        ''' <summary>
        ''' Resets one grid item to its default by handing the descriptor the object that owns the
        ''' property. For example, resetting an item under the "Beam" node calls ResetValue(Beam),
        ''' while a top-level item resets against Me. A parent name not listed here leaves the value
        ''' unchanged.
        ''' </summary>
        Public Sub ResetValue(ByVal obj As GridItem)
            Dim strParentPropertyName As String = ""
            ' A top-level item's parent is the category node, which has no PropertyDescriptor, so
            ' the name stays empty and the "" case applies.
            Dim objParent As GridItem = obj.Parent
            If objParent IsNot Nothing AndAlso objParent.PropertyDescriptor IsNot Nothing Then
                strParentPropertyName = objParent.PropertyDescriptor.Name
            End If

            Select Case strParentPropertyName
                Case "Notice"
                    obj.PropertyDescriptor.ResetValue(Notice)
                Case "Beam"
                    obj.PropertyDescriptor.ResetValue(Beam)
                Case "Group"
                    obj.PropertyDescriptor.ResetValue(Group)
                Case "Emiss"
                    obj.PropertyDescriptor.ResetValue(Emiss)
                Case "ES"
                    obj.PropertyDescriptor.ResetValue(ES)
                Case ""
                    obj.PropertyDescriptor.ResetValue(Me)
            End Select
        End Sub

        ''' <summary>
        ''' Must be called again whenever Notice is replaced, because the handler is bound to the
        ''' Notice instance current at the time of the call.
        ''' </summary>
        Public Sub AddEventHandlers()
            AddHandler Notice.MoveOrbitalPositionRoutine, AddressOf MoveOrbitalPositionRoutineLocal
        End Sub
        ''' <summary>
        ''' Must run while Notice is still the instance that AddEventHandlers subscribed to;
        ''' otherwise the old subscription stays attached.
        ''' </summary>
        Public Sub RemoveEventHandlers()
            RemoveHandler Notice.MoveOrbitalPositionRoutine, AddressOf MoveOrbitalPositionRoutineLocal
        End Sub

        ''' <summary>
        ''' Overridable hook through which every relayed move event passes, with Me as the sender in
        ''' place of the notice.
        ''' </summary>
        Protected Overridable Sub OnMoveOrbitalPositionRoutine(ByVal e As Coordination.Data.gNoticeData.MoveEventArgs)
            RaiseEvent MoveOrbitalPositionRoutine(Me, e)
        End Sub
        Private Sub MoveOrbitalPositionRoutineLocal(ByVal sender As Object, ByVal e As Coordination.Data.gNoticeData.MoveEventArgs)
            OnMoveOrbitalPositionRoutine(e)
        End Sub

        ''' <summary>
        ''' Deserialization constructor that the formatter calls through ISerializable; every key
        ''' read here must match a key written in GetObjectData.
        ''' </summary>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            Notice = info.GetValue("1", GetType(Coordination.Data.gNoticeData))
            Beam = info.GetValue("2", GetType(Coordination.Data.gBeamData))
            Group = info.GetValue("3", GetType(Coordination.Data.gGroupData))
            Emiss = info.GetValue("4", GetType(Coordination.Data.gEmissionData))
            ES = info.GetValue("5", GetType(Coordination.Data.gAssociatedEarthStationData))

            FreqData = info.GetValue("6", GetType(Frequencies))
            FreqData_Default = info.GetValue("6d", GetType(Frequencies))
            ' Each numeric field is stored as a nullable Single, together with a default ("d" key)
            ' and an expression text ("m" key).
            Freq_Value = info.GetValue("7", GetType(Single?))
            Freq_Default = info.GetValue("7d", GetType(Single?))
            Freq_Maths = info.GetValue("7m", GetType(String))
            ' The display string is not stored, so it is rebuilt from the value. A nullable with
            ' no value gives an empty string here.
            Freq = Freq_Value.ToString

            OverlapBW_Value = info.GetValue("8", GetType(Single?))
            OverlapBW_Default = info.GetValue("8d", GetType(Single?))
            OverlapBW_Maths = info.GetValue("8m", GetType(String))
            OverlapBW = OverlapBW_Value.ToString

            AdditionalIsolation_Value = info.GetValue("9", GetType(Single?))
            AdditionalIsolation_Default = info.GetValue("9d", GetType(Single?))
            AdditionalIsolation_Maths = info.GetValue("9m", GetType(String))
            AdditionalIsolation = AdditionalIsolation_Value.ToString

            BWAdjustmentFactor_Value = info.GetValue("10", GetType(Single?))
            BWAdjustmentFactor_Default = info.GetValue("10d", GetType(Single?))
            BWAdjustmentFactor_Maths = info.GetValue("10m", GetType(String))
            BWAdjustmentFactor = BWAdjustmentFactor_Value.ToString

            RequiredCI_Value = info.GetValue("11", GetType(Single?))
            RequiredCI_Default = info.GetValue("11d", GetType(Single?))
            RequiredCI_Maths = info.GetValue("11m", GetType(String))
            RequiredCI = RequiredCI_Value.ToString

            Note = info.GetValue("12", GetType(String))
            Note_Default = info.GetValue("12d", GetType(String))
        End Sub
        ''' <summary>
        ''' Writes every persisted member under the keys that the deserialization constructor reads
        ''' back. The display strings such as Freq are left out, because they are regenerated from
        ''' the _Value fields.
        ''' </summary>
        Public Overridable Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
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
        ''' Expandable converter for the wrapper properties, so that each wrapper opens as a
        ''' sub-tree in the grid.
        ''' </summary>
        Public Class modExpandableObjectConverter
            Inherits ExpandableObjectConverter
            Public Overrides Function GetProperties(context As ITypeDescriptorContext, value As Object, attributes() As Attribute) As PropertyDescriptorCollection
                ' Values that implement gUpdateView refresh themselves before their child
                ' properties are listed; other values are expanded unchanged.
                If TypeOf value Is Coordination.Data.gUpdateView Then
                    CType(value, Coordination.Data.gUpdateView).UpdateView() 'update view each time it is shown
                End If
                Return MyBase.GetProperties(context, value, attributes)
            End Function
        End Class

        ''' <summary>
        ''' Shows only the first line of a multi-line note in the grid cell.
        ''' </summary>
        Public Class NoteConverter
            Inherits TypeConverter
            Public Overrides Function ConvertTo(context As ITypeDescriptorContext, culture As Globalization.CultureInfo, value As Object, destinationType As Type) As Object
                ' Non-string values, including Nothing, and any destination type other than String
                ' are all shown as "(none)".
                If destinationType Is GetType(String) AndAlso TypeOf value Is String Then
                    ' Split breaks on vbNewLine, so "Check gain" followed by a new line and
                    ' "Second" displays as "Check gain". An empty note splits into a single empty
                    ' entry and falls to the "(none)" branch.
                    Dim lstStrings As List(Of String) = Split(CStr(value), vbNewLine).ToList
                    If lstStrings Is Nothing OrElse lstStrings.Count = 0 Then
                        Return "(none)"
                    Else
                        If lstStrings.Item(0) = "" Then
                            Return "(none)"
                        Else
                            Return lstStrings.Item(0)
                        End If
                    End If
                Else
                    Return "(none)"
                End If
            End Function
        End Class
    End Class

    <Serializable()>
    Partial Public Class gInputDataInterferer
        Implements ISerializable

        'Prevent serializing the MoveOrbitalPositionRoutineEvent
        <NonSerialized()>
        Public Event MoveOrbitalPositionRoutine As EventHandler(Of Coordination.Data.gNoticeData.MoveEventArgs)

        ''' <summary>
        ''' Baseline that the FreqData reset and serialize checks compare against; it is set from a
        ''' separate clone so that editing FreqData cannot change it.
        ''' </summary>
        Public FreqData_Default As Frequencies
        ''' <summary>
        ''' Baseline for ResetNote and ShouldSerializeNote. It stays Nothing unless Clone copies it
        ''' from another instance.
        ''' </summary>
        Private Note_Default As String

        ''' <summary>
        ''' Builds empty wrappers around fresh data objects and a default frequency range of 3400 to
        ''' 4200 MHz.
        ''' </summary>
        Public Sub New()
            Notice = New Coordination.Data.gNoticeData(New Coordination.Data.cNoticeData)
            Beam = New Coordination.Data.gBeamData(New Coordination.Data.cBeamData)
            Group = New Coordination.Data.gGroupData(New Coordination.Data.cGroupData)
            Emiss = New Coordination.Data.gEmissionData(New Coordination.Data.cEmissionData)

            FreqData = New Frequencies(New List(Of Frequency) From {New Frequency("3400", "4200", Frequency.enumType.MHz)}, True, 0L)
            FreqData_Default = FreqData.Clone
        End Sub
        ''' <summary>
        ''' Builds the interferer from a downlink result by cloning the result's emission and each
        ''' level above it. Parent is the group, Parent.Parent the beam and Parent.Parent.Parent the
        ''' notice, so these edits never touch the result's own data.
        ''' </summary>
        Public Sub New(ByVal obj As Coordination.CI.ResultDownlink)
            Dim cNotice As Coordination.Data.cNoticeData = obj.iEmiss.Parent.Parent.Parent.Clone
            Dim cBeam As Coordination.Data.cBeamData = obj.iEmiss.Parent.Parent.Clone
            ' The beam diagrams are dropped from the cloned beam only.
            cBeam.Diagrams = Nothing 'dunno what do do with multiple diagrams
            Dim cGroup As Coordination.Data.cGroupData = obj.iEmiss.Parent.Clone
            Dim cEmiss As Coordination.Data.cEmissionData = obj.iEmiss.Clone


            Notice = New Coordination.Data.gNoticeData(cNotice)
            Beam = New Coordination.Data.gBeamData(cBeam)
            Group = New Coordination.Data.gGroupData(cGroup)
            Emiss = New Coordination.Data.gEmissionData(cEmiss)

            ' The group frequencies are cloned twice so that the current value and its default are
            ' separate objects.
            FreqData = cGroup.Freq.Clone
            FreqData_Default = cGroup.Freq.Clone
        End Sub
        ''' <summary>
        ''' Turns off the wrapper show flags for fields that the interferer input does not use, so
        ''' the grid hides them. Notice, Beam, Group and Emiss must already be set.
        ''' </summary>
        Public Sub HideFieldsNotNeeded()
            Notice.showNoticeType = False

            Beam.showDirection = False
            Beam.showDiagrams = False
            Beam.showIsSteerable = False

            Group.showNoise = False
            Group.showSANumber = False

            Emiss.showPSDoverBW = False
            Emiss.showPSDoverNBW = False
            Emiss.showCN = False
        End Sub
        ''' <summary>
        ''' Builds a copy starting from the parameterless constructor, then overwrites every part.
        ''' Subscribers to MoveOrbitalPositionRoutine are not carried over to the copy.
        ''' </summary>
        Public Function Clone() As gInputDataInterferer
            Dim objClone As New gInputDataInterferer
            With objClone
                .Notice = Notice.Clone
                .Beam = Beam.Clone
                .Group = Group.Clone
                .Emiss = Emiss.Clone
                ' A missing Frequencies object, or one without Data, is copied as Nothing rather
                ' than as an empty range.
                If FreqData IsNot Nothing AndAlso FreqData.Data IsNot Nothing Then
                    .FreqData = New Frequencies(FreqData.Data, False, Nothing)
                Else
                    .FreqData = Nothing
                End If
                If FreqData_Default IsNot Nothing AndAlso FreqData_Default.Data IsNot Nothing Then
                    .FreqData_Default = New Frequencies(FreqData_Default.Data, False, Nothing)
                Else
                    .FreqData_Default = Nothing
                End If
                .Note = Note
                .Note_Default = Note_Default
            End With
            Return objClone
        End Function
        ''' <summary>
        ''' Merges the report variables of notice, beam, group and emission, each asked with the "I"
        ''' argument. When keys are duplicated, the first source in that order wins and later values
        ''' are ignored.
        ''' </summary>
        Public Function ReportVariables() As Dictionary(Of String, String)
            Dim lRVars As New Dictionary(Of String, String)
            For Each rVar In Notice.ReportVariables("I")
                If Not lRVars.ContainsKey(rVar.Key) Then
                    lRVars.Add(rVar.Key, rVar.Value)
                End If
            Next
            For Each rVar In Beam.ReportVariables("I")
                If Not lRVars.ContainsKey(rVar.Key) Then
                    lRVars.Add(rVar.Key, rVar.Value)
                End If
            Next
            For Each rVar In Group.ReportVariables("I")
                If Not lRVars.ContainsKey(rVar.Key) Then
                    lRVars.Add(rVar.Key, rVar.Value)
                End If
            Next
            For Each rVar In Emiss.ReportVariables("I")
                If Not lRVars.ContainsKey(rVar.Key) Then
                    lRVars.Add(rVar.Key, rVar.Value)
                End If
            Next
            Return lRVars
        End Function

        <System.ComponentModel.Category("Interferer Data"), System.ComponentModel.DisplayName("Network Parameters"), System.ComponentModel.Description("Victim Network Parameters."), System.ComponentModel.TypeConverter(GetType(frmCI_Downlink.gInputDataInterferer.modExpandableObjectConverter))>
        Public Property Notice As Coordination.Data.gNoticeData
        <System.ComponentModel.Category("Interferer Data"), System.ComponentModel.DisplayName("Beam Parameters"), System.ComponentModel.Description("Victim Beam Parameters."), System.ComponentModel.TypeConverter(GetType(frmCI_Downlink.gInputDataInterferer.modExpandableObjectConverter))>
        Public Property Beam As Coordination.Data.gBeamData
        <System.ComponentModel.Category("Interferer Data"), System.ComponentModel.DisplayName("Group Parameters"), System.ComponentModel.Description("Group Parameters."), System.ComponentModel.TypeConverter(GetType(frmCI_Downlink.gInputDataInterferer.modExpandableObjectConverter))>
        Public Property Group As Coordination.Data.gGroupData
        <System.ComponentModel.Category("Interferer Data"), System.ComponentModel.DisplayName("Emission Parameters"), System.ComponentModel.Description("Interferer Emission Parameters."), System.ComponentModel.TypeConverter(GetType(frmCI_Downlink.gInputDataInterferer.modExpandableObjectConverter))>
        Public Property Emiss As Coordination.Data.gEmissionData

#Region "Freq & FreqData"
        <System.ComponentModel.Category("Interferer Data"), DisplayName("Frequency Range"), Description("Frequency data."), Editor(GetType(Coordination.Data.FrequencyEditor), GetType(System.Drawing.Design.UITypeEditor)), TypeConverter(GetType(Coordination.Data.FrequencyConverter))>
        Public Property FreqData As Frequencies
        ''' <summary>
        ''' Found by the PropertyGrid through the ShouldSerialize naming convention. It returns True
        ''' when FreqData equals FreqData_Default, and FreqData must not be Nothing here.
        ''' </summary>
        Private Function ShouldSerializeFreqData() As Boolean
            Return Me.FreqData.Equals(FreqData_Default)
        End Function
        ''' <summary>
        ''' Found through the Reset naming convention. It rebuilds FreqData from the default's Data,
        ''' so FreqData_Default must be set.
        ''' </summary>
        Private Sub ResetFreqData()
            FreqData = New Frequencies(FreqData_Default.Data, False, Nothing)
        End Sub
        ''' <summary>
        ''' Accepts only a Frequencies instance. Any other value shows an "Invalid Format" message
        ''' and returns False, which makes ValidateUpdate restore the old value.
        ''' </summary>
        Private Function ValidateUpdateFreqData(ByVal objValue As Object) As Boolean
            If TypeOf objValue Is Frequencies Then
                Return True
            Else
                Main.MessageBox(Nothing, "frmCIDownlink.gInputDataInterferer.ValidateUpdateFreqData.UnableToParse", "Invalid Format", frmMessage.enumMessage.typExclamation, "Frequency Data is of an incorrect format.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                Return False
            End If
        End Function
#End Region

#Region "Note"
        '''<summary>Represents an additional note that a user has attached to the coordination request.</summary>
        <System.ComponentModel.Category("Interferer Data"), DisplayName("Note"), Description("Note - provides a place to create notes associated with this data."), Editor(GetType(System.ComponentModel.Design.MultilineStringEditor), GetType(System.Drawing.Design.UITypeEditor)), TypeConverter(GetType(frmCI_Downlink.gInputDataInterferer.NoteConverter))>
        Public Property Note As String
        ''' <summary>
        ''' Returns True when the note equals Note_Default; the grid uses this through the
        ''' ShouldSerialize naming convention.
        ''' </summary>
        Private Function ShouldSerializeNote() As Boolean
            Return (Note = Note_Default)
        End Function
        Private Sub ResetNote()
            Note = Note_Default
        End Sub
        ''' <summary>
        ''' Every note text is accepted.
        ''' </summary>
        Private Function ValidateUpdateNote(ByVal objValue As Object) As Boolean
            Return True
        End Function
#End Region

        ''' <summary>
        ''' Checks a value the user has just changed in the grid and returns whether it is kept.
        ''' Nested items are delegated to the owning wrapper's ValidateUpdate, and top-level items
        ''' are checked here.
        ''' </summary>
        Public Function ValidateUpdate(ByVal obj As PropertyValueChangedEventArgs) As Boolean
            Dim strPropertyName As String = obj.ChangedItem.PropertyDescriptor.Name
            Dim strParentPropertyName As String = ""
            If obj.ChangedItem.Parent IsNot Nothing AndAlso obj.ChangedItem.Parent.PropertyDescriptor IsNot Nothing Then
                strParentPropertyName = obj.ChangedItem.Parent.PropertyDescriptor.Name
            End If
            Dim objValue As Object = obj.ChangedItem.Value
            Dim blnSuccess As Boolean = False

            Select Case strParentPropertyName
                Case "Notice"
                    ' If the parent value is not the expected wrapper type, blnSuccess stays
                    ' False.
                    If TypeOf obj.ChangedItem.Parent.Value Is Coordination.Data.gNoticeData Then
                        blnSuccess = CType(obj.ChangedItem.Parent.Value, Coordination.Data.gNoticeData).ValidateUpdate(obj)
                    End If
                Case "Beam"
                    If TypeOf obj.ChangedItem.Parent.Value Is Coordination.Data.gBeamData Then
                        blnSuccess = CType(obj.ChangedItem.Parent.Value, Coordination.Data.gBeamData).ValidateUpdate(obj)
                    End If
                Case "Group"
                    If TypeOf obj.ChangedItem.Parent.Value Is Coordination.Data.gGroupData Then
                        blnSuccess = CType(obj.ChangedItem.Parent.Value, Coordination.Data.gGroupData).ValidateUpdate(obj)
                    End If
                Case "Emiss"
                    If TypeOf obj.ChangedItem.Parent.Value Is Coordination.Data.gEmissionData Then
                        blnSuccess = CType(obj.ChangedItem.Parent.Value, Coordination.Data.gEmissionData).ValidateUpdate(obj)
                    End If
                ' Only top-level items are rolled back here, by writing OldValue back through the
                ' descriptor when the check fails. Nested items are handled by the wrapper's
                ' ValidateUpdate.
                Case ""
                    Select Case strPropertyName
                        Case "FreqData"
                            blnSuccess = ValidateUpdateFreqData(objValue)
                        Case "Note"
                            blnSuccess = ValidateUpdateNote(objValue)
                        Case Else
                            ' Choosing the second button, "Contact Support", opens a support
                            ' request that names the unhandled property.
                            If Main.MessageBox(Nothing, "frmCIDownlink.gInputDataInterferer.ValidateUpdate.UnknownValue", "Unknown Value", frmMessage.enumMessage.typError, "You have attempted to change a value which is not supported. Please contact support to help you solve this issue.", frmMessage.enumButton.Button1, "Cancel", "Contact Support", "", "", False) = frmMessage.enumButton.Button2 Then
                                Dim strSubject As String = "ZendaDor Support Request"
                                Dim strBody As String = "Error Message: frmCIDownlink.gInputDataInterferer.ValidateUpdate.UnknownValue. Examined Value: '" & obj.ChangedItem.PropertyDescriptor.Name & "'"
                                Main.ContactSupport(strSubject, strBody)
                            End If
                            blnSuccess = False
                    End Select
                    If Not blnSuccess Then
                        obj.ChangedItem.PropertyDescriptor.SetValue(Me, obj.OldValue)
                    End If
                ' A parent name not handled above returns False after the message, and the changed
                ' value is not restored here.
                Case Else
                    If Main.MessageBox(Nothing, "frmCIDownlink.gInputDataInterferer.ValidateUpdate.UnknownValue", "Unknown Value", frmMessage.enumMessage.typError, "You have attempted to change a value which is not supported. Please contact support to help you solve this issue.", frmMessage.enumButton.Button1, "Cancel", "Contact Support", "", "", False) = frmMessage.enumButton.Button2 Then
                        Dim strSubject As String = "ZendaDor Support Request"
                        Dim strBody As String = "Error Message: frmCIDownlink.gInputDataInterferer.ValidateUpdate.UnknownValue. Examined Value: '" & obj.ChangedItem.PropertyDescriptor.Name & "'"
                        Main.ContactSupport(strSubject, strBody)
                    End If
                    blnSuccess = False
            End Select
            Return blnSuccess
        End Function

        ''' <summary>
        ''' Passes the selected grid item to whichever of Beam, Group or Emiss owns it, and passes
        ''' Nothing to the other two so that their selection is cleared. A non-Nothing item must
        ''' have a parent. Notice is never told about the selection.
        ''' </summary>
        Public Sub UpdateSelected(ByVal obj As GridItem)
            If obj IsNot Nothing AndAlso TypeOf obj.Parent.Value Is Coordination.Data.gBeamData Then
                Beam.UpdateSelected(obj)
            Else
                Beam.UpdateSelected(Nothing)
            End If
            If obj IsNot Nothing AndAlso TypeOf obj.Parent.Value Is Coordination.Data.gGroupData Then
                Group.UpdateSelected(obj)
            Else
                Group.UpdateSelected(Nothing)
            End If
            If obj IsNot Nothing AndAlso TypeOf obj.Parent.Value Is Coordination.Data.gEmissionData Then
                Emiss.UpdateSelected(obj)
            Else
                Emiss.UpdateSelected(Nothing)
            End If
        End Sub

        ''' <summary>
        ''' Reports whether changing this item needs a recalculation; obj must not be Nothing. For
        ''' example, MaxPower under Emiss returns True, Direction under Beam returns False, and
        ''' top-level FreqData or Note always return False.
        ''' </summary>
        Public Function RequiresUpdate(ByVal obj As GridItem) As Boolean
            Dim strPropertyName As String = obj.PropertyDescriptor.Name
            Dim strParentPropertyName As String = ""
            If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then
                strParentPropertyName = obj.Parent.PropertyDescriptor.Name
            End If

            Select Case strParentPropertyName
                Case "Notice"
                    Select Case strPropertyName
                        Case "OrbitalPosition", "LongitudinalToleranceEast", "LongitudinalToleranceWest"
                            Return True
                    End Select
                Case "Beam"
                    Select Case strPropertyName
                        Case "Gain"
                            Return True
                    End Select
                Case "Group"
                    Select Case strPropertyName
                        Case "RegulatoryDateReceipt"
                            Return True
                    End Select
                Case "Emiss"
                    Select Case strPropertyName
                        Case "MaxPower", "MaxPSD", "CN", "NecessaryBW", "EmissionType"
                            Return True
                    End Select
            End Select
            Return False
        End Function
    End Class
End Class
